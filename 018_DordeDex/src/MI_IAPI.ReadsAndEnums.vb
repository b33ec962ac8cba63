Imports CalmeRia
Imports IxviLor.Client.MIDateUtils
Imports IxviLor.ClientGlobals
Imports IxviLor.Client.MISourceComponent
Imports IxviLor.Client.MIUltraDataGrid
Imports IxviLor.TblDefManager
Imports System.Collections.Concurrent
Imports CalmeRia.MI_IntegrationAPI
Imports IxviLor.SharedGlobals
Imports System.Xml
Imports MIStandardTableDefs

Partial Public Class MI_IAPI

    ''' <summary>
    ''' Returns a new source holding the first page of tableName, with pageSize and filter passed
    ''' straight to GetFirst. AddResultTables runs first so the extra result tables and join fields
    ''' are registered on the source before the read fills it. The unbound column data is added
    ''' next, and only after that is the table optionally swapped for a formatted copy.
    ''' </summary>
    Public Function ReadFirst(tableName As String, Optional pageSize As Integer = 0, Optional filter As String = Nothing, Optional resultTables As String = "", Optional joinFields As String = "", Optional formatting As DataTableFormatting = Nothing) As MISourceComponent
        Dim source As New MISourceComponent
        AddResultTables(tableName, resultTables, source, joinFields)
        source.GetFirst(tableName, pageSize, filter)
        standardTableDefs.AddUnboundColumnData(source, tableName) 'needs to be done BEFORE formatting, because it can throw errors
        If formatting IsNot Nothing Then
            ' The original table is kept in dt so it can still be passed to formattedDataTable
            ' once it is out of the DataSet. Removing it before the Add keeps the DataSet from
            ' holding two tables under one name, which DataTableCollection.Add rejects if the
            ' formatted copy keeps tableName.
            Dim dt As DataTable = source.DS.Tables(tableName)
            source.DS.Tables.Remove(tableName)
            source.DS.Tables.Add(formattedDataTable(dt, tableName, formatting))
        End If
        Return source
    End Function

    ''' <summary>
    ''' Same pipeline as ReadFirst, but fills tableName with the single record whose key matches
    ''' keyValue. Result tables, unbound columns and formatting behave the same way for both reads.
    ''' </summary>
    Public Function ReadOne(tableName As String, keyValue() As Object, Optional resultTables As String = "", Optional joinFields As String = "", Optional formatting As DataTableFormatting = Nothing) As MISourceComponent
        Dim source As New MISourceComponent
        AddResultTables(tableName, resultTables, source, joinFields)
        source.ReadOne(tableName, keyValue, False)
        standardTableDefs.AddUnboundColumnData(source, tableName) 'needs to be done BEFORE formatting, because it can throw errors
        If formatting IsNot Nothing Then
            Dim dt As DataTable = source.DS.Tables(tableName)
            source.DS.Tables.Remove(tableName)
            source.DS.Tables.Add(formattedDataTable(dt, tableName, formatting))
        End If
        Return source
    End Function

    ''' <summary>
    ''' Every enum below gives each member an explicit Integer value, so converting an Integer to
    ''' one of them maps by these exact numbers. Inserting or renumbering a member changes what an
    ''' existing number means.
    ''' </summary>
    Public Enum Autobuild As Integer
        AsSet = 0
        Never = 1
        Zero = 2
        Minimum = 3
        Reorder = 4
        Always = 5
        ' 004's spellings (request models and the MO shop-operation controllers)
        AUTOBUILD_ADAPTIVE = AsSet
        None = Never
        Off = Never ' MI_IAPI.PhysicalInventoryAndOrders (work order transfer to sales without the override permission)
    End Enum

    Public Enum CompleteStockUsage As Integer
        FromStock = 0
        FromWIP = 1
        FromReserve = 2
        ' 004's spellings (CompleteWorkOrderController)
        Regular = FromStock
        ReservedToFin = FromReserve
    End Enum

    Public Enum DispenseFromUsage As Integer
        Stock = 0
        Reserve = 1
    End Enum

    Public Enum IncrementType As Integer
        None = 0
        System = 1
    End Enum

    Public Enum ItemTracking As Integer
        None = 0
        Lot = 1
        Serial = 2
    End Enum

    Public Enum PhysicalInventoryEntryType As Integer
        Total = 0
        SEPARATE = 1
        StockOnly = 2
        WipOnly = 3
    End Enum

    Public Enum ShopOperationTypes As Integer
        Start = 0
        Complete = 1
        LogTime = 2
        LogLabor = 3
        ScrapComponent = 4
        ScrapAssembly = 5
        ' 004's spellings (the MO and work-order shop-operation controllers)
        SOT_SETUP = Start
        PRODUCTION = Complete
        SOT_TIME = LogTime
        POST_PRODUCTION = LogTime
        SOT_LABOR = LogLabor
        DIRECT_LABOR = LogLabor
        SOT_COMPONENT = ScrapComponent
        SCRAP_COMP = ScrapComponent
        SOT_ASSEMBLY = ScrapAssembly
        SCRAP_ASM = ScrapAssembly
    End Enum

    Public Enum StartStockUsage As Integer
        StockToWIP = 0
        ReserveToWIP = 1
        Regular = StockToWIP ' 004's spelling (AllocateWorkOrderController)
    End Enum

    ''' <summary>
    ''' HasErrors is 0, the default value of an unassigned TransactionResult. The Completed variants
    ''' differ in which bin or serial/lot assignments they name.
    ''' </summary>
    Public Enum TransactionResult As Integer
        HasErrors = 0
        Completed = 1
        CompletedNeedsBinAssign = 2
        CompletedNeedsSLAssign = 3
        CompletedNeedsBinAndSL = 4
    End Enum

    ''' <summary>
    ''' Values run without gaps from 0 to 37, one per kind of transaction.
    ''' </summary>
    Public Enum TransactionType As Integer
        DispenseItem = 0
        ScrapItem = 1
        AllocateBulkItem = 2
        ReserveItem = 3
        MoveItem = 4
        TransferItemToSales = 5
        BuildAssembly = 6
        AllocateAssemblyComponents = 7
        ReserveAssemblyComponents = 8
        DispenseAssemblyComponents = 9
        ScrapWIPComponent = 10
        ReceiveItemFromSupplier = 11
        ReceiveItemOnPO = 12
        RecordPhysicalInventory = 13
        ReserveWorkOrder = 14
        AllocateWorkOrder = 15
        CompleteWorkOrder = 16
        TransferWorkOrderToSales = 17
        StartMO = 18
        StartMODetail = 19
        ReserveMO = 20
        ReserveMODetail = 21
        ScrapMODetail = 22
        CompleteMO = 23
        TransferMOToSales = 24
        StartWorkOrderOperation = 25
        CompleteWorkOrderOperation = 26
        LogWorkOrderOperationTime = 27
        LogWorkOrderOperationLabor = 28
        ScrapWorkOrderOperationComponent = 29
        ScrapWorkOrderOperationAssembly = 30
        StartMOOperation = 31
        CompleteMOOperation = 32
        LogMOOperationTime = 33
        LogMOOperationLabor = 34
        ScrapMOOperationComponent = 35
        ScrapMOOperationAssembly = 36
        DispenseTool = 37
    End Enum

End Class

''' <summary>
''' CLSCompliant(True) marks this enum as usable from any CLS language, which Integer as the
''' underlying type allows.
''' </summary>
<CLSCompliant(True)>
Public Enum MapFormat As Integer
    ColName = 0
    ColDescription = 1
    MapName = 2
    MapDescription = 3
    MapOnly = 4
    MapOnlyColDescription = 5
    GenericMapCol = 6
    GenericMapDescription = 7
    ' 004's spellings (BaseMMController, GenericController, the master-file controllers)
    DatabaseName = ColName
    DatabaseColumn = ColDescription
    MappingName = MapName
    MappingColumn = MapDescription
    DatabaseTable = MapOnly
    MappingTable = MapOnlyColDescription
    GenericDatabase = GenericMapCol
    GenericMapping = GenericMapDescription
    ByMap = GenericMapCol
    ByDBName = GenericMapDescription
    TRMSetup = MapOnly
    ' No counterpart here: 004 DashboardAlertsController (GetKeys, queries) and CustomFieldsController
    NoFormattedValues = 8
    NoEnums = 9
    MIS_FORMAT = 10
End Enum

Public Enum SortDirection As Integer
    Ascending = 0
    Descending = 1
End Enum
