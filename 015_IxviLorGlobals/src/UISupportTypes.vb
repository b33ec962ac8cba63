#Region "Command Enumeration"

''' <summary>
''' Gives codes for building data commands: the provider kind, the shape a call returns, and
''' column data types numbered 0 to 11. The names in gDataTypes overlap those in
''' gCustomFieldTypes but the numbers differ; for example, gText is 2 here and 0 there.
''' </summary>
Public Enum gDataProviderType
    Sql = 0
    OleDb = 1
    Odbc = 2
End Enum

Public Enum gReturnType
    DataTableType = 0
    DataSetType = 1
    DataReaderType = 2
    XmlDocumentType = 3
    ScalarType = 4
    ' Names 009 (DBBaseClass, IxviLorDBConfig, MIServerLicenseProvider) reads.
    adod = DataSetType
    adodt = DataTableType
    adodr = DataReaderType
    adoxml = XmlDocumentType
    scalar = ScalarType
    Table = DataTableType
    DataSet = DataSetType
    [Variant] = ScalarType
    ' Names 011 (MISrcDbManager, MI.Sys.MIDBMgr) reads.
    DataTable = DataTableType
    tDataTable = DataTableType
    DS = DataSetType
    tDataSet = DataSetType
    DR = DataReaderType
    cval = ScalarType
    tScalar = ScalarType
    SingleValue = ScalarType
    [String] = ScalarType
    ' Name 010 (MISourceComponent.ClientGetPermission) reads.
    ReaderPrivate = DataReaderType
End Enum

Public Enum gDataTypes
    gChar = 0
    gVarChar = 1
    gText = 2
    gBit = 3
    gInt = 4
    gSmallInt = 5
    gNumeric = 6
    gDateTime = 7
    gTimestamp = 8
    gRowVersion = 9
    gNVarChar = 10
    gBinary = 11
End Enum
#End Region
