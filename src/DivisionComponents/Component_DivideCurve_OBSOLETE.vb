' Divides a curve into a requested number of equal-length segments and outputs the division
' points, tangents and curve parameters as three lists. The registration methods declare one curve
' input and one integer input (default 10), plus three list outputs. SolveInstance reads and
' writes these by position (inputs 0 and 1, outputs 0 to 2), so registration order and the indices
' must stay aligned. The component is hidden from the toolbar but still keeps its fixed identity.
Imports Grasshopper
Imports Grasshopper.Kernel
Imports Rhino.Geometry

Namespace DivisionComponents
    Public Class Component_DivideCurve_OBSOLETE
        Inherits GH_Component

        Public Sub New()
            MyBase.New("Divide curve [OBSOLETE]", "Div", "[OBSOLETE; Replaced by new Divide Component]", "Curve", "Util")
        End Sub

        ''' <summary>Registers all the input parameters for this component.</summary>
        Protected Overrides Sub RegisterInputParams(pManager As GH_Component.GH_InputParamManager)
            pManager.AddCurveParameter("Curve", "C", "Curve to divide", GH_ParamAccess.item)
            pManager.AddIntegerParameter("Number", "N", "Number of segments", GH_ParamAccess.item, 10)
        End Sub

        Protected Overrides Sub RegisterOutputParams(pManager As GH_Component.GH_OutputParamManager)
            pManager.AddPointParameter("Points", "P", "Division points", GH_ParamAccess.list)
            pManager.AddVectorParameter("Tangents", "T", "Tangent vectors at division points", GH_ParamAccess.list)
            pManager.AddNumberParameter("Parameters", "t", "Parameter values at division points", GH_ParamAccess.list)
        End Sub

        Protected Overrides Sub SolveInstance(iData As IGH_DataAccess)
            Dim inputCrv As Grasshopper.Kernel.Types.GH_Curve = Nothing
            Dim segmentCount As Integer = -1

            If Not iData.GetData(0, inputCrv) Then Return
            If Not iData.GetData(1, segmentCount) Then Return
            ' Non-positive segment counts end the solve quietly with empty outputs and no runtime
            ' message.
            If inputCrv Is Nothing Or segmentCount <= 0 Then Return

            ' extra checks
            Dim curve As Curve = inputCrv.Value

            If curve Is Nothing Then
                AddRuntimeMessage(GH_RuntimeMessageLevel.Error, "Curve object could not be reconstructed")
                Return
            End If

            ' Passing True includes the curve's end points, so an open curve yields segmentCount+1
            ' parameters (10 segments give 11), while a closed curve yields segmentCount because
            ' its end coincides with its start.
            Dim par As Double() = curve.DivideByCount(segmentCount, True)

            ' A null or empty division result ends the solve with no outputs set and no message.
            If par Is Nothing Then
                Return
            End If
            If par.Length <= 0 Then
                Return
            End If

            Dim points As New List(Of Point3d)
            Dim tangents As New List(Of Vector3d)
            ' The point and tangent for each parameter are taken in the same pass, so all three
            ' output lists stay index-matched.
            For Each t As Double In par
                points.Add(curve.PointAt(t))
                tangents.Add(curve.TangentAt(t))
            Next
            iData.SetDataList(0, points)
            iData.SetDataList(1, tangents)
            iData.SetDataList(2, par)
        End Sub

        Protected Overrides ReadOnly Property Icon As Drawing.Bitmap
            Get
                Return Nothing
            End Get
        End Property

        Public Overrides ReadOnly Property ComponentGuid As Guid
            Get
                ' Saved definitions find this component by this GUID, so changing it would stop
                ' them resolving to this class.
                Return New Guid("{93B1066F-060E-440d-A638-AAE8CBE7ACB7}")
            End Get
        End Property

        Public Overrides ReadOnly Property Exposure As GH_Exposure
            Get
                Return GH_Exposure.hidden
            End Get
        End Property
       
    End Class
End Namespace
