Imports CalmeRia.MIAccountingUtils
Imports System.ServiceModel
Imports System.Linq
Imports IxviLor
Imports CM = Simply.ConnectionManagerServiceClient
Imports CalmeRia.MIAccountingInterface

Partial Public Class MIIntacctInterface
    Inherits MIAccountingInterface

#Region "Class variables"
#End Region

#Region "Accounts"

    ''' <summary>
    ''' Reads the account list (the request is built with 1000) and needs both number and title
    ''' to match, ignoring case: "4000"/"sales" matches "4000"/"Sales", but "4000"/"Revenue"
    ''' does not. A service error is logged and the result stays False.
    ''' </summary>
    Friend Overloads Overrides Function CheckAccountExists(ByVal acctNum As String, ByVal accountName As String) As Boolean
        CheckAccountExists = False

        Try
            Dim getGlAccountList As New IntacctAPI.GetGLAccountList(1000)
            ' Passing 0 here is the same second argument every service call in this file uses.
            Dim acctList = GetIntacctResponse(Of IntacctAPI.GLAccountList)(getGlAccountList, 0)
            For Each acct In acctList.Accounts
                If acct.AccountNumber.ToLower = acctNum.ToLower AndAlso acct.Title.ToLower = accountName.ToLower Then
                    CheckAccountExists = True
                    Exit For
                End If
            Next
        Catch ex As IntacctAPI.IntacctResponseException
            logErrors(ClientGlobals.MIUtils.MessageReplace(rmLocal, "getIntacctObjectError", {"account " & acctNum}), ex.Errors)
        End Try

    End Function

#End Region

#Region "Customers"
    ''' <summary>
    ''' Looks the customer up with a filter on the service side and asks only for the name
    ''' field. Any returned row counts as a match, and a service error is logged and treated as
    ''' not found.
    ''' </summary>
    Public Overrides Function CheckCustomerExists(ByVal customerName As String) As Boolean
        Dim customerNameFilter = New IntacctAPI.ListFilter
        With customerNameFilter
            .AddExpression("name", IntacctAPI.ListFilter.ExpressionOperators.EqualTo, customerName)
        End With

        Dim custList As New IntacctAPI.GetCustomerList(New String() {"name"})
        custList.Filter = customerNameFilter

        Try
            If GetIntacctResponse(Of IntacctAPI.CustomerListResponse)(custList, 0).Customers.Count > 0 Then
                CheckCustomerExists = True
            Else
                CheckCustomerExists = False
            End If
        Catch ex As IntacctAPI.IntacctResponseException
            logErrors(ClientGlobals.MIUtils.MessageReplace(rmLocal, "getIntacctObjectError", {"customer " & customerName}), ex.Errors)
            CheckCustomerExists = False
        End Try
    End Function
#End Region

