Imports System.Collections.Generic
Imports System.Linq
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports System.Windows.Forms

Imports Grasshopper.Kernel
Imports Grasshopper.Kernel.Special
Imports Grasshopper.Kernel.Types
Imports Grasshopper.Kernel.Data

Imports Rhino
Imports Rhino.Geometry
Imports Rhino.Collections

Namespace PointComponents
''' <summary>
''' Keeps the N cloud points nearest to P, ordered by ascending distance. It uses one pass over the
''' cloud and a fixed-size sorted insertion array.
''' </summary>
Public Class Component_ClosestPoints
    Inherits GH_Component

    Public Sub New()
        MyBase.New("Closest Points", "CPs", "Find closest points in a point collection.", "Vector", "Point")
    End Sub

    '''<summary>
    ''' Registers all the input parameters for this component.
    '''</summary>
    Protected Overrides Sub RegisterInputParams(pManager As GH_Component.GH_InputParamManager)
        pManager.AddPointParameter("Point", "P", "Point to search from", GH_ParamAccess.item)
        pManager.AddPointParameter("Cloud", "C", "Cloud of points to search", GH_ParamAccess.list)
        pManager.AddIntegerParameter("Count", "N", "Number of closest points to find", GH_ParamAccess.item, 3)
    End Sub

    '''<summary>
    ''' Registers all the output parameters for this component.
    '''</summary>
    Protected Overrides Sub RegisterOutputParams(pManager As GH_Component.GH_OutputParamManager)
        pManager.AddPointParameter("Closest Point", "P", "Point in [C] closest to [P]", GH_ParamAccess.list)
        pManager.AddIntegerParameter("CP Index", "i", "Index of closest point", GH_ParamAccess.list)
        pManager.AddNumberParameter("Distance", "D", "Distance between [P] and [C](i)", GH_ParamAccess.list)
    End Sub

    '''<summary>
    ''' This is the method that actually does the work.
    '''</summary>
    '''<param name="DA">The DA object is used to retrieve from inputs and store in outputs.</param>
    Protected Overrides Sub SolveInstance(DA As IGH_DataAccess)
        Dim testpt As Point3d = Point3d.Unset
        Dim cloud As New List(Of GH_Point)
        Dim N As Integer
        If (Not DA.GetData(0, testpt) OrElse Not DA.GetDataList(1, cloud) OrElse
                Not DA.GetData(2, N) OrElse
                Not testpt.IsValid OrElse cloud.Count = 0) Then Return

        ' Zero or negative counts are rejected before the arrays are sized from N.
        If (N < 1) Then
            AddRuntimeMessage(GH_RuntimeMessageLevel.Error, "Count must be a positive integer")
            Return
        End If

        'The insertion array works like a simple, fixed-size array that puts
        'new entries in their appropriate location. It is kept as two
        'parallel arrays: one containing the indices of cloud points, and
        'the other their distances.

        Dim top As Integer() = New Integer(N - 1) {}
        Dim index As Integer
        Dim ixdist As Double() = New Double(N - 1) {}
        Dim compdist As Double
        Dim i As Integer

        ' Unused slots hold -1 and Double.MaxValue. MaxValue sorts after any real distance, so
        ' BinarySearch over a partly filled array still finds the right slot.
        For index = 0 To top.Length - 1
            top(index) = -1
            ixdist(index) = System.Double.MaxValue
        Next index

        'Now loop through the cloud of points, finding the "so-far" best 
        'points and updating our insertion array.
        For index = 0 To cloud.Count - 1
            ' Null or invalid cloud points are skipped, so fewer than N results can come back.
            ' Indices still refer to positions in the input list.
            If cloud(index) Is Nothing OrElse Not cloud(index).IsValid Then Continue For
            compdist = testpt.DistanceTo(cloud(index).Value)
            i = System.Array.BinarySearch(ixdist, compdist)
            'If the value is not found, BinarySearch returns the bitwise
            'complement of the index of the first element that is larger
            'than the value (or of array.Length if there is none), so a
            'bitwise complement recovers the insertion index.
            If (i < 0) Then
                i = Not i
            End If
            ' An insertion index equal to top.Length means the point is farther than every kept
            ' one, so it is dropped. For example, with N=3 and kept distances {1,4,9}, a new
            ' distance 5 gives i=2; 9 falls off and the distances become {1,4,5}.
            If (i < top.Length) Then
                ' This shifts from the end so each slot is copied before it is overwritten. The
                ' last entry is discarded.
                For j As Integer = top.Length - 1 To i + 1 Step -1
                    top(j) = top(j - 1)
                    ixdist(j) = ixdist(j - 1)
                Next j
                top(i) = index
                ixdist(i) = compdist
            End If
        Next index

        'Now build our return lists and return them.
        Dim cpoints As New List(Of GH_Point)(N), cindexes As New List(Of Integer)(N), cdists As New List(Of Double)(N)

        For i = 0 To top.Length - 1
            ' Filled slots are contiguous from the front, so the first -1 means the rest are empty
            ' too. This happens when the cloud has fewer valid points than N.
            If (top(i) < 0) Then Exit For
            cpoints.Add(cloud(top(i)))
            cindexes.Add(top(i))
            cdists.Add(ixdist(i))
        Next i

        DA.SetDataList(0, cpoints)
        DA.SetDataList(1, cindexes)
        DA.SetDataList(2, cdists)

    End Sub

    Public Overrides ReadOnly Property Exposure As GH_Exposure
        Get
            Return GH_Exposure.tertiary Or GH_Exposure.obscure
        End Get
    End Property

    '''<summary>
    ''' Provides an Icon for the component.
    '''</summary>
    Protected Overrides ReadOnly Property Icon As System.Drawing.Bitmap
        Get
            Return My.Resources.PointSetCPMultiple_24x24
        End Get
    End Property

    '''<summary>
    ''' Gets the unique ID for this component. Do not change this ID after release.
    '''</summary>
    Public Overrides ReadOnly Property ComponentGuid As Guid
        Get
            Return New Guid("{446014C4-C11C-45a7-8839-C45DC60950D6}")
        End Get
    End Property
End Class
End Namespace
