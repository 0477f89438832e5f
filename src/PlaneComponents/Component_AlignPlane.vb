' Defines a Grasshopper component that spins a plane about its own z-axis until its x-axis points
' along a guide direction projected into the plane, and outputs the rotation angle in radians.
' SolveInstance expresses the guide in the plane's own u,v coordinates and derives the guide's
' polar angle from them. It then rotates the frame by that angle, and the same value goes to the
' angle output. A zero-length guide leaves the plane unchanged with a warning and an angle of
' zero.
Imports System
Imports Grasshopper.Kernel
Imports Rhino
Imports Rhino.Geometry

Namespace PlaneComponents
    Public Class Component_AlignPlane
        Inherits GH_Component

        ''' <summary>
        ''' Default constructor
        ''' </summary>
        Public Sub New()
            MyBase.New("Align Plane", "Align", "Perform minimal rotation to align a plane with a guide vector", "Vector", "Plane")
        End Sub

        ''' <summary>
        ''' Exposure override
        ''' </summary>
        Public Overrides ReadOnly Property Exposure() As GH_Exposure
            Get
                Return GH_Exposure.tertiary Or GH_Exposure.obscure
            End Get
        End Property

        Public Overrides ReadOnly Property ComponentGuid() As Guid
            Get
                Return New Guid("{E76040EC-3B91-41e1-8E00-C74C23B89391}")
            End Get
        End Property

        Protected Overrides ReadOnly Property Icon() As System.Drawing.Bitmap
            Get
                Return My.Resources.StraightenPlane_24x24
            End Get
        End Property

        Protected Overrides Sub RegisterInputParams(pManager As GH_Component.GH_InputParamManager)
            pManager.AddPlaneParameter("Plane", "P", "Plane to straighten", GH_ParamAccess.item)
            pManager.AddVectorParameter("Direction", "D", "Straightening guide direction", GH_ParamAccess.item)
        End Sub
        Protected Overrides Sub RegisterOutputParams(pManager As GH_Component.GH_OutputParamManager)
            pManager.AddPlaneParameter("Plane", "P", "Straightened plane", GH_ParamAccess.item)
            pManager.AddNumberParameter("Angle", "A", "Rotation angle", GH_ParamAccess.item)
        End Sub
        Protected Overrides Sub SolveInstance(DA As IGH_DataAccess)

            Dim in_plane As Plane = Plane.Unset
            Dim in_guide As Vector3d = Vector3d.Unset
            ' Both inputs start as Unset and must be both read and valid, otherwise this iteration
            ' sets no output.
            If DA.GetData(0, in_plane) AndAlso
                DA.GetData(1, in_guide) AndAlso
                in_plane.IsValid AndAlso
                in_guide.IsValid Then

                If in_guide.Length = 0 Then
                    AddRuntimeMessage(GH_RuntimeMessageLevel.Warning, "Cannot straighten a plane with a zero-length guide vector.")
                    DA.SetData(0, in_plane)
                    DA.SetData(1, 0.0)
                    Return
                End If

                Dim inu As Double = 0.0
                Dim inv As Double = 0.0
                ' Projecting the guide's tip, placed at the origin, onto the plane gives its
                ' coordinates along x (u) and y (v). Any part of the guide along z is dropped.
                in_plane.ClosestParameter(in_plane.Origin + in_guide, inu, inv)
                ' Atan2 takes u first, so this angle is measured from the y-axis toward the
                ' x-axis, and a quarter turn minus it is the guide's polar angle from x. Example:
                ' a guide along y gives u=0 and v=1, so rot_angle is 0 and the plane turns by
                ' pi/2, putting its x-axis on the old y-axis. A guide parallel to z gives u=v=0
                ' and still turns the plane a quarter turn.
                Dim rot_angle As Double = Math.Atan2(inu, inv)
                in_plane.Rotate(-rot_angle + 0.5 * Math.PI, in_plane.ZAxis, in_plane.Origin)

                DA.SetData(0, in_plane)
                ' Atan2 returns values in (-pi, pi], so the reported angle lies in [-pi/2, 3pi/2).
                ' For example, a guide along -y reports -pi/2.
                DA.SetData(1, 0.5 * Math.PI - rot_angle)
            End If

        End Sub
    End Class
End Namespace
