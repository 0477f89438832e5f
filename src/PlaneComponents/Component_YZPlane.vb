Imports System

Imports Grasshopper.Kernel
Imports Rhino.Geometry

Namespace PlaneComponents
	''' <summary>
	''' Outputs a plane at the given origin whose X axis is world Y and whose Y axis is world Z, so
	''' its normal is world +X.
	''' </summary>
	Public Class Component_YZPlane
		Inherits GH_Component
		''' <summary>
		''' Each implementation of GH_Component must provide a public 
		''' constructor without any arguments.
		''' Category represents the Tab in which the component will appear, 
		''' Subcategory the panel. If you use non-existing tab or panel names, 
		''' new tabs/panels will automatically be created.
		''' </summary>
		Public Sub New()
			MyBase.New("YZ Plane", "YZ", "World YZ plane.", "Vector", "Plane")
		End Sub

		''' <summary>
		''' Registers all the input parameters for this component.
		''' </summary>
		Protected Overrides Sub RegisterInputParams(ByVal pManager As GH_Component.GH_InputParamManager)
			' The default is the world origin, so an unconnected input still yields a plane.
			pManager.AddPointParameter("Origin", "O", "Origin of plane", GH_ParamAccess.item, Point3d.Origin)
		End Sub

		''' <summary>
		''' Registers all the output parameters for this component.
		''' </summary>
		Protected Overrides Sub RegisterOutputParams(ByVal pManager As GH_Component.GH_OutputParamManager)
			pManager.AddPlaneParameter("Plane", "P", "World YZ plane", GH_ParamAccess.item)
		End Sub

		''' <summary>
		''' This is the method that actually does the work.
		''' </summary>
		''' <param name="DA">The DA object is used to retrieve from inputs and store in outputs.</param>
		Protected Overrides Sub SolveInstance(ByVal DA As IGH_DataAccess)
			Dim O As Point3d = Point3d.Unset
			If DA.GetData(0, O) Then
				' An unset or non-finite origin gives no output and no runtime message.
				If O.IsValid = False Then
					Return
				End If
				DA.SetData(0, New Plane(O, Vector3d.YAxis, Vector3d.ZAxis))
			End If
		End Sub

        Public Overrides ReadOnly Property Exposure As GH_Exposure
            Get
                Return GH_Exposure.primary Or GH_Exposure.obscure
            End Get
        End Property

        Protected Overrides ReadOnly Property Icon() As Drawing.Bitmap
            Get
                Return My.Resources.WorldYZPlane_24x24
            End Get
        End Property

        ''' <summary>
        ''' Saved definitions find this component by this GUID. Changing it would stop existing
        ''' instances from loading.
        ''' </summary>
        Public Overrides ReadOnly Property ComponentGuid() As Guid
            Get
                Return New Guid("{FAD344BC-09B1-4855-A2E6-437EF5715FE3}")
            End Get
        End Property
    End Class
End Namespace
