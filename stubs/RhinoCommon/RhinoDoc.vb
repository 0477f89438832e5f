' Stand-in for Rhino.RhinoDoc of RhinoCommon: the one active document and its model tolerance.
Namespace Rhino
  Public Class RhinoDoc
    Public Shared ReadOnly Property ActiveDoc As New RhinoDoc()
    Public Property ModelAbsoluteTolerance As Double = 0.001
  End Class
End Namespace
