' Defines the current point-construction component, which turns three numbers into a
' world-coordinate point, together with an upgrader for the older component that also had a plane
' input. Upgrade inspects that old plane input. When nothing is wired into it and its stored value
' is at most a single world XY plane, the old component becomes a Component_ConstructPoint with
' the three coordinate inputs. Otherwise it becomes a Component_PointOriented, with the plane
' moved to the first input. In both cases inputs and outputs are carried over with GH_UpgradeUtil
' before the components are swapped.
Imports System
Imports System.Collections
Imports System.Collections.Generic
Imports Grasshopper.Kernel
Imports Rhino.Geometry
Imports Rhino
Imports Grasshopper.Kernel.Parameters

Namespace PointComponents

    ''' <summary>
    ''' ConstructPoint component
    ''' </summary>
    Public Class Component_ConstructPoint
        Inherits GH_Component

        ''' <summary>
        ''' Constructor
        ''' </summary>
        Public Sub New()
            MyBase.New("Construct Point", "Pt", "Construct a point from {xyz} coordinates.", "Vector", "Point")
        End Sub

        ''' <summary>
        ''' Input parameter registration method.
        ''' </summary>
        Protected Overrides Sub RegisterInputParams(pManager As GH_Component.GH_InputParamManager)
            pManager.AddNumberParameter("X coordinate", "X", "{x} coordinate", GH_ParamAccess.item, 0.0)
            pManager.AddNumberParameter("Y coordinate", "Y", "{y} coordinate", GH_ParamAccess.item, 0.0)
            pManager.AddNumberParameter("Z coordinate", "Z", "{z} coordinate", GH_ParamAccess.item, 0.0)
        End Sub

        ''' <summary>
        ''' Output parameter registration method
        ''' </summary>
        Protected Overrides Sub RegisterOutputParams(pManager As GH_Component.GH_OutputParamManager)
            pManager.AddPointParameter("Point", "Pt", "Point coordinate", GH_ParamAccess.item)
        End Sub

        ''' <summary>
        ''' Solve instance method
        ''' </summary>
        Protected Overrides Sub SolveInstance(DA As IGH_DataAccess)
            Dim x As Double = Double.NaN
            Dim y As Double = Double.NaN
            Dim z As Double = Double.NaN
            ' NaN or infinite coordinates produce no point for this iteration.
            If DA.GetData(0, x) AndAlso DA.GetData(1, y) AndAlso DA.GetData(2, z) AndAlso
                RhinoMath.IsValidDouble(x) AndAlso RhinoMath.IsValidDouble(y) AndAlso RhinoMath.IsValidDouble(z) Then
                DA.SetData(0, New Point3d(x, y, z))
            End If
        End Sub

        Public Overrides ReadOnly Property Exposure() As GH_Exposure
            Get
                Return GH_Exposure.primary
            End Get
        End Property

        Protected Overrides ReadOnly Property Icon() As System.Drawing.Bitmap
            Get
                Return My.Resources.PointFromXYZ_24x24
            End Get
        End Property

        Public Overrides ReadOnly Property ComponentGuid() As Guid
            Get
                Return New Guid("{3581F42A-9592-4549-BD6B-1C0FC39D067B}")
            End Get
        End Property

        ''' <summary>
        ''' Extra search terms so the component can be found by typing XYZ.
        ''' </summary>
        Public Overrides ReadOnly Property Keywords As IEnumerable(Of String)
            Get
                Return {"XYZ"}
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Class used for conversion of original component to new one
    ''' </summary>
    Public Class Upgrader_ConstructPoint
        Implements IGH_UpgradeObject

#Region "Constructor"

        Public Sub New()
        End Sub

#End Region

#Region "Get properties"

        Public ReadOnly Property Version As Date Implements IGH_UpgradeObject.Version
            Get
                Return New Date(2012, 1, 9, 8, 50, 0)
            End Get
        End Property

        Public ReadOnly Property UpgradeFrom() As Guid Implements IGH_UpgradeObject.UpgradeFrom
            Get
                ' This id equals the ComponentGuid of Component_ConstructPoint_OBSOLETE, which
                ' ties the upgrader to that component.
                Return New Guid("{8A5AAE11-8775-4ee5-B4FC-DB3A1BD89C2F}")
            End Get
        End Property

        Public ReadOnly Property UpgradeTo() As Guid Implements IGH_UpgradeObject.UpgradeTo
            Get
                ' This id equals the ComponentGuid of Component_ConstructPoint.
                Return New Guid("{3581F42A-9592-4549-BD6B-1C0FC39D067B}")
            End Get
        End Property

#End Region

#Region "Conversion"

        Public Function Upgrade(target As IGH_DocumentObject, document As GH_Document) As IGH_DocumentObject Implements IGH_UpgradeObject.Upgrade
            Dim old As Component_ConstructPoint_OBSOLETE = TryCast(target, Component_ConstructPoint_OBSOLETE)
            ' Any other object type is not handled and yields Nothing.
            If old Is Nothing Then Return Nothing

            Dim use_new_component As Boolean = True

            ' Only check input 3 for the time being.
            If old.Params.Input(3).SourceCount > 0 Then
                ' A connected plane input can carry planes other than world XY, so the plane is
                ' kept by switching to the oriented component.
                use_new_component = False
            End If

            If use_new_component Then

                ' Check if input 3 has default plane
                If TypeOf (old.Params.Input(3)) Is Param_Plane Then
                    Dim param As Param_Plane = TryCast(old.Params.Input(3), Param_Plane)

                    ' Several stored planes cannot collapse to a single default, so the oriented
                    ' component is needed.
                    If param.PersistentDataCount > 1 Then
                        use_new_component = False
                    ElseIf param.PersistentDataCount = 1 Then
                        Dim ghp As Types.GH_Plane = param.PersistentData.FirstItem(True)

                        ' A stored plane equal to world XY matches the obsolete default and does
                        ' not move the point. Only a different value forces the oriented
                        ' component.
                        If ghp IsNot Nothing AndAlso ghp.Value <> Rhino.Geometry.Plane.WorldXY Then
                            use_new_component = False
                        End If

                    End If
                End If
            End If

            If use_new_component Then

                Dim upgraded As New Component_ConstructPoint()
                ' Old inputs X, Y and Z map one-to-one, and the plane input at index 3 is dropped.
                GH_UpgradeUtil.MigrateInputParameters(old, upgraded, {0, 1, 2}, {0, 1, 2})
                GH_UpgradeUtil.MigrateOutputParameters(old, upgraded)
                GH_UpgradeUtil.SwapComponents(old, upgraded, False)
                Return upgraded

            Else

                Dim upgraded As New Component_PointOriented()
                ' Old X, Y and Z move to inputs 1, 2 and 3, and the old plane at index 3 moves to
                ' input 0.
                GH_UpgradeUtil.MigrateInputParameters(old, upgraded, {0, 1, 2, 3}, {1, 2, 3, 0})
                GH_UpgradeUtil.MigrateOutputParameters(old, upgraded)
                GH_UpgradeUtil.SwapComponents(old, upgraded, False)
                Return upgraded

            End If
        End Function

#End Region

    End Class
End Namespace
