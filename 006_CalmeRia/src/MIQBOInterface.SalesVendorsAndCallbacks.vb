Imports CalmeRia.CalvoVan
Imports CalmeRia.CalvoVan.Enums

Partial Public Class MIQBOInterface
    Inherits MIAccountingInterface

#Region "QBOSalesTransaction Methods"
    ''' <summary>
    ''' Looks up one sales transaction by document number and returns it, or returns Nothing when
    ''' there is no exact match. Passing Nothing as errorFindingSalesTransactionMessage makes a miss
    ''' silent; any other value logs that message to errTable.
    ''' </summary>
    Private Function getSalesTransaction(transactionType As SalesTransactionTypeEnum, connectionStatusMessage As String, errorFindingSalesTransactionMessage As String, docNumber As String, Optional onlyIncludeAcceptedSalesEstimates As Boolean = True) As QBOSalesTransaction
        Dim transaction As QBOSalesTransaction = Nothing

        ' Sanitizing works on a copy, so the match below compares against the caller's original
        ' docNumber. An empty or Nothing docNumber skips sanitizing and produces the filter
        ' DocNumber = ''.
        Dim searchDocNumber As String = docNumber
        If Not String.IsNullOrEmpty(searchDocNumber) Then
            SanitizeQBOSearchString(searchDocNumber)
        End If

        Dim salesTransactionList = Me.GetAllSalesTransactions(transactionType,
                                                              connectionStatusMessage,
                                                              New List(Of String) From {String.Format("DocNumber = '{0}'", searchDocNumber)},
                                                              Nothing,
                                                              onlyIncludeAcceptedSalesEstimates)

        ' The service filter may return near matches, so only an exact DocNumber equality counts.
        ' Single requires exactly one such match in the returned list.
        If salesTransactionList IsNot Nothing AndAlso salesTransactionList.Exists(Function(t)
                                                                                     Return t.DocNumber = docNumber
                                                                                 End Function) Then
            transaction = salesTransactionList.Single(Function(t)
                                                          Return t.DocNumber = docNumber
                                                      End Function)
        ElseIf errorFindingSalesTransactionMessage IsNot Nothing Then
            MIAccountingInterface.InsertErrRow(errTable, 0, "", errorFindingSalesTransactionMessage, 0, "", "", False)
        End If

        Return transaction
    End Function

    ''' <summary>
    ''' Collects every page of sales transactions that match andFilters, in one list. Returns
    ''' Nothing if the service cannot be refreshed or if any page fails to arrive, and then the
    ''' pages already collected are discarded. The connection status bar shows progress and is
    ''' closed only after the last page.
    ''' </summary>
    Public Function GetAllSalesTransactions(transactionType As SalesTransactionTypeEnum,
                                            connectionStatusMessage As String,
                                            andFilters As List(Of String),
                                            Optional sortValues As List(Of SortInfo) = Nothing,
                                            Optional onlyIncludeAcceptedSalesEstimates As Boolean = True) As List(Of QBOSalesTransaction)
        Dim salesTransactionsList As New List(Of QBOSalesTransaction)
        If Not Me.RefreshService(_service, _callback) Then Return Nothing
        Dim currentPage = 1
        Dim currentProgress As Integer = 0
        ' The retrieval callback overwrites the count only when the service reports a positive
        ' count, so it is reset here to keep a total from an earlier call out of the progress
        ' math.
        _salesTransactionCount = 0
        Do
            ' The wait below polls for this field to become non-Nothing, so it is cleared before
            ' each page request. The retrieval callback sets it and, unlike most callbacks, clears
            ' no flag and closes no status.
            Me._salesTransactionsList = Nothing
            ChangeConnectionStatus(connectionStatusMessage, currentProgress)
            ' The third argument is True only for page 1.
            Me._service.GetSalesTransactions(transactionType,
                                             New SQLQueryParams With {.AndFilters = andFilters, .Page = currentPage, .PerPage = MaxRecordsReturnable, .SortInfoValue = sortValues},
                                             currentPage = 1,
                                             onlyIncludeAcceptedSalesEstimates)
            waitForServiceResults(Function() Me._salesTransactionsList IsNot Nothing, True)
            If Me._salesTransactionsList IsNot Nothing Then
                salesTransactionsList.AddRange(Me._salesTransactionsList)
                ' Progress is the share of the total count covered by the pages fetched so far.
                ' With a page size of 100 and a count of 250, it reads 40, then 80, then 120
                ' capped to 100, which ends the loop. If the count stays 0, the floating division
                ' gives Infinity, Min returns 100, and only one page is fetched.
                currentProgress = CInt(Math.Min(Math.Floor((currentPage * MaxRecordsReturnable / _salesTransactionCount) * 100), 100))
                currentPage += 1
            Else
                salesTransactionsList = Nothing
            End If
        Loop Until currentProgress = 100 OrElse salesTransactionsList Is Nothing
        CloseConnectionStatus()
        Return salesTransactionsList

    End Function

    ''' <summary>
    ''' Sends one sales transaction update and waits for the service to confirm it. An error row is
    ''' added when no updated transaction comes back, and this includes the case where the service
    ''' could not be refreshed.
    ''' </summary>
    Private Sub updateSalesTransaction(salesTransaction As QBOSalesTransaction,
                                       transactionType As Enums.SalesTransactionTypeEnum,
                                       connectionStatusMessage As String,
                                       errorUpdatingMessage As String)
        ' This is cleared first so that a result left from an earlier update cannot count as
        ' success.
        Me._updatedSalesTransaction = Nothing
        If Me.RefreshService(_service, _callback) Then
            Me._salesTransactionUpdateInProgress = True
            ChangeConnectionStatus(connectionStatusMessage, 0)
            Me._service.UpdateSalesTransaction(salesTransaction, transactionType)
            waitForServiceResults(Function() Not Me._salesTransactionUpdateInProgress, True)
            ' The flag is cleared again in case the wait ended without the update callback, so the
            ' flag is never left set for the next call.
            Me._salesTransactionUpdateInProgress = False
        End If
        If Me._updatedSalesTransaction Is Nothing Then
            MIAccountingInterface.InsertErrRow(errTable, 0, "", rmLocal.GetString("qboErrPrefix") + errorUpdatingMessage, 0, "", "", False)
        End If
    End Sub
