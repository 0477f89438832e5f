' Holds the six corners of a hexagon and builds regular hexagons on a plane. It exposes them as
' corners, edges, a closed polyline, a fitted plane or evenly spaced edge points. The corners live
' in one array: HorizontalHexagon or VerticalHexagon fills it and the other members read it, so
' until one of them runs all corners sit at the origin. Corner indices run 0 to 5 around the
' hexagon, and edge i joins corner i to corner i + 1, wrapping after 5.
Imports Rhino.Geometry

Namespace PointComponents
Public Class GH_Hexagon

#Region "private variables"
  Protected m_C() As Point3d
#End Region

#Region "trig tables"
 ''' <summary>
 ''' Cosines and sines of multiples of 60 degrees, starting at 0, give a hexagon with a corner on
 ''' the plane's X axis.
 ''' </summary>
 Protected Shared cos_pi() As Double = {Math.Cos(0 * Math.PI / 3.0), _
                                        Math.Cos(1 * Math.PI / 3.0), _
                                        Math.Cos(2 * Math.PI / 3.0), _
                                        Math.Cos(3 * Math.PI / 3.0), _
                                        Math.Cos(4 * Math.PI / 3.0), _
                                        Math.Cos(5 * Math.PI / 3.0)}
  Protected Shared sin_pi() As Double = {Math.Sin(0 * Math.PI / 3.0), _
                                         Math.Sin(1 * Math.PI / 3.0), _
                                         Math.Sin(2 * Math.PI / 3.0), _
                                         Math.Sin(3 * Math.PI / 3.0), _
                                         Math.Sin(4 * Math.PI / 3.0), _
                                         Math.Sin(5 * Math.PI / 3.0)}
  ''' <summary>
  ''' These are the same angles shifted by 90 degrees (1.5π/3 is π/2), which puts a corner on the
  ''' plane's Y axis.
  ''' </summary>
  Protected Shared cos_pi_05() As Double = {Math.Cos(1.5 * Math.PI / 3.0), _
                                            Math.Cos(2.5 * Math.PI / 3.0), _
                                            Math.Cos(3.5 * Math.PI / 3.0), _
                                            Math.Cos(4.5 * Math.PI / 3.0), _
                                            Math.Cos(5.5 * Math.PI / 3.0), _
                                            Math.Cos(6.5 * Math.PI / 3.0)}
  Protected Shared sin_pi_05() As Double = {Math.Sin(1.5 * Math.PI / 3.0), _
                                            Math.Sin(2.5 * Math.PI / 3.0), _
                                            Math.Sin(3.5 * Math.PI / 3.0), _
                                            Math.Sin(4.5 * Math.PI / 3.0), _
                                            Math.Sin(5.5 * Math.PI / 3.0), _
                                            Math.Sin(6.5 * Math.PI / 3.0)}
#End Region

#Region "constructor"

  Public Sub New()
    ReDim Me.m_C(0 To 5)

    For i As Integer = 0 To Me.m_C.Length - 1
      Me.m_C(i) = Point3d.Origin
    Next i
  End Sub
#End Region

#Region "public methods"
  Public Sub HorizontalHexagon(ByVal pBase As Plane, ByVal pCenter As Point3d, ByVal dRadius As Double)
    For i As Integer = 0 To 5
      ' Only the center's X and Y are used, as coordinates in pBase, and Z is ignored; with radius
      ' 2 and center (0, 0), corner 0 is at plane (2, 0) and corner 1 at (1, 1.732).
      Me.m_C(i) = pBase.PointAt(pCenter.X + dRadius * cos_pi(i), pCenter.Y + dRadius * sin_pi(i))
    Next i
  End Sub
  Public Sub VerticalHexagon(ByVal pBase As Plane, ByVal pCenter As Point3d, ByVal dRadius As Double)
    For i As Integer = 0 To 5
      Me.m_C(i) = pBase.PointAt(pCenter.X + dRadius * cos_pi_05(i), pCenter.Y + dRadius * sin_pi_05(i))
    Next i
  End Sub

  ''' <summary>
  ''' The index must be 0 to 5; the setter can move a single corner, which leaves the hexagon
  ''' irregular.
  ''' </summary>
  Default Public Property Corner(ByVal index As Integer) As Point3d
    Get
      Return Me.m_C(index)
    End Get
    Set(ByVal value As Point3d)
      Me.m_C(index) = value
    End Set
  End Property

  Public ReadOnly Property Edge(ByVal index As Integer) As Line
    Get
      If index = 5 Then
        Return New Line(Me.m_C(5), Me.m_C(0))
      End If
      Return New Line(Me.m_C(index), Me.m_C(index + 1))
    End Get
  End Property

  Public Function Hexagon() As Polyline
    Dim PL As New Polyline(7)
    For i As Integer = 0 To 5
      PL.Add(Me.m_C(i))
    Next i
    PL.Add(PL.First)

    Return PL
  End Function
  Public Function BasePlane() As Plane
    ' For a regular hexagon, the midpoint of opposite corners 0 and 3 is the center; the plane's X
    ' axis points toward corner 0, and the midpoint of corners 1 and 2 fixes the Y side.
    Dim P0 As Point3d = Me.Interpolate(0, 3, 0.5)
    Dim P1 As Point3d = Me.Interpolate(1, 2, 0.5)

    Return New Plane(P0, Me.m_C(0), P1)
  End Function
  Public Function Divide(ByVal SegmentCount As Integer) As List(Of Point3d)
    Dim l As New List(Of Point3d)((SegmentCount - 1) * 6)
    Dim d As Double = 1.0 / SegmentCount

    For i As Integer = 0 To 5
      Dim i1 As Integer = (i + 1) Mod 6
      ' Stopping half a step short of 1 keeps rounding in the Double loop from adding each edge's
      ' end corner, which the next edge already starts with; with 3 segments, j takes 0, 1/3 and
      ' 2/3, giving 3 points per edge and 18 in all.
      Dim M As Double = 1.0 - d * 0.5
      For j As Double = 0 To M Step d
        l.Add(Me.Interpolate(i, i1, j))
      Next j
    Next i

    Return l
  End Function
#End Region

#Region "auxiliary methods"
  Protected Function Interpolate(ByVal i0 As Integer, ByVal i1 As Integer, ByVal f As Double) As Point3d
    ' Linear interpolation from corner i0 (f = 0) to corner i1 (f = 1).
    Return New Point3d(Me.m_C(i0).X + f * (Me.m_C(i1).X - Me.m_C(i0).X), Me.m_C(i0).Y + f * (Me.m_C(i1).Y - Me.m_C(i0).Y), Me.m_C(i0).Z + f * (Me.m_C(i1).Z - Me.m_C(i0).Z))
  End Function
#End Region

End Class
End Namespace
