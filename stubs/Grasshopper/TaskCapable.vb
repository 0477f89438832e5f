' Stand-in for Grasshopper.Kernel.GH_TaskCapableComponent(Of T) of the Grasshopper SDK: the solve runs twice,
' first in pre-solve, where each iteration may start a task, then again, where each iteration reads its task's result.
Imports System.Threading
Imports System.Threading.Tasks

Namespace Grasshopper.Kernel
  Public MustInherit Class GH_TaskCapableComponent(Of T)
    Inherits GH_Component

    Protected Sub New(name As String, nickname As String, description As String, category As String, subCategory As String)
      MyBase.New(name, nickname, description, category, subCategory)
    End Sub

    Public Property InPreSolve As Boolean
    Protected ReadOnly Property TaskList As New List(Of Task(Of T))
    Private m_cancel As New CancellationTokenSource()
    Public ReadOnly Property CancelToken As CancellationToken
      Get
        Return m_cancel.Token
      End Get
    End Property

    Protected Friend Overrides Sub SolveAllIterations()
      TaskList.Clear()
      m_cancel = New CancellationTokenSource()
      InPreSolve = True
      MyBase.SolveAllIterations()
      InPreSolve = False
      MyBase.SolveAllIterations()
      TaskList.Clear()
    End Sub

    ''' <summary>The result of the task this iteration started in pre-solve; False when it started none.</summary>
    Protected Function GetSolveResults(access As IGH_DataAccess, ByRef data As T) As Boolean
      Dim i As Integer = access.Iteration
      If i >= TaskList.Count OrElse TaskList(i) Is Nothing Then Return False
      data = TaskList(i).Result
      Return True
    End Function
  End Class
End Namespace
