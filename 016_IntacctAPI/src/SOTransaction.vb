''' <summary>
''' An order entry (sales) document with its lines, as the sales transaction responses read it.
''' </summary>
Public Class SOTransaction
    Public Property Record As String
    Public Property ID As String
    Public Property FullId As String
    Public Property Reference As String
    Public Property Type As String
    Public Property State As String
    Public Property CustomerId As String
    Public Property Created As Date
    Public Property Due As Date
    Public Property Items As List(Of Item) = New List(Of Item)

    ''' <summary>
    ''' The document class (CLASSDOCUMENT) a query asks for. Members that name the same class share
    ''' its number: Invoice and AR_Invoice, Order, SalesOrder and Sales, Quote and Sales_Quote.
    ''' </summary>
    Public Enum Classes
        <StringValue("Invoice")> Invoice = 0
        <StringValue("Invoice")> AR_Invoice = 0
        <StringValue("Order")> Order = 1
        <StringValue("Order")> SalesOrder = 1
        <StringValue("Order")> Sales = 1
        <StringValue("Quote")> Quote = 2
        <StringValue("Quote")> Sales_Quote = 2
    End Enum

    ''' <summary>
    ''' The document states a query leaves out.
    ''' </summary>
    Public Enum States
        <StringValue("Canceled")> Canceled
        <StringValue("Closed")> Closed
        <StringValue("Expired")> Expired
    End Enum

    ''' <summary>
    ''' A shallow copy: the copy shares the Items list until the caller gives it a new one.
    ''' </summary>
    Public Function Clone() As SOTransaction
        Return DirectCast(Me.MemberwiseClone(), SOTransaction)
    End Function

    ''' <summary>
    ''' One document line; Quantity is what remains, QuantityConverted what was already converted.
    ''' </summary>
    Public Class Item
        Public Property Record As String
        Public Property HeaderRecord As String
        Public Property ID As String
        Public Property Description As String
        Public Property Location As String
        Public Property Quantity As Decimal
        Public Property QuantityConverted As Decimal
        Public Property Unit As String
        Public Property Line As String
        Public Property UOMGroupKey As String

        Public Function Clone() As Item
            Return DirectCast(Me.MemberwiseClone(), Item)
        End Function
    End Class
End Class
