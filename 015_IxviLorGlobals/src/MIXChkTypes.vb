Imports System.ComponentModel
#Region "MIX ENUMS"

#Region "JOB MULTIPURPOSE ENUMS"
''' <summary>
''' Gives mode and operation codes to the processing routines. They cover job detail kinds, bill
''' of materials view kinds and modes, job stock operations, and new production and reversal
''' actions. They also cover shop floor detail kinds and states, stock check modes, levels and
''' quantity bases, dispatching views, serial and lot tracking actions, physical inventory batch
''' steps, and shop operation codes. Members without numbers follow on from the previous value,
''' so inserting one renumbers the rest of its list.
''' </summary>
<DescriptionAttribute("MIJOBD TYPE ENUMERATION")> _
Public Enum gJobdType
    'to cope w/legacy code using mixbom
    AGGREGATE
    DETAIL
End Enum
''' <summary>
''' Implicit numbering gives 0 to 14: the MO types sit at 6 to 10, the WO types at 11 and 12,
''' and the two BOM cost rollups at the end are 13 and 14.
''' </summary>
<DescriptionAttribute("MIBOMDTYPE ENUMERATION")> _
Public Enum gMIXBOMTypes
    MIXBOM_TYPE_SINGLE_BOM = 0
    MIXBOM_TYPE_EXPLODED_BOM
    MIXBOM_TYPE_WHERE_USED_BOM
    MIXBOM_TYPE_RECURSIVE_BOM
    MIXBOM_TYPE_REPLACE_COMPONENTS
    MIXBOM_TYPE_WHERE_USED_WO

    'non .net types
    MIXBOM_TYPE_SINGLE_MO
    MIXBOM_TYPE_EXPLODED_MO
    MIXBOM_TYPE_RECURSIVE_MO
    MIXBOM_TYPE_MOCOST_ROLLUP
    MIXBOM_TYPE_MOCOST_ROLLUPFULL

    MIXBOM_TYPE_SINGLE_WO
    MIXBOM_TYPE_EXPLODED_WO

    'exclusive to .Net
    MIXBOM_TYPE_BOM_COST_ROLLUP
    MIXBOM_TYPE_BOM_COST_ROLLUPFULL
End Enum
''' <summary>
''' The four values read as two bits: bit 0 is set in the FG modes and bit 1 in the COMPOSED
''' modes, so BOMFG_COMPOSED is 3. The enum is not marked Flags.
''' </summary>
<DescriptionAttribute("MIXBOM MODES ENUMERATION")> _
Public Enum gMIXBOMModes
    MIXBOM_MODE_BOM = 0
    MIXBOM_MODE_BOMFG
    MIXBOM_MODE_BOM_COMPOSED
    MIXBOM_MODE_BOMFG_COMPOSED

