' Adds points to a region one at a time, choosing each to be far from every point already present,
' which gives an even but irregular spread. Subclasses supply NextPoint for random candidates
' inside the region and BoundingBox for its extent, and they draw their randomness from the seeded
' generator here. Populate keeps all existing and accepted points in a spatial tree for
' nearest-point queries and returns only the added points.
Imports Rhino.Collections
Imports Rhino.Geometry
Imports Grasshopper.Kernel.Geometry.SpatialTrees

Namespace PointComponents
Public MustInherit Class PopulationSolver

#Region "Private Members"
  Private m_random As Random
#End Region

#Region "Constructor"
  Protected Sub New(ByVal seed As Integer)
    Me.m_random = New Random(seed)
  End Sub
#End Region

#Region "Overrides"
  Protected MustOverride Function NextPoint() As Point3d
  Protected MustOverride Function BoundingBox() As BoundingBox
#End Region

#Region "Accessors"
  Protected Function RandomNumber() As Double
    Return Me.m_random.NextDouble()
  End Function
  Protected Function RandomNumber(ByVal min As Double, ByVal max As Double) As Double
    Return min + Me.m_random.NextDouble() * (max - min)
  End Function
  Protected Function RandomInteger(ByVal max As Integer) As Integer
    Return Me.m_random.Next(max)
  End Function
  Protected Function RandomInteger(ByVal min As Integer, ByVal max As Integer) As Integer
    Return Me.m_random.Next(min, max)
  End Function
#End Region


  Public Function Populate(ByVal count As Integer, ByVal existing As IEnumerable(Of Point3d)) As Point3dList
    If existing Is Nothing Then
      Return (Populate(count, DirectCast(Nothing, Point3dList)))
    Else
      Return (Populate(count, New Point3dList(existing)))
    End If
  End Function
  Public Function Populate(ByVal count As Integer, ByVal existing As Point3dList) As Point3dList
    If existing Is Nothing Then
      existing = New Point3dList()
    End If
    ' Initialize solver parameters
    Dim bbox As BoundingBox = BoundingBox()
    bbox.Union(existing.BoundingBox)
    ' The tree's bounds cover both the region and any existing points that lie outside it.
    Dim points As New Node3d(Of Point3d)(New Coordinates3d(Of Point3d)(AddressOf TreeDelegates.Point3dCoordinates), bbox, 150)
    points.AddRange(existing)

    ' Main loop: Fill up the population
    Dim population As New Point3dList()
    ' This holds the nearest-neighbour distance of the last point chosen by search, and it sets
    ' the target for the next search as gaps shrink.
    Dim maxscore As Double = Double.MaxValue
    For region As Integer = 1 To count
      ' Do we need to compute an initial vector?
      If population.Count = 0 AndAlso existing.Count = 0 Then
        ' Random selection
        Dim pi As Point3d = NextPoint()
        points.Add(pi)
        population.Add(pi)
      Else
        ' Do the open region search
        Dim iterations As Integer = Math.Max(50, System.Convert.ToInt32(Math.Sqrt(region + existing.Count)))
        Dim score As Double = Double.MinValue
        Dim current As Point3d
        ' At least 50 candidates are sampled; more are used only once the square root of placed
        ' plus existing points exceeds 50, e.g. 3600 gives 60.
        For n As Integer = 1 To iterations
          ' These exits compare the best distance so far with the previous point's: past 25
          ' candidates 95% of it is enough, past 50 92%, past 100 90%. maxscore starts at
          ' Double.MaxValue, so none of them fire for the first searched point.
          If n > 100 AndAlso score > maxscore * 0.9 Then Exit For
          If n > 50 AndAlso score > maxscore * 0.92 Then Exit For
          If n > 25 AndAlso score > maxscore * 0.95 Then Exit For

          Dim pi As Point3d = NextPoint() ' Random point in solution space
          Dim rc As Index3d(Of Point3d) = points.NearestItem(pi, 0.0, Double.MaxValue)
          Dim rd As Double = pi.DistanceTo(rc.Item)
          If rd = Double.MaxValue Then Exit For
          ' This keeps the candidate farthest from its nearest neighbour, the one in the largest
          ' open gap; beating the previous distance by 25% ends sampling at once.
          If rd > score Then
            score = rd
            current = pi
            If score > maxscore * 1.25 Then Exit For
          End If
        Next
        ' Select the best option
        maxscore = score
        points.Add(current)
        population.Add(current)
      End If
    Next
    Return (population)
  End Function

End Class
End Namespace
