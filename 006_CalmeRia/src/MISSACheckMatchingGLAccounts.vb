Imports Infragistics.Win.Misc
Imports System.Resources

''' <summary>
''' Specializes the base account-matching form by overriding both CheckMatchingAccounts overloads;
''' each overload fills missingDT with one row per problem account and uses rmLocal for the
''' localized issue text.
''' </summary>
Public Class MISSACheckMatchingGLAccounts

    ''' <summary>
    ''' Every constructor first passes its arguments unchanged to the matching base constructor and
    ''' then builds rmLocal; a new overload must do the same, because both checks and the Load
    ''' handler read rmLocal.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        'Load resource based on local and store in rmLocal
        Dim assem As Reflection.Assembly = [GetType]().Assembly
        ' The resource name ends with the upper-cased three-letter ISO language code, so an
        ' English culture gives "ENG" and the base name "<assembly>.SSAResENG".
        Dim lang_code As String = System.Windows.Forms.Application.CurrentCulture.ThreeLetterISOLanguageName.ToUpper
        ' ResourceManager does not look up the resource set when it is created; a missing set only
        ' fails later, at the first GetString call.
        Me.rmLocal = New ResourceManager(assem.GetName.Name & ".SSARes" & lang_code, assem)
    End Sub

    ''' <summary>
    ''' Builds the form from a subledger DataSet and an optional accounting interface, then sets up
    ''' rmLocal like the other constructors.
    ''' </summary>
    Public Sub New(ByRef subledgerDS As DataSet, Optional ByRef useXFC As MIAccountingInterface = Nothing)
        MyBase.New(subledgerDS, useXFC)

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        'Load resource based on local and store in rmLocal
        Dim assem As Reflection.Assembly = [GetType]().Assembly
        Dim lang_code As String = System.Windows.Forms.Application.CurrentCulture.ThreeLetterISOLanguageName.ToUpper
        Me.rmLocal = New ResourceManager(assem.GetName.Name & ".SSARes" & lang_code, assem)
    End Sub
    ''' <summary>
    ''' Builds the form from a DataTable and an optional accounting interface, then sets up rmLocal
    ''' like the other constructors.
    ''' </summary>
    Public Sub New(ByRef procTbl As DataTable, Optional ByRef useXFC As MIAccountingInterface = Nothing)
        MyBase.New(procTbl, useXFC)

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        'Load resource based on local and store in rmLocal
        Dim assem As Reflection.Assembly = [GetType]().Assembly
        Dim lang_code As String = System.Windows.Forms.Application.CurrentCulture.ThreeLetterISOLanguageName.ToUpper
        Me.rmLocal = New ResourceManager(assem.GetName.Name & ".SSARes" & lang_code, assem)
    End Sub
    ''' <summary>
    ''' Builds the form from a single account id and name, then sets up rmLocal like the other
    ''' constructors.
    ''' </summary>
    Public Sub New(ByVal acctId As String, ByVal acctName As String, Optional ByRef useXFC As MIAccountingInterface = Nothing)
        MyBase.New(acctId, acctName, useXFC)

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        'Load resource based on local and store in rmLocal
        Dim assem As Reflection.Assembly = [GetType]().Assembly
        Dim lang_code As String = System.Windows.Forms.Application.CurrentCulture.ThreeLetterISOLanguageName.ToUpper
        Me.rmLocal = New ResourceManager(assem.GetName.Name & ".SSARes" & lang_code, assem)
    End Sub

    ''' <summary>
    ''' Walks every account set row and its 32 account columns. Each non-blank id that is not yet
    ''' reported and is present in MIGLACCT is checked against the accounting interface. The check
    ''' adds a row to missingDT when the account is missing there or its type does not match.
    ''' </summary>
    Protected Overrides Sub CheckMatchingAccounts(ByVal maxAccountNameLength As UShort)
        Dim wrkRow As DataRow
        Dim acctRow As DataRow
        Dim fldName As String
        Dim id As String
        Dim name As String
        Dim acctName As String
        Dim acctId As String
        Dim acctTbl As DataTable
        Dim acctColDateTypeRow As DataRow
        ' The form logs on only when it owns the interface, and logs off again at the end. If the
        ' logon fails, loginFailed is set and the form closes before any check runs.
        If ownXFC AndAlso Not acctXfc.LogOn(False, False) Then
            loginFailed = True
            Me.Close()
            Exit Sub
        End If
        Cursor = Cursors.WaitCursor
        ' The rows of this table definition are read by position at the usage lookups below, so
        ' row N must describe column N of the MIACCT DataSet table.
        acctTbl = IxviLor.TblDefManager.MITblDefManager.GetTableDef("MIACCT", True)
        'We check each account field on the Set Screens to see if it has
        'been used and if it corresponds to an account that exists in the Accounting System
        For Each acctRow In MiSourceComponent1.DS.Tables("MIACCT").Rows
            name = CStr(acctRow("setName"))
            id = CStr(acctRow("setId"))
            Dim fldInx As Integer
            ' Columns acct1 to acct32 must all exist, because indexing a DataRow by a missing
            ' column name throws.
            For fldInx = 1 To 32
                fldName = "acct" & fldInx.ToString
                If Not IsDBNull(acctRow(fldName)) Then
                    acctId = CStr(acctRow(fldName))
                    ' AlreadyFound keeps an account used in several sets or columns from being
                    ' reported twice, so only its first set and usage are listed. Ids that are
                    ' empty or only spaces are skipped.
                    If acctId IsNot Nothing AndAlso acctId.Trim.Length <> 0 AndAlso Not AlreadyFound(acctId) Then
                        'Only continue checking the account if it is not already in the mismatch table
                        'Find account in the table
                        wrkRow = MiSourceComponent1.DS.Tables("MIGLACCT").Rows.Find(acctId)
                        ' Rows.Find needs MIGLACCT to have a primary key. An id that has no row
                        ' there is not reported at all.
                        If wrkRow IsNot Nothing Then
                            'Account exists in the Accounting System so we check if it exists in Flex
                            acctName = CStr(wrkRow("name"))
                            ' The error table is cleared first, so that CheckForErrors shows only
                            ' the errors from this one existence check.
                            acctXfc.ClearErrors()
                            Dim AccountExistsInFlex As Boolean = acctXfc.CheckAccountExists(acctId, Nothing)
                            Call IxviLor.ClientGlobals.MIShowErrors.CheckForErrors(acctXfc.errTable, Text, True, False, "")
                            If AccountExistsInFlex Then
                                'Check that account types match as well
                                If CheckInvalidAccountType(acctId) Then
                                    'If the types do not match, we add them to the table for the WrongAccountType
                                    Dim newRow As DataRow = missingDT.NewRow
                                    newRow("setId") = id
                                    newRow("setName") = name
                                    ' The position of the account column picks the definition row.
                                    ' For example, if "acct3" has ordinal 5, the sixth definition
                                    ' row supplies the IXVILOR_NAME usage label.
                                    acctColDateTypeRow = acctTbl.Rows(MiSourceComponent1.DS.Tables("MIACCT").Columns(fldName).Ordinal)
                                    newRow("usage") = acctColDateTypeRow("IXVILOR_NAME")
                                    newRow("acctId") = wrkRow("acctId")
                                    newRow("name") = wrkRow("name")
                                    'tells user type of problem
                                    newRow("issue") = rmLocal.GetString("wrongAccountType")
                                    missingDT.Rows.Add(newRow)
                                End If
                            Else
                                'Account doesn't exists in Flex
                                Dim newRow1 As DataRow = missingDT.NewRow
                                newRow1("setId") = id
                                newRow1("setName") = name
                                acctColDateTypeRow = acctTbl.Rows(MiSourceComponent1.DS.Tables("MIACCT").Columns(fldName).Ordinal)
                                newRow1("usage") = acctColDateTypeRow("IXVILOR_NAME")
                                newRow1("acctId") = wrkRow("acctId")
                                newRow1("name") = wrkRow("name")
                                newRow1("type") = wrkRow("type")
                                ' Splits a colon-separated name such as "A:B:C" into its parts;
                                ' parentParts then receives every part except the last, here "A"
                                ' and "B".
                                Dim parts() As String = CStr(wrkRow("name")).Split(":"c)
                                'trim the gGlSeparator off the name to see if the 
                                If parts.Length > 1 Then
                                    Dim parentParts(parts.Length - 2) As String
                                    Dim i As Integer
                                    For i = 0 To parts.Length - 2
                                        parentParts(i) = parts(i)
                                    Next
                                    'for now don't assume the parent exists, report it missing.
                                End If
                                'tells user type of problem
                                If acctName.Length > 34 Then
                                    newRow1("issue") = rmLocal.GetString("accountNameTooLong")
                                Else
                                    'for now account Includes the parent name
                                    newRow1("issue") = rmLocal.GetString("accountMissing")
                                End If
                                ' The numeric test runs last, so its message replaces both earlier
                                ' ones. For example, "4000-A" becomes accountNumInvalid even with
                                ' a long name, and so does "99999999999", because the overflow
                                ' exception is caught as well.
                                Try
                                    Dim id1 As Integer = Integer.Parse(acctId)
                                Catch ex As Exception
                                    'not an integer, cannot match a Flex account, may or may not be valid now.
                                    newRow1("issue") = rmLocal.GetString("accountNumInvalid")
                                End Try
                                missingDT.Rows.Add(newRow1)
                            End If
                        End If
                    End If
                End If
            Next
        Next
        ' The count covers every row in missingDT, including any that were already there before
        ' this call.
        infoLabel.Text = infoLabelCaption & missingDT.Rows.Count.ToString
        Cursor = Cursors.Default
        If ownXFC Then acctXfc.LogOff(False)
    End Sub

    ''' <summary>
    ''' Each key is an account name and each value is an "id|type" string whose type part is
    ''' optional. For example, "4000|1" gives id "4000" and type 1, while "4000" alone makes the
    ''' code read the type from MIGLACCT.
    ''' </summary>
    Protected Overrides Sub CheckMatchingAccounts(ByRef acctsToCheck As System.Collections.Hashtable)
        If ownXFC AndAlso Not acctXfc.LogOn(False, False) Then
            loginFailed = True
            Me.Close()
            Exit Sub
        End If
        Dim acctId As String
        Dim acctName As String
        Dim acctKey As String
        Cursor = Cursors.WaitCursor

        For Each acctKey In acctsToCheck.Keys
            acctName = acctKey
            Dim parts() As String = acctsToCheck(acctKey).split("|")
            acctId = parts(0)
            Dim acctType As Integer = 0
            ' Only the id is used to detect duplicates, so two names that share one id produce a
            ' single row.
            If Not AlreadyFound(acctId) Then
                acctXfc.ClearErrors()
                Dim AccountExistsInFlex As Boolean = acctXfc.CheckAccountExists(acctId, Nothing)
                Call IxviLor.ClientGlobals.MIShowErrors.CheckForErrors(acctXfc.errTable, Text, True, False, "")
                If AccountExistsInFlex = False Then
                    If (parts.Length > 1) Then
                        ' The second part goes straight through CInt, so it must be numeric.
                        acctType = CInt(parts(1))
                    Else
                        Dim keyValues(0) As String
                        keyValues(0) = acctId
                        ' Reads the MIGLACCT record whose key is acctId, so that its type can be
                        ' reported.
                        MiSourceComponent1.ReadOne("MIGLACCT", keyValues, False, 5.0R)
                        If Not IxviLor.ClientGlobals.MIShowErrors.CheckForErrors(MiSourceComponent1.ErrorTable, "", False, False, "") Then
                            ' Only a table holding exactly one row after an error-free read
                            ' supplies the type; otherwise the type stays 0.
                            If MiSourceComponent1.DS.Tables("MIGLACCT").Rows.Count = 1 Then
                                acctType = CInt(MiSourceComponent1.DS.Tables("MIGLACCT").Rows(0)("type"))
                            End If
                        End If
                    End If
                    ' This overload has no set, so setId, setName and usage stay empty.
                    Dim newRow1 As DataRow = missingDT.NewRow
                    newRow1("acctId") = acctId
                    newRow1("name") = acctName
                    newRow1("type") = acctType
                    'tells user type of problem
                    If acctName.Length > 34 Then
                        newRow1("issue") = rmLocal.GetString("accountNameTooLong")
                    Else
                        'for now account name includes the parent part of the name
                        newRow1("issue") = rmLocal.GetString("accountMissing")
                    End If
                    Try
                        Dim id1 As Integer = Integer.Parse(acctId)
                    Catch ex As Exception
                        'not an integer, cannot match a Flex account, may or may not be valid now.
                        newRow1("issue") = rmLocal.GetString("accountNumInvalid")
                    End Try
                    missingDT.Rows.Add(newRow1)
                Else
                    ' When an existing account has the wrong type, the row carries only id, name
                    ' and issue, with no type.
                    If CheckInvalidAccountType(acctId) Then
                        'For now if the account types don't match we won't update the account just warn user
                        Dim newRow1 As DataRow = missingDT.NewRow
                        newRow1("acctId") = acctId
                        newRow1("name") = acctName
                        newRow1("issue") = rmLocal.GetString("wrongAccountType")
                        missingDT.Rows.Add(newRow1)
                    End If
                End If
            End If
        Next
        infoLabel.Text = infoLabelCaption & missingDT.Rows.Count.ToString
        Cursor = Cursors.Default
        ' Logs off only when this form logged on at the start, which matches the ownXFC check
        ' above.
        If ownXFC Then acctXfc.LogOff(False)
    End Sub

    ''' <summary>
    ''' Opens the help file at this screen's topic. Handled is set to True, so the request does not
    ''' also go to the parent controls.
    ''' </summary>
    Private Sub MISSACheckMatchingGLAccounts_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        System.Windows.Forms.Help.ShowHelp(Me, IxviLor.ClientGlobals.HelpIndex.HelpFileName, HelpNavigator.TopicId, IxviLor.ClientGlobals.HelpIndex.MISSACheckMatchingAccounts_base)
        hlpevent.Handled = True
    End Sub

    Private Sub MISSACheckMatchingGLAccounts_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Appends the localized interface name to the button's designer text; this works because
        ' the constructor has already set rmLocal.
        btnCreateInAccounting.Text &= rmLocal.GetString("interfaceDisplayName")
    End Sub
End Class
