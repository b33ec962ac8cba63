Imports Toolkit

Partial Public Class MIIntacctInterface
    Inherits MIAccountingInterface

#Region "Intacct Variables and Delegates"

    ''' <summary>
    ''' Not read by any of the shown members.
    ''' </summary>
    Private Const SENDER_ID As String = "Ixvilor"

    ''' <summary>
    ''' Declared WithEvents so the handlers at the end of the class can subscribe to the service's
    ''' request and response events. Reassigning the field moves those subscriptions to the new
    ''' instance.
    ''' </summary>
    Private WithEvents _service As IntacctAPI.IntacctService
    ''' <summary>
    ''' Created lazily by the first status change and disposed and cleared on every
    ''' ConnectionClosed, so each later status message opens a fresh window.
    ''' </summary>
    Private _statusForm As MIConnectStatus

    Private _locationId As String
    Private _clientId As String

    ''' <summary>
    ''' This name and the next are the two transaction definition ids that CheckICTransactionDefs
    ''' requires to exist, both at once.
    ''' </summary>
    Private Const IXVILOR_IN As String = "IxviLor Inventory Transfer In"
    Private Const IXVILOR_OUT As String = "IxviLor Inventory Transfer Out"


    ''' <summary>
    ''' Caches only a positive result. A false value makes CheckICTransactionDefs query again on the
    ''' next call.
    ''' </summary>
    Private _transactionDefsFound As Boolean = False
    ''' <summary>
    ''' Keys are the caller's vendor reference upper-cased, so lookups ignore case. Values are the
    ''' vendor Id for a single match or the picker's selected name for several. Only non-empty
    ''' selections are stored, so a cancelled picker is shown again next time.
    ''' </summary>
    Private _resolvedVendors As New Dictionary(Of String, String)
    Private _closeToAccountNumber As String = Nothing


#End Region


#Region "Events to notify of Intacct Connection status"

    Public Event ConnectionStatusChange As UpdateConnectionStatusHandler
    Public Event ConnectionClosed As ConnectionClosedHander

#End Region


    Private applyCloseToOptionToAll As Boolean = False
    ''' <summary>
    ''' Holds the single instance. If the constructor throws, for example on a failed license check,
    ''' Lazy keeps that exception and rethrows it on every later read of Instance.
    ''' </summary>
    Private Shared ReadOnly _instance = New Lazy(Of MIIntacctInterface)(Function() New MIIntacctInterface)

#Region "Constructors"

    ''' <summary>
    ''' Private, so the only way in is the Instance property, and the license check runs once per
    ''' process.
    ''' </summary>
    Private Sub New()
        Dim strErrMsg As String = ""
        If (IxviLor.ClientGlobals.MIPermissions.CheckLicense(27, False, strErrMsg) = False) Then
            Throw New Exception(strErrMsg)
        End If
        Dim currentAssembly As Reflection.Assembly = Me.GetType().Assembly
        Dim currentThreeLetterContext As String = Windows.Forms.Application.CurrentCulture.ThreeLetterISOLanguageName.ToUpper
        ' The resource base name is built from the assembly name, ".IntacctRes" and the
        ' upper-cased three-letter language code. For an English culture the suffix is
        ' "IntacctResENG".
        rmLocal = New System.Resources.ResourceManager(currentAssembly.GetName().Name & ".IntacctRes" & currentThreeLetterContext, currentAssembly)
        InitializeInterface()
    End Sub

#End Region

#Region "Getters/Setters"

    Public Shared ReadOnly Property Instance() As MIIntacctInterface
        Get
            ' The first read runs the private constructor. Later reads return the same object.
            Return _instance.Value
        End Get
    End Property

    ''' <summary>
    ''' With no argument it logs on through the inherited LogOn. A supplied service replaces the
    ''' current one, and the WithEvents handlers move with it.
    ''' </summary>
    Public Sub UpdateService(Optional ByVal service As IntacctAPI.IntacctService = Nothing)
        ' attempt to log on to intacct if no service or connection specified
        If service Is Nothing Then
            LogOn(False, False)
        Else
            _service = service
        End If
    End Sub

    Private ReadOnly Property Service() As IntacctAPI.IntacctService
        Get
            ' Logs on lazily on first use, so every caller that goes through this property gets a
            ' session without asking for one.
            If _service Is Nothing Then LogOn(False, False)
            Return _service
        End Get
    End Property

    Private ReadOnly Property HasErrors() As Boolean
        Get
            ' True once any error row has been added to errTable. The same table is filled by
            ' every failure path in this class.
            Return IxviLor.ClientGlobals.MIShowErrors.CheckForErrors(errTable)
        End Get
    End Property

    Public ReadOnly Property LocationId() As String
        Get
            Return _locationId
        End Get
    End Property


    Public ReadOnly Property ClientId() As String
        Get
            Return _clientId
        End Get
    End Property

    Public Property TransactionDefinitionsFound() As Boolean
        Get
            Return _transactionDefsFound
        End Get
        Set(ByVal value As Boolean)
            _transactionDefsFound = value
        End Set
    End Property

#End Region


    Public Overrides Function GetSalesItemMask() As String
        Dim SalesItemMask = ""
        Dim dataRow = IxviLor.TblDefManager.MITblDefManager.GetFieldDef("MIITEM", "sales", True)
        ' Produces one "C" for every character of the sales field's length except the last. A
        ' defined LENGTH of 10 yields "CCCCCCCCC", nine characters.
        SalesItemMask &= String.Concat(Enumerable.Repeat("C", dataRow("LENGTH") - 1))
        Return SalesItemMask
    End Function

#Region "Public Interface"

    Public Overrides Function SelectVendor(ByVal vendorRef As String) As String
        Dim selectedVendor As String = ""

        ' Reads from the cache before contacting the service, so a reference resolved once in this
        ' session never triggers a second lookup or picker.
        If _resolvedVendors.ContainsKey(vendorRef.ToUpper) Then
            Return _resolvedVendors.Item(vendorRef.ToUpper)
        Else
            Dim VendorFinder As MIIntacctVendorFinder = Nothing
            Try
                RaiseEvent ConnectionStatusChange("Resolving vendor with Intacct...", 0)

                ' 1. grab a list of all the matching vendors
                Dim foundVendors As List(Of IntacctAPI.Vendor) = GetVendorsLike(vendorRef)

                ' 2. if vendor found, get the assoc id
                If Not HasErrors Then

                    If foundVendors.Count = 1 Then
                        selectedVendor = foundVendors(0).Id
                    ElseIf foundVendors.Count > 1 Then

                        ' hide the progress bar
                        RaiseEvent ConnectionClosed()

                        ' multiple vendors found. Display option list
                        VendorFinder = New MIIntacctVendorFinder(foundVendors)
                        ' Cancelling the dialog leaves selectedVendor empty, so nothing is cached
                        ' and the caller gets an empty string.
                        If VendorFinder.ShowDialog = Windows.Forms.DialogResult.OK Then
                            selectedVendor = VendorFinder.selectedVendorName
                        End If

                        VendorFinder.Dispose()
                    End If
                End If

                ' 3. Put this guy in the cache if found
                If Not String.IsNullOrEmpty(selectedVendor) Then
                    ' Uses the upper-cased reference to match the ContainsKey check above.
                    _resolvedVendors.Add(vendorRef.ToUpper, selectedVendor)
                End If

            Catch ex As Exception
                ' log error, but return empty value
                InsertErrRow(errTable, 0, "", "An unexpected error occurred while resolving vendor id with Intacct", 0, ex.Message, "", False)
            Finally

                If VendorFinder IsNot Nothing Then
                    VendorFinder.Dispose()
                End If

                ' hide the progress bar
                RaiseEvent ConnectionClosed()
            End Try

        End If

        Return selectedVendor
    End Function

    Public Overrides Function AddSalesOrder(ByVal customer As String, ByVal orderNum As String, ByVal shipDate As Date, ByVal comment As String, ByVal salesItem As String, ByVal qty As Decimal, ByVal itemPrice As Decimal, ByRef newSOConfig As MIAccountingNewSOConfig) As String
        ' Returns Nothing for every input and creates no order.
        Return Nothing
    End Function

    Private Function ConvertToIntacctCategory(ByVal sbmAcctType As IxviLor.Globals.gGLAcctTypes) As IntacctAPI.AccountType
        ' Any source type not listed below, such as a value added to the enum later, falls through
        ' and keeps this Liability default.
        Dim intacctAcctType As IntacctAPI.AccountType = IntacctAPI.AccountType.Liability

        Select Case sbmAcctType
            Case IxviLor.Globals.gGLAcctTypes.gLiability
                intacctAcctType = IntacctAPI.AccountType.Liability

            Case IxviLor.Globals.gGLAcctTypes.gExpense
                intacctAcctType = IntacctAPI.AccountType.Expense

            Case IxviLor.Globals.gGLAcctTypes.gOtherExpense
                intacctAcctType = IntacctAPI.AccountType.OtherExpense

            Case IxviLor.Globals.gGLAcctTypes.gOtherIncome
                intacctAcctType = IntacctAPI.AccountType.OtherIncome

            Case IxviLor.Globals.gGLAcctTypes.gFixedAsset
                intacctAcctType = IntacctAPI.AccountType.FixedAsset

            Case IxviLor.Globals.gGLAcctTypes.gCashReceipts
                intacctAcctType = IntacctAPI.AccountType.CashReceipts

            Case IxviLor.Globals.gGLAcctTypes.gCashDisbursments
                intacctAcctType = IntacctAPI.AccountType.CashDisbursements

            Case IxviLor.Globals.gGLAcctTypes.gAccountsReceivable
                intacctAcctType = IntacctAPI.AccountType.AccountsReceivable

            Case IxviLor.Globals.gGLAcctTypes.gAccountsPayable
                intacctAcctType = IntacctAPI.AccountType.AccountsPayable

            Case IxviLor.Globals.gGLAcctTypes.gPrepaidExpenses
                intacctAcctType = IntacctAPI.AccountType.PrepaidExpenses

            Case IxviLor.Globals.gGLAcctTypes.gInventory
                intacctAcctType = IntacctAPI.AccountType.Inventory

            Case IxviLor.Globals.gGLAcctTypes.gIncome
                intacctAcctType = IntacctAPI.AccountType.Income

            Case IxviLor.Globals.gGLAcctTypes.gEmployeeLiability
                intacctAcctType = IntacctAPI.AccountType.EmployeeLiability

            Case IxviLor.Globals.gGLAcctTypes.gEmployeeExpense
                intacctAcctType = IntacctAPI.AccountType.EmployeeExpense

            Case IxviLor.Globals.gGLAcctTypes.gPayroll
                intacctAcctType = IntacctAPI.AccountType.Payroll

            Case IxviLor.Globals.gGLAcctTypes.gPayrollTaxes
                intacctAcctType = IntacctAPI.AccountType.PayrollTaxes

            Case IxviLor.Globals.gGLAcctTypes.gAccruedEmployeeExpense
                intacctAcctType = IntacctAPI.AccountType.AccruedEmployeeExpense

            Case IxviLor.Globals.gGLAcctTypes.gContraIncome
                intacctAcctType = IntacctAPI.AccountType.ContraIncome
            Case IxviLor.Globals.gGLAcctTypes.gHeader
                intacctAcctType = IntacctAPI.AccountType.Header
            Case IxviLor.Globals.gGLAcctTypes.gEquity
                intacctAcctType = IntacctAPI.AccountType.Equity

        End Select

        Return intacctAcctType
    End Function


    ' finds the job name in the ledger table exported from Intacct billing lines
    Private Function findJobName(ByVal id As String, ByVal ledgerTable As DataTable) As String
        ' Doubling single quotes keeps the id a valid DataTable.Select literal, so "O'Neil" is
        ' searched as 'O''Neil'. The first matching row supplies the name. If no row matches,
        ' indexing the empty result throws.
        Return ledgerTable.Select("jobId = '" & id.Replace("'", "''") & "'")(0).Item("jobName")
    End Function


    ' this compares the referenced objects with the objects that exist in Intacct and returns a list of those that do not
    Private Function findMissingObjects(ByVal referencedObjs As List(Of String), ByVal type As WrittenAsDimensions) As List(Of String)
        ' Starts as a copy of every referenced id, so a type not handled below reports all of them
        ' as missing.
        Dim missingObjs As New List(Of String)(referencedObjs)
        Select Case type
            Case WrittenAsDimensions.ITEMS
                ' Each branch compares the ids against the matching Intacct list, using the key
                ' field named in the call.
                missingObjs = findMissing(Of IntacctAPI.GetItemList, IntacctAPI.ItemListResponse)(referencedObjs, "itemid")
            Case WrittenAsDimensions.JOBS
                missingObjs = findMissing(Of IntacctAPI.GetProjectList, IntacctAPI.ProjectListResponse)(referencedObjs, "projectid")
            Case WrittenAsDimensions.SUPPLIERS
                missingObjs = findMissing(Of IntacctAPI.GetVendorList, IntacctAPI.VendorListResponse)(referencedObjs, "vendorid")
        End Select
        Return missingObjs
    End Function

    Public Property CloseToAccountNumber() As String
        Get
            Return Me._closeToAccountNumber
        End Get
        Set(ByVal value As String)
            Me._closeToAccountNumber = value
        End Set
    End Property


#End Region

    Private Function getCreateFunction(ByVal id As String, ByVal type As WrittenAsDimensions, ByVal ledgerTable As DataTable) As IntacctAPI.IIntacctFunction
        Dim createFunc As IntacctAPI.IIntacctFunction

        Select Case type
            Case WrittenAsDimensions.JOBS
                Dim name As String = findJobName(id, ledgerTable)
                createFunc = getCreateJobFunction(id, name)
            Case Else
                ' Only jobs can be created. Any other dimension throws instead of returning a
                ' function.
                Throw New System.NotImplementedException("No implementation for specified type. Currently only creates Jobs that do not exist in Intacct")
        End Select

        Return createFunc
    End Function


    Private Function getCreateJobFunction(ByVal id As String, ByVal name As String) As IntacctAPI.IIntacctFunction
        ' The job becomes an Intacct project whose id and name are taken from the ledger table.
        Return New IntacctAPI.CreateProject(New IntacctAPI.Project(id, name, IntacctAPI.Project.ProjectCategories.Job))
    End Function

#Region "Intacct Methods"

    'Re-establish Intacct connection if timed out
    Private Function GetIntacctResponse(Of T As {IntacctAPI.IntacctResponseBase, New})(ByVal apiFunc As IntacctAPI.IntacctFunctionBase, Optional ByVal retries As Integer = 0) As T
        ' Starts as an empty response. If a failure is logged and not retried, this empty instance
        ' reaches the HasError check below.
        Dim response As New T
        Dim maxRetries As Integer = 5

        'Give Intacct API element some breathing room, then retry by logging back in
        If retries > 0 And retries < maxRetries Then
            RaiseEvent ConnectionClosed()
            RaiseEvent ConnectionStatusChange("Could not connect to Intacct. Re-establishing connection...", 0)
            ' Pumps the message loop so the new status window paints before the UI thread blocks
            ' in Sleep.
            Windows.Forms.Application.DoEvents()
            Threading.Thread.Sleep(3000)
        End If

        Try
            ' Only account creation in a multi-entity company is sent with explicit client
            ' credentials built from the current service's user, password and company. Every other
            ' call uses the service's default session.
            If Me.IsMultiEntity AndAlso TypeOf apiFunc Is IntacctAPI.CreateGLAccount Then
                Dim clientAuthentication As New IntacctAPI.ClientAuthentication(Me.Service.UserID, Me.Service.Password, Me.Service.CompanyName, "", "")
                response = Me.Service.Execute(Of T)(apiFunc, clientAuthentication)
            Else
                response = Me.Service.Execute(Of T)(apiFunc)
            End If
        Catch ex As IntacctAPI.LoginFailedException
            OnLoginFailedException(ex)
        Catch ex As IntacctAPI.InvalidSessionException
            If retries < maxRetries Then
                ' Drops the cached session so the recursive call's Service.Execute opens a new
                ' one.
                Me.Service.EndSession() 'clear cached intacct connection info
                Return Me.GetIntacctResponse(Of T)(apiFunc, retries + 1) ' try again
            Else
                ' Reached only after six attempts. The error is logged instead of thrown.
                InsertErrRow(errTable, 0, "", rmLocal.GetString("invalidSession"), 0, "", "", False)
            End If
        Catch ex As IntacctAPI.HTTPException
            If retries < maxRetries Then
                Me.Service.EndSession() 'clear cached intacct connection info
                Return Me.GetIntacctResponse(Of T)(apiFunc, retries + 1) ' try again
            Else
                InsertErrRow(errTable, 0, "", rmLocal.GetString("httpError"), 0, ex.Message, "", False)
            End If
        Catch ex As Exception
            ' Any other exception is logged once and never retried.
            InsertErrRow(errTable, 0, "", rmLocal.GetString("unexpectedErrorNoMessage"), 0, ex.Message, "", False)
        Finally
            ' Every retried level raises ConnectionClosed, including each nested recursive call,
            ' so the status window shown at the start of a retry is always removed.
            If retries > 0 Then
                RaiseEvent ConnectionClosed()
            End If
        End Try

        If response.HasError Then
            '' this is a workaround because the message coming back from intacct is not localized.
            For Each errorInfo In response.Errors
                ' These two error numbers get a localized permission message built with the
                ' failing operation's name. All other errors keep the service's text.
                If errorInfo.Number = "PL04000005" OrElse errorInfo.Number = "BL04000172" Then
                    errorInfo.DescriptionDetail = IxviLor.ClientGlobals.MIUtils.MessageReplace(rmLocal, "errorPermissions", {response.Operation})
                End If
            Next
            ' Service-level errors are thrown, unlike transport failures, which are logged.
            ' Callers must catch IntacctResponseException.
            Throw (New IntacctAPI.IntacctResponseException(response.Errors))
        Else
            Return response
        End If
    End Function

    'Re-establish Intacct connection if timed out
    Private Function TryServiceCommit(Optional ByVal retries As Integer = 0) As IntacctAPI.APITransactionResponse
        ' Mirrors GetIntacctResponse for committing queued work, with the same six-call limit but
        ' a one-second pause and no status window.
        Dim response As New IntacctAPI.APITransactionResponse
        Dim maxRetries As Integer = 5

        'Give Intacct API element some breathing room, then retry by logging back in
        If retries > 0 And retries < maxRetries Then
            Threading.Thread.Sleep(1000)
        End If

        Try
            response = Me.Service.Commit()
        Catch ex As IntacctAPI.LoginFailedException
            OnLoginFailedException(ex)
        Catch ex As IntacctAPI.InvalidSessionException
            If retries < maxRetries Then
                Me.Service.EndSession() 'clear cached intacct connection info
                ' Ending the session first makes the retried Commit run against a newly opened
                ' session.
                Return TryServiceCommit(retries + 1) 'try again
            Else
                InsertErrRow(errTable, 0, "", rmLocal.GetString("invalidSession"), 0, "", "", False)
            End If
        Catch ex As IntacctAPI.HTTPException
            If retries < maxRetries Then
                Me.Service.EndSession() 'clear cached intacct connection info
                Return TryServiceCommit(retries + 1) 'try again
            Else
                InsertErrRow(errTable, 0, "", rmLocal.GetString("httpError"), 0, ex.Message, "", False)
            End If
        Catch ex As Exception
            ' Unexpected failures are logged, not thrown, and the empty response above is then
            ' checked and returned.
            InsertErrRow(errTable, 0, "", rmLocal.GetString("unexpectedErrorNoMessage"), 0, ex.Message, "", False)
        End Try

        If response.HasError Then
            Throw (New IntacctAPI.IntacctResponseException(response.Errors))
        Else
            Return response
        End If
    End Function
    Private Function GetSalesItemTracking(ByVal item As String) As Tracking
        ' Stays None when the item cannot be read, and ReadExtendedItemInfo logs that case.
        Dim tracking As Tracking = Tracking.None

        ' GET THE ITEM FROM INTACCT AND DETERMINE THE DIMENSIONS IT TRACKS
        Dim xItemInfo As IntacctAPI.ExtendedItemInfo = ReadExtendedItemInfo(item)

        If (xItemInfo IsNot Nothing) Then
            ' Only one kind is reported, in the order bin, lot, serial. An item that is both lot
            ' and serial tracked returns Lot.
            If (xItemInfo.BinTracked) Then
                tracking = Tracking.Bin
            ElseIf (xItemInfo.LotTracked) Then
                tracking = Tracking.Lot
            ElseIf (xItemInfo.SerialTracked) Then
                tracking = Tracking.Serial
            End If
        End If

        Return tracking
    End Function

    Private Function ReadExtendedItemInfo(ByVal itemID As String) As IntacctAPI.ExtendedItemInfo

        Dim itemInfo As IntacctAPI.ExtendedItemInfo = Nothing
        ' Trimmed before it is used in the query and in error messages.
        itemID = itemID.Trim()
        Try
            RaiseEvent ConnectionStatusChange(rmLocal.GetString("loadingExtendedItemInfo"), 0)
            Dim query As String = String.Format("itemid = '{0}'", itemID.Replace("'", "\'"))
            Dim apiFunc As New IntacctAPI.ReadItemsByQuery(query, {"itemid", "name", _
                                                                    "ENABLE_SERIALNO", "ENABLE_LOT_CATEGORY", "ENABLE_BINS", "ENABLE_EXPIRATION"})
            ' Requests only the id, the name and the serial, lot, bin and expiration flags.
            ' ExtendedItemInfo is read from that result.
            Dim rsp = GetIntacctResponse(Of IntacctAPI.ReadItemsByQueryResponse)(apiFunc)

            If rsp.Items.Count > 0 Then
                ' If the query matches several items, only the first is used.
                itemInfo = rsp.Items(0)
            End If

            If itemInfo Is Nothing Then
                ' Thrown inside the Try so the general Catch below logs it and the method returns
                ' Nothing.
                Throw New Exception(IxviLor.ClientGlobals.MIUtils.MessageReplace(rmLocal, "errorItemInfoNotFound", {itemID}))
            End If

        Catch icex As IntacctAPI.IntacctResponseException
            ' Writes a header row naming the item, then one row per service error.
            logErrors(IxviLor.ClientGlobals.MIUtils.MessageReplace(rmLocal, "errorLoadingExtendedItemInfo", {itemID}), icex.Errors)

        Catch ex As Exception
            InsertErrRow(errTable, 0, "", ex.Message, 0, ex.Message, "", False)
        Finally

            ' Always closes the status window opened at the start, on success too.
            RaiseEvent ConnectionClosed()

        End Try

        Return itemInfo
    End Function

    Private Sub InternalLogOff()
        ' Clears the inherited logged-in flag. No session is ended on the service.
        loggedIn = False
    End Sub

    Private Sub logErrors(ByVal errors As List(Of IntacctAPI.IntacctResponseBase.ErrorInfo))
        logErrors("", errors)
    End Sub


    ''' <summary>
    ''' An empty message adds no header row. Each error then gets its own row.
    ''' </summary>
    Private Sub logErrors(ByVal message As String, ByVal errorList As List(Of IntacctAPI.IntacctResponseBase.ErrorInfo))

        If Not String.IsNullOrEmpty(message) Then
            InsertErrRow(errTable, 0, "", message, 0, "", "", False)
        End If

        For Each errorInfo As IntacctAPI.IntacctResponseBase.ErrorInfo In errorList
            InsertErrRow(errTable, 0, "", errorInfo.GetErrorString, 0, "", "", False)
        Next

    End Sub

    Private Sub OnLoginFailedException(ByVal ex As IntacctAPI.LoginFailedException)
        InsertErrRow(errTable, 0, "", IxviLor.ClientGlobals.MIUtils.MessageReplace(rmLocal, "connectionUnsuccessful", {String.Empty}), 0, ex.Message, "", False)
        ' After a login failure the logged-in flag is cleared, and the failed call returns its
        ' default response.
        InternalLogOff()
    End Sub

    Private Function parseAccountName(ByVal name As String) As String
        Dim accountName = String.Copy(name)
        ' Keeps only the text after the last colon. "Assets:Current:Cash" becomes "Cash", and a
        ' name without a colon is returned unchanged.
        Dim split As String() = accountName.Split(":")
        If split.Length > 1 Then
            Dim temp(split.Length - 2) As String
            For i As Integer = 0 To (split.Length - 2)
                temp(i) = split(i)
            Next

            accountName = split(split.Length - 1)
        End If

        Return accountName
    End Function

