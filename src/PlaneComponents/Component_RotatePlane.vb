' Defines a Grasshopper component that rotates a plane about its own z-axis, through its origin,
' by a given angle. The angle input can be switched to degrees in the interface. SolveInstance
' reads that switch into a field on the first iteration of each solution, and on every iteration
' converts the angle to radians before rotating.
Imports System
Imports Grasshopper.Kernel
Imports Rhino
Imports Rhino.Geometry

Namespace PlaneComponents
    Public Class Component_RotatePlane
        Inherits GH_Component

#Region "Constructors"

        ''' <summary>
        ''' Default constructor
        ''' </summary>
        Public Sub New()
            MyBase.New("Rotate Plane", "PRot", "Perform plane rotation around plane z-axis", "Vector", "Plane")
        End Sub

#End Region

#Region "Overrides"

        ''' <summary>
        ''' Exposure override
        ''' </summary>
        Public Overrides ReadOnly Property Exposure() As GH_Exposure
            Get
                Return GH_Exposure.tertiary
            End Get
        End Property

        Public Overrides ReadOnly Property ComponentGuid() As Guid
            Get
                Return New Guid("{F6F14B09-6497-4564-8403-09E4EB5A6B82}")
            End Get
        End Property
        ''' <summary>
        ''' Icon
        ''' </summary>
        Protected Overrides ReadOnly Property Icon() As System.Drawing.Bitmap
            Get
                Return My.Resources.RotatePlane_24x24
            End Get
        End Property
        ''' <summary>
        ''' Register all input parameters
        ''' </summary>
        Protected Overrides Sub RegisterInputParams(pManager As GH_Component.GH_InputParamManager)
            pManager.AddPlaneParameter("Plane", "P", "Plane to rotate", GH_ParamAccess.item)
            pManager.AddAngleParameter("Angle", "A", "Rotation (counter clockwise) around plane z-axis in radians", GH_ParamAccess.item)
        End Sub
        ''' <summary>
        ''' Register all output parameters
        ''' </summary>
        Protected Overrides Sub RegisterOutputParams(pManager As GH_Component.GH_OutputParamManager)
            pManager.AddPlaneParameter("Plane", "P", "Rotated plane", GH_ParamAccess.item)
        End Sub

        ''' <summary>
        ''' Holds the angle input's degrees setting for the current solution. It is refreshed only
        ''' when Iteration is 0, so later iterations rely on the first having run.
        ''' </summary>
        Private m_degrees As Boolean
        ''' <summary>
        ''' SolveInstance
        ''' </summary>
        Protected Overrides Sub SolveInstance(DA As IGH_DataAccess)
            If DA.Iteration = 0 Then
                ' Reading the setting once per solution avoids repeating the cast and lookup for
                ' every data item.
                m_degrees = CType(Params.Input(1), Parameters.Param_Number).UseDegrees
            End If

            Dim in_plane As Plane = Plane.Unset
            Dim in_angle As Double = Double.NaN
            ' An Unset plane or a NaN or infinite angle leaves this iteration without output.
            If DA.GetData(0, in_plane) AndAlso
               DA.GetData(1, in_angle) AndAlso
               in_plane.IsValid AndAlso
               RhinoMath.IsValidDouble(in_angle) Then
                ' Example: 90 with degrees enabled becomes pi/2, a quarter turn.
                If m_degrees Then in_angle = RhinoMath.ToRadians(in_angle)
                ' A positive angle turns the x-axis toward the y-axis, which is counterclockwise
                ' when seen from the tip of the z-axis.
                in_plane.Rotate(in_angle, in_plane.ZAxis, in_plane.Origin)
                DA.SetData(0, in_plane)
            End If
        End Sub

#End Region

    End Class
End Namespace
