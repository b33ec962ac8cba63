Imports IxviLor.Client.MISourceComponent
Imports IxviLor.ClientGlobals
Imports IxviLor.Globals
Imports CalmeRia
Imports System.Dynamic
Imports System.Linq
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports MIStandardTableDefs
Imports System.Data.SqlClient
Imports System.Globalization
Imports System.Runtime.CompilerServices.RuntimeHelpers


Partial Public Class MI_IAPI


#Region "Accounting Integration Helper Functions"


    ''' <summary>
    ''' Builds and runs request tables for lot and serial (SLT) assignment and preassignment lists,
    ''' physical-inventory batch headers, lot headers, and forward and backward paging, each
    ''' returned to the caller as a MISourceComponent. Every public routine follows the same order:
    ''' register table structures in ListCollection, call CreateDataSet so src.DS holds those
    ''' tables, fill a request or header row, flush it with FlushDT, then call ProcessTable or
    ''' Update. The shared MapDataRow overloads copy ExpandoObject fields onto DataRows through
    ''' FillColumn, which refuses changes to key or read-only columns when mapping for an update.
    ''' The accounting logon helper adds a generic error and then copies the interface's own error
    ''' table, so on False the caller's error list holds both.
    ''' </summary>
    Private Function LogOnToAccountingInterface(ByVal acctxfc As CalmeRia.MIAccountingInterface) As Boolean
        If acctxfc.LogOn(False, False) Then
            Return True
        Else
            AddError("Could Not Log On to the Accounting Interface!")
            ConvertErrors(acctxfc.errTable)
            Return False
        End If
    End Function

#End Region

#Region "SLT Functions"
    ''' <summary>
    ''' Fills the MIXSLT request row as an AssignSet with the log keys and parent lot, adds one
    ''' MISLPRC row per input record, then processes MIXSLT. MapOnly mode is used, so any record key
    ''' that matches neither a map key nor a mapped DBName is silently skipped.
    ''' </summary>
    Public Function AssignSLT(ByVal tranDate As String, _
                               ByVal userId As String, _
                                entry As Integer, _
                                detail As Integer, _
                               ByVal slprcRecords As List(Of ExpandoObject), _
                               ByVal parentLotID As String, _
                             ByVal mapping As Dictionary(Of String, TableColDef)) _
                            As IxviLor.Client.MISourceComponent.MISourceComponent

        Dim src As New IxviLor.Client.MISourceComponent.MISourceComponent
        Dim lst As New IxviLor.Client.MISourceComponent.MyStructureClass
        lst.TableName = "MIXSLT"
        lst.IsReadOnly = True
        lst.PageSize = -1
        src.ListCollection.Add(lst)

        Dim lst2 As New IxviLor.Client.MISourceComponent.MyStructureClass
        lst2.TableName = "MISLPRC"
        lst2.IsReadOnly = True
        lst2.PageSize = -1
        src.ListCollection.Add(lst2)

        ' CreateDataSet is called only after both structures are registered, so src.DS holds both
        ' MIXSLT and MISLPRC.
        src.CreateDataSet(False, False)
        Dim ds = src.DS 'convienience variable

        Dim dr As DataRow

        ' Expects CreateDataSet to have left a row in MIXSLT. With an empty table, Rows(0) throws
        ' IndexOutOfRangeException.
        dr = ds.Tables("MIXSLT").Rows(0)
        dr("dbMode") = gMIXCHKDBMode.CheckFields ' no need to check item yet
        dr("type") = gMIXSLTTypes.DoAssignment

        ' tranDate is stored as passed, with no format check. GetSLTPreassignList, by contrast,
        ' parses it as yyyyMMdd.
        dr("logTranDt") = tranDate
        dr("logUserId") = userId
        dr("logEntry") = entry
        dr("logDetail") = detail


        dr("prntLotId") = parentLotID


        ' mapForUpdate is False, so the key and read-only checks in FillColumn never fire here.
        ' Each row is mapped while detached and only added to the table once fully filled.
        For Each item In slprcRecords
            Dim row As DataRow = ds.Tables("MISLPRC").NewRow()
            MapDataRow(row, item, mapping, MapFormat.MapOnly, False)
            ds.Tables("MISLPRC").Rows.Add(row)
        Next

        'Flush And Process The Table
        src.ProcessTable("MIXSLT", 0, True, False, Nothing)
        ' The caller receives the component after ProcessTable and reads the results from src.DS.
        Return src
    End Function

#End Region



