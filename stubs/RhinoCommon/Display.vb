' Stand-in for Rhino.Display (DisplayPipeline, DisplayBitmap, DisplayBitmapDrawList, RhinoViewport, ViewTable),
' Rhino.DocObjects (ObjectAttributes, Tables.ObjectTable) and Rhino.RhinoApp of RhinoCommon, written from the
' calls in src/. The viewport is not rebuilt: the pipeline records each draw call it is handed, as text.
Imports System.Globalization
Imports Rhino.Geometry

Namespace Rhino.Display
  Public Class DisplayBitmap
    Public Sub New(bitmap As Bitmap)
      Me.Bitmap = bitmap
    End Sub
    Public ReadOnly Property Bitmap As Bitmap
  End Class

  Public Class DisplayBitmapDrawList
    ''' <summary>
    ''' Only stored here, since no depth-sorted sprite lists are kept. In RhinoCommon this caps how
    ''' many of those sort lists are cached.
    ''' </summary>
    Public Property MaximumCachedSortLists As Integer
    Public ReadOnly Property Points As New List(Of Point3d)
    Public ReadOnly Property Colors As New List(Of Color)
    Public Sub SetPoints(points As IEnumerable(Of Point3d), colors As IEnumerable(Of Color))
      Me.Points.Clear() : Me.Points.AddRange(points)
      Me.Colors.Clear() : Me.Colors.AddRange(colors)
    End Sub
  End Class

  ''' <summary>A view from above: the near frustum plane is parallel to world XY.</summary>
  Public Class RhinoViewport
    ''' <summary>
    ''' Always the world XY plane raised to z = 1000 in this stub, whatever the view; in RhinoCommon
    ''' the near plane follows the viewport's camera.
    ''' </summary>
    Public Function GetFrustumNearPlane(ByRef plane As Plane) As Boolean
      plane = Plane.WorldXY
      plane.Origin = New Point3d(0, 0, 1000)
      Return True
    End Function
  End Class

  Public Class ViewTable
    Private m_redraws As Integer
    ''' <summary>How many redraws were asked for.</summary>
    Public ReadOnly Property RedrawCount As Integer
      Get
        Return Threading.Volatile.Read(m_redraws)
      End Get
    End Property
    ''' <summary>
    ''' Only counts the request here, whereas RhinoCommon redraws the document's views.
    ''' </summary>
    Public Sub Redraw()
      Threading.Interlocked.Increment(m_redraws)
    End Sub
  End Class

  ''' <summary>Records every draw call as a line of text.</summary>
  Public Class DisplayPipeline
    Public Sub New(supportsShading As Boolean)
      Me.SupportsShading = supportsShading
    End Sub
    Public ReadOnly Property SupportsShading As Boolean
    Public ReadOnly Property Calls As New List(Of String)

    Private Shared Function N(x As Double) As String
      Return (Math.Round(x, 10) + 0.0).ToString("R", CultureInfo.InvariantCulture)
    End Function
    Private Shared Function P(pt As Point3d) As String
      Return N(pt.X) & "," & N(pt.Y) & "," & N(pt.Z)
    End Function
    Private Shared Function C(color As Color) As String
      Return If(color.A = 255, String.Format("{0},{1},{2}", color.R, color.G, color.B), String.Format("{0},{1},{2},{3}", color.R, color.G, color.B, color.A))
    End Function
    Private Shared Function L(line As Line) As String
      Return P(line.From) & " -> " & P(line.To)
    End Function

    Public Sub DrawArrow(line As Line, color As Color)
      Calls.Add(String.Format("DrawArrow({0}, colour {1})", L(line), C(color)))
    End Sub
    Public Sub DrawArrow(line As Line, color As Color, screenSize As Double, relativeSize As Double)
      Calls.Add(String.Format("DrawArrow({0}, colour {1}, screen size {2}, relative size {3})", L(line), C(color), N(screenSize), N(relativeSize)))
    End Sub
    Public Sub DrawLineArrow(line As Line, color As Color, thickness As Integer, size As Double)
      Calls.Add(String.Format("DrawLineArrow({0}, colour {1}, thickness {2}, size {3})", L(line), C(color), thickness, N(size)))
    End Sub
    Public Sub DrawSprites(bitmap As DisplayBitmap, items As DisplayBitmapDrawList, size As Single, sizesInWorldSpace As Boolean)
      Calls.Add(String.Format("DrawSprites({0}x{1} sprite, points [{2}], colours [{3}], size {4}, {5})", bitmap.Bitmap.Width, bitmap.Bitmap.Height,
                              String.Join("; ", items.Points.Select(Function(x) P(x))), String.Join("; ", items.Colors.Select(Function(x) C(x))),
                              N(size), If(sizesInWorldSpace, "world units", "pixels")))
    End Sub
    Public Sub DrawCircle(circle As Circle, color As Color, thickness As Integer)
      Calls.Add(String.Format("DrawCircle(centre {0}, normal {1}, radius {2}, colour {3}, thickness {4})", P(circle.Center), P(New Point3d(circle.Normal)), N(circle.Radius), C(color), thickness))
    End Sub
    Public Sub DrawMeshFalseColors(mesh As Mesh)
      Calls.Add(String.Format("DrawMeshFalseColors(mesh of {0} vertices, {1} faces, colours [{2}])", mesh.Vertices.Count, mesh.Faces.Count,
                              String.Join("; ", mesh.VertexColors.Distinct().Select(Function(x) C(x)))))
    End Sub
  End Class
End Namespace

Namespace Rhino.DocObjects
  Public Class ObjectAttributes
  End Class
End Namespace

Namespace Rhino.DocObjects.Tables
  ''' <summary>The objects of a document, by id.</summary>
  Public Class ObjectTable
    Private ReadOnly m_objects As New Dictionary(Of Guid, GeometryBase)
    Public ReadOnly Property Count As Integer
      Get
        Return m_objects.Count
      End Get
    End Property
    ''' <summary>Adds a copy of the mesh; an invalid mesh is not added and gives Guid.Empty.</summary>
    Public Function AddMesh(mesh As Mesh, attributes As ObjectAttributes) As Guid
      If mesh Is Nothing OrElse Not mesh.IsValid Then Return Guid.Empty
      Dim id As Guid = Guid.NewGuid()
      m_objects.Add(id, mesh.Duplicate())
      Return id
    End Function
    Public Function FindGeometry(id As Guid) As GeometryBase
      Dim g As GeometryBase = Nothing
      m_objects.TryGetValue(id, g)
      Return g
    End Function
  End Class
End Namespace

Namespace Rhino
  Public Class RhinoApp
    ''' <summary>There is no separate interface thread here: the call runs at once.</summary>
    Public Shared Sub InvokeOnUiThread(method As [Delegate], ParamArray args As Object())
      method.DynamicInvoke(args)
    End Sub
  End Class
End Namespace
