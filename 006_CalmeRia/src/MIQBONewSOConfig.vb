Imports IxviLor.ClientGlobals
Imports System.ComponentModel
Imports CalmeRia.CalvoVan

Partial Public Class MIQBONewSOConfig
    Inherits MIAccountingNewSOConfig
    ''' <summary>
    ''' Set only by the constructor that takes an interface. The parameterless constructor leaves it
    ''' Nothing, and soNumberIsValid uses it.
    ''' </summary>
    Private _qboXfc As MIQBOInterface

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        
        ' Add any initialization after the InitializeComponent() call.

    End Sub
    Public Sub New(ByRef xfc As MIAccountingInterface)
        InitializeComponent()
        _qboXfc = CType(xfc, MIQBOInterface)
        ' Only the not-ok marker shows until a number passes validation.
        Me.soNumberOk.Hide()
    End Sub

    ''' <summary>
    ''' Blank or whitespace-only text fails without contacting the service. Any other text fails
    ''' only when an estimate with that number already exists. Each failure shows its own message
    ''' box.
    ''' </summary>
    Private Function soNumberIsValid() As Boolean
        Dim valid As Boolean
        If String.IsNullOrWhiteSpace(soNumber.Text) Then
            MessageBox.Show(_qboXfc.rmLocal.GetString("invalidSONumber"), "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            valid = False
        Else
            ' The status text is built from the typed number and passed to the lookup along with
            ' the number itself.
            Dim verify As String = MIUtils.MessageReplace(_qboXfc.rmLocal, "readingSalesEstimateStatus", {soNumber.Text})
            If _qboXfc.SalesTransactionExists(Enums.SalesTransactionTypeEnum.Estimate, verify, soNumber.Text, Nothing) Then
                MessageBox.Show(MIUtils.MessageReplace(_qboXfc.rmLocal, "salesEstimateExists", {soNumber.Text}), "", MessageBoxButtons.OK, MessageBoxIcon.Error)
                valid = False
            Else
                valid = True
            End If
        End If
        Return valid
    End Function

    ''' <summary>
    ''' Never sets e.Cancel, so focus can leave the field while it is invalid. allValidated is set
    ''' on success and cleared, with salesOrderNumber, on failure.
    ''' </summary>
    Private Sub soNumber_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles soNumber.Validating
        If soNumberIsValid() Then
            salesOrderNumber = soNumber.Text()
            Me.soNumberOk.Show()
            Me.soNumberNotOk.Hide()
            allValidated = True
        Else
            soNumberOk.Hide()
            soNumberNotOk.Show()
            salesOrderNumber = Nothing
            allValidated = False
        End If
    End Sub


End Class
