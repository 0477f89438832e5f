' Draws point sets as sprite clouds in the Rhino viewport and has no outputs. BeforeSolveInstance
' starts each solution by clearing the cloud list, the matching size list and the clipping box.
' Each SolveInstance call then checks one point list, spreads a single colour across it, drops
' invalid points and appends one draw list plus its size. DrawViewportMeshes later walks the two
' lists in step and draws every cloud with one shared sprite. The sprite type behind that choice
' is changed from the context menu and saved and loaded by Write and Read.
Imports Grasshopper
Imports Grasshopper.Kernel
Imports Rhino.Display
Imports Rhino.Geometry
Imports System.Collections.Generic
Imports System.Drawing

Namespace PointComponents
Public Class Component_CloudDisplay
  Inherits GH_Component

  ' Member variables
#Region "Member Variables"
  ''' <summary>
  ''' Sprite choice: 0 draws the fuzzy bitmap and 1 the blurry one. Any other value also draws fuzzy
  ''' but clears the component message.
  ''' </summary>
  Private m_spriteType As Integer = 0

  ''' <summary>
  ''' Display bitmaps are built on the first draw that needs them, then reused for every later
  ''' frame.
  ''' </summary>
  Private m_fuzzySprite As DisplayBitmap
  Private m_blurrySprite As DisplayBitmap

  ''' <summary>
  ''' Parallel lists: entry i of m_sizes is the sprite size for cloud i, so SolveInstance always
  ''' adds to both together.
  ''' </summary>
  Private m_clouds As List(Of DisplayBitmapDrawList)
  Private m_sizes As List(Of Single)

  Private m_clippingbox As BoundingBox
#End Region

#Region "Constructor"
  Public Sub New()
    MyBase.New("Cloud Display", "Cloud", "Draw a collection of points as a fuzzy cloud", "Display", "Preview")
    Me.UpdateMessage()
  End Sub
#End Region

#Region "Component Properties"
  Protected Overrides ReadOnly Property Icon As System.Drawing.Bitmap
    Get
      Return My.Resources.CloudDisplay_24x24
    End Get
  End Property

  Public Overrides ReadOnly Property Exposure As GH_Exposure
    Get
      Return GH_Exposure.secondary
    End Get
  End Property


  Public Overrides ReadOnly Property ComponentGuid As Guid
    Get
      Return New Guid("{059B72B0-9BB3-4542-A805-2DCD27493164}")
    End Get
  End Property
#End Region

#Region "NickName properties"
  Protected Overrides Sub RegisterInputParams(pManager As GH_Component.GH_InputParamManager)
    pManager.AddPointParameter("Points", "P", "Location for each blob", GH_ParamAccess.list)
    pManager.AddColourParameter("Colours", "C", "Colour for each blob", GH_ParamAccess.list, Drawing.Color.DeepPink)
    pManager.AddNumberParameter("Size", "S", "Size for each blob", GH_ParamAccess.item, 1)

    ' The raw points are hidden so only the sprites show in the preview.
    pManager.HideParameter(0)

    pManager(0).Optional = True
    pManager(1).Optional = True
    pManager(2).Optional = True
  End Sub

  Protected Overrides Sub RegisterOutputParams(pManager As GH_Component.GH_OutputParamManager)
  End Sub
#End Region

#Region "Processing"
  Protected Overrides Sub BeforeSolveInstance()
    ' Fresh lists each solution stop clouds from earlier solutions being drawn again, while clouds
    ' from every iteration of this solution accumulate.
    Me.m_clouds = New List(Of DisplayBitmapDrawList)()
    Me.m_sizes = New List(Of Single)()
    Me.m_clippingbox = BoundingBox.Empty
  End Sub


  Protected Overrides Sub SolveInstance(DA As Kernel.IGH_DataAccess)
    Dim points As New List(Of Point3d)()
    Dim cols As New List(Of Color)()
    Dim size As Double = 0.0

    If DA.GetDataList(Of Point3d)(0, points) AndAlso DA.GetDataList(Of Color)(1, cols) AndAlso DA.GetData(Of Double)(2, size) Then
      ' A zero or negative size ends this iteration before any cloud is added.
      If size <= 0.0 Then
        Me.AddRuntimeMessage(GH_RuntimeMessageLevel.Error, "Size must be a positive number")
        Return
      End If

      ' No points or colours? No problem!
      If points.Count = 0 Then
        Return
      End If

      ' One colour for all the points
      ' We can handle the 'zipping' here.
      If points.Count <> cols.Count Then
        ' A single colour is repeated until the counts match; for example, 5 points and 1 colour
        ' grow the colour list to 5 copies. Any other count that differs from the point count is
        ' an error.
        If cols.Count = 1 Then
          While cols.Count <> points.Count
            cols.Add(cols(0))
          End While
        Else
          Me.AddRuntimeMessage(GH_RuntimeMessageLevel.Error, "You must supply equal amounts of colours and points")
          Return
        End If
      End If

      ' Trim the fat
      For i As Integer = points.Count - 1 To 0 Step -1
        ' Walking backwards lets RemoveAt drop a point and its colour without shifting entries not
        ' yet visited, so both lists stay index-aligned. Only valid points widen the clipping box.
        If Not points(i).IsValid Then
          points.RemoveAt(i)
          cols.RemoveAt(i)
        Else
          Me.m_clippingbox.Union(points(i))
        End If
      Next

      ' Build points
      If points.Count <> 0 Then
        ' This is skipped when every point was invalid, so no cloud is added without its size.
        Dim cloud As New DisplayBitmapDrawList()
        cloud.MaximumCachedSortLists = 200
        cloud.SetPoints(points, cols)
        Me.m_clouds.Add(cloud)
        Me.m_sizes.Add(Convert.ToSingle(size))
      End If
    End If
  End Sub

  Public Overrides ReadOnly Property ClippingBox As BoundingBox
    Get
      Return Me.m_clippingbox
    End Get
  End Property
