' Builds a vector along the world X axis scaled by one number input, so a Grasshopper solution can
' feed a scaled axis direction downstream. The factor goes from input 0 through a validity check
' into output 0, and a rejected factor leaves the output empty.
Imports System.Drawing
Imports Grasshopper.Kernel
Imports Rhino
Imports Rhino.Geometry


Namespace VectorComponents
  Public Class Component_UnitVectorX
    Inherits GH_Component

    Sub New()
      MyBase.New("Unit X", "X", _
                 "Unit vector parallel to the world {x} axis.", _
                 "Vector", "Vector" _
                )
    End Sub

    Protected Overrides Sub RegisterInputParams(ByVal pManager As GH_InputParamManager)
      ' The default of 1.0 means an unconnected input yields exactly the unit vector (1, 0, 0).
      pManager.AddNumberParameter("Factor", "F", "Unit multiplication", GH_ParamAccess.item, 1.0)
    End Sub

    Protected Overrides Sub RegisterOutputParams(ByVal pManager As GH_OutputParamManager)
      pManager.AddVectorParameter("Unit vector", "V", "World {x} vector", GH_ParamAccess.item)
    End Sub

    Protected Overrides Sub SolveInstance(ByVal DA As IGH_DataAccess)
      Dim factor As Double = Double.NaN
      If Not DA.GetData(0, factor) Then Return
      ' NaN, infinity and Rhino's unset value are rejected here, so no invalid vector is ever
      ' emitted for this iteration.
      If Not RhinoMath.IsValidDouble(factor) Then Return
      ' Scaling keeps the sign, so a factor of -2.5 gives (-2.5, 0, 0).
      DA.SetData(0, Vector3d.XAxis * factor)
    End Sub

    Protected Overrides ReadOnly Property Icon() As Bitmap
      Get
        Return My.Resources.UnitVectorX_24x24
      End Get
    End Property

    Public Overrides ReadOnly Property ComponentGuid() As Guid
      Get
        Return New Guid("{79F9FBB3-8F1D-4d9a-88A9-F7961B1012CD}")
      End Get
    End Property

    Public Overrides ReadOnly Property Exposure() As GH_Exposure
      Get
        Return GH_Exposure.secondary + GH_Exposure.obscure
      End Get
    End Property
  End Class
End Namespace
