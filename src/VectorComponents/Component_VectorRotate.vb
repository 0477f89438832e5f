' Rotates a vector about an axis vector by an angle. The angle input can be set to degrees, and
' the solver stores that setting in a field on the first iteration of each solution. Every later
' iteration reads the stored flag, so the conversion to radians follows that setting.
Imports Grasshopper
Imports Grasshopper.Kernel
Imports Grasshopper.Kernel.Parameters
Imports Rhino
Imports Rhino.Geometry

Namespace VectorComponents

Public Class Component_VectorRotate
    Inherits GH_Component

#Region " Constructor "
  Public Sub New()
    MyBase.New("Rotate", "VRot", _
               "Rotate a vector around an axis.", _
               "Vector", "Vector")
  End Sub
#End Region

#Region " Properties "
  Public Overrides ReadOnly Property Exposure As GH_Exposure
    Get
      Return GH_Exposure.tertiary Or GH_Exposure.obscure
    End Get
  End Property
  Protected Overrides ReadOnly Property Icon As Drawing.Bitmap
    Get
      Return My.Resources.VectorRotate_24x24
    End Get
  End Property
  Public Overrides ReadOnly Property ComponentGuid As Guid
    Get
      Return New Guid("{B6D7BA20-CF74-4191-A756-2216A36E30A7}")
    End Get
  End Property
#End Region

#Region " Inputs/outputs "
  Protected Overrides Sub RegisterInputParams(pManager As Kernel.GH_Component.GH_InputParamManager)
		pManager.AddVectorParameter("Vector", "V", "Vector to rotate", GH_ParamAccess.item)
		pManager.AddVectorParameter("Axis", "X", "Rotation axis", GH_ParamAccess.item)
		' The angle slot is registered as a number parameter, which is why the solver can cast
		' Params.Input(2) to Param_Number to read UseDegrees.
		pManager.AddAngleParameter("Angle", "A", "Rotation angle (in radians)", GH_ParamAccess.item)
	End Sub
  Protected Overrides Sub RegisterOutputParams(pManager As Kernel.GH_Component.GH_OutputParamManager)
		pManager.AddVectorParameter("Vector", "V", "Rotated vector", GH_ParamAccess.item)
	End Sub
#End Region

#Region " Solver "
	''' <summary>
	''' Holds the UseDegrees flag of the angle input. The flag is refreshed at iteration 0 and then
	''' used by every later iteration of the same solution.
	''' </summary>
	Private m_degrees As Boolean

	Protected Overrides Sub SolveInstance(DA As Kernel.IGH_DataAccess)
		If DA.Iteration = 0 Then
			'this is ugly, but it's easier to store the UseDegrees value in the component
			m_degrees = CType(Params.Input(2), Grasshopper.Kernel.Parameters.Param_Number).UseDegrees
		End If
	
		Dim _v As Vector3d = Vector3d.Unset
		Dim _x As Vector3d = Vector3d.Unset
		Dim _a As Double = Nothing
		' None of the three inputs has a default, so all of them must be supplied and valid before
		' the output is written.
		If DA.GetData(0, _v) AndAlso DA.GetData(1, _x) AndAlso DA.GetData(2, _a) AndAlso _v.IsValid AndAlso _
			_x.IsValid AndAlso RhinoMath.IsValidDouble(_a) Then
			' With degrees on, an angle of 90 becomes π/2 before the rotation.
			If m_degrees Then _a = RhinoMath.ToRadians(_a)
			' Rotate changes _v in place. Rotating (1,0,0) about (0,0,1) by π/2 gives (0,1,0).
			_v.Rotate(_a, _x)
			DA.SetData(0, _v)
		End If
	End Sub
#End Region

End Class
End Namespace
