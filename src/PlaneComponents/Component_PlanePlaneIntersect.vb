Imports System
Imports System.Drawing
Imports Grasshopper.Kernel
Imports Rhino.Geometry
Imports Rhino.Geometry.Intersect
Imports Grasshopper.GUI.Canvas


Namespace PlaneComponents
''' <summary>
''' Intersects two planes and outputs their common line.
''' </summary>
Public Class Component_PlanePlaneIntersect
  Inherits Grasshopper.Kernel.GH_Component
  ''' <summary>
  ''' Initializes a new instance of the Component_PlanePlaneIntersect class.
  ''' </summary>
  Public Sub New()
    ' This component sits under Intersect and Mathematical, not under Vector and Plane like the
    ' others in this namespace.
    MyBase.New("Plane | Plane", _
               "PPX", _
               "Solve the intersection event of two planes.", _
               "Intersect", _
               "Mathematical")
  End Sub
  ''' <summary>
  ''' Registers all the input parameters for this component.
  ''' </summary>
  Protected Overrides Sub RegisterInputParams(ByVal pManager As GH_Component.GH_InputParamManager)
    pManager.AddPlaneParameter("Plane A", "A", "First plane", GH_ParamAccess.item)
    pManager.AddPlaneParameter("Plane B", "B", "Second plane", GH_ParamAccess.item)
  End Sub
  ''' <summary>
  ''' Registers all the output parameters for this component.
  ''' </summary>
  Protected Overrides Sub RegisterOutputParams(ByVal pManager As GH_Component.GH_OutputParamManager)
    pManager.AddLineParameter("Line", "L", "Intersection line", GH_ParamAccess.item)
  End Sub
  ''' <summary>
  ''' This is the method that actually does the work.
  ''' </summary>
  ''' <param name="iData">The DA object is used to retrieve from inputs and store in outputs.</param>
  Protected Overrides Sub SolveInstance(ByVal iData As Grasshopper.Kernel.IGH_DataAccess)
    Dim P0 = Plane.Unset
    Dim P1 = Plane.Unset

    If iData.GetData(0, P0) Then
      If iData.GetData(1, P1) Then
        If P0.IsValid Then
          If P1.IsValid Then

            ' When PlanePlane returns False, for example for parallel planes, nothing is written.
            ' The output stays empty instead of holding a default line.
            Dim L As Line = Nothing
            If Intersection.PlanePlane(P0, P1, L) Then _
              iData.SetData(0, L)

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
      Return My.Resources.PlanePlaneIntersection_24x24
    End Get
  End Property
  ''' <summary>
  ''' Gets the globally unique ID of this component.
  ''' </summary>
  Public Overrides ReadOnly Property ComponentGuid As System.Guid
    Get
      Return New Guid("{290CF9C4-0711-4704-851E-4C99E3343AC5}")
    End Get
  End Property

End Class
  End Namespace
