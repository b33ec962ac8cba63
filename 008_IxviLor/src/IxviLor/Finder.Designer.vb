Namespace IxviLor
Partial Class Finder
    Inherits System.Windows.Forms.Form

    'Method to dispose off the form
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Method for initializing the components
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Finder_Fill_Panel As Infragistics.Win.Misc.UltraPanel
    Friend WithEvents btnHelp As Infragistics.Win.Misc.UltraButton
    Friend WithEvents btnCancel As Infragistics.Win.Misc.UltraButton
    Friend WithEvents btnSelect As Infragistics.Win.Misc.UltraButton
    Friend WithEvents FindToolbar1 As IxviLor.NetControlLibrary.FindToolbar
    Friend WithEvents MiUltraDataGrid1 As IxviLor.Client.MIUltraDataGrid.MIUltraDataGrid
    Friend WithEvents btnNew As Infragistics.Win.Misc.UltraButton

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Finder))
        Me.btnHelp = New Infragistics.Win.Misc.UltraButton
        Me.btnCancel = New Infragistics.Win.Misc.UltraButton
        Me.btnSelect = New Infragistics.Win.Misc.UltraButton
        Me.FindToolbar1 = New IxviLor.NetControlLibrary.FindToolbar
        Me.MiUltraDataGrid1 = New IxviLor.Client.MIUltraDataGrid.MIUltraDataGrid
        Me.btnNew = New Infragistics.Win.Misc.UltraButton
        Me.Finder_Fill_Panel = New Infragistics.Win.Misc.UltraPanel
        CType(Me.MiUltraDataGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Finder_Fill_Panel.ClientArea.SuspendLayout()
        Me.Finder_Fill_Panel.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnHelp
        '
        Me.btnHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnHelp.Location = New System.Drawing.Point(16, 469)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(75, 23)
        Me.btnHelp.TabIndex = 13
        Me.btnHelp.Text = "Help"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(605, 469)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 14
        Me.btnCancel.Text = "Cancel"
        '
        'btnSelect
        '
        Me.btnSelect.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSelect.Location = New System.Drawing.Point(513, 469)
        Me.btnSelect.Name = "btnSelect"
        Me.btnSelect.Size = New System.Drawing.Size(75, 23)
        Me.btnSelect.TabIndex = 15
        Me.btnSelect.Text = "Select"
        '
        'FindToolbar1
        '
        Me.FindToolbar1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FindToolbar1.BackColor = System.Drawing.SystemColors.Control
        Me.FindToolbar1.Count = 0
        Me.FindToolbar1.DataSource = Nothing
        Me.FindToolbar1.Grid = Nothing
        Me.FindToolbar1.Location = New System.Drawing.Point(16, 16)
        Me.FindToolbar1.Name = "FindToolbar1"
        Me.FindToolbar1.Size = New System.Drawing.Size(661, 64)
        Me.FindToolbar1.Stacked = True
        Me.FindToolbar1.TabIndex = 0
        Me.FindToolbar1.TableName = Nothing
        '
        'MiUltraDataGrid1
        '
        Me.MiUltraDataGrid1.AllowDeleteByKey = False
        Me.MiUltraDataGrid1.AllowNewRow = False
        Me.MiUltraDataGrid1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MiUltraDataGrid1.Cursor = System.Windows.Forms.Cursors.Default
        Appearance1.BackColor = System.Drawing.Color.White
        Me.MiUltraDataGrid1.DisplayLayout.Appearance = Appearance1
        Me.MiUltraDataGrid1.DisplayLayout.TabNavigation = Infragistics.Win.UltraWinGrid.TabNavigation.NextControlOnLastCell
        Me.MiUltraDataGrid1.Location = New System.Drawing.Point(16, 72)
        Me.MiUltraDataGrid1.Name = "MiUltraDataGrid1"
        Me.MiUltraDataGrid1.Size = New System.Drawing.Size(661, 385)
        Me.MiUltraDataGrid1.TabIndex = 19
        Me.MiUltraDataGrid1.Text = "Found Records"
        '
        'btnNew
        '
        Me.btnNew.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnNew.Location = New System.Drawing.Point(256, 469)
        Me.btnNew.Name = "btnNew"
        Me.btnNew.Size = New System.Drawing.Size(75, 23)
        Me.btnNew.TabIndex = 20
        Me.btnNew.Text = "New..."
        '
        'Finder_Fill_Panel
        '
        Appearance2.BackColor = System.Drawing.Color.White
        Me.Finder_Fill_Panel.Appearance = Appearance2
        '
        'Finder_Fill_Panel.ClientArea
        '
        Me.Finder_Fill_Panel.ClientArea.Controls.Add(Me.btnNew)
        Me.Finder_Fill_Panel.ClientArea.Controls.Add(Me.MiUltraDataGrid1)
        Me.Finder_Fill_Panel.ClientArea.Controls.Add(Me.FindToolbar1)
        Me.Finder_Fill_Panel.ClientArea.Controls.Add(Me.btnSelect)
        Me.Finder_Fill_Panel.ClientArea.Controls.Add(Me.btnCancel)
        Me.Finder_Fill_Panel.ClientArea.Controls.Add(Me.btnHelp)
        Me.Finder_Fill_Panel.Cursor = System.Windows.Forms.Cursors.Default
        Me.Finder_Fill_Panel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Finder_Fill_Panel.Location = New System.Drawing.Point(0, 0)
        Me.Finder_Fill_Panel.Name = "Finder_Fill_Panel"
        Me.Finder_Fill_Panel.Size = New System.Drawing.Size(693, 503)
        Me.Finder_Fill_Panel.TabIndex = 0
        '
        'Finder
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.ControlLight
        Me.ClientSize = New System.Drawing.Size(693, 503)
        Me.Controls.Add(Me.Finder_Fill_Panel)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Finder"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Finder"
        CType(Me.MiUltraDataGrid1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Finder_Fill_Panel.ClientArea.ResumeLayout(False)
        Me.Finder_Fill_Panel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
