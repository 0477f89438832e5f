' Defines a Grasshopper component that reorients a plane so its z-axis points along a given normal
' while its origin stays where it was. SolveInstance reads the plane and the normal. A zero-length
' normal passes the input plane through unchanged with a remark. Any other normal produces a
' rotation about the origin that carries the current z-axis onto the normal, and that rotation is
' applied to the whole frame so the x and y axes turn with it.
Imports System
Imports Grasshopper.Kernel
Imports Rhino
Imports Rhino.Geometry

Namespace PlaneComponents
    Public Class Component_AdjustPlane
        Inherits GH_Component

        ''' <summary>
        ''' Create a new Adjust Plane GH component
        ''' </summary>
        Public Sub New()
            MyBase.New("Adjust Plane", "PAdjust", "Adjust a plane to match a new normal direction", "Vector", "Plane")
        End Sub

        Protected Overrides ReadOnly Property Icon() As System.Drawing.Bitmap
            Get
                Return My.Resources.AdjustPlane_24x24
            End Get
        End Property

        Public Overrides ReadOnly Property Exposure() As GH_Exposure
            Get
                Return GH_Exposure.tertiary Or GH_Exposure.obscure
            End Get
        End Property

        Public Overrides ReadOnly Property ComponentGuid() As Guid
            Get
                Return New Guid("{9CE34996-D8C6-40d3-B442-1A7C8C093614}")
            End Get
        End Property

        Protected Overrides Sub RegisterInputParams(pManager As GH_Component.GH_InputParamManager)
            pManager.AddPlaneParameter("Plane", "P", "Plane to adjust", GH_ParamAccess.item)
            ' The normal defaults to the world z-axis, so with nothing connected a plane already
            ' facing world z comes out unchanged.
            pManager.AddVectorParameter("Normal", "N", "New plane z-axis direction", GH_ParamAccess.item, Vector3d.ZAxis)
        End Sub
        Protected Overrides Sub RegisterOutputParams(pManager As GH_Component.GH_OutputParamManager)
            pManager.AddPlaneParameter("Plane", "P", "Adjusted plane", GH_ParamAccess.item)
        End Sub
        Protected Overrides Sub SolveInstance(DA As IGH_DataAccess)

            Dim in_plane As Plane = Plane.WorldXY
            Dim in_normal As Vector3d = Vector3d.ZAxis
            If DA.GetData(0, in_plane) AndAlso
                DA.GetData(1, in_normal) Then

                ' A zero vector gives no direction to rotate toward, so the plane is output as it
                ' came in instead of producing no result.
                If in_normal.IsZero Then
                    Me.AddRuntimeMessage(GH_RuntimeMessageLevel.Remark, "Normal vector cannot be zero-length")
                    DA.SetData(0, in_plane)
                    Return
                End If

                Dim xform As Transform
                ' The rotation between two vectors turns the first onto the second about the given
                ' centre, and centring it on the origin keeps the origin fixed. Example: world XY
                ' with normal (1,0,0) turns about the y-axis, giving a z-axis of (1,0,0) and an
                ' x-axis of (0,0,-1).
                xform = Transform.Rotation(in_plane.ZAxis, in_normal, in_plane.Origin)
                in_plane.Transform(xform)
                DA.SetData(0, in_plane)

            End If
        End Sub
    End Class
End Namespace
