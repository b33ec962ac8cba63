' GetICReorderLevel, which the Accpac item finder calls for each item it lists.
Partial Public Class MISAEInterface
    Inherits MIAccountingInterface

    ''' <summary>
    ''' The minimum quantity Accpac holds for the item at the location (QTYMINREQ of the item
    ''' location view IC0290, unformatted item number); 0 when the item has no record there or the
    ''' view cannot be read. The item type is taken for the other connectors' sake and not used here.
    ''' </summary>
    Friend Function GetICReorderLevel(ByVal itemType As MIAccountingItemFinder.AccountingItemTypes, ByVal itemName As String, ByVal location As Object) As Decimal
        Try
            OpenView(mICILOC, "IC0290", True)
            mICILOC.Init()
            mICILOC.Fields.FieldByName("ITEMNO").SetValue(SplitItemRef(itemName, 0), False)
            mICILOC.Fields.FieldByName("LOCATION").SetValue(CStr(location), False)
            If mICILOC.Read(False) Then
                Return CDec(mICILOC.Fields.FieldByName("QTYMINREQ").Value)
            End If
        Catch ex As Exception
            ReportSAEError(ex)
        End Try
        Return 0
    End Function

End Class
