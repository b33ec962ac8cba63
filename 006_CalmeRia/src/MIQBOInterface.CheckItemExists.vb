' CheckItemExists, which the base class declares MustOverride.
Partial Public Class MIQBOInterface
    Inherits MIAccountingInterface

    ''' <summary>
    ''' QBO items and sub items are all items, so the item exists when GetSalesItem finds salesItem.
    ''' </summary>
    Friend Overrides Function CheckItemExists(ByVal sbmItem As String, ByVal salesItem As String) As Boolean
        Return GetSalesItem(salesItem) IsNot Nothing
    End Function

End Class
