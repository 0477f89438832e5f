Imports Grasshopper.Kernel

Namespace DivisionComponents
''' <summary>
''' Returns a number of frames over a given curve
''' </summary>
Public Class Component_CurveFrames
    Inherits GH_Component
    Implements IGH_InitCodeAware

    ''' <summary>
    ''' Creates a new instance of the curve frames component
    ''' </summary>
    Public Sub New()
        MyBase.New("Curve Frames", "Frames", "Generate a number of equally spaced curve frames.", "Curve", "Division")
    End Sub
    ''' <summary>
    ''' Assigns the init code to the count input
    ''' </summary>
    Public Sub SetInitCode(code As String) Implements IGH_InitCodeAware.SetInitCode
        ' Index 1 is the Count input.
        MyBase.AssignInitCodeToInputParameter(1, code)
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
        pManager.AddPlaneParameter("Frames", "F", "Curve frames", GH_ParamAccess.list)
        pManager.AddNumberParameter("Parameters", "t", "Parameter values at division points", GH_ParamAccess.list)
    End Sub
    ''' <summary>
    ''' Solves the component
    ''' </summary>
    Protected Overrides Sub SolveInstance(DA As IGH_DataAccess)
        Dim crv As Rhino.Geometry.Curve = Nothing
        Dim count As Integer = -1

        ' A count of zero or less produces no output at all.
        If (DA.GetData(0, crv) AndAlso DA.GetData(1, count) AndAlso count > 0) Then
            Dim parameters() As Double = crv.DivideByCount(count, True)
            ' A failed division leaves both outputs unset.
            If (parameters IsNot Nothing) Then
                Dim planeList As New List(Of Rhino.Geometry.Plane)()
                Dim paramList As New List(Of Double)()

                For Each t As Double In parameters
                    Dim frame As Rhino.Geometry.Plane
                    ' Every parameter gets a plane, from FrameAt or from the fallback below, so
                    ' planes and parameters stay aligned one to one.
                    If (crv.FrameAt(t, frame)) Then
                        planeList.Add(frame)
                        paramList.Add(t)
                    Else
                        Dim tangent As Rhino.Geometry.Vector3d = crv.TangentAt(t)
                        Dim normal As Rhino.Geometry.Vector3d = Rhino.Geometry.Vector3d.ZAxis
                        ' A tangent parallel to world Z, up or down, switches the helper axis to
                        ' world X.
                        If (tangent.IsParallelTo(normal) <> 0) Then normal = Rhino.Geometry.Vector3d.XAxis
                        ' The cross product is perpendicular to the tangent and serves as the
                        ' plane's Y direction. For example, tangent (1,0,0) crossed with (0,0,1)
                        ' gives (0,-1,0).
                        normal = Rhino.Geometry.Vector3d.CrossProduct(tangent, normal)
                        normal.Unitize()

                        ' Plane X follows the tangent and Y the cross product from above.
                        frame = New Rhino.Geometry.Plane(crv.PointAt(t), tangent, normal)
                        planeList.Add(frame)
                        paramList.Add(t)
                    End If
                Next

                DA.SetDataList(0, planeList)
                DA.SetDataList(1, paramList)
            End If
        End If
    End Sub
    ''' <summary>
    ''' The exposure of the component
    ''' </summary>
    Public Overrides ReadOnly Property Exposure As GH_Exposure
        Get
            Return GH_Exposure.tertiary Or GH_Exposure.obscure
        End Get
    End Property
    ''' <summary>
    ''' Provides an Icon for the component.
    ''' </summary>
    Protected Overrides ReadOnly Property Icon As System.Drawing.Bitmap
        Get
            Return My.Resources.CurveFrames_24x24
        End Get
    End Property
    ''' <summary>
    ''' Gets the unique ID for this component. Do not change this ID after release.
    ''' </summary>
    Public Overrides ReadOnly Property ComponentGuid As Guid
        Get
            Return New Guid("{0E94542A-2E46-4793-9F98-2200B06B28F4}")
        End Get
    End Property
End Class
End Namespace
