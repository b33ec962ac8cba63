' The Peachtree export numbers the Peachtree connector and its finders pass to the late-bound
' exporter (CreateExporter, AddToExportFieldList, SetFilterValue, SetSortField, SetFileType). Where
' the code passes a bare number for the same meaning (accounts 14, sales orders 8, XML 1, the sales
' order date filter 1) that number is used; the other members are numbered in the order the code
' adds them, and only kept distinct.

Public Enum MISPTExportTypes
    eExportSalesOrder = 8
    eExportSalesInvoice = 9
End Enum

Public Enum MISPTFileTypes
    eTextFormat = 0
End Enum

Public Enum PeachtreeXMLExportType
    Items = 3
End Enum

Public Enum PeachtreeFileType
    PAW = 1
End Enum

Public Enum TXT_XML_Object_Type_enum
    GL_AcctType = 14
End Enum

Public Enum TXT_XML_Output_File_Type_enum
    File_Type_xmlfile = 1
End Enum

Public Enum TXT_XML_Header_ACCT_enum
    Acct_Num = 0
    Acct_Name = 1
    ActiveFlag = 2
    AcctType = 3
End Enum

Public Enum PeachtreeItemFields
    ID = 0
    Description
    Class_Description
    [Class]
    Income_Account
    Tax_Type
    GL_Inventory_Account
    GL_Sales_Account
    GL_COGSSalary_Acct
    QuantityOnSO
    QuantityOnHand
    Minimum_Stock
    Reorder_Quantity
    Costing_Method
    Location
    Stocking_UM
End Enum

Public Enum SOExportFields
    eEntryNumber = 0
    eTransactionDate
    eTransactionTime
    eShipDate
    eCustomer
    eDescription
    eMemo
    eShipToLocationName
    eShippingMethod
    eShipToContactName
    eLineItem
    eQuantity
    eDetailMemo
End Enum

Public Enum SIExportFields
    eTransactionDate = 0
    eCustomer
    eItemNumber
    eQuantity
    eLineItem
    eSalesOrderNumber
    eSalesOrderLineItem
    eWorkOrderID
    eWorkOrderLineItem
End Enum

Public Enum SIFilterFields
    eTransactionDate = 1
    eCustomerIDRangeFrom
    eTransactionStatus
End Enum

Public Enum SortFieldSI
    eTransactionDate = 1
End Enum

Public Enum MISPTFilterFields
    eTransactionDate = 1
End Enum

Public Enum MISPTSortFields
    eEntryNumber = 0
End Enum

Public Enum NameValue
    Customer = 0
    TransactionNumber
    QuoteNumber
    Closed
    ShipBy
    [Date]
    QuoteGoodThruDate
    SalesLines
End Enum

Public Enum FilterFields
    SortBy = 0
End Enum
