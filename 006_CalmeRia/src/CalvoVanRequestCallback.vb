Option Strict On
Option Explicit On

Imports CalmeRia.CalvoVan
Imports IxviLor
Imports IxviLor.ClientGlobals

''' <summary>
''' Implements the service's callback contract. The service calls the Alert and Send methods; each
''' one stores its payload in a matching public property and then raises an event that has no
''' arguments. Handlers must therefore read the property when the event arrives, and each later
''' callback of the same kind replaces the stored value. Token persistence is handled here as well:
''' SetQBOTokenInfo writes the token and GetAccessToken reads it back, from encrypted configuration
''' options or, in debug builds, from an XML file.
''' </summary>
Public Class CalvoVanRequestCallback
    Implements CalvoVan.IServiceCallback

#Region " Client Event Definitions "
    ''' <summary>
    ''' None of these events carries data. Each is raised only after its matching property has been
    ''' assigned, so a handler can read that property from inside the event.
    ''' </summary>
    Public Event AccountCreated()
    Public Event AccountUpdated()
    Public Event AccountsRetrieved()
    Public Event BatchExecuted()
    Public Event BatchItemExecuted()
    Public Event BillCreated()
    Public Event BillDeleted()
    Public Event BillPaymentCreated()
    Public Event BillPaymentDeleted()
    Public Event BillsRetrieved()
    Public Event ClassCreated()
    Public Event ClassUpdated()
    Public Event ClassesRetrieved()
    Public Event CompanyInfoRetrieved()
    Public Event CurrenciesRetrieved()
    Public Event CustomersRetrieved()
    Public Event DepartmentCreated()
    Public Event DepartmentUpdated()
    Public Event DepartmentsRetrieved()
    ''' <summary>
    ''' Raised by ThrowException after ExceptionDetails is set. The service reports its faults
    ''' through this event, not by throwing into the client.
    ''' </summary>
    Public Event ExceptionThrown()
    Public Event ItemCreated()
    Public Event VendorCreditCreated()
    Public Event VendorCreditDeleted()
    Public Event VendorCreditsRetrieved()
    Public Event ItemsRetrieved()
    Public Event ItemUpdated()
    Public Event VendorsRetrieved()
    Public Event VendorCreated()
    Public Event VendorUpdated()
    Public Event JournalEntriesRetrieved()
    Public Event JournalEntryCreated()
    Public Event JournalEntryDeleted()
    Public Event PreferencesRetrieved()
    Public Event SalesTransactionCreated()
    Public Event SalesTransactionsRetrieved()
    Public Event SalesTransactionUpdated()
    Public Event SalesTransactionDeleted()
    Public Event TaxCodesRetrieved()
    Public Event TermsRetrieved()

    ''' <summary>
    ''' Raised when the access token information changes
    ''' </summary>
    ''' <param name="token">The new token information</param>
    Public Event TokenChanged(ByVal token As QBOAccessToken, ByVal tokenRefreshed As Boolean)

#End Region

