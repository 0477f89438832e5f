' Stand-in for the parameters of the Grasshopper SDK: Grasshopper.Kernel.IGH_Param, GH_Param(Of T),
' GH_PersistentParam(Of T) and Grasshopper.Kernel.Parameters.Param_*. Written from the calls in src/.
' A parameter collects the volatile data of its sources, or else its own persistent data.
Imports System.Windows.Forms
Imports Grasshopper.Kernel.Data
Imports Grasshopper.Kernel.Types

Namespace Grasshopper.Kernel
  Public Interface IGH_Param
    Inherits IGH_DocumentObject
    Property [Optional] As Boolean
    Property Access As GH_ParamAccess
    ReadOnly Property Kind As GH_ParamKind
    ReadOnly Property Type As Type
    ReadOnly Property SourceCount As Integer
    ReadOnly Property Sources As IList(Of IGH_Param)
    ReadOnly Property Recipients As IList(Of IGH_Param)
    ReadOnly Property VolatileData As IGH_Structure
    ReadOnly Property VolatileDataCount As Integer
    Sub AddSource(source As IGH_Param)
    Sub RemoveAllSources()
    Sub CollectData()
    Sub ClearData()
    Sub AddVolatileData(path As GH_Path, index As Integer, data As Object)
    ''' <summary>The parameter's own data as a tree of goo, set by SetPersistentData; Nothing for a parameter without.</summary>
    ReadOnly Property PersistentGoo As IGH_Structure
    Function SetPersistentGoo(data As IEnumerable(Of Object), path As GH_Path) As Boolean
    Function Write(writer As GH_IWriter) As Boolean
    Function Read(reader As GH_IReader) As Boolean
    Function AppendMenuItems(menu As ToolStripDropDown) As Boolean
  End Interface

  Public Class GH_ParamAttributes
    Inherits GH_Attributes
    Public Property Owner As GH_Component
  End Class

  Public MustInherit Class GH_Param(Of T As {Class, IGH_Goo})
    Inherits GH_ActiveObject
    Implements IGH_Param

    Protected m_data As New GH_Structure(Of T)
    Private ReadOnly m_sources As New List(Of IGH_Param)
    Private ReadOnly m_recipients As New List(Of IGH_Param)

    Protected Sub New(tag As GH_InstanceDescription)
      MyBase.New(tag)
      Attributes = New GH_ParamAttributes()
    End Sub
    Protected Sub New(tag As GH_InstanceDescription, access As GH_ParamAccess)
      Me.New(tag)
      Me.Access = access
    End Sub

    Public Property [Optional] As Boolean Implements IGH_Param.Optional
    Public Property Access As GH_ParamAccess Implements IGH_Param.Access
    Public Property Hidden As Boolean
    Public Overridable ReadOnly Property Kind As GH_ParamKind Implements IGH_Param.Kind
      Get
        Dim owner As GH_Component = TryCast(Attributes, GH_ParamAttributes)?.Owner
        If owner Is Nothing Then Return GH_ParamKind.floating
        Return If(owner.Params.Input.Contains(Me), GH_ParamKind.input, GH_ParamKind.output)
      End Get
    End Property
    Public ReadOnly Property Type As Type Implements IGH_Param.Type
      Get
        Return GetType(T)
      End Get
    End Property
    Public ReadOnly Property SourceCount As Integer Implements IGH_Param.SourceCount
      Get
        Return m_sources.Count
      End Get
    End Property
    Public ReadOnly Property Sources As IList(Of IGH_Param) Implements IGH_Param.Sources
      Get
        Return m_sources
      End Get
    End Property
    Public ReadOnly Property Recipients As IList(Of IGH_Param) Implements IGH_Param.Recipients
      Get
        Return m_recipients
      End Get
    End Property
    Public ReadOnly Property VolatileData As IGH_Structure Implements IGH_Param.VolatileData
      Get
        Return m_data
      End Get
    End Property
    Public ReadOnly Property VolatileDataCount As Integer Implements IGH_Param.VolatileDataCount
      Get
        Return m_data.DataCount
      End Get
    End Property
    Public Sub AddSource(source As IGH_Param) Implements IGH_Param.AddSource
      m_sources.Add(source)
      source.Recipients.Add(Me)
    End Sub
    Public Sub RemoveAllSources() Implements IGH_Param.RemoveAllSources
      For Each s As IGH_Param In m_sources
        s.Recipients.Remove(Me)
      Next
      m_sources.Clear()
    End Sub
    Public Sub ClearData() Implements IGH_Param.ClearData
      m_data.Clear()
    End Sub

    ''' <summary>Turns any value or goo into this parameter's goo, as the host casts incoming data.</summary>
    Protected Friend Overridable Function ToGoo(data As Object) As T
      If data Is Nothing Then Return Nothing
      If TypeOf data Is T Then Return CType(data, T)
      Dim goo As T = InstantiateT()
      If goo IsNot Nothing AndAlso goo.CastFrom(data) Then Return goo
      Throw New InvalidCastException(String.Format("Data conversion failed from {0} to {1}", data.GetType().Name, GetType(T).Name))
    End Function
    Protected Overridable Function InstantiateT() As T
      If GetType(T).IsAbstract OrElse GetType(T).IsInterface Then Return Nothing
      Return CType(Activator.CreateInstance(GetType(T)), T)
    End Function

    Public Sub AddVolatileData(path As GH_Path, index As Integer, data As Object) Implements IGH_Param.AddVolatileData
      If index < 0 Then m_data.Append(ToGoo(data), path) Else m_data.Insert(ToGoo(data), path, index)
    End Sub
    Public Overridable Sub CollectData() Implements IGH_Param.CollectData
      m_data.Clear()
      If m_sources.Count > 0 Then
        For Each s As IGH_Param In m_sources
          For Each p As GH_Path In s.VolatileData.Paths
            For Each x As Object In s.VolatileData.get_Branch(p)
              m_data.Append(ToGoo(x), p)
            Next
          Next
        Next
      Else
        CollectPersistentData()
      End If
    End Sub
    Protected Overridable Sub CollectPersistentData()
    End Sub

    Public Overridable ReadOnly Property PersistentGoo As IGH_Structure Implements IGH_Param.PersistentGoo
      Get
        Return Nothing
      End Get
    End Property
    Public Overridable Function SetPersistentGoo(data As IEnumerable(Of Object), path As GH_Path) As Boolean Implements IGH_Param.SetPersistentGoo
      Return False
    End Function

    ''' <summary>
    ''' This stub adds a single "Wire Display" item with no click handler, while Grasshopper's
    ''' version adds a submenu for choosing how the incoming wires are drawn.
    ''' </summary>
    Protected Sub Menu_AppendWireDisplay(menu As ToolStripDropDown)
      Menu_AppendItem(menu, "Wire Display", Nothing, SourceCount > 0)
    End Sub
    Protected Sub Menu_AppendDisconnectWires(menu As ToolStripDropDown)
      Menu_AppendItem(menu, "Disconnect", AddressOf Menu_Disconnect, SourceCount > 0)
    End Sub
    Private Sub Menu_Disconnect(sender As Object, e As EventArgs)
      RemoveAllSources()
      ExpireSolution(True)
    End Sub
    ''' <summary>
    ''' Only the items from AppendAdditionalMenuItems are added in this stub; Grasshopper's own
    ''' object menu also adds its standard items around them.
    ''' </summary>
    Public Overrides Function AppendMenuItems(menu As ToolStripDropDown) As Boolean
      AppendAdditionalMenuItems(menu)
      Return True
    End Function
    Public Overridable Sub AppendAdditionalMenuItems(menu As ToolStripDropDown)
    End Sub

    Private Function IWrite(writer As GH_IWriter) As Boolean Implements IGH_Param.Write
      Return Write(writer)
    End Function
    Private Function IRead(reader As GH_IReader) As Boolean Implements IGH_Param.Read
      Return Read(reader)
    End Function
    Private Function IAppendMenuItems(menu As ToolStripDropDown) As Boolean Implements IGH_Param.AppendMenuItems
      Return AppendMenuItems(menu)
    End Function
  End Class

  ''' <summary>A parameter with data of its own, used when nothing is wired into it.</summary>
  Public MustInherit Class GH_PersistentParam(Of T As {Class, IGH_Goo})
    Inherits GH_Param(Of T)

    Private ReadOnly m_persistent As New GH_Structure(Of T)

    Protected Sub New(tag As GH_InstanceDescription)
      MyBase.New(tag)
    End Sub
    Protected Sub New(tag As GH_InstanceDescription, access As GH_ParamAccess)
      MyBase.New(tag, access)
    End Sub

    Public ReadOnly Property PersistentData As GH_Structure(Of T)
      Get
        Return m_persistent
      End Get
    End Property
    Public ReadOnly Property PersistentDataCount As Integer
      Get
        Return m_persistent.DataCount
      End Get
    End Property
    Public Overrides ReadOnly Property PersistentGoo As IGH_Structure
      Get
        Return m_persistent
      End Get
    End Property
    Public Overrides Function SetPersistentGoo(data As IEnumerable(Of Object), path As GH_Path) As Boolean
      Dim items As List(Of T) = data.Select(Function(x) ToGoo(x)).ToList()
      If path Is Nothing Then m_persistent.Clear() : path = New GH_Path(0)
      m_persistent.AppendRange(items, path)
      Return True
    End Function
    Public Sub SetPersistentData(ParamArray values As Object())
      SetPersistentGoo(values, Nothing)
    End Sub
    Public Sub SetPersistentData(values As IEnumerable(Of T))
      SetPersistentGoo(values, Nothing)
    End Sub
    Public Sub SetPersistentData(tree As GH_Structure(Of T))
      m_persistent.Clear()
      m_persistent.MergeStructure(tree)
    End Sub
    Protected Overrides Sub CollectPersistentData()
      m_data.MergeStructure(New GH_Structure(Of T)(m_persistent, False))
    End Sub
    Protected Sub RecordPersistentDataEvent(undoName As String)
      RecordUndoEvent(undoName)
    End Sub
    ''' <summary>
    ''' Both prompts always return cancel in this stub, so nothing is ever asked of the user; in
    ''' Grasshopper these are abstract, and each persistent parameter type supplies its own prompt.
    ''' </summary>
    Protected Overridable Function Prompt_Singular(ByRef value As T) As GH_GetterResult
      Return GH_GetterResult.cancel
    End Function
    Protected Overridable Function Prompt_Plural(ByRef values As List(Of T)) As GH_GetterResult
      Return GH_GetterResult.cancel
    End Function

    Protected Overridable Sub Menu_AppendDestroyPersistent(menu As ToolStripDropDown)
      Menu_AppendItem(menu, "Clear values", AddressOf Menu_Destroy, PersistentDataCount > 0)
    End Sub
    Private Sub Menu_Destroy(sender As Object, e As EventArgs)
      m_persistent.Clear()
      ExpireSolution(True)
    End Sub
    ''' <summary>
    ''' This item has no click handler in this stub, so choosing it changes nothing; in Grasshopper
    ''' it copies the incoming data into the persistent data and removes the wires.
    ''' </summary>
    Protected Overridable Sub Menu_AppendInternaliseData(menu As ToolStripDropDown)
      Menu_AppendItem(menu, "Internalise data", Nothing, SourceCount > 0)
    End Sub
    ''' <summary>
    ''' The item is always disabled and has no handler in this stub; in Grasshopper it performs the
    ''' extraction.
    ''' </summary>
    Protected Overridable Sub Menu_AppendExtractParameter(menu As ToolStripDropDown)
      Menu_AppendItem(menu, "Extract parameter", Nothing, False)
    End Sub

    ''' <summary>Keeps the persistent data: one chunk per branch, each goo written by its own Write.</summary>
    Public Overrides Function Write(writer As GH_IWriter) As Boolean
      MyBase.Write(writer)
      Dim pd As GH_IWriter = writer.CreateChunk("PersistentData")
      pd.SetInt32("Count", m_persistent.PathCount)
      For b As Integer = 0 To m_persistent.PathCount - 1
        Dim bw As GH_IWriter = pd.CreateChunk("Branch", b)
        bw.SetString("Path", String.Join(";", m_persistent.Paths(b).Indices))
        Dim items As List(Of T) = m_persistent.Branch(b)
        bw.SetInt32("Count", items.Count)
        For i As Integer = 0 To items.Count - 1
          If items(i) Is Nothing Then Continue For
          Dim iw As GH_IWriter = bw.CreateChunk("Item", i)
          iw.SetString("TypeName", items(i).GetType().AssemblyQualifiedName)
          items(i).Write(iw)
        Next
      Next
      Return True
    End Function
    Public Overrides Function Read(reader As GH_IReader) As Boolean
      MyBase.Read(reader)
      If Not reader.ChunkExists("PersistentData") Then Return True
      m_persistent.Clear()
      Dim pd As GH_IReader = reader.FindChunk("PersistentData")
      For b As Integer = 0 To pd.GetInt32("Count") - 1
        Dim br As GH_IReader = pd.FindChunk("Branch", b)
        Dim path As New GH_Path(br.GetString("Path").Split(";"c).Select(Function(s) Integer.Parse(s)).ToArray())
        Dim items As List(Of T) = m_persistent.EnsurePath(path)
        For i As Integer = 0 To br.GetInt32("Count") - 1
          Dim goo As T = Nothing
          If br.ChunkExists("Item", i) Then
            Dim ir As GH_IReader = br.FindChunk("Item", i)
            Dim typeName As String = Nothing
            goo = If(ir.TryGetString("TypeName", typeName), CType(Activator.CreateInstance(Type.GetType(typeName)), T), InstantiateT())
            goo.Read(ir)
          End If
          items.Add(goo)
        Next
      Next
      Return True
    End Function
  End Class
