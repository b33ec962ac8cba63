Imports Infragistics.Win.Misc
Imports Infragistics.Win.UltraWinEditors
Imports IxviLor.ClientGlobals

''' -----------------------------------------------------------------------------
Public Class MIQBInvoiceOpts
    Inherits MIAccountingInvoiceOpts

#Region " Class Data "

#End Region ' Class Data

#Region " Constructors and Destructors "

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' <param name="xfc"></param>
    ''' -----------------------------------------------------------------------------
    Public Sub New(ByRef xfc As MIAccountingInterface)
        MyBase.New(xfc)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

#End Region ' Constructors and Destructors

#Region " Event Handlers "

    Private Sub btnFindAccount_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFindAccount.Click

        ' The finder comes from a shared factory on MIAccountingInterface. Using disposes it once
        ' its selection has been read, and a Nothing result is allowed by the check below.
        Using accountFinder As MIAccountingAccountFinder = MIAccountingInterface.FindAccountingAccount()
            If accountFinder IsNot Nothing AndAlso accountFinder.selectedAccountName IsNot Nothing Then
                ' Only a chosen account replaces the field, so closing the finder without a choice
                ' keeps the current value.
                Me.apAccount.ValueData = accountFinder.selectedAccountName
            End If
        End Using

    End Sub

    Private Sub MIQBInvoiceOpts_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Each load refills the field from the stored QBAPAccount option, overwriting whatever the
        ' control held.
        Dim ap_text As String = MIConfigManager.GetOptionXML("QBAPAccount")
        Me.apAccount.ValueData = ap_text

    End Sub

#End Region ' Event Handlers


End Class
