' Sorts a list of points by X, then Y, then Z and reports where each sorted point came from.
' SolveInstance pairs every point with its input index in a PointIndexCombo, sorts those pairs,
' then rebuilds the point list and an index map from the sorted order. For inputs (2,0,0),
' (1,5,0), (1,0,0) the outputs are (1,0,0), (1,5,0), (2,0,0) with map 2, 1, 0.
Imports System.Collections.Generic
Imports System.Linq
Imports System.Runtime.InteropServices
Imports System.ComponentModel

Imports Grasshopper.Kernel
Imports Grasshopper.Kernel.Special
Imports Grasshopper.Kernel.Types
Imports Grasshopper.Kernel.Data

Imports Rhino
Imports Rhino.Geometry
Imports Rhino.Collections

Namespace PointComponents
Public Class Component_SortPoints
    Inherits GH_Component

    Public Sub New()
        MyBase.New("Sort Points", "Sort Pt", "Sort points by Euclidean coordinates (first x, then y, then z)", "Vector", "Point")
        ' Turns off the viewport preview by default.
        Hidden = True
    End Sub

    Public Overrides ReadOnly Property Exposure As GH_Exposure
        Get
            Return GH_Exposure.tertiary Or GH_Exposure.obscure
        End Get
    End Property

    Protected Overrides ReadOnly Property Icon As System.Drawing.Bitmap
        Get
            Return My.Resources.SortPoints_24x24
        End Get
    End Property

    Public Overrides ReadOnly Property ComponentGuid As Guid
        Get
            Return New Guid("{4E86BA36-05E2-4cc0-A0F5-3AD57C91F04E}")
        End Get
    End Property

    Protected Overrides Sub RegisterInputParams(pManager As GH_Component.GH_InputParamManager)
        pManager.AddPointParameter("Points", "P", "Points to sort", GH_ParamAccess.list)
    End Sub

    Protected Overrides Sub RegisterOutputParams(pManager As GH_Component.GH_OutputParamManager)
        pManager.AddPointParameter("Points", "P", "Sorted points", GH_ParamAccess.list)
        pManager.AddIntegerParameter("Indices", "I", "Point index map", GH_ParamAccess.list)
    End Sub

    Protected Overrides Sub SolveInstance(DA As IGH_DataAccess)
        Dim pts As New List(Of GH_Point)
        If Not DA.GetDataList(0, pts) OrElse pts.Count = 0 Then Return

        Dim pis As New List(Of PointIndexCombo)(pts.Count)
        For i As Integer = 0 To pts.Count - 1
            pis.Add(New PointIndexCombo(pts(i).Value, i))
        Next

        ' List.Sort is not stable, so equal points may come out in any relative order; invalid
        ' points sort ahead of all valid ones.
        pis.Sort()

        Dim sorted_pts As New List(Of GH_Point)(pts.Count)
        Dim map As New List(Of GH_Integer)(pts.Count)

        For i As Integer = 0 To pis.Count - 1
            Dim pi As PointIndexCombo = pis(i)
            ' The input GH_Point itself is output rather than a new one, and map(k) is the input
            ' index of the k-th sorted point.
            sorted_pts.Add(pts(pi.Index))
            map.Add(New GH_Integer(pi.Index))
        Next i
        
        DA.SetDataList(0, sorted_pts)
        DA.SetDataList(1, map)
    End Sub

    ''' <summary>
    ''' Pairs a point with its input index; Valid is cached at construction so CompareTo can order
    ''' invalid points without rechecking them.
    ''' </summary>
    Private Class PointIndexCombo
        Implements IComparable(Of PointIndexCombo)

        Public Valid As Boolean
        Public Point As Point3d
        Public Index As Integer

        Public Sub New(pt As Point3d, index As Integer)
            Me.Point = pt
            Me.Index = index
            Me.Valid = pt.IsValid
        End Sub

        Public Function CompareTo(other As PointIndexCombo) As Integer Implements System.IComparable(Of PointIndexCombo).CompareTo
            ' Invalid entries compare lower than valid ones and equal to each other; two valid
            ' entries fall back to Point3d.CompareTo, which orders by X, then Y, then Z.
            If Valid Then
                If other.Valid Then
                    Return Point.CompareTo(other.Point)
                Else
                    Return 1
                End If
            Else
                If other.Valid Then
                    Return -1
                Else
                    Return 0
                End If
            End If
        End Function

    End Class

End Class
End Namespace
