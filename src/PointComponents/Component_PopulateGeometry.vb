' Scatters a requested number of random points over a curve, surface, brep, box or mesh.
' SolveInstance reads the geometry, count, seed and any existing points, then picks one of three
' solvers by goo type and hands the work to the shared PopulationSolver.Populate. Each solver
' supplies a bounding box and a NextPoint routine that draws one random point on its geometry.
' These routines use the random helpers of the base class, which is built with the given seed.
Imports Grasshopper.Kernel
Imports Grasshopper.Kernel.Types
Imports Grasshopper.Kernel.Data

Imports Rhino
Imports Rhino.Collections
Imports Rhino.Geometry

Namespace PointComponents
  Public Class Component_PopulateGeometry
    Inherits GH_Component

    Public Sub New()
      MyBase.New("Populate Geometry", "PopGeo", "Populate generic geometry with points", "Vector", "Grid")
    End Sub

    Protected Overrides ReadOnly Property Icon() As System.Drawing.Bitmap
      Get
        Return My.Resources.SphericalDistribution_24x24
      End Get
    End Property

    Public Overrides ReadOnly Property Exposure() As GH_Exposure
      Get
        Return GH_Exposure.secondary Or GH_Exposure.obscure
      End Get
    End Property

    Public Overrides ReadOnly Property ComponentGuid() As Guid
      Get
        Return New System.Guid("{C8CB6A5C-2FFD-4095-BA2A-5C35015E09E4}")
      End Get
    End Property

    Protected Overrides Sub RegisterInputParams(ByVal pManager As Grasshopper.Kernel.GH_Component.GH_InputParamManager)
      Dim bx As New Box
      pManager.AddGeometryParameter("Geometry", "G", "Geometry to populate (curves, surfaces, breps and meshes only)", GH_ParamAccess.item)
      pManager.AddIntegerParameter("Count", "N", "Number of points to add", GH_ParamAccess.item, 100)
      pManager.AddIntegerParameter("Seed", "S", "Random seed for insertion", GH_ParamAccess.item, 1)
      ' Existing points are optional. When they are not supplied, GetDataList leaves pts empty and
      ' it is passed on as an empty list.
      pManager.AddPointParameter("Points", "P", "Optional pre-existing population", GH_ParamAccess.list)
      pManager(3).Optional = True
    End Sub
    Protected Overrides Sub RegisterOutputParams(ByVal pManager As Grasshopper.Kernel.GH_Component.GH_OutputParamManager)
      pManager.AddPointParameter("Population", "P", "Population of inserted points", GH_ParamAccess.list)
    End Sub
    Protected Overrides Sub SolveInstance(ByVal DA As Grasshopper.Kernel.IGH_DataAccess)
      Dim rc As IGH_GeometricGoo = Nothing
      Dim cnt As Integer = 0
      Dim seed As Integer = 0
      Dim pts As New List(Of Point3d)

      If Not DA.GetData(0, rc) Then Return
      If Not DA.GetData(1, cnt) Then Return
      If Not DA.GetData(2, seed) Then Return
      DA.GetDataList(3, pts)

      ' A count of zero ends the solve quietly with nothing output, while a negative count raises
      ' an error.
      If cnt = 0 Then Return
      If cnt < 0 Then
        Me.AddRuntimeMessage(GH_RuntimeMessageLevel.Error, "Count must be a positive value")
        Return
      End If

      Dim geo As PopulationSolver = Nothing
      ' Dispatch compares the exact runtime type GUID of the goo with the mesh, surface, brep and
      ' box ids. Any other type is tried as a curve, and an error is reported if that conversion
      ' fails.
      Dim id As Guid = rc.GetType().GUID
      If id = GH_TypeLib.id_gh_mesh Then
        Dim msh As Mesh = Nothing
        If Not GH_Convert.ToMesh(rc, msh, GH_Conversion.Both) Then
          Me.AddRuntimeMessage(GH_RuntimeMessageLevel.Error, "Mesh could not be extracted")
          Return
        End If
        geo = New MeshSolver(msh, seed)

      ElseIf id = GH_TypeLib.id_gh_surface OrElse _
            id = GH_TypeLib.id_gh_brep OrElse _
            id = GH_TypeLib.id_gh_box Then
        Dim brp As Brep = Nothing
        If Not GH_Convert.ToBrep(rc, brp, GH_Conversion.Both) Then
          Me.AddRuntimeMessage(GH_RuntimeMessageLevel.Error, "Brep could not be extracted")
          Return
        End If
        geo = New BrepSolver(brp, seed)

      Else
        Dim crv As Curve = Nothing
        If Not GH_Convert.ToCurve(rc, crv, GH_Conversion.Both) Then
          Me.AddRuntimeMessage(GH_RuntimeMessageLevel.Error, "Curve could not be extracted")
          Return
        End If
        geo = New CurveSolver(crv, seed)

      End If

      If geo Is Nothing Then
        Me.AddRuntimeMessage(GH_RuntimeMessageLevel.Error, "Geometry is not of a type I can handle")
        Return
      End If

      ' Populate receives the pre-existing points along with the count, and the list it returns
      ' goes straight to the output.
      Dim points As Point3dList = geo.Populate(cnt, pts)
      DA.SetDataList(0, points)
    End Sub

