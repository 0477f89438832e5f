' Stand-in for Rhino.Render.Sun of RhinoCommon: the sun's direction by the standard low-precision
' solar-position formula (mean anomaly, ecliptic longitude, obliquity, sidereal time).
Imports Rhino.Geometry

Namespace Rhino.Render
  Public Class Sun
    ''' <summary>Unit vector towards the sun, X east, Y north, Z up; a time that is not UTC is taken as local time.</summary>
    Public Shared Function SunDirection(latitude As Double, longitude As Double, [when] As DateTime) As Vector3d
      If [when].Kind = DateTimeKind.Local Then [when] = [when].ToUniversalTime()
      Dim n As Double = ([when] - New DateTime(2000, 1, 1, 12, 0, 0, DateTimeKind.Utc)).TotalDays
      Dim deg As Double = Math.PI / 180.0
      Dim meanLongitude As Double = 280.46 + 0.9856474 * n
      Dim g As Double = (357.528 + 0.9856003 * n) * deg
      Dim lambda As Double = (meanLongitude + 1.915 * Math.Sin(g) + 0.02 * Math.Sin(2 * g)) * deg
      Dim epsilon As Double = (23.439 - 0.0000004 * n) * deg
      Dim rightAscension As Double = Math.Atan2(Math.Cos(epsilon) * Math.Sin(lambda), Math.Cos(lambda))
      Dim declination As Double = Math.Asin(Math.Sin(epsilon) * Math.Sin(lambda))
      Dim siderealDegrees As Double = (280.46061837 + 360.98564736629 * n + longitude) Mod 360.0
      Dim hourAngle As Double = siderealDegrees * deg - rightAscension
      Dim phi As Double = latitude * deg
      Dim east As Double = -Math.Cos(declination) * Math.Sin(hourAngle)
      Dim north As Double = Math.Sin(declination) * Math.Cos(phi) - Math.Cos(declination) * Math.Cos(hourAngle) * Math.Sin(phi)
      Dim up As Double = Math.Sin(declination) * Math.Sin(phi) + Math.Cos(declination) * Math.Cos(hourAngle) * Math.Cos(phi)
      Dim v As New Vector3d(east, north, up)
      v.Unitize()
      Return v
    End Function
  End Class
End Namespace
