Namespace IxviLor.Client.MIEditControl
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MIEditControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                CurControl = Nothing
                DisposeMIFind()
                DisposeMS()
                DisposetxtBox()
                DisposecBox()
                DisposeChBox()
                DisposeDTPicker()
                DisposelbBox()
                DisposeControl(lbTag)
                DisposeNC()
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
            If Not mLabelFont Is Nothing Then
                mLabelFont.Dispose()
                mLabelFont = Nothing
            End If

            If Not appearance Is Nothing Then
                appearance.Dispose()
                appearance = Nothing
            End If

            If Not buttonAppearance Is Nothing Then
                buttonAppearance.Dispose()
                buttonAppearance = Nothing
            End If

            If Not Me.ImageList1 Is Nothing Then
                Me.ImageList1.Dispose()
                Me.ImageList1 = Nothing
            End If

            MyBase.Dispose(disposing)
        Catch ex As Exception
            Dim eMsg As String = ex.Message
        End Try
    End Sub

    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList

    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MIEditControl))
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "")
        Me.ImageList1.Images.SetKeyName(1, "Findx_20.gif")
        '
        'MIEditControl
        '
        Me.Name = "MIEditControl"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents DTPicker As Infragistics.Win.UltraWinEditors.UltraDateTimeEditor
    Friend WithEvents cBox As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents MS As Infragistics.Win.UltraWinMaskedEdit.UltraMaskedEdit
    Friend WithEvents txtBox As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents NC As Infragistics.Win.UltraWinEditors.UltraNumericEditor
    Friend WithEvents lbBox As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents lbTag As System.Windows.Forms.Label
    Friend WithEvents ChBox As System.Windows.Forms.CheckBox
    Friend WithEvents MIFind As System.Windows.Forms.PictureBox
End Class
End Namespace
