Imports System.ComponentModel
#Region "TABLE NAME ENUMERATIONS"
''' <summary>
''' Lists header and detail table names in a fixed order, and each member name is the table
''' name, so ToString yields it. gExportHeaderTables runs 0 to 37 and gDetailTables runs 0 to
''' 41. These numbers are positions in the list only: MIGROUP is 0 here but 2 in gHeaderTables,
''' which lists MIORGS and MIOPTN first.
''' </summary>
<DescriptionAttribute("TABLES FOR EXPORT")> _
Public Enum gExportHeaderTables
    MIGROUP = 0
    MIUSER  'exclude LICENSOR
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
''' <summary>
''' Runs from MICRTD 0 to MIDLOCA 41. MIBINQ is 40 here, while the header list has MISLBINQ
''' instead.
''' </summary>
<DescriptionAttribute("DETAILS TABLES FOR EXPORT")> _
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
    MIBORD
    MIBOMD
    MIBOMDA
    MIBLOC
    MIJOBD
    MIPOHX
    MIPOD
    MIPOCV
    MIPOC
    MIPODC
    MIWOD
    MIMORD
    MIMOMD
    MIMOWR
    MIWCSD
    MILOGD
    MILOGB
    MISCKD
    MIMTBD
    MIMTBDD
    MIPIBD
    MIPIBDD
    MIADJD
    MISCHAUT
    MISCHAUTX
    MINBTD
    MINEEDD
    MISHOPD
    MISLTD
    MISLND
    MIBINQ
    MIDLOCA
End Enum

#End Region
