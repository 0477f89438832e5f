Imports Xunit

''' <summary>Populate components: the seeded System.Random gives the same points every run.</summary>
Public Class PopulateTests
  <Fact>
  Public Sub Populate3D()
    ' Both expected points come from the fixed seed, so any change in how or in what order random
    ' numbers are drawn shifts them.
    Assert.Equal({"2.4866858416,1.1074397718,0.9340213597", "8.75821514,7.9614428794,0.4404517982"}, Values(Solve("Populate 3D", "N=2"), "P"))
    ' An existing population is kept away from, and not output.
    Assert.Equal({"8.75821514,7.9614428794,0.4404517982"}, Values(Solve("Populate 3D", "N=1", "P=0,0,0"), "P"))
  End Sub

  <Fact>
  Public Sub Populate2D()
    ' Z stays 0 for the planar variant, and its first Y and second Y repeat coordinates of the 3D
    ' points, so both variants read the same seeded sequence.
    Assert.Equal({"4.9733716831,1.1074397718,0", "19.9578210246,8.75821514,0"}, Values(Solve("Populate 2D", "N=2"), "P"))
  End Sub

  <Fact>
  Public Sub PopulateErrors()
    Assert.Contains("Error: Count must be a positive value", Solve("Populate 3D", "N=-3"))
    Assert.Contains("Error: Count must be a positive value", Solve("Populate 2D", "N=-1"))
    ' Both corners are equal, so the box has zero size, and it is rejected rather than filled.
    Assert.Contains("Error: Region cannot be a singularity", Solve("Populate 3D", "R=box:1,1,1;1,1,1"))
    Assert.Contains("Error: Region cannot be a singularity", Solve("Populate 2D", "R=rect:1,1,0;1,1,0"))
    ' A count of zero adds nothing and says nothing.
    Dim text As String = Solve("Populate 3D", "N=0")
    Assert.Empty(Values(text, "P"))
    Assert.DoesNotContain("Error", text)
  End Sub

  <Fact>
  Public Sub PopulateGeometryPicksByKind()
    ' Points on the segment keep Y and Z at 0, and the first X equals the first 3D coordinate,
    ' giving the same seeded start.
    Assert.Equal({"2.4866858416,0,0", "9.9379634997,0,0"}, Values(Solve("Populate Geometry", "G=0,0,0;10,0,0", "N=2"), "P"))
    ' Each point has x + y ≤ 4 (1.66+2.13=3.79, 3.40+0.30=3.69), so it lies inside the triangle at
    ' the origin, (4,0,0) and (0,4,0).
    Assert.Equal({"1.6611682392,2.1319572805,0", "3.3964093716,0.2960938477,0"}, Values(Solve("Populate Geometry", "G=mesh:0,0,0;4,0,0;0,4,0|0,1,2", "N=2"), "P"))
    ' A box populates its faces: every point lies on one of them.
    For Each p As String In Values(Solve("Populate Geometry", "G=box:0,0,0;1,1,1", "N=5"), "P")
      ' Whole numbers print without decimals, so a coordinate on a face reads exactly "0" or "1".
      Assert.Contains(p.Split(","c), Function(c) c = "0" OrElse c = "1")
    Next
    ' A sphere surface: every point at the radius.
    For Each p As String In Values(Solve("Populate Geometry", "G=sphere:0,0,0;2", "N=3"), "P")
      Dim c As Double() = p.Split(","c).Select(Function(x) Double.Parse(x, Globalization.CultureInfo.InvariantCulture)).ToArray()
      ' Precision 6 compares to six decimal places, which allows for rounding in the printed
      ' coordinates.
      Assert.Equal(2.0, Math.Sqrt(c.Sum(Function(x) x * x)), 6)
    Next
  End Sub

  <Fact>
  Public Sub PopulateGeometryErrors()
    ' A lone point gives no curve to extract.
    Assert.Contains("Error: Curve could not be extracted", Solve("Populate Geometry", "G=1,2,3", "N=2"))
    Assert.Contains("Error: Count must be a positive value", Solve("Populate Geometry", "G=0,0,0;10,0,0", "N=-1"))
  End Sub

  <Fact>
  Public Sub FreeformCloud()
    ' With three particles on a segment, the first two settle on its ends, 10,0,0 and 0,0,0, and
    ' only the third lies between them.
    Assert.Equal({"10,0,0", "0,0,0", "5.2910120733,0,0"}, Values(Solve("Freeform Cloud", "G=0,0,0;10,0,0", "N=3"), "C"))
    ' On a mesh the particles spread to its corners.
    Assert.Equal({"0,4,0", "0,0,0", "4,0,0"}, Values(Solve("Freeform Cloud", "G=mesh:0,0,0;4,0,0;0,4,0|0,1,2", "N=3"), "C"))
    ' Sphere positions are not pinned down here, so only the count of four is checked.
    Assert.Equal(4, Values(Solve("Freeform Cloud", "G=sphere:0,0,0;1", "N=4"), "C").Count)
  End Sub

  <Fact>
  Public Sub FreeformCloudErrors()
    Assert.Contains("Error: Cloud needs to have at least 2 particles", Solve("Freeform Cloud", "G=0,0,0;10,0,0", "N=1"))
    Assert.Contains("Error: Could not convert guide to a curve, brep or mesh", Solve("Freeform Cloud", "G=1,2,3", "N=3"))
  End Sub

  <Fact>
  Public Sub SphericalCloud()
    Dim text As String = Solve("Spherical Cloud", "N=3")
    ' Each point lies about 10 from the origin (1.106² + 7.982² + 5.921² ≈ 100), so the defaults
    ' put the sphere at the origin with radius 10.
    Assert.Equal({"1.1057856333,7.9820541935,-5.9214904362", "-3.7486389597,1.1020689635,9.2050611051", "2.6011576234,-9.0833608021,-3.2751390133"}, Values(text, "C"))
    ' The first normal is the first point divided by 10, which is a unit vector pointing out from
    ' the center.
    Assert.Equal("0.1105785633,0.7982054193,-0.5921490436", Values(text, "N")(0))
  End Sub

  <Fact>
  Public Sub SphericalCloudErrors()
    Assert.Contains("Error: Invalid center point", Solve("Spherical Cloud", "C=NaN,0,0"))
    Assert.Contains("Error: Sphere radius must be larger than zero", Solve("Spherical Cloud", "R=0"))
    Assert.Contains("Error: Cloud needs to have at least 2 particles", Solve("Spherical Cloud", "N=1"))
  End Sub
End Class
