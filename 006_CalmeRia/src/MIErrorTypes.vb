' The error priorities the connectors and finders hand to MIAccountingInterface.InsertErrRow under
' their own names; each is the gErrLevels number that MIShowErrors reads from the PRIORITY column.

Public Enum MIErrorType
    Exceptions = gErrLevels.gCritical
    Fatal = gErrLevels.gCritical
    Errors = gErrLevels.gSevere
    Warnings = gErrLevels.gWarning
    Collection = gErrLevels.gWarning
    NonExistentMapping = gErrLevels.gWarning
End Enum

Public Enum errSev
    [Error] = gErrLevels.gSevere
    Warning = gErrLevels.gWarning
End Enum

Public Enum IxviLor_ERROR_ENUMS
    LOGON_FAILED = gErrLevels.gSevere
    MI_ERR = gErrLevels.gSevere
End Enum

Public Enum gErrNumbers
    ePx = gErrLevels.gWarning ' 006 MISPTInterface.AddSalesOrderAndChecks: a serial item mapped to an untracked one; the transfer goes on
End Enum

Public Enum MsgType
    Instruc = gErrLevels.gInformational ' 006 MISAEInterface.APInvoicesAndItems: the AP batch number, an instruction row
End Enum
