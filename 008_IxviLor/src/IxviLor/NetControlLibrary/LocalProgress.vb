Namespace IxviLor.NetControlLibrary
Public Class LocalProgress

	Public Sub New(Optional ByVal hideCancel As Boolean = False)
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

		'Add any initialization after the InitializeComponent() call
		pbPercents.Minimum = 0
		' The bar stays hidden until SetMax sets its maximum and shows it.
		pbPercents.Hide()
		If hideCancel Then
			btnCancel.Hide()
		End If
	End Sub

	''' <summary>
	''' Becomes True on a Cancel click or on any close of the form; nothing here sets it back to
	''' False.
	''' </summary>
	Public canceled As Boolean = False

	Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
		canceled = True
	End Sub

	Private Sub LocalProgress_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
		canceled = True
	End Sub

	Public Sub SetMax(ByVal maxVal As Integer)
		IxviLor.ClientGlobals.MIUtils.ResetTimeoutTimer(Nothing)
		pbPercents.Maximum = maxVal
		pbPercents.Show()
	End Sub

	Public Sub UpdateStatus(ByVal text As String, ByVal value As Integer)
		IxviLor.ClientGlobals.MIUtils.ResetTimeoutTimer(Nothing)
		txtInfo.Text = text
		pbPercents.Value = value
		' DoEvents lets the label, bar and Cancel button repaint and respond while the caller
		' keeps the UI thread busy.
		Application.DoEvents()
	End Sub
End Class
End Namespace
