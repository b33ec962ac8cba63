Partial Class MIQBONewSOConfig
    Inherits MIAccountingNewSOConfig
    Friend WithEvents soNumberNotOk As System.Windows.Forms.Label
    Friend WithEvents soNumberOk As System.Windows.Forms.Label
    Friend WithEvents soNumber As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label

    Private Sub InitializeComponent()
        Me.soNumberNotOk = New System.Windows.Forms.Label()
        Me.soNumberOk = New System.Windows.Forms.Label()
        Me.soNumber = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'soNumberNotOk
        '
        Me.soNumberNotOk.AutoSize = True
        Me.soNumberNotOk.Font = New System.Drawing.Font("Wingdings", 20.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.soNumberNotOk.ForeColor = System.Drawing.Color.Red
        Me.soNumberNotOk.Location = New System.Drawing.Point(7, 9)
        Me.soNumberNotOk.Name = "soNumberNotOk"
        Me.soNumberNotOk.Size = New System.Drawing.Size(30, 30)
        Me.soNumberNotOk.TabIndex = 16
        Me.soNumberNotOk.Text = "û"
        '
        'soNumberOk
        '
        Me.soNumberOk.AutoSize = True
        Me.soNumberOk.Font = New System.Drawing.Font("Wingdings", 20.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.soNumberOk.ForeColor = System.Drawing.Color.Green
        Me.soNumberOk.Location = New System.Drawing.Point(3, 9)
        Me.soNumberOk.Name = "soNumberOk"
        Me.soNumberOk.Size = New System.Drawing.Size(34, 30)
        Me.soNumberOk.TabIndex = 15
        Me.soNumberOk.Text = "ü"
        '
        'soNumber
        '
        Me.soNumber.Location = New System.Drawing.Point(175, 19)
        Me.soNumber.MaxLength = 21
        Me.soNumber.Name = "soNumber"
        Me.soNumber.Size = New System.Drawing.Size(218, 20)
        Me.soNumber.TabIndex = 14
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(42, 22)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(127, 13)
        Me.Label1.TabIndex = 13
        Me.Label1.Text = "New Sales Order Number"
        '
        'MIQBONewSOConfig
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.Controls.Add(Me.soNumberNotOk)
        Me.Controls.Add(Me.soNumberOk)
        Me.Controls.Add(Me.soNumber)
        Me.Controls.Add(Me.Label1)
        Me.Name = "MIQBONewSOConfig"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
