Imports System
Imports System.Drawing
Imports Grasshopper.Kernel
Imports Rhino.Geometry


Namespace PlaneComponents
''' <summary>
''' Shifts a plane along its own Z-axis by a signed distance. The axes stay the same.
''' </summary>
Public Class Component_PlaneOffset
  Inherits Grasshopper.Kernel.GH_Component
  ''' <summary>
  ''' Initializes a new instance of the Component_PlaneOffset class.
  ''' </summary>
  Public Sub New()
    MyBase.New("Plane Offset", _
               "Pl Offset", _
               "Offset a plane.", _
               "Vector", _
               "Plane")
  End Sub
  ''' <summary>
  ''' Registers all the input parameters for this component.
  ''' </summary>
  Protected Overrides Sub RegisterInputParams(pManager As GH_Component.GH_InputParamManager)
    pManager.AddPlaneParameter("Base Plane", "P", "Base plane for offset", GH_ParamAccess.item, Rhino.Geometry.Plane.WorldXY)
    pManager.AddNumberParameter("Offset", "O", "Offset distance (along base plane z-axis", GH_ParamAccess.item, 1.0)
  End Sub
  ''' <summary>
  ''' Registers all the output parameters for this component.
  ''' </summary>
  Protected Overrides Sub RegisterOutputParams(pManager As GH_Component.GH_OutputParamManager)
    pManager.AddPlaneParameter("Plane", "Pl", "Offset plane", GH_ParamAccess.item)
  End Sub
  ''' <summary>
  ''' This is the method that actually does the work.
  ''' </summary>
  ''' <param name="DA">The DA object is used to retrieve from inputs and store in outputs.</param>
  Protected Overrides Sub SolveInstance(ByVal DA As Grasshopper.Kernel.IGH_DataAccess)
    Dim P = Plane.Unset
    ' Starts as NaN, so a value that was never read is rejected by IsValidDouble below.
    Dim O As Double = Double.NaN

    If DA.GetData(0, P) Then
      If DA.GetData(1, O) Then
        If P.IsValid Then
            ' An invalid distance writes nothing, so no plane with a broken origin is output.
            If Rhino.RhinoMath.IsValidDouble(O) Then


          ' A valid plane has a unit Z-axis, so O is the actual distance moved. Negative values
          ' move against Z. For example, WorldXY with O = 2.5 gives origin (0,0,2.5).
          P.Origin = P.Origin + P.ZAxis * O

          DA.SetData(0, P)

              End If
        End If
      End If
    End If

  End Sub
  ''' <summary>
  ''' Gets the Exposure of the component, i.e. where it shows up.
  ''' </summary>
  Public Overrides ReadOnly Property Exposure As GH_Exposure
    Get
      Return GH_Exposure.secondary Or GH_Exposure.obscure
    End Get
  End Property
  ''' <summary>
  ''' Gets the icon of the component.
  ''' </summary>
  Protected Overrides ReadOnly Property Icon As System.Drawing.Bitmap
    Get
      Return My.Resources.PlaneOffset_24x24
    End Get
  End Property
  ''' <summary>
  ''' Gets the globally unique ID of this component.
  ''' </summary>
  Public Overrides ReadOnly Property ComponentGuid As System.Guid
    Get
      Return New Guid("{3A0C7BDA-3D22-4588-8BAB-03F57A52A6EA}")
    End Get
  End Property
End Class
End Namespace