#Region "Items"
    ''' <summary>
    ''' Returns False for every input.
    ''' </summary>
    Friend Overrides Function CheckItemExists(ByVal sbmItem As String, ByVal salesItem As String) As Boolean
        'Item exist check is performed during SLT check
        Return False
    End Function


#End Region

#Region "Vendors"
    ''' <summary>
    ''' Returns the first vendor whose name or vendor ID equals the text, or Nothing when there
    ''' is no match or the service reports an error. For example, "ACME" finds a vendor named
    ''' ACME or one whose ID is ACME. If two records match, the service's order decides which
    ''' one is used.
    ''' </summary>
    Public Function GetVendor(ByVal nameOrID As String) As IntacctAPI.Vendor
        Dim vendorMatch As IntacctAPI.Vendor = Nothing

        Dim getVendorList As New IntacctAPI.GetVendorList
        Dim nameFilter As New IntacctAPI.ListFilter
        'if they didn't set a vendor id and we display it as name then use it
        With nameFilter
            ' The two equality tests are wrapped in an Or group, so a match on either field is
            ' enough.
            .BeginLogical(IntacctAPI.ListFilter.LogicalOperators.Or)
            .AddExpression("name", IntacctAPI.ListFilter.ExpressionOperators.EqualTo, nameOrID)
            .AddExpression("vendorid", IntacctAPI.ListFilter.ExpressionOperators.EqualTo, nameOrID)
            .EndLogical()
        End With
        getVendorList.Filter = nameFilter

        Try
            Dim vendList = GetIntacctResponse(Of IntacctAPI.VendorListResponse)(getVendorList, 0).Vendors
            If vendList.Count > 0 Then
                vendorMatch = vendList(0)
            End If
        Catch ex As IntacctAPI.IntacctResponseException
            logErrors(ClientGlobals.MIUtils.MessageReplace(rmLocal, "getIntacctObjectError", {"vendor " & nameOrID}), ex.Errors)
            ' The error path returns Nothing directly, skipping the assignment at the end.
            GetVendor = Nothing
            Exit Function
        End Try

        GetVendor = vendorMatch
    End Function

    ''' <summary>
    ''' Because GetVendor returns Nothing on a service error too, a lookup failure reads as a
    ''' missing vendor.
    ''' </summary>
    Public Overrides Function CheckVendorExists(ByVal vendorName As String) As Boolean
        Return (GetVendor(vendorName) IsNot Nothing)
    End Function
#End Region

    ''' <summary>
    ''' Compares the item's tracking here with its tracking in Intacct, adds a message to
    ''' errTable for each mismatch, and returns False. If GetSalesItem finds nothing, no check
    ''' runs and True is returned. For example, a lot-tracked item that is serial-tracked in
    ''' Intacct gives False with the "not lot" message.
    ''' </summary>
    Public Overrides Function CheckSalesItemSLTMode(sbmItemId As String, sbmItemTrack As IxviLor.Globals.gItemTrack, salesItem As String, Optional showErrors As Boolean = True) As Boolean
        ' Starts True, so a missing sales item, or a tracking value other than the three
        ' handled below, passes the check.
        Dim exist As Object = True

        If GetSalesItem(salesItem) IsNot Nothing Then
            Try
                Dim itemTracking As Tracking = GetSalesItemTracking(salesItem)

                ' Bin tracking is rejected before the local tracking is looked at, whatever
                ' that value is.
                If itemTracking = MIIntacctInterface.Tracking.Bin Then
                    exist = False
                    InsertErrRow(errTable, 0, "", "Sales items that are bin-tracked in Intacct are not supported.", 0, "", "", False)
                Else
                    Select Case sbmItemTrack
                        Case IxviLor.Globals.gItemTrack.Lot
                            exist = (itemTracking = MIIntacctInterface.Tracking.Lot)
                            If Not exist Then
                                InsertErrRow(errTable, 0, "", ClientGlobals.MIUtils.MessageReplace(rmLocal, "errorItemTrackedStatus", {"not lot"}), 0, "", "", False)
                            End If
                        Case IxviLor.Globals.gItemTrack.serial
                            exist = (itemTracking = MIIntacctInterface.Tracking.Serial)
                            If Not exist Then
                                InsertErrRow(errTable, 0, "", ClientGlobals.MIUtils.MessageReplace(rmLocal, "errorItemTrackedStatus", {"not serial"}), 0, "", "", False)
                            End If
                        Case IxviLor.Globals.gItemTrack.none
                            exist = (itemTracking = MIIntacctInterface.Tracking.None)
                            If Not exist Then
                                InsertErrRow(errTable, 0, "", ClientGlobals.MIUtils.MessageReplace(rmLocal, "errorItemTrackedStatus", {"serial or lot"}), 0, "", "", False)
                            End If
                    End Select
                End If
            Catch ex As Exception
                exist = False
                InsertErrRow(errTable, 0, "", ex.Message, 0, "", "", False)
            Finally
                ' Sits in Finally so collected errors are shown even when an exception message
                ' was just added.
                If showErrors Then ClientGlobals.MIShowErrors.CheckForErrors(errTable, "", True, False, "")
            End Try
        End If

        Return exist
    End Function

    Public Overrides Function CanAssignSerialNumbers() As Boolean
        Return True
    End Function

    Public Overrides Function CanAssignLotNumbers() As Boolean
        Return True
    End Function

    Public Overrides Function CanDoSLTPreAssignment() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Fixed key for this integration's company setting in the configuration file.
    ''' </summary>
    Public Overrides Function ConfigFileCompanySettingName() As String
        Return "IntacctCompanyFile"
    End Function

