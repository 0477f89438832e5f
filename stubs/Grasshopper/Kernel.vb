' Stand-in for Grasshopper.Kernel of the Grasshopper SDK (the host of this plug-in): the library info,
' document objects, runtime messages, context-menu helpers and the document. Written from the calls in src/.
' What belongs to the screen is plain: redraws and undo records do nothing.
Imports System.Windows.Forms
Imports Grasshopper.Kernel.Types

Namespace Grasshopper.Kernel
  <Flags>
  Public Enum GH_Exposure
    hidden = -1
    primary = 2
    secondary = 4
    tertiary = 8
    obscure = 65536
  End Enum
  Public Enum GH_ParamAccess
    item = 0
    list = 1
    tree = 2
  End Enum
  Public Enum GH_RuntimeMessageLevel
    Blank = 0
    Remark = 1
    Warning = 10
    [Error] = 20
  End Enum
  Public Enum GH_LibraryLicense
    unset = 0
    opensource = 1
    free = 2
    developer = 3
    commercial = 4
  End Enum
  Public Enum GH_GetterResult
    accept = 0
    success = 1
    cancel = 2
  End Enum
  Public Enum GH_ParamKind
    unknown = 0
    floating = 1
    input = 2
    output = 3
  End Enum

  ''' <summary>Identifies a plug-in library to the host.</summary>
  Public MustInherit Class GH_AssemblyInfo
    Public Overridable ReadOnly Property Name As String
      Get
        Return "Unnamed"
      End Get
    End Property
    Public Overridable ReadOnly Property Icon As Bitmap
      Get
        Return Nothing
      End Get
    End Property
    Public Overridable ReadOnly Property Description As String
      Get
        Return ""
      End Get
    End Property
    Public Overridable ReadOnly Property License As GH_LibraryLicense
      Get
        Return GH_LibraryLicense.unset
      End Get
    End Property
    Public Overridable ReadOnly Property Version As String
      Get
        Return ""
      End Get
    End Property
    Public Overridable ReadOnly Property Id As Guid
      Get
        Return Guid.Empty
      End Get
    End Property
    Public Overridable ReadOnly Property AuthorName As String
      Get
        Return ""
      End Get
    End Property
    Public Overridable ReadOnly Property AuthorContact As String
      Get
        Return ""
      End Get
    End Property
  End Class

  Public Interface IGH_InitCodeAware
    Sub SetInitCode(code As String)
  End Interface

  Public Interface IGH_Attributes
    ReadOnly Property Selected As Boolean
    ReadOnly Property HasInputGrip As Boolean
  End Interface
  Public Class GH_Attributes
    Implements IGH_Attributes
    Public Property Selected As Boolean Implements IGH_Attributes.Selected
    Public Property HasInputGrip As Boolean = True Implements IGH_Attributes.HasInputGrip
  End Class

  Public Interface IGH_DocumentObject
    ReadOnly Property ComponentGuid As Guid
    ReadOnly Property InstanceGuid As Guid
    Property Name As String
    Property NickName As String
    ReadOnly Property Attributes As IGH_Attributes
    Function OnPingDocument() As GH_Document
  End Interface

  Public Class GH_InstanceDescription
    Public Sub New()
    End Sub
    Public Sub New(name As String, nickname As String, description As String, category As String, subCategory As String)
      Me.Name = name : Me.NickName = nickname : Me.Description = description : Me.Category = category : Me.SubCategory = subCategory
    End Sub
    Public Property Name As String
    Public Property NickName As String
    Public Property Description As String
    Public Property Category As String
    Public Property SubCategory As String
    Public Overridable ReadOnly Property Keywords As IEnumerable(Of String)
      Get
        Return Nothing
      End Get
    End Property
  End Class

  Public MustInherit Class GH_DocumentObject
    Inherits GH_InstanceDescription
    Implements IGH_DocumentObject

    Protected Sub New(tag As GH_InstanceDescription)
      MyBase.New(tag.Name, tag.NickName, tag.Description, tag.Category, tag.SubCategory)
    End Sub
    Protected Sub New(name As String, nickname As String, description As String, category As String, subCategory As String)
      MyBase.New(name, nickname, description, category, subCategory)
    End Sub

    Public MustOverride ReadOnly Property ComponentGuid As Guid Implements IGH_DocumentObject.ComponentGuid
    Public Property InstanceGuid As Guid = Guid.NewGuid() Implements IGH_DocumentObject.InstanceGuid
    Private Property IName As String Implements IGH_DocumentObject.Name
      Get
        Return Name
      End Get
      Set(value As String)
        Name = value
      End Set
    End Property
    Private Property INickName As String Implements IGH_DocumentObject.NickName
      Get
        Return NickName
      End Get
      Set(value As String)
        NickName = value
      End Set
    End Property
    Public Overridable ReadOnly Property Exposure As GH_Exposure
      Get
        Return GH_Exposure.primary
      End Get
    End Property
    Protected Overridable ReadOnly Property Icon As Bitmap
      Get
        Return Nothing
      End Get
    End Property
    Public ReadOnly Property Icon_24x24 As Bitmap
      Get
        Return Icon
      End Get
    End Property
    Public Property Attributes As IGH_Attributes = New GH_Attributes() Implements IGH_DocumentObject.Attributes
    Friend Property Document As GH_Document

    Public Function OnPingDocument() As GH_Document Implements IGH_DocumentObject.OnPingDocument
      Return Document
    End Function
    ''' <summary>Marks the solution as old; with recompute, the document solves again.</summary>
    Public Overridable Sub ExpireSolution(recompute As Boolean)
      ' Nothing is marked expired in this stub: with recompute False the call does nothing, and
      ' with True every component is solved again at once; Grasshopper instead expires this object
      ' and its recipients and then schedules a new solution.
      If recompute AndAlso Document IsNot Nothing Then Document.NewSolution(False)
    End Sub
    Public Function RecordUndoEvent(undoName As String) As Guid
      Return Guid.NewGuid()
    End Function
    Public Overridable Function Write(writer As GH_IWriter) As Boolean
      writer.SetString("Name", Name)
      writer.SetString("NickName", NickName)
      Return True
    End Function
    Public Overridable Function Read(reader As GH_IReader) As Boolean
      ' Only the nickname is read back here, so a name stored by Write is not restored, unlike the
      ' SDK, whose Read also restores the object's name.
      reader.TryGetString("NickName", NickName)
      Return True
    End Function

    ''' <summary>Fills the context menu the way the host does when the object is right-clicked.</summary>
    Public Overridable Function AppendMenuItems(menu As ToolStripDropDown) As Boolean
      ' This stub adds nothing to the menu, whereas Grasshopper fills an object's context menu
      ' with its standard items, such as the name box, Preview and Enabled.
      Return True
    End Function

    Public Shared Function Menu_AppendItem(menu As ToolStrip, text As String) As ToolStripMenuItem
      Return Menu_AppendItem(menu, text, Nothing, Nothing, True, False)
    End Function
    Public Shared Function Menu_AppendItem(menu As ToolStrip, text As String, click As EventHandler) As ToolStripMenuItem
      Return Menu_AppendItem(menu, text, click, Nothing, True, False)
    End Function
    Public Shared Function Menu_AppendItem(menu As ToolStrip, text As String, click As EventHandler, enabled As Boolean) As ToolStripMenuItem
      Return Menu_AppendItem(menu, text, click, Nothing, enabled, False)
    End Function
    Public Shared Function Menu_AppendItem(menu As ToolStrip, text As String, click As EventHandler, enabled As Boolean, checked As Boolean) As ToolStripMenuItem
      Return Menu_AppendItem(menu, text, click, Nothing, enabled, checked)
    End Function
    Public Shared Function Menu_AppendItem(menu As ToolStrip, text As String, click As EventHandler, icon As Image, enabled As Boolean, checked As Boolean) As ToolStripMenuItem
      Dim item As New ToolStripMenuItem(text, icon)
      If click IsNot Nothing Then AddHandler item.Click, click
      item.Enabled = enabled
      item.Checked = checked
      menu.Items.Add(item)
      Return item
    End Function
    ''' <summary>Puts a control (such as a digit scroller) into the menu.</summary>
    Public Shared Function Menu_AppendCustomItem(menu As ToolStripDropDown, control As Control, keydown As GUI.GH_MenuCustomControl.KeyDownEventHandler, enabled As Boolean, width As Integer, lockOnFocus As Boolean) As Boolean
      ' The keydown handler and lockOnFocus are ignored here, and the control is only sized and
      ' hosted, whereas the SDK wraps it in a custom menu control that uses both.
      control.Width = width
      menu.Items.Add(New ToolStripControlHost(control) With {.Enabled = enabled})
      Return True
    End Function
    Public Shared Function Menu_AppendSeparator(menu As ToolStrip) As ToolStripSeparator
      Dim sep As New ToolStripSeparator()
      menu.Items.Add(sep)
      Return sep
    End Function
  End Class

  ''' <summary>A document object that solves: it carries runtime messages and a lock.</summary>
  Public MustInherit Class GH_ActiveObject
    Inherits GH_DocumentObject

    Private ReadOnly m_messages As New List(Of KeyValuePair(Of GH_RuntimeMessageLevel, String))

    Protected Sub New(tag As GH_InstanceDescription)
      MyBase.New(tag)
    End Sub
    Protected Sub New(name As String, nickname As String, description As String, category As String, subCategory As String)
      MyBase.New(name, nickname, description, category, subCategory)
    End Sub

    Public Property Locked As Boolean
    Public Sub AddRuntimeMessage(level As GH_RuntimeMessageLevel, text As String)
      m_messages.Add(New KeyValuePair(Of GH_RuntimeMessageLevel, String)(level, text))
    End Sub
    Public Function RuntimeMessages(level As GH_RuntimeMessageLevel) As IList(Of String)
      Return m_messages.Where(Function(m) m.Key = level).Select(Function(m) m.Value).ToList()
    End Function
    ''' <summary>Every message in the order it was added.</summary>
    Public ReadOnly Property AllRuntimeMessages As IList(Of KeyValuePair(Of GH_RuntimeMessageLevel, String))
      Get
        Return m_messages.AsReadOnly()
      End Get
    End Property
    Public Sub ClearRuntimeMessages()
      m_messages.Clear()
    End Sub
  End Class

  ''' <summary>Holds placed objects and solves them, sources before their recipients.</summary>
  Public Class GH_Document
    Private ReadOnly m_objects As New List(Of IGH_DocumentObject)

    Public ReadOnly Property Objects As IList(Of IGH_DocumentObject)
      Get
        Return m_objects.AsReadOnly()
      End Get
    End Property
    Public Function AddObject(obj As IGH_DocumentObject, update As Boolean) As Boolean
      If m_objects.Contains(obj) Then Return False
      m_objects.Add(obj)
      CType(obj, GH_DocumentObject).Document = Me
      If update Then NewSolution(False)
      Return True
    End Function
    Public Function RemoveObject(obj As IGH_DocumentObject, update As Boolean) As Boolean
      If Not m_objects.Remove(obj) Then Return False
      CType(obj, GH_DocumentObject).Document = Nothing
      If update Then NewSolution(False)
      Return True
    End Function
    ''' <summary>
    ''' The expireAllObjects flag is ignored, and every component is recomputed on each call,
    ''' whereas Grasshopper's document only recomputes expired objects unless that flag is set.
    ''' </summary>
    Public Sub NewSolution(expireAllObjects As Boolean)
      Dim solved As New HashSet(Of GH_Component)
      For Each c As GH_Component In m_objects.OfType(Of GH_Component)()
        SolveWithSources(c, solved)
      Next
    End Sub
    Private Sub SolveWithSources(c As GH_Component, solved As HashSet(Of GH_Component))
      If Not solved.Add(c) Then Return
      For Each p As IGH_Param In c.Params.Input
        For Each s As IGH_Param In p.Sources
          Dim owner As GH_Component = TryCast(s.Attributes, GH_ParamAttributes)?.Owner
          If owner IsNot Nothing AndAlso m_objects.Contains(owner) Then SolveWithSources(owner, solved)
        Next
      Next
      c.ComputeData()
    End Sub
  End Class
End Namespace
