Namespace CalvoVan

    Partial Public Class Enums
        ''' <summary>
        ''' The QuickBooks Online record types a sales order is linked to, numbered as the
        ''' SalesTransactionTypeEnum member of the same name (MIQBOInterface.RangeTransfer reads Estimate).
        ''' </summary>
        Public Enum RecTypeEnum
            Estimate = 14
        End Enum
    End Class

    ''' <summary>Maps QuickBooks Online record types to the sales transaction types linked to them.</summary>
    Public Class QBOMIONMap

        ''' <summary>
        ''' The sales transaction type a link to a record of this type stands for when the link does
        ''' not name one: the transaction type of the same name (an Estimate record gives Estimate).
        ''' </summary>
        Public Shared Function getDefaultTransTypeFromQBORecType(ByVal recType As Enums.RecTypeEnum) As Enums.SalesTransactionTypeEnum
            Return CType([Enum].Parse(GetType(Enums.SalesTransactionTypeEnum), recType.ToString()), Enums.SalesTransactionTypeEnum)
        End Function
    End Class
End Namespace
