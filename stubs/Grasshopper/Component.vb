' Stand-in for Grasshopper.Kernel.GH_Component (with GH_InputParamManager, GH_OutputParamManager,
' GH_ComponentParamServer) and IGH_DataAccess of the Grasshopper SDK, written from the calls in src/.
' The solve follows the host: item-access inputs iterate item by item (the longest list sets the count,
' shorter lists repeat their last item), list access gets a whole branch, tree access the whole tree.
Imports System.Windows.Forms
Imports Grasshopper.Kernel.Data
Imports Grasshopper.Kernel.Parameters
Imports Grasshopper.Kernel.Types

Namespace Grasshopper.Kernel
  Public Interface IGH_Component
    Inherits IGH_DocumentObject
    ReadOnly Property Params As GH_ComponentParamServer
  End Interface

  Public Interface IGH_DataAccess
    ReadOnly Property Iteration As Integer
    Function GetData(Of T)(index As Integer, ByRef destination As T) As Boolean
    Function GetDataList(Of T)(index As Integer, list As List(Of T)) As Boolean
    Function SetData(paramIndex As Integer, data As Object) As Boolean
    Function SetDataList(paramIndex As Integer, data As IEnumerable) As Boolean
    Function SetDataTree(paramIndex As Integer, tree As IGH_Structure) As Boolean
    Function ParameterTargetPath(paramIndex As Integer) As GH_Path
    Function ParameterTargetIndex(paramIndex As Integer) As Integer
  End Interface

  Public Class GH_ComponentParamServer
    Public Sub New(owner As GH_Component)
      Me.Owner = owner
    End Sub
    Public ReadOnly Property Owner As GH_Component
    Public ReadOnly Property Input As New List(Of IGH_Param)
    Public ReadOnly Property Output As New List(Of IGH_Param)
  End Class

  Public MustInherit Class GH_Component
    Inherits GH_ActiveObject
    Implements IGH_Component

    Protected Sub New(name As String, nickname As String, description As String, category As String, subCategory As String)
      MyBase.New(name, nickname, description, category, subCategory)
      Params = New GH_ComponentParamServer(Me)
      RegisterInputParams(New GH_InputParamManager(Me))
      RegisterOutputParams(New GH_OutputParamManager(Me))
    End Sub

    ''' <summary>The absolute tolerance of the active Rhino document.</summary>
    Protected Shared Function DocumentTolerance() As Double
      Return Rhino.RhinoDoc.ActiveDoc.ModelAbsoluteTolerance
    End Function
    Public ReadOnly Property Params As GH_ComponentParamServer Implements IGH_Component.Params
    Public Property Message As String
    Public Property Hidden As Boolean

    Protected MustOverride Sub RegisterInputParams(pManager As GH_InputParamManager)
    Protected MustOverride Sub RegisterOutputParams(pManager As GH_OutputParamManager)
    Protected MustOverride Sub SolveInstance(DA As IGH_DataAccess)
    Protected Overridable Sub BeforeSolveInstance()
    End Sub
    Protected Overridable Sub AfterSolveInstance()
    End Sub
    Protected Overridable Sub AppendAdditionalComponentMenuItems(menu As ToolStripDropDown)
    End Sub

    ''' <summary>The region the preview needs; this component draws nothing of its own.</summary>
    Public Overridable ReadOnly Property ClippingBox As Rhino.Geometry.BoundingBox
      Get
        ' This stub always returns an empty box. Grasshopper's GH_Component by default returns the
        ' box around its output parameters' preview data, so the runner prints "empty" here unless
        ' a component overrides this.
        Return Rhino.Geometry.BoundingBox.Empty
      End Get
    End Property
    ''' <summary>
    ''' Empty in this stub. Grasshopper's GH_Component by default draws the wires of its output
    ''' parameters' preview geometry.
    ''' </summary>
    Public Overridable Sub DrawViewportWires(args As IGH_PreviewArgs)
    End Sub
    ''' <summary>
    ''' Empty in this stub. Grasshopper's default draws the meshes of its output parameters' preview
    ''' geometry.
    ''' </summary>
    Public Overridable Sub DrawViewportMeshes(args As IGH_PreviewArgs)
    End Sub
    ''' <summary>
    ''' Empty in this stub, so nothing is baked and obj_ids gets no entries unless a component
    ''' overrides this. Grasshopper's default bakes its output parameters' geometry.
    ''' </summary>
    Public Overridable Sub BakeGeometry(doc As Rhino.RhinoDoc, att As Rhino.DocObjects.ObjectAttributes, obj_ids As List(Of Guid))
    End Sub
    Public Overridable Sub AppendRenderGeometry(args As GH_RenderArgs)
    End Sub
    Public Overrides Function AppendMenuItems(menu As ToolStripDropDown) As Boolean
      ' Only the component's own additional items are added here. Grasshopper's GH_Component first
      ' adds its standard items, such as Preview, Enabled and Bake, so under this stub the
      ' runner's --menu can reach only the additional items.
      AppendAdditionalComponentMenuItems(menu)
      Return True
    End Function

    ''' <summary>Hands an init code typed when the component is placed to one input, as its persistent data.</summary>
    Protected Function AssignInitCodeToInputParameter(paramIndex As Integer, code As String) As Boolean
      If paramIndex < 0 OrElse paramIndex >= Params.Input.Count Then Return False
      Try
        Return Params.Input(paramIndex).SetPersistentGoo({code}, Nothing)
      Catch ex As InvalidCastException
        Return False
      End Try
    End Function

    ''' <summary>Collects the inputs and runs SolveInstance over them, as the host's solution does.</summary>
    Public Overridable Sub ComputeData()
      ClearRuntimeMessages()
      For Each p As IGH_Param In Params.Output
        p.ClearData()
      Next
      For Each p As IGH_Param In Params.Input
        Try
          p.CollectData()
        Catch ex As InvalidCastException
          AddRuntimeMessage(GH_RuntimeMessageLevel.Error, ex.Message)
          Return
        End Try
      Next
      For Each p As IGH_Param In Params.Input
        If Not p.Optional AndAlso p.VolatileDataCount = 0 Then
          AddRuntimeMessage(GH_RuntimeMessageLevel.Warning, "Input parameter " & p.NickName & " failed to collect data")
          Return
        End If
      Next
      BeforeSolveInstance()
      Try
        SolveAllIterations()
      Catch ex As Exception
        AddRuntimeMessage(GH_RuntimeMessageLevel.Error, "Solution exception:" & ex.Message)
      End Try
      AfterSolveInstance()
    End Sub
    Protected Friend Overridable Sub SolveAllIterations()
      Dim DA As New GH_DataAccess(Me)
      DA.Run(AddressOf SolveInstance)
    End Sub

    Public Overrides Function Write(writer As GH_IWriter) As Boolean
      MyBase.Write(writer)
      For i As Integer = 0 To Params.Input.Count - 1
        Params.Input(i).Write(writer.CreateChunk("param_input", i))
      Next
      Return True
    End Function
    Public Overrides Function Read(reader As GH_IReader) As Boolean
      MyBase.Read(reader)
      For i As Integer = 0 To Params.Input.Count - 1
        If reader.ChunkExists("param_input", i) Then Params.Input(i).Read(reader.FindChunk("param_input", i))
      Next
      Return True
    End Function

    Public Class GH_InputParamManager
      Private ReadOnly m_owner As GH_Component
      Public Sub New(owner As GH_Component)
        m_owner = owner
      End Sub
      Protected ReadOnly Property List As List(Of IGH_Param)
        Get
          Return If(TypeOf Me Is GH_OutputParamManager, m_owner.Params.Output, m_owner.Params.Input)
        End Get
      End Property
      Default Public ReadOnly Property Param(index As Integer) As IGH_Param
        Get
          Return List(index)
        End Get
      End Property
      Public ReadOnly Property ParamCount As Integer
        Get
          Return List.Count
        End Get
      End Property
      Public Function AddParameter(param As IGH_Param, name As String, nickname As String, description As String, access As GH_ParamAccess) As Integer
        param.Name = name : param.NickName = nickname : param.Access = access
        CType(param, GH_DocumentObject).Description = description
        CType(param.Attributes, GH_ParamAttributes).Owner = m_owner
        List.Add(param)
        Return List.Count - 1
      End Function
      Private Function Add(param As IGH_Param, name As String, nickname As String, description As String, access As GH_ParamAccess, defaultValue As Object) As Integer
        Dim index As Integer = AddParameter(param, name, nickname, description, access)
        If defaultValue IsNot Nothing Then param.SetPersistentGoo({defaultValue}, Nothing)
        Return index
      End Function
      Public Sub HideParameter(index As Integer)
        Dim p As Object = List(index)
        p.Hidden = True
      End Sub

      Public Function AddNumberParameter(name As String, nickname As String, description As String, access As GH_ParamAccess, Optional [default] As Object = Nothing) As Integer
        Return Add(New Param_Number(), name, nickname, description, access, [default])
      End Function
      Public Function AddAngleParameter(name As String, nickname As String, description As String, access As GH_ParamAccess, Optional [default] As Object = Nothing) As Integer
        Return Add(New Param_Number() With {.AngleParameter = True}, name, nickname, description, access, [default])
      End Function
      Public Function AddIntegerParameter(name As String, nickname As String, description As String, access As GH_ParamAccess, Optional [default] As Object = Nothing) As Integer
        Return Add(New Param_Integer(), name, nickname, description, access, [default])
      End Function
      Public Function AddBooleanParameter(name As String, nickname As String, description As String, access As GH_ParamAccess, Optional [default] As Object = Nothing) As Integer
        Return Add(New Param_Boolean(), name, nickname, description, access, [default])
      End Function
      Public Function AddColourParameter(name As String, nickname As String, description As String, access As GH_ParamAccess, Optional [default] As Object = Nothing) As Integer
        Return Add(New Param_Colour(), name, nickname, description, access, [default])
      End Function
      Public Function AddTimeParameter(name As String, nickname As String, description As String, access As GH_ParamAccess, Optional [default] As Object = Nothing) As Integer
        Return Add(New Param_Time(), name, nickname, description, access, [default])
      End Function
      Public Function AddVectorParameter(name As String, nickname As String, description As String, access As GH_ParamAccess, Optional [default] As Object = Nothing) As Integer
        Return Add(New Param_Vector(), name, nickname, description, access, [default])
      End Function
      Public Function AddPointParameter(name As String, nickname As String, description As String, access As GH_ParamAccess, Optional [default] As Object = Nothing) As Integer
        Return Add(New Param_Point(), name, nickname, description, access, [default])
      End Function
      Public Function AddPlaneParameter(name As String, nickname As String, description As String, access As GH_ParamAccess, Optional [default] As Object = Nothing) As Integer
        Return Add(New Param_Plane(), name, nickname, description, access, [default])
      End Function
      Public Function AddCurveParameter(name As String, nickname As String, description As String, access As GH_ParamAccess, Optional [default] As Object = Nothing) As Integer
        Return Add(New Param_Curve(), name, nickname, description, access, [default])
      End Function
      Public Function AddGeometryParameter(name As String, nickname As String, description As String, access As GH_ParamAccess, Optional [default] As Object = Nothing) As Integer
        Return Add(New Param_Geometry(), name, nickname, description, access, [default])
      End Function
      Public Function AddSurfaceParameter(name As String, nickname As String, description As String, access As GH_ParamAccess, Optional [default] As Object = Nothing) As Integer
        Return Add(New Param_Surface(), name, nickname, description, access, [default])
      End Function
      Public Function AddBrepParameter(name As String, nickname As String, description As String, access As GH_ParamAccess, Optional [default] As Object = Nothing) As Integer
        Return Add(New Param_Brep(), name, nickname, description, access, [default])
      End Function
      Public Function AddMeshParameter(name As String, nickname As String, description As String, access As GH_ParamAccess, Optional [default] As Object = Nothing) As Integer
        Return Add(New Param_Mesh(), name, nickname, description, access, [default])
      End Function
      Public Function AddBoxParameter(name As String, nickname As String, description As String, access As GH_ParamAccess, Optional [default] As Object = Nothing) As Integer
        Return Add(New Param_Box(), name, nickname, description, access, [default])
      End Function
      Public Function AddRectangleParameter(name As String, nickname As String, description As String, access As GH_ParamAccess, Optional [default] As Object = Nothing) As Integer
        Return Add(New Param_Rectangle(), name, nickname, description, access, [default])
      End Function
      Public Function AddLineParameter(name As String, nickname As String, description As String, access As GH_ParamAccess, Optional [default] As Object = Nothing) As Integer
        Return Add(New Param_Line(), name, nickname, description, access, [default])
      End Function
    End Class

    Public Class GH_OutputParamManager
      Inherits GH_InputParamManager
      Public Sub New(owner As GH_Component)
        MyBase.New(owner)
      End Sub
    End Class
  End Class

  ''' <summary>The host's data access for one solve: walks the branches and items of the inputs.</summary>
  Friend Class GH_DataAccess
    Implements IGH_DataAccess

    Private ReadOnly m_owner As GH_Component
    Private m_branch, m_item, m_iteration As Integer
    Private m_path As New GH_Path(0)
    Private m_graft As Boolean

    Public Sub New(owner As GH_Component)
      m_owner = owner
    End Sub
    Private ReadOnly Property Inputs As List(Of IGH_Param)
      Get
        Return m_owner.Params.Input
      End Get
    End Property

    Public Sub Run(solve As Action(Of IGH_DataAccess))
      Dim branched As List(Of IGH_Param) = Inputs.Where(Function(p) p.Access <> GH_ParamAccess.tree).ToList()
      Dim lead As IGH_Param = branched.OrderByDescending(Function(p) p.VolatileData.PathCount).FirstOrDefault()
      Dim branches As Integer = If(lead Is Nothing, 1, Math.Max(1, lead.VolatileData.PathCount))
      For b As Integer = 0 To branches - 1
        m_branch = b
        m_path = If(lead IsNot Nothing AndAlso lead.VolatileData.PathCount > 0, lead.VolatileData.Paths(Math.Min(b, lead.VolatileData.PathCount - 1)), New GH_Path(0))
        Dim count As Integer = 1
        For Each p As IGH_Param In branched.Where(Function(x) x.Access = GH_ParamAccess.item)
          Dim items As IList = BranchOf(p)
          If items IsNot Nothing Then count = Math.Max(count, items.Count)
        Next
        m_graft = count > 1
        For i As Integer = 0 To count - 1
          m_item = i
          solve(Me)
          m_iteration += 1
        Next
      Next
    End Sub

    Private Function BranchOf(p As IGH_Param) As IList
      Dim tree As IGH_Structure = p.VolatileData
      If tree.PathCount = 0 Then Return Nothing
      Return tree.get_Branch(Math.Min(m_branch, tree.PathCount - 1))
    End Function

    ''' <summary>Turns goo into the asked type: the goo itself, another goo cast from it, or its value cast.</summary>
    Private Function Convert(Of T)(goo As IGH_Goo, ByRef destination As T) As Boolean
      If goo Is Nothing Then Return False
      If GetType(T).IsInstanceOfType(goo) Then destination = CType(CObj(goo), T) : Return True
      If GetType(IGH_Goo).IsAssignableFrom(GetType(T)) AndAlso Not GetType(T).IsAbstract AndAlso Not GetType(T).IsInterface Then
        Dim g As IGH_Goo = CType(Activator.CreateInstance(GetType(T)), IGH_Goo)
        If g.CastFrom(goo) Then destination = CType(g, T) : Return True
      ElseIf goo.CastTo(Of T)(destination) Then
        Return True
      End If
      m_owner.AddRuntimeMessage(GH_RuntimeMessageLevel.Error, String.Format("Data conversion failed from {0} to {1}", goo.TypeName, GetType(T).Name))
      Return False
    End Function

    Public ReadOnly Property Iteration As Integer Implements IGH_DataAccess.Iteration
      Get
        Return m_iteration
      End Get
    End Property
    Public Function GetData(Of T)(index As Integer, ByRef destination As T) As Boolean Implements IGH_DataAccess.GetData
      Dim items As IList = BranchOf(Inputs(index))
      If items Is Nothing OrElse items.Count = 0 Then Return False
      Dim i As Integer = If(Inputs(index).Access = GH_ParamAccess.item, Math.Min(m_item, items.Count - 1), 0)
      Return Convert(CType(items(i), IGH_Goo), destination)
    End Function
    Public Function GetDataList(Of T)(index As Integer, list As List(Of T)) As Boolean Implements IGH_DataAccess.GetDataList
      Dim items As IList = BranchOf(Inputs(index))
      If items Is Nothing OrElse list Is Nothing Then Return False
      For Each goo As IGH_Goo In items
        Dim value As T = Nothing
        If Convert(goo, value) OrElse (goo Is Nothing AndAlso Not GetType(T).IsValueType) Then list.Add(value)
      Next
      Return True
    End Function

    Private Function TargetPath(index As Integer) As GH_Path
      If m_graft AndAlso m_owner.Params.Output(index).Access <> GH_ParamAccess.item Then Return m_path.AppendElement(m_item)
      Return m_path
    End Function
    Public Function ParameterTargetPath(paramIndex As Integer) As GH_Path Implements IGH_DataAccess.ParameterTargetPath
      Return TargetPath(paramIndex)
    End Function
    Public Function ParameterTargetIndex(paramIndex As Integer) As Integer Implements IGH_DataAccess.ParameterTargetIndex
      Return If(m_owner.Params.Output(paramIndex).Access = GH_ParamAccess.item, m_item, 0)
    End Function

    Public Function SetData(paramIndex As Integer, data As Object) As Boolean Implements IGH_DataAccess.SetData
      Dim p As IGH_Param = m_owner.Params.Output(paramIndex)
      p.AddVolatileData(TargetPath(paramIndex), -1, data)
      Return True
    End Function
    Public Function SetDataList(paramIndex As Integer, data As IEnumerable) As Boolean Implements IGH_DataAccess.SetDataList
      Dim p As IGH_Param = m_owner.Params.Output(paramIndex)
      Dim path As GH_Path = TargetPath(paramIndex)
      If data Is Nothing Then Return False
      ' An empty list still makes its (empty) branch.
      If p.VolatileData.get_Branch(path) Is Nothing Then p.AddVolatileData(path, 0, Nothing) : p.VolatileData.get_Branch(path).Clear()
      For Each x As Object In data
        p.AddVolatileData(path, -1, x)
      Next
      Return True
    End Function
    Public Function SetDataTree(paramIndex As Integer, tree As IGH_Structure) As Boolean Implements IGH_DataAccess.SetDataTree
      Dim p As IGH_Param = m_owner.Params.Output(paramIndex)
      If tree Is Nothing Then Return False
      For Each path As GH_Path In tree.Paths
        For Each x As Object In tree.get_Branch(path)
          p.AddVolatileData(path, -1, x)
        Next
      Next
      Return True
    End Function
  End Class
End Namespace
