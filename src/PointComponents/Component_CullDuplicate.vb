' Removes or merges points that lie within a tolerance of each other. For each surviving point it
' reports the input index and how many inputs that point stands for. Valid inputs are wrapped in
' PointIndex records and fed one at a time into a spatial tree. Each new record looks up its
' nearest stored neighbour; if that neighbour is within tolerance, the cull mode decides whether
' the neighbour's weight grows, the neighbour is marked for removal, or the pair is replaced by a
' weighted average that is looked up again. Tree items with positive weight become the three
' parallel outputs, and the mode comes from the context menu and is saved with the document.
Imports System.Collections.Generic
Imports GH_IO.Serialization
Imports Grasshopper.Kernel
Imports Grasshopper.Kernel.Geometry.SpatialTrees
Imports Grasshopper.Kernel.Types
Imports Rhino.Geometry

Namespace PointComponents

  Public Class Component_CullDuplicate
    Inherits GH_Component

#Region "Fields"
    ''' <summary>
    ''' Average, which merges coincident points, is the mode of a new component.
    ''' </summary>
    Private m_mode As CullMode = CullMode.Average
#End Region

#Region "Constructor"
    Public Sub New()
      MyBase.New("Cull Duplicates", "CullPt", "Cull points that are coincident within tolerance", "Vector", "Point")
      Me.UpdateMessage()
    End Sub
#End Region

#Region "Component Properties"
    Protected Overrides ReadOnly Property Icon As System.Drawing.Bitmap
      Get
        Return My.Resources.CullDuplicatePoints_24x24
      End Get
    End Property

    Public Overrides ReadOnly Property Exposure() As GH_Exposure
      Get
        Return GH_Exposure.tertiary Or GH_Exposure.obscure
      End Get
    End Property

    Public Overrides ReadOnly Property ComponentGuid As Guid
      Get
        Return New Guid("{6EAFFBB2-3392-441a-8556-2DC126AA8910}")
      End Get
    End Property
#End Region

#Region "NickName properties"
    Protected Overrides Sub RegisterInputParams(pManager As GH_Component.GH_InputParamManager)
      pManager.AddPointParameter("Points", "P", "Points to operate on", GH_ParamAccess.list)
      pManager.AddNumberParameter("Tolerance", "T", "Proximity tolerance distance", GH_ParamAccess.item, 0.1)
    End Sub

    Protected Overrides Sub RegisterOutputParams(pManager As GH_Component.GH_OutputParamManager)
      pManager.AddPointParameter("Points", "P", "Culled points", GH_ParamAccess.list)
      pManager.AddIntegerParameter("Indices", "I", "Index map of culled points", GH_ParamAccess.list)
      pManager.AddIntegerParameter("Valence", "V", "Number of input points represented by this output point", GH_ParamAccess.list)
    End Sub
#End Region

    Protected Overrides Sub SolveInstance(DA As IGH_DataAccess)

      Dim points As New List(Of GH_Point)()
      Dim tolerance As Double = 0.0

      If DA.GetDataList(Of GH_Point)(0, points) = False Then
        Return
      End If
      If DA.GetData(Of Double)(1, tolerance) = False Then
        Return
      End If

      Dim bounds As BoundingBox = BoundingBox.Empty
      Dim pis As New List(Of PointIndex)(points.Count)

      For i As Integer = 0 To points.Count - 1
        ' Null or invalid inputs are skipped, but each record keeps its position i in the original
        ' list, so output indices refer to the input, not to pis.
        If points(i) IsNot Nothing AndAlso points(i).IsValid Then
          Dim pi As New PointIndex()
          pi.Index = i
          pi.Point = points(i).Value
          pi.Weight = 1
          pis.Add(pi)
          bounds.Union(pi.Point)
        End If
      Next

      ' The box is inflated by 1% of its diagonal, but never by less than 0.001, so it never has
      ' zero size. For example, identical points give a zero diagonal and an inflation of 0.001.
      bounds.Inflate(Math.Max(bounds.Diagonal.Length * 0.01, 0.001))
      If pis.Count = 0 Then
        Return
      End If
      ' A single point can have no duplicates, so it is returned directly with weight 1.
      If pis.Count = 1 Then
        DA.SetDataList(0, {pis(0).Point})
        DA.SetDataList(1, {pis(0).Index})
        DA.SetDataList(2, {pis(0).Weight})
        Return
      End If

      Dim tree As New Node3d(Of PointIndex)(AddressOf PointIndexCoordinates, bounds, 30)
      ' The first record seeds the tree, and each later record is compared only against records
      ' already stored.
      tree.Add(pis(0))

      For i As Integer = 1 To pis.Count - 1
        Dim checkpt As PointIndex = pis(i)
        ' This loop repeats only in Average mode, where a merged point may now lie within
        ' tolerance of another stored point.
        While True
          Dim closest = tree.NearestItem(checkpt)
          ' The tree can be empty after a merge removed its only item; the merged point is then
          ' simply stored.
          If closest Is Nothing Then
            tree.Add(checkpt)
            Exit While
          End If

          Dim closestpt As PointIndex = closest.Item
          Dim length As Double = checkpt.Point.DistanceTo(closestpt.Point)
          ' A NaN distance never counts as a duplicate, so that point is stored separately.
          If length <= tolerance AndAlso Not Double.IsNaN(length) Then
            Select Case Me.m_mode
              Case CullMode.LeaveOne
                ' PointIndex is a class, so raising closestpt's weight changes the record held in
                ' the tree; the check point itself is not stored.
                closestpt.Weight += 1
                Exit While
              Case CullMode.CullAll
                ' A weight of -1 marks the stored point for removal at output. Later neighbours
                ' set it to -1 again, so the whole cluster disappears.
                closestpt.Weight = -1
                Exit While
              Case CullMode.Average
              ' Any other mode value leaves the loop without storing the check point.
              Case Else
                Exit While
            End Select

            'We have two points that will be merged
            'using a weighted average
            '1) Remove the closest point
            tree.Remove(closest.GlobalIndex)

            '2) Construct a new point by weighted average the positions
            'of the closest point and the check point
            Dim x As Double = closestpt.Point.X * closestpt.Weight + checkpt.Point.X * checkpt.Weight
            Dim y As Double = closestpt.Point.Y * closestpt.Weight + checkpt.Point.Y * checkpt.Weight
            Dim z As Double = closestpt.Point.Z * closestpt.Weight + checkpt.Point.Z * checkpt.Weight
            ' The new position is the weight-averaged one. For example, a stored (0.05,0,0) with
            ' weight 2 and a new (0.2,0,0) with weight 1 give x = (0.1 + 0.2) / 3 = 0.1 and weight
            ' 3.
            Dim total As Integer = closestpt.Weight + checkpt.Weight
            Dim avg As Double = 1.0 / total
            x *= avg
            y *= avg
            z *= avg

            '3) Create weighted checkpoint
            checkpt = New PointIndex()
            checkpt.Point = New Point3d(x, y, z)
            ' Index -1 marks a merged record that no longer stands for a single input.
            checkpt.Index = -1
            checkpt.Weight = total
          Else
            tree.Add(checkpt)
            Exit While
          End If
        End While
      Next

      Dim results As List(Of PointIndex) = tree.ItemsGlobal
      Dim outpoints As New List(Of GH_Point)(results.Count)
      Dim outindices As New List(Of GH_Integer)(results.Count)
      Dim outweights As New List(Of GH_Integer)(results.Count)

      For Each pi As PointIndex In results
        ' Only positive weights reach the outputs, which drops the clusters marked by Cull All.
        If pi.Weight > 0 Then
          outpoints.Add(New GH_Point(pi.Point))
          outindices.Add(New GH_Integer(pi.Index))
          outweights.Add(New GH_Integer(pi.Weight))
        End If
      Next

      DA.SetDataList(0, outpoints)
      DA.SetDataList(1, outindices)
      DA.SetDataList(2, outweights)
    End Sub

    ''' <summary>
    ''' Coordinate callback the tree uses to read each record's position.
    ''' </summary>
    Private Sub PointIndexCoordinates(pi As PointIndex, ByRef x As Double, ByRef y As Double, ByRef z As Double)
      x = pi.Point.X
      y = pi.Point.Y
      z = pi.Point.Z
    End Sub

    ''' <summary>
    ''' Write stores these as integers, so the numbers assigned here are the values found in saved
    ''' files.
    ''' </summary>
    Private Enum CullMode
      LeaveOne = 1
      CullAll = 2
      Average = 3
    End Enum

    Protected Overrides Sub AppendAdditionalComponentMenuItems(menu As System.Windows.Forms.ToolStripDropDown)
      Dim leave_one As System.Windows.Forms.ToolStripMenuItem = GH_DocumentObject.Menu_AppendItem(menu, "Leave One", New EventHandler(AddressOf Me.Menu_LeaveOneClicked), True, Me.m_mode = CullMode.LeaveOne)
      Dim cull_all As System.Windows.Forms.ToolStripMenuItem = GH_DocumentObject.Menu_AppendItem(menu, "Cull All", New EventHandler(AddressOf Me.Menu_CullAllClicked), True, Me.m_mode = CullMode.CullAll)
      Dim average As System.Windows.Forms.ToolStripMenuItem = GH_DocumentObject.Menu_AppendItem(menu, "Average", New EventHandler(AddressOf Me.Menu_AverageClicked), True, Me.m_mode = CullMode.Average)

      leave_one.ToolTipText = "Cull all coincident points except one"
      cull_all.ToolTipText = "Cull all coincident points"
      average.ToolTipText = "Merge all coincident points into one"
    End Sub

    Private Sub Menu_LeaveOneClicked(sender As Object, e As EventArgs)
      If Me.m_mode <> CullMode.LeaveOne Then
        Me.RecordUndoEvent("Point Cull Mode")
        Me.m_mode = CullMode.LeaveOne
        Me.UpdateMessage()
        ' The mode changes the outputs, so the solution is expired and recomputed rather than only
        ' redrawn.
        ExpireSolution(True)
      End If
    End Sub

    Private Sub Menu_CullAllClicked(sender As Object, e As EventArgs)
      If Me.m_mode <> CullMode.CullAll Then
        Me.RecordUndoEvent("Point Cull Mode")
        Me.m_mode = CullMode.CullAll
        Me.UpdateMessage()
        ExpireSolution(True)
      End If
    End Sub

    Private Sub Menu_AverageClicked(sender As Object, e As EventArgs)
      If Me.m_mode <> CullMode.Average Then
        Me.RecordUndoEvent("Point Cull Mode")
        Me.m_mode = CullMode.Average
        Me.UpdateMessage()
        ExpireSolution(True)
      End If
    End Sub

    ''' <summary>
    ''' A mode value outside the three cases leaves the message unchanged.
    ''' </summary>
    Private Sub UpdateMessage()
      Select Case Me.m_mode
        Case CullMode.LeaveOne
          Message = "Leave One"
        Case CullMode.CullAll
          Message = "Cull All"
        Case CullMode.Average
          Message = "Average"
      End Select
    End Sub

    Public Overrides Function Write(writer As GH_IWriter) As Boolean
      writer.SetInt32("CullMode", CInt(Me.m_mode))
      Return MyBase.Write(writer)
    End Function

    Public Overrides Function Read(reader As GH_IReader) As Boolean
      ' Average is kept when the file has no "CullMode" value.
      Dim tmp As Integer = CullMode.Average
      reader.TryGetInt32("CullMode", tmp)
      Me.m_mode = DirectCast(tmp, CullMode)
      Me.UpdateMessage()
      Return MyBase.Read(reader)
    End Function

    <System.Diagnostics.DebuggerDisplay("{DebuggerDisplay}")>
    Private Class PointIndex
      Public Point As Point3d
      Public Index As Integer
      Public Weight As Integer

      <System.ComponentModel.EditorBrowsable(ComponentModel.EditorBrowsableState.Never)>
      Public ReadOnly Property DebuggerDisplay() As String
        Get
          ' Shows the index first, then the coordinates to two decimals, then the weight.
          Return String.Format("[{3}]({0:0.00},{1:0.00},{2:0.00}) w={4}", Point.X, Point.Y, Point.Z, Index, Weight)
        End Get
      End Property
    End Class
  End Class

End Namespace
