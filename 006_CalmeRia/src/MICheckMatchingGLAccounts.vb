''' <summary>
''' A form that lists accounts which are missing or unusable in the accounting system's chart of
''' accounts. Each constructor picks a source of accounts, rebuilds missingDT, runs the matching
''' check and stores the row count in missingAccountsCount. Callers read the public fields after
''' construction, and the same check runs again after accounts are created.
''' </summary>
Public Class MICheckMatchingGLAccounts

#Region "Public Properties"
    Public selectedAccountName As String
    Public selectedAccountNumber As String
    ''' <summary>
    ''' Stays -1 when no check ran, as when the form is hosted by the designer. Afterwards it is the
    ''' number of issue rows. A failed logon also leaves 0 rows, so check loginFailed before reading
    ''' 0 as "all accounts match".
    ''' </summary>
    Public missingAccountsCount As Integer = -1
    ''' <summary>
    ''' Set only when this form owns the interface and LogOn fails; the check then stops before
    ''' adding any rows.
    ''' </summary>
    Public loginFailed As Boolean = False
#End Region

#Region "Protected Properties"
    ''' <summary>
    ''' Taken from the accounting interface. It must be set before CreateIssuesTable runs, because
    ''' column captions and issue texts come from it.
    ''' </summary>
    Protected rmLocal As Resources.ResourceManager
    Protected rmCommon As Resources.ResourceManager
    Protected acctXfc As MIAccountingInterface
    ''' <summary>
    ''' Stays Nothing when accounts come from account sets. The create handler uses that to decide
    ''' which check to run again, so the hashtable paths keep it in this field.
    ''' </summary>
    Protected accountsToCheck As Hashtable = Nothing
    ''' <summary>
    ''' One row per reported account. It is bound to accountsGrid, and AlreadyFound reads it to skip
    ''' ids already listed.
    ''' </summary>
    Protected missingDT As DataTable
    ''' <summary>
    ''' True when the form created its own interface. It then logs on and off around each check and
    ''' on close; with a caller's interface, no logon or logoff is done here.
    ''' </summary>
    Protected ownXFC As Boolean = True
    ''' <summary>
    ''' Holds the designer text of infoLabel, so each run sets the label to this text plus the
    ''' current count rather than appending to an older count.
    ''' </summary>
    Protected infoLabelCaption As String
#End Region

    ''' <summary>
    ''' Default cap on each colon-separated segment of an account name, not on the whole name.
    ''' </summary>
    Const _qbMaxAccountNameLength As UInt16 = 31

