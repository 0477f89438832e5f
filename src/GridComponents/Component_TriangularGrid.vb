Imports System
Imports System.Collections.Generic

Imports Grasshopper.Kernel
Imports Grasshopper.Kernel.Types
Imports Grasshopper.Kernel.Data
Imports Rhino.Geometry

Namespace GridComponents
	''' <summary>
	''' Lays out Ex columns of Ey equilateral triangles that alternate up and down, so neighbouring
	''' triangles share edges.
	''' </summary>
	Public Class Component_TriangularGrid
		Inherits GH_Component
		''' <summary>
		''' Each implementation of GH_Component must provide a public 
		''' constructor without any arguments.
		''' Category represents the Tab in which the component will appear, 
		''' Subcategory the panel. If you use non-existing tab or panel names, 
		''' new tabs/panels will automatically be created.
		''' </summary>
		Public Sub New()
			MyBase.New("Triangular", "TriGrid", "2D grid with triangular cells", "Vector", "Grid")
		End Sub

		''' <summary>
		''' Registers all the input parameters for this component.
		''' </summary>
		Protected Overrides Sub RegisterInputParams(ByVal pManager As GH_Component.GH_InputParamManager)
			pManager.AddPlaneParameter("Plane", "P", "Base plane for grid", GH_ParamAccess.item, Plane.WorldXY)
			pManager.AddNumberParameter("Size", "S", "Size of triangle edges", GH_ParamAccess.item, 1)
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
				' This is the row height, size*√3/2. Size 1 gives about 0.866.
				Dim rowHeight As Double = size * Math.Sqrt(0.75)
				Dim gridCells As New GH_Structure(Of GH_Curve)()
				Dim gridPoints As New GH_Structure(Of GH_Point)()
				' Branches start with the input's target path plus this iteration's index, so
				' several input planes give separate branches. Each column then appends its own
				' index.
				Dim loopPath As GH_Path = New GH_Path(DA.ParameterTargetPath(0))
				loopPath = loopPath.AppendElement(DA.ParameterTargetIndex(0))
				For column As Integer = 0 To Ex - 1
					' Columns advance by half an edge, so each triangle fits between two of
					' opposite orientation. Size 2 puts column 1 at x 1 to 3.
					Dim minX As Double = 0.5 * column * size
					Dim maxX As Double = minX + size
					Dim centerX As Double = 0.5 * (minX + maxX)
					Dim segmentCurves As New List(Of GH_Curve)()
					Dim segmentPoints As New List(Of GH_Point)()
					For segment As Integer = 0 To (Ey -1)
						Dim minY As Double = segment * rowHeight
						Dim maxY As Double = minY + rowHeight
						Dim y As Double
						Dim poly As New Polyline(4)
						' The parity of column plus row picks the orientation in a checkerboard
						' pattern. Cell (0,0) points up.
						If (column + segment) Mod 2 = 0 Then
							'From base center up to vertex right
							poly.Add(plane.PointAt(minX, minY))
							poly.Add(plane.PointAt(maxX, minY))
							poly.Add(plane.PointAt(centerX, maxY))
							poly.Add(plane.PointAt(minX, minY))
							' y sums the three corner heights and is divided by three below to
							' give the centroid. For an upward cell that is minY + rowHeight/3, so
							' size 1, row 0 gives about 0.289.
							y = minY + minY + maxY
						Else
							'From base center up to vertex left
							poly.Add(plane.PointAt(centerX, minY))
							poly.Add(plane.PointAt(maxX, maxY))
							poly.Add(plane.PointAt(minX, maxY))
							poly.Add(plane.PointAt(centerX, minY))
							' For a downward cell the centroid lies at minY + 2*rowHeight/3.
							y = minY + maxY + maxY
						End If
						segmentCurves.Add(New GH_Curve(New PolylineCurve(poly)))
						' The centroid's x is centerX in both orientations, because each triangle
						' is symmetric about it.
						segmentPoints.Add(New GH_Point(plane.PointAt(centerX, ((1.0 / 3.0) * y))))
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
                Return My.Resources.TriangularGrid_24x24
            End Get
        End Property

        Public Overrides ReadOnly Property ComponentGuid() As Guid
            Get
                Return New Guid("{86A9944B-DEA5-4126-9433-9E95FF07927A}")
            End Get
        End Property
    End Class
End Namespace
