' Stand-in for Rhino.Geometry.Line, Interval and BoundingBox of RhinoCommon, written from the calls in src/.
Namespace Rhino.Geometry
  Public Structure Line
    Public Property From As Point3d
    Public Property [To] As Point3d

    Public Sub New(from As Point3d, [to] As Point3d)
      Me.From = from : Me.To = [to]
    End Sub
    Public Sub New(start As Point3d, span As Vector3d)
      Me.New(start, start + span)
    End Sub
    Public Sub New(x0 As Double, y0 As Double, z0 As Double, x1 As Double, y1 As Double, z1 As Double)
      Me.New(New Point3d(x0, y0, z0), New Point3d(x1, y1, z1))
    End Sub

    Public Shared ReadOnly Property Unset As Line
      Get
        Return New Line(Point3d.Unset, Point3d.Unset)
      End Get
    End Property
    Public ReadOnly Property IsValid As Boolean
      Get
        Return From.IsValid AndAlso [To].IsValid AndAlso From <> [To]
      End Get
    End Property
    Public ReadOnly Property Direction As Vector3d
      Get
        Return [To] - From
      End Get
    End Property
    Public ReadOnly Property Length As Double
      Get
        Return From.DistanceTo([To])
      End Get
    End Property
    Public ReadOnly Property BoundingBox As BoundingBox
      Get
        Return New BoundingBox({From, [To]})
      End Get
    End Property
    Public Function PointAt(t As Double) As Point3d
      Return From + Direction * t
    End Function
    Public Function ClosestParameter(testPoint As Point3d) As Double
      Dim d As Vector3d = Direction
      Dim l2 As Double = d.SquareLength
      If l2 = 0 Then Return 0
      Return ((testPoint - From) * d) / l2
    End Function
    Public Function ClosestPoint(testPoint As Point3d, limitToFiniteSegment As Boolean) As Point3d
      Dim t As Double = ClosestParameter(testPoint)
      If limitToFiniteSegment Then t = Math.Max(0, Math.Min(1, t))
      Return PointAt(t)
    End Function
    Public Function DistanceTo(testPoint As Point3d, limitToFiniteSegment As Boolean) As Double
      Return ClosestPoint(testPoint, limitToFiniteSegment).DistanceTo(testPoint)
    End Function
    Public Function Transform(xform As Transform) As Boolean
      From = xform * From : [To] = xform * [To]
      Return True
    End Function
    Public Overrides Function ToString() As String
      Return String.Format("{0} -> {1}", From, [To])
    End Function
  End Structure

  Public Structure Interval
    Public Property T0 As Double
    Public Property T1 As Double

    Public Sub New(t0 As Double, t1 As Double)
      Me.T0 = t0 : Me.T1 = t1
    End Sub
    ''' <summary>
    ''' Any index other than 0 reads T1 here, and the setter writes T1 for any such index, whereas
    ''' RhinoCommon's indexer throws IndexOutOfRangeException for indices other than 0 and 1.
    ''' </summary>
    Default Public Property Item(index As Integer) As Double
      Get
        Return If(index = 0, T0, T1)
      End Get
      Set(value As Double)
        If index = 0 Then T0 = value Else T1 = value
      End Set
    End Property
    Public Shared ReadOnly Property Unset As Interval
      Get
        Return New Interval(RhinoMath.UnsetValue, RhinoMath.UnsetValue)
      End Get
    End Property
    Public ReadOnly Property Min As Double
      Get
        Return Math.Min(T0, T1)
      End Get
    End Property
    Public ReadOnly Property Max As Double
      Get
        Return Math.Max(T0, T1)
      End Get
    End Property
    Public ReadOnly Property Mid As Double
      Get
        Return (T0 + T1) / 2
      End Get
    End Property
    Public ReadOnly Property Length As Double
      Get
        Return T1 - T0
      End Get
    End Property
    Public ReadOnly Property IsValid As Boolean
      Get
        Return RhinoMath.IsValidDouble(T0) AndAlso RhinoMath.IsValidDouble(T1)
      End Get
    End Property
    Public ReadOnly Property IsSingleton As Boolean
      Get
        Return IsValid AndAlso T0 = T1
      End Get
    End Property
    Public Function ParameterAt(normalizedParameter As Double) As Double
      Return T0 + (T1 - T0) * normalizedParameter
    End Function
    Public Function NormalizedParameterAt(intervalParameter As Double) As Double
      Return (intervalParameter - T0) / (T1 - T0)
    End Function
    Public Overrides Function ToString() As String
      Return String.Format(Globalization.CultureInfo.InvariantCulture, "{0} To {1}", T0, T1)
    End Function
  End Structure

  Public Structure BoundingBox
    Public Property Min As Point3d
    Public Property Max As Point3d

    Public Sub New(min As Point3d, max As Point3d)
      Me.Min = min : Me.Max = max
    End Sub
    Public Sub New(minX As Double, minY As Double, minZ As Double, maxX As Double, maxY As Double, maxZ As Double)
      Me.New(New Point3d(minX, minY, minZ), New Point3d(maxX, maxY, maxZ))
    End Sub
    Public Sub New(points As IEnumerable(Of Point3d))
      Me.New(Empty.Min, Empty.Max)
      For Each p As Point3d In points
        Union(p)
      Next
    End Sub

    Public Shared ReadOnly Property Empty As BoundingBox
      Get
        Return New BoundingBox(New Point3d(1, 0, 0), New Point3d(-1, 0, 0))
      End Get
    End Property
    Public Shared ReadOnly Property Unset As BoundingBox
      Get
        Return New BoundingBox(Point3d.Unset, Point3d.Unset)
      End Get
    End Property
    Public ReadOnly Property IsValid As Boolean
      Get
        Return Min.IsValid AndAlso Max.IsValid AndAlso Min.X <= Max.X AndAlso Min.Y <= Max.Y AndAlso Min.Z <= Max.Z
      End Get
    End Property
    Public ReadOnly Property Center As Point3d
      Get
        Return (Min + Max) * 0.5
      End Get
    End Property
    Public ReadOnly Property Diagonal As Vector3d
      Get
        Return Max - Min
      End Get
    End Property
    Public Function PointAt(tx As Double, ty As Double, tz As Double) As Point3d
      Return New Point3d(Min.X + (Max.X - Min.X) * tx, Min.Y + (Max.Y - Min.Y) * ty, Min.Z + (Max.Z - Min.Z) * tz)
    End Function
    Public Function Contains(p As Point3d) As Boolean
      Return IsValid AndAlso Min.X <= p.X AndAlso p.X <= Max.X AndAlso Min.Y <= p.Y AndAlso p.Y <= Max.Y AndAlso Min.Z <= p.Z AndAlso p.Z <= Max.Z
    End Function
    Public Function GetCorners() As Point3d()
      Return {New Point3d(Min.X, Min.Y, Min.Z), New Point3d(Max.X, Min.Y, Min.Z), New Point3d(Max.X, Max.Y, Min.Z), New Point3d(Min.X, Max.Y, Min.Z),
              New Point3d(Min.X, Min.Y, Max.Z), New Point3d(Max.X, Min.Y, Max.Z), New Point3d(Max.X, Max.Y, Max.Z), New Point3d(Min.X, Max.Y, Max.Z)}
    End Function
    Public Sub Union(point As Point3d)
      If Not point.IsValid Then Return
      If Not IsValid Then
        Min = point : Max = point
      Else
        Min = New Point3d(Math.Min(Min.X, point.X), Math.Min(Min.Y, point.Y), Math.Min(Min.Z, point.Z))
        Max = New Point3d(Math.Max(Max.X, point.X), Math.Max(Max.Y, point.Y), Math.Max(Max.Z, point.Z))
      End If
    End Sub
    Public Sub Union(other As BoundingBox)
      If Not other.IsValid Then Return
      Union(other.Min) : Union(other.Max)
    End Sub
    Public Sub Inflate(amount As Double)
      If Not IsValid Then Return
      Min = Min - New Vector3d(amount, amount, amount) : Max = Max + New Vector3d(amount, amount, amount)
    End Sub
    Public Overrides Function ToString() As String
      Return String.Format("{0} - {1}", Min, Max)
    End Function
  End Structure
End Namespace
