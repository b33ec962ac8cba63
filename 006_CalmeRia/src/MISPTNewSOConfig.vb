Imports System.ComponentModel
''' <summary>
''' Checks the typed sales order number against the accounting interface when the text box
''' validates, showing the green tick or the red cross. A free number is stored in salesOrderNumber
''' and sets allValidated; the check needs acctxfc, which only the constructor taking an interface
''' sets.
''' </summary>
Public Class MISPTNewSOConfig
    Inherits MIAccountingNewSOConfig

    Private acctxfc As MISPTInterface

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Public Sub New(ByRef xfc As MIAccountingInterface)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        acctxfc = xfc
        ' Only the red cross shows until a free number is entered.
        soNumberOk.Hide()
    End Sub

    Private Sub soNumber_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles soNumber.Validating
        If acctxfc.SONumInUse(soNumber.Text) Then
            MessageBox.Show("Sales Order Number " & soNumber.Text & " already exists in Peachtree!", "", MessageBoxButtons.OK, MessageBoxIcon.Error)
            soNumberOk.Hide()
            soNumberNotOk.Show()
            salesOrderNumber = Nothing
            allValidated = False
        Else
            salesOrderNumber = soNumber.Text
            soNumberOk.Show()
            soNumberNotOk.Hide()
            allValidated = True
        End If
    End Sub

End Class
