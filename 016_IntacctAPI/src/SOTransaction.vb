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
    End Class
End Class
