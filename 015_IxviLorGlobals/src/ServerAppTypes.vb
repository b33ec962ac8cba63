Imports System.ComponentModel

#Region "App-Server ENUMS"

#Region "APPLICATION ENUMERATORS"

''' <summary>
''' Gives codes to the server-side lists: calculated field kinds, which records a number change
''' applies to, error severity, where database files are kept, migration outcome, server kind
''' and default info page. The lists based on Byte fit in one byte. gErrLevels runs from
''' gCritical 0 to gInformational 3, so ordering by number follows the listed sequence.
''' </summary>
Public Enum gCalcFldTypes
    'calculated fields types (server side)
    gNone
    gCOUNT
    gSUM
    gAVG
    gMAX
    gMIN
    gConstant
End Enum

<DescriptionAttribute("TABLE FILTER FIELDS")> _
Public Enum gChangeNumbersTypes As Byte
    Items
    Suppliers
    Locations
End Enum
<DescriptionAttribute("ERROR LEVELS ENUMERATION")> _
Public Enum gErrLevels
    gCritical
    gSevere
    gWarning
    gInformational
    [Error] = gSevere ' 011 MI.Sys.MIDBMgr.vb
    Success = gInformational ' 010 MISourceComponent.CreateDataSet: a first error row at this level lets the read go on
    informational = gInformational ' 006
    levelError = gSevere ' 006
End Enum

''' <summary>
''' Error row priorities of the server's database admin operations (011 MISrcDbManager): 0 stops
''' the operation as invalid, 2 reports a failed step.
''' </summary>
Public Enum ErrorTypes
    VALIDATION_ERR = 0
    MISC_GENERIC_ERR = 2
End Enum

''' <summary>
''' Error row priorities of the sample data load (011 MISrcDbManager): 0 a system error that ends
''' the load, 1 a failed table.
''' </summary>
Public Enum gErrLevel
    glSystemERR = 0
    glUSERERR = 1
End Enum

Public Enum gDatabaseFileStorageLocation As Byte
    Local = 0
    Azure = 1
End Enum

Public Enum gDatabaseMigrationResult As Byte
    ''' <summary>
    ''' Error is bracketed because it is a Visual Basic keyword. It is also the 0 value, so a
    ''' new variable of this type starts as Error.
    ''' </summary>
    [Error] = 0
    Success = 1
    NotNeeded = 2
End Enum

Public Enum gDatabaseServerType As Byte
    Undefined = 0
    Local = 1
    RemoteSQL = 2
    Azure = 3
    ' Names 009 IxviLorDBConfig.GetServerTypeFromConnectionString reads.
    None = Undefined
    Remote = RemoteSQL
    AzureSQL = Azure
    AzureCloudServerDatabase = Azure ' 011 MI.Sys.MIDBMgr.vb
End Enum

Public Enum gDefaultInfoCenterEXTPage As Byte
    Dashboard = 0
    Charts = 1
    Home = Dashboard ' 008 WebBrowserCtl: the dashboard page showing all alerts
End Enum


#End Region

#End Region
