Imports System.Xml.Linq
Imports Toolkit

Public Class APTermsResponse
	Inherits ListResponse

	Private _terms As New List(Of APTerm)

	Public ReadOnly Property Terms As List(Of APTerm)
		Get
			Return _terms
		End Get
	End Property

	Public Overrides ReadOnly Property Operation As String
		Get
			Return "Read Accounts Payable Terms"
		End Get
	End Property

	Protected Friend Overrides Sub ParseResult(xml As XDocument, controlID As String)
		Dim parsedValue As Integer
		Dim xResult = GetResultElement(xml, controlID)
		' Every apterm element anywhere under the result is read. Status is True only for exactly
		' "active", which is case-sensitive. Each Due number takes the first matching descendant.
		' A missing or non-numeric value gives 0, so "30" becomes 30 and "net" becomes 0.
		Dim xAPTerms = From xAPTerm In xResult.Descendants(XName.Get("apterm", ""))
					   Select New APTerm With {.Name = xAPTerm.<name>.Value,
											   .Description = xAPTerm.<description>.Value,
											   .Status = xAPTerm.<status>.Value = "active",
											   .Due = New APTerm.DateModifier With {.DaysForward = If(Integer.TryParse(xAPTerm...<daysforward>.Value, parsedValue), parsedValue, 0),
																					.DayOfMonth = If(Integer.TryParse(xAPTerm...<dayofmonth>.Value, parsedValue), parsedValue, 0),
																					.MonthsForward = If(Integer.TryParse(xAPTerm...<monthsforward>.Value, parsedValue), parsedValue, 0)}
											  }

		' The deferred query runs here. Results are appended, so parsing twice accumulates
		' duplicate terms.
		For Each aTerm In xAPTerms
			_terms.Add(aTerm)
		Next
	End Sub
End Class