End Enum
''' <summary>
''' Each INC member is even and its DEC partner is the next odd number (INC_WIP 2, DEC_WIP 3).
''' The same names in gMILOGDTypes carry other numbers: INC_STK is 0 here but 4 there. Values
''' therefore do not cast between the two lists.
''' </summary>
<DescriptionAttribute("MIJOBOPS ENUMERATION")> _
Public Enum gJobOps
    INC_STK = 0
    DEC_STK = 1
    INC_WIP = 2
    DEC_WIP = 3
    INC_RES = 4
    DEC_RES = 5
    INC_ORD = 6
    DEC_ORD = 7
    INC_REC = 8
    DEC_REC = 9
    INC_USE = 10 'this does not exists in mithis legacy - invented for .net(not impelmented)
    DEC_USE = 11
End Enum

#End Region

#Region "NEW PRODUCTION AND REVERSALS ENUMERATIONS"
''' <summary>
''' Runs 0 to 22. The planning members start at InitializeSchedule 10 and end at
''' ProductionAdvice 22.
''' </summary>
<DescriptionAttribute("MIXNPRTYPES ENUMERATION")> _
Public Enum gMIXNPRTypes
    Order = 0
    Receive
    StartAssembly
    FinishAssembly
    Move
    StartDisassembly
    FinishDisassembly
    Dispense
    Recover
    TransferToSales
    InitializeSchedule
    ResolveShortage
    ResolveAllShortages
    RefreshSchedule
    CreateMRP
    ApplyForecast
    PurgeSchedule
    ScheduleSummary
    SaveForecast
    DateToPromise
    BatchForPromise
    MRPForPromise
    ProductionAdvice
End Enum
#End Region

#Region "SHOP FLOOR ENUMERATIONS"
<DescriptionAttribute("MISHOPD TYPE ENUMERATION")> _
Public Enum gMISHOPDTypes
    START
    COMPLETE
    LOG_TIME
    SCRAP_COMPONENT
    SCRAP_ASSEMBLY
    DISPENSE_DIRECT_LABOR
End Enum
<DescriptionAttribute("MISHOPDSTATUS ENUMERATION")> _
Public Enum gMISHOPDStatus
    UNPOSTED
    POSTED_OK
    UNPOSTED_ERROR
End Enum
''' <summary>
''' Header states reach 3 while the detail list above stops at 2. POSTED is 2 here but POSTED_OK
''' is 1 in the detail list, so a detail value is not the header value of the same name.
''' </summary>
<DescriptionAttribute("MISHOPHSTATUS ENUMERATION")> _
Public Enum gMISHOPHStatus
    UNPOSTED
    MODIFIED
    POSTED
    POSTED_WITH_ERRORS
End Enum
<DescriptionAttribute("MISHOP OPTIONS ENUMERATION")> _
Public Enum gMIXSHOPOPTypes
    subTool
    subWC
    updateRoutes
    postBatch
    getMatStatus
End Enum


#End Region

#Region "STOCK CHECK ENUMERATIONS"
<DescriptionAttribute("MIXCHKDB MODE ENUMERATION")> _
Public Enum gMIXCHKDBMode
    Automatic
    Start
    Rollback
    Commit
    Preview
    singleItem = Automatic ' 006 MIProcessSalesOrders
    ' Names 018 MI_IAPI uses, by meaning: a run that posts at once, a preview, and the
    ' open (Start), commit and rollback steps of a run held open across the accounting post.
    process = Automatic
    gciMIXCHKDBModeStandard = Automatic
    gMIXCHKDBModeEntry = Automatic
    MODE_PREPROC = Automatic
    kiXCHKDBModeCheck = Preview
    PreviewDTandAddSLTinfo = Preview
    MODE_NORMAL = Start
    ProcessDT = Start
    gMIXCHKDBModeAwait = Start
    MODE_POSTPROC = Commit
    FinalizeDatabaseTXN = Commit
    gMIXCHKDBModeCompleted = Commit
    AbortDatabaseTXN = Rollback
    gMIXCHKDBModeCancel = Rollback
    CheckFields = 5 ' no counterpart: 018 MI_IAPI.SerialLotMappingAndPaging (serial/lot runs that skip the item check)
End Enum
''' <summary>
''' specifiedQuantity is 0, the icTo levels take 1 to 6, and the sbmTo levels take 7 to 9. There
''' is no sbm level for sales orders, max or projected.
''' </summary>
Public Enum gMIXCHKLevel
    specifiedQuantity = 0
    icToZero
    icToSalesOrders
    icToMin
    icToReorder
    icToMax
    icToProjected
    sbmToZero
    sbmToMin
    sbmToReorder
End Enum
Public Enum gMIXCHKMode
    CHECK = 0
    TRANSFER = 1
    RESTART = 2
    PURGE = 3
    CHECK_BATCH = 4
    POST_BATCH = 5
    CHECK_RESTART = 6
    WO_CHECK = 7
    WO_TRANSFER = 8
    CHECK_BOM_REV = 9
    MO_TRANSFER = 10
    SALES_TRANSFER_LIST = 11
    SALES_TRANSFER_LIST_WO_PEND = 12
    CREATE_STOCK_CHECK_MRP = 13
    CREATE_BUYERS_ADVICE_MRP = 14
    INVOICE_LIST = 15
    SALES_TRANSFER_LIST_ACCOUNTS = 16
    ' Names 006 MIProcessSalesOrders sets on the MIXCHK row for a single sales order.
    singleGL = CHECK
    salesTransfer = SALES_TRANSFER_LIST
    ' Names 018 MI_IAPI sets on the MIXCHK row, by meaning.
    Preview = CHECK
    MODE_SL = CHECK
    MODE_NORMAL = TRANSFER
    direct = TRANSFER
    gMIXCHKModePOXCHK = TRANSFER
End Enum
''' <summary>
''' Values read as two bits: 1 adds reserve, 2 adds on order, and 3 is both together, which is
''' StockPlusReservePlusOnOrder. The enum is not marked Flags.
''' </summary>
Public Enum gMIXCHKQBase
    StockOnly = 0
    StockPlusReserve = 1
    StockPlusOnOrder = 2
    StockPlusReservePlusOnOrder = 3
End Enum
#End Region

#Region "DISPATCHING AND SCHEDULING & PLANNING ENUMS"
<DescriptionAttribute("MIXDSPTYPES ENUMERATION")> _
Public Enum gMIXDSPTypes
    BOM_DISPATCH = 0
    MO_DISPATCH = 1
    BOM_GANTT = 2
    MO_GANTT = 3
    WORK_CENTER_DISPATCH = 4
    WORK_CENTER_OVERLOAD = 5
    SET_MO_DATE = 6
    WORK_CENTER_GANTT = 7
    PLAN_WORK_CENTER_GANTT = 8
    PLAN_WORK_CENTER_SUBLIST = 9
    PLAN_WORK_CENTER_LOAD = 10
    PLAN_RESCHEDULE_OPERATION = 11
    PLAN_UPDATE_ORDERS = 12

End Enum

#End Region

#Region "SERIAL LOT TRACKING ENUMERATIONS"

''' <summary>
''' Numbered 0 to 15. The pre-assignment members 13 to 15 follow RemoveAssignment instead of
''' sitting beside their assignment counterparts.
''' </summary>
<DescriptionAttribute("MIXSLTTYPES ENUMERATION")> _
Public Enum gMIXSLTTypes
    DoAssignment = 0
    UndoAssignment = 1
    GenerateSLNumbers = 2
    GenerateAssignmentProcessTable = 3
    GenerateUndoAssignmentProcessTable = 4
    ConfirmAssignment = 5
    PurgeSLTHistory = 6
    DeleteSLNumbers = 7
    AssignAllMISLTDs = 8
    GenerateMISLTD = 9
    ArchiveSLNumber = 10
    UnarchiveSLNumber = 11
    RemoveAssignment = 12
    GeneratePreassignmentProcessTable = 13
    DoPreAssignment = 14
    GeneratePreUndoAssignmentProcessTable = 15
    ' Query types numbered by their names, no counterpart above: 004 SLTController (SLT lists).
    TYP23_ASSIGN = 23
    TYP24_UNDO = 24
    TYP32_PXY = 32
    TYP35_MANNINV_PRE = 35
    TYP37_MANNINV_PRE_UNDO = 37
End Enum

#End Region

#Region "ROSETTA MIXCODE MAPPING ENUMS"
Public Enum gMIXPIBTypes
    CHECK_POST = 0
    REAL_POST = 1
    INITIALIZE_CHECK = 2
    CREATE_BATCH_DETAILS = 3
    DELETE_BATCH_DETAILS = 4
    CREATE_WORKSHEET = 5
    DELETE_ERRORBATCH_DETAILS = 6
    CREATE_WORKSHEET_FROMLIST = 7
End Enum

''' <summary>
''' These start at 100 and do not overlap the 0 to 22 range of gMIXMOPCTypes, where the same
''' names sit at 10 to 13 and 20.
''' </summary>
Public Enum gMIXWOPCShopOps
    START_OPERATION = 100
    LOG_TIME = 101
    COMPLETE_OPERATION = 102
    SCRAP_OPERATION = 103
    DISPENSE_LABOR = 104

End Enum

#End Region

#End Region
