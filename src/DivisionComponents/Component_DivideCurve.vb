Imports Grasshopper.Kernel
Imports Grasshopper.Kernel.Data
Imports Grasshopper.Kernel.Types
Imports Grasshopper.Kernel.Parameters
Imports System.Drawing
Imports Rhino.Geometry

Namespace DivisionComponents
''' <summary>
''' Divides a curve a number of times
''' </summary>
Public Class Component_DivideCurve
    Inherits GH_TaskCapableComponent(Of List(Of DivisionItem))
    Implements IGH_InitCodeAware

    ''' <summary>
    ''' Creates comparable for curve division data
    ''' </summary>
    Public Class DivisionItem
        Implements IComparable(Of DivisionItem)

        Public Point As Point3d
        ''' <summary>
        ''' Unit tangent vector
        ''' </summary>
        Public Tangent As Vector3d
        Public Parameter As Double
        ''' <summary>
        ''' Constructs a new item
        ''' </summary>
        Public Sub New()
        End Sub
        ''' <summary>
        ''' Compare division items according to their curve parameter
        ''' </summary>
        Public Function CompareTo(other As DivisionItem) As Integer Implements System.IComparable(Of DivisionItem).CompareTo
            ' Sorting by curve parameter lets kink items slot in between the regular division
            ' items.
            Return Parameter.CompareTo(other.Parameter)
        End Function

    End Class
    ''' <summary>
    ''' Creates a new instance of the divide curve component
    ''' </summary>
    Public Sub New()
        MyBase.New("Divide Curve", "Divide", "Divide a curve into equal length segments", "Curve", "Division")
    End Sub
    ''' <summary>
    ''' Assigns the init code to the count input
    ''' </summary>
    Public Sub SetInitCode(code As String) Implements IGH_InitCodeAware.SetInitCode
        ' Index 1 is the Count input.
        MyBase.AssignInitCodeToInputParameter(1, code)
    End Sub
    ''' <summary>
    ''' Registers all input parameters.
    ''' </summary>
    Protected Overrides Sub RegisterInputParams(pManager As GH_Component.GH_InputParamManager)
        pManager.AddCurveParameter("Curve", "C", "Curve to divide", GH_ParamAccess.item)
        pManager.AddIntegerParameter("Count", "N", "Number of segments", GH_ParamAccess.item, 10)
        pManager.AddBooleanParameter("Kinks", "K", "Split segments at kinks", GH_ParamAccess.item, False)
    End Sub
    ''' <summary>
    ''' Registers all output parameters.
    ''' </summary>
    Protected Overrides Sub RegisterOutputParams(pManager As GH_Component.GH_OutputParamManager)
        pManager.AddPointParameter("Points", "P", "Division points", GH_ParamAccess.list)
        pManager.AddVectorParameter("Tangents", "T", "Tangent vectors at division points", GH_ParamAccess.list)
        pManager.AddNumberParameter("Parameters", "t", "Parameter values at division points", GH_ParamAccess.list)
    End Sub
    ''' <summary>
    ''' Calculates division of curve
    ''' </summary>
    ''' <param name="crv">Curve to be divided</param>
    ''' <param name="count">Number of divisions</param>
    ''' <param name="split">Split at kinks</param>
    ''' <returns>List of division items</returns>
    Private Function Compute(crv As Curve, count As Integer, split As Boolean) As List(Of DivisionItem)
        ' The capacity covers the regular division only; kink items grow the list past it.
        Dim items As New List(Of DivisionItem)(Math.Max(count, 0))

        ' With a count of zero or less the regular division is skipped, so a true Kinks input
        ' yields kink points only.
        If (count > 0) Then
            Dim t() As Double
            Dim p As Point3d() = Nothing
            ' With ends included, the start parameter is always present. The points in p pair
            ' index for index with the parameters in t, so p(i) belongs to t(i).
            t = crv.DivideByCount(count, True, p)
            ' A failed division adds no division items.
            If t Is Nothing Then t = New Double() {}
            For i As Integer = 0 To t.Length - 1
                Dim k As Double = t(i)
                Dim item As New DivisionItem()
                item.Parameter = k
                item.Point = p(i)
                item.Tangent = crv.TangentAt(k)
                items.Add(item)
            Next
        End If
        If (split) Then
            Dim current As Double
            ' The search domain runs from a to b, and a moves forward after every hit.
            Dim a As Double = crv.Domain(0)
            Dim b As Double = crv.Domain(1)
            current = a

            'Loop over the curve and calculate discontinuities
            Do Until Not crv.GetNextDiscontinuity(Continuity.C1_continuous, a, b, current) OrElse Math.Abs(current - b) < 4.9407E-320
                Dim item As New DivisionItem()
                item.Parameter = current
                item.Point = crv.PointAt(current)
                item.Tangent = crv.TangentAt(current)
                items.Add(item)
                ' Moving a to the last hit makes the next search start past it; without this the
                ' same kink would be found again and again.
                a = current
            Loop

            'Discontinuities aren't necessarily sorted 
            items.Sort()
        End If

        ' A kink that coincides with a division parameter appears twice, because duplicates are
        ' not removed.
        Return items
    End Function
    ''' <summary>
    ''' Solves the component
    ''' </summary>
    Protected Overrides Sub SolveInstance(DA As IGH_DataAccess)
        ' In the pre-solve pass the inputs are read and a task is queued. Nothing is queued when
        ' inputs are missing, so every iteration keeps its own slot in TaskList.
        If (InPreSolve) Then
            Dim crv As Curve = Nothing
            Dim count As Integer = -1
            Dim split As Boolean = False
            Dim computeTask As Task(Of List(Of DivisionItem)) = Nothing
            If (DA.GetData(0, crv) AndAlso _
                DA.GetData(1, count) AndAlso _
                DA.GetData(2, split)) Then
                ' The lambda captures locals of this call only, so parallel iterations do not
                ' share inputs.
                computeTask = Task.Run(Function() Compute(crv, count, split), CancelToken)
            End If
            TaskList.Add(computeTask)
            Return
        End If

        Dim items As List(Of DivisionItem) = Nothing
        ' When no task result exists for this iteration, the same Compute runs inline with freshly
        ' read inputs.
        If (Not GetSolveResults(DA, items)) Then
            Dim crv As Curve = Nothing
            Dim count As Integer = -1
            Dim split As Boolean = False
            If (Not DA.GetData(0, crv)) Then Return
            If (Not DA.GetData(1, count)) Then Return
            If (Not DA.GetData(2, split)) Then Return
            items = Compute(crv, count, split)
        End If

        ' Items is Nothing when the queued task was Nothing, that is when inputs were missing; all
        ' outputs stay unset.
        If (items Is Nothing) Then Return

        ' The three output lists are filled in one pass so that indices stay aligned across
        ' points, tangents and parameters.
        Dim nn As Integer = items.Count
        Dim lp As List(Of GH_Point) = New List(Of GH_Point)(nn)
        Dim lt As List(Of GH_Vector) = New List(Of GH_Vector)(nn)
        Dim ln As List(Of GH_Number) = New List(Of GH_Number)(nn)

        For Each item As DivisionItem In items
            lp.Add(New GH_Point(item.Point))
            lt.Add(New GH_Vector(item.Tangent))
            ln.Add(New GH_Number(item.Parameter))
        Next


        DA.SetDataList(0, lp)
        DA.SetDataList(1, lt)
        DA.SetDataList(2, ln)

    End Sub
    ''' <summary>
    ''' The exposure of the component
    ''' </summary>
    Public Overrides ReadOnly Property Exposure As GH_Exposure
        Get
            Return GH_Exposure.primary
        End Get
    End Property
    ''' <summary>
    ''' Provides an Icon for the component.
    ''' </summary>
    Protected Overrides ReadOnly Property Icon As System.Drawing.Bitmap
        Get
            Return My.Resources.DivideCurve_24x24
        End Get
    End Property
    ''' <summary>
    ''' Gets the unique ID for this component. Do not change this ID after release.
    ''' </summary>
    Public Overrides ReadOnly Property ComponentGuid As Guid
        Get
            Return New Guid("{2162E72E-72FC-4bf8-9459-D4D82FA8AA14}")
        End Get
    End Property
End Class
End Namespace
