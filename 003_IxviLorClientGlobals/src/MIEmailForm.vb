Imports System.Windows.Forms

''' <summary>
''' Fields carry the dialog's values back to the caller, who reads them after ShowDialog returns OK;
''' on Cancel they keep the values given to the constructor.
''' </summary>
Public Class MIEmailForm

    Public emailTo As String
    Public emailCC As String
    Public emailBCC As String
    Public emailSubject As String
    Public emailBody As String
    ''' <summary>
    ''' Filled only on Send, from CStr of the check box, so it holds "True" or "False".
    ''' </summary>
    Public emailReadReceipt As String
    ''' <summary>
    ''' The caller's own list, which Send clears and refills in place; a new list if none was given.
    ''' </summary>
    Public attachments As ArrayList

    Sub New()
        InitializeComponent()
    End Sub

    Public Sub New(ByVal mailTo As String, ByVal mailCC As String, ByVal mailBCC As String, ByVal mailSubject As String, ByVal mailMessage As String, ByVal mailAttachments As ArrayList, ByVal readReceipt As Boolean)

        InitializeComponent()
        Me.emailTo = mailTo
        Me.txtTo.Text = mailTo

        Me.emailCC = mailCC
        Me.txtCC.Text = mailCC

        Me.emailBCC = mailBCC
        Me.txtBCC.Text = mailBCC

        Me.emailSubject = mailSubject
        Me.txtSubject.Text = mailSubject

        ' emailBody keeps the text as passed, while the text box shows each "<br>" or "<BR>" as a
        ' line break, so "a<br>b" appears as two lines; other casings such as "<Br>" stay as
        ' typed.
        Me.emailBody = mailMessage
        mailMessage = mailMessage.Replace("<br>", Chr(13) & Chr(10))
        mailMessage = mailMessage.Replace("<BR>", Chr(13) & Chr(10))
        Me.txtBody.Text = mailMessage

        Me.attachments = mailAttachments
        Me.chkReadReceipt.Checked = readReceipt
        ' A Nothing or empty list leaves the list box empty.
        If mailAttachments IsNot Nothing AndAlso mailAttachments.Count > 0 Then
            For Each attachment As String In mailAttachments
                attachmentsList.Items.Add(attachment)
            Next
        End If

        Me.StartPosition = FormStartPosition.CenterScreen
    End Sub

    Private Sub btnAddAttach_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddAttach.Click
        ' Every file picked in the multi-select dialog is added, with no check for duplicates.
        If OpenFileDialog1.ShowDialog() <> Windows.Forms.DialogResult.Cancel Then
            For Each file As String In OpenFileDialog1.FileNames
                attachmentsList.Items.Add(file)
            Next
        End If
    End Sub

    Private Sub btnRemoveAttach_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoveAttach.Click
        ' SelectedIndex is -1 when nothing is selected, so the click then does nothing.
        If attachmentsList.SelectedIndex >= 0 Then
            attachmentsList.Items.RemoveAt(attachmentsList.SelectedIndex)
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        MyBase.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub BtnSend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSend.Click
        Me.emailTo = Me.txtTo.Text
        Me.emailCC = Me.txtCC.Text
        Me.emailBCC = Me.txtBCC.Text
        Me.emailSubject = Me.txtSubject.Text
        Me.emailBody = ""
        ' Joins the lines with "<br>" between them, undoing the constructor's conversion: lines
        ' "a" and "b" give "a<br>b", with no trailing "<br>".
        Dim first As Boolean = True
        For Each aLine As String In Me.txtBody.Lines
            If first Then
                first = False
            Else
                Me.emailBody += "<br>"
            End If
            Me.emailBody += aLine
        Next
        Me.emailReadReceipt = CStr(Me.chkReadReceipt.Checked)
        If Me.attachments Is Nothing Then
            Me.attachments = New ArrayList()
        End If
        Me.attachments.Clear()
        For Each attachment As String In Me.attachmentsList.Items
            Me.attachments.Add(attachment)
        Next
        ' Setting DialogResult before Close makes ShowDialog return OK to the caller.
        MyBase.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub
End Class
