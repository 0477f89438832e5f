' Grasshopper component that turns per-iteration point, vector, colour and width inputs into
' arrows drawn in Rhino viewports. SolveInstance resets the shared vector list and bounding box on
' iteration zero, then appends one entry per accepted input set. ClippingBox reports that box, and
' DrawViewportWires draws the list, so both read state that SolveInstance builds. No outputs are
' registered.
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Collections.Generic

Imports Grasshopper.Kernel
Imports Rhino.Geometry
Imports Rhino.Display

Namespace VectorComponents
  Public Class Component_VectorDisplay2
    Inherits GH_Component

    Public Sub New()
      MyBase.New("Vector Display Ex", "VDisEx", "Preview vectors in the viewport", "Display", "Vector")
    End Sub

    Protected Overrides ReadOnly Property Icon() As Bitmap
      Get
        Return My.Resources.VectorDisplay2_24x24
      End Get
    End Property
    Public Overrides ReadOnly Property Exposure() As GH_Exposure
      Get
        Return GH_Exposure.tertiary
      End Get
    End Property
    Public Overrides ReadOnly Property ComponentGuid() As Guid
      Get
        Return New Guid("{11E95A7B-1E2C-4b66-BD95-FCAD51F8662A}")
      End Get
    End Property

    Protected Overrides Sub RegisterInputParams(pManager As Grasshopper.Kernel.GH_Component.GH_InputParamManager)
      pManager.AddPointParameter("Point", "P", "Start point of vector", GH_ParamAccess.item)
      pManager.AddVectorParameter("Vector", "V", "Vector to display", GH_ParamAccess.item)
      pManager.AddColourParameter("Colour", "C", "Colour of vector", GH_ParamAccess.item, Color.Black)
      pManager.AddIntegerParameter("Width", "W", "Width of vector lines", GH_ParamAccess.item, 2)
      ' Marking every input optional keeps missing data from flagging the component; SolveInstance
      ' then just skips that iteration.
      For i = 0 To pManager.ParamCount - 1
        pManager(i).Optional = True
      Next
    End Sub
    Protected Overrides Sub RegisterOutputParams(pManager As Grasshopper.Kernel.GH_Component.GH_OutputParamManager)
    End Sub
    Protected Overrides Sub SolveInstance(DA As IGH_DataAccess)
      ' Iteration zero begins a new solution, so earlier vectors and bounds are discarded; later
      ' iterations append to them.
      If DA.Iteration = 0 Then
        m_vectors = New List(Of DisplayVector)()
        m_bounds = BoundingBox.Empty
      End If
      Dim point As Point3d = Point3d.Unset
      Dim vector As Vector3d = Vector3d.Unset
      Dim colour As Color = Color.Black
      Dim width As Integer = 2
      If (Not DA.GetData(0, point)) Then Return
      If (Not DA.GetData(1, vector)) Then Return
      DA.GetData(2, colour)
      DA.GetData(3, width)
      ' Invalid, zero-length, fully transparent or non-positive-width inputs are dropped, so they
      ' neither draw nor widen the bounds.
      If Not point.IsValid Then Return
      If Not vector.IsValid Then Return
      If vector.IsZero Then Return
      If colour.A = 0 Then Return
      If width <= 0 Then Return

      Dim v As New DisplayVector
      With v
        .Point = point
        .Vector = vector
        .Colour = colour
        .Width = width
      End With
      m_vectors.Add(v)
      ' Start and tip are both included, e.g. point (0,0,0) with vector (1,2,0) gives a box from
      ' (0,0,0) to (1,2,0).
      m_bounds.Union(point)
      m_bounds.Union(point + vector)
    End Sub
    Private Structure DisplayVector
      Public Point As Point3d
      Public Vector As Vector3d
      Public Colour As Color
      Public Width As Integer
    End Structure
    Private m_vectors As List(Of DisplayVector)
    Private m_bounds As BoundingBox
    Public Overrides ReadOnly Property ClippingBox As BoundingBox
      Get
        Return m_bounds
      End Get
    End Property
    Public Overrides Sub DrawViewportMeshes(args As IGH_PreviewArgs)
    End Sub
    Public Overrides Sub DrawViewportWires(args As IGH_PreviewArgs)
      If Locked Then Return
      If m_vectors Is Nothing Then Return
      For Each v In m_vectors
        Dim colour As Color = v.Colour
        ' Selection replaces each vector's own colour with the selected-wire colour.
        If Attributes.Selected Then colour = args.WireColour_Selected
        Dim line As New Line(v.Point, v.Point + v.Vector)
        ' Arrowhead size is a fifth of the line length, so a 10-unit vector gets a 2-unit head.
        args.Display.DrawLineArrow(line, colour, v.Width, line.Length * 0.2)
      Next
    End Sub
  End Class
End Namespace
