Imports System.Collections.Generic

' The types from here down to gPermissions repeat 015's IxviLor.Globals ones, which are as full or
' fuller and are the copies built; the gPermissions Structure (an Enum in 015) and FinderTypes stay.
#If ClientGlobalsRepeats Then
Public Enum ExportImportFileFormats
    Excel
    Single_CSV_File
    CSV_File
    Access
    XML
    Transactions_for_QuickBooks
    Transactions_for_Simply_Acct
    Transactions_for_Adagio
    Transactions_for_Peachtree

    Transactions_for_MSSBF
    Transactions_for_Simply_Acct2008
    OpenExcel = 21
    Manual = 100
End Enum
Public Enum ImportFileFormats
    Excel
    Single_CSV
    CSV
    Access
    XML
    ACCPAC_CSV
    Quick_Books_IIF
    Simply_Acc_CSV
    Peachtree_CSV
    Simply_Acc2008_TXT
    Generic_Single_CSV = 20
    Excel365 = 21
End Enum
Public Enum gErrLevels
    gCritical
    gSevere
    gWarning
    gInformational
End Enum

Public Enum gDbType
    System
    Company
End Enum

Public Enum gAutoBuild
    AS_SET
    NEVER
    ZERO
    MINIMUM
    REORDER
    ALWAYS
    NOTAPPLICABLE = 10
End Enum


'Default destination of Info Center -- overridable by every user
Public Enum gDefaultInfoCenterEXTPage As Byte
    Dashboard
    Charts
End Enum

'This Enum represents fixed (not user-modifiable) table indeces
'   within the Columns() array in each gInfoTable instance or each
'   LocalDataCls instance.
'   Must be mantained manually because it has to match the list of
'   columns/tables the server sends us.
Public Enum gHeaderTables
    MIORGS              '-- 0
    MIOPTN              '-- 1
    MIGROUP             '-- 2
    MIUSER
    MICCD
    MICRT
    MICRTH
    MIGLACCT            '-- 7
    MIACCT              '-- 8   account levels
    MITXAUTH            '-- 9   tax authorities
    MITXCLS
    MITXGRP
    MITXRATE            '-- 12  tax rates by auth
    MISUPL              '-- 13  suppliers - recursive and larger than other smaller tables, thus made header
    MIDLOC
    MIACST
    MIITEM
    MITOOL              '-- 17  tooling
    MIWCSH
    MIMOWCC
    MIMOWC
    MIBOMH
    MIJOBH	'22
    MIPOH
    MIWOH
    MIMOH
    MICAL
    MILOGH
    MISCKH
    MIMTBH
    MIPREF
    MIPIBH
    MIPIWS  '32
    MIPIJL
    MIBINH
    MIORDRI
    MIADJH
    MIROLL	'37
    MIPORCVR
    MISCHID
    MISCHITEM
    MISCHQTY
    MISCHQTYX
    MINBTH  '43
    MINEEDH
    MISHOPH
    MISLTH
    MISLNH  '47
    MIFLDS
    MIILOCQT
End Enum

'This Enum represents fixed (not user-modifiable) table indeces
'   within the Columns() array in each gInfoTable instance
'   corresponding to details.
Public Enum gDetailTables
    MICRTD
    MIACSTX
    MIITEMA
    MIITEMX
    MIILOC
    MIITTX
    MIQMFG
    MIQSUP
    MIQSUPD
    MIICST
    MIBORD   '10
    MIBOMD
    MIBOMDA
    MIBLOC
    MIJOBD
    MIPOHX
    MIPOD
    MIPOCV
    MIPOC
    MIPODC
    MIWOD    '20
    MIMORD
    MIMOMD
    MIMOWR
    MIWCSD
    MILOGD
    MILOGB
    MISCKD
    MIMTBD
    MIMTBDD
    MIPIBD       ' 30
    MIPIBDD
    MIADJD
    MISCHAUT
    MISCHAUTX
    MINBTD
    MINEEDD
    MISHOPD
    MISLTD
    MISLND
    MIBINQ      ' 40
    MIDLOCA
End Enum

Public Enum LineNumberedTables As Integer
    MIBOMD = 0
    MIBORD = 1
    MIPOD = 2
    MIPOC = 3
    MIMTBD = 4
    MIPIBD = 5
    MIWOD = 6
    MIMOMD = 7
    MIMORD = 8
    MINBTD = 9
    MISHOPD = 10
    MIDLOCA = 11
End Enum

