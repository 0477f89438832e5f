' Previews one coloured sphere per input point and has no outputs. SolveInstance runs once per
' point and collects the dots. BeforeSolveInstance gives each solution a new process id and drops
' the old mesh. AfterSolveInstance then builds one merged sphere mesh: at full density right away
' when Greedy, or as a coarse mesh followed by a full rebuild on a low-priority background thread
' when Lazy. The process id ties each build to its solution, so a build that sees a newer id
' discards its work, and the mesh is stored under the same lock BeforeSolveInstance takes. Shaded
' viewports draw and bake that mesh, while other displays draw circles.
Imports System.Drawing
Imports System.Collections.Generic
Imports Grasshopper
Imports Grasshopper.Kernel
Imports Grasshopper.GUI.Canvas
Imports Rhino.Geometry

Namespace PointComponents

Public Class Component_DotDisplay
  Inherits GH_Component

  ' Member variables
#Region "Member Variables"
  Private m_dots As List(Of Dot)
  Private m_clippingbox As BoundingBox

  ''' <summary>
  ''' A new id each solution lets mesh builds detect that they have become stale.
  ''' </summary>
  Private m_processId As Guid
  ''' <summary>
  ''' Read by drawing, baking and the build threads, and replaced only inside SyncLock Me.
  ''' </summary>
  Private m_displayMesh As Mesh
#End Region

#Region "Constructor"
  Public Sub New()
    MyBase.New("Dot Display", "Dots", "Draw a collection of coloured dots", "Display", "Preview")
    ' New components start in Lazy mode.
    Greedy = False
    Me.UpdateMessage()
  End Sub
#End Region

#Region "Component Properties"
  Protected Overrides ReadOnly Property Icon As System.Drawing.Bitmap
    Get
      Return My.Resources.DotDisplay_24x24
    End Get
  End Property

  Public Overrides ReadOnly Property Exposure As GH_Exposure
    Get
      Return GH_Exposure.secondary
    End Get
  End Property

  Public Overrides ReadOnly Property ComponentGuid As Guid
    Get
      Return New Guid("{6B1BD8B2-47A4-4AA6-A471-3FD91C62A486}")
    End Get
  End Property
#End Region

#Region "Nickname Properties"
  Protected Overrides Sub RegisterInputParams(pManager As GH_Component.GH_InputParamManager)
    pManager.AddPointParameter("Point", "P", "Dot location", GH_ParamAccess.item)
    pManager.AddColourParameter("Colour", "C", "Dot colour", GH_ParamAccess.item, Color.Black)
    pManager.AddNumberParameter("Size", "S", "Dot size", GH_ParamAccess.item, 1.0)

    pManager.HideParameter(0)
  End Sub


  Protected Overrides Sub RegisterOutputParams(pManager As GH_Component.GH_OutputParamManager)
  End Sub
#End Region

