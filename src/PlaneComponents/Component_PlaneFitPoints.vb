Imports System
Imports System.Drawing
Imports System.Collections.Generic
Imports Grasshopper.Kernel
Imports Grasshopper.Kernel.Types
Imports Rhino.Geometry


Namespace PlaneComponents
''' <summary>
''' Fits a plane through a list of points and reports the largest distance from any point to that
''' plane.
''' </summary>
Public Class Component_PlaneFitPoints
  Inherits Grasshopper.Kernel.GH_Component
  ''' <summary>
  ''' Initializes a new instance of the Component_PlaneFitPoints class.
  ''' </summary>
  Public Sub New()
    MyBase.New("Plane Fit", _
               "PlFit", _
               "Fit a plane through a set of points.", _
               "Vector", _
               "Plane")
  End Sub
  ''' <summary>
  ''' Registers all the input parameters for this component.
  ''' </summary>
  Protected Overrides Sub RegisterInputParams(ByVal pManager As GH_Component.GH_InputParamManager)
    pManager.AddPointParameter("Points", "P", "Points to fit", GH_ParamAccess.list)
  End Sub
  ''' <summary>
  ''' Registers all the output parameters for this component.
  ''' </summary>
  Protected Overrides Sub RegisterOutputParams(ByVal pManager As GH_Component.GH_OutputParamManager)
    pManager.AddPlaneParameter("Plane", "Pl", "Plane definition", GH_ParamAccess.item)
    pManager.AddNumberParameter("Deviation", "dx", "Maximum deviation between points and plane", GH_ParamAccess.item)
  End Sub
  ''' <summary>
  ''' This is the method that actually does the work.
  ''' </summary>
  ''' <param name="DA">The DA object is used to retrieve from inputs and store in outputs.</param>
  Protected Overrides Sub SolveInstance(ByVal DA As Grasshopper.Kernel.IGH_DataAccess)
    Dim Gpts As New List(Of GH_Point)

    If DA.GetDataList(0, Gpts) Then
      ' In VB an Integer in an If converts to Boolean, so an empty list skips the whole body and
      ' writes nothing.
      If Gpts.Count Then
        Dim pts As New Rhino.Collections.Point3dList(Gpts.Count)

        For p As Integer = 0 To Gpts.Count - 1
          ' Null entries and invalid points are dropped. Only the remaining points take part in
          ' the fit.
          If Gpts(p) IsNot Nothing Then
            If Gpts(p).IsValid Then
              pts.Add(Gpts(p).Value)
            End If
          End If
        Next

        If pts.Count = 0 Then
          AddRuntimeMessage(GH_RuntimeMessageLevel.Error, "Insufficient points supplied")
          Return
        End If

        ' A single point leaves nothing to fit. A plane parallel to WorldXY is placed at that
        ' point, and no deviation is written.
        If pts.Count = 1 Then
          DA.SetData(0, New Plane(pts(0), Vector3d.XAxis, Vector3d.YAxis))
          Return
        End If

        Dim deviation As Double
        Dim pl As Plane

        ' Inconclusive and Failure results only add a message. The plane and the deviation are
        ' still written below.
        Select Case (Plane.FitPlaneToPoints(pts, pl, deviation))
          Case Rhino.Geometry.PlaneFitResult.Inconclusive
            AddRuntimeMessage(GH_RuntimeMessageLevel.Warning, "Plane fitting was inconclusive")
          Case Rhino.Geometry.PlaneFitResult.Failure
            AddRuntimeMessage(GH_RuntimeMessageLevel.Error, "Plane could not be fitted")
        End Select

        DA.SetData(0, pl)
        ' Rounding to 9 decimals makes floating-point residue show as zero. For example, 3.2E-15
        ' becomes 0.
        DA.SetData(1, Math.Round(deviation, 9))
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
      Return My.Resources.PlaneFit_24x24
    End Get
  End Property
  ''' <summary>
  ''' Gets the globally unique ID of this component.
  ''' </summary>
  Public Overrides ReadOnly Property ComponentGuid As System.Guid
    Get
      Return New Guid("{33BFC73C-19B2-480b-81E6-F3523A012EA6}")
    End Get
  End Property
End Class
End Namespace
