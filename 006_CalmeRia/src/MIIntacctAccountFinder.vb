Imports IxviLor.ClientGlobals
Public Class MIIntacctAccountFinder
    Inherits MIAccountingAccountFinder

    ''' <summary>
    ''' The license check runs before InitializeComponent. A failed check throws SBMLicenseException
    ''' with the text that CheckLicense put in errStr, so no controls are built.
    ''' </summary>
    Public Sub New(Optional ByVal mode As Integer = 0)
        MyBase.New(mode)

        Dim errStr As String = ""

        If (Not MIPermissions.CheckLicense(27, True, errStr)) Then
            Throw New SBMLicenseException(errStr)
        End If

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        Dim currAssembly As System.Reflection.Assembly = Me.GetType().Assembly
        Dim cultureString As String = Windows.Forms.Application.CurrentCulture.ThreeLetterISOLanguageName.ToUpper
        ' The resource name is the assembly name plus ".IntacctRes" plus the upper-cased
        ' three-letter language code. For an English culture, "eng" becomes "ENG".
        Me.rmLocal = New System.Resources.ResourceManager(currAssembly.GetName().Name + ".IntacctRes" + cultureString, currAssembly)
    End Sub

    Private Sub MIIntacctAccountFinder_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested

        Help.ShowHelp(Me, HelpIndex.HelpFileName, HelpNavigator.TopicId, HelpIndex.MIIntacctAccountFinder_base)
        hlpevent.Handled = True
    End Sub

    ''' <summary>
    ''' Fetches every GL account from the interface. If errTable reports errors, they are cleared
    ''' and no rows are added.
    ''' </summary>
    Protected Overrides Sub UpdateAccounts()

        Dim accts As List(Of IntacctAPI.GLAccountList.GLAccount) = CType(acctXfc, MIIntacctInterface).GetAccounts()

        If (MIShowErrors.CheckForErrors(acctXfc.errTable, "Error updating Accounts.", True, False, "")) Then
            acctXfc.ClearErrors()
            Return
        End If

        For Each xAcct As IntacctAPI.GLAccountList.GLAccount In accts

            Dim vrow As DataRow = table.NewRow
            vrow.Item("Name") = xAcct.Title
            vrow.Item("FullName") = xAcct.Title
            vrow.Item("acctNum") = xAcct.AccountNumber
            ' The account type is matched case-insensitively after trimming. Types other than
            ' balance sheet and income statement leave Type unset.
            Select Case xAcct.AccountType.ToLower.Trim()
                Case "balancesheet"
                    vrow.Item("Type") = gGLAcctTypes.Balance
                Case "incomestatement"
                    vrow.Item("Type") = gGLAcctTypes.Income
                Case Else

            End Select

            ' Active is True only when the trimmed, lower-cased status equals "active". For
            ' example, " Active " gives True and "inactive" gives False.
            vrow.Item("Active") = IIf(xAcct.Status.ToLower.Trim() = "active", True, False)

            table.Rows.Add(vrow)
        Next
    End Sub

End Class