#End Region

#Region "Configuration"

    ' Usage: Intacct|SO_SHIP_LINE_DIM = "JOBS"
    ' Usage: ORIGINAL_SETTING="matchingOrgId|Intacct|SO_SHIP_LINE_DIM = "JOBS"|matchingOrgId..."
    Public Shared Sub SaveConfigSetting(ByVal setting As String, ByVal value As String)
        ' The value is expected as "orgId|settingValue", as produced by BuildConfigSetting.
        Dim values() As String = value.Split("|"c)
        ' The stored setting is a flat pipe-separated list of org id and value pairs, for example
        ' "ORG1|JOBS|ORG2|ITEMS".
        Dim currentSetting As String = IxviLor.ClientGlobals.MIConfigManager.AppSettings.GetAppSetting(setting, Nothing)

        ' if no classes set. Else if not this one, add it
        If currentSetting IsNot Nothing Then

            If Array.IndexOf(Of String)(currentSetting.Split("|"c), values(0)) < 0 Then
                ' A new org is appended. Saving "ORG2|ITEMS" over "ORG1|JOBS" stores
                ' "ORG1|JOBS|ORG2|ITEMS".
                IxviLor.ClientGlobals.MIConfigManager.AppSettings.SetAppsetting(setting, String.Format("{0}|{1}", currentSetting, value))

            Else
                ' if org is already setup, replace only the interface setting value
                Dim settings() As String = currentSetting.Split("|"c)
                Dim index As Integer = Array.IndexOf(Of String)(settings, values(0))
                ' The value sits right after its org id. Saving "ORG1|ITEMS" over
                ' "ORG1|JOBS|ORG2|ITEMS" finds ORG1 at index 0 and replaces index 1, giving
                ' "ORG1|ITEMS|ORG2|ITEMS".
                settings(index + 1) = values(1)
                IxviLor.ClientGlobals.MIConfigManager.AppSettings.SetAppsetting(setting, settings.ConcatWith("|"))
            End If

        Else
            IxviLor.ClientGlobals.MIConfigManager.AppSettings.SetAppsetting(setting, value)
        End If
    End Sub

    Public Shared Function BuildConfigSetting(ByVal value As String) As String
        Dim currentOrgId As String = CType(IxviLor.Globals.MISession.getCurrentSession, IxviLor.Globals.MISession).sOrgId
        ' Prefixes the current session's org id, so BuildConfigSetting("JOBS") for ORG1 returns
        ' "ORG1|JOBS", ready for SaveConfigSetting.
        Return String.Format("{0}|{1}", currentOrgId, value)
    End Function

    Public Shared Function ParseConfigSetting(ByVal setting As String) As String
        Dim configValue As String
        Dim currentOrgId As String = CType(IxviLor.Globals.MISession.getCurrentSession, IxviLor.Globals.MISession).sOrgId
        Dim orgSetting As String = IxviLor.ClientGlobals.MIConfigManager.AppSettings.GetAppSetting(setting, Nothing)
        If orgSetting IsNot Nothing AndAlso Array.IndexOf(Of String)(orgSetting.Split("|"c), currentOrgId) >= 0 Then
            ' Reads the element after the current org id. For "ORG1|JOBS|ORG2|ITEMS" and org ORG2,
            ' the element after "ORG2" is "ITEMS".
            configValue = orgSetting.Split("|"c)(Array.IndexOf(Of String)(orgSetting.Split("|"c), currentOrgId) + 1)
        Else
            ' A missing setting, or one with no entry for this org, gives an empty string rather
            ' than Nothing.
            configValue = String.Empty
        End If

        Return configValue
    End Function