#Region "GenericMapFunctions"

    ''' <summary>
    ''' Resolves a column for one key and value, then writes it. When the map gave no definition, a
    ''' definition is built from the table: by caption if fillKeyIsDescription, else by column name.
    ''' If neither matches, an ArgumentException names the key.
    ''' </summary>
    Private Shared Sub FillColumn(ByVal dr As DataRow, _
                                  ByVal colDef As TableColDef, _
                                  ByVal fillKeyValuePair As KeyValuePair(Of String, Object), _
                                  ByVal fillKeyIsDescription As Boolean, _
                                  ByVal mapForUpdate As Boolean)

        Dim DbCol As DataColumn
        Dim newValue As Object

        If colDef Is Nothing Then
            'this field is not defined in the table necessarily, check the FormViewList definition table for the fieldName and
            'extract the db col
            If fillKeyIsDescription Then
                ' The loop does not stop at the first match. If several columns share a caption,
                ' the last one wins.
                For Each fieldObject As DataColumn In dr.Table.Columns
                    If fieldObject.Caption = fillKeyValuePair.Key Then
                        ' Both fallback branches build the definition with the same fixed
                        ' arguments, so both kinds of match are treated alike.
                        colDef = New TableColDef(fieldObject.ColumnName, False, 0, False, False, -1, False)
                    End If
                Next
            Else
                If dr.Table.Columns.Contains(fillKeyValuePair.Key) Then
                    colDef = New TableColDef(fillKeyValuePair.Key, False, 0, False, False, -1, False)
                End If
            End If
        End If

        If colDef Is Nothing Then
            Throw New ArgumentException(String.Format("{0} is not a valid column for the specified mapping type", fillKeyValuePair.Key))
        End If

        ' DBName must name a column of dr.Table. Otherwise Columns returns Nothing and the
        ' DataType check below throws a NullReferenceException.
        DbCol = dr.Table.Columns(colDef.DBName)

        ' Binary columns are skipped before any read-only or key check, so a byte-array value
        ' never raises here, even for a key column.
        If DbCol.DataType = Type.GetType("System.Byte[]") Then
            'no support for byte arrays at this time, silently ignore
            Return
        End If

        ' Nothing becomes DBNull so the caller can clear a column by sending a null value.
        If fillKeyValuePair.Value Is Nothing Then
            newValue = DBNull.Value
        Else
            newValue = fillKeyValuePair.Value
        End If

        ' see if the field is a read only field - no sense trying to set
        If mapForUpdate AndAlso colDef.ReadOnlyColumn AndAlso ValueDifferent(dr(DbCol), newValue) Then
            Throw New ArgumentException(String.Format("{0} cannot be changed through the table update API (readonly)", fillKeyValuePair.Key))
        End If

        ' On inserts (mapForUpdate False) key columns can be set freely. During an update they
        ' must keep their current value.
        If mapForUpdate AndAlso colDef.IsKey AndAlso ValueDifferent(dr(DbCol), newValue) Then
            Throw New ArgumentException(String.Format("{0} cannot be changed through the table update API (Key column)", fillKeyValuePair.Key))
        End If


        ' The write happens only after both guards pass, so a rejected value never reaches the
        ' row.
        dr(DbCol) = newValue

    End Sub

    ''' <summary>
    ''' Variant for ProcessTableColDef. There is no fallback lookup, so an unresolved key always
    ''' throws. It tests WriteableUpdate instead of a read-only flag and compares values through
    ''' ValueDifferent.
    ''' </summary>
    Private Shared Sub FillColumn(ByVal dr As DataRow, _
                                 ByVal colDef As ProcessTableColDef, _
                                 ByVal fillKeyValuePair As KeyValuePair(Of String, Object), _
                                 ByVal mapForUpdate As Boolean)

        Dim DbCol As DataColumn
        Dim newValue As Object


        If colDef Is Nothing Then
            Throw New ArgumentException(String.Format("{0} is not a valid column for the specified mapping type", fillKeyValuePair.Key))
        End If

        DbCol = dr.Table.Columns(colDef.DBName)

        If DbCol.DataType = Type.GetType("System.Byte[]") Then
            'no support for byte arrays at this time, silently ignore
            Return
        End If

        If fillKeyValuePair.Value Is Nothing Then
            newValue = DBNull.Value
        Else
            newValue = fillKeyValuePair.Value
        End If

        ' see if the field is a read only field - no sense trying to set

        If mapForUpdate AndAlso Not colDef.WriteableUpdate AndAlso ValueDifferent(dr(DbCol), newValue) Then
            Throw New ArgumentException(String.Format("{0} cannot be changed through the table update API (readonly)", fillKeyValuePair.Key))
        End If

        If mapForUpdate AndAlso colDef.IsKey AndAlso ValueDifferent(dr(DbCol), newValue) Then
            Throw New ArgumentException(String.Format("{0} cannot be changed through the table update API (Key column)", fillKeyValuePair.Key))
        End If


        dr(DbCol) = newValue

    End Sub


    ''' <summary>
    ''' Variant for GenericTableColDef. Here the target column comes from dbCol rather than the
    ''' definition, because generic maps are keyed by column name.
    ''' </summary>
    Private Shared Sub FillColumn(ByVal dr As DataRow, _
                                  ByVal dbCol As String, _
                                  ByVal colDef As GenericTableColDef, _
                                  ByVal fillKeyValuePair As KeyValuePair(Of String, Object), _
                                  ByVal mapForUpdate As Boolean)

        Dim dataCol As DataColumn
        Dim newValue As Object


        If colDef Is Nothing Then
            Throw New ArgumentException(String.Format("{0} is not a valid column for the specified mapping type", fillKeyValuePair.Key))
        End If

        ' If dbCol is not a column of the table, dataCol is Nothing and the DataType check throws.
        dataCol = dr.Table.Columns(dbCol)

        If dataCol.DataType = Type.GetType("System.Byte[]") Then
            'no support for byte arrays at this time, silently ignore
            Return
        End If

        If fillKeyValuePair.Value Is Nothing Then
            newValue = DBNull.Value
        Else
            newValue = fillKeyValuePair.Value
        End If

        ' see if the field is a read only field - no sense trying to set

        If mapForUpdate AndAlso Not colDef.WriteableUpdate AndAlso ValueDifferent(dr(dataCol), newValue) Then
            Throw New ArgumentException(String.Format("{0} cannot be changed through the table update API (readonly)", fillKeyValuePair.Key))
        End If

        If mapForUpdate AndAlso colDef.IsKey AndAlso ValueDifferent(dr(dataCol), newValue) Then
            Throw New ArgumentException(String.Format("{0} cannot be changed through the table update API (Key column)", fillKeyValuePair.Key))
        End If


        dr(dataCol) = newValue

    End Sub

    ''' <summary>
    ''' Change test used by the update guards. Nothing is equal only to Nothing and DBNull only to
    ''' DBNull, and every other pair falls through to VB's late-bound &lt;&gt;. Examples: Nothing
    ''' against DBNull gives True; DBNull against "A" gives True; DBNull against DBNull gives False.
    ''' </summary>
    Private Shared Function ValueDifferent(ByVal value1 As Object, _
                                           ByVal value2 As Object) As Boolean

        'checks to see what values are different

        If value1 Is Nothing OrElse value2 Is Nothing Then
            'Make sure both  the same, either both are nothing or both are dbNull
            If value1 Is Nothing AndAlso value2 Is Nothing Then
                'both nothing
                Return False
            Else
                Return True
            End If
        End If

        ' Reached only when neither value is Nothing, so IsDBNull here sees real objects.
        If IsDBNull(value1) OrElse IsDBNull(value2) Then
            If IsDBNull(value1) AndAlso IsDBNull(value2) Then
                Return False
            Else
                Return True
            End If
        End If

        'otherwise, compare the values
        Return value1 <> value2
    End Function

    ''' <summary>
    ''' Maps an ExpandoObject onto a row through TableColDef definitions. Each key is first looked
    ''' up as a map key; in MapOnly and MapName modes it may also match a definition's DBName.
    ''' Example: map {"Qty" → DBName "trnQty"} and data key "trnQty". MapOnly finds it by DBName.
    ''' ColName skips that scan and passes Nothing, so FillColumn matches the column name directly.
    ''' A mapType outside the listed cases writes nothing.
    ''' </summary>
    Public Shared Sub MapDataRow(ByVal dr As DataRow, _
                                 ByVal data As ExpandoObject, _
                                 ByVal map As Dictionary(Of String, TableColDef), _
                                 ByVal mapType As MapFormat, _
                                 ByVal mapForUpdate As Boolean)

        ' BeginEdit and EndEdit bracket all fields. An exception from FillColumn propagates before
        ' EndEdit, leaving the row mid-edit.
        dr.BeginEdit()

        ' cast for easier access 
        Dim dict As IDictionary(Of String, Object) = data
        For Each oJson In dict

            Dim colDef As TableColDef = Nothing
            If map.ContainsKey(oJson.Key) Then
                colDef = map(oJson.Key)
            End If


            If colDef Is Nothing Then
                If mapType = MapFormat.MapOnly OrElse mapType = MapFormat.MapName Then
                    'if colDef wasn't found by the oJson.Key and we are using the MapOnly Type or
                    ' MapByName then we need to lookup by the DBCOL name.  Never works by description
                    For Each fieldObject In map
                        ' The scan does not stop at the first hit, so when several definitions
                        ' share a DBName the last one wins.
                        If fieldObject.Value.DBName = oJson.Key Then
                            colDef = fieldObject.Value
                        End If
                    Next

                End If

            End If

            Select Case mapType

                ' Only MapOnly tolerates unknown keys. The other modes pass a Nothing definition
                ' on, and FillColumn then tries its name or caption fallback or throws.
                Case MapFormat.MapOnly
                    If colDef IsNot Nothing Then
                        FillColumn(dr, colDef, oJson, False, mapForUpdate)
                    End If

                Case MapFormat.ColName, MapFormat.MapName
                    FillColumn(dr, colDef, oJson, False, mapForUpdate)

                Case MapFormat.ColDescription, MapFormat.MapDescription
                    FillColumn(dr, colDef, oJson, True, mapForUpdate)

            End Select


        Next
        dr.EndEdit()

    End Sub


    ''' <summary>
    ''' Maps through ProcessTableColDef definitions keyed by description. GenericMapCol translates
    ''' each data key to a description through lookup first; GenericMapDescription treats the data
    ''' key as the description. Example: data {"qty":3}, lookup {"qty"→"Quantity"}, map
    ''' {"Quantity"→def} writes def's column. Without the lookup entry, FillColumn throws for "qty".
    ''' </summary>
    Public Shared Sub MapDataRow(ByVal dr As DataRow, _
                                 ByVal data As ExpandoObject, _
                                 ByVal map As Dictionary(Of String, ProcessTableColDef), _
                                 ByVal lookup As Dictionary(Of String, String), _
                                 ByVal mapType As MapFormat, _
                                 ByVal mapForUpdate As Boolean)

        dr.BeginEdit()

        ' cast for easier access 
        Dim dict As IDictionary(Of String, Object) = data
        For Each kvpJson In dict

            Dim colDef As ProcessTableColDef = Nothing
            Select Case mapType
                Case MapFormat.GenericMapCol

                    Dim descr As String = Nothing
                    If lookup.ContainsKey(kvpJson.Key) Then
                        descr = lookup(kvpJson.Key)
                    End If

                    ' For strings VB treats Nothing and "" as equal, so an empty description from
                    ' lookup counts as missing.
                    If descr <> Nothing AndAlso map.ContainsKey(descr) Then
                        colDef = map(descr)
                    End If

                Case MapFormat.GenericMapDescription

                    If map.ContainsKey(kvpJson.Key) Then
                        colDef = map(kvpJson.Key)
                    End If

                Case Else

                    ' Any other map format is rejected at the first key. An empty ExpandoObject
                    ' therefore never throws.
                    Throw New ArgumentException("Invalid MapType specified")

            End Select

            ' Called for every key, so with this overload each data key must resolve or the whole
            ' mapping aborts.
            FillColumn(dr, colDef, kvpJson, mapForUpdate)

        Next
        dr.EndEdit()

    End Sub

    ''' <summary>
    ''' Maps through GenericTableColDef definitions keyed by column name. Keys that do not resolve
    ''' are skipped silently, unlike the ProcessTableColDef overload. A second pass then fills any
    ''' custFld columns by name or caption, depending on mapType.
    ''' </summary>
    Public Shared Sub MapDataRow(ByVal dr As DataRow, _
                                 ByVal data As ExpandoObject, _
                                 ByVal map As Dictionary(Of String, GenericTableColDef), _
                                 ByVal lookup As Dictionary(Of String, String), _
                                 ByVal mapType As MapFormat, _
                                 ByVal mapForUpdate As Boolean)

        dr.BeginEdit()

        ' cast for easier access 
        Dim dict As IDictionary(Of String, Object) = data
        For Each kvpJson In dict

            Dim colDef As GenericTableColDef = Nothing
            Dim key As String = ""
            Select Case mapType
                Case MapFormat.GenericMapCol

                    ' In column mode the data key serves both as the map key and as the DataTable
                    ' column name handed to FillColumn.
                    key = kvpJson.Key

                    If map.ContainsKey(key) Then
                        colDef = map(key)
                    End If

                    If colDef IsNot Nothing Then
                        FillColumn(dr, key, colDef, kvpJson, mapForUpdate)
                    End If

                Case MapFormat.GenericMapDescription

                    ' In description mode the lookup must yield an actual column name, since that
                    ' result becomes dbCol.
                    If lookup.ContainsKey(kvpJson.Key) Then
                        key = lookup(kvpJson.Key)
                    End If

                    If map.ContainsKey(key) Then
                        colDef = map(key)
                    End If

                    If colDef IsNot Nothing Then
                        FillColumn(dr, key, colDef, kvpJson, mapForUpdate)
                    End If

            End Select

        Next

        'Now process custFieldsals
        For Each col As DataColumn In dr.Table.Columns
            ' Each custom column gets a definition built on the spot with fixed arguments, so the
            ' map does not need entries for it. This pass runs after the main loop, so it has the
            ' final say on those columns.
            If col.ColumnName.StartsWith("custFld") Then
                Dim colDef As New GenericTableColDef(col.Caption, True, True, False, 0, Nothing)

                Select Case mapType
                    Case MapFormat.GenericMapCol
                        ' Column mode reads the value keyed by the column name; description mode
                        ' reads the value keyed by its caption.
                        If dict.ContainsKey(col.ColumnName) Then
                            FillColumn(dr, col.ColumnName, colDef, New KeyValuePair(Of String, Object)(col.ColumnName, dict(col.ColumnName)), mapForUpdate)
                        End If
                    Case MapFormat.GenericMapDescription
                        If dict.ContainsKey(col.Caption) Then
                            FillColumn(dr, col.ColumnName, colDef, New KeyValuePair(Of String, Object)(col.Caption, dict(col.Caption)), mapForUpdate)
                        End If
                    Case Else
                        ' Reached only when the table has a custFld column. The main loop ignores
                        ' unknown formats, so a bad mapType goes unnoticed on tables without
                        ' custom fields.
                        Throw New ArgumentException("Invalid Map Format Specified")
                End Select
            End If
        Next

        dr.EndEdit()

    End Sub

#End Region

#Region "SLT"
    ''' <summary>
    ''' Fills a single MIXSLT request row with the given list type and log keys and processes it. It
    ''' is AssignSLT without the MISLPRC input rows or parent lot.
    ''' </summary>
    Public Function GetSLTParentList(ByVal type As gMIXSLTTypes, _
                                      ByVal tranDate As String, _
                                      ByVal userId As String, _
                                      entry As Integer, _
                                      detail As Integer) _
                                      As IxviLor.Client.MISourceComponent.MISourceComponent

        Dim src As New IxviLor.Client.MISourceComponent.MISourceComponent
        Dim lst As New IxviLor.Client.MISourceComponent.MyStructureClass
        lst.TableName = "MIXSLT"
        lst.IsReadOnly = True
        lst.PageSize = -1
        src.ListCollection.Add(lst)


        src.CreateDataSet(False, False)
        Dim ds = src.DS 'convienience variable

        Dim dr As DataRow

        dr = ds.Tables("MIXSLT").Rows(0)
        ' CheckFields mode is written the same way in every SLT request in this class.
        dr("dbMode") = gMIXCHKDBMode.CheckFields ' no need to check item yet
        dr("type") = type

        dr("logTranDt") = tranDate
        dr("logUserId") = userId
        dr("logEntry") = entry
        dr("logDetail") = detail


        'Flush And Process The Table
        src.ProcessTable("MIXSLT", 0, True, False, Nothing)
        Return src
    End Function

    ''' <summary>
    ''' Retrieves the SLT calculation for the end user
    ''' </summary>
    ''' <param name="type"></param>
    ''' <param name="tranDate"></param>
    ''' <param name="userId"></param>
    ''' <param name="entry"></param>
    ''' <param name="detail"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetSLTList(ByVal type As gMIXSLTTypes, _
                              ByVal tranDate As String, _
                              ByVal userId As String, _
                              entry As Integer, _
                              detail As Integer) _
                              As IxviLor.Client.MISourceComponent.MISourceComponent

        Dim src As New IxviLor.Client.MISourceComponent.MISourceComponent
        Dim lst As New IxviLor.Client.MISourceComponent.MyStructureClass
        lst.TableName = "MIXSLT"
        lst.IsReadOnly = True
        ' Same request as GetSLTParentList. The difference is that the structure uses a page size
        ' of 1 while the dataset is created and -1 afterwards.
        lst.PageSize = 1
        src.ListCollection.Add(lst)

        'Add a get, because if we don't and all we do is an add, add will not happen!
        src.CreateDataSet(False, False)
        lst.PageSize = -1
        Dim ds = src.DS 'convienience variable

        Dim dr As DataRow

        ' Like the other SLT requests, this fills the row CreateDataSet produced rather than
        ' adding one.
        dr = ds.Tables("MIXSLT").Rows(0)
        dr("dbMode") = gMIXCHKDBMode.CheckFields ' no need to check item yet
        dr("type") = type

        dr("logTranDt") = tranDate
        dr("logUserId") = userId
        dr("logEntry") = entry
        dr("logDetail") = detail


        'Flush And Process The Table
        src.ProcessTable("MIXSLT", 0, True, False, Nothing)
        Return src
    End Function

    ''' <summary>
    ''' Builds a preassignment request for the current session user. It sets one MIXSLT request row
    ''' and one MISLTH transaction header (item, location, optional bin and job, quantity, date),
    ''' flushes both, then processes MIXSLT. An empty or Nothing tranDate means today.
    ''' </summary>
    Public Function GetSLTPreassignList(ByVal gMIXSLTType As gMIXSLTTypes, _
                                        ByVal locId As String, _
                                        ByVal binId As String, _
                                        ByVal itemId As String, _
                        ByVal tranDate As String, _
                        ByVal gSLTransType As gSLTransTypes, _
                        ByVal jobId As String, _
                        ByVal trnQty As Integer) As IxviLor.Client.MISourceComponent.MISourceComponent
        'This calculates for a certain transaction date, not today

        Dim src As New IxviLor.Client.MISourceComponent.MISourceComponent
        Dim lst As New IxviLor.Client.MISourceComponent.MyStructureClass
        lst.TableName = "MIXSLT"
        lst.IsReadOnly = True
        lst.PageSize = -1
        src.ListCollection.Add(lst)
        ' CreateDataSet runs once per registered structure. The second call is what makes MISLTH
        ' available in src.DS.
        src.CreateDataSet(False, False)

        Dim lsth As New IxviLor.Client.MISourceComponent.MyStructureClass
        lsth.TableName = "MISLTH"
        lsth.IsReadOnly = True
        lsth.PageSize = -1
        src.ListCollection.Add(lsth)

        src.CreateDataSet(False, False)

        Dim ds = src.DS 'convienience variable

        ' The table is cleared and a fresh request row added, unlike the other SLT routines, which
        ' edit Rows(0).
        ds.Tables("MIXSLT").Clear()
        Dim Jdt As DataTable = ds.Tables("MIXSLT")
        Dim newRow As DataRow = Jdt.NewRow
        With newRow
            .Item("dbMode") = gMIXCHKDBMode.CheckFields
            .Item("type") = gMIXSLTType
            If (String.IsNullOrEmpty(tranDate)) Then
                .Item("logTranDt") = DateAndTime.Today.ToString("yyyyMMdd")
            Else
                .Item("logTranDt") = tranDate
            End If

            ' The user comes from the session, not a parameter. CType throws InvalidCastException
            ' if the session object is not an MISession.
            .Item("logUserId") = CType(MISession.getCurrentSession, MISession).sUserId
            ' Only the upper item and lot bounds are filled, with a run of 'Z' characters. The
            ' lower bounds keep whatever values NewRow gives them.
            .Item("itemHi") = "ZZZZZZZZZZZZZZZZZZZZZZZZ"
            .Item("lotHi") = "ZZZZZZZZZZZZZZZZZZZZZZZZ"
            ' Equal low and high user bounds restrict the request to the session user.
            .Item("userLo") = CType(MISession.getCurrentSession, MISession).sUserId
            .Item("userHi") = CType(MISession.getCurrentSession, MISession).sUserId


        End With
        Jdt.Rows.Add(newRow)
        ' Each table is flushed right after its row is added, and both before ProcessTable, so the
        ' MISLTH header is in place when MIXSLT runs.
        src.FlushDT("MIXSLT")

        ds.Tables("MISLTH").Clear()
        Dim Jdt2 As DataTable = ds.Tables("MISLTH")
        Dim newRow2 As DataRow = Jdt2.NewRow
        With newRow2
            If (String.IsNullOrEmpty(tranDate)) Then
                .Item("tranDate") = DateAndTime.Today.ToString("yyyyMMdd")
                .Item("tranDt") = DateAndTime.Today
            Else
                ' The header keeps the date both as the yyyyMMdd string and as a DateTime.
                .Item("tranDate") = tranDate
                'Parse the string to a dateTime object, using the yyyyMMdd format
                Dim parsedDate As DateTime = DateTime.ParseExact(tranDate, "yyyyMMdd", CultureInfo.InvariantCulture)
                ' ParseExact throws FormatException unless tranDate is exactly in yyyyMMdd form,
                ' so a bad date fails before anything is processed.
                .Item("tranDt") = parsedDate

            End If
            .Item("userId") = CType(MISession.getCurrentSession, MISession).sUserId
            .Item("itemId") = itemId
            .Item("locId") = locId
            ' bin and job are written only when not Nothing. An empty string is still stored.
            If Not (binId Is Nothing) Then
                .Item("binId") = binId
            End If
            If Not jobId Is Nothing Then
                .Item("jobId") = jobId
            End If
            .Item("type") = gSLTransType
            .Item("trnQty") = trnQty
            ' The ready quantity starts equal to the transaction quantity, and tracking is fixed
            ' to tLoc whatever the item.
            .Item("rdyQty") = trnQty
            .Item("track") = gItemTrack.tLoc
        End With
        Jdt2.Rows.Add(newRow2)
        src.FlushDT("MISLTH")

        ' Only MIXSLT is processed; MISLTH serves as flushed input.
        src.ProcessTable("MIXSLT", 0, True, False, Nothing)


        Return src
    End Function

