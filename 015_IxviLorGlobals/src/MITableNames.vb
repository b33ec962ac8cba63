Imports System.ComponentModel
#Region "MICUSTOM FIELDS ENUMS"
''' <summary>
''' Lists the tables that can carry custom fields and the kinds of value a custom field holds.
''' Each table member's name is the table name, so ToString on it yields that name. The value
''' kinds are numbered 0 to 9; several of their names also appear in gDataTypes with other
''' numbers, for example gInt is 2 here and 4 there.
''' </summary>
<DescriptionAttribute("TABLES FOR CUSTOMFIELDS")> _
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

Public Enum gCustomFieldTypes
    gText = 0
    gBool = 1
    gInt = 2
    gNumeric = 3
    gDateTime = 4
    gList = 5
    gMultiLineText = 6
    gUrl = 7
    gEmailAddress = 8
    gFileRef = 9
    ' Other spellings: 008 MIUltraDataGrid.Context (TYPE_*) and MICustomFieldsPanel (the rest).
    TYPE_MEMO_UNLIMITED = gMultiLineText
    TYPE_JOBDOCS = gFileRef
    text = gText
    Logical = gBool
    [Integer] = gInt
    [Decimal] = gNumeric
    [DateTime] = gDateTime
    [Select] = gList
    Memo = gMultiLineText
    WebAddress = gUrl
    URI = gEmailAddress
    File = gFileRef
    gCustFldNoteTypeFull = gMultiLineText ' 018 MI_IAPI.DashboardAndCustomFields (custom field definitions)
    ' No counterpart; callers: 018 MI_IAPI.DashboardAndCustomFields (fields that keep only a default value).
    gCustFldCodeType = 10
    gCustFldNoteTypeMini = 11
End Enum
#End Region
