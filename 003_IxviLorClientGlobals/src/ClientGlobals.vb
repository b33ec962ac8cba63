' Client-side helpers: grid column definitions with their finder (lookup) settings, a finder
' settings holder, a control cloner, a web response shape, a grid row comparer keyed on chosen
' columns, and a patch updater. The updater derives every path from one patch version: a remote
' zip URI, a local zip under the patches folder, and a per-version extraction folder. Its calls
' must run in order: construct, StartDownload, UnZip once the WebClient reports completion, then
' DoUpdate. DoUpdate launches the extracted installer and then ends the current process.
Imports System
Imports System.Collections.Generic
Imports System.Dynamic

Imports IxviLor.MiscGlobals
Imports System.Xml
Imports System.Xml.Linq
Imports System.ComponentModel

Imports Infragistics.Win.UltraWinGrid
Imports System.Net
Imports System.Web
Imports Newtonsoft.Json
Imports Infragistics.Win
Imports System.Linq
Imports System.Drawing
Imports System.IO.Compression


#Region "CLASS: DataGridCtlClass"
''' <summary>
''' The debugger shows each instance by its table and column, which helps when scanning long lists
''' of column definitions.
''' </summary>
<DebuggerDisplay("Table: {TableName}; Column: {ColumnName}")>
Public Class DataGridCtl
    ''' <summary>
    ''' TableName and ColumnName together identify the grid column that the rest of these settings
    ''' apply to.
    ''' </summary>
    Public TableName As String
    Public ColumnName As String
    Public DecimalPrecisionFld As String
    ''' <summary>
    ''' The Finder* fields only matter when FinderSw is True, and the short constructor leaves them
    ''' False or Nothing.
    ''' </summary>
    Public FinderSw As Boolean
    Public FinderTable As String
    ''' <summary>
    ''' The constructor stores the caller's arrays themselves rather than copies, so later edits to
    ''' those arrays show up here.
    ''' </summary>
    Public FinderDisplayList() As String
    Public FinderReturnList() As String
    Public FinderOrderList() As String
    Public FinderSearchList() As String
    Public FinderFilter As String
    ''' <summary>
    ''' No constructor sets these two fields, so every instance starts with these initializer values
    ''' until a caller changes them.
    ''' </summary>
    Public FinderEnableTogglingClosedOrders As Boolean = True
    Public FinderAlwaysHideInactiveRecords As Boolean = False
    Public ColumnReadOnly As Boolean
    ''' <summary>
    ''' A value of -1 (the constructor default) means no preferred width was given.
    ''' </summary>
    Public PreferredColumnWidth As Integer
    Public DrillDownSw As Boolean
    Public OverrideColHeaderName As String 'Excpetions. Otherwise ignored.
    Public FinderLookups As String
    Public ColumnFixed As Boolean 'need to keep this column fixed when grid is re-configured
    Public DrillDownIcon As Integer 'ListReporter Drill Down Icon mapping
    Public FinderAllowNew As Boolean
    Public OverridePresents As String
    Public Unbound As Boolean
    Public UseContextDSForFinder As Boolean

    ''Just in case we want to turn certain grid columns on/off
    ''according to context (in LaborCEnter, for example).
    Public HiddenByDefault As Boolean

    Public UpdatedFromXML As Boolean


    ''' <summary>
    ''' Copies each argument into its matching field with no checks, so Nothing arrays and empty
    ''' strings are kept as passed.
    ''' </summary>
    Public Sub New(ByVal Table As String, ByVal Column As String, _
                    ByVal decSpec As String, _
                    ByVal bFind As Boolean, _
                    ByVal DisplayTable As String, _
                    ByVal DisplayList() As String, _
                    ByVal ReturnList() As String, _
                    ByVal OrderList() As String, _
                    ByVal SearchList() As String, _
                    ByVal Filter As String, _
                    Optional ByVal isReadOnly As Boolean = False, _
                    Optional ByVal colWidth As Integer = -1, _
                    Optional ByVal drillDown As Boolean = False, _
                    Optional ByVal OverrideColHeader As String = "", _
                    Optional ByVal findLookups As String = Nothing, _
                    Optional ByVal fixedColumn As Boolean = False, _
                    Optional ByVal useDrillDownIcon As Integer = 0, _
                    Optional ByVal bFindAllowNew As Boolean = False, _
                    Optional ByVal overridePresentsList As String = Nothing, _
                    Optional ByVal isUnbound As Boolean = False, _
                    Optional ByVal useContextForFinder As Boolean = False, _
                    Optional ByVal hiddenByDefault As Boolean = False, _
                    Optional ByVal updatedFromXML As Boolean = False _
                    )

        TableName = Table
        ColumnName = Column
        DecimalPrecisionFld = decSpec
        FinderSw = bFind
        FinderTable = DisplayTable
        FinderDisplayList = DisplayList
        FinderReturnList = ReturnList
        FinderOrderList = OrderList
        FinderSearchList = SearchList
        FinderFilter = Filter

        ColumnReadOnly = isReadOnly
        PreferredColumnWidth = colWidth
        DrillDownSw = drillDown
        OverrideColHeaderName = OverrideColHeader

        FinderLookups = findLookups
        ColumnFixed = fixedColumn
        DrillDownIcon = useDrillDownIcon
        FinderAllowNew = bFindAllowNew
        OverridePresents = overridePresentsList
        Unbound = isUnbound
        UseContextDSForFinder = useContextForFinder
        Me.HiddenByDefault = hiddenByDefault
        Me.UpdatedFromXML = updatedFromXML
    End Sub

    ''' <summary>
    ''' Short form used by the standard table definitions: a read-only column with no finder, its
    ''' format in decSpec and its header in caption (blank keeps the column's own caption).
    ''' </summary>
    Public Sub New(ByVal Table As String, ByVal Column As String, _
                   Optional ByVal decSpec As String = "", _
                   Optional ByVal caption As String = "")
        ' Besides what the summary says, this also passes a width of -1 and drill-down False, and
        ' leaves every later optional field at its default.
        Me.New(Table, Column, decSpec, False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, caption)
    End Sub
End Class
#End Region


#Region "CLASS: ClassInfoFinder"
''' <summary>
''' Holds the same kind of finder settings as DataGridCtl, but as properties backed by private
''' fields.
''' </summary>
Public Class ClassInfoFinder

    Private mFinderDataTable As String
    Private mFinderFilter As String
    Private mDisplayFields() As String
    Private mReturnFields() As String
    Private mSearchFields() As String
    Private mOrderFields() As String
    Private mLookupFields As String
    Private bFinderAllowNew As Boolean
    ''' <summary>
    ''' Like the matching DataGridCtl fields, these start True and False.
    ''' </summary>
    Public Property EnableTogglingClosedOrders As Boolean = True
    Public Property AlwaysHideInactiveRecords As Boolean = False

    Public Property FinderDataTable() As String
        Get
            Return mFinderDataTable
        End Get
        Set(ByVal value As String)
            mFinderDataTable = value
        End Set
    End Property

    Public Property FinderFilter() As String
        Get
            Return mFinderFilter
        End Get
        Set(ByVal value As String)
            mFinderFilter = value
        End Set
    End Property

    Public Property DisplayFields() As String()
        Get
            Return mDisplayFields
        End Get
        Set(ByVal value As String())
            mDisplayFields = value
        End Set
    End Property

    Public Property ReturnFields() As String()
        Get
            Return mReturnFields
        End Get
        Set(ByVal value As String())
            mReturnFields = value
        End Set
    End Property

    Public Property SearchFields() As String()
        Get
            Return mSearchFields
        End Get
        Set(ByVal value As String())
            mSearchFields = value
        End Set
    End Property

    Public Property OrderFields() As String()
        Get
            Return mOrderFields
        End Get
        Set(ByVal value As String())
            mOrderFields = value
        End Set
    End Property

    Public Property LookupFields() As String
        Get
            Return mLookupFields
        End Get
        Set(ByVal value As String)
            mLookupFields = value
        End Set
    End Property

    Public Property FinderAllowNew() As Boolean
        Get
            Return bFinderAllowNew
        End Get
        Set(ByVal value As Boolean)
            bFinderAllowNew = value
        End Set
    End Property

    ''' <summary>
    ''' The strings start empty but the four field arrays start as Nothing, so callers must check
    ''' for Nothing before looping over them.
    ''' </summary>
    Public Sub New()
        mFinderDataTable = String.Empty
        mFinderFilter = String.Empty
        mDisplayFields = Nothing
        mReturnFields = Nothing
        mSearchFields = Nothing
        mOrderFields = Nothing
        mLookupFields = String.Empty
        bFinderAllowNew = False
    End Sub
End Class
#End Region

#Region "CLASS: ControlFactory"
Public Class ControlFactory
    ''' <summary>
    ''' Only properties that appear by name in propertyList are set. If a property's setter throws,
    ''' the error is swallowed so the remaining properties are still copied.
    ''' </summary>
    Private Shared Sub setControlProperties(ctrl As Control, propertyList As Dictionary(Of String, Object))
        For Each prop As PropertyDescriptor In TypeDescriptor.GetProperties(ctrl)
            If propertyList.ContainsKey(prop.Name) Then
                Dim val As Object = propertyList(prop.Name)
                Try
                    prop.SetValue(ctrl, val)
                Catch e As Exception
                End Try
            End If
        Next
    End Sub

    ''' <summary>
    ''' Activator.CreateInstance needs the control's type to have a public parameterless
    ''' constructor. Only properties whose type is marked serializable are read from the source and
    ''' applied to the new instance.
    ''' </summary>
    Public Shared Function CopyCtrl(ctrl As Control) As Control
        Dim out As Control = Activator.CreateInstance(ctrl.GetType())
        setControlProperties(out, TypeDescriptor.GetProperties(ctrl).Cast(Of PropertyDescriptor).Where(Function(prop) prop.PropertyType.IsSerializable).ToDictionary(Function(p) p.Name, Function(p) p.GetValue(ctrl)))
        Return out
    End Function

End Class
#End Region

#Region "CLASS: WebResponseMessage"
''' <summary>
''' Each Data entry is an ExpandoObject, so every row can carry its own set of named members without
''' a fixed class.
''' </summary>
Public Class WebResponseMessage
    Private _Status As String
    Private _Message As String
    Private _Data As List(Of ExpandoObject)

    Public Property Status() As String
        Get
            Return _Status
        End Get
        Set(ByVal value As String)
            _Status = value
        End Set
    End Property

    Public Property Message() As String
        Get
            Return _Message
        End Get
        Set(ByVal value As String)
            _Message = value
        End Set
    End Property

    Public Property Data() As List(Of ExpandoObject)
        Get
            Return _Data
        End Get
        Set(ByVal value As List(Of ExpandoObject))
            _Data = value
        End Set
    End Property
End Class
#End Region

#Region "CLASS: UltraGridRowComparer"
''' <summary>
''' Two rows count as equal when every listed column holds the same value text. Hash codes are built
''' from the same columns, so LINQ operations such as Distinct group rows consistently with Equals.
''' </summary>
Public Class UltraGridRowComparer
    Implements IEqualityComparer(Of UltraGridRow)

    'object that holds all the column to compare
    Private _columnNamesToCompare As List(Of String)
    Public Sub New(columnNamesToCompare As String())
        ' The names go into a new list, so later changes to the caller's array do not change what
        ' is compared.
        _columnNamesToCompare = New List(Of String)(columnNamesToCompare)
    End Sub

    ''' <summary>
    ''' Compares the ToString text of each listed cell using ordinal, case-sensitive rules and stops
    ''' at the first mismatch. For example, with columns {"Part","Rev"}, values "A","1" against
    ''' "A","2" match on Part, differ on Rev, and return False. With an empty column list, is_equal
    ''' stays False.
    ''' </summary>
    Public Overloads Function Equals(x As UltraGridRow, y As UltraGridRow) As Boolean Implements IEqualityComparer(Of Infragistics.Win.UltraWinGrid.UltraGridRow).Equals
        Dim is_equal As Boolean
        For Each colName As String In _columnNamesToCompare
            is_equal = String.Equals(x.Cells(colName).Value.ToString, y.Cells(colName).Value.ToString)
            If Not is_equal Then
                Return is_equal
            End If
        Next
        Return is_equal
    End Function
    Public Overloads Function GetHashCode(obj As Infragistics.Win.UltraWinGrid.UltraGridRow) As Integer Implements IEqualityComparer(Of Infragistics.Win.UltraWinGrid.UltraGridRow).GetHashCode
        ' Joins the same cell texts with "|", for example "A|1", so rows that Equals treats as
        ' equal always produce the same hash.
        Return String.Join("|", _columnNamesToCompare.Select(Function(colName) obj.Cells(colName).Value.ToString)).GetHashCode()
    End Function
End Class

#End Region

#Region "CLASS: UpdaterUtility"
''' <summary>
''' The patches folder is relative, so it resolves against the process's current working directory.
''' </summary>
Public Class UpdaterUtility
    Private Const localRelativePatchDirectoryPath As String = ".\patches"
    Public Const miMfgVersionFileName As String = "MIMfgVersion.xml"

    Private zipURI As Uri
    Private localZipfilePath As String
    Private unzipDirectoryFullPath As String

    Private ReadOnly _serverUrl As String

    Public ReadOnly Property ZipFilePath As String
        Get
            Return localZipfilePath
        End Get
    End Property

    Public ReadOnly Property RemoteZipURI As String
        Get
            Return zipURI.ToString()
        End Get
    End Property

    ''' <summary>
    ''' Specify a remote webserver path (root) and a version of
    ''' the patch to be automatically parsed
    ''' </summary>
    ''' <param name="patchZipBaseURL"></param>
    ''' <param name="patchVersion"></param>
    ''' <remarks></remarks>
    Public Sub New(patchZipBaseURL As String, patchVersion As String, serverUrl As String)

        ' For patchVersion "1.2.3" the zip name is "patch1.2.3.zip". It is appended straight onto
        ' patchZipBaseURL, so the base must end in "/", as GetWebservicePatchBaseURL's result
        ' does. Files are extracted to ".\patches\1.2.3\".
        Dim zipFilename As String = MakePatchFilename(patchVersion)
        zipURI = New Uri(patchZipBaseURL & zipFilename)
        localZipfilePath = localRelativePatchDirectoryPath & "/" & zipFilename
        unzipDirectoryFullPath = localRelativePatchDirectoryPath & "\" & patchVersion & "\"

        _serverUrl = serverUrl
    End Sub

    Public Sub StartDownload(wc As WebClient)
        EnsureDirectory(localRelativePatchDirectoryPath)
        ' The download is asynchronous and this returns at once, so UnZip must wait for the
        ' WebClient's completion event.
        wc.DownloadFileAsync(zipURI, localZipfilePath)
    End Sub

    Public Sub UnZip()
        ' Does nothing if the downloaded zip fails MIUtils.IsValidFile.
        If Not MIUtils.IsValidFile(localZipfilePath, Nothing, True) Then
            Exit Sub
        End If

        EnsureDirectory(unzipDirectoryFullPath)

        Dim baseFullPath As String = IO.Path.GetFullPath(unzipDirectoryFullPath)
        ' The trailing separator makes the prefix check below reject sibling folders, such as
        ' "1.2.3x" when the base is "1.2.3".
        If Not baseFullPath.EndsWith(IO.Path.DirectorySeparatorChar.ToString()) Then
            baseFullPath &= IO.Path.DirectorySeparatorChar
        End If

        Using archive As IO.Compression.ZipArchive = IO.Compression.ZipFile.OpenRead(localZipfilePath)
            For Each entry As IO.Compression.ZipArchiveEntry In archive.Entries
                Dim entryFilePath As String = IO.Path.GetFullPath(IO.Path.Combine(baseFullPath, entry.FullName))
                ' Entries whose combined path resolves outside the extraction folder, such as
                ' names containing "..", are skipped.
                If Not entryFilePath.StartsWith(baseFullPath, StringComparison.OrdinalIgnoreCase) Then
                    Continue For
                End If
                ' The folder is created before the name check so that directory-only entries,
                ' which have an empty Name, still produce their folder.
                EnsureDirectory(IO.Path.GetDirectoryName(entryFilePath))
                If String.IsNullOrEmpty(entry.Name) Then
                    Continue For
                End If
                ' Existing files with the same name are overwritten.
                entry.ExtractToFile(entryFilePath, True)
            Next
        End Using
    End Sub

    Public Sub DoUpdate(ixvilorInstallRootDirectory As String, Optional uploadWhenComplete As Boolean = False)

        Dim currentProcessId As Integer = Process.GetCurrentProcess().Id

        Dim args As String
        Dim toStart As String = unzipDirectoryFullPath & "garvirex.exe "
        ' For process 4120 and install root C:\X, this gives: 4120 "C:\X" -Integrated followed by
        ' the server URL. When uploadWhenComplete is True, the zip path is appended without
        ' quotes.
        args = currentProcessId.ToString() + " " + WrapInQuotes(ixvilorInstallRootDirectory) + " -Integrated " + _serverUrl
        If (uploadWhenComplete) Then
            args = args & String.Format(" {0}", ZipFilePath)
        End If


        MessageBox.Show("Update Download Completed. Ready to Install.", "IxviLor Manufacturing System Update")

        ' Starts garvirex.exe from this version's extraction folder, so UnZip must have run first.
        MIUtils.OpenFile(toStart, args, Nothing, True)

        ' Ends the process at once with exit code 0, so no caller code after DoUpdate ever runs.
        Environment.[Exit](0)
    End Sub

    Private Function WrapInQuotes(s As String) As String
        Return """" & s & """"
    End Function

    Public Sub CopyZipFile(destinationDirectory As String)
        EnsureDirectory(destinationDirectory)
        ' The file name is appended directly, so destinationDirectory must end with a separator,
        ' as in "D:\out\" + "patch1.2.3.zip". An existing copy is overwritten.
        Dim newDirectory As String = destinationDirectory & IO.Path.GetFileName(ZipFilePath)
        IO.File.Copy(ZipFilePath, newDirectory, True)
    End Sub

    Public Shared Function GetWebserviceRoot(fullWebserviceURL As String) As String
        ' Keeps everything up to and including the last "/", so "a/b/Service.asmx" becomes "a/b/".
        Return fullWebserviceURL.Substring(0, fullWebserviceURL.LastIndexOf("/") + 1)
    End Function

    Public Shared Function GetWebservicePatchBaseURL(ByVal webServiceRoot As String) As String
        Return webServiceRoot & "patches/"
    End Function

    Public Shared Function GetWebServiceVersion(webServiceRoot As String) As String
        Return GetVersion(webServiceRoot & miMfgVersionFileName)
    End Function

    ''' <summary>
    ''' Reads the XML with DTD processing prohibited and returns the inner XML of the root version
    ''' element. Any failure returns Nothing: an invalid URL, a network or parse error, or a missing
    ''' version node (whose null reference is caught).
    ''' </summary>
    Public Shared Function GetVersion(versionURL As String) As String
        Try
            If Not MIUtils.IsValidUrl(versionURL) Then
                Return Nothing
            End If
            Dim settings As New XmlReaderSettings()
            settings.DtdProcessing = DtdProcessing.Prohibit
            Using reader As XmlReader = XmlReader.Create(versionURL, settings)
                Dim doc As XPath.XPathDocument = New XPath.XPathDocument(reader)
                Dim versionNode As XPath.XPathNavigator = doc.CreateNavigator().SelectSingleNode("/version")
                Return versionNode.InnerXml
            End Using
        Catch
            Return Nothing
        End Try
    End Function


    Private Shared Function GetSBMHostUpdatesRootURL() As String
        ' When the setting is blank or whitespace, a built-in host root is used instead.
        Dim sbmHostRoot As String = MISettings.GetValue(MISettings.SettingName.sbmhostwsroot, Nothing)
        If String.IsNullOrWhiteSpace(sbmHostRoot) Then
            sbmHostRoot = "http://www.updates-host.example"
        End If

        Return sbmHostRoot & "/updates/"
    End Function

    Public Shared Function GetSBMHostPatchBaseURL() As String
        ' "6.4" splits into "6" and "4", giving the updates root followed by "mimfg6.4.x/".
        Dim versionParts As String() = "6.4".Split(".")
        Return GetSBMHostUpdatesRootURL() & "mimfg" & versionParts(0) & "." & versionParts(1) & ".x" & "/"
    End Function

    Public Shared Function GetSBMHostPatchVersionXMLUrl() As String
        ' The version file inside the patch series folder, as opposed to the one at the updates
        ' root returned by GetSBMHostRootVersionXMLUrl.
        Return GetSBMHostPatchBaseURL() & miMfgVersionFileName
    End Function

    Public Shared Function GetSBMHostRootVersionXMLUrl() As String
        Return GetSBMHostUpdatesRootURL() & miMfgVersionFileName
    End Function

    Public Shared Function FetchCurrentSBMHostPatchVersion() As String
        Return GetVersion(GetSBMHostPatchVersionXMLUrl())
    End Function

    Private Shared Sub EnsureDirectory(directory As String)
        If Not IO.Directory.Exists(directory) Then
            ' CreateDirectory also creates any missing parent folders, so nested entry paths work
            ' in a single call.
            IO.Directory.CreateDirectory(directory)
        End If
    End Sub

    Private Shared Function MakePatchFilename(patchVersion As String) As String
        Return "patch" & patchVersion & ".zip"
    End Function
End Class
#End Region
