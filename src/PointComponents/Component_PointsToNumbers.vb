' Converts between points and flat number lists using a coordinate mask, which picks the
' coordinates to use and their order. Component_PointsToNumbers walks the points and appends the
' masked coordinates of each one in turn. Component_NumbersToPoints does the reverse: it first
' checks that the number count is a whole multiple of the mask length, then consumes that many
' numbers per point. Both read the mask through CoordinateMaskParam seeded with XYZ. Feeding one
' component's output into the other with the same mask restores the masked coordinates, while
' unmasked ones come back as zero.
Imports System.Drawing
Imports System.Collections.Generic
Imports Grasshopper.Kernel
Imports Rhino.Geometry

Namespace PointComponents
    Public Class Component_PointsToNumbers
        Inherits GH_Component

#Region "Constructors"
        Public Sub New()
            MyBase.New("Points to Numbers", "Pt2Num", "Convert a list of points to a list of numbers", "Vector", "Point")
        End Sub
#End Region

#Region "Properties"
        Protected Overrides ReadOnly Property Icon As Bitmap
            Get
                Return My.Resources.PointsToNumbers_24x24
            End Get
        End Property
        Public Overrides ReadOnly Property Exposure As GH_Exposure
            Get
                Return GH_Exposure.primary Or GH_Exposure.obscure
            End Get
        End Property
        Public Overrides ReadOnly Property ComponentGuid As Guid
            Get
                Return New Guid("{D24169CC-9922-4923-92BC-B9222EFC413F}")
            End Get
        End Property
#End Region

#Region "Parameters"
        Protected Overrides Sub RegisterInputParams(pManager As GH_InputParamManager)
            ' The mask input is a CoordinateMaskParam seeded with XYZ, so an unwired component
            ' outputs all three coordinates.
            Dim MaskParam As New CoordinateMaskParam()
            MaskParam.SetPersistentData(CoordinateMask.XYZ)
            ' The default point gives an unwired component a visible result: with the default mask
            ' it outputs 1, 2, 3.
            pManager.AddPointParameter("Points", "P", "Points to parse", GH_ParamAccess.list, New Point3d(1, 2, 3))
            pManager.AddParameter(MaskParam, "Mask", "M", "Mask for coordinate extraction", GH_ParamAccess.item)
        End Sub
        Protected Overrides Sub RegisterOutputParams(pManager As GH_OutputParamManager)
            pManager.AddNumberParameter("Numbers", "N", "Ordered list of coordinates", GH_ParamAccess.list)
        End Sub
#End Region

#Region "Solve Instance"
        Protected Overrides Sub SolveInstance(DA As IGH_DataAccess)
            Dim pts As New List(Of Point3d)
            Dim mask As CoordinateMask = CoordinateMask.XYZ
            ' Nothing is output unless both the point list and the mask are read.
            If DA.GetDataList(0, pts) AndAlso DA.GetData(1, mask) Then
                Dim nums As New List(Of Double)
                For i As Integer = 0 To pts.Count - 1
                    ' Each point contributes one to three numbers in mask order. For example,
                    ' points (1,2,3) and (4,5,6) with mask ZX give 3, 1, 6, 4.
                    Select Case mask
                        Case CoordinateMask.X : nums.Add(pts(i).X)
                        Case CoordinateMask.XY : nums.Add(pts(i).X) : nums.Add(pts(i).Y)
                        Case CoordinateMask.XZ : nums.Add(pts(i).X) : nums.Add(pts(i).Z)
                        Case CoordinateMask.XYZ : nums.Add(pts(i).X) : nums.Add(pts(i).Y) : nums.Add(pts(i).Z)
                        Case CoordinateMask.XZY : nums.Add(pts(i).X) : nums.Add(pts(i).Z) : nums.Add(pts(i).Y)

                        Case CoordinateMask.Y : nums.Add(pts(i).Y)
                        Case CoordinateMask.YX : nums.Add(pts(i).Y) : nums.Add(pts(i).X)
                        Case CoordinateMask.YZ : nums.Add(pts(i).Y) : nums.Add(pts(i).Z)
                        Case CoordinateMask.YXZ : nums.Add(pts(i).Y) : nums.Add(pts(i).X) : nums.Add(pts(i).Z)
                        Case CoordinateMask.YZX : nums.Add(pts(i).Y) : nums.Add(pts(i).Z) : nums.Add(pts(i).X)

                        Case CoordinateMask.Z : nums.Add(pts(i).Z)
                        Case CoordinateMask.ZX : nums.Add(pts(i).Z) : nums.Add(pts(i).X)
                        Case CoordinateMask.ZY : nums.Add(pts(i).Z) : nums.Add(pts(i).Y)
                        Case CoordinateMask.ZXY : nums.Add(pts(i).Z) : nums.Add(pts(i).X) : nums.Add(pts(i).Y)
                        Case CoordinateMask.ZYX : nums.Add(pts(i).Z) : nums.Add(pts(i).Y) : nums.Add(pts(i).X)

                        ' Any other mask value, such as Unset, skips every point, so an unknown
                        ' mask yields an empty number list rather than an error.
                        Case Else
                            Continue For
                    End Select
                Next i
                DA.SetDataList(0, nums)
            End If
        End Sub
