Imports Toolkit

Public Class POTransaction
    ''' <summary>
    ''' Type is free text; the Classes enum lists values in its StringValue attributes, but the two
    ''' are not tied together.
    ''' </summary>
    Public Property Type As String
    Public Property FullID As String
    Public Property Created As DateTime
    Public Property Due As DateTime
    Public Property VendorID As String
    Public Property Term As String
    ''' <summary>
    ''' No initializer, so Items is Nothing until a list is assigned.
    ''' </summary>
    Public Property Items As List(Of Item)
    Public Enum Classes
        <StringValue("Invoice")> Invoice
        <StringValue("Quote")> Quote
        <StringValue("Order")> Order
        <StringValue("List")> List
    End Enum

    Public Class Item
        Public Property ID As String
        Public Property Description As String
        Public Property Location As String
        ''' <summary>
        ''' Quantity is an Integer, so fractional quantities cannot be stored.
        ''' </summary>
        Public Property Quantity As Integer
        Public Property Unit As String
    End Class
End Class
