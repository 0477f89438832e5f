' Splits a list of points into clusters in which each point is joined to another in its cluster by
' a chain of steps no longer than the distance threshold. Valid points become tagged Node3 entries
' held in a list and a search tree. Each cluster starts from the last ungrouped point and grows
' outward in waves, and each wave queries the tree around the previous wave's points. Found nodes
' are taken out of the tree, its node list and the pending list together, so no point can join two
' clusters. Clusters are written out as branches holding the points and their input indices.
Imports Grasshopper.Kernel
Imports Grasshopper.Kernel.Types
Imports Grasshopper.Kernel.Data
Imports Grasshopper.Kernel.Geometry

Imports Rhino
Imports Rhino.Geometry

Namespace PointComponents
  ''' <summary>
  ''' Point grouping component.
  ''' </summary>
  Public Class Component_PointGroups
    Inherits GH_Component

    Public Sub New()
      MyBase.New("Point Groups", "PGroups", "Create groups from nearby points", "Vector", "Point")
    End Sub

    Protected Overrides ReadOnly Property Icon() As System.Drawing.Bitmap
      Get
        Return My.Resources.PointGroups_24x24
      End Get
    End Property
    Public Overrides ReadOnly Property Exposure() As GH_Exposure
      Get
        Return GH_Exposure.tertiary Or GH_Exposure.obscure
      End Get
    End Property
    Public Overrides ReadOnly Property ComponentGuid() As Guid
      Get
        Return New System.Guid("{81F6AFC9-22D9-49f0-8579-1FD7E0DF6FA6}")
      End Get
    End Property

    Protected Overrides Sub RegisterInputParams(ByVal pManager As GH_InputParamManager)
      pManager.AddPointParameter("Points", "P", "Points to group", GH_ParamAccess.list)
      pManager.AddNumberParameter("Distance", "D", "Distance threshold for group inclusion", GH_ParamAccess.item)
    End Sub

    Protected Overrides Sub RegisterOutputParams(ByVal pManager As GH_OutputParamManager)
      pManager.AddPointParameter("Groups", "G", "Point groups", GH_ParamAccess.tree)
      pManager.AddIntegerParameter("Indices", "I", "Group indices", GH_ParamAccess.tree)
    End Sub

    Protected Overrides Sub SolveInstance(ByVal DA As IGH_DataAccess)
      Dim pts As New List(Of GH_Point)
      Dim threshold As Double = Double.NaN
      If Not DA.GetDataList(0, pts) Then Return
      If Not DA.GetData(1, threshold) Then Return

      ' Negative, NaN or otherwise invalid distances raise a warning and fall back to the minimum
      ' distance instead of ending the solve.
      If threshold < 0 OrElse Not RhinoMath.IsValidDouble(threshold) Then
        Me.AddRuntimeMessage(GH_RuntimeMessageLevel.Warning, "Distance threshold must be a positive value")
        threshold = Math.E * 0.000000000001
      End If

      ' A valid distance below the floor, such as 0, is raised to it so the proximity search
      ' always has a positive radius. At the floor, only practically coincident points group
      ' together.
      If threshold < Math.E * 0.000000000001 Then
        threshold = Math.E * 0.000000000001
      End If

      If pts.Count = 0 Then
        Me.AddRuntimeMessage(GH_RuntimeMessageLevel.Error, "You must supply at least one point")
        Return
      End If

      ' Create point list
      Dim nlsP As New Node3List()
      ' A second list of the same nodes tracks which points still await a group. nlsP stays paired
      ' with the tree, and proximity results index into it.
      Dim nlsPtsOther As New Node3List()
      For i As Integer = 0 To pts.Count - 1
        If pts(i) Is Nothing Then Continue For
        If Not pts(i).IsValid Then Continue For
        ' Each node is tagged with its input index i, so the Indices output refers to input
        ' positions. Skipped null or invalid items leave gaps in that numbering.
        Dim node As New Node3(pts(i).Value, i)
        nlsP.Append(node)
        nlsPtsOther.Append(node)
      Next

      ' Create tree
      Dim tree As Node3Tree = nlsP.CreateTree(0.1, False, 25)

      ' Create groups
      Dim trimcount As Integer = 0
      Dim groups As New List(Of Node3List)
      While nlsPtsOther.Count > 0
        Dim nlsGroup As New Node3List()
        groups.Add(nlsGroup)

        Dim nlsC As New Node3List() 'Node3 list for seeding
        ' The seed is the last pending node. It starts a new group and the first frontier, and it
        ' is removed from the tree so later queries cannot find it again.
        Dim i As Integer = nlsPtsOther.Count - 1
        Dim node As Node3 = nlsPtsOther(i)
        nlsGroup.Append(node)
        nlsC.Append(node)
        nlsPtsOther.RemoveAt(i)
        tree.Root.RemoveNode(nlsP, node)
        ' Counts seeds since the last trim. Once the count passes 25, the tree root's excess
        ' storage is trimmed inside the growth loop.
        trimcount += 1

        ' A seed that was the final pending point forms a one-point group and ends the search.
        If nlsPtsOther.Count = 0 Then Exit While

        ' Grows the group in waves. Each pass queries around every frontier node in nlsC, and the
        ' nodes gathered in nlsA become the next frontier.
        While True
          Dim nlsA As New Node3List 'Temp list


          For j As Integer = 0 To nlsC.Count - 1
            Dim proximity As New Node3Proximity(nlsC(j), -1, nlsP.Count, 0.0, threshold)
            tree.SolveProximity(proximity)

            If proximity.CurrentCount <> 0 Then
              Dim currentlist As New List(Of Integer)(proximity.IndexList)
              currentlist.Sort()

              ' Indices are sorted and visited from highest to lowest because removing a node
              ' shrinks nlsP (hence the Count checks). Descending order keeps the indices still to
              ' be read pointing at the same nodes.
              For n As Integer = currentlist.Count - 1 To 0 Step -1
                Dim boundingNode As Node3 = nlsP(currentlist(n))

                nlsPtsOther.Remove(boundingNode)
                tree.Root.RemoveNode(nlsP, boundingNode)
                nlsA.Append(boundingNode)
                nlsGroup.Append(boundingNode)
              Next
              If nlsP.Count = 0 Then Exit For
            End If
          Next

          If nlsP.Count = 0 Then Exit While
          ' A wave that found nothing closes the group, and the outer loop then seeds the next
          ' one.
          If nlsA.Count = 0 Then Exit While
          nlsC.Clear()
          nlsC.AppendRange(nlsA.InternalList)
          If trimcount > 25 Then
            tree.Root.TrimExcess()
            trimcount = 0
          End If
        End While
      End While

      ' Create output structure and set output
      Dim struc_pts As New GH_Structure(Of GH_Point)
      Dim struc_ind As New GH_Structure(Of GH_Integer)
      ' Each group becomes a branch under the solve's target path plus the group number. For
      ' example, target {0} and group 2 give {0;2}. Points and indices share that path, so their
      ' branches line up.
      Dim ghp As GH_Path = DA.ParameterTargetPath(0)

      For g As Integer = 0 To groups.Count - 1
        Dim [sub] As GH_Path = ghp.AppendElement(g)
        Dim p As New List(Of GH_Point)
        Dim ind As New List(Of GH_Integer)
        Dim groupNodes As Node3List = groups(g)
        For x As Integer = 0 To groupNodes.Count - 1
          p.Add(New GH_Point(New Point3d(groupNodes(x).x, groupNodes(x).y, groupNodes(x).z)))
          ind.Add(New GH_Integer(groupNodes(x).tag))
        Next
        struc_pts.AppendRange(p, [sub])
        struc_ind.AppendRange(ind, [sub])
      Next

      DA.SetDataTree(0, struc_pts)
      DA.SetDataTree(1, struc_ind)
    End Sub


  End Class

End Namespace
