' Runs each grid component through the shared Solve helper and checks the printed cell curves
' (output C) and points (output P), reading branch paths to confirm that each column of the grid
' lands in its own branch. The checks also cover the "_OBSOLETE" variants, the init code that sets
' extents, and the error text for a degenerate plane and for extents below their minimum.
Imports Xunit

''' <summary>Grid components: cells and points, one branch per column.</summary>
Public Class GridTests
  <Fact>
  Public Sub Hexagonal()
    Dim text As String = Solve("Hexagonal", "S=1", "Ex=2", "Ey=1")
    ' With S=1, the second column's centre sits at x = 1.5·S and y = S·√3/2 ≈ 0.866, so it is
    ' offset half a row from the first column.
    Assert.Equal({"{0;0;0}[0] 0,0,0", "{0;0;1}[0] 1.5,0.8660254038,0"}, Items(text, "P"))
    ' The second hexagon is the first one moved to that centre: its first vertex 2.5,0.866 is the
    ' centre plus S along X.
    Assert.Equal("{0;0;1}[0] PolylineCurve(2.5,0.8660254038,0; 2,1.7320508076,0; 1,1.7320508076,0; 0.5,0.8660254038,0; 1,0,0; 2,0,0; 2.5,0.8660254038,0)", Items(text, "C")(1))
  End Sub

  <Fact>
  Public Sub Radial()
    Dim text As String = Solve("Component_RadialGrid", "Er=1", "Ep=4")
    ' The centre loop's cells are triangles.
    Assert.Equal("{0;0;0}[0] PolylineCurve(0,0,0; 0,1,0; 1,0,0; 0,0,0)", Items(text, "C")(0))
    ' Ep=4 gives four cells around the centre, all from the single radial loop that Er=1 allows.
    Assert.Equal(4, Items(text, "C").Count)
    ' One more ring of nodes than of cells.
    Assert.Equal({"{0;0;1}[0] 0,1,0", "{0;0;1}[1] 1,0,0", "{0;0;1}[2] 0,-1,0", "{0;0;1}[3] -1,0,0"}, Items(text, "P").Skip(4))
  End Sub

  <Fact>
  Public Sub HiddenRadial()
    Dim text As String = Solve("Component_RadialGrid_OBSOLETE", "S=2", "Er=2", "Ep=3")
    ' Index 3 is the first cell of branch {0;0;1}, because branch {0;0;0} holds the Ep=3 centre
    ' cells; its outer corners at radius 4 are S=2 times Er=2.
    Assert.Equal("{0;0;1}[0] PolylineCurve(0,2,0; 0,4,0; 3.4641016151,-2,0; 1.7320508076,-1,0; 0,2,0)", Items(text, "C")(3))
    ' The first seven characters of each item are its branch path, so only two point branches
    ' exist.
    Assert.Equal({"{0;0;0}", "{0;0;1}"}, Items(text, "P").Select(Function(l) l.Substring(0, 7)).Distinct())
  End Sub

  <Fact>
  Public Sub Rectangular()
    ' The plane's X axis runs along world +Y and its Y axis along world −X, so Sx=3 grows world y
    ' and Sy=1 steps world x down from 10.
    Dim text As String = Solve("Component_RectangularGrid", "P=10,0,0;0,1,0;-1,0,0", "Sx=3", "Sy=1", "Ex=1", "Ey=2")
    Assert.Equal({"{0;0;0}[0] Rectangle(10,0,0; 10,3,0; 9,3,0; 9,0,0)", "{0;0;0}[1] Rectangle(9,0,0; 9,3,0; 8,3,0; 8,0,0)"}, Items(text, "C"))
    ' Each branch follows one plane-X column: {0;0;0} is world y=0 and {0;0;1} is world y=3, with
    ' Ey=2 cells giving three nodes per column.
    Assert.Equal({"{0;0;0}[0] 10,0,0", "{0;0;0}[1] 9,0,0", "{0;0;0}[2] 8,0,0", "{0;0;1}[0] 10,3,0", "{0;0;1}[1] 9,3,0", "{0;0;1}[2] 8,3,0"}, Items(text, "P"))
    ' The init code sets both extents.
    Assert.Equal(9, Values(Solve("Component_RectangularGrid", "--init", "3"), "C").Count)
    ' Rectangular and Square hand their cells on as a tree.
    Assert.DoesNotContain("C (Cells, item", Solve())
  End Sub

  <Fact>
  Public Sub HiddenRectangular()
    ' This variant emits closed polylines rather than Rectangle values, each cell Sx wide and Sy
    ' tall.
    Dim text As String = Solve("Component_RectangularGrid_OBSOLETE", "Sx=1", "Sy=2", "Ex=2", "Ey=1")
    Assert.Equal({"{0;0;0}[0] PolylineCurve(0,0,0; 1,0,0; 1,2,0; 0,2,0; 0,0,0)", "{0;0;1}[0] PolylineCurve(1,0,0; 2,0,0; 2,2,0; 1,2,0; 1,0,0)"}, Items(text, "C"))
  End Sub

  <Fact>
  Public Sub Square()
    ' The plane's Y axis is world +Z, so the S=2 square lies in the world XZ plane.
    Dim text As String = Solve("Component_SquareGrid", "P=0,0,0;1,0,0;0,0,1", "S=2", "Ex=1", "Ey=1")
    Assert.Equal({"{0;0;0}[0] Rectangle(0,0,0; 2,0,0; 2,0,2; 0,0,2)"}, Items(text, "C"))
    Assert.Equal(4, Values(Solve("Component_SquareGrid", "--init", "2"), "C").Count)
    Assert.Equal({"{0;0;0}[0] PolylineCurve(0,0,0; 1,0,0; 1,1,0; 0,1,0; 0,0,0)", "{0;0;1}[0] PolylineCurve(1,0,0; 2,0,0; 2,1,0; 1,1,0; 1,0,0)"},
                 Items(Solve("Component_SquareGrid_OBSOLETE", "Ex=2", "Ey=1"), "C"))
  End Sub

  <Fact>
  Public Sub Triangular()
    Dim text As String = Solve("Triangular", "S=1", "Ex=2", "Ey=1")
    Assert.Equal({"{0;0;0}[0] PolylineCurve(0,0,0; 1,0,0; 0.5,0.8660254038,0; 0,0,0)", "{0;0;1}[0] PolylineCurve(1,0,0; 1.5,0.8660254038,0; 0.5,0.8660254038,0; 1,0,0)"}, Items(text, "C"))
    ' The points are triangle centroids: (0+1+0.5)/3 = 0.5 and 0.866/3 ≈ 0.2887, and
    ' (0.866+0.866)/3 ≈ 0.577 for the downward triangle.
    Assert.Equal({"{0;0;0}[0] 0.5,0.2886751346,0", "{0;0;1}[0] 1,0.5773502692,0"}, Items(text, "P"))
  End Sub

  <Fact>
  Public Sub GridErrors()
    ' The X and Y axes are both 1,0,0, so no plane can be built from them.
    Const Bad As String = "P=0,0,0;1,0,0;1,0,0"
    For Each grid As String In {"Hexagonal", "Component_RadialGrid", "Component_RadialGrid_OBSOLETE", "Component_RectangularGrid", "Component_RectangularGrid_OBSOLETE", "Triangular"}
      Assert.Contains("Error: Invalid plane for Grid", Solve(grid, Bad))
    Next
    ' The square grids report a different wording from the other grids.
    Assert.Contains("Error: Invalid grid plane", Solve("Component_SquareGrid", Bad))
    Assert.Contains("Error: Invalid grid plane", Solve("Component_SquareGrid_OBSOLETE", Bad))
    For Each grid As String In {"Hexagonal", "Component_RectangularGrid", "Component_RectangularGrid_OBSOLETE", "Component_SquareGrid", "Component_SquareGrid_OBSOLETE", "Triangular"}
      Dim text As String = Solve(grid, "Ex=0")
      Assert.Contains("Error: Grid extents cannot be less than 1.", text)
      ' Failing validation also means no cells are produced.
      Assert.Empty(Values(text, "C"))
    Next
    Assert.Contains("Error: Grid radial extents cannot be less than 1.", Solve("Component_RadialGrid", "Er=0"))
    ' One radial variant rejects a radial count of 0, while the other needs at least three polar
    ' steps.
    Assert.Contains("Error: Grid polar extents cannot be less than 3.", Solve("Component_RadialGrid_OBSOLETE", "Ep=2"))
  End Sub
End Class
