Option Strict Off
Option Explicit On
''' <summary>
''' Checks that the GL accounts the system uses exist in the accounting package. Both
''' CheckMatchingAccounts overloads write one row per problem into missingDT, each carrying a
''' localized issue text. The final count of those rows is shown in infoLabel.
''' </summary>
Public Class MISPTCheckMatchingGLAccounts
    Inherits CalmeRia.MICheckMatchingGLAccounts

#Region "Custom Code"
    ''' <summary>
    ''' Every constructor calls the base constructor, then InitializeComponent, then builds rmLocal
    ''' from the SPTRes resources of the current culture's three-letter language code.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        'All interfaces must call InitializeComponent()
        InitializeComponent()
        Dim ci As System.Reflection.Assembly
        ci = Me.GetType.Assembly    'use the namespae for this class to determine the resource file name
        Dim s As String = Application.CurrentCulture.ThreeLetterISOLanguageName.ToUpper
        Me.rmLocal = New System.Resources.ResourceManager((ci.GetName().Name + ".SPTRes" & s), ci)

    End Sub

    ''' <summary>
    ''' This variant takes a subledger DataSet. Both ByRef arguments go straight to the base
    ''' constructor.
    ''' </summary>
    Public Sub New(ByRef subledgerDS As System.Data.DataSet, Optional ByRef useXFC As MIAccountingInterface = Nothing)
        'NOTE: the initial read of GL accounts to be checked is done in the base class 
        MyBase.New(subledgerDS, useXFC)
        InitializeComponent()
        Dim ci As System.Reflection.Assembly
        ci = Me.GetType.Assembly    'use the namespae for this class to determine the resource file name
        Dim s As String = Application.CurrentCulture.ThreeLetterISOLanguageName.ToUpper
        Me.rmLocal = New System.Resources.ResourceManager((ci.GetName().Name + ".SPTRes" & s), ci)
    End Sub


    ''' <summary>
    ''' This variant takes a processing table in place of a DataSet.
    ''' </summary>
    Public Sub New(ByRef procTbl As System.Data.DataTable, Optional ByRef useXFC As MIAccountingInterface = Nothing)
        'NOTE: the initial read of GL accounts to be checked is done in the base class 
        MyBase.New(procTbl, useXFC)
        InitializeComponent()
        Dim ci As System.Reflection.Assembly
        ci = Me.GetType.Assembly    'use the namespae for this class to determine the resource file name
        Dim s As String = Application.CurrentCulture.ThreeLetterISOLanguageName.ToUpper
        Me.rmLocal = New System.Resources.ResourceManager((ci.GetName().Name + ".SPTRes" & s), ci)
    End Sub

    ''' <summary>
    ''' This variant checks one account, given by id and name.
    ''' </summary>
    Public Sub New(ByVal acctId As String, ByVal acctName As String, Optional ByRef useXFC As MIAccountingInterface = Nothing)
        'NOTE: the initial read of GL accounts to be checked is done in the base class
        MyBase.New(acctId, acctName, useXFC)
        InitializeComponent()
        Dim ci As System.Reflection.Assembly
        ci = Me.GetType.Assembly    'use the namespae for this class to determine the resource file name
        Dim s As String = Application.CurrentCulture.ThreeLetterISOLanguageName.ToUpper
        Me.rmLocal = New System.Resources.ResourceManager((ci.GetName().Name + ".SPTRes" & s), ci)
    End Sub

    Private Sub MISPTCheckMatchingGLAccounts_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Appends the localized interface display name to the button's existing caption, so the
        ' caption becomes its designer text followed by that name.
        Me.btnCreateInAccounting.Text &= Me.rmLocal.GetString("interfaceDisplayName")
    End Sub

    Private Sub MISPTCheckMatchingGLAccounts_HelpRequested(ByVal sender As System.Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        ' Handle a Request Help message. the help event is triggered by F1, menus, and the Help button on forms
        System.Windows.Forms.Help.ShowHelp(Me, IxviLor.ClientGlobals.HelpIndex.HelpFileName, HelpNavigator.TopicId, IxviLor.ClientGlobals.HelpIndex.MISPTCheckMatchingAccounts_base)
        ' Setting Handled stops further processing of the help request once the
        ' MISPTCheckMatchingAccounts_base topic is shown.
        hlpevent.Handled = True
    End Sub

    'IMPORTANT: update when the UI or underlying logic changes - this bit is called directly from MICheckMatchingGLAccounts
    Protected Overrides Sub CheckMatchingAccounts(ByRef acctsToCheck As System.Collections.Hashtable)

        'PURPOSE: to check accounts passed to the form to see if they exist in a 3rd party package.
        'PARAMETERS: account data to be checked and GL accounts
        'RETURNS:  none
        '
        'NOTES: 
        'This function iterates through all entries in acctsToCheck passed from Advanced Integration. Each entry is an account that the interface
        'needs to check for existence in a 3rd party package.


        'if the form owns its connector, log on
        If ownXFC Then
            ' Logon happens only when the form owns its connector. Otherwise the checks use the
            ' connector as it was handed in.
            If Not acctXfc Is Nothing Then
                If Not (acctXfc.LogOn(False, False)) Then
                    ' loginFailed records the failure before the form closes. The loop below never
                    ' runs, and the wait cursor is never set.
                    loginFailed = True
                    Me.Close()
                    Exit Sub
                End If
            End If
        End If

        'Declare local variables.
        Dim acctId As String
        Dim newRow As DataRow
        Dim entry As String


        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

        '************  check accounts for existence  *************

        'iterate through all the entries of the acctsToCheck hashtable
        For Each entry In acctsToCheck.Keys

            'split the entry into an array to access the acctId and Type
            Dim arr As String() = acctsToCheck.Item(entry).split("|")
            ' Keys are account names. Each value is either "acctId|type" or just "acctId"; for
            ' example, "4000|21" gives id "4000" and, later, type 21. Option Strict Off lets split
            ' be called late-bound on the Object value.
            acctId = arr(0)
            Dim acctType As Integer = 0

            ' Ids for which AlreadyFound returns True are skipped entirely and produce no row.
            If Not AlreadyFound(acctId) Then
                acctXfc.ClearErrors()
                ' The hashtable key is passed as the account name to check.
                Dim acctExists As Boolean = acctXfc.CheckAccountExists(acctId, entry)

                'display any errors from the checking
                IxviLor.ClientGlobals.MIShowErrors.CheckForErrors(acctXfc.errTable, Me.Text, True, False, "")

                If Not acctExists Then

                    ' The type is needed only to choose the issue for a missing account. It comes
                    ' from the value's second part when there is one, otherwise from the MIGLACCT
                    ' record.
                    If arr.Length > 1 Then
                        acctType = CInt(arr(1))
                    Else
                        Dim keys() As String
                        ReDim keys(0)
                        keys(0) = acctId
                        ' Reads the single MIGLACCT record keyed by acctId. If the read reports
                        ' errors or returns anything other than exactly one row, acctType stays 0
                        ' and falls into the accountTypeInvalid branch.
                        MiSourceComponent1.ReadOne("MIGLACCT", keys, False, 5.0)
                        If Not IxviLor.ClientGlobals.MIShowErrors.CheckForErrors(MiSourceComponent1.ErrorTable, "", False, False, "") Then
                            If MiSourceComponent1.DS.Tables("MIGLACCT").Rows.Count = 1 Then
                                acctType = CInt(MiSourceComponent1.DS.Tables("MIGLACCT").Rows(0)("type"))
                            End If
                        End If
                    End If
                    'Here, the account wasn't found.

                    'Add values to the missing datatable so that it can be displayed in the Check Matching Accounts grid.

                    'acctId & name values come from the AcctsToCheck hashtable
                    newRow = missingDT.NewRow
                    newRow("acctId") = acctId
                    newRow("name") = entry
                    newRow("type") = acctType

                    ' The checks run in a fixed order and only the first match is reported. A
                    ' 20-character id with type 2 reports accountTypeInvalid, not
                    ' accountNumTooLong. Type 5 with a 10-character id and a 35-character name
                    ' reports accountNameTooLong.
                    If acctType < 3 Then 'These are the minimum supported account types
                        newRow("issue") = Me.rmLocal.GetString("accountTypeInvalid")
                    ElseIf acctId.Length > 15 Then 'GL account length is 15 in PT
                        newRow("issue") = Me.rmLocal.GetString("accountNumTooLong")
                    ElseIf entry.Length > 30 Then 'GL account description length is 30
                        newRow("issue") = Me.rmLocal.GetString("accountNameTooLong")
                    Else
                        'There is no obvious problem, which really just means Parent Accounts didn't exist. 
                        newRow("issue") = Me.rmLocal.GetString("accountMissing")
                    End If

                    missingDT.Rows.Add(newRow)

                Else
                    'Here, the account was found.
                    If CheckInvalidAccountType(entry) Then
                        ' A found account still gets a row when CheckInvalidAccountType returns
                        ' True for its name. These rows leave type empty.
                        newRow = missingDT.NewRow
                        newRow("acctId") = acctId
                        newRow("name") = entry
                        newRow("issue") = Me.rmLocal.GetString("wrongAccountType")

                        missingDT.Rows.Add(newRow)
                    End If
                End If
            End If
        Next entry

        'display the number of accounts that don't exist in the interface
        Me.infoLabel.Text = Me.infoLabelCaption & missingDT.Rows.Count.ToString()

        ' The cursor is restored and an owned connector logged off only on this normal path; the
        ' early logon exit skips both.
        Me.Cursor = System.Windows.Forms.Cursors.Default

        If Me.ownXFC Then
            acctXfc.LogOff(False)
        End If

    End Sub

    'IMPORTANT: update when the UI or underlying logic changes
    Protected Overrides Sub CheckMatchingAccounts(ByVal maxAccountNameLength As UInt16)
        Dim acctExists As Boolean
        Dim acctName, acctId, setName, setId, errKey As String
        Dim newRow, acctRow As DataRow

        'NOTE: dbServer has already been configured in the call to SetupXfc in MICheckMatchingClass

        'if the form owns its connector, log on
        If Me.ownXFC Then
            ' Same ownership rule as the other overload. A non-owned connector is used without
            ' logging on.
            If Not acctXfc Is Nothing Then
                If Not (acctXfc.LogOn(False, False)) Then
                    loginFailed = True
                    Me.Close()
                    Exit Sub
                End If
            End If
        End If

        'NOTE: when the account is found but has the wrong type,
        ' account name and setName are included so user can find account to change
        '      when account is missing,
        'setId, acctId and setName are included so user can find the account set and modify the account value

        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

        Dim tblDef As System.Data.DataTable
        ' Definition rows are indexed below by MIACCT column ordinal. This relies on the
        ' definition rows being in the same order as the columns of the loaded MIACCT table.
        tblDef = IxviLor.TblDefManager.MITblDefManager.GetTableDef("MIACCT", True)

        Dim acctFieldDef As DataRow
        Dim acctRowLocal As DataRow

        Dim selectItem As Integer


        'check the account sets to get the accounts to check
        For Each acctRowLocal In MiSourceComponent1.DS.Tables("MIACCT").Rows
            ' Each MIACCT row is one account set. CStr throws if setName or setId is null.
            setName = CStr(acctRowLocal.Item("setName"))
            setId = CStr(acctRowLocal.Item("setId"))
            'for each account used by the interface - in the order specified in the Advanced Integration file
            For selectItem = 1 To 32
                ' Columns acct1 through acct32 are visited in order. Null or blank columns are
                ' skipped.
                errKey = "acct" & selectItem.ToString
                If Not IsDBNull(acctRowLocal.Item(errKey)) Then
                    acctId = CStr(acctRowLocal.Item(errKey))
                    If Not acctId Is Nothing AndAlso acctId.Trim.Length <> 0 Then
                        'see if account has been added
                        If Not AlreadyFound(acctId) Then
                            ' Rows.Find needs a primary key on MIGLACCT. Ids with no MIGLACCT row
                            ' are skipped, with no check against the package.
                            acctRow = MiSourceComponent1.DS.Tables("MIGLACCT").Rows.Find(acctId)
                            'if can't find acct don't check with 3rd party package
                            'we no longer create unmapped accounts in miGLacct - non-existent is handled in write aand not read
                            If Not acctRow Is Nothing Then
                                acctName = CStr(acctRow.Item("name"))
                                'check for existence
                                acctXfc.ClearErrors()
                                ' The id comes from the MIGLACCT row, and the full stored name is
                                ' passed unsplit.
                                acctExists = acctXfc.CheckAccountExists(CStr(acctRow.Item("acctId")), acctName)
                                'display any errors from the checking
                                IxviLor.ClientGlobals.MIShowErrors.CheckForErrors(acctXfc.errTable, Me.Text, True, False, "")
                                'if not found update missingDT
                                If Not acctExists Then 'add row to mising dt
                                    newRow = missingDT.NewRow

                                    newRow("setId") = setId
                                    newRow("setName") = setName

                                    'get the name of the usage
                                    acctFieldDef = tblDef.Rows(MiSourceComponent1.DS.Tables("MIACCT").Columns(errKey).Ordinal)
                                    ' Usage is the IXVILOR_NAME from the definition row of this
                                    ' acctN column. It tells the user which function of the set
                                    ' uses the account.
                                    newRow("usage") = acctFieldDef.Item("IXVILOR_NAME")


                                    newRow("acctId") = acctRow.Item("acctId")
                                    newRow("name") = acctRow.Item("name")
                                    newRow("type") = acctRow.Item("type")

                                    ' The name is treated as a colon-separated path.
                                    ' "Assets:Bank:Checking" gives acctParent "Assets:Bank" and
                                    ' acctName "Checking". A name with no colon leaves acctParent
                                    ' as Nothing and acctName as the full name.
                                    Dim acctPath() As String = CStr(acctRow.Item("name")).Split(":"c)
                                    Dim acctParent As String = Nothing

                                    If acctPath.Length > 1 Then
                                        ' Sized to hold every segment except the last.
                                        Dim path(acctPath.Length - 2) As String
                                        For split As Integer = 0 To acctPath.Length - 2
                                            path(split) = acctPath(split)
                                        Next
                                        acctParent = String.Join(":", path)

                                        acctName = acctPath(acctPath.Length - 1)
                                    End If


                                    ' Only the first matching check is reported. The type
                                    ' comparison and .length are late-bound under Option Strict
                                    ' Off. The name-length test uses the last segment only, so
                                    ' "Assets:Bank:Checking" counts as 8 characters. The parent
                                    ' lookup is an extra call to the package, made with a Nothing
                                    ' id. It happens only when the earlier checks pass and the
                                    ' name has a parent.
                                    If acctRow.Item("type") < 3 Then
                                        newRow("issue") = Me.rmLocal.GetString("accountTypeInvalid")
                                    ElseIf acctRow.Item("acctId").length > 15 Then
                                        newRow("issue") = Me.rmLocal.GetString("accountNumTooLong")
                                    ElseIf acctName.Length > 30 Then
                                        newRow("issue") = Me.rmLocal.GetString("accountNameTooLong")
                                    ElseIf Not acctParent Is Nothing AndAlso Not acctXfc.CheckAccountExists(Nothing, acctParent) Then
                                        newRow("issue") = Me.rmLocal.GetString("parentAccountMissing")
                                    Else
                                        newRow("issue") = Me.rmLocal.GetString("accountMissing")
                                    End If

                                    missingDT.Rows.Add(newRow)
                                Else
                                    'the account exists but its type can't be used
                                    If CheckInvalidAccountType(acctName) Then
                                        ' Wrong-type rows carry the set, usage, id and name, but
                                        ' no type.
                                        newRow = missingDT.NewRow
                                        newRow("setId") = setId
                                        newRow("setName") = setName
                                        acctFieldDef = tblDef.Rows(MiSourceComponent1.DS.Tables("MIACCT").Columns(errKey).Ordinal)
                                        newRow("usage") = acctFieldDef.Item("IXVILOR_NAME")
                                        newRow("acctId") = acctRow.Item("acctId")
                                        newRow("name") = acctRow.Item("name")
                                        newRow("issue") = Me.rmLocal.GetString("wrongAccountType")
                                        missingDT.Rows.Add(newRow)
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            Next selectItem
        Next acctRowLocal

        'display the number of accounts that don't exist in the interface
        Me.infoLabel.Text = Me.infoLabelCaption & missingDT.Rows.Count.ToString()

        ' The cursor reset and the logoff of an owned connector happen only after the loops
        ' finish; the logon-failure exit skips them.
        Me.Cursor = System.Windows.Forms.Cursors.Default

        If Me.ownXFC Then
            acctXfc.LogOff(False)
        End If

    End Sub

#End Region

End Class
