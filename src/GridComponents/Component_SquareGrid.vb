' Builds a planar grid of square cells on a base plane from one cell size and separate cell counts
' in the plane's x and y directions. SolveInstance walks columns i from 0 to Ex and rows j from 0
' to Ey. It adds a corner point at every step and a cell only where both indices are below the
' extents. Each column is one branch, giving Ex+1 branches of Ey+1 points and Ex branches of Ey
' rectangles.
Imports Grasshopper.Kernel
Imports Rhino.Geometry
Imports Grasshopper.Kernel.Data
Imports Grasshopper.Kernel.Types

Imports System
Imports System.Collections.Generic

Namespace GridComponents
    Public Class Component_SquareGrid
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
                Return New Guid("{717A1E25-A075-4530-BC80-D43ECC2500D9}")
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

        ''' <summary>
        ''' Init code typed when the component is placed goes only to the extent inputs, indices 2
        ''' and 3. The plane and the size are left alone.
        ''' </summary>
        Public Sub SetInitCode(ByVal code As String) Implements IGH_InitCodeAware.SetInitCode

            AssignInitCodeToInputParameter(2, code)
            AssignInitCodeToInputParameter(3, code)

        End Sub


        Protected Overrides Sub RegisterInputParams(ByVal pManager As GH_Component.GH_InputParamManager)
            ' With no plane connected, the grid lies on the world XY plane.
            pManager.AddPlaneParameter("Plane", "P", "Base plane for grid", GH_ParamAccess.item, Plane.WorldXY)
            pManager.AddNumberParameter("Size", "S", "Size of grid cells", GH_ParamAccess.item, 1.0)
            pManager.AddIntegerParameter("Extent X", "Ex", "Number of grid cells in base plane x direction", GH_ParamAccess.item, 5)
            pManager.AddIntegerParameter("Extent Y", "Ey", "Number of grid cells in base plane y direction", GH_ParamAccess.item, 5)

        End Sub

        Protected Overrides Sub RegisterOutputParams(ByVal pManager As GH_Component.GH_OutputParamManager)
            pManager.AddRectangleParameter("Cells", "C", "Grid cell outlines", GH_ParamAccess.tree)
            pManager.AddPointParameter("Points", "P", "Points at grid corners", GH_ParamAccess.tree)
            pManager.HideParameter(1)
        End Sub

        Protected Overrides Sub SolveInstance(ByVal DA As IGH_DataAccess)

            Dim basePlane As Plane = Plane.Unset
            Dim size As Double
            Dim nx As Integer, ny As Integer

            ' A missing input ends the solve silently, while a bad plane or bad extents below
            ' produce an error message.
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

            Dim CellStructure As New GH_Structure(Of GH_Rectangle)
            Dim PointsStructure As New GH_Structure(Of GH_Point)

            ' Branches start from the plane input's current path plus its item index, so each
            ' plane gets its own sub-tree.
            Dim loc_path As GH_Path = New GH_Path(DA.ParameterTargetPath(0))
            loc_path = loc_path.AppendElement(DA.ParameterTargetIndex(0))

            ' The loop runs to nx inclusive so that the far column of corner points is produced.
            ' For example, Ex=5 gives 6 point columns.
            For i As Integer = 0 To nx
                ' One size drives both axes. With S=1, column i=2 spans plane x 2 to 3.
                Dim curx0 As Double = i * size
                Dim curx1 As Double = curx0 + size

                Dim CellList As New List(Of GH_Rectangle)
                Dim PointsList As New List(Of GH_Point)

                For j As Integer = 0 To ny
                    Dim cury0 As Double = j * size
                    Dim cury1 As Double = cury0 + size

                    ' The extra final row and column of iterations only add corner points.
                    If i < nx AndAlso j < ny Then
                        ' Intervals are in plane coordinates. With S=1, i=2 and j=4, the cell
                        ' covers x 2 to 3 and y 4 to 5.
                        Dim cell_rec As New Rectangle3d(basePlane, New Interval(curx0, curx1), New Interval(cury0, cury1))
                        CellList.Add(New GH_Rectangle(cell_rec))
                    End If
                    ' The lower-left node of each step; together these cover all (Ex+1)×(Ey+1)
                    ' nodes.
                    PointsList.Add(New GH_Point(basePlane.PointAt(curx0, cury0)))
                Next

                PointsStructure.AppendRange(PointsList, loc_path.AppendElement(i))
                ' The last column holds no cells, so no empty branch is added, which keeps the
                ' cell branches at Ex.
                If i < nx Then CellStructure.AppendRange(CellList, loc_path.AppendElement(i))
            Next

            DA.SetDataTree(0, CellStructure)
            DA.SetDataTree(1, PointsStructure)

        End Sub

    End Class

End Namespace
