' Stand-in for Grasshopper.Kernel.IGH_UpgradeObject and GH_UpgradeUtil of the Grasshopper SDK, written from
' the calls in src/: an upgrader swaps an obsolete component in a document for its replacement.
Imports Grasshopper.Kernel.Data

Namespace Grasshopper.Kernel
  Public Interface IGH_UpgradeObject
    ReadOnly Property Version As Date
    ReadOnly Property UpgradeFrom As Guid
    ReadOnly Property UpgradeTo As Guid
    Function Upgrade(target As IGH_DocumentObject, document As GH_Document) As IGH_DocumentObject
  End Interface

  Public NotInheritable Class GH_UpgradeUtil
    ''' <summary>Moves the wires and the persistent data of one parameter onto another.</summary>
    Private Shared Sub MigrateParameter(source As IGH_Param, target As IGH_Param)
      For Each s As IGH_Param In source.Sources.ToList()
        target.AddSource(s)
      Next
      source.RemoveAllSources()
      For Each r As IGH_Param In source.Recipients.ToList()
        r.Sources(r.Sources.IndexOf(source)) = target
        target.Recipients.Add(r)
      Next
      source.Recipients.Clear()
      If source.PersistentGoo IsNot Nothing AndAlso target.PersistentGoo IsNot Nothing AndAlso Not source.PersistentGoo.IsEmpty Then
        target.PersistentGoo.Clear()
        For Each path As GH_Path In source.PersistentGoo.Paths
          target.SetPersistentGoo(source.PersistentGoo.get_Branch(path).Cast(Of Object)(), path)
        Next
      End If
    End Sub

    ''' <summary>Input index0(i) of the source goes to input index1(i) of the target.</summary>
    Public Shared Function MigrateInputParameters(source As IGH_Component, target As IGH_Component, index0 As Integer(), index1 As Integer()) As Boolean
      If index0.Length <> index1.Length Then Return False
      For i As Integer = 0 To index0.Length - 1
        MigrateParameter(source.Params.Input(index0(i)), target.Params.Input(index1(i)))
      Next
      Return True
    End Function
    Public Shared Function MigrateOutputParameters(source As IGH_Component, target As IGH_Component) As Boolean
      For i As Integer = 0 To Math.Min(source.Params.Output.Count, target.Params.Output.Count) - 1
        MigrateParameter(source.Params.Output(i), target.Params.Output(i))
      Next
      Return True
    End Function
    ''' <summary>Puts the new component in the old one's place; with migrateParameters every input and output moves by index.</summary>
    Public Shared Function SwapComponents(oldComponent As IGH_Component, newComponent As IGH_Component, migrateParameters As Boolean) As Boolean
      Dim doc As GH_Document = oldComponent.OnPingDocument()
      If doc Is Nothing Then Return False
      If migrateParameters Then
        Dim n As Integer = Math.Min(oldComponent.Params.Input.Count, newComponent.Params.Input.Count)
        MigrateInputParameters(oldComponent, newComponent, Enumerable.Range(0, n).ToArray(), Enumerable.Range(0, n).ToArray())
        MigrateOutputParameters(oldComponent, newComponent)
      End If
      doc.RemoveObject(oldComponent, False)
      doc.AddObject(newComponent, False)
      Return True
    End Function
  End Class
End Namespace
