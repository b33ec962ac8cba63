Imports System.Xml.Linq
Imports Toolkit

Public Class CompanyPrefsResponse
	Inherits IntacctResponseBase

	Private _prefs As New Dictionary(Of String, String)

	Public ReadOnly Property Preferences As Dictionary(Of String, String)
		Get
			Return _prefs
		End Get
	End Property

	Public Overrides ReadOnly Property Operation As String
		Get
			Return "Get Company Preferences"
		End Get
	End Property

	Protected Friend Overrides Sub ParseResult(xml As XDocument, controlID As String)
		Dim xResult = GetResultElement(xml, controlID)
		' Each companypref element becomes a pair of its preference text and its prefvalue text.
		Dim xPrefs = From xPref In xResult.Descendants(XName.Get("companypref", ""))
					 Select New KeyValuePair(Of String, String)(xPref.<preference>.Value, xPref.<prefvalue>.Value)

		For Each pref In xPrefs
			' Dictionary.Add throws on a duplicate preference name. It also throws on a missing
			' preference element, whose Value is Nothing.
			_prefs.Add(pref.Key, pref.Value)
		Next
	End Sub
End Class
