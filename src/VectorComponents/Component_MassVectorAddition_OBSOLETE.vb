' Adds a whole list of vectors into one total and can unitize each vector before adding it. The
' Vectors input uses list access, so each SolveInstance call receives an entire list and writes a
' single sum vector. Hidden exposure keeps the component off the toolbar, while its GUID still
' lets definitions that use it load.
Imports Grasshopper
Imports Grasshopper.Kernel
Imports Grasshopper.Kernel.Parameters
Imports Grasshopper.Kernel.Types
Imports Rhino
Imports Rhino.Geometry

Namespace VectorComponents

Public Class Component_MassVectorAddition_OBSOLETE
    Inherits GH_Component

#Region " Properties "
  Public Overrides ReadOnly Property Exposure As GH_Exposure
    Get
      Return GH_Exposure.hidden
    End Get
  End Property
  Protected Overrides ReadOnly Property Icon As Drawing.Bitmap
    Get
      Return My.Resources.VectorMassAddition_24x24
    End Get
  End Property
  Public Overrides ReadOnly Property ComponentGuid As Guid
    Get
      Return New Guid("{B7F1178F-4222-47fd-9766-5D06E869362B}")
    End Get
  End Property
#End Region

#Region " Constructor "
  Public Sub New()
      MyBase.New("Mass Addition", "MassAdd", _
              "Perform mass addition on a collection of vectors.", _
              "Vector", "Vector")
  End Sub
#End Region

#Region " Inputs/outputs "
  Protected Overrides Sub RegisterInputParams(pManager As Kernel.GH_Component.GH_InputParamManager)
    pManager.AddVectorParameter("Vectors", "V", "Vectors to add", GH_ParamAccess.list)
    ' Unitize defaults to False, so the raw vectors are summed unless this input is set.
    pManager.AddBooleanParameter("Unitize", "U", "Unitize vectors prior to addition", GH_ParamAccess.item, False)
  End Sub
  Protected Overrides Sub RegisterOutputParams(pManager As Kernel.GH_Component.GH_OutputParamManager)
    pManager.AddVectorParameter("Vector", "V", "Total vector", GH_ParamAccess.item)
  End Sub
#End Region

#Region " Solver "
  Protected Overrides Sub SolveInstance(DA As Kernel.IGH_DataAccess)
    Dim _input As New List(Of GH_Vector)
    Dim _unit As Boolean = Nothing
    Dim _vectors As List(Of Vector3d)
    ' Because the sum starts at zero, a list whose entries are all invalid still produces the zero
    ' vector.
    Dim sumVector As Vector3d = Vector3d.Zero
    ' If either input cannot be read, or the list is empty, nothing is written for this call.
    If DA.GetDataList(0, _input) AndAlso DA.GetData(1, _unit) AndAlso _input.Count <> 0 Then
      _vectors = New List(Of Vector3d)(_input.Count)
      For i As Integer = 0 To _input.Count - 1
        Dim _vector As Vector3d = _input(i).Value
        ' Invalid entries are skipped instead of voiding the whole sum. With (1,0,0) and (0,2,0)
        ' the total is (1,2,0). With Unitize on, the second vector becomes (0,1,0) first, which
        ' gives (1,1,0).
        If _vector.IsValid Then
          If _unit Then _vector.Unitize()
          _vectors.Add(_vector)
        End If
      Next
      For i As Integer = 0 To _vectors.Count - 1
        sumVector += _vectors(i)
      Next
      DA.SetData(0, sumVector)
    End If
  End Sub
#End Region

End Class
End Namespace
