' Stand-in for Grasshopper.Kernel.Data (GH_Path, IGH_Structure, GH_Structure(Of T)) of the Grasshopper SDK:
' a data tree, branches of items under paths of integers, in the order they were made.
Imports Grasshopper.Kernel.Types

Namespace Grasshopper.Kernel.Data
  Public Class GH_Path
    Implements IComparable(Of GH_Path)

    Private ReadOnly m_indices As Integer()

    Public Sub New()
      Me.New(0)
    End Sub
    Public Sub New(ParamArray args As Integer())
      m_indices = CType(args.Clone(), Integer())
    End Sub
    Public Sub New(other As GH_Path)
      Me.New(other.Indices)
    End Sub
    Public ReadOnly Property Indices As Integer()
      Get
        Return CType(m_indices.Clone(), Integer())
      End Get
    End Property
    Public ReadOnly Property Length As Integer
      Get
        Return m_indices.Length
      End Get
    End Property
    Default Public ReadOnly Property Item(index As Integer) As Integer
      Get
        Return m_indices(index)
      End Get
    End Property
    Public Function AppendElement(index As Integer) As GH_Path
      Return New GH_Path(m_indices.Concat({index}).ToArray())
    End Function
    Public Overrides Function ToString() As String
      Return "{" & String.Join(";", m_indices) & "}"
    End Function
    Public Overrides Function Equals(obj As Object) As Boolean
      Return TypeOf obj Is GH_Path AndAlso CType(obj, GH_Path).ToString() = ToString()
    End Function
    Public Overrides Function GetHashCode() As Integer
      Return ToString().GetHashCode()
    End Function
    Public Function CompareTo(other As GH_Path) As Integer Implements IComparable(Of GH_Path).CompareTo
      For i As Integer = 0 To Math.Min(Length, other.Length) - 1
        If m_indices(i) <> other.m_indices(i) Then Return m_indices(i).CompareTo(other.m_indices(i))
      Next
      Return Length.CompareTo(other.Length)
    End Function
  End Class

  Public Interface IGH_Structure
    ReadOnly Property Paths As IList(Of GH_Path)
    ReadOnly Property PathCount As Integer
    ReadOnly Property DataCount As Integer
    ReadOnly Property IsEmpty As Boolean
    Function get_Branch(path As GH_Path) As IList
    Function get_Branch(index As Integer) As IList
    Sub Clear()
    Function AllData(skipNulls As Boolean) As IEnumerable(Of IGH_Goo)
  End Interface

  Public Class GH_Structure(Of T As IGH_Goo)
    Implements IGH_Structure

    Private ReadOnly m_paths As New List(Of GH_Path)
    Private ReadOnly m_branches As New Dictionary(Of GH_Path, List(Of T))

    Public Sub New()
    End Sub
    ''' <summary>A copy; with shallowCopy False each item is duplicated.</summary>
    Public Sub New(other As GH_Structure(Of T), shallowCopy As Boolean)
      For Each p As GH_Path In other.m_paths
        AppendRange(other.m_branches(p).Select(Function(x) If(shallowCopy OrElse x Is Nothing, x, CType(x.Duplicate(), T))), p)
      Next
    End Sub

    Public ReadOnly Property Paths As IList(Of GH_Path) Implements IGH_Structure.Paths
      Get
        Return m_paths.AsReadOnly()
      End Get
    End Property
    Public ReadOnly Property PathCount As Integer Implements IGH_Structure.PathCount
      Get
        Return m_paths.Count
      End Get
    End Property
    Public ReadOnly Property DataCount As Integer Implements IGH_Structure.DataCount
      Get
        Return m_branches.Values.Sum(Function(b) b.Count)
      End Get
    End Property
    Public ReadOnly Property IsEmpty As Boolean Implements IGH_Structure.IsEmpty
      Get
        Return DataCount = 0
      End Get
    End Property
    Public ReadOnly Property Branch(path As GH_Path) As List(Of T)
      Get
        Dim b As List(Of T) = Nothing
        m_branches.TryGetValue(path, b)
        Return b
      End Get
    End Property
    Public ReadOnly Property Branch(index As Integer) As List(Of T)
      Get
        Return m_branches(m_paths(index))
      End Get
    End Property
    Private Function get_BranchList(path As GH_Path) As IList Implements IGH_Structure.get_Branch
      Return Branch(path)
    End Function
    Private Function get_BranchList(index As Integer) As IList Implements IGH_Structure.get_Branch
      Return Branch(index)
    End Function
    Public ReadOnly Property FirstItem(filter_nulls As Boolean) As T
      Get
        For Each x As T In AllData(filter_nulls)
          Return x
        Next
        Return Nothing
      End Get
    End Property
    Public ReadOnly Property DataItem(index As Integer) As T
      Get
        Return AllData(False).ElementAt(index)
      End Get
    End Property

    Public Function EnsurePath(path As GH_Path) As List(Of T)
      If Not m_branches.ContainsKey(path) Then
        m_paths.Add(path)
        m_branches(path) = New List(Of T)
      End If
      Return m_branches(path)
    End Function
    Public Function EnsurePath(ParamArray indices As Integer()) As List(Of T)
      Return EnsurePath(New GH_Path(indices))
    End Function
    Public Sub Append(data As T)
      Append(data, New GH_Path(0))
    End Sub
    Public Sub Append(data As T, path As GH_Path)
      EnsurePath(path).Add(data)
    End Sub
    Public Sub AppendRange(data As IEnumerable(Of T))
      AppendRange(data, New GH_Path(0))
    End Sub
    Public Sub AppendRange(data As IEnumerable(Of T), path As GH_Path)
      EnsurePath(path).AddRange(data)
    End Sub
    Public Sub Insert(data As T, path As GH_Path, index As Integer)
      Dim b As List(Of T) = EnsurePath(path)
      While b.Count < index
        b.Add(Nothing)
      End While
      If index < b.Count Then b(index) = data Else b.Add(data)
    End Sub
    Public Sub MergeStructure(other As GH_Structure(Of T))
      For Each p As GH_Path In other.m_paths
        AppendRange(other.m_branches(p), p)
      Next
    End Sub
    Public Sub Clear() Implements IGH_Structure.Clear
      m_paths.Clear()
      m_branches.Clear()
    End Sub
    Public Function AllData(skipNulls As Boolean) As IEnumerable(Of T)
      Return m_paths.SelectMany(Function(p) m_branches(p)).Where(Function(x) Not skipNulls OrElse x IsNot Nothing).ToList()
    End Function
    Private Function AllGoo(skipNulls As Boolean) As IEnumerable(Of IGH_Goo) Implements IGH_Structure.AllData
      Return AllData(skipNulls).Cast(Of IGH_Goo)()
    End Function
    Public Overrides Function ToString() As String
      Return String.Format("Tree ({0} branches, {1} items)", PathCount, DataCount)
    End Function
  End Class
End Namespace