#Region "Creating Objects"

#Region "Accounts"
    ''' <summary>
    ''' The base override always checks for an existing account first.
    ''' </summary>
    Protected Overrides Sub CreateAccount(ByVal acctNum As String, ByVal acctName As String, ByVal sbmAcctType As IxviLor.Globals.gGLAcctTypes)
        CreateAccount(acctNum, acctName, sbmAcctType, True)
    End Sub

    ''' <summary>
    ''' Creates the account only if errTable holds no errors yet and, when checkExists is True,
    ''' no account with the same number and title exists. Liability, payable, equity and income
    ''' accounts are created with a credit normal balance, all others with a debit one.
    ''' </summary>
    Protected Overloads Sub CreateAccount(ByVal acctNum As String, ByVal acctName As String, ByVal sbmAcctType As IxviLor.Globals.gGLAcctTypes, checkExists As Boolean)
        Dim exists As Object = False
        Try
            If checkExists Then exists = CheckAccountExists(acctNum, acctName)
            ' The error check runs before anything is created, so an earlier error row stops
            ' creation of this account.
            If Not ClientGlobals.MIShowErrors.CheckForErrors(errTable, rmLocal.GetString("errorCreatingAccount"), True, False, "") AndAlso Not exists Then
                Dim cat = ConvertToIntacctCategory(sbmAcctType)
                Dim balance = If({IntacctAPI.AccountType.Liability, IntacctAPI.AccountType.AccountsPayable, IntacctAPI.AccountType.Equity, IntacctAPI.AccountType.Income, IntacctAPI.AccountType.OtherIncome}.Contains(cat), IntacctAPI.NormalBalanceType.Credit, IntacctAPI.NormalBalanceType.Debit)
                Dim newAccount As New IntacctAPI.CreateGLAccount(acctNum, acctName, cat, balance)
                ' The category from ConvertToIntacctCategory decides the account type. Only
                ' income statement accounts need a close-to account.
                If newAccount.Account = IntacctAPI.AccountType.IncomeStatement Then
                    If applyCloseToOptionToAll = False Then
                        ' Without existing accounts there is nothing to close to, so an error
                        ' row is added and no account is created.
                        If GetAccounts().Count > 0 Then
                            Using selectCloseToAcctForm = New SelectCloseToAccount(acctName, GetAccounts())
                                selectCloseToAcctForm.ShowDialog()
                                newAccount.CloseToAccountNumber = selectCloseToAcctForm.SelectedAccount
                                If selectCloseToAcctForm.ApplyToAll Then
                                    ' Storing the choice here lets the else branch below apply
                                    ' it to later income statement accounts without showing
                                    ' the dialog.
                                    CloseToAccountNumber = selectCloseToAcctForm.SelectedAccount
                                    applyCloseToOptionToAll = True
                                End If
                            End Using
                        Else
                            InsertErrRow(errTable, 2, "", "Cannot create a new income statement account type without specifying an account to 'close to' and there are no accounts defined in Intacct.", 0, "", "", False)
                            Return
                        End If
                    Else
                        newAccount.CloseToAccountNumber = CloseToAccountNumber
                    End If
                End If
                GetIntacctResponse(Of IntacctAPI.CreateObjectResponse)(newAccount, 0)
            End If
        Catch ex As IntacctAPI.IntacctResponseException
            logErrors(rmLocal.GetString("errorCreatingAccount"), ex.Errors)
        End Try
    End Sub



    ''' <summary>
    ''' Works only on selected grid rows whose issue column holds the account-missing text. It
    ''' skips the existence check because those rows are already known to be missing. It stops
    ''' at the first row after which errTable has any rows, including rows that were there
    ''' before this call, and returns errTable for the caller to show.
    ''' </summary>
    Public Overrides Function CreateAccounts(acctGrid As Infragistics.Win.UltraWinGrid.UltraGrid, ByRef useXFC As MIAccountingInterface) As DataTable
        For Each selRow As Infragistics.Win.UltraWinGrid.UltraGridRow In acctGrid.Selected.Rows
            If selRow.Cells("issue").Value = rmLocal.GetString("accountMissing") Then
                ' a WF account that needs to be added to the General Ledger
                Dim acctName As String = parseAccountName(CType(selRow.Cells("name").Value, String))
                Dim acctId As String = CType(selRow.Cells("acctId").Value, String)
                Dim acctType As IxviLor.Globals.gGLAcctTypes = CType(selRow.Cells("type").Value, IxviLor.Globals.gGLAcctTypes)
                CreateAccount(acctId, acctName, acctType, False)
                If errTable.Rows.Count > 0 Then Exit For
            End If
        Next
        Return errTable
    End Function

