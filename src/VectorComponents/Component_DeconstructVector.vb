' Splits one incoming vector into its X, Y and Z numbers on three separate outputs. SolveInstance
' runs once per vector. The output indices 0 to 2 follow the order in which RegisterOutputParams
' adds the number outputs, so reordering those calls changes which value appears on which output.
Imports Grasshopper
Imports Grasshopper.Kernel
Imports Grasshopper.Kernel.Parameters
Imports Rhino
Imports Rhino.Geometry

Namespace VectorComponents

Public Class Component_DeconstructVector
    Inherits GH_Component

#Region " Properties "
  Public Overrides ReadOnly Property Exposure As GH_Exposure
    Get
      Return GH_Exposure.primary
    End Get
  End Property
  Protected Overrides ReadOnly Property Icon As Drawing.Bitmap
    Get
      Return My.Resources.VectorComponents_24x24
    End Get
  End Property
  Public Overrides ReadOnly Property ComponentGuid As Guid
    Get
      ' The stable identifier saved into definitions, through which existing files find this
      ' component.
      Return New Guid("{A50FCD4A-CF42-4c3f-8616-022761E6CC93}")
    End Get
  End Property
  Public Overrides ReadOnly Property Keywords As System.Collections.Generic.IEnumerable(Of String)
    Get
      ' Extra terms the component search matches besides the name.
      Return {"XYZ", "Decompose", "Components"}
    End Get
  End Property
#End Region

#Region " Constructor "
  Public Sub New()
    MyBase.New("Deconstruct Vector", "DeVec", _
               "Deconstruct a vector into its component parts.", _
               "Vector", "Vector")
  End Sub
#End Region

#Region " Inputs/outputs "
  Protected Overrides Sub RegisterInputParams(pManager As Kernel.GH_Component.GH_InputParamManager)
		pManager.AddVectorParameter("Vector", "V", "Input vector", GH_ParamAccess.item)
	End Sub
  Protected Overrides Sub RegisterOutputParams(pManager As Kernel.GH_Component.GH_OutputParamManager)
		pManager.AddNumberParameter("X component", "X", "Vector {x} component", GH_ParamAccess.item)
		pManager.AddNumberParameter("Y component", "Y", "Vector {y} component", GH_ParamAccess.item)
    pManager.AddNumberParameter("Z component", "Z", "Vector {z} component", GH_ParamAccess.item)
  End Sub
#End Region

#Region " Solver "
  Protected Overrides Sub SolveInstance(DA As Kernel.IGH_DataAccess)
    ' Seeding with Vector3d.Unset means that if no value arrives, IsValid rejects it and all three
    ' outputs stay empty. For (2,-1,5) the outputs are 2, -1 and 5.
    Dim _vector As Vector3d = Vector3d.Unset
    If DA.GetData(0, _vector) AndAlso _vector.IsValid Then
      DA.SetData(0, _vector.X)
      DA.SetData(1, _vector.Y)
      DA.SetData(2, _vector.Z)
    End If
  End Sub
#End Region

End Class
End Namespace
