' Splits a curve into Count pieces of equal length and, for each piece, records the largest
' distance reported between the curve and the straight line joining the piece's end points.
' SolveInstance gets the division parameters and wraps each consecutive pair in a Segment, which
' computes its end points and that distance when constructed. It then flattens the segments into
' point, tangent, parameter and deviation lists. Points, tangents and parameters come from each
' segment's start plus the last segment's end, so they hold one more item than the deviation list.
Imports Grasshopper.Kernel

Namespace DivisionComponents
''' <summary>
''' Divides a curve into segments and reports their deviation
''' </summary>
Public Class Component_DivideCurveDeviation
    Inherits GH_Component
    Implements IGH_InitCodeAware

    ''' <summary>
    ''' One span between two curve parameters, with every field fixed by the constructor; Distance
    ''' is the maximum distance d that GetDistancesBetweenCurves reports between the whole base
    ''' curve and the line joining the span's end points.
    ''' </summary>
    Private Class Segment
        Public ReadOnly Parameter0 As Double
        Public ReadOnly Parameter1 As Double
        Public ReadOnly Point0 As Rhino.Geometry.Point3d
        Public ReadOnly Point1 As Rhino.Geometry.Point3d
        Public ReadOnly Distance As Double
        Public Sub New(base As Rhino.Geometry.Curve, startParameter As Double, endParameter As Double)
            Me.Parameter0 = startParameter
            Me.Parameter1 = endParameter
            Me.Point0 = base.PointAt(startParameter)
            Me.Point1 = base.PointAt(endParameter)
            Dim line As Rhino.Geometry.LineCurve = New Rhino.Geometry.LineCurve(Me.Point0, Me.Point1)
            ' Tolerance passed to GetDistancesBetweenCurves; of the values it returns through the
            ' remaining locals, only d is kept.
            Dim t As Double = 0.0001
            Dim d As Double
            Dim a As Double = 0
            Dim b As Double = 0
            Dim a2 As Double = 0
            Dim b2 As Double = 0
            Dim tc0 As Double = 0
            Dim tc1 As Double = 0
            Rhino.Geometry.Curve.GetDistancesBetweenCurves(base, line, t, d, a, b, a2, b2, tc0, tc1)
            Me.Distance = d
        End Sub
    End Class

    ''' <summary>
    ''' Creates a new instance of the divide curve deviation component
    ''' </summary>
    Public Sub New()
        MyBase.New("Divide By Deviation", "DivideDev", "Divide a curve into segments with equal deviation", "Curve", "Division")
    End Sub
    ''' <summary>
    ''' Assigns the init code to the count input
    ''' </summary>
    Public Sub SetInitCode(code As String) Implements IGH_InitCodeAware.SetInitCode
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
        pManager.AddPointParameter("Points", "P", "Division points", GH_ParamAccess.list)
        pManager.AddVectorParameter("Tangents", "T", "Tangent vectors at division points", GH_ParamAccess.list)
        pManager.AddNumberParameter("Parameters", "t", "Parameter values at division points", GH_ParamAccess.list)
        pManager.AddNumberParameter("Deviation", "d", "Maximum deviation from segment to curve", GH_ParamAccess.list)
    End Sub
    ''' <summary>
    ''' Solves the component
    ''' </summary>
    Protected Overrides Sub SolveInstance(DA As IGH_DataAccess)
        Dim crv As Rhino.Geometry.Curve = Nothing
        Dim count As Integer = -1

        If (DA.GetData(0, crv) AndAlso DA.GetData(1, count)) Then
            ' A count below two stops with an error before any output is set.
            If (count < 2) Then
                AddRuntimeMessage(GH_RuntimeMessageLevel.Error, "Count must be larger than one")
                Return
            End If
            Dim Parameters() As Double = crv.DivideByCount(count, True)
            If (Parameters Is Nothing) Then
                AddRuntimeMessage(GH_RuntimeMessageLevel.Error, "Curve division failed")
                Return
            End If
            ' A closed curve gives no parameter for its end, so the closing segment gets one here.
            If (crv.IsClosed) Then
                ' For a closed curve with Count 4, DivideByCount returns four parameters; the
                ' array grows by one slot, which is filled with the domain end, giving five. The
                ' loop below then builds four segments, the same as for an open curve, whose five
                ' parameters already include both ends.
                ReDim Preserve Parameters(Parameters.Length)
                Parameters(Parameters.Length - 1) = crv.Domain.T1
            End If
            ' Segment i spans Parameters(i) to Parameters(i + 1), so n parameters give n - 1
            ' segments.
            Dim Segments As List(Of Segment) = New List(Of Segment)(Parameters.Length)
            'Segmentize the total length of the curve
            For i As Integer = 0 To Parameters.Length - 2
                Segments.Add(New Segment(crv, Parameters(i), Parameters(i + 1)))
            Next

            Dim Points As List(Of Rhino.Geometry.Point3d) = New List(Of Rhino.Geometry.Point3d)()
            Dim Tangents As List(Of Rhino.Geometry.Vector3d) = New List(Of Rhino.Geometry.Vector3d)()
            Dim ParameterList As List(Of Double) = New List(Of Double)()
            Dim Distances As List(Of Double) = New List(Of Double)()

            ' Each segment adds its start point, the tangent there, its start parameter and its
            ' deviation; its end is skipped because the next segment starts there.
            For Each S As Segment In Segments
                Points.Add(S.Point0)
                Tangents.Add(crv.TangentAt(S.Parameter0))
                ParameterList.Add(S.Parameter0)
                Distances.Add(S.Distance)
            Next

            ' The last segment's end closes the lists, so Count 4 gives five points, tangents and
            ' parameters but four distances; on a closed curve this point lies on the first one.
            Points.Add(Segments(Segments.Count - 1).Point1)
            Tangents.Add(crv.TangentAt(Segments(Segments.Count - 1).Parameter1))
            ParameterList.Add(Segments(Segments.Count - 1).Parameter1)

            DA.SetDataList(0, Points)
            DA.SetDataList(1, Tangents)
            DA.SetDataList(2, ParameterList)
            DA.SetDataList(3, Distances)
        End If
    End Sub
    ''' <summary>
    ''' The exposure of the component
    ''' </summary>
    Public Overrides ReadOnly Property Exposure As GH_Exposure
        Get
            Return GH_Exposure.hidden
        End Get
    End Property
    ''' <summary>
    ''' Provides an Icon for the component.
    ''' </summary>
    Protected Overrides ReadOnly Property Icon As System.Drawing.Bitmap
        Get
            Return Nothing
        End Get
    End Property
    ''' <summary>
    ''' Gets the unique ID for this component. Do not change this ID after release.
    ''' </summary>
    Public Overrides ReadOnly Property ComponentGuid As Guid
        Get
            Return New Guid("{6E9C0577-AE4A-4B21-8880-0EC3DAF3EB4D}")
        End Get
    End Property
End Class
End Namespace
