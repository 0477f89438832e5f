Imports System
Imports System.Collections
Imports System.Collections.Generic
Imports Grasshopper.Kernel
Imports Rhino.Geometry
Imports Rhino

Namespace PointComponents
    ''' <summary>
    ''' Splits a point into its world x, y and z coordinates.
    ''' </summary>
    Public Class Component_DeconstructPoint
        Inherits GH_Component
        ''' <summary>
        ''' Default constructor
        ''' </summary>
        Public Sub New()
            MyBase.New("Deconstruct", "pDecon", "Deconstruct a point into its component parts.", "Vector", "Point")
        End Sub
        ''' <summary>
        ''' Input parameter registration method.
        ''' </summary>
        Protected Overrides Sub RegisterInputParams(pManager As GH_Component.GH_InputParamManager)
            pManager.AddPointParameter("Point", "P", "Input point", GH_ParamAccess.item)
        End Sub
        ''' <summary>
        ''' Output parameter registration method
        ''' </summary>
        Protected Overrides Sub RegisterOutputParams(pManager As GH_Component.GH_OutputParamManager)
            pManager.AddNumberParameter("X component", "X", "Point {x} component", GH_ParamAccess.item)
            pManager.AddNumberParameter("Y component", "Y", "Point {y} component", GH_ParamAccess.item)
            pManager.AddNumberParameter("Z component", "Z", "Point {z} component", GH_ParamAccess.item)
        End Sub
        ''' <summary>
        ''' Solve instance
        ''' </summary>
        Protected Overrides Sub SolveInstance(DA As IGH_DataAccess)
            Dim pt As Point3d = Point3d.Unset
            ' An unset or invalid point gives no output.
            If DA.GetData(0, pt) AndAlso pt.IsValid Then
                ' Values are world coordinates. No plane is involved.
                Call DA.SetData(0, pt.X)
                Call DA.SetData(1, pt.Y)
                Call DA.SetData(2, pt.Z)
            End If
        End Sub
        ''' <summary>
        ''' Exposure override for this component.
        ''' </summary>
        Public Overrides ReadOnly Property Exposure() As GH_Exposure
            Get
                Return GH_Exposure.primary
            End Get
        End Property

        ''' <summary>
        ''' Provides an Icon for every component that will be visible in the User Interface.
        ''' Icons need to be 24x24 pixels.
        ''' </summary>
        Protected Overrides ReadOnly Property Icon() As System.Drawing.Bitmap
            Get
                Return My.Resources.PointComponents_24x24
            End Get
        End Property

        ''' <summary>
        ''' Gets the unique ID for this component. Do not change this ID after release.
        ''' </summary>
        Public Overrides ReadOnly Property ComponentGuid() As Guid
            Get
                Return New Guid("{9ABAE6B7-FA1D-448c-9209-4A8155345841}")
            End Get
        End Property

        Public Overrides ReadOnly Property Keywords() As IEnumerable(Of String)
            Get
                ' Search keywords for finding this component.
                Return {"XYZ", "Decompose", "Coordinates"}
            End Get
        End Property
    End Class
End Namespace
