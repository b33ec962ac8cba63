Imports System.ComponentModel
Imports IxviLor.Globals.gSrcCompErrors
Imports Toolkit

#Region "CUSTOMAPP ENUMS"

#Region "ENGINEERING ENUMS"
''' <summary>
''' Gives fixed numbers to the code lists shared between client and server. These cover
''' engineering and accounting link modules and what each link can do, database kinds, inventory
''' and production transaction kinds, and stock monitor states. They also cover administrative
''' server operations, licence kinds, and login, server and period-end error codes. Most members
''' carry explicit numbers, so their integer values do not change when members are added. The
''' lists without explicit numbers take 0, 1, 2 and so on in source order. Every gSrcCompErrors
''' member is imported into this file by name, so those codes can be written here without
''' qualification.
''' </summary>
Public Enum gEngModules
    None = 0
    SOLIDWORKS = 2
End Enum
Public Enum gEngineeringXfcCapability
    readBOM
End Enum
Public Enum gEngItemNumberPosition
    Beginning
    Ending
End Enum
#End Region

#Region "DATAACCESS ENUMS"
Public Enum gDbType
    System
    Company
End Enum

#End Region

#Region "GLOBALS ENUMS"

''' <summary>
''' Every module has an explicit number from None 0 to QuickBooksOnline 12. These do not match
''' the Acct licence numbers in gLicenseTypes: Manual is 1 here while AcctManual is 4 there, and
''' the gap differs from member to member. Turning one into the other needs a lookup, not an
''' offset or a cast.
''' </summary>
Public Enum gAcctModules
    None = 0
    Manual = 1       'Manual entry
    Simply = 2       'Simply Accounting
    QuickBooks = 3   'QuickBooks
    Adagio = 4       'Adagio/Star Accounting
    Microsoft = 5    'Microsoft Accounting
    PeachTree = 6    'PeachTree Accounting
    SAP = 7          'SAP Business One
    MSSBF = 8        'Microsoft Small Business Financials (MSSBF)
    Simply2008 = 9   'Simply Accounting 2008
    Accpac = 10      'Accpac Advantage
    Intacct = 11     'Sage Intacct
    QuickBooksOnline = 12 'QuickBooks Online
    ' Names 006 uses for the modules its connectors serve (factory, options and finders).
    Sisters = Microsoft
    Solution = Accpac
    SolutionAc = Simply
    FORTEG5 = PeachTree
    acctUnknown = None
    agQuickBooks = QuickBooks
    agSage300 = Accpac
    acctMSNavision = 13 ' no counterpart: 006 MiAccountingItemFinder (display conversion)
    acctNetSuite = 14 ' no counterpart: 006 MiAccountingItemFinder (display conversion)
    SO_Cloud = 15 ' no counterpart: 018 MI_IAPI (licence list, integration module)
    ' No counterpart: 004 StartMOControllers (dtcc*), TransferItemToSalesController and
    ' TransferWorkOrderToSalesController (AX7); WMS and WCS are read nowhere.
    dtccSoftware = 16
    dtccSageCRE = 17
    AX7Integration = 18
    DynamicsAX7 = 19
    WMS = 20
    WCS = 21
End Enum

