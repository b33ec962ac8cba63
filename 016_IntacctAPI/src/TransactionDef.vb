Imports Toolkit

''' <summary>
''' A transaction definition; Type's StringValue is the object name GetTransactionDefList asks for
''' and the element name TransactionDefListResponse reads back.
''' </summary>
Public Class TransactionDef
    Public Property ID As String
    Public Property [Class] As String
    Public Property Type As Types

    Public Enum Types
        <StringValue("potransactiondef")> PO
        <StringValue("ictransactiondef")> InventoryControl
    End Enum
End Class