#End Region

    End Class

    Public Class Component_NumbersToPoints
        Inherits GH_Component

#Region "Constructors"
        Public Sub New()
            MyBase.New("Numbers to Points", "Num2Pt", "Convert a list of numbers to a list of points", "Vector", "Point")
        End Sub
#End Region

#Region "Properties"
        Protected Overrides ReadOnly Property Icon As Bitmap
            Get
                Return My.Resources.NumbersToPoints_24x24
            End Get
        End Property
        Public Overrides ReadOnly Property Exposure As GH_Exposure
            Get
                Return GH_Exposure.primary Or GH_Exposure.obscure
            End Get
        End Property
        Public Overrides ReadOnly Property ComponentGuid As Guid
            Get
                Return New Guid("{0AE07DA9-951B-4b9b-98CA-D312C252374D}")
            End Get
        End Property
#End Region

#Region "Parameters"
        Protected Overrides Sub RegisterInputParams(pManager As GH_InputParamManager)
            ' The numbers input is seeded with 1, 2, 3 so that, with the default XYZ mask, an
            ' unwired component outputs the point (1,2,3).
            Dim NumberParam As New Grasshopper.Kernel.Parameters.Param_Number()
            NumberParam.SetPersistentData(1.0, 2.0, 3.0)
            Dim MaskParam As New CoordinateMaskParam()
            MaskParam.SetPersistentData(CoordinateMask.XYZ)
            pManager.AddParameter(NumberParam, "Numbers", "N", "Numbers to merge into points", GH_ParamAccess.list)
            pManager.AddParameter(MaskParam, "Mask", "M", "Mask for coordinate composition", GH_ParamAccess.item)
        End Sub
        Protected Overrides Sub RegisterOutputParams(pManager As GH_OutputParamManager)
            pManager.AddPointParameter("Points", "P", "Ordered list of points", GH_ParamAccess.list)
        End Sub
#End Region

