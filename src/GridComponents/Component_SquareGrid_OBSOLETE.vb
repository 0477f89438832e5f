' Builds a square-cell grid on a base plane and outputs each cell as a closed polyline curve, plus
' the grid corner points. SolveInstance walks columns i from 0 to Ex and rows j from 0 to Ey.
' Every step adds a corner point, and a cell is added only when both indices are below the
' extents. Each column becomes one branch, so points get Ex+1 branches and cells get Ex. Hidden
' exposure keeps the component off the toolbar, while its GUID still lets documents that contain
' it resolve.
Imports Grasshopper.Kernel
Imports Rhino.Geometry
Imports Grasshopper.Kernel.Data
Imports Grasshopper.Kernel.Types

Imports System
Imports System.Collections.Generic

Namespace GridComponents
    Public Class Component_SquareGrid_OBSOLETE
        Inherits GH_Component

        Public Overrides ReadOnly Property Exposure() As GH_Exposure
            Get
                Return GH_Exposure.hidden
            End Get
        End Property

        Public Overrides ReadOnly Property ComponentGuid() As Guid
            Get
                ' Documents find this component by its GUID, so the value must stay fixed.
                Return New Guid("{40EFEA60-1902-4c28-8020-27ABBB7A1449}")
            End Get
        End Property

        Protected Overrides ReadOnly Property Icon() As System.Drawing.Bitmap
            Get
                Return My.Resources.SquareGrid_24x24
            End Get
        End Property

        Public Sub New()
            MyBase.New("Square", "SqGrid", "2D grid with square cells", "Vector", "Grid")
        End Sub

        Protected Overrides Sub RegisterInputParams(ByVal pManager As GH_Component.GH_InputParamManager)
            pManager.AddPlaneParameter("Plane", "P", "Base plane for grid", GH_ParamAccess.item, Plane.WorldXY)
            pManager.AddNumberParameter("Size", "S", "Size of grid cells", GH_ParamAccess.item, 1.0)
            pManager.AddIntegerParameter("Extent X", "Ex", "Number of grid cells in base plane x direction", GH_ParamAccess.item, 5)
            pManager.AddIntegerParameter("Extent Y", "Ey", "Number of grid cells in base plane y direction", GH_ParamAccess.item, 5)

        End Sub

        Protected Overrides Sub RegisterOutputParams(ByVal pManager As GH_Component.GH_OutputParamManager)
            ' The cells are polyline curves, so this output is a curve parameter.
            pManager.AddCurveParameter("Cells", "C", "Grid cell outlines", GH_ParamAccess.tree)
            pManager.AddPointParameter("Points", "P", "Points at grid corners", GH_ParamAccess.tree)
            pManager.HideParameter(1)
        End Sub

        Protected Overrides Sub SolveInstance(ByVal DA As IGH_DataAccess)

            Dim basePlane As Plane = Plane.Unset
            Dim size As Double
            Dim nx As Integer, ny As Integer

            ' A missing input ends the solve without a message; only the plane and extent checks
            ' report errors.
            If Not DA.GetData(0, basePlane) Then Exit Sub
            If Not DA.GetData(1, size) Then Exit Sub
            If Not DA.GetData(2, nx) Then Exit Sub
            If Not DA.GetData(3, ny) Then Exit Sub

            If Not basePlane.IsValid Then
                AddRuntimeMessage(GH_RuntimeMessageLevel.Error, "Invalid grid plane")
                Return
            End If

            ' Only the counts are validated; the size is used as given.
            If nx < 1 OrElse ny < 1 Then
                AddRuntimeMessage(GH_RuntimeMessageLevel.Error, "Grid extents cannot be less than 1.")
                Return
            End If

            Dim CellStructure As New GH_Structure(Of GH_Curve)
            Dim PointsStructure As New GH_Structure(Of GH_Point)

            ' Branches start from the plane input's current path plus its item index, giving each
            ' plane its own sub-tree.
            Dim loc_path As GH_Path = New GH_Path(DA.ParameterTargetPath(0))
            loc_path = loc_path.AppendElement(DA.ParameterTargetIndex(0))

            ' The loop runs to nx inclusive so that the far column of corner points exists. For
            ' example, Ex=5 gives 6 columns.
            For i As Integer = 0 To nx
                Dim curx0 As Double = i * size
                Dim curx1 As Double = curx0 + size

                Dim CellList As New List(Of GH_Curve)
                Dim PointsList As New List(Of GH_Point)

                For j As Integer = 0 To ny
                    Dim cury0 As Double = j * size
                    Dim cury1 As Double = cury0 + size

                    ' The extra final row and column of iterations supply only corner points.
                    If i < nx AndAlso j < ny Then
                        ' Capacity 5 holds four corners plus a repeat of the first, which makes
                        ' the polyline closed.
                        Dim cell As New Polyline(5)
                        ' Corners go x first and then y, running counterclockwise from the plane
                        ' normal when the size is positive. With S=1, i=1 and j=0, the corners are
                        ' (1,0), (2,0), (2,1) and (1,1).
                        cell.Add(basePlane.PointAt(curx0, cury0))
                        cell.Add(basePlane.PointAt(curx1, cury0))
                        cell.Add(basePlane.PointAt(curx1, cury1))
                        cell.Add(basePlane.PointAt(curx0, cury1))
                        cell.Add(basePlane.PointAt(curx0, cury0))
                        CellList.Add(New GH_Curve(New PolylineCurve(cell)))
                    End If
                    ' The lower-left node of this step; the extra iterations add the far edges.
                    PointsList.Add(New GH_Point(basePlane.PointAt(curx0, cury0)))
                Next

                PointsStructure.AppendRange(PointsList, loc_path.AppendElement(i))
                ' The final column has no cells, so no cell branch is added, which keeps the cell
                ' branches at Ex.
                If i < nx Then CellStructure.AppendRange(CellList, loc_path.AppendElement(i))
            Next

            DA.SetDataTree(0, CellStructure)
            DA.SetDataTree(1, PointsStructure)

        End Sub

    End Class

End Namespace
