Imports System.Collections.Generic
Imports System.Xml.Linq

''' <summary>
'''     Represents a read by query operation got currencies
''' </summary>
''' <remarks>
'''  Please see Intacct XML API Developer Guide for more details.
'''  This is the backward function of <see cref="IntacctCommand.ReadCurrenciesByQuery"/>.
''' </remarks>
Public Class ReadCurrenciesByQueryResponse
    Inherits ReadObjectsByQueryResponseBase

    Public Sub New()
        ' Intentionally left blank.
    End Sub

    ''' <summary>
    ''' Unlike the other list fields, this one stays Nothing until ParseResult runs, so reading
    ''' Currencies before parsing returns Nothing.
    ''' </summary>
    Private _currencies As List(Of Currency)
    Public ReadOnly Property Currencies() As List(Of Currency)
        Get
            Return _currencies
        End Get
    End Property


    ''' <summary>
    ''' Fixed descriptive label for this response; the parse does not read it.
    ''' </summary>
    Public Overrides ReadOnly Property Operation() As String
        Get
            Return "Read Transaction Currencies"
        End Get
    End Property


    'WEBSVCS-848 handle both upper and lower case element names - some instances have uppercase 
    Protected Friend Overrides Sub ParseResult(xml As XDocument, controlID As String)
        ' The base class parses its part of the same result before the currency elements are
        ' read.
        MyBase.ParseResult(xml, controlID)

        Dim resultElement = GetResultElement(xml, controlID)
        ' Lowercase trxcurrencies is tried first. The uppercase name is searched only when no
        ' lowercase element exists anywhere under the result, so a result holding both keeps
        ' only the lowercase ones. The child fields are always read with the names as written
        ' below.
        Dim currencies = resultElement.Descendants("trxcurrencies")
        If (currencies.Count = 0) Then
            currencies = resultElement.Descendants("TRXCURRENCIES")
        End If

        _currencies = currencies.
            Select(Function(c)
                       ' Each field takes the text of its first matching child, or Nothing
                       ' when that child is absent. IsBaseCurrency is True only for the exact
                       ' text "T", so "t" or "true" give False. Alignment is read from the
                       ' element named ALIGNMENT exactly. Because the If expression is typed
                       ' Integer, text that is not an integer gives 0; for example, an empty
                       ' element yields Alignment 0.
                       Return New Currency With {
                           .Code = c.Elements("CODE").Value,
                           .FullName = c.Elements("FULLNAME").Value,
                           .Symbol = c.Elements("SYMBOL").Value,
                           .ISO = c.Elements("ISO").Value,
                           .Format = c.Elements("FORMAT").Value,
                           .Name = c.Elements("NAME").Value,
                           .Subname = c.Elements("SUBNAME").Value,
                           .DecimalSeparator = c.Elements("DECIMAL_SEP").Value,
                           .ThousandSeparator = c.Elements("THOUSAND_SEP").Value,
                           .IsBaseCurrency = (c.Elements("ISBASECURR").Value = "T"),
                           .Alignment = If(Integer.TryParse(c.Elements("ALIGNMENT").Value, Nothing), Integer.Parse(c.Elements("ALIGNMENT").Value), Nothing)
                       }
                   End Function).ToList()
    End Sub
End Class
