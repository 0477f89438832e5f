' Snaps one point onto a list of geometry, choosing between a single nearest result and one result
' per object from a Closest boolean input that defaults to True. Both branches ask the class's
' ClosestPoint method for a point on each object and measure the distance back to the search
' point. Hidden exposure keeps the component off the toolbar, while documents that contain it
' still find it through ComponentGuid.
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
Partial Public Class Component_PullPoint_OBSOLETE
    Inherits GH_Component

    Public Sub New()
        MyBase.New("Pull Point", "Pull", _
                   "Pull a point to a variety of geometry.", _
                   "Vector", _
                   "Point")
    End Sub

    Protected Overrides Sub RegisterInputParams(pManager As GH_Component.GH_InputParamManager)
        pManager.AddPointParameter("Point", "P", "Point to search from", GH_ParamAccess.item)
        pManager.AddGeometryParameter("Geometry", "G", "Geometry that pulls", GH_ParamAccess.list)
        pManager.AddBooleanParameter("Closest", "C", "Only return the closest pull", GH_ParamAccess.item, True)
    End Sub

    Protected Overrides Sub RegisterOutputParams(pManager As GH_Component.GH_OutputParamManager)
        pManager.AddPointParameter("Closest Point", "P", "Point on [G] closest to [P]", GH_ParamAccess.item)
        pManager.AddNumberParameter("Distance", "D", "Distance between [P] and its projection onto [G]", GH_ParamAccess.item)
    End Sub

    Protected Overrides Sub SolveInstance(DA As IGH_DataAccess)
        Dim testpt As Point3d = Point3d.Unset
        Dim closestOnly As Boolean
        Dim geom As New List(Of IGH_GeometricGoo)

        ' Any failed fetch, an invalid search point or an empty geometry list ends the solve
        ' before anything is written.
        If (Not DA.GetData(0, testpt) OrElse
             Not DA.GetData(2, closestOnly) OrElse
             Not DA.GetDataList(1, geom) OrElse
             Not testpt.IsValid OrElse geom.Count = 0) Then Return

        If (closestOnly) Then
            'Walk the list of geometry, update the closest point and distance.
            Dim mindist As Double = System.Double.MaxValue
            Dim minpt As Point3d = Point3d.Unset
            For Each obj As IGH_GeometricGoo In geom
                ' Null objects never reach ClosestPoint in this branch; invalid results are
                ' skipped too, and the strict less-than keeps the earliest object among equal
                ' distances.
                If obj Is Nothing Then Continue For
                Dim tmppt As Point3d = ClosestPoint(testpt, obj)
                If (Not tmppt.IsValid) Then Continue For
                Dim dist As Double = testpt.DistanceTo(tmppt)
                If (dist < mindist) Then
                    mindist = dist
                    minpt = tmppt
                End If
            Next obj

            ' Still MaxValue only when no object produced a valid point, in which case both
            ' outputs get Nothing.
            If (mindist = System.Double.MaxValue) Then
                DA.SetData(0, Nothing)
                DA.SetData(1, Nothing)
            Else
                DA.SetData(0, minpt)
                DA.SetData(1, mindist)
            End If

        Else
            Dim cpoints As New List(Of GH_Point)
            Dim cdist As New List(Of GH_Number)

            ' Each index j yields exactly one entry in both lists, with Nothing for a null object
            ' or an invalid result, so output positions line up with the geometry input.
            For j As Integer = 0 To geom.Count - 1
                Dim obj As IGH_GeometricGoo = geom(j)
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
            Next j

            DA.SetDataList(0, cpoints)
            DA.SetDataList(1, cdist)
        End If

    End Sub

    Public Overrides ReadOnly Property Exposure As GH_Exposure
        Get
            Return GH_Exposure.hidden
        End Get
    End Property

    Protected Overrides ReadOnly Property Icon As System.Drawing.Bitmap
        Get
            Return My.Resources.GenericClosestPoint_24x24
        End Get
    End Property

    Public Overrides ReadOnly Property ComponentGuid As Guid
        Get
            Return New Guid("{CF3A0865-4882-46bd-91A1-D512ACF95BE4}")
        End Get
    End Property
End Class
End Namespace
