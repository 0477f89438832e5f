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

Namespace Grasshopper.Kernel.Geometry
  ''' <summary>A point node with a tag (the input index).</summary>
  Public Class Node3
    Public Sub New(pt As Rhino.Geometry.Point3d, tag As Integer)
      x = pt.X : y = pt.Y : z = pt.Z : Me.tag = tag
    End Sub
    Public ReadOnly Property x As Double
    Public ReadOnly Property y As Double
    Public ReadOnly Property z As Double
    Public ReadOnly Property tag As Integer
    Friend Function DistanceTo(other As Node3) As Double
      Return Math.Sqrt((x - other.x) ^ 2 + (y - other.y) ^ 2 + (z - other.z) ^ 2)
    End Function
  End Class

  Public Class Node3List
    Private ReadOnly m_nodes As New List(Of Node3)
    Public ReadOnly Property InternalList As List(Of Node3)
      Get
        Return m_nodes
      End Get
    End Property
    Public ReadOnly Property Count As Integer
      Get
        Return m_nodes.Count
      End Get
    End Property
    Default Public ReadOnly Property Item(index As Integer) As Node3
      Get
        Return m_nodes(index)
      End Get
    End Property
    Public Sub Append(node As Node3)
      m_nodes.Add(node)
    End Sub
    Public Sub AppendRange(nodes As IEnumerable(Of Node3))
      m_nodes.AddRange(nodes)
    End Sub
    Public Sub RemoveAt(index As Integer)
      m_nodes.RemoveAt(index)
    End Sub
    Public Function Remove(node As Node3) As Boolean
      Return m_nodes.Remove(node)
    End Function
    Public Sub Clear()
      m_nodes.Clear()
    End Sub
    ''' <summary>A search tree over this list; proximity results are indices into it.</summary>
    Public Function CreateTree(tolerance As Double, includeDuplicates As Boolean, maxItemsPerLeaf As Integer) As Node3Tree
      Return New Node3Tree(Me)
    End Function
  End Class

  Public Class Node3Tree
    Friend ReadOnly List As Node3List
    Friend Sub New(list As Node3List)
      Me.List = list
      Root = New Node3TreeNode()
    End Sub
    Public ReadOnly Property Root As Node3TreeNode
    ''' <summary>Finds the nodes of the list within the proximity's distance range of its node.</summary>
    Public Sub SolveProximity(proximity As Node3Proximity)
      For i As Integer = 0 To List.Count - 1
        If List(i) Is proximity.Node OrElse proximity.Indices.Count >= proximity.MaxResults Then Continue For
        Dim d As Double = List(i).DistanceTo(proximity.Node)
        If d >= proximity.MinDistance AndAlso d <= proximity.MaxDistance Then proximity.Indices.Add(i)
      Next
    End Sub
  End Class

  Public Class Node3TreeNode
    ''' <summary>Takes the node out of the tree and out of the list the tree was made from.</summary>
    Public Sub RemoveNode(list As Node3List, node As Node3)
      list.Remove(node)
    End Sub
    Public Sub TrimExcess()
    End Sub
  End Class

  Public Class Node3Proximity
    Public Sub New(node As Node3, index As Integer, maxResults As Integer, minDistance As Double, maxDistance As Double)
      Me.Node = node : Me.MaxResults = maxResults : Me.MinDistance = minDistance : Me.MaxDistance = maxDistance
    End Sub
    Public ReadOnly Property Node As Node3
    Public ReadOnly Property MaxResults As Integer
    Public ReadOnly Property MinDistance As Double
    Public ReadOnly Property MaxDistance As Double
    Friend ReadOnly Indices As New List(Of Integer)
    Public ReadOnly Property CurrentCount As Integer
      Get
        Return Indices.Count
      End Get
    End Property
    Public ReadOnly Property IndexList As IEnumerable(Of Integer)
      Get
        Return Indices
      End Get
    End Property
  End Class
End Namespace

Namespace Grasshopper.Kernel.Geometry.SpatialTrees
  Public Delegate Sub Coordinates3d(Of T)(item As T, ByRef x As Double, ByRef y As Double, ByRef z As Double)

  Public NotInheritable Class TreeDelegates
    Public Shared Sub Point3dCoordinates(pt As Rhino.Geometry.Point3d, ByRef x As Double, ByRef y As Double, ByRef z As Double)
      x = pt.X : y = pt.Y : z = pt.Z
    End Sub
  End Class

  ''' <summary>An item found in a tree and its index among all items.</summary>
  Public Class Index3d(Of T)
    Public Sub New(item As T, globalIndex As Integer)
      Me.Item = item : Me.GlobalIndex = globalIndex
    End Sub
    Public ReadOnly Property Item As T
    Public ReadOnly Property GlobalIndex As Integer
  End Class

  ''' <summary>A point-search tree over items whose coordinates come from a delegate.</summary>
  Public Class Node3d(Of T)
    Private ReadOnly m_coordinates As Coordinates3d(Of T)
    Private ReadOnly m_items As New List(Of T)

    Public Sub New(coordinates As Coordinates3d(Of T), region As Rhino.Geometry.BoundingBox, maxItemsPerNode As Integer)
      m_coordinates = coordinates
    End Sub
    Public ReadOnly Property ItemsGlobal As List(Of T)
      Get
        Return New List(Of T)(m_items)
      End Get
    End Property
    Public Function Add(item As T) As Boolean
      m_items.Add(item)
      Return True
    End Function
    Public Sub AddRange(items As IEnumerable(Of T))
      m_items.AddRange(items)
    End Sub
    Public Function Remove(globalIndex As Integer) As Boolean
      If globalIndex < 0 OrElse globalIndex >= m_items.Count Then Return False
      m_items.RemoveAt(globalIndex)
      Return True
    End Function
    Private Function Locate(item As T) As Rhino.Geometry.Point3d
      Dim x, y, z As Double
      m_coordinates(item, x, y, z)
      Return New Rhino.Geometry.Point3d(x, y, z)
    End Function
    Public Function NearestItem(item As T) As Index3d(Of T)
      Return NearestItem(Locate(item), 0, Double.MaxValue)
    End Function
    ''' <summary>The nearest item whose distance lies in [minimumDistance, maximumDistance]; Nothing when none does.</summary>
    Public Function NearestItem(locus As Rhino.Geometry.Point3d, minimumDistance As Double, maximumDistance As Double) As Index3d(Of T)
      Dim best As Integer = -1, bestDistance As Double = Double.MaxValue
      For i As Integer = 0 To m_items.Count - 1
        Dim d As Double = Locate(m_items(i)).DistanceTo(locus)
        If d >= minimumDistance AndAlso d <= maximumDistance AndAlso d < bestDistance Then best = i : bestDistance = d
      Next
      Return If(best < 0, Nothing, New Index3d(Of T)(m_items(best), best))
    End Function
  End Class
End Namespace
