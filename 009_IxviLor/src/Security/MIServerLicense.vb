Imports System.ComponentModel

Namespace Security
	''' <summary>
	''' Holds the key given to the constructor and returns it as LicenseKey; Dispose has nothing to
	''' release.
	''' </summary>
	Public Class MIServerLicense
		Inherits License

		Private mKey As String

		Public Sub New(ByVal key As String)
			mKey = key
		End Sub

		Public Overrides Sub Dispose()

		End Sub

		Public Overrides ReadOnly Property LicenseKey() As String
			Get
				Return mKey
			End Get
		End Property
	End Class
End Namespace
