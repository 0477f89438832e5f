' Computes the sun direction for a location and time and outputs it mapped into a given
' orientation plane. From the same direction it derives an elevation angle and an above-horizon
' flag.
Imports Grasshopper
Imports Grasshopper.Kernel
Imports Grasshopper.Kernel.Parameters
Imports Grasshopper.Kernel.Types
Imports Rhino.Geometry

Namespace SolarComponents

Public Class Component_SunVector
  Inherits GH_Component

  Public Sub New()
    MyBase.New("Solar Incidence", "Solar", "Gets the solar incidence vector for a certain time and place", "Vector", "Vector")
  End Sub

  Protected Overrides ReadOnly Property Icon As System.Drawing.Bitmap
    Get
      Return My.Resources.SolarIncidence_24x24
    End Get
  End Property

  Public Overrides ReadOnly Property Exposure As Kernel.GH_Exposure
    Get
      Return GH_Exposure.hidden
    End Get
  End Property

  Public Overrides ReadOnly Property ComponentGuid As Guid
    Get
      Return New Guid("{59E1F848-38D4-4CBF-AD7F-40FFC52ACDF5}")
    End Get
  End Property

  Protected Overrides Sub RegisterInputParams(pManager As GH_Component.GH_InputParamManager)
    pManager.AddParameter(New Param_LatLonLocation(), "Location", "L", "Location on Earth", GH_ParamAccess.item)
    pManager.AddTimeParameter("Time", "T", "Time and date for solar incidence computation", GH_ParamAccess.item)
    pManager.AddPlaneParameter("Orientation", "P", "Local plane (X=East, Y=North)", GH_ParamAccess.item, Plane.WorldXY)
  End Sub

  Protected Overrides Sub RegisterOutputParams(pManager As GH_Component.GH_OutputParamManager)
    pManager.AddVectorParameter("Direction", "D", "Solar incidence vector", GH_ParamAccess.item)
    pManager.AddNumberParameter("Elevation", "E", "Angle between horizon and solar vector", GH_ParamAccess.item)
    pManager.AddBooleanParameter("Horizon", "H", "True if sun is above the horizon", GH_ParamAccess.item)
    pManager.AddColourParameter("Colour", "C", "Colour suggestion", GH_ParamAccess.item)
  End Sub

  Protected Overrides Sub SolveInstance(DA As Kernel.IGH_DataAccess)
    Dim location As GH_LonLatCoordinate = Nothing
    Dim time As New DateTime()
    Dim orientation As New Plane()

    If DA.GetData(Of GH_LonLatCoordinate)(0, location) AndAlso DA.GetData(Of DateTime)(1, time) AndAlso DA.GetData(Of Plane)(2, orientation) Then
      Dim vector As Vector3d = Rhino.Render.Sun.SunDirection(location.Latitude, location.Longitude, time)
      ' After reversal the code treats a downward vector as the sun being up (see the horizon
      ' test), so the output points from the sun toward the ground.
      vector.Reverse()

      ' Elevation is in radians. A straight-down vector is at angle 0 to -Z, which gives π/2; a
      ' horizontal vector gives 0.
      Dim elevation As Double = Math.PI / 2.0 - Vector3d.VectorAngle(vector, -Vector3d.ZAxis)
      DA.SetData(1, elevation)

      ' Elevation and horizon both use the vector before the orientation transform, so they are
      ' measured against world Z.
      Dim horizon As Boolean = vector.Z <= 0.0
      DA.SetData(2, horizon)

      ' This maps world XY onto the orientation plane, so a world X component becomes a component
      ' along the plane's X axis.
      Dim xform As Transform = Transform.PlaneToPlane(Plane.WorldXY, orientation)
      vector.Transform(xform)

      DA.SetData(0, vector)
    End If
  End Sub
End Class

End Namespace