Public Enum gAcctModules
    None
    Manual
    Simply
    QuickBooks
    Adagio
    Microsoft
    PeachTree
    SAP
    MSSBF
    Simply2008
    Accpac
    Intacct
    QuickBooksOnline = 12
End Enum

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
End Enum

Public Enum gChangeNumbersTypes As Byte
    Items = 0
    Suppliers
    Locations
End Enum

''' <summary>
''' What class of Value To Convert To?
''' The Export Utility only has a limited number of types.  
''' </summary>
''' <remarks></remarks>
Public Enum gCustomFieldTypes
    gText
    gBool
    gInt
    gNumeric
    gDateTime
    gList
    gMultiLineText
    gUrl
    gEmailAddress
    gFileRef
End Enum

Public Enum gCalcFldTypes
    gNone
    gCOUNT
    gSUM
    gAVG
    gMAX
    gMIN
    gConstant
End Enum

''' <summary>
''' Indicates which type of database administration function is being requested
'''   by the generic admin web service.
'''   The Value repesents a function code for one of many admin functions.
''' </summary>
''' <remarks></remarks>
Public Enum gAdminOps
    CreateDB
    InitSystem
    InitCompany
    DeleteDB
    BackupDB
    RestoreBackup
    GetDBList
    GetLoggedInUsers
    LoadSampleData
    GetBackups
    ResetWebServices
    SetLicenses
    RawReadTable
    UpdateUserLicenses
    SqlExecute
    RenewLicenses
    UpdateCompanyInfo
    ActivateServer
    InitTable
    MigrateDB
    DropTable
    GetSysInfo
    GetDefaultBackupDir
    ResetUserLogin
    GetIxviLorAlert
    GetFedCurrencyRates
    EmptyCompany
    PushAlertServiceStatus
    GetSFQLicenses
    UpdateSFQLicense
    DowngradeDB
    GetAzureBackups
    CheckIfDBExists
    GetBackupRestoreStatus
    GetOptionRecord
    SaveOptionRecord
End Enum

Public Enum gDatabaseMigrationResult As Byte
    [Error]
    Success
    NotNeeded
End Enum

Public Enum gDatabaseServerType As Byte
    Undefined
    Local
    RemoteSQL
    Azure
End Enum

Public Enum gDatabaseFileStorageLocation As Byte
    Local
    Azure
End Enum

''' <summary>
''' Account Transfer Feature
''' </summary>
''' <remarks></remarks>
Public Enum gAcctXfcCapability
    transferToSales
    readSalesOrders
    readSalesInvoices
    readSalesInventory
    readSuppliers
    readAccounts
    exportItems
    exportSuppliers
    exportSubledger
    exportAccounts
    createJobClasses
    invoicePO
    updateSalesOrders
    readInvMinLevel
    readInvMaxLevel
    readInvReorderLevel
    readInvOnSalesOrderLevel
    readInvProjectedLevel
    readSOOnBackorder
    specifySalesLocation
    specifySalesOrderItemLocations
    showNativeSalesOrders
    specifySalesOrderLines
    readSalesEstimates
    readCustomers
    preassignSLT
    assignSerialNumbers
    assignLotNumbers
    createSalesOrders
    SyncCurrencyRates
    readSalesReceipts
End Enum
Public Enum gJobOps
    'Note that TtlGood (index 0) is purposefully omitted because resevation
    '   quantities should never be added to total good stock
    '   -- else we'll get double-counting!
    '   Therefore there is no TtlResave, only Avail.

    INC_STK
    DEC_STK
    INC_WIP
    DEC_WIP
    INC_RES
    DEC_RES
    INC_ORD
    DEC_ORD
    INC_REC
    DEC_REC
    INC_USE
    DEC_USE
End Enum

Public Enum gJobdType
    AGGREGATE
    DETAIL
End Enum

'Added for miEngineersAddin Class
Public Enum gEngineeringXfcCapability
    readBOM
End Enum

Public Enum gEngModules
    None = 0
    SOLIDWORKS = 2 'Only one now
End Enum

Public Enum gEngItemNumberPosition
    Beginning
    Ending
End Enum

Public Enum AllowMrpToConsiderStock
    Never
    Prompt
    IncludeSubAssemblies
    ExcludeSubAssemblies
End Enum

Public Enum gItemStockStatus
    NOMINAL
    OVER
    UNDER
    ORDER
End Enum

Public Enum gItemType
    RAW_ITEM
    RSC_ITEM
    FG_ITEM
    BLK_ITEM
    PROC_ITEM
    NOT_INVENTORIED = 99
    COMMENT_ONLY
End Enum

Public Enum gItemTrack
    NONE
    LOT
    SERIAL
End Enum

Public Enum gCostMethod
    STD
    AVG
    FIFO
    LIFO
End Enum


Public Enum gDataTypes
    gChar
    gVarChar
    gText
    gBit
    gInt
    gSmallInt
    gNumeric
    gDateTime
    gTimestamp
    gRowVersion
    gNVarChar
    gBinary
End Enum

Public Enum gExportHeaderTables
    MIGROUP
    MIUSER
    MICCD
    MICRT
    MICRTH
    MIGLACCT
    MIACCT
    MITXAUTH
    MITXCLS
    MITXGRP
    MITXRATE
    MIFLDS
    MISUPL
    MIDLOC
    MIACST
    MIITEM
    MITOOL
    MIWCSH
    MIMOWCC
    MIMOWC
    MIBOMH
    MIJOBH
    MIPOH
    MIMOH
    MIWOH
    MILOGH
    MIBINH
    MIPORCVR
    MISCHID
    MISCHITEM
    MISCHQTY
    MINBTH
    MISHOPH
    MISLTH
    MISLNH
    MISLHIST
    MISLBINQ
    MIILOCQT
End Enum

Public Enum gCustFldTables
    MIITEM
    MISUPL
    MIJOBH
    MIDLOC
    MIBOMH
    MIBOMD
    MIPOH
    MIPOD
    MIMOH
    MIMOMD
    MIWOH
    MIWOD
    MIBINQ
    MIILOC
    MISCHID
    MISLNH
    MITOOL
    MIMOWC
    MIBORD
    MIMORD
    MIMOWCC
End Enum

Public Structure gInfoTable
    Dim TableName As String
    Dim IsReadOnly As Boolean
    Dim PageSize As Integer
    Dim KeyIndex As Integer
    Dim KeyOrder As Boolean
    Dim FKList As String
    Dim TableFilter As String
    Dim PermissionOverrides() As gPermissions
    Dim ExplicitList() As String
    Dim ExplicitIsReadOnly() As Boolean
    Dim ExplicitFKList() As String
End Structure

''' <summary>
''' Used exclusively for passing data to the db layer.
''' Encapsulates the SQL statement and associated parameters
''' </summary>
''' <remarks></remarks>
Public Structure gDataClass
    Dim CommandText As String
    Dim CommandType As CommandType
    Dim CommandParameters() As IDbDataParameter