End Namespace

Namespace Grasshopper.Kernel.Parameters
  ''' <summary>The standard parameters: a persistent parameter of one goo type with a fixed id.</summary>
  Public MustInherit Class GH_StandardParam(Of T As {Class, IGH_Goo})
    Inherits GH_PersistentParam(Of T)
    Protected Sub New(name As String, nickname As String)
      MyBase.New(New GH_InstanceDescription(name, nickname, name & " parameter", "Params", "Primitive"))
    End Sub
    ''' <summary>
    ''' The id here is an MD5 hash of the goo type's full name, recomputed on each read, so it is
    ''' stable across runs but does not match the fixed ids of Grasshopper's own parameters.
    ''' </summary>
    Public Overrides ReadOnly Property ComponentGuid As Guid
      Get
        Return New Guid(Security.Cryptography.MD5.Create().ComputeHash(Text.Encoding.UTF8.GetBytes(GetType(T).FullName)))
      End Get
    End Property
  End Class

  Public Class Param_Number
    Inherits GH_StandardParam(Of GH_Number)
    Public Sub New()
      MyBase.New("Number", "Num")
    End Sub
    ''' <summary>Whether the number is an angle typed in degrees.</summary>
    Public Property UseDegrees As Boolean
    ''' <summary>Set by AddAngleParameter: the number is an angle, so UseDegrees means something.</summary>
    Public Property AngleParameter As Boolean
    Public Overrides Sub AppendAdditionalMenuItems(menu As ToolStripDropDown)
      If AngleParameter Then Menu_AppendItem(menu, "Degrees", AddressOf Menu_DegreesClicked, True, UseDegrees)
    End Sub
    Private Sub Menu_DegreesClicked(sender As Object, e As EventArgs)
      UseDegrees = Not UseDegrees
      ExpireSolution(True)
    End Sub
    Public Overrides Function Write(writer As GH_IWriter) As Boolean
      MyBase.Write(writer)
      writer.SetBoolean("UseDegrees", UseDegrees)
      Return True
    End Function
    Public Overrides Function Read(reader As GH_IReader) As Boolean
      MyBase.Read(reader)
      reader.TryGetBoolean("UseDegrees", UseDegrees)
      Return True
    End Function
  End Class
  Public Class Param_Integer
    Inherits GH_StandardParam(Of GH_Integer)
    Public Sub New()
      MyBase.New("Integer", "Int")
    End Sub
  End Class
  Public Class Param_Boolean
    Inherits GH_StandardParam(Of GH_Boolean)
    Public Sub New()
      MyBase.New("Boolean", "Bool")
    End Sub
  End Class
  Public Class Param_Colour
    Inherits GH_StandardParam(Of GH_Colour)
    Public Sub New()
      MyBase.New("Colour", "Col")
    End Sub
  End Class
  Public Class Param_Time
    Inherits GH_StandardParam(Of GH_Time)
    Public Sub New()
      MyBase.New("Time", "Time")
    End Sub
  End Class
  Public Class Param_Vector
    Inherits GH_StandardParam(Of GH_Vector)
    Public Sub New()
      MyBase.New("Vector", "Vec")
    End Sub
  End Class
  Public Class Param_Point
    Inherits GH_StandardParam(Of GH_Point)
    Public Sub New()
      MyBase.New("Point", "Pt")
    End Sub
  End Class
  Public Class Param_Plane
    Inherits GH_StandardParam(Of GH_Plane)
    Public Sub New()
      MyBase.New("Plane", "Pln")
    End Sub
  End Class
  Public Class Param_Curve
    Inherits GH_StandardParam(Of GH_Curve)
    Public Sub New()
      MyBase.New("Curve", "Crv")
    End Sub
  End Class
  Public Class Param_LatLonLocation
    Inherits GH_StandardParam(Of GH_LonLatCoordinate)
    Public Sub New()
      MyBase.New("Location", "Loc")
    End Sub
  End Class
  Public Class Param_Geometry
    Inherits GH_StandardParam(Of IGH_GeometricGoo)
    Public Sub New()
      MyBase.New("Geometry", "Geo")
    End Sub
    Protected Friend Overrides Function ToGoo(data As Object) As IGH_GeometricGoo
      Dim goo As IGH_GeometricGoo = GH_Convert.ToGeometricGoo(data)
      If goo Is Nothing AndAlso data IsNot Nothing Then Throw New InvalidCastException("Data conversion failed from " & data.GetType().Name & " to Geometry")
      Return goo
    End Function
  End Class
  Public Class Param_Surface
    Inherits GH_StandardParam(Of GH_Surface)
    Public Sub New()
      MyBase.New("Surface", "Srf")
    End Sub
  End Class
  Public Class Param_Brep
    Inherits GH_StandardParam(Of GH_Brep)
    Public Sub New()
      MyBase.New("Brep", "Brep")
    End Sub
  End Class
  Public Class Param_Mesh
    Inherits GH_StandardParam(Of GH_Mesh)
    Public Sub New()
      MyBase.New("Mesh", "Mesh")
    End Sub
  End Class
  Public Class Param_Box
    Inherits GH_StandardParam(Of GH_Box)
    Public Sub New()
      MyBase.New("Box", "Box")
    End Sub
  End Class
  Public Class Param_Rectangle
    Inherits GH_StandardParam(Of GH_Rectangle)
    Public Sub New()
      MyBase.New("Rectangle", "Rec")
    End Sub
  End Class
  Public Class Param_Line
    Inherits GH_StandardParam(Of GH_Line)
    Public Sub New()
      MyBase.New("Line", "Ln")
    End Sub
  End Class
End Namespace