#Region " Properties "

    ''' <summary>
    ''' Shared by SendResult and SendHelloWorldResult and raises no event, so whichever of the two
    ''' ran last decides its value.
    ''' </summary>
    Public Property Result() As String

    ''' <summary>
    ''' Each Count property holds the totalCount argument exactly as the service sent it. It is kept
    ''' apart from the list, so it may differ from the length of the matching list.
    ''' </summary>
    Public Property AccountCount() As Integer
    Public Property Accounts() As List(Of QBOAccount)

    ''' <summary>
    ''' Filled by SendBatchExecutionResults with the whole batch. The single-item property below is
    ''' filled separately by SendBatchItemExecutionResponse, and neither callback touches the other.
    ''' </summary>
    Public Property BatchExecutionResults() As List(Of BatchItemExecutionResult)
    Public Property BatchItemExecutionResult() As BatchItemExecutionResult

    Public Property BillCount() As Integer
    Public Property Bills() As List(Of QBOBill)

    Public Property ClassCount() As Integer
    Public Property Classes() As List(Of QBOClass)

    Public Property CompanyInfo() As QBOCompanyInfo

    Public Property Currencies() As List(Of QBOCompanyCurrency)

    Public Property CustomerCount() As Integer
    Public Property Customers() As List(Of QBOCustomer)

    ''' <summary>
    ''' The Deleted, NewlyCreated and Updated properties hold only the most recent object of each
    ''' kind. They start as Nothing until their callback first runs.
    ''' </summary>
    Public Property DeletedBill() As QBOBill
    Public Property DeletedBillPayment() As QBOBillPayment
    Public Property DeletedJournalEntry() As QBOJournalEntry
    Public Property DeletedSalesTransaction() As QBOSalesTransaction
    Public Property DeletedVendorCredit() As QBOVendorCredit

    Public Property DepartmentCount() As Integer
    Public Property Departments() As List(Of QBODepartment)

    ''' <summary>
    ''' Set by ThrowException just before ExceptionThrown is raised.
    ''' </summary>
    Public Property ExceptionDetails() As ExceptionDetails

    Public Property ItemCount() As Integer
    Public Property Items() As List(Of QBOItem)

    Public Property JournalEntryCount() As Integer
    Public Property JournalEntries() As List(Of QBOJournalEntry)

    Public Property NewlyCreatedAccount() As QBOAccount
    Public Property NewlyCreatedBill() As QBOBill
    Public Property NewlyCreatedBillPayment() As QBOBillPayment
    Public Property NewlyCreatedClass() As QBOClass
    Public Property NewlyCreatedDepartment() As QBODepartment
    Public Property NewlyCreatedItem() As QBOItem
    Public Property NewlyCreatedJournalEntry() As QBOJournalEntry
    Public Property NewlyCreatedSalesTransaction() As QBOSalesTransaction
    Public Property NewlyCreatedVendor() As QBOVendor
    Public Property NewlyCreatedVendorCredit() As QBOVendorCredit

    Public Property Preferences() As QBOPreferences

    Public Property SalesTransactionCount() As Integer
    Public Property SalesTransactions() As List(Of QBOSalesTransaction)
    Public Property TaxCodes() As List(Of QBOTaxCode)
    Public Property Terms() As List(Of QBOTerm)

    Public Property UpdatedAccount() As QBOAccount
    Public Property UpdatedClass() As QBOClass
    Public Property UpdatedDepartment() As QBODepartment
    Public Property UpdatedItem() As QBOItem
    Public Property UpdatedSalesTransaction() As QBOSalesTransaction
    Public Property UpdatedVendor() As QBOVendor

    Public Property VendorCount() As Integer
    Public Property VendorCreditCount() As Integer
    Public Property VendorCredits() As List(Of QBOVendorCredit)
    Public Property Vendors() As List(Of QBOVendor)

#End Region

#Region " Private Properties "

    ''' <summary>
    ''' Reads the connected flag that SetQBOTokenInfo writes. GetAccessToken uses it to decide
    ''' whether to rebuild a token from configuration.
    ''' </summary>
    Private ReadOnly Property isQBOConnected() As Boolean
        Get
            Dim isConnectedString As String = MIConfigManager.GetOptionXML("AcctQBOIsConnected")

            ' A missing or empty option counts as not connected, so nothing is read from
            ' configuration before the first token has been saved.
            If String.IsNullOrEmpty(isConnectedString) Then Return False

            ' SetQBOTokenInfo writes this value with CStr of a Boolean, giving "True" or "False",
            ' which Convert.ToBoolean parses. Any other text makes Convert.ToBoolean throw a
            ' FormatException.
            Return System.Convert.ToBoolean(isConnectedString)
        End Get
    End Property

#End Region

#Region " Client Notification Methods Invoked by WebService "

    ''' <summary>
    ''' Stores the text only and raises no event.
    ''' </summary>
    Public Sub SendResult(result As String) Implements CalvoVan.IServiceCallback.SendResult
        Me.Result = result
    End Sub

    Public Sub SendHelloWorldResult(result As String) Implements CalvoVan.IServiceCallback.SendHelloWorldResult
        Me.Result = result
    End Sub

    ''' <summary>
    ''' Every Alert and Send method follows the same order: assign the property first, then raise
    ''' the event. Reversing the order would let handlers read the previous value.
    ''' </summary>
    Public Sub AlertAccountCreated(account As QBOAccount) Implements CalvoVan.IServiceCallback.AlertAccountCreated
        Me.NewlyCreatedAccount = account

        RaiseEvent AccountCreated()
    End Sub

    ''' <summary>
    ''' If a second SendAccounts arrives, both the list and the count are replaced, not appended to.
    ''' </summary>
    Public Sub SendAccounts(accounts As List(Of QBOAccount), totalCount As Integer) Implements CalvoVan.IServiceCallback.SendAccounts
        Me.Accounts = accounts
        Me.AccountCount = totalCount

        RaiseEvent AccountsRetrieved()
    End Sub

    Public Sub AlertAccountUpdated(account As QBOAccount) Implements CalvoVan.IServiceCallback.AlertAccountUpdated
        Me.UpdatedAccount = account

        RaiseEvent AccountUpdated()
    End Sub

    Public Sub AlertBillCreated(bill As QBOBill) Implements CalvoVan.IServiceCallback.AlertBillCreated
        Me.NewlyCreatedBill = bill
        RaiseEvent BillCreated()
    End Sub

    Public Sub SendBills(bills As List(Of QBOBill), totalCount As Integer) Implements CalvoVan.IServiceCallback.SendBills
        Me.Bills = bills
        Me.BillCount = totalCount

        RaiseEvent BillsRetrieved()
    End Sub

    ''' <summary>
    ''' The deleted bill is kept as the service returned it, for handlers of BillDeleted to inspect.
    ''' </summary>
    Public Sub AlertBillDeleted(bill As QBOBill) Implements CalvoVan.IServiceCallback.AlertBillDeleted
        Me.DeletedBill = bill
        RaiseEvent BillDeleted()
    End Sub

    Public Sub AlertBillPaymentCreated(billPayment As QBOBillPayment) Implements CalvoVan.IServiceCallback.AlertBillPaymentCreated
        Me.NewlyCreatedBillPayment = billPayment

        RaiseEvent BillPaymentCreated()
    End Sub

    Public Sub AlertBillPaymentDeleted(billPayment As QBOBillPayment) Implements CalvoVan.IServiceCallback.AlertBillPaymentDeleted
        Me.DeletedBillPayment = billPayment
        RaiseEvent BillPaymentDeleted()
    End Sub

    Public Sub AlertClassCreated(qboClass As QBOClass) Implements CalvoVan.IServiceCallback.AlertClassCreated
        Me.NewlyCreatedClass = qboClass

        RaiseEvent ClassCreated()
    End Sub

    Public Sub SendClasses(classes As List(Of QBOClass), totalCount As Integer) Implements CalvoVan.IServiceCallback.SendClasses
        Me.Classes = classes
        Me.ClassCount = totalCount

        RaiseEvent ClassesRetrieved()
    End Sub

    Public Sub AlertClassUpdated(qboClass As QBOClass) Implements CalvoVan.IServiceCallback.AlertClassUpdated
        Me.UpdatedClass = qboClass

        RaiseEvent ClassUpdated()
    End Sub

    Public Sub AlertDepartmentCreated(department As QBODepartment) Implements CalvoVan.IServiceCallback.AlertDepartmentCreated
        Me.NewlyCreatedDepartment = department

        RaiseEvent DepartmentCreated()
    End Sub

    Public Sub SendDepartments(departments As List(Of QBODepartment), totalCount As Integer) Implements CalvoVan.IServiceCallback.SendDepartments
        Me.Departments = departments
        Me.DepartmentCount = totalCount

        RaiseEvent DepartmentsRetrieved()
    End Sub

    Public Sub AlertDepartmentUpdated(department As QBODepartment) Implements CalvoVan.IServiceCallback.AlertDepartmentUpdated
        Me.UpdatedDepartment = department

        RaiseEvent DepartmentUpdated()
    End Sub

    Public Sub AlertItemCreated(item As QBOItem) Implements CalvoVan.IServiceCallback.AlertItemCreated
        Me.NewlyCreatedItem = item

        RaiseEvent ItemCreated()
    End Sub

    Public Sub SendItems(items As List(Of QBOItem), totalCount As Integer) Implements CalvoVan.IServiceCallback.SendItems
        Me.Items = items
        Me.ItemCount = totalCount

        RaiseEvent ItemsRetrieved()
    End Sub

    Public Sub AlertItemUpdated(item As QBOItem) Implements CalvoVan.IServiceCallback.AlertItemUpdated
        Me.UpdatedItem = item

        RaiseEvent ItemUpdated()
    End Sub

    Public Sub AlertJournalEntryCreated(journalEntry As QBOJournalEntry) Implements CalvoVan.IServiceCallback.AlertJournalEntryCreated
        Me.NewlyCreatedJournalEntry = journalEntry

        RaiseEvent JournalEntryCreated()
    End Sub

    ''' <summary>
    ''' Follows the same list-and-count pattern as SendAccounts.
    ''' </summary>
    Public Sub SendJournalEntries(journalEntries As List(Of QBOJournalEntry), totalCount As Integer) Implements CalvoVan.IServiceCallback.SendJournalEntries
        Me.JournalEntries = journalEntries
        Me.JournalEntryCount = totalCount
        RaiseEvent JournalEntriesRetrieved()
    End Sub

    Public Sub AlertJournalEntryDeleted(journalEntry As QBOJournalEntry) Implements CalvoVan.IServiceCallback.AlertJournalEntryDeleted
        Me.DeletedJournalEntry = journalEntry
        RaiseEvent JournalEntryDeleted()
    End Sub

    Public Sub AlertSalesTransactionCreated(salesTransaction As QBOSalesTransaction) Implements CalvoVan.IServiceCallback.AlertSalesTransactionCreated
        Me.NewlyCreatedSalesTransaction = salesTransaction

        RaiseEvent SalesTransactionCreated()
    End Sub

    Public Sub AlertSalesTransactionUpdated(salesTransaction As QBOSalesTransaction) Implements CalvoVan.IServiceCallback.AlertSalesTransactionUpdated
        Me.UpdatedSalesTransaction = salesTransaction

        RaiseEvent SalesTransactionUpdated()
    End Sub

    Public Sub AlertSalesTransactionDeleted(salesTransaction As QBOSalesTransaction) Implements CalvoVan.IServiceCallback.AlertSalesTransactionDeleted
        Me.DeletedSalesTransaction = salesTransaction

        RaiseEvent SalesTransactionDeleted()
    End Sub

    Public Sub AlertVendorCreated(vendor As QBOVendor) Implements CalvoVan.IServiceCallback.AlertVendorCreated
        Me.NewlyCreatedVendor = vendor

        RaiseEvent VendorCreated()
    End Sub

    Public Sub SendVendors(vendors As List(Of QBOVendor), totalCount As Integer) Implements CalvoVan.IServiceCallback.SendVendors
        Me.Vendors = vendors
        Me.VendorCount = totalCount

        RaiseEvent VendorsRetrieved()
    End Sub

    Public Sub AlertVendorUpdated(vendor As QBOVendor) Implements CalvoVan.IServiceCallback.AlertVendorUpdated
        Me.UpdatedVendor = vendor

        RaiseEvent VendorUpdated()
    End Sub

    Public Sub AlertVendorCreditCreated(vendorCredit As QBOVendorCredit) Implements CalvoVan.IServiceCallback.AlertVendorCreditCreated
        Me.NewlyCreatedVendorCredit = vendorCredit

        RaiseEvent VendorCreditCreated()
    End Sub

    Public Sub SendVendorCredits(vendorCredits As List(Of QBOVendorCredit), totalCount As Integer) Implements CalvoVan.IServiceCallback.SendVendorCredits
        Me.VendorCredits = vendorCredits
        Me.VendorCreditCount = totalCount

        RaiseEvent VendorCreditsRetrieved()
    End Sub

    Public Sub AlertVendorCreditDeleted(vendorCredit As QBOVendorCredit) Implements CalvoVan.IServiceCallback.AlertVendorCreditDeleted
        Me.DeletedVendorCredit = vendorCredit

        RaiseEvent VendorCreditDeleted()
    End Sub

    ''' <summary>
    ''' Handles one batch item at a time. BatchItemExecuted may therefore fire many times before
    ''' BatchExecuted.
    ''' </summary>
    Public Sub SendBatchItemExecutionResponse(result As BatchItemExecutionResult) Implements CalvoVan.IServiceCallback.SendBatchItemExecutionResponse
        Me.BatchItemExecutionResult = result

        RaiseEvent BatchItemExecuted()
    End Sub

    Public Sub SendBatchExecutionResults(results As List(Of BatchItemExecutionResult)) Implements CalvoVan.IServiceCallback.SendBatchExecutionResults
        Me.BatchExecutionResults = results

        RaiseEvent BatchExecuted()
    End Sub

    Public Sub SendCompanyInfo(companyInfo As QBOCompanyInfo) Implements CalvoVan.IServiceCallback.SendCompanyInfo
        Me.CompanyInfo = companyInfo

        RaiseEvent CompanyInfoRetrieved()
    End Sub

    ''' <summary>
    ''' Currencies, tax codes and terms arrive without a total count, so only the list is stored.
    ''' </summary>
    Public Sub SendCurrencies(currencies As List(Of QBOCompanyCurrency)) Implements CalvoVan.IServiceCallback.SendCurrencies
        Me.Currencies = currencies
        RaiseEvent CurrenciesRetrieved()
    End Sub

    Public Sub SendCustomers(customers As List(Of QBOCustomer), totalCount As Integer) Implements CalvoVan.IServiceCallback.SendCustomers
        Me.Customers = customers
        Me.CustomerCount = totalCount

        RaiseEvent CustomersRetrieved()
    End Sub

    Public Sub SendSalesTransactions(salesTransactions As List(Of QBOSalesTransaction), totalCount As Integer) Implements CalvoVan.IServiceCallback.SendSalesTransactions
        Me.SalesTransactions = salesTransactions
        Me.SalesTransactionCount = totalCount

        RaiseEvent SalesTransactionsRetrieved()
    End Sub

    Public Sub SendPreferences(preferences As QBOPreferences) Implements CalvoVan.IServiceCallback.SendPreferences
        Me.Preferences = preferences

        RaiseEvent PreferencesRetrieved()
    End Sub

    Public Sub SendTaxCodes(taxCodes As List(Of QBOTaxCode)) Implements CalvoVan.IServiceCallback.SendTaxCodes
        Me.TaxCodes = taxCodes
        RaiseEvent TaxCodesRetrieved()
    End Sub

    Public Sub SendTerms(terms As List(Of QBOTerm)) Implements CalvoVan.IServiceCallback.SendTerms
        Me.Terms = terms

        RaiseEvent TermsRetrieved()
    End Sub

    ''' <summary>
    ''' Persists a token the service has issued or refreshed, then notifies listeners. Configuration
    ''' is written first, then the debug file if present, and only then is TokenChanged raised, so a
    ''' handler that calls GetAccessToken sees the new values. The method is Overridable so a
    ''' subclass can replace this storage.
    ''' </summary>
    Public Overridable Sub SetQBOTokenInfo(token As QBOAccessToken, tokenRefreshed As Boolean) Implements CalvoVan.IServiceCallback.SetQBOTokenInfo
        ' In VB this reads as (Options Is Nothing) = False, meaning configuration options are
        ' loaded. When they are not, nothing is written to configuration, but the debug file and
        ' the TokenChanged event still happen.
        If MIConfigManager.Options Is Nothing = False Then

            Dim orgID As String = String.Empty
            ' The admin database is opened only to look up the base license, which becomes orgID
            ' and selects the encryption key.
            Using MyMISourceComponent As IxviLor.Client.MISourceComponent.MISourceComponent = New IxviLor.Client.MISourceComponent.MISourceComponent

                ' Errors from this call land in ErrorTable rather than being thrown, which is why
                ' the next step checks that table.
                Call MyMISourceComponent.AdminService("", IxviLor.Globals.gAdminOps.GetSysInfo, True)

                'Check for Errors
                If MyMISourceComponent.ErrorTable.Rows.Count = 0 Then
                    ' orgID keeps its initial value if the admin call reported errors.
                    ' GetAccessToken repeats this exact lookup, and it must produce the same orgID
                    ' there, or decryption will use a different key from the one used here.
                    orgID = CStr(MyMISourceComponent.AdminDS.Tables(0).Rows(0).Item("baseLicense"))
                End If
            End Using

            'Use this option for default company or base license 
            MIConfigManager.SetOptionXml("AcctQBOIsConnected", CStr(token.IsConnected))
            ' Only the access and refresh tokens are encrypted, each with AES under the key for
            ' orgID. The connected flag, realm and issue date are stored as plain text.
            MIConfigManager.SetOptionXml("AcctQBOAccessToken", ClientGlobals.MIUtils.EncryptDataAES(token.AccessToken, ClientGlobals.MIAppSettings.QBOSecurityKey(orgID)))
            MIConfigManager.SetOptionXml("AcctQBORefreshToken", ClientGlobals.MIUtils.EncryptDataAES(token.RefreshToken, ClientGlobals.MIAppSettings.QBOSecurityKey(orgID)))
            MIConfigManager.SetOptionXml("AcctQBORealmID", token.Realm)
            ' CStr formats the date using the current culture, and GetAccessToken parses it back
            ' with Convert.ToDateTime, also in the current culture. Writing and reading must run
            ' under the same culture for the round trip to work.
            MIConfigManager.SetOptionXml("AcctQBOTokenIssueDate", CStr(token.IssueDate))
        End If

        ' In debug builds the token is also written to a file, whether or not configuration was
        ' updated above.
        If IxviLor.Globals.MIGlobalUtils.RunningInDebugConfiguration() Then
            SaveQBOTokenInfoToXMLFile(token)
        End If

        ' tokenRefreshed is passed through unchanged, so listeners can tell a refresh apart from a
        ' new connection.
        RaiseEvent TokenChanged(token, tokenRefreshed)
    End Sub

    ''' <summary>
    ''' Writes the token, unencrypted, to the XML file that GetQBOTokenInfoFromXMLFile reads. The
    ''' element names match the configuration option names.
    ''' </summary>
    Protected Sub SaveQBOTokenInfoToXMLFile(token As QBOAccessToken)
        ' Nothing is written when no file path is configured.
        If Not String.IsNullOrWhiteSpace(ClientGlobals.MIAppSettings.QBOTokenDataFilepath) Then
            ' The directory is never created here. If it is absent, the save is silently skipped.
            If System.IO.Directory.Exists(System.IO.Path.GetDirectoryName(ClientGlobals.MIAppSettings.QBOTokenDataFilepath)) Then ' This directory will only exists in Debug
                ' LINQ to XML converts the Boolean and DateTime values with XmlConvert.
                ' IsConnected is therefore written as "true" or "false", which Convert.ToBoolean
                ' accepts regardless of case.
                Dim tokenDataDoc As XDocument = _
                    New XDocument( _
                        New Xml.Linq.XDeclaration("1.0", "UTF-8", Nothing), _
                        New XElement("QBOToken", _
                            New XElement("AcctQBOIsConnected", token.IsConnected), _
                            New XElement("AcctQBOAccessToken", token.AccessToken), _
                            New XElement("AcctQBORefreshToken", token.RefreshToken), _
                            New XElement("AcctQBORealmID", token.Realm), _
                            New XElement("AcctQBOTokenIssueDate", token.IssueDate)))
                ' Save replaces any existing file, so the file always holds only the latest token.
                tokenDataDoc.Save(ClientGlobals.MIAppSettings.QBOTokenDataFilepath)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the current token with this precedence: the debug file if it exists, then
    ''' configuration if the connected flag is true, otherwise Nothing. In a debug build with the
    ''' file present, configuration is never consulted. If that file says the connection is down,
    ''' the method returns Nothing even when configuration holds a token.
    ''' </summary>
    Public Overridable Function GetAccessToken() As QBOAccessToken
        If IxviLor.Globals.MIGlobalUtils.RunningInDebugConfiguration() AndAlso System.IO.File.Exists(ClientGlobals.MIAppSettings.QBOTokenDataFilepath) Then
            Return GetQBOTokenInfoFromXMLFile()
        ElseIf Me.isQBOConnected Then
            ' Repeats the orgID lookup from SetQBOTokenInfo so that the same key decrypts the
            ' stored tokens.
            Dim orgID As String = String.Empty
            Using MyMISourceComponent As IxviLor.Client.MISourceComponent.MISourceComponent = New IxviLor.Client.MISourceComponent.MISourceComponent

                Call MyMISourceComponent.AdminService("", IxviLor.Globals.gAdminOps.GetSysInfo, True)

                'Check for Errors
                If MyMISourceComponent.ErrorTable.Rows.Count = 0 Then
                    orgID = CStr(MyMISourceComponent.AdminDS.Tables(0).Rows(0).Item("baseLicense"))
                End If
            End Using

            Dim accessToken As New QBOAccessToken
            ' This branch runs only when the stored flag is true, so the flag is set directly
            ' rather than read again.
            accessToken.IsConnected = True
            accessToken.Realm = MIConfigManager.GetOptionXML("AcctQBORealmID")
            ' Parses the string that SetQBOTokenInfo wrote with CStr. It throws if the option is
            ' empty or cannot be read as a date in the current culture.
            accessToken.IssueDate = Convert.ToDateTime(MIConfigManager.GetOptionXML("AcctQBOTokenIssueDate"))
            accessToken.AccessToken = MIUtils.GetQBOToken("AcctQBOAccessToken", ClientGlobals.MIAppSettings.QBOSecurityKey(orgID)) '  sets the access token to the token stored in Admin
            accessToken.RefreshToken = MIUtils.GetQBOToken("AcctQBORefreshToken", ClientGlobals.MIAppSettings.QBOSecurityKey(orgID)) '  sets the refresh token to the token stored in Admin
            accessToken.MMCompanyID = CType(IxviLor.Globals.MISession.getCurrentSession, IxviLor.Globals.MISession)?.sOrgId 'retrieve the sOrgid from the current session and store it in the token
            Return accessToken
        Else
            ' Returned when no token was ever saved or the stored flag is false. Callers must
            ' treat Nothing as not connected.
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' Reads the file written by SaveQBOTokenInfoToXMLFile. Its tokens are plain text and are used
    ''' as they are, with no decryption.
    ''' </summary>
    Protected Function GetQBOTokenInfoFromXMLFile() As QBOAccessToken
        Dim rootTokenElem As XElement = Nothing

        ' GetAccessToken already checks that the file exists, but this method checks again because
        ' it can also be called on its own.
        If Not System.IO.File.Exists(ClientGlobals.MIAppSettings.QBOTokenDataFilepath) Then
            Return Nothing  ' The file doesn't exist so return Nothing
        Else
            ' A well-formed XML document has exactly one root, so Single returns the QBOToken
            ' element.
            rootTokenElem = XDocument.Load(ClientGlobals.MIAppSettings.QBOTokenDataFilepath).Elements().Single()
        End If

        ' A file that records a disconnected state yields Nothing, exactly like a missing file.
        If System.Convert.ToBoolean(rootTokenElem.Element("AcctQBOIsConnected").Value) Then
            Dim accessToken As New QBOAccessToken
            accessToken.IsConnected = True
            accessToken.Realm = rootTokenElem.Element("AcctQBORealmID").Value
            ' The value here is in XmlConvert's date format, as written by
            ' SaveQBOTokenInfoToXMLFile, not in the CStr format that the configuration path uses.
            accessToken.IssueDate = Convert.ToDateTime(rootTokenElem.Element("AcctQBOTokenIssueDate").Value)
            accessToken.AccessToken = rootTokenElem.Element("AcctQBOAccessToken").Value
            accessToken.RefreshToken = rootTokenElem.Element("AcctQBORefreshToken").Value
            accessToken.MMCompanyID = CType(IxviLor.Globals.MISession.getCurrentSession, IxviLor.Globals.MISession)?.sOrgId 'retrieve the sOrgid from the current session and store it in the token
            Return accessToken
        End If

        ' Reached only when the file exists but its connected flag is false.
        Return Nothing  ' We're not connected so just return a Nothing 
    End Function

    ''' <summary>
    ''' Despite its name, this method throws nothing. It stores the details and raises
    ''' ExceptionThrown, and callers see the fault only if they handle that event.
    ''' </summary>
    Public Sub ThrowException(exceptionDetails As ExceptionDetails) Implements CalvoVan.IServiceCallback.ThrowException
        Me.ExceptionDetails = exceptionDetails

        RaiseEvent ExceptionThrown()
    End Sub

#End Region

End Class
