' Adds two vectors, can unitize the sum, and outputs the sum together with its length.
' SolveInstance runs once per pair of vectors. Unitizing happens before the length is read, so the
' two outputs always agree.
Imports Grasshopper
Imports Grasshopper.Kernel
Imports Grasshopper.Kernel.Parameters
Imports Rhino
Imports Rhino.Geometry

Namespace VectorComponents

Public Class Component_VectorSum
    Inherits GH_Component

#Region " Properties "
  Public Overrides ReadOnly Property Exposure As GH_Exposure
    Get
      Return GH_Exposure.hidden
    End Get
  End Property
  Protected Overrides ReadOnly Property Icon As Drawing.Bitmap
    Get
      Return My.Resources.VectorAddition_24x24
    End Get
  End Property
  Public Overrides ReadOnly Property ComponentGuid As Guid
    Get
      Return New Guid("{FB012EF9-4734-4049-84A0-B92B85BB09DA}")
    End Get
  End Property
#End Region

#Region " Constructor "
  Public Sub New()
    MyBase.New("Addition", "VAdd", _
             "Perform vector-vector addition.", _
             "Vector", "Vector")
  End Sub
#End Region

#Region " Inputs/outputs "
  Protected Overrides Sub RegisterInputParams(pManager As Kernel.GH_Component.GH_InputParamManager)
		pManager.AddVectorParameter("Vector A", "A", "First vector", GH_ParamAccess.item)
    pManager.AddVectorParameter("Vector B", "B", "Second vector", GH_ParamAccess.item)
    ' Unitize defaults to False, so the sum keeps its real length unless this input is set.
    pManager.AddBooleanParameter("Unitize", "U", "Unitize output", GH_ParamAccess.item, False)
  End Sub
  Protected Overrides Sub RegisterOutputParams(pManager As Kernel.GH_Component.GH_OutputParamManager)
		pManager.AddVectorParameter("Vector", "V", "Sum vector", GH_ParamAccess.item)
    pManager.AddNumberParameter("Length", "L", "Sum vector length", GH_ParamAccess.item)
  End Sub
#End Region

#Region " Solver "
  Protected Overrides Sub SolveInstance(DA As Kernel.IGH_DataAccess)
    ' Seeding both vectors with Vector3d.Unset lets IsValid reject an input that was never
    ' supplied.
    Dim _vecA As Vector3d = Vector3d.Unset
	  Dim _vecB As Vector3d = Vector3d.Unset
    Dim _unit As Boolean = Nothing
	  ' If either vector is missing or invalid, neither output is written for this iteration.
	  If DA.GetData(0, _vecA) AndAlso DA.GetData(1, _vecB) AndAlso DA.GetData(2, _unit) AndAlso _
			_vecA.IsValid AndAlso _vecB.IsValid Then
      ' (1,0,0) plus (0,1,0) gives (1,1,0), with length about 1.414.
      Dim _vec As Vector3d = _vecA + _vecB
      ' With U true the example above becomes about (0.707,0.707,0) and the Length output reports
      ' 1.
      If _unit Then _vec.Unitize()
      DA.SetData(0, _vec)
      DA.SetData(1, _vec.Length)
    End If
  End Sub
#End Region

End Class
End Namespace
