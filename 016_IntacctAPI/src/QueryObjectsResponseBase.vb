Imports System.Xml
Imports System.Linq
Imports System.Xml.Linq
Imports System.Collections.Generic

''' <summary>
'''     All the query object responses inherit from this command. 
'''     Originally in v 1.1 read objects and query objects were 
'''     the same but by 2.1 the query operation got more complicated.
''' </summary>
''' <remarks>
'''  Initially in this toolkit, each command represented a single 
'''  function execution in intacct api. As there were more then one
'''  object types returned responses were named by object. Standard
'''  query operation results are the same for most object types; 
'''  however read (the older operation) in intacct api is different.
'''  Read objects operation results were way simpler. 
''' </remarks>
Public MustInherit Class QueryObjectsResponseBase
	Inherits IntacctResponseBase

       ''' <summary>
       ''' The four paging figures start at 0.
       ''' </summary>
       Private _numRemaining As Integer = 0		
	Private _totalCount As Integer = 0		
	Private _offset As Integer = 0		
	Private _count As Integer = 0		
	
	''' <summary>
	'''     Count of objects returned in response
	''' </summary>
	Public ReadOnly Property Count As Integer
		Get
			Return _count
		End Get
	End Property

	''' <summary>
	'''     Total number of records matching query
	''' </summary>
	Public ReadOnly Property TotalCount As Integer
		Get
			Return _totalCount
		End Get
	End Property

	''' <summary>
	'''     Number of records remaining after current response
	''' </summary>
	Public ReadOnly Property NumberRemaining As Integer
		Get
			Return _numRemaining
		End Get
	End Property

	''' <summary>
	'''     Offset from original query (used in paging)
	''' </summary>
	Public ReadOnly Property Offset As Integer
		Get
			Return _offset
		End Get
	End Property

	''' <summary>
	''' Reads the paging figures from the attributes of the data child of the result element.
	''' The attribute axis on the element sequence uses the first data element and yields
	''' Nothing when there is none.
	''' </summary>
	Protected Friend Overrides Sub ParseResult(ByVal xml As XDocument, controlID As String)
		Dim queryDataResult = GetResultElement(xml, controlID).Elements("data")
		If queryDataResult Is Nothing Then Exit Sub

		' Integer.TryParse writes 0 when parsing fails, so a missing or non-numeric attribute
		' sets its figure to 0 rather than keeping an earlier value. For example, count="100"
		' totalcount="250" numremaining="150" offset="0" give Count 100, TotalCount 250,
		' NumberRemaining 150 and Offset 0.
		Integer.TryParse(queryDataResult.@count, _count)
		Integer.TryParse(queryDataResult.@totalcount, _totalCount)
		Integer.TryParse(queryDataResult.@numremaining, _numRemaining)
		Integer.TryParse(queryDataResult.@offset, _offset)
	End Sub

	''' <summary>
	''' Protected, so only subclasses create instances.
	''' </summary>
	Protected Sub New()
		' Intentionally blank
	End Sub
