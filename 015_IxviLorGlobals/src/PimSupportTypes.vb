Imports System.ComponentModel
Imports Toolkit
#Region "PIM SUPPORT ENUMS"

#Region "GENERAL SYSTEM ENUMS"
''' <summary>
''' Gives codes to the core inventory records: ledger account kinds and states, and item kinds,
''' tracking, stock levels, status, auto-build rules and costing methods. It also covers
''' location and work centre states, bill and order detail kinds, order header and print states,
''' purchase cost proration, and physical inventory batch states. The lists declared As Byte
''' hold 0 to 255 in one byte. Parallel lists keep equal numbers: gItemType and gMIITEMType
''' agree for 0 to 4, and the order status lists all use INACTIVE 0, OPEN 1 and CLOSED 2.
''' </summary>
<DescriptionAttribute("MIUSER PERMISSIONS ENUMERATION")> _
Public Enum gGLAcctTypes
    IncomeStatement
    BalanceSheet
    RetainedEarnings
    Bank
    AccountReceivable
    OtherCurrentAsset
    FixedAsset
    OtherAsset
    AccountsPayable
    CreditCard
    OtherCurrentLiability
    LongTermLiability
    Equity
    Income
    COGS
    Expense
    OtherIncome
    OtherExpense
    Cash
    InventoryAsset
    ' Names 006's connectors use when they map account types, by meaning.
    income_statement = IncomeStatement
    Balance = BalanceSheet
    Balance_Sheet = BalanceSheet
    RETAINED_EARNINGS = RetainedEarnings
    ACCT_RETAINED_EARNINGS = RetainedEarnings
    ACCT_BANK = Bank
    CashInBank = Bank
    gBank = Bank
    gGLBank = Bank
    gCashDisbursments = Bank
    gCashReceipts = Bank
    ACCTS_REC = AccountReceivable
    ACCT_ACCOUNT_RECEIVABLE = AccountReceivable
    AccountsReceivable = AccountReceivable
    atReceivable = AccountReceivable
    gAccountsReceivable = AccountReceivable
    gcCurrentReceivables = AccountReceivable
    OTHER_CURRENT_ASSET = OtherCurrentAsset
    ACCT_NONINVENTORY_ASSET = OtherCurrentAsset
    atOtherCurrentAssets = OtherCurrentAsset
    gcOtherCurrentAsset = OtherCurrentAsset
    gPrepaidExpenses = OtherCurrentAsset
    GSTReceivable = OtherCurrentAsset
    CCReceivable = OtherCurrentAsset
    FIXED_ASSET = FixedAsset
    ACCT_FIXED_ASSET = FixedAsset
    FixedAssets = FixedAsset
    atFixedAssets = FixedAsset
    gFixedAsset = FixedAsset
    gcFixedAsset = FixedAsset
    OTHER_ASSET = OtherAsset
    ACCT_OTHER_ASSET = OtherAsset
    OtherNonCurrentAsset = OtherAsset
    atLongTermAssets = OtherAsset
    gcOtherAsset = OtherAsset
    Assets = OtherAsset
    gglAssets = OtherAsset
    ACCT_ACCOUNT_PAYABLE = AccountsPayable
    atPayable = AccountsPayable
    gAccountsPayable = AccountsPayable
    gcAccountsPayable = AccountsPayable
    ACCT_CREDITCARD = CreditCard
    gcCreditCard = CreditCard
    OTHER_CURRENT_LIABILITY = OtherCurrentLiability
    CURRENT_LIABILITY = OtherCurrentLiability
    CurrentLiability = OtherCurrentLiability
    ACCT_OTHER_LIABILITY = OtherCurrentLiability
    gcOtherCurrentLiability = OtherCurrentLiability
    Liabilities = OtherCurrentLiability
    gLiability = OtherCurrentLiability
    gEmployeeLiability = OtherCurrentLiability
    gAccruedEmployeeExpense = OtherCurrentLiability
    GSTPayable = OtherCurrentLiability
    TaxesPayable = OtherCurrentLiability
    LONG_TERM_LIABILITY = LongTermLiability
    ACCT_LT_LIABILITY = LongTermLiability
    Long_TermLiability = LongTermLiability
    LongTermDebt = LongTermLiability
    OtherNonCurrentLiability = LongTermLiability
    atLongTermLiability = LongTermLiability
    gcLongTermLiability = LongTermLiability
    ACCT_EQUITY = Equity
    atEquity = Equity
    gEquity = Equity
    gcEquity = Equity
    gcOtherCapital = Equity
    ACCT_REVENUE = Income
    ACCT_SALES = Income
    atIncome = Income
    gIncome = Income
    gcIncome = Income
    gContraIncome = Income
    SalesDisc = Income
    ACCT_COGS = COGS
    COST_OF_SALES = COGS
    CostOfGoods = COGS
    CostOfGoodsSold = COGS
    gcCOGS = COGS
    COGSDisc = COGS
    ACCT_EXPENSE = Expense
    ACCT_OPERATING_EXPENSE = Expense
    Expenses = Expense
    atExpense = Expense
    atLabor = Expense
    atOutsideProcessing = Expense
    gExpense = Expense
    gcExpense = Expense
    gEmployeeExpense = Expense
    gPayroll = Expense
    gPayrollTaxes = Expense
    ExpenseDisc = Expense
    gOtherIncome = OtherIncome
    gcOtherIncome = OtherIncome
    gOtherExpense = OtherExpense
    gcOtherExpense = OtherExpense
    ACCT_CASH = Cash
    atCash = Cash
    gcCash = Cash
    gcCurrentCash = Cash
    ACCT_INVENTORY_ASSET = InventoryAsset
    INVENTORY = InventoryAsset
    FGInventory = InventoryAsset
    atItems = InventoryAsset
    gInventory = InventoryAsset
    gcInventory = InventoryAsset
    ' No counterpart; values by meaning. Callers: 006 MIQBInterface, MIQBOInterface, MISBAInterface,
    ' MISAEInterface.CompaniesAndAccounts, MISPTInterface.AddSalesOrderAndChecks, LorsaNix.AddLedgerEntriesFromDS/.ReadSalesOrders/.DataAccess, MIIntacctInterface.
    NOT_SET = -1
    NoType = NOT_SET
    None = NOT_SET
    AREstimate = 20
    Payable_N_A = 21
    SharedWithQB = 22
    atOther = 23
    gHeader = 24
    FinancialCharge = 25
    EquityOtherCreditCardAsset = 26
    glAT_Asset = 27
    glAT_Liability = 28
    ssGLCreditAcct = 29
    ssGLDebitAcct = 30
