' Builds a hexagonal grid of cells around the origin of a base plane. For each cell it outputs the
' six corner points, an outline and a center plane. SolveInstance places the central cell first.
' For each further ring it builds a larger vertical guide hexagon, divides it into points and
' places one cell at each of them. AddHexagonToLists appends every placed cell to the three output
' lists together, so index k of the outlines and centers is the same cell, and its corners sit at
' 6k to 6k + 5 in the point list.
Imports System.Drawing
Imports Grasshopper.Kernel
Imports Grasshopper.Kernel.Types
Imports Rhino.Geometry
Namespace PointComponents
    Public Class Component_PointGridHexagonal_OBSOLETE
        Inherits GH_Component

        Public Sub New()
            MyBase.New("Grid Hexagonal [OBSOLETE]", "HexGrid", "Generate a hexagonal grid of points.", "Vector", "Point")
        End Sub
        Public Overrides ReadOnly Property Exposure As GH_Exposure
            Get
                Return GH_Exposure.hidden
            End Get
        End Property
        Protected Overrides Sub RegisterInputParams(pManager As GH_InputParamManager)
            pManager.AddPlaneParameter("Base plane", "P", "Base plane of point grid", GH_ParamAccess.item, Plane.WorldXY)
            pManager.AddIntegerParameter("Radius", "R", "Radius (in grid cells) of the grid.", GH_ParamAccess.item, 3)
            pManager.AddNumberParameter("Grid Size", "S", "Distance between points", GH_ParamAccess.item, 1.0)
        End Sub
        Protected Overrides Sub RegisterOutputParams(pManager As GH_OutputParamManager)
            pManager.AddPointParameter("Grid", "G", "Resulting point grid", GH_ParamAccess.list)
            pManager.AddCurveParameter("Cells", "C", "Cell outlines of the grid", GH_ParamAccess.list)
            pManager.AddPlaneParameter("Centers", "M", "Center plane for each cell", GH_ParamAccess.list)
            pManager.HideParameter(2)
        End Sub

        Protected Overrides Sub SolveInstance(iData As IGH_DataAccess)
            Dim iBase As Plane = Plane.Unset
            Dim ir As Integer
            Dim iSize As Double

            ' Nothing is output unless all inputs are read and the plane is valid. A radius of
            ' zero also produces no output, and a negative radius is used by its absolute value.
            If iData.GetData(0, iBase) AndAlso iData.GetData(1, ir) AndAlso iData.GetData(2, iSize) AndAlso iBase.IsValid AndAlso ir <> 0 Then
                Dim r As Integer = Math.Abs(ir)
                Dim point_grid As New List(Of GH_Point)
                Dim grid_cells As New List(Of GH_Curve)
                Dim grid_centers As New List(Of GH_Plane)

                ' This single GH_Hexagon instance is repositioned for every cell, and its data is
                ' added to the lists right after each placement.
                Dim oHex As New GH_Hexagon
                oHex.HorizontalHexagon(iBase, Point3d.Origin, iSize)
                AddHexagonToLists(oHex, point_grid, grid_cells, grid_centers)

                If r > 1 Then
                    For i As Integer = 2 To r
                        ' For ring i the guide hexagon grows by three cell sizes per ring: i = 2
                        ' with size 1 gives w = 3 and h = 3 * tan(30°) ≈ 1.732.
                        Dim w As Double = 3 * (i - 1) * iSize
                        Dim h As Double = w * Math.Tan(Math.PI / 6) '30 degrees in radians
                        Dim d2 As New GH_Hexagon
                        d2.VerticalHexagon(iBase, Point3d.Origin, h)
                        ' Dividing with i - 1 makes the number of guide points, and so of cells,
                        ' grow with the ring number.
                        Dim lst As List(Of Point3d) = d2.Divide((i - 1))
                        For Each pt As Point3d In lst
                            Dim u, v As Double
                            ' The cell position is passed as the guide point's u, v parameters on
                            ' the base plane with zero height, not as the world point itself.
                            iBase.ClosestParameter(pt, u, v)
                            oHex.HorizontalHexagon(iBase, New Point3d(u, v, 0), iSize)
                            AddHexagonToLists(oHex, point_grid, grid_cells, grid_centers)
                        Next
                    Next
                End If

                iData.SetDataList(0, point_grid)
                iData.SetDataList(1, grid_cells)
                iData.SetDataList(2, grid_centers)
            End If
        End Sub

        ''' <summary>
        ''' Reads corner indices 0 to 5 of hex, so hex must already have been placed by one of its
        ''' positioning calls.
        ''' </summary>
        Protected Sub AddHexagonToLists(hex As GH_Hexagon, hex_pt As List(Of GH_Point), hex_cl As List(Of GH_Curve), hex_fr As List(Of GH_Plane))
            For i As Integer = 0 To 5
                hex_pt.Add(New GH_Point(hex(i)))
            Next
            hex_cl.Add(New GH_Curve(New PolylineCurve(hex.Hexagon)))
            hex_fr.Add(New GH_Plane(hex.BasePlane))
        End Sub

        Public Overrides ReadOnly Property ComponentGuid As Guid
            Get
                Return New Guid("{8CE6A747-6D36-4bd4-8AF0-9A1081DF417D}")
            End Get
        End Property
    End Class
End Namespace
