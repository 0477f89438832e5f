Imports System
Imports System.Drawing
Imports Grasshopper.Kernel
Imports Rhino.Geometry


Namespace PlaneComponents
''' <summary>
''' Builds a plane with its origin at the line start and its X-axis along the line. The point
''' decides which side the Y-axis points to.
''' </summary>
Public Class Component_PlaneLinePoint
  Inherits Grasshopper.Kernel.GH_Component
  ''' <summary>
  ''' Initializes a new instance of the Component_PlaneLinePoint class.
  ''' </summary>
  Public Sub New()
    MyBase.New("Line + Pt", _
               "LnPt", _
               "Create a plane from a line and a point.", _
               "Vector", _
               "Plane")
  End Sub
  ''' <summary>
  ''' Registers all the input parameters for this component.
  ''' </summary>
  Protected Overrides Sub RegisterInputParams(ByVal pManager As GH_Component.GH_InputParamManager)
    pManager.AddLineParameter("Line", "L", "Line constraint. Plane origin will be at line startpoint. Plane x-axis will be parallel to line direction.", GH_ParamAccess.item)
    pManager.AddPointParameter("Point", "P", "Point on plane. Point must not be co-linear with line.", GH_ParamAccess.item)
  End Sub
  ''' <summary>
  ''' Registers all the output parameters for this component.
  ''' </summary>
  Protected Overrides Sub RegisterOutputParams(ByVal pManager As GH_Component.GH_OutputParamManager)
    pManager.AddPlaneParameter("Plane", "Pl", "Plane definition", GH_ParamAccess.item)
  End Sub
  ''' <summary>
  ''' This is the method that actually does the work.
  ''' </summary>
  ''' <param name="DA">The DA object is used to retrieve from inputs and store in outputs.</param>
  Protected Overrides Sub SolveInstance(ByVal DA As Grasshopper.Kernel.IGH_DataAccess)
    Dim L As Line = Line.Unset
    Dim P As Point3d = Point3d.Unset

    If DA.GetData(0, L) Then
      If DA.GetData(1, P) Then
        If L.IsValid Then
          If P.IsValid Then
            ' A zero-length line gives no X direction.
            If L.Length < 1.0E-32 Then
              AddRuntimeMessage(GH_RuntimeMessageLevel.Error, "Line length is near zero, plane orientation is undefined")
              Return
            End If

            ' Passing False measures to the infinite line rather than the segment. So a point on
            ' the line's extension is rejected too. For example, line (0,0,0)-(1,0,0) and point
            ' (5,0,0) give distance 0.
            If L.DistanceTo(P, False) < 1.0E-32 Then
              AddRuntimeMessage(GH_RuntimeMessageLevel.Error, "Line and point are co-linear, plane orientation is undefined")
              Return
            End If

            ' This is the same three-point form as Plane 3Pt, with L.From as the origin and L.To
            ' as the X-direction point.
            DA.SetData(0, New Plane(L.From, L.To, P))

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
      Return My.Resources.PlaneLinePoint_24x24
    End Get
  End Property
  ''' <summary>
  ''' Gets the globally unique ID of this component.
  ''' </summary>
  Public Overrides ReadOnly Property ComponentGuid As System.Guid
    Get
      Return New Guid("{CCC3F2FF-C9F6-45f8-AA30-8A924A9BDA36}")
    End Get
  End Property
End Class
End Namespace
