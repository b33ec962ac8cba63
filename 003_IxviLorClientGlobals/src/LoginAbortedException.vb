Option Strict On
Option Explicit On

Imports Microsoft.VisualBasic
Imports System.Windows.Forms
Imports System.Text
Imports System.Reflection

''' <summary>
''' Exception raised when the login is aborted
''' </summary>
<Serializable()> _
Public Class LoginAbortedException
	Inherits ApplicationException

	Private assem As [Assembly]
	Private sLang As String
	Private rmlocal As System.Resources.ResourceManager

	''' <summary>
	''' Provide custom contstructor
	''' </summary>
	''' <remarks></remarks>
	Public Sub New()
		MyBase.New()

		assem = Me.GetType.Assembly
		' Three-letter ISO language code of the application's current culture, uppercased, so
		' English yields "ENG".
		sLang = Application.CurrentCulture.ThreeLetterISOLanguageName.ToUpper
		' Each language has its own resource set, named by appending that code, e.g.
		' "IxviLor.ClientGlobals.ResENG", looked up in this exception's own assembly.
		rmlocal = New System.Resources.ResourceManager("IxviLor.ClientGlobals.Res" & sLang, assem)
	End Sub

	''' <summary>
	''' Get the exeption message
	''' </summary>
	Public Overrides ReadOnly Property Message() As String
		Get
			' The text is looked up under "loginReset" on every read, replacing the base
			' exception's message when a resource set exists for the language.
			Try
				Return rmlocal.GetString("loginReset")
			Catch ex As System.Resources.MissingManifestResourceException
				Return MyBase.Message
			End Try
		End Get
	End Property

End Class
