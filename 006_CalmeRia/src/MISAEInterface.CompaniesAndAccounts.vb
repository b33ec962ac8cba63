Imports System.Data.SqlClient
Imports Infragistics.Win.UltraWinGrid
Imports CalmeRia.MISAEInterface
Imports IxviLor.ClientGlobals
Imports System.Linq
Imports System.Text

Partial Public Class MISAEInterface
    Inherits MIAccountingInterface

    'Views

    ''' <summary>
    ''' Returns the IDs of the organizations the session reports. On any exception it reports the
    ''' error, shows it and returns Nothing rather than an empty list.
    ''' </summary>
    Public Overrides Function GetCompanies() As ArrayList
        Dim companies As ArrayList = New ArrayList()
        Dim sCmp As String = SAE_VERSION
        Try
            Dim accpacCompanies As Object

            accpacSession = FetchAccpacClass("ACCPAC.Advantage.Session", Nothing)

            accpacSession.Init("", "AS", "AS1000", sCmp)

            'sCmp should return back the version that was loaded, if it is a different version then what we passed, then we load same version again with the original version
            If sCmp.Substring(0, 2) <> accpacSession.ACCPACVersionMajor & accpacSession.ACCPACVersionMinor Then
                ' If the session reports major "6" and minor "1", sCmp becomes "61A" and Init runs
                ' a second time with it; if they read "5" and "3", the first two characters match
                ' and no second Init happens.
                sCmp = accpacSession.ACCPACVersionMajor & accpacSession.ACCPACVersionMinor & "A"
                accpacSession.Init("", "AS", "AS1000", sCmp)
            End If

            accpacCompanies = accpacSession.Organizations
            For Each accpacCompany As Object In accpacCompanies
                ' Organizations of type System or lower are skipped, so only types greater than
                ' System count as companies.
                If accpacCompany.Type > OrganizationType.System Then
                    companies.Add(accpacCompany.ID)
                End If
            Next
            Return companies
        Catch ex As Exception
            ReportSAEError(ex)
            MessageBox.Show(ex.Message, "", MessageBoxButtons.OK, MessageBoxIcon.Error)
            accpacSession = Nothing
            ' Any errors gathered in errTable are shown to the user before Nothing is returned.
            MIShowErrors.CheckForErrors(errTable, "", True, False, "")
            Return Nothing
        Finally
            ' Finally also runs after the Return on success, so the session is released before the
            ' caller gets the list, which holds only ID values.
            If accpacSession IsNot Nothing Then
                accpacSession.Dispose()
            End If
            accpacSession = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Only the text before the first '|' is kept, so "SO12|3" gives "SO12" and a reference with no
    ''' '|' comes back whole; soLineNum and includeLineNum do not change the result.
    ''' </summary>
    Public Overrides Function DisplayableSalesOrderRef(ByVal soId As String, ByVal soLineNum As Integer, ByVal includeLineNum As Boolean) As String
        'in Saint there are 2 different types of SO references.  I combine them into 1 for MI
        Return soId.Split("|"c)(0)
    End Function

    ''' <summary>
    ''' These overrides give fixed answers about which features this link supports; none of them
    ''' depend on the session or the chosen company.
    ''' </summary>
    Public Overrides Function CanReadCustomers() As Boolean
        Return True
    End Function

    Public Overrides Function CanSpecifySOLines() As Boolean
        Return True
    End Function

    Public Overrides Function NeedsCredentials() As Boolean
        Return True
    End Function

    Public Overrides Function CanBrowseCompanyFile() As Boolean
        Return False
    End Function

    Public Overrides Function CanSelectCompanyFromList() As Boolean
        Return True
    End Function

    Public Overrides Function CanReadInventoryMaxLevel() As Boolean
        Return True
    End Function

    Public Overrides Function CanReadInventoryMinLevel() As Boolean
        Return True
    End Function

    Public Overrides Function CanReadInventoryReorderLevel() As Boolean
        Return True
    End Function

    Public Overrides Function CanReadInventoryOnSalesOrderLevel() As Boolean
        Return True
    End Function

    Public Overrides Function CanReadInventoryProjectedLevel() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' The configuration key under which the selected company is stored.
    ''' </summary>
    Public Overrides Function ConfigFileCompanySettingName() As String
        Return "SAECompanyFile"
    End Function

    Public Overrides Function CanSpecifySalesLocation(Optional ByVal isWebApp As Boolean = False) As Boolean
        Return True
    End Function

    Public Overrides Function CanSpecifySalesOrderItemLocations() As Boolean
        Return True
    End Function

    Public Overrides Function CanInvoiceTaxes() As Boolean
        Return True
    End Function

    Public Overrides Function CanReadSalesEstimates() As Boolean
        Return True
    End Function

    Public Overrides Function CanRedirectFiscalPeriod() As Boolean
        Return True
    End Function

    Public Overrides Function CanDoSLTPreAssignment() As Boolean
        Return True
    End Function

    Public Overrides Function CanAssignSerialNumbers() As Boolean
        Return True
    End Function

    Public Overrides Function CanAssignLotNumbers() As Boolean
        Return True
    End Function

    Public Overrides Function CanGetInvoiceDueDate() As Boolean
        Return True
    End Function

    Public Overrides Function RequiresSLTRangeFlag() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Each distinct acctId is collected first and then checked once, so an account used by many
    ''' rows produces a single TransAccountMissing error.
    ''' </summary>
    Private Sub SAECheckTransAccounts(ByRef procTable As DataTable)
        Dim transacctval As ArrayList = New ArrayList
        For Each myRow As DataRow In procTable.Rows
            If Not transacctval.Contains(myRow("acctId")) Then
                transacctval.Add(myRow("acctId"))
            End If
        Next
        For Each acctNum As String In transacctval
            If Not CheckAccountExists(acctNum, Nothing) Then
                InsertErrRow(errTable, 1, "", MIUtils.MessageReplace(rmLocal, "TransAccountMissing", {acctNum}), 0, "", "", False)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Initializes the account view, sets the ACCTID key and asks whether that record exists;
    ''' accountName plays no part in the lookup. Any exception is reported and the result stays
    ''' False, so the account counts as missing.
    ''' </summary>
    Friend Overrides Function CheckAccountExists(ByVal accountNum As String, ByVal accountName As String) As Boolean
        Dim bFoundCode As Boolean = False
        Try
            OpenView(mGLAMF, "GL0001", True)
            mGLAMF.Init()
            mGLAMF.Fields.FieldByName("ACCTID").SetValue(accountNum, False)
            bFoundCode = mGLAMF.Exists
        Catch ex As Exception
            ReportSAEError(ex)
        End Try
        Return bFoundCode
    End Function

    ''' <summary>
    ''' The array sizes match the views composed below: seven for mGLAMF and one for the views
    ''' composed back to it.
    ''' </summary>
    Protected Overrides Sub CreateAccount(ByVal acctNum As String, ByVal acctName As String, ByVal sbmAcctType As gGLAcctTypes)

        'has to be initted properly
        Dim cmpList As Array = CreateAccpacCmpList(7)
        Dim bskparams As Array = CreateAccpacCmpList(1)

        ' An account that already exists returns at once, so the same rows can be passed again
        ' without creating duplicates.
        If CheckAccountExists(acctNum, acctName) Then
            Exit Sub
        End If

        Try
            Dim accountBreakdown As String
            Dim accountType As String
            Dim accountSubType As String

            ' Check on the segments
            If acctNum.Length > 45 Then
                InsertErrRow(errTable, 1, "", MIUtils.MessageReplace(rmLocal, "SAEAccountNumberTooLong", {acctNum}), 0, "", "", False)
            End If
            If acctName.Length > 60 Then
                InsertErrRow(errTable, 1, "", MIUtils.MessageReplace(rmLocal, "SAEAccountNameTooLong", {acctName}), 0, "", "", False)
            End If

            'Open GLAMF views and do basic initializations
            OpenView(mGLAMF, "GL0001", True)
            OpenView(mGLABRX, "GL0023", True)
            OpenView(mGLAMFO, "GL0400", True)
            OpenView(mGLAMFTO, "GL0401", True)
            OpenView(mGLFISC, "GL0003", True)
            OpenView(mGLAIS, "GL0004", True)
            OpenView(mGLAVC, "GL0012", True)
            OpenView(mGLCAS, "GL0107", True)

            ' mGLAMF is composed with these seven views, and four of them are composed back to
            ' mGLAMF through bskparams, so the account header and its related views work as one
            ' set.
            cmpList(0) = mGLFISC
            cmpList(1) = mGLAIS
            cmpList(2) = mGLAVC
            cmpList(3) = mGLABRX
            cmpList(4) = mGLCAS
            cmpList(5) = mGLAMFO
            cmpList(6) = mGLAMFTO

            mGLAMF.Compose(cmpList)
            bskparams(0) = mGLAMF
            mGLAMFO.Compose(bskparams)
            mGLAMFTO.Compose(bskparams)
            mGLCAS.Compose(bskparams)
            mGLAIS.Compose(bskparams)
            mGLABRX.Init()

            'For a General Ledger account, the bulk breakdown should be 000000
            mGLABRX.Browse("ABRKID2 = 000000", True)
            ' If no breakdown matches the filter, an error is logged and no account is created.
            If Not mGLABRX.Fetch(False) Then
                InsertErrRow(errTable, 1, "", rmLocal.GetString("InvalidAccountSegment"), 0, "", "", False)
                Exit Sub
            End If
            ' The first matching breakdown supplies the ABRKID value written to the new account.
            accountBreakdown = mGLABRX.Fields.FieldByName("ACCTBRKID").Value

            mGLAMF.Init()

            'AccountID. Key 1
            mGLAMF.Fields.FieldByName("ACCTID").SetValue(acctNum, True)

            'Always process immediatly
            mGLAMF.Fields.FieldByName("PROCESSCMD").SetValue(1, True)
            ' The key and the process command are set before Process; the description, type,
            ' balance, active switch and breakdown are set after it.
            mGLAMF.Process()

            'Description
            mGLAMF.Fields.FieldByName("ACCTDESC").SetValue(acctName, True)

            'Account Type according to above
            'Account SubType according to above

            Select Case sbmAcctType
                ' Each group of account types maps to a type code and subtype: Income gives "I"
                ' and "2", while any type not listed here, such as FinancialCharge, falls to "I"
                ' and "2".
                Case gGLAcctTypes.Assets, gGLAcctTypes.Equity, gGLAcctTypes.AREstimate, gGLAcctTypes.Liabilities, gGLAcctTypes.CostOfGoods, gGLAcctTypes.Expenses, gGLAcctTypes.FGInventory, gGLAcctTypes.TaxesPayable, gGLAcctTypes.GSTReceivable, gGLAcctTypes.GSTPayable
                    accountType = "B"
                    accountSubType = "1"
                Case gGLAcctTypes.CreditCard, gGLAcctTypes.LongTermDebt, gGLAcctTypes.CCReceivable, gGLAcctTypes.FixedAssets
                    accountType = "B"
                    accountSubType = "2"
                Case gGLAcctTypes.Income
                    accountType = "I"
                    accountSubType = "2"
                Case gGLAcctTypes.SalesDisc, gGLAcctTypes.COGSDisc, gGLAcctTypes.ExpenseDisc
                    accountType = "I"
                    accountSubType = "1"
                Case Else
                    accountType = "I"
                    accountSubType = "2"
            End Select

            ' The subtype chosen above is written to the ACCTBAL field.
            mGLAMF.Fields.FieldByName("ACCTTYPE").SetValue(accountType, True)

            'AccountBalance. Above
            mGLAMF.Fields.FieldByName("ACCTBAL").SetValue(accountSubType, True)

            'ActiveSwitch
            mGLAMF.Fields.FieldByName("ACTIVESW").SetValue(1, True)

            'Breakdown formatID
            mGLAMF.Fields.FieldByName("ABRKID").SetValue(accountBreakdown, True)

            ' Errors from Insert, or from any earlier step in the Try, are caught and reported
            ' here and not rethrown, so the caller's catch does not see them.
            mGLAMF.Insert()

        Catch ex As Exception
            ReportSAEError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Logs on if needed, creates accounts for the selected grid rows marked missing, and logs off
    ''' only if this call logged on. If the logon fails, errTable is returned without changes.
    ''' </summary>
    Public Overrides Function CreateAccounts(ByVal acctGrid As UltraGrid, ByRef useXFC As MIAccountingInterface) As DataTable
        ' Log On
        Dim mustLogOff As Boolean = False
        If Not IsLoggedOn() Then
            If Not LogOn(False, False) Then
                Return errTable
            Else
                mustLogOff = True
            End If
        End If

        ' Add AccountingAccounts
        For Each theRow As UltraGridRow In acctGrid.Selected.Rows
            ' Only selected rows whose issue text equals the localized accountMissing string are
            ' created; the type cell is converted to Integer and passed as the account type.
            If (theRow.Cells("issue").Value = rmLocal.GetString("accountMissing")) Then
                Try
                    CreateAccount(CStr(theRow.Cells("acctId").Value), _
                              CStr(theRow.Cells("name").Value), _
                              CInt(theRow.Cells("type").Value))
                Catch ex As Exception
                    MessageBox.Show(MIUtils.MessageReplace(rmLocal, "errorAddingAccount", {CStr(theRow.Cells("acctId").Value & " " & theRow.Cells("name").Value), ex.Message}), "", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
            End If
        Next
        ' A session that was already open before the call is left open for the caller.
        If mustLogOff Then
            LogOff(False)
        End If
        Return errTable
    End Function

    ''' <summary>
    ''' Returns FinancialCharge whatever accounting type string is passed in.
    ''' </summary>
    Public Overrides Function GetSBMAccountType(ByVal accountingAccountType As String) As gGLAcctTypes
        Return gGLAcctTypes.FinancialCharge
    End Function

    Public Overrides Sub AddLedgerEntry(ByVal memo As String, ByVal creditAccountName As String, ByVal creditAmount As Decimal, ByVal debitAccountName As String, ByVal debitAmount As Decimal, ByVal tranDate As Date)

    End Sub

End Class
