' Snaps one point onto a list of geometry in one of two modes chosen from the right-click menu:
' the single nearest result over all inputs, or one result per input object in input order. The
' mode lives in m_closest behind the ClosestOnly property, whose setter also relabels the
' component and switches both outputs between item and list access, so the data shape matches what
' SolveInstance writes. The menu handler flips that property and re-solves, and Write and Read
' carry it through saved files. The nearest point on each object comes from the class's
' ClosestPoint method.
Imports System.Collections.Generic
Imports System.Linq
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Windows.Forms.ToolStripMenuItem

Imports Grasshopper.Kernel
Imports Grasshopper.Kernel.Types
Imports Grasshopper.Kernel.Special

Imports Rhino
Imports Rhino.Geometry
Imports Rhino.Collections

Namespace PointComponents
Partial Public Class Component_PullPoint
    Inherits GH_Component

    ''' <summary>
    ''' Defaults to True, which matches the item access given to the outputs in
    ''' RegisterOutputParams; assigning this field directly would skip the access switch and message
    ''' update done by ClosestOnly.
    ''' </summary>
    Private m_closest As Boolean = True

    Public Sub New()
        MyBase.New("Pull Point", "Pull", _
                   "Pull a point to a variety of geometry.", _
                   "Vector", _
                   "Point")
        ' Sets the "Closest" label for the default mode; the property setter is not used here, so
        ' the outputs keep the access they were registered with.
        UpdateMessage()
    End Sub

    Protected Overrides Sub RegisterInputParams(pManager As GH_Component.GH_InputParamManager)
        pManager.AddPointParameter("Point", "P", "Point to search from", GH_ParamAccess.item)
        pManager.AddGeometryParameter("Geometry", "G", "Geometry that pulls", GH_ParamAccess.list)
    End Sub

    Protected Overrides Sub RegisterOutputParams(pManager As GH_Component.GH_OutputParamManager)
        pManager.AddPointParameter("Closest Point", "P", "Point on [G] closest to [P]", GH_ParamAccess.item)
        pManager.AddNumberParameter("Distance", "D", "Distance between [P] and its projection onto [G]", GH_ParamAccess.item)
    End Sub

    Protected Overrides Sub SolveInstance(DA As IGH_DataAccess)
        Dim testpt As Point3d = Point3d.Unset
        Dim geom As New List(Of IGH_GeometricGoo)

        If (Not DA.GetData(0, testpt) OrElse
             Not DA.GetDataList(1, geom) OrElse
             Not testpt.IsValid OrElse geom.Count = 0) Then Return

        ' Closest mode: invalid results are skipped, and the strict less-than keeps the first
        ' object on ties, so for distances 3, 1, 1 the second object wins.
        If (ClosestOnly) Then
            'Walk the list of geometry, update the closest point and distance.
            Dim mindist As Double = System.Double.MaxValue
            Dim minpt As Point3d = Point3d.Unset
            For Each obj As IGH_GeometricGoo In geom
                Dim tmppt As Point3d = ClosestPoint(testpt, obj)
                If (Not tmppt.IsValid) Then Continue For
                Dim dist As Double = testpt.DistanceTo(tmppt)
                If (dist < mindist) Then
                    mindist = dist
                    minpt = tmppt
                End If
            Next obj

            ' mindist stays at MaxValue only when no object gave a valid point, so both outputs
            ' are cleared instead of receiving an Unset point.
            If (mindist = System.Double.MaxValue) Then
                DA.SetData(0, Nothing)
                DA.SetData(1, Nothing)
            Else
                DA.SetData(0, minpt)
                DA.SetData(1, mindist)
            End If

        Else
            ' All mode: one entry per input, with Nothing placeholders for null objects or invalid
            ' results, so output index k always matches geometry index k.
            Dim cpoints As New List(Of GH_Point)
            Dim cdist As New List(Of GH_Number)

            For Each obj As IGH_GeometricGoo In geom
                If obj Is Nothing Then
                    cpoints.Add(Nothing)
                    cdist.Add(Nothing)
                Else
                    Dim tmppt As Point3d = ClosestPoint(testpt, obj)
                    If Not tmppt.IsValid Then
                        cpoints.Add(Nothing)
                        cdist.Add(Nothing)
                    Else
                        Dim dist As Double = testpt.DistanceTo(tmppt)
                        cpoints.Add(New GH_Point(tmppt))
                        cdist.Add(New GH_Number(dist))
                    End If
                End If
            Next obj

            DA.SetDataList(0, cpoints)
            DA.SetDataList(1, cdist)
        End If

    End Sub

#Region "Right-Click Menu"

    ''' <summary>
    ''' Allow user to determine if only the closest object will be returned
    ''' </summary>
    Protected Overrides Sub AppendAdditionalComponentMenuItems(menu As ToolStripDropDown)
        GH_DocumentObject.Menu_AppendItem(menu, "Closest Only", AddressOf Menu_ClosestOnlyClicked, True, ClosestOnly).ToolTipText = "Only pull the point to the closest object"
    End Sub

    Private Sub Menu_ClosestOnlyClicked(sender As Object, e As EventArgs)
        ' The undo record is taken before the flip so undo restores the previous mode;
        ' ExpireSolution(True) then recomputes with the new output access.
        RecordUndoEvent("Closest Only")
        ClosestOnly = Not ClosestOnly
        ExpireSolution(True)
    End Sub

#End Region

    Public Overrides ReadOnly Property Exposure As GH_Exposure
        Get
            Return GH_Exposure.tertiary
        End Get
    End Property

    Protected Overrides ReadOnly Property Icon As System.Drawing.Bitmap
        Get
            Return My.Resources.GenericClosestPoint_24x24
        End Get
    End Property

    Public Overrides ReadOnly Property ComponentGuid As Guid
        Get
            Return New Guid("{902289DA-28DC-454B-98D4-B8F8AA234516}")
        End Get
    End Property

#Region " Attributes "

    ''' <summary>
    ''' The setter is the only path that keeps Message and the output access in step with the mode;
    ''' Read and the menu handler both go through it.
    ''' </summary>
    Public Property ClosestOnly() As Boolean
        Get
            Return m_closest
        End Get
        Set(value As Boolean)
            m_closest = value
            UpdateMessage()
            ' Item access in closest mode, list access otherwise, because SolveInstance calls
            ' SetData in one branch and SetDataList in the other.
            If m_closest Then
                For Each pOut As IGH_Param In Params.Output
                    pOut.Access = GH_ParamAccess.item
                Next
            Else
                For Each pOut As IGH_Param In Params.Output
                    pOut.Access = GH_ParamAccess.list
                Next
            End If
        End Set
    End Property

    Private Sub UpdateMessage()
        If ClosestOnly Then
            Message = "Closest"
        Else
            Message = "All"
        End If
    End Sub

#End Region

#Region " IO "

    Public Overrides Function Write(writer As GH_IO.Serialization.GH_IWriter) As Boolean
        writer.SetBoolean("ClosestOnly", ClosestOnly)
        Return MyBase.Write(writer)
    End Function


    Public Overrides Function Read(reader As GH_IO.Serialization.GH_IReader) As Boolean
        ' Files lacking the key fall back to True, the same default as m_closest; assigning
        ' through the property restores the output access before the base class reads the rest.
        Dim closest As Boolean = True
        reader.TryGetBoolean("ClosestOnly", closest)
        Me.ClosestOnly = closest
        Return MyBase.Read(reader)
    End Function

#End Region

End Class
End Namespace
