Imports System
Imports System.Drawing
Imports Grasshopper.Kernel
Imports Rhino.Geometry


Namespace PlaneComponents
  ''' <summary>
  ''' Splits a plane into its origin and three axis vectors. The outputs are written only for a
  ''' valid plane. An invalid input leaves all four outputs empty.
  ''' </summary>
  Public Class Component_DeconstructPlane
    Inherits Grasshopper.Kernel.GH_Component
    ''' <summary>
    ''' Initializes a new instance of the Component_DeconstructPlane class.
    ''' </summary>
    Public Sub New()
      MyBase.New("Deconstruct Plane", _
                 "DePlane", _
                 "Deconstruct a plane into its component parts.", _
                 "Vector", _
                 "Plane")
    End Sub
    ''' <summary>
    ''' Registers all the input parameters for this component.
    ''' </summary>
    Protected Overrides Sub RegisterInputParams(pManager As GH_Component.GH_InputParamManager)
      ' Because of the WorldXY default, an unconnected input still yields a plane to deconstruct.
      pManager.AddPlaneParameter("Plane", "P", "Plane to deconstruct", GH_ParamAccess.item, Rhino.Geometry.Plane.WorldXY)
    End Sub
    ''' <summary>
    ''' Registers all the output parameters for this component.
    ''' </summary>
    Protected Overrides Sub RegisterOutputParams(pManager As GH_Component.GH_OutputParamManager)
      pManager.AddPointParameter("Origin", "O", "Origin point", GH_ParamAccess.item)
      pManager.AddVectorParameter("X-Axis", "X", "X-Axis vector", GH_ParamAccess.item)
      pManager.AddVectorParameter("Y-Axis", "Y", "Y-Axis vector", GH_ParamAccess.item)
      pManager.AddVectorParameter("Z-Axis", "Z", "Z-Axis vector", GH_ParamAccess.item)
    End Sub
    ''' <summary>
    ''' This is the method that actually does the work.
    ''' </summary>
    Protected Overrides Sub SolveInstance(DA As Grasshopper.Kernel.IGH_DataAccess)
      ' Starts as Plane.Unset, so a plane that was never read cannot pass the IsValid test below.
      Dim R = Plane.Unset

      If DA.GetData(0, R) Then
        If R.IsValid Then
          DA.SetData(0, R.Origin)
          DA.SetData(1, R.XAxis)
          DA.SetData(2, R.YAxis)
          DA.SetData(3, R.ZAxis)
        End If
      End If

    End Sub
    ''' <summary>
    ''' Gets the Exposure of the component, i.e. where it shows up.
    ''' </summary>
    Public Overrides ReadOnly Property Exposure As GH_Exposure
      Get
        Return GH_Exposure.primary
      End Get
    End Property
    ''' <summary>
    ''' Gets the icon of the component.
    ''' </summary>
    Protected Overrides ReadOnly Property Icon As System.Drawing.Bitmap
      Get
        Return My.Resources.PlaneComponents_24x24
      End Get
    End Property
    ''' <summary>
    ''' Gets the globally unique ID of this component.
    ''' </summary>
    Public Overrides ReadOnly Property ComponentGuid As System.Guid
      Get
        ' Saved definitions find the component by this GUID, so changing it breaks existing files.
        Return New Guid("{3CD2949B-4EA8-4ffb-A70C-5C380F9F46EA}")
      End Get
    End Property
  End Class
End Namespace
