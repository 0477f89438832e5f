' Defines the Grasshopper parameter that carries a coordinate mask and lets the user pick it from
' the parameter's context menu. AppendAdditionalMenuItems builds a Set Mask submenu whose items
' carry their CoordinateMask value in Tag and show a check on the current mask. Menu_MaskClicked
' reads that Tag back, replaces the persistent data with the single chosen mask, and expires the
' solution so dependent components recompute. Both prompt overrides return cancel, so picking
' values through a prompt is cancelled and the mask is set from this menu.
Imports System.Drawing
Imports System.Collections.Generic
Imports System.Windows.Forms
Imports Grasshopper.Kernel
Namespace PointComponents
    Public Class CoordinateMaskParam
        Inherits GH_PersistentParam(Of CoordinateMaskType)

#Region "Constructors"
        Public Sub New()
            MyBase.New(New GH_InstanceDescription("Coordinate Mask", "CMask", "Represents a list of point coordinate masks", "Vector", "Point"))
        End Sub
#End Region

#Region "Properties"
        Protected Overrides ReadOnly Property Icon As Bitmap
            Get
                Return My.Resources.CoordinateMaskParameter_24x24
            End Get
        End Property
        Public Overrides ReadOnly Property Exposure As GH_Exposure
            Get
                Return GH_Exposure.hidden
            End Get
        End Property
        Public Overrides ReadOnly Property ComponentGuid As Guid
            Get
                Return New Guid("{BC26BF46-E81B-429a-B168-16D50CC89BD7}")
            End Get
        End Property
#End Region

