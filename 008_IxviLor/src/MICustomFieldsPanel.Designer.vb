<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MICustomFieldsPanel
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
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
        Me.MainPanel = New System.Windows.Forms.Panel
        Me.samplePanel2 = New System.Windows.Forms.Panel
        Me.sampleBtnBrowse = New Infragistics.Win.Misc.UltraButton
        Me.sampleBtnOpen = New Infragistics.Win.Misc.UltraButton
        Me.sampleCheckBox = New System.Windows.Forms.CheckBox
        Me.sampleNumericEditor = New Infragistics.Win.UltraWinEditors.UltraNumericEditor
        Me.sampleMultilineTextinput = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.standardLabel = New System.Windows.Forms.Label
        Me.sampleTextInput = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.sampleCombo = New Infragistics.Win.UltraWinEditors.UltraComboEditor
        Me.sampleDateTimeEditor = New Infragistics.Win.UltraWinEditors.UltraDateTimeEditor
        Me.sampleMaskedEdit = New Infragistics.Win.UltraWinMaskedEdit.UltraMaskedEdit
        Me.samplePanel = New System.Windows.Forms.Panel
        Me.MainPanel.SuspendLayout()
        Me.samplePanel2.SuspendLayout()
        CType(Me.sampleNumericEditor, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sampleMultilineTextinput, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sampleTextInput, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sampleCombo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sampleDateTimeEditor, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MainPanel
        '
        Me.MainPanel.AutoScroll = True
        Me.MainPanel.BackColor = System.Drawing.Color.Transparent
        Me.MainPanel.Controls.Add(Me.samplePanel2)
        Me.MainPanel.Controls.Add(Me.samplePanel)
        Me.MainPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MainPanel.Location = New System.Drawing.Point(0, 0)
        Me.MainPanel.Name = "MainPanel"
        Me.MainPanel.Size = New System.Drawing.Size(536, 469)
        Me.MainPanel.TabIndex = 0
        '
        'samplePanel2
        '
        Me.samplePanel2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.samplePanel2.Controls.Add(Me.sampleBtnBrowse)
        Me.samplePanel2.Controls.Add(Me.sampleBtnOpen)
        Me.samplePanel2.Controls.Add(Me.sampleCheckBox)
        Me.samplePanel2.Controls.Add(Me.sampleNumericEditor)
        Me.samplePanel2.Controls.Add(Me.sampleMultilineTextinput)
        Me.samplePanel2.Controls.Add(Me.standardLabel)
        Me.samplePanel2.Controls.Add(Me.sampleTextInput)
        Me.samplePanel2.Controls.Add(Me.sampleCombo)
        Me.samplePanel2.Controls.Add(Me.sampleDateTimeEditor)
        Me.samplePanel2.Controls.Add(Me.sampleMaskedEdit)
        Me.samplePanel2.Location = New System.Drawing.Point(3, 78)
        Me.samplePanel2.Name = "samplePanel2"
        Me.samplePanel2.Size = New System.Drawing.Size(530, 312)
        Me.samplePanel2.TabIndex = 21
        Me.samplePanel2.Visible = False
        '
        'sampleBtnBrowse
        '
        Me.sampleBtnBrowse.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.sampleBtnBrowse.Location = New System.Drawing.Point(415, 78)
        Me.sampleBtnBrowse.Name = "sampleBtnBrowse"
        Me.sampleBtnBrowse.Size = New System.Drawing.Size(28, 23)
        Me.sampleBtnBrowse.TabIndex = 43
        Me.sampleBtnBrowse.Text = "..."
        '
        'sampleBtnOpen
        '
        Me.sampleBtnOpen.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.sampleBtnOpen.Location = New System.Drawing.Point(449, 78)
        Me.sampleBtnOpen.Name = "sampleBtnOpen"
        Me.sampleBtnOpen.Size = New System.Drawing.Size(62, 23)
        Me.sampleBtnOpen.TabIndex = 42
        Me.sampleBtnOpen.Text = "Open..."
        '
        'sampleCheckBox
        '
        Me.sampleCheckBox.AutoSize = True
        Me.sampleCheckBox.Location = New System.Drawing.Point(104, 252)
        Me.sampleCheckBox.Name = "sampleCheckBox"
        Me.sampleCheckBox.Size = New System.Drawing.Size(15, 14)
        Me.sampleCheckBox.TabIndex = 41
        Me.sampleCheckBox.UseVisualStyleBackColor = True
        '
        'sampleNumericEditor
        '
        Me.sampleNumericEditor.Location = New System.Drawing.Point(104, 225)
        Me.sampleNumericEditor.Name = "sampleNumericEditor"
        Me.sampleNumericEditor.Size = New System.Drawing.Size(160, 21)
        Me.sampleNumericEditor.TabIndex = 40
        '
        'sampleMultilineTextinput
        '
        Me.sampleMultilineTextinput.AcceptsReturn = True
        Me.sampleMultilineTextinput.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.sampleMultilineTextinput.Location = New System.Drawing.Point(104, 107)
        Me.sampleMultilineTextinput.Multiline = True
        Me.sampleMultilineTextinput.Name = "sampleMultilineTextinput"
        Me.sampleMultilineTextinput.Scrollbars = System.Windows.Forms.ScrollBars.Vertical
        Me.sampleMultilineTextinput.Size = New System.Drawing.Size(407, 112)
        Me.sampleMultilineTextinput.TabIndex = 39
        '
        'standardLabel
        '
        Me.standardLabel.Location = New System.Drawing.Point(10, 6)
        Me.standardLabel.Name = "standardLabel"
        Me.standardLabel.Size = New System.Drawing.Size(88, 23)
        Me.standardLabel.TabIndex = 38
        Me.standardLabel.Text = "Label1"
        Me.standardLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'sampleTextInput
        '
        Me.sampleTextInput.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.sampleTextInput.Location = New System.Drawing.Point(104, 80)
        Me.sampleTextInput.Name = "sampleTextInput"
        Me.sampleTextInput.Size = New System.Drawing.Size(303, 21)
        Me.sampleTextInput.TabIndex = 37
        '
        'sampleCombo
        '
        Me.sampleCombo.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList
        Me.sampleCombo.Location = New System.Drawing.Point(104, 56)
        Me.sampleCombo.Name = "sampleCombo"
        Me.sampleCombo.Size = New System.Drawing.Size(160, 21)
        Me.sampleCombo.TabIndex = 36
        '
        'sampleDateTimeEditor
        '
        Me.sampleDateTimeEditor.Location = New System.Drawing.Point(104, 32)
        Me.sampleDateTimeEditor.MaskInput = "{LOC}mm/dd/yyyy hh:mm:ss tt"
        Me.sampleDateTimeEditor.Name = "sampleDateTimeEditor"
        Me.sampleDateTimeEditor.Size = New System.Drawing.Size(160, 21)
        Me.sampleDateTimeEditor.TabIndex = 35
        '
        'sampleMaskedEdit
        '
        Me.sampleMaskedEdit.Location = New System.Drawing.Point(104, 6)
        Me.sampleMaskedEdit.Name = "sampleMaskedEdit"
        Me.sampleMaskedEdit.Size = New System.Drawing.Size(240, 20)
        Me.sampleMaskedEdit.TabIndex = 29
        '
        'samplePanel
        '
        Me.samplePanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.samplePanel.Location = New System.Drawing.Point(0, 17)
        Me.samplePanel.Name = "samplePanel"
        Me.samplePanel.Size = New System.Drawing.Size(536, 32)
        Me.samplePanel.TabIndex = 20
        Me.samplePanel.Visible = False
        '
        'MICustomFieldsPanel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.MainPanel)
        Me.Name = "MICustomFieldsPanel"
        Me.Size = New System.Drawing.Size(536, 469)
        Me.MainPanel.ResumeLayout(False)
        Me.samplePanel2.ResumeLayout(False)
        Me.samplePanel2.PerformLayout()
        CType(Me.sampleNumericEditor, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sampleMultilineTextinput, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sampleTextInput, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sampleCombo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sampleDateTimeEditor, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MainPanel As System.Windows.Forms.Panel
    Friend WithEvents samplePanel As System.Windows.Forms.Panel
    Friend WithEvents samplePanel2 As System.Windows.Forms.Panel
    Friend WithEvents standardLabel As System.Windows.Forms.Label
    Friend WithEvents sampleTextInput As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents sampleCombo As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents sampleDateTimeEditor As Infragistics.Win.UltraWinEditors.UltraDateTimeEditor
    Friend WithEvents sampleMaskedEdit As Infragistics.Win.UltraWinMaskedEdit.UltraMaskedEdit
    Friend WithEvents sampleMultilineTextinput As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents sampleNumericEditor As Infragistics.Win.UltraWinEditors.UltraNumericEditor
    Friend WithEvents sampleCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents sampleBtnOpen As Infragistics.Win.Misc.UltraButton
    Friend WithEvents sampleBtnBrowse As Infragistics.Win.Misc.UltraButton

End Class
