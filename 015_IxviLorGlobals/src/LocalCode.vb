''' <summary>
''' Members take implicit values counting up from 0 in declared order, so MIORGS is 0 and
''' inserting or reordering a member shifts every later value and any stored number that relies
''' on it.
''' </summary>
Public Enum gTables
    MIORGS
    MIOPTN
    MIGROUP
    MIUSER
    MICCD
    MICRT
    MICRTH
    MICRTD
    MIGLACCT
    MIACCT
    MITXAUTH
    MITXCLS
    MITXGRP
    MITXRATE
    MISUPL
    MIDLOC
    MIACST
    MIACSTX
    MIITEM
    MIITEMA
    MIITEMX
    MIILOC
    MIITTX
    MIQMFG
    MIQSUP
    MIQSUPD
    MIICST
    MITOOL
    MIWCSH
    MIWCSD
    MIMOWCC
    MIMOWC
    MIBOMH
    MIBOMD
    MIBOMDA
    MIBORD
    MIBLOC
    MIJOBH
    MIJOBD
    MIPOH
    MIPOHX
    MIPOD
    MIPOCV
    MIPOC
    MIPODC
    MIMOH
    MIMOMD
    MIMORD
    MIMOWR
    MIWOH
    MIWOD
    MICAL
    MILOGH
    MILOGD
    MILOGB
    MISCKH
    MISCKD
    MIBINQ
    MIDLOCA
    MIMTBH
    MIMTBD
    MIMTBDD
    MIPREF
    MIPIBH
    MIPIBD
    MIPIBDD
    MIPIWS
    MIPIJL
    MIBINH
    MIORDRI
    MIADJH
    MIADJD
    MIROLL
    MIPORCVR
    MIRESTRT
    MIEBX
    MILOGDX
    MILICENSE
    MISCHID
    MISCHITEM
    MISCHQTY
    MISCHAUT
    MISCHQTYX
    MISCHAUTX
    MINBTH
    MINBTD
    MINEED
    MINEEDH
    MINEEDD
    MISHOPH
    MISHOPD
    MISHOPDP
    MISHOPWK
    MISLTH
    MISLTD
    MISLNH
    MISLND
    MISLNO
    MISLHIST
    MISLBINQ
    MISLPRC
    MIFLDS
    MIILOCQT
    MIXACTM
    MIXCHK
    MIXCRU
    MIXDSP
    MIXPIB
    MIXPEND
    MIXWOPC
    MIXNID
    MIXICV
    MIXCLR
    MIXBOM
    MIXBUY
    MIXPLS
    MIXMOPC
    MIXNPR
    MIXLOG
    MIXSLT
    MIXSHOPOP
    MIALERT
End Enum

''' <summary>
''' These names also appear in gTables or elsewhere but with their own values counted from 0
''' here, so MIXACTM in this enum and in gTables are different numbers and must be converted by
''' name, not by casting. MIXCOM exists only here.
''' </summary>
Public Enum gSuperViews
    MIXACTM
    MIXCHK
    MIXCRU
    MIXDSP
    MIXPIB
    MIXNID
    MIXPEND
    MIXWOPC
    MIXICV
    MIXCOM
    MIXCLR
    MIXBOM
    MIXBUY
    MIXPLS
    MIXNPR
    MIXMOPC
    MIXLOG
    MIXSLT
    MIXSHOPOP
End Enum

''' <summary>
''' The default value of a gSysAccess variable is NORMAL, which is 0.
''' </summary>
Public Enum gSysAccess
    NORMAL
    IMPORT
    EXPORT
    POST
    CONVERT
    INTCHK
    ''' <summary>
    ''' The explicit 100 breaks the sequence after INTCHK, which is 5.
    ''' </summary>
    SPECIAL = 100
    ''' <summary>
    ''' This member takes the previous value plus one, so it is 101.
    ''' </summary>
    INTEGRITY
End Enum

''' <summary>
''' MIORGS is 2 here but 0 in gTables, so values never match across the two enums.
''' </summary>
Public Enum gSysTables
    MISYSTEM
    MILICENSE
    MIORGS
    MIOPTN
    MICCD
    MIGROUP
    MIUSER
    MIUSERMANAGER
    MIRESOURCEMANAGER
    MISFQLICENSES
End Enum

''' <summary>
''' Explicit values 0 to 4 keep these stable even if members are reordered.
''' </summary>
Public Enum gTableProtocol
    Flat = 0
    Header = 1
    Detail = 2
    Super = 3
    Batch = 4
    ts_Detail = Detail ' 011 Source
End Enum

''' <summary>
''' The values 0 to 3 here differ from the same names in gTables, so map them by name.
''' </summary>
Public Enum gTablesWithInfrequentInsertsAndDeletes
    MIUSER
    MIACCT
    MIDLOC
    MIPREF
