' Builds a planar grid of rectangular cells on a base plane, with separate cell sizes and cell
' counts for the plane's x and y directions. SolveInstance walks a column index i from 0 to Ex and
' a row index j from 0 to Ey. It emits a corner point at every step and a cell only where both
' indices are below the extents. Each column becomes one branch. The points tree therefore gets
' Ex+1 branches of Ey+1 points, and the cells tree gets Ex branches of Ey rectangles.
Imports Grasshopper.Kernel
Imports Rhino.Geometry
Imports Grasshopper.Kernel.Data
Imports Grasshopper.Kernel.Types

Imports System
Imports System.Collections.Generic

Namespace GridComponents
    Public Class Component_RectangularGrid
        Inherits GH_Component
        Implements IGH_InitCodeAware

        Public Overrides ReadOnly Property Exposure() As GH_Exposure
            Get
                Return GH_Exposure.primary
            End Get
        End Property


        Public Overrides ReadOnly Property ComponentGuid() As Guid
            Get
                ' Documents find this component by its GUID, so the value must stay fixed.
                Return New Guid("{1A25AAE0-0B56-497a-85B2-CC5BF7E4B96B}")
            End Get
        End Property

        Protected Overrides ReadOnly Property Icon() As System.Drawing.Bitmap
            Get
                Return My.Resources.RectangularGrid_24x24
            End Get
        End Property

        Public Sub New()
            MyBase.New("Rectangular", "RecGrid", "2D grid with rectangular cells", "Vector", "Grid")
        End Sub

        ''' <summary>
        ''' Init code typed when the component is placed goes only to the two integer extent inputs,
        ''' indices 3 and 4. The plane and size inputs are left alone.
        ''' </summary>
        Public Sub SetInitCode(ByVal code As String) Implements IGH_InitCodeAware.SetInitCode

            AssignInitCodeToInputParameter(3, code)
            AssignInitCodeToInputParameter(4, code)

        End Sub


        Protected Overrides Sub RegisterInputParams(ByVal pManager As GH_Component.GH_InputParamManager)
            ' With no plane connected, the grid lies on the world XY plane.
            pManager.AddPlaneParameter("Plane", "P", "Base plane for grid", GH_ParamAccess.item, Plane.WorldXY)
            pManager.AddNumberParameter("Size X", "Sx", "Size of grid cells in base plane x-direction", GH_ParamAccess.item, 1.0)
            pManager.AddNumberParameter("Size Y", "Sy", "Size of grid cells in base plane y-direction", GH_ParamAccess.item, 2.0)
            pManager.AddIntegerParameter("Extent X", "Ex", "Number of grid cells in base plane x direction", GH_ParamAccess.item, 10)
            pManager.AddIntegerParameter("Extent Y", "Ey", "Number of grid cells in base plane y direction", GH_ParamAccess.item, 5)

        End Sub

        Protected Overrides Sub RegisterOutputParams(ByVal pManager As GH_Component.GH_OutputParamManager)
            pManager.AddRectangleParameter("Cells", "C", "Grid cell outlines", GH_ParamAccess.tree)
            pManager.AddPointParameter("Points", "P", "Points at grid corners", GH_ParamAccess.tree)
            pManager.HideParameter(1)
        End Sub

        Protected Overrides Sub SolveInstance(ByVal DA As IGH_DataAccess)

            Dim basePlane As Plane = Plane.Unset
            Dim sizex As Double, sizey As Double
            Dim nx As Integer, ny As Integer

            ' A missing input ends the solve silently, while a bad plane or bad extents below
            ' raise an error message.
            If Not DA.GetData(0, basePlane) Then Exit Sub
            If Not DA.GetData(1, sizex) Then Exit Sub
            If Not DA.GetData(2, sizey) Then Exit Sub
            If Not DA.GetData(3, nx) Then Exit Sub
            If Not DA.GetData(4, ny) Then Exit Sub

            If Not basePlane.IsValid Then
                AddRuntimeMessage(GH_RuntimeMessageLevel.Error, "Invalid plane for Grid")
                Return
            End If

            ' Sizes are not checked here; only the cell counts must be at least 1.
            If nx < 1 OrElse ny < 1 Then
                AddRuntimeMessage(GH_RuntimeMessageLevel.Error, "Grid extents cannot be less than 1.")
                Return
            End If

            Dim CellStructure As New GH_Structure(Of GH_Rectangle)
            Dim PointsStructure As New GH_Structure(Of GH_Point)

            ' Branches start from the plane input's current path plus its item index, so each
            ' plane gets its own sub-tree, such as {0;1;i} for item 1 of branch {0}.
            Dim loc_path As GH_Path = New GH_Path(DA.ParameterTargetPath(0))
            loc_path = loc_path.AppendElement(DA.ParameterTargetIndex(0))

            ' The loop runs to nx inclusive so that the closing column of corner points is made.
            ' For example, Ex=10 gives 11 point columns.
            For i As Integer = 0 To nx
                ' Column offsets are measured in plane x from the origin. With Sx=1, column i=3
                ' spans x 3 to 4.
                Dim curx0 As Double = i * sizex
                Dim curx1 As Double = curx0 + sizex

                Dim CellList As New List(Of GH_Rectangle)
                Dim PointsList As New List(Of GH_Point)

                For j As Integer = 0 To ny

                    Dim cury0 As Double = j * sizey
                    Dim cury1 As Double = cury0 + sizey

                    ' The extra last row and column of iterations only add corner points and
                    ' produce no cells.
                    If i < nx AndAlso j < ny Then
                        ' Intervals are in plane coordinates. With Sx=1, Sy=2, i=3 and j=1, the
                        ' cell spans x 3 to 4 and y 2 to 4.
                        Dim cell_rec As New Rectangle3d(basePlane, New Interval(curx0, curx1), New Interval(cury0, cury1))
                        CellList.Add(New GH_Rectangle(cell_rec))
                    End If

                    ' The lower-left corner of each i, j step; together with the extra iterations
                    ' these cover every grid node.
                    PointsList.Add(New GH_Point(basePlane.PointAt(curx0, cury0)))

                Next

                PointsStructure.AppendRange(PointsList, loc_path.AppendElement(i))
                ' The last column has no cells, so no branch is added for it, which keeps the cell
                ' branches at Ex.
                If i < nx Then CellStructure.AppendRange(CellList, loc_path.AppendElement(i))

            Next

            DA.SetDataTree(0, CellStructure)
            DA.SetDataTree(1, PointsStructure)

        End Sub
    End Class

End Namespace