#End Region


#Region "PI "
    ''' <summary>
    ''' Creates a physical-inventory batch header in two passes. The first inserts a row holding
    ''' only the user and processes it so a batchId is produced. The table is then emptied, and a
    ''' second row with that batchId, the user and the current time is written through Update.
    ''' AcceptChanges runs only if ErrorTable is empty.
    ''' </summary>
    Public Overloads Function CreatePIBH(ByVal userId As String) As IxviLor.Client.MISourceComponent.MISourceComponent

        Dim src As New IxviLor.Client.MISourceComponent.MISourceComponent
        Dim lst As New IxviLor.Client.MISourceComponent.MyStructureClass
        lst.TableName = "MIPIBH"
        lst.IsReadOnly = True
        lst.PageSize = -1
        src.ListCollection.Add(lst)

        src.CreateDataSet(False, False)

        Dim ds = src.DS 'convienience variable

        ds.Tables("MIPIBH").Clear()
        Dim Jdt As DataTable = ds.Tables("MIPIBH")
        Dim newRow As DataRow = Jdt.NewRow
        newRow.BeginEdit()
        With newRow
            .Item("userId") = userId
            ' Copies whatever createdDt holds in the fresh row, meaning the column's default or
            ' DBNull.
            .Item("lstEditDt") = .Item("createdDt")
        End With
        newRow.EndEdit()
        Jdt.Rows.Add(newRow)
        src.FlushDT("MIPIBH")

        'Flush And Process The Table
        src.ProcessTable("MIPIBH", 0, True, False, Nothing)


        'Now get the batchid from the processed table
        Dim batchId As String = CStr(Jdt.Rows(Jdt.Rows.Count - 1).Item("batchId"))

        'Clear the table
        For Each dr As DataRelation In Jdt.ChildRelations
            ' Child tables are emptied before the parent so clearing the parent leaves no related
            ' rows behind.
            dr.ChildTable.Clear()
        Next
        ' The batchId was read above before this Clear, which discards the processed row. CStr
        ' throws InvalidCastException if that batchId is DBNull.
        Jdt.Clear()

        'now set the batchId in the batch tickets ticket
        newRow = Jdt.NewRow
        newRow.BeginEdit()
        With newRow
            .Item("userId") = userId
            ' Uses local time, DateTime.Now.
            .Item("lstEditDt") = DateTime.Now
            .Item("batchId") = batchId
        End With
        newRow.EndEdit()
        Jdt.Rows.Add(newRow)
        src.FlushDT("MIPIBH")
        ' Update sends the second row. On errors the pending changes stay in src.DS for the caller
        ' to inspect.
        src.Update()
        If src.ErrorTable.Rows.Count = 0 Then
            src.DS.AcceptChanges()
        End If

        Return src
    End Function

