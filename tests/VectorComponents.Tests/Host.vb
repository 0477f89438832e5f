Imports System.IO
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>Runs the example's start path: the library loaded as the host does, one component solved.</summary>
Public Module Host
  Public Function Solve(ParamArray args As String()) As String
    Dim out As New StringWriter()
    Dim code As Integer = Example.Runner.Run(args, out)
    Assert.True(code = 0, out.ToString())
    Return out.ToString()
  End Function

  ''' <summary>The printed items of one output, "{path}[index] value" each.</summary>
  Public Function Items(text As String, output As String) As List(Of String)
    Dim lines As String() = text.Replace(vbCr, "").Split(CChar(vbLf))
    Dim start As Integer = Array.FindIndex(lines, Function(l) l.StartsWith(output & " ("))
    Assert.True(start >= 0, "no output " & output & " in" & vbLf & text)
    Return lines.Skip(start + 1).TakeWhile(Function(l) l.StartsWith("  ")).Select(Function(l) l.Trim()).ToList()
  End Function

  ''' <summary>The values of one output, in order.</summary>
  Public Function Values(text As String, output As String) As List(Of String)
    Return Items(text, output).Select(Function(l) l.Substring(l.IndexOf(" "c) + 1)).ToList()
  End Function
End Module