#Region "Geometric Properties"
  Protected Overrides Sub BeforeSolveInstance()
    SyncLock Me
      Me.m_processId = Guid.NewGuid()

      If Me.m_displayMesh IsNot Nothing Then
        Me.m_displayMesh.Dispose()
        Me.m_displayMesh = Nothing
      End If
    End SyncLock

    ' A new list is assigned rather than the old one cleared, so a background build still
    ' iterating the previous list keeps a stable list.
    Me.m_dots = New List(Of Dot)()
    Me.m_clippingbox = BoundingBox.Empty
  End Sub

  Protected Overrides Sub AfterSolveInstance()
    If Me.Greedy Then
      ' Greedy mode builds at density 30 on the calling thread without asking for an extra redraw.
      Me.CreateMesh(30, Me.m_processId, False)
    Else
      ' Create a crapola mesh now so we can draw content during Pan, etc.
      Me.CreateMesh(3, Me.m_processId, False)

      ' Create a new thread to render the sucker in the background.
      Dim thread As New Threading.Thread(AddressOf Me.CreateMesh)
      thread.IsBackground = True
      thread.Priority = Threading.ThreadPriority.Lowest
      ' The thread gets this solution's id, so a later solution makes it stop or discard its
      ' result.
      thread.Start(Me.m_processId)
    End If
  End Sub

  Protected Overrides Sub SolveInstance(DA As Kernel.IGH_DataAccess)
    Dim pt As New Point3d()
    Dim col As Color = Color.Black
    Dim sz As Double = 1.0

    If DA.GetData(Of Point3d)(0, pt) AndAlso DA.GetData(Of Color)(1, col) AndAlso DA.GetData(Of Double)(2, sz) Then
      If sz <= 0.0 Then
        Me.AddRuntimeMessage(GH_RuntimeMessageLevel.Error, "Size must be larger than zero.")
        Return
      End If

      Dim newDot As New Dot()
      newDot.Point = pt
      newDot.Colour = col
      newDot.Size = sz
      Me.m_dots.Add(newDot)

      ' A cube of half-size sz encloses the sphere; for example, point (0,0,0) with size 2 gives
      ' (-2,-2,-2) to (2,2,2).
      Dim dot_bb As New BoundingBox(pt - New Vector3d(sz, sz, sz), pt + New Vector3d(sz, sz, sz))
      Me.m_clippingbox.Union(dot_bb)
    End If
  End Sub

  ' Build beautiful geometry asynchronously
  Private Sub CreateMesh(id As Object)
    ' Uses the id of the solution that started the thread.
    Me.CreateMesh(30, DirectCast(id, Guid), True)
  End Sub

  Private Sub CreateMesh(density As Integer, id As Guid, redraw As Boolean)
    ' A stale request returns before doing any work.
    If Me.m_processId <> id Then
      Return
    End If
    Dim combined As Mesh = Nothing

    ' A local reference keeps the loop on one list even if a new solution replaces the field.
    Dim dots As List(Of Dot) = Me.m_dots
    If dots IsNot Nothing Then
      combined = New Mesh()

      For Each item As Dot In dots
        ' The id is checked before every dot, so a long build stops soon after a newer solution
        ' begins.
        If Me.m_processId <> id Then
          combined.Dispose()
          Return
        End If

        ' Spheres use 2 × density by density divisions, for example 60 by 30 at density 30 or 6 by
        ' 3 for the coarse pass.
        Dim dotm As Mesh = Mesh.CreateFromSphere(New Sphere(item.Point, item.Size), 2 * density, density)
        ' Each sphere gets one uniform vertex colour before it is appended to the combined mesh.
        dotm.VertexColors.CreateMonotoneMesh(item.Colour)
        combined.Append(dotm)
        dotm.Dispose()
      Next
    End If

    ' The id is checked again together with the store, so a newer solution's cleared mesh stays.
    SyncLock Me
      If Me.m_processId <> id Then
        If combined IsNot Nothing Then combined.Dispose()
        Return
      End If
      Me.m_displayMesh = combined
    End SyncLock
    If redraw Then
      ' Only background builds ask for a redraw, sent through the UI thread, because they finish
      ' after the solution has drawn.
      Rhino.RhinoApp.InvokeOnUiThread(New Action(AddressOf Rhino.RhinoDoc.ActiveDoc.Views.Redraw))
    End If
  End Sub

  Public Property Greedy As Boolean


  Private Sub UpdateMessage()
    If Me.Greedy Then
      Message = "Greedy"
    Else
      Message = "Lazy"
    End If
  End Sub

  Protected Overrides Sub AppendAdditionalComponentMenuItems(menu As System.Windows.Forms.ToolStripDropDown)
    ' The item is checked while Lazy, and clicking it toggles Greedy either way.
    GH_DocumentObject.Menu_AppendItem(menu, "Lazy", New EventHandler(AddressOf Me.Menu_ImmediateClicked), True, Not Me.Greedy).ToolTipText = _
            "Compute the high quality preview during the solution."
  End Sub

  Private Sub Menu_ImmediateClicked(sender As Object, e As EventArgs)
    If Me.Greedy Then
      Me.RecordUndoEvent("Lazy")
    Else
      Me.RecordUndoEvent("Greedy")
    End If

    Me.Greedy = Not Me.Greedy
    Me.UpdateMessage()
    ' This only repaints the canvas; the new mode takes effect in AfterSolveInstance of the next
    ' solution.
    Instances.InvalidateCanvas()
  End Sub

  Public Overrides Function Write(writer As GH_IO.Serialization.GH_IWriter) As Boolean
    writer.SetBoolean("ImmediatePreview", Me.Greedy)
    Return MyBase.Write(writer)
  End Function

  Public Overrides Function Read(reader As GH_IO.Serialization.GH_IReader) As Boolean
    Me.Greedy = reader.GetBoolean("ImmediatePreview")
    Me.UpdateMessage()
    Return MyBase.Read(reader)
  End Function

  Public Overrides ReadOnly Property ClippingBox As BoundingBox
    Get
      Return Me.m_clippingbox
    End Get
  End Property

  Public Overrides Sub DrawViewportWires(args As IGH_PreviewArgs)
    MyBase.DrawViewportWires(args)

    ' Displays without shading get a circle of radius Size at each dot, lying in a plane taken
    ' from the viewport's near frustum plane.
    If args.Display.SupportsShading = False AndAlso Me.m_dots IsNot Nothing Then
      Dim cp As Plane = Plane.WorldXY
      args.Viewport.GetFrustumNearPlane(cp)

      For Each item As Dot In Me.m_dots
        Dim ring As New Circle(cp, item.Point, item.Size)
        args.Display.DrawCircle(ring, item.Colour, args.DefaultCurveThickness)
      Next
    End If
  End Sub

  Public Overrides Sub DrawViewportMeshes(args As IGH_PreviewArgs)
    MyBase.DrawViewportMeshes(args)

    If args.Display.SupportsShading AndAlso Me.m_displayMesh IsNot Nothing Then
      ' The vertex colours set in CreateMesh give each sphere its dot colour.
      args.Display.DrawMeshFalseColors(Me.m_displayMesh)
    End If
  End Sub

  Public Overrides Sub BakeGeometry(doc As Rhino.RhinoDoc, att As Rhino.DocObjects.ObjectAttributes, obj_ids As List(Of Guid))
    ' Baking adds whichever mesh is stored; in Lazy mode that is the coarse one until the
    ' background build finishes.
    If Me.m_displayMesh IsNot Nothing Then
      Dim id As Guid = doc.Objects.AddMesh(Me.m_displayMesh, att)
      obj_ids.Add(id)
    End If
  End Sub

  Public Overrides Sub AppendRenderGeometry(args As GH_RenderArgs)

  End Sub
#End Region

#Region "Private Classes"
  Private Class Dot
    Public Point As Point3d
    Public Colour As Color
    Public Size As Double
  End Class
#End Region


End Class
End Namespace
