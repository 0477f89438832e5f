' Runs the plane-building, plane-querying and intersection components through Solve and checks the
' printed planes, lines, points and angles, along with the warnings, remarks and errors each one
' raises on degenerate input. Planes given as a single point become world-XY planes at that point,
' and "XY" means the world XY plane, which is why many of the inputs are short. The last test
' drives Solar Incidence with a location and time and checks the signs of the direction it
' returns.
Imports Xunit

''' <summary>Plane components and Solar Incidence. Planes print as origin;x-axis;y-axis.</summary>
Public Class PlaneTests
  <Fact>
  Public Sub ThreePlaneIntersection()
    ' A is the XY plane at 1,2,3, B the YZ plane and C the XZ plane there, so all three meet at
    ' that one point.
    Dim text As String = Solve("3PX", "A=1,2,3", "B=1,2,3;0,1,0;0,0,1", "C=1,2,3;1,0,0;0,0,1")
    Assert.Equal({"1,2,3"}, Values(text, "Pt"))
    ' A parallel pair leaves only its own line empty.
    text = Solve("3PX", "A=XY", "B=0,0,5", "C=0,0,0;0,1,0;0,0,1")
    Assert.Empty(Values(text, "Pt"))
    Assert.Empty(Values(text, "AB"))
    ' B (z=5) and the YZ plane C meet along the world Y line at z=5, printed as start;end with
    ' unit length.
    Assert.Equal({"0,0,5;0,-1,5"}, Values(text, "BC"))
  End Sub

  <Fact>
  Public Sub AdjustPlane()
    ' The X axis is tilted to stay perpendicular to the new normal 1,0,1 (unitized 0.707,0,0.707),
    ' and Y is kept.
    Assert.Equal({"1,1,1;0.7071067812,0,-0.7071067812;0,1,0"}, Values(Solve("Adjust Plane", "P=1,1,1", "N=1,0,1"), "P"))
    Dim text As String = Solve("Adjust Plane", "P=XY", "N=0,0,0")
    Assert.Contains("Remark: Normal vector cannot be zero-length", text)
    ' A zero normal leaves the input plane unchanged and raises a remark, not an error.
    Assert.Equal({"0,0,0;1,0,0;0,1,0"}, Values(text, "P"))
  End Sub

  <Fact>
  Public Sub AlignPlaneAndItsZeroGuideWarning()
    Dim text As String = Solve("Align Plane", "P=2,0,0;0,1,0;0,0,1", "D=0,-1,1")
    ' The plane's normal is 1,0,0, so it rotates about that axis until Y follows the guide; X
    ' moves from 0,1,0 to 0,−0.707,0.707, a turn of 135° = 2.356 rad.
    Assert.Equal({"2,0,0;0,-0.7071067812,0.7071067812;0,-0.7071067812,-0.7071067812"}, Values(text, "P"))
    Assert.Equal({"2.3561944902"}, Values(text, "A"))
    text = Solve("Align Plane", "P=XY", "D=0,0,0")
    Assert.Contains("Warning: Cannot straighten a plane with a zero-length guide vector.", text)
    ' A zero guide gives an angle of 0 and only a warning.
    Assert.Equal({"0"}, Values(text, "A"))
  End Sub

  <Fact>
  Public Sub AlignPlanesInSeries()
    ' Each plane is turned about its own normal to match the one before it: the second plane's
    ' axes 0,1,0 and −1,0,0 become 1,0,0 and 0,1,0 while its origin stays at z=5.
    Assert.Equal({"0,0,0;1,0,0;0,1,0", "0,0,5;1,0,0;0,1,0"}, Values(Solve("Align Planes", "P=XY", "P=0,0,5;0,1,0;-1,0,0"), "P"))
    ' With a master plane M, the YZ plane (normal 1,0,0) is turned so its axes come closest to
    ' world XY, which gives X = 0,0,−1.
    Assert.Equal({"1,2,3;0,0,-1;0,1,0"}, Values(Solve("Align Planes", "P=1,2,3;0,1,0;0,0,1", "M=XY"), "P"))
  End Sub

  <Fact>
  Public Sub ConstructAndDeconstructPlane()
    ' X is unitized to 0.707,0.707,0 and Y = 0,0,2 to 0,0,1.
    Assert.Equal({"0,0,0;0.7071067812,0.7071067812,0;0,0,1"}, Values(Solve("Construct Plane", "X=1,1,0", "Y=0,0,2"), "Pl"))
    Dim text As String = Solve("Deconstruct Plane", "P=1,2,3;0,0,1;1,0,0")
    ' Z is X×Y = (0,0,1)×(1,0,0) = 0,1,0.
    Assert.Equal({"1,2,3", "0,0,1", "1,0,0", "0,1,0"}, {"O", "X", "Y", "Z"}.Select(Function(o) Values(text, o)(0)))
  End Sub

  <Fact>
  Public Sub FlipPlane()
    ' By default the X and Y axes swap.
    Assert.Equal({"0,0,0;0,1,0;1,0,0"}, Values(Solve("Flip Plane", "P=XY"), "P"))
    ' X=true reverses X and S=false turns the swap off, so only X flips to −1,0,0.
    Assert.Equal({"1,1,0;-1,0,0;0,1,0"}, Values(Solve("Flip Plane", "P=1,1,0", "X=true", "S=false"), "P"))
  End Sub

  <Fact>
  Public Sub PlaneThroughThreePoints()
    ' X points from A to B (0,0,2 unitized), and Y is the part of A→C perpendicular to it.
    Assert.Equal({"1,0,0;0,0,1;0,1,0"}, Values(Solve("Plane 3Pt", "A=1,0,0", "B=1,0,2", "C=1,3,0"), "Pl"))
  End Sub

  <Fact>
  Public Sub PlaneClosestPoint()
    Dim text As String = Solve("Plane Closest Point", "S=4,2,-1", "P=1,0,0;0,1,0;0,0,1")
    Assert.Equal({"1,2,-1"}, Values(text, "P"))
    ' With X = 0,1,0 and Y = 0,0,1 the offset 3,2,−1 has u = 2 and v = −1, and its normal part
    ' gives D = 3.
    Assert.Equal({"2,-1,0"}, Values(text, "uv"))
    Assert.Equal({"3"}, Values(text, "D"))
  End Sub

  <Fact>
  Public Sub PlaneClosestPointProjectionFails()
    ' The point lies too far from the origin for its plane coordinates to be finite.
    Dim text As String = Solve("Plane Closest Point", "S=1.7e308,0,0", "P=-1.7e308,0,0")
    ' The difference of the two x values, 3.4e308, exceeds Double.MaxValue and becomes infinite,
    ' so the component reports an error.
    Assert.Contains("Error: Point projection failed", text)
    Assert.Empty(Values(text, "P"))
  End Sub

  <Fact>
  Public Sub PlaneFit()
    Dim text As String = Solve("Plane Fit", "P=0,0,0", "P=1,0,0", "P=0,1,0", "P=1,1,1")
    ' The fitted origin is the centroid: (0+1+0+1)/4 = 0.5 in x and y, and 1/4 = 0.25 in z.
    Assert.StartsWith("0.5,0.5,0.25;", Values(text, "Pl")(0))
    ' For these four points, which are not coplanar, dx is the deviation the fit reports.
    Assert.Equal({"0.262855201"}, Values(text, "dx"))
    ' One point gives a world-aligned plane there and no deviation.
    text = Solve("Plane Fit", "P=5,5,5")
    Assert.Equal({"5,5,5;1,0,0;0,1,0"}, Values(text, "Pl"))
    Assert.Empty(Values(text, "dx"))
  End Sub

  <Fact>
  Public Sub PlaneFitMessages()
    ' No valid point: the error, and no plane fitted from an empty list.
    Dim text As String = Solve("Plane Fit", "P=NaN,0,0")
    ' The error must be the last message printed.
    Assert.Equal("Error: Insufficient points supplied", text.Trim().Split(CChar(vbLf)).Last().Trim())
    Assert.Empty(Values(text, "Pl"))
    Assert.Empty(Values(text, "dx"))
    ' Three collinear points still give a plane but leave its orientation unresolved.
    Assert.Contains("Warning: Plane fitting was inconclusive", Solve("Plane Fit", "P=0,0,0", "P=1,0,0", "P=2,0,0"))
    ' Two points are too few, and that is an error.
    Assert.Contains("Error: Plane could not be fitted", Solve("Plane Fit", "P=0,0,0", "P=1,0,0"))
  End Sub

  <Fact>
  Public Sub PlaneFromLines()
    ' The origin is A's start and X is A's direction 0,0,1; B's direction 1,0,0 then sets Y.
    Assert.Equal({"1,1,1;0,0,1;1,0,0"}, Values(Solve("Line + Line", "A=1,1,1;1,1,3", "B=5,5,5;6,5,5"), "Pl"))
    ' Y is the part of the line-start-to-P vector, 0,−2,1, that is perpendicular to X = 0,0,1,
    ' which is 0,−1,0.
    Assert.Equal({"0,0,0;0,0,1;0,-1,0"}, Values(Solve("Line + Pt", "L=0,0,0;0,0,4", "P=0,-2,1"), "Pl"))
  End Sub

  <Fact>
  Public Sub PlaneFromLinesErrors()
    Assert.Contains("Error: Line length is near zero, plane orientation is undefined", Solve("Line + Line", "A=0,0,0;1e-40,0,0", "B=0,0,0;0,1,0"))
    Assert.Contains("Error: Lines are co-linear, plane orientation is undefined", Solve("Line + Line", "A=0,0,0;1,0,0", "B=3,0,0;4,0,0"))
    Dim parallel As String = Solve("Line + Line", "A=0,0,0;1,0,0", "B=0,5,0;3,5,0")
    Assert.Contains("Error: Lines are parallel, plane orientation is undefined", parallel)
    ' Each failure leaves the plane output empty.
    Assert.Empty(Values(parallel, "Pl"))
    Assert.Contains("Error: Line length is near zero, plane orientation is undefined", Solve("Line + Pt", "L=0,0,0;1e-40,0,0", "P=0,1,0"))
    Dim text As String = Solve("Line + Pt", "L=0,0,0;1,0,0", "P=5,0,0")
    Assert.Contains("Error: Line and point are co-linear, plane orientation is undefined", text)
    Assert.Empty(Values(text, "Pl"))
  End Sub

  <Fact>
  Public Sub PlaneNormalOffsetOrigin()
    ' Z = 0,3,4 unitizes to 0,0.6,0.8; the chosen X = 0,0.8,−0.6 and Y = −1,0,0 give X×Y equal to
    ' that Z.
    Assert.Equal({"1,2,3;0,0.8,-0.6;-1,0,0"}, Values(Solve("Plane Normal", "O=1,2,3", "Z=0,3,4"), "P"))
    ' The YZ plane's normal is +X, so an offset of −2.5 moves the origin from x=1 to x=−1.5.
    Assert.Equal({"-1.5,1,1;0,1,0;0,0,1"}, Values(Solve("Plane Offset", "P=1,1,1;0,1,0;0,0,1", "O=-2.5"), "Pl"))
    ' Only the origin moves and the axes are kept.
    Assert.Equal({"-2,3,4;0,1,0;0,0,1"}, Values(Solve("Plane Origin", "B=1,1,1;0,1,0;0,0,1", "O=-2,3,4"), "Pl"))
  End Sub

  <Fact>
  Public Sub PlanePlaneIntersection()
    Assert.Equal({"2,0,2;2,-0.7071067812,2"}, Values(Solve("Plane | Plane", "A=0,0,2", "B=4,0,0;1,0,1"), "L"))
    ' Parallel planes give no line.
    Assert.Empty(Values(Solve("Plane | Plane", "A=XY", "B=0,0,5"), "L"))
  End Sub

  <Fact>
  Public Sub PlaneRegion()
    ' Each of the four bounds is given as origin and axis, sits one unit off the world origin in X
    ' or Y, and cuts the z=5 plane in a line.
    Dim text As String = Solve("Plane Region", "P=0,0,5", "B=1,0,0;1,0,0", "B=-1,0,0;-1,0,0", "B=0,1,0;0,1,0", "B=0,-1,0;0,-1,0")
    Dim region As String = Values(text, "R").Single()
    For Each corner As String In {"1,1,5", "-1,1,5", "-1,-1,5", "1,-1,5"}
      Assert.Contains(corner, region)
    Next
    ' Four corners plus the repeated start point make five vertices, so the outline is closed.
    Assert.Equal(5, region.Split(";"c).Length)
  End Sub

  <Fact>
  Public Sub PlaneRegionNeedsThreeIntersections()
    ' A bound parallel to the region plane gives no intersection.
    Dim text As String = Solve("Plane Region", "P=XY", "B=2,0,0;1,0,0", "B=0,2,0;0,1,0", "B=0,0,3")
    Assert.Contains("Warning: At least 3 valid intersections are needed to create a planar region", text)
    Assert.Empty(Values(text, "R"))
  End Sub

  <Fact>
  Public Sub RotatePlaneInRadiansOrDegrees()
    ' A quarter turn about Z in radians takes X to world Y.
    Assert.Equal({"0,0,0;0,1,0;-1,0,0"}, Values(Solve("Rotate Plane", "P=XY", "A=1.5707963267949"), "P"))
    ' "--menu A:Degrees" makes 180 read as degrees, so both axes reverse.
    Assert.Equal({"1,2,3;-1,0,0;0,-1,0"}, Values(Solve("Rotate Plane", "P=1,2,3", "A=180", "--menu", "A:Degrees"), "P"))
  End Sub

  <Fact>
  Public Sub WorldPlanes()
    Assert.Equal({"1,2,3;1,0,0;0,1,0"}, Values(Solve("XY Plane", "O=1,2,3"), "P"))
    ' The XZ plane uses world Z as its Y axis.
    Assert.Equal({"0,5,0;1,0,0;0,0,1"}, Values(Solve("XZ Plane", "O=0,5,0"), "P"))
    Assert.Equal({"-1,0,2;0,1,0;0,0,1"}, Values(Solve("YZ Plane", "O=-1,0,2"), "P"))
  End Sub

  <Fact>
  Public Sub SolarIncidence()
    ' Noon in June at 52°N 5°E: the sun stands about 61° high in the south, so the incidence points down and north.
    Dim text As String = Solve("Solar Incidence", "L=52,5", "T=2024-06-21 12:00")
    ' E is the solar elevation in radians; 1.05–1.09 is about 60–62°.
    Assert.InRange(Double.Parse(Values(text, "E")(0), Globalization.CultureInfo.InvariantCulture), 1.05, 1.09)
    Assert.Equal({"True"}, Values(text, "H"))
    Dim d As Double() = Values(text, "D")(0).Split(","c).Select(Function(s) Double.Parse(s, Globalization.CultureInfo.InvariantCulture)).ToArray()
    ' A positive Y (north) and a negative Z (down) confirm the vector runs from the sun toward the
    ' ground.
    Assert.True(d(1) > 0 AndAlso d(2) < 0)
    ' The orientation plane turns the direction: world north becomes the plane's Y axis.
    text = Solve("Solar Incidence", "L=52,5", "T=2024-06-21 12:00", "P=0,0,0;0,1,0;-1,0,0")
    ' The plane's Y axis is world −X, so the northward part comes out in world −X.
    Assert.True(Double.Parse(Values(text, "D")(0).Split(","c)(0), Globalization.CultureInfo.InvariantCulture) < 0)
    ' At midnight the sun is below the horizon.
    Assert.Equal({"False"}, Values(Solve("Solar Incidence", "L=52,5", "T=2024-06-21 00:00"), "H"))
  End Sub
End Class
