Partial Class ProcessState
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        If MiSourceComponent1 IsNot Nothing Then
            MiSourceComponent1.Dispose()
            MiSourceComponent1 = Nothing
        End If
        If _processCheck IsNot Nothing Then
            _processCheck.Dispose()
            _processCheck = Nothing
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents pbPercents As System.Windows.Forms.ProgressBar
    Friend WithEvents btnCancel As Infragistics.Win.Misc.UltraButton
    Friend WithEvents txtInfo As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ProcessState))
        Me.pbPercents = New System.Windows.Forms.ProgressBar()
        Me.btnCancel = New Infragistics.Win.Misc.UltraButton()
        Me.txtInfo = New System.Windows.Forms.Label()
        Me.MarqueeBar = New System.Windows.Forms.ProgressBar()
        Me.SuspendLayout()
        '
        'pbPercents
        '
        Me.pbPercents.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pbPercents.Location = New System.Drawing.Point(24, 48)
        Me.pbPercents.Name = "pbPercents"
        Me.pbPercents.Size = New System.Drawing.Size(328, 16)
        Me.pbPercents.TabIndex = 2
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(136, 80)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(96, 24)
        Me.btnCancel.TabIndex = 4
        Me.btnCancel.Text = "&Cancel"
        '
        'txtInfo
        '
        Me.txtInfo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtInfo.Location = New System.Drawing.Point(24, 16)
        Me.txtInfo.Name = "txtInfo"
        Me.txtInfo.Size = New System.Drawing.Size(328, 23)
        Me.txtInfo.TabIndex = 5
        Me.txtInfo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'MarqueeBar
        '
        Me.MarqueeBar.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MarqueeBar.Location = New System.Drawing.Point(24, 44)
        Me.MarqueeBar.Name = "MarqueeBar"
        Me.MarqueeBar.Size = New System.Drawing.Size(328, 16)
        Me.MarqueeBar.Style = System.Windows.Forms.ProgressBarStyle.Marquee
        Me.MarqueeBar.TabIndex = 6
        '
        'ProcessState
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(376, 110)
        Me.Controls.Add(Me.MarqueeBar)
        Me.Controls.Add(Me.txtInfo)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.pbPercents)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ProcessState"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Transaction Status"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MarqueeBar As ProgressBar
End Class
