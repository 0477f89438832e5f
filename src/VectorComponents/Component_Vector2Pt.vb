' Creates the vector that points from a base point to a tip point, with an option to scale it to
' unit length. SolveInstance runs once per pair of points. Both outputs come from the same vector,
' so any unitizing is already applied when the length is read.
Imports Grasshopper
Imports Grasshopper.Kernel
Imports Grasshopper.Kernel.Parameters
Imports Rhino
Imports Rhino.Geometry

Namespace VectorComponents

Public Class Component_Vector2Pt
    Inherits GH_Component

#Region " Properties "
  Public Overrides ReadOnly Property Exposure As GH_Exposure
    Get
      Return GH_Exposure.tertiary
    End Get
  End Property
  Protected Overrides ReadOnly Property Icon As Drawing.Bitmap
    Get
      Return My.Resources.Vector2Pt_24x24
    End Get
  End Property
  Public Overrides ReadOnly Property ComponentGuid As Guid
    Get
      Return New Guid("{934EDE4A-924A-4973-BB05-0DC4B36FAE75}")
    End Get
  End Property
#End Region

#Region " Constructor "
  Public Sub New()
    MyBase.New("Vector 2Pt", "Vec2Pt", _
              "Create a vector between two points.", _
              "Vector", "Vector")
  End Sub
#End Region

#Region " Inputs/outputs "
  Protected Overrides Sub RegisterInputParams(pManager As Kernel.GH_Component.GH_InputParamManager)
		pManager.AddPointParameter("Point A", "A", "Base point", GH_ParamAccess.item)
		pManager.AddPointParameter("Point B", "B", "Tip point", GH_ParamAccess.item)
    ' Unitize defaults to False, so the vector keeps the real distance between the points unless
    ' this input is set.
    pManager.AddBooleanParameter("Unitize", "U", "Unitize output", GH_ParamAccess.item, False)
  End Sub
  Protected Overrides Sub RegisterOutputParams(pManager As Kernel.GH_Component.GH_OutputParamManager)
    pManager.AddVectorParameter("Vector", "V", "Vector", GH_ParamAccess.item)
    pManager.AddNumberParameter("Length", "L", "Vector length", GH_ParamAccess.item)
  End Sub
#End Region

#Region " Solver "
  Protected Overrides Sub SolveInstance(DA As Kernel.IGH_DataAccess)
	  ' Seeding with Point3d.Unset lets IsValid reject a point that was never supplied, and then
	  ' no output is written.
	  Dim _ptA As Point3d = Point3d.Unset
	  Dim _ptB As Point3d = Point3d.Unset
    Dim _unit As Boolean = Nothing
    If DA.GetData(0, _ptA) AndAlso DA.GetData(1, _ptB) AndAlso DA.GetData(2, _unit) AndAlso _
			_ptA.IsValid AndAlso _ptB.IsValid Then
      ' B minus A points from the base to the tip. A=(1,1,0) and B=(4,5,0) give (3,4,0), with
      ' length 5.
      Dim _vec As Vector3d = _ptB - _ptA
      ' Unitizing happens before the length is read, so with U true the example above yields
      ' (0.6,0.8,0) and a length of 1.
      If _unit Then _vec.Unitize()
      DA.SetData(0, _vec)
      DA.SetData(1, _vec.Length)
    End If
  End Sub
#End Region

End Class
End Namespace
