#Region "Imports"

Imports IxviLor.Client

#End Region ' Imports

''' <summary>
''' Invoice options panel adding a payable-account field and finder button to inherited
''' controls.
''' </summary>
Public Class MIQBOInvoiceOpts
    Inherits MIAccountingInvoiceOpts

#Region "Public Methods"
    Public Sub New(ByRef xfc As MIAccountingInterface)
        MyBase.New(xfc)
        ' Runs after the base constructor because the designer code configures inherited
        ' controls like invoiceNum.
        Me.InitializeComponent()
    End Sub
#End Region 'Public Methods

#Region "Event Handlers"
    Private Sub btnFindAccount_Click(sender As Object, e As System.EventArgs) Handles btnFindAccount.Click
        ' Using disposes the finder after its selection is read.
        Using SourceAcctFinder As MIAccountingAccountFinder = MIAccountingInterface.FindAccountingAccount()
            ' Without a finder or a selected name, the field keeps its value.
            If SourceAcctFinder IsNot Nothing AndAlso _
                SourceAcctFinder.selectedAccountName IsNot Nothing Then
                apAccount.ValueData = SourceAcctFinder.selectedAccountName
            End If
        End Using
    End Sub


    Private Sub MIQBOInvoiceOpts_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        Dim apAcct As String = IxviLor.ClientGlobals.MIConfigManager.GetOptionXML("QBAPAccount")
        apAccount.ValueData = apAcct
        ' Hidden on load, yet the field still holds the saved account.
        apAccount.Visible = False
        btnFindAccount.Visible = False
    End Sub

#End Region 'Event Handlers

End Class
