Public Class POBill
    Public Sub New()

    End Sub
    ''' <summary>
    ''' Sets Vendor and Created only; VendorId is not taken from the vendor, so it must be set on
    ''' its own.
    ''' </summary>
    Public Sub New(ByVal vendor As Vendor, ByVal created As DateTime)
        Me.Vendor = vendor
        Me.Created = created
    End Sub

    Public Property ID As String
    Public Property Created As Date
    Public Property Due As Date
    Public Property Term As String
    Public Property Vendor As Vendor
    Public Property VendorId As String
    ''' <summary>
    ''' Within POBill, Item resolves to the nested bill-line class below, not the inventory Item.
    ''' </summary>
    Public Property Items As List(Of Item) = New List(Of Item)
    Public Property PONumber As String
    Public Property Description As String
    Public Property Currency As String
    Public Property BaseCurrency As String
    ''' <summary>
    ''' The exchange rate is held as text rather than a number.
    ''' </summary>
    Public Property ExchangeRate As String
    Public Property ExchangeRateDate As Date
    Public Property ExchangeRateType As String

    Public Class Item
        Public Sub New()

        End Sub
        ''' <summary>
        ''' Sets the GL account and amount; ID, Memo, Job, Customer and Vendor stay Nothing.
        ''' </summary>
        Public Sub New(ByVal gl As String, ByVal amt As Double)
            GLAccountNo = gl
            Amount = amt
        End Sub
        Public Property ID As String
        Public Property GLAccountNo As String
        Public Property Memo As String
        Public Property Amount As Double
        Public Property Job As String
        Public Property Customer As String
        Public Property Vendor As Vendor
    End Class
End Class
