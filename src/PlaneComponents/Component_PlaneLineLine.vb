Imports System
Imports System.Drawing
Imports Grasshopper.Kernel
Imports Rhino.Geometry


Namespace PlaneComponents
''' <summary>
''' Builds a plane with its origin at the start of A and its X-axis along A. B contributes only its
''' direction, which sets the Y side.
''' </summary>
Public Class Component_PlaneLineLine
  Inherits Grasshopper.Kernel.GH_Component
  ''' <summary>
  ''' Initializes a new instance of the Component_PlaneLineLine class.
  ''' </summary>
  Public Sub New()
    MyBase.New("Line + Line", _
               "LnLn", _
               "Create a plane from two line segments.", _
               "Vector", _
               "Plane")
  End Sub
  ''' <summary>
  ''' Registers all the input parameters for this component.
  ''' </summary>
  Protected Overrides Sub RegisterInputParams(ByVal pManager As GH_Component.GH_InputParamManager)
    pManager.AddLineParameter("Line A", "A", "First line constraint. Plane origin will be at line start.", GH_ParamAccess.item)
    pManager.AddLineParameter("Line B", "B", "Second line constraint. Line B should be co-planar with but not parallel to Line A.", GH_ParamAccess.item)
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
    Dim A As Line = Line.Unset
    Dim B As Line = Line.Unset

    If DA.GetData(0, A) Then
      If DA.GetData(1, B) Then
        If A.IsValid Then
          If B.IsValid Then
            ' A line of zero length has no direction, so either one would leave the plane
            ' undefined.
            If A.Length < 1.0E-32 OrElse B.Length < 1.0E-32 Then
              AddRuntimeMessage(GH_RuntimeMessageLevel.Error, "Line length is near zero, plane orientation is undefined")
              Return
            End If

            ' B is rejected only when both of its end points lie on the infinite extension of A.
            ' For example, A (0,0,0)-(1,0,0) and B (3,0,0)-(4,0,0) are rejected.
            If A.DistanceTo(B.From, False) < 1.0E-32 AndAlso
          A.DistanceTo(B.To, False) < 1.0E-32 Then
              AddRuntimeMessage(GH_RuntimeMessageLevel.Error, "Lines are co-linear, plane orientation is undefined")
              Return
            End If

            ' B's position is ignored here. Reversing B flips the Y side and with it the plane
            ' normal.
            Dim pl As New Plane(A.From, A.Direction, B.Direction)
            ' Parallel directions span no plane.
            If Not pl.IsValid Then
              AddRuntimeMessage(GH_RuntimeMessageLevel.Error, "Lines are parallel, plane orientation is undefined")
              Return
            End If
            DA.SetData(0, pl)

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
      Return My.Resources.PlaneLineLine_24x24
    End Get
  End Property
  ''' <summary>
  ''' Gets the globally unique ID of this component.
  ''' </summary>
  Public Overrides ReadOnly Property ComponentGuid As System.Guid
    Get
      Return New Guid("{D788AD7F-6D68-4106-8B2F-9E55E6E107C0}")
    End Get
  End Property
End Class
End Namespace
