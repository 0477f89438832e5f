' Spreads a fixed number of points evenly over a sphere by simulated repulsion and returns the
' points with their outward unit normals. CreateCloud starts from random points projected onto a
' unit sphere. It then repeatedly adds momentum from the previous step, pushes every pair apart
' with DispersePoints and re-projects with ConstrainPoints, stopping when no point moves much.
' SolveInstance scales this unit result by the radius around the center. Both random generators
' use fixed seeds, so a given count always yields the same layout.
Imports Grasshopper.Kernel
Imports Grasshopper.Kernel.Types
Imports Rhino.Geometry

Namespace PointComponents
<Obsolete>
Public Class Component_PopulateSphere_OBSOLETE
  Inherits GH_Component

  Public Sub New()
    MyBase.New("Spherical Cloud", "SphCloud", "Distribution of points on a sphere", "Vector", "Grid")
  End Sub

  Public Overrides ReadOnly Property Exposure As GH_Exposure
    Get
      Return GH_Exposure.hidden
    End Get
  End Property

  Protected Overrides ReadOnly Property Icon As Drawing.Bitmap
    Get
      Return My.Resources.SphericalDistribution_24x24
    End Get
  End Property

  Public Overrides ReadOnly Property ComponentGuid As Guid
    Get
      Return New Guid("{FD68754E-6C60-44b2-9927-0A58146E0250}")
    End Get
  End Property

  Protected Overrides Sub RegisterInputParams(pManager As GH_InputParamManager)
    pManager.AddPointParameter("Center", "C", "Center of sphere", GH_ParamAccess.item, Point3d.Origin)
    pManager.AddNumberParameter("Radius", "R", "Radius of sphere", GH_ParamAccess.item, 10.0)
    pManager.AddIntegerParameter("Count", "N", "Number of particles to distribute", GH_ParamAccess.item, 20)
  End Sub

  Protected Overrides Sub RegisterOutputParams(pManager As GH_OutputParamManager)
    pManager.AddPointParameter("Cloud", "C", "Particle cloud", GH_ParamAccess.list)
    pManager.AddVectorParameter("Normals", "N", "Particle normals", GH_ParamAccess.list)
  End Sub

  Protected Overrides Sub SolveInstance(DA As IGH_DataAccess)
    Dim pt As Point3d = Point3d.Unset
    Dim radius As Double = 0.0
    Dim count As Integer = 0

    If Not DA.GetData(Of Point3d)(0, pt) Then Return
    If Not DA.GetData(Of Double)(1, radius) Then Return
    If Not DA.GetData(Of Integer)(2, count) Then Return

    If Not pt.IsValid Then
      AddRuntimeMessage(GH_RuntimeMessageLevel.Error, "Invalid center point")
      Return
    End If

    If radius <= 0.0 Then
      AddRuntimeMessage(GH_RuntimeMessageLevel.Error, "Sphere radius must be larger than zero")
      Return
    End If

    If count <= 1 Then
      AddRuntimeMessage(GH_RuntimeMessageLevel.Error, "Cloud needs to have at least 2 particles")
      Return
    End If

    Dim cloud() As P = CreateCloud(count)
    If cloud IsNot Nothing Then
      ' Construct final point values
      Dim final As New List(Of GH_Point)(count)
      Dim normals As New List(Of GH_Vector)(count)
      For i As Integer = 0 To cloud.Length - 1
        Dim pp As New Point3d(pt.X + radius * cloud(i).x, _
                              pt.Y + radius * cloud(i).y, _
                              pt.Z + radius * cloud(i).z)
        ' Each point lies on the sphere, so its direction from the center is the outward normal;
        ' the radius is positive, so this vector is never zero before Unitize.
        Dim vv As Vector3d = pp - pt
        vv.Unitize()
        final.Add(New GH_Point(pp))
        normals.Add(New GH_Vector(vv))
      Next

      DA.SetDataList(0, final)
      DA.SetDataList(1, normals)
    End If
  End Sub

  Private Function CreateCloud(ByVal N As Integer) As P()

    Dim cloud(N - 1) As P
    Dim delta(N - 1) As P
    ' Starting positions are uniform in the cube from -1 to 1 on each axis, before projection onto
    ' the sphere.
    Dim rnd As New Random(3456)
    For i As Integer = 0 To N - 1
      cloud(i).x = 2.0 * rnd.NextDouble - 1.0
      cloud(i).y = 2.0 * rnd.NextDouble - 1.0
      cloud(i).z = 2.0 * rnd.NextDouble - 1.0
    Next

    ConstrainPoints(cloud)
    Dim cnt As Integer = 0
    Dim diff As Double
    Do
      cnt += 1
      ' At most 10000 iterations run, even if the cloud has not settled.
      If cnt > 10000 Then Exit Do

      ' P is a structure, so cloning the array copies every point; newcloud can change while cloud
      ' still holds the previous step for the comparison below.
      Dim newcloud() As P = DirectCast(cloud.Clone, P())
      For i As Integer = 0 To newcloud.Length - 1
        newcloud(i).Add(delta(i))
      Next
      DispersePoints(newcloud)
      ConstrainPoints(newcloud)

      ' diff is the largest move of any point, measured as the sum of absolute coordinate changes;
      ' a move of (0.003, 0.002, 0) gives 0.005, which is not below the threshold, so the loop
      ' continues.
      diff = MaxDeviation(cloud, newcloud)
      ' Half of this step's movement is carried into the next iteration as momentum.
      delta = Motion(cloud, newcloud, 0.5)
      cloud = newcloud
    Loop Until diff < 0.005
    Return (cloud)

  End Function

  Private Sub DispersePoints(ByVal cloud() As P)
    Dim delta(cloud.Length - 1) As P
    ' The generator is reseeded on every call, so near-coincident pairs get the same sequence of
    ' kicks in each iteration.
    Dim rnd As New Random(54692)
    For i As Integer = 0 To cloud.Length - 2
      For j As Integer = i + 1 To cloud.Length - 1
        ' d points from i to j; dividing by its squared length leaves a vector of length
        ' 1/distance, so closer pairs push harder.
        Dim d As New P(cloud(i), cloud(j))
        Dim ds As Double = d.LengthSquared
        ' Near-coincident pairs have no usable direction, so only point i gets a random integer
        ' offset, each component from -20 to 19.
        If ds < 1.0E-32 Then
          delta(i).Add(rnd.Next(-20, 20), rnd.Next(-20, 20), rnd.Next(-20, 20))
        Else
          ' For two points 0.5 apart, ds is 0.25 and d gets length 2; after the 0.8 scale below,
          ' that pair alone moves each point 1.6 in opposite directions before re-projection.
          d.Div(ds)
          delta(j).Add(d)
          d.Mul(-1.0)
          delta(i).Add(d)
        End If
      Next
    Next
    For i As Integer = 0 To cloud.Length - 1
      ' Pushes from all pairs are summed first and applied together, so the result does not depend
      ' on the order in which pairs are visited.
      delta(i).Mul(0.8)
      cloud(i).Add(delta(i))
    Next
  End Sub

  Private Sub ConstrainPoints(ByVal cloud() As P)
    For i As Integer = 0 To cloud.Length - 1
      Dim length As Double = cloud(i).Length
      ' A point at the origin has no direction, so it is placed at (1, 0, 0) rather than divided
      ' by zero.
      If (length = 0.0) Then
        cloud(i).x = 1.0
        cloud(i).y = 0.0
        cloud(i).z = 0.0
      Else
        ' Scaling by 1/length puts every point on the unit sphere.
        cloud(i).Div(length)
      End If
    Next
  End Sub

  Private Function Deviation(ByVal A() As P, ByVal B() As P) As Double
    Dim sum As Double = 0.0
    For i As Integer = 0 To A.Length - 1
      sum += Math.Abs(B(i).x - A(i).x)
      sum += Math.Abs(B(i).y - A(i).y)
      sum += Math.Abs(B(i).z - A(i).z)
    Next
    Return (sum)
  End Function

  Private Function MaxDeviation(ByVal A() As P, ByVal B() As P) As Double
    Dim maxd As Double = 0.0
    For i As Integer = 0 To A.Length - 1
      Dim sum As Double = 0.0
      sum += Math.Abs(B(i).x - A(i).x)
      sum += Math.Abs(B(i).y - A(i).y)
      sum += Math.Abs(B(i).z - A(i).z)
      maxd = Math.Max(maxd, sum)
    Next
    Return (maxd)
  End Function


  ''' <summary>
  ''' Returns, for each index, the step from A to B scaled by dampen.
  ''' </summary>
  Private Function Motion(ByVal A() As P, ByVal B() As P, _
                          ByVal dampen As Double) As P()
    Dim delta(A.Length - 1) As P
    For i As Integer = 0 To A.Length - 1
      delta(i) = New P(A(i), B(i))
      delta(i).Mul(dampen)
    Next
    Return (delta)
  End Function

  Public Structure P
    Public x, y, z As Double

    Public Sub New(ByVal nx As Double, ByVal ny As Double, ByVal nz As Double)
      x = nx
      y = ny
      z = nz
    End Sub
    Public Sub New(ByVal other As P)
      x = other.x
      y = other.y
      z = other.z
    End Sub
    ''' <summary>
    ''' Builds B minus A, the vector from A to B.
    ''' </summary>
    Public Sub New(ByVal A As P, ByVal B As P)
      x = B.x - A.x
      y = B.y - A.y
      z = B.z - A.z
    End Sub

    Public Function Distance(ByVal other As P) As Double
      Dim dx As Double = x - other.x
      Dim dy As Double = y - other.y
      Dim dz As Double = z - other.z
      Return Math.Sqrt(dx * dx + dy * dy + dz * dz)
    End Function
    Public Function DistanceSquared(ByVal other As P) As Double
      Dim dx As Double = x - other.x
      Dim dy As Double = y - other.y
      Dim dz As Double = z - other.z
      Return (dx * dx + dy * dy + dz * dz)
    End Function
    Public Function Length() As Double
      Return (Math.Sqrt(x * x + y * y + z * z))
    End Function
    Public Function LengthSquared() As Double
      Return (x * x + y * y + z * z)
    End Function

    Public Sub Add(ByVal other As P)
      x += other.x
      y += other.y
      z += other.z
    End Sub
    Public Sub Add(ByVal ax As Double, ByVal ay As Double, ByVal az As Double)
      x += ax
      y += ay
      z += az
    End Sub
    Public Sub Mul(ByVal factor As Double)
      x *= factor
      y *= factor
      z *= factor
    End Sub
    Public Sub Div(ByVal factor As Double)
      ' Multiplies by the reciprocal, so a zero factor gives infinite components; the callers here
      ' check for zero or near-zero lengths before dividing.
      Mul(1.0 / factor)
    End Sub

  End Structure

End Class
End Namespace