End Enum
Public Enum gMIGLACCTStatus As Byte
    ACTIVE = 0
    INACTIVE = 1
End Enum
#End Region

#Region "INVENTORY SUPPORT ENUMS"
''' <summary>
''' The real item kinds are 0 to 4, with NOT_INVENTORIED set apart at 99 and COMMENT_ONLY at
''' 100, which leaves room for more kinds in between.
''' </summary>
<DescriptionAttribute("MIITEM ENUMERATIONS")> _
Public Enum gItemType
    RAW_ITEM = 0
    RSC_ITEM = 1
    FG_ITEM = 2
    BLK_ITEM = 3
    PROC_ITEM = 4
    NOT_INVENTORIED = 99
    COMMENT_ONLY = 100
    ' Names 006 uses for item types, by meaning.
    Stock = RAW_ITEM
    StockItem = RAW_ITEM
    itemTypeStocked = RAW_ITEM
    gItemType_INV = RAW_ITEM
    FG = FG_ITEM
    Finished = FG_ITEM
    FinishedGood = FG_ITEM
    AssemblyFG = FG_ITEM
    AssemblyItem = FG_ITEM
    BuildIt = FG_ITEM
    assembly = FG_ITEM
    gsItemTypeAssembly = FG_ITEM
    itemTypeAssembly = FG_ITEM
    kIATypeAI = FG_ITEM
    Task = NOT_INVENTORIED
    kItemTypeComponent = RSC_ITEM ' 018 MI_IAPI.PreviewResults (resources flagged bHuman)
    kItemTypeWIP = FG_ITEM ' 018 MI_IAPI.PreviewResults (assemblies in WIP)
