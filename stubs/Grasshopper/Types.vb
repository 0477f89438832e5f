' Stand-in for Grasshopper.Kernel.Types (IGH_Goo, GH_Goo(Of T) and the goo of each data kind) and
' Grasshopper.Kernel.GH_Convert of the Grasshopper SDK, written from the calls in src/.
' Text forms are read by CastFrom, as the host does for text typed into a parameter.
Imports System.Globalization
Imports Rhino.Geometry

Namespace Grasshopper.Kernel.Types
  Public Interface IGH_Goo
    ReadOnly Property IsValid As Boolean
    ReadOnly Property TypeName As String
    ReadOnly Property TypeDescription As String
    Function Duplicate() As IGH_Goo
    Function CastFrom(source As Object) As Boolean
    Function CastTo(Of Q)(ByRef target As Q) As Boolean
    Function ScriptVariable() As Object
    Function Write(writer As GH_IWriter) As Boolean
    Function Read(reader As GH_IReader) As Boolean
  End Interface

  Public MustInherit Class GH_Goo(Of T)
    Implements IGH_Goo

    Protected m_value As T

    Public Sub New()
    End Sub
    Public Sub New(internal_data As T)
      m_value = internal_data
    End Sub

    Public Overridable Property Value As T
      Get
        Return m_value
      End Get
      Set(value As T)
        m_value = value
      End Set
    End Property
    Public MustOverride ReadOnly Property IsValid As Boolean Implements IGH_Goo.IsValid
    Public MustOverride ReadOnly Property TypeName As String Implements IGH_Goo.TypeName
    Public MustOverride ReadOnly Property TypeDescription As String Implements IGH_Goo.TypeDescription
    Public MustOverride Function Duplicate() As IGH_Goo Implements IGH_Goo.Duplicate

    ''' <summary>Takes a T, the goo of a T, or anything GH_Convert can turn into a T (text included).</summary>
    Public Overridable Function CastFrom(source As Object) As Boolean Implements IGH_Goo.CastFrom
      Dim result As Object = Nothing
      If Not GH_Convert.TryConvert(source, GetType(T), result) Then Return False
      Value = CType(result, T)
      Return True
    End Function
    Public Overridable Function CastTo(Of Q)(ByRef target As Q) As Boolean Implements IGH_Goo.CastTo
      Dim result As Object = Nothing
      If Not GH_Convert.TryConvert(Value, GetType(Q), result) Then Return False
      target = CType(result, Q)
      Return True
    End Function
    Public Overridable Function ScriptVariable() As Object Implements IGH_Goo.ScriptVariable
      Return Value
    End Function
    Public Overridable Function Write(writer As GH_IWriter) As Boolean Implements IGH_Goo.Write
      writer.SetString("Value", ToString())
      Return True
    End Function
    Public Overridable Function Read(reader As GH_IReader) As Boolean Implements IGH_Goo.Read
      Return CastFrom(reader.GetString("Value"))
    End Function
    Public Overrides Function ToString() As String
      Return GH_Convert.ToText(Value)
    End Function
  End Class

  ''' <summary>A goo for a value type or an immutable value: valid when the value is.</summary>
  Public MustInherit Class GH_SimpleGoo(Of T)
    Inherits GH_Goo(Of T)
    Public Sub New()
    End Sub
    Public Sub New(value As T)
      MyBase.New(value)
    End Sub
    Public Overrides ReadOnly Property IsValid As Boolean
      Get
        Return GH_Convert.IsValidValue(Value)
      End Get
    End Property
    Public Overrides ReadOnly Property TypeName As String
      Get
        Return GetType(T).Name
      End Get
    End Property
    Public Overrides ReadOnly Property TypeDescription As String
      Get
        Return "A " & TypeName
      End Get
    End Property
    Public Overrides Function Duplicate() As IGH_Goo
      Return CType(MemberwiseClone(), IGH_Goo)
    End Function
  End Class

  Public Class GH_Number
    Inherits GH_SimpleGoo(Of Double)
    Public Sub New()
    End Sub
    Public Sub New(value As Double)
      MyBase.New(value)
    End Sub
  End Class
  Public Class GH_Integer
    Inherits GH_SimpleGoo(Of Integer)
    Public Sub New()
    End Sub
    Public Sub New(value As Integer)
      MyBase.New(value)
    End Sub
  End Class
  Public Class GH_Boolean
    Inherits GH_SimpleGoo(Of Boolean)
    Public Sub New()
    End Sub
    Public Sub New(value As Boolean)
      MyBase.New(value)
    End Sub
  End Class
  Public Class GH_Colour
    Inherits GH_SimpleGoo(Of Color)
    Public Sub New()
    End Sub
    Public Sub New(value As Color)
      MyBase.New(value)
    End Sub
  End Class
  Public Class GH_Time
    Inherits GH_SimpleGoo(Of DateTime)
    Public Sub New()
    End Sub
    Public Sub New(value As DateTime)
      MyBase.New(value)
    End Sub
  End Class
  Public Class GH_Vector
    Inherits GH_SimpleGoo(Of Vector3d)
    Public Sub New()
    End Sub
    Public Sub New(value As Vector3d)
      MyBase.New(value)
    End Sub
  End Class
  ''' <summary>
  ''' IGH_GeometricGoo adds no members in this stub, so this goo cannot be transformed, morphed or
  ''' asked for a bounding box, all of which Grasshopper's geometric goo declares.
  ''' </summary>
  Public Class GH_Point
    Inherits GH_SimpleGoo(Of Point3d)
    Implements IGH_GeometricGoo
    Public Sub New()
    End Sub
    Public Sub New(value As Point3d)
      MyBase.New(value)
    End Sub
  End Class
  Public Class GH_Plane
    Inherits GH_SimpleGoo(Of Plane)
    Implements IGH_GeometricGoo
    Public Sub New()
    End Sub
    Public Sub New(value As Plane)
      MyBase.New(value)
    End Sub
  End Class
  Public Class GH_Line
    Inherits GH_SimpleGoo(Of Line)
    Implements IGH_GeometricGoo
    Public Sub New()
    End Sub
    Public Sub New(value As Line)
      MyBase.New(value)
    End Sub
  End Class

  Public Class GH_Curve
    Inherits GH_SimpleGoo(Of Curve)
    Implements IGH_GeometricGoo
    Public Sub New()
    End Sub
    Public Sub New(value As Curve)
      MyBase.New(value)
    End Sub
    Public Overrides Function Duplicate() As IGH_Goo
      Return New GH_Curve(Value?.DuplicateCurve())
    End Function
  End Class

  ''' <summary>A surface: a brep of one face.</summary>
  <Runtime.InteropServices.Guid("3C2F4F4A-0B0E-4B7A-9E47-6C1D2A1B5A01")>
  Public Class GH_Surface
    Inherits GH_SimpleGoo(Of Brep)
    Implements IGH_GeometricGoo
    Public Sub New()
    End Sub
    Public Sub New(value As Brep)
      MyBase.New(value)
    End Sub
    Public Sub New(value As Surface)
      MyBase.New(Brep.CreateFromSurface(value))
    End Sub
    Public ReadOnly Property Face As BrepFace
      Get
        Return Value.Faces(0)
      End Get
    End Property
    Public Function IsPointOnFace(u As Double, v As Double) As Boolean
      Return Face.IsPointOnFace(u, v) <> PointFaceRelation.Exterior
    End Function
    Public Overrides Function CastFrom(source As Object) As Boolean
      If TypeOf source Is IGH_Goo Then source = CType(source, IGH_Goo).ScriptVariable()
      Dim b As Brep = Nothing
      If GH_Convert.ToBrep(source, b, GH_Conversion.Both) AndAlso b.IsSurface Then Value = b : Return True
      Return False
    End Function
    Public Overrides Function Duplicate() As IGH_Goo
      Return New GH_Surface(Value?.DuplicateBrep())
    End Function
  End Class
  <Runtime.InteropServices.Guid("3C2F4F4A-0B0E-4B7A-9E47-6C1D2A1B5A02")>
  Public Class GH_Brep
    Inherits GH_SimpleGoo(Of Brep)
    Implements IGH_GeometricGoo
    Public Sub New()
    End Sub
    Public Sub New(value As Brep)
      MyBase.New(value)
    End Sub
    Public Overrides Function Duplicate() As IGH_Goo
      Return New GH_Brep(Value?.DuplicateBrep())
    End Function
  End Class
  <Runtime.InteropServices.Guid("3C2F4F4A-0B0E-4B7A-9E47-6C1D2A1B5A03")>
  Public Class GH_Mesh
    Inherits GH_SimpleGoo(Of Mesh)
    Implements IGH_GeometricGoo
    Public Sub New()
    End Sub
    Public Sub New(value As Mesh)
      MyBase.New(value)
    End Sub
    Public Overrides Function Duplicate() As IGH_Goo
      Return New GH_Mesh(CType(Value?.Duplicate(), Mesh))
    End Function
  End Class
  <Runtime.InteropServices.Guid("3C2F4F4A-0B0E-4B7A-9E47-6C1D2A1B5A04")>
  Public Class GH_Box
    Inherits GH_SimpleGoo(Of Box)
    Implements IGH_GeometricGoo
    Public Sub New()
    End Sub
    Public Sub New(value As Box)
      MyBase.New(value)
    End Sub
  End Class
  Public Class GH_Rectangle
    Inherits GH_SimpleGoo(Of Rectangle3d)
    Implements IGH_GeometricGoo
    Public Sub New()
    End Sub
    Public Sub New(value As Rectangle3d)
      MyBase.New(value)
    End Sub
  End Class

  ''' <summary>A place on Earth, in degrees; its text is "latitude,longitude".</summary>
  Public Class GH_LonLatCoordinate
    Inherits GH_SimpleGoo(Of Point3d)
    Public Sub New()
    End Sub
    Public Sub New(latitude As Double, longitude As Double)
      MyBase.New(New Point3d(longitude, latitude, 0))
    End Sub
    Public ReadOnly Property Latitude As Double
      Get
        Return Value.Y
      End Get
    End Property
    Public ReadOnly Property Longitude As Double
      Get
        Return Value.X
      End Get
    End Property
    Public Overrides Function CastFrom(source As Object) As Boolean
      If TypeOf source Is GH_LonLatCoordinate Then Value = CType(source, GH_LonLatCoordinate).Value : Return True
      If Not TypeOf source Is String Then Return False
      Dim n As Double() = CStr(source).Split(","c).Select(Function(x) Double.Parse(x.Trim(), CultureInfo.InvariantCulture)).ToArray()
      If n.Length <> 2 Then Return False
      Value = New Point3d(n(1), n(0), 0)
      Return True
    End Function
    Public Overrides Function ToString() As String
      Return GH_Convert.Num(Latitude) & "," & GH_Convert.Num(Longitude)
    End Function
  End Class

  ''' <summary>Goo that holds geometry.</summary>
  Public Interface IGH_GeometricGoo
    Inherits IGH_Goo
  End Interface
End Namespace

Namespace Grasshopper.Kernel
  ''' <summary>The type ids of the host's geometry goo.</summary>
  Public NotInheritable Class GH_TypeLib
    Public Shared ReadOnly id_gh_surface As Guid = GetType(GH_Surface).GUID
    Public Shared ReadOnly id_gh_brep As Guid = GetType(GH_Brep).GUID
    Public Shared ReadOnly id_gh_mesh As Guid = GetType(GH_Mesh).GUID
    Public Shared ReadOnly id_gh_box As Guid = GetType(GH_Box).GUID
  End Class

  Public Enum GH_Conversion
    Primary
    Secondary
    Both
  End Enum

  ''' <summary>Conversions between data kinds and from text, as the host's parameters make them.</summary>
  Public Class GH_Convert
    Private Shared ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture

    Public Shared Function IsValidValue(value As Object) As Boolean
      If value Is Nothing Then Return False
      Dim p As Reflection.PropertyInfo = value.GetType().GetProperty("IsValid")
      If p IsNot Nothing AndAlso p.PropertyType Is GetType(Boolean) Then Return CBool(p.GetValue(value, Nothing))
      If TypeOf value Is Double Then Return Rhino.RhinoMath.IsValidDouble(CDbl(value))
      Return True
    End Function

    ''' <summary>A number for display: invariant, rounded to 10 decimals, no negative zero.</summary>
    Public Shared Function Num(x As Double) As String
      If Not Rhino.RhinoMath.IsValidDouble(x) Then Return If(Double.IsNaN(x), "NaN", If(Double.IsInfinity(x), x.ToString(Inv), "Unset"))
      Return (Math.Round(x, 10) + 0.0).ToString("R", Inv)
    End Function

    ''' <summary>The text form of a value, which TryConvert reads back.</summary>
    Public Shared Function ToText(value As Object) As String
      If value Is Nothing Then Return "<null>"
      If TypeOf value Is IGH_Goo Then Return value.ToString()
      If TypeOf value Is Double Then Return Num(CDbl(value))
      If TypeOf value Is Point3d Then
        Dim p As Point3d = CType(value, Point3d)
        Return Num(p.X) & "," & Num(p.Y) & "," & Num(p.Z)
      End If
      If TypeOf value Is Vector3d Then Return ToText(New Point3d(CType(value, Vector3d)))
      If TypeOf value Is Plane Then
        Dim pl As Plane = CType(value, Plane)
        Return ToText(pl.Origin) & ";" & ToText(pl.XAxis) & ";" & ToText(pl.YAxis)
      End If
      If TypeOf value Is Line Then
        Dim ln As Line = CType(value, Line)
        Return ToText(ln.From) & ";" & ToText(ln.To)
      End If
      If TypeOf value Is Interval Then
        Dim iv As Interval = CType(value, Interval)
        Return Num(iv.T0) & " To " & Num(iv.T1)
      End If
      If TypeOf value Is Color Then
        Dim c As Color = CType(value, Color)
        Return If(c.A = 255, String.Format("{0},{1},{2}", c.R, c.G, c.B), String.Format("{0},{1},{2},{3}", c.R, c.G, c.B, c.A))
      End If
      If TypeOf value Is Curve Then
        Dim crv As Curve = CType(value, Curve)
        Dim pl As Polyline = Nothing
        If crv.TryGetPolyline(pl) Then Return value.GetType().Name & "(" & String.Join("; ", pl.Select(Function(p) ToText(p))) & ")"
        Dim t As Interval = crv.Domain
        If crv.IsClosed AndAlso crv.SpanCount = 1 Then Return "circle:" & ToText(crv.PointAt(t.T0) + (crv.PointAt(t.Mid) - crv.PointAt(t.T0)) * 0.5) & ";" & Num(crv.PointAt(t.T0).DistanceTo(crv.PointAt(t.Mid)) / 2)
        If crv.SpanCount = 1 Then Return "arc:" & ToText(crv.PointAt(t.T0)) & ";" & ToText(crv.PointAt(t.Mid)) & ";" & ToText(crv.PointAt(t.T1))
      End If
      If TypeOf value Is Box Then
        Dim box As BoundingBox = CType(value, Box).BoundingBox
        Return "box:" & ToText(box.Min) & ";" & ToText(box.Max)
      End If
      If TypeOf value Is Rectangle3d Then
        Dim r As Rectangle3d = CType(value, Rectangle3d)
        Return "Rectangle(" & String.Join("; ", {0, 1, 2, 3}.Select(Function(i) ToText(r.Corner(i)))) & ")"
      End If
      If TypeOf value Is Brep Then
        Dim b As Brep = CType(value, Brep)
        Dim box As BoundingBox = b.GetBoundingBox(True)
        If b.Faces.Count <> 1 Then Return ToText(New Box(box))
        If TypeOf b.Faces(0).UnderlyingSurface Is NurbsSurface Then Return "sphere:" & ToText(box.Center) & ";" & Num(box.Diagonal.X / 2)
        Dim u As Interval = b.Faces(0).Domain(0), v As Interval = b.Faces(0).Domain(1)
        Return "rect:" & ToText(b.Faces(0).PointAt(u.T0, v.T0)) & ";" & ToText(b.Faces(0).PointAt(u.T1, v.T1))
      End If
      If TypeOf value Is Mesh Then
        Dim m As Mesh = CType(value, Mesh)
        Return "mesh:" & String.Join(";", m.Vertices.Select(Function(p) ToText(New Point3d(p)))) & "|" &
          String.Join(";", m.Faces.Select(Function(f) If(f.IsQuad, String.Format("{0},{1},{2},{3}", f.A, f.B, f.C, f.D), String.Format("{0},{1},{2}", f.A, f.B, f.C))))
      End If
      If TypeOf value Is DateTime Then Return CType(value, DateTime).ToString("yyyy-MM-dd HH:mm:ss", Inv)
      Return Convert.ToString(value, Inv)
    End Function

    Private Shared Function Numbers(text As String) As Double()
      Return text.Split(","c).Select(Function(s) Double.Parse(s.Trim(), Inv)).ToArray()
    End Function
    Private Shared Function ParsePoint(text As String) As Point3d
      Dim n As Double() = Numbers(text)
      If n.Length = 2 Then Return New Point3d(n(0), n(1), 0)
      If n.Length <> 3 Then Throw New FormatException()
      Return New Point3d(n(0), n(1), n(2))
    End Function

    ''' <summary>Reads text into a value of the target type; throws FormatException when it can't.</summary>
    Public Shared Function Parse(text As String, target As Type) As Object
      text = text.Trim()
      If target Is GetType(Double) Then
        Select Case text.ToLowerInvariant()
          Case "pi" : Return Math.PI
          Case "-pi" : Return -Math.PI
        End Select
        Return Double.Parse(text, Inv)
      End If
      If target Is GetType(Integer) Then Return CInt(Math.Round(Double.Parse(text, Inv)))
      If target Is GetType(Boolean) Then
        Select Case text.ToLowerInvariant()
          Case "true", "yes", "1" : Return True
          Case "false", "no", "0" : Return False
        End Select
        Throw New FormatException()
      End If
      If target Is GetType(Point3d) Then Return ParsePoint(text)
      If target Is GetType(Vector3d) Then Return New Vector3d(ParsePoint(text))
      If target Is GetType(Plane) Then
        Select Case text.ToUpperInvariant()
          Case "XY" : Return Plane.WorldXY
          Case "YZ" : Return Plane.WorldYZ
          Case "ZX" : Return Plane.WorldZX
        End Select
        Dim parts As String() = text.Split(";"c)
        Dim o As Point3d = ParsePoint(parts(0))
        If parts.Length = 1 Then
          Dim pl As Plane = Plane.WorldXY : pl.Origin = o : Return pl
        End If
        If parts.Length = 2 Then Return New Plane(o, New Vector3d(ParsePoint(parts(1))))
        Return New Plane(o, New Vector3d(ParsePoint(parts(1))), New Vector3d(ParsePoint(parts(2))))
      End If
      If target Is GetType(Line) Then
        Dim parts As String() = text.Split(";"c)
        Return New Line(ParsePoint(parts(0)), ParsePoint(parts(1)))
      End If
      If target Is GetType(Interval) Then
        Dim parts As String() = text.Split(New String() {" To ", ";"}, StringSplitOptions.None)
        Return New Interval(Double.Parse(parts(0), Inv), Double.Parse(parts(1), Inv))
      End If
      If target Is GetType(Color) Then
        If Char.IsLetter(text(0)) Then
          Dim c As Color = Color.FromName(text)
          If Not c.IsKnownColor Then Throw New FormatException()
          Return c
        End If
        Dim n As Integer() = Numbers(text).Select(Function(d) CInt(d)).ToArray()
        If n.Length = 4 Then Return Color.FromArgb(n(3), n(0), n(1), n(2))
        Return Color.FromArgb(n(0), n(1), n(2))
      End If
      If target Is GetType(Curve) Then
        If text.StartsWith("circle:") Then
          Dim parts As String() = text.Substring(7).Split(";"c)
          Return New ArcCurve(New Circle(ParsePoint(parts(0)), Double.Parse(parts(1), Inv)))
        End If
        If text.StartsWith("arc:") Then
          Dim p As Point3d() = text.Substring(4).Split(";"c).Select(Function(x) ParsePoint(x)).ToArray()
          Return New ArcCurve(New Arc(p(0), p(1), p(2)))
        End If
        If text.EndsWith(")") Then text = text.Substring(text.IndexOf("("c) + 1).TrimEnd(")"c)
        Dim pts As Point3d() = text.Split(";"c).Select(Function(x) ParsePoint(x)).ToArray()
        If pts.Length < 2 Then Throw New FormatException()
        If pts.Length = 2 Then Return New LineCurve(pts(0), pts(1))
        Return New PolylineCurve(pts)
      End If
      If target Is GetType(Box) Then
        Dim p As Point3d() = text.Replace("box:", "").Split(";"c).Select(Function(x) ParsePoint(x)).ToArray()
        Return New Box(New BoundingBox({p(0), p(1)}))
      End If
      If target Is GetType(Rectangle3d) AndAlso text.StartsWith("Rectangle(") Then
        Dim c As Point3d() = text.Substring(10).TrimEnd(")"c).Split(";"c).Select(Function(x) ParsePoint(x)).ToArray()
        Return New Rectangle3d(New Plane(c(0), c(1) - c(0), c(3) - c(0)), c(0).DistanceTo(c(1)), c(0).DistanceTo(c(3)))
      End If
      If target Is GetType(Rectangle3d) Then
        Dim p As Point3d() = text.Replace("rect:", "").Split(";"c).Select(Function(x) ParsePoint(x)).ToArray()
        Dim pl As Plane = Plane.WorldXY
        pl.Origin = New Point3d(0, 0, p(0).Z)
        Return New Rectangle3d(pl, New Interval(p(0).X, p(1).X), New Interval(p(0).Y, p(1).Y))
      End If
      If target Is GetType(Brep) OrElse target Is GetType(Surface) Then
        Dim b As Brep
        If text.StartsWith("box:") Then
          b = Brep.CreateFromBox(CType(Parse(text, GetType(Box)), Box))
        ElseIf text.StartsWith("rect:") Then
          Dim r As Rectangle3d = CType(Parse(text, GetType(Rectangle3d)), Rectangle3d)
          b = Brep.CreateFromSurface(New PlaneSurface(r.Plane, r.X, r.Y))
        ElseIf text.StartsWith("sphere:") Then
          Dim parts As String() = text.Substring(7).Split(";"c)
          b = New Sphere(ParsePoint(parts(0)), Double.Parse(parts(1), Inv)).ToBrep()
        Else
          Throw New FormatException()
        End If
        If target Is GetType(Surface) Then Return b.Faces(0)
        Return b
      End If
      If target Is GetType(Mesh) Then
        If Not text.StartsWith("mesh:") Then Throw New FormatException()
        Dim parts As String() = text.Substring(5).Split("|"c)
        Dim m As New Mesh()
        For Each v As String In parts(0).Split(";"c)
          m.Vertices.Add(ParsePoint(v))
        Next
        For Each f As String In parts(1).Split(";"c)
          Dim i As Integer() = f.Split(","c).Select(Function(x) Integer.Parse(x.Trim())).ToArray()
          If i.Length = 4 Then m.Faces.AddFace(i(0), i(1), i(2), i(3)) Else m.Faces.AddFace(i(0), i(1), i(2))
        Next
        Return m
      End If
      If target Is GetType(DateTime) Then Return DateTime.Parse(text, Inv, DateTimeStyles.AssumeUniversal Or DateTimeStyles.AdjustToUniversal)
      Throw New FormatException()
    End Function

    ''' <summary>Converts source (raw or goo) to the target type, the way the host's parameters cast data.</summary>
    Public Shared Function TryConvert(source As Object, target As Type, ByRef result As Object) As Boolean
      If TypeOf source Is IGH_Goo AndAlso Not target.IsInstanceOfType(source) Then source = CType(source, IGH_Goo).ScriptVariable()
      If source Is Nothing Then Return False
      If target.IsInstanceOfType(source) Then result = source : Return True
      If TypeOf source Is String Then
        Try
          result = Parse(CStr(source), target)
          Return True
        Catch ex As Exception When TypeOf ex Is FormatException OrElse TypeOf ex Is IndexOutOfRangeException OrElse TypeOf ex Is OverflowException
          Return False
        End Try
      End If
      If target Is GetType(Double) AndAlso (TypeOf source Is Integer OrElse TypeOf source Is Boolean) Then result = CDbl(source) : Return True
      If target Is GetType(Integer) AndAlso TypeOf source Is Double Then result = CInt(Math.Round(CDbl(source))) : Return True
      If target Is GetType(Integer) AndAlso TypeOf source Is Boolean Then result = If(CBool(source), 1, 0) : Return True
      If target Is GetType(Boolean) AndAlso (TypeOf source Is Integer OrElse TypeOf source Is Double) Then result = CDbl(source) <> 0 : Return True
      If target Is GetType(String) Then result = ToText(source) : Return True
      If target Is GetType(Vector3d) AndAlso TypeOf source Is Point3d Then result = New Vector3d(CType(source, Point3d)) : Return True
      If target Is GetType(Point3d) AndAlso TypeOf source Is Vector3d Then result = New Point3d(CType(source, Vector3d)) : Return True
      If target Is GetType(Point3d) AndAlso TypeOf source Is Plane Then result = CType(source, Plane).Origin : Return True
      If target Is GetType(Plane) AndAlso TypeOf source Is Point3d Then
        Dim pl As Plane = Plane.WorldXY : pl.Origin = CType(source, Point3d) : result = pl : Return True
      End If
      If target Is GetType(Curve) Then
        If TypeOf source Is Line Then result = New LineCurve(CType(source, Line)) : Return True
        If TypeOf source Is Polyline Then result = New PolylineCurve(CType(source, Polyline)) : Return True
        If TypeOf source Is Circle Then result = New ArcCurve(CType(source, Circle)) : Return True
        If TypeOf source Is Arc Then result = New ArcCurve(CType(source, Arc)) : Return True
      End If
      If target Is GetType(Curve) AndAlso TypeOf source Is Rectangle3d Then result = CType(source, Rectangle3d).ToNurbsCurve() : Return True
      If target Is GetType(Brep) Then
        Dim b As Brep = Nothing
        If ToBrep(source, b, GH_Conversion.Both) Then result = b : Return True
      End If
      If target Is GetType(Surface) AndAlso TypeOf source Is Brep AndAlso CType(source, Brep).IsSurface Then result = CType(source, Brep).Faces(0) : Return True
      If target Is GetType(Box) AndAlso TypeOf source Is BoundingBox Then result = New Box(CType(source, BoundingBox)) : Return True
      If target Is GetType(Line) AndAlso TypeOf source Is LineCurve Then result = CType(source, LineCurve).Line : Return True
      If target Is GetType(Color) AndAlso TypeOf source Is Integer Then result = Color.FromArgb(CInt(source)) : Return True
      Return False
    End Function

    ''' <summary>Primary: the brep itself or a surface; secondary: shapes that make a brep (box, rectangle, sphere).</summary>
    Public Shared Function ToBrep(data As Object, ByRef rc As Brep, conversion_level As GH_Conversion) As Boolean
      If TypeOf data Is IGH_Goo Then data = CType(data, IGH_Goo).ScriptVariable()
      Dim primary As Boolean = conversion_level <> GH_Conversion.Secondary, secondary As Boolean = conversion_level <> GH_Conversion.Primary
      If primary AndAlso TypeOf data Is Brep Then rc = CType(data, Brep) : Return True
      If primary AndAlso TypeOf data Is Surface Then rc = Brep.CreateFromSurface(CType(data, Surface)) : Return True
      If secondary AndAlso TypeOf data Is Box Then rc = Brep.CreateFromBox(CType(data, Box)) : Return True
      If secondary AndAlso TypeOf data Is Sphere Then rc = CType(data, Sphere).ToBrep() : Return True
      If secondary AndAlso TypeOf data Is Rectangle3d Then
        Dim r As Rectangle3d = CType(data, Rectangle3d)
        rc = Brep.CreateFromSurface(New PlaneSurface(r.Plane, r.X, r.Y)) : Return True
      End If
      If primary AndAlso TypeOf data Is String Then
        Try
          rc = CType(Parse(CStr(data), GetType(Brep)), Brep) : Return True
        Catch ex As FormatException
        End Try
      End If
      Return False
    End Function
    Public Shared Function ToBrep_Primary(data As Object, ByRef rc As Brep) As Boolean
      Return ToBrep(data, rc, GH_Conversion.Primary)
    End Function
    Public Shared Function ToBrep_Secondary(data As Object, ByRef rc As Brep) As Boolean
      Return ToBrep(data, rc, GH_Conversion.Secondary)
    End Function
    ''' <summary>Primary: a mesh; secondary: a brep or box meshed into quads (a sphere into a UV mesh).</summary>
    Public Shared Function ToMesh(data As Object, ByRef rc As Mesh, conversion_level As GH_Conversion) As Boolean
      ' The secondary path here does not use Rhino's meshing. Each brep face becomes an n-by-n
      ' grid of quads sampled evenly over its domain, with n = 1 for a PlaneSurface and 16
      ' otherwise. A box gives six faces of one quad each, and a sphere face gives 17 × 17 = 289
      ' vertices and 256 quads.
      If TypeOf data Is IGH_Goo Then data = CType(data, IGH_Goo).ScriptVariable()
      If conversion_level <> GH_Conversion.Secondary AndAlso TypeOf data Is Mesh Then rc = CType(data, Mesh) : Return True
      If conversion_level = GH_Conversion.Primary Then Return False
      Dim b As Brep = Nothing
      If Not ToBrep(data, b, GH_Conversion.Both) Then Return False
      rc = New Mesh()
      For Each f As BrepFace In b.Faces
        Dim n As Integer = If(TypeOf f.UnderlyingSurface Is PlaneSurface, 1, 16)
        Dim m As New Mesh()
        For j As Integer = 0 To n
          For i As Integer = 0 To n
            m.Vertices.Add(f.PointAt(f.Domain(0).ParameterAt(i / n), f.Domain(1).ParameterAt(j / n)))
          Next
        Next
        For j As Integer = 0 To n - 1
          For i As Integer = 0 To n - 1
            m.Faces.AddFace(j * (n + 1) + i, j * (n + 1) + i + 1, (j + 1) * (n + 1) + i + 1, (j + 1) * (n + 1) + i)
          Next
        Next
        rc.Append(m)
      Next
      Return True
    End Function
    Public Shared Function ToMesh_Primary(data As Object, ByRef rc As Mesh) As Boolean
      Return ToMesh(data, rc, GH_Conversion.Primary)
    End Function
    Public Shared Function ToMesh_Secondary(data As Object, ByRef rc As Mesh) As Boolean
      Return ToMesh(data, rc, GH_Conversion.Secondary)
    End Function
    ''' <summary>Primary: a curve; secondary: lines, polylines, circles, arcs and rectangles made into curves.</summary>
    Public Shared Function ToCurve(data As Object, ByRef rc As Curve, conversion_level As GH_Conversion) As Boolean
      If TypeOf data Is IGH_Goo Then data = CType(data, IGH_Goo).ScriptVariable()
      If data Is Nothing Then Return False
      If conversion_level <> GH_Conversion.Secondary AndAlso TypeOf data Is Curve Then rc = CType(data, Curve) : Return True
      If conversion_level = GH_Conversion.Primary OrElse TypeOf data Is Curve Then Return False
      Dim r As Object = Nothing
      If Not TryConvert(data, GetType(Curve), r) Then Return False
      rc = CType(r, Curve)
      Return True
    End Function
    Public Shared Function ToCurve_Primary(data As Object, ByRef rc As Curve) As Boolean
      Return ToCurve(data, rc, GH_Conversion.Primary)
    End Function
    Public Shared Function ToCurve_Secondary(data As Object, ByRef rc As Curve) As Boolean
      Return ToCurve(data, rc, GH_Conversion.Secondary)
    End Function

    ''' <summary>Wraps geometry (or reads geometry text) into the goo of its kind.</summary>
    Public Shared Function ToGeometricGoo(data As Object) As IGH_GeometricGoo
      If data Is Nothing OrElse TypeOf data Is IGH_GeometricGoo Then Return CType(data, IGH_GeometricGoo)
      If TypeOf data Is IGH_Goo Then data = CType(data, IGH_Goo).ScriptVariable()
      If TypeOf data Is String Then
        Dim text As String = CStr(data).Trim()
        Dim kind As Type = GetType(Point3d)
        If text.StartsWith("plane:") Then
          kind = GetType(Plane) : text = text.Substring(6)
        ElseIf text.StartsWith("box:") Then
          kind = GetType(Box)
        ElseIf text.StartsWith("rect:") OrElse text.StartsWith("Rectangle(") Then
          kind = GetType(Rectangle3d)
        ElseIf text.StartsWith("sphere:") Then
          kind = GetType(Surface)
        ElseIf text.StartsWith("mesh:") Then
          kind = GetType(Mesh)
        ElseIf text.StartsWith("brep:") Then
          kind = GetType(Brep) : text = text.Substring(5)
        ElseIf text.Contains(";") OrElse text.StartsWith("circle:") OrElse text.StartsWith("arc:") Then
          kind = GetType(Curve)
        End If
        data = Parse(text, kind)
      End If
      If TypeOf data Is Point3d Then Return New GH_Point(CType(data, Point3d))
      If TypeOf data Is Plane Then Return New GH_Plane(CType(data, Plane))
      If TypeOf data Is Line Then Return New GH_Line(CType(data, Line))
      If TypeOf data Is Box Then Return New GH_Box(CType(data, Box))
      If TypeOf data Is Rectangle3d Then Return New GH_Rectangle(CType(data, Rectangle3d))
      If TypeOf data Is Mesh Then Return New GH_Mesh(CType(data, Mesh))
      If TypeOf data Is Surface Then Return New GH_Surface(CType(data, Surface))
      If TypeOf data Is Brep Then Return If(CType(data, Brep).IsSurface, CType(New GH_Surface(CType(data, Brep)), IGH_GeometricGoo), New GH_Brep(CType(data, Brep)))
      Dim c As Curve = Nothing
      If ToCurve(data, c, GH_Conversion.Both) Then Return New GH_Curve(c)
      Return Nothing
    End Function

    ''' <summary>
    ''' conversion_level is ignored in this stub, so every conversion that TryConvert makes to
    ''' Integer is accepted at every level, including rounding a Double (2.6 gives 3) and reading
    ''' text.
    ''' </summary>
    Public Shared Function ToInt32(data As Object, ByRef destination As Integer, conversion_level As GH_Conversion) As Boolean
      Dim r As Object = Nothing
      If Not TryConvert(data, GetType(Integer), r) Then Return False
      destination = CInt(r) : Return True
    End Function
    Public Shared Function ToString_Primary(data As Object, ByRef destination As String) As Boolean
      Dim r As Object = Nothing
      If Not TryConvert(data, GetType(String), r) Then Return False
      destination = CStr(r) : Return True
    End Function
  End Class
End Namespace
