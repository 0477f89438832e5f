' Stand-in for Rhino.Geometry.Intersect.Intersection of RhinoCommon, written from the calls in src/.
Imports Rhino.Geometry

Namespace Rhino.Geometry.Intersect
  Public NotInheritable Class Intersection
    ''' <summary>The line shared by two planes: From on both planes (nearest the mid-point of the origins), To = From + SZ × RZ.</summary>
    Public Shared Function PlanePlane(planeA As Plane, planeB As Plane, ByRef intersectionLine As Line) As Boolean
      Dim d As Vector3d = Vector3d.CrossProduct(planeB.ZAxis, planeA.ZAxis)
      If d.Length <= RhinoMath.ZeroTolerance Then Return False
      Dim mid As Point3d = (planeA.Origin + planeB.Origin) * 0.5
      Dim helper As New Plane(mid, d)
      Dim p As Point3d
      If Not PlanePlanePlane(planeA, planeB, helper, p) Then Return False
      intersectionLine = New Line(p, p + d)
      Return True
    End Function

    ''' <summary>The point on all three planes (Cramer's rule); False when they don't meet in one point.</summary>
    Public Shared Function PlanePlanePlane(planeA As Plane, planeB As Plane, planeC As Plane, ByRef intersectionPoint As Point3d) As Boolean
      Dim a As Vector3d = planeA.ZAxis, b As Vector3d = planeB.ZAxis, c As Vector3d = planeC.ZAxis
      Dim det As Double = a * Vector3d.CrossProduct(b, c)
      If Math.Abs(det) <= RhinoMath.ZeroTolerance Then Return False
      Dim da As Double = a * CType(planeA.Origin, Vector3d), db As Double = b * CType(planeB.Origin, Vector3d), dc As Double = c * CType(planeC.Origin, Vector3d)
      Dim v As Vector3d = (Vector3d.CrossProduct(b, c) * da + Vector3d.CrossProduct(c, a) * db + Vector3d.CrossProduct(a, b) * dc) / det
      intersectionPoint = New Point3d(v)
      Return True
    End Function

    ''' <summary>Where a curve crosses a surface within the curve domain: the signed distance to the surface's
    ''' closest point, sampled densely and refined by bisection. Events come in curve-parameter order.</summary>
    Public Shared Function CurveSurface(curve As Curve, curveDomain As Interval, surface As Surface, tolerance As Double, overlapTolerance As Double) As CurveIntersections
      Dim f As Func(Of Double, Double) = Function(t)
                                           Dim p As Point3d = curve.PointAt(t)
                                           Dim u, v As Double
                                           surface.ClosestPoint(p, u, v)
                                           Return (p - surface.PointAt(u, v)) * surface.NormalAt(u, v)
                                         End Function
      Dim events As New CurveIntersections()
      Const samples As Integer = 2048
      Dim t0 As Double = curveDomain.Min, h As Double = curveDomain.Length / samples
      Dim f0 As Double = f(t0)
      If Math.Abs(f0) <= tolerance * 0.001 Then events.Add(New IntersectionEvent(t0))
      For i As Integer = 1 To samples
        Dim t1 As Double = curveDomain.Min + h * i, f1 As Double = f(t1)
        If Math.Abs(f1) <= tolerance * 0.001 Then
          events.Add(New IntersectionEvent(t1))
        ElseIf Math.Sign(f0) * Math.Sign(f1) < 0 AndAlso Math.Abs(f0) > tolerance * 0.001 Then
          Dim a As Double = t0, b As Double = t1, fa As Double = f0
          For k As Integer = 1 To 100
            Dim m As Double = (a + b) / 2, fm As Double = f(m)
            If Math.Sign(fm) = Math.Sign(fa) Then a = m : fa = fm Else b = m
          Next
          events.Add(New IntersectionEvent((a + b) / 2))
        End If
        t0 = t1 : f0 = f1
      Next
      Return events
    End Function

    ''' <summary>Parameters of the closest points of two infinite lines; False when they are parallel.</summary>
    Public Shared Function LineLine(lineA As Line, lineB As Line, ByRef a As Double, ByRef b As Double) As Boolean
      Dim u As Vector3d = lineA.Direction, v As Vector3d = lineB.Direction, w As Vector3d = lineA.From - lineB.From
      Dim uu As Double = u * u, uv As Double = u * v, vv As Double = v * v, uw As Double = u * w, vw As Double = v * w
      Dim den As Double = uu * vv - uv * uv
      If den <= RhinoMath.ZeroTolerance * uu * vv OrElse uu = 0 OrElse vv = 0 Then
        a = 0 : b = If(vv = 0, 0, vw / vv)
        Return False
      End If
      a = (uv * vw - vv * uw) / den
      b = (uu * vw - uv * uw) / den
      Return True
    End Function
  End Class
End Namespace

Namespace Rhino.Geometry.Intersect
  Public Class IntersectionEvent
    Public Sub New(parameterA As Double)
      Me.ParameterA = parameterA
    End Sub
    Public ReadOnly Property ParameterA As Double
  End Class

  Public Class CurveIntersections
    Inherits List(Of IntersectionEvent)
  End Class
End Namespace
