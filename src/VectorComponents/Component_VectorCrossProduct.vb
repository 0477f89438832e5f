' Computes the cross product of two vectors and can unitize it, then outputs the vector and its
' length. SolveInstance runs once per pair of vectors. Unitizing is applied before the length is
' read, so both outputs always describe the same vector.
Imports Grasshopper
Imports Grasshopper.Kernel
Imports Grasshopper.Kernel.Parameters
Imports Rhino
Imports Rhino.Geometry

Namespace VectorComponents

Public Class Component_VectorCrossProduct
    Inherits GH_Component

#Region " Properties "
  Public Overrides ReadOnly Property Exposure As GH_Exposure
    Get
      Return GH_Exposure.tertiary Or GH_Exposure.obscure
    End Get
  End Property
  Protected Overrides ReadOnly Property Icon As Drawing.Bitmap
    Get
      Return My.Resources.VectorCrossProduct_24x24
    End Get
  End Property
  Public Overrides ReadOnly Property ComponentGuid As Guid
    Get
      Return New Guid("{2A5CFB31-028A-4b34-B4E1-9B20AE15312E}")
    End Get
  End Property
#End Region

#Region " Constructor "
  Public Sub New()
    MyBase.New("Cross Product", "XProd", _
              "Compute vector cross product.", _
              "Vector", "Vector")
  End Sub
#End Region

#Region " Inputs/outputs "
  Protected Overrides Sub RegisterInputParams(pManager As Kernel.GH_Component.GH_InputParamManager)
		pManager.AddVectorParameter("Vector A", "A", "First vector", GH_ParamAccess.item)
    pManager.AddVectorParameter("Vector B", "B", "Second vector", GH_ParamAccess.item)
    ' Unitize defaults to False, so the output keeps the raw length of the cross product unless
    ' this input is set.
    pManager.AddBooleanParameter("Unitize", "U", "Unitize output", GH_ParamAccess.item, False)
  End Sub
  Protected Overrides Sub RegisterOutputParams(pManager As Kernel.GH_Component.GH_OutputParamManager)
		pManager.AddVectorParameter("Vector", "V", "Cross product vector", GH_ParamAccess.item)
    pManager.AddNumberParameter("Length", "L", "Vector length", GH_ParamAccess.item)
  End Sub
#End Region

#Region " Solver "
  Protected Overrides Sub SolveInstance(DA As Kernel.IGH_DataAccess)
    Dim _vecA As Vector3d = Vector3d.Unset
    Dim _vecB As Vector3d = Vector3d.Unset
    Dim _unit As Boolean = Nothing
    ' Both vectors must be supplied and valid, otherwise neither output is written.
    If DA.GetData(0, _vecA) AndAlso DA.GetData(1, _vecB) AndAlso DA.GetData(2, _unit) AndAlso _
                _vecA.IsValid AndAlso _vecB.IsValid Then
      ' Operand order matters because A×B equals −(B×A). (2,0,0)×(0,3,0) gives (0,0,6), whose
      ' length 6 is the area of the parallelogram spanned by A and B. Parallel inputs give the
      ' zero vector and length 0.
      Dim _vec As Vector3d = Vector3d.CrossProduct(_vecA, _vecB)
      ' Unitizing after the cross product keeps the perpendicular direction. With U true the
      ' example above yields (0,0,1) and a length of 1.
      If _unit Then _vec.Unitize()
      DA.SetData(0, _vec)
      DA.SetData(1, _vec.Length)
    End If
  End Sub
#End Region

End Class

End Namespace
