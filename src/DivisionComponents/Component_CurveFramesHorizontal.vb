Imports Grasshopper.Kernel
Imports System.Drawing
Imports Rhino.Geometry

Namespace DivisionComponents
''' <summary>
''' Returns a number of frames over a given curve, rotated horizontally.
''' </summary>
Public Class Component_CurveFramesHorizontal
    Inherits GH_Component

    ''' <summary>
    ''' Creates a new instance of the horizontal frames component
    ''' </summary>
    Public Sub New()
        MyBase.New("Horizontal Frames", "HFrames", "Generate a number of equally spaced, horizontally aligned curve frames.", "Curve", "Division")
    End Sub
    ''' <summary>
    ''' Registers all input parameters.
    ''' </summary>
    Protected Overrides Sub RegisterInputParams(pManager As GH_Component.GH_InputParamManager)
        pManager.AddCurveParameter("Curve", "C", "Curve to divide", GH_ParamAccess.item)
        pManager.AddIntegerParameter("Count", "N", "Number of segments", GH_ParamAccess.item, 10)
    End Sub
    ''' <summary>
    ''' Registers all output parameters.
    ''' </summary>
    Protected Overrides Sub RegisterOutputParams(pManager As GH_Component.GH_OutputParamManager)
        pManager.AddPlaneParameter("Frames", "F", "Curvature frames", GH_ParamAccess.list)
        pManager.AddNumberParameter("Parameters", "t", "Parameter values at division points", GH_ParamAccess.list)
    End Sub
    ''' <summary>
    ''' Solves the component
    ''' </summary>
    Protected Overrides Sub SolveInstance(DA As IGH_DataAccess)
        Dim crv As Rhino.Geometry.Curve = Nothing
        Dim count As Integer = -1

        ' A count of zero or less produces no output.
        If (DA.GetData(0, crv) AndAlso DA.GetData(1, count) AndAlso count > 0) Then
            Dim rng() As Double = crv.DivideByCount(count, True)
            Dim frm As New List(Of Types.GH_Plane)()
            Dim prm As New List(Of Types.GH_Number)()

            If (rng IsNot Nothing) Then
                For Each t As Double In rng
                    Dim tangent As Vector3d = crv.TangentAt(t)
                    ' Dropping Z keeps the frame's X axis horizontal.
                    tangent.Z = 0
                    ' A vertical tangent flattens to zero and fails to unitize; that parameter is
                    ' skipped. Frames and parameters then stay aligned with each other but can be
                    ' fewer than the division parameters.
                    If (tangent.Unitize()) Then
                        ' World Z crossed with the horizontal tangent gives a horizontal Y axis;
                        ' for example, tangent (1,0,0) gives (0,1,0). The plane normal is
                        ' therefore always +Z.
                        Dim normal As Vector3d = Vector3d.CrossProduct(Vector3d.ZAxis, tangent)
                        Dim frame As Plane = New Plane(crv.PointAt(t), tangent, normal)

                        frm.Add(New Types.GH_Plane(frame))
                        prm.Add(New Types.GH_Number(t))
                    End If
                Next
            End If

            ' Empty lists are still written when the division fails.
            DA.SetDataList(0, frm)
            DA.SetDataList(1, prm)
        End If
    End Sub
    ''' <summary>
    ''' The exposure of the component
    ''' </summary>
    Public Overrides ReadOnly Property Exposure As GH_Exposure
        Get
            Return GH_Exposure.tertiary
        End Get
    End Property
    ''' <summary>
    ''' Provides an Icon for the component.
    ''' </summary>
    Protected Overrides ReadOnly Property Icon As System.Drawing.Bitmap
        Get
            Return My.Resources.CurveFramesHorizontal_24x24
        End Get
    End Property
    ''' <summary>
    ''' Gets the unique ID for this component. Do not change this ID after release.
    ''' </summary>
    Public Overrides ReadOnly Property ComponentGuid As Guid
        Get
            Return New Guid("{8D058945-CE47-4e7c-82AF-3269295D7890}")
        End Get
    End Property
End Class
End Namespace
