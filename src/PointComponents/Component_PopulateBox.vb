' Scatters a requested number of points inside a box, keeping them apart rather than placing them
' purely at random. SolveInstance reads and checks the inputs, then gives the box and seed to the
' nested BoxSolver. The inherited Populate does the spacing, asking BoxSolver for candidate points
' and for the region's bounds. Pre-existing points act only as obstacles, and the output holds
' just the newly added points.
Imports Grasshopper.Kernel
Imports Rhino.Collections
Imports Rhino.Geometry

Namespace PointComponents
Public Class Component_PopulateBox
  Inherits GH_Component

  Public Sub New()
    MyBase.New("Populate 3D", "Pop3D", "Populate a 3-Dimensional region with points", "Vector", "Grid")
  End Sub

  Protected Overrides ReadOnly Property Icon As System.Drawing.Bitmap
    Get
      Return My.Resources.Populate3D_24x24
    End Get
  End Property

  Public Overrides ReadOnly Property Exposure As GH_Exposure
    Get
      Return GH_Exposure.secondary
    End Get
  End Property

  Public Overrides ReadOnly Property ComponentGuid As Guid
    Get
      Return New Guid("{E202025B-DC8E-4c51-AE19-4415B172886F}")
    End Get
  End Property

  Protected Overrides Sub RegisterInputParams(pManager As GH_Component.GH_InputParamManager)
    ' The default region is 10 by 10 in plan and 2 high, with one corner at the world origin.
    Dim defaultbox As New Box(Plane.WorldXY, New Interval(0.0, 10.0), New Interval(0.0, 10.0), New Interval(0.0, 2.0))
    pManager.AddBoxParameter("Region", "R", "Box that defines the 3D region for point insertion", GH_ParamAccess.item, defaultbox)
    pManager.AddIntegerParameter("Count", "N", "Number of points to add", GH_ParamAccess.item, 100)
    pManager.AddIntegerParameter("Seed", "S", "Random seed for insertion", GH_ParamAccess.item, 1)
    pManager.AddPointParameter("Points", "P", "Optional pre-existing population", GH_ParamAccess.list)
    ' Only the pre-existing population may be left unconnected; the other three inputs carry
    ' defaults.
    pManager(3).Optional = True
  End Sub

  Protected Overrides Sub RegisterOutputParams(pManager As GH_Component.GH_OutputParamManager)
    pManager.AddPointParameter("Population", "P", "Population of inserted points", GH_ParamAccess.list)
  End Sub

  Protected Overrides Sub SolveInstance(DA As IGH_DataAccess)
    Dim boxin As Box = Box.Unset
    Dim count As Integer = 0
    Dim seed As Integer = 0
    Dim existing As New List(Of Point3d)()
    If Not DA.GetData(0, boxin) Then Return
    If Not DA.GetData(1, count) Then Return
    If Not DA.GetData(2, seed) Then Return
    DA.GetDataList(3, existing)
    ' A count of zero ends the solution with no output and no message.
    If count = 0 Then Return
    If count < 0 Then
      AddRuntimeMessage(GH_RuntimeMessageLevel.Error, "Count must be a positive value")
      Return
    End If

    ' An invalid box also produces no output and no message.
    If boxin.IsValid Then
      ' A box is rejected only when it has collapsed in all three directions, so a flat box with
      ' zero height still passes and yields points in a plane.
      If boxin.X.Length = 0.0 AndAlso boxin.Y.Length = 0.0 AndAlso boxin.Z.Length = 0.0 Then
        AddRuntimeMessage(GH_RuntimeMessageLevel.Error, "Region cannot be a singularity")
        Return
      End If

      Dim solver As New BoxSolver(boxin, seed)
      ' existing is a List, so the IEnumerable overload of Populate runs, and it copies the list
      ' into a Point3dList.
      Dim population As Point3dList = solver.Populate(count, existing)
      DA.SetDataList(0, population)
    End If
  End Sub

  Private Class BoxSolver
    Inherits PopulationSolver

    Private m_box As Box

    Public Sub New(ByVal box As Box, ByVal seed As Integer)
      MyBase.New(seed)
      Me.m_box = box
    End Sub

    Protected Overrides Function BoundingBox() As BoundingBox
      Return m_box.BoundingBox
    End Function

    Protected Overrides Function NextPoint() As Point3d
      ' Three independent [0,1) values act as the box's unitized parameters, so candidates spread
      ' uniformly over the volume, and the same seed repeats the same sequence.
      Return m_box.PointAt(RandomNumber, RandomNumber, RandomNumber)
    End Function

  End Class

End Class
End Namespace
