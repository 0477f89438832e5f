' Builds a polar grid on a plane: concentric rings Size apart, each cut into equal angular wedges.
' Cells come out as closed outlines and nodes as points, both in data trees. SolveInstance reads
' the four inputs by index and rejects an invalid plane, fewer than one ring or fewer than three
' wedges. It then walks ring by ring and wedge by wedge, writing each ring as one branch under the
' current iteration's path. The point tree has one more branch than the cell tree, holding the
' nodes on the outermost circle.
Imports System
Imports System.Collections.Generic

Imports Grasshopper.Kernel
Imports Grasshopper.Kernel.Types
Imports Grasshopper.Kernel.Data
Imports Rhino.Geometry
Imports System.Linq

Namespace GridComponents
	Public Class Component_RadialGrid
		Inherits GH_Component
		''' <summary>
		''' Each implementation of GH_Component must provide a public 
		''' constructor without any arguments.
		''' Category represents the Tab in which the component will appear, 
		''' Subcategory the panel. If you use non-existing tab or panel names, 
		''' new tabs/panels will automatically be created.
		''' </summary>
		Public Sub New()
			MyBase.New("Radial", "RadGrid", "2D radial grid", "Vector", "Grid")
		End Sub

		''' <summary>
		''' Registers all the input parameters for this component.
		''' </summary>
		Protected Overrides Sub RegisterInputParams(ByVal pManager As GH_Component.GH_InputParamManager)
			' Input indices 0 to 3 follow the order of these calls and must match the GetData
			' indices in SolveInstance.
			pManager.AddPlaneParameter("Plane", "P", "Base plane for grid", GH_ParamAccess.item, Plane.WorldXY)
			pManager.AddNumberParameter("Size", "S", "Distance between concentric grid loops", GH_ParamAccess.item, 1)
			pManager.AddIntegerParameter("Extent R", "Er", "Number of grid cells in radial direction", GH_ParamAccess.item, 5)
			pManager.AddIntegerParameter("Extent P", "Ep", "Number of grid cells in polar direction", GH_ParamAccess.item, 20)
		End Sub

		''' <summary>
		''' Registers all the output parameters for this component.
		''' </summary>
		Protected Overrides Sub RegisterOutputParams(ByVal pManager As GH_Component.GH_OutputParamManager)
			pManager.AddCurveParameter("Cells", "C", "Grid cell outlines", GH_ParamAccess.tree)
			pManager.AddPointParameter("Points", "P", "Points at grid nodes", GH_ParamAccess.tree)
			' Index 1 is the Points output; its preview is hidden while its data still flows
			' downstream.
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
			' AndAlso stops at the first input that yields no data, in which case neither output
			' is set.
			If DA.GetData(0, plane) AndAlso DA.GetData(1, size) AndAlso DA.GetData(2, Ex) AndAlso DA.GetData(3, Ey) Then
				'Check inputs
				If plane.IsValid = False Then
					Me.AddRuntimeMessage(GH_RuntimeMessageLevel.Error, "Invalid plane for Grid")
					Return
				End If
				If Ex < 1 Then
					Me.AddRuntimeMessage(GH_RuntimeMessageLevel.Error, "Grid radial extents cannot be less than 1.")
					Return
				End If
				If Ey < 3 Then
					Me.AddRuntimeMessage(GH_RuntimeMessageLevel.Error, "Grid polar extents cannot be less than 3.")
					Return
				End If
				Dim gridCells As New GH_Structure(Of GH_Curve)()
				Dim gridPoints As New GH_Structure(Of GH_Point)()
				' Branches start from input 0's target path plus its item index, so each plane in
				' a list gets its own sub-tree. For example, with target path {0} and the third
				' item being solved, branches read {0;2;ring}.
				Dim loopPath As GH_Path = New GH_Path(DA.ParameterTargetPath(0))
				loopPath = loopPath.AppendElement(DA.ParameterTargetIndex(0))
				' Runs Ex+1 times. The last pass, at inner radius Ex*size, exists only to supply
				' the outer-circle nodes, and its cells are dropped by the ring < Ex test below.
				For ring As Integer = 0 To Ex
					Dim lowerVerticeRadius As Double = ring * size
					Dim upperVerticeRadius As Double = (ring + 1) * size
					Dim segmentCurves As New List(Of GH_Curve)()
					Dim segmentPoints As New List(Of GH_Point)()
					For segment As Integer = 0 To (Ey -1)
						' Angles step by 2π/Ey, with Sin driving plane x and Cos plane y, so angle
						' zero lies on the plane's y axis and wedges advance toward +x. With Ey=20
						' the step is 18°, and segment 5 starts at 90°, on the x axis.
						Dim lowerVerticeAngle As Double = ((2.0 * Math.PI) / Ey) * segment
						Dim upperVerticeAngle As Double = ((2.0 * Math.PI) / Ey) * ((segment + 1))
						Dim poly As New Polyline(5)
						' Corners run inner-start, outer-start, outer-end, inner-end, then poly(0)
						' again to close the outline.
						poly.Add(plane.PointAt((lowerVerticeRadius * Math.Sin(lowerVerticeAngle)), (lowerVerticeRadius * Math.Cos(lowerVerticeAngle))))
						poly.Add(plane.PointAt((upperVerticeRadius * Math.Sin(lowerVerticeAngle)), (upperVerticeRadius * Math.Cos(lowerVerticeAngle))))
						poly.Add(plane.PointAt((upperVerticeRadius * Math.Sin(upperVerticeAngle)), (upperVerticeRadius * Math.Cos(upperVerticeAngle))))
						poly.Add(plane.PointAt((lowerVerticeRadius * Math.Sin(upperVerticeAngle)), (lowerVerticeRadius * Math.Cos(upperVerticeAngle))))
						poly.Add(poly(0))
						' On ring 0 the inner radius is zero, so both inner corners sit at the
						' origin; dropping the zero-length segment leaves a triangular wedge.
						If ring = 0 Then
							poly.DeleteShortSegments(1.0E-32)
						End If
						segmentCurves.Add(New GH_Curve(New PolylineCurve(poly)))
						' Each node is the wedge's inner corner at its start angle, so all Ey
						' nodes of ring 0 fall on the plane origin.
						segmentPoints.Add(New GH_Point(poly(0)))
					Next
					If ring < Ex Then
						gridCells.AppendRange(segmentCurves, loopPath.AppendElement(ring))
					End If
					gridPoints.AppendRange(segmentPoints, loopPath.AppendElement(ring))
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
                Return My.Resources.RadialGrid_24x24
            End Get
        End Property

        Public Overrides ReadOnly Property ComponentGuid() As Guid
            Get
                ' Grasshopper identifies saved instances of this component by this GUID, so it
                ' must stay fixed.
                Return New Guid("{66EEDC35-187D-4dab-B49B-408491B1255F}")
            End Get
        End Property
    End Class
End Namespace
