' Stand-in for Rhino.RhinoMath of RhinoCommon (the Rhino CAD program's SDK), written from the calls in src/.
Namespace Rhino
  Public NotInheritable Class RhinoMath
    Public Const UnsetValue As Double = -1.23432101234321E+308
    Public Const ZeroTolerance As Double = 2.3283064365386963E-10
    Public Const SqrtEpsilon As Double = 1.490116119385E-08
    Public Const TwoPI As Double = 2.0 * Math.PI
    Public Const HalfPI As Double = 0.5 * Math.PI

    Public Shared Function IsValidDouble(x As Double) As Boolean
      Return x <> UnsetValue AndAlso Not Double.IsNaN(x) AndAlso Not Double.IsInfinity(x)
    End Function

    Public Shared Function ToRadians(degrees As Double) As Double
      Return degrees * Math.PI / 180.0
    End Function

  End Class
End Namespace