End Enum
Public Enum gItemTrack
    NONE = 0
    LOT = 1
    SERIAL = 2
    ' Names 006 uses for item tracking, by meaning.
    tNone = NONE
    gItemTrack_None = NONE
    Disabled = NONE
    LotTrack = LOT
    LotTracking = LOT
    SerialTrack = SERIAL
    serialized = SERIAL
    gItemTrack_Serial = SERIAL
    SERIAL_TFT_REQUIRED = SERIAL
    SERIAL_TFT_BLANK = SERIAL
    tLoc = 3 ' no counterpart: 018 MI_IAPI.SerialLotMappingAndPaging (MISLTH rows tracked by location)
End Enum
Public Enum gItemStockStatus
    NOMINAL = 0
    OVER = 1
    UNDER = 2
    ORDER = 3
End Enum
''' <summary>
''' Numbers 0 to 4 line up with gItemType, so a value below 5 converts between the two by
''' number. A gItemType value of 99 or 100 converted to this type gives an unnamed value that
''' Enum.IsDefined reports as false.
''' </summary>
<DescriptionAttribute("MIITEM ENUMERATIONS (Version 2)")> _
Public Enum gMIITEMType As Byte
    RawMaterial 'RAW_ITEM = 0
    Resource 'RSC_ITEM = 1
    Assembled 'FG_ITEM = 2
    BulkIssue 'BLK_ITEM = 3
    OutsideProcessing = 4 'PROC_ITEM = 4 'was skipped 2/16/2010
End Enum
<DescriptionAttribute("MIITEM STATUS ENUMERATIONS")> _
Public Enum gMIITEMStatus As Byte
    ACTIVE = 0
    INACTIVE = 1
    ENGINEERING = 2
    ' Names 006 uses.
    itemStatusActive = ACTIVE
    itemStatusInactive = INACTIVE
    gsMIITEMStatusActive = ACTIVE
    gsMIITEMStatusNotActive = INACTIVE
End Enum
''' <summary>
''' AS_SET to ALWAYS take 0 to 5 and NOTAPPLICABLE is set apart at 10, so a new rule added after
''' ALWAYS would take 6.
''' </summary>
<DescriptionAttribute("GMIALERT AUTOBUILD ENUMERATION")> _
Public Enum gAutoBuild
    AS_SET
    NEVER
    ZERO
    MINIMUM
    REORDER
    ALWAYS
    NOTAPPLICABLE = 10
    autoBuild = ALWAYS ' 006 MIProcessSalesOrders (sales transfer override)
    BUILD_ASK = AS_SET ' 018 MI_IAPI.ItemTransactions (bulk allocation)
    BUILD_IF_STOCK = ZERO ' 018 MI_IAPI.ItemTransactions (reserve and move)
End Enum
<DescriptionAttribute("ITEM COSTING METHOD ENUMERATION")> _
Public Enum gCostMethod
    STD
    AVG
    FIFO
    LIFO
    fIFOStd = FIFO ' 006 MIExportItems
End Enum
<DescriptionAttribute("MIDLOC STATUS ENUMERATION")> _
Public Enum gMIDLOCStatus As Byte
    Active = 0
    Inactive
End Enum
#End Region

#Region "LABOR SUPPORT ENUMS"
<DescriptionAttribute("MIMOWC ENUMERATION")> _
Public Enum gMIMOWCStatus
    Active = 0
    Inactive = 1
End Enum


#End Region

#Region "ENGINEERING ENUMS"
''' <summary>
''' STD 0 to CONSUMED 3 match gMIMOMDType by number; the member named STD here is STANDARD
''' there.
''' </summary>
<DescriptionAttribute("MIBOMD TYPE ENUMERATION")> _
Public Enum gMIBOMDTypes
    STD
    COMMENT
    SETUP
    CONSUMED
End Enum

#End Region

#Region "SALES ORDER SUPPORT ENUMS"
<DescriptionAttribute("MIMOHSTATUS ENUMERATION")> _
Public Enum gMIMOHStatus
    INACTIVE = 0
    OPEN = 1
    CLOSED = 2
End Enum
<DescriptionAttribute("MIMOHPRINTSTATUS ENUMERATION")> _
Public Enum gMIMOHPrintStatus
    NOT_READY = 0
    READY = 1
    PRINTED = 2
    PRINT_FAILED = 3
    RECORDED = 4
    REVISED = 5
End Enum
<DescriptionAttribute("MIMOMDTYPES ENUMERATION")> _
Public Enum gMIMOMDType
    STANDARD = 0
    COMMENT = 1
    SETUP = 2
    CONSUMED = 3
End Enum
#End Region

#Region "PURCHASE ORDER SUPPORT ENUMS"
<DescriptionAttribute("MIPOCPRORATIONMETHOD ENUMERATION")> _
Public Enum gMIPOCProrationMethod
    NONE
    QUANTITY
    COST
    WEIGHT
    MANUAL
End Enum
<DescriptionAttribute("MIPOCSTATUS ENUMERATION")> _
Public Enum gMIPOCStatus
    NOT_PROCESSED
    RDY_TO_PROCESS
    PROCESSED
End Enum
<DescriptionAttribute("MIPOHSTATUS ENUMERATION")> _
Public Enum gMIPOHStatus
    INACTIVE = 0
    OPEN = 1
    CLOSED = 2
End Enum
<DescriptionAttribute("MIPODSTATUS ENUMERATION")> _
Public Enum gMIPODStatus
    INACTIVE = 0
    OPEN = 1
    CLOSED = 2
    ReceivedCosted = 3 ' 008 MIUltraDataGrid.Initialize: a received line whose cost is entered
End Enum
''' <summary>
''' Shares 0 to 5 with gMIMOHPrintStatus and adds the sending states 6 to 8, so values above 5
''' have no match in that list.
''' </summary>
<DescriptionAttribute("MIPOHPRINTSTATUS ENUMERATION")> _
Public Enum gMIPOHPrintStatus
    NOT_READY = 0
    READY = 1
    PRINTED = 2
    PRINT_FAILED = 3
    RECORDED = 4
    REVISED = 5
    SENT = 6
    SEND_FAILED = 7
    SENT_PRINTED = 8
End Enum
''' <summary>
''' Stored as Byte. The Toolkit StringValue attribute attaches display text to each member,
''' separate from the member name.
''' </summary>
Public Enum gPODefaultDetailLocation As Byte
    <StringValue("PO Header")> _
    POHeader = 0
    <StringValue("Item Preferred")> _
    ItemPreferred = 1
    Details = ItemPreferred ' 003 MIConfigManager's default: each detail takes its item's location
End Enum
#End Region

#Region "PHYSICAL INVENTORY ENUMERATIONS"
<DescriptionAttribute("MIPIBHSTATUS ENUMERATION")> _
Public Enum gMIPIBHStatus
    UNPOSTED = 0
    MODIFIED = 1
    CHECKED = 2
    CHECKED_ERR = 3
    POSTED = 4
    POSTED_ERR = 5
End Enum
''' <summary>
''' The errors take 0 to 8, CHECKED_OK is pinned at 9, and POSTED_OK follows at 10. An error
''' added after BAD_BIN_ERR without its own number would also get 9 and become the same value as
''' CHECKED_OK.
''' </summary>
<DescriptionAttribute("MIPIBDSTATUS ENUMERATION")> _
Public Enum gMIPIBDStatus
    PROCESSED_OK
    BAD_TYPE_ERR
    BAD_DATE_ERR
    BAD_ITEM_ERR
    BAD_LOC_ERR
    BAD_QTY_ERR
    BAD_WIP_ERR
    DUPLICATE_ERR
    BAD_BIN_ERR

    CHECKED_OK = 9
    POSTED_OK
End Enum
<DescriptionAttribute("MIPIBDTYPES ENUMERATION")> _
Public Enum gMIPIBDTypes
    TOTAL = 0
    SEPARATE = 1
    STOCK_ONLY = 2
    WIP_ONLY = 3
End Enum

#End Region

#End Region
