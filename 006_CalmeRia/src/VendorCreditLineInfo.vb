''' <summary>
''' simple data-holder class to store the line information for the vendor's credit memo
''' </summary>
Friend Class VendorCreditLineInfo
    Public salesItem As String
    Public quantity As Decimal
    Public cost As Decimal
    Public itemDescr As String
    Public salesLoc As String
    ''' <summary>
    ''' Values are stored unchanged and without checks, and the description argument comes before
    ''' unitCost, unlike the field order.
    ''' </summary>
    Public Sub New(ByVal sales As String, ByVal qty As Decimal, ByVal descr As String, ByVal unitCost As Decimal, ByVal salesLoc As String)
        salesItem = sales
        quantity = qty
        itemDescr = descr
        cost = unitCost
        ' Me is needed here because the parameter has the same name as the field.
        Me.salesLoc = salesLoc
    End Sub
End Class