End Class

   ''' <summary>
   '''     Represents a read by query operation got entryLines
   ''' </summary>
   ''' <remarks>
   '''  Please see Intacct XML API Developer Guide for more details.
   '''  This is the backward function of <see cref="IntacctCommand.ReadOrderEntryTransactionLinesByQuery"/>.
   ''' </remarks>
   Public Class ReadOrderEntryTransactionLinesByQueryResponse
       Inherits ReadObjectsByQueryResponseBase

       ''' <summary>
       ''' Starts as an empty list; ParseResult replaces it with the parsed lines.
       ''' </summary>
       Private _orderEntryTransactionLineList As New List(Of SOTransaction.Item)

       Public ReadOnly Property OrderEntryTransactionLineList As List(Of SOTransaction.Item)
           Get
               Return _orderEntryTransactionLineList
           End Get
       End Property

       Public Overrides ReadOnly Property Operation() As String
           Get
               Return "Read Order Entry Transaction Lines"
           End Get
       End Property


       Protected Friend Overrides Sub ParseResult(xml As XDocument, controlID As String)
           ' The base class parses its part of the same result first.
           MyBase.ParseResult(xml, controlID)

           Dim resultElement = GetResultElement(xml, controlID)
           ' Lowercase sodocumententry elements are matched at any depth, while their fields are
           ' read by the names written below.
           _orderEntryTransactionLineList = resultElement.Descendants("sodocumententry").
               Select(Function(i)
                          ' QuantityConverted is assigned before Quantity because the initializer
                          ' reads .QuantityConverted back from the new object. Placed later, the
                          ' subtraction would read the property's default. Missing or non-numeric
                          ' numbers become 0: QUANTITY 10 and QTY_CONVERTED 4 give
                          ' QuantityConverted 4 and Quantity 6, while a missing QTY_CONVERTED
                          ' leaves Quantity at 10. Text fields such as Line stay Nothing when
                          ' absent.
                          Return New SOTransaction.Item With {
                              .Record = i.Elements("RECORDNO").Value,
                              .HeaderRecord = i.Elements("DOCHDRNO").Value,
                              .ID = i.Elements("ITEMID").Value,
                              .Description = i.Elements("ITEMDESC").Value,
                              .Location = i.Elements("WAREHOUSE.LOCATION_NO").Value,
                              .QuantityConverted = If(Decimal.TryParse(i.Elements("QTY_CONVERTED").Value, Globalization.NumberStyles.Number, Globalization.CultureInfo.InvariantCulture, Nothing), Decimal.Parse(i.Elements("QTY_CONVERTED").Value, Globalization.CultureInfo.InvariantCulture), Nothing),
                              .Quantity = If(Decimal.TryParse(i.Elements("QUANTITY").Value, Globalization.NumberStyles.Number, Globalization.CultureInfo.InvariantCulture, Nothing), Decimal.Parse(i.Elements("QUANTITY").Value, Globalization.CultureInfo.InvariantCulture), Nothing) - .QuantityConverted, 'Quantity is the originally ordered quantity, but officially lines now contain quantity remaining. Originally ordered = Quantity + Converted (Invoice or Partial Converted)
                              .Unit = i.Elements("UNIT").Value,
                              .Line = i.Elements("LINE_NO").Value,
                              .UOMGroupKey = i.Elements("ITEM.UOMGRPKEY").Value
                          }
                      End Function).ToList
       End Sub
   End Class

   ''' <summary>
   '''     Represents a query operation of sodocument
   ''' </summary>
   ''' <remarks>
   '''  Please see Intacct XML API Developer Guide for more details.
   '''  This class is derived from QueryObjectsResponseBase because
   '''  query response is very different than read response.
   ''' </remarks>
   Public Class QuerySODocumentsResponse
       Inherits QueryObjectsResponseBase

       ''' <summary>
       ''' Starts as an empty list; ParseResult replaces it with the parsed documents.
       ''' </summary>
       Private _orderEntryTransactionList As New List(Of SOTransaction)
       Public ReadOnly Property OrderEntryTransactionList As List(Of SOTransaction)
           Get
               Return _orderEntryTransactionList
           End Get
       End Property

       ''' <summary>
       ''' Fixed descriptive label for this response; the parse does not read it.
       ''' </summary>
       Public Overrides ReadOnly Property Operation() As String
           Get
               Return "Read Order Entry Transactions"
           End Get
       End Property

       Protected Friend Overrides Sub ParseResult(xml As XDocument, controlID As String)
           ' Runs the paging parse first, so Count, TotalCount, NumberRemaining and Offset come
           ' from the same response.
           MyBase.ParseResult(xml, controlID)

           Dim resultElement = GetResultElement(xml, controlID)

           ' Maps uppercase SODOCUMENT elements at any depth: DOCNO goes to ID, DOCID to FullId,
           ' PONUMBER to Reference, DOCPARID to Type and CUSTVENDID to CustomerId. Dates go
           ' through Date.TryParse with the current culture, so the same text can parse
           ' differently under different regional settings. A missing or unreadable WHENCREATED
           ' becomes Date.MinValue, and WHENDUE becomes Date.MaxValue.
           _orderEntryTransactionList = resultElement.Descendants("SODOCUMENT").
           Select(Function(t) New SOTransaction With {
               .Record = t.Elements("RECORDNO").Value,
               .ID = t.Elements("DOCNO").Value,
               .FullId = t.Elements("DOCID").Value,
               .Reference = t.Elements("PONUMBER").Value,
               .Type = t.Elements("DOCPARID").Value,
               .State = t.Elements("STATE").Value,
               .CustomerId = t.Elements("CUSTVENDID").Value,
               .Created = If(Date.TryParse(t.Elements("WHENCREATED").Value, Nothing), Date.Parse(t.Elements("WHENCREATED").Value), Date.MinValue),
               .Due = If(Date.TryParse(t.Elements("WHENDUE").Value, Nothing), Date.Parse(t.Elements("WHENDUE").Value), Date.MaxValue)
           }).ToList()
       End Sub
   End Class