#Region "Validate Account functions"

    ''' <summary>
    ''' Parameterless form: checks every account used by the account sets in MIACCT and adds the
    ''' set, usage and account columns to the grid.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' All data work is skipped when the form is hosted by the designer, so no accounting
        ' interface is created there.
        If (IxviLor.ClientGlobals.MIUtils.RunningInDesignMode() = False) Then
            infoLabelCaption = infoLabel.Text
            ' Create the Accounting Interface -- uses the Active file to get Company Info
            acctXfc = MIAccountingInterface.CreateAccountingInterface
            If (Not (acctXfc Is Nothing)) Then
                rmLocal = acctXfc.rmLocal
            End If
            If (Not (acctXfc Is Nothing)) Then
                companyName.Text = acctXfc.companyFileName
            End If
            ' True adds the setId, setName and usage columns. The account-set check writes to
            ' them, and writing to a missing column would fail.
            CreateIssuesTable(True)
            ' The account-set check takes the name cap as a parameter; here it gets the default.
            CheckMatchingAccounts(_qbMaxAccountNameLength)
            If (Not missingDT Is Nothing) Then
                missingAccountsCount = missingDT.Rows.Count
            End If
        End If
    End Sub

    ''' <summary>
    ''' Form for subledger data. Accounts come from the ProcTbl1 table, with each account's type
    ''' supplied by the data.
    ''' </summary>
    Public Sub New(ByRef subledgerDS As DataSet, Optional ByRef useXFC As MIAccountingInterface = Nothing)
        MyBase.New()
        ' The company name and rmLocal come from this new interface even when useXFC is passed;
        ' useXFC only replaces acctXfc afterward.
        acctXfc = MIAccountingInterface.CreateAccountingInterface
        If (Not (acctXfc Is Nothing)) Then
            rmLocal = acctXfc.rmLocal
        End If
        InitializeComponent()
        infoLabelCaption = infoLabel.Text
        If (Not (acctXfc Is Nothing)) Then
            companyName.Text = acctXfc.companyFileName
        End If
        If (Not useXFC Is Nothing) Then
            acctXfc = useXFC
        End If
        ' A passed-in interface is treated as the caller's session, so this form will not log it
        ' on or off.
        ownXFC = (useXFC Is Nothing)
        ' Without account-set columns, rows from this path carry only issue, acctId, name and
        ' type.
        CreateIssuesTable()
        CheckMatchingAccounts(subledgerDS)
        If (Not missingDT Is Nothing) Then
            missingAccountsCount = missingDT.Rows.Count
        End If
    End Sub

    ''' <summary>
    ''' Form for a table with acctId and acctName columns. The values carry no type, so a missing
    ''' account's type is looked up in MIGLACCT.
    ''' </summary>
    Public Sub New(ByRef procTbl As DataTable, Optional ByRef useXFC As MIAccountingInterface = Nothing)
        MyBase.New()
        acctXfc = MIAccountingInterface.CreateAccountingInterface
        If (Not (acctXfc Is Nothing)) Then
            rmLocal = acctXfc.rmLocal
        End If
        InitializeComponent()
        infoLabelCaption = infoLabel.Text
        If (Not (acctXfc Is Nothing)) Then
            companyName.Text = acctXfc.companyFileName
        End If
        If (Not useXFC Is Nothing) Then
            acctXfc = useXFC
        End If
        ownXFC = (useXFC Is Nothing)
        CreateIssuesTable()
        CheckMatchingAccounts(procTbl)
        If (Not missingDT Is Nothing) Then
            missingAccountsCount = missingDT.Rows.Count
        End If
    End Sub

    ''' <summary>
    ''' Form that checks one account. It is keyed by name with the bare id as its value, so the type
    ''' lookup runs if the account is missing.
    ''' </summary>
    Public Sub New(ByVal acctId As String, _
                    ByVal acctName As String, _
                    Optional ByRef useXFC As MIAccountingInterface = Nothing)
        MyBase.New()
        acctXfc = MIAccountingInterface.CreateAccountingInterface
        If (Not (acctXfc Is Nothing)) Then
            rmLocal = acctXfc.rmLocal
        End If
        InitializeComponent()
        infoLabelCaption = infoLabel.Text
        If (Not (acctXfc Is Nothing)) Then
            companyName.Text = acctXfc.companyFileName
        End If
        If (Not useXFC Is Nothing) Then
            acctXfc = useXFC
        End If
        ownXFC = (useXFC Is Nothing)
        accountsToCheck = New Hashtable
        accountsToCheck.Add(acctName, acctId)
        CreateIssuesTable()
        CheckMatchingAccounts(accountsToCheck)
        If (Not missingDT Is Nothing) Then
            missingAccountsCount = missingDT.Rows.Count
        End If
    End Sub

    ''' <summary>
    ''' Replaces missingDT with an empty table, adds columns whose captions come from table
    ''' definitions, binds it to the grid and styles each column. If the chart-of-accounts source
    ''' has no MIGLACCT table, an error is recorded and shown, and missingDT is left without
    ''' columns.
    ''' </summary>
    Private Sub CreateIssuesTable(Optional ByVal forAcctSets As Boolean = False)
        missingDT = New DataTable
        ' Retrieve and open sources
        If (MiSourceComponent1.DS Is Nothing OrElse MiSourceComponent1.DS.Tables("MIGLACCT") Is Nothing) Then
            ' The error goes into acctXfc.errTable, so CheckForErrors just below sees it and the
            ' column setup is skipped.
            MIAccountingInterface.InsertErrRow(acctXfc.errTable, 0, "", rmLocal.GetString("errorRetrievingChartOfAccountsTable"), 0, "", "", False)
        End If
        If (IxviLor.ClientGlobals.MIShowErrors.CheckForErrors(acctXfc.errTable, Me.Text, True, False, "")) Then
            ' Do not even try...
        Else
            ' Definition rows are indexed by the column's ordinal in the MIGLACCT DataTable. This
            ' relies on both sharing the same column order: if "name" is ordinal 1, definition row
            ' 1 gives its caption.
            Dim dvCols As DataTable = IxviLor.TblDefManager.MITblDefManager.GetTableDef("MIGLACCT", True)
            Dim c As DataColumn
            Dim dvRF As DataRow
            ' Create the columns for the table
            c = New DataColumn("issue")
            c.Caption = rmLocal.GetString("colCaption.Issue")
            missingDT.Columns.Add(c)
            c = New DataColumn("acctId")
            dvRF = dvCols.Rows(MiSourceComponent1.DS.Tables("MIGLACCT").Columns("acctId").Ordinal)
            c.Caption = CStr(dvRF.Item("IXVILOR_NAME"))
            missingDT.Columns.Add(c)
            c = New DataColumn("name")
            dvRF = dvCols.Rows(MiSourceComponent1.DS.Tables("MIGLACCT").Columns("name").Ordinal)
            c.Caption = CStr(dvRF.Item("IXVILOR_NAME"))
            missingDT.Columns.Add(c)
            c = New DataColumn("type")
            dvRF = dvCols.Rows(MiSourceComponent1.DS.Tables("MIGLACCT").Columns("type").Ordinal)
            c.Caption = CStr(dvRF.Item("IXVILOR_NAME"))
            missingDT.Columns.Add(c)
            If (forAcctSets) Then
                c = New DataColumn("setId")
                missingDT.Columns.Add(c)
                c = New DataColumn("setName")
                c.Caption = rmLocal.GetString("colCaption.AccountSet")
                missingDT.Columns.Add(c)
                c = New DataColumn("usage")
                c.Caption = rmLocal.GetString("colCaption.Usage")
                missingDT.Columns.Add(c)
            End If
            Dim g As Graphics = Me.CreateGraphics
            ' The grid builds its band columns only after the data source is set, and the loop
            ' below looks them up by column name.
            accountsGrid.DataSource = missingDT
            Dim col As Infragistics.Win.UltraWinGrid.UltraGridColumn
            ' Image.FromFile throws if the file is missing from the startup folder, which stops
            ' the grid setup.
            Dim drillImage As Image = System.Drawing.Image.FromFile(Application.StartupPath & "\drill20.gif")
            For Each c In missingDT.Columns
                col = accountsGrid.DisplayLayout.Bands(0).Columns.Item(c.ColumnName)
                col.Header.Caption = c.Caption
                ' Each column starts at the measured width of its header text and is then raised
                ' to a minimum. For example, an acctId header measuring 60 pixels becomes 100.
                col.Width = CInt(Math.Round(g.MeasureString(col.Header.Caption, accountsGrid.Font).Width))
                Select Case c.ColumnName
                    Case "setId"
                        ' Kept only so the setName drill-down can pass the set id to the details
                        ' form.
                        col.Hidden = True
                    Case "setName"
                        col.Width = Math.Max(col.Width, 200)
                        ' The edit button raises ClickCellButton, which opens the account-set
                        ' details.
                        col.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.EditButton
                        col.CellButtonAppearance.Image = drillImage
                        col.Header.Appearance.Image = drillImage
                        col.CellActivation = Infragistics.Win.UltraWinGrid.Activation.Disabled
                    Case "acctId"
                        col.Width = Math.Max(col.Width, 100)
                        col.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.EditButton
                        col.CellButtonAppearance.Image = drillImage
                        col.Header.Appearance.Image = drillImage
                        col.CellActivation = Infragistics.Win.UltraWinGrid.Activation.Disabled
                    Case "type"
                        col.Width = Math.Max(col.Width, 120)
                        col.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList
                        col.CellAppearance.TextTrimming = Infragistics.Win.TextTrimming.Word
                        ' The value list maps the stored type codes to the display text defined
                        ' for the field.
                        col.ValueList = AddPresentsList(accountsGrid, "MIGLACCT", "type")
                        col.CellActivation = Infragistics.Win.UltraWinGrid.Activation.Disabled
                    Case "issue"
                        col.Width = Math.Max(col.Width, 150)
                        col.CellActivation = Infragistics.Win.UltraWinGrid.Activation.Disabled
                    Case Else
                        col.Width = Math.Max(col.Width, 200)
                        col.CellActivation = Infragistics.Win.UltraWinGrid.Activation.Disabled
                End Select
            Next c
            g.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Called only for accounts that already exist. The base returns False, so no wrong-type rows
    ''' are added unless an override returns True. The function has no declared type, so it returns
    ''' Object.
    ''' </summary>
    Protected Overridable Function CheckInvalidAccountType(ByVal accountName As Object)
        Return False
    End Function


    ''' <summary>
    ''' Walks every MIACCT row and its acct1 to acct32 slots. For each new id it finds the GL row,
    ''' asks the accounting system whether the account exists and, if not, records the first issue
    ''' that applies. Ids with no GL row are skipped.
    ''' </summary>
    Protected Overridable Sub CheckMatchingAccounts(ByVal maxAccountNameLength As UInt16)
        Dim accountName, acctSetName, acctSetId, acctId, acctKey As String
        Dim dr, drF As DataRow
        Dim drMIACCTdef As DataRow
        ' Logs on only its own session. On failure the form closes and the method returns before
        ' any row is added.
        If ownXFC AndAlso Not acctXfc.LogOn(False, False) Then
            loginFailed = True
            Me.Close()
            Return
        End If
        Cursor = Cursors.WaitCursor

        ' The MIACCT definitions give the usage text for each slot column; the slot's column
        ' ordinal picks the row.
        Dim dvICols As DataTable = IxviLor.TblDefManager.MITblDefManager.GetTableDef("MIACCT", True)

        For Each dr In MiSourceComponent1.DS.Tables("MIACCT").Rows
            acctSetName = CStr(dr.Item("setName"))
            acctSetId = CStr(dr.Item("setId"))
            For ix As Integer = 1 To 32
                acctKey = "acct" & ix.ToString
                If (IsDBNull(dr.Item(acctKey))) Then
                    Continue For
                End If
                acctId = CStr(dr.Item(acctKey))
                ' An id already in missingDT is skipped, so an account shared by several sets or
                ' slots is reported once, under the first set where it was found. Accounts that
                ' exist are not recorded, so they are checked again each time they appear.
                If (acctId Is Nothing OrElse acctId.Trim().Length = 0 OrElse AlreadyFound(acctId)) Then
                    Continue For
                End If


                ' Find searches by the MIGLACCT primary key. Ids without a GL row produce no
                ' issue.
                drF = MiSourceComponent1.DS.Tables("MIGLACCT").Rows.Find(acctId)
                If (drF Is Nothing) Then
                    Continue For
                End If
                accountName = CStr(drF.Item("name"))
                ' Errors are cleared first so the CheckForErrors call below shows only this
                ' account's errors. The loop continues whatever it shows.
                acctXfc.ClearErrors()
                Dim accountExists As Boolean = acctXfc.CheckAccountExists(CStr(drF.Item("acctId")), accountName)
                IxviLor.ClientGlobals.MIShowErrors.CheckForErrors(acctXfc.errTable, Me.Text, True, False, "")

                If Not accountExists Then
                    Dim newRow As DataRow = missingDT.NewRow
                    newRow.Item("setId") = acctSetId
                    newRow.Item("setName") = acctSetName
                    drMIACCTdef = dvICols.Rows(MiSourceComponent1.DS.Tables("MIACCT").Columns(acctKey).Ordinal)
                    newRow.Item("usage") = drMIACCTdef.Item("IXVILOR_NAME")
                    newRow.Item("acctId") = drF.Item("acctId")
                    newRow.Item("name") = drF.Item("name")
                    newRow.Item("type") = drF.Item("type")
                    Dim rowAccountName As String = CStr(drF.Item("name"))
                    Dim parentAccountName As String = GetParentAccountName(rowAccountName)
                    ' Only the first matching test sets the issue. For example, id 40100 named
                    ' "Sales:Retail" with a valid type passes the type, length and name tests,
                    ' then gets parentAccountMissing if "Sales" does not exist.
                    If Not acctXfc.IsAccountTypeValid(drF.Item("type")) Then
                        newRow.Item("issue") = rmLocal.GetString("accountTypeInvalid")
                    ElseIf drF.Item("acctId").length() > 7 Then
                        newRow.Item("issue") = rmLocal.GetString("accountNumTooLong")
                    ElseIf String.IsNullOrEmpty(rowAccountName) Then
                        newRow.Item("issue") = rmLocal.GetString("accountDescriptionMissing")
                    ElseIf Not IsAccountNameValid(rowAccountName, maxAccountNameLength) Then
                        newRow.Item("issue") = rmLocal.GetString("accountNameTooLong")
                    ElseIf Not parentAccountName Is Nothing AndAlso Not acctXfc.CheckAccountExists(Nothing, parentAccountName) Then
                        newRow.Item("issue") = rmLocal.GetString("parentAccountMissing")
                    Else
                        newRow.Item("issue") = rmLocal.GetString("accountMissing")
                    End If
                    missingDT.Rows.Add(newRow)

                ElseIf CheckInvalidAccountType(accountName) Then
                    Dim newRow As DataRow = missingDT.NewRow
                    newRow.Item("setId") = acctSetId
                    newRow.Item("setName") = acctSetName
                    drMIACCTdef = dvICols.Rows(MiSourceComponent1.DS.Tables("MIACCT").Columns(acctKey).Ordinal)
                    newRow.Item("usage") = drMIACCTdef.Item("IXVILOR_NAME")
                    newRow.Item("acctId") = drF.Item("acctId")
                    newRow.Item("name") = drF.Item("name")
                    newRow.Item("issue") = rmLocal.GetString("wrongAccountType")
                    missingDT.Rows.Add(newRow)
                End If
            Next ix
        Next
        ' For example, the saved caption "Found " with 3 rows becomes "Found 3".
        infoLabel.Text = infoLabelCaption & missingDT.Rows.Count.ToString
        Cursor = Cursors.Default
        If ownXFC Then
            acctXfc.LogOff(False)
        End If
    End Sub

    ''' <summary>
    ''' Splits on ":" and fails if any segment is longer than the cap. With a cap of 31,
    ''' "Expenses:Office Supplies" passes even if the whole name were longer than 31, because only
    ''' segments count. Callers test for an empty name first.
    ''' </summary>
    Private Function IsAccountNameValid(ByRef acctName As String, Optional ByVal maxAccountNameLength As UInt16 = _qbMaxAccountNameLength)
        Dim isValid As Boolean = True
        Dim segments = acctName.Split(":")
        If (segments.Any(Function(sAcctSeg As String) sAcctSeg.Length > maxAccountNameLength)) Then isValid = False
        Return isValid
    End Function

    ''' <summary>
    ''' Returns everything before the last colon, or Nothing when there is none. For example,
    ''' "A:B:C" gives "A:B" and "Cash" gives Nothing, which tells callers there is no parent to
    ''' check.
    ''' </summary>
    Private Function GetParentAccountName(ByRef acctName As String)
        GetParentAccountName = Nothing
        Dim nameSegments = acctName.Split(":")
        If (nameSegments.Length > 1) Then
            ' The upper bound Length - 2 makes room for every segment except the last.
            Dim parentNameSegments(nameSegments.Length - 2) As String
            For ix As Integer = 0 To nameSegments.Length - 2
                parentNameSegments(ix) = nameSegments(ix)
            Next

            GetParentAccountName = String.Join(":", parentNameSegments)
        End If
    End Function


    ''' <summary>
    ''' Hashtable check. Keys are account names; values are "id" or "id|type". Each new id is
    ''' checked by id and name, and the first matching issue is recorded. Types come from the value
    ''' or, failing that, from MIGLACCT.
    ''' </summary>
    Protected Overridable Sub CheckMatchingAccounts(ByRef acctsToCheck As Hashtable)
        Dim accountName, acctId As String
        Dim accountType As Integer
        Dim tmpRow As DataRow
        Dim parentAccountName As String

        If ownXFC AndAlso Not acctXfc.LogOn(False, False) Then
            loginFailed = True
            Me.Close()
            Return
        End If
        Cursor = Cursors.WaitCursor
        ' Because keys are names, two names with the same id are both keys, but once the first is
        ' reported AlreadyFound skips the second.
        For Each accountName In acctsToCheck.Keys
            ' acctsToCheck values are accountID|AccountType strings 
            ' Account type is present when called from MICreateCustomerCreditMemoForCrMgmt
            Dim acctInfo() As String = acctsToCheck.Item(accountName).split("|")
            acctId = acctInfo(0)
            ' Reset for each key, so one account's type cannot carry over to the next.
            accountType = 0 ' for the missingDT.NewRow
            If AlreadyFound(acctId) Then
                Continue For
            End If

            acctXfc.ClearErrors()
            Dim accountExists As Boolean = acctXfc.CheckAccountExists(acctId, accountName)
            IxviLor.ClientGlobals.MIShowErrors.CheckForErrors(acctXfc.errTable, Me.Text, True, False, "")

            If Not accountExists Then
                If acctInfo.Length > 1 AndAlso acctInfo(1).Trim().Length > 0 Then
                    accountType = acctInfo(1)
                Else
                    ' called from MICreateGroupInProd... and other places that don't provide accounttype
                    Dim vParms(0) As String
                    vParms(0) = acctId
                    ' The type is taken only when the table then holds exactly one row. With no
                    ' row, several rows or a read error, accountType stays 0, and 0 is reported as
                    ' accountTypeInvalid.
                    MiSourceComponent1.ReadOne("MIGLACCT", vParms, False, 5)
                    If Not IxviLor.ClientGlobals.MIShowErrors.CheckForErrors(MiSourceComponent1.ErrorTable, "", False, False, "") Then
                        If (MiSourceComponent1.DS.Tables("MIGLACCT").Rows.Count = 1) Then
                            accountType = MiSourceComponent1.DS.Tables("MIGLACCT").Rows(0).Item("type")
                        End If
                    End If
                End If
                tmpRow = missingDT.NewRow
                tmpRow.Item("acctId") = acctId
                tmpRow.Item("name") = accountName
                tmpRow.Item("type") = accountType
                parentAccountName = GetParentAccountName(accountName)
                ' This path tests the type against a fixed lower limit instead of calling
                ' IsAccountTypeValid as the account-set check does. The other tests and their
                ' order are the same.
                If accountType < 3 Then
                    tmpRow.Item("issue") = rmLocal.GetString("accountTypeInvalid")
                ElseIf acctId.length() > 7 Then
                    tmpRow.Item("issue") = rmLocal.GetString("accountNumTooLong")
                ElseIf String.IsNullOrEmpty(accountName) Then
                    tmpRow.Item("issue") = rmLocal.GetString("accountDescriptionMissing")
                ElseIf Not IsAccountNameValid(accountName, _qbMaxAccountNameLength) Then
                    tmpRow.Item("issue") = rmLocal.GetString("accountNameTooLong")
                ElseIf Not parentAccountName Is Nothing AndAlso Not acctXfc.CheckAccountExists(Nothing, parentAccountName) Then
                    tmpRow.Item("issue") = rmLocal.GetString("parentAccountMissing")
                Else
                    tmpRow.Item("issue") = rmLocal.GetString("accountMissing")
                End If
                missingDT.Rows.Add(tmpRow)
            ElseIf CheckInvalidAccountType(accountName) Then
                tmpRow = missingDT.NewRow
                tmpRow.Item("acctId") = acctId
                tmpRow.Item("name") = accountName
                tmpRow.Item("issue") = rmLocal.GetString("wrongAccountType")
                missingDT.Rows.Add(tmpRow)
            End If
        Next
        infoLabel.Text = infoLabelCaption & missingDT.Rows.Count.ToString
        Cursor = Cursors.Default
        If ownXFC Then
            acctXfc.LogOff(False)
        End If
    End Sub

    ''' <summary>
    ''' Builds the name-to-id hashtable from the table and hands it to the hashtable check. Only
    ''' tableMode 0 adds entries; any other mode leaves the hashtable empty, so nothing is checked
    ''' and no rows are added.
    ''' </summary>
    Protected Overridable Sub CheckMatchingAccounts(ByVal procTbl As DataTable, _
                                                    Optional ByVal tableMode As Integer = 0)
        Dim accountNumber As String
        Dim accountName As String
        Dim dr As DataRow
        accountsToCheck = New Hashtable
        For Each dr In procTbl.Rows
            If (tableMode = 0) Then ' name may fail because same across calendar years
                accountNumber = CStr(dr.Item("acctId"))
                accountName = CStr(dr.Item("acctName"))
                ' The first row for a name wins. For example, two "Cash" rows with ids 1000 and
                ' 1001 check only 1000.
                If Not accountsToCheck.ContainsKey(accountName) Then
                    Dim value As String = accountNumber
                    accountsToCheck.Add(accountName, value)
                End If
            End If
        Next
        CheckMatchingAccounts(accountsToCheck)
    End Sub


    ''' <summary>
    ''' Reads AcctId, name and AcctType from ProcTbl1 and joins them as "id|type". For example, id
    ''' 40100 with AcctType 4 becomes "40100|4", which the hashtable check splits back apart.
    ''' </summary>
    Protected Overridable Sub CheckMatchingAccounts(ByRef subLedgerDS As DataSet)
        Dim accountNumber As String
        Dim accountName As String
        Dim dr As DataRow
        accountsToCheck = New Hashtable
        For Each dr In subLedgerDS.Tables("ProcTbl1").Rows
            accountNumber = CStr(dr.Item("AcctId"))
            accountName = CStr(dr.Item("name"))
            ' As with the table path, a repeated name keeps only its first id and type.
            If Not accountsToCheck.ContainsKey(accountName) Then
                Dim value As String = accountNumber & "|" & dr.Item("AcctType").ToString
                accountsToCheck.Add(accountName, value)
            End If
        Next
        CheckMatchingAccounts(accountsToCheck)
    End Sub

    ''' <summary>
    ''' Builds a grid ValueList pairing the field definition's PRESENTS_VALUES (stored values) with
    ''' PRESENTS_LIST (display text) by position. A new list is added to the grid's ValueLists on
    ''' every call. If either definition column is null, an empty list is returned.
    ''' </summary>
    Protected Function AddPresentsList(ByRef grid As Infragistics.Win.UltraWinGrid.UltraGrid, ByVal tableName As String, ByVal field As String) As Infragistics.Win.ValueList
        Dim vList As Infragistics.Win.ValueList
        Dim dQuote As Char = """"c
        Dim i As Integer
        Dim presentsList, presentsValues As String
        Dim valueArray() As String
        Dim idValueArray() As String
        Dim iArray() As Integer

        Dim tempRow As DataRow

        tempRow = IxviLor.TblDefManager.MITblDefManager.GetFieldDef(tableName, field, True)
        vList = grid.DisplayLayout.ValueLists.Add
        If Not tempRow.IsNull("PRESENTS_LIST") And Not tempRow.IsNull("PRESENTS_VALUES") Then
            ' separate both lists and take out dQuote characters
            presentsList = CStr(tempRow.Item("PRESENTS_LIST"))
            presentsValues = CStr(tempRow.Item("PRESENTS_VALUES"))
            ' Display items are split on commas and stripped of spaces and quotes, so display text
            ' cannot contain commas.
            valueArray = presentsList.Split(",")
            For i = 0 To valueArray.Length - 1
                valueArray(i) = valueArray(i).Trim
                valueArray(i) = valueArray(i).Trim(dQuote)
            Next
            ' For integer fields the values are split on commas and converted. For example, values
            ' "1, 2" with labels "A","B" map 1 to A and 2 to B. Both lists must have the same
            ' number of entries, since the loop runs over the display list.
            If InStr(CStr(tempRow.Item("TYPE_NAME")), "int") > 0 Then
                idValueArray = presentsValues.Split(",")
                ReDim iArray(valueArray.Length - 1)
                For i = 0 To valueArray.Length - 1
                    idValueArray(i) = idValueArray(i).Trim
                    idValueArray(i) = idValueArray(i).Trim(dQuote)
                    iArray(i) = Convert.ToInt32(idValueArray(i))
                    vList.ValueListItems.Add(iArray(i), valueArray(i))
                Next i
            Else
                ' For string fields each quoted value is read character by character until a
                ' quote. For example, "A","B" is trimmed to A","B; the first pass collects A and
                ' strips the separator, leaving B, and the second pass collects B.
                ReDim idValueArray(valueArray.Length - 1)
                ' LEVEL is a string when first displayed, so there has to be a parse to a CSV list
                ' Using the dQuote as the seperator, and the delimiter is a comma.
                presentsValues = presentsValues.Trim(dQuote)
                presentsValues = presentsValues.TrimStart(dQuote)
                presentsValues = presentsValues.TrimEnd(dQuote)
                For i = 0 To valueArray.Length - 1
                    Dim inBuffer, fromValueBuffer As Text.StringBuilder
                    inBuffer = New Text.StringBuilder
                    fromValueBuffer = New Text.StringBuilder(presentsValues)
                    For j As Integer = 0 To fromValueBuffer.Length - 1
                        If fromValueBuffer(j) <> dQuote Then
                            inBuffer.Insert(j, fromValueBuffer(j), 1)
                            presentsValues = presentsValues.TrimStart(fromValueBuffer(j))
                        Else
                            ' lose up to next trimstart(","") and starts with dquote
                            presentsValues = presentsValues.TrimStart(dQuote)
                            presentsValues = presentsValues.TrimStart(","c)
                            presentsValues = presentsValues.TrimStart()
                            presentsValues = presentsValues.TrimStart(dQuote)
                            Exit For
                        End If
                    Next j
                    idValueArray(i) = inBuffer.ToString
                Next i
                For i = 0 To valueArray.Length - 1
                    ' Removes spaces left around each parsed value before the pairs are added.
                    idValueArray(i) = idValueArray(i).Trim()
                Next i
                For i = 0 To valueArray.Length - 1
                    vList.ValueListItems.Add(idValueArray(i), valueArray(i))
                Next i
            End If
        Else
            'specific to GLACCOUNT type in MIACCT list...type is Int32,
            'and there is no presets_list for MIACCT, as of this writing for this tblList.
            'this case of presets_list missing that becomes a ValueList is always
            'a list of items that is expected to be integers from columns that contain
            'integer datatypes - the opposite case (strings) is handled in
            'MIPropertyGridEx.
        End If
        AddPresentsList = vList
    End Function


#End Region

    ''' <summary>
    ''' Linear scan of missingDT that compares trimmed ids, so " 1000" matches "1000". Every row
    ''' must have an acctId, which both checks always set.
    ''' </summary>
    Protected Function AlreadyFound(ByVal accountId As String) As Boolean
        Dim dr As DataRow
        For Each dr In missingDT.Rows
            If CStr(dr.Item("acctId")).Trim = accountId.Trim Then
                Return True
            End If
        Next
        Return False
    End Function

    Private Sub btnDone_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDone.Click
        ' Closing raises Closed, where an owned session is logged off.
        Me.Close()
    End Sub
    Private Sub btnSelectAll_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSelectAll.Click
        ' Selects every row so a later Create acts on all of them.
        accountsGrid.Selected.Rows.AddRange(accountsGrid.Rows.All)
    End Sub
    Private Sub btnPrint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPrint.Click
        Try
            ' InitializePrintPreview runs first and shows page setup; failures are shown as a
            ' message instead of escaping the handler.
            accountsGrid.PrintPreview(Infragistics.Win.UltraWinGrid.RowPropertyCategories.All)
        Catch ex As Exception
            Windows.Forms.MessageBox.Show(ex.Message, Me.Text, Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Drill-down from a cell button. It loads the mitablemaintenance assembly on each click and
    ''' creates a details form by reflection, passing the set id or account id as the only
    ''' constructor argument. The form is shown modeless.
    ''' </summary>
    Private Sub accountsGrid_ClickCellButton(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.CellEventArgs, ByRef executeBaseHandler As Boolean) Handles accountsGrid.ClickCellButton
        ' Stops the grid's own cell-button handling after this one.
        executeBaseHandler = False
        Dim args(0) As Object
        Dim myAssembly As System.Reflection.Assembly
        myAssembly = System.Reflection.Assembly.Load("mitablemaintenance")

        Select Case e.Cell.Column.Key
            Case "setName"
                ' Passes the hidden setId, not the displayed set name.
                args(0) = e.Cell.Row.Cells("setId").Value
                Dim acctSetDetails As Form = CType(Activator.CreateInstance(myAssembly.GetType("GallaLio.MIAcctSetDetails"), args), Form)
                acctSetDetails.Show()
            Case "acctId"
                args(0) = e.Cell.Value
                Dim acctDetails As Form = CType(Activator.CreateInstance(myAssembly.GetType("GallaLio.MIGLAccountDetails"), args), Form)
                acctDetails.Show()
        End Select
    End Sub

    Private Sub btnCreateInAccounting_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCreateInAccounting.Click
        Dim retTbl As DataTable
        Dim countNoProblemRows As Integer = 0

        ' Creating needs at least one selected row; with none, the user is told and nothing runs.
        If accountsGrid.Selected.Rows.Count = 0 Then
            Windows.Forms.MessageBox.Show(rmLocal.GetString("selectAccountRowFirst"), Me.Text, Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)
            Return
        End If

        ' Counts selected rows whose issue is anything other than plain accountMissing; the same
        ' test sets the highlight in InitializeRow. If any are found, the user must confirm before
        ' creating.
        For Each gr As Infragistics.Win.UltraWinGrid.UltraGridRow In accountsGrid.Selected.Rows
            If gr.Cells("issue").Value <> acctXfc.rmLocal.GetString("accountMissing") Then
                countNoProblemRows += 1
            End If
        Next


        If countNoProblemRows > 0 Then
            Dim s(0) As String
            s(0) = countNoProblemRows.ToString
            If Windows.Forms.MessageBox.Show(IxviLor.ClientGlobals.MIUtils.MessageReplace(acctXfc.rmCommon, "warnAccountsWithOtherIssues", s), _
                                             "", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = DialogResult.No Then
                Return
            End If
        End If
        ' Passes the grid and the interface to CreateAccounts; the table it returns holds any
        ' errors.
        retTbl = acctXfc.CreateAccounts(accountsGrid, acctXfc)
        ' On errors they are shown and cleared, and the list is left unchanged.
        If (IxviLor.ClientGlobals.MIShowErrors.CheckForErrors(retTbl, Me.Text, True, False, "")) Then
            acctXfc.ClearErrors()
        Else
            ' Must be cleared before the check runs again. Otherwise AlreadyFound would skip every
            ' id still listed, and accounts that were just created would remain as stale rows.
            missingDT.Clear()
            If (accountsToCheck Is Nothing) Then
                ' The account-set source reruns with the default cap; hashtable sources rerun from
                ' the saved hashtable.
                CheckMatchingAccounts(_qbMaxAccountNameLength)
            Else
                CheckMatchingAccounts(accountsToCheck)
            End If
            If (Not missingDT Is Nothing) Then
                missingAccountsCount = missingDT.Rows.Count
            End If
            ' If no more issues, quit...
            If (Not missingDT Is Nothing AndAlso missingDT.Rows.Count = 0) Then
                ' The form closes itself once no issues remain.
                Me.Close()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Shows page setup on the preview's own PrintDocument so the chosen settings apply. The dialog
    ''' result is ignored, so the preview opens either way.
    ''' </summary>
    Private Sub accountsGrid_InitializePrintPreview(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinGrid.CancelablePrintPreviewEventArgs) Handles accountsGrid.InitializePrintPreview
        Try
            Using ppd As New PageSetupDialog
                ppd.Document = e.PrintDocument
                ppd.ShowDialog()
            End Using
        Catch ex As Exception
            Windows.Forms.MessageBox.Show(ex.Message, Me.Text, Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub MICheckMatchingGLAccounts_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        ' Logs off only a session this form opened and that is still logged on.
        If acctXfc.IsLoggedOn And ownXFC Then
            acctXfc.LogOff(False)
        End If
        MyBase.Dispose()
    End Sub

    Private Sub accountsGrid_InitializeRow(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeRowEventArgs) Handles accountsGrid.InitializeRow
        ' Any issue other than plain accountMissing colors the row LightCoral; other rows get the
        ' band's default color. The acctXfc check keeps row setup from failing when no interface
        ' exists.
        If Not acctXfc Is Nothing AndAlso e.Row.Cells("issue").Value <> acctXfc.rmLocal.GetString("accountMissing") Then
            e.Row.Appearance.BackColor = Color.LightCoral
        Else
            e.Row.Appearance.BackColor = accountsGrid.DisplayLayout.Bands(0).Override.RowAppearance.BackColor
        End If
    End Sub

End Class
