' Stand-in for Rhino.Geometry.Plane and PlaneFitResult of RhinoCommon, written from the calls in src/.
Namespace Rhino.Geometry
  Public Enum PlaneFitResult
    Success = 0
    Inconclusive = 1
    Failure = -1
  End Enum

  Public Structure Plane
    Public Property Origin As Point3d
    Public Property XAxis As Vector3d
    Public Property YAxis As Vector3d
    Public Property ZAxis As Vector3d

    ''' <summary>A plane through origin with the given normal; X axis as Rhino picks it (perpendicular to the normal).</summary>
    Public Sub New(origin As Point3d, normal As Vector3d)
      Me.Origin = origin
      Dim z As Vector3d = normal : z.Unitize()
      Dim x As Vector3d : x.PerpendicularTo(z) : x.Unitize()
      ZAxis = z : XAxis = x : YAxis = Vector3d.CrossProduct(z, x)
    End Sub
    ''' <summary>X axis along xDirection; Y axis the part of yDirection perpendicular to it.</summary>
    Public Sub New(origin As Point3d, xDirection As Vector3d, yDirection As Vector3d)
      Me.Origin = origin
      Dim x As Vector3d = xDirection : x.Unitize()
      Dim y As Vector3d = yDirection - x * (x * yDirection) : y.Unitize()
      XAxis = x : YAxis = y : ZAxis = Vector3d.CrossProduct(x, y)
    End Sub
    Public Sub New(origin As Point3d, xPoint As Point3d, yPoint As Point3d)
      Me.New(origin, xPoint - origin, yPoint - origin)
    End Sub
    Public Sub New(other As Plane)
      Me.New(other.Origin, other.XAxis, other.YAxis)
    End Sub

    Public Shared ReadOnly Property WorldXY As Plane
      Get
        Return New Plane With {.Origin = Point3d.Origin, .XAxis = Vector3d.XAxis, .YAxis = Vector3d.YAxis, .ZAxis = Vector3d.ZAxis}
      End Get
    End Property
    Public Shared ReadOnly Property WorldYZ As Plane
      Get
        Return New Plane With {.Origin = Point3d.Origin, .XAxis = Vector3d.YAxis, .YAxis = Vector3d.ZAxis, .ZAxis = Vector3d.XAxis}
      End Get
    End Property
    Public Shared ReadOnly Property WorldZX As Plane
      Get
        Return New Plane With {.Origin = Point3d.Origin, .XAxis = Vector3d.ZAxis, .YAxis = Vector3d.XAxis, .ZAxis = Vector3d.YAxis}
      End Get
    End Property
    Public Shared ReadOnly Property Unset As Plane
      Get
        Return New Plane With {.Origin = Point3d.Unset, .XAxis = Vector3d.Unset, .YAxis = Vector3d.Unset, .ZAxis = Vector3d.Unset}
      End Get
    End Property

    Public ReadOnly Property Normal As Vector3d
      Get
        Return ZAxis
      End Get
    End Property
    ''' <summary>
    ''' Only the unit length and mutual perpendicularity of the axes are tested, so a left-handed
    ''' frame passes here, whereas RhinoCommon's Plane.IsValid also requires a right-handed frame.
    ''' </summary>
    Public ReadOnly Property IsValid As Boolean
      Get
        Return Origin.IsValid AndAlso XAxis.IsValid AndAlso YAxis.IsValid AndAlso ZAxis.IsValid AndAlso
          XAxis.IsUnitVector AndAlso YAxis.IsUnitVector AndAlso ZAxis.IsUnitVector AndAlso
          Math.Abs(XAxis * YAxis) <= RhinoMath.SqrtEpsilon AndAlso Math.Abs(XAxis * ZAxis) <= RhinoMath.SqrtEpsilon AndAlso
          Math.Abs(YAxis * ZAxis) <= RhinoMath.SqrtEpsilon
      End Get
    End Property

    Public Function PointAt(u As Double, v As Double) As Point3d
      Return Origin + XAxis * u + YAxis * v
    End Function
    Public Function PointAt(u As Double, v As Double, w As Double) As Point3d
      Return Origin + XAxis * u + YAxis * v + ZAxis * w
    End Function
    Public Function ClosestParameter(testPoint As Point3d, ByRef s As Double, ByRef t As Double) As Boolean
      Dim d As Vector3d = testPoint - Origin
      s = d * XAxis : t = d * YAxis
      Return IsValid AndAlso RhinoMath.IsValidDouble(s) AndAlso RhinoMath.IsValidDouble(t)
    End Function
    Public Function ClosestPoint(testPoint As Point3d) As Point3d
      Dim s, t As Double
      If Not ClosestParameter(testPoint, s, t) Then Return Point3d.Unset
      Return PointAt(s, t)
    End Function
    ''' <summary>Signed distance along the Z axis.</summary>
    Public Function DistanceTo(testPoint As Point3d) As Double
      Return (testPoint - Origin) * ZAxis
    End Function
    Public Function Rotate(angle As Double, axis As Vector3d) As Boolean
      Return Rotate(angle, axis, Origin)
    End Function
    Public Function Rotate(angle As Double, axis As Vector3d, centerOfRotation As Point3d) As Boolean
      Return Transform(Geometry.Transform.Rotation(angle, axis, centerOfRotation))
    End Function
    Public Function Transform(xform As Transform) As Boolean
      Dim o As Point3d = xform * Origin
      Dim x As Vector3d = xform * (Origin + XAxis) - o
      Dim y As Vector3d = xform * (Origin + YAxis) - o
      Dim p As New Plane(o, x, y)
      Origin = p.Origin : XAxis = p.XAxis : YAxis = p.YAxis : ZAxis = p.ZAxis
      Return IsValid
    End Function
    Public Overrides Function ToString() As String
      Return String.Format("O({0}) Z({1})", Origin, ZAxis)
    End Function
    Public Shared Operator =(a As Plane, b As Plane) As Boolean
      Return a.Origin = b.Origin AndAlso a.XAxis = b.XAxis AndAlso a.YAxis = b.YAxis AndAlso a.ZAxis = b.ZAxis
    End Operator
    Public Shared Operator <>(a As Plane, b As Plane) As Boolean
      Return Not a = b
    End Operator

    ''' <summary>Least-squares plane through the points: the normal is the eigenvector of the smallest eigenvalue of their covariance.</summary>
    Public Shared Function FitPlaneToPoints(points As IEnumerable(Of Point3d), ByRef plane As Plane, ByRef maximumDeviation As Double) As PlaneFitResult
      Dim pts As List(Of Point3d) = points.ToList()
      If pts.Count < 3 Then Return PlaneFitResult.Failure
      Dim c As New Point3d(pts.Average(Function(p) p.X), pts.Average(Function(p) p.Y), pts.Average(Function(p) p.Z))
      Dim m(2, 2) As Double
      For Each p As Point3d In pts
        Dim d As Vector3d = p - c
        For i As Integer = 0 To 2
          For j As Integer = 0 To 2
            m(i, j) += CType(d, Point3d)(i) * CType(d, Point3d)(j)
          Next
        Next
      Next
      Dim vals(2) As Double, vecs(2, 2) As Double
      Jacobi(m, vals, vecs)
      Dim order As Integer() = {0, 1, 2}.OrderBy(Function(k) vals(k)).ToArray()
      Dim normal As New Vector3d(vecs(0, order(0)), vecs(1, order(0)), vecs(2, order(0)))
      Dim xdir As New Vector3d(vecs(0, order(2)), vecs(1, order(2)), vecs(2, order(2)))
      plane = New Plane(c, xdir, Vector3d.CrossProduct(normal, xdir))
      maximumDeviation = 0
      For Each p As Point3d In pts
        maximumDeviation = Math.Max(maximumDeviation, Math.Abs(plane.DistanceTo(p)))
      Next
      If vals(order(1)) <= RhinoMath.ZeroTolerance * Math.Max(1.0, vals(order(2))) Then Return PlaneFitResult.Inconclusive
      Return PlaneFitResult.Success
    End Function
    Public Shared Function FitPlaneToPoints(points As IEnumerable(Of Point3d), ByRef plane As Plane) As PlaneFitResult
      Dim dev As Double
      Return FitPlaneToPoints(points, plane, dev)
    End Function

    Private Shared Sub Jacobi(a As Double(,), d As Double(), v As Double(,))
      For i As Integer = 0 To 2
        For j As Integer = 0 To 2
          v(i, j) = If(i = j, 1.0, 0.0)
        Next
        d(i) = a(i, i)
      Next
      For sweep As Integer = 1 To 50
        Dim off As Double = Math.Abs(a(0, 1)) + Math.Abs(a(0, 2)) + Math.Abs(a(1, 2))
        If off < 1.0E-15 Then Exit For
        For p As Integer = 0 To 1
          For q As Integer = p + 1 To 2
            If Math.Abs(a(p, q)) < 1.0E-300 Then Continue For
            Dim theta As Double = (a(q, q) - a(p, p)) / (2 * a(p, q))
            Dim t As Double = Math.Sign(theta) / (Math.Abs(theta) + Math.Sqrt(theta * theta + 1))
            If theta = 0 Then t = 1
            Dim c As Double = 1 / Math.Sqrt(t * t + 1), s As Double = t * c
            For k As Integer = 0 To 2
              Dim akp As Double = a(k, p), akq As Double = a(k, q)
              a(k, p) = c * akp - s * akq : a(k, q) = s * akp + c * akq
            Next
            For k As Integer = 0 To 2
              Dim apk As Double = a(p, k), aqk As Double = a(q, k)
              a(p, k) = c * apk - s * aqk : a(q, k) = s * apk + c * aqk
            Next
            For k As Integer = 0 To 2
              Dim vkp As Double = v(k, p), vkq As Double = v(k, q)
              v(k, p) = c * vkp - s * vkq : v(k, q) = s * vkp + c * vkq
            Next
          Next
        Next
      Next
      For i As Integer = 0 To 2
        d(i) = a(i, i)
      Next
    End Sub
  End Structure
End Namespace
