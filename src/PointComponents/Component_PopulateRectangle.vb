' Scatters a requested number of points over a rectangle, keeping them apart rather than placing
' them purely at random. SolveInstance reads and checks the inputs, then gives the rectangle and
' seed to the nested RectangleSolver. The inherited Populate does the spacing, asking
' RectangleSolver for candidate points and for the region's bounds. Pre-existing points act only
' as obstacles, and the output holds just the newly added points.
Imports Grasshopper.Kernel
Imports Rhino.Collections
Imports Rhino.Geometry

Namespace PointComponents
Public Class Component_PopulateRectangle
  Inherits GH_Component

  Public Sub New()
    MyBase.New("Populate 2D", "Pop2D", "Populate a 2-Dimensional region with points", "Vector", "Grid")
  End Sub

  Protected Overrides ReadOnly Property Icon As System.Drawing.Bitmap
    Get
      Return My.Resources.Populate2D_24x24
    End Get
  End Property

  Public Overrides ReadOnly Property Exposure As GH_Exposure
    Get
      Return GH_Exposure.secondary
    End Get
  End Property

  Public Overrides ReadOnly Property ComponentGuid As Guid
    Get
      Return New Guid("{E2D958E8-9F08-44f7-BF47-A684882D0B2A}")
    End Get
  End Property

  Protected Overrides Sub RegisterInputParams(pManager As GH_Component.GH_InputParamManager)
    ' The default region is 20 by 10 on the world XY plane, with one corner at the origin.
    Dim defaultrectangle As New Rectangle3d(Plane.WorldXY, 20.0, 10.0)
    pManager.AddRectangleParameter("Region", "R", "Rectangle that defines the 2D region for point insertion", GH_ParamAccess.item, defaultrectangle)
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
    Dim rectangle As Rectangle3d = Rectangle3d.Unset
    Dim count As Integer = 0
    Dim seed As Integer = 0
    Dim existing As New List(Of Point3d)()
    If Not DA.GetData(0, rectangle) Then Return
    If Not DA.GetData(1, count) Then Return
    If Not DA.GetData(2, seed) Then Return
    DA.GetDataList(3, existing)
    ' A count of zero ends the solution with no output and no message.
    If count = 0 Then Return
    If count < 0 Then
      AddRuntimeMessage(GH_RuntimeMessageLevel.Error, "Count must be a positive value")
      Return
    End If

    ' An invalid rectangle also produces no output and no message.
    If rectangle.IsValid Then
      ' A rectangle is rejected only when both sides are zero, so one with a single zero side
      ' still passes.
      If rectangle.X.Length = 0.0 AndAlso rectangle.Y.Length = 0.0 Then
        AddRuntimeMessage(GH_RuntimeMessageLevel.Error, "Region cannot be a singularity")
        Return
      End If

      Dim solver As New RectangleSolver(rectangle, seed)
      ' existing is a List, so the IEnumerable overload of Populate runs, and it copies the list
      ' into a Point3dList.
      Dim population As Point3dList = solver.Populate(count, existing)
      DA.SetDataList(0, population)
    End If
  End Sub

  Private Class RectangleSolver
    Inherits PopulationSolver

    Private m_rectangle As Rectangle3d

    Public Sub New(ByVal rectangle As Rectangle3d, ByVal seed As Integer)
      MyBase.New(seed)
      Me.m_rectangle = rectangle
    End Sub

    Protected Overrides Function BoundingBox() As BoundingBox
      Return m_rectangle.BoundingBox
    End Function

    Protected Overrides Function NextPoint() As Point3d
      ' Two [0,1) random values, drawn in argument order, set the position along each side, so the
      ' same seed repeats the same candidates.
      Return m_rectangle.PointAt(RandomNumber, RandomNumber)
    End Function

  End Class

End Class
End Namespace
