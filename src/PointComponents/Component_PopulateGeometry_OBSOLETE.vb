' Spreads a fixed number of points over a curve, brep or mesh by simulated repulsion.
' SolveInstance converts the guide, trying primary conversions before secondary ones. CreateCloud
' then scatters points in the guide's bounding box and projects them onto it. Each pass adds the
' previous pass's momentum, pushes every pair apart with an inverse-square force scaled by a
' shrinking factor, projects the points back onto the guide, and keeps half of the net move as
' momentum. Fixed random seeds make identical input give identical output.
Imports Grasshopper.Kernel
Imports Grasshopper.Kernel.Types
Imports Rhino
Imports Rhino.Geometry

Namespace PointComponents
  Public Class Component_PopulateGeometry_OBSOLETE : Inherits GH_Component
    Public Sub New()
      MyBase.New("Freeform Cloud", "FFCloud", "Distribution of points on any object", "Vector", "Grid")
    End Sub
    Public Overrides ReadOnly Property Exposure() As GH_Exposure
      Get
        Return GH_Exposure.hidden
      End Get
    End Property
    Protected Overrides ReadOnly Property Icon() As System.Drawing.Bitmap
      Get
        Return Nothing
      End Get
    End Property
    Public Overrides ReadOnly Property ComponentGuid() As Guid
      Get
        Return New System.Guid("{F08233F1-9772-4514-8965-BDE4948503DF}")
      End Get
    End Property
    Protected Overloads Overrides Sub RegisterInputParams(ByVal pManager As GH_Component.GH_InputParamManager)
      pManager.AddGeometryParameter("Guide", "G", "Geometric guide (Curves, Breps or Meshes only)", GH_ParamAccess.item)
      pManager.AddIntegerParameter("Number", "N", "Number of particles to distribute", GH_ParamAccess.item, 20)
    End Sub
    Protected Overloads Overrides Sub RegisterOutputParams(ByVal pManager As GH_Component.GH_OutputParamManager)
      pManager.AddPointParameter("Cloud", "C", "Particle cloud", GH_ParamAccess.list)
    End Sub
    Protected Overloads Overrides Sub SolveInstance(ByVal DA As IGH_DataAccess)
      Dim guide As IGH_GeometricGoo = Nothing
      Dim N As Integer = Nothing

      If Not DA.GetData(0, guide) Then Return
      If Not DA.GetData(1, N) Then Return

      ' At least two particles are required, since dispersal acts on pairs of points.
      If N <= 1 Then
        AddRuntimeMessage(GH_RuntimeMessageLevel.Error, "Cloud needs to have at least 2 particles")
        Return
      End If

      Dim crv As Curve = Nothing
      Dim brp As Brep = Nothing
      Dim msh As Mesh = Nothing
      ' AndAlso stops at the first conversion that succeeds. Conversions are tried in the order
      ' curve, brep, mesh, first as primary and then as secondary.
      If Not GH_Convert.ToCurve_Primary(guide, crv) AndAlso _
         Not GH_Convert.ToBrep_Primary(guide, brp) AndAlso _
         Not GH_Convert.ToMesh_Primary(guide, msh) AndAlso _
         Not GH_Convert.ToCurve_Secondary(guide, crv) AndAlso _
         Not GH_Convert.ToBrep_Secondary(guide, brp) AndAlso _
         Not GH_Convert.ToMesh_Secondary(guide, msh) Then

        AddRuntimeMessage(GH_RuntimeMessageLevel.Error, "Could not convert guide to a curve, brep or mesh")
        Return

      End If

      Dim cloud() As Point3d = CreateCloud(N, crv, brp, msh)
      If cloud IsNot Nothing Then
        DA.SetDataList(0, cloud)
      End If
    End Sub

    Private Function CreateCloud(ByVal N As Integer, ByVal crv As Curve, ByVal brp As Brep, ByVal msh As Mesh) As Point3d()
      Dim CLOUD(N - 1) As Point3d
      Dim MVMNT(N - 1) As Vector3d
      Dim LIMIT As BoundingBox = Nothing

      ' The starting box comes from whichever guide was set, using the quick, non-accurate
      ' bounding box.
      If crv IsNot Nothing Then
        LIMIT = crv.GetBoundingBox(False)
      ElseIf brp IsNot Nothing Then
        LIMIT = brp.GetBoundingBox(False)
      ElseIf msh IsNot Nothing Then
        LIMIT = msh.GetBoundingBox(False)
      End If

      Dim R As New System.Random(3456)

      For ptNum As Integer = 0 To N - 1
        CLOUD(ptNum) = LIMIT.PointAt(R.NextDouble(), R.NextDouble(), R.NextDouble())
      Next
      ConstrainPoints(CLOUD, crv, brp, msh)

      ' scale multiplies each repulsion step and shrinks by 2% per pass. Since 0.98 to the power
      ' 456 falls below 0.0001, that test ends the loop after at most 456 passes, before the
      ' 1000-pass cap is reached.
      Dim scale As Double = 1.0F
      Dim iter As Integer = 0
      While True
        iter += 1
        If iter > 1000 OrElse scale < 0.0001 Then Exit While

        ' Works on a copy so the previous cloud stays available for measuring how far each point
        ' moved.
        Dim proposedCloud() As Point3d = DirectCast(CLOUD.Clone(), Point3d())
        For i As Integer = 0 To proposedCloud.Length - 1
          proposedCloud(i) += MVMNT(i)
        Next
        DispersePoints(proposedCloud, scale)
        ConstrainPoints(proposedCloud, crv, brp, msh)

        ' The loop stops once no point moves more than 0.01, measured as the summed absolute X, Y
        ' and Z change.
        Dim maxDist As Double = MaxDeviation(CLOUD, proposedCloud)
        ' Half of each point's net displacement is carried into the next pass as momentum.
        MVMNT = Motion(CLOUD, proposedCloud, 0.5F)
        CLOUD = proposedCloud

        If maxDist < 0.01 Then Exit While
        scale *= 0.98
      End While

      Return CLOUD
    End Function

    Private Sub DispersePoints(ByVal cloud() As Point3d, ByVal dampen As Double)
      Dim MVMNT(cloud.Length - 1) As Vector3d
      Dim R As New System.Random(54692)

      For i As Integer = 0 To cloud.Length - 2
        For j As Integer = i + 1 To cloud.Length - 1
          ' Each pair contributes V / |V|³, a vector of length 1 / |V|² along the pair, which
          ' pushes i and j away from each other. For example, two points 2 apart each move 0.25
          ' before damping.
          Dim V As Vector3d = cloud(j) - cloud(i)
          Dim mag As Double = V.Length
          ' Near-coincident pairs have no usable direction, so i gets a random integer kick of -10
          ' to 9 on each axis. The generator is re-created with the same seed on every call.
          If mag < 1.0E-64 Then
            MVMNT(i) += New Vector3d(R.Next(-10, 10), R.Next(-10, 10), R.Next(-10, 10))
          Else
            V /= mag * mag * mag
            MVMNT(i) -= V
            MVMNT(j) += V
          End If
        Next j
      Next i

      ' All forces are summed before any point moves and then scaled by dampen, so the order of
      ' the pair loop does not bias the result.
      For i As Integer = 0 To cloud.Length - 1
        MVMNT(i) *= dampen
        cloud(i) += MVMNT(i)
      Next
    End Sub

    ''' <summary>
    ''' Snaps each point to its closest point on the guide. If several guides are set, the curve is
    ''' used first, then the brep, then the mesh.
    ''' </summary>
    Private Sub ConstrainPoints(ByVal cloud() As Point3d, ByVal crv As Curve, ByVal brp As Brep, ByVal msh As Mesh)
      If crv IsNot Nothing Then
        For i As Integer = 0 To cloud.Length - 1
          Dim t As Double
          crv.ClosestPoint(cloud(i), t)
          cloud(i) = crv.PointAt(t)
        Next
      ElseIf brp IsNot Nothing Then
        For i As Integer = 0 To cloud.Length - 1
          cloud(i) = brp.ClosestPoint(cloud(i))
        Next
      ElseIf msh IsNot Nothing Then
        For i As Integer = 0 To cloud.Length - 1
          cloud(i) = msh.ClosestPoint(cloud(i))
        Next
      End If
    End Sub

    ''' <summary>
    ''' Returns the total of absolute coordinate differences across all points.
    ''' </summary>
    Private Function Deviation(ByVal A() As Point3d, ByVal B() As Point3d) As Double
      Dim SUM As Double = 0.0F
      For i As Integer = 0 To A.Length - 1
        SUM += Math.Abs(B(i).X - A(i).X)
        SUM += Math.Abs(B(i).Y - A(i).Y)
        SUM += Math.Abs(B(i).Z - A(i).Z)
      Next
      Return SUM
    End Function

    ''' <summary>
    ''' Returns the largest per-point move, measured as the sum of absolute X, Y and Z differences.
    ''' For a move of (3, -4, 0) that sum is 7.
    ''' </summary>
    Private Function MaxDeviation(ByVal A() As Point3d, ByVal B() As Point3d) As Double
      Dim MAX As Double = 0.0F
      For i As Integer = 0 To A.Length - 1
        Dim pointDev As Double = 0.0F
        pointDev += Math.Abs(B(i).X - A(i).X)
        pointDev += Math.Abs(B(i).Y - A(i).Y)
        pointDev += Math.Abs(B(i).Z - A(i).Z)
        MAX = Math.Max(MAX, pointDev)
      Next
      Return MAX
    End Function

    Private Function Motion(ByVal A() As Point3d, ByVal B() As Point3d, ByVal dampen As Double) As Vector3d()
      Dim M(A.Length - 1) As Vector3d
      For i As Integer = 0 To A.Length - 1
        M(i) = (B(i) - A(i)) * dampen
      Next
      Return M
    End Function
  End Class
End Namespace
