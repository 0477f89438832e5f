Imports Grasshopper.Kernel
Imports Grasshopper.Kernel.Types
Imports Rhino.Geometry

Namespace DivisionComponents
''' <summary>
''' Divides a curve by a preset length using the built-in RhinoCommon
''' functionality.
''' </summary>
Public Class Component_DivideCurveLength
    Inherits GH_Component
    Implements IGH_InitCodeAware

    ''' <summary>
    ''' Creates a new instance of the divide curve length component
    ''' </summary>
    Public Sub New()
        MyBase.New("Divide Length", "DivLength", "Divide a curve into segments with a preset length", "Curve", "Division")
    End Sub
    ''' <summary>
    ''' Assigns the init code to the length input
    ''' </summary>
    Public Sub SetInitCode(code As String) Implements IGH_InitCodeAware.SetInitCode
        ' Index 1 is the Length input.
        MyBase.AssignInitCodeToInputParameter(1, code)
    End Sub
    ''' <summary>
    ''' Registers all input parameters.
    ''' </summary>
    Protected Overrides Sub RegisterInputParams(pManager As GH_Component.GH_InputParamManager)
        pManager.AddCurveParameter("Curve", "C", "Curve to divide", GH_ParamAccess.item)
        pManager.AddNumberParameter("Length", "L", "Length of segments", GH_ParamAccess.item)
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
    ''' Solves the component
    ''' </summary>
    Protected Overrides Sub SolveInstance(DA As IGH_DataAccess)
        Dim crv As Curve = Nothing
        ' NaN as the start value, together with IsValidDouble below, keeps a length that failed to
        ' read, or that is infinite, out of the division.
        Dim length As Double = Double.NaN

        If (DA.GetData(0, crv) _
            AndAlso DA.GetData(1, length) _
            AndAlso Rhino.RhinoMath.IsValidDouble(length)) Then

            Dim dLen As Double = crv.GetLength()
            ' Lengths under a millionth of the curve length are rejected to avoid huge point
            ' counts. For example, a curve of length 50 needs at least 0.00005. Negative lengths
            ' also fail here whenever the curve has a positive length.
            If (length < 0.000001 * dLen) Then
                AddRuntimeMessage(GH_RuntimeMessageLevel.Error, "Division length too small, operation aborted")
                Return
            End If

            ' Ends are included, so the start parameter is always the first entry.
            Dim t() As Double = crv.DivideByLength(length, True)
            ' When no division comes back, the start parameter alone is output, so the component
            ' still yields one point.
            If (t Is Nothing) Then
                t = New Double() {crv.Domain.T0}
            End If
            Dim lp As List(Of GH_Point) = New List(Of GH_Point)()
            Dim lt As List(Of GH_Vector) = New List(Of GH_Vector)()
            Dim ln As List(Of GH_Number) = New List(Of GH_Number)()

            ' Points and tangents are evaluated from the same parameter, keeping all three lists
            ' index aligned.
            For i As Integer = 0 To t.Length - 1
                lp.Add(New GH_Point(crv.PointAt(t(i))))
                lt.Add(New GH_Vector(crv.TangentAt(t(i))))
                ln.Add(New GH_Number(t(i)))
            Next

            DA.SetDataList(0, lp)
            DA.SetDataList(1, lt)
            DA.SetDataList(2, ln)
        End If
    End Sub
    ''' <summary>
    ''' The exposure of the component
    ''' </summary>
    Public Overrides ReadOnly Property Exposure As GH_Exposure
        Get
            Return GH_Exposure.primary Or GH_Exposure.obscure
        End Get
    End Property
    ''' <summary>
    ''' Provides an Icon for the component.
    ''' </summary>
    Protected Overrides ReadOnly Property Icon As System.Drawing.Bitmap
        Get
            Return My.Resources.DivideCurveLength_24x24
        End Get
    End Property
    ''' <summary>
    ''' Gets the unique ID for this component. Do not change this ID after release.
    ''' </summary>
    Public Overrides ReadOnly Property ComponentGuid As Guid
        Get
            Return New Guid("{FDC466A9-D3B8-4056-852A-09DBA0F74ACA}")
        End Get
    End Property
End Class
End Namespace
