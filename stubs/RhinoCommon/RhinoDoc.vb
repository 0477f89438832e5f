' Stand-in for Rhino.RhinoDoc of RhinoCommon: the one active document, its model tolerance, views and objects.
Namespace Rhino
  Public Class RhinoDoc
    Public Shared ReadOnly Property ActiveDoc As New RhinoDoc()
    Public Property ModelAbsoluteTolerance As Double = 0.001
    Public ReadOnly Property Views As New Display.ViewTable()
    Public ReadOnly Property Objects As New DocObjects.Tables.ObjectTable()
  End Class
End Namespace
