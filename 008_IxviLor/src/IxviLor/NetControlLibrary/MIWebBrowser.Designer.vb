Imports System.ComponentModel

Namespace IxviLor.NetControlLibrary
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MIWebBrowser
    Inherits GallaLio.MIFormEventsBase

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If

            If Not ClientGlobals.ContextManager.ManagedForms Is Nothing Then
                ClientGlobals.ContextManager.ManagedForms.Remove(Me)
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
        Dim resources As ComponentResourceManager = New ComponentResourceManager(GetType(MIWebBrowser))
        Me.WebBrowserCtl1 = New WebBrowserCtl()
        Me.SuspendLayout()
        '
        'WebBrowserCtl1
        '
        Me.WebBrowserCtl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WebBrowserCtl1.Location = New System.Drawing.Point(0, 0)
        Me.WebBrowserCtl1.Name = "WebBrowserCtl1"
        Me.WebBrowserCtl1.Size = New System.Drawing.Size(638, 516)
        Me.WebBrowserCtl1.TabIndex = 0
        '
        'MIWebBrowser
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(638, 516)
        Me.Controls.Add(Me.WebBrowserCtl1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "MIWebBrowser"
        Me.Text = "View Chart"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents WebBrowserCtl1 As WebBrowserCtl
End Class
End Namespace