#End Region

#Region "Classes"
    ''' <summary>
    ''' Classes have no Intacct counterpart here, so nothing is created.
    ''' </summary>
    Protected Overrides Function CreateClass(ByVal className As String) As Boolean
        Return False 'Nothing to do
    End Function
#End Region

#Region "Orders"


#Region "Bill from Order"
    ''' <summary>
    ''' Checks several things in order before posting: that duplicates are allowed, the user is
    ''' logged on, a bill reference is given, the vendor exists and every account matches. It
    ''' then builds the header from the PO row, adds tax to the lines, creates any missing
    ''' projects for jobs and posts the bill. Failures become rows in errTable, and the status
    ''' display is closed in Finally on every path, including Exit Sub.
    ''' </summary>
    Public Overrides Sub CreatePOBill(ByRef drPOH As DataRow, ByRef procTable As DataTable, ByVal vendorName As String, ByVal memo As String, ByVal txnDate As Date, ByVal dueDate As Date, ByVal billRefId As String, ByRef acctInvoiceOptsCtl As MIAccountingInvoiceOpts, taxAmount As Decimal)
        Try
            ChangeConnectionStatus(ClientGlobals.MIUtils.MessageReplace(rmLocal, "creatingPOBill", {billRefId}), 0)
            ' Logs on silently if needed. If that fails, the IsLoggedOn test below skips the
            ' bill and adds no error row.
            If Not IsLoggedOn Then LogOn(False, False)

            If POBillCanBeCreated(billRefId, GetVendor(vendorName)?.Id) Then
                If IsLoggedOn Then
                    If billRefId.Length > 0 Then
                        Dim vendor As IntacctAPI.Vendor = GetVendor(vendorName)
                        If vendor IsNot Nothing Then
                            ' Make sure all accounts exist
                            If CheckMatchingGLAccounts(procTable, Me).missingAccountsCount = 0 Then
                                Dim bill As New IntacctAPI.POBill(vendor, txnDate) With {
                                    .Due = dueDate,
                                    .PONumber = If(Not IsDBNull(drPOH("pohId")), drPOH("pohId"), String.Empty),
                                    .Currency = If(Not IsDBNull(drPOH("srcCur")), drPOH("srcCur"), String.Empty),
                                    .BaseCurrency = If(Not IsDBNull(drPOH("homeCur")), drPOH("homeCur"), String.Empty),
                                    .ID = billRefId,
                                    .Term = vendor.Term,
                                    .Description = memo,
                                    .ExchangeRate = If(Not IsDBNull(drPOH("rate")), drPOH("rate"), String.Empty)
                                }
                                Dim projects As Dictionary(Of String, IntacctAPI.Project)
                                ' Existing projects keyed by ID. Lines whose job is not a key
                                ' here get a project created below. Duplicate IDs would make
                                ' ToDictionary throw, which the general handler turns into an
                                ' error row.
                                projects = GetIntacctResponse(Of IntacctAPI.ProjectListResponse)(New IntacctAPI.GetProjectList, 0).Projects.ToDictionary(Function(j) j.ID)

                                Dim jobDict As DataTable
                                ' Loads the local job table read-only, only to get job names
                                ' for projects that must be created.
                                Using msc = New IxviLor.Client.MISourceComponent.MISourceComponent()
                                    Dim tbl As New IxviLor.Client.MISourceComponent.MyStructureClass
                                    tbl.TableName = "MIJOBH"
                                    tbl.IsReadOnly = True
                                    msc.ListCollection.Add(tbl)
                                    msc.CreateDataSet(False, False)
                                    jobDict = msc.DS.Tables("MIJOBH")
                                End Using

                                ' Runs only when the poTaxSw option is off and there is tax.
                                ' The tax is spread by each line's share of the total source
                                ' amount. For example, source amounts 60 and 40 with tax 10
                                ' give a rate of 0.1, so srcTaxAmount is 6 and 4, and the home
                                ' taxAmount is the home amount times the same rate.
                                If (Not ClientGlobals.MIConfigManager.Options("poTaxSw")) AndAlso (taxAmount <> 0) Then
                                    Dim totalAmount As Decimal
                                    For Each Row As DataRow In procTable.Rows
                                        totalAmount += Row.Item("srcAmount")
                                    Next
                                    Dim percentage As Decimal = taxAmount / totalAmount
                                    For Each Row As DataRow In procTable.Rows
                                        Row.Item("taxAmount") = Row.Item("amount") * percentage
                                        Row.Item("srcTaxAmount") = Row.Item("srcAmount") * percentage
                                    Next
                                End If

                                Dim lineItems As New List(Of IntacctAPI.POBill.Item)
                                For Each row As DataRow In procTable.Rows
                                    ' A project is created only for a job ID that Intacct
                                    ' lacks. Adding it to projects after success keeps later
                                    ' lines with the same job from creating it again.
                                    If Not IsDBNull(row("jobId")) AndAlso Not projects.ContainsKey(row("jobId")) Then
                                        'CreateJob
                                        Dim foundProjects As DataRow() = jobDict.Select("jobId = '" & Replace(CStr(row("jobId")), "'", "''") & "'") ' Get job name
                                        If foundProjects.Length > 0 Then
                                            Dim proj As New IntacctAPI.Project(row("jobId"), foundProjects(0)("jobName"), IntacctAPI.Project.ProjectCategories.Job)
                                            Dim projResp = GetIntacctResponse(Of IntacctAPI.CreateObjectResponse)(New IntacctAPI.CreateProject(proj), 0)
                                            If Not projResp.HasError Then
                                                projects.Add(proj.ID, proj)
                                            Else
                                                logErrors(ClientGlobals.MIUtils.MessageReplace(rmLocal, "errorCreatingJob", {row("jobId")}),
                                                          projResp.Errors)
                                            End If
                                        Else
                                            ' A job missing from the local table adds an error
                                            ' row. The loop goes on, but the check after the
                                            ' loop then stops the bill from being posted.
                                            InsertErrRow(errTable, 0, "", ClientGlobals.MIUtils.MessageReplace(rmLocal, "errorCreatingJob", {row("jobId")}), 0, "", "", False)
                                        End If
                                    End If

                                    Dim memoStr As String
                                    ' Lines with an item ID get the item memo with item and
                                    ' description. Other lines get the shorter misc memo. A
                                    ' non-empty comment is appended after " : ".
                                    If Not IsDBNull(row("itemId")) AndAlso Not String.IsNullOrEmpty(row("itemId")) Then
                                        memoStr = ClientGlobals.MIUtils.MessageReplace(rmLocal, "memoBillItem", {drPOH("pohId"), row("poLine"), row("qtyPOUnits"), row("uOfM"), row("itemId"), row("descr")})
                                    Else
                                        memoStr = ClientGlobals.MIUtils.MessageReplace(rmLocal, "memoBillMiscItem", {drPOH("pohId"), row("poLine"), row("qtyPOUnits"), row("uOfM")})
                                    End If
                                    If Not IsDBNull(row("comment")) AndAlso Not String.IsNullOrEmpty(row("comment")) Then
                                        memoStr &= " : " & row("comment")
                                    End If

                                    ' The line amount is the source amount plus its share of
                                    ' tax, rounded to 2 places. In the example above the lines
                                    ' post as 66.00 and 44.00.
                                    Dim item As New IntacctAPI.POBill.Item(row("acctId"), Math.Round(row("srcAmount") + row("srcTaxAmount"), 2)) With {
                                        .Job = If(Not IsDBNull(row("jobId")), row("jobId"), String.Empty),
                                        .Vendor = vendor,
                                        .Memo = memoStr
                                    }

                                    lineItems.Add(item)
                                Next

                                ' Any error row, from this loop or from earlier, stops the
                                ' bill from being posted. Projects already created stay in
                                ' Intacct.
                                If errTable.Rows.Count > 0 Then Exit Sub

                                bill.Items = lineItems

                                ' A response error is logged here, while an
                                ' IntacctResponseException goes to the first Catch.
                                Dim resp = GetIntacctResponse(Of IntacctAPI.CreateObjectResponse)(New IntacctAPI.CreatePOBill(bill), 0)

                                If resp.HasError Then
                                    logErrors(ClientGlobals.MIUtils.MessageReplace(rmLocal, "errorCreatingPOBill", {billRefId}),
                                              resp.Errors)
                                End If
                            Else
                                ' One or more GL accounts from procTable are not matched, so
                                ' the bill is not built.
                                InsertErrRow(errTable, 1, "", rmLocal.GetString("accountMissing"), 0, "", "", False)
                            End If
                        Else
                            InsertErrRow(errTable, 1, "", ClientGlobals.MIUtils.MessageReplace(rmLocal, "vendorNotExist", {vendorName}), 0, "", "", False)
                        End If 'End If vendor isn't nothing
                    Else
                        InsertErrRow(errTable, 1, "", rmLocal.GetString("err.NoInvoiceDocumentNumber"), 0, "", "", False)
                    End If
                End If
            Else
                ' A bill with this number already exists for the vendor, and the AP settings
                ' do not allow duplicates.
                InsertErrRow(errTable, 1, "", ClientGlobals.MIUtils.MessageReplace(rmLocal, "POBillExistsAndDuplicateNumbersNotAllowed", {billRefId, vendorName}), 0, "", "", False)
            End If
        Catch ex As IntacctAPI.IntacctResponseException
            logErrors(ClientGlobals.MIUtils.MessageReplace(rmLocal, "createIntacctObjectError", {"PO bill"}),
                      ex.Errors)
        Catch ex As Exception
            InsertErrRow(errTable, 0, "", ClientGlobals.MIUtils.MessageReplace(rmLocal, "errorCreatingPOBill", {billRefId}), 0, ex.Message, "", False)
        Finally
            CloseConnectionStatus()
        End Try

    End Sub