End Structure
Public Enum gDataProviderType
    Sql
    OleDb
    Odbc
End Enum

''' <summary>
''' Talkback between Adgio and IxviLor indicates the access
'''   privilege within a gGroupAccess group.
''' </summary>
''' <remarks></remarks>
Public Enum gAccessCtl
    EXCLUSIVE
    GLSUBLEDGER
End Enum

''' <summary>
''' Indicates the accounting integration resource being
'''   modeled under gAccessControl.Resource
''' </summary>
''' <remarks></remarks>
Public Enum gAccessResource
    ORGID
    MIXPEND
    MIXCHK
    MIXCRU
End Enum

#End If

''' <summary>
''' Stores data obtained from user and program options
''' privileges related to a specific function.
''' </summary>
''' <remarks></remarks>
Public Structure gPermissions
    Private _programName As String 'case Insensitive
    Private _functNumber As String

    Public AllowView As Boolean
    Public AllowAdd As Boolean
    Public AllowEdit As Boolean
    Public AllowErase As Boolean

    ''' <summary>
    ''' the program is uniquely identified
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ProgramName() As String
        Get
            Return _programName
        End Get
        Set(ByVal value As String)
            _programName = value
            If Not String.IsNullOrEmpty(value) Then
                _programName = value.ToUpperInvariant()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Functions within a program are uniquely identified
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property FunctNumber() As String
        Get
            Return _functNumber
        End Get
        Set(ByVal value As String)
            _functNumber = value
        End Set
    End Property
End Structure

''' <summary>
''' Which finder asks MIUtils.FinderDispFields for its columns, where one table serves several.
''' NONE is the plain finder of the table.
''' </summary>
Public Enum FinderTypes
    NONE = 0
    ''' <summary>MIBOMH finder for components and accessories ("0=MIBOMs" in FinderDispFields).</summary>
    MIBOMH_COMPONENT = 0
    ''' <summary>MISLNH finder from a serial/lot detail: the item column comes first, as type 1 gives for MIQSUP and MIQMFG.</summary>
    MISLND = 1
End Enum
