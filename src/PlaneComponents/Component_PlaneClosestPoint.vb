Imports System
Imports System.Drawing
Imports System.Collections.Generic
Imports Grasshopper.Kernel
Imports Rhino.Geometry


Namespace PlaneComponents
  ''' <summary>
  ''' Projects a point onto a plane. It reports the result as a world point, as plane coordinates,
  ''' and as a signed distance.
  ''' </summary>
  Public Class Component_PlaneClosestPoint
    Inherits Grasshopper.Kernel.GH_Component
    ''' <summary>
    ''' Initializes a new instance of the Component_PlaneClosestPoint class.
    ''' </summary>
    Public Sub New()
      MyBase.New("Plane Closest Point", _
                 "CP", _
                 "Find the closest point on a plane.", _
                 "Vector", _
                 "Plane")
    End Sub
    ''' <summary>
    ''' Registers all the input parameters for this component.
    ''' </summary>
    Protected Overrides Sub RegisterInputParams(ByVal pManager As GH_Component.GH_InputParamManager)
      pManager.AddPointParameter("Point", "S", "Sample point", GH_ParamAccess.item)
      pManager.AddPlaneParameter("Plane", "P", "Projection plane", GH_ParamAccess.item)
    End Sub
    ''' <summary>
    ''' Registers all the output parameters for this component.
    ''' </summary>
    Protected Overrides Sub RegisterOutputParams(ByVal pManager As GH_Component.GH_OutputParamManager)
      pManager.AddPointParameter("Point", "P", "Projected point", GH_ParamAccess.item)
      pManager.AddPointParameter("UV Point", "uv", "{uv} coordinates of projected point", GH_ParamAccess.item)
      pManager.AddNumberParameter("Distance", "D", "Signed distance between point and plane", GH_ParamAccess.item)

      ' The uv output holds plane coordinates, not world positions. It is hidden so it does not
      ' preview as geometry.
      pManager.HideParameter(1)

    End Sub
    ''' <summary>
    ''' This is the method that actually does the work.
    ''' </summary>
    ''' <param name="DA">The DA object is used to retrieve from inputs and store in outputs.</param>
    Protected Overrides Sub SolveInstance(ByVal DA As Grasshopper.Kernel.IGH_DataAccess)
      Dim P As Point3d = Point3d.Unset
      Dim Pl = Plane.Unset

      If DA.GetData(0, P) Then
        If DA.GetData(1, Pl) Then
          If P.IsValid Then
            If Pl.IsValid Then
              Dim U As Double
              Dim V As Double
              ' U and V are measured from the plane origin along the plane's X and Y axes.
              If Pl.ClosestParameter(P, U, V) = False Then
                AddRuntimeMessage(GH_RuntimeMessageLevel.Error, "Point projection failed")
                Return
              End If
              ' Rebuilding the point from U and V keeps outputs 0 and 1 in agreement.
              DA.SetData(0, Pl.PointAt(U, V))
              ' Plane coordinates are packed as a point with Z = 0. For example, WorldXY and
              ' sample (3,4,7) give uv (3,4,0), projected point (3,4,0) and distance 7.
              DA.SetData(1, New Point3d(U, V, 0))
              ' The distance is positive on the Z-axis side. For example, a sample at (3,4,-7)
              ' gives -7.
              DA.SetData(2, Pl.DistanceTo(P))
            End If
          End If
        End If
      End If
    End Sub

    ''' <summary>
    ''' Gets the Exposure of the component, i.e. where it shows up.
    ''' </summary>
    Public Overrides ReadOnly Property Exposure As GH_Exposure
      Get
        Return GH_Exposure.tertiary
      End Get
    End Property
    ''' <summary>
    ''' Gets the icon of the component.
    ''' </summary>
    Protected Overrides ReadOnly Property Icon As System.Drawing.Bitmap
      Get
        Return My.Resources.PlaneClosestPoint_24x24
      End Get
    End Property
    ''' <summary>
    ''' Gets the globally unique ID of this component.
    ''' </summary>
    Public Overrides ReadOnly Property ComponentGuid As System.Guid
      Get
        Return New Guid("{B075C065-EFDA-4c9f-9CC9-288362B1B4B9}")
      End Get
    End Property
    ''' <summary>
    ''' These extra search terms let users find the component by typing them.
    ''' </summary>
    Public Overrides ReadOnly Property Keywords As System.Collections.Generic.IEnumerable(Of System.String)
      Get
        Return {"CP", "Nearest"}
      End Get
    End Property
  End Class
End Namespace