''' <summary>
''' Capabilities are numbered 0 to 30 with no gaps, so a new one appended at the end takes 31
''' and leaves every existing value unchanged.
''' </summary>
Public Enum gAcctXfcCapability
    transferToSales = 0
    readSalesOrders = 1
    readSalesInvoices = 2
    readSalesInventory = 3
    readSuppliers = 4
    readAccounts = 5
    exportItems = 6
    exportSuppliers = 7
    exportSubledger = 8
    exportAccounts = 9
    createJobClasses = 10
    invoicePO = 11
    updateSalesOrders = 12
    readInvMinLevel = 13
    readInvMaxLevel = 14
    readInvReorderLevel = 15
    readInvOnSalesOrderLevel = 16
    readInvProjectedLevel = 17
    readSOOnBackorder = 18
    specifySalesLocation = 19
    specifySalesOrderItemLocations = 20
    showNativeSalesOrders = 21
    specifySalesOrderLines = 22
    readSalesEstimates = 23
    readCustomers = 24
    preassignSLT = 25
    assignSerialNumbers = 26
    assignLotNumbers = 27
    createSalesOrders = 28
    SyncCurrencyRates = 29
    readSalesReceipts = 30
    ' Names 006's MIAccountingInterface.CanDo and its callers use.
    TRANSFER_TO_SALES = transferToSales
    READ_SALES_ORDERS = readSalesOrders
    READ_SALES_INVOICES = readSalesInvoices
    READ_SALES_INVENTORY = readSalesInventory
    IMPORT_SUPPLIER = readSuppliers
    READ_ACCTS = readAccounts
    EXPORT_ITEM = exportItems
    EXPORT_SUPPLIER = exportSuppliers
    EXPORT_SUBLEDGER = exportSubledger
    EXPORT_ACCOUNTS = exportAccounts
    INVOICE_PO = invoicePO
    UPDATE_SALES_ORDERS = updateSalesOrders
    READ_INV_MINLEVELS = readInvMinLevel
    READ_INV_MAXLEVELS = readInvMaxLevel
    READ_INV_REORDR_LEVELS = readInvReorderLevel
    READ_INV_ONSO_LEVELS = readInvOnSalesOrderLevel
    READ_SALES_ORDERS_ON_BACKORDER = readSOOnBackorder
    SPECIFY_SALES_LOC = specifySalesLocation
    SPECIFY_SO_ITEM_LOCATIONS = specifySalesOrderItemLocations
    SHOW_NATIVE_SALES_ORDERS = showNativeSalesOrders
    SPECIFY_SO_LINES = specifySalesOrderLines
    READ_SALES_ESTIMATES = readSalesEstimates
    READ_CUSTOMERS = readCustomers
    SLT_PREASSIGNMENT = preassignSLT
    ASSIGN_SERIAL_NUMBERS = assignSerialNumbers
    ASSIGN_LOT_NUMBERS = assignLotNumbers
    CREATE_SALES_ORDER = createSalesOrders
    SYNCH_CURRENCIES = SyncCurrencyRates
    READ_SALES_RECEIPTS = readSalesReceipts
    cCreateVendor = exportSuppliers
    canFilterLocations = specifySalesLocation
End Enum
#End Region

#Region "INVENTORY ENUMS"
Public Enum gMIXMOPCMode
    PROCESS = 0
    WO_PROCESS = 1
    gciMIXMOPCDefault = PROCESS ' 018 MI_IAPI.WorkOrderAndOperationProcessing (shop operations)
    Preview = 2 ' no counterpart; 018 MI_IAPI.RequirementChecks and .MOAndShopFloor (check and preview runs)
    kiSvcCheck = Preview
