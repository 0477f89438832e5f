' Stand-in for Rhino.Geometry.GeometryBase, Curve, LineCurve, PolylineCurve, ArcCurve, Arc, Circle and
' Continuity of RhinoCommon, written from the calls in src/. Curves are plain: chains of line segments
' and circular arcs, each piece with a parameter linear in arc length. No NURBS.
Namespace Rhino.Geometry
  Public Enum Continuity
    C0_continuous = 1
    C1_continuous = 2
    C2_continuous = 3
  End Enum

  Public MustInherit Class GeometryBase
    Public MustOverride Function GetBoundingBox(accurate As Boolean) As BoundingBox
    Public MustOverride Function Transform(xform As Transform) As Boolean
    Public MustOverride Function Duplicate() As GeometryBase
    ''' <summary>
    ''' IsValid is a fixed True on the base class in this stub, whereas in RhinoCommon each kind of
    ''' geometry checks its own data.
    ''' </summary>
    Public Overridable ReadOnly Property IsValid As Boolean
      Get
        Return True
      End Get
    End Property
  End Class

  ''' <summary>One piece of a curve: a line segment or a circular arc over [T0, T1] of the curve's domain.</summary>
  Friend Class CurvePiece
    Public IsArc As Boolean
    Public From, [To] As Point3d
    Public ArcPlane As Plane
    Public Radius, Angle0, Angle1 As Double
    Public T0, T1 As Double

    Public Function Duplicate() As CurvePiece
      Return CType(MemberwiseClone(), CurvePiece)
    End Function
    Public ReadOnly Property Length As Double
      Get
        Return If(IsArc, Radius * (Angle1 - Angle0), From.DistanceTo([To]))
      End Get
    End Property
    Private Function Fraction(t As Double) As Double
      Return If(T1 = T0, 0, (t - T0) / (T1 - T0))
    End Function
    Public Function AngleAt(t As Double) As Double
      Return Angle0 + (Angle1 - Angle0) * Fraction(t)
    End Function
    Public Function PointAt(t As Double) As Point3d
      If Not IsArc Then Return From + ([To] - From) * Fraction(t)
      Dim a As Double = AngleAt(t)
      Return ArcPlane.Origin + ArcPlane.XAxis * (Radius * Math.Cos(a)) + ArcPlane.YAxis * (Radius * Math.Sin(a))
    End Function
    Public Function TangentAt(t As Double) As Vector3d
      Dim v As Vector3d
      If IsArc Then
        Dim a As Double = AngleAt(t)
        v = ArcPlane.XAxis * -Math.Sin(a) + ArcPlane.YAxis * Math.Cos(a)
      Else
        v = [To] - From
      End If
      v.Unitize()
      Return v
    End Function
    ''' <summary>Curvature vector: towards the centre with length 1/radius; zero on a line.</summary>
    Public Function CurvatureAt(t As Double) As Vector3d
      If Not IsArc Then Return Vector3d.Zero
      Return (ArcPlane.Origin - PointAt(t)) / (Radius * Radius)
    End Function
    Public Function ClosestParameter(p As Point3d) As Double
      If Not IsArc Then
        Dim d As Vector3d = [To] - From
        If d.SquareLength = 0 Then Return T0
        Return T0 + (T1 - T0) * Math.Max(0, Math.Min(1, ((p - From) * d) / d.SquareLength))
      End If
      Dim v As Vector3d = p - ArcPlane.Origin
      Dim a As Double = Math.Atan2(v * ArcPlane.YAxis, v * ArcPlane.XAxis)
      While a < Angle0 : a += 2 * Math.PI : End While
      While a >= Angle0 + 2 * Math.PI : a -= 2 * Math.PI : End While
      If a <= Angle1 Then Return T0 + (T1 - T0) * (a - Angle0) / (Angle1 - Angle0)
      Return If(PointAt(T0).DistanceTo(p) <= PointAt(T1).DistanceTo(p), T0, T1)
    End Function
    Public Sub Transform(xform As Transform)
      If IsArc Then
        Dim r As Point3d = xform * (ArcPlane.Origin + ArcPlane.XAxis * Radius)
        ArcPlane.Transform(xform)
        Radius = ArcPlane.Origin.DistanceTo(r)
      Else
        From = xform * From : [To] = xform * [To]
      End If
    End Sub
  End Class

  Public MustInherit Class Curve
    Inherits GeometryBase

    Friend m_pieces As New List(Of CurvePiece)

    Protected Sub New()
    End Sub

    Friend Sub AddLine(a As Point3d, b As Point3d, t0 As Double, t1 As Double)
      m_pieces.Add(New CurvePiece With {.From = a, .To = b, .T0 = t0, .T1 = t1})
    End Sub
    Friend Sub AddArc(arc As Arc, t0 As Double, t1 As Double)
      m_pieces.Add(New CurvePiece With {.IsArc = True, .ArcPlane = arc.Plane, .Radius = arc.Radius, .Angle0 = arc.AngleDomain.T0, .Angle1 = arc.AngleDomain.T1, .T0 = t0, .T1 = t1})
    End Sub

    Public Property Domain As Interval
      Get
        Return New Interval(m_pieces(0).T0, m_pieces(m_pieces.Count - 1).T1)
      End Get
      Set(value As Interval)
        Dim old As Interval = Domain
        For Each p As CurvePiece In m_pieces
          p.T0 = value.ParameterAt(old.NormalizedParameterAt(p.T0))
          p.T1 = value.ParameterAt(old.NormalizedParameterAt(p.T1))
        Next
      End Set
    End Property
    Public Overrides ReadOnly Property IsValid As Boolean
      Get
        Return m_pieces.Count > 0 AndAlso GetLength() > 0
      End Get
    End Property
    Public ReadOnly Property PointAtStart As Point3d
      Get
        Return PointAt(Domain.T0)
      End Get
    End Property
    Public ReadOnly Property PointAtEnd As Point3d
      Get
        Return PointAt(Domain.T1)
      End Get
    End Property
    Public ReadOnly Property IsClosed As Boolean
      Get
        Return PointAtStart.DistanceTo(PointAtEnd) <= RhinoMath.ZeroTolerance
      End Get
    End Property
    Public ReadOnly Property SpanCount As Integer
      Get
        Return m_pieces.Count
      End Get
    End Property

    ''' <summary>The piece that holds t, taken from above at a joint.</summary>
    Private Function PieceAt(t As Double) As CurvePiece
      For Each p As CurvePiece In m_pieces
        If t < p.T1 Then Return p
      Next
      Return m_pieces(m_pieces.Count - 1)
    End Function
    Public Function PointAt(t As Double) As Point3d
      Return PieceAt(t).PointAt(t)
    End Function
    Public Function TangentAt(t As Double) As Vector3d
      Return PieceAt(t).TangentAt(t)
    End Function
    Public Function CurvatureAt(t As Double) As Vector3d
      Return PieceAt(t).CurvatureAt(t)
    End Function
    ''' <summary>The curvature frame: X along the tangent, Y towards the centre of curvature (perpendicular
    ''' to the tangent where the curve is straight); False outside the domain.</summary>
    Public Function FrameAt(t As Double, ByRef plane As Plane) As Boolean
      If t < Domain.Min - RhinoMath.SqrtEpsilon OrElse t > Domain.Max + RhinoMath.SqrtEpsilon Then Return False
      Dim x As Vector3d = TangentAt(t)
      Dim y As Vector3d = CurvatureAt(t)
      If y.IsTiny(RhinoMath.ZeroTolerance) Then y.PerpendicularTo(x)
      plane = New Plane(PointAt(t), x, y)
      Return True
    End Function

    Public Function GetLength() As Double
      Return m_pieces.Sum(Function(p) p.Length)
    End Function
    Public Function GetLength(subdomain As Interval) As Double
      Return Math.Abs(LengthAt(subdomain.T1) - LengthAt(subdomain.T0))
    End Function
    ''' <summary>Arc length from the start of the curve to parameter t.</summary>
    Friend Function LengthAt(t As Double) As Double
      Dim s As Double = 0
      For Each p As CurvePiece In m_pieces
        If t >= p.T1 Then
          s += p.Length
        Else
          If t > p.T0 Then s += p.Length * (t - p.T0) / (p.T1 - p.T0)
          Exit For
        End If
      Next
      Return s
    End Function
    Friend Function ParameterAtLength(s As Double) As Double
      For Each p As CurvePiece In m_pieces
        If s <= p.Length OrElse p Is m_pieces(m_pieces.Count - 1) Then
          Return p.T0 + (p.T1 - p.T0) * If(p.Length = 0, 0, Math.Min(1, s / p.Length))
        End If
        s -= p.Length
      Next
      Return Domain.T1
    End Function

    Public Function ClosestPoint(testPoint As Point3d, ByRef t As Double) As Boolean
      Dim best As Double = Double.MaxValue
      For Each p As CurvePiece In m_pieces
        Dim tp As Double = p.ClosestParameter(testPoint)
        Dim d As Double = p.PointAt(tp).DistanceTo(testPoint)
        If d < best Then best = d : t = tp
      Next
      Return m_pieces.Count > 0
    End Function
    Public Function ClosestPoint(testPoint As Point3d, ByRef t As Double, maximumDistance As Double) As Boolean
      If Not ClosestPoint(testPoint, t) Then Return False
      Return maximumDistance <= 0 OrElse PointAt(t).DistanceTo(testPoint) <= maximumDistance
    End Function

    ''' <summary>Parameters of count equal-length segments; a closed curve does not repeat its end.</summary>
    Public Function DivideByCount(segmentCount As Integer, includeEnds As Boolean) As Double()
      If segmentCount < 1 OrElse Not IsValid Then Return Nothing
      Dim length As Double = GetLength()
      Dim last As Integer = If(IsClosed, segmentCount - 1, segmentCount)
      Dim result As New List(Of Double)
      For k As Integer = 0 To last
        If Not includeEnds AndAlso (k = 0 OrElse k = segmentCount) Then Continue For
        result.Add(If(k = segmentCount, Domain.T1, ParameterAtLength(length * k / segmentCount)))
      Next
      Return result.ToArray()
    End Function
    Public Function DivideByCount(segmentCount As Integer, includeEnds As Boolean, ByRef points As Point3d()) As Double()
      Dim t As Double() = DivideByCount(segmentCount, includeEnds)
      If t IsNot Nothing Then points = t.Select(Function(x) PointAt(x)).ToArray()
      Return t
    End Function
    ''' <summary>Parameters every segmentLength along the curve; Nothing when the curve is shorter than that.</summary>
    Public Function DivideByLength(segmentLength As Double, includeStart As Boolean) As Double()
      Dim length As Double = GetLength()
      If segmentLength <= 0 OrElse segmentLength > length OrElse Not IsValid Then Return Nothing
      Dim result As New List(Of Double)
      Dim k As Integer = If(includeStart, 0, 1)
      While k * segmentLength <= length + RhinoMath.SqrtEpsilon
        If IsClosed AndAlso k > 0 AndAlso Math.Abs(k * segmentLength - length) <= RhinoMath.SqrtEpsilon Then Exit While
        result.Add(ParameterAtLength(Math.Min(length, k * segmentLength)))
        k += 1
      End While
      Return result.ToArray()
    End Function
    Public Function DivideByLength(segmentLength As Double, includeStart As Boolean, ByRef points As Point3d()) As Double()
      Dim t As Double() = DivideByLength(segmentLength, includeStart)
      If t IsNot Nothing Then points = t.Select(Function(x) PointAt(x)).ToArray()
      Return t
    End Function

    ''' <summary>The first parameter in (t0, t1] where the tangent breaks (a kink between pieces).</summary>
    Public Function GetNextDiscontinuity(continuityType As Continuity, t0 As Double, t1 As Double, ByRef t As Double) As Boolean
      For i As Integer = 0 To m_pieces.Count - 2
        Dim tb As Double = m_pieces(i).T1
        If tb <= t0 OrElse tb > t1 Then Continue For
        Dim a As Vector3d = m_pieces(i).TangentAt(tb), b As Vector3d = m_pieces(i + 1).TangentAt(tb)
        Dim kink As Boolean = a.IsParallelTo(b, RhinoMath.ToRadians(0.1)) <> 1
        If continuityType = Continuity.C2_continuous Then kink = kink OrElse (m_pieces(i).CurvatureAt(tb) - m_pieces(i + 1).CurvatureAt(tb)).Length > RhinoMath.SqrtEpsilon
        If kink OrElse continuityType = Continuity.C0_continuous AndAlso m_pieces(i).PointAt(tb).DistanceTo(m_pieces(i + 1).PointAt(tb)) > RhinoMath.ZeroTolerance Then
          t = tb : Return True
        End If
      Next
      Return False
    End Function

    ''' <summary>Rotation-minimizing frames (Z along the tangent), carried from the first by small rotations;
    ''' Nothing unless the parameters increase strictly and lie on the curve.</summary>
    Public Function GetPerpendicularFrames(parameters As IEnumerable(Of Double)) As Plane()
      Dim ts As Double() = parameters.ToArray()
      If ts.Length = 0 OrElse ts(0) < Domain.Min - RhinoMath.SqrtEpsilon OrElse ts(ts.Length - 1) > Domain.Max + RhinoMath.SqrtEpsilon Then Return Nothing
      For i As Integer = 1 To ts.Length - 1
        If ts(i) <= ts(i - 1) Then Return Nothing
      Next
      Dim frames(ts.Length - 1) As Plane
      Dim z As Vector3d = TangentAt(ts(0))
      frames(0) = New Plane(PointAt(ts(0)), z)
      Dim x As Vector3d = frames(0).XAxis
      For i As Integer = 1 To ts.Length - 1
        Const steps As Integer = 32
        For s As Integer = 1 To steps
          Dim znext As Vector3d = TangentAt(ts(i - 1) + (ts(i) - ts(i - 1)) * s / steps)
          x.Transform(Geometry.Transform.Rotation(z, znext, Point3d.Origin))
          z = znext
        Next
        x = x - z * (x * z)
        frames(i) = New Plane(PointAt(ts(i)), x, Vector3d.CrossProduct(z, x))
      Next
      Return frames
    End Function

    ''' <summary>Distances between two curves where they overlap: points of each curve are measured to the
    ''' other, leaving out those whose closest point falls on the other's end (past the overlap) or faces
    ''' another part of the first curve (its own closest point on the first curve lies farther away).
    ''' maxDistance is the largest such distance, minDistance the smallest, with their parameters on A and B.</summary>
    Public Shared Function GetDistancesBetweenCurves(curveA As Curve, curveB As Curve, tolerance As Double,
        ByRef maxDistance As Double, ByRef maxDistanceParameterA As Double, ByRef maxDistanceParameterB As Double,
        ByRef minDistance As Double, ByRef minDistanceParameterA As Double, ByRef minDistanceParameterB As Double,
        Optional ByRef reserved As Double = 0) As Boolean
      If curveA Is Nothing OrElse curveB Is Nothing Then Return False
      maxDistance = -1 : minDistance = Double.MaxValue
      For Each pair As Curve() In {New Curve() {curveA, curveB}, New Curve() {curveB, curveA}}
        Dim source As Curve = pair(0), target As Curve = pair(1)
        Dim swap As Boolean = source Is curveB
        ' The distance from source(t) to target, or -1 where the two do not overlap there.
        Dim distance As Func(Of Double, Double) =
          Function(t)
            Dim tt, ts As Double
            Dim p As Point3d = source.PointAt(t)
            target.ClosestPoint(p, tt)
            If Not target.IsClosed AndAlso (Math.Abs(tt - target.Domain.T0) <= 1.0E-12 OrElse Math.Abs(tt - target.Domain.T1) <= 1.0E-12) Then Return -1
            Dim d As Double = p.DistanceTo(target.PointAt(tt))
            source.ClosestPoint(target.PointAt(tt), ts)
            If source.PointAt(ts).DistanceTo(p) > d + tolerance Then Return -1
            Return d
          End Function
        Const samples As Integer = 256
        For Each piece As CurvePiece In source.m_pieces
          Dim h As Double = (piece.T1 - piece.T0) / samples
          For k As Integer = 0 To samples
            Dim t As Double = piece.T0 + h * k
            Dim d As Double = distance(t)
            If d < 0 Then Continue For
            If d > maxDistance Then
              ' Golden-section search around the sample for the true maximum.
              Dim a As Double = Math.Max(piece.T0, t - h), b As Double = Math.Min(piece.T1, t + h)
              For n As Integer = 1 To 60
                Dim m1 As Double = b - (b - a) * 0.618034, m2 As Double = a + (b - a) * 0.618034
                If distance(m1) < distance(m2) Then a = m1 Else b = m2
              Next
              If distance((a + b) / 2) > d Then t = (a + b) / 2 : d = distance(t)
              maxDistance = d
              Dim tt As Double
              target.ClosestPoint(source.PointAt(t), tt)
              maxDistanceParameterA = If(swap, tt, t) : maxDistanceParameterB = If(swap, t, tt)
            End If
            If d < minDistance Then
              minDistance = d
              Dim tt As Double
              target.ClosestPoint(source.PointAt(t), tt)
              minDistanceParameterA = If(swap, tt, t) : minDistanceParameterB = If(swap, t, tt)
            End If
          Next
        Next
      Next
      Return maxDistance >= 0
    End Function

    ''' <summary>
    ''' The accurate argument is ignored here. Each arc is sampled at 65 points and each line at its
    ''' two ends, so an arc's box can fall slightly short of its true extent. In RhinoCommon,
    ''' accurate asks for a tight box.
    ''' </summary>
    Public Overrides Function GetBoundingBox(accurate As Boolean) As BoundingBox
      Dim box As BoundingBox = BoundingBox.Empty
      For Each p As CurvePiece In m_pieces
        Const samples As Integer = 64
        For s As Integer = 0 To If(p.IsArc, samples, 1)
          box.Union(p.PointAt(p.T0 + (p.T1 - p.T0) * s / If(p.IsArc, samples, 1)))
        Next
      Next
      Return box
    End Function
    ''' <summary>
    ''' Reports True whatever the transform, unlike RhinoCommon, where Transform returns False when
    ''' it fails.
    ''' </summary>
    Public Overrides Function Transform(xform As Transform) As Boolean
      For Each p As CurvePiece In m_pieces
        p.Transform(xform)
      Next
      Return True
    End Function
    Public Overrides Function Duplicate() As GeometryBase
      Dim c As Curve = CType(MemberwiseClone(), Curve)
      c.m_pieces = m_pieces.Select(Function(p) p.Duplicate()).ToList()
      Return c
    End Function
    Public Function DuplicateCurve() As Curve
      Return CType(Duplicate(), Curve)
    End Function
    Public Function TryGetPolyline(ByRef polyline As Polyline) As Boolean
      If m_pieces.Any(Function(p) p.IsArc) Then Return False
      polyline = New Polyline(m_pieces.Select(Function(p) p.From).Concat({m_pieces.Last().To}))
      Return True
    End Function
    Public Overrides Function ToString() As String
      Dim pl As Polyline = Nothing
      If TryGetPolyline(pl) Then Return Me.GetType().Name & "(" & String.Join("; ", pl.Select(Function(p) p.ToString())) & ")"
      Dim a As CurvePiece = m_pieces(0)
      Return String.Format("{0}(centre {1}, normal {2}, radius {3}, angle {4} To {5})", Me.GetType().Name, a.ArcPlane.Origin, a.ArcPlane.ZAxis, a.Radius, a.Angle0, a.Angle1)
    End Function
  End Class

  Public Class LineCurve
    Inherits Curve
    Public Sub New(from As Point3d, [to] As Point3d)
      AddLine(from, [to], 0, from.DistanceTo([to]))
    End Sub
    Public Sub New(line As Line)
      Me.New(line.From, line.To)
    End Sub
    Public ReadOnly Property Line As Line
      Get
        Return New Line(m_pieces(0).From, m_pieces(0).To)
      End Get
    End Property
  End Class

  Public Class PolylineCurve
    Inherits Curve
    ''' <summary>Vertex i at parameter i.</summary>
    Public Sub New(points As IEnumerable(Of Point3d))
      Dim pts As List(Of Point3d) = points.ToList()
      For i As Integer = 1 To pts.Count - 1
        AddLine(pts(i - 1), pts(i), i - 1, i)
      Next
    End Sub
    Public ReadOnly Property PointCount As Integer
      Get
        Return m_pieces.Count + 1
      End Get
    End Property
  End Class

  Public Class ArcCurve
    Inherits Curve
    Public Sub New(arc As Arc)
      AddArc(arc, arc.AngleDomain.T0, arc.AngleDomain.T1)
    End Sub
    Public Sub New(circle As Circle)
      Me.New(New Arc(circle, 2 * Math.PI))
    End Sub
  End Class

  Public Structure Circle
    Public Property Plane As Plane
    Public Property Radius As Double
    Public Sub New(plane As Plane, radius As Double)
      Me.Plane = plane : Me.Radius = radius
    End Sub
    Public Sub New(center As Point3d, radius As Double)
      Dim pl As Plane = Rhino.Geometry.Plane.WorldXY
      pl.Origin = center
      Me.Plane = pl : Me.Radius = radius
    End Sub
    Public Sub New(plane As Plane, center As Point3d, radius As Double)
      Dim pl As Plane = plane
      pl.Origin = center
      Me.Plane = pl : Me.Radius = radius
    End Sub
    Public ReadOnly Property Center As Point3d
      Get
        Return Plane.Origin
      End Get
    End Property
    Public ReadOnly Property Normal As Vector3d
      Get
        Return Plane.ZAxis
      End Get
    End Property
    Public ReadOnly Property IsValid As Boolean
      Get
        Return Plane.IsValid AndAlso Radius > 0
      End Get
    End Property
    Public Function PointAt(t As Double) As Point3d
      Return Plane.Origin + Plane.XAxis * (Radius * Math.Cos(t)) + Plane.YAxis * (Radius * Math.Sin(t))
    End Function
    ''' <summary>
    ''' Gives an ArcCurve in this stub, whereas RhinoCommon's ToNurbsCurve returns a NurbsCurve.
    ''' </summary>
    Public Function ToNurbsCurve() As Curve
      Return New ArcCurve(Me)
    End Function
  End Structure

  Public Structure Arc
    Public Property Plane As Plane
    Public Property Radius As Double
    Public Property AngleDomain As Interval
    Public Sub New(circle As Circle, angleRadians As Double)
      Plane = circle.Plane : Radius = circle.Radius : AngleDomain = New Interval(0, angleRadians)
    End Sub
    ''' <summary>The arc from startPoint through interiorPoint to endPoint.</summary>
    Public Sub New(startPoint As Point3d, interiorPoint As Point3d, endPoint As Point3d)
      Dim a As Vector3d = interiorPoint - startPoint, b As Vector3d = endPoint - startPoint
      Dim n As Vector3d = Vector3d.CrossProduct(a, b)
      Dim center As Point3d = startPoint + (Vector3d.CrossProduct(n, a) * b.SquareLength + Vector3d.CrossProduct(b, n) * a.SquareLength) / (2 * n.SquareLength)
      Plane = New Plane(center, startPoint - center, Vector3d.CrossProduct(n, startPoint - center))
      Radius = center.DistanceTo(startPoint)
      Dim e As Vector3d = endPoint - center
      Dim angle As Double = Math.Atan2(e * Plane.YAxis, e * Plane.XAxis)
      If angle <= 0 Then angle += 2 * Math.PI
      AngleDomain = New Interval(0, angle)
    End Sub
    Public ReadOnly Property IsValid As Boolean
      Get
        Return Plane.IsValid AndAlso Radius > 0 AndAlso AngleDomain.Length > 0
      End Get
    End Property
  End Structure
End Namespace