#End Region

    ''' <summary>
    ''' Lets outside callers drive the same status window that this class uses internally.
    ''' </summary>
    Public Sub ChangeConnectionStatus(ByVal message As String, ByVal pctComplete As Integer)
        RaiseEvent ConnectionStatusChange(message, pctComplete)
    End Sub

    Public Sub CloseConnectionStatus()
        RaiseEvent ConnectionClosed()
    End Sub

#Region "event handlers"

    Private Sub OnConnectionStatusChange(ByVal message As String, ByVal percentComplete As Integer) Handles Me.ConnectionStatusChange
        ' The window is titled with the interface's display name and opened only when not already
        ' visible, so repeated updates reuse one window.
        If _statusForm Is Nothing Then _statusForm = New MIConnectStatus(InterfaceDisplayName)
        If Not _statusForm.Visible Then _statusForm.Show()
        ' The message and percentage are applied on every call, including the first.
        _statusForm.UpdateStatus(message, percentComplete)
    End Sub

    Private Sub OnConnectionClosed() Handles Me.ConnectionClosed
        If _statusForm IsNot Nothing Then
            ' Hide, Dispose and clearing the field must all happen. The null check then makes
            ' repeated close events harmless.
            _statusForm.Hide()
            _statusForm.Dispose()
            _statusForm = Nothing
        End If
    End Sub

    ''' <summary>
    ''' This handler and the three below have empty bodies, so service traffic causes no UI updates.
    ''' </summary>
    Private Sub OnServiceSendRequest() Handles _service.SendRequest
    End Sub

    Private Sub OnServiceRecieveResponse() Handles _service.RecieveResponse
    End Sub

    Private Sub OnServiceBeginParseResponse() Handles _service.BeginParseResponse
    End Sub

    Private Sub OnServiceEndParseResponse() Handles _service.EndParseResponse
    End Sub