End Enum


''' <summary>
''' Both arrays are Nothing in a new value until assigned, and copying the structure copies only
''' the array references.
''' </summary>
Public Structure gTblKeys
    Dim columnName() As String
    Dim columnType() As IxviLor.Globals.gDataTypes
End Structure

''' <summary>
''' NO_TRANSACTION is 0, so an unassigned gTransTypes variable defaults to it.
''' </summary>
Public Enum gTransTypes
    NO_TRANSACTION
    DISPENSE_STK
    DISPENSE_RES
    RESERVE_ITEM
    WASTE_STK
    COMMIT_STK
    COMMIT_RES
    RESERVE_BOM
    BUILD_STK
    BUILD_RES
    BUILD_WIP
    RECEIVE_STK
    BUY_STK
    SALES_ITEM
    SALES_RANGE
    SALES_KIT
    DISP_STK_KIT
    DISP_RES_KIT
    RESERVE_KIT
    CLOSE_PO
    INVOICE_PO
    STK_COUNT
    NEW_COST
    COMMIT_ITEM_STK
    MOVE_STK
    OPEN_PO
    COMMIT_ITEM_RES
    CLOSE_MO
    COMMIT_GRP_STK
    DISP_MO_RSC_KIT
    SCRAP_COMPONENT
    SCRAP_KIT
    COMMIT_GRP_RES
    ' Names 006's connectors use for subledger transaction types, by meaning.
    PurchaseOrder = OPEN_PO
    PO_ENTRY = OPEN_PO
    POPUR = BUY_STK
    POReceipt = RECEIVE_STK
    POCloseVend = CLOSE_PO
    APBill = INVOICE_PO
    AP = INVOICE_PO
    AP_ENTRY = INVOICE_PO
    inBillSupllier = INVOICE_PO
    salesOrder = SALES_ITEM
    inShipping = SALES_ITEM
    inFinishedPartsInvoice = SALES_KIT
    inChargetoWO = DISPENSE_RES
    inWOMatRequirements = RESERVE_BOM
    inCheckIssueMat = COMMIT_RES
    inBackflushIssue = DISP_RES_KIT
    inMatReq = RESERVE_ITEM
    inIssueMat = DISPENSE_STK
    inWOReceipt = BUILD_STK
    ' No counterpart; callers: 006 MISAEInterface.SourceCodeAndVendors (GL source codes) and MISPTInterface.LedgerEntries/.NetSDKLedgerEntries.
    inCashSpent = 33
    inCustomerCredit = 34
    PaymentApplied = 35
    ptReturnCredit = 36
    ptPurchMiscCharge = 37
    ' Names 018 MI_IAPI uses for check and process transaction types, by meaning.
    kiPOReceive = RECEIVE_STK
    kiPOBuild = BUY_STK
    gTransTypePOXchk = BUY_STK
    ASSY_RSRV = RESERVE_BOM
    ASSY_RSRV_PARENT_ONLY = RESERVE_KIT
    TransferToAccountingInterface = SALES_ITEM
    kReceiptPutaway = RECEIVE_STK
    kTransferPutaway = MOVE_STK
    gTransTypeWOQTY = RESERVE_BOM
    kiWOReserve = gTransTypeWOQTY
    gTransTypeWQTY2 = COMMIT_STK
    kiSHOPWorkOrderAllocate = gTransTypeWQTY2
    item_used_by_WO = gTransTypeWQTY2
    gTransTypeWOQTY2 = COMMIT_RES
    kiSHOPWorkOrderAllocateReserveComponentsToWIP = gTransTypeWOQTY2
    gTransTypeXWQTY = BUILD_WIP
    kiWOAssyCompleteFromWIP = gTransTypeXWQTY
    item_completed_by_WO = gTransTypeXWQTY
    gTransTypeXWQTY2 = BUILD_RES
    kiWOAssyCompleteFromRsrv = gTransTypeXWQTY2
    gTransTypeAWQTY = BUILD_STK
    kiWOAssyCompleteFromStock = gTransTypeAWQTY
    gTransTypeXWO = SALES_KIT
    kiWOTransferToSales = gTransTypeXWO
    deliverToSalesOrder = gTransTypeXWO
    ' No counterpart; callers: 018 MI_IAPI.PreviewResults (MILOGH header types) and MI_IAPI.TransactionProcessing (WO permission groups).
    kDisassembled = 38
    kTransferConsume = 39
    item_Used_by_NS_WO = 40
    xfer_MO_WO = 41
    deliver_to_prior_WO = 42
End Enum
