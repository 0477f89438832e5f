' Orders points by where their nearest location lies along a curve and returns an index map back
' to the input. SolveInstance projects each usable point onto the curve, stores the resulting
' curve parameter with the point and its index in a PointIndexCombo, sorts by that parameter, then
' emits points and indices in that order. The order follows the curve's parameter direction, so
' reversing the curve reverses the result.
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
Public Class Component_SortPointsAlongCurve
    Inherits GH_Component

    Public Sub New()
        MyBase.New("Sort Along Curve", "AlongCrv", "Sort points along a curve", "Vector", "Point")
        Hidden = True
    End Sub

    Public Overrides ReadOnly Property Exposure As GH_Exposure
        Get
            Return GH_Exposure.tertiary Or GH_Exposure.obscure
        End Get
    End Property

    Protected Overrides ReadOnly Property Icon As System.Drawing.Bitmap
        Get
            Return My.Resources.SortAlongCurve_24x24
        End Get
    End Property

    Public Overrides ReadOnly Property ComponentGuid As Guid
        Get
            Return New Guid("{59AAEBF8-6654-46b7-8386-89223C773978}")
        End Get
    End Property

    Protected Overrides Sub RegisterInputParams(pManager As GH_Component.GH_InputParamManager)
        pManager.AddPointParameter("Points", "P", "Points to sort", GH_ParamAccess.list)
        pManager.AddCurveParameter("Curve", "C", "Curve to sort along", GH_ParamAccess.item)
    End Sub

    Protected Overrides Sub RegisterOutputParams(pManager As GH_Component.GH_OutputParamManager)
        pManager.AddPointParameter("Points", "P", "Sorted points", GH_ParamAccess.list)
        pManager.AddIntegerParameter("Indices", "I", "Point index map", GH_ParamAccess.list)
    End Sub

    Protected Overrides Sub SolveInstance(DA As IGH_DataAccess)
        Dim pts As New List(Of GH_Point)

        If Not DA.GetDataList(0, pts) OrElse pts.Count = 0 Then Return
        Dim crv As Curve = Nothing
        ' The curve is fetched only after a non-empty point list is confirmed.
        If Not DA.GetData(1, crv) Then Return

        Dim pis As New List(Of PointIndexCombo)(pts.Count)

        For i As Integer = 0 To pts.Count - 1
            ' Null and invalid points are dropped rather than kept as placeholders, so the outputs
            ' can be shorter than the input while map values still refer to original positions.
            If pts(i) Is Nothing Then Continue For
            Dim pt As Point3d = pts(i).Value
            If (Not pt.IsValid) Then Continue For
            Dim param As Double
            ' param receives the curve parameter of the closest location; that parameter, not any
            ' distance, is the sort key.
            crv.ClosestPoint(pt, param)
            pis.Add(New PointIndexCombo(pt, i, param))
        Next

        ' Example: parameters 0.7, 0.2, 0.5 for inputs 0, 1, 2 sort to indices 1, 2, 0. Equal
        ' parameters have no guaranteed order because List.Sort is not stable.
        pis.Sort()

        Dim sorted_pts As New List(Of GH_Point)(pis.Count)
        Dim map As New List(Of GH_Integer)(pis.Count)

        For i As Integer = 0 To pis.Count - 1
            sorted_pts.Add(pts(pis(i).Index))
            map.Add(New GH_Integer(pis(i).Index))
        Next i

        DA.SetDataList(0, sorted_pts)
        DA.SetDataList(1, map)
    End Sub

    Private Class PointIndexCombo
        Implements IComparable(Of PointIndexCombo)

        Public Point As Point3d
        Public Index As Integer
        Public Param As Double

        Public Sub New(pt As Point3d, index As Integer, param As Double)
            Me.Point = pt
            Me.Index = index
            Me.Param = param
        End Sub

        Public Function CompareTo(other As PointIndexCombo) As Integer Implements System.IComparable(Of PointIndexCombo).CompareTo
            ' Compares only Param; Point is carried along but plays no part in the ordering.
            Return Me.Param.CompareTo(other.Param)
        End Function

    End Class

End Class
End Namespace
