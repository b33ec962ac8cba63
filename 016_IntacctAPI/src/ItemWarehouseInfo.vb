''' <summary>
''' One item's stock figures and settings in one warehouse, as ReadItemWarehouseInfoByQueryResponse
''' reads them.
''' </summary>
Public Class ItemWarehouseInfo
    Public Property ItemID As String
    Public Property WarehouseID As String
    Public Property OnHand As Decimal
    Public Property OnOrder As Decimal
    Public Property OnHold As Decimal
    Public Property StandardCost As Decimal = Item.Location.UNDEFINED_COST
    Public Property ReorderPoint As Decimal
    Public Property MinOrderQty As Decimal
    Public Property MaxOrderQty As Decimal
    Public Property MinStockQty As Decimal
    Public Property MaxStockQty As Decimal
End Class
