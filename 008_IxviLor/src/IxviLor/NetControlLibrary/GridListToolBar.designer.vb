Namespace IxviLor.NetControlLibrary
Partial Class GridListToolbar
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents UltraToolbarsManager1 As MIUltraToolbarsManager
    Friend WithEvents OrderedListToolbar_Fill_Panel As System.Windows.Forms.Panel
    Friend WithEvents _OrderedListToolbar_Fill_Panel_Toolbars_Dock_Area_Left As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents _OrderedListToolbar_Fill_Panel_Toolbars_Dock_Area_Right As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents _OrderedListToolbar_Fill_Panel_Toolbars_Dock_Area_Top As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents _OrderedListToolbar_Fill_Panel_Toolbars_Dock_Area_Bottom As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim UltraToolbar1 As Infragistics.Win.UltraWinToolbars.UltraToolbar = New Infragistics.Win.UltraWinToolbars.UltraToolbar("OrderedListToolbar")
        Dim ButtonTool25 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("MoveToTop")
        Dim ButtonTool26 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("MoveUp")
        Dim ButtonTool27 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("MoveDown")
        Dim ButtonTool28 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("MoveToBottom")
        Dim ButtonTool29 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("AddItem")
        Dim ButtonTool30 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("DeleteItem")
        Dim ButtonTool31 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("DrillDown")
        Dim ButtonTool32 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Dup")
        Dim ButtonTool33 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("CreateNew")
        Dim ButtonTool34 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("CustomFields")
        Dim ButtonTool35 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("MoveToTop")
        Dim Appearance11 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(GridListToolbar))
        Dim ButtonTool36 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("MoveUp")
        Dim Appearance12 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim ButtonTool37 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("MoveDown")
        Dim Appearance13 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim ButtonTool38 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("MoveToBottom")
        Dim Appearance14 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim ButtonTool39 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("AddItem")
        Dim Appearance15 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim ButtonTool40 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("DeleteItem")
        Dim Appearance16 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim ButtonTool41 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("DrillDown")
        Dim Appearance17 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim ButtonTool42 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Dup")
        Dim Appearance18 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim ButtonTool43 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("CreateNew")
        Dim Appearance19 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim ButtonTool44 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("CustomFields")
        Dim Appearance20 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Me.UltraToolbarsManager1 = New MIUltraToolbarsManager(Me.components)
        Me.OrderedListToolbar_Fill_Panel = New System.Windows.Forms.Panel
        Me._OrderedListToolbar_Fill_Panel_Toolbars_Dock_Area_Left = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
        Me._OrderedListToolbar_Fill_Panel_Toolbars_Dock_Area_Right = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
        Me._OrderedListToolbar_Fill_Panel_Toolbars_Dock_Area_Bottom = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
        Me._OrderedListToolbar_Fill_Panel_Toolbars_Dock_Area_Top = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
        CType(Me.UltraToolbarsManager1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.OrderedListToolbar_Fill_Panel.SuspendLayout()
        Me.SuspendLayout()
        '
        'UltraToolbarsManager1
        '
        Me.UltraToolbarsManager1.DesignerFlags = 1
        Me.UltraToolbarsManager1.DockWithinContainer = Me.OrderedListToolbar_Fill_Panel
        Me.UltraToolbarsManager1.LockToolbars = True
        Me.UltraToolbarsManager1.ShowFullMenusDelay = 500
        Me.UltraToolbarsManager1.Style = CType(9, Infragistics.Win.UltraWinToolbars.ToolbarStyle)
        UltraToolbar1.DockedColumn = 0
        UltraToolbar1.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left
        UltraToolbar1.DockedRow = 0
        UltraToolbar1.NonInheritedTools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {ButtonTool25, ButtonTool26, ButtonTool27, ButtonTool28, ButtonTool29, ButtonTool30, ButtonTool31, ButtonTool32, ButtonTool33, ButtonTool34})
        UltraToolbar1.Text = "OrderedListToolbar"
        Me.UltraToolbarsManager1.Toolbars.AddRange(New Infragistics.Win.UltraWinToolbars.UltraToolbar() {UltraToolbar1})
        Appearance11.Image = CType(resources.GetObject("Appearance1.Image"), Object)
        ButtonTool35.SharedPropsInternal.AppearancesSmall.Appearance = Appearance11
        ButtonTool35.SharedPropsInternal.Caption = "Move To Top"
        Appearance12.Image = CType(resources.GetObject("Appearance2.Image"), Object)
        ButtonTool36.SharedPropsInternal.AppearancesSmall.Appearance = Appearance12
        ButtonTool36.SharedPropsInternal.Caption = "Move Up"
        Appearance13.Image = CType(resources.GetObject("Appearance3.Image"), Object)
        ButtonTool37.SharedPropsInternal.AppearancesSmall.Appearance = Appearance13
        ButtonTool37.SharedPropsInternal.Caption = "Move Down"
        Appearance14.Image = CType(resources.GetObject("Appearance4.Image"), Object)
        ButtonTool38.SharedPropsInternal.AppearancesSmall.Appearance = Appearance14
        ButtonTool38.SharedPropsInternal.Caption = "Move To Bottom"
        Appearance15.Image = CType(resources.GetObject("Appearance5.Image"), Object)
        ButtonTool39.SharedPropsInternal.AppearancesSmall.Appearance = Appearance15
        ButtonTool39.SharedPropsInternal.Caption = "Add New Line"
        Appearance16.Image = CType(resources.GetObject("Appearance6.Image"), Object)
        ButtonTool40.SharedPropsInternal.AppearancesSmall.Appearance = Appearance16
        ButtonTool40.SharedPropsInternal.Caption = "Delete Line"
        Appearance17.Image = CType(resources.GetObject("Appearance7.Image"), Object)
        ButtonTool41.SharedPropsInternal.AppearancesSmall.Appearance = Appearance17
        ButtonTool41.SharedPropsInternal.Caption = "Drill Down"
        Appearance18.Image = CType(resources.GetObject("Appearance8.Image"), Object)
        ButtonTool42.SharedPropsInternal.AppearancesSmall.Appearance = Appearance18
        ButtonTool42.SharedPropsInternal.Caption = "Duplicate Line"
        ButtonTool42.SharedPropsInternal.ToolTipText = "Adds New Row Duplicating Values from Selected Row"
        Appearance19.Image = CType(resources.GetObject("Appearance9.Image"), Object)
        ButtonTool43.SharedPropsInternal.AppearancesSmall.Appearance = Appearance19
        ButtonTool43.SharedPropsInternal.Caption = "Create New Item for Selected Cell"
        ButtonTool43.SharedPropsInternal.ToolTipText = "Creates New Item for Selected Cell"
        Appearance20.Image = CType(resources.GetObject("Appearance10.Image"), Object)
        ButtonTool44.SharedPropsInternal.AppearancesSmall.Appearance = Appearance20
        ButtonTool44.SharedPropsInternal.Caption = "CustomFields"
        ButtonTool44.SharedPropsInternal.DisplayStyle = CType(1, Infragistics.Win.UltraWinToolbars.ToolDisplayStyle)
        Me.UltraToolbarsManager1.Tools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {ButtonTool35, ButtonTool36, ButtonTool37, ButtonTool38, ButtonTool39, ButtonTool40, ButtonTool41, ButtonTool42, ButtonTool43, ButtonTool44})
        '
        'OrderedListToolbar_Fill_Panel
        '
        Me.OrderedListToolbar_Fill_Panel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OrderedListToolbar_Fill_Panel.Controls.Add(Me._OrderedListToolbar_Fill_Panel_Toolbars_Dock_Area_Left)
        Me.OrderedListToolbar_Fill_Panel.Controls.Add(Me._OrderedListToolbar_Fill_Panel_Toolbars_Dock_Area_Right)
        Me.OrderedListToolbar_Fill_Panel.Controls.Add(Me._OrderedListToolbar_Fill_Panel_Toolbars_Dock_Area_Bottom)
        Me.OrderedListToolbar_Fill_Panel.Controls.Add(Me._OrderedListToolbar_Fill_Panel_Toolbars_Dock_Area_Top)
        Me.OrderedListToolbar_Fill_Panel.Cursor = System.Windows.Forms.Cursors.Default
        Me.OrderedListToolbar_Fill_Panel.Location = New System.Drawing.Point(0, 0)
        Me.OrderedListToolbar_Fill_Panel.Name = "OrderedListToolbar_Fill_Panel"
        Me.OrderedListToolbar_Fill_Panel.Size = New System.Drawing.Size(32, 243)
        Me.OrderedListToolbar_Fill_Panel.TabIndex = 0
        '
        '_OrderedListToolbar_Fill_Panel_Toolbars_Dock_Area_Left
        '
        Me._OrderedListToolbar_Fill_Panel_Toolbars_Dock_Area_Left.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._OrderedListToolbar_Fill_Panel_Toolbars_Dock_Area_Left.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me._OrderedListToolbar_Fill_Panel_Toolbars_Dock_Area_Left.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left
        Me._OrderedListToolbar_Fill_Panel_Toolbars_Dock_Area_Left.ForeColor = System.Drawing.SystemColors.ControlText
        Me._OrderedListToolbar_Fill_Panel_Toolbars_Dock_Area_Left.Location = New System.Drawing.Point(0, 0)
        Me._OrderedListToolbar_Fill_Panel_Toolbars_Dock_Area_Left.Name = "_OrderedListToolbar_Fill_Panel_Toolbars_Dock_Area_Left"
        Me._OrderedListToolbar_Fill_Panel_Toolbars_Dock_Area_Left.Size = New System.Drawing.Size(25, 243)
        Me._OrderedListToolbar_Fill_Panel_Toolbars_Dock_Area_Left.ToolbarsManager = Me.UltraToolbarsManager1
        '
        '_OrderedListToolbar_Fill_Panel_Toolbars_Dock_Area_Right
        '
        Me._OrderedListToolbar_Fill_Panel_Toolbars_Dock_Area_Right.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._OrderedListToolbar_Fill_Panel_Toolbars_Dock_Area_Right.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me._OrderedListToolbar_Fill_Panel_Toolbars_Dock_Area_Right.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right
        Me._OrderedListToolbar_Fill_Panel_Toolbars_Dock_Area_Right.ForeColor = System.Drawing.SystemColors.ControlText
        Me._OrderedListToolbar_Fill_Panel_Toolbars_Dock_Area_Right.Location = New System.Drawing.Point(32, 0)
        Me._OrderedListToolbar_Fill_Panel_Toolbars_Dock_Area_Right.Name = "_OrderedListToolbar_Fill_Panel_Toolbars_Dock_Area_Right"
        Me._OrderedListToolbar_Fill_Panel_Toolbars_Dock_Area_Right.Size = New System.Drawing.Size(0, 243)
        Me._OrderedListToolbar_Fill_Panel_Toolbars_Dock_Area_Right.ToolbarsManager = Me.UltraToolbarsManager1
        '
        '_OrderedListToolbar_Fill_Panel_Toolbars_Dock_Area_Bottom
        '
        Me._OrderedListToolbar_Fill_Panel_Toolbars_Dock_Area_Bottom.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._OrderedListToolbar_Fill_Panel_Toolbars_Dock_Area_Bottom.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me._OrderedListToolbar_Fill_Panel_Toolbars_Dock_Area_Bottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom
        Me._OrderedListToolbar_Fill_Panel_Toolbars_Dock_Area_Bottom.ForeColor = System.Drawing.SystemColors.ControlText
        Me._OrderedListToolbar_Fill_Panel_Toolbars_Dock_Area_Bottom.Location = New System.Drawing.Point(0, 243)
        Me._OrderedListToolbar_Fill_Panel_Toolbars_Dock_Area_Bottom.Name = "_OrderedListToolbar_Fill_Panel_Toolbars_Dock_Area_Bottom"
        Me._OrderedListToolbar_Fill_Panel_Toolbars_Dock_Area_Bottom.Size = New System.Drawing.Size(32, 0)
        Me._OrderedListToolbar_Fill_Panel_Toolbars_Dock_Area_Bottom.ToolbarsManager = Me.UltraToolbarsManager1
        '
        '_OrderedListToolbar_Fill_Panel_Toolbars_Dock_Area_Top
        '
        Me._OrderedListToolbar_Fill_Panel_Toolbars_Dock_Area_Top.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._OrderedListToolbar_Fill_Panel_Toolbars_Dock_Area_Top.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me._OrderedListToolbar_Fill_Panel_Toolbars_Dock_Area_Top.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top
        Me._OrderedListToolbar_Fill_Panel_Toolbars_Dock_Area_Top.ForeColor = System.Drawing.SystemColors.ControlText
        Me._OrderedListToolbar_Fill_Panel_Toolbars_Dock_Area_Top.Location = New System.Drawing.Point(0, 0)
        Me._OrderedListToolbar_Fill_Panel_Toolbars_Dock_Area_Top.Name = "_OrderedListToolbar_Fill_Panel_Toolbars_Dock_Area_Top"
        Me._OrderedListToolbar_Fill_Panel_Toolbars_Dock_Area_Top.Size = New System.Drawing.Size(32, 0)
        Me._OrderedListToolbar_Fill_Panel_Toolbars_Dock_Area_Top.ToolbarsManager = Me.UltraToolbarsManager1
        '
        'GridListToolbar
        '
        Me.Controls.Add(Me.OrderedListToolbar_Fill_Panel)
        Me.Name = "GridListToolbar"
        Me.Size = New System.Drawing.Size(32, 243)
        CType(Me.UltraToolbarsManager1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.OrderedListToolbar_Fill_Panel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
