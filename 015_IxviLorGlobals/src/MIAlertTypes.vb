Imports System.ComponentModel
Imports IxviLor.Globals.gErrLevels

#Region "MIALERT PROCESS ENUMS"
''' <summary>
''' Lists the header tables, alert repeat intervals, purchase order line kinds, log transaction
''' kinds, batch header and detail states, and schedule automation kinds, timing, modes and
''' states. Unnumbered members take 0, 1, 2 and so on in source order, so member order is part
''' of each value. The gErrLevels members are imported into this file by name.
''' </summary>
<DescriptionAttribute("TABLES FOR EXPORT")> _
Public Enum gHeaderTables
    MIORGS    'managed by IxviLor KeyMgr
    MIOPTN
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
    MIWOH
    MIMOH
    MICAL
    MILOGH
    MISCKH
    MIMTBH
    MIPREF
    MIPIBH
    MIPIWS
    MIPIJL
    MIBINH
    MIORDRI
    MIADJH
    MIROLL
    MIPORCVR
    MISCHID
    MISCHITEM
    MISCHQTY
    MISCHQTYX
    MINBTH
    MINEEDH
    MISHOPH
    MISLTH
    MISLNH
    MIFLDS
    MIILOCQT
End Enum

''' <summary>
''' Stored as Byte, so values are limited to 0 to 255; Minutes is 0 and Monthly is 4.
''' </summary>
Public Enum gMIALERTInterval As Byte
    Minutes = 0
    Hourly = 1
    Daily = 2
    Weekly = 3
    Monthly = 4
End Enum

#End Region

#Region "GMIALERT ENUMS"
<DescriptionAttribute("MIPODTYPE ENUMERATION")> _
Public Enum gMIPODType
    INVENTORY
    NON_INVENTORY
    COMMENT
End Enum
''' <summary>
''' The CST, STK and WIP members are numbered so that each INC member is its DEC partner plus 3
''' (DEC_STK 1, INC_STK 4). The members from DEC_ORD on are implicit and run 9 to 14, each DEC
''' directly before its INC.
''' </summary>
<DescriptionAttribute("MILOGDTYPE ENUMERATION")> _
Public Enum gMILOGDTypes
    DEC_CST = 0  'OBSOLETE - still in legacy code (i.e. mithis) but not used in .Net. Use a DEC_WIP to simulate this action in Net software
    DEC_STK = 1
    DEC_WIP = 2
    INC_CST = 3   'OBSOLETE - still in legacy code (i.e. mithis) but not used in .Net. Use a DEC_WIP to simulate this action in Net software
    INC_STK = 4
    INC_WIP = 5
    STK_TO_WIP = 6
    WIP_TO_STK = 7
    NO_TRAN = 8
    DEC_ORD
    INC_ORD
    DEC_INV
    INC_INV
    DEC_RES
    INC_RES
    ' No counterpart; callers: 018 MI_IAPI.PreviewResults (detail kinds, each issue paired with its receipt) and ItemInfo.
    kMILOGDType_ConsumeIssue = 15
    kMILOGDType_ConsumeReceipt = 16
    kMILOGDType_ReturnIssue = 17
    kMILOGDType_ReturnReceipt = 18
    kMILOGDType_ProduceIssue = 19
    kMILOGDType_ProduceReceipt = 20
    kMILOGDType_DisassemblyIssue = 21
    kMILOGDType_DisassemblyReceipt = 22
    gMIXFERCorr = 23
End Enum
''' <summary>
''' PROCESSED_OK is 0, the error states run 1 to 16, and the success states jump to 100 and 101.
''' A new error appended after BAD_SALES_TRANS_ERR takes 17 and does not collide with POSTED_OK.
''' </summary>
<DescriptionAttribute("MIMTBDSTATUS ENUMERATION")> _
Public Enum gMIMTBDStatus
    PROCESSED_OK
    UNKNOWN_ERR
    BAD_ITEM_ERR
    BAD_BOM_ERR
    BAD_LOC_ERR
    BAD_JOB_ERR
    BAD_SUPPLIER_ERR
    BAD_ICITEM_ERR
    BAD_ICLOC_ERR
    BAD_TYPE_ERR
    BAD_ACCOUNT_ERR
    BOM_NOT_EFFECTIVE_ERR
    BAD_QTY_ERR
    BAD_PO_ERR
    BAD_BIN_ERR
    BAD_SLT_ASSIGN
    BAD_SALES_TRANS_ERR

    POSTED_OK = 100
    CHECKED_OK
End Enum
''' <summary>
''' Takes 0 to 5 implicitly, giving the same names and numbers as the explicit gMIPIBHStatus.
''' Reordering these members would break that match.
''' </summary>
<DescriptionAttribute("MIMTBHSTATUS ENUMERATION")> _
Public Enum gMIMTBHStatus
    UNPOSTED
    MODIFIED
    CHECKED
    CHECKED_ERR
    POSTED
    POSTED_ERR
End Enum
''' <summary>
''' The first ten members share values with gMIXNPRTypes, and all but one share names. At 7 this
''' list has Use where that one has Dispense, and at 10 this list has InitialStock while that
''' one has InitializeSchedule.
''' </summary>
<DescriptionAttribute("MISCHAUTDTYPES ENUMERATION")> _
Public Enum gMISCHAUTTypes
    Order
    Receive
    StartAssembly
    FinishAssembly
    Move
    StartDisassembly
    FinishDisassembly
    Use
    Recover
    TransferToSales
    InitialStock
End Enum
<DescriptionAttribute("MISCHAUTWHEN ENUMERATION")> _
Public Enum gMISCHAUTWhen
    NewItem
    Current
    Scheduled
End Enum
Public Enum gMISCHIDMode
    Current = 0
    CurrentAndShort = 1
    AllItems = 2
    NoItems = 3
End Enum
Public Enum gMISCHIDStatus
    Uninitialized = 0
    Available = 1
    Assigned = 2
End Enum
#End Region
