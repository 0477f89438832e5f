' Grasshopper components under the Vector tab that build points from polar, cylindrical,
' plane-oriented and barycentric coordinates, and that turn points back into plane coordinates,
' polar angles, distances or a nearest neighbour. Each component registers its inputs and outputs
' and then, in SolveInstance, reads item values, checks them with IsValid or IsValidDouble, and
' writes results only when every check passes. The polar and cylindrical builders copy each angle
' input's UseDegrees flag into a field in BeforeSolveInstance, before any solve runs. Their Write
' and Read pair stores a marker key, so files saved without it get radian angles.
' Upgrader_DeconstructPoint replaces the hidden deconstruct component with one of two successors,
' chosen by whether its plane input holds anything but the default.
Imports System
Imports System.Drawing
Imports System.Collections.Generic
Imports Grasshopper.Kernel
Imports Rhino.Geometry

Namespace PointComponents
    ''' <summary>
    ''' Hidden from the toolbar by its Exposure and solving exactly like Component_PlaneCoordinates;
    ''' Upgrader_DeconstructPoint recognises instances of it through the ComponentGuid below.
    ''' </summary>
    Public Class Component_DeconstructPoint_OBSOLETE
        Inherits GH_Component
        Public Sub New()
            MyBase.New("Deconstruct Point", "DePoint", "Deconstruct a point into its component parts.", "Vector", "Point")
        End Sub
        Protected Overrides Sub RegisterInputParams(ByVal pManager As GH_InputParamManager)
            pManager.AddPointParameter("Point", "P", "Input point", GH_ParamAccess.item)
            ' The plane defaults to WorldXY, so with nothing connected the outputs are plain world
            ' coordinates; index 1 in the next line refers to this input.
            pManager.AddPlaneParameter("System", "S", "Local coordinate system", GH_ParamAccess.item, Plane.WorldXY)
            pManager.HideParameter(1)
        End Sub
        Protected Overrides Sub RegisterOutputParams(ByVal pManager As GH_OutputParamManager)
            pManager.AddNumberParameter("X coordinate", "X", "Point {x} coordinate", GH_ParamAccess.item)
            pManager.AddNumberParameter("Y coordinate", "Y", "Point {y} coordinate", GH_ParamAccess.item)
            pManager.AddNumberParameter("Z coordinate", "Z", "Point {z} coordinate", GH_ParamAccess.item)
        End Sub
        ''' <summary>
        ''' Because the plane axes are unit vectors, ClosestParameter yields the offsets along the
        ''' plane X and Y axes, and DistanceTo is signed along the plane normal. Example: plane
        ''' WorldXY moved to origin (0,0,5), point (2,3,1) gives X=2, Y=3, Z=-4. An invalid point or
        ''' plane leaves all three outputs unset.
        ''' </summary>
        Protected Overrides Sub SolveInstance(ByVal DA As IGH_DataAccess)
            Dim pt As Point3d = Point3d.Unset
            Dim pl As Plane = Plane.WorldXY
            If DA.GetData(0, pt) AndAlso DA.GetData(1, pl) Then
                If pt.IsValid AndAlso pl.IsValid Then
                    Dim xx As Double
                    Dim yy As Double
                    Dim zz As Double
                    pl.ClosestParameter(pt, xx, yy)
                    zz = pl.DistanceTo(pt)
                    DA.SetData(0, xx)
                    DA.SetData(1, yy)
                    DA.SetData(2, zz)
                End If
            End If
        End Sub
        Public Overrides ReadOnly Property Exposure() As GH_Exposure
            Get
                Return GH_Exposure.hidden
            End Get
        End Property
        Protected Overrides ReadOnly Property Icon() As Bitmap
            Get
                Return My.Resources.PointComponents_24x24
            End Get
        End Property
        Public Overrides ReadOnly Property ComponentGuid() As Guid
            Get
                ' UpgradeFrom in the upgrader repeats this value, so the two must change together
                ' or existing instances are no longer matched.
                Return New Guid("{670FCDBA-DA07-4eb4-B1C1-BFA0729D767D}")
            End Get
        End Property
    End Class
    ''' <summary>
    ''' Registered through IGH_UpgradeObject: UpgradeFrom is the hidden deconstruct component's
    ''' ComponentGuid. Upgrade picks the replacement per instance, either Component_DeconstructPoint
    ''' or Component_PlaneCoordinates.
    ''' </summary>
    Public Class Upgrader_DeconstructPoint : Implements IGH_UpgradeObject

        Public ReadOnly Property Version() As Date Implements IGH_UpgradeObject.Version
            Get
                Return New Date(2013, 4, 25, 14, 48, 0)
            End Get
        End Property
        Public ReadOnly Property UpgradeFrom() As Guid Implements IGH_UpgradeObject.UpgradeFrom
            Get
                Return New Guid("{670FCDBA-DA07-4eb4-B1C1-BFA0729D767D}")
            End Get
        End Property
        Public ReadOnly Property UpgradeTo() As Guid Implements IGH_UpgradeObject.UpgradeTo
            Get
                Return New Guid("{9ABAE6B7-FA1D-448c-9209-4A8155345841}")
            End Get
        End Property
        ''' <summary>
        ''' Returns Nothing without touching the document when the target is not the hidden
        ''' deconstruct component.
        ''' </summary>
        Public Function Upgrade(ByVal target As IGH_DocumentObject, ByVal document As GH_Document) As IGH_DocumentObject Implements IGH_UpgradeObject.Upgrade

            'Check that the target invocation is what we expect
            Dim obj As Component_DeconstructPoint_OBSOLETE = TryCast(target, Component_DeconstructPoint_OBSOLETE)
            If obj Is Nothing Then Return Nothing

            ' HasPlane stays True only when the plane input is effectively the default WorldXY.
            ' Any of these turns it False: a wire into the input, more than one persistent plane,
            ' or a single persistent plane that differs from WorldXY.
            Dim HasPlane As Boolean = True
            'Do checks to see if a plane is supplied by the user,
            'If no plane is supplied, it will defualt to World XY, so no upgrade needed
            If obj.Params.Input(1).SourceCount > 0 Then
                'The plane input has a source, so a plane must be supplied
                HasPlane = False
            Else
                ' If the input is not a Param_Plane, or holds no persistent data, none of the
                ' checks below run and HasPlane stays True.
                Dim planeparam As Grasshopper.Kernel.Parameters.Param_Plane = TryCast(obj.Params.Input(1), Grasshopper.Kernel.Parameters.Param_Plane)
                If planeparam IsNot Nothing Then
                    ' Three cases by persistent count: more than one means a custom plane, exactly
                    ' one is compared with WorldXY, and zero keeps the default.
                    If planeparam.PersistentDataCount > 1 Then
                        'There is more than 1 plane data in the input, so a plane must be supplied
                        HasPlane = False
                    ElseIf planeparam.PersistentDataCount = 1 Then
                        'There is only 1 plane data, check to see if the plane is default World XY
                        Dim gh_plane As Grasshopper.Kernel.Types.GH_Plane = planeparam.PersistentData.FirstItem(True)
                        ' A missing first item is treated like the default plane.
                        If gh_plane IsNot Nothing Then
                            ' The Plane inequality operator compares exactly, so even a tiny
                            ' offset or rotation counts as a custom plane.
                            If gh_plane.Value <> Plane.WorldXY Then
                                'The plane is not default World XY, so a plane is supplied
                                HasPlane = False
                            End If
                        End If
                    End If
                End If
            End If

            'No plane is supplied, so do the upgrade to the "Deconstruct Point"
            If HasPlane Then
                ' With WorldXY, plane coordinates equal world coordinates, so only the point input
                ' is carried over (old index 0 to new index 0) and the plane input is dropped;
                ' outputs are migrated before the swap so downstream wires survive.
                Dim new_component As New Component_DeconstructPoint()
                'Connect Inputs
                GH_UpgradeUtil.MigrateInputParameters(obj, new_component, {0}, {0})
                'Connect Outputs
                GH_UpgradeUtil.MigrateOutputParameters(obj, new_component)
                'Replace the object on the document
                GH_UpgradeUtil.SwapComponents(obj, new_component, False)
                'Return the upgraded object
                Return new_component
            Else
                'Plane is supplied, upgrade to "Plane Coordinates"
                Dim new_component As New Component_PlaneCoordinates()
                'Replace the object on the document
                GH_UpgradeUtil.SwapComponents(obj, new_component, True)
                'Return the upgraded object
                Return new_component
            End If

        End Function
    End Class
    ''' <summary>
    ''' Inverse of To Polar in its default "Plane Up" mode: the XY angle is the azimuth in the base
    ''' plane, the Z angle is the elevation above it, and Offset is the radius.
    ''' </summary>
    Public Class Component_PointPolar
        Inherits GH_Component
        ''' <summary>
        ''' Cached copies of the two angle inputs' UseDegrees flags, refreshed in
        ''' BeforeSolveInstance so each SolveInstance call knows whether to convert from degrees.
        ''' </summary>
        Private UseXyDegrees As Boolean = False
        Private UseZzDegrees As Boolean = False
        Public Sub New()
            MyBase.New("Point Polar", "Pt", "Create a point from polar {phi,theta,offset} coordinates.", "Vector", "Point")
        End Sub
        Protected Overrides Sub RegisterInputParams(ByVal pManager As GH_InputParamManager)
            pManager.AddPlaneParameter("Base plane", "P", "Plane defining polar coordinate space", GH_ParamAccess.item, Plane.WorldXY)
            pManager.AddAngleParameter("XY angle", "xy", "Angle in radians for P(x,y) rotation", GH_ParamAccess.item, 0.0)
            pManager.AddAngleParameter("Z angle", "z", "Angle in radians for P(z) rotation", GH_ParamAccess.item, 0.0)
            pManager.AddNumberParameter("Offset", "d", "Offset distance for point", GH_ParamAccess.item, 1.0)
        End Sub
        Protected Overrides Sub RegisterOutputParams(ByVal pManager As GH_OutputParamManager)
            pManager.AddPointParameter("Point", "Pt", "Polar point coordinate", GH_ParamAccess.item)
        End Sub
        Protected Overrides Sub BeforeSolveInstance()
            ' DirectCast assumes inputs 1 and 2 are the Param_Number instances created by
            ' AddAngleParameter; reordering the inputs would break these casts.
            UseXyDegrees = DirectCast(Me.Params.Input(1), Grasshopper.Kernel.Parameters.Param_Number).UseDegrees
            UseZzDegrees = DirectCast(Me.Params.Input(2), Grasshopper.Kernel.Parameters.Param_Number).UseDegrees
        End Sub
        Protected Overrides Sub SolveInstance(ByVal access As IGH_DataAccess)
            Dim P As Plane = Plane.Unset
            Dim Z As Double = Double.NaN
            Dim XY As Double = Double.NaN
            Dim D As Double = Double.NaN
            ' All four inputs carry defaults, so unconnected inputs still supply values; a failed
            ' GetData leaves the output unset.
            If access.GetData(0, P) AndAlso access.GetData(1, XY) AndAlso access.GetData(2, Z) AndAlso access.GetData(3, D) Then
                If P.IsValid AndAlso RhinoMath.IsValidDouble(Z) AndAlso RhinoMath.IsValidDouble(XY) AndAlso RhinoMath.IsValidDouble(D) Then
                    ' Conversion happens after validation, so NaN is rejected before it can reach
                    ' the trigonometry.
                    If UseXyDegrees Then XY = RhinoMath.ToRadians(XY)
                    If UseZzDegrees Then Z = RhinoMath.ToRadians(Z)
                    ' Spherical to local Cartesian. Example: XY=90 degrees, Z=0, D=2 gives
                    ' (0,2,0), which is 2 units along the plane Y axis. With Z=90 degrees, cos Z
                    ' is about zero, so the point lies on the normal at distance D whatever the XY
                    ' angle is.
                    Dim u As Double = D * Math.Cos(XY) * Math.Cos(Z)
                    Dim v As Double = D * Math.Sin(XY) * Math.Cos(Z)
                    Dim w As Double = D * Math.Sin(Z)
                    Dim pt As Point3d = New Point3d(u, v, w)
                    ' ChangeBasis(P, WorldXY) reads (u,v,w) as coordinates in P and maps them to
                    ' world space. Example: P at origin (10,0,0) with world-aligned axes shifts
                    ' the point by 10 in X.
                    Dim xform As Transform = Transform.ChangeBasis(P, Plane.WorldXY)
                    pt.Transform(xform)
                    access.SetData(0, pt)
                End If
            End If
        End Sub
        Public Overrides ReadOnly Property Exposure() As GH_Exposure
            Get
                Return GH_Exposure.secondary Or GH_Exposure.obscure
            End Get
        End Property
        Protected Overrides ReadOnly Property Icon() As Bitmap
            Get
                Return My.Resources.PolarPoint_24x24
            End Get
        End Property
        Public Overrides ReadOnly Property ComponentGuid() As Guid
            Get
                Return New Guid("{A435F5C8-28A2-43e8-A52A-0B6E73C2E300}")
            End Get
        End Property
        ''' <summary>
        ''' Every save stores the marker key. On load its absence is what triggers the radian reset
        ''' in Read.
        ''' </summary>
        Public Overrides Function Write(ByVal writer As GH_IO.Serialization.GH_IWriter) As Boolean
            writer.SetBoolean("RH-43143", True)
            Return MyBase.Write(writer)
        End Function
        ''' <summary>
        ''' The reset runs after MyBase.Read, so it applies to the parameters that were just loaded.
        ''' Files without the marker always get both angle inputs switched to radians.
        ''' </summary>
        Public Overrides Function Read(ByVal reader As GH_IO.Serialization.GH_IReader) As Boolean
            Dim result As Boolean = MyBase.Read(reader)
            If Not reader.ItemExists("RH-43143") Then
                DirectCast(Me.Params.Input(1), Grasshopper.Kernel.Parameters.Param_Number).UseDegrees = False
                DirectCast(Me.Params.Input(2), Grasshopper.Kernel.Parameters.Param_Number).UseDegrees = False
            End If
            Return result
        End Function
    End Class
    ''' <summary>
    ''' The constructor calls UpdateMessage so the label shows the initial mode. The m_planeUp
    ''' initializer runs before the constructor body, so the label starts as "Plane Up".
    ''' </summary>
    Public Class Component_PointPolarReverse
        Inherits GH_Component
        Public Sub New()
            MyBase.New("To Polar", "Polar", "Convert a 3D point to plane polar coordinates.", "Vector", "Point")
            UpdateMessage()
        End Sub
        Protected Overrides Sub RegisterInputParams(ByVal pManager As GH_InputParamManager)
            pManager.AddPointParameter("Point", "P", "3D point to transcribe", GH_ParamAccess.item)
            pManager.AddPlaneParameter("System", "S", "Plane defining polar coordinate space", GH_ParamAccess.item, Plane.WorldXY)
        End Sub
        Protected Overrides Sub RegisterOutputParams(ByVal pManager As GH_OutputParamManager)
            pManager.AddNumberParameter("Phi", "P", "Planar angle in radians (counter-clockwise starting at the plane X-axis)", GH_ParamAccess.item)
            pManager.AddNumberParameter("Theta", "T", "Vertical angle in radians", GH_ParamAccess.item)
            pManager.AddNumberParameter("Radius", "R", "Distance from system origin to point", GH_ParamAccess.item)
        End Sub
        ''' <summary>
        ''' Returns phi, theta and radius relative to the system plane. Example on WorldXY with
        ''' point (0,1,1.732): the radius is 2 and phi is pi/2. The angle to Z is pi/6, so theta is
        ''' pi/3 in "Plane Up" mode and pi/6 in "Pole Down" mode. Plane Up output feeds back into
        ''' Point Polar unchanged.
        ''' </summary>
        Protected Overrides Sub SolveInstance(ByVal DA As IGH_DataAccess)
            Dim pt As Point3d = Point3d.Unset
            Dim pl As Plane = Plane.Unset
            If DA.GetData(0, pt) AndAlso DA.GetData(1, pl) Then
                If pt.IsValid AndAlso pl.IsValid Then
                    Dim d As Vector3d = pt - pl.Origin
                    Dim l As Double = d.Length
                    ' A point at the plane origin has no direction, so all three outputs are zero
                    ' instead of angles taken from a zero vector.
                    If l < 1.0E-32 Then
                        DA.SetData(0, 0.0)
                        DA.SetData(1, 0.0)
                        DA.SetData(2, 0.0)
                        Return
                    End If

                    ' The length was captured before unitizing; from here on d is used only for
                    ' its direction.
                    d.Unitize()
                    ' The projection onto the plane gives the azimuth; a point on the plane normal
                    ' line projects onto the origin, so its phi is reported as 0.
                    Dim v As Vector3d = pl.ClosestPoint(pt) - pl.Origin
                    If v.IsTiny(1.0E-32) Then
                        DA.SetData(0, 0.0)
                    Else
                        ' The plane-aware VectorAngle overload measures counter-clockwise about
                        ' the plane normal, so phi runs from 0 to 2*pi rather than being folded
                        ' into 0 to pi.
                        DA.SetData(0, Vector3d.VectorAngle(pl.XAxis, v, pl))
                    End If

                    ' Plane Up gives elevation from the plane, from -pi/2 to pi/2. Pole Down gives
                    ' the angle from the plane Z axis, from 0 to pi.
                    If m_planeUp Then
                        DA.SetData(1, RhinoMath.HalfPI - Vector3d.VectorAngle(pl.ZAxis, d))
                    Else
                        DA.SetData(1, Vector3d.VectorAngle(pl.ZAxis, d))
                    End If
                    DA.SetData(2, l)
                End If
            End If
        End Sub
        Public Overrides ReadOnly Property Exposure() As GH_Exposure
            Get
                Return GH_Exposure.secondary Or GH_Exposure.obscure
            End Get
        End Property
        Protected Overrides ReadOnly Property Icon() As Bitmap
            Get
                Return My.Resources.PolarPointReverse_24x24
            End Get
        End Property
        Public Overrides ReadOnly Property ComponentGuid() As Guid
            Get
                Return New Guid("{61647BA2-31EB-4921-9632-DF81E3286F7D}")
            End Get
        End Property
        Protected Overrides Sub AppendAdditionalComponentMenuItems(menu As System.Windows.Forms.ToolStripDropDown)
            ' The item is checked when Pole Down mode is active, so it shows the inverse of
            ' m_planeUp.
            Dim item As System.Windows.Forms.ToolStripMenuItem = Menu_AppendItem(menu, "Pole Down Angles", AddressOf Menu_PoleDownClicked, True, Not m_planeUp)
            item.ToolTipText = "When checked, theta angles are measured from the" + Environment.NewLine + "system z-axis rather than the system XY plane"
        End Sub
        ''' <summary>
        ''' Records the undo event before flipping the flag, so undo restores the previous mode.
        ''' UpdateMessage keeps the label in step, and ExpireSolution(True) recomputes theta.
        ''' </summary>
        Private Sub Menu_PoleDownClicked(ByVal sender As Object, ByVal e As EventArgs)
            If m_planeUp Then
                RecordUndoEvent("Pole Down")
                m_planeUp = False
            Else
                RecordUndoEvent("Plane Up")
                m_planeUp = True
            End If
            UpdateMessage()
            ExpireSolution(True)
        End Sub

        ''' <summary>
        ''' Must run after every change to m_planeUp (constructor, menu toggle, Read), otherwise the
        ''' label and the computed angles disagree.
        ''' </summary>
        Private Sub UpdateMessage()
            If m_planeUp Then
                Message = "Plane Up"
            Else
                Message = "Pole Down"
            End If
        End Sub

        ''' <summary>
        ''' True measures theta from the plane (elevation); False measures it from the plane Z axis.
        ''' </summary>
        Private m_planeUp As Boolean = True
        ''' <summary>
        ''' Only the non-default mode is written; a missing key means Plane Up.
        ''' </summary>
        Public Overrides Function Write(ByVal writer As GH_IO.Serialization.GH_IWriter) As Boolean
            If Not m_planeUp Then
                writer.SetBoolean("AnglePoleDown", True)
            End If

            Return MyBase.Write(writer)
        End Function
        Public Overrides Function Read(ByVal reader As GH_IO.Serialization.GH_IReader) As Boolean
            ' Reset to the default before reading, so a file without the key yields Plane Up even
            ' if this instance was toggled earlier.
            m_planeUp = True
            If reader.ItemExists("AnglePoleDown") Then
                m_planeUp = Not reader.GetBoolean("AnglePoleDown")
            End If
            UpdateMessage()
            Return MyBase.Read(reader)
        End Function
    End Class
    ''' <summary>
    ''' PointAt returns origin + x*XAxis + y*YAxis + z*ZAxis. Example: plane origin (1,1,0) with
    ''' world axes and U=2, V=0, W=3 gives (3,1,3). This undoes the Plane Coordinates calculation.
    ''' </summary>
    Public Class Component_PointOriented
        Inherits GH_Component
        Public Sub New()
            MyBase.New("Point Oriented", "Pt", "Create a point from plane {u,v,w} coordinates.", "Vector", "Point")
        End Sub
        Protected Overrides Sub RegisterInputParams(ByVal pManager As GH_InputParamManager)
            pManager.AddPlaneParameter("Base plane", "P", "Plane defining coordinate space", GH_ParamAccess.item, Plane.WorldXY)
            pManager.AddNumberParameter("U component", "U", "U parameter on plane", GH_ParamAccess.item, 0.0)
            pManager.AddNumberParameter("V component", "V", "V parameter on plane", GH_ParamAccess.item, 0.0)
            pManager.AddNumberParameter("W component", "W", "W parameter on plane (elevation)", GH_ParamAccess.item, 0.0)
        End Sub
        Protected Overrides Sub RegisterOutputParams(ByVal pManager As GH_OutputParamManager)
            pManager.AddPointParameter("Point", "Pt", "Oriented point coordinate", GH_ParamAccess.item)
        End Sub
        Protected Overrides Sub SolveInstance(ByVal DA As IGH_DataAccess)
            Dim pl As Plane = Plane.Unset
            Dim x As Double = Double.NaN
            Dim y As Double = Double.NaN
            Dim z As Double = Double.NaN
            If DA.GetData(0, pl) AndAlso DA.GetData(1, x) AndAlso DA.GetData(2, y) AndAlso DA.GetData(3, z) Then
                If pl.IsValid AndAlso RhinoMath.IsValidDouble(x) AndAlso RhinoMath.IsValidDouble(y) AndAlso RhinoMath.IsValidDouble(z) Then
                    DA.SetData(0, pl.PointAt(x, y, z))
                End If
            End If
        End Sub
        Public Overrides ReadOnly Property Exposure() As GH_Exposure
            Get
                Return GH_Exposure.secondary
            End Get
        End Property
        Protected Overrides ReadOnly Property Icon() As Bitmap
            Get
                Return My.Resources.PlanePoint_24x24
            End Get
        End Property
        Public Overrides ReadOnly Property ComponentGuid() As Guid
            Get
                Return New Guid("{AA333235-5922-424c-9002-1E0B866A854B}")
            End Get
        End Property
    End Class
    ''' <summary>
    ''' Same calculation as the hidden deconstruct component, listed under the Plane group. The
    ''' upgrader swaps it in when that component had a non-default plane, because both register
    ''' identical inputs and outputs in the same order.
    ''' </summary>
    Public Class Component_PlaneCoordinates
        Inherits GH_Component
        Public Sub New()
            MyBase.New("Plane Coordinates", "PlCoord", "Get the coordinates of a point in a plane axis system.", "Vector", "Plane")
        End Sub
        Protected Overrides Sub RegisterInputParams(ByVal pManager As GH_InputParamManager)
            pManager.AddPointParameter("Point", "P", "Input point", GH_ParamAccess.item)
            pManager.AddPlaneParameter("System", "S", "Local coordinate system", GH_ParamAccess.item, Plane.WorldXY)
        End Sub
        Protected Overrides Sub RegisterOutputParams(ByVal pManager As GH_OutputParamManager)
            pManager.AddNumberParameter("X coordinate", "X", "Point {x} coordinate", GH_ParamAccess.item)
            pManager.AddNumberParameter("Y coordinate", "Y", "Point {y} coordinate", GH_ParamAccess.item)
            pManager.AddNumberParameter("Z coordinate", "Z", "Point {z} coordinate", GH_ParamAccess.item)
        End Sub
        Protected Overrides Sub SolveInstance(ByVal DA As IGH_DataAccess)
            Dim pt As Point3d = Point3d.Unset
            Dim pl As Plane = Plane.WorldXY
            If DA.GetData(0, pt) AndAlso DA.GetData(1, pl) Then
                If pt.IsValid AndAlso pl.IsValid Then
                    Dim xx As Double
                    Dim yy As Double
                    Dim zz As Double
                    pl.ClosestParameter(pt, xx, yy)
                    zz = pl.DistanceTo(pt)
                    DA.SetData(0, xx)
                    DA.SetData(1, yy)
                    DA.SetData(2, zz)
                End If
            End If
        End Sub
        Public Overrides ReadOnly Property Exposure() As GH_Exposure
            Get
                Return GH_Exposure.tertiary Or GH_Exposure.obscure
            End Get
        End Property
        Protected Overrides ReadOnly Property Icon() As Bitmap
            Get
                Return My.Resources.PlaneCoordinates_24x24
            End Get
        End Property
        Public Overrides ReadOnly Property ComponentGuid() As Guid
            Get
                Return New Guid("{5F127FA4-CA61-418E-BB2D-E3739D900F1F}")
            End Get
        End Property
    End Class
    Public Class Component_PointCylindrical
        Inherits GH_Component
        ''' <summary>
        ''' Cached UseDegrees of the angle input, refreshed in BeforeSolveInstance and reset by Read
        ''' under the same marker-key rule as Point Polar.
        ''' </summary>
        Private UseDegrees As Boolean = False
        Public Sub New()
            MyBase.New("Point Cylindrical", "Pt", "Create a point from cylindrical {angle,radius,elevation} coordinates.", "Vector", "Point")
        End Sub
        Protected Overrides Sub RegisterInputParams(ByVal pManager As GH_InputParamManager)
            pManager.AddPlaneParameter("Base plane", "P", "Plane defining cylindrical coordinate space", GH_ParamAccess.item, Plane.WorldXY)
            pManager.AddAngleParameter("Angle", "A", "Angle in radians for P(x,y) rotation", GH_ParamAccess.item, 0.0)
            pManager.AddNumberParameter("Radius", "R", "Radius of cylinder", GH_ParamAccess.item, 1.0)
            pManager.AddNumberParameter("Elevation", "E", "Elevation of point", GH_ParamAccess.item, 0.0)
        End Sub
        Protected Overrides Sub RegisterOutputParams(ByVal pManager As GH_OutputParamManager)
            pManager.AddPointParameter("Point", "Pt", "Cylindrical point coordinate", GH_ParamAccess.item)
        End Sub
        Protected Overrides Sub BeforeSolveInstance()
            UseDegrees = DirectCast(Me.Params.Input(1), Grasshopper.Kernel.Parameters.Param_Number).UseDegrees
        End Sub
        ''' <summary>
        ''' The angle and radius are placed in the plane's XY frame, and the elevation is added
        ''' along its normal. Example on WorldXY: angle pi, radius 2, elevation 1 gives about
        ''' (-2,0,1). A negative radius puts the point on the opposite side of the axis.
        ''' </summary>
        Protected Overrides Sub SolveInstance(ByVal DA As IGH_DataAccess)
            Dim P As Plane = Plane.Unset
            Dim T As Double = Double.NaN
            Dim R As Double = Double.NaN
            Dim Z As Double = Double.NaN
            If DA.GetData(0, P) AndAlso DA.GetData(1, T) AndAlso DA.GetData(2, R) AndAlso DA.GetData(3, Z) Then
                If P.IsValid AndAlso RhinoMath.IsValidDouble(T) AndAlso RhinoMath.IsValidDouble(R) AndAlso RhinoMath.IsValidDouble(Z) Then
                    If UseDegrees Then T = RhinoMath.ToRadians(T)
                    Dim x As Double = R * Math.Cos(T)
                    Dim y As Double = R * Math.Sin(T)
                    DA.SetData(0, P.PointAt(x, y, Z))
                End If
            End If
        End Sub
        Public Overrides ReadOnly Property Exposure() As GH_Exposure
            Get
                Return GH_Exposure.secondary Or GH_Exposure.obscure
            End Get
        End Property
        Protected Overrides ReadOnly Property Icon() As Bitmap
            Get
                Return My.Resources.CylindricalPoint_24x24
            End Get
        End Property
        Public Overrides ReadOnly Property ComponentGuid() As Guid
            Get
                Return New Guid("{23603075-BE64-4d86-9294-C3C125A12104}")
            End Get
        End Property
        Public Overrides Function Write(ByVal writer As GH_IO.Serialization.GH_IWriter) As Boolean
            writer.SetBoolean("RH-43143", True)
            Return MyBase.Write(writer)
        End Function
        ''' <summary>
        ''' Only input 1 is an angle here, so only its flag is reset when the marker key is missing.
        ''' </summary>
        Public Overrides Function Read(ByVal reader As GH_IO.Serialization.GH_IReader) As Boolean
            Dim result As Boolean = MyBase.Read(reader)
            If Not reader.ItemExists("RH-43143") Then
                DirectCast(Me.Params.Input(1), Grasshopper.Kernel.Parameters.Param_Number).UseDegrees = False
            End If
            Return result
        End Function
    End Class
    ''' <summary>
    ''' Inputs are not checked with IsValid here; the anchors start at Origin and the weights at 0.0
    ''' until GetData overwrites them.
    ''' </summary>
    Public Class Component_PointBarycentric
        Inherits GH_Component
        Public Sub New()
            MyBase.New("Barycentric", "BCentric", "Create a point from barycentric {u,v,w} coordinates", "Vector", "Point")
        End Sub
        Protected Overrides ReadOnly Property Icon() As Bitmap
            Get
                Return My.Resources.BarycentricPoint_24x24
            End Get
        End Property
        Public Overrides ReadOnly Property Exposure() As GH_Exposure
            Get
                Return GH_Exposure.secondary Or GH_Exposure.obscure
            End Get
        End Property
        Public Overrides ReadOnly Property ComponentGuid() As Guid
            Get
                Return New Guid("{9ADFFD61-F5D1-4e9e-9572-E8D9145730DC}")
            End Get
        End Property
        Protected Overrides Sub RegisterInputParams(ByVal pManager As GH_InputParamManager)
            pManager.AddPointParameter("Point A", "A", "First anchor point", GH_ParamAccess.item)
            pManager.AddPointParameter("Point B", "B", "Second anchor point", GH_ParamAccess.item)
            pManager.AddPointParameter("Point C", "C", "Third anchor point", GH_ParamAccess.item)
            pManager.AddNumberParameter("Coordinate U", "U", "First barycentric coordinate", GH_ParamAccess.item, 1.0)
            pManager.AddNumberParameter("Coordinate V", "V", "Second barycentric coordinate", GH_ParamAccess.item, 1.0)
            pManager.AddNumberParameter("Coordinate W", "W", "Third barycentric coordinate", GH_ParamAccess.item, 1.0)
        End Sub
        Protected Overrides Sub RegisterOutputParams(ByVal pManager As GH_OutputParamManager)
            pManager.AddPointParameter("Point", "P", "Barycentric point coordinate", GH_ParamAccess.item)
        End Sub
        Protected Overrides Sub SolveInstance(ByVal da As IGH_DataAccess)
            Dim A As Point3d = Point3d.Origin
            Dim B As Point3d = Point3d.Origin
            Dim C As Point3d = Point3d.Origin
            Dim U As Double = 0.0
            Dim V As Double = 0.0
            Dim W As Double = 0.0
            If da.GetData(0, A) AndAlso da.GetData(1, B) AndAlso da.GetData(2, C) AndAlso da.GetData(3, U) AndAlso da.GetData(4, V) AndAlso da.GetData(5, W) Then
                ' The weights are normalised to sum to 1. Example: the defaults U=V=W=1 give s=3
                ' and weights of 1/3 each, which is the triangle's centroid. U=2, V=0, W=0 gives A
                ' exactly. Negative weights place the point outside the triangle. An exact zero
                ' sum cannot be normalised, so an error is raised and nothing is output.
                Dim s As Double = U + V + W
                If s = 0 Then
                    AddRuntimeMessage(GH_RuntimeMessageLevel.Error, "The sum of the barycentric coordinates must not be zero")
                    Return
                ElseIf s <> 1.0 Then
                    U /= s : V /= s : W /= s
                End If
                ' Point3d scaling and addition form the affine combination, which is valid because
                ' the weights now sum to 1.
                Dim P As Point3d = (U * A) + (V * B) + (W * C)
                da.SetData(0, P)
            End If
        End Sub
    End Class
    Public Class Component_Distance
        Inherits GH_Component
        Public Sub New()
            MyBase.New("Distance", "Dist", "Compute Euclidean distance between two point coordinates.", "Vector", "Point")
        End Sub
        Protected Overrides Sub RegisterInputParams(ByVal pManager As GH_InputParamManager)
            pManager.AddPointParameter("Point A", "A", "First point", GH_ParamAccess.item)
            pManager.AddPointParameter("Point B", "B", "Second point", GH_ParamAccess.item)
        End Sub
        Protected Overrides Sub RegisterOutputParams(ByVal pManager As GH_OutputParamManager)
            pManager.AddNumberParameter("Distance", "D", "Distance between A and B", GH_ParamAccess.item)
        End Sub
        ''' <summary>
        ''' Euclidean distance; if either point is invalid, the output stays unset.
        ''' </summary>
        Protected Overrides Sub SolveInstance(ByVal DA As IGH_DataAccess)
            Dim a As Point3d = Point3d.Unset
            Dim b As Point3d = Point3d.Unset
            If DA.GetData(0, a) AndAlso DA.GetData(1, b) Then
                If a.IsValid AndAlso b.IsValid Then
                    DA.SetData(0, a.DistanceTo(b))
                End If
            End If
        End Sub
        Public Overrides ReadOnly Property Exposure() As GH_Exposure
            Get
                Return GH_Exposure.secondary
            End Get
        End Property
        Protected Overrides ReadOnly Property Icon() As Bitmap
            Get
                Return My.Resources.Distance_24x24
            End Get
        End Property
        Public Overrides ReadOnly Property ComponentGuid() As Guid
            Get
                Return New Guid("{93B8E93D-F932-402c-B435-84BE04D87666}")
            End Get
        End Property
    End Class
    Public Class Component_ClosestPoint
        Inherits GH_Component
        Public Sub New()
            MyBase.New("Closest Point", "CP", "Find closest point in a point collection.", "Vector", "Point")
        End Sub
        Protected Overrides Sub RegisterInputParams(ByVal pManager As GH_InputParamManager)
            pManager.AddPointParameter("Point", "P", "Point to search from", GH_ParamAccess.item)
            pManager.AddPointParameter("Cloud", "C", "Cloud of points to search", GH_ParamAccess.list)
        End Sub
        Protected Overrides Sub RegisterOutputParams(ByVal pManager As GH_OutputParamManager)
            pManager.AddPointParameter("Closest Point", "P", "Point in [C] closest to [P]", GH_ParamAccess.item)
            pManager.AddIntegerParameter("CP Index", "i", "Index of closest point", GH_ParamAccess.item)
            pManager.AddNumberParameter("Distance", "D", "Distance between [P] and [C](i)", GH_ParamAccess.item)
        End Sub
        ''' <summary>
        ''' A linear scan keeps the first entry with the smallest distance, since the strict
        ''' comparison ignores ties. Null and invalid entries are skipped, but indices still refer
        ''' to the original list. Example: P=(0,0,0) with cloud [Nothing, (3,4,0), (0,0,5)] gives
        ''' index 1 at distance 5. An empty list sets no outputs.
        ''' </summary>
        Protected Overrides Sub SolveInstance(ByVal DA As IGH_DataAccess)
            Dim P As Point3d = Point3d.Unset
            Dim C As New List(Of Types.GH_Point)
            If DA.GetData(0, P) AndAlso DA.GetDataList(1, C) Then
                If P.IsValid AndAlso C.Count <> 0 Then
                    Dim ci As Int32 = -1
                    Dim cd As Double = Double.MaxValue
                    For i As Int32 = 0 To C.Count - 1
                        If C(i) Is Nothing Then Continue For
                        If Not C(i).IsValid Then Continue For
                        Dim d As Double = P.DistanceTo(C(i).Value)
                        If d < cd Then
                            cd = d
                            ci = i
                        End If
                    Next
                    ' The index stays -1 only when every entry was null or invalid; each output
                    ' then receives Nothing instead of remaining unset.
                    If ci < 0 Then
                        DA.SetData(0, Nothing)
                        DA.SetData(1, Nothing)
                        DA.SetData(2, Nothing)
                    Else
                        ' Outputs the original GH_Point item from the list rather than a new point
                        ' built from its value.
                        DA.SetData(0, C(ci))
                        DA.SetData(1, ci)
                        DA.SetData(2, cd)
                    End If
                End If
            End If
        End Sub
        Public Overrides ReadOnly Property Exposure() As GH_Exposure
            Get
                Return GH_Exposure.tertiary
            End Get
        End Property
        Protected Overrides ReadOnly Property Icon() As Bitmap
            Get
                Return My.Resources.PointSetCP_24x24
            End Get
        End Property
        Public Overrides ReadOnly Property ComponentGuid() As Guid
            Get
                Return New Guid("{571CA323-6E55-425a-BF9E-EE103C7BA4B9}")
            End Get
        End Property
    End Class
End Namespace
