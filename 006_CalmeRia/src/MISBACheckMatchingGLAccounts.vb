''' <summary>
''' Office Accounting version of the GL account matching check. It sets its own captions and
''' resources, and it overrides the account-type test so that statutory accounts are flagged.
''' </summary>
Public Class MISBACheckMatchingGLAccounts
    Inherits MICheckMatchingGLAccounts

    Public Sub New()
        MyBase.New()
        InitializeComponent()

        ' now initialize resource manager for this locale's resources
        Dim assm As System.Reflection.Assembly = Me.GetType.Assembly
        Dim sLocale As String = System.Windows.Forms.Application.CurrentCulture.ThreeLetterISOLanguageName.ToUpper

        ' Every constructor loads ".SBARes" resources, so text lookups do not depend on the
        ' constructor that built the form.
        rmLocal = New System.Resources.ResourceManager(assm.GetName.Name & ".SBARes" & sLocale, assm)
    End Sub

    ''' <summary>
    ''' The dataset and the optional interface are handed straight to the base class, which owns
    ''' them. This class only adds the layout and the resource manager.
    ''' </summary>
    Public Sub New(ByRef subledgerDS As DataSet, Optional ByRef useXFC As MIAccountingInterface = Nothing)
        MyBase.New(subledgerDS, useXFC)

        InitializeComponent()

        ' now initialize resource manager for this locale's resources
        Dim assm As System.Reflection.Assembly = Me.GetType.Assembly
        Dim sLocale As String = System.Windows.Forms.Application.CurrentCulture.ThreeLetterISOLanguageName.ToUpper

        rmLocal = New System.Resources.ResourceManager(assm.GetName.Name & ".SBARes" & sLocale, assm)
    End Sub

    Public Sub New(ByRef procTbl As DataTable, Optional ByRef useXFC As MIAccountingInterface = Nothing)
        MyBase.New(procTbl, useXFC)

        InitializeComponent()

        ' now initialize resource manager for this locale's resources
        Dim assm As System.Reflection.Assembly = Me.GetType.Assembly
        Dim sLocale As String = System.Windows.Forms.Application.CurrentCulture.ThreeLetterISOLanguageName.ToUpper

        rmLocal = New System.Resources.ResourceManager(assm.GetName.Name & ".SBARes" & sLocale, assm)
    End Sub

    ''' <summary>
    ''' The account id and name go unchanged to the base constructor, which performs the check for
    ''' that single account.
    ''' </summary>
    Public Sub New(ByVal acctId As String, ByVal acctName As String, Optional ByRef useXFC As MIAccountingInterface = Nothing)
        MyBase.New(acctId, acctName, useXFC)
        InitializeComponent()

        ' now initialize resource manager for this locale's resources
        Dim assm As System.Reflection.Assembly = Me.GetType.Assembly
        Dim sLocale As String = System.Windows.Forms.Application.CurrentCulture.ThreeLetterISOLanguageName.ToUpper

        rmLocal = New System.Resources.ResourceManager(assm.GetName.Name & ".SBARes" & sLocale, assm)
    End Sub

    Private Sub MISBACheckMatchingGLAccounts_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The product name is appended to whatever caption the button already carries, once for
        ' each Load.
        btnCreateInAccounting.Text += "Office Accounting"
    End Sub

    ''' <summary>
    ''' The result is True only when the name resolves to an account of the StatutoryAccount type.
    ''' Unknown names and every other account type give False, returned as a boxed Boolean.
    ''' </summary>
    Protected Overrides Function CheckInvalidAccountType(ByVal accountName As Object) As Object
        Dim FinAcct As Microsoft.BusinessSolutions.SmallBusinessAccounting.IFinancialAccount

        ' The name is looked up in the live FinancialAccounts collection of the Office Accounting
        ' instance. This requires acctXfc to be an MISBAInterface.
        FinAcct = MISBAInterface.GetAccountByName(CType(acctXfc, MISBAInterface).SbaInstance.FinancialAccounts, CStr(accountName))
        If FinAcct Is Nothing Then
            Return False
        Else
            'Nest the tests so we don't invoke the statutory accounts on accounts that don't exist
            If FinAcct.FinancialAccountType = Microsoft.BusinessSolutions.SmallBusinessAccounting.FinancialAccountType.StatutoryAccount Then
                Return True
            Else
                Return False
            End If
        End If
    End Function

    Private Sub MISBACheckMatchingGLAccounts_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles MyBase.HelpRequested
        ' The help topic is specific to this form, and marking the event handled stops the request
        ' from passing to parent controls.
        Help.ShowHelp(Me, IxviLor.ClientGlobals.HelpIndex.HelpFileName, HelpNavigator.TopicId, IxviLor.ClientGlobals.HelpIndex.MISBACheckMatchingGLAccounts_base)
        hlpevent.Handled = True
    End Sub
End Class
