' Stand-in for Rhino.Geometry.Surface, PlaneSurface, NurbsSurface, Sphere, Box, Rectangle3d, Brep, BrepFace,
' Collections.BrepFaceList and PointFaceRelation of RhinoCommon, written from the calls in src/. Surfaces are
' plain: planar rectangles and spheres (the only "NurbsSurface" here is a sphere's); breps are made of such faces.
Namespace Rhino.Geometry
  Public Enum PointFaceRelation
    Exterior = 0
    Interior = 1
    Boundary = 2
  End Enum

  Public MustInherit Class Surface
    Inherits GeometryBase
    Public MustOverride Function Domain(direction As Integer) As Interval
    Public MustOverride Function PointAt(u As Double, v As Double) As Point3d
    Public MustOverride Function NormalAt(u As Double, v As Double) As Vector3d
    ''' <summary>Frame at (u,v): X along the u direction, Z along the normal.</summary>
    Public Overridable Function FrameAt(u As Double, v As Double, ByRef frame As Plane) As Boolean
      Dim n As Vector3d = NormalAt(u, v)
      Dim du As Double = Domain(0).Length * 0.000001
      Dim x As Vector3d = PointAt(u + du, v) - PointAt(u - du, v)
      If x.IsTiny(1.0E-14) OrElse Not n.IsValid OrElse n.IsTiny() Then Return False
      frame = New Plane(PointAt(u, v), x, Vector3d.CrossProduct(n, x))
      Return frame.IsValid
    End Function
    ''' <summary>The parameters of the closest point within the domain.</summary>
    Public MustOverride Function ClosestPoint(testPoint As Point3d, ByRef u As Double, ByRef v As Double) As Boolean
  End Class

  Public Class PlaneSurface
    Inherits Surface
    Private m_plane As Plane
    Private ReadOnly m_x, m_y As Interval
    Public Sub New(plane As Plane, xExtents As Interval, yExtents As Interval)
      m_plane = plane : m_x = xExtents : m_y = yExtents
    End Sub
    Public Overrides Function Domain(direction As Integer) As Interval
      Return If(direction = 0, m_x, m_y)
    End Function
    Public Overrides Function PointAt(u As Double, v As Double) As Point3d
      Return m_plane.PointAt(u, v)
    End Function
    Public Overrides Function NormalAt(u As Double, v As Double) As Vector3d
      Return m_plane.ZAxis
    End Function
    Public Overrides Function FrameAt(u As Double, v As Double, ByRef frame As Plane) As Boolean
      frame = m_plane
      frame.Origin = PointAt(u, v)
      Return True
    End Function
    Public Overrides Function ClosestPoint(testPoint As Point3d, ByRef u As Double, ByRef v As Double) As Boolean
      m_plane.ClosestParameter(testPoint, u, v)
      u = Math.Max(m_x.Min, Math.Min(m_x.Max, u))
      v = Math.Max(m_y.Min, Math.Min(m_y.Max, v))
      Return True
    End Function
    Public Overrides Function GetBoundingBox(accurate As Boolean) As BoundingBox
      Return New BoundingBox({PointAt(m_x.T0, m_y.T0), PointAt(m_x.T1, m_y.T0), PointAt(m_x.T1, m_y.T1), PointAt(m_x.T0, m_y.T1)})
    End Function
    Public Overrides Function Transform(xform As Transform) As Boolean
      Return m_plane.Transform(xform)
    End Function
    Public Overrides Function Duplicate() As GeometryBase
      Return New PlaneSurface(m_plane, m_x, m_y)
    End Function
  End Class

  ''' <summary>Here only a sphere's surface: u is the longitude in [0, 2π], v the latitude in [-π/2, π/2].</summary>
  Public Class NurbsSurface
    Inherits Surface
    Private m_plane As Plane
    Private m_radius As Double
    Friend Sub New(sphere As Sphere)
      m_plane = sphere.EquatorialPlane : m_radius = sphere.Radius
    End Sub
    Public Overrides Function Domain(direction As Integer) As Interval
      Return If(direction = 0, New Interval(0, 2 * Math.PI), New Interval(-Math.PI / 2, Math.PI / 2))
    End Function
    Public Overrides Function PointAt(u As Double, v As Double) As Point3d
      Return m_plane.Origin + NormalAt(u, v) * m_radius
    End Function
    Public Overrides Function NormalAt(u As Double, v As Double) As Vector3d
      Return m_plane.XAxis * (Math.Cos(v) * Math.Cos(u)) + m_plane.YAxis * (Math.Cos(v) * Math.Sin(u)) + m_plane.ZAxis * Math.Sin(v)
    End Function
    Public Overrides Function ClosestPoint(testPoint As Point3d, ByRef u As Double, ByRef v As Double) As Boolean
      Dim d As Vector3d = testPoint - m_plane.Origin
      Dim x As Double = d * m_plane.XAxis, y As Double = d * m_plane.YAxis, z As Double = d * m_plane.ZAxis
      u = Math.Atan2(y, x)
      If u < 0 Then u += 2 * Math.PI
      v = Math.Atan2(z, Math.Sqrt(x * x + y * y))
      Return True
    End Function
    Public Overrides Function GetBoundingBox(accurate As Boolean) As BoundingBox
      Dim r As New Vector3d(m_radius, m_radius, m_radius)
      Return New BoundingBox(m_plane.Origin - r, m_plane.Origin + r)
    End Function
    ''' <summary>
    ''' The result stays a sphere, with the radius taken from where the X-axis point lands, so a
    ''' non-uniform scale gives a sphere here, whereas RhinoCommon's NurbsSurface transforms its
    ''' control points and becomes an ellipsoid.
    ''' </summary>
    Public Overrides Function Transform(xform As Transform) As Boolean
      Dim p As Point3d = xform * (m_plane.Origin + m_plane.XAxis * m_radius)
      m_plane.Transform(xform)
      m_radius = m_plane.Origin.DistanceTo(p)
      Return True
    End Function
    Public Overrides Function Duplicate() As GeometryBase
      Return CType(MemberwiseClone(), NurbsSurface)
    End Function
  End Class

  Public Structure Sphere
    Public Property EquatorialPlane As Plane
    Public Property Radius As Double
    Public Sub New(center As Point3d, radius As Double)
      Dim pl As Plane = Rhino.Geometry.Plane.WorldXY
      pl.Origin = center
      EquatorialPlane = pl : Me.Radius = radius
    End Sub
    Public ReadOnly Property Center As Point3d
      Get
        Return EquatorialPlane.Origin
      End Get
    End Property
    Public ReadOnly Property IsValid As Boolean
      Get
        Return EquatorialPlane.IsValid AndAlso Radius > 0 AndAlso RhinoMath.IsValidDouble(Radius)
      End Get
    End Property
    Public Function ToNurbsSurface() As NurbsSurface
      Return New NurbsSurface(Me)
    End Function
    Public Function ToBrep() As Brep
      Return Brep.CreateFromSurface(ToNurbsSurface())
    End Function
  End Structure

  Public Structure Box
    Public Property Plane As Plane
    Public Property X As Interval
    Public Property Y As Interval
    Public Property Z As Interval
    Public Sub New(basePlane As Plane, xSize As Interval, ySize As Interval, zSize As Interval)
      Plane = basePlane : X = xSize : Y = ySize : Z = zSize
    End Sub
    Public Sub New(bbox As BoundingBox)
      Me.New(Rhino.Geometry.Plane.WorldXY, New Interval(bbox.Min.X, bbox.Max.X), New Interval(bbox.Min.Y, bbox.Max.Y), New Interval(bbox.Min.Z, bbox.Max.Z))
    End Sub
    Public Shared ReadOnly Property Unset As Box
      Get
        Return New Box(Rhino.Geometry.Plane.Unset, Interval.Unset, Interval.Unset, Interval.Unset)
      End Get
    End Property
    ''' <summary>
    ''' Each interval only has to hold valid numbers, so a box whose X, Y or Z interval runs
    ''' backwards still counts as valid here, whereas RhinoCommon's Box.IsValid requires every
    ''' interval to be increasing.
    ''' </summary>
    Public ReadOnly Property IsValid As Boolean
      Get
        Return Plane.IsValid AndAlso X.IsValid AndAlso Y.IsValid AndAlso Z.IsValid
      End Get
    End Property
    Public ReadOnly Property Center As Point3d
      Get
        Return PointAt(0.5, 0.5, 0.5)
      End Get
    End Property
    ''' <summary>The point at normalized parameters (0..1 along each side).</summary>
    Public Function PointAt(x As Double, y As Double, z As Double) As Point3d
      Return Plane.PointAt(Me.X.ParameterAt(x), Me.Y.ParameterAt(y), Me.Z.ParameterAt(z))
    End Function
    Public Function GetCorners() As Point3d()
      Return {PointAt(0, 0, 0), PointAt(1, 0, 0), PointAt(1, 1, 0), PointAt(0, 1, 0), PointAt(0, 0, 1), PointAt(1, 0, 1), PointAt(1, 1, 1), PointAt(0, 1, 1)}
    End Function
    Public ReadOnly Property BoundingBox As BoundingBox
      Get
        Return New BoundingBox(GetCorners())
      End Get
    End Property
    Public Function ToBrep() As Brep
      Return Brep.CreateFromBox(Me)
    End Function
  End Structure

  Public Structure Rectangle3d
    Public Property Plane As Plane
    Public Property X As Interval
    Public Property Y As Interval
    Public Sub New(plane As Plane, width As Double, height As Double)
      Me.New(plane, New Interval(0, width), New Interval(0, height))
    End Sub
    Public Sub New(plane As Plane, width As Interval, height As Interval)
      Me.Plane = plane : X = width : Y = height
    End Sub
    Public Shared ReadOnly Property Unset As Rectangle3d
      Get
        Return New Rectangle3d(Rhino.Geometry.Plane.Unset, Interval.Unset, Interval.Unset)
      End Get
    End Property
    Public ReadOnly Property IsValid As Boolean
      Get
        Return Plane.IsValid AndAlso X.IsValid AndAlso Y.IsValid
      End Get
    End Property
    Public ReadOnly Property Width As Double
      Get
        Return Math.Abs(X.Length)
      End Get
    End Property
    Public ReadOnly Property Height As Double
      Get
        Return Math.Abs(Y.Length)
      End Get
    End Property
    ''' <summary>The point at normalized parameters (0..1 along each side).</summary>
    Public Function PointAt(x As Double, y As Double) As Point3d
      Return Plane.PointAt(Me.X.ParameterAt(x), Me.Y.ParameterAt(y))
    End Function
    Public Function Corner(index As Integer) As Point3d
      Select Case index
        Case 0 : Return PointAt(0, 0)
        Case 1 : Return PointAt(1, 0)
        Case 2 : Return PointAt(1, 1)
        Case Else : Return PointAt(0, 1)
      End Select
    End Function
    Public ReadOnly Property BoundingBox As BoundingBox
      Get
        Return New BoundingBox({Corner(0), Corner(1), Corner(2), Corner(3)})
      End Get
    End Property
    Public Function ToPolyline() As Polyline
      Return New Polyline({Corner(0), Corner(1), Corner(2), Corner(3), Corner(0)})
    End Function
    ''' <summary>
    ''' This returns a PolylineCurve typed as Curve, whereas RhinoCommon's Rectangle3d.ToNurbsCurve
    ''' returns a NurbsCurve.
    ''' </summary>
    Public Function ToNurbsCurve() As Curve
      Return New PolylineCurve(ToPolyline())
    End Function
  End Structure

  ''' <summary>One face of a brep: an untrimmed surface.</summary>
  Public Class BrepFace
    Inherits Surface
    Private ReadOnly m_surface As Surface
    Friend Sub New(surface As Surface)
      m_surface = surface
    End Sub
    Public ReadOnly Property UnderlyingSurface As Surface
      Get
        Return m_surface
      End Get
    End Property
    Public ReadOnly Property IsSurface As Boolean
      Get
        Return True
      End Get
    End Property
    Public Overrides Function Domain(direction As Integer) As Interval
      Return m_surface.Domain(direction)
    End Function
    Public Overrides Function PointAt(u As Double, v As Double) As Point3d
      Return m_surface.PointAt(u, v)
    End Function
    Public Overrides Function NormalAt(u As Double, v As Double) As Vector3d
      Return m_surface.NormalAt(u, v)
    End Function
    Public Overrides Function FrameAt(u As Double, v As Double, ByRef frame As Plane) As Boolean
      Return m_surface.FrameAt(u, v, frame)
    End Function
    Public Overrides Function ClosestPoint(testPoint As Point3d, ByRef u As Double, ByRef v As Double) As Boolean
      Return m_surface.ClosestPoint(testPoint, u, v)
    End Function
    ''' <summary>Interior inside the domain, Boundary on its edge (within RhinoMath.ZeroTolerance), Exterior outside.</summary>
    Public Function IsPointOnFace(u As Double, v As Double) As PointFaceRelation
      ' The test is against the untrimmed parameter domain with the fixed tolerance
      ' RhinoMath.ZeroTolerance, whereas RhinoCommon's BrepFace.IsPointOnFace tests the point
      ' against the face's trim boundaries.
      Dim a As Interval = Domain(0), b As Interval = Domain(1), tol As Double = RhinoMath.ZeroTolerance
      If u < a.Min - tol OrElse u > a.Max + tol OrElse v < b.Min - tol OrElse v > b.Max + tol Then Return PointFaceRelation.Exterior
      If u <= a.Min + tol OrElse u >= a.Max - tol OrElse v <= b.Min + tol OrElse v >= b.Max - tol Then Return PointFaceRelation.Boundary
      Return PointFaceRelation.Interior
    End Function
    Public Overrides Function GetBoundingBox(accurate As Boolean) As BoundingBox
      Return m_surface.GetBoundingBox(accurate)
    End Function
    Public Overrides Function Transform(xform As Transform) As Boolean
      Return m_surface.Transform(xform)
    End Function
    Public Overrides Function Duplicate() As GeometryBase
      Return New BrepFace(CType(m_surface.Duplicate(), Surface))
    End Function
  End Class

  Public Class Brep
    Inherits GeometryBase
    Private ReadOnly m_faces As New Collections.BrepFaceList()

    Public ReadOnly Property Faces As Collections.BrepFaceList
      Get
        Return m_faces
      End Get
    End Property
    Public ReadOnly Property IsSurface As Boolean
      Get
        Return m_faces.Count = 1
      End Get
    End Property
    ''' <summary>
    ''' Any brep with at least one face counts as valid here, whereas RhinoCommon's Brep.IsValid
    ''' checks the whole topology and geometry.
    ''' </summary>
    Public Overrides ReadOnly Property IsValid As Boolean
      Get
        Return m_faces.Count > 0
      End Get
    End Property
    ''' <summary>
    ''' The new face keeps a reference to the given surface, and a BrepFace argument is itself put
    ''' into the face list. Later changes to that object therefore show in the brep, whereas
    ''' RhinoCommon builds the brep from a copy of the surface.
    ''' </summary>
    Public Shared Function CreateFromSurface(surface As Surface) As Brep
      Dim b As New Brep()
      b.m_faces.Add(If(TryCast(surface, BrepFace), New BrepFace(surface)))
      Return b
    End Function
    ''' <summary>Six faces with outward normals.</summary>
    Public Shared Function CreateFromBox(box As Box) As Brep
      Dim b As New Brep()
      Dim c As Point3d() = box.GetCorners()
      For Each f As Integer() In {New Integer() {0, 3, 1}, New Integer() {4, 5, 7}, New Integer() {0, 1, 4}, New Integer() {1, 2, 5}, New Integer() {2, 3, 6}, New Integer() {3, 0, 7}}
        Dim x As Vector3d = c(f(2)) - c(f(0)), y As Vector3d = c(f(1)) - c(f(0))
        b.m_faces.Add(New BrepFace(New PlaneSurface(New Plane(c(f(0)), x, y), New Interval(0, x.Length), New Interval(0, y.Length))))
      Next
      Return b
    End Function
    Public Function ClosestPoint(testPoint As Point3d) As Point3d
      Dim best As Point3d = Point3d.Unset
      For Each f As BrepFace In m_faces
        Dim u, v As Double
        If Not f.ClosestPoint(testPoint, u, v) Then Continue For
        Dim p As Point3d = f.PointAt(u, v)
        If Not best.IsValid OrElse p.DistanceTo(testPoint) < best.DistanceTo(testPoint) Then best = p
      Next
      Return best
    End Function
    Public Overrides Function GetBoundingBox(accurate As Boolean) As BoundingBox
      Dim box As BoundingBox = BoundingBox.Empty
      For Each f As BrepFace In m_faces
        box.Union(f.GetBoundingBox(accurate))
      Next
      Return box
    End Function
    Public Overrides Function Transform(xform As Transform) As Boolean
      For Each f As BrepFace In m_faces
        f.Transform(xform)
      Next
      Return True
    End Function
    Public Overrides Function Duplicate() As GeometryBase
      Dim b As New Brep()
      For Each f As BrepFace In m_faces
        b.m_faces.Add(CType(f.Duplicate(), BrepFace))
      Next
      Return b
    End Function
    Public Function DuplicateBrep() As Brep
      Return CType(Duplicate(), Brep)
    End Function
  End Class
End Namespace

Namespace Rhino.Geometry.Collections
  Public Class BrepFaceList
    Inherits List(Of BrepFace)
  End Class
End Namespace
