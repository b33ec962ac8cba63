Imports System.Resources
Imports IxviLor.ClientGlobals
Imports IxviLor.ClientGlobals.MIAccountingGlobals
Imports MISourceComponent.MIMsgBox
Imports IxviLor.ClientGlobals.MIUtils

''' -----------------------------------------------------------------------------
''' <summary>
''' QuickBooks-specific accounts finder
''' </summary>
''' -----------------------------------------------------------------------------
Public Class MIQBAccountFinder

    Public Sub New()
        MyBase.New(0)

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        'Set the resource file for the base form to the one in this project
        Dim appAss As System.Reflection.Assembly = Me.GetType().Assembly
        ' The culture's three-letter language code is uppercased to pick a per-language
        ' resource set; an English culture gives "ENG", so the base name becomes the assembly
        ' name followed by ".QBResENG".
        Dim lang As String = System.Windows.Forms.Application.CurrentCulture.ThreeLetterISOLanguageName.ToUpper
        ' rmLocal is assigned only after MyBase.New and InitializeComponent have run, so only
        ' lookups made after construction read these QuickBooks texts.
        rmLocal = New ResourceManager(String.Concat(appAss.GetName.Name, ".", "QBRes" & lang), appAss)

    End Sub

    Public Sub New(ByVal mode As Integer)
        ' Same setup as the parameterless constructor, but the caller's mode goes to the base
        ' instead of 0.
        MyBase.New(mode)

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        'Set the resource file for the base form to the one in this project
        Dim appAss As System.Reflection.Assembly = Me.GetType().Assembly
        Dim lang As String = System.Windows.Forms.Application.CurrentCulture.ThreeLetterISOLanguageName.ToUpper
        rmLocal = New ResourceManager(String.Concat(appAss.GetName.Name, ".", "QBRes" & lang), appAss)
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Get all accounts from QuickBooks
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Protected Overrides Sub UpdateAccounts()

        ' Without a successful logon nothing is queried: the finder closes and no rows are
        ' added.
        If Not acctXfc.LogOn(False, False) Then
            Me.Close()
            Exit Sub
        End If

        ' Both resets happen before the query is built and sent; the error check below reads
        ' acctXfc.errTable after RequestResponse.
        CType(acctXfc, MIQBInterface).ClearRequests()
        CType(acctXfc, MIQBInterface).ClearErrors()

        With CType(acctXfc, MIQBInterface)
            Dim accountQueryRq As Interop.QBFC12.IAccountQuery = .msgSetRq.AppendAccountQueryRq
            ' asAll asks QuickBooks for inactive as well as active accounts, which is why each
            ' row also records IsActive.
            accountQueryRq.ORAccountListQuery.AccountListFilter.ActiveStatus.SetValue(Interop.QBFC12.ENActiveStatus.asAll)

            ' Only the listed elements come back in each IAccountRet; every property read in
            ' the loop is on this list, so a new one must be added here too.
            accountQueryRq.IncludeRetElementList.Add("Name")
            accountQueryRq.IncludeRetElementList.Add("FullName")
            accountQueryRq.IncludeRetElementList.Add("AccountNumber")
            accountQueryRq.IncludeRetElementList.Add("AccountType")
            accountQueryRq.IncludeRetElementList.Add("IsActive")

            ' call QuickBooks Request/Response, store returned error or response ID set
            Dim rspInfoSet As Interop.QBFC12.IResponse = .RequestResponse(True)
            ' we will display errors also from QBXML requests 
            ' some of them, such as for a duplicate vendor or customer won't necessarily terminate the import
            If MIShowErrors.CheckForErrors(acctXfc.errTable, Me.Text, True, False, "") Then
                acctXfc.LogOff(False)
                Exit Sub
            End If

            Dim retList As Interop.QBFC12.IAccountRetList = rspInfoSet.Detail
            For ndx As Integer = 0 To retList.Count - 1
                Dim account As Interop.QBFC12.IAccountRet = retList.GetAt(ndx)

                Dim row As DataRow = table.NewRow
                row("Name") = account.Name.GetValue
                row("FullName") = account.FullName.GetValue
                ' AcctNum prefers the QuickBooks account number; when that is missing or
                ' empty, a key is built from FullName through CleanPKString and Truncate with
                ' a limit of 32, and when both are absent AcctNum stays unset.
                If Not account.AccountNumber Is Nothing AndAlso Not account.AccountNumber.IsEmpty Then
                    row("AcctNum") = account.AccountNumber.GetValue
                ElseIf Not account.FullName Is Nothing AndAlso Not account.FullName.IsEmpty Then
                    row("AcctNum") = MIAccountingInterface.Truncate(CleanPKString(account.FullName.GetValue, True, False, True), 32)
                End If

                row("Type") = account.AccountType.GetAsString
                row("Active") = account.IsActive.GetValue

                table.Rows.Add(row)
            Next   'ndx

            ' Logoff here follows the last row; the error exit above logs off on its own, and
            ' the logon failure exit returns before any logoff.
            acctXfc.LogOff(False)
        End With

    End Sub

    Private Sub MIQBAccountFinder_HelpRequested(ByVal sender As System.Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested

        Help.ShowHelp(Me, HelpIndex.HelpFileName, HelpNavigator.TopicId, HelpIndex.MIQBAccountFinder_base)
        ' Marking the event handled keeps it from being passed on to the parent control for
        ' further help processing.
        hlpevent.Handled = True

    End Sub


End Class
