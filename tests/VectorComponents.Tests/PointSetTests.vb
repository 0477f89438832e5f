' Runs the point-set components through Solve: nearest-point search, sorting, duplicate culling,
' distance grouping and pulling points onto geometry, plus the hidden pull and grid variants. The
' checks look at printed values, indices and branch paths. Several tests write a temporary file
' with "--save" and reload it with "--open" to show that a menu setting is stored under a named
' item and read back.
Imports System.IO
Imports Xunit

''' <summary>Closest points, sorting, culling, groups, pulling and the old point grids.</summary>
Public Class PointSetTests
  <Fact>
  Public Sub ClosestPoints()
    ' Sorted by distance from the origin, the cloud's distances are 3, 1, 2 and about 7.07, so N=2
    ' keeps the points at 1 and 2.
    Dim text As String = Solve("Closest Points", "P=0,0,0", "C=3,0,0", "C=1,0,0", "C=0,2,0", "C=5,5,0", "N=2")
    Assert.Equal({"1,0,0", "0,2,0"}, Values(text, "P"))
    Assert.Equal({"1", "2"}, Values(text, "i"))
    Assert.Equal({"1", "2"}, Values(text, "D"))
    ' Null items keep their input index.
    Assert.Equal({"2", "0"}, Values(Solve("Closest Points", "P=1,1,1", "C=1,1,2", "C=null", "C=1,1,1"), "i"))
  End Sub

  <Fact>
  Public Sub ClosestPointsNeedsAPositiveCount()
    ' N=0 is rejected and no points are output.
    Dim text As String = Solve("Closest Points", "P=0,0,0", "C=3,0,0", "N=0")
    Assert.Contains("Error: Count must be a positive integer", text)
    Assert.Empty(Values(text, "P"))
  End Sub

  <Fact>
  Public Sub SortPoints()
    Dim text As String = Solve("Sort Points", "P=0,1,0", "P=0,0,5", "P=-1,0,0", "P=0,1,-2")
    ' The order is by X, then Y, then Z: −1 first, then among x=0, y=0 before y=1, and z=−2 before
    ' z=0.
    Assert.Equal({"-1,0,0", "0,0,5", "0,1,-2", "0,1,0"}, Values(text, "P"))
    Assert.Equal({"2", "1", "3", "0"}, Values(text, "I"))
  End Sub

  <Fact>
  Public Sub SortAlongCurve()
    ' The curve runs from x=10 to x=0, so points are ordered by descending x: 7, 5, 2.
    Dim text As String = Solve("Sort Along Curve", "P=7,1,0", "P=2,-1,0", "P=5,0,3", "C=10,0,0;0,0,0")
    Assert.Equal({"7,1,0", "5,0,3", "2,-1,0"}, Values(text, "P"))
    Assert.Equal({"0", "2", "1"}, Values(text, "I"))
  End Sub

  <Fact>
  Public Sub CullDuplicatesModes()
    Dim pts As String() = {"P=0,0,0", "P=0.05,0,0", "P=5,0,0"}
    Dim text As String = Solve({"Cull Duplicates"}.Concat(pts).ToArray())
    Assert.Contains("Message: Average", text)
    ' In Average mode, 0 and 0.05 merge to their mean 0.025, which has no single source, so its
    ' index is −1 and its valence is 2.
    Assert.Equal({"0.025,0,0", "5,0,0"}, Values(text, "P"))
    Assert.Equal({"-1", "2"}, Values(text, "I"))
    Assert.Equal({"2", "1"}, Values(text, "V"))
    text = Solve({"Cull Duplicates"}.Concat(pts).Concat({"--menu", "Leave One"}).ToArray())
    Assert.Contains("Message: Leave One", text)
    ' Leave One keeps the first of the pair, index 0, and still reports a valence of 2.
    Assert.Equal({"0", "2"}, Values(text, "I"))
    Assert.Equal({"2", "1"}, Values(text, "V"))
    text = Solve({"Cull Duplicates"}.Concat(pts).Concat({"--menu", "Cull All"}).ToArray())
    ' Cull All drops both members of the pair, leaving only the isolated point.
    Assert.Equal({"5,0,0"}, Values(text, "P"))
    Assert.Equal({"2"}, Values(text, "I"))
  End Sub

  <Fact>
  Public Sub CullDuplicatesAverageChains()
    ' The merged point moves and then reaches the third point.
    Dim text As String = Solve("Cull Duplicates", "P=0,0,0", "P=0.06,0,0", "P=0.12,0,0")
    ' The output is the mean of all three points, (0+0.06+0.12)/3 = 0.06, with a valence of 3.
    Assert.Equal({"0.06,0,0"}, Values(text, "P"))
    Assert.Equal({"3"}, Values(text, "V"))
  End Sub

  <Fact>
  Public Sub CullDuplicatesSinglePointKeepsIndexAndValence()
    ' The null item is skipped, but the valid point keeps its input index 1.
    Dim text As String = Solve("Cull Duplicates", "P=null", "P=1,2,3")
    Assert.Equal({"1,2,3"}, Values(text, "P"))
    Assert.Equal({"1"}, Values(text, "I"))
    Assert.Equal({"1"}, Values(text, "V"))
  End Sub

  <Fact>
  Public Sub CullModeIsSavedAndRead()
    Dim file As String = Path.GetTempFileName()
    Solve("Cull Duplicates", "P=0,0,0", "P=0.05,0,0", "--menu", "Cull All", "--save", file)
    ' Cull All is stored as CullMode 2.
    Assert.Contains("item CullMode 2", IO.File.ReadAllText(file))
    Dim text As String = Solve("Cull Duplicates", "--open", file)
    Assert.Contains("Message: Cull All", text)
    ' Reopening restores Cull All, so both close points are culled again.
    Assert.Empty(Values(text, "P"))
  End Sub

  <Fact>
  Public Sub PointGroups()
    ' 0, 1 and 2 chain together through gaps of 1, which is under 1.5, while 10 is isolated.
    Dim text As String = Solve("Point Groups", "P=0,0,0", "P=1,0,0", "P=2,0,0", "P=10,0,0", "D=1.5")
    ' The isolated point's group comes first, and within a group the points are listed in reverse
    ' input order.
    Assert.Equal({"{0;0}[0] 10,0,0", "{0;1}[0] 2,0,0", "{0;1}[1] 1,0,0", "{0;1}[2] 0,0,0"}, Items(text, "G"))
    Assert.Equal({"{0;0}[0] 3", "{0;1}[0] 2", "{0;1}[1] 1", "{0;1}[2] 0"}, Items(text, "I"))
  End Sub

  <Fact>
  Public Sub PointGroupsMessages()
    Dim text As String = Solve("Point Groups", "P=0,0,0", "P=1,0,0", "D=-1")
    Assert.Contains("Warning: Distance threshold must be a positive value", text)
    ' A non-positive threshold only warns, and then each point forms its own group.
    Assert.Equal({"{0;0}[0] 1", "{0;1}[0] 0"}, Items(text, "I"))
    ' An empty branch of points.
    text = Solve("Point Groups", "P={0}0,0,0", "P={1}", "D=1")
    Assert.Contains("Error: You must supply at least one point", text)
    ' The empty branch {1} raises the error, while branch {0} is still grouped.
    Assert.Equal({"{0;0}[0] 0"}, Items(text, "I"))
  End Sub

  <Fact>
  Public Sub PullPointClosestOrAll()
    Dim text As String = Solve("Pull Point", "P=0,0,0", "G=3,4,0", "G=-1,2,0;1,2,0")
    Assert.Contains("Message: Closest", text)
    ' The line from −1,2,0 to 1,2,0 is 2 away, closer than the point at distance 5, so Closest
    ' returns 0,2,0.
    Assert.Equal({"0,2,0"}, Values(text, "P"))
    Assert.Equal({"2"}, Values(text, "D"))
    text = Solve("Pull Point", "P=0,0,0", "G=3,4,0", "G=-1,2,0;1,2,0", "G=null", "--menu", "Closest Only")
    Assert.Contains("Message: All", text)
    ' Toggling "Closest Only" switches to All, which pulls onto every item and gives <null> for
    ' the null geometry.
    Assert.Equal({"3,4,0", "0,2,0", "<null>"}, Values(text, "P"))
    Assert.Equal({"5", "2", "<null>"}, Values(text, "D"))
  End Sub

  <Fact>
  Public Sub PullPointToEachKindOfGeometry()
    Dim text As String = Solve("Pull Point", "P=0,0,0", "--menu", "Closest Only", "G=box:2,2,2;3,3,3", "G=sphere:0,0,5;1",
                               "G=mesh:0,0,-1;1,0,-1;0,1,-1|0,1,2", "G=plane:0,0,-3", "G=circle:3,0,0;1", "G=rect:1,1,0;2,2,0", "G=brep:rect:-1,-1,7;1,1,7")
    ' Each result is the nearest point to the origin on that shape: box corner, sphere top (centre
    ' 5 minus radius 1), triangle, plane, circle edge (3−1), rectangle corner, and the planar brep
    ' at z=7.
    Assert.Equal({"2,2,2", "0,0,4", "0,0,-1", "0,0,-3", "2,0,0", "1,1,0", "0,0,7"}, Values(text, "P"))
  End Sub

  <Fact>
  Public Sub PullPointSettingIsSavedAndRead()
    Dim file As String = Path.GetTempFileName()
    ' Switching to All mode is stored as ClosestOnly False.
    Solve("Pull Point", "P=1,0.5,2", "G=3,4,0", "G=box:0,0,0;2,2,1", "G=mesh:0,0,0;2,0,0;0,2,0|0,1,2", "--menu", "Closest Only", "--save", file)
    Assert.Contains("item ClosestOnly False", IO.File.ReadAllText(file))
    ' The saved point, box and mesh inputs read back.
    Dim text As String = Solve("Pull Point", "--open", file)
    Assert.Contains("Message: All", text)
    ' From 1,0.5,2 the pull drops onto the box top at z=1 and onto the mesh triangle at z=0.
    Assert.Equal({"3,4,0", "1,0.5,1", "1,0.5,0"}, Values(text, "P"))
  End Sub

  <Fact>
  Public Sub HiddenPullPointReadsItsModeFromAnInput()
    ' C=false gives all pulls rather than the closest one.
    Assert.Equal({"3,4,0", "0,2,0"}, Values(Solve("Component_PullPoint_OBSOLETE", "P=0,0,0", "G=3,4,0", "G=-1,2,0;1,2,0", "C=false"), "P"))
    ' Closest mode skips nulls and geometry with no pull.
    Dim text As String = Solve("Component_PullPoint_OBSOLETE", "P=0,0,0", "G=null", "G=-1,2,0;1,2,0")
    Assert.Equal({"0,2,0"}, Values(text, "P"))
  End Sub

  <Fact>
  Public Sub HiddenHexagonalGrid()
    ' 42 points are 7 cells times 6 vertices each, so shared corners are repeated.
    Dim text As String = Solve("Grid Hexagonal [OBSOLETE]", "R=2", "S=1")
    Assert.Equal(42, Values(text, "G").Count)
    Assert.Equal(7, Values(text, "C").Count)
    ' M lists the cell centres; the third is 1.5 left of and 0.866 above the centre cell.
    Assert.Equal("-1.5,0.8660254038,0;1,0,0;0,1,0", Values(text, "M")(2))
    Assert.Equal("PolylineCurve(1,0,0; 0.5,0.8660254038,0; -0.5,0.8660254038,0; -1,0,0; -0.5,-0.8660254038,0; 0.5,-0.8660254038,0; 1,0,0)",
                 Values(Solve("Grid Hexagonal [OBSOLETE]", "R=1"), "C").Single())
    ' R=0 gives no grid.
    Assert.Empty(Values(Solve("Grid Hexagonal [OBSOLETE]", "R=0"), "G"))
  End Sub

  <Fact>
  Public Sub HiddenRectangularGrid()
    Dim text As String = Solve("Grid Rectangular [OBSOLETE]", "X=1", "Y=1", "S=1")
    ' X=1 and Y=1 mean one cell each side of the origin, and the points run through all y for each
    ' x in turn.
    Assert.Equal({"-1,-1,0", "-1,0,0", "-1,1,0", "0,-1,0", "0,0,0", "0,1,0", "1,-1,0", "1,0,0", "1,1,0"}, Values(text, "G"))
    Assert.Equal("PolylineCurve(-1,-1,0; 0,-1,0; 0,0,0; -1,0,0; -1,-1,0)", Values(text, "C")(0))
    ' The first field of each M plane is a cell centre, at ±0.5 for unit cells.
    Assert.Equal({"-0.5,-0.5,0", "-0.5,0.5,0", "0.5,-0.5,0", "0.5,0.5,0"}, Values(text, "M").Select(Function(m) m.Split(";"c)(0)))
  End Sub
End Class