#Region "Private geometry solvers"
    ''' <summary>
    ''' Samples a curve by drawing a parameter from its full domain and evaluating it there, so
    ''' point spacing follows the curve's parameterisation rather than its arc length.
    ''' </summary>
    Private Class CurveSolver
      Inherits PopulationSolver
      Private m_curve As Curve
      Private m_domain As Interval
      Public Sub New(ByVal curve As Curve, ByVal seed As Integer)
        MyBase.New(seed)
        m_curve = curve
        m_domain = curve.Domain
      End Sub
      Protected Overrides Function BoundingBox() As BoundingBox
        Return m_curve.GetBoundingBox(True)
      End Function

      Protected Overrides Function NextPoint() As Point3d
        Return m_curve.PointAt(Me.RandomNumber(m_domain.T0, m_domain.T1))
      End Function
    End Class

    ''' <summary>
    ''' Caches each face's U and V domains and whether it is an untrimmed surface, so NextPoint can
    ''' sample without querying the brep on every draw.
    ''' </summary>
    Private Class BrepSolver
      Inherits PopulationSolver
      Private m_brep As Brep
      Private m_faces As New List(Of BrepFace)
      Private m_intU As New List(Of Interval)
      Private m_intV As New List(Of Interval)
      Private m_srf As New List(Of Boolean)
      Public Sub New(ByVal brep As Brep, ByVal seed As Integer)
        MyBase.New(seed)
        m_brep = brep
        For i As Integer = 0 To m_brep.Faces.Count - 1
          Dim f As BrepFace = m_brep.Faces(i)
          m_faces.Add(f)
          m_srf.Add(f.IsSurface)
          m_intU.Add(f.Domain(0))
          m_intV.Add(f.Domain(1))
        Next
      End Sub
      Protected Overrides Function BoundingBox() As BoundingBox
        Return m_brep.GetBoundingBox(True)
      End Function

      Protected Overrides Function NextPoint() As Point3d
        ' Picks a face at random, then draws u,v pairs from its domain rectangle. An untrimmed
        ' face accepts the first pair, while a trimmed face only accepts pairs that land inside
        ' the trims or on their boundary.
        Dim n As Integer = Me.RandomInteger(m_brep.Faces.Count)
        For i As Integer = 0 To 200  ' just in case, avoid infinite recursion
          Dim u As Double = Me.RandomNumber(m_intU(n).T0, m_intU(n).T1)
          Dim v As Double = Me.RandomNumber(m_intV(n).T0, m_intV(n).T1)
          If m_srf(n) OrElse m_faces(n).IsPointOnFace(u, v) <> PointFaceRelation.Exterior Then
            Return m_faces(n).PointAt(u, v)
          End If
        Next
        ' When all 201 draws fall in trimmed-away regions, the method starts over with a freshly
        ' chosen face.
        Return Me.NextPoint
      End Function
    End Class

    ''' <summary>
    ''' Samples meshes one triangle at a time. Vertices are copied into a Point3d list once, so
    ''' NextPoint can index them by face corner.
    ''' </summary>
    Private Class MeshSolver
      Inherits PopulationSolver
      Private m_mesh As Mesh
      Private m_vert As New Point3dList
      Public Sub New(ByVal mesh As Mesh, ByVal seed As Integer)
        MyBase.New(seed)
        m_mesh = mesh
        For i As Integer = 0 To mesh.Vertices.Count - 1
          m_vert.Add(mesh.Vertices(i))
        Next
      End Sub
      Protected Overrides Function BoundingBox() As BoundingBox
        Return m_mesh.GetBoundingBox(True)
      End Function

      Protected Overrides Function NextPoint() As Point3d
        Dim n As Integer = Me.RandomInteger(m_mesh.Faces.Count)
        Dim f As MeshFace = m_mesh.Faces(n)
        Dim a, b, c As Point3d
        ' Quads are split along the A–C diagonal into triangles ABC and ACD, each picked with even
        ' odds.
        If f.IsQuad Then
          If Me.RandomNumber() < 0.5 Then
            a = m_vert(f.A)
            b = m_vert(f.B)
            c = m_vert(f.C)
          Else
            a = m_vert(f.A)
            b = m_vert(f.C)
            c = m_vert(f.D)
          End If
        Else
          a = m_vert(f.A)
          b = m_vert(f.B)
          c = m_vert(f.C)
        End If
        ' Blends a toward b by cx, then blends that point toward c by cy. With cx = cy = 0.5 the
        ' result is 0.25a + 0.25b + 0.5c. The result stays inside the triangle as long as both
        ' draws lie between 0 and 1.
        Dim cx As Double = Me.RandomNumber()
        Dim cy As Double = Me.RandomNumber()
        Dim pt As Point3d = cx * a + (1 - cx) * b
        pt = cy * pt + (1 - cy) * c
        Return pt
      End Function
    End Class
#End Region

  End Class
End Namespace
