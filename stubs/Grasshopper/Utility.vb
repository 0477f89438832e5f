' Stand-in for Grasshopper.Utility of the Grasshopper SDK, written from the calls in src/.
Namespace Grasshopper
  Public NotInheritable Class Utility
    ''' <summary>a when the condition holds, else b.</summary>
    Public Shared Function TernaryIf(Of T)(condition As Boolean, a As T, b As T) As T
      Return If(condition, a, b)
    End Function
  End Class
End Namespace
