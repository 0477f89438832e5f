' Stand-in for Grasshopper.Kernel.Geometry (Node2, Line2) and Grasshopper.Kernel.Geometry.Voronoi.Cell2
' of the Grasshopper SDK, written from the calls in src/: a convex 2D cell cut down by lines.
Namespace Grasshopper.Kernel.Geometry
  Public Class Node2
    Public Sub New(x As Double, y As Double)
      Me.X = x : Me.Y = y
    End Sub
    Public Property X As Double
    Public Property Y As Double
  End Class

  Public Class Line2
    Public Sub New(ax As Double, ay As Double, bx As Double, by As Double)
      A = New Node2(ax, ay) : B = New Node2(bx, by)
    End Sub
    Public Property A As Node2
    Public Property B As Node2
    ''' <summary>Positive on the left of A→B, negative on the right.</summary>
    Public Function Side(x As Double, y As Double) As Double
      Return (B.X - A.X) * (y - A.Y) - (B.Y - A.Y) * (x - A.X)
    End Function
  End Class
End Namespace

Namespace Grasshopper.Kernel.Geometry.Voronoi
  ''' <summary>A convex cell around a centre: at first the square of half-size radius, then cut by lines.</summary>
  Public Class Cell2
    Private ReadOnly m_center As Node2
    Private m_nodes As New List(Of Node2)

    Public Sub New(center As Node2, radius As Double)
      m_center = center
      m_nodes.Add(New Node2(center.X - radius, center.Y - radius))
      m_nodes.Add(New Node2(center.X + radius, center.Y - radius))
      m_nodes.Add(New Node2(center.X + radius, center.Y + radius))
      m_nodes.Add(New Node2(center.X - radius, center.Y + radius))
    End Sub

    ''' <summary>Keeps the part of the cell on the side of the line that holds the centre; True if anything was cut off.</summary>
    Public Function Slice(line As Line2) As Boolean
      Dim keep As Double = If(line.Side(m_center.X, m_center.Y) < 0, -1.0, 1.0)
      Dim result As New List(Of Node2)
      Dim cut As Boolean = False
      For i As Integer = 0 To m_nodes.Count - 1
        Dim p As Node2 = m_nodes(i), q As Node2 = m_nodes((i + 1) Mod m_nodes.Count)
        Dim sp As Double = keep * line.Side(p.X, p.Y), sq As Double = keep * line.Side(q.X, q.Y)
        If sp >= 0 Then result.Add(p) Else cut = True
        If (sp > 0 AndAlso sq < 0) OrElse (sp < 0 AndAlso sq > 0) Then
          Dim f As Double = sp / (sp - sq)
          result.Add(New Node2(p.X + (q.X - p.X) * f, p.Y + (q.Y - p.Y) * f))
        End If
      Next
      m_nodes = result
      Return cut
    End Function

    ''' <summary>The cell's outline as a closed polyline in the world XY plane; Nothing when nothing is left.</summary>
    Public Function ToPolyline() As Rhino.Geometry.Polyline
      If m_nodes.Count < 3 Then Return Nothing
      Dim pl As New Rhino.Geometry.Polyline(m_nodes.Select(Function(n) New Rhino.Geometry.Point3d(n.X, n.Y, 0)))
      pl.Add(pl(0))
      Return pl
    End Function
  End Class
End Namespace
