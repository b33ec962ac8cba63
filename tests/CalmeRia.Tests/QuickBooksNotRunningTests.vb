' Exercises the desktop connector when no company session can be opened. A due-date lookup must
' fall back to the transaction date and leave the terms unchanged. Reading the running company
' file must fail after exactly one retry prompt, whose text matches the first logged error.
' Connector builds the shared state both tests need: a session holding only the connector's own
' licence, initialised config and an empty options row.
Imports System.Globalization
Imports System.Reflection
Imports System.Windows.Forms
Imports CalmeRia
Imports IxviLor.Globals
Imports Xunit

''' <summary>The QuickBooks Desktop connector when QuickBooks is not running (its stand-in refuses every session).</summary>
Public Class QuickBooksNotRunningTests

    Private Shared Function Connector() As MIQBInterface
        Application.CurrentCulture = New CultureInfo("en-US")
        MISession.setCurrentSession(New MISession("ACME", "USER1", "pw", "ENG", "MILANG", Nothing, "",
                                                  New ArrayList From {New LicenseInfo(gLicenseTypes.AcctQuickBooks, False, 5, Date.Today)}))
        IxviLor.ClientGlobals.MIConfigManager.InitXml()
        Dim options As New DataTable("MIOPTN")
        options.Columns.Add("optXml")
        IxviLor.ClientGlobals.MIConfigManager.Options = options.Rows.Add("")
        Dim qb = MIQBInterface.Instance
        ' The instance is shared, so the file name is reset on each call rather than left at
        ' whatever an earlier test set.
        qb.companyFileName = ""
        Return qb
    End Function

    <Fact>
    Public Sub InvoiceDueDateIsTheTransactionDateWhenLogOnFails()
        Dim qb = Connector()
        ' silent is switched on only for this test and restored in Finally, because the same
        ' instance serves the other test.
        qb.silent = True
        Try
            Dim terms As String = "N30"
            Assert.Equal(New Date(2026, 3, 5), qb.GetInvoiceDueDate("ACME Supply", New Date(2026, 3, 5), terms))
            ' The terms come back exactly as passed in when no lookup is possible.
            Assert.Equal("N30", terms)
        Finally
            qb.silent = False
            MISession.setCurrentSession(Nothing)
        End Try
    End Sub

    <Fact>
    Public Sub ReadingTheRunningCompanyFileOffersToRetryWhileQuickBooksIsNotRunning()
        ' The logon's own error list and the retry prompt are closed by the timer; the prompt is
        ' a message box (Mono keeps its text in msgbox_text), and closing it answers Cancel.
        Dim qb = Connector()
        Dim prompts As New List(Of String)
        Try
            Using closer As New System.Windows.Forms.Timer With {.Interval = 100, .Enabled = True}
                AddHandler closer.Tick, Sub()
                                            For Each box As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                                Dim text = box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                                                If text IsNot Nothing Then prompts.Add(CStr(text.GetValue(box)))
                                                If box.Modal Then box.Close()
                                            Next
                                        End Sub
                Assert.False(qb.ReadRunningCompanyFile())
            End Using
            ' A single prompt shows that closing it, which answers Cancel, ends the attempt
            ' instead of asking again.
            Assert.Equal(1, prompts.Count)
            Assert.Equal(CStr(qb.errTable.Rows(0)("ERRMSG")), prompts(0))
        Finally
            MISession.setCurrentSession(Nothing)
        End Try
    End Sub

End Class
