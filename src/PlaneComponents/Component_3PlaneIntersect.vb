Imports System
Imports System.Drawing
Imports Grasshopper.Kernel
Imports Rhino.Geometry
Imports Rhino.Geometry.Intersect


Namespace PlaneComponents
  ''' <summary>
  ''' Intersects three planes. It outputs their common point and the intersection line of each pair.
  ''' </summary>
  Public Class Component_3PlaneIntersect
    Inherits Grasshopper.Kernel.GH_Component
    ''' <summary>
    ''' Initializes a new instance of the Component_3PlaneIntersect class.
    ''' </summary>
    Public Sub New()
      MyBase.New("Plane | Plane | Plane", _
                 "3PX", _
                 "Solve the intersection events of three planes.", _
                 "Intersect", _
                 "Mathematical")

    End Sub
    ''' <summary>
    ''' Registers all the input parameters for this component.
    ''' </summary>
    Protected Overrides Sub RegisterInputParams(ByVal pManager As GH_Component.GH_InputParamManager)
      pManager.AddPlaneParameter("Plane A", "A", "First plane", GH_ParamAccess.item)
      pManager.AddPlaneParameter("Plane B", "B", "Second plane", GH_ParamAccess.item)
      pManager.AddPlaneParameter("Plane C", "C", "Third plane", GH_ParamAccess.item)
    End Sub
    ''' <summary>
    ''' Registers all the output parameters for this component.
    ''' </summary>
    Protected Overrides Sub RegisterOutputParams(ByVal pManager As GH_Component.GH_OutputParamManager)
      pManager.AddPointParameter("Point", "Pt", "Intersection point", GH_ParamAccess.item)
      ' SolveInstance writes outputs by index: 0 is the point, 1 is AB, 2 is AC and 3 is BC.
      ' Reordering these registrations requires matching changes to the SetData calls.
      pManager.AddLineParameter("Line AB", "AB", "Intersection line between A and B", GH_ParamAccess.item)
      pManager.AddLineParameter("Line AC", "AC", "Intersection line between A and C", GH_ParamAccess.item)
      pManager.AddLineParameter("Line BC", "BC", "Intersection line between B and C", GH_ParamAccess.item)
    End Sub
    ''' <summary>
    ''' This is the method that actually does the work.
    ''' </summary>
    ''' <param name="DA">The DA object is used to retrieve from inputs and store in outputs.</param>
    Protected Overrides Sub SolveInstance(ByVal DA As Grasshopper.Kernel.IGH_DataAccess)

      Dim P0 = Plane.Unset
      Dim P1 = Plane.Unset
      Dim P2 = Plane.Unset
      If DA.GetData(0, P0) Then
        If DA.GetData(1, P1) Then
          If DA.GetData(2, P2) Then
            ' If any one plane is invalid, all four outputs stay empty, including the pair lines
            ' that do not involve that plane.
            If P0.IsValid AndAlso P1.IsValid AndAlso P2.IsValid Then


              ' Each pair is solved on its own, so a parallel pair leaves only its own line output
              ' empty.
              Dim L01 As Line = Nothing
              If Intersection.PlanePlane(P0, P1, L01) Then
                DA.SetData(1, L01)
              End If

              Dim L02 As Line = Nothing
              If Intersection.PlanePlane(P0, P2, L02) Then
                DA.SetData(2, L02)
              End If

              Dim L12 As Line = Nothing
              If Intersection.PlanePlane(P1, P2, L12) Then
                DA.SetData(3, L12)
              End If


              ' The point is solved separately from the lines and can be missing while some lines
              ' exist. For example, with A parallel to B and C crossing both, AC and BC are
              ' written but AB and the point are not.
              Dim P As Point3d = Nothing
              If Intersection.PlanePlanePlane(P0, P1, P2, P) Then
                DA.SetData(0, P)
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
        Return GH_Exposure.secondary
      End Get
    End Property
    ''' <summary>
    ''' Gets the icon of the component.
    ''' </summary>
    Protected Overrides ReadOnly Property Icon As System.Drawing.Bitmap
      Get
        Return My.Resources.TriplePlaneIntersection_24x24
      End Get
    End Property
    ''' <summary>
    ''' Gets the globally unique ID of this component.
    ''' </summary>
    Public Overrides ReadOnly Property ComponentGuid As System.Guid
      Get
        Return New Guid("{F1EA5A4B-1A4F-4cf4-AD94-1ECFB9302B6E}")
      End Get
    End Property

  End Class
End Namespace
