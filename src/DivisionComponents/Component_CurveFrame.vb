Imports Grasshopper.Kernel

Namespace DivisionComponents
''' <summary>
''' Creates a frame at the point of a curve.
''' </summary>
Public Class Component_CurveFrame
    Inherits GH_Component

    ''' <summary>
    ''' Creates a new instance of the curve frame component
    ''' </summary>
    Public Sub New()
        MyBase.New("Curve Frame", "Frame", "Get the curvature frame of a curve at a specified parameter.", "Curve", "Analysis")
    End Sub
    ''' <summary>
    ''' Registers all input parameters.
    ''' </summary>
    Protected Overrides Sub RegisterInputParams(pManager As GH_Component.GH_InputParamManager)
        pManager.AddCurveParameter("Curve", "C", "Curve to evaluate", GH_ParamAccess.item)
        pManager.AddNumberParameter("Parameter", "t", "Parameter on curve domain to evaluate", GH_ParamAccess.item)
    End Sub
    ''' <summary>
    ''' Registers all output parameters.
    ''' </summary>
    Protected Overrides Sub RegisterOutputParams(pManager As GH_Component.GH_OutputParamManager)
        pManager.AddPlaneParameter("Frame", "F", "Curve frame at {t}", GH_ParamAccess.item)
    End Sub
    ''' <summary>
    ''' Solves the component
    ''' </summary>
    Protected Overrides Sub SolveInstance(iData As IGH_DataAccess)
        Dim crv As Rhino.Geometry.Curve = Nothing
        ' NaN as the start value, together with IsValidDouble, keeps an unread or non-finite
        ' parameter from being evaluated.
        Dim t As Double = Double.NaN

        If (iData.GetData(0, crv) AndAlso iData.GetData(1, t) AndAlso Rhino.RhinoMath.IsValidDouble(t)) Then

            Dim crvPlane As Rhino.Geometry.Plane
            ' When FrameAt fails, a fallback frame is built from the tangent and a world axis.
            If (crv.FrameAt(t, crvPlane)) Then
                iData.SetData(0, crvPlane)
            Else

                Dim tangent As Rhino.Geometry.Vector3d = crv.TangentAt(t)

                Dim normal As Rhino.Geometry.Vector3d = Rhino.Geometry.Vector3d.ZAxis
                'Fail condition
                If (tangent.IsParallelTo(normal) <> 0) Then
                    normal = Rhino.Geometry.Vector3d.XAxis
                End If

                ' For example, tangent (0,0,1) crossed with helper (1,0,0) gives (0,1,0), which is
                ' perpendicular to the tangent.
                normal = Rhino.Geometry.Vector3d.CrossProduct(tangent, normal)
                normal.Unitize()
                'New default frame
                crvPlane = New Rhino.Geometry.Plane(crv.PointAt(t), tangent, normal)

                ' Plane X follows the tangent and Y the cross product, so the result always
                ' contains the tangent direction.
                iData.SetData(0, crvPlane)
            End If
        End If
    End Sub
    ''' <summary>
    ''' The exposure of the component
    ''' </summary>
    Public Overrides ReadOnly Property Exposure As GH_Exposure
        Get
            Return GH_Exposure.tertiary Or GH_Exposure.obscure
        End Get
    End Property
    ''' <summary>
    ''' Provides an Icon for the component.
    ''' </summary>
    Protected Overrides ReadOnly Property Icon As System.Drawing.Bitmap
        Get
            Return My.Resources.CurveFrame_24x24
        End Get
    End Property
    ''' <summary>
    ''' Gets the unique ID for this component. Do not change this ID after release.
    ''' </summary>
    Public Overrides ReadOnly Property ComponentGuid As Guid
        Get
            Return New Guid("{6B2A5853-07AA-4329-BA84-0A5D46B51DBD}")
        End Get
    End Property
End Class
End Namespace
