' Stand-in for Rhino.Geometry.Transform of RhinoCommon (a 4x4 matrix), written from the calls in src/.
Namespace Rhino.Geometry
  Public Structure Transform
    Private m As Double(,)

    Private ReadOnly Property Matrix As Double(,)
      Get
        If m Is Nothing Then m = New Double(3, 3) {}
        Return m
      End Get
    End Property
    Default Public Property Item(row As Integer, column As Integer) As Double
      Get
        Return Matrix(row, column)
      End Get
      Set(value As Double)
        Dim copy As Double(,) = CType(Matrix.Clone(), Double(,))
        copy(row, column) = value
        m = copy
      End Set
    End Property

    Public Shared ReadOnly Property Identity As Transform
      Get
        Dim t As New Transform
        t.m = New Double(,) {{1, 0, 0, 0}, {0, 1, 0, 0}, {0, 0, 1, 0}, {0, 0, 0, 1}}
        Return t
      End Get
    End Property
    ''' <summary>
    ''' A Transform that is left default or made with New holds no array, so IsValid is False here
    ''' until one of its elements is read or set. In RhinoCommon the same default matrix is all
    ''' zeros and counts as valid.
    ''' </summary>
    Public ReadOnly Property IsValid As Boolean
      Get
        Return m IsNot Nothing AndAlso m.Cast(Of Double).All(Function(x) RhinoMath.IsValidDouble(x))
      End Get
    End Property

    Private Shared Function FromRows(r0 As Double(), r1 As Double(), r2 As Double()) As Transform
      Dim t As New Transform
      t.m = New Double(,) {{r0(0), r0(1), r0(2), r0(3)}, {r1(0), r1(1), r1(2), r1(3)}, {r2(0), r2(1), r2(2), r2(3)}, {0, 0, 0, 1}}
      Return t
    End Function
    Public Shared Function Translation(motion As Vector3d) As Transform
      Return FromRows({1, 0, 0, motion.X}, {0, 1, 0, motion.Y}, {0, 0, 1, motion.Z})
    End Function
    ''' <summary>Rotation by the right-hand rule about the axis through the centre.</summary>
    Public Shared Function Rotation(angleRadians As Double, rotationAxis As Vector3d, rotationCenter As Point3d) As Transform
      Dim a As Vector3d = rotationAxis
      If Not a.Unitize() Then Return Identity
      Dim c As Double = Math.Cos(angleRadians), s As Double = Math.Sin(angleRadians), k As Double = 1 - c
      Dim r As Transform = FromRows({c + a.X * a.X * k, a.X * a.Y * k - a.Z * s, a.X * a.Z * k + a.Y * s, 0},
                                    {a.Y * a.X * k + a.Z * s, c + a.Y * a.Y * k, a.Y * a.Z * k - a.X * s, 0},
                                    {a.Z * a.X * k - a.Y * s, a.Z * a.Y * k + a.X * s, c + a.Z * a.Z * k, 0})
      Return Translation(CType(rotationCenter, Vector3d)) * r * Translation(-CType(rotationCenter, Vector3d))
    End Function
    ''' <summary>The rotation that turns startDirection into endDirection about the centre.</summary>
    Public Shared Function Rotation(startDirection As Vector3d, endDirection As Vector3d, rotationCenter As Point3d) As Transform
      Dim axis As Vector3d = Vector3d.CrossProduct(startDirection, endDirection)
      Dim angle As Double = Vector3d.VectorAngle(startDirection, endDirection)
      If axis.IsTiny(1.0E-12) Then
        If startDirection * endDirection >= 0 Then Return Identity
        axis.PerpendicularTo(startDirection)
      End If
      Return Rotation(angle, axis, rotationCenter)
    End Function
    ''' <summary>Maps world coordinates to the coordinates of plane.</summary>
    Private Shared Function ToPlane(plane As Plane) As Transform
      Dim o As Vector3d = CType(plane.Origin, Vector3d)
      Return FromRows({plane.XAxis.X, plane.XAxis.Y, plane.XAxis.Z, -(plane.XAxis * o)},
                      {plane.YAxis.X, plane.YAxis.Y, plane.YAxis.Z, -(plane.YAxis * o)},
                      {plane.ZAxis.X, plane.ZAxis.Y, plane.ZAxis.Z, -(plane.ZAxis * o)})
    End Function
    Private Shared Function FromPlane(plane As Plane) As Transform
      Return FromRows({plane.XAxis.X, plane.YAxis.X, plane.ZAxis.X, plane.Origin.X},
                      {plane.XAxis.Y, plane.YAxis.Y, plane.ZAxis.Y, plane.Origin.Y},
                      {plane.XAxis.Z, plane.YAxis.Z, plane.ZAxis.Z, plane.Origin.Z})
    End Function
    ''' <summary>Moves geometry from the first plane to the second, keeping its coordinates in the plane.</summary>
    Public Shared Function PlaneToPlane(plane0 As Plane, plane1 As Plane) As Transform
      Return FromPlane(plane1) * ToPlane(plane0)
    End Function
    ''' <summary>Turns coordinates in plane0 into coordinates in plane1, the geometry itself not moving.</summary>
    Public Shared Function ChangeBasis(plane0 As Plane, plane1 As Plane) As Transform
      Return ToPlane(plane1) * FromPlane(plane0)
    End Function

    Public Shared Operator *(a As Transform, b As Transform) As Transform
      Dim r As New Transform
      r.m = New Double(3, 3) {}
      For i As Integer = 0 To 3
        For j As Integer = 0 To 3
          For k As Integer = 0 To 3
            r.m(i, j) += a.Matrix(i, k) * b.Matrix(k, j)
          Next
        Next
      Next
      Return r
    End Operator
    Public Shared Operator *(t As Transform, p As Point3d) As Point3d
      Dim x As Double() = {p.X, p.Y, p.Z, 1}
      Dim r(3) As Double
      For i As Integer = 0 To 3
        For k As Integer = 0 To 3
          r(i) += t.Matrix(i, k) * x(k)
        Next
      Next
      If r(3) <> 0 AndAlso r(3) <> 1 Then Return New Point3d(r(0) / r(3), r(1) / r(3), r(2) / r(3))
      Return New Point3d(r(0), r(1), r(2))
    End Operator
    Public Shared Operator *(t As Transform, v As Vector3d) As Vector3d
      Dim x As Double() = {v.X, v.Y, v.Z}
      Dim r(2) As Double
      For i As Integer = 0 To 2
        For k As Integer = 0 To 2
          r(i) += t.Matrix(i, k) * x(k)
        Next
      Next
      Return New Vector3d(r(0), r(1), r(2))
    End Operator
  End Structure
End Namespace