#End Region

#End Region

#End Region

    ''' <summary>
    ''' Gives the caller the Intacct-specific invoice options control, tied to this interface.
    ''' </summary>
    Public Overrides Function CreateInvoiceOptionsUI() As MIAccountingInvoiceOpts
        Return New MIIntacctInvoiceOpts(Me)
    End Function

    ''' <summary>
    ''' Searches for bills with this bill number and vendor ID. If none is found, the bill can
    ''' be created. If one exists, the AP company preferences decide: only a WARNDUPLICATE value
    ''' of 0 allows the duplicate. A missing key or any other value blocks it, so "0" gives True
    ''' while "1" gives False.
    ''' </summary>
    Private Function POBillCanBeCreated(ByVal poNumber As String, ByVal vendorID As String) As Boolean

        Dim bills As New IntacctAPI.GetPOBillList(Integer.MaxValue)
        Dim searchFilter As New IntacctAPI.ListFilter
        searchFilter.AddExpression("billno", IntacctAPI.ListFilter.ExpressionOperators.EqualTo, poNumber)
        searchFilter.AddExpression("vendorid", IntacctAPI.ListFilter.ExpressionOperators.EqualTo, vendorID)
        bills.Filter = searchFilter
        Dim POBill = (From PO In GetIntacctResponse(Of IntacctAPI.POBillListResponse)(bills, 0).Bills).FirstOrDefault

        If POBill IsNot Nothing Then
            Dim accountsPayableSettings = GetIntacctResponse(Of IntacctAPI.CompanyPrefsResponse)(New IntacctAPI.GetCompanyPrefs("AP"), 0).Preferences
            ' CByte throws on a value that is not numeric. CreatePOBill's general handler then
            ' records that as an error row.
            If accountsPayableSettings.ContainsKey("WARNDUPLICATE") AndAlso CByte(accountsPayableSettings("WARNDUPLICATE")) = 0 Then
                'Duplicate checking is off so we can add the bill
                Return True
            Else
                'Duplicate checking is on so we cannot add the bill
                Return False
            End If
        Else
            Return True
        End If
    End Function

End Class