#Region "Solve Instance"
        Protected Overrides Sub SolveInstance(DA As IGH_DataAccess)
            Dim nums As New List(Of Double)
            Dim mask As CoordinateMask = CoordinateMask.XYZ
            If DA.GetDataList(0, nums) AndAlso DA.GetData(1, mask) Then

                'Test the specific mask
                Select Case mask
                    ' Two-coordinate masks need an even count. Five numbers under XY would leave
                    ' the last point half filled and make the reading loop index past the end of
                    ' the list, so they stop with an error and no output.
                    Case CoordinateMask.XY, CoordinateMask.XZ, _
                         CoordinateMask.YX, CoordinateMask.YZ, _
                         CoordinateMask.ZX, CoordinateMask.ZY

                        If nums.Count Mod 2 <> 0 Then
                            AddRuntimeMessage(GH_RuntimeMessageLevel.Error, "The amount of numbers must be a multiple of two.")
                            Return
                        End If

                    ' Three-coordinate masks need a multiple of three: seven numbers fail because
                    ' 7 Mod 3 = 1.
                    Case CoordinateMask.XYZ, CoordinateMask.XZY, _
                         CoordinateMask.YXZ, CoordinateMask.YZX, _
                         CoordinateMask.ZXY, CoordinateMask.ZYX

                        If nums.Count Mod 3 <> 0 Then
                            AddRuntimeMessage(GH_RuntimeMessageLevel.Error, "The amount of numbers must be a multiple of three.")
                            Return
                        End If
                    ' Single-coordinate masks accept any count and make one point per number.
                    Case CoordinateMask.X, CoordinateMask.Y, CoordinateMask.Z
                        'continue
                    Case Else
                        ' Any other mask, such as Unset, stops with an error and sets no output.
                        AddRuntimeMessage(GH_RuntimeMessageLevel.Error, "Invalid coordinate mask.")
                        Return
                End Select

                'Set the results based on the specific mask
                Dim pts As New List(Of Point3d)
                ' i is the read cursor into nums, and each pass advances it by the mask length.
                Dim i As Integer = 0
                ' p is declared once outside the loop and never receives the coordinates the mask
                ' leaves out, so those stay zero for every point. For example, 1, 2, 3, 4 under XZ
                ' gives (1,0,2) and (3,0,4).
                Dim p As Point3d
                While (i < nums.Count)
                    Select Case mask
                        Case CoordinateMask.X : p.X = nums(i) : i += 1
                        Case CoordinateMask.XY : p.X = nums(i) : i += 1 : p.Y = nums(i) : i += 1
                        Case CoordinateMask.XZ : p.X = nums(i) : i += 1 : p.Z = nums(i) : i += 1
                        Case CoordinateMask.XYZ : p.X = nums(i) : i += 1 : p.Y = nums(i) : i += 1 : p.Z = nums(i) : i += 1
                        Case CoordinateMask.XZY : p.X = nums(i) : i += 1 : p.Z = nums(i) : i += 1 : p.Y = nums(i) : i += 1

                        Case CoordinateMask.Y : p.Y = nums(i) : i += 1
                        Case CoordinateMask.YX : p.Y = nums(i) : i += 1 : p.X = nums(i) : i += 1
                        Case CoordinateMask.YZ : p.Y = nums(i) : i += 1 : p.Z = nums(i) : i += 1
                        Case CoordinateMask.YXZ : p.Y = nums(i) : i += 1 : p.X = nums(i) : i += 1 : p.Z = nums(i) : i += 1
                        Case CoordinateMask.YZX : p.Y = nums(i) : i += 1 : p.Z = nums(i) : i += 1 : p.X = nums(i) : i += 1

                        Case CoordinateMask.Z : p.Z = nums(i) : i += 1
                        Case CoordinateMask.ZX : p.Z = nums(i) : i += 1 : p.X = nums(i) : i += 1
                        Case CoordinateMask.ZY : p.Z = nums(i) : i += 1 : p.Y = nums(i) : i += 1
                        Case CoordinateMask.ZXY : p.Z = nums(i) : i += 1 : p.X = nums(i) : i += 1 : p.Y = nums(i) : i += 1
                        Case CoordinateMask.ZYX : p.Z = nums(i) : i += 1 : p.Y = nums(i) : i += 1 : p.X = nums(i) : i += 1

                        ' This mirrors the validation above: masks outside the listed cases end
                        ' with an error and no output.
                        Case Else
                            AddRuntimeMessage(GH_RuntimeMessageLevel.Error, "Invalid coordinate mask.")
                            Return
                    End Select
                    ' Point3d is a structure, so adding p stores its current values, and the next
                    ' pass can overwrite p without changing points already in the list.
                    pts.Add(p)
                End While
                DA.SetDataList(0, pts)

            End If
        End Sub
#End Region

    End Class
End Namespace
