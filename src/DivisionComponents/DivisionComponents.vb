' Grasshopper components that sample curves and surfaces. They produce perpendicular frames at
' evenly divided curve parameters, a single perpendicular frame at a chosen parameter, and grids
' of points, normals, uv coordinates or frames over a surface's parameter domain. Each
' SolveInstance reads its inputs in the order they were registered and returns with no output when
' an input is missing or a count is not positive. It then computes its results and writes each
' output by the index used in RegisterOutputParams. Classes with hidden exposure stay off the
' toolbar while their Guid keeps identifying them in saved definitions, so each Guid must stay
' fixed.
Imports System.Collections.Generic
Imports System.Drawing
Imports Rhino
Imports Rhino.DocObjects
Imports Rhino.Geometry
Imports Grasshopper.Kernel
Imports Grasshopper.Kernel.Types
Imports Grasshopper.Kernel.Data
Imports System.Linq

Namespace DivisionComponents
''' <summary>
''' Earlier perpendicular-frame routine. It divides the curve into N segments and places a plane at
''' each division point with the tangent as its normal, with nothing linking the rotation of
''' neighbouring frames.
''' </summary>
Public Class Component_CurvePerpendicular_OBSOLETE
    Inherits GH_Component

    Public Sub New()
        MyBase.New("Perp Frames [OBSOLETE]", "Frm", "OBSOLETE_COMPONENT replaced by a new Perpendicular frame routine", "Curve", "Util")
    End Sub

    Public Overrides ReadOnly Property Exposure As GH_Exposure
        Get
            Return GH_Exposure.hidden
        End Get
    End Property

    Protected Overrides ReadOnly Property Icon As System.Drawing.Bitmap
        Get
            Return Nothing
        End Get
    End Property

    Public Overrides ReadOnly Property ComponentGuid As System.Guid
        Get
            Return New Guid("{6DA4B70C-CE98-4d52-A2BB-2FADCCF39DA0}")
        End Get
    End Property

    Protected Overrides Sub RegisterInputParams(pManager As GH_Component.GH_InputParamManager)
        pManager.AddCurveParameter("Curve", "C", "Curve to divide", GH_ParamAccess.item)
        pManager.AddIntegerParameter("Number", "N", "Number of segments", GH_ParamAccess.item, 10)
    End Sub

    Protected Overrides Sub RegisterOutputParams(pManager As GH_Component.GH_OutputParamManager)
        pManager.AddPlaneParameter("Frames", "F", "Curvature frames", GH_ParamAccess.list)
        pManager.AddNumberParameter("Parameters", "t", "Parameter values at division points", GH_ParamAccess.list)
    End Sub

    Protected Overrides Sub SolveInstance(DA As IGH_DataAccess)
        Dim ghCurve As GH_Curve = Nothing
        Dim nDiv As Integer = -1
        If Not DA.GetData(0, ghCurve) Then Return
        If Not DA.GetData(1, nDiv) Then Return
        ' A null curve or a count of zero or less ends the solve silently with empty outputs.
        If ghCurve Is Nothing Or nDiv <= 0 Then Return

        ' Verify input data
        Dim crv As Curve = ghCurve.Value
        If crv Is Nothing Then
            AddRuntimeMessage(GH_RuntimeMessageLevel.Error, "Curve object could not be reconstructed")
            Return
        End If

        ' Solve division parameters and perpendicular frames
        Dim par As Double() = crv.DivideByCount(nDiv, True)
        If par Is Nothing Then Return
        Dim frames As New List(Of Plane)
        For Each t As Double In par
            ' Extract data
            Dim frm As New Plane(crv.PointAt(t), crv.TangentAt(t))

            ' Set data
            frames.Add(frm)
        Next
        DA.SetDataList(0, frames)
        ' Parameters go out in the same order as the frames, so index i of both outputs describes
        ' the same point.
        DA.SetDataList(1, par)
    End Sub
End Class

''' <summary>
''' Perpendicular frames at N equal divisions. With Align on, the frames come from the curve's own
''' perpendicular-frame solver. On closed curves, the twist between the first and last frames is
''' then spread along the list.
''' </summary>
Public Class Component_CurvePerpFrames
    Inherits GH_Component
    Implements IGH_InitCodeAware

    Public Sub New()
        MyBase.New("Perp Frames", "PFrames", "Generate a number of equally spaced, perpendicular frames along a curve.", "Curve", "Division")
    End Sub

    ''' <summary>
    ''' Text entered as initial code when placing the component is applied to input 1, the Count.
    ''' </summary>
    Public Sub SetInitCode(code As String) Implements IGH_InitCodeAware.SetInitCode
        MyBase.AssignInitCodeToInputParameter(1, code)
    End Sub

    Public Overrides ReadOnly Property Exposure As GH_Exposure
        Get
            Return GH_Exposure.tertiary
        End Get
    End Property

    Protected Overrides ReadOnly Property Icon As System.Drawing.Bitmap
        Get
            Return My.Resources.CurveFramesPerpendicular_24x24
        End Get
    End Property

    Public Overrides ReadOnly Property ComponentGuid As System.Guid
        Get
            Return New Guid("{983C7600-980C-44da-BC53-C804067F667F}")
        End Get
    End Property

    Protected Overrides Sub RegisterInputParams(pManager As GH_Component.GH_InputParamManager)
        pManager.AddCurveParameter("Curve", "C", "Curve to divide", GH_ParamAccess.item)
        pManager.AddIntegerParameter("Count", "N", "Number of segments", GH_ParamAccess.item, 10)
        pManager.AddBooleanParameter("Align", "A", "Align the frames", GH_ParamAccess.item, True)
    End Sub

    Protected Overrides Sub RegisterOutputParams(pManager As GH_Component.GH_OutputParamManager)
        pManager.AddPlaneParameter("Frames", "F", "Curve frames", GH_ParamAccess.list)
        pManager.AddNumberParameter("Parameters", "t", "Parameter values at frame points", GH_ParamAccess.list)
    End Sub

    Protected Overrides Sub SolveInstance(DA As IGH_DataAccess)
        ' Declare placeholder variables and assign input data
        Dim crv As Curve = Nothing
        Dim nCount As Integer = 0
        Dim reorient As Boolean = False
        If Not DA.GetData(0, crv) Then Return
        If Not DA.GetData(1, nCount) Then Return
        If Not DA.GetData(2, reorient) Then Return

        ' Abort on invalid data
        If nCount <= 0 Then Return

        ' Divide curve (could work on length or distance)
        Dim par() As Double = crv.DivideByCount(nCount, True)
        If par Is Nothing Then
            AddRuntimeMessage(GH_RuntimeMessageLevel.Error, "Curve division failed")
            Return
        End If

        ' Set parameters to output
        DA.SetDataList(1, par)

        ' Construct perpendicular frames
        If reorient Then
            ' All frames are solved at once over the whole parameter list, so their order follows
            ' par.
            Dim frames() As Plane = crv.GetPerpendicularFrames(par)

            ' Provide patch for all closed curves; by reorienting the end frame
            If crv.IsClosed Then
                ' The last frame's X axis is compared with the first frame's to measure the
                ' rotation about the tangent that has built up along the closed curve.
                Dim frame0 = frames(0)
                Dim frame1 = frames(frames.Length - 1)

                ' Project vector to same plane as frame0
                Dim v As Vector3d = frame0.ClosestPoint(frame0.Origin + frame1.XAxis) - frame0.Origin
                ' Projecting the last X axis onto the first frame's plane and unitizing it leaves
                ' two unit vectors in one plane, so their chord length alone fixes the angle
                ' between them.
                v.Unitize()

                ' Determine rotation between parallel transported frame and project
                Dim d As Double = Math.Sqrt((frame0.XAxis.X - v.X) * (frame0.XAxis.X - v.X) + (frame0.XAxis.Y - v.Y) * (frame0.XAxis.Y - v.Y) + (frame0.XAxis.Z - v.Z) * (frame0.XAxis.Z - v.Z))
                ' For unit vectors, the chord d between them equals 2·sin(θ/2), so θ =
                ' 2·asin(d/2). For example, axes 60° apart give d = 1 and θ = 2·asin(0.5) = 60°. θ
                ' is an unsigned magnitude between 0 and π.
                Dim theta As Double = 2 * Math.Asin(0.5 * d)

                ' Apply pro-rata rotation correction to all frames
                For i As Integer = 1 To frames.Length - 1
                    ' The first frame stays fixed, and frame i turns by i/Length of θ about its
                    ' own Z axis. VB's / on two Integers yields a Double, so with 11 frames and θ
                    ' = 0.3, frame 5 turns by about 0.136 radians.
                    Dim tp As Double = i / frames.Length
                    ' Rotate is called on the array element itself, so the Plane structure stored
                    ' in frames is updated in place.
                    frames(i).Rotate(tp * theta, frames(i).ZAxis, frames(i).Origin)
                Next

            End If

            ' Set frames
            DA.SetDataList(0, frames)

        ' Set non-oriented plane collection
        Else
            ' Unaligned frames use the tangent as each plane's normal, as the obsolete routine
            ' does, so their in-plane axes are set by the Plane constructor alone.
            Dim frames As New List(Of GH_Plane)
            For Each t As Double In par
                frames.Add(New GH_Plane(New Plane(crv.PointAt(t), crv.TangentAt(t))))
            Next

            ' Set frame list
            DA.SetDataList(0, frames)

        End If
    End Sub
End Class

''' <summary>
''' Single perpendicular frame at parameter t. It is found by running the perpendicular-frame solver
''' over a two-value list that starts either at the domain start or at t.
''' </summary>
Public Class Component_CurvePerpFrame
    Inherits GH_Component

    Public Sub New()
        MyBase.New("Perp Frame", "PFrame", "Solve the perpendicular (zero-twisting) frame at a specified curve parameter.", "Curve", "Analysis")
    End Sub

    '''<summary>Exposure override for this component.</summary>
    Public Overrides ReadOnly Property Exposure() As GH_Exposure
        Get
            Return GH_Exposure.tertiary Or GH_Exposure.obscure
        End Get
    End Property

    Protected Overrides ReadOnly Property Icon As System.Drawing.Bitmap
        Get
            Return My.Resources.CurvePerpendicularFrame_24x24
        End Get
    End Property

    Public Overrides ReadOnly Property ComponentGuid As System.Guid
        Get
            Return New Guid("{69F3E5EE-4770-44b3-8851-AE10AE555398}")
        End Get
    End Property

    Protected Overrides Sub RegisterInputParams(pManager As GH_Component.GH_InputParamManager)
        pManager.AddCurveParameter("Curve", "C", "Curve to evaluate", GH_ParamAccess.item)
        pManager.AddNumberParameter("Parameter", "t", "Parameter on curve domain to evaluate", GH_ParamAccess.item)
    End Sub

    Protected Overrides Sub RegisterOutputParams(pManager As GH_Component.GH_OutputParamManager)
        pManager.AddPlaneParameter("Frame", "F", "Perpendicular curve frame at {t}", GH_ParamAccess.item)
    End Sub

    Protected Overrides Sub SolveInstance(DA As IGH_DataAccess)
        ' Retrieve input data
        Dim iCurve As GH_Curve = Nothing
        Dim iParameter As GH_Number = Nothing
        ' Both inputs must be present; a missing one ends the solve.
        If Not (DA.GetData(0, iCurve) AndAlso DA.GetData(1, iParameter)) Then Return

        ' Validate data
        If Not iParameter.IsValid Then Return
        Dim crv As Curve = iCurve.Value
        Dim dom As Interval = crv.Domain, tMin As Double = dom.Min, tMax As Double = dom.Max, t As Double = iParameter.Value
        ' A parameter outside the domain by more than ZeroTolerance only raises a warning;
        ' evaluation still proceeds.
        If t < (tMin - Rhino.RhinoMath.ZeroTolerance) OrElse t > (tMax + Rhino.RhinoMath.ZeroTolerance) Then
            AddRuntimeMessage(GH_RuntimeMessageLevel.Warning, "Parameter is not within curve domain, results may be unexpected")
        End If

        ' Generate parameter list
        Dim pList(1) As Double
        ' At or before the domain start, the list is [t, domain midpoint] and frame 0 is used.
        ' Otherwise the list is [domain start, t] and frame 1 is used, so the result is solved
        ' from the start of the curve. For domain 0..10, t = 0 gives [0, 5] and t = 4 gives [0,
        ' 4].
        If t <= tMin + Rhino.RhinoMath.ZeroTolerance Then
            pList(0) = t
            pList(1) = 0.5 * (tMin + tMax)
        Else
            pList(0) = tMin
            pList(1) = t
        End If

        ' Evaluate frames
        Dim frames() As Plane = crv.GetPerpendicularFrames(pList)
        ' A null or empty result is reported as an error, and no frame is output.
        If frames Is Nothing OrElse frames.Length = 0 Then
            AddRuntimeMessage(GH_RuntimeMessageLevel.Error, "Perpendicular frame could not be solved")
            Return
        End If

        ' Return peak (or valid) frame output
        If t <= tMin + Rhino.RhinoMath.ZeroTolerance Then
            DA.SetData(0, frames(0))
        Else
            DA.SetData(0, frames(1))
        End If

    End Sub