End Enum
''' <summary>
''' Numbered 0 to 22 without gaps. The shop operations START_OPERATION to SCRAP_OPERATION are 10
''' to 13 and DISPENSE_LABOR is 20, while the same names in gMIXWOPCShopOps are 100 to 104, so a
''' value from one list never reads as the other.
''' </summary>
Public Enum gMIXMOPCTypes
    RELEASE_MO = 0
    COMMIT_ITEM_STK = 1
    RESERVE_ITEM = 2
    COMMIT_ITEM_RES = 3
    SCRAP_ITEM = 4
    COMMIT_ASSY_STK = 5
    RESERVE_ASSY = 6
    COMMIT_ASSY_RES = 7
    COMPLETE_ASSY = 8
    CLOSE_MO = 9
    START_OPERATION = 10
    LOG_TIME = 11
    COMPLETE_OPERATION = 12
    SCRAP_OPERATION = 13
    COMPLETE_ASSY_STK = 14
    COMPLETE_ASSY_WIP = 15
    COMPLETE_ASSY_RES = 16
    TRANSFER_TO_SALES = 17
    SCRAP_COMPONENT_WIP = 18
    DISPENSE_RESOURCE = 19
    DISPENSE_LABOR = 20
    MO_PURCHASE = 21
    OPERATION_BILL_OF_LADEN = 22
    deliverToSalesOrder = TRANSFER_TO_SALES ' 018 MI_IAPI.TransactionProcessing
    ' No counterpart; callers: 018 MI_IAPI.TransactionProcessing (types that need the MO completion permission).
    problemRejectMaterial = 23
    preProduceMaterialIssue = 24
    preProduceRejectMaterial = 25
End Enum
''' <summary>
''' Forward movements take 0 to 10, and each reversing movement is its forward partner plus 32.
''' Assemble 0 pairs with Disassemble 32, StockToWip 2 with WipToStk 34, and ScrapWip 10 with
''' RecoverWip 42. Values 11 to 31 are unused, so a new pair keeps this spacing only if both
''' halves get explicit numbers.
''' </summary>
Public Enum gSLTransTypes
    Assemble = 0
    DispenseStk = 1
    StockToWip = 2
    DispenseWip = 3
    ScrapItem = 4
    ReceiveItem = 5
    PIWriteOffStk = 6
    PIWriteOffWip = 7
    ItemToSales = 8
    MoveToLoc = 9
    ScrapWip = 10

    Disassemble = 32
    ReturnStk = 33

    'item used/returned
    WipToStk = 34
    ReturnWip = 35

    RecoverItem = 36
    ReturnItem = 37
    PIRecoverStk = 38
    PIRecoverWip = 39
    ItemFromSales = 40
    MoveFromLoc = 41
    RecoverWip = 42
    invAdjust = PIWriteOffStk ' 006 MIQBOInterface.RangeTransfer (quantities taken off stock)
    gsItemLineRet = ReturnItem ' 006 MIQBInterface.SLTInfo (item lines returned from sales)
    ' Serial/lot history types 018 MI_IAPI.PreviewResults reads from MISLTH, by meaning (new and removed pair +32 apart).
    kTktNewProduced = Assemble
    kTktRmvProduced = Disassemble
    kRcptNewReceipt = ReceiveItem
    kRcptRmvReceipt = ReturnItem
    kRcptNewCount = PIRecoverStk
    kRcptRmvCount = PIWriteOffStk
    kTktNewCount = PIRecoverWip
    kTktRmvCount = PIWriteOffWip
    kTktNewReceipt = WipToStk
    kTktRmvReceipt = StockToWip
    kRcptNewConsume = DispenseStk
    kTktNewConsume = DispenseWip
    kRcptExecuteTransfer = MoveToLoc
    ' No counterpart; callers: 018 MI_IAPI.PreviewResults (issue and consume types left as they are, temporary transfers).
    kRcptExistConsume = 43
    kRcptNewIssue = 44
    kRcptExistIssue = 45
    kTktExistConsume = 46
    kTktNewIssue = 47
    kTktExistIssue = 48
    kTempTransfer = 49
End Enum
Public Enum gMonitorActivity
    NONE = 0
    USED = 1
    BUILT = 2
    RECEIVED = 3
End Enum
Public Enum gMonitorFunctions
    START_USED
    START_BUILT
    START_RECEIVED
    RESTART_STOPPED
    RESET_ACTIVE
    RESET_STOPPED
    STOP_ALL
    CLEAR_ALL
    NOOP
End Enum
Public Enum gMonitorStatus
    INACTIVE = 0
    ACTIVE_OFF = 1
    ACTIVE_ON = 2
End Enum

#End Region

#Region "LICENSING ENUMS"

''' <summary>
''' These members have no explicit numbers, and the trailing comments only record the implicit 0
''' to 35. Inserting a member anywhere but the end renumbers everything after it; for example, a
''' new entry after CreateDB would make InitSystem 2 and leave those comments wrong.
''' </summary>
Public Enum gAdminOps
    CreateDB                     '0
    InitSystem                   '1
    InitCompany                  '2
    DeleteDB                     '3
    BackupDB                     '4
    RestoreBackup                '5
    GetDBList                    '6
    GetLoggedInUsers             '7
    LoadSampleData               '8
    GetBackups                   '9
    ResetWebServices             '10
    SetLicenses                  '11
    RawReadTable                 '12
    UpdateUserLicenses           '13
    SqlExecute                   '14
    RenewLicenses                '15
    UpdateCompanyInfo            '16
    ActivateServer               '17
    InitTable                    '18
    MigrateDB                    '19
    DropTable                    '20
    GetSysInfo                   '21
    GetDefaultBackupDir          '22
    ResetUserLogin               '23
    GetIxviLorAlert                '24
    GetFedCurrencyRates          '25
    EmptyCompany                 '26
    PushAlertServiceStatus       '27
    GetSFQLicenses               '28
    UpdateSFQLicense             '29
    DowngradeDB                  '30
    GetAzureBackups              '31
    CheckIfDBExists              '32
    GetBackupRestoreStatus       '33
    GetOptionRecord              '34
    SaveOptionRecord             '35
