' Defines the superseded point-construction component, which places x, y and z coordinates in a
' coordinate-system plane instead of world space. Its exposure keeps it off the toolbar. Its
' ComponentGuid is the id that Upgrader_ConstructPoint names as UpgradeFrom, and that upgrader
' replaces it with one of the newer point components.
Imports System
Imports System.Linq
Imports Grasshopper
Imports Grasshopper.Kernel
Imports Grasshopper.Kernel.Types
Imports Rhino.Geometry
Imports Rhino


Namespace PointComponents

    ''' <summary>
    ''' ConstructPoint component
    ''' </summary>
    Public Class Component_ConstructPoint_OBSOLETE
        Inherits GH_Component

        ''' <summary>
        ''' Constructor
        ''' </summary>
        Public Sub New()
            MyBase.New("Construct Point", "Pt", "Construct a point from individual coordinates.", "Vector", "Point")
        End Sub

        ''' <summary>
        ''' Input parameter registration method.
        ''' </summary>
        Protected Overrides Sub RegisterInputParams(pManager As GH_Component.GH_InputParamManager)
            pManager.AddNumberParameter("X coordinate", "X", "{x} coordinate", GH_ParamAccess.item, 0.0)
            pManager.AddNumberParameter("Y coordinate", "Y", "{y} coordinate", GH_ParamAccess.item, 0.0)
            pManager.AddNumberParameter("Z coordinate", "Z", "{z} coordinate", GH_ParamAccess.item, 0.0)
            ' The plane defaults to world XY, and its preview is hidden so the plane is not drawn
            ' in the viewport.
            pManager.AddPlaneParameter("System", "S", "Coordinate system for point", GH_ParamAccess.item, Plane.WorldXY)
            pManager.HideParameter(3)
        End Sub

        ''' <summary>
        ''' Output parameter registration method
        ''' </summary>
        Protected Overrides Sub RegisterOutputParams(pManager As GH_Component.GH_OutputParamManager)
            pManager.AddPointParameter("Point", "Pt", "Point coordinate", GH_ParamAccess.item)
        End Sub

        ''' <summary>
        ''' Solve instance method
        ''' </summary>
        Protected Overrides Sub SolveInstance(DA As IGH_DataAccess)
            Dim x As Double = Double.NaN
            Dim y As Double = Double.NaN
            Dim z As Double = Double.NaN
            Dim pln As Plane = Plane.WorldXY
            ' The plane is read only after all three coordinates succeed, and a failed read at any
            ' stage leaves no output.
            If DA.GetData(0, x) AndAlso DA.GetData(1, y) AndAlso DA.GetData(2, z) Then
                If DA.GetData(3, pln) Then
                    If RhinoMath.IsValidDouble(x) AndAlso RhinoMath.IsValidDouble(y) AndAlso RhinoMath.IsValidDouble(z) AndAlso
                        pln.IsValid Then
                        ' PointAt adds x, y and z times the plane's axes to its origin. Example: a
                        ' plane at (1,0,0) with world axes and coordinates (2,3,4) gives (3,3,4).
                        ' With world XY the result equals the plain point, which is why the
                        ' upgrader can drop a default plane.
                        DA.SetData(0, pln.PointAt(x, y, z))
                    End If
                End If
            End If
        End Sub

        Public Overrides ReadOnly Property Exposure() As GH_Exposure
            Get
                Return GH_Exposure.hidden Or GH_Exposure.obscure
            End Get
        End Property

        Protected Overrides ReadOnly Property Icon() As System.Drawing.Bitmap
            Get
                Return My.Resources.PointFromXYZ_24x24
            End Get
        End Property

        Public Overrides ReadOnly Property ComponentGuid() As Guid
            Get
                Return New Guid("{8A5AAE11-8775-4ee5-B4FC-DB3A1BD89C2F}")
            End Get
        End Property
    End Class

End Namespace