#End Region

#Region "GetCLSHelper"

    ''' <summary>
    ''' This helper method is so the variables created for Get/GetNext... don't take up so many lines.
    ''' </summary>
    ''' <param name="tableName"></param>
    ''' <param name="isReadOnly"></param>
    ''' <param name="pageSize"></param>
    ''' <returns>A configured MyStructureClass for Get/GetNext/GetPrevious/GetLast</returns>
    ''' <remarks></remarks>
    Public Function GetCl(tableName As String, Optional isReadOnly As Boolean = True, Optional pageSize As Integer = -1) As IxviLor.Client.MISourceComponent.MyStructureClass
        ' Returns a configured structure, by default read-only with page size -1, the same
        ' settings the routines above assign by hand.
        Return New IxviLor.Client.MISourceComponent.MyStructureClass With {.TableName = tableName, .IsReadOnly = isReadOnly, .PageSize = pageSize}
    End Function

#End Region

#Region "CreateSLT"
    ''' <summary>
    ''' Creates a lot header row in MISLNH. With no lotID, an itemId-only row is processed first and
    ''' the generated lotId is taken from the last row. Then a full row is written with itemId,
    ''' lotId, seqNo set from dataTrnQty, expiry (a fixed placeholder when none is given),
    ''' description and custom fields, and saved with Update. DBNull expireDate values are then
    ''' filled and a second Update runs if no errors were recorded.
    ''' </summary>
    Public Function CreateSLT(ByVal dataItemId As String, _
                    ByVal dataTrnQty As Decimal, _
                    ByVal lotID As String, _
            Optional ByVal expireDate As Date? = Nothing, _
            Optional ByVal description As String = "", _
            Optional ByVal customFields As Dictionary(Of String, Object) = Nothing) As MISourceComponent

        Dim src As New MISourceComponent
        Dim destinationTableName As String = "MISLNH"

        'load in the MISLNH structure and create a dataset 
        Dim lst As New MyStructureClass
        lst.TableName = destinationTableName
        lst.IsReadOnly = True
        lst.PageSize = 1
        src.ListCollection.Add(lst)
        src.CreateDataSet(False, False)

        'Reset the page size so that we read everything between updates
        lst.PageSize = -1

        'this is the main dataset for the update calls here
        Dim ds = src.DS

        'Create the parent
        'b) set the header values (may not be needed)
        ds.Tables(destinationTableName).Clear()
        Dim lnTable As DataTable = ds.Tables("MISLNH")
        Dim parentRow As DataRow

        ' Both Nothing and "" trigger generation of a new lot id.
        If String.IsNullOrEmpty(lotID) Then
            'if the lotID is empty then create a new LotID numbered by the next lot sequence number
            parentRow = lnTable.NewRow
            parentRow.BeginEdit()
            parentRow.Item("itemId") = dataItemId
            parentRow.EndEdit()
            lnTable.Rows.Add(parentRow)

            'Now Flush the table to the database so we can get a lotId
            src.FlushDT("MISLNH")

            '2. Process the table.  The result of this call
            'is that we are going to run a command that will
            'update the header and commit the changes to the 
            'network interface
            src.ProcessTable("MISLNH", 0, True, False, Nothing)

            ' CStr throws InvalidCastException if ProcessTable left lotId as DBNull.
            lotID = CStr(lnTable.Rows(lnTable.Rows.Count - 1).Item("lotId"))

            'Clear the table
            For Each dr As DataRelation In lnTable.ChildRelations
                ' Children are cleared before the parent, as in CreatePIBH, so the table is empty
                ' before the real header row is added.
                dr.ChildTable.Clear()
            Next
            lnTable.Clear()

        End If


        'Create the expiration date using 12/31/2099 as the 'No Expiration Date' placeholder date
        ' otherwise just assign the expiration date as it was sent.
        Dim expireDateCol = If(expireDate.HasValue, expireDate.GetValueOrDefault(), New Date(2099, 12, 31))

        parentRow = lnTable.NewRow
        parentRow.BeginEdit()
        parentRow.Item("itemId") = dataItemId
        parentRow.Item("lotId") = lotID
        parentRow.Item("seqNo") = dataTrnQty
        parentRow.Item("expireDt") = expireDateCol
        ' A Nothing description becomes "".
        parentRow.Item("descr") = If(description, "")

        If (customFields IsNot Nothing) Then
            'set all custom fields
            For Each kvp As KeyValuePair(Of String, Object) In customFields.ToList()
                ' Keys must be MISLNH column names. An unknown key makes the DataRow indexer throw
                ' ArgumentException after the row is already mid-edit. Values are stored
                ' unconverted.
                parentRow.Item(kvp.Key) = kvp.Value
            Next
        End If

        parentRow.EndEdit()
        lnTable.Rows.Add(parentRow)

        'Now Flush the table to the database
        src.FlushDT("MISLNH")

        ' The first Update runs before the expiry pass below, so that pass works on the rows as
        ' they stand after it.
        src.Update()

        'Before we update, we need to properly set the expire date otherwise it will not be updated
        'therefore we need the expiration date be set to 12/31/2099 if it is null.
        'Since this is a read only table, we need to alter the DataTable directly!
        For Each dr As DataRow In lnTable.Rows
            If IsDBNull(dr("expireDate")) Then
                dr.BeginEdit()
                ' Every row still holding DBNull in expireDate gets the placeholder as an ISO date
                ' string.
                dr("expireDate") = IxviLor.Globals.MIGlobalUtils.ConvertToISODateString(New Date(2099, 12, 31), True)
                dr.EndEdit()
            End If
        Next

        ' The second Update and AcceptChanges run only when no errors were recorded. Otherwise
        ' edits stay pending on the returned component.
        If src.ErrorTable.Rows.Count = 0 Then
            src.Update()
            src.DS.AcceptChanges()
        End If

        Return src
    End Function

#End Region

#Region "readnext, read previous, read last"
    ''' <summary>
    ''' Registers the result tables for a paged read: resultTables as a comma list, or just
    ''' tableName when it is "". Each table is created with page size 1 and reset to -1 afterwards.
    ''' Example: tableName "MISLNH" and resultTables "MISLNH,MISLTH" add both, and only MISLNH gets
    ''' joinFields. Names are not trimmed, and a list that leaves out tableName does not register it
    ''' here.
    ''' </summary>
    Private Shared Sub AddResultTables(ByVal tableName As String,
                                       ByVal resultTables As String,
                                       ByRef src As IxviLor.Client.MISourceComponent.MISourceComponent,
                                       Optional ByVal joinFields As String = "")
        'key off of "" original table only result ( that is if no other table is specified via resultTables)
        Dim resultTablesInUse As String = resultTables
        If resultTablesInUse = "" Then
            resultTablesInUse = tableName
        End If

        'setup  list of tables to be added to the dataset and contained in resultTables
        Dim tableNames() As String = resultTablesInUse.Split(","c)

        'The resultTables string can contain multiple table names separated by commmas
        For Each resTable In tableNames
            'Add the additional desired table to the MISourceComponent structure
            Dim resStruct As New IxviLor.Client.MISourceComponent.MyStructureClass

            resStruct.TableName = resTable
            resStruct.IsReadOnly = True
            resStruct.PageSize = 1

            ' Case-sensitive match; joinFields is set only on the structure whose name equals
            ' tableName.
            If resTable = tableName AndAlso (Not String.IsNullOrEmpty(joinFields)) Then
                resStruct.ImplicitList = joinFields
            End If

            src.ListCollection.Add(resStruct)
            'Create the data table for the new structure
            src.CreateDataSet(True, False)
            resStruct.PageSize = -1

        Next
    End Sub

    ''' <summary>
    ''' Pages forward from keyValue: registers the result tables, calls GetNext, adds unbound column
    ''' data, then optionally swaps in a formatted copy. pageSize, filter and repLastLine pass
    ''' straight to GetNext.
    ''' </summary>
    Public Function ReadNext(tableName As String,
                             keyValue As Object(),
                             Optional pageSize As Integer = 0,
                             Optional filter As String = Nothing,
                             Optional repLastLine As Boolean = True,
                             Optional resultTables As String = "",
                             Optional joinFields As String = "",
                            Optional ByVal formatting As DataTableFormatting = Nothing) As IxviLor.Client.MISourceComponent.MISourceComponent
        Dim src As New IxviLor.Client.MISourceComponent.MISourceComponent


        'add tables to the dataset if they were requested via resultTables
        AddResultTables(tableName, resultTables, src, joinFields)

        'Retreive the requested table
        src.GetNext(tableName, keyValue, pageSize, filter, repLastLine)

        ' Unbound columns are added before formatting, so the formatted copy is built from a table
        ' that already has them.
        Me.standardTableDefs.AddUnboundColumnData(src, tableName)

        ' The formatted table replaces the original in src.DS; the caller finds it through the
        ' same tableName that formattedDataTable receives.
        If Not formatting Is Nothing Then
            'Get the original table
            Dim oldDataTable = src.DS.Tables(tableName)
            'Remove the original table
            src.DS.Tables.Remove(tableName)
            'Add the formatted table
            src.DS.Tables.Add(formattedDataTable(oldDataTable, tableName, formatting))
        End If

        Return src

    End Function


    ''' <summary>
    ''' Same pipeline as ReadNext, but pages backward from keyValue with GetPrevious.
    ''' </summary>
    Public Function ReadPrevious(tableName As String,
                                 keyValue As Object(),
                                 Optional pageSize As Integer = 0,
                                 Optional filter As String = Nothing,
                                 Optional repLastLine As Boolean = True,
                                 Optional resultTables As String = "",
                                 Optional joinFields As String = "",
                            Optional ByVal formatting As DataTableFormatting = Nothing) As IxviLor.Client.MISourceComponent.MISourceComponent


        Dim src As New IxviLor.Client.MISourceComponent.MISourceComponent
        'add tables to the dataset if they were requested via resultTables
        AddResultTables(tableName, resultTables, src, joinFields)

        ' Arguments pass straight through, so page size and filter behave the same as in ReadNext.
        src.GetPrevious(tableName, keyValue, pageSize, filter, repLastLine)

        Me.standardTableDefs.AddUnboundColumnData(src, tableName)

        If Not formatting Is Nothing Then
            'Get the original table
            Dim oldDataTable = src.DS.Tables(tableName)
            'Remove the original table
            src.DS.Tables.Remove(tableName)
            'Add the formatted table
            src.DS.Tables.Add(formattedDataTable(oldDataTable, tableName, formatting))
        End If

        Return src

    End Function

    ''' <summary>
    ''' Same pipeline without a starting key: GetLast reads the final page of tableName, and there
    ''' is no repLastLine option.
    ''' </summary>
    Public Function ReadLast(tableName As String,
                             Optional pageSize As Integer = 0,
                             Optional filter As String = Nothing,
                             Optional resultTables As String = "",
                             Optional joinFields As String = "",
                            Optional ByVal formatting As DataTableFormatting = Nothing) As IxviLor.Client.MISourceComponent.MISourceComponent

        Dim src As New IxviLor.Client.MISourceComponent.MISourceComponent

        'add tables to the dataset if they were requested via resultTables
        AddResultTables(tableName, resultTables, src, joinFields)
        src.GetLast(tableName, pageSize, filter)

        ' As in the other reads, unbound data is attached before any formatting replaces the
        ' table.
        Me.standardTableDefs.AddUnboundColumnData(src, tableName)

        If Not formatting Is Nothing Then
            'Get the original table
            Dim oldDataTable = src.DS.Tables(tableName)
            'Remove the original table
            src.DS.Tables.Remove(tableName)
            'Add the formatted table
            src.DS.Tables.Add(formattedDataTable(oldDataTable, tableName, formatting))
        End If

        Return src

    End Function

#End Region

End Class
