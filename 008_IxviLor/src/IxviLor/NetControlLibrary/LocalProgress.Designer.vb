Imports Infragistics.Win.Misc

Namespace IxviLor.NetControlLibrary
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LocalProgress
	Inherits System.Windows.Forms.Form

	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> _
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		Try
			If disposing Then
				If Not (components Is Nothing) Then
					components.Dispose()
				End If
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
	Friend WithEvents txtInfo As System.Windows.Forms.Label
	Friend WithEvents btnCancel As UltraButton
	Friend WithEvents pbPercents As System.Windows.Forms.ProgressBar
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LocalProgress))
		Me.txtInfo = New System.Windows.Forms.Label()
		Me.btnCancel = New UltraButton()
		Me.pbPercents = New System.Windows.Forms.ProgressBar()
		Me.SuspendLayout()
		'
		'txtInfo
		'
		Me.txtInfo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.txtInfo.Location = New System.Drawing.Point(24, 11)
		Me.txtInfo.Name = "txtInfo"
		Me.txtInfo.Size = New System.Drawing.Size(328, 23)
		Me.txtInfo.TabIndex = 8
		Me.txtInfo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'btnCancel
		'
		Me.btnCancel.Location = New System.Drawing.Point(136, 75)
		Me.btnCancel.Name = "btnCancel"
		Me.btnCancel.Size = New System.Drawing.Size(96, 24)
		Me.btnCancel.TabIndex = 7
		Me.btnCancel.Text = "&Cancel"
		'
		'pbPercents
		'
		Me.pbPercents.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.pbPercents.Location = New System.Drawing.Point(24, 43)
		Me.pbPercents.Name = "pbPercents"
		Me.pbPercents.Size = New System.Drawing.Size(328, 16)
		Me.pbPercents.TabIndex = 6
		'
		'LocalProgress
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.Color.White
		Me.ClientSize = New System.Drawing.Size(376, 110)
		Me.Controls.Add(Me.txtInfo)
		Me.Controls.Add(Me.btnCancel)
		Me.Controls.Add(Me.pbPercents)
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Name = "LocalProgress"
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.TopMost = True
		Me.ResumeLayout(False)

	End Sub

End Class
End Namespace
