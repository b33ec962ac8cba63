''' <summary>
''' Dialog that presets a labelled path picker, shows Save once the picker's path differs from
''' filePath, and on Save copies that path into filePath and closes with OK so the caller can read
''' it.
''' </summary>
Public Class FileBrowseOrOpen

    Public filePath As String
    Public Sub New(ByVal path As String, ByVal legend As String)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        FileBrowseTextBox1.LblTxt = legend
        FileBrowseTextBox1.sPath = path
        Me.btnSave.Hide()
        Me.StartPosition = FormStartPosition.CenterScreen
    End Sub


    ''' <summary>
    ''' Runs on both change and validation of the path, and nothing here hides Save again.
    ''' </summary>
    Private Sub FileBrowseTextBox1_sPathChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FileBrowseTextBox1.sPathChanged, FileBrowseTextBox1.sPathValidated
        If filePath <> FileBrowseTextBox1.sPath Then
            Me.btnSave.Show()
        End If
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        filePath = FileBrowseTextBox1.sPath
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

End Class
