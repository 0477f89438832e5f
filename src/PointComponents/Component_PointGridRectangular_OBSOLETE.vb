' Builds a rectangular grid on a base plane, centered on the plane origin. Points sit at every
' multiple of the grid size from -X to X and from -Y to Y. Each square gap between neighbouring
' points gets one outline and one center plane. SolveInstance writes the point list first, then
' the cells and centers, which share one loop so that index k in both refers to the same cell.
Imports System.Drawing
Imports Grasshopper.Kernel
Imports Grasshopper.Kernel.Types
Imports Rhino.Geometry
Namespace PointComponents
    Public Class Component_PointGridRectangular_OBSOLETE
        Inherits GH_Component

        Public Sub New()
            MyBase.New("Grid Rectangular [OBSOLETE]", "RecGrid", "Generate a rectangular grid.", "Vector", "Point")
        End Sub
        Public Overrides ReadOnly Property Exposure As GH_Exposure
            Get
                Return GH_Exposure.hidden
            End Get
        End Property
        Protected Overrides Sub RegisterInputParams(pManager As GH_InputParamManager)
            pManager.AddPlaneParameter("Base plane", "P", "Base plane of point grid", GH_ParamAccess.item, Plane.WorldXY)
            pManager.AddIntegerParameter("X count", "X", "Number of steps along the plane X direction", GH_ParamAccess.item, 5)
            pManager.AddIntegerParameter("Y count", "Y", "Number of steps along the plane Y direction", GH_ParamAccess.item, 5)
            pManager.AddNumberParameter("Grid Size", "S", "Distance between points", GH_ParamAccess.item, 1.0)
        End Sub
        Protected Overrides Sub RegisterOutputParams(pManager As GH_OutputParamManager)
            pManager.AddPointParameter("Grid", "G", "Resulting point grid", GH_ParamAccess.list)
            pManager.AddCurveParameter("Cells", "C", "Grid cell outlines", GH_ParamAccess.list)
            pManager.AddPlaneParameter("Centers", "M", "Grid cell centers", GH_ParamAccess.list)
            pManager.HideParameter(2)
        End Sub

        Protected Overrides Sub SolveInstance(DA As IGH_DataAccess)
            Dim Base As Rhino.Geometry.Plane = Rhino.Geometry.Plane.Unset
            Dim Input_X As Integer
            Dim Input_Y As Integer
            Dim Size As Double

            ' The grid is built only when all four inputs are read and the plane is valid;
            ' otherwise no outputs are set.
            If (DA.GetData(0, Base) AndAlso DA.GetData(1, Input_X) AndAlso DA.GetData(2, Input_Y) AndAlso DA.GetData(3, Size) AndAlso Base.IsValid) Then

                ' Negative counts are used by their absolute value, so the grid is symmetric about
                ' the plane origin either way.
                Dim X As Integer = Math.Abs(Input_X)
                Dim Y As Integer = Math.Abs(Input_Y)

                Dim point_grid As New List(Of GH_Point)
                ' This yields (2X + 1) * (2Y + 1) points, so the defaults X = Y = 5 give 11 * 11 =
                ' 121. Because X is the outer loop, the list steps along Y fastest.
                For i As Integer = -X To X
                    For j As Integer = -Y To Y
                        Dim x_fac As Double = (i * Size)
                        Dim y_fac As Double = (j * Size)
                        Dim p As Point3d = Base.PointAt(x_fac, y_fac)
                        point_grid.Add(New GH_Point(p))
                    Next
                Next i
                DA.SetDataList(0, point_grid)

                Dim grid_cells As New List(Of GH_Curve)
                Dim grid_centers As New List(Of GH_Plane)
                ' Cells stop one step short of the last point in each direction. X = Y = 5 gives
                ' 10 * 10 = 100 cells, and a count of zero in either direction gives no cells at
                ' all.
                For i As Integer = -X To X - 1
                    For j As Integer = -Y To Y - 1
                        Dim bnd As New Polyline
                        bnd.Add(Base.PointAt((0 + i) * Size, (0 + j) * Size))
                        bnd.Add(Base.PointAt((1 + i) * Size, (0 + j) * Size))
                        bnd.Add(Base.PointAt((1 + i) * Size, (1 + j) * Size))
                        bnd.Add(Base.PointAt((0 + i) * Size, (1 + j) * Size))
                        ' Repeating the first corner closes the outline, so each PolylineCurve is
                        ' a closed square.
                        bnd.Add(bnd.First)
                        grid_cells.Add(New GH_Curve(New PolylineCurve(bnd)))
                        ' Plane is a structure, so fr is a copy and moving its origin leaves Base
                        ' unchanged. Each center plane keeps the base plane's axes and sits at the
                        ' cell midpoint.
                        Dim fr As Plane = Base
                        fr.Origin = Base.PointAt((i + 0.5) * Size, (j + 0.5) * Size)
                        grid_centers.Add(New GH_Plane(fr))
                    Next
                Next i
                DA.SetDataList(1, grid_cells)
                DA.SetDataList(2, grid_centers)
            End If
        End Sub

        Public Overrides ReadOnly Property ComponentGuid As Guid
            Get
                Return New Guid("{99F1E47C-978D-468f-BB3D-A3DF44552A8E}")
            End Get
        End Property
    End Class
End Namespace
