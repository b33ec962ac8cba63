<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MISPTAccountFinder
	Inherits CalmeRia.MIAccountingAccountFinder

	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> _
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing AndAlso components IsNot Nothing Then
			components.Dispose()
		End If
		MyBase.Dispose(disposing)
	End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
        CType((Me.companyName), System.ComponentModel.ISupportInitialize).BeginInit()
        CType((Me.accountsGrid), System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'accountsGrid
        '
        Me.accountsGrid.DisplayLayout.ForceSerialization = True
        '
        'MISPTAccountFinder
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(672, 414)
        Me.Name = "MISPTAccountFinder"
        Me.Text = "Sage 50 US Account Finder"
        CType((Me.companyName), System.ComponentModel.ISupportInitialize).EndInit()
        CType((Me.accountsGrid), System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