End Enum

''' <summary>
''' Numbers are explicit and not in source order. Every value from 0 to 29 is taken, along with
''' 98 and 99, so a new licence kind needs an unused number of 30 or more. The comment groups do
''' not follow the numbers: AcctMSSBF, listed after MPS 18, is 16.
''' </summary>
<DescriptionAttribute("License types")> _
Public Enum gLicenseTypes

    'User/Company licenses
    Companies = 0
    Users = 1
    BinTracking = 2
    LaborTracking = 22
    ShopFloor = 23
    UserSFQDesigner = 98
    OrgSFQDesigner = 99

    BarCoding = 20
    SLT = 21
    VideoTraining = 19
    [APIuse] = 26
    PurchaseOrders = 3
    CustomReports = 24
    ManufacturingOrders = 17
    MPS = 18

    'accounting modules with mapping to xfc_Modules.aspx.vb
    AcctManual = 4
    AcctSimply = 5
    AcctQuickBooks = 6
    AcctPeachTree = 7
    AcctMicrosoft = 8
    AcctAccpac = 9
    AcctAdagio = 10
    AcctSAP = 12
    AcctMSSBF = 16
    AcctIntacct = 27
    AcctQBO = 29
    ''' <summary>
    ''' This member shares the value 29 with AcctQBO, so both names are the same value.
    ''' Converting 29 back to a name with ToString returns only one of them, and .NET does not
    ''' fix which. The StringValue attribute from Toolkit gives its text to this member only.
    ''' </summary>
    <StringValue("AcctQuickBooksOnline")> _
    AcctQuickBooksOnline = 29

    'extensions
    EXT = 28

    'Server license
    Server = 11

    'Support Licenses
    StandardSupport = 14
    PrioritySupport = 15
    PeerSupport = 13

    MobileDevices = 25

    ' Names 009 MIServerLicenseProvider (ConstructTypeList) reads, by the feature each check guards.
    FacilityCode = PurchaseOrders
    serverlicense = Server
    ProcessingUser = Users
    ConsumptionReports = BinTracking
    XEBase = AcctManual
    WVBase = AcctSimply
    QBBase = AcctQuickBooks
    PTBase = AcctPeachTree
    ABBase = AcctMicrosoft
    AXBase = AcctAccpac
    MEBase = AcctAdagio
    SAPBase = AcctSAP
    MSSBFBase = AcctMSSBF
    IntacctBase = AcctIntacct
    QBOBase = AcctQBO
    ' Names 011 MISrcDbManager (SetLicenses, RenewLicenses) reads for the assignable user licences.
    License_System_User = Users
    giLicensedUser = Users
    ICCIntegration = 30 ' no counterpart: 018 MI_IAPI (licence list, enabled with the SO_Cloud module)

End Enum

''' <summary>
''' The licence each feature needs, as the gLicenseTypes it stands for (018 MI_IAPI.TransactionProcessing).
''' </summary>
Public Enum gLicenseFeature
    SalesOrderEntry = gLicenseTypes.ManufacturingOrders

End Enum

<DescriptionAttribute("ERRORCODES")> _
Public Enum gServerErrorCodes
    MIFLDS_InUse = 100
End Enum

Public Enum gPeriodEndErrorCodes
    NoTransactionsToPost = 800
End Enum

''' <summary>
''' Host codes run 700 to 705, server codes 750 to 758 and the licence code is 760. None of
''' these overlap gServerErrorCodes 100 or gPeriodEndErrorCodes 800, and each block can still
''' grow into the unused numbers above it.
''' </summary>
<DescriptionAttribute("LOGIN ERRORCODES")> _
Public Enum gSrcCompErrors
    'HOST
    unauthorizedUser = 700
    blankUsername = 701
    passwordError = 702
    noConnection = 703
    dbError = 704
    noHardKey = 705

    'SERVER
    userLoggedIn = 750
    timeOut = 751
    userLoggedInOtherPc = 752
    noDatabase = 753
    webServiceException = 754
    wrongDBVersion = 755
    invalidDB = 756
    otherUserLogged = 757
    inactiveUser = 758

    'license
    invalidLicense = 760 'user has no permissions / group

End Enum

#End Region

#End Region