#End Region

#Region "Client Rendering"
  Public Overrides Sub DrawViewportMeshes(args As IGH_PreviewArgs)
    MyBase.DrawViewportMeshes(args)

    ' The list is Nothing until the first solution has run.
    If Me.m_clouds Is Nothing Then
      Return
    End If

    Dim sprite As DisplayBitmap = Nothing

    Select Case Me.m_spriteType
      Case 1 ' Blurry
        If Me.m_blurrySprite Is Nothing Then
          Me.m_blurrySprite = New DisplayBitmap(My.Resources.BlurrySprite_64x64)
        End If
        sprite = Me.m_blurrySprite
      Case Else
        If Me.m_fuzzySprite Is Nothing Then
          Me.m_fuzzySprite = New DisplayBitmap(My.Resources.FuzzySprite_64x64)
        End If
        sprite = Me.m_fuzzySprite
    End Select

    ' Clouds from all solve iterations share one sprite, but each keeps the size given with it.
    For i As Integer = 0 To Me.m_clouds.Count - 1
      args.Display.DrawSprites(sprite, Me.m_clouds(i), Me.m_sizes(i), True)
    Next
  End Sub
#End Region

#Region "Component Menu Item"
  Protected Overrides Sub AppendAdditionalComponentMenuItems(menu As System.Windows.Forms.ToolStripDropDown)
    GH_DocumentObject.Menu_AppendItem(menu, "Fuzzy Blobs", New EventHandler(AddressOf Menu_FuzzySpriteClicked), True, Me.m_spriteType = 0)
    GH_DocumentObject.Menu_AppendItem(menu, "Blurry Blobs", New EventHandler(AddressOf Menu_BlurrySpriteClicked), True, Me.m_spriteType = 1)
  End Sub

  Private Sub Menu_FuzzySpriteClicked(sender As Object, e As EventArgs)
    ' Undo is recorded before the change. Only a redraw follows, because the sprite affects
    ' drawing and not the solution's data.
    If Me.m_spriteType <> 0 Then
      Me.RecordUndoEvent("Fuzzy Sprites")
      Me.m_spriteType = 0
      Me.UpdateMessage()
      Instances.RedrawAll()
    End If
  End Sub

  Private Sub Menu_BlurrySpriteClicked(sender As Object, e As EventArgs)
    If Me.m_spriteType <> 1 Then
      Me.RecordUndoEvent("Blurry Sprites")
      Me.m_spriteType = 1
      Me.UpdateMessage()
      Instances.RedrawAll()
    End If
  End Sub

  Private Sub UpdateMessage()
    Select Case Me.m_spriteType
      Case 0
        Message = "Fuzzy"
      Case 1
        Message = "Blurry"
      Case Else
        Message = Nothing
    End Select
  End Sub

  Public Overrides Function Write(writer As GH_IO.Serialization.GH_IWriter) As Boolean
    writer.SetInt32("SpriteType", Me.m_spriteType)
    Return MyBase.Write(writer)
  End Function

  Public Overrides Function Read(reader As GH_IO.Serialization.GH_IReader) As Boolean
    ' The type is reset first, so a file without "SpriteType" loads as fuzzy.
    Me.m_spriteType = 0
    reader.TryGetInt32("SpriteType", Me.m_spriteType)
    UpdateMessage()
    Return MyBase.Read(reader)
  End Function
#End Region

End Class
End Namespace
