' Produces one plane on a curve at parameter t. Its X axis follows the curve direction flattened
' onto the world XY plane, so the frame never tilts with the curve's slope. SolveInstance reads
' the curve and the parameter, stops on a non-finite parameter, and builds the plane from three
' things: the point at t, the flattened tangent, and that tangent's perpendicular in XY.
Imports System.Drawing
Imports Rhino
Imports Rhino.DocObjects
Imports Rhino.Geometry
Imports Grasshopper.Kernel
Imports Grasshopper.Kernel.Types
Imports Grasshopper.Kernel.Data

Namespace DivisionComponents
Public Class Component_CurveFrameHorizontal
    Inherits GH_Component

    Public Sub New()
        MyBase.New("Horizontal Frame", "HFrame", "Get a horizontally aligned frame along a curve at a specified parameter.", "Curve", "Analysis")
    End Sub

    Public Overrides ReadOnly Property Exposure As GH_Exposure
        Get
            Return GH_Exposure.tertiary Or GH_Exposure.obscure
        End Get
    End Property

    Protected Overrides ReadOnly Property Icon As System.Drawing.Bitmap
        Get
            Return My.Resources.CurveHorizontalFrame_24x24
        End Get
    End Property

    Public Overrides ReadOnly Property ComponentGuid As System.Guid
        Get
            Return New Guid("{C048AD76-FFCD-43b1-A007-4DD1B2373326}")
        End Get
    End Property

    Protected Overrides Sub RegisterInputParams(pManager As GH_Component.GH_InputParamManager)
        pManager.AddCurveParameter("Curve", "C", "Curve to evaluate", GH_ParamAccess.item)
        pManager.AddNumberParameter("Parameter", "t", "Parameter on curve domain to evaluate", GH_ParamAccess.item)
    End Sub

    Protected Overrides Sub RegisterOutputParams(pManager As GH_Component.GH_OutputParamManager)
        pManager.AddPlaneParameter("Frame", "F", "Horizontal curve frame at {t}", GH_ParamAccess.item)
    End Sub

    Protected Overrides Sub SolveInstance(DA As IGH_DataAccess)
        Dim crv As Curve = Nothing
        Dim t As Double = 0.0
        If Not DA.GetData(0, crv) Then Return
        If Not DA.GetData(1, t) Then Return

        ' Check vitality of {t}
        If Not RhinoMath.IsValidDouble(t) Then Return

        ' Generate plane
        Dim vTan As Vector3d = crv.TangentAt(t)
        ' Dropping Z projects the tangent into XY. A vertical tangent such as (0,0,1) becomes the
        ' zero vector here.
        vTan.Z = 0.0
        ' A zero or vanishing projected tangent cannot be unitized, so the frame falls back to
        ' world X and still gets a usable X axis.
        If Not vTan.Unitize() OrElse vTan.IsTiny(1.0E-32) Then vTan = Vector3d.XAxis
        Dim vNrm As Vector3d = Vector3d.CrossProduct(Vector3d.ZAxis, vTan)
        ' With a unit horizontal X axis and Y = Z×X, the plane normal X×Y equals world Z. For
        ' example, tangent (1,0,0) gives Y = (0,1,0) and normal (0,0,1).
        Dim pln As New Plane(crv.PointAt(t), vTan, vNrm)

        ' Set-up output
        DA.SetData(0, pln)
    End Sub
End Class

End Namespace
