Namespace IxviLor.NetControlLibrary
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class WebBrowserCtl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If

            If Me._fireFoxBrowserCtrl IsNot Nothing Then
                Me._fireFoxBrowserCtrl.Dispose()
                Me._fireFoxBrowserCtrl = Nothing
            End If

            If Me.WebBrowser1 IsNot Nothing Then
                Me.WebBrowser1.Stop()
                Me.WebBrowser1.Dispose()
                Me.WebBrowser1 = Nothing
            End If
            If Me.WebBrowser2 IsNot Nothing Then
                Me.WebBrowser2.Stop()
                Me.WebBrowser2.Dispose()
                Me.WebBrowser2 = Nothing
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
        Dim appearance22 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance6 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance7 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(WebBrowserCtl))
        Me.WebBrowser2 = New System.Windows.Forms.WebBrowser()
        Me.UltraSplitter1 = New Infragistics.Win.Misc.UltraSplitter()
        Me.WebBrowser1 = New System.Windows.Forms.WebBrowser()
        Me.TopPanel = New System.Windows.Forms.Panel()
        Me.UltraPanel1 = New Infragistics.Win.Misc.UltraPanel()
        Me.UltraButton1 = New Infragistics.Win.Misc.UltraButton()
        Me._errorLabel = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.BottomPanel = New System.Windows.Forms.Panel()
        Me.TopPanel.SuspendLayout()
        Me.UltraPanel1.ClientArea.SuspendLayout()
        Me.UltraPanel1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.BottomPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'WebBrowser2
        '
        Me.WebBrowser2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WebBrowser2.Location = New System.Drawing.Point(0, 0)
        Me.WebBrowser2.MinimumSize = New System.Drawing.Size(20, 0)
        Me.WebBrowser2.Name = "WebBrowser2"
        Me.WebBrowser2.ScriptErrorsSuppressed = True
        Me.WebBrowser2.Size = New System.Drawing.Size(691, 250)
        Me.WebBrowser2.TabIndex = 2
        '
        'UltraSplitter1
        '
        Me.UltraSplitter1.BackColor = System.Drawing.SystemColors.Control
        Me.UltraSplitter1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.UltraSplitter1.Location = New System.Drawing.Point(0, 286)
        Me.UltraSplitter1.Name = "UltraSplitter1"
        Me.UltraSplitter1.RestoreExtent = 250
        Me.UltraSplitter1.Size = New System.Drawing.Size(691, 12)
        Me.UltraSplitter1.TabIndex = 1
        '
        'WebBrowser1
        '
        Me.WebBrowser1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WebBrowser1.Location = New System.Drawing.Point(0, 54)
        Me.WebBrowser1.MinimumSize = New System.Drawing.Size(376, 247)
        Me.WebBrowser1.Name = "WebBrowser1"
        Me.WebBrowser1.ScriptErrorsSuppressed = True
        Me.WebBrowser1.Size = New System.Drawing.Size(691, 247)
        Me.WebBrowser1.TabIndex = 0
        '
        'TopPanel
        '
        Me.TopPanel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TopPanel.Controls.Add(Me.WebBrowser1)
        Me.TopPanel.Controls.Add(Me.UltraPanel1)
        Me.TopPanel.Location = New System.Drawing.Point(0, 0)
        Me.TopPanel.Name = "TopPanel"
        Me.TopPanel.Size = New System.Drawing.Size(691, 285)
        Me.TopPanel.TabIndex = 0
        '
        'UltraPanel1
        '
        appearance22.BackColor = System.Drawing.Color.FromArgb(CType(CType(95, Byte), Integer), CType(CType(170, Byte), Integer), CType(CType(215, Byte), Integer))
        Me.UltraPanel1.Appearance = appearance22
        '
        'UltraPanel1.ClientArea
        '
        Me.UltraPanel1.ClientArea.Controls.Add(Me.UltraButton1)
        Me.UltraPanel1.ClientArea.Controls.Add(Me._errorLabel)
        Me.UltraPanel1.ClientArea.Controls.Add(Me.PictureBox1)
        Me.UltraPanel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.UltraPanel1.Location = New System.Drawing.Point(0, 0)
        Me.UltraPanel1.Name = "UltraPanel1"
        Me.UltraPanel1.Size = New System.Drawing.Size(691, 54)
        Me.UltraPanel1.TabIndex = 1
        Me.UltraPanel1.UseAppStyling = False
        '
        'UltraButton1
        '
        Me.UltraButton1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance6.BackColor = System.Drawing.Color.FromArgb(CType(CType(95, Byte), Integer), CType(CType(170, Byte), Integer), CType(CType(215, Byte), Integer))
        Appearance6.BorderColor = System.Drawing.Color.Transparent
        Appearance6.ForeColor = System.Drawing.Color.White
        Me.UltraButton1.Appearance = Appearance6
        Me.UltraButton1.ButtonStyle = Infragistics.Win.UIElementButtonStyle.FlatBorderless
        Appearance7.BackColor = System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(200, Byte), Integer), CType(CType(230, Byte), Integer))
        Me.UltraButton1.HotTrackAppearance = Appearance7
        Me.UltraButton1.Location = New System.Drawing.Point(659, 3)
        Me.UltraButton1.Name = "UltraButton1"
        Me.UltraButton1.ShowFocusRect = False
        Me.UltraButton1.ShowOutline = False
        Me.UltraButton1.Size = New System.Drawing.Size(29, 27)
        Me.UltraButton1.TabIndex = 2
        Me.UltraButton1.Text = "X"
        Me.UltraButton1.UseAppStyling = False
        Me.UltraButton1.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        '_errorLabel
        '
        Me._errorLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._errorLabel.ForeColor = System.Drawing.SystemColors.HighlightText
        Me._errorLabel.Location = New System.Drawing.Point(89, 7)
        Me._errorLabel.Name = "_errorLabel"
        Me._errorLabel.Size = New System.Drawing.Size(564, 39)
        Me._errorLabel.TabIndex = 1
        Me._errorLabel.Text = "Label1"
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(22, 7)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(44, 39)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'BottomPanel
        '
        Me.BottomPanel.Controls.Add(Me.WebBrowser2)
        Me.BottomPanel.Dock = Me.UltraSplitter1.Dock
        Me.BottomPanel.Location = New System.Drawing.Point(0, 298)
        Me.BottomPanel.Name = "BottomPanel"
        Me.BottomPanel.Size = New System.Drawing.Size(691, 250)
        Me.BottomPanel.TabIndex = 2
        '
        'WebBrowserCtl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.UltraSplitter1)
        Me.Controls.Add(Me.BottomPanel)
        Me.Controls.Add(Me.TopPanel)
        Me.Name = "WebBrowserCtl"
        Me.Size = New System.Drawing.Size(691, 548)
        Me.TopPanel.ResumeLayout(False)
        Me.UltraPanel1.ClientArea.ResumeLayout(False)
        Me.UltraPanel1.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.BottomPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents WebBrowser2 As System.Windows.Forms.WebBrowser
    Public WithEvents UltraSplitter1 As Infragistics.Win.Misc.UltraSplitter
    Friend WithEvents WebBrowser1 As System.Windows.Forms.WebBrowser
    Friend WithEvents TopPanel As System.Windows.Forms.Panel
    Friend WithEvents BottomPanel As System.Windows.Forms.Panel
    Friend WithEvents UltraPanel1 As Infragistics.Win.Misc.UltraPanel
    Friend WithEvents _errorLabel As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents UltraButton1 As Infragistics.Win.Misc.UltraButton

End Class
End Namespace
