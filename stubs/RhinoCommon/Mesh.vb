' Stand-in for Rhino.Geometry.Mesh, MeshFace and Rhino.Geometry.Collections.MeshVertexList, MeshFaceList and
' MeshVertexColorList of RhinoCommon, written from the calls in src/: meshes of triangles and quads.
Imports Rhino.Geometry.Collections

Namespace Rhino.Geometry
  Public Structure MeshFace
    Public Property A As Integer
    Public Property B As Integer
    Public Property C As Integer
    Public Property D As Integer
    Public Sub New(a As Integer, b As Integer, c As Integer)
      Me.New(a, b, c, c)
    End Sub
    Public Sub New(a As Integer, b As Integer, c As Integer, d As Integer)
      Me.A = a : Me.B = b : Me.C = c : Me.D = d
    End Sub
    Public ReadOnly Property IsQuad As Boolean
      Get
        Return C <> D
      End Get
    End Property
  End Structure

  Public Class Mesh
    Inherits GeometryBase
    Implements IDisposable

    Public ReadOnly Property Vertices As New MeshVertexList()
    Public ReadOnly Property Faces As New MeshFaceList()
    Public ReadOnly Property VertexColors As New MeshVertexColorList(Me)

    Public Overrides ReadOnly Property IsValid As Boolean
      Get
        ' Only checks that there is at least one vertex and one face, whereas RhinoCommon's
        ' Mesh.IsValid also rejects meshes whose faces name out-of-range vertex indices or are
        ' otherwise malformed.
        Return Vertices.Count > 0 AndAlso Faces.Count > 0
      End Get
    End Property

    ''' <summary>A UV sphere: xCount around, yCount from pole to pole, triangles at the poles.</summary>
    Public Shared Function CreateFromSphere(sphere As Sphere, xCount As Integer, yCount As Integer) As Mesh
      Dim m As New Mesh()
      Dim srf As NurbsSurface = sphere.ToNurbsSurface()
      xCount = Math.Max(3, xCount) : yCount = Math.Max(2, yCount)
      m.Vertices.Add(srf.PointAt(0, -Math.PI / 2))
      For j As Integer = 1 To yCount - 1
        For i As Integer = 0 To xCount - 1
          m.Vertices.Add(srf.PointAt(2 * Math.PI * i / xCount, -Math.PI / 2 + Math.PI * j / yCount))
        Next
      Next
      Dim top As Integer = m.Vertices.Add(srf.PointAt(0, Math.PI / 2))
      For i As Integer = 0 To xCount - 1
        Dim i1 As Integer = (i + 1) Mod xCount
        m.Faces.AddFace(0, 1 + i1, 1 + i)
        For j As Integer = 1 To yCount - 2
          Dim r0 As Integer = 1 + (j - 1) * xCount, r1 As Integer = 1 + j * xCount
          m.Faces.AddFace(r0 + i, r0 + i1, r1 + i1, r1 + i)
        Next
        Dim last As Integer = 1 + (yCount - 2) * xCount
        m.Faces.AddFace(last + i, last + i1, top)
      Next
      Return m
    End Function
    Public Sub Append(other As Mesh)
      Dim offset As Integer = Vertices.Count
      Vertices.AddRange(other.Vertices)
      For Each f As MeshFace In other.Faces
        Faces.Add(New MeshFace(f.A + offset, f.B + offset, f.C + offset, f.D + offset))
      Next
      If other.VertexColors.Count = other.Vertices.Count AndAlso VertexColors.Count = offset Then VertexColors.AddRange(other.VertexColors)
    End Sub

    Private Shared Function ClosestOnTriangle(p As Point3d, a As Point3d, b As Point3d, c As Point3d) As Point3d
      Dim ab As Vector3d = b - a, ac As Vector3d = c - a, ap As Vector3d = p - a
      Dim d1 As Double = ab * ap, d2 As Double = ac * ap
      If d1 <= 0 AndAlso d2 <= 0 Then Return a
      Dim bp As Vector3d = p - b
      Dim d3 As Double = ab * bp, d4 As Double = ac * bp
      If d3 >= 0 AndAlso d4 <= d3 Then Return b
      Dim vc As Double = d1 * d4 - d3 * d2
      If vc <= 0 AndAlso d1 >= 0 AndAlso d3 <= 0 Then Return a + ab * (d1 / (d1 - d3))
      Dim cp As Vector3d = p - c
      Dim d5 As Double = ab * cp, d6 As Double = ac * cp
      If d6 >= 0 AndAlso d5 <= d6 Then Return c
      Dim vb As Double = d5 * d2 - d1 * d6
      If vb <= 0 AndAlso d2 >= 0 AndAlso d6 <= 0 Then Return a + ac * (d2 / (d2 - d6))
      Dim va As Double = d3 * d6 - d5 * d4
      If va <= 0 AndAlso (d4 - d3) >= 0 AndAlso (d5 - d6) >= 0 Then Return b + (c - b) * ((d4 - d3) / ((d4 - d3) + (d5 - d6)))
      Dim denom As Double = 1 / (va + vb + vc)
      Return a + ab * (vb * denom) + ac * (vc * denom)
    End Function
    ''' <summary>The closest point on any face (quads as two triangles).</summary>
    Public Function ClosestPoint(testPoint As Point3d) As Point3d
      Dim best As Point3d = Point3d.Unset
      For Each f As MeshFace In Faces
        For Each tri As Integer() In If(f.IsQuad, {New Integer() {f.A, f.B, f.C}, New Integer() {f.A, f.C, f.D}}, {New Integer() {f.A, f.B, f.C}})
          Dim p As Point3d = ClosestOnTriangle(testPoint, Vertices(tri(0)), Vertices(tri(1)), Vertices(tri(2)))
          If Not best.IsValid OrElse p.DistanceTo(testPoint) < best.DistanceTo(testPoint) Then best = p
        Next
      Next
      Return best
    End Function
    Public Overrides Function GetBoundingBox(accurate As Boolean) As BoundingBox
      Return New BoundingBox(Vertices.Select(Function(v) New Point3d(v)))
    End Function
    Public Overrides Function Transform(xform As Transform) As Boolean
      For i As Integer = 0 To Vertices.Count - 1
        Vertices(i) = CType(xform * New Point3d(Vertices(i)), Point3f)
      Next
      Return True
    End Function
    Public Overrides Function Duplicate() As GeometryBase
      Dim m As New Mesh()
      m.Append(Me)
      Return m
    End Function
    ''' <summary>
    ''' Empty body, so nothing is released, whereas RhinoCommon's Mesh.Dispose frees the unmanaged
    ''' mesh behind the object.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub
  End Class
End Namespace

Namespace Rhino.Geometry.Collections
  Public Class MeshVertexList
    Inherits List(Of Point3f)
    Public Overloads Function Add(x As Double, y As Double, z As Double) As Integer
      MyBase.Add(New Point3f(CSng(x), CSng(y), CSng(z)))
      Return Count - 1
    End Function
    Public Overloads Function Add(vertex As Point3d) As Integer
      Return Add(vertex.X, vertex.Y, vertex.Z)
    End Function
  End Class

  Public Class MeshFaceList
    Inherits List(Of MeshFace)
    Public Function AddFace(a As Integer, b As Integer, c As Integer) As Integer
      Add(New MeshFace(a, b, c))
      Return Count - 1
    End Function
    Public Function AddFace(a As Integer, b As Integer, c As Integer, d As Integer) As Integer
      Add(New MeshFace(a, b, c, d))
      Return Count - 1
    End Function
  End Class

  Public Class MeshVertexColorList
    Inherits List(Of Color)
    Private ReadOnly m_mesh As Mesh
    Friend Sub New(mesh As Mesh)
      m_mesh = mesh
    End Sub
    ''' <summary>Gives every vertex the same colour.</summary>
    Public Function CreateMonotoneMesh(baseColor As Color) As Boolean
      Clear()
      AddRange(Enumerable.Repeat(baseColor, m_mesh.Vertices.Count))
      Return True
    End Function
  End Class
End Namespace
