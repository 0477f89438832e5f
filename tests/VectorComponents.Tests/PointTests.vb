' Runs the point construction and conversion components through Solve, including polar,
' cylindrical, oriented and barycentric forms, the two upgrade paths and the coordinate masks.
' Upgrades are driven with "--upgrade", which prints the chosen target component and the inputs it
' keeps. Save-and-open round trips use fresh temporary paths and then edit the saved text, either
' dropping a marker or renaming a key, to show how files without that content are read.
Imports System.IO
Imports Xunit

''' <summary>Point coordinates, the two upgraders and coordinate masks.</summary>
Public Class PointTests
  Private Shared Function TempFile() As String
    ' A fresh GUID path keeps the test files apart, and unlike GetTempFileName it does not create
    ' the file.
    Return Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".ghx")
  End Function

  <Fact>
  Public Sub ConstructAndDeconstructPoint()
    Assert.Equal({"1,2,3"}, Values(Solve("Construct Point", "X=1", "Y=2", "Z=3"), "Pt"))
    Dim text As String = Solve("pDecon", "P=-1.5,0,2.25")
    Assert.Equal({"-1.5", "0", "2.25"}, {"X", "Y", "Z"}.Select(Function(o) Values(text, o)(0)))
  End Sub

  <Fact>
  Public Sub PointPolarInRadiansOrDegrees()
    Assert.Equal({"0,2,0"}, Values(Solve("Point Polar", "xy=1.5707963267949", "d=2"), "Pt"))
    ' In degrees, d·cos 60° = 2 in the plane gives 2cos30° ≈ 1.732 and 2sin30° = 1, offset from P;
    ' the height is 4·sin 60° ≈ 3.464.
    Assert.Equal({"11.7320508076,1,3.4641016151"}, Values(Solve("Point Polar", "P=10,0,0", "xy=30", "z=60", "d=4", "--menu", "xy:Degrees", "--menu", "z:Degrees"), "Pt"))
  End Sub

  <Fact>
  Public Sub PointPolarFileWithoutMarkerTurnsDegreesOff()
    Dim file As String = TempFile()
    Solve("Point Polar", "xy=90", "d=2", "--menu", "xy:Degrees", "--save", file)
    ' Reopened as saved, the angle is still read in degrees.
    Assert.Equal({"0,2,0"}, Values(Solve("Point Polar", "--open", file), "Pt"))
    ' A file from before the marker existed: degrees are switched off, so 90 is read as radians.
    IO.File.WriteAllLines(file, IO.File.ReadAllLines(file).Where(Function(l) Not l.Contains("RH-43143")))
    ' 90 read as radians gives 2·cos 90 ≈ −0.896 and 2·sin 90 ≈ 1.788.
    Assert.Equal({"-0.8961472323,1.7879933272,0"}, Values(Solve("Point Polar", "--open", file), "Pt"))
  End Sub

  <Fact>
  Public Sub ToPolarPoleDownSurvivesSaveAndOpen()
    Dim text As String = Solve("To Polar", "P=-1,0,-1")
    Assert.Contains("Message: Plane Up", text)
    ' With the plane measured up, the point sits 45° below it, so the angle is −π/4.
    Assert.Equal({"-0.7853981634"}, Values(text, "T"))
    Dim file As String = TempFile()
    text = Solve("To Polar", "P=-1,0,-1", "--menu", "Pole Down Angles", "--save", file)
    Assert.Contains("Message: Pole Down", text)
    ' Pole Down gives 3π/4 for the same point, which is π/2 minus −π/4.
    Assert.Equal({"2.3561944902"}, Values(text, "T"))
    Assert.Contains("AnglePoleDown True", IO.File.ReadAllText(file))
    text = Solve("To Polar", "--open", file)
    Assert.Contains("Message: Pole Down", text)
    ' Phi is π because the point lies on the negative X side.
    Assert.Equal({"3.1415926536"}, Values(text, "P"))
    Assert.Equal({"2.3561944902"}, Values(text, "T"))
    ' R is |(−1,0,−1)| = √2.
    Assert.Equal({"1.4142135624"}, Values(text, "R"))
  End Sub

  <Fact>
  Public Sub ToPolarAtTheOrigin()
    Dim text As String = Solve("To Polar", "P=0,0,0")
    Assert.Equal({"0", "0", "0"}, {"P", "T", "R"}.Select(Function(o) Values(text, o)(0)))
  End Sub

  <Fact>
  Public Sub PointOrientedAndPlaneCoordinates()
    ' On the YZ plane, U runs along world Y, V along world Z and W along the normal X, so 1,2,3
    ' becomes 3,1,2.
    Assert.Equal({"3,1,2"}, Values(Solve("Point Oriented", "P=YZ", "U=1", "V=2", "W=3"), "Pt"))
    Dim text As String = Solve("Plane Coordinates", "P=3,4,5", "S=1,1,1")
    ' Measured from the XY plane at 1,1,1, each coordinate drops by 1.
    Assert.Equal({"2", "3", "4"}, {"X", "Y", "Z"}.Select(Function(o) Values(text, o)(0)))
  End Sub

  <Fact>
  Public Sub PointCylindrical()
    Assert.Equal({"0,2,5"}, Values(Solve("Point Cylindrical", "A=90", "R=2", "E=5", "--menu", "A:Degrees"), "Pt"))
  End Sub

  <Fact>
  Public Sub Barycentric()
    ' The result equals (2·A + B + C)/4: 6/4 would be too large for B alone, so 0.75 in x and y.
    Assert.Equal({"0.75,0.75,0"}, Values(Solve("Barycentric", "A=0,0,0", "B=3,0,0", "C=0,3,0", "U=2"), "P"))
    Dim text As String = Solve("Barycentric", "A=0,0,0", "B=3,0,0", "C=0,3,0", "W=-2")
    ' A weight sum of zero cannot be normalised, so no point is output.
    Assert.Contains("Error: The sum of the barycentric coordinates must not be zero", text)
    Assert.Empty(Values(text, "P"))
  End Sub

  <Fact>
  Public Sub DistanceAndClosestPoint()
    ' The offset 3,4,0 has length 5.
    Assert.Equal({"5"}, Values(Solve("Distance", "A=1,2,3", "B=4,6,3"), "D"))
    Dim text As String = Solve("Closest Point", "P=10,0,0", "C=0,0,0", "C=10,0,5", "C=13,4,0")
    ' 0,0,0 and 13,4,0 are both 10 and 5 away; the tie goes to the earlier index, 1.
    Assert.Equal({"10,0,5"}, Values(text, "P"))
    Assert.Equal({"1"}, Values(text, "i"))
    Assert.Equal({"5"}, Values(text, "D"))
    ' A cloud with no valid point gives null items.
    Assert.Equal({"<null>"}, Values(Solve("Closest Point", "P=0,0,0", "C=NaN,0,0"), "i"))
  End Sub

  <Fact>
  Public Sub HiddenDeconstructAndConstructPoint()
    Dim text As String = Solve("Component_DeconstructPoint_OBSOLETE", "P=1,2,3", "S=0,0,10")
    ' The coordinates are relative to the plane at 0,0,10, so Z is 3−10 = −7.
    Assert.Equal({"1", "2", "-7"}, {"X", "Y", "Z"}.Select(Function(o) Values(text, o)(0)))
    ' The plane origin 5,0,0 shifts X by 5.
    Assert.Equal({"6,2,3"}, Values(Solve("Component_ConstructPoint_OBSOLETE", "X=1", "Y=2", "Z=3", "S=5,0,0"), "Pt"))
  End Sub

  <Fact>
  Public Sub UpgradeDeconstructPoint()
    Dim text As String = Solve("Component_DeconstructPoint_OBSOLETE", "P=3,4,5", "--upgrade")
    Assert.Contains("to Deconstruct (Component_DeconstructPoint)", text)
    ' With no plane, only P carries over to the new component.
    Assert.Contains("inputs after:  P=3,4,5" & vbLf, text.Replace(vbCr, ""))
    Assert.Equal({"5"}, Values(text, "Z"))
    ' A plane other than World XY needs Plane Coordinates, which keeps it.
    text = Solve("Component_DeconstructPoint_OBSOLETE", "P=3,4,5", "S=0,0,1", "--upgrade")
    Assert.Contains("to Plane Coordinates (Component_PlaneCoordinates)", text)
    Assert.Contains("document holds: Plane Coordinates", text)
    ' The plane at z=1 is kept, so Z is 5−1 = 4.
    Assert.Equal({"4"}, Values(text, "Z"))
  End Sub

  <Fact>
  Public Sub UpgradeConstructPoint()
    Dim text As String = Solve("Component_ConstructPoint_OBSOLETE", "X=1", "Y=2", "Z=3", "--upgrade")
    Assert.Contains("to Construct Point (Component_ConstructPoint)", text)
    Assert.Equal({"1,2,3"}, Values(text, "Pt"))
    text = Solve("Component_ConstructPoint_OBSOLETE", "X=1", "Y=2", "Z=3", "S=5,0,0", "--upgrade")
    Assert.Contains("to Point Oriented (Component_PointOriented)", text)
    ' The plane becomes P and X, Y, Z become U, V, W.
    Assert.Contains("inputs after:  P=5,0,0;1,0,0;0,1,0 U=1 V=2 W=3", text)
    Assert.Equal({"6,2,3"}, Values(text, "Pt"))
  End Sub

  <Fact>
  Public Sub PointsToNumbersWithMaskFromMenuTextOrInteger()
    ' The ZX mask emits z then x for each point, in input order.
    Assert.Equal({"3", "1", "6", "4"}, Values(Solve("Points to Numbers", "P=1,2,3", "P=4,5,6", "--menu", "M:Set Mask/ZX"), "N"))
    ' A text mask may include a separator and is read in its own letter order.
    Assert.Equal({"2", "1"}, Values(Solve("Points to Numbers", "P=1,2,3", "M=y-x"), "N"))
    ' An integer mask is accepted as well.
    Assert.Equal({"3", "2"}, Values(Solve("Points to Numbers", "P=1,2,3", "M=13"), "N"))
  End Sub

  <Fact>
  Public Sub NumbersToPoints()
    ' With no inputs, the default numbers make one point.
    Assert.Equal({"1,2,3"}, Values(Solve("Numbers to Points"), "P"))
    ' A two-letter mask takes numbers in pairs: z=1, x=2 gives 2,0,1.
    Assert.Equal({"2,0,1", "4,0,3"}, Values(Solve("Numbers to Points", "N=1", "N=2", "N=3", "N=4", "M=zx"), "P"))
  End Sub

  <Fact>
  Public Sub NumbersToPointsErrors()
    ' A two-letter mask needs an even count.
    Assert.Contains("Error: The amount of numbers must be a multiple of two.", Solve("Numbers to Points", "N=1", "N=2", "N=3", "M=xy"))
    Assert.Contains("Error: The amount of numbers must be a multiple of three.", Solve("Numbers to Points", "N=1", "N=2", "N=3", "N=4"))
    ' 99 is rejected as a mask value.
    Assert.Contains("Error: Invalid coordinate mask.", Solve("Numbers to Points", "N=1", "N=2", "N=3", "M=99"))
    ' Text with a repeated letter is no mask.
    Assert.Contains("cannot read 'xyx'", FailedRun("Numbers to Points", "M=xyx"))
  End Sub

  <Fact>
  Public Sub MaskIsSavedAsCMaskAndOldMaskKeyIsRead()
    Dim file As String = TempFile()
    Solve("Points to Numbers", "P=1,2,3", "M=zx", "--save", file)
    ' The ZX mask is stored under the CMask key.
    Assert.Contains("item CMask 12", IO.File.ReadAllText(file))
    Assert.Equal({"3", "1"}, Values(Solve("Points to Numbers", "--open", file), "N"))
    ' The old bit-flag key: 5 is X|Z.
    IO.File.WriteAllText(file, IO.File.ReadAllText(file).Replace("item CMask 12", "item Mask 5"))
    ' The old key gives x before z, unlike the saved zx order.
    Assert.Equal({"1", "3"}, Values(Solve("Points to Numbers", "--open", file), "N"))
  End Sub

  Private Shared Function FailedRun(ParamArray args As String()) As String
    Dim out As New StringWriter()
    ' The run must fail, and its output is returned so the failure text can be checked.
    Assert.NotEqual(0, Example.Runner.Run(args, out))
    Return out.ToString()
  End Function
End Class
