Imports System
Imports System.Drawing
Imports Grasshopper.Kernel
Imports Rhino.Geometry


Namespace PlaneComponents
''' <summary>
''' Builds a plane through three points. A becomes the origin, B sets the X direction, and C picks
''' the side of the Y-axis.
''' </summary>
Public Class Component_Plane3Pt
  Inherits Grasshopper.Kernel.GH_Component
  ''' <summary>
  ''' Initializes a new instance of the Component_Plane3Pt class.
  ''' </summary>
  Public Sub New()
    MyBase.New("Plane 3Pt", _
               "Pl 3Pt", _
               "Create a plane through three points.", _
               "Vector", _
               "Plane")
  End Sub
  ''' <summary>
  ''' Registers all the input parameters for this component.
  ''' </summary>
  Protected Overrides Sub RegisterInputParams(pManager As GH_Component.GH_InputParamManager)
    ' None of the three inputs has a default, so all three points must be supplied.
    pManager.AddPointParameter("Point A", "A", "Origin point", GH_ParamAccess.item)
    pManager.AddPointParameter("Point B", "B", "X-direction point", GH_ParamAccess.item)
    pManager.AddPointParameter("Point C", "C", "Orientation point", GH_ParamAccess.item)
  End Sub
  ''' <summary>
  ''' Registers all the output parameters for this component.
  ''' </summary>
  Protected Overrides Sub RegisterOutputParams(pManager As GH_Component.GH_OutputParamManager)
    pManager.AddPlaneParameter("Plane", "Pl", "Plane definition", GH_ParamAccess.item)
  End Sub
  ''' <summary>
  ''' This is the method that actually does the work.
  ''' </summary>
  ''' <param name="DA">The DA object is used to retrieve from inputs and store in outputs.</param>
  Protected Overrides Sub SolveInstance(ByVal DA As Grasshopper.Kernel.IGH_DataAccess)
    Dim A As Point3d = Point3d.Unset
    Dim B As Point3d = Point3d.Unset
    Dim C As Point3d = Point3d.Unset

    If DA.GetData(0, A) Then
      If DA.GetData(1, B) Then
        If DA.GetData(2, C) Then
          If A.IsValid Then
            If B.IsValid Then
              If C.IsValid Then

                ' The X-axis runs from A toward B. C only orients the Y-axis and need not sit at a
                ' right angle to AB. For example, A (0,0,0), B (2,0,0), C (1,3,0) give world X and
                ' world Z as the plane's X and Z axes.
                DA.SetData(0, New Plane(A, B, C))

              End If
            End If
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
      Return My.Resources.Plane3Pt_24x24
    End Get
  End Property
  ''' <summary>
  ''' Gets the globally unique ID of this component.
  ''' </summary>
  Public Overrides ReadOnly Property ComponentGuid As System.Guid
    Get
      Return New Guid("{C98A6015-7A2F-423c-BC66-BDC505249B45}")
    End Get
  End Property
End Class
End Namespace
