Imports System.ComponentModel

Partial Class MIQBSOFinder
    Inherits MIAccountingSOFinder

    'This form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    'Required by the Windows Form Designer
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As ComponentResourceManager = New ComponentResourceManager(GetType(MIQBSOFinder))
        SuspendLayout()
        AutoScaleDimensions = New SizeF(6.0!, 13.0!)
        ClientSize = New Size(584, 438)
        Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Name = "MIQBSOFinder"
        Text = "QuickBooks Sales Order Finder"
        ResumeLayout(False)

    End Sub

End Class
