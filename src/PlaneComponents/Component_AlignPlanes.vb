' Defines a Grasshopper component that turns each plane in a list about its own normal so that its
' x-axis follows the previous plane's x-axis as closely as possible. SolveInstance unwraps the
' list, keeping Unset placeholders for null entries, and picks a master plane: the optional input,
' or else the first valid plane. The shared AlignPlanes then walks the list in order, feeding each
' aligned result forward as the reference for the next plane. AlignPlane performs a single step,
' and the way it does so depends on how close the two normals are.
Imports System
Imports System.Collections.Generic
Imports Grasshopper
Imports Grasshopper.Kernel
Imports Grasshopper.Kernel.Types
Imports Rhino.Geometry
Imports Rhino

Namespace PlaneComponents
    Public Class Component_AlignPlanes
        Inherits GH_Component

        ''' <summary>
        ''' Constructor
        ''' </summary>
        Public Sub New()
            MyBase.New("Align Planes", "Align", "Align planes by minimizing their serial rotation.", "Vector", "Plane")
        End Sub

        ''' <summary>
        ''' Input parameter registration method.
        ''' </summary>
        Protected Overrides Sub RegisterInputParams(pManager As GH_Component.GH_InputParamManager)
            pManager.AddPlaneParameter("Planes", "P", "Planes to align", GH_ParamAccess.list)
            pManager.AddPlaneParameter("Master", "M", "Optional master plane (if omitted the first plane in P is the master plane).", GH_ParamAccess.item)
            pManager(1).Optional = True
        End Sub

        ''' <summary>
        ''' Output parameter registration method
        ''' </summary>
        Protected Overrides Sub RegisterOutputParams(pManager As GH_Component.GH_OutputParamManager)
            pManager.AddPlaneParameter("Planes", "P", "Aligned planes", GH_ParamAccess.list)
        End Sub

        ''' <summary>
        ''' Solve instance method
        ''' </summary>
        Protected Overrides Sub SolveInstance(DA As IGH_DataAccess)
            Dim ghplanes As New List(Of GH_Plane)()
            Dim ghmaster As Plane = Plane.Unset
            If DA.GetDataList(0, ghplanes) Then
                ' The master input is optional, so the success flag is ignored. When nothing is
                ' supplied, ghmaster stays Unset and the fallback below picks a master.
                Call DA.GetData(1, ghmaster)
                Dim planes As New List(Of Plane)(ghplanes.Count)
                For Each goo As GH_Plane In ghplanes
                    ' Null entries become Unset placeholders so that every later index still
                    ' matches its input position.
                    If goo Is Nothing Then
                        planes.Add(Plane.Unset)
                    Else
                        planes.Add(goo.Value)
                    End If
                Next
                If ghmaster.IsValid = False Then
                    For Each pln As Plane In planes
                        If pln.IsValid Then
                            ghmaster = pln
                            Exit For
                        End If
                    Next
                End If
                ' If no valid master exists, this returns False and leaves the list untouched, so
                ' every entry is output as null.
                AlignPlanes(planes, ghmaster)
                Dim ghnewplanes As New List(Of GH_Plane)()
                For Each pln As Plane In planes
                    If pln.IsValid Then
                        ghnewplanes.Add(New GH_Plane(pln))
                    Else
                        ghnewplanes.Add(Nothing)
                    End If
                Next
                Call DA.SetDataList(0, ghnewplanes)
            End If
        End Sub

        Public Shared Function AlignPlanes(planes As List(Of Plane), master As Plane) As Boolean
            If planes Is Nothing OrElse planes.Count = 0 OrElse master.IsValid = False Then
                Return False
            End If
            ' The list is updated in place, and each valid plane becomes the reference for the
            ' next one. Invalid entries are skipped without breaking the chain.
            For i As Integer = 0 To planes.Count - 1
                If planes(i).IsValid Then
                    planes(i) = AlignPlane(master, planes(i))
                    master = planes(i)
                End If
            Next
            Return True
        End Function

        Private Shared Function AlignPlane(A As Plane, B As Plane) As Plane
            Dim pt As Point3d = B.Origin
            Dim x As Vector3d = B.XAxis
            Dim y As Vector3d = B.YAxis
            Dim z As Vector3d = B.ZAxis
            ' With a tolerance of 0.49*pi, the result is 1 when the normals are within that angle
            ' and -1 when they are within it of opposite. The result is 0 only in the narrow band
            ' around perpendicular. Outside that band, A's x-axis is at least 0.01*pi away from
            ' B's normal, so its projection onto B has length.
            Select Case A.ZAxis.IsParallelTo(B.ZAxis, 0.49 * Math.PI)
                Case 0
                    Dim xform As Transform = Transform.Rotation(A.ZAxis, B.ZAxis, B.Origin)
                    x = A.XAxis
                    x.Transform(xform)
                Case 1
                    ' Example: A is world XY and B sits at the origin with x-axis (0,1,0). A's
                    ' x-axis (1,0,0) projects to (1,0,0), so B comes out matching world XY.
                    x = B.ClosestPoint(pt + A.XAxis) - pt
                    x.Unitize()
                Case -1
                    Dim closest As Point3d = B.ClosestPoint(pt + A.XAxis)
                    x = pt - closest
                    x.Unitize()
            End Select
            ' Here x lies in B's plane, so z cross x is a y-axis that keeps B's normal as the new
            ' z-axis and keeps the frame right-handed.
            Return New Plane(pt, x, Vector3d.CrossProduct(z, x))
        End Function

        Public Overrides ReadOnly Property Exposure() As GH_Exposure
            Get
                Return GH_Exposure.tertiary Or GH_Exposure.obscure
            End Get
        End Property

        Protected Overrides ReadOnly Property Icon() As System.Drawing.Bitmap
            Get
                Return My.Resources.AlignPlanes_24x24
            End Get
        End Property

        Public Overrides ReadOnly Property ComponentGuid() As Guid
            Get
                Return New Guid("{2318AEE8-01FE-4ea8-9524-6966023FC622}")
            End Get
        End Property
    End Class

End Namespace