#Region "Menu Code"
        Public Overrides Sub AppendAdditionalMenuItems(ByVal menu As ToolStripDropDown)

            ' Wire display and disconnect items, and their separator, are offered only on an input
            ' parameter that has an input grip. Outputs and grip-less parameters skip them.
            Dim WireAllowed As Boolean = True
            If Me.Kind = GH_ParamKind.output Then
                WireAllowed = False
            ElseIf (Me.Attributes IsNot Nothing) AndAlso (Not Me.Attributes.HasInputGrip) Then
                WireAllowed = False
            End If
            If WireAllowed Then
                Menu_AppendWireDisplay(menu)
                Menu_AppendDisconnectWires(menu)
                GH_DocumentObject.Menu_AppendSeparator(menu)
            End If


            ' The current mask is known only when exactly one persistent value exists; otherwise
            ' it stays Unset and no submenu item is checked.
            Dim CurrentMask As CoordinateMask = CoordinateMask.Unset
            If Me.PersistentDataCount = 1 Then
                CurrentMask = Me.PersistentData.DataItem(0).Value
            End If

            ' Set Mask is enabled only while SourceCount is zero, that is, when no wires feed this
            ' parameter.
            Dim Item As Windows.Forms.ToolStripMenuItem = _
            GH_DocumentObject.Menu_AppendItem(menu, "Set Mask", Nothing, (Me.SourceCount = 0))
            ' Each item's checked state compares its own mask with CurrentMask.
            Dim x As Windows.Forms.ToolStripMenuItem = GH_DocumentObject.Menu_AppendItem(Item.DropDown, "X", AddressOf Menu_MaskClicked, True, (CurrentMask = CoordinateMask.X))
            Dim y As Windows.Forms.ToolStripMenuItem = GH_DocumentObject.Menu_AppendItem(Item.DropDown, "Y", AddressOf Menu_MaskClicked, True, (CurrentMask = CoordinateMask.Y))
            Dim z As Windows.Forms.ToolStripMenuItem = GH_DocumentObject.Menu_AppendItem(Item.DropDown, "Z", AddressOf Menu_MaskClicked, True, (CurrentMask = CoordinateMask.Z))
            GH_DocumentObject.Menu_AppendSeparator(Item.DropDown)
            Dim xy As Windows.Forms.ToolStripMenuItem = GH_DocumentObject.Menu_AppendItem(Item.DropDown, "XY", AddressOf Menu_MaskClicked, True, (CurrentMask = CoordinateMask.XY))
            Dim xz As Windows.Forms.ToolStripMenuItem = GH_DocumentObject.Menu_AppendItem(Item.DropDown, "XZ", AddressOf Menu_MaskClicked, True, (CurrentMask = CoordinateMask.XZ))
            Dim yx As Windows.Forms.ToolStripMenuItem = GH_DocumentObject.Menu_AppendItem(Item.DropDown, "YX", AddressOf Menu_MaskClicked, True, (CurrentMask = CoordinateMask.YX))
            Dim yz As Windows.Forms.ToolStripMenuItem = GH_DocumentObject.Menu_AppendItem(Item.DropDown, "YZ", AddressOf Menu_MaskClicked, True, (CurrentMask = CoordinateMask.YZ))
            Dim zx As Windows.Forms.ToolStripMenuItem = GH_DocumentObject.Menu_AppendItem(Item.DropDown, "ZX", AddressOf Menu_MaskClicked, True, (CurrentMask = CoordinateMask.ZX))
            Dim zy As Windows.Forms.ToolStripMenuItem = GH_DocumentObject.Menu_AppendItem(Item.DropDown, "ZY", AddressOf Menu_MaskClicked, True, (CurrentMask = CoordinateMask.ZY))
            GH_DocumentObject.Menu_AppendSeparator(Item.DropDown)
            Dim xyz As Windows.Forms.ToolStripMenuItem = GH_DocumentObject.Menu_AppendItem(Item.DropDown, "XYZ", AddressOf Menu_MaskClicked, True, (CurrentMask = CoordinateMask.XYZ))
            Dim xzy As Windows.Forms.ToolStripMenuItem = GH_DocumentObject.Menu_AppendItem(Item.DropDown, "XZY", AddressOf Menu_MaskClicked, True, (CurrentMask = CoordinateMask.XZY))
            Dim yxz As Windows.Forms.ToolStripMenuItem = GH_DocumentObject.Menu_AppendItem(Item.DropDown, "YXZ", AddressOf Menu_MaskClicked, True, (CurrentMask = CoordinateMask.YXZ))
            Dim yzx As Windows.Forms.ToolStripMenuItem = GH_DocumentObject.Menu_AppendItem(Item.DropDown, "YZX", AddressOf Menu_MaskClicked, True, (CurrentMask = CoordinateMask.YZX))
            Dim zxy As Windows.Forms.ToolStripMenuItem = GH_DocumentObject.Menu_AppendItem(Item.DropDown, "ZXY", AddressOf Menu_MaskClicked, True, (CurrentMask = CoordinateMask.ZXY))
            Dim zyx As Windows.Forms.ToolStripMenuItem = GH_DocumentObject.Menu_AppendItem(Item.DropDown, "ZYX", AddressOf Menu_MaskClicked, True, (CurrentMask = CoordinateMask.ZYX))
            ' Menu_MaskClicked reads these Tag values back, so an item whose Tag does not match
            ' its caption would set a different mask than it shows.
            x.Tag = CoordinateMask.X
            y.Tag = CoordinateMask.Y
            z.Tag = CoordinateMask.Z
            xy.Tag = CoordinateMask.XY
            xz.Tag = CoordinateMask.XZ
            yx.Tag = CoordinateMask.YX
            yz.Tag = CoordinateMask.YZ
            zx.Tag = CoordinateMask.ZX
            zy.Tag = CoordinateMask.ZY
            xyz.Tag = CoordinateMask.XYZ
            xzy.Tag = CoordinateMask.XZY
            yxz.Tag = CoordinateMask.YXZ
            yzx.Tag = CoordinateMask.YZX
            zxy.Tag = CoordinateMask.ZXY
            zyx.Tag = CoordinateMask.ZYX

            GH_DocumentObject.Menu_AppendSeparator(menu)
            Menu_AppendDestroyPersistent(menu)
            Menu_AppendInternaliseData(menu)
            Menu_AppendExtractParameter(menu)

        End Sub

        ''' <summary>
        ''' Ignores any sender that is not a menu item carrying a CoordinateMask tag.
        ''' </summary>
        Private Sub Menu_MaskClicked(ByVal sender As Object, ByVal e As EventArgs)
            Dim item As ToolStripMenuItem = TryCast(sender, ToolStripMenuItem)
            If (item IsNot Nothing AndAlso item.Tag IsNot Nothing AndAlso TypeOf item.Tag Is PointComponents.CoordinateMask) Then
                Dim Mask As CoordinateMask = CType(item.Tag, CoordinateMask)
                ' The undo record is made before the data changes, so undo returns the previous
                ' mask.
                RecordPersistentDataEvent(String.Format("Coordinate Mask ({0})", Mask))
                ' Clearing first leaves exactly one persistent value, which is the condition the
                ' menu code checks when it marks the current mask.
                Me.PersistentData.Clear()
                SetPersistentData(Mask)
                ' Expiring with True requests a new solution, so downstream components rerun with
                ' the new mask.
                ExpireSolution(True)
            End If
        End Sub
#End Region

#Region "Unused Prompts"
        ''' <summary>
        ''' Both prompts return cancel, so no value is picked this way and the context menu sets the
        ''' mask.
        ''' </summary>
        Protected Overrides Function Prompt_Plural(ByRef values As List(Of CoordinateMaskType)) As GH_GetterResult
            Return GH_GetterResult.cancel
        End Function
        Protected Overrides Function Prompt_Singular(ByRef value As CoordinateMaskType) As GH_GetterResult
            Return GH_GetterResult.cancel
        End Function
#End Region

    End Class
End Namespace