#End Region

#Region "QBOTaxCode Methods"
    ''' <summary>
    ''' Refills the combo with one item per tax code, using Id as the value and Name as the display
    ''' text. If errTable holds errors after loading, the combo is left empty. When includeNone is
    ''' True, a blank item with value "" comes first.
    ''' </summary>
    Public Sub FillTaxCodesCombo(ByRef combo As Infragistics.Win.UltraWinEditors.UltraComboEditor, Optional includeNone As Boolean = False)
        combo.Items.Clear()
        getTaxCodes()
        If IxviLor.ClientGlobals.MIShowErrors.CheckForErrors(errTable, "", True) Then
            Exit Sub
        End If
        If includeNone Then
            combo.Items.Add(New Infragistics.Win.ValueListItem("", ""))
        End If
        If Me._taxCodesList IsNot Nothing Then
            For Each taxCode As QBOTaxCode In Me._taxCodesList
                combo.Items.Add(New Infragistics.Win.ValueListItem(taxCode.Id, taxCode.Name))
            Next
        End If
    End Sub

    ''' <summary>
    ''' Loads tax codes into _taxCodesList. The list is cached in ContextManager.TempSettings under
    ''' "QBOTaxCodes", so the service is queried at most once while that entry stays there.
    ''' </summary>
    Private Sub getTaxCodes()
        If IxviLor.ClientGlobals.ContextManager.TempSettings Is Nothing Then
            IxviLor.ClientGlobals.ContextManager.TempSettings = New Hashtable()
        Else
            ' A cached entry wins even when it is an empty list, so a failed earlier fetch is not
            ' retried.
            If IxviLor.ClientGlobals.ContextManager.TempSettings.ContainsKey("QBOTaxCodes") Then
                Me._taxCodesList = IxviLor.ClientGlobals.ContextManager.TempSettings.Item("QBOTaxCodes")
                Exit Sub
            End If
        End If

        ' The service is queried only when nothing is loaded yet, no retrieval is already in
        ' progress, and a connection is available. The TaxCodesRetrieved callback fills the list
        ' and clears the flag that the wait polls.
        If Me._taxCodesList Is Nothing AndAlso Not Me._taxCodesRetrievalInProgress AndAlso IsQBOConnected(True, False) Then
            If Me.RefreshService(_service, _callback) Then
                Me._taxCodesRetrievalInProgress = True
                ChangeConnectionStatus(rmLocal.GetString("gettingTaxCodeData"), 0)
                Me._service.GetTaxCodes(New SQLQueryParams)
                waitForServiceResults(Function() Not Me._taxCodesRetrievalInProgress, True)
                Me._taxCodesRetrievalInProgress = False
            End If
        End If
        ' After a failed or skipped fetch the list becomes empty rather than Nothing. That empty
        ' list is what gets cached, so callers can always enumerate it.
        If Me._taxCodesList Is Nothing Then
            Me._taxCodesList = New List(Of QBOTaxCode)
        End If
        IxviLor.ClientGlobals.ContextManager.TempSettings.Add("QBOTaxCodes", Me._taxCodesList)
    End Sub
#End Region

#Region "QBOVendor Methods"
    ''' <summary>
    ''' Returns the vendor whose DisplayName equals the trimmed name. The cached list is checked
    ''' first. On a miss, the service is queried for that one name and the cache is replaced with
    ''' the result, so the cache holds only the latest query's vendors plus any vendors created
    ''' since.
    ''' </summary>
    Public Function GetVendor(displayName As String) As QBOVendor
        Dim vendor As QBOVendor = Nothing
        displayName = displayName.Trim
        If Me._vendorsList IsNot Nothing Then
            ' The cache lookup uses the trimmed but unsanitized name. SingleOrDefault requires
            ' that no two cached vendors share the name.
            vendor = Me._vendorsList.SingleOrDefault(Function(t) t.DisplayName = displayName)
            If vendor IsNot Nothing Then Return vendor
        End If
        If Not Me._vendorsRetrievalInProgress AndAlso IsQBOConnected(True, False) Then
            Me._vendorsList = Nothing
            If Me.RefreshService(_service, _callback) Then
                Me._vendorsRetrievalInProgress = True
                ChangeConnectionStatus(rmLocal.GetString("gettingVendorData"), 0)
                ' Sanitizing happens only after the cache lookup, so it affects the service filter
                ' alone.
                SanitizeQBOSearchString(displayName)
                Me._service.GetVendors(New SQLQueryParams With {.AndFilters = New List(Of String) From {String.Format("DisplayName = '{0}'", displayName)}}, False)
                waitForServiceResults(Function() Not Me._vendorsRetrievalInProgress, True)
                Me._vendorsRetrievalInProgress = False
            End If
        End If
        If Me._vendorsList IsNot Nothing AndAlso Me._vendorsList.Any Then
            ' The service result is not compared to the name again. The first vendor returned is
            ' taken as the match.
            vendor = Me._vendorsList(0)
        End If
        Return vendor
    End Function

    ''' <summary>
    ''' Creates the vendor through the service and returns True when the VendorCreated callback
    ''' delivered a new vendor. That callback also appends the vendor to _vendorsList, so a
    ''' following GetVendor finds it without a query. Failure adds an error row that names the
    ''' vendor's DisplayName.
    ''' </summary>
    Private Function createQBOVendor(vendor As QBOVendor) As Boolean
        Me._newlyCreatedVendor = Nothing
        If Me.RefreshService(_service, _callback) Then
            Me._vendorCreationInProgress = True
            ChangeConnectionStatus(rmLocal.GetString("creatingVendor"), 0)
            Me._service.CreateVendor(vendor)
            waitForServiceResults(Function() Not Me._vendorCreationInProgress, True)
            Me._vendorCreationInProgress = False
        End If
        If Me._newlyCreatedVendor Is Nothing Then
            MIAccountingInterface.InsertErrRow(errTable, 0, "", rmLocal.GetString("qboErrPrefix") + IxviLor.ClientGlobals.MIUtils.MessageReplace(rmLocal, "unableToCreateVendor", {vendor.DisplayName}), 0, "", "", False)
        End If
        Return Me._newlyCreatedVendor IsNot Nothing
    End Function

    ''' <summary>
    ''' Returns the accounts payable account that matches a vendor's foreign currency, creating one
    ''' if needed and allowed. Returns Nothing when the vendor is unknown, has no currency, or uses
    ''' the home currency. It also returns Nothing when any step throws, and then the exception
    ''' message is logged to errTable.
    ''' </summary>
    Private Function getForeignVendorAPAccount(vendorName As String, Optional createForeignCurrencyAPAccountIfMissing As Boolean = True) As QBOAccount
        Try
            Dim vendor As QBOVendor = Me.GetVendor(vendorName)
            Dim homeCurrencyRef As QBOReferenceType = getHomeCurrencyRef()
            ' The null-conditional chain makes a missing vendor or a missing currency reference
            ' fall into the early return instead of throwing.
            If vendor?.CurrencyRef?.Value Is Nothing OrElse homeCurrencyRef Is Nothing OrElse vendor.CurrencyRef.Value = homeCurrencyRef.Value Then
                'no vendor-specific currency or no special currency needed
                Return Nothing
            End If
            Dim apAccountsFound = Me.GetAccounts(Nothing, "Accounts Payable", False)
            ' The first accounts payable account whose currency equals the vendor's currency is
            ' reused.
            If apAccountsFound IsNot Nothing AndAlso apAccountsFound.Exists(Function(currentAccount)
                                                                                Return currentAccount.CurrencyRef.Value = vendor.CurrencyRef.Value
                                                                            End Function) Then
                Return apAccountsFound.First(Function(currentAccount)
                                                 Return currentAccount.CurrencyRef.Value = vendor.CurrencyRef.Value
                                             End Function)
            ElseIf createForeignCurrencyAPAccountIfMissing Then
                'auto create an AP account pegged to the foreign currency
                Dim newAccount As New QBOAccount With {.Name = String.Format("Accounts Payable (A/P) - {0}", vendor.CurrencyRef.Value),
                                                       .AccountType = Enums.AccountTypeEnum.AccountsPayable,
                                                       .AcctNum = "",
                                                       .AccountSubType = Enums.AccountSubTypeEnum.AccountsPayable,
                                                       .CurrencyRef = vendor.CurrencyRef}
                newAccount.FullyQualifiedName = newAccount.Name
                Return Me.createQBOAccount(newAccount)
            End If
        Catch ex As Exception
            MIAccountingInterface.InsertErrRow(errTable, 0, "", rmLocal.GetString("qboErrPrefix") + ex.Message, 0, "", "", False)
        Finally
            ' Finally runs on every path, including the early Return, so the status bar left open
            ' by the vendor, account or creation calls is always closed.
            Me.CloseConnectionStatus()
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Builds the reference that points to a vendor, with the display name as name and the service
    ''' Id as Value. Returns Nothing when GetVendor finds no vendor.
    ''' </summary>
    Private Function getVendorRef(vendorName As String) As QBOReferenceType
        Dim vendor As QBOVendor = Me.GetVendor(vendorName)
        If vendor Is Nothing Then
            Return Nothing
        End If
        Return New QBOReferenceType With {.name = vendor.DisplayName, .Value = vendor.Id}
    End Function
#End Region

#Region "QBOVendorCredit Methods"
    ''' <summary>
    ''' This may trigger a service query through getVendorCredit when the document number is not
    ''' cached.
    ''' </summary>
    Private Function checkVendorCreditExists(docNumber As String) As Boolean
        Return Not Me.getVendorCredit(docNumber) Is Nothing
    End Function

    ''' <summary>
    ''' Returns a vendor credit by document number, checking the cache before querying the service
    ''' for that number. Unlike the vendor lookup, FirstOrDefault tolerates duplicate document
    ''' numbers in the cache.
    ''' </summary>
    Private Function getVendorCredit(docNumber As String) As QBOVendorCredit
        Dim vendorCredit As QBOVendorCredit = Nothing
        If Me._vendorCreditsList IsNot Nothing Then
            vendorCredit = Me._vendorCreditsList.FirstOrDefault(Function(t) t.DocNumber = docNumber)
            If vendorCredit IsNot Nothing Then Return vendorCredit
        End If
        If Not Me._vendorCreditsRetrievalInProgress AndAlso IsQBOConnected(True, False) Then
            Me._vendorCreditsList = Nothing
            If Me.RefreshService(_service, _callback) Then
                Me._vendorCreditsRetrievalInProgress = True
                ChangeConnectionStatus(rmLocal.GetString("gettingVendorCreditData"), 0)
                ' A copy is sanitized for the filter. An empty number skips sanitizing and
                ' searches DocNumber = ''.
                Dim searchDocNumber As String = docNumber
                If Not String.IsNullOrEmpty(searchDocNumber) Then
                    SanitizeQBOSearchString(searchDocNumber)
                End If
                Me._service.GetVendorCredits(New SQLQueryParams With {.AndFilters = New List(Of String) From {String.Format("DocNumber = '{0}'", searchDocNumber)}}, False)
                waitForServiceResults(Function() Not Me._vendorCreditsRetrievalInProgress, True)
                Me._vendorCreditsRetrievalInProgress = False
            End If
        End If
        If Me._vendorCreditsList IsNot Nothing AndAlso Me._vendorCreditsList.Any Then
            ' The query result replaces the cache and its first entry is returned without
            ' rechecking DocNumber.
            vendorCredit = Me._vendorCreditsList(0)
        End If
        Return vendorCredit
    End Function
