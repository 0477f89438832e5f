Imports System
Imports System.Drawing
Imports Grasshopper.Kernel
Imports Rhino.Geometry


Namespace PlaneComponents
''' <summary>
''' Builds a plane from an origin and a normal vector. Only the Z direction is set here. The X and Y
''' axes come from the Plane constructor.
''' </summary>
Public Class Component_PlaneNormal
  Inherits Grasshopper.Kernel.GH_Component
  ''' <summary>
  ''' Initializes a new instance of the Component_PlaneNormal class.
  ''' </summary>
  Public Sub New()
    MyBase.New("Plane Normal", _
               "Pl", _
               "Create a plane perpendicular to a vector.", _
               "Vector", _
               "Plane")
  End Sub
  ''' <summary>
  ''' Registers all the input parameters for this component.
  ''' </summary>
  Protected Overrides Sub RegisterInputParams(pManager As GH_Component.GH_InputParamManager)
    ' With both defaults, an unconnected component gives a plane through the world origin, normal
    ' to world Z.
    pManager.AddPointParameter("Origin", "O", "Origin of plane", GH_ParamAccess.item, Rhino.Geometry.Point3d.Origin)
    pManager.AddVectorParameter("Z-Axis", "Z", "Z-Axis direction of plane", GH_ParamAccess.item, Rhino.Geometry.Vector3d.ZAxis)
  End Sub
  ''' <summary>
  ''' Registers all the output parameters for this component.
  ''' </summary>
  Protected Overrides Sub RegisterOutputParams(pManager As GH_Component.GH_OutputParamManager)
    pManager.AddPlaneParameter("Plane", "P", "Plane definition", GH_ParamAccess.item)
  End Sub
  ''' <summary>
  ''' This is the method that actually does the work.
  ''' </summary>
  ''' <param name="DA">The DA object is used to retrieve from inputs and store in outputs.</param>
  Protected Overrides Sub SolveInstance(ByVal DA As Grasshopper.Kernel.IGH_DataAccess)
    Dim O As Point3d = Point3d.Unset
    Dim A As Vector3d = Vector3d.Unset

    If DA.GetData(0, O) Then
      If DA.GetData(1, A) Then
        If O.IsValid Then
          If A.IsValid Then

            ' The in-plane rotation cannot be controlled here. Construct Plane is the component
            ' that takes an X-axis.
            DA.SetData(0, New Plane(O, A))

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
      Return GH_Exposure.secondary
    End Get
  End Property
  ''' <summary>
  ''' Gets the icon of the component.
  ''' </summary>
  Protected Overrides ReadOnly Property Icon As System.Drawing.Bitmap
    Get
      Return My.Resources.PlaneZ_24x24
    End Get
  End Property
  ''' <summary>
  ''' Gets the globally unique ID of this component.
  ''' </summary>
  Public Overrides ReadOnly Property ComponentGuid As System.Guid
    Get
      Return New Guid("{CFB6B17F-CA82-4f5d-B604-D4F69F569DE3}")
    End Get
  End Property
End Class
End Namespace
