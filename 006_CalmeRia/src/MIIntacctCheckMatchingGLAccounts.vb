Imports System.Reflection
Imports System.Windows.Forms
Imports MIUIBase
Imports IxviLor.ClientGlobals
Imports IxviLor.TblDefManager

Public Class MIIntacctCheckMatchingGLAccounts
    Inherits MICheckMatchingGLAccounts

#Region "Constructor"
    ''' <summary>
    ''' Each constructor passes its arguments to the matching base constructor and runs
    ''' InitializeComponent. It then builds rmLocal, which CheckMatchingAccounts uses for every
    ''' issue text.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        Dim ass As Assembly = Me.GetType().Assembly
        Dim lang As String = Application.CurrentCulture.ThreeLetterISOLanguageName.ToUpper()
        ' The resource base name joins the assembly name, ".IntacctRes" and the upper-cased
        ' three-letter language code. On an English culture ("eng") it becomes the assembly name
        ' followed by ".IntacctResENG".
        rmLocal = New System.Resources.ResourceManager(ass.GetName().Name + ".IntacctRes" + lang, ass)
    End Sub

    Public Sub New(ByRef subledgerDS As DataSet, Optional ByRef useXFC As MIAccountingInterface = Nothing)
        MyBase.New(subledgerDS, useXFC)
        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        Dim ass As Assembly = Me.GetType().Assembly
        Dim lang As String = Application.CurrentCulture.ThreeLetterISOLanguageName.ToUpper()
        rmLocal = New System.Resources.ResourceManager(ass.GetName().Name + ".IntacctRes" + lang, ass)
    End Sub

    Public Sub New(ByRef procTbl As DataTable, Optional ByRef useXFC As MIAccountingInterface = Nothing)
        MyBase.New(procTbl, useXFC)
        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        Dim ass As Assembly = Me.GetType().Assembly
        Dim lang As String = Application.CurrentCulture.ThreeLetterISOLanguageName.ToUpper()
        rmLocal = New System.Resources.ResourceManager(ass.GetName().Name + ".IntacctRes" + lang, ass)
    End Sub

    Public Sub New(ByVal acctId As String, ByVal acctName As String, Optional ByRef useXFC As MIAccountingInterface = Nothing)
        MyBase.New(acctId, acctName, useXFC)
        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        Dim ass As Assembly = Me.GetType().Assembly
        Dim lang As String = Application.CurrentCulture.ThreeLetterISOLanguageName.ToUpper()
        rmLocal = New System.Resources.ResourceManager(ass.GetName().Name + ".IntacctRes" + lang, ass)
    End Sub
#End Region

#Region "Form Methods"
    Private Sub MIIntacctCheckMatchingGLAccounts_Load(sender As Object, e As EventArgs) Handles Me.Load

        ' Appends the service name to whatever caption the button already has when the form loads.
        btnCreateInAccounting.Text += "Intacct"
    End Sub

    Private Sub MIIntacctCheckMatchingGLAccounts_HelpRequested(sender As Object, hlpevent As HelpEventArgs) Handles Me.HelpRequested
        ' Opens the Intacct topic of the shared help file and marks the event handled so it is not
        ' processed further.
        Help.ShowHelp(Me, HelpIndex.HelpFileName, HelpNavigator.TopicId, HelpIndex.MIIntacctCheckMatchingAccounts_base)
        hlpevent.Handled = True
    End Sub
#End Region

