' Checks the accounting connectors from outside. The factory must return Nothing and show a
' licence message for each connector whose licence the session lacks. Truncate must cap strings,
' and the online callback must raise its events and keep the last result and fault. A
' purchase-order bill must become a request element that carries its vendor, dates, terms and
' lines. All tests share the process-wide current session, so the constructor clears it before
' each one, and the licence test replaces it once per connector.
Imports System.Globalization
Imports System.Reflection
Imports System.Windows.Forms
Imports CalmeRia
Imports CalmeRia.CalvoVan
Imports IxviLor.Globals
Imports Xunit

Public Class CalmeRiaTests

    ''' <summary>
    ''' xUnit builds a new instance for each test, so clearing the session here keeps one test's
    ''' session from leaking into the next.
    ''' </summary>
    Public Sub New()
        MISession.setCurrentSession(Nothing)
    End Sub

    <Fact>
    Public Sub FactoryRefusesEachConnectorWithoutItsOwnLicenceAndNamesIt()
        ' The refusal is shown in a message box, which would wait for a click: the timer reads its
        ' text (Mono's box keeps it in msgbox_text) and closes it. The texts are English (ResENG).
        Application.CurrentCulture = New CultureInfo("en-US")
        ' Pairs each connector with the licence type that unlocks it; the values are all
        ' different, so filtering by value below drops exactly one licence per connector.
        Dim licences As New Dictionary(Of gAcctModules, gLicenseTypes) From {
            {gAcctModules.QuickBooks, gLicenseTypes.AcctQuickBooks}, {gAcctModules.Intacct, gLicenseTypes.AcctIntacct},
            {gAcctModules.Sisters, gLicenseTypes.AcctMicrosoft}, {gAcctModules.Solution, gLicenseTypes.AcctAccpac},
            {gAcctModules.SolutionAc, gLicenseTypes.AcctSimply}, {gAcctModules.FORTEG5, gLicenseTypes.AcctPeachTree},
            {gAcctModules.QuickBooksOnline, gLicenseTypes.AcctQBO}}
        Dim shown As String = Nothing
        Using closer As New System.Windows.Forms.Timer With {.Interval = 100, .Enabled = True}
            AddHandler closer.Tick, Sub()
                                        For Each box As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                            ' Reads the box's private text field by reflection; if
                                            ' several boxes are open in one tick, the last one
                                            ' read is kept.
                                            shown = CStr(box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box))
                                            box.Close()
                                        Next
                                    End Sub
            For Each connector In licences
                ' The session holds every other connector's licence.
                Dim held = licences.Values.Where(Function(l) l <> connector.Value).Select(Function(l) New LicenseInfo(l, False, 5, Date.Today))
                MISession.setCurrentSession(New MISession("ACME", "USER1", "pw", "ENG", "MILANG", Nothing, "", New ArrayList(held.ToList())))
                ' Reset so that a message left from the previous connector cannot satisfy this
                ' pass's assertion.
                shown = Nothing
                Assert.Null(MIAccountingInterface.CreateAccountingInterface(connector.Key))
                ' The expected text holds the licence's numeric enum value, not its name, because
                ' CInt is applied before concatenation.
                Assert.Equal("This requires a " & CInt(connector.Value) & " license.", shown)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub TruncateKeepsAtMostTheLimit()
        ' A 14-character input cut to 10 keeps its first 10 characters, while a 5-character input
        ' under a limit of 20 comes back whole.
        Assert.Equal("IxviLorPO-", MIAccountingInterface.Truncate("IxviLorPO-1234", 10))
        Assert.Equal("PO-12", MIAccountingInterface.Truncate("PO-12", 20))
    End Sub

    <Fact>
    Public Sub QuickBooksOnlineCallbackHandsOnBatchResultsAndFaults()
        Dim callback As New CalvoVanRequestCallback()
        Dim executed As Integer = 0, faulted As Integer = 0
        AddHandler callback.BatchItemExecuted, Sub() executed += 1
        AddHandler callback.ExceptionThrown, Sub() faulted += 1

        ' Each call must raise its own event exactly once and store its argument on the matching
        ' property, as the assertions below check.
        callback.SendBatchItemExecutionResponse(New BatchItemExecutionResult With {.EntityTypeName = "JournalEntry", .Success = False, .Message = "Unbalanced"})
        callback.ThrowException(New ExceptionDetails With {.ActionAttempted = "CreateBill", .Message = "Token expired"})

        Assert.Equal(1, executed)
        Assert.Equal("Unbalanced", callback.BatchItemExecutionResult.Message)
        Assert.Equal(1, faulted)
        Assert.Equal("CreateBill", callback.ExceptionDetails.ActionAttempted)
    End Sub

    <Fact>
    Public Sub IntacctBillFromPurchaseOrderCarriesVendorDatesAndLines()
        Dim bill As New IntacctAPI.POBill(New IntacctAPI.Vendor With {.Id = "V100"}, New Date(2026, 3, 5)) With {.ID = "INV-7", .PONumber = "PO-42", .Term = "N30"}
        bill.Items.Add(New IntacctAPI.POBill.Item("5000", 12.5) With {.Memo = "Freight", .Job = "J12"})

        Dim request = New IntacctAPI.CreatePOBill(bill).GetFunction()

        Assert.Equal("V100", request.Element("vendorid").Value)
        Assert.Equal("3", request.Element("datecreated").Element("month").Value)
        Assert.Equal("N30", request.Element("termname").Value)
        ' No due date was set on the bill, so the request leaves that element out rather than
        ' sending an empty one.
        Assert.Null(request.Element("datedue"))
        Dim line = request.Element("billitems").Element("lineitem")
        Assert.Equal("5000", line.Element("glaccountno").Value)
        Assert.Equal("12.5", line.Element("amount").Value)
        Assert.Equal("J12", line.Element("projectid").Value)
    End Sub

End Class
