' Rescales a vector to a chosen length while keeping its direction. The class implements
' IGH_InitCodeAware, so text typed when the component is placed is sent to an input through
' SetInitCode. SolveInstance then runs once per pair of vector and amplitude.
Imports Grasshopper
Imports Grasshopper.Kernel
Imports Grasshopper.Kernel.Parameters
Imports Rhino
Imports Rhino.Geometry

Namespace VectorComponents

Public Class Component_VectorAmplitude
    Inherits GH_Component
    Implements IGH_InitCodeAware

#Region " Constructor "
  Public Sub New()
    MyBase.New("Amplitude", "Amp", _
             "Set the amplitude (length) of a vector.", _
             "Vector", "Vector")
  End Sub
#End Region

#Region " InitCodeAware "
  Public Sub SetInitCode(code As String) Implements IGH_InitCodeAware.SetInitCode
    ' Index 1 is the Amplitude input, so the init code sets the target length and leaves the
    ' vector input alone.
    MyBase.AssignInitCodeToInputParameter(1, code)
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
      Return My.Resources.VectorAmplitude_24x24
    End Get
  End Property
  Public Overrides ReadOnly Property ComponentGuid As Guid
    Get
      Return New Guid("{6EC39468-DAE7-4ffa-A766-F2AB22A2C62E}")
    End Get
  End Property
#End Region


#Region " Inputs/outputs "
  Protected Overrides Sub RegisterInputParams(pManager As Kernel.GH_Component.GH_InputParamManager)
    pManager.AddVectorParameter("Vector", "V", "Base vector", GH_ParamAccess.item)
    ' With the default of 1.0, an unconnected amplitude produces the unit vector in the same
    ' direction.
    pManager.AddNumberParameter("Amplitude", "A", "Amplitude (length) value", GH_ParamAccess.item, 1.0)
  End Sub
  Protected Overrides Sub RegisterOutputParams(pManager As Kernel.GH_Component.GH_OutputParamManager)
    pManager.AddVectorParameter("Vector", "V", "Resulting vector", GH_ParamAccess.item)
  End Sub
#End Region

#Region " Solver "

  Protected Overrides Sub SolveInstance(DA As Kernel.IGH_DataAccess)
    Dim _vector As Vector3d = Vector3d.Unset
    Dim _amplitude As Double = Double.NaN
    ' An invalid vector or a non-finite amplitude leaves the output empty for this iteration.
    If DA.GetData(0, _vector) AndAlso DA.GetData(1, _amplitude) AndAlso _vector.IsValid AndAlso _
                RhinoMath.IsValidDouble(_amplitude) Then
      ' The vector is unitized first so that the multiplication sets its length directly. (0,3,4)
      ' becomes (0,0.6,0.8), and an amplitude of 10 then gives (0,6,8). A negative amplitude also
      ' flips the direction.
      _vector.Unitize()
      _vector *= _amplitude
      DA.SetData(0, _vector)
    End If
  End Sub
#End Region

End Class
End Namespace
