#Region "Imports statements"

Imports CalmeRia.CalvoVan
Imports CalmeRia.CalvoVan.Enums
Imports Mainspring.MIUIBase

#End Region

Partial Public Class MIQBOInterface
    Inherits MIAccountingInterface

#Region "Global Vars"

    ' Repeats the WithEvents field _callback in MIQBOInterface.vb, which is the one built.
#If False Then
    Private Property _callback As CalvoVanRequestCallback
#End If

#End Region

#Region "Global vars to be filled as part of the call for data"

#End Region

#Region "Create Purchase Order Bill"

    ''' <summary>
    ''' Validates, then posts one receipt as up to two documents sharing billRefId: a bill from rows
    ''' with positive quantity or amount, and a vendor credit from the rest. Every failure is
    ''' recorded in errTable rather than thrown.
    ''' </summary>
    Public Overrides Sub CreatePOBill(ByRef drPOH As DataRow, ByRef procTable As DataTable, vendorName As String, memo As String,
                                      txnDate As Date, dueDate As Date, billRefId As String, ByRef acctInvoiceOptsCtl As MIAccountingInvoiceOpts, taxAmount As Decimal)

        Try
            If CheckBookCloseDateBeforePosting(txnDate) Then
                Exit Sub
            End If

            ' Stops before anything is posted if any row's GL account has no matching QBO account.
            Dim missingAccounts = CheckMatchingGLAccounts(procTable, Me)
            If missingAccounts.missingAccountsCount > 0 Then
                InsertErrRow(errTable, 0, "", rmLocal.GetString("invoiceAcctsMissing"))
                Exit Sub
            End If

            CreateNeededClasses(procTable)

            ' Collects each distinct expense account name so the accounts can be fetched and
            ' checked in one query along with the payables account.
            Dim accountCategoriesList As New List(Of String)
            For Each dr As DataRow In procTable.Rows
                If Not accountCategoriesList.Contains(dr("acctName")) Then
                    accountCategoriesList.Add(dr("acctName"))
                End If
            Next

            ' Ensuring all the accounts used are created in QBO
            Dim apAccount As String = Nothing
            ' Under multicurrency, a foreign payables account found for the vendor takes priority;
            ' otherwise the account chosen in the invoice options is used.
            If UsingMulticurrency() Then
                Dim foreignAccount = getForeignVendorAPAccount(vendorName)
                If foreignAccount IsNot Nothing Then
                    apAccount = foreignAccount.FullyQualifiedName
                End If
            End If
            ' The options control must be an MIQBOInvoiceOpts; any other type throws, and the
            ' Catch records the error.
            If apAccount Is Nothing Then apAccount = DirectCast(acctInvoiceOptsCtl, MIQBOInvoiceOpts).apAccount.ValueData
            If Not accountCategoriesList.Contains(apAccount) Then accountCategoriesList.Add(apAccount)

            Dim qboItems = GetAccounts(accountCategoriesList)
            If qboItems Is Nothing Then
                InsertErrRow(errTable, 0, "", rmLocal.GetString("errorGettingAccounts"))
                Exit Sub
            End If
            ' Matching is by FullyQualifiedName with an ordinal, case-sensitive comparison, so a
            ' parent-qualified name must be spelled exactly as in QBO.
            For Each accountName In accountCategoriesList
                If Not qboItems.Exists(Function(p) String.CompareOrdinal(p.FullyQualifiedName, accountName) = 0) Then
                    InsertErrRow(errTable, 0, "", rmLocal.GetString("invoiceAcctsMissing"))
                    Exit Sub
                End If
            Next

            ' Distribute tax amount over line items.
            If Not IxviLor.ClientGlobals.MIConfigManager.Options("poTaxSw") AndAlso taxAmount > 0 Then
                ' The rate comes from the srcAmount total but is applied to both amount and
                ' srcAmount. Example: tax 10 over srcAmounts 60 and 40 gives rate 0.1, so the
                ' lines get srcTaxAmount 6 and 4. A zero total makes the Decimal division throw
                ' DivideByZeroException, which the Catch records.
                Dim totalAmount As Decimal = 0
                For Each dr As DataRow In procTable.Rows
                    totalAmount += dr.Item("srcAmount")
                Next
                Dim taxRate As Decimal = taxAmount / totalAmount

                For Each dr As DataRow In procTable.Rows
                    dr.Item("taxAmount") = dr.Item("amount") * taxRate
                    dr.Item("srcTaxAmount") = dr.Item("srcAmount") * taxRate
                Next
            End If

            ' Line amounts are taken in the source currency under multicurrency and in the home
            ' currency otherwise.
            Dim amtFieldName = "amount"
            Dim taxAmtFieldName = "taxAmount"
            If UsingMulticurrency() Then
                amtFieldName = "srcAmount"
                taxAmtFieldName = "srcTaxAmount"
            End If

            Dim PoBillLineAdd As New List(Of QBOLine)
            Dim PoVendorCreditLineAdd As New List(Of QBOLine)
            For Each dr As DataRow In procTable.Rows

                ' Rows rounding to zero are skipped. Math.Round uses banker's rounding, so 0.005
                ' becomes 0.00 and is dropped, while 0.006 becomes 0.01 and is kept.
                If Math.Round(dr(amtFieldName), 2) <> 0 Then
                    Dim line = String.Format("PO No. {0} Line {1} for {2} {3} {4} ({5})",
                                   drPOH.Item("pohId"), dr.Item("poLine"), Math.Abs(dr.Item("qtyPOUnits")), dr.Item("uOfM"),
                                   dr.Item("itemId"), dr.Item("descr"))
                    If Not IsDBNull(dr.Item("comment")) AndAlso dr.Item("comment").Trim.Length > 0 Then
                        line &= " " & dr.Item("comment")
                    End If
                    Dim PoBillLine As QBOLine
                    Dim posLine As New QBOLine
                    ' Amount and tax are added before rounding, and the sign is dropped. Example:
                    ' -50 plus -5 gives a line of 55, and the sign is carried by placing the line
                    ' on a vendor credit instead of a bill.
                    posLine.Amount = Math.Abs(Math.Round(dr(amtFieldName) + dr(taxAmtFieldName), 2))
                    posLine.Description = line
                    posLine.DetailType = Enums.LineDetailTypeEnum.AccountBasedExpenseLineDetail
                    posLine.AccountBasedExpenseLineDetail = New QBOAccountBasedExpenseLineDetail With {
                        .AccountRef = getAccountRef(dr("acctName"))
                    }
                    ' posLine and PoBillLine refer to the same object, so the class set below
                    ' lands on the line that is added.
                    PoBillLine = posLine
                    ' A class is attached only when the row has a job and the QBOClassesFromJobs
                    ' option is not "0".
                    If Not IsDBNull(dr.Item("jobId")) AndAlso dr.Item("jobId").Trim.Length > 0 AndAlso
                            IxviLor.ClientGlobals.MIConfigManager.GetOptionXML("QBOClassesFromJobs") <> "0" Then
                        PoBillLine.AccountBasedExpenseLineDetail.ClassRef = getClassRef(ClassNameFromJob(dr.Item("jobId"),
                                                                                                         dr.Item("jobName")))
                    End If
                    ' A positive amount sends the line to the bill, whatever its quantity. A line
                    ' with a negative amount goes to the credit.
                    If Math.Round(dr(amtFieldName), 2) > 0 Then
                        PoBillLineAdd.Add(PoBillLine)
                    ElseIf dr.Item("qtyPOUnits") < 0 OrElse Math.Round(dr(amtFieldName), 2) < 0 Then
                        PoVendorCreditLineAdd.Add(PoBillLine)
                    End If
                End If
            Next

            ' Nothing is posted when every row rounded to zero.
            If PoBillLineAdd.Any OrElse PoVendorCreditLineAdd.Any Then
                Dim vendorRef = getVendorRef(vendorName)
                Dim apAccountRef = getAccountRef(apAccount)
                Dim dueBillErrorCreate As Boolean = False
                If PoBillLineAdd.Any Then
                    ' An existing bill with this number is reported and not recreated.
                    ' dueBillErrorCreate stays False in that case, so a credit can still be
                    ' posted.
                    If Not checkBillExists(billRefId) Then
                        Dim bill As New QBOBill With {
                            .TxnDate = txnDate,
                            .DocNumber = billRefId,
                            .PrivateNote = memo,
                            .VendorRef = vendorRef,
                            .APAccountRef = apAccountRef,
                            .DueDate = dueDate,
                            .CurrencyRef = New QBOReferenceType With {
                                .Value = procTable.Rows(0)("srcCur")}
                        }

                        If UsingMulticurrency() AndAlso procTable.Rows.Count > 0 Then
                            bill.ExchangeRate = procTable.Rows(0)("rate")
                        End If
                        bill.Line = PoBillLineAdd
                        _newlyCreatedBill = Nothing
                        ' If the refresh fails, no request is sent and _newlyCreatedBill stays
                        ' Nothing, which counts as a failed bill below.
                        If RefreshService(_service, _callback) Then
                            _billCreationInProgress = True
                            ChangeConnectionStatus(rmLocal.GetString("creatingBill"), 0)
                            _service.CreateBill(bill)
                            waitForServiceResults(Function() Not _billCreationInProgress)
                        End If
                        ' A bill that was attempted but not returned blocks the vendor credit, so
                        ' a partial posting never consists of the credit alone.
                        If _newlyCreatedBill Is Nothing Then dueBillErrorCreate = True
                    Else
                        InsertErrRow(errTable, 1, "", IxviLor.ClientGlobals.MIUtils.MessageReplace(rmLocal, "POBillExists", {billRefId}))
                    End If
                End If
                If PoVendorCreditLineAdd.Any AndAlso Not dueBillErrorCreate Then
                    If Not checkVendorCreditExists(billRefId) Then
                        Dim vendorCredit As New QBOVendorCredit With {
                            .TxnDate = txnDate,
                            .DocNumber = billRefId,
                            .PrivateNote = memo,
                            .VendorRef = vendorRef,
                            .APAccountRef = apAccountRef,
                            .CurrencyRef = New QBOReferenceType With {
                                .Value = procTable.Rows(0)("srcCur")}
                        }

                        If UsingMulticurrency() AndAlso procTable.Rows.Count > 0 Then
                            vendorCredit.ExchangeRate = procTable.Rows(0)("rate")
                        End If
                        vendorCredit.Line = PoVendorCreditLineAdd
                        If RefreshService(_service, _callback) Then
                            _vendorCreditCreationInProgress = True
                            ChangeConnectionStatus(rmLocal.GetString("creatingVendorCredit"), 0)
                            _service.CreateVendorCredit(vendorCredit)
                            waitForServiceResults(Function() Not _vendorCreditCreationInProgress)
                        End If
                    Else
                        InsertErrRow(errTable, 1, "", IxviLor.ClientGlobals.MIUtils.MessageReplace(rmLocal, "POVendorCreditExists", {billRefId}))
                    End If
                End If
            End If
        Catch ex As Exception
            InsertErrRow(errTable, 0, "", rmLocal.GetString("qboErrPrefix") & ex.Message)
        Finally
            ' Runs on every exit, including the early Exit Sub paths, so the status display is
            ' always closed.
            CloseConnectionStatus()
        End Try

    End Sub

    ''' <summary>
    '''  Create Invoice Options User Interface
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function CreateInvoiceOptionsUI() As MIAccountingInvoiceOpts
        ' The returned control is what CreatePOBill later casts back to MIQBOInvoiceOpts to read
        ' apAccount.
        Return New MIQBOInvoiceOpts(Me)
    End Function

    Public Overrides Function CanInvoiceTaxes() As Boolean
        Return True
    End Function
#End Region

#Region "Create Add Cost Purchase Bill"
    ''' <summary>
    ''' Posts one additional cost as a single-line bill when srcAmount is positive, or as a vendor
    ''' credit when it is negative. The credit's number is derived from the PO id, not from
    ''' billRefId.
    ''' </summary>
    Public Overrides Sub CreatePOAddCostBill(ByRef drPOH As DataRow, ByRef pocRow As DataRow, amount As Decimal, vendorName As String, _
                                   memo As String, txnDate As Date, dueDate As Date, jobId As Object, jobName As Object, billRefId As String, _
                                   taxAmount As Decimal, srcAmount As Decimal, srcTaxAmount As Decimal, rate As Decimal)
        Try
            ' Example: pohId 1001 gives credit number "SBMPO-1001", so every negative additional
            ' cost on that PO shares the same number.
            Dim credMemoId As String = String.Format("SBMPO-{0}", drPOH("pohId"))
            ' The zero test and the duplicate checks use srcAmount as passed in, before the
            ' non-multicurrency branch replaces it with amount.
            If srcAmount = 0 Then Exit Sub

            ' Ensuring the bill is not already create and it's not a vendorCredit
            If srcAmount > 0 AndAlso checkBillExists(billRefId) Then
                InsertErrRow(errTable, 1, "", IxviLor.ClientGlobals.MIUtils.MessageReplace(rmLocal, "POBillExists", {billRefId}))
                Exit Sub
            End If
            If srcAmount < 0 AndAlso checkVendorCreditExists(credMemoId) Then
                InsertErrRow(errTable, 1, "", IxviLor.ClientGlobals.MIUtils.MessageReplace(rmLocal, "POVendorCreditExists", {credMemoId}))
                Exit Sub
            End If

            If CheckBookCloseDateBeforePosting(txnDate) Then
                Exit Sub
            End If
            ' The account code and its joined name column are both needed for the match check; the
            ' line itself is built from the name.
            Dim drglAcct As String = pocRow("glAcct")
            Dim glAcctName As String = pocRow("glAcct@MIGLACCT>name")
            Dim missingAccounts = CheckMatchingGLAccounts(drglAcct, glAcctName, Me)
            If missingAccounts.missingAccountsCount > 0 Then
                InsertErrRow(errTable, 0, "", rmLocal.GetString("invoiceAcctsMissing"))
                Exit Sub
            End If
            If Not IsDBNull(jobId) AndAlso Not String.IsNullOrWhiteSpace(jobId) Then
                createClassFromJob(jobId, jobName)
            End If

            ' Without multicurrency, the home-currency amount and tax are posted in place of the
            ' source values.
            If Not UsingMulticurrency() Then
                srcAmount = amount
                srcTaxAmount = taxAmount
            End If

            Dim line = String.Format("PO Additional Cost {0}", pocRow("addCostId"))
            Dim PoBillLine As New QBOLine With {
                .Amount = Math.Abs(Math.Round(srcAmount + srcTaxAmount, 2)),
                .Description = line,
                .DetailType = Enums.LineDetailTypeEnum.AccountBasedExpenseLineDetail,
                .AccountBasedExpenseLineDetail = New QBOAccountBasedExpenseLineDetail With {
                    .AccountRef = getAccountRef(pocRow("glAcct@MIGLACCT>name"))
                }
            }
            If Not IsDBNull(jobId) AndAlso Not String.IsNullOrWhiteSpace(jobId) AndAlso IxviLor.ClientGlobals.MIConfigManager.GetOptionXML("QBOClassesFromJobs") <> "0" Then
                PoBillLine.AccountBasedExpenseLineDetail.ClassRef = getClassRef(ClassNameFromJob(jobId, jobName))
            End If

            Dim billCreated As Boolean = False

            ' Select Account Payable to credit
            Dim vendorRef As QBOReferenceType = getVendorRef(vendorName)
            Dim apAccount As QBOAccount = Nothing
            ' The payables account comes from the QBAPAccount option here, not from an options
            ' control as in CreatePOBill.
            Dim account = IxviLor.ClientGlobals.MIConfigManager.GetOptionXML("QBAPAccount")

            If UsingMulticurrency() Then

                Dim foreignAccount = getForeignVendorAPAccount(vendorName)
                If foreignAccount IsNot Nothing Then
                    apAccount = foreignAccount
                End If
            End If

            ' getAccount logs an error row and returns Nothing when the name is not found. Reading
            ' apAccount.Name below then throws, and the Catch logs that as a second row.
            If apAccount Is Nothing Then apAccount = getAccount(account)
            Dim apAccountRef As QBOReferenceType = New QBOReferenceType With {
                .name = apAccount.Name,
                .Value = apAccount.Id
            }

            ' The sign of srcAmount selects the document type, and the line amount is always
            ' positive.
            If srcAmount > 0 Then
                ' Create Bill
                Dim bill As New QBOBill With {
                    .TxnDate = txnDate,
                    .DocNumber = billRefId,
                    .PrivateNote = memo,
                    .VendorRef = vendorRef,
                    .APAccountRef = apAccountRef,
                    .DueDate = dueDate,
                    .CurrencyRef = New QBOReferenceType With {
                        .Value = pocRow("curId")}
                }
                If UsingMulticurrency() Then bill.ExchangeRate = rate
                bill.Line = New List(Of QBOLine) From {PoBillLine}
                _newlyCreatedBill = Nothing

                If RefreshService(_service, _callback) Then
                    _billCreationInProgress = True
                    ChangeConnectionStatus(rmLocal.GetString("creatingBill"), 0)
                    _service.CreateBill(bill)
                    waitForServiceResults(Function() Not _billCreationInProgress)
                End If
                ' billCreated is only ever set in this positive branch, so for a negative
                ' srcAmount it is always False when the credit is considered.
                If _newlyCreatedBill Is Nothing Then billCreated = True
            End If

            If srcAmount < 0 AndAlso Not billCreated Then
                ' Create Vendor Credit
                Dim vendorCredit As New QBOVendorCredit With {
                    .TxnDate = txnDate,
                    .DocNumber = credMemoId,
                    .PrivateNote = memo,
                    .VendorRef = vendorRef,
                    .APAccountRef = apAccountRef,
                    .CurrencyRef = New QBOReferenceType With {
                        .Value = pocRow("curId")}
                }
                If UsingMulticurrency() Then vendorCredit.ExchangeRate = rate
                vendorCredit.Line = New List(Of QBOLine) From {PoBillLine}
                If RefreshService(_service, _callback) Then
                    _vendorCreditCreationInProgress = True
                    ChangeConnectionStatus(rmLocal.GetString("creatingVendorCredit"), 0)
                    _service.CreateVendorCredit(vendorCredit)
                    waitForServiceResults(Function() Not _vendorCreditCreationInProgress)
                End If
            End If
        Catch ex As Exception
            InsertErrRow(errTable, 0, "", rmLocal.GetString("qboErrPrefix") & ex.Message)
        Finally
            CloseConnectionStatus()
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Parse Sales Item Reference which will ensures that it exists in the connected QBO database.
    ''' </summary>
    ''' <param name="itemName">Item Name to be parsed. It will also test for QBO format.</param>
    ''' <returns>Valid item name or empty string</returns>    
    Public Overrides Function ParseSalesItemRef(itemName As String, Optional displayErrors As Boolean = True) As String
        ' Logs on if needed; returns the name unchanged only when QBO is reachable and the item is
        ' found, otherwise an empty string.
        Dim retVal As String
        If Not IsLoggedOn AndAlso Not LogOn() Then
            If displayErrors Then IxviLor.ClientGlobals.MIShowErrors.CheckForErrors(errTable, rmLocal.GetString("errorConnectingToQBO"), True, False)
            retVal = ""
        ElseIf GetSalesItem(itemName) Is Nothing Then
            If displayErrors Then MessageBox.Show(IxviLor.ClientGlobals.MIUtils.MessageReplace(rmLocal, "qboItemNotFound", {itemName}))
            retVal = ""
        Else
            retVal = itemName
        End If
        Return retVal
    End Function

    Private Function getAccount(accountName As String) As QBOAccount
        Dim result As QBOAccount = Nothing
        Dim accountsList = GetAccounts(New List(Of String) From {accountName})
        ' Matches on Name, not FullyQualifiedName. Single throws if two returned accounts share
        ' the name, and the caller's Catch would record that.
        If accountsList IsNot Nothing AndAlso accountsList.Exists(Function(a) a.Name = accountName) Then
            result = accountsList.Single(Function(a) a.Name = accountName)
        Else
            InsertErrRow(errTable, 0, "", IxviLor.ClientGlobals.MIUtils.MessageReplace(rmLocal, "errorFindingAccount", New String() {accountName}))
        End If
        Return result
    End Function

    ''' <summary>
    ''' Use a service call to grab all the accounts in the connected QBO database.
    ''' </summary>
    ''' <returns>A list of QBOAccounts</returns>
    Private Function getAllAccountRecords(connectionStatusMessage As String, andFilters As List(Of String)) As List(Of QBOAccount)
        Dim allAccounts As New List(Of QBOAccount)
        Dim pageIndex As Integer
        Dim currentProgress As Integer
        ' Returns Nothing without touching the status display when there is no connection or the
        ' service cannot be refreshed.
        If Not IsQBOConnected() OrElse Not RefreshService(_service, _callback) Then Return Nothing
        pageIndex = 1
        currentProgress = 0
        _accountCount = 0

        Do
            ' Cleared so that the wait below ends only when a new page arrives, not when an old
            ' one is still there.
            AccountList = Nothing
            ChangeConnectionStatus(connectionStatusMessage, currentProgress)
            ' The final argument is True only for the first page request.
            _service.GetAccounts(New SQLQueryParams() With {.AndFilters = andFilters,
                                                            .Page = pageIndex,
                                                            .PerPage = MaxRecordsReturnable}, _
                                                            pageIndex = 1)
            ' If the wait ends with no page, the whole result becomes Nothing and the loop stops.
            waitForServiceResults(Function() AccountList IsNot Nothing)
            If AccountList IsNot Nothing Then
                allAccounts.AddRange(AccountList)
                ' The Integer operands divide as Double and the result is capped at 100, which
                ' ends the loop. Example: with 250 accounts and 100 per page, progress goes 40,
                ' 80, then 120 capped to 100, after three pages.
                currentProgress = Math.Min(Math.Floor((pageIndex * MaxRecordsReturnable / _accountCount) * 100), 100)
                pageIndex += 1
            Else
                allAccounts = Nothing
            End If
        Loop While currentProgress <> 100 AndAlso allAccounts IsNot Nothing

        ' Only an unfiltered fetch replaces the cached full list. A failed unfiltered fetch stores
        ' Nothing.
        If Not andFilters.Any() Then _allAccountsList = allAccounts
        CloseConnectionStatus()

        Return allAccounts
    End Function


End Class
