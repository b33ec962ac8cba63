Imports System.ComponentModel

''' <summary>
''' Holds database command details and per-table settings as value types, together with the
''' screen permission codes those settings can override. A gDataClass bundles the text, kind and
''' parameter array of one command. A gInfoTable describes how one table is paged, keyed and
''' filtered and which permissions it overrides, with extra arrays used only for child tables.
''' Assigning a structure copies its fields, but array fields are references, so the copy and
''' the original share the same arrays.
''' </summary>
Public Structure gDataClass
    Public CommandText As String
    Public CommandType As CommandType
    Public CommandParameters() As IDbDataParameter
End Structure

''' <summary>
''' A new gInfoTable starts with its strings and arrays as Nothing, PageSize and KeyIndex at 0,
''' and both Booleans False. Code that reads one must cope with those defaults as well as with
''' filled values.
''' </summary>
Public Structure gInfoTable
    Public TableName As String
    Public IsReadOnly As Boolean
    Public PageSize As Integer
    Public KeyIndex As Integer
    Public KeyOrder As Boolean
    Public FKList As String
    Public TableFilter As String
    ''' <summary>
    ''' Holds gPermissions values. The array stays Nothing until it is assigned, so a missing
    ''' list and an empty one are two different cases to handle.
    ''' </summary>
    Public PermissionOverrides() As gPermissions
    'only for child tables
    Public ExplicitList() As String
    Public ExplicitIsReadOnly() As Boolean
    Public ExplicitFKList() As String
End Structure

Public Structure gRegEntries
    Public gValue0 As String
    Public gValue1 As String
    Public gValue2 As String
End Structure

''' <summary>
''' Members have no explicit numbers, so they take 0 to 89 in source order, from BaseInquiry 0
''' to CustomizeUI 89; the comment headings do not start new ranges. A permission inserted
''' anywhere but the end renumbers every later one; for example, one added after BaseInquiry
''' would move MaintainOptions from 1 to 2.
''' </summary>
<DescriptionAttribute("SCREEN PERMISSION CONSTANTS")> _
Public Enum gPermissions
    'BASE SYSTEM PERMISSIONS
    BaseInquiry
    MaintainOptions
    OptionsInquiry
    ImportProc
    ExportProc

    'INVENTORY SYSTEM PERMISSIONS
    'ITEM PERMISSIONS
    MaintainItems
    ItemInquiry
    'VENDOR PERMISSIONS
    MaintainSuppliers
    SupplierInquiry
    'ACCOUNT SET PERMISSIONS
    MaintainAcctSets
    AcctSetInquiry
    'BILL OF MATERIALS PERMISSIONS
    MaintainBOMs
    BOMInquiry
    'LOCATION PERMISSIONS
    MaintainLocs
    LocsInquiry
    'JOB PERMISSIONS
    MaintainJobs
    JobInquiry
    'PURCHASE ORDERS PERMISSIONS
    MaintainPOs
    POInquiry
    PrintPOs
    PurgeHistory
    'ITEM STOCK PERMISSIONS
    PhysicalInv
    PIModBatch
    StockCheck
    PeriodEnd
    CostAdjust
    ShowCosts
    ResetItemStats
    'ITEM SUPPLIER PERMISSIONS
    SupplierResetStats
    'JOB DETAIL PERMISSIONS
    JobPurgeDetails
    'PO PROCESS OPERATIONS
    PORelease
    POExpedite
    POReceive
    POInvoice
    POClose
    'PO ADDITIONAL COSTS PERMISSIONS
    POPurgeClosed
    MaintainPOAddCosts
    POAddCostInquiry
    'ITEM LOCATION PERMISSIONS
    PIResetVar
    'STOCK TRANSACTIONS PERMISSIONS
    StockTransModBatch
    StockTransPostBatch
    StockTransDirect
    StockTransAutoBuild
    StockChkModBatch
    StockChkPostBatch
    StockChkDirect
    StockChkAutoBuild
    'BIN LOCATION PERMISSIONS
    AssignBins
    DeleteBins
    BinInquiry
    'REPORTS PERMISSIONS
    PrintReports
    MaintainReports
    InstallCustomReports
    'WORK ORDERS PERMISSIONS
    WOInquiry 'base qry
    MaintainWO 'transfer wizard maintainPABOM dialog
    WORelease
    WOStart
    WOComplete
    WOClose
    WOPrint
    WOPurgeClosed

    'DASHBOARD PERMISSIONS
    DashInquiry 'base qry
    MaintainDash

    GLAccountInquiry
    MaintainGLAccounts  'transfer wizard maintainPA accounts dialog
    TaxesInquiry
    MaintainTaxes       'transfer wizard maintainPA taxes dialog

    'MO's
    MOInquiry
    MaintainMOs
    MORelease
    MOStart
    MOComplete
    MOClose
    MOPrint
    MOPurgeClosed

    'scheduling
    ScheduleInquiry
    MaintainSchedules

    'sltracking
    SLTInquiry
    AssignSLT
    MaintainSLT
    DeleteSLT
    SLTPurge

    'tools tracking
    ToolsInquiry
    MaintainTools
    WorkCentersInquiry
    MaintainWorkCenters
    PostShopFloorOps
    ShopFloorModBatch
    ShopOpsPlanning

    CustomizeUI
    Write = MaintainOptions ' 006 MIQBOInterface (saving the options row)
    performMOAndPTDirectTransfer = StockTransDirect ' 018 MI_IAPI.TransactionProcessing (direct transfers)
End Enum

''' <summary>
''' The security options the sales-order screens check, as the gPermissions they stand for
''' (006 MIProcessSalesOrders).
''' </summary>
Public Enum gSecurityOptions
    stExpandWo = gPermissions.MaintainWO
    stAssyMO = gPermissions.MaintainMOs
    stEnableTransfers = gPermissions.StockTransDirect
    stAutoBuildSets = gPermissions.StockTransAutoBuild
End Enum
