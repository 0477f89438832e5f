' Defines a Grasshopper component that builds a closed polygon in a plane from the lines where a
' set of bounding planes cut that plane. SolveInstance intersects each bounding plane with the
' region plane, then estimates a size from how far the pairwise line crossings lie from the
' origin. The lines are then projected into the region plane's own 2D coordinates and used one by
' one to slice a Voronoi Cell2 created around the 2D origin with that size. Finally, the resulting
' polyline is mapped back into 3D on the region plane.
Imports System
Imports System.Collections.Generic
Imports System.Linq
Imports Grasshopper
Imports Grasshopper.Kernel
Imports Grasshopper.Kernel.Types
Imports Rhino.Geometry
Imports Rhino.Geometry.Intersect
Imports Rhino
Imports Grasshopper.Kernel.Geometry

Namespace PlaneComponents
    Public Class Component_PlaneSliceRegion
        Inherits GH_Component

        ''' <summary>
        ''' Constructor
        ''' </summary>
        Public Sub New()
            MyBase.New("Plane Region", "PlReg", "Create a bounded region from intersecting planes.", "Intersect", "Mathematical")
        End Sub

        ''' <summary>
        ''' Input parameter registration method.
        ''' </summary>
        Protected Overrides Sub RegisterInputParams(pManager As GH_Component.GH_InputParamManager)
            pManager.AddPlaneParameter("Plane", "P", "Region plane and origin", GH_ParamAccess.item, Plane.WorldXY)
            pManager.AddPlaneParameter("Bounds", "B", "Region bounding planes", GH_ParamAccess.list)
        End Sub

        ''' <summary>
        ''' Output parameter registration method
        ''' </summary>
        Protected Overrides Sub RegisterOutputParams(pManager As GH_Component.GH_OutputParamManager)
            pManager.AddCurveParameter("Region", "R", "Bounded region", GH_ParamAccess.item)
        End Sub

        Public Overrides ReadOnly Property Exposure() As GH_Exposure
            Get
                Return GH_Exposure.secondary Or GH_Exposure.obscure
            End Get
        End Property

        Protected Overrides ReadOnly Property Icon() As System.Drawing.Bitmap
            Get
                Return My.Resources.PlaneRegion_24x24
            End Get
        End Property

        Public Overrides ReadOnly Property ComponentGuid() As Guid
            Get
                Return New Guid("{80E3614A-25AE-43E7-BB0A-760E68ADE864}")
            End Get
        End Property

        ''' <summary>
        ''' Solve instance method
        ''' </summary>
        Protected Overrides Sub SolveInstance(DA As IGH_DataAccess)

            Dim region_plane As Plane = Plane.Unset
            Dim bounds As New List(Of Plane)
            If Not DA.GetData(0, region_plane) Then Return
            If Not DA.GetDataList(1, bounds) Then Return
            If Not region_plane.IsValid Then Return

            ' Crossings farther than this from the origin are left out of the size estimate.
            Dim BIG_SCALE As Double = 10000000000.0

            Dim intersections As New List(Of Line)()
            For i As Integer = 0 To bounds.Count - 1
                If Not bounds(i).IsValid Then Continue For
                Dim l As Line
                ' Planes parallel to the region plane have no intersection line and so contribute
                ' nothing.
                If Intersection.PlanePlane(region_plane, bounds(i), l) Then
                    intersections.Add(l)
                End If
            Next

            ' Starting at 10 gives the cell a minimum size, which then grows to the distance of
            ' the farthest crossing that passes the cap.
            Dim scale As Double = 10
            For i As Integer = 0 To intersections.Count - 2
                For j As Integer = i + 1 To intersections.Count - 1
                    Dim ta As Double, tb As Double
                    Intersection.LineLine(intersections(i), intersections(j), ta, tb)
                    Dim a As Point3d = intersections(i).PointAt(ta)
                    Dim b As Point3d = intersections(j).PointAt(tb)
                    ' Both lines lie in the region plane, so where they cross, the two closest
                    ' points coincide and their midpoint is the crossing itself.
                    Dim midpt As Point3d = (0.5 * (a + b))
                    Dim dist As Double = region_plane.Origin.DistanceTo(midpt)
                    If dist > BIG_SCALE Then Continue For
                    scale = Math.Max(scale, dist)
                Next
            Next

            'Check to see if we will create a degenerate voronoi
            If intersections.Count < 3 Then
                ' At least three lines are needed to enclose a bounded polygon in a plane, so
                ' fewer produces a warning and no output.
                AddRuntimeMessage(GH_RuntimeMessageLevel.Warning, "At least 3 valid intersections are needed to create a planar region")
                Return
            End If

            ''Project intersections to region plane and re-cast them as Line2
            Dim biscts2d As New List(Of Line2)
            For Each biscts As Line In intersections
                Dim pta1 As Double = 0.0
                Dim ptb1 As Double = 0.0
                Dim pta2 As Double = 0.0
                Dim ptb2 As Double = 0.0
                ' ClosestParameter returns the local u,v of each endpoint, so the Line2 lives in
                ' the plane's coordinate system with the plane origin at (0,0).
                region_plane.ClosestParameter(biscts.From, pta1, ptb1)
                region_plane.ClosestParameter(biscts.[To], pta2, ptb2)
                biscts2d.Add(New Line2(pta1, ptb1, pta2, ptb2))
            Next

            ' Node2(0,0) is the region plane's origin in these local coordinates, and scale comes
            ' from the crossing distances above.
            Dim diagram As New Voronoi.Cell2(New Node2(0.0, 0.0), scale)
            For Each biscts As Line2 In biscts2d
                diagram.Slice(biscts)
            Next
            Dim newcrv As Polyline = diagram.ToPolyline()
            ' Fewer than four points cannot describe a closed triangle (three corners plus the
            ' repeated start), so such results are dropped.
            If newcrv Is Nothing OrElse newcrv.Count < 4 Then Return
            ' Mapping from world XY sends each local (u,v,0) to the origin plus u times the x-axis
            ' plus v times the y-axis, which reverses the projection above.
            newcrv.Transform(Transform.PlaneToPlane(Plane.WorldXY, region_plane))
            DA.SetData(0, newcrv)
        End Sub

    End Class
End Namespace