#End Region

    Public Function CheckICTransactionDefs() As Boolean
        ' Queries only until both definitions have been seen once, and then answers from the
        ' cached flag.
        If Not _transactionDefsFound Then
            Dim getTransDefList As New IntacctAPI.GetTransactionDefList(IntacctAPI.TransactionDef.Types.InventoryControl)
            With getTransDefList
                ' Matches either of the two definition ids in a single list request.
                .Filter = New IntacctAPI.ListFilter().BeginLogical(IntacctAPI.ListFilter.LogicalOperators.OrOp) _
                        .AddExpression("transdefid", IntacctAPI.ListFilter.ExpressionOperators.EqualTo, IXVILOR_IN) _
                        .AddExpression("transdefid", IntacctAPI.ListFilter.ExpressionOperators.EqualTo, IXVILOR_OUT) _
                        .EndLogical()
            End With
            ' Errors reported by the service propagate from here as IntacctResponseException.
            Dim transDefs As List(Of IntacctAPI.TransactionDef) = GetIntacctResponse(Of IntacctAPI.TransactionDefListResponse)(getTransDefList).Defs
            ' True only when exactly two definitions come back. With just one present the result
            ' is false and the query repeats on the next call.
            _transactionDefsFound = transDefs.Count = 2
        End If

        Return _transactionDefsFound
    End Function
End Class
