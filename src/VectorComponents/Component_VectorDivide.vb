' Divides a vector by a number and also outputs the length of the result. SolveInstance runs once
' per pair of vector and factor. It refuses denominators whose magnitude is effectively zero and
' reports an error on the component instead of producing output.
Imports Grasshopper
Imports Grasshopper.Kernel
Imports Grasshopper.Kernel.Parameters
Imports Rhino
Imports Rhino.Geometry

Namespace VectorComponents

Public Class Component_VectorDivide
    Inherits GH_Component

#Region " Properties "
  Public Overrides ReadOnly Property Exposure As GH_Exposure
    Get
      Return GH_Exposure.hidden
    End Get
  End Property
  Protected Overrides ReadOnly Property Icon As Drawing.Bitmap
    Get
      Return My.Resources.VectorDivide_24x24
    End Get
  End Property
  Public Overrides ReadOnly Property ComponentGuid As Guid
    Get
      Return New Guid("{310E1065-D03A-4858-BCD1-809D39C042AF}")
    End Get
  End Property
#End Region

#Region " Constructor "
  Public Sub New()
    MyBase.New("Divide", "VDiv", _
               "Perform vector-scalar division.", _
               "Vector", "Vector")
  End Sub
#End Region

#Region " Inputs/outputs "
  Protected Overrides Sub RegisterInputParams(pManager As Kernel.GH_Component.GH_InputParamManager)
		pManager.AddVectorParameter("Vector", "V", "Base vector", GH_ParamAccess.item)
    ' Factor has no default value, so it must be connected or set before the solver produces
    ' anything.
    pManager.AddNumberParameter("Factor", "F", "Denominator", GH_ParamAccess.item)
  End Sub
  Protected Overrides Sub RegisterOutputParams(pManager As Kernel.GH_Component.GH_OutputParamManager)
		pManager.AddVectorParameter("Vector", "V", "Divided vector", GH_ParamAccess.item)
    pManager.AddNumberParameter("Length", "L", "Vector length", GH_ParamAccess.item)
  End Sub
#End Region

#Region " Solver "
  Protected Overrides Sub SolveInstance(DA As Kernel.IGH_DataAccess)
    Dim _vector As Vector3d = Vector3d.Unset
    ' The NaN seed fails IsValidDouble, so a factor that is never read cannot slip through as a
    ' real value.
    Dim _factor As Double = Double.NaN
    If DA.GetData(0, _vector) AndAlso DA.GetData(1, _factor) AndAlso _vector.IsValid AndAlso _
                RhinoMath.IsValidDouble(_factor) Then
      ' Any factor with magnitude below 1e-12 counts as zero. That covers 0, and also tiny values
      ' such as 1e-15 that would give huge components.
      If Math.Abs(_factor) < 1.0E-12 Then
        ' The error message shows on the component, and Exit Sub leaves both outputs empty for
        ' this iteration.
        AddRuntimeMessage(GH_RuntimeMessageLevel.Error, "Cannot divide by zero")
        Exit Sub
      End If
      ' The code multiplies by the reciprocal. (4,0,2) divided by 2 gives (2,0,1) with length
      ' about 2.236, and a negative factor also reverses the direction.
      Dim _result As Vector3d = _vector * (1.0 / _factor)
      DA.SetData(0, _result)
      DA.SetData(1, _result.Length)
    End If
  End Sub
#End Region

End Class
End Namespace
