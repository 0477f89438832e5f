' Stand-in for Rhino.Geometry.Point3d, Point3f and Vector3d of RhinoCommon, written from the calls in src/.
Namespace Rhino.Geometry
  Public Structure Point3d
    Public Property X As Double
    Public Property Y As Double
    Public Property Z As Double

    Public Sub New(x As Double, y As Double, z As Double)
      Me.X = x : Me.Y = y : Me.Z = z
    End Sub
    Public Sub New(v As Vector3d)
      Me.New(v.X, v.Y, v.Z)
    End Sub
    Public Sub New(p As Point3f)
      Me.New(p.X, p.Y, p.Z)
    End Sub

    Public Shared ReadOnly Property Origin As Point3d
      Get
        Return New Point3d(0, 0, 0)
      End Get
    End Property
    Public Shared ReadOnly Property Unset As Point3d
      Get
        Return New Point3d(RhinoMath.UnsetValue, RhinoMath.UnsetValue, RhinoMath.UnsetValue)
      End Get
    End Property
    Public ReadOnly Property IsValid As Boolean
      Get
        Return RhinoMath.IsValidDouble(X) AndAlso RhinoMath.IsValidDouble(Y) AndAlso RhinoMath.IsValidDouble(Z)
      End Get
    End Property

    Default Public Property Item(index As Integer) As Double
      Get
        ' This indexer differs from RhinoCommon, which throws IndexOutOfRangeException for an
        ' index outside 0 to 2. Here any index other than 0 or 1 reads Z, and the setter writes Z.
        Return If(index = 0, X, If(index = 1, Y, Z))
      End Get
      Set(value As Double)
        If index = 0 Then X = value Else If index = 1 Then Y = value Else Z = value
      End Set
    End Property

    Public Function DistanceTo(other As Point3d) As Double
      Return (Me - other).Length
    End Function
    Public Sub Transform(xform As Transform)
      Dim p As Point3d = xform * Me
      X = p.X : Y = p.Y : Z = p.Z
    End Sub
    Public Function CompareTo(other As Point3d) As Integer
      If X <> other.X Then Return X.CompareTo(other.X)
      If Y <> other.Y Then Return Y.CompareTo(other.Y)
      Return Z.CompareTo(other.Z)
    End Function
    Public Overrides Function ToString() As String
      Return String.Format(Globalization.CultureInfo.InvariantCulture, "{0},{1},{2}", X, Y, Z)
    End Function

    Public Shared Operator +(a As Point3d, b As Vector3d) As Point3d
      Return New Point3d(a.X + b.X, a.Y + b.Y, a.Z + b.Z)
    End Operator
    Public Shared Operator +(a As Point3d, b As Point3d) As Point3d
      Return New Point3d(a.X + b.X, a.Y + b.Y, a.Z + b.Z)
    End Operator
    Public Shared Operator -(a As Point3d, b As Vector3d) As Point3d
      Return New Point3d(a.X - b.X, a.Y - b.Y, a.Z - b.Z)
    End Operator
    Public Shared Operator -(a As Point3d, b As Point3d) As Vector3d
      Return New Vector3d(a.X - b.X, a.Y - b.Y, a.Z - b.Z)
    End Operator
    Public Shared Operator -(a As Point3d) As Point3d
      Return New Point3d(-a.X, -a.Y, -a.Z)
    End Operator
    Public Shared Operator *(a As Point3d, t As Double) As Point3d
      Return New Point3d(a.X * t, a.Y * t, a.Z * t)
    End Operator
    Public Shared Operator *(t As Double, a As Point3d) As Point3d
      Return a * t
    End Operator
    Public Shared Operator /(a As Point3d, t As Double) As Point3d
      Return New Point3d(a.X / t, a.Y / t, a.Z / t)
    End Operator
    Public Shared Operator =(a As Point3d, b As Point3d) As Boolean
      Return a.X = b.X AndAlso a.Y = b.Y AndAlso a.Z = b.Z
    End Operator
    Public Shared Operator <>(a As Point3d, b As Point3d) As Boolean
      Return Not a = b
    End Operator
    Public Shared Narrowing Operator CType(p As Point3d) As Vector3d
      Return New Vector3d(p.X, p.Y, p.Z)
    End Operator
    Public Shared Widening Operator CType(p As Point3f) As Point3d
      Return New Point3d(p.X, p.Y, p.Z)
    End Operator
  End Structure

  Public Structure Point3f
    Public Property X As Single
    Public Property Y As Single
    Public Property Z As Single
    Public Sub New(x As Single, y As Single, z As Single)
      Me.X = x : Me.Y = y : Me.Z = z
    End Sub
    Public Shared Narrowing Operator CType(p As Point3d) As Point3f
      Return New Point3f(CSng(p.X), CSng(p.Y), CSng(p.Z))
    End Operator
  End Structure

  Public Structure Vector3d
    Public Property X As Double
    Public Property Y As Double
    Public Property Z As Double

    Public Sub New(x As Double, y As Double, z As Double)
      Me.X = x : Me.Y = y : Me.Z = z
    End Sub
    Public Sub New(p As Point3d)
      Me.New(p.X, p.Y, p.Z)
    End Sub

    Public Shared ReadOnly Property Zero As Vector3d
      Get
        Return New Vector3d(0, 0, 0)
      End Get
    End Property
    Public Shared ReadOnly Property XAxis As Vector3d
      Get
        Return New Vector3d(1, 0, 0)
      End Get
    End Property
    Public Shared ReadOnly Property YAxis As Vector3d
      Get
        Return New Vector3d(0, 1, 0)
      End Get
    End Property
    Public Shared ReadOnly Property ZAxis As Vector3d
      Get
        Return New Vector3d(0, 0, 1)
      End Get
    End Property
    Public Shared ReadOnly Property Unset As Vector3d
      Get
        Return New Vector3d(RhinoMath.UnsetValue, RhinoMath.UnsetValue, RhinoMath.UnsetValue)
      End Get
    End Property

    Public ReadOnly Property IsValid As Boolean
      Get
        Return RhinoMath.IsValidDouble(X) AndAlso RhinoMath.IsValidDouble(Y) AndAlso RhinoMath.IsValidDouble(Z)
      End Get
    End Property
    Public ReadOnly Property Length As Double
      Get
        Return Math.Sqrt(X * X + Y * Y + Z * Z)
      End Get
    End Property
    Public ReadOnly Property SquareLength As Double
      Get
        Return X * X + Y * Y + Z * Z
      End Get
    End Property
    Public ReadOnly Property IsZero As Boolean
      Get
        Return X = 0 AndAlso Y = 0 AndAlso Z = 0
      End Get
    End Property
    Public ReadOnly Property IsUnitVector As Boolean
      Get
        Return Math.Abs(Length - 1.0) <= RhinoMath.SqrtEpsilon
      End Get
    End Property
    Public Function IsTiny(tolerance As Double) As Boolean
      Return Math.Abs(X) <= tolerance AndAlso Math.Abs(Y) <= tolerance AndAlso Math.Abs(Z) <= tolerance
    End Function
    Public Function IsTiny() As Boolean
      Return IsTiny(RhinoMath.ZeroTolerance)
    End Function

    Public Function Unitize() As Boolean
      Dim l As Double = Length
      If l <= 0 OrElse Not IsValid Then Return False
      X /= l : Y /= l : Z /= l
      Return True
    End Function
    Public Function Reverse() As Boolean
      X = -X : Y = -Y : Z = -Z
      Return True
    End Function
    ''' <summary>Rotates in place about the axis by the right-hand rule (Rodrigues' formula).</summary>
    Public Function Rotate(angleRadians As Double, rotationAxis As Vector3d) As Boolean
      If Not rotationAxis.Unitize() Then Return False
      Dim c As Double = Math.Cos(angleRadians), s As Double = Math.Sin(angleRadians)
      Dim v As Vector3d = Me
      SetXYZ(v * c + CrossProduct(rotationAxis, v) * s + rotationAxis * ((rotationAxis * v) * (1 - c)))
      Return True
    End Function
    Public Function IsParallelTo(other As Vector3d) As Integer
      Return IsParallelTo(other, Math.PI / 180.0)
    End Function
    ''' <summary>+1 parallel, -1 anti-parallel, 0 otherwise or when either vector is zero.</summary>
    Public Function IsParallelTo(other As Vector3d, angleTolerance As Double) As Integer
      Dim l As Double = Length * other.Length
      If l <= 0 Then Return 0
      Dim cos As Double = (Me * other) / l
      Dim cosTol As Double = Math.Cos(angleTolerance)
      If cos >= cosTol Then Return 1
      If cos <= -cosTol Then Return -1
      Return 0
    End Function
    ''' <summary>Sets this vector to one perpendicular to other: the two largest components swapped, one negated, the third zero.</summary>
    Public Function PerpendicularTo(other As Vector3d) As Boolean
      Dim ax As Double = Math.Abs(other.X), ay As Double = Math.Abs(other.Y), az As Double = Math.Abs(other.Z)
      If ay > ax Then
        If az > ay Then
          SetXYZ(New Vector3d(0, other.Z, -other.Y))
        ElseIf az >= ax Then
          SetXYZ(New Vector3d(0, -other.Z, other.Y))
        Else
          SetXYZ(New Vector3d(other.Y, -other.X, 0))
        End If
      ElseIf az > ax Then
        SetXYZ(New Vector3d(other.Z, 0, -other.X))
      ElseIf az > ay Then
        SetXYZ(New Vector3d(-other.Z, 0, other.X))
      Else
        SetXYZ(New Vector3d(-other.Y, other.X, 0))
      End If
      Return Not IsZero
    End Function
    Public Sub Transform(xform As Transform)
      SetXYZ(xform * Me)
    End Sub
    Private Sub SetXYZ(v As Vector3d)
      X = v.X : Y = v.Y : Z = v.Z
    End Sub
    Public Overrides Function ToString() As String
      Return String.Format(Globalization.CultureInfo.InvariantCulture, "{0},{1},{2}", X, Y, Z)
    End Function

    Public Shared Function CrossProduct(a As Vector3d, b As Vector3d) As Vector3d
      Return New Vector3d(a.Y * b.Z - a.Z * b.Y, a.Z * b.X - a.X * b.Z, a.X * b.Y - a.Y * b.X)
    End Function
    Public Shared Function VectorAngle(a As Vector3d, b As Vector3d) As Double
      If Not a.Unitize() OrElse Not b.Unitize() Then Return RhinoMath.UnsetValue
      Return Math.Acos(Math.Max(-1.0, Math.Min(1.0, a * b)))
    End Function
    ''' <summary>The angle from a to b measured counter-clockwise in the plane, in [0, 2π).</summary>
    Public Shared Function VectorAngle(a As Vector3d, b As Vector3d, plane As Plane) As Double
      Dim x1 As Double = a * plane.XAxis, y1 As Double = a * plane.YAxis
      Dim x2 As Double = b * plane.XAxis, y2 As Double = b * plane.YAxis
      If (x1 = 0 AndAlso y1 = 0) OrElse (x2 = 0 AndAlso y2 = 0) Then Return RhinoMath.UnsetValue
      Dim angle As Double = Math.Atan2(y2, x2) - Math.Atan2(y1, x1)
      If angle < 0 Then angle += RhinoMath.TwoPI
      Return angle
    End Function

    Public Shared Operator +(a As Vector3d, b As Vector3d) As Vector3d
      Return New Vector3d(a.X + b.X, a.Y + b.Y, a.Z + b.Z)
    End Operator
    Public Shared Operator -(a As Vector3d, b As Vector3d) As Vector3d
      Return New Vector3d(a.X - b.X, a.Y - b.Y, a.Z - b.Z)
    End Operator
    Public Shared Operator -(a As Vector3d) As Vector3d
      Return New Vector3d(-a.X, -a.Y, -a.Z)
    End Operator
    Public Shared Operator *(a As Vector3d, t As Double) As Vector3d
      Return New Vector3d(a.X * t, a.Y * t, a.Z * t)
    End Operator
    Public Shared Operator *(t As Double, a As Vector3d) As Vector3d
      Return a * t
    End Operator
    Public Shared Operator /(a As Vector3d, t As Double) As Vector3d
      Return New Vector3d(a.X / t, a.Y / t, a.Z / t)
    End Operator
    Public Shared Operator *(a As Vector3d, b As Vector3d) As Double
      Return a.X * b.X + a.Y * b.Y + a.Z * b.Z
    End Operator
    Public Shared Operator =(a As Vector3d, b As Vector3d) As Boolean
      Return a.X = b.X AndAlso a.Y = b.Y AndAlso a.Z = b.Z
    End Operator
    Public Shared Operator <>(a As Vector3d, b As Vector3d) As Boolean
      Return Not a = b
    End Operator
    Public Shared Narrowing Operator CType(v As Vector3d) As Point3d
      Return New Point3d(v.X, v.Y, v.Z)
    End Operator
  End Structure
End Namespace