End Class

''' <summary>
''' Earlier surface divider. It outputs flat lists of points, normals and uv coordinates, dropping
''' samples off the trimmed face, so the output length varies with trimming.
''' </summary>
Public Class Component_DivideSurface_OBSOLETE
    Inherits GH_Component

    Public Sub New()
        MyBase.New("Divide Surface [OBSOLETE]", "Divide", "Generate a grid of {uv} points on a surface.", "Surface", "Util")
    End Sub

    Public Overrides ReadOnly Property Exposure As GH_Exposure
        Get
            Return GH_Exposure.hidden
        End Get
    End Property

    Public Overrides ReadOnly Property ComponentGuid As System.Guid
        Get
            Return New Guid("{082976F0-C741-4df8-A1D4-89891BF8619F}")
        End Get
    End Property

    Protected Overrides Sub RegisterInputParams(pManager As GH_Component.GH_InputParamManager)
        pManager.AddSurfaceParameter("Surface", "S", "Surface to divide", GH_ParamAccess.item)
        pManager.AddIntegerParameter("U Count", "U", "Number of segments in {u} direction", GH_ParamAccess.item, 10)
        pManager.AddIntegerParameter("V Count", "V", "Number of segments in {v} direction", GH_ParamAccess.item, 10)
    End Sub

    Protected Overrides Sub RegisterOutputParams(pManager As GH_Component.GH_OutputParamManager)
        pManager.AddPointParameter("Points", "P", "Division points", GH_ParamAccess.list)
        pManager.AddVectorParameter("Normals", "N", "Normal vectors at division points", GH_ParamAccess.list)
        pManager.AddPointParameter("Parameters", "uv", "Parameter coordinates at division points", GH_ParamAccess.list)
        ' The uv output holds parameter coordinates as points with Z = 0. They do not lie in model
        ' space, so their preview is hidden.
        pManager.HideParameter(2)
    End Sub

    Protected Overrides Sub SolveInstance(iData As IGH_DataAccess)
        ' Get data points
        Dim iSrf As GH_Surface = Nothing
        Dim iU As GH_Integer = Nothing
        Dim iV As GH_Integer = Nothing
        If Not iData.GetData(0, iSrf) Then Return
        If Not iData.GetData(1, iU) Then Return
        If Not iData.GetData(2, iV) Then Return
        If Not iSrf.IsValid Then Return
        If Not iU.IsValid OrElse Not iV.IsValid Then Return
        ' Counts of zero or less end the solve before they can produce a zero or negative step
        ' size.
        If iU.Value <= 0 OrElse iV.Value <= 0 Then Return

        ' Determine domain
        Dim u As Interval = iSrf.Face.Domain(0)
        Dim v As Interval = iSrf.Face.Domain(1)

        ' Compute step size
        Dim uS As Double = u.Length / iU.Value
        Dim vS As Double = v.Length / iV.Value

        ' Initialize points, normals and parameters
        Dim oPt As New List(Of GH_Point)
        Dim oNm As New List(Of GH_Vector)
        Dim oUv As New List(Of GH_Point)

        ' Iterate over U-coordinates
        For uT As Double = u.Min To u.Max + 0.1 * uS Step uS
            ' Both loops run to the maximum plus a tenth of a step, so rounding in the accumulated
            ' Double does not drop the last sample. For example, domain 0..1 with U = 10 yields 11
            ' values: 0, 0.1, …, 1.
            For vT As Double = v.Min To v.Max + 0.1 * vS Step vS
                ' Get surface parameters
                Dim pt As Point3d = iSrf.Face.PointAt(uT, vT)
                Dim nm As Vector3d = iSrf.Face.NormalAt(uT, vT)

                ' Prepare output
                If iSrf.Face.IsPointOnFace(uT, vT) = PointFaceRelation.Exterior Then Continue For
                If Not pt.IsValid Then Continue For
                If Not nm.IsValid Then Continue For
                oPt.Add(New GH_Point(pt))
                oNm.Add(New GH_Vector(nm))
                ' All three lists grow together, so index i in points, normals and uv refers to
                ' the same sample.
                oUv.Add(New GH_Point(New Point3d(uT, vT, 0.0)))
            Next
        Next

        ' Set data
        iData.SetDataList(0, oPt)
        iData.SetDataList(1, oNm)
        iData.SetDataList(2, oUv)
    End Sub

