' Defines a Grasshopper component that rebuilds a plane with its x and y axes optionally reversed
' and optionally exchanged, keeping the origin. SolveInstance copies the axes, applies the
' reversals first and the swap second, and then builds a new plane from the result. Because of
' that rebuild, the z-axis is recomputed from the new x and y instead of being carried over.
Imports Microsoft.VisualBasic
Imports System
Imports Grasshopper.Kernel
Imports Rhino.Geometry
Imports Rhino

Namespace PlaneComponents
    Public Class Component_FlipPlane
        Inherits GH_Component
        ''' <summary>
        ''' Default constructor
        ''' </summary>
        Public Sub New()
            MyBase.New("Flip Plane", "PFlip", "Flip or swap the axes of a plane", "Vector", "Plane")
        End Sub

        Protected Overrides ReadOnly Property Icon() As System.Drawing.Bitmap
            Get
                Return My.Resources.PlaneFlip_24x24
            End Get
        End Property
        ''' <summary>
        ''' Exposure override
        ''' </summary>
        Public Overrides ReadOnly Property Exposure() As GH_Exposure
            Get
                Return GH_Exposure.tertiary Or GH_Exposure.obscure
            End Get
        End Property
        ''' <summary>
        ''' Component id guid
        ''' </summary>
        Public Overrides ReadOnly Property ComponentGuid() As Guid
            Get
                Return New Guid("{C73E1ED0-82A2-40B0-B4DF-8F10E445D60B}")
            End Get
        End Property
        ''' <summary>
        ''' Register all input parameters
        ''' </summary>
        Protected Overrides Sub RegisterInputParams(pManager As GH_Component.GH_InputParamManager)
            pManager.AddPlaneParameter("Plane", "P", "Plane to adjust", GH_ParamAccess.item, Plane.WorldXY)
            pManager.AddBooleanParameter("Reverse X", "X", "Reverse the x-axis direction", GH_ParamAccess.item, False)
            pManager.AddBooleanParameter("Reverse Y", "Y", "Reverse the y-axis direction", GH_ParamAccess.item, False)
            ' Swap defaults to True, so with only a plane connected the component exchanges the
            ' axes.
            pManager.AddBooleanParameter("Swap axes", "S", "Swap the x and y axis directions", GH_ParamAccess.item, True)
        End Sub
        ''' <summary>
        ''' Register all output parameters
        ''' </summary>
        Protected Overrides Sub RegisterOutputParams(pManager As GH_Component.GH_OutputParamManager)
            pManager.AddPlaneParameter("Plane", "P", "Flipped plane", GH_ParamAccess.item)
        End Sub

        ''' <summary>
        ''' SolveInstance
        ''' </summary>
        Protected Overrides Sub SolveInstance(DA As IGH_DataAccess)
            Dim in_plane As Plane = Plane.WorldXY
            Dim r_rvx As Boolean = False
            Dim r_rvy As Boolean = False
            Dim r_swap As Boolean = False
            ' Every input has a default value, so this read fails only when the supplied data
            ' cannot be retrieved.
            If DA.GetData(0, in_plane) AndAlso
               DA.GetData(1, r_rvx) AndAlso
               DA.GetData(2, r_rvy) AndAlso
               DA.GetData(3, r_swap) Then

                Dim org As Point3d = in_plane.Origin
                Dim x_axis As Vector3d = in_plane.XAxis
                Dim y_axis As Vector3d = in_plane.YAxis

                ' Reversals happen before the swap, so X and Y always refer to the incoming axes.
                ' Example: with X and S set, the new x-axis is the old y-axis and the new y-axis
                ' is the reversed old x-axis.
                If r_rvx Then
                    x_axis.Reverse()
                End If
                If r_rvy Then
                    y_axis.Reverse()
                End If
                If r_swap Then
                    Dim valt As Vector3d = x_axis
                    x_axis = y_axis
                    y_axis = valt
                End If
                ' The constructor derives z from x cross y, and each of the three operations flips
                ' that handedness. An odd number of them therefore reverses the normal, while an
                ' even number keeps it. For instance, X together with S gives a quarter turn about
                ' the unchanged normal.
                in_plane = New Plane(org, x_axis, y_axis)
                DA.SetData(0, in_plane)
            End If

        End Sub
    End Class
End Namespace
