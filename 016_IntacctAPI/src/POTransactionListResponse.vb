Imports System.Collections.Generic
Imports System.Xml
Imports System.Xml.Linq

''' <summary>
'''     Response for Get operation of potransaction
''' </summary>
''' <remarks>
'''  This response holds purchase orders.
'''  Please see Intacct XML API Developer Guide for more details.
''' </remarks>
Public Class POTransactionListResponse
    Inherits ListResponse

    ''' <summary>
    ''' Starts as an empty list, so Transactions never returns Nothing before parsing;
    ''' ParseResult replaces the whole list rather than adding to it.
    ''' </summary>
    Private _transactions As New List(Of POTransaction)
    ''' <summary>
    '''     Collection of purchase orders defined in intacct
    ''' </summary>
    Public ReadOnly Property Transactions As List(Of POTransaction)
        Get
            Return _transactions
        End Get
    End Property

    ''' <summary>
    ''' Fixed descriptive label for this response; the parse below does not read it.
    ''' </summary>
    Public Overrides ReadOnly Property Operation() As String
        Get
            Return "Get Purchase Order List"
        End Get
    End Property

    Protected Friend Overrides Sub ParseResult(ByVal xml As XDocument, ByVal controlID As String)
        ' ct is one scratch variable shared by all six date-part parses; each If reads it
        ' right after its own TryParse, so no part picks up another part's value.
        Dim ct As Integer
        ' Every potransaction element at any depth below the result becomes one POTransaction,
        ' and a missing child element gives Nothing through the Value extension. Each date
        ' part falls back on its own. A missing or non-numeric created part takes the matching
        ' part of DateTime.MinValue (year 1, month 1, day 1), and a due part takes the
        ' matching part of DateTime.MaxValue (9999, 12, the month's last day), so an empty
        ' datedue gives 31 December 9999. Items come only from the potransitem descendants of
        ' that transaction. A quantity such as "2.5", or an empty one, fails Integer.TryParse
        ' and becomes 0.
        _transactions = GetResultElement(xml, controlID).Descendants("potransaction").
            Select(Function(t) New POTransaction With {.FullID = t.Elements("transactionid").Value,
                 .Type = t.Elements("transactiontype").Value,
                 .VendorID = t.Elements("vendorid").Value,
                 .Created = New DateTime(If(Integer.TryParse(t.Elements("datecreated").Elements("year").Value, ct), ct, DateTime.MinValue.Year),
                                         If(Integer.TryParse(t.Elements("datecreated").Elements("month").Value, ct), ct, DateTime.MinValue.Month),
                                         If(Integer.TryParse(t.Elements("datecreated").Elements("day").Value, ct), ct, DateTime.MinValue.Day)),
                .Due = New DateTime(If(Integer.TryParse(t.Elements("datedue").Elements("year").Value, ct), ct, DateTime.MaxValue.Year),
                                         If(Integer.TryParse(t.Elements("datedue").Elements("month").Value, ct), ct, DateTime.MaxValue.Month),
                                         If(Integer.TryParse(t.Elements("datedue").Elements("day").Value, ct), ct, DateTime.DaysInMonth(If(Integer.TryParse(t.Elements("datedue").Elements("year").Value, ct), ct, DateTime.MaxValue.Year), If(Integer.TryParse(t.Elements("datedue").Elements("month").Value, ct), ct, DateTime.MaxValue.Month)))),
                 .Items = t.Descendants("potransitem").Select(
                     Function(i) New POTransaction.Item With {
                         .ID = i.Elements("itemid").Value,
                         .Description = i.Elements("itemdesc").Value,
                         .Quantity = If(Integer.TryParse(i.Elements("quantity").Value, Nothing), Integer.Parse(i.Elements("quantity").Value), 0),
                         .Unit = i.Elements("unit").Value,
                         .Location = i.Elements("locationid").Value
                     }).ToList
                 }).ToList()
    End Sub
End Class