End Class

''' <summary>
''' Current surface divider. It writes one branch per u row into tree outputs and inserts nulls
''' where a sample is off the face or cannot be evaluated, so the three trees stay aligned item by
''' item.
''' </summary>
Public Class Component_DivideSurface
    Inherits GH_Component

    Public Sub New()
        MyBase.New("Divide Surface", "SDivide", "Generate a grid of {uv} points on a surface.", "Surface", "Util")
    End Sub

    Protected Overrides Sub RegisterInputParams(pManager As GH_Component.GH_InputParamManager)
        pManager.AddSurfaceParameter("Surface", "S", "Surface to divide", GH_ParamAccess.item)
        pManager.AddIntegerParameter("U Count", "U", "Number of segments in {u} direction", GH_ParamAccess.item, 10)
        pManager.AddIntegerParameter("V Count", "V", "Number of segments in {v} direction", GH_ParamAccess.item, 10)
    End Sub

    Protected Overrides Sub RegisterOutputParams(pManager As GH_Component.GH_OutputParamManager)
        pManager.AddPointParameter("Points", "P", "Division points", GH_ParamAccess.tree)
        pManager.AddVectorParameter("Normals", "N", "Normal vectors at division points", GH_ParamAccess.tree)
        pManager.AddPointParameter("Parameters", "uv", "Parameter coordinates at division points", GH_ParamAccess.tree)
        pManager.HideParameter(2)
    End Sub

    Protected Overrides Sub SolveInstance(DA As IGH_DataAccess)
        ' Get data points
        Dim iSrf As GH_Surface = Nothing
        Dim iU As Integer = Nothing
        Dim iV As Integer = Nothing
        If Not DA.GetData(0, iSrf) Then Return
        If Not DA.GetData(1, iU) Then Return
        If Not DA.GetData(2, iV) Then Return
        ' Non-positive counts end the solve with no outputs.
        If iU <= 0 OrElse iV <= 0 Then Return

        ' Establish surface domain
        Dim u As Interval = iSrf.Face.Domain(0)
        Dim v As Interval = iSrf.Face.Domain(1)

        ' Set-up surface division counters
        Dim uS As Double = u.Length / iU
        Dim vS As Double = v.Length / iV

        ' Construct output tree
        Dim iPath As New GH_Path(DA.ParameterTargetPath(0))
        ' The base path is this iteration's target path for output 0 with the input item index
        ' appended, so several surfaces on one branch get separate sub-trees. For example, target
        ' {0} and item 3 give rows {0;3;0}, {0;3;1}, and so on.
        iPath = iPath.AppendElement(DA.ParameterTargetIndex(0))

        ' Initialize points, normals and parameters
        Dim oPt As New GH_Structure(Of GH_Point)
        Dim oNm As New GH_Structure(Of GH_Vector)
        Dim oUv As New GH_Structure(Of GH_Point)

        ' Iterate over U-coordinates
        Dim uC As Integer = -1
        For uT As Double = u.Min To u.Max + 0.1 * uS Step uS
            uC += 1

            ' Initialize line
            Dim pt As New List(Of GH_Point)
            Dim nm As New List(Of GH_Vector)
            Dim uv As New List(Of GH_Point)

            ' Iterate over V-coordinates
            For vT As Double = v.Min To v.Max + 0.1 * vS Step vS

                ' Check vitality of parameters
                If Not iSrf.IsPointOnFace(uT, vT) Then
                    pt.Add(Nothing)
                    nm.Add(Nothing)
                    uv.Add(Nothing)
                    Continue For
                End If

                ' Get surface points
                Dim p As Point3d = iSrf.Face.PointAt(uT, vT)
                ' An invalid point likewise adds three nulls and skips the normal evaluation.
                If Not p.IsValid Then
                    pt.Add(Nothing)
                    nm.Add(Nothing)
                    uv.Add(Nothing)
                    Continue For
                Else
                    pt.Add(New GH_Point(p))

                    ' Evaluate vector
                    Dim n As Vector3d = iSrf.Face.NormalAt(uT, vT)
                    ' An invalid normal adds only a null normal; the point and uv for that sample
                    ' are still output.
                    If Not n.IsValid Then
                        nm.Add(Nothing)
                    Else
                        nm.Add(New GH_Vector(n))
                    End If
                End If

                ' Finalize uv
                uv.Add(New GH_Point(New Point3d(uT, vT, 0.0)))
            Next

            ' Append line to data tree
            oPt.AppendRange(pt, iPath.AppendElement(uC))
            oNm.AppendRange(nm, iPath.AppendElement(uC))
            oUv.AppendRange(uv, iPath.AppendElement(uC))
        Next

        ' Set data
        DA.SetDataTree(0, oPt)
        DA.SetDataTree(1, oNm)
        DA.SetDataTree(2, oUv)
    End Sub
    Public Overrides ReadOnly Property Exposure As GH_Exposure
        Get
            Return GH_Exposure.primary
        End Get
    End Property

    Protected Overrides ReadOnly Property Icon As System.Drawing.Bitmap
        Get
            Return My.Resources.DivideSurface_24x24
        End Get
    End Property

    Public Overrides ReadOnly Property ComponentGuid As System.Guid
        Get
            Return New Guid("{5106BAFC-D5D4-4983-83E7-7BE3ED07F502}")
        End Get
    End Property

End Class

''' <summary>
''' Earlier surface-frames routine. It outputs flat lists of frames and uv coordinates, one entry
''' per sample that lies on the face and can be framed.
''' </summary>
Public Class Component_SurfaceFrames_OBSOLETE
    Inherits GH_Component

    Public Sub New()
        MyBase.New("Surface Frames [OBSOLETE]", "Frames", "Generate a grid of {uv} frames on a surface", "Surface", "Util")
    End Sub

    Public Overrides ReadOnly Property Exposure As GH_Exposure
        Get
            Return GH_Exposure.hidden
        End Get
    End Property

    Public Overrides ReadOnly Property ComponentGuid As System.Guid
        Get
            Return New Guid("{59143F40-32F3-47c1-B9AE-1A09EB9C926B}")
        End Get
    End Property

    Protected Overrides Sub RegisterInputParams(pManager As GH_Component.GH_InputParamManager)
        pManager.AddSurfaceParameter("Surface", "S", "Surface to divide", GH_ParamAccess.item)
        pManager.AddIntegerParameter("U Count", "U", "Number of segments in U-direction", GH_ParamAccess.item, 10)
        pManager.AddIntegerParameter("V Count", "V", "Number of segments in V-direction", GH_ParamAccess.item, 10)
    End Sub

    Protected Overrides Sub RegisterOutputParams(pManager As GH_Component.GH_OutputParamManager)
        pManager.AddPlaneParameter("Frames", "F", "Surface Frames", GH_ParamAccess.list)
        pManager.AddPointParameter("Parameters", "uv", "Parameter coordinates at division points", GH_ParamAccess.list)
        pManager.HideParameter(1)
    End Sub

    Protected Overrides Sub SolveInstance(DA As IGH_DataAccess)
        ' Get data points
        Dim iSrf As GH_Surface = Nothing
        Dim iU As GH_Integer = Nothing
        Dim iV As GH_Integer = Nothing
        If Not DA.GetData(0, iSrf) Then Return
        If Not DA.GetData(1, iU) Then Return
        If Not DA.GetData(2, iV) Then Return
        If Not iSrf.IsValid Then Return
        If Not iU.IsValid OrElse Not iV.IsValid Then Return
        If iU.Value <= 0 OrElse iV.Value <= 0 Then Return

        ' Determine domain
        Dim u As Interval = iSrf.Face.Domain(0)
        Dim v As Interval = iSrf.Face.Domain(1)

        ' Compute step size
        Dim uS As Double = u.Length / iU.Value
        Dim vS As Double = v.Length / iV.Value

        ' Initialize frames and parameters
        Dim oPn As New List(Of GH_Plane)
        Dim oUv As New List(Of GH_Point)

        ' Iterate over U-coordinates
        For uT As Double = u.Min To u.Max + 0.5 * uS Step uS
            ' Half a step of margin past the maximum tolerates rounding in the accumulated
            ' parameter while still stopping before an extra sample, since the next value would be
            ' a whole step past the maximum.
            For vT As Double = v.Min To v.Max + 0.5 * vS Step vS
                ' Get surface parameters
                If iSrf.Value.IsSurface OrElse iSrf.IsPointOnFace(uT, vT) Then
                    Dim frm As Plane = Nothing
                    ' Samples where FrameAt fails are dropped, and a uv point is added only
                    ' alongside a frame, so both lists stay aligned by index.
                    If Not iSrf.Face.FrameAt(uT, vT, frm) Then Continue For

                    ' Prepare output
                    oPn.Add(New GH_Plane(frm))
                    oUv.Add(New GH_Point(New Point3d(uT, vT, 0)))
                End If
            Next
        Next

        ' Set data
        DA.SetDataList(0, oPn)
        DA.SetDataList(1, oUv)
    End Sub
End Class

End Namespace
