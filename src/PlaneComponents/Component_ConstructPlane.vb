Imports System
Imports System.Drawing
Imports Grasshopper.Kernel
Imports Rhino.Geometry


Namespace PlaneComponents
  ''' <summary>
  ''' Builds a plane from an origin and two axis directions. The inputs default to the world origin,
  ''' the world X-axis and the world Y-axis.
  ''' </summary>
  Public Class Component_ConstructPlane
    Inherits Grasshopper.Kernel.GH_Component
    ''' <summary>
    ''' Initializes a new instance of the Component_ConstructPlane class.
    ''' </summary>
    Public Sub New()
      MyBase.New("Construct Plane", _
                 "Pl", _
                 "Construct a plane from an origin point and {x}, {y} axes.", _
                 "Vector", _
                 "Plane")
    End Sub
    ''' <summary>
    ''' Registers all the input parameters for this component.
    ''' </summary>
    Protected Overrides Sub RegisterInputParams(ByVal pManager As GH_Component.GH_InputParamManager)
      pManager.AddPointParameter("Origin", "O", "Origin of plane", GH_ParamAccess.item, Rhino.Geometry.Point3d.Origin)
      pManager.AddVectorParameter("X-Axis", "X", "X-Axis direction of plane", GH_ParamAccess.item, Rhino.Geometry.Vector3d.XAxis)
      pManager.AddVectorParameter("Y-Axis", "Y", "Y-Axis direction of plane", GH_ParamAccess.item, Rhino.Geometry.Vector3d.YAxis)
    End Sub
    ''' <summary>
    ''' Registers all the output parameters for this component.
    ''' </summary>
    Protected Overrides Sub RegisterOutputParams(ByVal pManager As GH_Component.GH_OutputParamManager)
      pManager.AddPlaneParameter("Plane", "Pl", "Constructed plane", GH_ParamAccess.item)
    End Sub
    ''' <summary>
    ''' This is the method that actually does the work.
    ''' </summary>
    ''' <param name="DA">The DA object is used to retrieve from inputs and store in outputs.</param>
    Protected Overrides Sub SolveInstance(ByVal DA As Grasshopper.Kernel.IGH_DataAccess)
      ' These values start as Unset, so anything not read from the inputs fails the IsValid checks
      ' below.
      Dim P As Point3d = Point3d.Unset
      Dim X As Vector3d = Vector3d.Unset
      Dim Y As Vector3d = Vector3d.Unset

      If DA.GetData(0, P) Then
        If DA.GetData(1, X) Then
          If DA.GetData(2, Y) Then
            If P.IsValid Then
              If X.IsValid Then
                If Y.IsValid Then

                  ' A plane is written only when all three reads succeed and all three values are
                  ' valid. Otherwise this iteration leaves the output empty.
                  DA.SetData(0, New Plane(P, X, Y))

                End If
              End If
            End If
          End If
        End If
      End If

    End Sub
    ''' <summary>
    ''' Gets the Exposure of the component, i.e. where it shows up.
    ''' </summary>
    Public Overrides ReadOnly Property Exposure As GH_Exposure
      Get
        Return GH_Exposure.secondary
      End Get
    End Property
    ''' <summary>
    ''' Gets the icon of the component.
    ''' </summary>
    Protected Overrides ReadOnly Property Icon As System.Drawing.Bitmap
      Get
        Return My.Resources.PlaneXY_24x24
      End Get
    End Property
    ''' <summary>
    ''' Gets the globally unique ID of this component.
    ''' </summary>
    Public Overrides ReadOnly Property ComponentGuid As System.Guid
      Get
        ' Saved definitions find the component by this GUID, so changing it breaks existing files.
        Return New Guid("{BC3E379E-7206-4e7b-B63A-FF61F4B38A3E}")
      End Get
    End Property
  End Class
End Namespace
