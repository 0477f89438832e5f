Imports System
Imports System.Drawing
Imports Grasshopper.Kernel
Imports Rhino.Geometry


Namespace PlaneComponents
  ''' <summary>
  ''' Moves a plane to a new origin and keeps its axes unchanged.
  ''' </summary>
  Public Class Component_PlaneOrigin
    Inherits Grasshopper.Kernel.GH_Component
    ''' <summary>
    ''' Initializes a new instance of the Component_PlaneOrigin class.
    ''' </summary>
    Public Sub New()
      MyBase.New("Plane Origin", _
                 "Pl Origin", _
                 "Change the origin point of a plane", _
                 "Vector", _
                 "Plane")
    End Sub
    ''' <summary>
    ''' Registers all the input parameters for this component.
    ''' </summary>
    Protected Overrides Sub RegisterInputParams(pManager As GH_Component.GH_InputParamManager)
      ' Neither input has a default, so both must be supplied before anything is output.
      pManager.AddPlaneParameter("Base", "B", "Base plane", GH_ParamAccess.item)
      pManager.AddPointParameter("Origin", "O", "New origin point of plane", GH_ParamAccess.item)
    End Sub
    ''' <summary>
    ''' Registers all the output parameters for this component.
    ''' </summary>
    Protected Overrides Sub RegisterOutputParams(pManager As GH_Component.GH_OutputParamManager)
      pManager.AddPlaneParameter("Plane", "Pl", "Plane definition", GH_ParamAccess.item)
    End Sub
    ''' <summary>
    ''' This is the method that actually does the work.
    ''' </summary>
    ''' <param name="DA">The DA object is used to retrieve from inputs and store in outputs.</param>
    Protected Overrides Sub SolveInstance(ByVal DA As Grasshopper.Kernel.IGH_DataAccess)
      ' B is a Plane structure, so setting its Origin below changes only this local value.
      Dim B = Plane.Unset
      Dim O As Point3d = Point3d.Unset

      If DA.GetData(0, B) Then
        If DA.GetData(1, O) Then
          If B.IsValid Then
            If O.IsValid Then


              ' Only the origin changes and the three axes carry over. For example, WorldXY moved
              ' to (5,0,0) keeps its Z-axis at (0,0,1).
              B.Origin = O
              DA.SetData(0, B)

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
        Return GH_Exposure.secondary Or GH_Exposure.obscure
      End Get
    End Property
    ''' <summary>
    ''' Gets the icon of the component.
    ''' </summary>
    Protected Overrides ReadOnly Property Icon As System.Drawing.Bitmap
      Get
        Return My.Resources.PlaneOrigin_24x24
      End Get
    End Property
    ''' <summary>
    ''' Gets the globally unique ID of this component.
    ''' </summary>
    Public Overrides ReadOnly Property ComponentGuid As System.Guid
      Get
        Return New Guid("{75EEC078-A905-47a1-B0D2-0934182B1E3D}")
      End Get
    End Property
  End Class
End Namespace
