' Stand-in for Rhino.Collections.Point3dList and Rhino.Geometry.Polyline of RhinoCommon, written from the calls in src/.
Imports Rhino.Geometry

Namespace Rhino.Collections
  Public Class Point3dList
    Inherits List(Of Point3d)
    Public Sub New()
    End Sub
    Public Sub New(initialCapacity As Integer)
      MyBase.New(initialCapacity)
    End Sub
    Public Sub New(collection As IEnumerable(Of Point3d))
      MyBase.New(collection)
    End Sub
    Public ReadOnly Property BoundingBox As BoundingBox
      Get
        Return New BoundingBox(Me)
      End Get
    End Property
    Public Sub Transform(xform As Transform)
      For i As Integer = 0 To Count - 1
        Me(i) = xform * Me(i)
      Next
    End Sub
  End Class
End Namespace

Namespace Rhino.Geometry
  Public Class Polyline
    Inherits Rhino.Collections.Point3dList
    Public Sub New()
    End Sub
    Public Sub New(initialCapacity As Integer)
      MyBase.New(initialCapacity)
    End Sub
    Public Sub New(collection As IEnumerable(Of Point3d))
      MyBase.New(collection)
    End Sub
    Public ReadOnly Property First As Point3d
      Get
        Return Me(0)
      End Get
    End Property
    Public Shadows Function Transform(xform As Transform) As Boolean
      MyBase.Transform(xform)
      Return True
    End Function
    ''' <summary>Removes points that make segments shorter than the tolerance; returns how many went.</summary>
    Public Function DeleteShortSegments(tolerance As Double) As Integer
      Dim removed As Integer = 0
      Dim i As Integer = 1
      While i < Count
        If Me(i - 1).DistanceTo(Me(i)) <= tolerance AndAlso Count > 2 Then
          RemoveAt(If(i = Count - 1, i - 1, i)) : removed += 1
        Else
          i += 1
        End If
      End While
      Return removed
    End Function
  End Class
End Namespace
