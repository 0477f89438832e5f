' Collects anchored vectors as line segments during a solution and draws them as arrows in the
' Rhino viewport, with no outputs at all. SolveInstance clears the stored lines, colours and
' bounds at the first iteration and then appends one line for each valid anchor and vector pair.
' DrawViewportWires renders those lines, and ClippingBox reports their combined bounds so the
' viewport keeps them visible. The context menu sets the arrow-head sizing mode, the two size
' values and an optional length-based colour gradient, and Write and Read store these settings.
' Gradient colours are computed lazily at draw time and discarded whenever a new solution starts.
Imports System
Imports System.Drawing
Imports System.Windows.Forms

Imports Grasshopper
Imports Grasshopper.GUI
Imports Grasshopper.GUI.Base
Imports Grasshopper.GUI.Gradient
Imports Grasshopper.Kernel
Imports Grasshopper.Kernel.Data
Imports Grasshopper.Kernel.Types

Imports System.Collections.Generic

Imports Rhino
Imports Rhino.Geometry
Imports Rhino.Display
Imports Rhino.DocObjects
Imports Rhino.Collections

Imports GH_IO
Imports GH_IO.Serialization


#Region "Display a preview vector"
Namespace VectorComponents
  Public Class Component_VectorDisplay
    Inherits GH_Component

    ''' <summary>
    ''' Running union of the bounding boxes of all stored lines, reset at the first solve iteration
    ''' and merged into ClippingBox.
    ''' </summary>
    Private m_clipping As BoundingBox = BoundingBox.Empty
    ''' <summary>
    ''' One segment per valid input pair, running from the anchor to the anchor plus the vector.
    ''' </summary>
    Private m_vectors As List(Of Line) = New List(Of Line)
    ''' <summary>
    ''' Per-line gradient colours kept parallel to m_vectors. When this is Nothing,
    ''' DrawViewportWires uses the plain wire colour.
    ''' </summary>
    Private m_colours As List(Of System.Drawing.Color) = New List(Of System.Drawing.Color)
    ''' <summary>
    ''' Arrow-head size in pixels, used only when m_arrowHeadMode is 1.
    ''' </summary>
    Private m_screenSize As Double = 15.0
    ''' <summary>
    ''' Arrow-head size as a fraction of the line length, used only when m_arrowHeadMode is 2.
    ''' </summary>
    Private m_relativeSize As Double = 0.1
    ''' <summary>
    ''' A value of 0 uses Rhino's default arrow size, 1 uses the screen size and 2 uses the relative
    ''' size. Any other value falls through to the default drawing.
    ''' </summary>
    Private m_arrowHeadMode As Integer = 0


    Sub New()
      MyBase.New("Vector Display", "VDis", _
                 "Preview vectors in the viewport", _
                 "Display", "Vector" _
                )
      ' Replaces the empty gradient from the field initializer with the three-grip default.
      CreateDefaultGradient()
    End Sub

    Private Sub CreateDefaultGradient()
      Me.m_gradient = New GH_Gradient()
      ' Grip parameters are normalized lengths: the shortest vector is red, the middle length is
      ' orange and the longest is lawn green.
      m_gradient.AddGrip(0.0, Color.Red)
      m_gradient.AddGrip(0.5, Color.Orange)
      m_gradient.AddGrip(1.0, Color.LawnGreen)
    End Sub

    Protected m_gradient As GH_Gradient = New GH_Gradient()
    Protected m_applyGradient As Boolean = False

    Protected Overrides Sub RegisterInputParams(ByVal pManager As GH_InputParamManager)
      pManager.AddPointParameter("Anchor", "A", "Anchor point for preview vector", GH_ParamAccess.item)
      pManager.AddVectorParameter("Vector", "V", "Vector to preview", GH_ParamAccess.item)
      ' Both inputs are optional, so an unconnected component reports no error. A missing value
      ' makes GetData fail, and that iteration adds nothing.
      pManager.Param(0).Optional = True
      pManager.Param(1).Optional = True
    End Sub

    'Supress any outputs - these components are not designed to have any
    Protected Overrides Sub RegisterOutputParams(ByVal pManager As GH_OutputParamManager)
    End Sub

    Protected Overrides Sub SolveInstance(ByVal DA As IGH_DataAccess)
      ' Stored geometry belongs to a single solution, so the first iteration drops the previous
      ' lines, colours and bounds. Setting m_colours to Nothing forces the gradient colours to be
      ' rebuilt for the new lines.
      If DA.Iteration = 0 Then
        m_clipping = BoundingBox.Empty
        m_colours = Nothing
        m_vectors = New List(Of Line)
      End If

      Dim anchor As Point3d = Point3d.Unset
      Dim vector As Vector3d = Vector3d.Unset
      If Not DA.GetData(0, anchor) Then Return
      If Not DA.GetData(1, vector) Then Return

      ' Invalid or unset points and vectors are skipped, so m_vectors can hold fewer lines than
      ' there were iterations.
      If anchor.IsValid AndAlso vector.IsValid Then
        Dim ln As New Line(anchor, anchor + vector)
        m_vectors.Add(ln)
        m_clipping.Union(ln.BoundingBox)
      End If
    End Sub


    'Override the MenuItems method and add a few custom options
    Protected Overrides Sub AppendAdditionalComponentMenuItems(ByVal menu As ToolStripDropDown)
      Dim itm_arrows As ToolStripMenuItem = GH_DocumentObject.Menu_AppendItem(menu, "Arrows")
      ' The last argument ticks the item that matches the current mode, so one of the three items
      ' is checked for modes 0 to 2.
      Dim itm_default As ToolStripMenuItem = GH_DocumentObject.Menu_AppendItem(itm_arrows.DropDown, "Default Size", AddressOf Menu_DefaultDisplayClicked, My.Resources.VectorDisplayDefaultSizeMenuIcon_20x20, True, m_arrowHeadMode = 0)
      Dim itm_screen As ToolStripMenuItem = GH_DocumentObject.Menu_AppendItem(itm_arrows.DropDown, "Screen Size", AddressOf Menu_ScreenDisplayClicked, My.Resources.VectorDisplayScreenSizeMenuIcon_20x20, True, m_arrowHeadMode = 1)
      Dim itm_relative As ToolStripMenuItem = GH_DocumentObject.Menu_AppendItem(itm_arrows.DropDown, "Relative Size", AddressOf Menu_RelativeDisplayClicked, My.Resources.VectorDisplayRelativeSizeMenuIcon_20x20, True, m_arrowHeadMode = 2)
      itm_default.ToolTipText = "Arrow head display size is inherited from Rhino settings"
      itm_screen.ToolTipText = "Arrow head display size is a constant in screen space"
      itm_relative.ToolTipText = "Arrow head display size is a fraction of the vector length"

      GH_DocumentObject.Menu_AppendSeparator(itm_arrows.DropDown)

      Dim scroller_screen As New GH_DigitScroller
      ' The screen size is a whole number of pixels between 3 and 1000.
      scroller_screen.MinimumValue = 3
      scroller_screen.MaximumValue = 1000
      scroller_screen.Digits = 4
      scroller_screen.DecimalPlaces = 0
      scroller_screen.AllowRadixDrag = False
      scroller_screen.AllowTextInput = True
      scroller_screen.DigitAlign = GH_DigitAlign.Right
      scroller_screen.Prefix = "Screen"
      scroller_screen.Suffix = "pix"
      scroller_screen.Value = m_screenSize
      scroller_screen.Height = 20
      scroller_screen.Width = 150

      Dim scroller_relative As New GH_DigitScroller
      ' The relative size runs from 0.001 to 1, so the head is never longer than the line itself.
      scroller_relative.MinimumValue = 0.001D
      scroller_relative.MaximumValue = Decimal.One
      scroller_relative.Digits = 4  '3 digits after decimal point, plus 1 for a leading "0."
      scroller_relative.DecimalPlaces = 3
      scroller_relative.AllowRadixDrag = False
      scroller_relative.AllowTextInput = True
      scroller_relative.DigitAlign = GH_DigitAlign.Right
      scroller_relative.Prefix = "Relative"
      scroller_relative.Suffix = "%"
      scroller_relative.Value = m_relativeSize
      scroller_relative.Height = 20
      scroller_relative.Width = 150

      AddHandler scroller_screen.ValueChanged, AddressOf Menu_ScreenSizeChanged
      ' The scrollers are created anew each time the menu is built, so their Tag starts out empty
      ' for each menu session.
      GH_DocumentObject.Menu_AppendCustomItem(itm_arrows.DropDown, scroller_screen, Nothing, True, 150, False)
      AddHandler scroller_relative.ValueChanged, AddressOf Menu_RelativeSizeChanged
      GH_DocumentObject.Menu_AppendCustomItem(itm_arrows.DropDown, scroller_relative, Nothing, True, 150, False)

      GH_DocumentObject.Menu_AppendItem(menu, "Apply Gradient", AddressOf Menu_ApplyGradientClicked, True, m_applyGradient)
      GH_DocumentObject.Menu_AppendItem(menu, "Gradient…", AddressOf Menu_GradientClicked)
    End Sub

    Private Sub Menu_DefaultDisplayClicked(sender As Object, e As EventArgs)
      ' Returning when the mode is unchanged avoids an empty undo record. Only a redraw follows,
      ' because the arrow style does not affect the solution.
      If m_arrowHeadMode = 0 Then Return
      RecordUndoEvent("Arrow Head Mode")
      m_arrowHeadMode = 0
      RhinoDoc.ActiveDoc.Views.Redraw()
    End Sub

    Private Sub Menu_ScreenDisplayClicked(sender As Object, e As EventArgs)
      If m_arrowHeadMode = 1 Then Return
      RecordUndoEvent("Arrow Head Mode")
      m_arrowHeadMode = 1
      RhinoDoc.ActiveDoc.Views.Redraw()
    End Sub

    Private Sub Menu_RelativeDisplayClicked(sender As Object, e As EventArgs)
      If m_arrowHeadMode = 2 Then Return
      RecordUndoEvent("Arrow Head Mode")
      m_arrowHeadMode = 2
      RhinoDoc.ActiveDoc.Views.Redraw()
    End Sub

    Private Sub Menu_ScreenSizeChanged(sender As Object, e As GH_DigitScrollerEventArgs)
      Dim ctrl As Control = CType(sender, Control)
      ' The first change records one undo event and keeps it in Tag, so a whole drag within one
      ' open menu becomes a single undo step.
      If ctrl.Tag Is Nothing Then ctrl.Tag = RecordUndoEvent("Arrow Head Size")
      m_screenSize = e.Value
      ' No redraw is needed when the changed size is not the one the current mode uses.
      If m_arrowHeadMode = 1 Then RhinoDoc.ActiveDoc.Views.Redraw()
    End Sub

    Private Sub Menu_RelativeSizeChanged(sender As Object, e As GH_DigitScrollerEventArgs)
      Dim ctrl As Control = CType(sender, Control)
      If ctrl.Tag Is Nothing Then ctrl.Tag = RecordUndoEvent("Arrow Head Size")
      m_relativeSize = e.Value
      If m_arrowHeadMode = 2 Then RhinoDoc.ActiveDoc.Views.Redraw()
    End Sub

    Private Sub Menu_ApplyGradientClicked(sender As Object, e As EventArgs)
      m_applyGradient = Not m_applyGradient
      ' Expiring the solution clears m_colours at iteration 0, so turning the gradient off falls
      ' back to the wire colour, and turning it on recomputes the colours.
      Me.ExpireSolution(True)
    End Sub

    Private Sub Menu_GradientClicked(sender As Object, e As EventArgs)
      Gradient.DisplayGradientEditor()
      ' Expiring afterwards discards colours that were computed from the previous gradient.
      Me.ExpireSolution(True)
    End Sub

    Public Property Gradient() As GH_Gradient
      Get
        ' m_gradient is Nothing after Read finds no gradient chunk, so the default gradient is
        ' rebuilt on first access.
        If m_gradient Is Nothing Then CreateDefaultGradient()
        Return m_gradient
      End Get
      Set(value As GH_Gradient)
        m_gradient = value
      End Set
    End Property

    Public Property ApplyGradient() As Boolean
      Get
        Return m_applyGradient
      End Get
      Set(value As Boolean)
        m_applyGradient = value
      End Set
    End Property

    Public Overrides ReadOnly Property ClippingBox() As Rhino.Geometry.BoundingBox
      Get
        ' Adding the arrow bounds stops the viewport from clipping arrows that lie outside the
        ' base box.
        Dim clip As BoundingBox = MyBase.ClippingBox
        clip.Union(m_clipping)
        Return clip
      End Get
    End Property

    Public Overrides Sub DrawViewportWires(ByVal args As IGH_PreviewArgs)
      MyBase.DrawViewportWires(args)

      If Locked Then Return
      ' This early return also means SetupGradientColours is never called with an empty list.
      If m_vectors Is Nothing OrElse m_vectors.Count = 0 Then Return
      Dim i As Integer

      ' Selection overrides the gradient, and every arrow takes the selected wire colour.
      If Attributes.Selected Then
        For i = 0 To m_vectors.Count - 1
          Select Case m_arrowHeadMode
            Case 1 : args.Display.DrawArrow(m_vectors.Item(i), args.WireColour_Selected, m_screenSize, 0)
            Case 2 : args.Display.DrawArrow(m_vectors.Item(i), args.WireColour_Selected, 0, m_relativeSize)
            Case Else : args.Display.DrawArrow(m_vectors.Item(i), args.WireColour_Selected)
          End Select
        Next
        Return
      End If

      ' Colours are recomputed only when they are missing or the line count has changed, so
      ' repeated redraws reuse one list.
      If m_applyGradient Then
        'Do we have gradient colors yet or do we need to create them?
        If m_colours Is Nothing OrElse m_colours.Count <> m_vectors.Count Then
          SetupGradientColours()
        End If
      End If

      ' Each new solution clears m_colours, so it is set here only when gradient colours were
      ' computed for the current lines.
      If m_colours IsNot Nothing Then
        For i = 0 To m_vectors.Count - 1
          Select Case m_arrowHeadMode
            Case 1 : args.Display.DrawArrow(m_vectors.Item(i), m_colours.Item(i), m_screenSize, 0)
            Case 2 : args.Display.DrawArrow(m_vectors.Item(i), m_colours.Item(i), 0, m_relativeSize)
            Case Else : args.Display.DrawArrow(m_vectors.Item(i), m_colours.Item(i))
          End Select
        Next
      Else
        Dim cwire As Color = args.WireColour
        For i = 0 To m_vectors.Count - 1
          Select Case m_arrowHeadMode
            Case 1 : args.Display.DrawArrow(m_vectors.Item(i), cwire, m_screenSize, 0)
            Case 2 : args.Display.DrawArrow(m_vectors.Item(i), cwire, 0, m_relativeSize)
            Case Else : args.Display.DrawArrow(m_vectors.Item(i), cwire)
          End Select
        Next
      End If
    End Sub

    Private Sub SetupGradientColours()
      ' The lengths are cached so the colour pass does not measure each line again.
      Dim lengths As New List(Of Double)(m_vectors.Count)
      Dim minlen As Double = Double.MaxValue
      Dim maxlen As Double = 0.0

      'Compute min & max vector lengths and populate length arrays
      Dim i As Integer
      For i = 0 To m_vectors.Count - 1
        Dim len As Double = m_vectors.Item(i).Length
        minlen = Math.Min(minlen, len)
        maxlen = Math.Max(maxlen, len)
        lengths.Add(len)
      Next

      m_colours = New List(Of Color)(m_vectors.Count)
      Dim ival As New Interval(minlen, maxlen)
      ' A single vector, or lengths that are all equal (for example 3 and 3), give a zero-width
      ' interval where normalizing is undefined. In that case every arrow gets the middle colour.
      If ival.IsSingleton Then
        'All lengths are the same length, so use the colour at parameter 0.5
        Dim c As Color = Gradient.ColourAt(0.5)
        For i = 0 To lengths.Count - 1
          m_colours.Add(c)
        Next

      Else
        'Run through and add colours for each length
        For i = 0 To lengths.Count - 1
          ' For example, lengths 2, 4 and 6 give the interval 2 to 6 and the parameters 0, 0.5 and
          ' 1. With the default gradient these map to red, orange and lawn green.
          m_colours.Add(Gradient.ColourAt(ival.NormalizedParameterAt(lengths.Item(i))))
        Next
      End If
    End Sub

    Public Overrides ReadOnly Property Exposure() As GH_Exposure
      Get
        Return GH_Exposure.tertiary
      End Get
    End Property

    Protected Overrides ReadOnly Property Icon() As Bitmap
      Get
        Return My.Resources.VectorDisplay_24x24
      End Get
    End Property

    Public Overrides ReadOnly Property ComponentGuid() As Guid
      Get
        Return New Guid("{2A3F7078-2E25-4dd4-96F7-0EFB491BD61C}")
      End Get
    End Property

    Public Overrides Function Write( ByVal writer As GH_IWriter ) As Boolean
        ' The key names written here must match the ones Read looks up.
        writer.SetInt32("ArrowHeadMode", m_arrowHeadMode)
        writer.SetDouble("HeadScreenSize", m_screenSize)
        writer.SetDouble("HeadRelativeSize", m_relativeSize)

        writer.SetBoolean("ApplyGradient", m_applyGradient)
        Dim chunk As GH_IWriter = writer.CreateChunk("Gradient")
        ' Writing through the Gradient property guarantees there is a gradient to write, even if
        ' m_gradient was Nothing.
        Gradient.Write(chunk)
  
        Return MyBase.Write(writer)
    End Function

    Public Overrides Function Read( ByVal reader As GH_IReader ) As Boolean
        'Read arrow head mode
        m_screenSize = 15.0
        ' Each field is reset to its constructor default before reading, so no value from the
        ' previous state carries into the loaded one.
        m_relativeSize = 0.1
        m_arrowHeadMode = 0
        m_applyGradient = False
        ' Leaving the gradient as Nothing when the file has no chunk lets the Gradient getter
        ' supply the default later.
        m_gradient = Nothing

        reader.TryGetBoolean("ApplyGradient", m_applyGradient)
        reader.TryGetInt32("ArrowHeadMode", m_arrowHeadMode)
        reader.TryGetDouble("HeadScreenSize", m_screenSize)
        reader.TryGetDouble("HeadRelativeSize", m_relativeSize)

        If reader.ChunkExists("Gradient") Then
            m_gradient = New GH_Gradient
            ' The chunk is read into a new gradient rather than into the one that was in use
            ' before.
            m_gradient.Read(reader.FindChunk("Gradient"))
        End If

        Return MyBase.Read(reader)
    End Function

  End Class
End Namespace
#End Region
