Imports CalmeRia.CPAAccountFinderDS
Imports Infragistics.Win.UltraWinGrid
Imports IxviLor.ClientGlobals

''' <summary>
''' Account finder for Office Accounting. The constructor refuses to build the form without a
''' license, and UpdateAccounts fills the base form's table from the accounts view of the accounting
''' interface.
''' </summary>
Public Class MISBAAccountFinder
    Inherits MIAccountingAccountFinder

    Public Sub New(Optional ByVal mode As Integer = 0)
        MyBase.New(mode)

        Dim strMsg As String = ""
        Dim tmpPerm As IxviLor.ClientGlobals.MIPermissions = Nothing
        Dim allowed As Boolean

        ' The license check reports its reason through strMsg, which is passed by reference, and
        ' that text becomes the exception message below.
        allowed = tmpPerm.CheckLicense(gLicenseTypes.AcctMicrosoft, True, strMsg)
        If Not allowed Then
            ' Throwing here ends construction before InitializeComponent runs, so no finder form
            ' is ever built without the license.
            Throw New SBMLicenseException(strMsg)
        End If

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' now initialize resource manager for this locale's resources
        Dim assm As System.Reflection.Assembly = Me.GetType.Assembly
        Dim sLocale As String = System.Windows.Forms.Application.CurrentCulture.ThreeLetterISOLanguageName.ToUpper

        ' The resource base name joins the assembly name, ".SBARes" and the upper-cased
        ' three-letter language code; for an English culture the code is "ENG", giving
        ' "<assembly>.SBAResENG".
        rmLocal = New System.Resources.ResourceManager(assm.GetName.Name & ".SBARes" & sLocale, assm)
    End Sub

    ' Small Business Accounting objects don't have all the properties we need populated
    '   in their collections.  For example, we don't get the account type with the accounts
    '   enumeration.  Therefore we use an internal function in MISBAInterface.xfc that builds
    '   the accounts view the way we like.
    Private Sub MISBAAccountFinder_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'by default hide FullName column (that's for ACCPAC only)
        CType(accountsGrid, UltraGridBase).DisplayLayout.Bands(ROOT_GRID_BAND).Columns("FullName").Hidden = True
    End Sub

    Protected Overrides Sub UpdateAccounts()
        ' If logon fails, the form closes without adding any rows, so the account list stays
        ' empty.
        If Not acctXfc.LogOn(False, False) Then
            Me.Close()
            Return
        End If

        ' The cast requires acctXfc to be an MISBAInterface; any other interface type throws
        ' InvalidCastException here.
        Dim sbview As DataView = CType(acctXfc, MISBAInterface).AccountsView

        'populate ActualAccounts from DataView, inserting a row for each account in the DataView
        Dim view_row As DataRowView
        Dim tbl_row As DataRow
        For Each view_row In sbview
            ' Populate table
            tbl_row = table.NewRow
            ' Description and FullName both take the account's Name.
            tbl_row(DESCRIPTION_FN) = view_row("Name")
            tbl_row(FULLNAME_FN) = view_row("Name")
            ' An account with no DisplayNumber, or a DBNull one, uses its name as the number. For
            ' example, an account named "Cash" with no number shows "Cash" in both columns.
            If Not view_row("DisplayNumber") Is Nothing AndAlso Not IsDBNull(view_row("DisplayNumber")) Then
                tbl_row(ACCT_NUM_FN) = view_row("DisplayNumber")
            Else
                tbl_row(ACCT_NUM_FN) = view_row("Name")
            End If

            tbl_row(ACCT_TYPE_FN) = view_row("FinancialAccountType")
            tbl_row(ISACTIVE_FN) = view_row("Active")

            table.Rows.Add(tbl_row)
        Next

        ' The log off comes only after every row is added, because the view is read while the
        ' session is open.
        acctXfc.LogOff(False)
    End Sub

    Private Sub MISBAAccountFinder_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        ' The Closed handler logs off only when a session is still open, so it does not repeat the
        ' log off that UpdateAccounts already did.
        If acctXfc.IsLoggedOn Then
            acctXfc.LogOff(False)
        End If
    End Sub

    Private Sub MISBAAccountFinder_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles MyBase.HelpRequested
        Help.ShowHelp(Me, IxviLor.ClientGlobals.HelpIndex.HelpFileName, HelpNavigator.TopicId, IxviLor.ClientGlobals.HelpIndex.MISBAAccountFinder_base)
        hlpevent.Handled = True
    End Sub
End Class
