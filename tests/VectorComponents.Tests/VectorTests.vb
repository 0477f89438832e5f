Imports Xunit

Public Class VectorTests
  <Fact>
  Public Sub LibraryIdentity()
    Dim text As String = Solve()
    ' Both lines are matched as exact substrings, so any change to the identity text fails here.
    Assert.Contains("VectorComponents: A vector-based Grasshopper component library", text)
    Assert.Contains("Licence developer, version 1.0.0.0, id 6029726d-3429-42ad-8023-62e9c9cf94ec, by Example Vendor (http://www.vendor.example)", text)
    ' Icons come from My.Resources.
    Assert.Contains("Vector XYZ (Vec) [Vector/Vector] primary, icon 24x24", text)
  End Sub

  <Fact>
  Public Sub ConstructAndDeconstruct()
    Dim text As String = Solve("Vector XYZ", "X=3", "Y=4")
    Assert.Equal({"3,4,0"}, Values(text, "V"))
    ' L is the length of the built vector: sqrt(3² + 4²) = 5.
    Assert.Equal({"5"}, Values(text, "L"))
    text = Solve("Deconstruct Vector", "V=1.5,-2,3")
    Assert.Equal({"1.5", "-2", "3"}, {Values(text, "X")(0), Values(text, "Y")(0), Values(text, "Z")(0)})
  End Sub

  <Fact>
  Public Sub MassAdditionBothHiddenForms()
    Assert.Equal({"1,1,0"}, Values(Solve("Component_MassVectorAddition_OBSOLETE", "V=2,0,0", "V=0,3,0", "U=true"), "V"))
    Dim text As String = Solve("Component_MassVectorAddition_OBSOLETE_AS_WELL", "V=1,2,3", "V=4,5,6", "V=-1,0,0")
    ' The three inputs are summed per component: 1+4−1, 2+5+0, 3+6+0 gives 4,7,9, with length
    ' sqrt(146) ≈ 12.083.
    Assert.Equal({"4,7,9"}, Values(text, "V"))
    Assert.Equal({"12.0830459736"}, Values(text, "L"))
  End Sub

  <Fact>
  Public Sub UnitVectors()
    Assert.Equal({"0.6,0.8,0"}, Values(Solve("Unit Vector", "V=3,4,0"), "V"))
    ' F scales the axis, so −2 flips X and doubles it; without F, Unit Y acts as if the factor
    ' were 1.
    Assert.Equal({"-2,0,0"}, Values(Solve("Unit X", "F=-2"), "V"))
    Assert.Equal({"0,1,0"}, Values(Solve("Unit Y"), "V"))
    Assert.Equal({"0,0,0.5"}, Values(Solve("Unit Z", "F=0.5"), "V"))
  End Sub

  <Fact>
  Public Sub VectorTwoPoints()
    Dim text As String = Solve("Vector 2Pt", "A=1,1,0", "B=4,5,0", "U=true")
    Assert.Equal({"0.6,0.8,0"}, Values(text, "V"))
    ' B − A = 3,4,0 is unitized to 0.6,0.8,0, and L reports 1, the length after unitizing.
    Assert.Equal({"1"}, Values(text, "L"))
  End Sub

  <Fact>
  Public Sub AmplitudeTakesInitCode()
    ' The amplitude 2 comes only from the init code: 3,4,0 is unitized to 0.6,0.8,0 and then
    ' scaled by 2.
    Assert.Equal({"1.2,1.6,0"}, Values(Solve("Amplitude", "V=3,4,0", "--init", "2"), "V"))
  End Sub

  <Fact>
  Public Sub CrossAndDotProduct()
    Dim text As String = Solve("Cross Product", "A=1,2,3", "B=4,5,6")
    Assert.Equal({"-3,6,-3"}, Values(text, "V"))
    ' (2·6−3·5, 3·4−1·6, 1·5−2·4) = −3,6,−3, with length sqrt(54) ≈ 7.348.
    Assert.Equal({"7.3484692283"}, Values(text, "L"))
    Assert.Equal({"12"}, Values(Solve("Dot Product", "A=1,2,3", "B=4,-5,6"), "D"))
  End Sub

  <Fact>
  Public Sub DivideMultiplyAdd()
    Assert.Equal({"2,0,1"}, Values(Solve("Divide", "V=8,0,4", "F=4"), "V"))
    Assert.Equal({"-4,2,-1"}, Values(Solve("Multiply", "V=2,-1,0.5", "F=-2"), "V"))
    Assert.Equal({"0,2,4"}, Values(Solve("Addition", "A=1,2,3", "B=-1,0,1"), "V"))
  End Sub

  <Fact>
  Public Sub AngleOldAndCurrent()
    Dim text As String = Solve("Component_VectorAngle_OBSOLETE", "A=1,0,0", "B=1,1,0")
    Assert.Equal({"0.7853981634"}, Values(text, "A"))
    ' R is the reflex angle, 2π − π/4 ≈ 5.4978.
    Assert.Equal({"5.4977871438"}, Values(text, "R"))
    Assert.Equal({"1.5707963268"}, Values(Solve("Angle", "A=1,0,0", "B=0,1,0"), "A"))
    ' With a plane the angle is oriented about its Z axis.
    text = Solve("Angle", "A=0,1,0", "B=1,0,0", "P=XY")
    ' Going from +Y to +X is clockwise as seen from +Z, so the oriented angle is 3π/2 and R is 2π
    ' minus that, π/2.
    Assert.Equal({"4.7123889804"}, Values(text, "A"))
    Assert.Equal({"1.5707963268"}, Values(text, "R"))
  End Sub

  <Fact>
  Public Sub LengthOfEachVector()
    Assert.Equal({"3", "13"}, Values(Solve("Vector Length", "V=1,2,2", "V=3,4,12"), "L"))
  End Sub

  <Fact>
  Public Sub Reverse()
    Assert.Equal({"-1,2,-3"}, Values(Solve("Reverse", "V=1,-2,3"), "V"))
  End Sub

  <Fact>
  Public Sub RotateInRadiansOrDegrees()
    ' A half turn about Z negates X and Y and leaves Z unchanged.
    Assert.Equal({"-1,-2,3"}, Values(Solve("Rotate", "V=1,2,3", "X=0,0,1", "A=3.14159265358979"), "V"))
    ' The menu switch makes A read 90 as degrees, and a quarter turn about Z sends X to Y.
    Assert.Equal({"0,1,0"}, Values(Solve("Rotate", "V=1,0,0", "X=0,0,1", "A=90", "--menu", "A:Degrees"), "V"))
  End Sub

  <Fact>
  Public Sub DivideByZeroIsAnError()
    Dim text As String = Solve("Divide", "V=8,0,4", "F=0")
    Assert.Contains("Error: Cannot divide by zero", text)
    ' A failed division outputs nothing, not even a zero vector.
    Assert.Empty(Values(text, "V"))
  End Sub

  <Fact>
  Public Sub AngleZeroLengthErrors()
    Assert.Contains("Error: First vector is zero-length", Solve("Angle", "A=0,0,0", "B=1,0,0"))
    ' B along Z projects to a zero vector in the XY plane, which is caught after projection.
    Assert.Contains("Error: Second vector is zero-length after projection onto the Plane", Solve("Angle", "A=1,0,0", "B=0,0,1", "P=XY"))
    ' Equal vectors are caught before unitizing, so two zero vectors give 0 and 2π.
    Assert.Equal({"0"}, Values(Solve("Angle", "A=0,0,0", "B=0,0,0"), "A"))
    Dim text As String = Solve("Component_VectorAngle_OBSOLETE", "A=1,0,0", "B=0,0,0")
    Assert.Contains("Error: Vector is zero-length", text)
    Assert.Empty(Values(text, "A"))
  End Sub

  <Fact>
  Public Sub InvalidVectorGivesNoOutput()
    Dim text As String = Solve("Vector Length", "V=NaN,0,0")
    Assert.Empty(Values(text, "L"))
    ' An invalid vector is skipped without a message: no length and no error.
    Assert.DoesNotContain("Error", text)
  End Sub

  <Fact>
  Public Sub MissingInputStopsTheSolve()
    Assert.Contains("Warning: Input parameter V failed to collect data", Solve("Vector Length"))
  End Sub
End Class
