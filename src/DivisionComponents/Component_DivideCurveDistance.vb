' Walks along a curve, placing points whose straight-line distance from the previous point equals
' the given Distance. Each step centres a sphere of that radius at the current point and
' intersects it with the part of the curve not yet walked. The start of that remaining domain then
' moves forward to the accepted hit. Points, tangents and parameters go into parallel lists that
' are written once the walk ends, even when a warning cuts it short.
Imports Grasshopper.Kernel
Imports Grasshopper.Kernel.Types
Imports Rhino.Geometry
Imports Rhino.Geometry.Intersect

Namespace DivisionComponents
''' <summary>
''' Divides a curve by a preset distance
''' </summary>
Public Class Component_DivideCurveDistance
    Inherits GH_Component
    Implements IGH_InitCodeAware

    ''' <summary>
    ''' Creates a new instance of the divide curve distance component
    ''' </summary>
    Public Sub New()
        MyBase.New("Divide Distance", "DivDist", "Divide a curve with a preset distance between points", "Curve", "Division")
    End Sub
    ''' <summary>
    ''' Assigns the init code to the distance input
    ''' </summary>
    Public Sub SetInitCode(code As String) Implements IGH_InitCodeAware.SetInitCode
        MyBase.AssignInitCodeToInputParameter(1, code)
    End Sub
    ''' <summary>
    ''' Registers all input parameters.
    ''' </summary>
    Protected Overrides Sub RegisterInputParams(pManager As GH_Component.GH_InputParamManager)
        pManager.AddCurveParameter("Curve", "C", "Curve to divide", GH_ParamAccess.item)
        pManager.AddNumberParameter("Distance", "D", "Distance between points", GH_ParamAccess.item)
    End Sub
    ''' <summary>
    ''' Registers all output parameters.
    ''' </summary>
    Protected Overrides Sub RegisterOutputParams(pManager As GH_Component.GH_OutputParamManager)
        pManager.AddPointParameter("Points", "P", "Division points", GH_ParamAccess.list)
        pManager.AddVectorParameter("Tangents", "T", "Tangent vectors at division points", GH_ParamAccess.list)
        pManager.AddNumberParameter("Parameters", "t", "Parameter values at division points", GH_ParamAccess.list)
    End Sub
    ''' <summary>
    ''' Solves the component
    ''' </summary>
    Protected Overrides Sub SolveInstance(DA As IGH_DataAccess)
        Dim crv As Curve = Nothing
        Dim distance As Double = Double.NaN
        Dim points As New List(Of GH_Point)
        Dim tangents As New List(Of GH_Vector)
        Dim parameters As New List(Of GH_Number)

        If (DA.GetData(0, crv) AndAlso _
            DA.GetData(1, distance) AndAlso _
            Rhino.RhinoMath.IsValidDouble(distance) _
            ) Then
            ' Zero and negative distances also fall below the tolerance and are rejected here.
            If (distance < GH_Component.DocumentTolerance) Then
                AddRuntimeMessage(GH_RuntimeMessageLevel.Error, "Division distance too small")
                Return
            End If

            ' curveInterval is the unwalked part of the domain; only its start moves, and the
            ' curve itself is never trimmed.
            Dim curveInterval As Interval = crv.Domain()

            points.Add(New GH_Point(crv.PointAt(curveInterval.T0)))
            tangents.Add(New GH_Vector(crv.TangentAt(curveInterval.T0)))
            parameters.Add(New GH_Number(curveInterval.T0))

            ' For a straight curve with domain 0 to 10, parameterised by length, and Distance 3,
            ' hits at 3, 6 and 9 are accepted. From 9 the sphere meets nothing in the interval
            ' from 9 to 10, so the points are at 0, 3, 6 and 9.
            Do
                Dim sphereGeometry As Rhino.Geometry.Sphere = New Rhino.Geometry.Sphere(crv.PointAt(curveInterval.T0), distance)
                Dim sphereSf = sphereGeometry.ToNurbsSurface()

                ' Limiting the search to curveInterval keeps hits behind the current point out of
                ' the results.
                Dim intersectionResult As CurveIntersections = Intersection.CurveSurface(crv, curveInterval, sphereSf, 0.00001, 0.00001)

                ' With no hit, the walk ends without a warning, and a tail shorter than Distance
                ' gets no point.
                If intersectionResult Is Nothing OrElse intersectionResult.Count = 0 Then
                    Exit Do
                End If

                Dim tVal = intersectionResult(0).ParameterA

                ' A hit must lie past the current start; failing that, the second reported hit is
                ' tried before the walk aborts with a warning.
                If (tVal > curveInterval.T0 + 1.0E-60) Then
                    curveInterval.T0 = tVal
                Else
                    If (intersectionResult.Count > 1) Then
                        tVal = intersectionResult(1).ParameterA

                        If (tVal > curveInterval.T0 + 1.0E-60) Then
                            curveInterval.T0 = tVal
                        Else
                            AddRuntimeMessage(GH_RuntimeMessageLevel.Warning, "One of the distance divisions failed on the second attempt. Entire sequence aborted.")
                            Exit Do
                        End If
                    Else
                        AddRuntimeMessage(GH_RuntimeMessageLevel.Warning, "One of the distance divisions failed on the first attempt. Entire sequence aborted.")
                        Exit Do
                    End If
                End If

                ' The loop repeats until the remaining interval is shorter than 1e-8, as when a
                ' hit lands on the domain end.
                points.Add(New GH_Point(crv.PointAt(tVal)))
                tangents.Add(New GH_Vector(crv.TangentAt(tVal)))
                parameters.Add(New GH_Number(tVal))
            Loop While Not curveInterval.Length < 0.00000001

            ' Reached after every exit from the loop, so an aborted walk still outputs the points
            ' it found.
            DA.SetDataList(0, points)
            DA.SetDataList(1, tangents)
            DA.SetDataList(2, parameters)
        End If
    End Sub
    ''' <summary>
    ''' The exposure of the component
    ''' </summary>
    Public Overrides ReadOnly Property Exposure As GH_Exposure
        Get
            Return GH_Exposure.primary Or GH_Exposure.obscure
        End Get
    End Property
    ''' <summary>
    ''' Gets the unique ID for this component. Do not change this ID after release.
    ''' </summary>
    Public Overrides ReadOnly Property ComponentGuid As Guid
        Get
            Return New Guid("{1E531C08-9C80-46d6-8850-1B50D1DAE69F}")
        End Get
    End Property
    ''' <summary>
    ''' Provides an Icon for the component.
    ''' </summary>
    Protected Overrides ReadOnly Property Icon As System.Drawing.Bitmap
        Get
            Return My.Resources.DivideDistance_24x24
        End Get
    End Property
End Class
End Namespace