#End Region

#Region "QBOCustomer Methods"
    ''' <summary>
    ''' Returns the customer whose Name matches exactly. Any cache miss refetches the full customer
    ''' list with no filter, so every lookup of a name that does not exist repeats the full
    ''' download. Single requires exactly one customer with that name.
    ''' </summary>
    Private Function getCustomer(customerName As String) As QBOCustomer
        Dim customer As QBOCustomer = Nothing
        If Me.CustomersList IsNot Nothing Then
            customer = Me.CustomersList.SingleOrDefault(Function(t) t.DisplayName = customerName)
            If customer IsNot Nothing Then Return customer
        End If
        If Not Me._customersRetrievalInProgress AndAlso IsQBOConnected(True, False) Then
            Me.CustomersList = Nothing
            If Me.RefreshService(_service, _callback) Then
                Me._customersRetrievalInProgress = True
                ChangeConnectionStatus(rmLocal.GetString("gettingCustomerData"), 0)
                Me._service.GetCustomers(New SQLQueryParams, False)
                waitForServiceResults(Function() Not Me._customersRetrievalInProgress, True)
                Me._customersRetrievalInProgress = False
            End If
        End If
        If Me.CustomersList IsNot Nothing AndAlso Me.CustomersList.Exists(Function(t)
                                                                              Return t.DisplayName = customerName
                                                                          End Function) Then
            customer = Me.CustomersList.Single(Function(t)
                                                   Return t.DisplayName = customerName
                                               End Function)
        End If
        Return customer
    End Function
#End Region

#Region "QBOTerm Methods"
    ''' <summary>
    ''' Returns a payment term by Id. A cache miss queries the service for that Id only, replaces
    ''' the cache with the result and returns its first entry.
    ''' </summary>
    Private Function getTerm(id As String) As QBOTerm
        Dim term As QBOTerm = Nothing
        If Me._termsList IsNot Nothing Then
            term = Me._termsList.SingleOrDefault(Function(t) t.Id = id)
            If term IsNot Nothing Then Return term
        End If
        If Not Me._termsRetrievalInProgress AndAlso IsQBOConnected(True, False) Then
            Me._termsList = Nothing
            If Me.RefreshService(_service, _callback) Then
                Me._termsRetrievalInProgress = True
                ChangeConnectionStatus(rmLocal.GetString("gettingTermsData"), 0)
                Dim searchId As String = id
                If Not String.IsNullOrEmpty(searchId) Then
                    SanitizeQBOSearchString(searchId)
                End If
                Me._service.GetTerms(New SQLQueryParams With {.AndFilters = New List(Of String) From {String.Format("ID = '{0}'", searchId)}})
                waitForServiceResults(Function() Not Me._termsRetrievalInProgress, True)
                Me._termsRetrievalInProgress = False
            End If
        End If
        If Me._termsList IsNot Nothing AndAlso Me._termsList.Any Then
            term = Me._termsList(0)
        End If
        Return term
    End Function
#End Region

#Region "Callback Methods"
    ''' <summary>
    ''' Paging callback: it stores one page and keeps the last positive total. It clears no flag and
    ''' closes no status, because the paging caller polls the list itself.
    ''' </summary>
    Private Sub _callback_AccountsRetrieved()
        Me.AccountList = Me._callback.Accounts
        If Me._callback.AccountCount > 0 Then
            Me._accountCount = Me._callback.AccountCount
        End If
    End Sub

    ''' <summary>
    ''' Each creation confirmation bumps the counter. The in-progress flag is cleared, the status
    ''' closed and the counters reset only when all expected accounts have arrived. With 3 to
    ''' create, the first two confirmations leave the caller waiting.
    ''' </summary>
    Private Sub _callback_AccountCreated()
        Me._totalAccountsCreated += 1
        Me.AccountList.Add(Me._callback.NewlyCreatedAccount)
        If Me._totalAccountsCreated >= Me._totalAccountsToBeCreated Then
            Me._accountCreationInProgress = False
            CloseConnectionStatus()
            Me._totalAccountsCreated = 0
            Me._totalAccountsToBeCreated = 0
        End If
    End Sub

    Private Sub _callback_BillsRetrieved()
        Me._billsList = Me._callback.Bills
        Me._billsRetrievalInProgress = False
        CloseConnectionStatus()
    End Sub

    Private Sub _callback_BillCreated()
        Me._newlyCreatedBill = Me._callback.NewlyCreatedBill
        Me._billCreationInProgress = False
        CloseConnectionStatus()
    End Sub

    Private Sub _callback_BillPaymentCreated()
        Me._newlyCreatedBillPayment = Me._callback.NewlyCreatedBillPayment
        Me._billPaymentCreationInProgress = False
        CloseConnectionStatus()
    End Sub

    Private Sub _callback_ClassesRetrieved()
        Me._classesList = Me._callback.Classes
        Me._classesRetrievalInProgress = False
        CloseConnectionStatus()
    End Sub

    ''' <summary>
    ''' The new class is appended to the cached list so later lookups see it without a refetch.
    ''' </summary>
    Private Sub _callback_ClassCreated()
        Me._newlyCreatedClass = Me._callback.NewlyCreatedClass
        Me._classesList.Add(Me._newlyCreatedClass)
        Me._classCreationInProgress = False
        CloseConnectionStatus()
    End Sub

    Private Sub _callback_DepartmentsRetrieved()
        Me.LocationsList = Me._callback.Departments
        Me._locationsRetrievalInProgress = False
        CloseConnectionStatus()
    End Sub

    ''' <summary>
    ''' The new department is appended to LocationsList. This callback clears no in-progress flag.
    ''' </summary>
    Private Sub _callback_DepartmentCreated()
        Me._newlyCreatedDepartment = Me._callback.NewlyCreatedDepartment
        Me.LocationsList.Add(Me._newlyCreatedDepartment)
        CloseConnectionStatus()
    End Sub

    ''' <summary>
    ''' Paging callback like the account one: the total is kept only when positive, and the caller's
    ''' loop decides when to close the status.
    ''' </summary>
    Private Sub _callback_ItemsRetrieved()
        Me._itemsList = Me._callback.Items
        If Me._callback.ItemCount > 0 Then
            Me._itemCount = Me._callback.ItemCount
        End If
    End Sub

    Private Sub _callback_ItemUpdated()
        Me._itemUpdateInProgress = False
        CloseConnectionStatus()
    End Sub

    Private Sub _callback_ItemCreated()
        Me._newlyCreatedItem = Me._callback.NewlyCreatedItem
        Me._itemCreationInProgress = False
        CloseConnectionStatus()
    End Sub

    ''' <summary>
    ''' Feeds GetAllSalesTransactions. A non-Nothing list is what ends its wait for each page.
    ''' </summary>
    Private Sub _callback_SalesTransactionsRetrieved()
        Me._salesTransactionsList = Me._callback.SalesTransactions
        If Me._callback.SalesTransactionCount > 0 Then
            Me._salesTransactionCount = Me._callback.SalesTransactionCount
        End If
    End Sub

    ''' <summary>
    ''' Setting the result before clearing the flag means updateSalesTransaction sees the result
    ''' once its wait ends.
    ''' </summary>
    Private Sub _callback_SalesTransactionUpdated()
        Me._updatedSalesTransaction = Me._callback.UpdatedSalesTransaction
        Me._salesTransactionUpdateInProgress = False
        CloseConnectionStatus()
    End Sub

    Private Sub _callback_SalesTransactionCreated()
        Me._newlyCreatedSalesTransaction = Me._callback.NewlyCreatedSalesTransaction
        Me._salesTransactionCreationInProgress = False
        CloseConnectionStatus()
    End Sub

    ''' <summary>
    ''' Besides setting the result that createQBOVendor checks, this appends the vendor to the
    ''' vendor cache.
    ''' </summary>
    Private Sub _callback_VendorCreated()
        Me._newlyCreatedVendor = Me._callback.NewlyCreatedVendor
        Me._vendorsList.Add(Me._newlyCreatedVendor)
        Me._vendorCreationInProgress = False
        CloseConnectionStatus()
    End Sub

    Private Sub _callback_VendorsRetrieved()
        Me._vendorsList = Me._callback.Vendors
        Me._vendorsRetrievalInProgress = False
        CloseConnectionStatus()
    End Sub

    Private Sub _callback_VendorCreditCreated()
        Me._newlyCreatedVendorCredit = Me._callback.NewlyCreatedVendorCredit
        Me._vendorCreditCreationInProgress = False
        CloseConnectionStatus()
    End Sub

    Private Sub _callback_VendorCreditsRetrieved()
        Me._vendorCreditsList = Me._callback.VendorCredits
        Me._vendorCreditsRetrievalInProgress = False
        CloseConnectionStatus()
    End Sub

    ''' <summary>
    ''' Only journal entry results are handled, and a failed entry logs its service message as an
    ''' error row. Every journal entry result, failed or not, counts toward progress. With 4 entries
    ''' to post, the third result shows 75, and the fourth closes the status and resets both
    ''' counters.
    ''' </summary>
    Private Sub _callback_BatchItemExecuted()
        Select Case Me._callback.BatchItemExecutionResult.EntityTypeName
            Case "JournalEntry"
                If Not Me._callback.BatchItemExecutionResult.Success Then
                    Dim errorMessage = IxviLor.ClientGlobals.MIUtils.MessageReplace(rmLocal, "glErrorWhilePostingEntry", {Me._callback.BatchItemExecutionResult.Message})
                    MIAccountingInterface.InsertErrRow(errTable, 0, "", errorMessage, 0, "", "", False)
                End If
                Me._totalJournalEntriesPosted += 1
                Dim progress As Integer = CInt((Me._totalJournalEntriesPosted / Me._totalJournalEntriesToBePosted) * 100)
                ChangeConnectionStatus(rmLocal.GetString("glPosting"), progress)
                If Me._totalJournalEntriesPosted >= Me._totalJournalEntriesToBePosted Then
                    CloseConnectionStatus()
                    Me._totalJournalEntriesPosted = 0
                    Me._totalJournalEntriesToBePosted = 0
                End If
        End Select
    End Sub

    ''' <summary>
    ''' The refreshed token is saved whatever tokenRefreshed says, and False is always passed to
    ''' SaveTokenAndCheckAccess.
    ''' </summary>
    Private Sub _callback_TokenChanged(token As QBOAccessToken, tokenRefreshed As Boolean)
        Me.SaveTokenAndCheckAccess(token, False)
    End Sub

    ''' <summary>
    ''' Service errors are reported through HandleServiceException instead of a result field. A
    ''' waiting method therefore still relies on its own wait to finish.
    ''' </summary>
    Private Sub _callback_ExceptionThrown()
        Me.HandleServiceException(Me._callback.ExceptionDetails)
    End Sub

    Private Sub _callback_PreferencesRetrieved()
        Me._preferences = Me._callback.Preferences
        Me._preferencesRetrievalInProgress = False
        CloseConnectionStatus()
    End Sub

    Private Sub _callback_CustomersRetrieved()
        Me.CustomersList = Me._callback.Customers
        Me._customersRetrievalInProgress = False
        CloseConnectionStatus()
    End Sub

    Private Sub _callback_TermsRetrieved()
        Me._termsList = Me._callback.Terms
        Me._termsRetrievalInProgress = False
        CloseConnectionStatus()
    End Sub

    Private Sub _callback_CurrenciesRetrieved()
        Me._currenciesList = Me._callback.Currencies
        Me._currenciesRetrievalInProgress = False
        CloseConnectionStatus()
    End Sub

    ''' <summary>
    ''' Fills the list that getTaxCodes caches in TempSettings and clears the flag its wait polls.
    ''' </summary>
    Private Sub _callback_TaxCodesRetrieved()
        Me._taxCodesList = Me._callback.TaxCodes
        Me._taxCodesRetrievalInProgress = False
        CloseConnectionStatus()
    End Sub
#End Region

End Class
