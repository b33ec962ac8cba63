' Routes table requests to per-table classes created by reflection and merges their results into a
' returned DataSet. The mComposeInfo array lists the request's header tables with FK list, key
' index, permission overrides and explicit details, and most methods look a table up there to
' choose the FK list passed to FetchClass. Reads run through ReadListed or SearchSummary, which
' call the header class and then join explicit details to the header select. SrcUpdate writes
' deletes, updates and inserts in a fixed order inside transactions on two connections; most calls
' clear the shared MIError table first.
Imports System.Reflection
Imports IxviLor.Globals.gTableProtocol
Imports System.Text
Imports IxviLor.Globals
Imports System.ServiceProcess
Imports System.Threading
Imports System.Data.SqlClient
Imports IxviLor.DB
Imports System.Security.Principal
Imports IxviLor.DB.IxviLorDBConfig
Imports System.Web

Imports System.Data
Imports System.Runtime.CompilerServices

Namespace IxviLor.Server

    ''' <summary>
    ''' Holds one request's table list and error object. The reflection-created table classes do the
    ''' database work and receive mComposeInfo before processing, so they see the same header and
    ''' detail layout.
    ''' </summary>
    Public Class Source


        ''' <summary>
        ''' One entry per header table: upper-cased name, read-only flag, page size, key index and
        ''' order, FK list, filter, permission overrides and the parallel explicit-detail arrays. It
        ''' is public so callers and table classes can read or replace it. Methods that search it by
        ''' TableName match nothing while the only entry is the nameless placeholder.
        ''' </summary>
        Public mComposeInfo() As IxviLor.Globals.gInfoTable

        ''' <summary>
        ''' Returned unchanged by SrcGetVersion.
        ''' </summary>
        Private mVersion As String = "1.21"
        ''' <summary>
        ''' FetchClass joins this prefix to the upper-cased table name to form the type name, so
        ''' table "MILICENSE" loads type IxviLor.Server.MILICENSE from the table-specific assembly.
        ''' </summary>
        Private mNamespace As String = "IxviLor.Server."
        ''' <summary>
        ''' Maps an upper-cased explicit-detail table name to filter text that the explicit-list
        ''' builders append as a WHERE clause. SetDetailFilters rebuilds it only in the search
        ''' methods, so reads such as SrcRead on the same instance reuse whatever filters the last
        ''' search left.
        ''' </summary>
        Private DetailFiltersHash As New Hashtable
        ''' <summary>
        ''' Captured once when the instance is created. Later methods read language, org and user
        ''' values from this object rather than fetching the current session again.
        ''' </summary>
        Private mSession As IxviLor.Globals.MISession = IxviLor.Globals.MISession.getCurrentSession
        ''' <summary>
        ''' The error object whose errTable most public methods clear and merge into their result;
        ''' FetchClass and the table classes add rows to it.
        ''' </summary>
        Private mErr As MIError
        ''' <summary>
        ''' Assembly name used by SrcGetTableDesc both to load the resource assembly and as the
        ''' resource base-name prefix.
        ''' </summary>
        Private mLangDll As String
        ''' <summary>
        ''' Cache of DB access objects keyed by connection id followed by a sequence number, filled
        ''' by GetDBBaseClass.
        ''' </summary>
        Private _dBBaseClasses As New Dictionary(Of String, DBBaseClass)






        'This parameterless constructor only gets called when invoked by a
        'service and the real work initiated by the webservice.
        Public Sub New()
            ' Registering the new MIError through setmError makes code elsewhere that reports
            ' through MIError write into this instance's table. That table is what the methods
            ' below later merge into their results.
            mLangDll = mSession.sLangDll
            Me.mErr = New MIError
            MIError.setmError(Me.mErr) ' *** Set error object

            'Ensure that everything is OK, an use local utility, no calls expected
            IxviLor.Security.PostClass.SetPost(False) ' Don't start RTA Updates

            '---------------------------------------------------
            'MIWS Method, i.e. keep all processing decisions on the server
            'create a one element table with table name set to null. Then we
            'fill in the actual table name once we know what is being called.
            '---------------------------------------------------
            ReDim mComposeInfo(0)
            ' The lone entry starts with no table name. Since mComposeInfo is public, a caller
            ' sets TableName and the other fields before calling methods that look the table up.
            mComposeInfo(0).TableName = Nothing
            mComposeInfo(0).IsReadOnly = False
            mComposeInfo(0).PageSize = 0
            mComposeInfo(0).KeyIndex = 0
            mComposeInfo(0).KeyOrder = False
            mComposeInfo(0).FKList = Nothing
            mComposeInfo(0).TableFilter = Nothing
            mComposeInfo(0).ExplicitList = Nothing
            mComposeInfo(0).ExplicitIsReadOnly = Nothing
            mComposeInfo(0).ExplicitFKList = Nothing
        End Sub

        'This function gets called by all of the call back routines.
        'It just finds the correct class to do the requested processing.
        Public Sub New(ByVal ComposeInfo() As Object)
            ' Same setup as the parameterless constructor. ComposeInfo is an Object array, and
            ' each element is read late-bound by member name. Any object exposing TableName,
            ' IsReadOnly, PageSize, KeyIndex, KeyOrder, FKList, TableFilter, PermissionOverrides
            ' and the explicit arrays can therefore be passed.
            mLangDll = mSession.sLangDll
            Me.mErr = New MIError
            MIError.setmError(Me.mErr) ' *** Set error object

            'Ensure that everything is OK, an use local utility, no calls expected
            IxviLor.Security.PostClass.SetPost(False) ' Don't start RTA Updates

            ' A Nothing argument yields the same one-entry placeholder as the parameterless
            ' constructor and skips the copy loop.
            If ComposeInfo Is Nothing Then
                '---------------------------------------------------
                'MIWS Method, i.e. keep all processing decisions on the server
                'create a one element table with table name set to null. Then we
                'fill in the actual table name once we know what is being called.
                '---------------------------------------------------
                ReDim mComposeInfo(0)
                mComposeInfo(0).TableName = Nothing
                mComposeInfo(0).IsReadOnly = False
                mComposeInfo(0).PageSize = 0
                mComposeInfo(0).KeyIndex = 0
                mComposeInfo(0).KeyOrder = False
                mComposeInfo(0).FKList = Nothing
                mComposeInfo(0).TableFilter = Nothing
                mComposeInfo(0).ExplicitList = Nothing
                mComposeInfo(0).ExplicitIsReadOnly = Nothing
                mComposeInfo(0).ExplicitFKList = Nothing
                Exit Sub
            End If

            ' Sized to the input, so an empty array gives an empty mComposeInfo and the lookup
            ' loops elsewhere run zero times.
            ReDim mComposeInfo(ComposeInfo.Length - 1)

            Dim ii As Integer
            Dim tName As String
            Dim eName As String

            'Load the mComposeInfo array
            For ii = 0 To ComposeInfo.Length - 1
                ' Names are stored upper-cased because the lookups in this class compare against
                ' an upper-cased table name. A Nothing TableName fails on ToUpper.
                tName = ComposeInfo(ii).TableName
                mComposeInfo(ii).TableName = tName.ToUpper
                mComposeInfo(ii).IsReadOnly = ComposeInfo(ii).IsReadOnly
                mComposeInfo(ii).PageSize = ComposeInfo(ii).PageSize
                mComposeInfo(ii).KeyIndex = ComposeInfo(ii).KeyIndex
                mComposeInfo(ii).KeyOrder = ComposeInfo(ii).KeyOrder
                mComposeInfo(ii).FKList = ComposeInfo(ii).FKList
                mComposeInfo(ii).TableFilter = ComposeInfo(ii).TableFilter
                ' Only this constructor copies permission overrides; placeholder entries keep the
                ' default value.
                mComposeInfo(ii).PermissionOverrides = ComposeInfo(ii).PermissionOverrides
                ' ExplicitIsReadOnly and ExplicitFKList are read at the same index as
                ' ExplicitList, so each must be at least as long. For a header with two explicit
                ' details, all three arrays get indexes 0 and 1.
                If ComposeInfo(ii).ExplicitList Is Nothing Then
                    mComposeInfo(ii).ExplicitList = Nothing
                    mComposeInfo(ii).ExplicitIsReadOnly = Nothing
                    mComposeInfo(ii).ExplicitFKList = Nothing
                Else
                    Dim iMax As Integer = ComposeInfo(ii).ExplicitList.Length - 1
                    ReDim mComposeInfo(ii).ExplicitList(iMax)
                    ReDim mComposeInfo(ii).ExplicitIsReadOnly(iMax)
                    ReDim mComposeInfo(ii).ExplicitFKList(iMax)
                    Dim iDetail As Integer
                    For iDetail = 0 To iMax
                        eName = ComposeInfo(ii).ExplicitList(iDetail)
                        ' Detail names are upper-cased for the same comparisons as the header
                        ' name; FK lists and read-only flags are copied as given.
                        mComposeInfo(ii).ExplicitList(iDetail) = eName.ToUpper
                        mComposeInfo(ii).ExplicitIsReadOnly(iDetail) = ComposeInfo(ii).ExplicitIsReadOnly(iDetail)
                        mComposeInfo(ii).ExplicitFKList(iDetail) = ComposeInfo(ii).ExplicitFKList(iDetail)
                    Next
                End If
            Next
        End Sub

        ''' <summary>
        ''' Returns a DB access object for dbName, which defaults to the session org id. Without a
        ''' client MAC or session id, a new uncached object is made on every call. Otherwise the
        ''' cache is probed with the connection id plus 1, 2, and so on.
        ''' </summary>
        Protected ReadOnly Property GetDBBaseClass(Optional dbName As String = Nothing, Optional processName As String = "") As DBBaseClass
            Get
                Dim connid As String, seq As String
                If dbName Is Nothing Then
                    dbName = mSession?.sOrgId
                End If
                If mSession?.ClientMAC Is Nothing OrElse mSession?.ID Is Nothing Then
                    Return New DBBaseClass(dbName, True, , processName)
                End If
                ' The connection id combines database, user, client MAC, session id without
                ' hyphens and processName. Different processes of the same session therefore get
                ' separate cache keys.
                connid = IxviLor.DB.IxviLorDBConfig.GetConnectionID(dbName, mSession.sUserId, mSession.ClientMAC,
                                                     mSession.IDWithoutHyphens, processName)
                ' Example: with connid "C", key "C1" is tried first; a missing key gets a new
                ' object before the readiness test.
                Dim i As Integer = 1
                Do
                    seq = String.Format("{0}{1}", connid, i)
                    If Not _dBBaseClasses.ContainsKey(seq) Then
                        _dBBaseClasses(seq) = New DBBaseClass(dbName, True, , processName)
                    End If
                    i += 1
                Loop While (mSession?.UseWS AndAlso Not _dBBaseClasses(seq).ConnectionIsReady)
                Return _dBBaseClasses(seq)
            End Get
        End Property

        ''' <summary>
        ''' Flushes one table of dsFlush through its table class and returns the DataSet's pending
        ''' changes plus errors. The table must be listed in mComposeInfo as a header or explicit
        ''' detail; otherwise only the error table comes back.
        ''' </summary>
        Public Function SrcFlush(ByVal dsFlush As DataSet, ByVal tblName As String,
                                        Optional ByVal fldName As String = Nothing,
                                        Optional ByVal rowKeys() As Object = Nothing) As DataSet

            Dim retDs As New DataSet, flushDs As DataSet
            Dim bDoIt As Boolean
            Dim FKList As String

            ' A missing DataSet, or one without tblName, returns a DataSet holding just the error
            ' table without calling any table class.
            If dsFlush Is Nothing Then
                retDs.Tables.Clear()
                retDs.Merge(Me.mErr.errTable)
                Return retDs
            End If

            ' An error table sent back by the caller is dropped, so it is neither date-converted
            ' nor copied into the result by GetChanges below.
            If (dsFlush.Tables.Contains("Errors")) Then
                dsFlush.Tables.Remove("Errors")
            End If

            If dsFlush.Tables.Contains(tblName) = False Then
                retDs.Tables.Clear()
                retDs.Merge(Me.mErr.errTable)
                Return retDs
            End If

            ' DateTime columns are refreshed from their ISO string companion columns before the
            ' table class sees the rows.
            Call UpdateFromISODateFields(dsFlush)

            'Must create a class to do the processing. There are a couple
            'places to look for the file name. Start with just one.
            Me.mErr.ClearErrTable()

            '---------------------------------------------------------------------
            'Don't know what to expect as the return type from the create call
            '---------------------------------------------------------------------
            Dim dt As DataTable = dsFlush.Tables(tblName)
            If dt Is Nothing Then
                retDs.Tables.Clear()
                retDs.Merge(Me.mErr.errTable)
                Return retDs
            End If

            Dim iLoop As Integer, tableToFlush As Object
            ' Upper-cased only after the DataSet lookup, so it can be compared with the
            ' upper-cased names stored in mComposeInfo.
            tblName = tblName.ToUpper

            ' A table listed in several entries is flushed once per matching entry, each time with
            ' that entry's FK list. For explicit details, the last matching position in an entry
            ' supplies the FK list.
            For iLoop = 0 To mComposeInfo.Length - 1
                bDoIt = False
                If mComposeInfo(iLoop).TableName = tblName Then
                    bDoIt = True
                    FKList = mComposeInfo(iLoop).FKList
                ElseIf mComposeInfo(iLoop).ExplicitList IsNot Nothing Then
                    For ii = 0 To mComposeInfo(iLoop).ExplicitList.Length - 1
                        If mComposeInfo(iLoop).ExplicitList(ii) = tblName Then
                            bDoIt = True
                            FKList = mComposeInfo(iLoop).ExplicitFKList(ii)
                        End If
                    Next
                End If

                If bDoIt Then
                    tableToFlush = FetchClass(tblName, FKList)

                    ' A class that cannot be created stops the whole flush. Only the errors are
                    ' returned, including the err.tblCreate message built with the table name.
                    If tableToFlush Is Nothing Then
                        retDs.Tables.Clear()
                        Dim aMsg2(0) As String
                        aMsg2(0) = tblName
                        Me.mErr.BuildErrMsg("err.tblCreate", aMsg2)
                        retDs.Merge(Me.mErr.errTable)
                        Return retDs
                    End If
                    ' Late-bound call on the table-specific class, given the table, the optional
                    ' field name and the row keys.
                    tableToFlush.xxxFlush(dt, fldName, True, rowKeys)
                    ' GetChanges covers every table of dsFlush, not only tblName. It returns
                    ' Nothing when nothing is pending, and then nothing is merged.
                    flushDs = dsFlush.GetChanges
                    If flushDs IsNot Nothing Then
                        retDs.Merge(flushDs)
                    End If
                End If
            Next

            retDs.Merge(Me.mErr.errTable)

            Return retDs


        End Function

        ''' <summary>
        ''' Runs caller-supplied SQL against the session's default database through GetDBBaseClass
        ''' and returns a DataSet. The ArrayList of parameters is converted with
        ''' ToSqlParameterArray, and cached results expire after the sliding number of seconds, five
        ''' by default. No error table is merged here.
        ''' </summary>
        Public Function SrcGetCustomRecordSet(fullSQLQuery As String, mainTableName As String,
                                        Optional commandType As CommandType = CommandType.Text,
                                        Optional commandParams As System.Collections.ArrayList = Nothing,
                                        Optional useCache As Boolean = False, Optional cacheSlidingExpirationSeconds As Double = 5) _
                                        As DataSet
            Return Me.GetDBBaseClass().ExecuteQuery(IxviLor.Globals.gReturnType.ds,
                                                    fullSQLQuery, commandType, mainTableName,
                                                    IxviLor.SharedGlobals.Extensions.ToSqlParameterArray(commandParams), useCache,
                                                    cacheSlidingExpirationSeconds)
        End Function

        ''' <summary>
        ''' Returns the merged definition tables for each named table, each created without an FK
        ''' list. A Nothing array returns just the cleared error table. The first name with no class
        ''' clears what was gathered and returns only the errors.
        ''' </summary>
        Public Function SrcGetTableDef(ByVal tblArr As String()) As DataSet
            Dim retDs As New DataSet
            Dim tableToGet As Object
            Dim dt As DataTable

            Me.mErr.ClearErrTable()

            If tblArr Is Nothing Then
                retDs.Merge(Me.mErr.errTable)
                Return retDs
            End If

            For Each tbl As String In tblArr
                tableToGet = FetchClass(tbl)
                If tableToGet Is Nothing Then
                    retDs.Tables.Clear()
                    Dim aMsg(0) As String
                    aMsg(0) = tbl
                    Me.mErr.BuildErrMsg("err.tblCreate", aMsg)
                    retDs.Merge(Me.mErr.errTable)
                    Return retDs
                Else
                    dt = tableToGet.xxxGetTableDef
                    If dt IsNot Nothing Then
                        retDs.Merge(dt)
                    End If
                End If
            Next

            retDs.Merge(Me.mErr.errTable)

            Return retDs

        End Function

        ''' <summary>
        ''' With a name, returns that table's definition. Without one, walks every mComposeInfo
        ''' entry and its explicit details, creating each class with the FK list stored for it.
        ''' </summary>
        Public Function SrcGetTableDef(Optional ByVal tblName As String = Nothing) As DataSet
            Dim retDs As New DataSet
            Dim tableToGet As Object
            Dim dt As DataTable

            Me.mErr.ClearErrTable()

            If tblName Is Nothing Then
                ' With neither a name nor a compose list, the function exits without building a
                ' DataSet, so callers receive Nothing.
                If mComposeInfo Is Nothing Then
                    Exit Function
                Else
                    '------------------------------------------------------
                    'if no tblName specified, return the TableDef(s) for
                    'each header and its explicit details
                    '------------------------------------------------------
                    retDs.EnforceConstraints = False
                    ' Constraints stay off while several definition tables are merged. Switching
                    ' them back on at the end throws a ConstraintException if the merged data
                    ' breaks a constraint.
                    Dim ii As Integer, jj As Integer
                    For ii = 0 To mComposeInfo.Length - 1
                        tblName = mComposeInfo(ii).TableName

                        ' Each header name is upper-cased again before its class is created; the
                        ' detail names below are already upper-case from the constructor.
                        tblName = tblName.ToUpper
                        tableToGet = FetchClass(tblName, mComposeInfo(ii).FKList)
                        If tableToGet Is Nothing Then
                            retDs.Tables.Clear()
                            Dim aMsg(0) As String
                            aMsg(0) = tblName
                            Me.mErr.BuildErrMsg("err.tblCreate", aMsg)
                            retDs.Merge(Me.mErr.errTable)
                            Return retDs
                        Else
                            dt = tableToGet.xxxGetTableDef
                            If dt IsNot Nothing Then
                                retDs.Merge(dt)
                            End If
                            If Not (mComposeInfo(ii).ExplicitList Is Nothing) Then
                                For jj = 0 To mComposeInfo(ii).ExplicitList.Length - 1
                                    tblName = mComposeInfo(ii).ExplicitList(jj)
                                    ' Explicit details use their own FK list from the parallel
                                    ' ExplicitFKList array.
                                    tableToGet = FetchClass(tblName, mComposeInfo(ii).ExplicitFKList(jj))
                                    If tableToGet Is Nothing Then
                                        retDs.Tables.Clear()
                                        Dim aMsg(0) As String
                                        aMsg(0) = tblName
                                        Me.mErr.BuildErrMsg("err.tblCreate", aMsg)
                                        retDs.Merge(Me.mErr.errTable)
                                        Return retDs
                                    Else
                                        dt = tableToGet.xxxGetTableDef
                                        If dt IsNot Nothing Then
                                            retDs.Merge(dt)
                                        End If
                                    End If
                                Next
                            End If
                        End If
                    Next
                    retDs.EnforceConstraints = True
                End If
            Else
                ' A single named table is created without an FK list, even when it appears in
                ' mComposeInfo.
                tblName = tblName.ToUpper
                tableToGet = FetchClass(tblName)
                If tableToGet Is Nothing Then
                    retDs.Tables.Clear()
                    Dim aMsg(0) As String
                    aMsg(0) = tblName
                    Me.mErr.BuildErrMsg("err.tblCreate", aMsg)
                    retDs.Merge(Me.mErr.errTable)
                    Return retDs
                End If
                dt = tableToGet.xxxGetTableDef
                retDs.Merge(dt)
            End If

            retDs.Merge(Me.mErr.errTable)

            Return retDs
        End Function

        ''' <summary>
        ''' Checks key values against each compose entry named tblName, using that entry's KeyIndex
        ''' to pick the key. Results merge with preserveChanges False, so incoming values replace
        ''' matching rows already in retDs.
        ''' </summary>
        Public Function SrcCheckRecordExists(ByVal tblName As String, _
                            ByVal fldValues As Object()) As DataSet
            Dim rs As DataSet
            Dim strings() As String
            Dim iLoop As Integer
            Dim retDs As New DataSet
            Dim tbl As Object

            Me.mErr.ClearErrTable()

            ' tblName must not be Nothing, since ToUpper is called on it before any check.
            tblName = tblName.ToUpper

            retDs.EnforceConstraints = False
            For iLoop = 0 To mComposeInfo.Length - 1
                If mComposeInfo(iLoop).TableName = tblName Then
                    tbl = FetchClass(tblName, mComposeInfo(iLoop).FKList)

                    If tbl Is Nothing Then
                        retDs.Tables.Clear()
                        ReDim strings(0)
                        strings(0) = tblName
                        Me.mErr.BuildErrMsg("err.tblCreate", strings)
                        retDs.Merge(Me.mErr.errTable)
                        Return retDs
                    End If

                    rs = tbl.xxxCheckRecordExists(mComposeInfo(iLoop).KeyIndex,
                                                fldValues)
                    If (Not rs Is Nothing) Then
                        retDs.Merge(rs, False)
                        ' When the merged result holds only the error table, the check stops and
                        ' returns at once instead of trying later entries.
                        If retDs.Tables.Contains("Errors") AndAlso retDs.Tables.Count = 1 Then
                            Return retDs
                        End If
                    End If

                End If
            Next

            retDs.Merge(Me.mErr.errTable)

            Return retDs
        End Function

        'This function is called when the db calls are local
        Public Function SrcLocalProcess(ByVal ds As DataSet, Optional ByVal tblname As String = Nothing,
                            Optional ByVal op As Integer = Nothing,
                            Optional ByVal rowKey() As Object = Nothing,
                            Optional ByVal strInfo As String = Nothing) As DataSet
            ' When given, strInfo carries pipe-separated identity fields. Indexes 0 to 6 and 8 are
            ' read and index 7 is skipped, so fewer than nine fields raise an
            ' IndexOutOfRangeException.
            If Not (strInfo Is Nothing) Then

                Dim strUserNames As String() = strInfo.Split("|"c)

                Dim userName As String = strUserNames(0)
                Dim useID As String = strUserNames(1)
                Dim orgId As String = strUserNames(2)
                Dim joID As String = strUserNames(3)
                Dim webUserPass As String = strUserNames(4)
                Dim nicID As String = strUserNames(5)
                Dim nickName As String = strUserNames(6)
                Dim mobileID As String = strUserNames(8)

                ' The principal string repeats the fields without the password at index 4, which
                ' is passed to MIPrincipal separately.
                Dim sPrin As String = String.Format("{0}|{1}|{2}|{3}|{4}|{5}|{6}", userName, useID, orgId, joID, nicID, nickName, mobileID)

                ' The thread principal is replaced before a new error object is registered. The
                ' work below therefore runs under the supplied identity with a fresh error table.
                Thread.CurrentPrincipal = New IxviLor.Security.MIPrincipal(New IxviLor.Security.MIIdentity(userName), webUserPass, sPrin, "[LOCAL]")
                ' The language assembly name is read again from the session captured at
                ' construction.
                Me.mLangDll = mSession.sLangDll
                Me.mErr = New MIError
                MIError.setmError(Me.mErr) ' *** Set error object

                IxviLor.Security.PostClass.SetPost(False)
            End If

            Dim retDs As DataSet
            ' The stored result's key is the trimmed org id, "|", the trimmed user id, "|", then
            ' the table name joined to op. For example, org "A", user "U", table "T" and op 2 give
            ' "A|U|T2".
            retDs = SrcProcess(ds, tblname, op, rowKey)
            'a background job (strInfo given) leaves its result for the client's GetProcessResults
            If Not (strInfo Is Nothing) Then MIProcessManager.SetProcessResult(mSession.sOrgId.Trim & "|" & mSession.sUserId.Trim & "|" & tblname & op, retDs)
            Return retDs

        End Function

        ''' <summary>
        ''' Processes either one named table or every table in ds through their table classes, and
        ''' returns the merged results plus errors. A passed-in preloadedTableClass replaces the
        ''' lookup and stays owned by the caller.
        ''' </summary>
        Public Function SrcProcess(ByVal ds As DataSet, _
                                    Optional ByVal tblname As String = Nothing, _
                                    Optional ByVal op As Integer = Nothing, _
                                    Optional ByVal rowKey() As Object = Nothing, _
                                    Optional ByVal preloadedTableClass As Object = Nothing) As DataSet
            Dim retDs As New DataSet, rs As DataSet, dt As DataTable, dr As DataRow
            Dim defDt As DataTable, calcExpr As String, colName As String
            Dim tblClass As Object
            '-----------------------------------------------------------
            'ds is the data set to process, tblname is the name of
            'the table to process.
            'op is an integer whose values signify the processing to do.
            '   0001  ->   context (virtual) only (if this bit on, ignore other bits)
            '   0010  ->   implicit detail
            '   0100  ->   explicit detail(s)
            '-----------------------------------------------------------
            If ds Is Nothing Then
                ' A Nothing DataSet is returned as is, without touching the error table.
                Return ds
            End If
            If (ds.Tables.Contains("Errors")) Then
                ds.Tables.Remove("Errors")
            End If
            Me.mErr.ClearErrTable()


            '-----------------------------------------------------------
            'prep to possibly handle multiple tables in a single ds
            '-----------------------------------------------------------
            Try

                ' Without a name, each table in ds is handled in turn, created without an FK list.
                ' The first table with no class ends the call with only the errors.
                If tblname Is Nothing Then
                    '----------------------------------------------------
                    'handle all tables in ds
                    '----------------------------------------------------
                    For Each dt In ds.Tables
                        tblname = dt.TableName
                        tblClass = FetchClass(tblname)
                        If tblClass Is Nothing Then
                            retDs.Tables.Clear()
                            Dim aMsg(0) As String
                            aMsg(0) = tblname
                            Me.mErr.BuildErrMsg("err.tblCreate", aMsg)
                            retDs.Merge(Me.mErr.errTable)
                            Return retDs
                        End If

                        ' Each class gets the compose list, so its own processing sees the same
                        ' headers and details.
                        tblClass.mComposeInfo = mComposeInfo

                        ' This runs only for detail-protocol tables with rows. Each definition row
                        ' whose CALCEXPR begins with "convert(datetime," names a source column
                        ' after those 17 characters; for example, "convert(datetime,SRCCOL)" gives
                        ' "SRCCOL". Only row 0 gets COLUMN_NAME set, from that column's ISO
                        ' string, or DBNull when it is null.
                        If (tblClass.GetProtocol = gTableProtocol.ts_Detail) AndAlso dt.Rows.Count > 0 Then
                            '------------------------------------------
                            'This is a detail table, if it has a datetime
                            'field, update with post time
                            '------------------------------------------
                            defDt = tblClass.xxxGetTableDef
                            For Each dr In defDt.Rows
                                calcExpr = CType(dr("CALCEXPR"), String).Trim.ToLower
                                If calcExpr.StartsWith("convert(datetime,") Then
                                    ' The prefix test uses the lower-cased text, but the column
                                    ' name is cut from the original text, so its case is kept.
                                    ' TrimEnd removes every trailing ")".
                                    colName = CType(dr("CALCEXPR"), String).Trim.Substring(17).TrimEnd(")"c).Trim
                                    If Not IsDBNull(dt.Rows(0)(colName)) Then
                                        dt.Rows(0).Item(dr("COLUMN_NAME")) = IxviLor.Globals.MIGlobalUtils.ConvertFromISODateString(CType(dt.Rows(0)(colName), String))
                                    Else
                                        dt.Rows(0).Item(dr("COLUMN_NAME")) = DBNull.Value
                                    End If
                                End If
                            Next
                        End If

                        rs = tblClass.xxxProcess(dt, op, rowKey)

                        If Not (rs Is Nothing) Then
                            retDs.Merge(rs)
                        End If
                        ' Set to Nothing after disposal so the Finally block does not dispose the
                        ' same object again.
                        tblClass.Dispose()
                        tblClass = Nothing
                    Next
                Else
                    '---------------------------------------------------
                    'original code, must be single table ds
                    '---------------------------------------------------
                    tblClass = If(preloadedTableClass, GetTableClass(tblname))

                    ' GetTableClass supplies the FK list stored in mComposeInfo. Unlike the
                    ' all-tables branch, no datetime columns are filled here.
                    If tblClass Is Nothing Then
                        retDs.Tables.Clear()
                        Dim aMsg(0) As String
                        aMsg(0) = tblname
                        Me.mErr.BuildErrMsg("err.tblCreate", aMsg)
                        retDs.Merge(Me.mErr.errTable)
                        Return retDs
                    End If

                    tblClass.mComposeInfo = mComposeInfo

                    ' If ds has no table by that name, the collection lookup yields Nothing and
                    ' that is what xxxProcess receives.
                    rs = tblClass.xxxProcess(ds.Tables(tblname), op, rowKey)
                    If rs IsNot Nothing Then
                        retDs.Merge(rs)
                    End If
                End If

                retDs.Merge(Me.mErr.errTable)

                Return retDs
            Finally
                ' A preloaded class belongs to the caller and is never disposed here. One created
                ' here is disposed even when processing throws.
                If preloadedTableClass Is Nothing AndAlso tblClass IsNot Nothing Then
                    tblClass.Dispose()
                End If
            End Try
        End Function

        ''' <summary>
        ''' Single-table variant: the table name comes from dt itself, upper-cased, and the class is
        ''' resolved through GetTableClass so the stored FK list applies.
        ''' </summary>
        Public Function SrcProcess(ByVal dt As DataTable, Optional ByVal op As Integer = Nothing, Optional ByVal rowKey() As Object = Nothing) As DataSet
            Dim retDs As New DataSet, tblClass As Object, rs As DataSet, tblName As String

            '-----------------------------------------------------------
            'dt is the DataTable to process, tblname is the name of
            'the table that dt holds.
            'op is an integer whose values signify the processing to do.
            '   0001  ->   context (virtual) only (if this bit on, ignore other bits)
            '   0010  ->   implicit detail
            '   0100  ->   explicit detail(s)
            '-----------------------------------------------------------
            Me.mErr.ClearErrTable()

            tblName = dt.TableName.ToUpper

            ' Constraints stay off on the result, which is returned that way.
            retDs.EnforceConstraints = False
            tblClass = GetTableClass(tblName)
            If tblClass Is Nothing Then
                retDs.Tables.Clear()
                Dim aMsg(0) As String
                aMsg(0) = tblName
                Me.mErr.BuildErrMsg("err.tblCreate", aMsg)
                retDs.Merge(Me.mErr.errTable)
            Else
                tblClass.mComposeInfo = mComposeInfo
                ' Same row-0 datetime fill as the all-tables branch of the DataSet overload,
                ' applied before xxxProcess.
                If (tblClass.GetProtocol = gTableProtocol.ts_Detail) AndAlso dt.Rows.Count > 0 Then
                    '------------------------------------------
                    'This is a detail table, if it has a datetime
                    'field, update with post time
                    '------------------------------------------
                    Dim defDt As DataTable = tblClass.xxxGetTableDef
                    For Each dr As DataRow In defDt.Rows
                        Dim calcExpr As String = CType(dr("CALCEXPR"), String).Trim.ToLower
                        If calcExpr.StartsWith("convert(datetime,") Then
                            Dim colName As String = CType(dr("CALCEXPR"), String).Trim.Substring(17).TrimEnd(")"c).Trim
                            If Not IsDBNull(dt.Rows(0)(colName)) Then
                                dt.Rows(0).Item(dr("COLUMN_NAME")) = IxviLor.Globals.MIGlobalUtils.ConvertFromISODateString(CType(dt.Rows(0)(colName), String))
                            Else
                                dt.Rows(0).Item(dr("COLUMN_NAME")) = DBNull.Value
                            End If
                        End If
                    Next
                End If

                Try
                    rs = tblClass.xxxProcess(dt, op, rowKey)
                    If rs IsNot Nothing Then
                        retDs.Merge(rs)
                    End If

                    retDs.Merge(Me.mErr.errTable)
                Finally
                    ' The class is disposed whether xxxProcess succeeds or throws. When it throws,
                    ' the exception reaches the caller and no error table is returned.
                    tblClass.Dispose()
                End Try
            End If

            Return retDs
        End Function

        ''' <summary>
        ''' Picks the FK list for tblName from mComposeInfo and then creates the class. Every entry
        ''' is scanned, so when a name appears more than once the last match wins, and a name not
        ''' listed gets no FK list. Example: a table that is the header of the first entry with FK
        ''' list "A" and an explicit detail of the second with "B" gets "B".
        ''' </summary>
        Public Function GetTableClass(tblName As String, Optional permissionOverrides As IxviLor.Globals.gPermissions() = Nothing, Optional op As Integer = Nothing, Optional createProcessOnInit As Boolean = False) As Object
            'loop thru the table defs to find the Fklist (if any)
            Dim fkList As String = Nothing
            tblName = tblName.ToUpper
            Dim iLoop As Integer
            For iLoop = 0 To mComposeInfo.Length - 1
                If mComposeInfo(iLoop).TableName = tblName Then
                    fkList = mComposeInfo(iLoop).FKList
                ElseIf mComposeInfo(iLoop).ExplicitList IsNot Nothing Then
                    For ii = 0 To mComposeInfo(iLoop).ExplicitList.Length - 1
                        If mComposeInfo(iLoop).ExplicitList(ii) = tblName Then
                            fkList = mComposeInfo(iLoop).ExplicitFKList(ii)
                        End If
                    Next
                End If
            Next
            Return FetchClass(tblName, fkList, permissionOverrides, op, createProcessOnInit)
        End Function

        ''' <summary>
        ''' Creates the class for tblName without an FK list and passes op and Param to its
        ''' ProcessManager. When the class cannot be created it returns Nothing. The reason stays
        ''' only in the error table, which this method does not return.
        ''' </summary>
        Public Function SrcProcessUserResource(ByVal tblName As String, ByVal op As Integer, _
                                    Optional ByVal Param() As Object = Nothing) As Object
            Dim iObj As Object

            Me.mErr.ClearErrTable()

            iObj = FetchClass(tblName)

            If iObj Is Nothing Then
                Return Nothing
            End If

            Return iObj.ProcessManager(op, Param)
        End Function

        ''' <summary>
        ''' Writes every changed table of ds in one transaction per connection and returns the
        ''' results, or only the errors when onlyErrorsTbl is set. Headers and explicit details come
        ''' from mComposeInfo and other tables from ds itself, so ds must contain a table for every
        ''' header and detail collected.
        ''' </summary>
        Public Function SrcUpdate(ByVal ds As DataSet, Optional ByVal onlyErrorsTbl As Boolean = False) As DataSet
            If ds Is Nothing Then
                Return ds
            End If

            ' A returned error table is dropped before it could be treated as a data table below.
            If (ds.Tables.Contains("Errors")) Then
                ds.Tables.Remove("Errors")
            End If

            Dim retDs As New DataSet, o As Object

            Me.mErr.ClearErrTable()

            Dim t As String, iLoop As Integer, iDetail As Integer
            ' hList holds header classes, dList explicit-detail classes and nList classes for any
            ' other table in ds. sList holds the names already taken by the first two.
            Dim hList As New ArrayList, dList As New ArrayList, nList As New ArrayList
            Dim sList As New ArrayList
            '-------------------------------------------------------------
            'separate the DataTables to Update into explicit/implicit
            'detail and header
            '-------------------------------------------------------------
            For Each t In System.Enum.GetNames(GetType(IxviLor.Globals.gHeaderTables))
                ' Headers are taken in the declaration order of the gHeaderTables enum, not the
                ' DataSet order. The inner Exit For ends the entry scan after the first match, so
                ' each header class is built once with that entry's FK list and permission
                ' overrides.
                For iLoop = 0 To mComposeInfo.Length - 1
                    If t = mComposeInfo(iLoop).TableName Then
                        o = FetchClass(t, mComposeInfo(iLoop).FKList, mComposeInfo(iLoop).PermissionOverrides)
                        If Not o Is Nothing Then
                            hList.Add(o)
                            sList.Add(t)
                            Exit For
                        Else
                            retDs.Tables.Clear()
                            Dim aMsg(0) As String
                            aMsg(0) = t
                            Me.mErr.BuildErrMsg("err.tblCreate", aMsg)
                            retDs.Merge(Me.mErr.errTable)
                            Return retDs
                        End If
                    End If
                Next
            Next

            For Each t In System.Enum.GetNames(GetType(IxviLor.Globals.gDetailTables))
                ' Details follow gDetailTables order. Exit For leaves only the scan of one entry's
                ' explicit list, so a detail named under two entries is collected once for each.
                ' Detail classes get no permission overrides.
                For iLoop = 0 To mComposeInfo.Length - 1
                    If Not (mComposeInfo(iLoop).ExplicitList Is Nothing) Then
                        For iDetail = 0 To mComposeInfo(iLoop).ExplicitList.Length - 1
                            If t = mComposeInfo(iLoop).ExplicitList(iDetail) Then
                                o = FetchClass(t, mComposeInfo(iLoop).ExplicitFKList(iDetail))
                                If Not o Is Nothing Then
                                    dList.Add(o)
                                    sList.Add(t)
                                    Exit For
                                Else
                                    retDs.Tables.Clear()
                                    Dim aMsg(0) As String
                                    aMsg(0) = t
                                    Me.mErr.BuildErrMsg("err.tblCreate", aMsg)
                                    retDs.Merge(Me.mErr.errTable)
                                    Return retDs
                                End If
                            End If
                        Next
                    End If
                Next
            Next

            ' Remaining tables that are not super views get a class with no FK list. Super-view
            ' tables are skipped, and their changes are not written.
            Dim superViews As String() = System.Enum.GetNames(GetType(IxviLor.Globals.gSuperViews))
            For Each dt As DataTable In ds.Tables
                Dim isSuperView As Boolean = False
                If dt.TableName <> "Errors" AndAlso Not sList.Contains(dt.TableName) Then
                    'check for superView
                    For Each t In superViews
                        If dt.TableName = t Then
                            isSuperView = True
                            Exit For
                        End If
                    Next
                    If Not isSuperView Then
                        o = FetchClass(dt.TableName)
                        If o Is Nothing Then
                            retDs.Tables.Clear()
                            Dim aMsg(0) As String
                            aMsg(0) = dt.TableName
                            Me.mErr.BuildErrMsg("err.tblCreate", aMsg)
                            retDs.Merge(Me.mErr.errTable)
                            Return retDs
                        End If
                        nList.Add(o)
                    End If
                End If
            Next

            ' DateTime columns are filled from their ISO string companions before copying, so the
            ' copy and the writes see the same values.
            Call UpdateFromISODateFields(ds)

            Dim dsCopy As New DataSet
            ' Both connections are fetched before the transaction. The second may be Nothing,
            ' which is why every call on it uses the null-conditional operator.
            Dim sLocalDM As IxviLor.DB.IxviLorDBConn = IxviLor.DB.IxviLorDBConn.getDbConn(Nothing, True)
            Dim sInfoFrame As IxviLor.DB.IxviLorDBConn = IxviLor.DB.IxviLorDBConn.getDbConn("MISBMM64", True)

            Try
                ' The copy is taken before any write, so a failed update can return the caller's
                ' rows unchanged, annotated with the row errors.
                ds.EnforceConstraints = False
                dsCopy = ds.Copy
                sLocalDM.beginTrans()
                sInfoFrame?.beginTrans()
                Dim t1 As DataTable, dt As DataTable
                ' Deletes go first, details before headers, with each list in reverse, so child
                ' rows leave before the rows they refer to.
                For iLoop = dList.Count - 1 To 0 Step -1
                    o = dList.Item(iLoop)
                    t = o.GetTablename()
                    t1 = ds.Tables(t).GetChanges(DataRowState.Deleted)
                    If Not (t1 Is Nothing) Then
                        retDs.Merge(o.xxxDelete(t1))
                    End If
                Next

                For iLoop = hList.Count - 1 To 0 Step -1
                    o = hList.Item(iLoop)
                    t = o.GetTablename()
                    t1 = ds.Tables(t).GetChanges(DataRowState.Deleted)
                    If Not (t1 Is Nothing) Then
                        retDs.Merge(o.xxxDelete(t1))
                    End If
                Next

                ' Header updates run before header inserts, and both run before any detail update
                ' or insert.
                For Each o In hList
                    t = o.GetTablename()
                    dt = ds.Tables(t).GetChanges(DataRowState.Modified)
                    If Not (dt Is Nothing) Then
                        retDs.Merge(o.xxxUpdate(dt))
                    End If
                Next

                For Each o In hList
                    t = o.GetTablename()
                    dt = ds.Tables(t).GetChanges(DataRowState.Added)
                    If Not (dt Is Nothing) Then
                        retDs.Merge(o.xxxUpdate(dt))
                    End If
                Next

                ' Added rows of the two details named here are inserted before any other detail
                ' changes. Every other detail has its updates run first and then its inserts.
                Dim cHeader() As String = {"MIBORD", "MIMORD"}
                For Each o In dList
                    t = o.GetTablename()
                    If Array.IndexOf(cHeader, t) >= 0 Then
                        dt = ds.Tables(t).GetChanges(DataRowState.Added)
                        If Not (dt Is Nothing) Then
                            retDs.Merge(o.xxxUpdate(dt))
                        End If
                    End If
                Next

                '----------------------------------------------------------
                'Do updates then inserts, allows avg to get correct values
                '----------------------------------------------------------
                For Each o In dList
                    t = o.GetTablename()
                    dt = ds.Tables(t).GetChanges(DataRowState.Modified)
                    If Not (dt Is Nothing) Then
                        retDs.Merge(o.xxxUpdate(dt))
                    End If
                Next


                For Each o In dList
                    t = o.GetTablename()
                    If Array.IndexOf(cHeader, t) < 0 Then
                        dt = ds.Tables(t).GetChanges(DataRowState.Added)
                        If Not (dt Is Nothing) Then
                            retDs.Merge(o.xxxUpdate(dt))
                        End If
                    End If
                Next

                ' Other tables run delete, update and insert one table at a time, in DataSet
                ' order.
                For Each o In nList
                    t = o.GetTablename()
                    dt = ds.Tables(t).GetChanges(DataRowState.Deleted)
                    If Not (dt Is Nothing) Then
                        retDs.Merge(o.xxxDelete(dt))
                    End If
                    dt = ds.Tables(t).GetChanges(DataRowState.Modified)
                    If Not (dt Is Nothing) Then
                        retDs.Merge(o.xxxUpdate(dt))
                    End If
                    dt = ds.Tables(t).GetChanges(DataRowState.Added)
                    If Not (dt Is Nothing) Then
                        retDs.Merge(o.xxxUpdate(dt))
                    End If
                Next
            Catch ex As Exception
                ' An exception rolls both transactions back and records its message as a priority
                ' 0 error row. Since 0 is below 3, the Finally block also takes the failure path.
                sLocalDM.rollbackTrans()
                sInfoFrame?.rollbackTrans()
                Me.mErr.InsertErrRow(0, "", "", "", ex.Message)
            Finally
                '------------------------------------------
                'Any error with PRIORITY below 3 fails the process
                '------------------------------------------
                If mErr.errTable.Select(String.Format("PRIORITY < {0}", 3)).Length > 0 Then
                    sLocalDM.rollbackTrans()
                    sInfoFrame?.rollbackTrans()
                    For Each dt As DataTable In retDs.Tables
                        dsCopy.Merge(dt.GetErrors)
                    Next
                    retDs = dsCopy.Copy

                Else
                    ' Commit happens only when no row has priority below 3, including rows that
                    ' table classes added during the writes.
                    sLocalDM.commitTrans()
                    sInfoFrame?.commitTrans()
                End If
                ' Every created class is disposed after the commit or rollback.
                For Each lst As ArrayList In {hList, dList, nList}
                    For Each o In lst
                        o.Dispose()
                    Next
                Next
            End Try

            ' With onlyErrorsTbl the caller gets just the error table, even after a successful
            ' commit.
            If onlyErrorsTbl Then
                Dim onlyErrDs As New DataSet
                onlyErrDs.Merge(Me.mErr.errTable)
                Return onlyErrDs
            Else
                retDs.Merge(Me.mErr.errTable)
                ' Re-enabling constraints throws a ConstraintException if the merged results break
                ' one.
                retDs.EnforceConstraints = True
                Return retDs
            End If
        End Function

        Public Function SrcGetVersion() As String
            Return Me.mVersion
        End Function

        ''' <summary>
        ''' Returns the key definitions of tblName's class, created without an FK list. A missing
        ''' class raises an exception here, while the creation error is also left in the error
        ''' table.
        ''' </summary>
        Public Function SrcGetIndexes(ByVal tblName As String) As String()
            'Must create a class to do the processing. There are a couple
            'places to look for the file name. Start with just one.
            Dim obj As Object

            tblName = tblName.ToUpper

            '---------------------------------------------------------------------
            'Don't know what to expect as the return type from the create call
            '---------------------------------------------------------------------
            obj = FetchClass(tblName)
            If obj Is Nothing Then
                Throw New Exception("Problem accessing " & tblName)
            End If

            Dim indexes() As String
            indexes = obj.GetKeys
            Return indexes
        End Function


        ''' <summary>
        ''' Gives a table class the calculated-field tables of its header and implicit tables. Names
        ''' from both lists are de-duplicated, each is created without an FK list, and a non-Nothing
        ''' GetCalcDt is stored under the table name. A table whose class cannot be created is
        ''' skipped here, but its error row stays in mErr and can stop later steps that check the
        ''' error count.
        ''' </summary>
        Private Sub CreateRelatedCalculatedFieldTables(tblClass As Object)
            If (tblClass IsNot Nothing AndAlso (tblClass.GetHeaderList IsNot Nothing OrElse tblClass.GetImplicitList IsNot Nothing)) Then
                Dim lCombinedTables As New List(Of String)
                If (tblClass.GetHeaderList IsNot Nothing) Then
                    lCombinedTables.AddRange(tblClass.GetHeaderList)
                End If
                If (tblClass.GetImplicitList IsNot Nothing) Then
                    lCombinedTables.AddRange(tblClass.GetImplicitList)
                End If
                For Each tbl As String In lCombinedTables.Distinct
                    Dim calcTbl = FetchClass(tbl)
                    If (calcTbl IsNot Nothing AndAlso calcTbl.GetCalcDt IsNot Nothing) Then
                        tblClass.RelatedCalculatedFieldTables(tbl) = calcTbl.GetCalcDt
                    End If
                Next
            End If
        End Sub

        ''' <summary>
        ''' Adds one (tblName, recCount) row per explicit detail of entry i to the summary table,
        ''' which is ds.Tables(0). A detail without a class merges the error table and stops.
        ''' </summary>
        Private Sub BuildCountExplicitList(ByVal i As Integer, ByVal tblClass As Object, ByRef ds As DataSet)
            Dim t As String, iObj As Object, iLoop As Integer, iCol As Integer, sql As String
            Dim rCount As Integer

            Dim dr As DataRow

            '-------------------------------------------------------------
            'load IxviLorTables
            '-------------------------------------------------------------
            If Not (mComposeInfo(i).ExplicitList Is Nothing) Then
                For iLoop = 0 To mComposeInfo(i).ExplicitList.Length - 1
                    t = mComposeInfo(i).ExplicitList(iLoop)
                    t = t.ToUpper

                    '----------------------------
                    iObj = FetchClass(t, mComposeInfo(i).ExplicitFKList(iLoop))

                    '-------------------------------------------
                    'if an error, no class was found, can't continue
                    '-------------------------------------------
                    If iObj Is Nothing Then
                        Dim aMsg(0) As String
                        aMsg(0) = t
                        Me.mErr.BuildErrMsg("err.tblCreate", aMsg)
                        ds.Merge(Me.mErr.errTable)
                        Exit Sub
                    End If

                    '------------------------------------------------
                    Dim rcl As Integer
                    ' Only mDtlList items whose refTable is this detail take part, so a detail not
                    ' described there gets no row.
                    For rcl = 0 To tblClass.mDtlList.Length - 1
                        If tblClass.mDtlList(rcl).refTable = mComposeInfo(i).ExplicitList(iLoop) Then
                            ' SearchSummary adds the header row before calling this, so the
                            ' zero-count branch only runs when the summary table is still empty.
                            If ds.Tables(0).Rows.Count > 0 Then
                                ' The count query joins the detail to the header select. For
                                ' example, refCol {K1,K2} and myCol {D1,D2} on detail T give "
                                ' JOIN (headerSelect) AS h ON h.K1=T.D1 AND h.K2=T.D2". " WHERE "
                                ' and the stored filter are appended when a filter exists.
                                sql = " JOIN (" & tblClass.strHeaderSelect & ") AS h ON "
                                For iCol = 0 To tblClass.mDtlList(rcl).refCol.length - 1
                                    If iCol > 0 Then
                                        sql += " AND "
                                    End If
                                    sql += "h." & tblClass.mDtlList(rcl).refCol(iCol) & "=" & tblClass.mDtlList(rcl).refTable & "." & tblClass.mDtlList(rcl).myCol(iCol)
                                Next
                                If DetailFiltersHash.Contains(t) Then
                                    sql += " WHERE " & DetailFiltersHash(t)
                                End If
                                rCount = iObj.TblGetCountData(0, True, sql, True)
                                ' Any error so far, including one from an earlier step, ends the
                                ' detail rows; the caller merges the error table.
                                If mErr.errTable.Rows.Count > 0 Then
                                    Return
                                End If

                                dr = ds.Tables(0).NewRow()

                                dr("tblName") = t
                                dr("recCount") = rCount
                                ds.Tables(0).Rows.Add(dr)

                            Else
                                dr = ds.Tables(0).NewRow()
                                dr("tblName") = t
                                dr("recCount") = 0
                                ds.Tables(0).Rows.Add(dr)
                            End If
                        End If
                    Next

                Next
            End If
            '-------------------------------------------------------------
        End Sub

        ''' <summary>
        ''' Same as BuildCountExplicitList, except each row stores in the query column the SQL text
        ''' returned by TblGetDataFullQuery, or an empty string when the summary table is empty.
        ''' This builder also attaches calculated-field tables to each detail class first.
        ''' </summary>
        Private Sub BuildQueriesExplicitList(ByVal i As Integer, ByVal tblClass As Object, ByRef ds As DataSet)
            Dim t As String, iObj As Object, iLoop As Integer, iCol As Integer, sql As String
            Dim rCount As String

            Dim dr As DataRow

            '-------------------------------------------------------------
            'load IxviLorTables
            '-------------------------------------------------------------
            If Not (mComposeInfo(i).ExplicitList Is Nothing) Then
                For iLoop = 0 To mComposeInfo(i).ExplicitList.Length - 1
                    t = mComposeInfo(i).ExplicitList(iLoop)
                    t = t.ToUpper

                    '----------------------------
                    iObj = FetchClass(t, mComposeInfo(i).ExplicitFKList(iLoop))

                    '-------------------------------------------
                    'if an error, no class was found, can't continue
                    '-------------------------------------------
                    If iObj Is Nothing Then
                        Dim aMsg(0) As String
                        aMsg(0) = t
                        Me.mErr.BuildErrMsg("err.tblCreate", aMsg)
                        ds.Merge(Me.mErr.errTable)
                        Exit Sub
                    End If
                    CreateRelatedCalculatedFieldTables(iObj)

                    '------------------------------------------------
                    Dim rcl As Integer
                    For rcl = 0 To tblClass.mDtlList.Length - 1
                        If tblClass.mDtlList(rcl).refTable = mComposeInfo(i).ExplicitList(iLoop) Then
                            If ds.Tables(0).Rows.Count > 0 Then
                                sql = " JOIN (" & tblClass.strHeaderSelect & ") AS h ON "
                                For iCol = 0 To tblClass.mDtlList(rcl).refCol.length - 1
                                    If iCol > 0 Then
                                        sql += " AND "
                                    End If
                                    sql += "h." & tblClass.mDtlList(rcl).refCol(iCol) & "=" & tblClass.mDtlList(rcl).refTable & "." & tblClass.mDtlList(rcl).myCol(iCol)
                                Next
                                If DetailFiltersHash.Contains(t) Then
                                    sql += " WHERE " & DetailFiltersHash(t)
                                End If
                                rCount = iObj.TblGetDataFullQuery(0, True, sql, True)
                                If mErr.errTable.Rows.Count > 0 Then
                                    Return
                                End If

                                dr = ds.Tables(0).NewRow()

                                dr("tblName") = t
                                dr("query") = rCount
                                ds.Tables(0).Rows.Add(dr)

                            Else
                                dr = ds.Tables(0).NewRow()
                                dr("tblName") = t
                                dr("query") = ""
                                ds.Tables(0).Rows.Add(dr)
                            End If

                        End If
                    Next
                Next
            End If
            '-------------------------------------------------------------
        End Sub

        ''' <summary>
        ''' Reads the explicit details of entry i into ds, joined to the header select, then lets
        ''' the header class relate them to the header table.
        ''' </summary>
        Private Sub BuildExplicitList(ByVal i As Integer, ByVal tblClass As Object, ByRef ds As DataSet)
            Dim t As String, iObj As Object, iLoop As Integer, iCol As Integer, sql As String, ii As Integer
            Dim rds As DataSet
            '-------------------------------------------------------------
            'load IxviLorTables
            '-------------------------------------------------------------
            If Not (mComposeInfo(i).ExplicitList Is Nothing) Then
                For iLoop = 0 To mComposeInfo(i).ExplicitList.Length - 1
                    t = mComposeInfo(i).ExplicitList(iLoop)
                    t = t.ToUpper
                    iObj = FetchClass(t, mComposeInfo(i).ExplicitFKList(iLoop))
                    If iObj Is Nothing Then
                        ' A missing detail class empties ds and leaves only the error table;
                        ' ReadListed still goes on to later entries.
                        ds.Tables.Clear()
                        Dim aMsg(0) As String
                        aMsg(0) = t

                        Me.mErr.BuildErrMsg("err.tblCreate", aMsg)
                        ds.Merge(Me.mErr.errTable)
                        Exit Sub
                    End If
                    CreateRelatedCalculatedFieldTables(iObj)
                    For ii = 0 To tblClass.mDtlList.Length - 1
                        If tblClass.mDtlList(ii).refTable = mComposeInfo(i).ExplicitList(iLoop) Then
                            ' Unlike the summary builders, the row test looks at the header table
                            ' itself in ds, found by its stored name.
                            If ds.Tables(mComposeInfo(i).TableName).Rows.Count > 0 Then
                                sql = " JOIN (" & tblClass.strHeaderSelect & ") AS h ON "
                                For iCol = 0 To tblClass.mDtlList(ii).refCol.length - 1
                                    If iCol > 0 Then
                                        sql += " AND "
                                    End If
                                    sql += "h." & tblClass.mDtlList(ii).refCol(iCol) & "=" & tblClass.mDtlList(ii).refTable & "." & tblClass.mDtlList(ii).myCol(iCol)
                                Next
                                If DetailFiltersHash.Contains(t) Then
                                    sql += " WHERE " & DetailFiltersHash(t)
                                End If
                                ' Uses the same JOIN and optional WHERE as the summary builders;
                                ' rows merge with preserveChanges False.
                                rds = iObj.TblGetData(0, True, sql, True)
                                If Not rds Is Nothing Then
                                    ds.Merge(rds, False)
                                End If
                            Else
                                ' With no header rows, the detail's empty schema is merged with
                                ' MissingSchemaAction.Add, so the detail table still appears in
                                ' the result.
                                Dim tmpDt As DataTable = iObj.xxxGetSchema
                                If tmpDt IsNot Nothing Then
                                    ds.Merge(tmpDt, False, MissingSchemaAction.Add)
                                End If
                            End If
                        End If
                    Next
                    '------------------------------------------------------
                    If ds.Tables.Contains(t) Then
                        ' xxxBuildRelationships runs only when the detail table ended up in ds.
                        tblClass.xxxBuildRelationships(t, ds)
                    End If
                Next
            End If
            '-------------------------------------------------------------
        End Sub


        ''' <summary>
        ''' Looks up a display text in the language assembly. The resource base name is mLangDll, a
        ''' dot and tblName, and the key is the lower-cased table name, with "SansS" appended when
        ''' sansS is set. If the suffixed key yields Nothing or an empty string, the plain key is
        ''' tried, because VB string comparison treats both as "".
        ''' </summary>
        Public Function SrcGetTableDesc(ByVal tblName As String, Optional ByVal sansS As Boolean = False) As String
            Dim Assem As Assembly
            Dim resManager As System.Resources.ResourceManager
            Dim retVal As String

            ' Assembly.Load throws when mLangDll names no loadable assembly, and that exception is
            ' not caught here.
            Assem = System.Reflection.Assembly.Load(mLangDll)
            Dim resName As String = mLangDll & "." & tblName
            Dim sRes As String
            Try
                resManager = New System.Resources.ResourceManager(resName, Assem)
            Catch ex As Exception
                Throw New Exception("Problem accessing " & sRes)
            End Try
            Dim tbl As String
            If sansS Then
                tbl = tblName.ToLower() + "SansS"
            Else
                tbl = tblName.ToLower()
            End If
            ' A missing resource set surfaces here as a MissingManifestResourceException; a
            ' missing key returns Nothing.
            retVal = resManager.GetString(tbl)

            If sansS And retVal = "" Then
                retVal = resManager.GetString(tblName.ToLower())
            End If
            Return retVal
        End Function

        ''' <summary>
        ''' Returns the header list the table class declares; a missing class throws.
        ''' SrcGetExplicitList and SrcGetFKList have the same shape.
        ''' </summary>
        Public Function SrcGetHeaderList(ByVal tblName As String) As String()
            'Must create a class to do the processing. There are a couple
            'places to look for the file name. Start with just one.
            Dim obj As Object

            tblName = tblName.ToUpper

            '---------------------------------------------------------------------
            'Don't know what to expect as the return type from the create call
            '---------------------------------------------------------------------
            obj = FetchClass(tblName)
            If obj Is Nothing Then
                Throw New Exception("Problem accessing " & tblName)
            End If

            Dim headerList() As String

            headerList = obj.GetHeaderList

            Return headerList
        End Function

        ''' <summary>
        ''' Returns the explicit detail names the table class declares, not those in mComposeInfo.
        ''' </summary>
        Public Function SrcGetExplicitList(ByVal tblName As String) As String()
            'Must create a class to do the processing. There are a couple
            'places to look for the file name. Start with just one.
            Dim obj As Object

            tblName = tblName.ToUpper

            '---------------------------------------------------------------------
            'Don't know what to expect as the return type from the create call
            '---------------------------------------------------------------------
            obj = FetchClass(tblName)
            If obj Is Nothing Then
                Throw New Exception("Problem accessing " & tblName)
            End If

            Dim explicitList() As String

            explicitList = obj.GetExplicitList

            Return explicitList
        End Function

        ''' <summary>
        ''' Returns the FK list declared by the class, although the class itself is created without
        ''' one.
        ''' </summary>
        Public Function SrcGetFKList(ByVal tblName As String) As String()
            'Must create a class to do the processing. There are a couple
            'places to look for the file name. Start with just one.
            Dim obj As Object

            tblName = tblName.ToUpper

            '---------------------------------------------------------------------
            'Don't know what to expect as the return type from the create call
            '---------------------------------------------------------------------
            obj = FetchClass(tblName)
            If obj Is Nothing Then
                Throw New Exception("Problem accessing " & tblName)
            End If

            Dim fkList() As String

            fkList = obj.GetFKList

            Return fkList
        End Function

        ''' <summary>
        ''' Reads all license records through the MILICENSE table class. Any failure becomes an
        ''' exception whose message carries the original message.
        ''' </summary>
        Public Function SrcGetServerLics() As LicenseInfo()
            Dim obj As Object
            obj = FetchClass("MILICENSE")
            If obj Is Nothing Then
                Throw New Exception("Problem accessing MILICENSE.")
            End If
            Dim licRec() As LicenseInfo
            Try
                licRec = obj.GetAllLicenseInfo
            Catch ex As Exception
                Throw New Exception("Problem in SrcGetServerLics: " & ex.Message)
            End Try
            Return licRec
        End Function

        ''' <summary>
        ''' Counts the rows of tblName that match filter. The stored FK list is used only when the
        ''' filter contains "@"; Single then throws if the table appears in more than one entry.
        ''' </summary>
        Public Function SrcGetRowCount(ByVal tblName As String, _
                                    ByVal filter As String) As Integer
            Dim obj As Object
            Dim FKList As String = Nothing

            tblName = tblName.ToUpper

            'replaced @ with key value
            If filter IsNot Nothing AndAlso filter.Contains("@") Then
                ' mComposeInfo must not be Nothing here, since Length is read before the check.
                If mComposeInfo.Length > 0 Then
                    If mComposeInfo.Any(Function(infoTbl) infoTbl.TableName = tblName) Then
                        FKList = mComposeInfo.Single(Function(infoTbl) infoTbl.TableName = tblName).FKList
                    End If
                End If
            End If

            '---------------------------------------------------------------------
            'Don't know what to expect as the return type from the create call
            '---------------------------------------------------------------------
            obj = FetchClass(tblName, FKList)
            If obj Is Nothing Then
                Throw New Exception("Problem accessing " & tblName)
            End If

            ' Calculated-field tables are attached first, so the count sees them.
            CreateRelatedCalculatedFieldTables(obj)

            Return obj.TblGetRowCount(tblName, filter, True)
        End Function

        ''' <summary>
        ''' Creates the class IxviLor.Server.&lt;TBLNAME&gt; from the IxviLor.TblSpecificClasses
        ''' assembly. The constructor arguments are fkList, permission overrides only when given, op
        ''' and createProcessOnInit, so each table class needs matching three- and four-argument
        ''' constructors. Any failure, from a missing type to a throwing constructor, becomes a
        ''' priority 1 error row with the table name and message, and Nothing is returned.
        ''' </summary>
        Private Function FetchClass(ByVal tblName As String, Optional ByVal fkList As String = Nothing, Optional ByVal permissionOverrides As IxviLor.Globals.gPermissions() = Nothing, Optional op As Integer = Nothing, Optional createProcessOnInit As Boolean = False) As Object
            Dim obj As Object

            tblName = tblName.ToUpper()
            ' The list starts with fkList even when it is Nothing, so a Nothing value still counts
            ' as the first argument when Activator matches constructors.
            Dim args As New List(Of Object)({fkList})
            If permissionOverrides IsNot Nothing Then args.Add(permissionOverrides)
            ' An op left at its default is 0, since Nothing for an Integer is 0.
            args.Add(op)
            args.Add(createProcessOnInit)
            Try
                obj = Activator.CreateInstance(Assembly.Load("IxviLor.TblSpecificClasses").GetType(mNamespace + tblName, True), args.ToArray)
            Catch ex As Exception
                Me.mErr.InsertErrRow(1, tblName, "", "", ex.Message)
            End Try

            Return obj
        End Function

        '   Function ColNeedsUpdate: Compares the original and current value of the
        '       given column in the given row to determine if any changes were made.
        '       Returns True if the current value is different than the original,
        '       False if the datarow has not been modified.
        Private Function ColNeedsUpdate(ByRef dr As DataRow, ByVal colName As String) As Boolean
            '------------------------------------------------
            'Return true if row is added or modified except by delete/update combo
            '------------------------------------------------
            If dr.RowState = DataRowState.Added Then
                Return True
            ElseIf dr.RowState = DataRowState.Modified Then
                If IsDBNull(dr(colName, DataRowVersion.Original)) AndAlso IsDBNull(dr(colName, DataRowVersion.Current)) Then
                    Return False
                ElseIf IsDBNull(dr(colName, DataRowVersion.Original)) AndAlso Not IsDBNull(dr(colName, DataRowVersion.Current)) OrElse Not IsDBNull(dr(colName, DataRowVersion.Original)) AndAlso IsDBNull(dr(colName, DataRowVersion.Current)) OrElse dr(colName, DataRowVersion.Original) <> dr(colName, DataRowVersion.Current) Then
                    Return True
                End If
            End If
            Return False
        End Function

        ''' <summary>
        ''' For each table, pairs each DateTime column with the companion column that GetRealDateCol
        ''' names, when that column exists in the table, and passes the pairs to the row overload.
        ''' clcHash.Keys.Count is used as a Boolean, so tables with no pairs skip the row loop.
        ''' </summary>
        Private Sub UpdateFromISODateFields(ByRef ds As DataSet)
            For Each dt As DataTable In ds.Tables
                Dim clcHash As New Hashtable
                For Each dc As DataColumn In dt.Columns
                    If dc.DataType Is GetType(DateTime) Then
                        Dim calcField As String = IxviLor.TblDefManager.MITblDefManager.GetRealDateCol(dt.TableName, dc.ColumnName)
                        If calcField IsNot Nothing Then
                            If dt.Columns.Contains(calcField) Then
                                clcHash.Add(dc.ColumnName, calcField)
                            End If
                        End If
                    End If
                Next
                If clcHash.Keys.Count Then
                    For Each dr As DataRow In dt.Rows
                        Call UpdateFromISODateFields(dr, clcHash)
                    Next
                End If
            Next
        End Sub

        ''' <summary>
        ''' Only added or modified rows change, and only when the companion column changed. A
        ''' companion whose field definition has LENGTH 8 holds a date string parsed by
        ''' ConvertFromISODateString; there, null and "19000101" clear the DateTime. Other
        ''' companions hold date-time strings, and null or blank clears the DateTime.
        ''' </summary>
        Private Sub UpdateFromISODateFields(ByRef dr As DataRow, calcDates As Hashtable)
            If dr.RowState = DataRowState.Modified OrElse dr.RowState = DataRowState.Added Then
                If (calcDates.Keys.Count) Then
                    For Each f As String In calcDates.Keys
                        If ColNeedsUpdate(dr, calcDates(f)) Then
                            If IxviLor.TblDefManager.MITblDefManager.GetFieldDef(dr.Table.TableName, calcDates(f))("LENGTH") = 8 Then
                                If IsDBNull(dr.Item(calcDates(f))) OrElse dr.Item(calcDates(f)) = "19000101" Then
                                    If Not IsDBNull(dr.Item(f)) Then
                                        dr.Item(f) = DBNull.Value
                                    End If
                                Else
                                    Dim calcValue As DateTime = IxviLor.Globals.MIGlobalUtils.ConvertFromISODateString(CType(dr.Item(calcDates(f)), String))
                                    ' A DateTime is never DBNull, so when the column is DBNull the
                                    ' first test is true and OrElse assigns without evaluating the
                                    ' comparison. Otherwise the value is written only when it
                                    ' differs.
                                    If (IsDBNull(dr.Item(f)) AndAlso Not IsDBNull(calcValue)) OrElse dr(f) <> calcValue Then
                                        dr.Item(f) = calcValue
                                    End If
                                End If
                            Else
                                If IsDBNull(dr.Item(calcDates(f))) OrElse CStr(dr.Item(calcDates(f))).Trim.Length = 0 Then
                                    If Not IsDBNull(dr.Item(f)) Then
                                        dr.Item(f) = DBNull.Value
                                    End If
                                Else
                                    ' Same write rule as the date-only branch, but the string is
                                    ' parsed with time included.
                                    Dim calcValue As DateTime = IxviLor.Globals.MIGlobalUtils.ConvertFromISODateTimeString(CType(dr.Item(calcDates(f)), String))
                                    If (IsDBNull(dr.Item(f)) AndAlso Not IsDBNull(calcValue)) OrElse dr(f) <> calcValue Then
                                        dr.Item(f) = calcValue
                                    End If
                                End If
                            End If
                        End If
                    Next
                End If
            End If
        End Sub


        '---------------------------------------------------------------------
        'Reads of the client component in local mode (the web service's
        'read operations call them too). Each goes to the listed table's
        'class, then to its explicit detail tables joined to the rows read.
        '---------------------------------------------------------------------
        Public Function SrcRead(Optional ByVal initializing As Boolean = False) As DataSet
            ' Nothing as the table name reads every entry in mComposeInfo; the lambda ignores the
            ' entry.
            Return ReadListed(Nothing, Function(tbl, info) tbl.xxxRead(initializing))
        End Function

        Public Function SrcGetFirst(ByVal tblName As String, ByVal pageSize As Integer, ByVal filter As String) As DataSet
            ' pageSize and filter go to the header class only; details are read through the JOIN
            ' built in BuildExplicitList.
            Return ReadListed(tblName, Function(tbl, info) tbl.xxxGetFirst(pageSize, filter))
        End Function

        Public Function SrcGetLast(ByVal tblName As String, ByVal pageSize As Integer, ByVal filter As String) As DataSet
            Return ReadListed(tblName, Function(tbl, info) tbl.xxxGetLast(pageSize, filter))
        End Function

        Public Function SrcGetNext(ByVal tblName As String, ByVal keyVals() As Object, ByVal pageSize As Integer, ByVal filter As String, Optional ByVal repLastLine As Boolean = True) As DataSet
            ' keyVals, pageSize, filter and repLastLine pass unchanged to the header class; the
            ' paging methods differ only in which class method is called.
            Return ReadListed(tblName, Function(tbl, info) tbl.xxxGetNext(keyVals, pageSize, filter, repLastLine))
        End Function

        Public Function SrcGetPrev(ByVal tblName As String, ByVal keyVals() As Object, ByVal pageSize As Integer, ByVal filter As String, Optional ByVal repLastLine As Boolean = True) As DataSet
            Return ReadListed(tblName, Function(tbl, info) tbl.xxxGetPrev(keyVals, pageSize, filter, repLastLine))
        End Function

        Public Function SrcRefresh(ByVal tblName As String, ByVal keyVals() As Object, ByVal pageSize As Integer, ByVal filter As String) As DataSet
            Return ReadListed(tblName, Function(tbl, info) tbl.xxxRefresh(keyVals, pageSize, filter))
        End Function

        Public Function SrcReadOne(ByVal tblName As String, ByVal fldValues() As Object, Optional ByVal useCache As Boolean = False, Optional ByVal cacheSlidingExpirationSeconds As Double = 5) As DataSet
            ' Only this read uses the compose entry, passing its KeyIndex so the entry decides
            ' which key fldValues fill.
            Return ReadListed(tblName, Function(tbl, info) tbl.xxxReadOne(info.KeyIndex, fldValues, useCache, cacheSlidingExpirationSeconds))
        End Function

        'DetailFilter holds "TABLE|filter" entries for the explicit details
        Public Function SrcGetRecSearch(ByVal tblName As String, ByVal search As String, ByVal detailFilter() As String,
                                        Optional ByVal groupByFields As String = Nothing, Optional ByVal useCache As Boolean = False,
                                        Optional ByVal cacheSlidingExpirationSeconds As Double = 5, Optional ByVal addWhereToFilter As Boolean = True,
                                        Optional ByVal removeDuplicateRecords As Boolean = False) As DataSet
            ' Filters are set before reading, so BuildExplicitList appends them to each detail's
            ' join. They remain in place for later reads on this instance.
            SetDetailFilters(detailFilter)
            Return ReadListed(tblName, Function(tbl, info) tbl.TblGetData(info.KeyIndex, info.KeyOrder, search, False, groupByFields, useCache,
                                                                          cacheSlidingExpirationSeconds, addWhereToFilter, removeDuplicateRecords))
        End Function

        'One row (tblName, recCount) for the table, then one for each explicit detail
        Public Function SrcGetCountSearch(ByVal tblName As String, ByVal search As String, ByVal detailFilter() As String,
                                          Optional ByVal useCache As Boolean = False, Optional ByVal cacheSlidingExpirationSeconds As Double = 5) As DataSet
            ' The summary table is named recCount with an Integer value column; SearchSummary sets
            ' the detail filters itself.
            Return SearchSummary(tblName, detailFilter, "recCount", GetType(Integer),
                                 Function(tbl, info) tbl.TblGetCountData(info.KeyIndex, info.KeyOrder, search, False, useCache, cacheSlidingExpirationSeconds),
                                 AddressOf BuildCountExplicitList)
        End Function

        'One row (tblName, query) for the table, then one for each explicit detail
        Public Function SrcGetSearchFullQuery(ByVal tblName As String, ByVal search As String, ByVal detailFilter() As String) As DataSet
            ' The summary table is named query with a String column holding SQL text.
            Return SearchSummary(tblName, detailFilter, "query", GetType(String),
                                 Function(tbl, info) tbl.TblGetDataFullQuery(info.KeyIndex, info.KeyOrder, search, False),
                                 AddressOf BuildQueriesExplicitList)
        End Function

        ''' <summary>
        ''' Signature shared by BuildCountExplicitList and BuildQueriesExplicitList, so
        ''' SearchSummary can take either through AddressOf.
        ''' </summary>
        Private Delegate Sub ExplicitListBuilder(ByVal i As Integer, ByVal tblClass As Object, ByRef ds As DataSet)

        'Reads tblName (Nothing: every listed table) and its explicit details
        Private Function ReadListed(ByVal tblName As String, ByVal read As Func(Of Object, IxviLor.Globals.gInfoTable, Object)) As DataSet
            Dim ds As New DataSet, tblClass As Object, rds As DataSet

            Me.mErr.ClearErrTable()
            ' Constraints stay off for the merges and remain off on the returned DataSet.
            ds.EnforceConstraints = False
            For i As Integer = 0 To mComposeInfo.Length - 1
                ' The name is compared upper-cased, so the caller may pass any case, and every
                ' matching entry is read.
                If tblName IsNot Nothing AndAlso mComposeInfo(i).TableName <> tblName.ToUpper Then Continue For
                tblClass = FetchClass(mComposeInfo(i).TableName, mComposeInfo(i).FKList, mComposeInfo(i).PermissionOverrides)
                ' A missing header class empties the result and stops the loop. The error row from
                ' FetchClass is then the only content merged below.
                If tblClass Is Nothing Then
                    ds.Tables.Clear()
                    Exit For
                End If
                ' Handed over before reading, as in SrcProcess.
                tblClass.mComposeInfo = mComposeInfo
                CreateRelatedCalculatedFieldTables(tblClass)
                ' read gets both the class and the entry, so wrappers can pass KeyIndex or
                ' KeyOrder.
                rds = read(tblClass, mComposeInfo(i))
                If rds IsNot Nothing Then
                    ds.Merge(rds, False)
                End If
                ' Details are read only when the header read produced its table.
                If ds.Tables.Contains(mComposeInfo(i).TableName) Then
                    BuildExplicitList(i, tblClass, ds)
                End If
            Next

            ds.Merge(Me.mErr.errTable)
            Return ds
        End Function

        Private Function SearchSummary(ByVal tblName As String, ByVal detailFilter() As String, ByVal valueColumn As String, ByVal valueType As Type,
                                       ByVal getValue As Func(Of Object, IxviLor.Globals.gInfoTable, Object), ByVal buildDetails As ExplicitListBuilder) As DataSet
            Dim ds As New DataSet, tblClass As Object
            ' The summary table is named after valueColumn, for example "recCount", and holds a
            ' tblName column plus the value column.
            Dim summary As DataTable = ds.Tables.Add(valueColumn)
            summary.Columns.Add("tblName", GetType(String))
            summary.Columns.Add(valueColumn, valueType)

            Me.mErr.ClearErrTable()
            SetDetailFilters(detailFilter)
            For i As Integer = 0 To mComposeInfo.Length - 1
                ' tblName must not be Nothing, and only the first matching entry is used.
                If mComposeInfo(i).TableName = tblName.ToUpper Then
                    tblClass = FetchClass(mComposeInfo(i).TableName, mComposeInfo(i).FKList, mComposeInfo(i).PermissionOverrides)
                    If tblClass IsNot Nothing Then
                        tblClass.mComposeInfo = mComposeInfo
                        CreateRelatedCalculatedFieldTables(tblClass)
                        ' The header row keeps tblName as the caller wrote it, while detail rows
                        ' carry upper-cased names.
                        summary.Rows.Add(tblName, getValue(tblClass, mComposeInfo(i)))
                        ' Any error so far, including one from CreateRelatedCalculatedFieldTables,
                        ' skips the detail rows.
                        If mErr.errTable.Rows.Count = 0 Then
                            buildDetails(i, tblClass, ds)
                        End If
                    End If
                    Exit For
                End If
            Next

            ds.Merge(Me.mErr.errTable)
            Return ds
        End Function

        ''' <summary>
        ''' Entries are "TABLE|filter", split at the first "|", so the filter may itself contain
        ''' "|". For example, "dtl|QTY &gt; 0" stores "QTY &gt; 0" under "DTL". Entries with no "|"
        ''' or with it first are ignored, and a repeated table name keeps the last filter.
        ''' </summary>
        Private Sub SetDetailFilters(ByVal detailFilter() As String)
            DetailFiltersHash.Clear()
            If detailFilter Is Nothing Then Return
            For Each entry As String In detailFilter
                Dim sep As Integer = entry.IndexOf("|"c)
                If sep > 0 Then
                    DetailFiltersHash(entry.Substring(0, sep).ToUpper) = entry.Substring(sep + 1)
                End If
            Next
        End Sub

    End Class

End Namespace
