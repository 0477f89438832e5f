' Builds a vector from three numbers and also reports its length. Grasshopper calls
' RegisterInputParams and RegisterOutputParams once to lay out the slots. It then calls
' SolveInstance once per matched set of X, Y and Z items. The solver reads and writes by slot
' index, so the order of the register calls must match the indices used in SolveInstance.
Imports Grasshopper
Imports Grasshopper.Kernel
Imports Grasshopper.Kernel.Parameters
Imports Grasshopper.Kernel.Types
Imports Rhino
Imports Rhino.Geometry

Namespace VectorComponents

Public Class Component_ConstructVector
  Inherits GH_Component

#Region " Properties "
  Public Overrides ReadOnly Property Exposure As GH_Exposure
    Get
      Return GH_Exposure.primary
    End Get
  End Property
  Protected Overrides ReadOnly Property Icon As Drawing.Bitmap
    Get
      Return My.Resources.VectorFromXYZ_24x24
    End Get
  End Property
  Public Overrides ReadOnly Property ComponentGuid As Guid
    Get
      ' The GUID identifies this component type in saved definitions, and files that already use
      ' the component look it up by this value.
      Return New Guid("{56B92EAB-D121-43f7-94D3-6CD8F0DDEAD8}")
    End Get
  End Property
  Public Overrides ReadOnly Property Keywords As System.Collections.Generic.IEnumerable(Of String)
    Get
      ' Extra text that the component search matches besides the component's name.
      Return {"XYZ"}
    End Get
  End Property
#End Region

#Region " Constructor "
  Public Sub New()
    MyBase.New("Vector XYZ", "Vec", _
              "Create a vector from {xyz} components.", _
              "Vector", "Vector")
  End Sub
#End Region

#Region " Inputs/outputs "
  Protected Overrides Sub RegisterInputParams(pManager As Kernel.GH_Component.GH_InputParamManager)
    ' Each coordinate defaults to 0.0, so an unconnected input adds nothing, and three empty
    ' inputs give a zero vector of length 0.
    pManager.AddNumberParameter("X component", "X", "Vector {x} component", GH_ParamAccess.item, 0.0)
    pManager.AddNumberParameter("Y component", "Y", "Vector {y} component", GH_ParamAccess.item, 0.0)
    pManager.AddNumberParameter("Z component", "Z", "Vector {z} component", GH_ParamAccess.item, 0.0)
  End Sub
  Protected Overrides Sub RegisterOutputParams(pManager As Kernel.GH_Component.GH_OutputParamManager)
    pManager.AddVectorParameter("Vector", "V", "Vector construct", GH_ParamAccess.item)
    pManager.AddNumberParameter("Length", "L", "Vector length", GH_ParamAccess.item)
  End Sub
#End Region

#Region " Solver "
  Protected Overrides Sub SolveInstance(DA As Kernel.IGH_DataAccess)
    ' The NaN seeds fail IsValidDouble below, so a value that is never read cannot pass as a real
    ' coordinate.
    Dim _x As Double = Double.NaN
    Dim _y As Double = Double.NaN
    Dim _z As Double = Double.NaN
    ' A missing value, NaN, infinity or RhinoMath unset value leaves both outputs empty for this
    ' iteration. For X=3, Y=4, Z=0 the solver emits (3,4,0) and length 5.
    If DA.GetData(0, _x) AndAlso DA.GetData(1, _y) AndAlso DA.GetData(2, _z) AndAlso _
              RhinoMath.IsValidDouble(_x) AndAlso RhinoMath.IsValidDouble(_y) AndAlso RhinoMath.IsValidDouble(_z) Then
      Dim _v As New Vector3d(_x, _y, _z)
      DA.SetData(0, _v)
      DA.SetData(1, _v.Length)
    End If
  End Sub
#End Region

End Class
End Namespace
