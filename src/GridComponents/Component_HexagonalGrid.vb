Imports System
Imports System.Collections.Generic

Imports Grasshopper.Kernel
Imports Grasshopper.Kernel.Types
Imports Grasshopper.Kernel.Data
Imports Rhino.Geometry

Namespace GridComponents
	''' <summary>
	''' Lays out Ex columns of Ey flat-topped hexagons. The first cell is centred on the plane
	''' origin.
	''' </summary>
	Public Class Component_HexagonalGrid
		Inherits GH_Component
		''' <summary>
		''' Each implementation of GH_Component must provide a public 
		''' constructor without any arguments.
		''' Category represents the Tab in which the component will appear, 
		''' Subcategory the panel. If you use non-existing tab or panel names, 
		''' new tabs/panels will automatically be created.
		''' </summary>
		Public Sub New()
			MyBase.New("Hexagonal", "HexGrid", "2D grid with hexagonal cells", "Vector", "Grid")
		End Sub

		''' <summary>
		''' Registers all the input parameters for this component.
		''' </summary>
		Protected Overrides Sub RegisterInputParams(ByVal pManager As GH_Component.GH_InputParamManager)
			pManager.AddPlaneParameter("Plane", "P", "Base plane for grid", GH_ParamAccess.item, Plane.WorldXY)
			pManager.AddNumberParameter("Size", "S", "Size of hexagon radius", GH_ParamAccess.item, 1)
			pManager.AddIntegerParameter("Extent X", "Ex", "Number of grid cells in base plane x directions", GH_ParamAccess.item, 5)
			pManager.AddIntegerParameter("Extent Y", "Ey", "Number of grid cells in base plane y directions", GH_ParamAccess.item, 5)
		End Sub

		''' <summary>
		''' Registers all the output parameters for this component.
		''' </summary>
		Protected Overrides Sub RegisterOutputParams(ByVal pManager As GH_Component.GH_OutputParamManager)
			pManager.AddCurveParameter("Cells", "C", "Grid cell outlines", GH_ParamAccess.tree)
			pManager.AddPointParameter("Points", "P", "Points at grid centers", GH_ParamAccess.tree)
			pManager.HideParameter(1)
		End Sub

		''' <summary>
		''' This is the method that actually does the work.
		''' </summary>
		''' <param name="DA">The DA object is used to retrieve from inputs and store in outputs.</param>
		Protected Overrides Sub SolveInstance(ByVal DA As IGH_DataAccess)
			Dim plane As Plane = Plane.Unset
			Dim size As Double
			Dim Ex As Integer
			Dim Ey As Integer
			If DA.GetData(0, plane) AndAlso DA.GetData(1, size) AndAlso DA.GetData(2, Ex) AndAlso DA.GetData(3, Ey) Then
				'Check inputs
				If plane.IsValid = False Then
					Me.AddRuntimeMessage(GH_RuntimeMessageLevel.Error, "Invalid plane for Grid")
					Return
				End If
				If Ex < 1 OrElse Ey < 1 Then
					Me.AddRuntimeMessage(GH_RuntimeMessageLevel.Error, "Grid extents cannot be less than 1.")
					Return
				End If
				' The distance from the centre to an edge is size*√3/2. Size 2 gives about 1.732,
				' so each cell is 3.464 tall and 4 wide.
				Dim cellHeight As Double = size * Math.Sqrt(0.75)
				Dim hexV1 As Double = size
				Dim hexV2 As Double = size * 0.5
				Dim gridCells As New GH_Structure(Of GH_Curve)()
				Dim gridPoints As New GH_Structure(Of GH_Point)()
				' Branches start with the input's target path plus this iteration's index, so
				' several input planes give separate branches. Each column then appends its own
				' index.
				Dim loopPath As GH_Path = New GH_Path(DA.ParameterTargetPath(0))
				loopPath = loopPath.AppendElement(DA.ParameterTargetIndex(0))
				For column As Integer = 0 To Ex - 1
					' Odd columns shift up by half a cell height so they interlock with the
					' columns beside them.
					Dim y As Double = Grasshopper.Utility.TernaryIf(Of Double)(column Mod 2 = 0, 0.0, cellHeight)
					' Columns are 1.5*size apart, so neighbouring hexagons share a slanted edge.
					' Size 1 puts column centres at x = 0, 1.5 and 3.
					Dim x As Double = 1.5 * column * size
					Dim segmentCurves As New List(Of GH_Curve)()
					Dim segmentPoints As New List(Of GH_Point)()
					For segment As Integer = 0 To (Ey -1)
						' Rows are one full cell height apart, so cells in a column share their
						' horizontal edges.
						Dim c As Double = segment * (2.0 * cellHeight) + y
						Dim poly As New Polyline(7)

						' Corners run counterclockwise in plane coordinates from the right vertex.
						' The seventh point repeats the first to close the outline.
						poly.Add(plane.PointAt(x + hexV1, c))
						poly.Add(plane.PointAt(x + hexV2, c + cellHeight))
						poly.Add(plane.PointAt(x - hexV2, c + cellHeight))
						poly.Add(plane.PointAt(x - hexV1, c))
						poly.Add(plane.PointAt(x - hexV2, c - cellHeight))
						poly.Add(plane.PointAt(x + hexV2, c - cellHeight))
						poly.Add(plane.PointAt(x + hexV1, c))

						segmentCurves.Add(New GH_Curve(New PolylineCurve(poly)))
						' The point is the cell centre, not a corner.
						segmentPoints.Add(New GH_Point(plane.PointAt(x, c)))
					Next
					gridCells.AppendRange(segmentCurves, loopPath.AppendElement(column))
					gridPoints.AppendRange(segmentPoints, loopPath.AppendElement(column))
				Next
				DA.SetDataTree(0, gridCells)
				DA.SetDataTree(1, gridPoints)
			End If
		End Sub

        Public Overrides ReadOnly Property Exposure As GH_Exposure
            Get
                Return GH_Exposure.primary Or GH_Exposure.obscure
            End Get
        End Property

        Protected Overrides ReadOnly Property Icon() As Drawing.Bitmap
            Get
                Return My.Resources.HexagonalGrid_24x24
            End Get
        End Property

        Public Overrides ReadOnly Property ComponentGuid() As Guid
            Get
                Return New Guid("{125DC122-8544-4617-945E-BB9A0C101C50}")
            End Get
        End Property
    End Class
End Namespace
