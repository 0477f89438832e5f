' Samples a surface at evenly spaced parameter values and outputs a frame and the {u, v} parameter
' pair at each sample. SolveInstance reads the surface and two segment counts and splits each face
' domain into that many equal steps. It walks U in the outer loop and V in the inner loop. Each U
' column becomes one branch in both output trees under the same path. On trimmed faces, samples
' outside the trim are skipped, so a branch can hold fewer than V count plus one items.
Imports System
Imports System.Collections.Generic

Imports Grasshopper.Kernel
Imports Grasshopper.Kernel.Data
Imports Grasshopper.Kernel.Types
Imports Rhino.Geometry

Namespace DivisionComponents
    Public Class Component_SurfaceFrames
        Inherits GH_Component

        Public Overrides ReadOnly Property Exposure() As GH_Exposure
            Get
                Return GH_Exposure.primary
            End Get
        End Property


        Public Sub New()                                                    'Constructor
            ' Places the component under the Surface tab in the Util panel.
            MyBase.New("Surface Frames", "SFrames", "Generate a grid of {uv} frames on a surface", "Surface", "Util")
        End Sub


        Protected Overrides Sub RegisterInputParams(ByVal pManager As GH_Component.GH_InputParamManager)                                          'Register input parameters
            pManager.AddSurfaceParameter("Surface", "S", "Surface to divide", GH_ParamAccess.item)
            ' The default of 10 segments gives 11 samples per direction, because both ends of the
            ' domain are sampled.
            pManager.AddIntegerParameter("U Count", "U", "Number of segments in U-direction", GH_ParamAccess.item, 10)
            pManager.AddIntegerParameter("V Count", "V", "Number of segments in V-direction", GH_ParamAccess.item, 10)
        End Sub

        Protected Overrides Sub RegisterOutputParams(ByVal pManager As GH_Component.GH_OutputParamManager)                                       'Register output parameters
            pManager.AddPlaneParameter("Frames", "F", "Surface Frames", GH_ParamAccess.tree)
            pManager.AddPointParameter("Parameters", "uv", "Parameter coordinates at division points", GH_ParamAccess.tree)
            ' The uv points are built as (u, v, 0) from parameter values, not model positions, so
            ' their preview is hidden.
            pManager.HideParameter(1)
        End Sub

        Protected Overrides ReadOnly Property Icon() As System.Drawing.Bitmap                                                                   'Component icon
            Get
                Return My.Resources.SurfaceFrames_24x24
            End Get
        End Property

        Public Overrides ReadOnly Property ComponentGuid() As Guid                                                                              'Component GUID
            Get
                ' Saved documents find this component by its GUID, so changing it would break
                ' existing files.
                Return New Guid("{332378F4-ACB2-43fe-8593-ED22BFEB2721}")
            End Get
        End Property

        Protected Overrides Sub SolveInstance(ByVal DA As IGH_DataAccess)                                                                       'Actual component function
            Dim srf As GH_Surface = Nothing : Dim fu As GH_Integer = Nothing : Dim fv As GH_Integer = Nothing
            ' A missing input ends this solve with no output and no message.
            If Not DA.GetData(0, srf) Then Exit Sub
            If Not DA.GetData(1, fu) Then Exit Sub
            If Not DA.GetData(2, fv) Then Exit Sub
            If Not fu.IsValid OrElse Not fv.IsValid Then Exit Sub
            ' A count of zero or less is rejected without a message, before the step sizes below
            ' divide by it.
            If fu.Value <= 0 OrElse fv.Value <= 0 Then Exit Sub

            Dim domU As Interval = srf.Face.Domain(0)
            Dim domV As Interval = srf.Face.Domain(1)

            ' For example, a domain 0 to 1 with U count 4 gives a step of 0.25 and samples 0,
            ' 0.25, 0.5, 0.75 and 1.
            Dim u_step As Double = domU.Length / fu.Value
            Dim v_step As Double = domV.Length / fv.Value

            ' The output path is the surface input's current branch plus its item index, so each
            ' surface gets its own sub-tree. For example, item 2 in branch {0} writes branches
            ' {0;2;0}, {0;2;1} and so on.
            Dim loc_path As GH_Path = New GH_Path(DA.ParameterTargetPath(0))
            loc_path = loc_path.AppendElement(DA.ParameterTargetIndex(0))

            Dim full_str_plane As New GH_Structure(Of GH_Plane)
            Dim full_str_point As New GH_Structure(Of GH_Point)

            ' Starts at -1 so that the first increment gives branch index 0.
            Dim tree_u_index As Integer = -1

            ' The bound is padded by half a step, so rounding from repeated additions of u_step
            ' still reaches domU.Max without adding a sample past it.
            For i As Double = domU.Min To domU.Max + 0.5 * u_step Step u_step

                tree_u_index += 1

                Dim line_points As New List(Of GH_Plane)
                Dim line_points_param As New List(Of GH_Point)
                For j As Double = domV.Min To domV.Max + 0.5 * v_step Step v_step
                    ' An untrimmed face accepts every sample. A trimmed face keeps only the
                    ' parameters that IsPointOnFace reports as lying on it.
                    If srf.Value.IsSurface OrElse srf.IsPointOnFace(i, j) Then
                        Dim tstPlane As Plane
                        ' When a frame cannot be evaluated, the sample is dropped from both lists
                        ' together, so the lists stay paired.
                        If srf.Face.FrameAt(i, j, tstPlane) Then
                            line_points.Add(New GH_Plane(tstPlane))
                            line_points_param.Add(New GH_Point(New Point3d(i, j, 0)))
                        End If
                    End If
                Next
                ' Both trees get the same branch path, so item k of a frames branch matches item k
                ' of the matching uv branch.
                full_str_plane.AppendRange(line_points, loc_path.AppendElement(tree_u_index))
                full_str_point.AppendRange(line_points_param, loc_path.AppendElement(tree_u_index))

            Next
            DA.SetDataTree(0, full_str_plane)
            DA.SetDataTree(1, full_str_point)
        End Sub
    End Class

End Namespace
