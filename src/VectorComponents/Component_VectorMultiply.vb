' Scales a vector by a number and also outputs the length of the result. SolveInstance runs once
' per pair of vector and factor. Both inputs are checked for validity before any output is
' written.
Imports Grasshopper
Imports Grasshopper.Kernel
Imports Grasshopper.Kernel.Parameters
Imports Rhino
Imports Rhino.Geometry

Namespace VectorComponents

Public Class Component_VectorMultiply
    Inherits GH_Component

#Region " Properties "
  Public Overrides ReadOnly Property Exposure As GH_Exposure
    Get
      Return GH_Exposure.hidden
    End Get
  End Property
  Protected Overrides ReadOnly Property Icon As Drawing.Bitmap
    Get
      Return My.Resources.VectorMultiply_24x24
    End Get
  End Property
  Public Overrides ReadOnly Property ComponentGuid As Guid
    Get
      Return New Guid("{63FFF845-7C61-4dfb-BA12-44D481B4BF0F}")
    End Get
  End Property
#End Region

#Region " Constructor "
  Public Sub New()
    MyBase.New("Multiply", "VMul", _
             "Perform vector-scalar multiplication.", _
             "Vector", "Vector")
  End Sub
#End Region

#Region " Inputs/outputs "
  Protected Overrides Sub RegisterInputParams(pManager As Kernel.GH_Component.GH_InputParamManager)
		pManager.AddVectorParameter("Vector", "V", "Base vector", GH_ParamAccess.item)
    ' With the default factor of 1.0, an unconnected factor passes the vector through unchanged.
    pManager.AddNumberParameter("Factor", "F", "Multiplication factor", GH_ParamAccess.item, 1.0)
  End Sub
  Protected Overrides Sub RegisterOutputParams(pManager As Kernel.GH_Component.GH_OutputParamManager)
		pManager.AddVectorParameter("Vector", "V", "Multiplied vector", GH_ParamAccess.item)
    pManager.AddNumberParameter("Length", "L", "Vector length", GH_ParamAccess.item)
  End Sub
#End Region

#Region " Solver "
  Protected Overrides Sub SolveInstance(DA As Kernel.IGH_DataAccess)
    Dim _vector As Vector3d = Vector3d.Unset
    ' The NaN seed fails IsValidDouble, so a factor that is never read is rejected.
    Dim _factor As Double = Double.NaN
    If DA.GetData(0, _vector) AndAlso DA.GetData(1, _factor) AndAlso _vector.IsValid AndAlso _
                RhinoMath.IsValidDouble(_factor) Then
      ' A negative factor reverses the direction. (1,2,2) times -2 gives (-4,-4,-2)... correction:
      ' (-2,-4,-4), with length 6, and a factor of 0 gives the zero vector.
      Dim _result As Vector3d = _vector * _factor
      DA.SetData(0, _result)
      DA.SetData(1, _result.Length)
    End If
  End Sub
#End Region

End Class
End Namespace
