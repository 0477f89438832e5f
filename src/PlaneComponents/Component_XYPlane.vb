Imports System

Imports Grasshopper.Kernel
Imports Rhino.Geometry

Namespace PlaneComponents
	''' <summary>
	''' Outputs a plane at the given origin with world X and Y as its axes and normal +Z, which is
	''' Plane.WorldXY moved to the origin.
	''' </summary>
	Public Class Component_XYPlane
		Inherits GH_Component
		''' <summary>
		''' Each implementation of GH_Component must provide a public 
		''' constructor without any arguments.
		''' Category represents the Tab in which the component will appear, 
		''' Subcategory the panel. If you use non-existing tab or panel names, 
		''' new tabs/panels will automatically be created.
		''' </summary>
		Public Sub New()
			MyBase.New("XY Plane", "XY", "World XY plane.", "Vector", "Plane")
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
			pManager.AddPlaneParameter("Plane", "P", "World XY plane", GH_ParamAccess.item)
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
				DA.SetData(0, New Plane(O, Vector3d.XAxis, Vector3d.YAxis))
			End If
		End Sub

        Public Overrides ReadOnly Property Exposure As GH_Exposure
            Get
                ' Only primary, whereas the YZ and XZ components are also flagged obscure.
                Return GH_Exposure.primary
            End Get
        End Property

        Protected Overrides ReadOnly Property Icon() As Drawing.Bitmap
            Get
                Return My.Resources.WorldXYPlane_24x24
            End Get
        End Property

        ''' <summary>
        ''' Saved definitions find this component by this GUID. Changing it would stop existing
        ''' instances from loading.
        ''' </summary>
        Public Overrides ReadOnly Property ComponentGuid() As Guid
            Get
                Return New Guid("{17B7152B-D30D-4d50-B9EF-C9FE25576FC2}")
            End Get
        End Property
    End Class
End Namespace
