Namespace IxviLor.NetControlLibrary
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MIDualDataGrid
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso gridSource IsNot Nothing Then
                gridSource.Dispose()
            End If

            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.UpperStatusBar = New System.Windows.Forms.StatusBar()
        Me.UpperFindToolbar = New IxviLor.NetControlLibrary.FindToolbar()
        Me.UpperDataGrid = New IxviLor.Client.MIUltraDataGrid.MIUltraDataGrid()
        Me.LowerStatusBar = New System.Windows.Forms.StatusBar()
        Me.LowerFindToolbar = New IxviLor.NetControlLibrary.FindToolbar()
        Me.LowerDataGrid = New IxviLor.Client.MIUltraDataGrid.MIUltraDataGrid()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.UpperDataGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LowerDataGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.UpperStatusBar)
        Me.SplitContainer1.Panel1.Controls.Add(Me.UpperFindToolbar)
        Me.SplitContainer1.Panel1.Controls.Add(Me.UpperDataGrid)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.LowerStatusBar)
        Me.SplitContainer1.Panel2.Controls.Add(Me.LowerFindToolbar)
        Me.SplitContainer1.Panel2.Controls.Add(Me.LowerDataGrid)
        Me.SplitContainer1.Size = New System.Drawing.Size(539, 482)
        Me.SplitContainer1.SplitterDistance = 233
        Me.SplitContainer1.TabIndex = 1
        '
        'UpperStatusBar
        '
        Me.UpperStatusBar.Location = New System.Drawing.Point(0, 211)
        Me.UpperStatusBar.Name = "UpperStatusBar"
        Me.UpperStatusBar.Size = New System.Drawing.Size(539, 22)
        Me.UpperStatusBar.TabIndex = 14
        '
        'UpperFindToolbar
        '
        Me.UpperFindToolbar.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.UpperFindToolbar.BackColor = System.Drawing.SystemColors.Control
        Me.UpperFindToolbar.Count = 0
        Me.UpperFindToolbar.DataSource = Nothing
        Me.UpperFindToolbar.Grid = Nothing
        Me.UpperFindToolbar.Location = New System.Drawing.Point(0, 0)
        Me.UpperFindToolbar.Name = "UpperFindToolbar"
        Me.UpperFindToolbar.Size = New System.Drawing.Size(536, 36)
        Me.UpperFindToolbar.Stacked = False
        Me.UpperFindToolbar.TabIndex = 6
        Me.UpperFindToolbar.TableName = Nothing
        '
        'UpperDataGrid
        '
        Me.UpperDataGrid.AllowDeleteByKey = False
        Me.UpperDataGrid.AllowNewRow = False
        Me.UpperDataGrid.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.UpperDataGrid.Cursor = System.Windows.Forms.Cursors.Default
        Me.UpperDataGrid.DisplayLayout.TabNavigation = Infragistics.Win.UltraWinGrid.TabNavigation.NextControlOnLastCell
        Me.UpperDataGrid.Location = New System.Drawing.Point(0, 34)
        Me.UpperDataGrid.Name = "UpperDataGrid"
        Me.UpperDataGrid.Size = New System.Drawing.Size(539, 171)
        Me.UpperDataGrid.TabIndex = 5
        '
        'LowerStatusBar
        '
        Me.LowerStatusBar.Location = New System.Drawing.Point(0, 223)
        Me.LowerStatusBar.Name = "LowerStatusBar"
        Me.LowerStatusBar.Size = New System.Drawing.Size(539, 22)
        Me.LowerStatusBar.TabIndex = 15
        '
        'LowerFindToolbar
        '
        Me.LowerFindToolbar.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LowerFindToolbar.BackColor = System.Drawing.SystemColors.Control
        Me.LowerFindToolbar.Count = 0
        Me.LowerFindToolbar.DataSource = Nothing
        Me.LowerFindToolbar.Grid = Nothing
        Me.LowerFindToolbar.Location = New System.Drawing.Point(0, 3)
        Me.LowerFindToolbar.Name = "LowerFindToolbar"
        Me.LowerFindToolbar.Size = New System.Drawing.Size(536, 36)
        Me.LowerFindToolbar.Stacked = False
        Me.LowerFindToolbar.TabIndex = 4
        Me.LowerFindToolbar.TableName = Nothing
        '
        'LowerDataGrid
        '
        Me.LowerDataGrid.AllowDeleteByKey = False
        Me.LowerDataGrid.AllowNewRow = False
        Me.LowerDataGrid.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LowerDataGrid.Cursor = System.Windows.Forms.Cursors.Default
        Me.LowerDataGrid.DisplayLayout.TabNavigation = Infragistics.Win.UltraWinGrid.TabNavigation.NextControlOnLastCell
        Me.LowerDataGrid.Location = New System.Drawing.Point(0, 36)
        Me.LowerDataGrid.Name = "LowerDataGrid"
        Me.LowerDataGrid.Size = New System.Drawing.Size(536, 189)
        Me.LowerDataGrid.TabIndex = 5
        '
        'MIDualDataGrid
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.SplitContainer1)
        Me.Name = "MIDualDataGrid"
        Me.Size = New System.Drawing.Size(539, 482)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.UpperDataGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LowerDataGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents UpperFindToolbar As IxviLor.NetControlLibrary.FindToolbar
    Friend WithEvents UpperDataGrid As IxviLor.Client.MIUltraDataGrid.MIUltraDataGrid
    Friend WithEvents LowerFindToolbar As IxviLor.NetControlLibrary.FindToolbar
    Friend WithEvents LowerDataGrid As IxviLor.Client.MIUltraDataGrid.MIUltraDataGrid
    Friend WithEvents UpperStatusBar As System.Windows.Forms.StatusBar
    Friend WithEvents LowerStatusBar As System.Windows.Forms.StatusBar
End Class
End Namespace
