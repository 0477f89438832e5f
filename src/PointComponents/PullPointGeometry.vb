Imports Grasshopper.Kernel.Types
Imports Rhino.Geometry

Namespace PointComponents
  ''' <summary>
  ''' The pull that Component_PullPoint and Component_PullPoint_OBSOLETE share: the point on a piece of
  ''' geometry closest to a test point.
  ''' </summary>
  Friend Module PullPointGeometry
    ''' <summary>
    ''' Returns the closest point on whatever a Geometry input holds, or Point3d.Unset when there is
    ''' nothing to pull to (no geometry, invalid geometry or an unknown kind). A box pulls to its
    ''' surface and a rectangle to its outline.
    ''' </summary>
    Friend Function ClosestPoint(testpt As Point3d, geometry As IGH_GeometricGoo) As Point3d
      If geometry Is Nothing OrElse Not geometry.IsValid Then Return Point3d.Unset
      Dim value As Object = geometry.ScriptVariable()
      If TypeOf value Is Box Then value = Brep.CreateFromBox(CType(value, Box))
      If TypeOf value Is Rectangle3d Then value = CType(value, Rectangle3d).ToNurbsCurve()

      If TypeOf value Is Point3d Then Return CType(value, Point3d)
      If TypeOf value Is Plane Then Return CType(value, Plane).ClosestPoint(testpt)
      If TypeOf value Is Line Then Return CType(value, Line).ClosestPoint(testpt, True)
      If TypeOf value Is Curve Then
        Dim t As Double
        If Not CType(value, Curve).ClosestPoint(testpt, t) Then Return Point3d.Unset
        Return CType(value, Curve).PointAt(t)
      End If
      If TypeOf value Is Brep Then Return CType(value, Brep).ClosestPoint(testpt)
      If TypeOf value Is Mesh Then Return CType(value, Mesh).ClosestPoint(testpt)
      Return Point3d.Unset
    End Function
  End Module
End Namespace
