''' <summary>
''' The new-job dialog MIProcessSalesOrders opens when a job number is entered: it shows the number,
''' takes a description and, on OK, adds the job (MIJOBH) through the source component. A job that
''' already exists, or any other refusal of the server, comes back in the error table and is shown.
''' </summary>
Public Class MINewJob
    Inherits System.Windows.Forms.Form

    Private ReadOnly _jobId As String
    Private ReadOnly lblJob As New Label With {.AutoSize = True, .Location = New Point(12, 15)}
    Private ReadOnly lblDescr As New Label With {.AutoSize = True, .Location = New Point(12, 45), .Text = "Description"}
    Private ReadOnly txtDescr As New TextBox With {.Location = New Point(100, 42), .Width = 260}
    Private WithEvents btnOK As New Button With {.Text = "OK", .Location = New Point(204, 80), .DialogResult = DialogResult.None}
    Private WithEvents btnCancel As New Button With {.Text = "Cancel", .Location = New Point(285, 80), .DialogResult = DialogResult.Cancel}

    Public Sub New(ByVal jobId As String)
        _jobId = jobId
        Me.Text = "New Job"
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.StartPosition = FormStartPosition.CenterParent
        Me.MinimizeBox = False
        Me.MaximizeBox = False
        Me.ClientSize = New Size(375, 115)
        lblJob.Text = "Job " & jobId
        Me.Controls.AddRange(New Control() {lblJob, lblDescr, txtDescr, btnOK, btnCancel})
        Me.AcceptButton = btnOK
        Me.CancelButton = btnCancel
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        Using src As New IxviLor.Client.MISourceComponent.MISourceComponent
            src.ListCollection.Add(New IxviLor.Client.MISourceComponent.MyStructureClass With {.TableName = "MIJOBH", .IsReadOnly = False, .PageSize = 1})
            src.CreateDataSet()
            If Not MIShowErrors.CheckForErrors(src.ErrorTable, Me.Text) Then
                Dim jobs As DataTable = src.DS.Tables("MIJOBH")
                Dim newJob As DataRow = jobs.NewRow()
                newJob("jobId") = _jobId
                newJob("descr") = txtDescr.Text
                jobs.Rows.Add(newJob)
                src.Update()
                If MIShowErrors.CheckForErrors(src.ErrorTable, Me.Text) Then Return
            End If
        End Using
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

End Class