#Region "Custom Methods"
    ''' <summary>
    ''' Linear, case-insensitive scan of the account list fetched from Intacct, so "abc-100" matches
    ''' "ABC-100". It is called once per checked account, so the work grows with checked accounts
    ''' times Intacct accounts.
    ''' </summary>
    Private Function GLAccountExistsInIntacct(ByVal MMAccountNumber As String, ByVal IntacctAcctList As List(Of IntacctAPI.GLAccountList.GLAccount)) As Boolean

        GLAccountExistsInIntacct = False

        For Each acct In IntacctAcctList
            If acct.AccountNumber.ToLower = MMAccountNumber.ToLower Then
                Return True
            End If
        Next

        Return False
    End Function

    Private Function GetParentAcctId(ByVal parentName As String) As String
        For Each row As DataRow In MiSourceComponent1.DS.Tables("MIGLACCT").Rows
            If Not IsDBNull(row("name")) AndAlso CStr(row("name")) = parentName AndAlso Not IsDBNull(row("acctID")) Then
                Return CStr(row("acctID"))
            End If
        Next
        Return String.Empty
    End Function

    ''' <summary>
    ''' Checks a table of accounts keyed by account name, where each value holds the account id,
    ''' optionally followed by "|" and a numeric type. Accounts missing from Intacct, and accounts
    ''' that exist but for which CheckInvalidAccountType returns True, become rows in missingDT with
    ''' a localized issue text.
    ''' </summary>
    Protected Overloads Overrides Sub CheckMatchingAccounts(ByRef acctsToCheck As Hashtable)
        Dim acctName As String
        Dim acctId As String
        Dim acctType As Integer
        Dim missingRow As DataRow

        Me.Cursor = Cursors.WaitCursor

        ' The Intacct chart of accounts is fetched once here and reused for every account checked
        ' below, so accounts created in Intacct during the loop are not seen.
        Dim accts = CType(acctXfc, CalmeRia.MIIntacctInterface).GetAccounts()

        ' CheckForErrors returns True when the fetch logged errors. The Else branch then clears
        ' them and returns without adding anything to missingDT.
        If Not MIShowErrors.CheckForErrors(acctXfc.errTable, "Error matching accounts.", True) Then
            For Each Key As String In acctsToCheck.Keys
                acctName = Key
                ' A value of "4000|2" gives id "4000" and type 2. A value of "4000" alone has no
                ' type part, so its type is looked up further down.
                Dim splitString = CStr(acctsToCheck.Item(acctName)).split("|")

                acctId = splitString(0)
                ' The type defaults to 0 and stays 0 when neither the value nor the MIGLACCT
                ' lookup supplies one.
                acctType = 0
                ' Ids for which AlreadyFound returns True are skipped entirely.
                If Not AlreadyFound(acctId) Then
                    acctXfc.ClearErrors()

                    Dim accountExists = GLAccountExistsInIntacct(acctId, accts)

                    ' Any errors are shown, but the loop continues with the next account.
                    MIShowErrors.CheckForErrors(acctXfc.errTable, MyBase.Text, True)

                    If accountExists = False Then
                        If splitString.Length > 1 Then
                            acctType = CInt(splitString(1))
                        Else
                            'We dont know the Subledger's acct type, but they should both use the MM account types. Look it up.
                            Call MiSourceComponent1.ReadOne("MIGLACCT", New Object() {acctId}, False)
                            ' The type is taken only when exactly one MIGLACCT row comes back;
                            ' zero rows or a read error leave it at 0.
                            If Not MIShowErrors.CheckForErrors(MiSourceComponent1.ErrorTable) Then
                                If MiSourceComponent1.DS.Tables("MIGLACCT").Rows.Count = 1 Then
                                    acctType = CInt(MiSourceComponent1.DS.Tables("MIGLACCT").Rows(0).Item("type"))
                                End If
                            End If
                        End If
                        missingRow = missingDT.NewRow()
                        missingRow.Item("acctId") = acctId
                        missingRow.Item("name") = acctName
                        missingRow.Item("type") = acctType
                        ' Issues are tested in order and only the first applies. An 8-character id
                        ' such as "12345678" is reported as too long even if its name is also over
                        ' 31 characters. Otherwise a name over 31 characters is reported, and only
                        ' then plain absence.
                        If acctId.Length > 7 Then
                            missingRow.Item("issue") = rmLocal.GetString("accountNumTooLong")
                        ElseIf acctName.Length > 31 Then
                            missingRow.Item("issue") = rmLocal.GetString("accountNameTooLong")
                        Else
                            missingRow.Item("issue") = rmLocal.GetString("accountMissing")
                        End If
                        missingDT.Rows.Add(missingRow)
                    ElseIf CheckInvalidAccountType(acctName) Then
                        'Account Exists, check the account type now
                        Dim invalidTypeRow As DataRow
                        ' Wrong-type rows leave the type column unset, unlike missing-account
                        ' rows.
                        invalidTypeRow = missingDT.NewRow()
                        invalidTypeRow.Item("acctId") = acctId
                        invalidTypeRow.Item("name") = acctName
                        invalidTypeRow.Item("issue") = rmLocal.GetString("wrongAccountType")
                        missingDT.Rows.Add(invalidTypeRow)
                    End If
                End If
            Next
            ' The count covers every row in missingDT, both missing and wrong-type entries.
            infoLabel.Text = infoLabelCaption & missingDT.Rows.Count.ToString()

            Me.Cursor = Cursors.Default
        Else
            acctXfc.ClearErrors()
            Me.Cursor = Cursors.Default
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Checks every account id assigned in the MIACCT sets loaded in MiSourceComponent1. Each id is
    ''' looked up in MIGLACCT for its name and type and compared with the Intacct chart of accounts.
    ''' Rows added to missingDT also record the set id, the set name and the usage label of the slot
    ''' that referenced the account.
    ''' </summary>
    Protected Overloads Overrides Sub CheckMatchingAccounts(ByVal maxAccountNameLength As UInt16)
        Dim acctId As String
        Dim acctName As String
        Dim missingRow As DataRow
        Dim acctStatusRow As DataRow

        Me.Cursor = Cursors.WaitCursor

        ' The table definition supplies the usage label for each acct column. Its rows are indexed
        ' by the column's ordinal in the MIACCT table, so both must list columns in the same
        ' order.
        Dim tableDef = MITblDefManager.GetTableDef("MIACCT", True)

        Dim accts = CType(acctXfc, CalmeRia.MIIntacctInterface).GetAccounts()

        If Not MIShowErrors.CheckForErrors(acctXfc.errTable, "Error matching accounts.", True) Then
            For Each setRow As DataRow In MiSourceComponent1.DS.Tables("MIACCT").Rows
                Dim setName As String = CStr(setRow("setName"))
                Dim setId As String = CStr(setRow("setId"))

                ' Each set row holds up to 32 account slots, read from columns acct1 through
                ' acct32; null or blank slots are skipped.
                For iAcct As Integer = 1 To 32
                    Dim acctKey = "acct" + iAcct.ToString()
                    If Not IsDBNull(setRow(acctKey)) Then
                        acctId = CStr(setRow(acctKey))
                        If acctId IsNot Nothing AndAlso acctId.Trim().Length <> 0 AndAlso Not AlreadyFound(acctId) Then
                            ' Rows.Find needs MIGLACCT to have a primary key on the account id.
                            ' Ids with no MIGLACCT row return Nothing and are skipped without a
                            ' report.
                            acctStatusRow = MiSourceComponent1.DS.Tables("MIGLACCT").Rows.Find(acctId)
                            If acctStatusRow IsNot Nothing Then
                                acctName = CStr(acctStatusRow("name"))
                                acctXfc.ClearErrors()
                                ' The id taken from the MIGLACCT row, not the slot value, is what
                                ' gets compared with Intacct.
                                Dim AccountExists = GLAccountExistsInIntacct(CStr(acctStatusRow("acctID")), accts)

                                MIShowErrors.CheckForErrors(acctXfc.errTable, MyBase.Text, True)

                                If AccountExists Then
                                    If CheckInvalidAccountType(acctName) Then
                                        'Account Exists, check the account type now
                                        Dim invalidTypeRow As DataRow
                                        invalidTypeRow = missingDT.NewRow()
                                        invalidTypeRow.Item("setId") = setId
                                        invalidTypeRow.Item("setName") = setName

                                        ' Row N of the table definition describes column N of
                                        ' MIACCT. For example, the slot column at ordinal 5 takes
                                        ' its usage label from tableDef row 5.
                                        Dim tableRow = tableDef.Rows(MiSourceComponent1.DS.Tables("MIACCT").Columns(acctKey).Ordinal)
                                        invalidTypeRow.Item("usage") = tableRow.Item("IXVILOR_NAME")
                                        invalidTypeRow.Item("acctId") = acctStatusRow.Item("acctId")
                                        invalidTypeRow.Item("name") = acctStatusRow.Item("name")
                                        invalidTypeRow.Item("issue") = rmLocal.GetString("wrongAccountType")
                                        missingDT.Rows.Add(invalidTypeRow)
                                    End If
                                Else
                                    missingRow = missingDT.NewRow()
                                    missingRow.Item("setId") = setId
                                    missingRow.Item("setName") = setName

                                    Dim tableRow = tableDef.Rows(MiSourceComponent1.DS.Tables("MIACCT").Columns(acctKey).Ordinal)
                                    missingRow.Item("usage") = tableRow.Item("IXVILOR_NAME")
                                    missingRow.Item("acctId") = acctStatusRow.Item("acctId")
                                    missingRow.Item("name") = acctStatusRow.Item("name")
                                    missingRow.Item("type") = acctStatusRow.Item("type")

                                    'Check for missing parent accounts
                                    Dim fullAcctName = CStr(acctStatusRow.Item("name"))
                                    ' Names use ":" to separate parent levels:
                                    ' "Expenses:Office:Supplies" gives parent "Expenses:Office"
                                    ' and leaf "Supplies", and only the leaf is held to the
                                    ' 31-character name limit. A name without ":" keeps its full
                                    ' text and has no parent.
                                    Dim acctNameParent() As String = fullAcctName.Split(CChar(":"))
                                    Dim parentAcctName0 As String = Nothing

                                    If acctNameParent.Length > 1 Then
                                        ' VB array bounds are inclusive, so this array holds
                                        ' Length - 1 elements: every part except the last.
                                        Dim tempArr(acctNameParent.Length - 2) As String
                                        For iName = 0 To acctNameParent.Length - 2
                                            tempArr(iName) = acctNameParent(iName)
                                        Next
                                        parentAcctName0 = String.Join(":", tempArr)
                                        acctName = acctNameParent(acctNameParent.Length - 1)
                                    End If

                                    ' Same priority as the other overload: id length first, then
                                    ' leaf name length, then the parent case, then plain absence.
                                    If acctStatusRow.Item("acctId").length > 7 Then
                                        missingRow.Item("issue") = rmLocal.GetString("accountNumTooLong")
                                    ElseIf acctName.Length > 31 Then
                                        missingRow.Item("issue") = rmLocal.GetString("accountNameTooLong")

                                    ElseIf parentAcctName0 IsNot Nothing AndAlso Not GLAccountExistsInIntacct(GetParentAcctId(parentAcctName0), accts) Then
                                        missingRow.Item("issue") = rmLocal.GetString("parentAccountMissing")

                                    Else
                                        missingRow.Item("issue") = rmLocal.GetString("accountMissing")
                                    End If

                                    missingDT.Rows.Add(missingRow)
                                End If
                            End If
                        End If
                    End If
                Next
            Next
            infoLabel.Text = infoLabelCaption & missingDT.Rows.Count.ToString()

            Me.Cursor = Cursors.Default
        Else
            acctXfc.ClearErrors()
            Me.Cursor = Cursors.Default
            Exit Sub
        End If
    End Sub
#End Region


End Class
