Imports System.IO
Imports Xunit

''' <summary>Display components: what they hand the display pipeline, which the stand-in records.</summary>
Public Class DisplayTests
  ''' <summary>The draw calls printed under a preview heading.</summary>
  Private Shared Function Calls(text As String, heading As String) As List(Of String)
    ' Carriage returns are stripped so that both CRLF and LF output split into the same lines. The
    ' result is the trimmed, indented lines that follow the line equal to heading plus ":". If the
    ' heading never appears, SkipWhile consumes every line and the list is empty. For example,
    ' "Shaded preview:" then "  DrawArrow(...)" then "Clipping box..." yields only
    ' "DrawArrow(...)".
    Dim lines As String() = text.Replace(vbCr, "").Split(CChar(vbLf))
    Return lines.SkipWhile(Function(l) l <> heading & ":").Skip(1).TakeWhile(Function(l) l.StartsWith("  ")).Select(Function(l) l.Trim()).ToList()
  End Function

  ''' <summary>
  ''' There are three anchors, at x = 0, 1 and 2. They pair with z-vectors of length 2, 4 and 6, so
  ''' the shortest, middle and longest arrows can each be told apart by colour.
  ''' </summary>
  Private Const ThreeVectors As String = "A=0,0,0|A=1,0,0|A=2,0,0|V=0,0,2|V=0,0,4|V=0,0,6"

  <Fact>
  Public Sub VectorDisplayDrawsAnArrowPerVector()
    ' With no menu picks, the arrow is drawn in colour 150,0,0 and no size fields are printed. The
    ' clipping box runs from the anchor to the tip.
    Dim text As String = Solve("Vector Display", "A=0,0,0", "V=0,0,2", "--preview")
    Assert.Contains("Clipping box: 0,0,0 to 0,0,2", text)
    Assert.Equal({"DrawArrow(0,0,0 -> 0,0,2, colour 150,0,0)"}, Calls(text, "Shaded preview"))
  End Sub

  <Fact>
  Public Sub VectorDisplayArrowHeadModes()
    ' Each mode takes two menu picks: one chooses the mode and the next sets its value. Only the
    ' chosen mode's size is printed nonzero, and the other shows 0.
    Dim text As String = Solve("Vector Display", "A=0,0,0", "V=0,0,2", "--menu", "Arrows/Screen Size", "--menu", "Arrows/Screen=40", "--preview")
    Assert.Equal({"DrawArrow(0,0,0 -> 0,0,2, colour 150,0,0, screen size 40, relative size 0)"}, Calls(text, "Shaded preview"))
    text = Solve("Vector Display", "A=0,0,0", "V=0,0,2", "--menu", "Arrows/Relative Size", "--menu", "Arrows/Relative=0.25", "--preview")
    Assert.Equal({"DrawArrow(0,0,0 -> 0,0,2, colour 150,0,0, screen size 0, relative size 0.25)"}, Calls(text, "Shaded preview"))
    ' Back to the default size; the scroller keeps its value within its limits.
    text = Solve("Vector Display", "A=0,0,0", "V=0,0,2", "--menu", "Arrows/Screen Size", "--menu", "Arrows/Default Size", "--preview")
    Assert.Equal({"DrawArrow(0,0,0 -> 0,0,2, colour 150,0,0)"}, Calls(text, "Shaded preview"))
    ' A screen size of 1 comes out as 3, so 3 is the smallest screen size the scroller keeps.
    text = Solve("Vector Display", "A=0,0,0", "V=0,0,2", "--menu", "Arrows/Screen Size", "--menu", "Arrows/Screen=1", "--preview")
    Assert.Contains("screen size 3,", Calls(text, "Shaded preview")(0))
  End Sub

  <Fact>
  Public Sub VectorDisplayGradient()
    ' Prepend puts the component name ahead of the six inputs and the menu flags. With the
    ' gradient on, the shortest arrow (length 2) gets 255,0,0 and the longest (length 6) gets
    ' 124,252,0. Length 4, halfway between them, gets 255,165,0.
    Dim text As String = Solve(ThreeVectors.Split("|"c).Concat({"--menu", "Apply Gradient", "--preview"}).Prepend("Vector Display").ToArray())
    Assert.Equal({"DrawArrow(0,0,0 -> 0,0,2, colour 255,0,0)", "DrawArrow(1,0,0 -> 1,0,4, colour 255,165,0)", "DrawArrow(2,0,0 -> 2,0,6, colour 124,252,0)"}, Calls(text, "Shaded preview"))
    ' The editor opens no dialog here, so the gradient stays as it was.
    text = Solve(ThreeVectors.Split("|"c).Concat({"--menu", "Apply Gradient", "--menu", "Gradient…", "--preview"}).Prepend("Vector Display").ToArray())
    Assert.Contains("colour 255,165,0", Calls(text, "Shaded preview")(1))
  End Sub

  <Fact>
  Public Sub VectorDisplaySettingsAreSavedAndRead()
    Dim file As String = Path.GetTempFileName()
    ' The temporary file is written by --save here and then read back by --open below.
    Solve("Vector Display", "A=0,0,0", "V=0,0,2", "--menu", "Arrows/Relative Size", "--menu", "Arrows/Relative=0.5", "--menu", "Apply Gradient", "--save", file)
    Dim saved As String = IO.File.ReadAllText(file)
    ' HeadScreenSize is saved as 15 even though only the relative size was changed, so both sizes
    ' are stored whatever the mode. ArrowHeadMode 2 goes with Relative Size.
    For Each key As String In {"item ArrowHeadMode 2", "item HeadScreenSize 15", "item HeadRelativeSize 0.5", "item ApplyGradient True", "chunk Gradient"}
      Assert.Contains(key, saved)
    Next
    ' No A or V inputs are given after --open, yet one arrow is drawn, so the file brings back the
    ' inputs as well. With a single vector the arrow takes 255,165,0, the same colour the middle
    ' arrow got in the gradient test.
    Dim text As String = Solve("Vector Display", "--open", file, "--preview")
    Assert.Equal({"DrawArrow(0,0,0 -> 0,0,2, colour 255,165,0, screen size 0, relative size 0.5)"}, Calls(text, "Shaded preview"))
  End Sub

  <Fact>
  Public Sub VectorDisplayOpenedWithoutGradientUsesTheDefault()
    Dim file As String = Path.GetTempFileName()
    ' The file sets ApplyGradient but has no Gradient chunk. Lengths 2 and 4 are the shortest and
    ' longest here, and they get 255,0,0 and 124,252,0, the same ends as in the gradient test
    ' above.
    IO.File.WriteAllText(file, "item ApplyGradient True" & vbLf)
    Dim text As String = Solve("Vector Display", "--open", file, "A=0,0,0", "A=0,0,0", "V=2,0,0", "V=4,0,0", "--preview")
    Assert.Equal({"DrawArrow(0,0,0 -> 2,0,0, colour 255,0,0)", "DrawArrow(0,0,0 -> 4,0,0, colour 124,252,0)"}, Calls(text, "Shaded preview"))
  End Sub

  <Fact>
  Public Sub VectorDisplayExSkipsEmptyItems()
    ' C and W are given once and apply to the first item. The second item has a zero vector and is
    ' not drawn. The clipping box covers only 1,1,1 to its tip 1,1,-4.
    Dim text As String = Solve("Vector Display Ex", "P=1,1,1", "V=0,0,-5", "C=Red", "W=3", "P=0,0,0", "V=0,0,0", "--preview")
    Assert.Contains("Clipping box: 1,1,-4 to 1,1,1", text)
    Assert.Equal({"DrawLineArrow(1,1,1 -> 1,1,-4, colour 255,0,0, thickness 3, size 1)"}, Calls(text, "Shaded preview"))
    ' A width of 0 draws nothing, and so does an all-zero four-part colour in the next line.
    Assert.Empty(Calls(Solve("Vector Display Ex", "P=0,0,0", "V=1,0,0", "W=0", "--preview"), "Shaded preview"))
    Assert.Empty(Calls(Solve("Vector Display Ex", "P=0,0,0", "V=1,0,0", "C=0,0,0,0", "--preview"), "Shaded preview"))
  End Sub

  <Fact>
  Public Sub CloudDisplay()
    ' One colour is repeated for both points, and the sprite type with no menu pick shows "Fuzzy".
    ' The clipping box is just the bounds of the points.
    Dim text As String = Solve("Cloud Display", "P=0,0,0", "P=2,4,1", "C=Red", "S=0.5", "--preview")
    Assert.Contains("Message: Fuzzy", text)
    Assert.Contains("Clipping box: 0,0,0 to 2,4,1", text)
    Assert.Equal({"DrawSprites(64x64 sprite, points [0,0,0; 2,4,1], colours [255,0,0; 255,0,0], size 0.5, world units)"}, Calls(text, "Shaded preview"))
  End Sub

  <Fact>
  Public Sub CloudDisplaySpriteTypeIsSavedAndRead()
    Dim file As String = Path.GetTempFileName()
    ' Blurry Blobs is stored as SpriteType 1. Reopening the file restores "Blurry", and picking
    ' Fuzzy Blobs afterwards switches back.
    Assert.Contains("Message: Blurry", Solve("Cloud Display", "P=0,0,0", "--menu", "Blurry Blobs", "--save", file))
    Assert.Contains("item SpriteType 1", IO.File.ReadAllText(file))
    Assert.Contains("Message: Blurry", Solve("Cloud Display", "--open", file))
    Assert.Contains("Message: Fuzzy", Solve("Cloud Display", "--open", file, "--menu", "Fuzzy Blobs"))
  End Sub

  <Fact>
  Public Sub CloudDisplayErrors()
    Assert.Contains("Error: Size must be a positive number", Solve("Cloud Display", "P=0,0,0", "S=0"))
    ' Three points with two colours is an error, while one colour for two points, as in
    ' CloudDisplay, is accepted.
    Assert.Contains("Error: You must supply equal amounts of colours and points", Solve("Cloud Display", "P=0,0,0", "P=1,0,0", "P=2,0,0", "C=Red", "C=Blue"))
    ' Invalid points are dropped with their colours.
    Dim text As String = Solve("Cloud Display", "P=0,0,0", "P=NaN,0,0", "C=Red", "C=Blue", "--preview")
    Assert.Equal({"DrawSprites(64x64 sprite, points [0,0,0], colours [255,0,0], size 1, world units)"}, Calls(text, "Shaded preview"))
  End Sub

  <Fact>
  Public Sub DotDisplayLazyBuildsTheFineMeshInTheBackground()
    ' The clipping box is the centre plus or minus the size on each axis: 1±0.5, 2±0.5, 3±0.5. In
    ' Lazy mode the shaded mesh of 1742 vertices and 1800 faces appears only under "after redraw".
    ' The wireframe draws a circle of radius 0.5 with thickness 2.
    Dim text As String = Solve("Dot Display", "P=1,2,3", "C=Red", "S=0.5", "--preview")
    Assert.Contains("Message: Lazy", text)
    Assert.Contains("Clipping box: 0.5,1.5,2.5 to 1.5,2.5,3.5", text)
    Assert.Equal({"DrawMeshFalseColors(mesh of 1742 vertices, 1800 faces, colours [255,0,0])"}, Calls(text, "Shaded preview after redraw"))
    Assert.Equal({"DrawCircle(centre 1,2,3, normal 0,0,1, radius 0.5, colour 255,0,0, thickness 2)"}, Calls(text, "Wireframe preview"))
  End Sub

  <Fact>
  Public Sub DotDisplayGreedyBakes()
    Dim file As String = Path.GetTempFileName()
    ' The Lazy pick switches to Greedy. The box spans point 0 with size 1 (-1 to 1) and point 10
    ' with size 2 (8 to 12, and ±2 in y and z). One mesh holds both dots: 3484 = 2×1742 and 3600 =
    ' 2×1800. With no C input, the single colour is 0,0,0.
    Dim text As String = Solve("Dot Display", "P=0,0,0", "P=10,0,0", "S=1", "S=2", "--menu", "Lazy", "--preview", "--bake", "--save", file)
    Assert.Contains("Message: Greedy", text)
    Assert.Contains("Clipping box: -1,-2,-2 to 12,2,2", text)
    Assert.Equal({"DrawMeshFalseColors(mesh of 3484 vertices, 3600 faces, colours [0,0,0])"}, Calls(text, "Shaded preview"))
    Assert.DoesNotContain("after redraw", text)
    Assert.Contains("Baked 1 object(s):" & vbLf & "  Mesh(3484 vertices, 3600 faces)", text.Replace(vbCr, ""))
    Assert.Contains("item ImmediatePreview True", IO.File.ReadAllText(file))
    Assert.Contains("Message: Greedy", Solve("Dot Display", "--open", file))
  End Sub

  <Fact>
  Public Sub DotDisplayNeedsAPositiveSize()
    ' In Greedy mode, size 0 gives an error, but the shaded preview still draws an empty mesh with
    ' no colours.
    Dim text As String = Solve("Dot Display", "P=0,0,0", "S=0", "--menu", "Lazy", "--preview")
    Assert.Contains("Error: Size must be larger than zero.", text)
    Assert.Equal({"DrawMeshFalseColors(mesh of 0 vertices, 0 faces, colours [])"}, Calls(text, "Shaded preview"))
  End Sub
End Class
