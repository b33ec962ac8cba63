Imports Microsoft.VisualBasic
Imports System.Data
Imports CalmeRia.SimplyData
Imports IxviLor.ClientGlobals
Imports IxviLor.SharedGlobals.GVar
Imports IxviLor.ClientGlobals.ClnGlobals
Imports MIUIBase.MIUIUtils

Imports System.Threading


Partial Public Class LorsaNix
    Inherits CalmeRia.MIAccountingInterface

    'Simply Data Connection is made using two parts: the pDataConn object from the SimplyData.dll
    'assembly, and the integer iDBLink from the plugin's C++ implementation.  The iDBLink
    'is required for all calls to make DB calls: open or create DB, open or create table,
    'do selects, updates, and inserts.  Closing the DB connection should occur automatically,
    'but close record locks does not, and must be done in both this wrapper directly and in all 
    'C++ callers

    'Private to the sample object: a buffer and generic record length integer that will be the 
    'required workhorse of a generic record normally kept in a structure in C++ implementation

#Region "Initial Simply Source"

#Region "Abstract function overrides to develop Simply Connector"

#Region "Essential First Steps"


    ''' <summary>
    ''' Sales orders are not shown from this connector. The call only shows an informational
    ''' message, and the id and lineNum arguments are ignored.
    ''' </summary>
    Public Overrides Sub DisplaySalesOrder(ByVal id As String, Optional ByVal lineNum As Integer = 0)
        MessageBox.Show(rmLocal.GetString("noSODisplay"), "", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub
    ''' <summary>
    ''' Turns an item name into the single string kept for a line item. The format is the record
    ''' id and the name joined by a pipe, so id 17 for "WIDGET" gives "17|WIDGET". An empty
    ''' string means the item was not found.
    ''' </summary>
    Public Overrides Function ParseSalesItemRef(ByVal itemName As String, Optional ByVal displayErrors As Boolean = True) As String
        'compose multi-value into single string value for storing in LineItems table (location index, record number)
        If Not Me.IsLoggedOn Then LogOn(True, False)

        ' Looks up the item through GetSalesItem, after logging on above if no session was
        ' open.
        Dim row As DataRow = Me.GetSalesItem(itemName)

        If row Is Nothing Then
            ' When displayErrors is False, a missing item gives an empty string with no
            ' message. Callers must treat "" as not found either way.
            If displayErrors = False Then Return ""

            MessageBox.Show(IxviLor.ClientGlobals.MIUtils.MessageReplace(rmLocal, "ssaItemNotFound2", _
                                itemName), "", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return ""
        Else
            ' The pipe-joined value puts the lId column first and the item name after it, so a
            ' reader of the stored value can split on the first pipe.
            Return row("lId") & "|" & itemName
        End If

    End Function
    ''' <summary>
    ''' Works out a vendor's due date and a readable terms text from the vendor's discount and
    ''' net-day fields. If the vendor is missing or an error occurs, the date stays txnDate and
    ''' termsDesc is left as the caller passed it. Errors are added to errTable, not thrown.
    ''' </summary>
    Public Overrides Function GetInvoiceDueDate(ByVal vendorName As String, ByVal txnDate As Date, _
            ByRef termsDesc As String) As Date
        Dim retVal As Date = txnDate
        ' Tracks whether this call opened the session. Only a session opened here is closed at
        ' the end, so a caller that was already logged on stays logged on.
        Dim blnDidLogon As Boolean = False
        If Not Me.IsLoggedOn Then
            If Not Me.LogOn(False, False) Then Return retVal
            blnDidLogon = True
        End If
        Try
            ' Looks the vendor up by name using key 1 of tVendor through the Hashtable
            ' overload of ReadRecord. That overload writes each entry into the buffer by field
            ' name.
            Dim filter As New Hashtable
            filter.Add("sName", vendorName)
            Dim row As DataRow = Me.ReadRecord("tVendor", filter, 1)
            If row Is Nothing Then
                ' No vendor row means no terms to describe. Exit Try leaves retVal at txnDate
                ' and termsDesc unchanged.
                Exit Try
            End If
            Dim desc As String = ""
            ' A discount exists only when fDiscPay is nonzero. For example, fDiscPay 2 and
            ' nDiscDay 10 start the text as "2 % 10 Days".
            If row("fDiscPay") <> 0D Then
                desc = CType(row("fDiscPay"), Double).ToString
                desc &= " % " & CType(row("nDiscDay"), Short).ToString & " Days"
            End If
            ' Adds the net term, joined with " OR " after a discount. With nNetDay 30 the full
            ' text becomes "2 % 10 Days OR Net 30 Days"; with no discount it is just "Net 30
            ' Days".
            If row("nNetDay") > 0 Then
                If desc.Length > 0 Then desc &= " OR "
                desc &= "Net " & CType(row("nNetDay"), Short).ToString & " Days"
            End If
            ' With neither a discount nor net days the text says payment is due on the invoice
            ' date. The date added below is then zero days.
            If desc.Length = 0 Then desc = "Due By Invoice Date"
            termsDesc = desc
            ' The due date always uses the net days and ignores the discount days. Net 30 on a
            ' transaction dated the 1st gives the 31st.
            retVal = txnDate.AddDays(CType(row("nNetDay"), Double))
        Catch ex As Exception
            Dim errPrefix As String = rmLocal.GetString("ssaErrPrefix")
            Dim errMessage As String = errPrefix & ex.Message
            ' Any failure while reading or formatting the vendor fields is logged with the
            ' localized prefix, and the method still returns retVal.
            InsertErrRow(errTable, 0, "", errMessage, 0, "", "", False)
        End Try

        If blnDidLogon Then Me.LogOff(False)

        Return retVal


    End Function


#End Region

#End Region

#End Region

#Region "Database connectivity sub functions which encapsulate calls to Simply Data for specific tasks"
    'As noted earlier, all calls to Simply Data go to SimplyData.dll assembly, which calls a C++ 
    'dll to run the actual database API calls.  

    'The four balance Callbacks (ReadAllRecords, ReadAllChildRecords, FetchRecord, FetchRecords) iare recordset  
    'functions which integrate a call to the pDataConn parseBuffer function which extracts the elements 
    'from the returned Simply Data record and places that in a Datarow in the specified DataTable and finally 
    'returns the Datarow to the Callback function

    'The other two, ReadRecord and UpdateRecord are used to grab an entire Simply record by a key
    'and update that record with selected field names and values

    'To avoid duplication of Lookup Table initialization code the record loop code core structure common
    'to the four balance code callbacks is stripped out. 

    'Honestly now, in general these code snippets are just stripped out of one of the callnacks to make them 
    'individual reserved sub functions.


    'Basic call to open a table, filter its in some way, and read records filling a dataset
    Friend Sub ReadAllRecords(ByVal tableName As String, ByVal clearTable As Boolean)

        ' Each record is read into a fixed 4000-byte buffer. It is reused and zeroed on every
        ' pass so bytes from a longer earlier record never reach the parser.
        Dim bufferSize As Integer = 4000
        Dim wRet As Short
        Dim iRecord, iNumRecs As Integer
        Dim bIsFirstRec As Boolean
        Dim pRecord(bufferSize - 1) As Byte

        ClearErrors()
        iRecord = 0
        ' The record count comes from a separate open and close of the same table in
        ' GetNumRecords. It sets how many times the loop below runs, and a count of 0 means
        ' the loop body never runs.
        iNumRecs = GetNumRecords(iDBLink, tableName)
        bIsFirstRec = True

        'make sure a DataTable with the specified name exists in DataSet
        If dataDS.Tables(tableName) Is Nothing Then CreateDataTable(tableName)
        ' With clearTable False, new rows are appended to rows already in the DataTable, so a
        ' repeated call can hold the same record twice.
        If clearTable Then dataDS.Tables(tableName).Clear()

        Dim wTableType As Short
        ' Opening the table yields wTableType, the handle every later call in this method
        ' uses. The table is always closed on that handle once the loop ends.
        wRet = wSDBOpenTable(iDBLink, tableName, 1, wTableType)
        If wRet = DBS_SUCCESS Then        'OK open table
            For i As Integer = 0 To iNumRecs - 1
                'clear record
                Array.Clear(pRecord, 0, bufferSize)

                ' The first pass positions the cursor with GetSetFWD; every later pass steps
                ' forward with GetNextRecord from that position.
                If bIsFirstRec Then
                    'set GetSetFWD key to record ID
                    Dim myByte() As Byte
                    ' The record id in iRecord (always 0 here) is written as four bytes at the
                    ' start of the buffer. That is the key GetSetFWD starts from.
                    myByte = BitConverter.GetBytes(iRecord)
                    SimplyData.Item.SetBytes(pRecord, myByte, 0, 4)


                    'if number of rec
                    If iNumRecs > 32767 Then
                        ' The count argument is a Short, and CShort on a value above 32767
                        ' would throw an OverflowException. Large tables therefore pass 0
                        ' here.
                        wRet = wSDBGetSetFWD(iDBLink, wTableType, 0, pRecord, 0, 0, False)
                    Else
                        wRet = wSDBGetSetFWD(iDBLink, wTableType, 0, pRecord, 0, CShort(iNumRecs), False)
                    End If


                    ' Clearing the flag makes the next pass use GetNextRecord instead of
                    ' positioning the cursor again.
                    bIsFirstRec = False
                Else
                    'get next record
                    wRet = wSDBGetNextRecord(iDBLink, wTableType, pRecord, False)
                End If

                'process record
                If wRet = DBS_SUCCESS Then
                    ' AddRecordToDS parses the buffer into a new row of the named DataTable.
                    AddRecordToDS(tableName, pRecord, 0)
                Else
                    ' The first failed read stops the loop. Rows already added stay in the
                    ' DataTable, so a caller sees a partial table plus an error row.
                    InsertErrRow(errTable, 0, "", "Error " & wRet.ToString & " reading " & tableName & " in Simply!", 0, "", "", False)
                    Exit For
                End If
            Next

            'close DB (but maybe not DBLink)
            wSDBCloseTable(iDBLink, wTableType)
        Else                    'Can't Open Table
            ' An open failure logs the package's status code and leaves the DataTable as it
            ' was after the optional clear.
            InsertErrRow(errTable, 0, "", "Error " & wRet.ToString & " opening " & tableName & " in Simply!", 0, "", "", False)
        End If
    End Sub

    'Basic call to open a table, filter its in some way, and read records filling a dataset
    Friend Sub ReadAllChildRecords(ByVal tableName As String, ByVal parentKeys As Hashtable, ByVal clearTable As Boolean)

        ' Same fixed 4000-byte buffer scheme as ReadAllRecords, but the loop ends on a status
        ' code instead of a known record count.
        Dim bufferSize As Integer = 4000
        Dim wRet As Short
        Dim bIsFirstRec As Boolean
        Dim pRecord(bufferSize - 1) As Byte

        ' Clears the error list first, so errTable after this call holds only errors from this
        ' read.
        ClearErrors()

        bIsFirstRec = True

        'make sure a DataTable with the specified name exists in DataSet
        If dataDS.Tables(tableName) Is Nothing Then CreateDataTable(tableName)
        ' As in ReadAllRecords, clearTable False appends the children to any rows already
        ' loaded.
        If clearTable Then dataDS.Tables(tableName).Clear()

        Dim wTableType As Short
        wRet = wSDBOpenTable(iDBLink, tableName, 1, wTableType)
        If wRet = DBS_SUCCESS Then        'OK open table
            ' The Do loop runs until a read returns nonzero. The end of the child group shows
            ' up as a not-found status, not as a count.
            Do
                'clear record
                Array.Clear(pRecord, 0, bufferSize)

                If bIsFirstRec Then
                    'set GetSetFWD key(s) to parent record ID(s)
                    For Each key As String In parentKeys.Keys
                        ' Each parent key is written into the buffer at its field's place by
                        ' name through SetBufValue. GetSetFWD then starts at the first record
                        ' matching those parent values.
                        SetBufValue(tableName, key, pRecord, parentKeys.Item(key))
                    Next

                    'if number of rec
                    If parentKeys.Count > 32767 Then
                        wRet = wSDBGetSetFWD(iDBLink, wTableType, 0, pRecord, 0, 0, False)
                    Else
                        ' Here the count passed is the number of key fields set in the buffer,
                        ' not a record count.
                        wRet = wSDBGetSetFWD(iDBLink, wTableType, 0, pRecord, CShort(parentKeys.Count), 0, False)
                    End If

                    ' Later passes read onward with GetNextRecord.
                    bIsFirstRec = False
                Else
                    'get next record
                    wRet = wSDBGetNextRecord(iDBLink, wTableType, pRecord, False)
                End If

                'process record
                If wRet = DBS_SUCCESS Then
                    ' Each child found becomes a row. A nonzero status ends the loop through
                    ' the Until test.
                    AddRecordToDS(tableName, pRecord, 0)
                ElseIf wRet <> 122 Then
                    'not an error (GETRECNOTFOUND = 122) if last child record
                    InsertErrRow(errTable, 0, "", "Error " & wRet.ToString & " reading " & tableName & " in Simply!", 0, "", "", False)
                    ' Exit Do stops reading on any status other than the quiet end-of-children
                    ' code. Rows read before the failure stay in the DataTable.
                    Exit Do
                End If
            Loop Until wRet <> DBS_SUCCESS

            'close DB (but maybe not DBLink)
            wSDBCloseTable(iDBLink, wTableType)
        Else                    'Can't Open Table
            ' Open failures are logged with the status code, and no rows are added.
            InsertErrRow(errTable, 0, "", "Error " & wRet.ToString & " opening " & tableName & " in Simply!", 0, "", "", False)
        End If
    End Sub


    'Basic call to open a table, filter its in some way, and read records filling a dataset and table
    Friend Function FetchRecord(ByVal tableName As String, ByVal filter As String, ByVal ascending As Boolean) As DataRow

        ' Sets the default result so every early exit returns Nothing.
        FetchRecord = Nothing

        Dim bufferSize As Integer = 4000
        ' wFetchCount receives how many records the fetch actually placed in the buffer.
        Dim wRet, wFetchCount As Short

        Dim pRecord(bufferSize - 1) As Byte

        'make sure a DataTable with the specified name exists in DataSet
        If dataDS.Tables(tableName) Is Nothing Then CreateDataTable(tableName)

        Dim wTableType As Short
        ' The DataTable is not cleared here, so each fetched row is appended to whatever that
        ' table already holds.
        wRet = wSDBOpenTable(iDBLink, tableName, 1, wTableType)
        If wRet = DBS_SUCCESS Then        'OK open table
            'clear record
            Array.Clear(pRecord, 0, bufferSize)

            'select records
            wRet = wSDBSelectRecords(iDBLink, wTableType, filter, 0, ascending)
            ' Status 119 means the filter matched nothing. It returns Nothing without an error
            ' row, so callers cannot tell it apart from a logged failure except through
            ' errTable.
            If wRet = 119 Then            'GETNOREC
                wSDBCloseTable(iDBLink, wTableType)
                Return Nothing
            ElseIf wRet <> DBS_SUCCESS Then
                InsertErrRow(errTable, 0, "", "Error " & wRet.ToString & " setting filter for " & tableName & " in Simply!", 0, "", "", False)
                wSDBCloseTable(iDBLink, wTableType)
                ' Exit Function returns the Nothing set at the start, after the table has been
                ' closed.
                Exit Function 'oops
            End If

            'fetch record
            wRet = wSDBFetchRecord(iDBLink, wTableType, pRecord, 1, wFetchCount)
            ' The fetch asks for one record only, so at most the first match under the chosen
            ' sort order (ascending or descending) is returned.
            If wRet = 119 Then            'GETNOREC
                wSDBCloseTable(iDBLink, wTableType)
                Return Nothing
            ElseIf wRet <> DBS_SUCCESS Then
                InsertErrRow(errTable, 0, "", "Error " & wRet.ToString & " setting filter for " & tableName & " in Simply!", 0, "", "", False)
                wSDBCloseTable(iDBLink, wTableType)
                Return Nothing
            End If

            ' pRecordDt stays Nothing unless a record was both fetched and parsed.
            Dim pRecordDt As DataRow = Nothing
            If wRet = DBS_SUCCESS AndAlso wFetchCount > 0 Then
                'process record
                pRecordDt = AddRecordToDS(tableName, pRecord, 0)
            ElseIf wRet <> 119 Then
                InsertErrRow(errTable, 0, "", "Error " & wRet.ToString & " reading " & tableName & " in Simply!", 0, "", "", False)
            End If

            'close DB (but maybe not DBLink)
            wSDBCloseTable(iDBLink, wTableType)
            ' The row returned is the one just added, and it also stays in dataDS.
            Return pRecordDt
        Else                    'Can't Open Table
            InsertErrRow(errTable, 0, "", "Error " & wRet.ToString & " opening " & tableName & " in Simply!", 0, "", "", False)
            Return Nothing
        End If
    End Function

    'Basic call to open a table with a query, and read records filling a dataset and table
    Friend Function FetchRecord(ByVal tableName As String, ByVal sqlStatement As String) As DataRow

        ' This overload selects with a caller-supplied SQL statement instead of a filter and
        ' sort order. Otherwise it works like the filter version: one record, appended to the
        ' DataTable, with Nothing on no match or failure.
        FetchRecord = Nothing

        Dim bufferSize As Integer = 4000
        Dim wRet, wFetchCount As Short

        Dim pRecord(bufferSize - 1) As Byte

        'make sure a DataTable with the specified name exists in DataSet
        If dataDS.Tables(tableName) Is Nothing Then CreateDataTable(tableName)

        Dim wTableType As Short
        ' The table is opened first to obtain wTableType, which the SQL select and the fetch
        ' below both use.
        wRet = wSDBOpenTable(iDBLink, tableName, 1, wTableType)
        If wRet = DBS_SUCCESS Then        'OK open table
            'clear record
            Array.Clear(pRecord, 0, bufferSize)

            'select records
            wRet = wSDBExecSelectSQL(iDBLink, sqlStatement, wTableType)
            ' A statement that matches nothing gives 119. That is a quiet Nothing, as in the
            ' filter overload.
            If wRet = 119 Then            'GETNOREC
                wSDBCloseTable(iDBLink, wTableType)
                Return Nothing
            ElseIf wRet <> DBS_SUCCESS Then
                InsertErrRow(errTable, 0, "", "Error " & wRet.ToString & " setting filter for " & tableName & " in Simply!", 0, "", "", False)
                wSDBCloseTable(iDBLink, wTableType)
                ' Errors from the SQL step are logged with the same "setting filter" wording
                ' as the filter overload.
                Exit Function 'oops
            End If

            'fetch record
            wRet = wSDBFetchRecord(iDBLink, wTableType, pRecord, 1, wFetchCount)
            ' Again only one record is fetched, so a statement matching several records yields
            ' only the first.
            If wRet = 119 Then            'GETNOREC
                wSDBCloseTable(iDBLink, wTableType)
                Return Nothing
            ElseIf wRet <> DBS_SUCCESS Then
                InsertErrRow(errTable, 0, "", "Error " & wRet.ToString & " setting filter for " & tableName & " in Simply!", 0, "", "", False)
                wSDBCloseTable(iDBLink, wTableType)
                Return Nothing
            End If

            Dim pRecordDt As DataRow = Nothing
            If wRet = DBS_SUCCESS AndAlso wFetchCount > 0 Then
                'process record
                pRecordDt = AddRecordToDS(tableName, pRecord, 0)
            ElseIf wRet <> 119 Then
                InsertErrRow(errTable, 0, "", "Error " & wRet.ToString & " reading " & tableName & " in Simply!", 0, "", "", False)
            End If

            'close DB (but maybe not DBLink)
            wSDBCloseTable(iDBLink, wTableType)
            ' Returns the parsed row, which also stays in the DataTable.
            Return pRecordDt
        Else                    'Can't Open Table
            ' Open failures are logged, and Nothing is returned.
            InsertErrRow(errTable, 0, "", "Error " & wRet.ToString & " opening " & tableName & " in Simply!", 0, "", "", False)
            Return Nothing
        End If
    End Function

    'Basic call to open a table, filter its in some way, and fetch a group of records filling a table
    Friend Sub FetchRecords(ByVal tableName As String, ByVal filter As String, ByVal numToFetch As Integer)

        ' numFetched receives how many records the package placed in the buffer. It can be
        ' fewer than numToFetch.
        Dim numFetched As Short
        Dim wRet As Short

        ' The buffer is sized from the table's record size times numToFetch so that many
        ' records fit back to back in one fetch.
        Dim pRecord(GetRecordSize(tableName) * numToFetch) As Byte

        'make sure a DataTable with the specified name exists in DataSet
        If dataDS.Tables(tableName) Is Nothing Then CreateDataTable(tableName)

        Dim wTableType As Short
        wRet = wSDBOpenTable(iDBLink, tableName, 1, wTableType)
        If wRet = DBS_SUCCESS Then        'OK open table
            'clear record
            Array.Clear(pRecord, 0, pRecord.Length)

            'select records
            wRet = wSDBSelectRecords(iDBLink, wTableType, filter, 0, True)
            If wRet = 119 Then            'GETNOREC
                wSDBCloseTable(iDBLink, wTableType)
                ' No match leaves the DataTable untouched and logs nothing.
                Exit Sub
            ElseIf wRet <> DBS_SUCCESS Then
                InsertErrRow(errTable, 0, "", "Error " & wRet.ToString & " setting filter for " & tableName & " in Simply!", 0, "", "", False)
                wSDBCloseTable(iDBLink, wTableType)
                Exit Sub
            End If

            'get first record and set key for GetSetFWD
            wRet = wSDBFetchRecord(iDBLink, wTableType, pRecord, numToFetch, numFetched)
            If wRet = DBS_SUCCESS AndAlso numFetched > 0 Then
                For i As Integer = 0 To numFetched - 1
                    ' Passing index i makes AddRecordToDS parse the i-th record in the buffer,
                    ' so each fetched record becomes its own row.
                    AddRecordToDS(tableName, pRecord, i)
                Next
            ElseIf wRet <> 119 Then
                InsertErrRow(errTable, 0, "", "Error " & wRet.ToString & " reading " & tableName & " in Simply!", 0, "", "", False)
            End If

            'close DB (but maybe not DBLink)
            wSDBCloseTable(iDBLink, wTableType)
        Else                    'Can't Open Table
            ' Open failures are logged, and nothing is added.
            InsertErrRow(errTable, 0, "", "Error " & wRet.ToString & " opening " & tableName & " in Simply!", 0, "", "", False)
        End If
    End Sub

    'Basic call to open a table, filter its in some way, and returns a single record
    Friend Function ReadRecord(ByVal tableName As String, ByVal keys() As Integer) As DataRow
        ' Reads one record by one or two integer keys using key index 0. It returns the parsed
        ' row, or Nothing when the table will not open or the key is not found.
        Dim bufferSize As Integer = 4000
        Dim myByte() As Byte
        Dim pRecord(bufferSize - 1) As Byte
        Dim wRet As Short
        Dim wTableType As Short

        'make sure a DataTable with the specified name exists in DataSet
        If dataDS.Tables(tableName) Is Nothing Then
            CreateDataTable(tableName)
        Else
            ' Clearing an existing table means the returned row is the only row left in that
            ' DataTable after the call.
            dataDS.Tables(tableName).Clear()
        End If

        'open table
        wRet = wSDBOpenTable(iDBLink, tableName, 1, wTableType)
        If wRet = DBS_SUCCESS Then
            'initialize keys
            Array.Clear(pRecord, 0, bufferSize)
            ' The first key goes into bytes 0-3 in the machine's byte order through
            ' BitConverter. An empty keys array throws here, since keys(0) is read without a
            ' check.
            myByte = BitConverter.GetBytes(keys(0))
            SimplyData.Item.SetBytes(pRecord, myByte, 0, 4)
            ' Only one or two keys are used. The second goes into bytes 4-7, and any further
            ' elements are ignored.
            If keys.Length = 2 Then
                myByte = BitConverter.GetBytes(keys(1))
                SimplyData.Item.SetBytes(pRecord, myByte, 4, 4)
            End If

            ' Starts the result as Nothing so a not-found or failed read returns no row.
            ReadRecord = Nothing
            ' GetRecord with key index 0 fills the buffer with the whole record whose key
            ' bytes match.
            wRet = wSDBGetRecord(iDBLink, wTableType, 0, pRecord)
            If wRet = DBS_SUCCESS Then
                ReadRecord = AddRecordToDS(tableName, pRecord, 0)
            ElseIf wRet <> 119 Then
                InsertErrRow(errTable, 0, "", "Error " & wRet.ToString & " reading " & tableName & " in Simply!", 0, "", "", False)
            End If
            wSDBCloseTable(iDBLink, wTableType)
        Else
            ' An open failure returns Nothing without adding an error row.
            Return Nothing
        End If
    End Function

    'Basic call to open a table, filter its in some way, and returns a single record
    Friend Function ReadRecord(ByVal tableName As String, ByVal fieldValues As Hashtable, _
            ByVal wKey As Short) As DataRow
        ' Reads one record by named field values on the key index wKey. GetInvoiceDueDate, for
        ' example, looks up a vendor by sName on key 1.
        Dim bufferSize As Integer = 4000
        Dim pRecord(bufferSize - 1) As Byte
        Dim wRet As Short
        Dim wTableType As Short

        'make sure a DataTable with the specified name exists in DataSet
        If dataDS.Tables(tableName) Is Nothing Then
            CreateDataTable(tableName)
        Else
            ' The DataTable is emptied first, as in the integer-key overload, so it holds at
            ' most the one row read.
            dataDS.Tables(tableName).Clear()
        End If

        'open table
        wRet = wSDBOpenTable(iDBLink, tableName, 1, wTableType)
        If wRet = DBS_SUCCESS Then
            'initialize keys
            Array.Clear(pRecord, 0, 4000)
            For Each key As String In fieldValues.Keys
                ' Each Hashtable entry is written into its named field in the zeroed buffer.
                ' Fields not listed stay zero for the key search.
                SetBufValue(tableName, key, pRecord, fieldValues.Item(key))
            Next

            ReadRecord = Nothing
            ' wKey picks which of the table's keys the filled fields are matched against.
            wRet = wSDBGetRecord(iDBLink, wTableType, wKey, pRecord)
            If wRet = DBS_SUCCESS Then
                ReadRecord = AddRecordToDS(tableName, pRecord, 0)
            ElseIf wRet <> 119 Then
                ' Not-found (119) returns Nothing quietly. Other statuses are logged and also
                ' return Nothing.
                InsertErrRow(errTable, 0, "", "Error " & wRet.ToString & " reading " & tableName & " in Simply!", 0, "", "", False)
            End If
            wSDBCloseTable(iDBLink, wTableType)
        Else
            ' As in the other overload, an open failure returns Nothing and logs nothing.
            Return Nothing
        End If
    End Function

    'Basic call to open a table, filter its in some way, set a record value, and update the record.
    'called in ImportItems and ImportVendors.
    Friend Function ReadAndUpdateRecord(ByVal tableName As String, ByVal keys() As Integer, ByVal fieldVals As Hashtable) As Boolean

        ' retVal becomes False when the open, the lock-read or the update fails. The method returns
        ' whatever it holds once the table is closed.
        Dim retVal As Boolean = True
        Dim bufferSize As Integer = 4000
        Dim wRet As Short
        Dim wTableType As Short
        ' The buffer first carries the key, then the whole locked record, then that record
        ' with the new field values.
        Dim pRecord(bufferSize - 1) As Byte

        'make sure a DataTable with the specified name exists in DataSet
        If dataDS.Tables(tableName) Is Nothing Then CreateDataTable(tableName)

        'open table
        wRet = wSDBOpenTable(iDBLink, tableName, 1, wTableType)
        If wRet = DBS_SUCCESS Then
            'initialize keys
            Array.Clear(pRecord, 0, 4000)
            Dim myByte() As Byte
            ' Keys are laid out exactly as in ReadRecord: bytes 0-3 and, for a second key,
            ' bytes 4-7.
            myByte = BitConverter.GetBytes(keys(0))
            SimplyData.Item.SetBytes(pRecord, myByte, 0, 4)

            ' A keys array longer than two has its extra elements ignored.
            If keys.Length = 2 Then
                myByte = BitConverter.GetBytes(keys(1))
                SimplyData.Item.SetBytes(pRecord, myByte, 4, 4)
            End If

            'get lock on record section and update section
            wRet = wSDBGetLock(iDBLink, wTableType, 0, pRecord, False)
            ' GetLock reads the record into the buffer and locks it. Only after it succeeds
            ' are fields changed, so fields not named in fieldVals keep their stored values.
            If wRet = DBS_SUCCESS Then
                'pRecord contains the fields we want to change
                For Each key As String In fieldVals.Keys
                    ' Each new value overwrites its named field in the buffer read under the
                    ' lock.
                    SetBufValue(tableName, key, pRecord, fieldVals.Item(key))
                Next

                'write modified record
                wRet = wSDBUpdateRecord(iDBLink, wTableType, pRecord)
                ' A failed write is logged with the status code and makes the method return
                ' False.
                If wRet <> DBS_SUCCESS Then
                    InsertErrRow(errTable, 0, "", "Error " & wRet.ToString & " updating " & tableName & " in Simply!", 0, "", "", False)
                    retVal = False
                End If
            Else
                ' A failed lock or read is logged as a read error, and no update is tried.
                InsertErrRow(errTable, 0, "", "Error " & wRet.ToString & " reading " & tableName & " in Simply!", 0, "", "", False)
                retVal = False
            End If

            'close DB (but maybe not DBLink)
            wSDBCloseTable(iDBLink, wTableType)
        Else
            InsertErrRow(errTable, 0, "", "Error " & wRet.ToString & " opening " & tableName & " in Simply!", 0, "", "", False)
            retVal = False
        End If
        ' Returns True when the record was locked and rewritten.
        Return retVal
    End Function
#End Region

#Region "Conversion sub functions"
    ''' <summary>
    ''' Maps an account type and account number to the package's account class number after
    ''' checking the number's range for that type. It returns -1, with an error row, when the id
    ''' is not an integer or is out of range. The class numbers returned line up with those read
    ''' by GetAccountTypeDisplayName.
    ''' </summary>
    Public Function GetSSAAccountingClass(ByVal sbmAcctId As String, ByVal sbmAcctType As IxviLor.Globals.gGLAcctTypes) As Integer
        'supplied account: check name of account type and determine enumerated IxviLor account type
        'from sbmAcctType, and then to Simply type from first char of sbmAcctId which is actually value
        Dim iAcctNum As Integer
        Try
            ' A non-numeric id such as "A100" makes Integer.Parse throw. That is caught,
            ' logged, and returned as -1.
            iAcctNum = Integer.Parse(sbmAcctId)
        Catch ex As Exception
            InsertErrRow(errTable, 0, "", "IxviLor Account " & sbmAcctId & " is not integer value required for use in Simply!", 0, "", "", False)
            Return -1
        End Try
        Dim enumTest As gGLAcctTypes
        enumTest = sbmAcctType
        ' Each case checks a fixed range and returns a class. For example, 4100 as revenue
        ' gives 0, while 3100 as revenue gives -1 with an error row.
        Select Case enumTest
            Case gGLAcctTypes.ACCT_REVENUE, gGLAcctTypes.ACCT_SALES
                'revenue, account range must be 4000 - 4999
                If iAcctNum < 4000 OrElse iAcctNum > 4999 Then
                    InsertErrRow(errTable, 0, "", "IxviLor Account " & sbmAcctId & " invalid as Revenue type for use in Simply!", 0, "", "", False)
                    Return -1
                End If
                ' Revenue and sales share class 0. The range check is the only difference
                ' between them and the other class-0 types.
                Return 0
                'simply no specific "Sales" account class ????
            Case gGLAcctTypes.ACCT_CASH
                'cash, account range must be 1000 - 2999
                If iAcctNum < 1000 OrElse iAcctNum > 2999 Then
                    InsertErrRow(errTable, 0, "", "IxviLor Account " & sbmAcctId & " invalid as Cash type for use in Simply!", 0, "", "", False)
                    Return -1
                End If
                ' Cash accepts 1000-2999 and returns class 1.
                Return 1

            Case gGLAcctTypes.ACCT_COGS
                'COGS, account range must be 5000 - 5999
                If iAcctNum < 5000 OrElse iAcctNum > 5999 Then
                    InsertErrRow(errTable, 0, "", "IxviLor Account " & sbmAcctId & " invalid as COGS type for use in Simply!", 0, "", "", False)
                    Return -1
                End If
                ' COGS returns class 1 too. GetAccountTypeDisplayName relies on class 1 in the
                ' 5000 range to show "CostOfGoodsSold" instead of "Expense".
                Return 1

            Case gGLAcctTypes.ACCT_CREDITCARD
                'credit card, account range must be 1000 - 2999
                If iAcctNum < 1000 OrElse iAcctNum > 2999 Then
                    InsertErrRow(errTable, 0, "", "IxviLor Account " & sbmAcctId & " invalid as Credit Card type for use in Simply!", 0, "", "", False)
                    Return -1
                End If
                ' Credit card returns 3. The display mapping reads class 3 as "CreditCard" in
                ' both the 1000 and 2000 ranges.
                Return 3

            Case gGLAcctTypes.ACCT_EQUITY
                'equity, account range must be 3000 - 3999
                If iAcctNum < 3000 OrElse iAcctNum > 3999 Then
                    InsertErrRow(errTable, 0, "", "IxviLor Account " & sbmAcctId & " invalid as Equity type for use in Simply!", 0, "", "", False)
                    Return -1
                End If
                ' Equity and retained earnings both fall in 3000-3999. The display name for
                ' that range is "Equity" whatever the class.
                Return 0

            Case gGLAcctTypes.ACCT_EXPENSE
                'expense, account range must be 5000 - 5999
                If iAcctNum < 5000 OrElse iAcctNum > 5999 Then
                    InsertErrRow(errTable, 0, "", "IxviLor Account " & sbmAcctId & " invalid as Expense type for use in Simply!", 0, "", "", False)
                    Return -1
                End If
                ' A plain expense returns class 0, which displays as "Expense" in the 5000
                ' range.
                Return 0

            Case gGLAcctTypes.ACCT_FIXED_ASSET
                'capital asset, account range must be 1000 - 1999
                If iAcctNum < 1000 OrElse iAcctNum > 1999 Then
                    InsertErrRow(errTable, 0, "", "IxviLor Account " & sbmAcctId & " invalid as Capitol Asset type for use in Simply!", 0, "", "", False)
                    Return -1
                End If
                ' Fixed assets return class 8. In the 1000 range the display mapping has no
                ' case for 8, so it shows "OtherAsset".
                Return 8

            Case gGLAcctTypes.ACCT_INVENTORY_ASSET
                'current asset, account range must be 1000 - 1999
                If iAcctNum < 1000 OrElse iAcctNum > 1999 Then
                    InsertErrRow(errTable, 0, "", "IxviLor Account " & sbmAcctId & " invalid as Inventory type for use in Simply!", 0, "", "", False)
                    Return -1
                End If
                ' Inventory assets must be 1000-1999 and return 6, which displays as
                ' "InventoryAsset".
                Return 6

            Case gGLAcctTypes.ACCT_LT_LIABILITY
                'long term liability, account range must be 2000 - 2999
                If iAcctNum < 2000 OrElse iAcctNum > 2999 Then
                    InsertErrRow(errTable, 0, "", "IxviLor Account " & sbmAcctId & " invalid as Long Term Liability type for use in Simply!", 0, "", "", False)
                    Return -1
                End If
                ' Long-term liabilities return 8, which the display mapping reads as
                ' "Long-TermLiability" in the 2000 range.
                Return 8

            Case gGLAcctTypes.ACCT_NONINVENTORY_ASSET, gGLAcctTypes.ACCT_OTHER_ASSET
                'current asset, account range must be 1000 - 1999
                If iAcctNum < 1000 OrElse iAcctNum > 1999 Then
                    InsertErrRow(errTable, 0, "", "IxviLor Account " & sbmAcctId & " invalid as Other Current Asset type for use in Simply!", 0, "", "", False)
                    Return -1
                End If
                ' Non-inventory and other assets share class 23, shown as "OtherAsset" through
                ' the Case Else in the 1000 range.
                Return 23

            Case gGLAcctTypes.ACCT_OTHER_LIABILITY
                'current liability, account range must be 2000 - 2999
                If iAcctNum < 2000 OrElse iAcctNum > 2999 Then
                    InsertErrRow(errTable, 0, "", "IxviLor Account " & sbmAcctId & " invalid as Other Current Liability type for use in Simply!", 0, "", "", False)
                    Return -1
                End If
                ' Other liabilities return 25, shown as "CurrentLiability" through the Case
                ' Else in the 2000 range.
                Return 25

            Case gGLAcctTypes.ACCT_OPERATING_EXPENSE
                'expense, account range must be 5000 - 5999
                If iAcctNum < 5000 OrElse iAcctNum > 5999 Then
                    InsertErrRow(errTable, 0, "", "IxviLor Account " & sbmAcctId & " invalid as Operating Expense type for use in Simply!", 0, "", "", False)
                    Return -1
                End If
                ' Operating expenses return 20, which the display mapping shows as "Expense"
                ' in the 5000 range.
                Return 20

            Case gGLAcctTypes.ACCT_RETAINED_EARNINGS
                'Retained earnings, account range must be 3000 - 3999
                If iAcctNum < 3000 OrElse iAcctNum > 3999 Then
                    InsertErrRow(errTable, 0, "", "IxviLor Account " & sbmAcctId & " invalid as Retained Earnings type for use in Simply!", 0, "", "", False)
                    Return -1
                End If
                ' Retained earnings return class 7.
                Return 7

            Case gGLAcctTypes.ACCT_ACCOUNT_RECEIVABLE
                'A/R account, account range must be 1000 - 1999
                If iAcctNum < 1000 OrElse iAcctNum > 1999 Then
                    InsertErrRow(errTable, 0, "", "IxviLor Account " & sbmAcctId & " invalid as Accounts Receivable type for use in Simply!", 0, "", "", False)
                    Return -1
                End If
                ' Receivables and payables both return 4. Only the number range tells them
                ' apart: 1000-1999 shows "AccountsReceivable" and 2000-2999 shows
                ' "AccountsPayable".
                Return 4


            Case gGLAcctTypes.ACCT_ACCOUNT_PAYABLE
                'A/P account, account range must be 2000 - 2999
                If iAcctNum < 2000 OrElse iAcctNum > 2999 Then
                    InsertErrRow(errTable, 0, "", "IxviLor Account " & sbmAcctId & " invalid as Accounts Payable type for use in Simply!", 0, "", "", False)
                    Return -1
                End If
                ' Payables must be in 2000-2999 for class 4 to display as "AccountsPayable".
                Return 4

            Case gGLAcctTypes.ACCT_BANK
                'bank, account range must be 1000 - 2999
                If iAcctNum < 1000 OrElse iAcctNum > 2999 Then
                    InsertErrRow(errTable, 0, "", "IxviLor Account " & sbmAcctId & " invalid as Bank type for use in Simply!", 0, "", "", False)
                    Return -1
                End If
                ' Bank accepts 1000-2999 and returns 2, shown as "Bank" in the 1000 range.
                Return 2

            Case Else
                ' Any other type returns class 0 with no range check and no error row.
                Return 0

        End Select

    End Function
    ''' <summary>
    ''' GetAccountTypeDisplayName
    ''' </summary>
    ''' <param name="accountNum"></param>
    ''' <param name="type"></param>
    ''' <param name="acctClass"></param>
    ''' <returns>the string name for the specified account type and account class</returns>
    Public Function GetAccountTypeDisplayName(ByVal accountNum As Integer, ByVal type As Char, ByVal acctClass As Integer) As String
        ' Numbers above 10000 are scaled down by 10000 before the range tests. For example,
        ' 15000000 becomes 1500 and so falls in the asset range.
        If accountNum > 10000 Then accountNum = accountNum \ 10000
        ' The 1000 range is read as assets, with the class picking the subtype. Unlisted
        ' classes become "OtherAsset".
        If (accountNum >= 1000 And accountNum < 2000) Then
            Select Case acctClass
                Case 1
                    Return "Cash"
                Case 2
                    Return "Bank"
                Case 3
                    Return "CreditCard"
                Case 4
                    Return "AccountsReceivable"
                Case 6
                    Return "InventoryAsset"
                Case Else
                    Return "OtherAsset"
            End Select
        End If
        ' The 2000 range is read as liabilities. Classes 8 and 26 mean long-term, and unlisted
        ' classes become "CurrentLiability".
        If (accountNum >= 2000 And accountNum < 3000) Then
            Select Case acctClass
                Case 3
                    Return "CreditCard"
                Case 4
                    Return "AccountsPayable"
                Case 8, 26
                    Return "Long-TermLiability"
                Case Else
                    Return "CurrentLiability"
            End Select
        End If
        If (accountNum >= 3000 And accountNum < 4000) Then
            ' Every account in 3000-3999 is "Equity" whatever its class.
            Return "Equity"
        Else
            If (accountNum >= 4000 And accountNum < 5000) Then
                Return "Revenue"
            Else
                If (accountNum >= 5000 And accountNum < 6000) Then
                    ' In 5000-5999, class 1 means cost of goods sold and every other class is
                    ' "Expense".
                    If acctClass = 1 Then
                        Return "CostOfGoodsSold"
                    Else
                        Return "Expense"
                    End If
                Else
                    ' Numbers outside 1000-5999 after scaling give vbNullString. The type
                    ' argument is never read.
                    Return vbNullString
                End If
            End If
        End If
    End Function

#End Region

#Region "Simply Data Lookup Utilities"

    ''' <summary>
    ''' Opens the table only to read its record count, then closes it. It returns 0 when the
    ''' table cannot be opened, the same as for an empty table.
    ''' </summary>
    Public Function GetNumRecords(ByRef iDBLink As Short, ByRef szTableName As String) As Integer
        Dim iRet As Integer
        Dim iNumRecords As Integer
        Dim wRet As Short
        Dim wTableType As Short

        iNumRecords = 0
        wRet = wSDBOpenTable(iDBLink, szTableName, 1, wTableType)
        If (wRet = DBS_SUCCESS) Then
            ' The count is written into iNumRecords by reference, which stays 0 unless this
            ' call sets it.
            wSDBGetNumRecs(iDBLink, wTableType, iNumRecords)
            wSDBCloseTable(iDBLink, wTableType)
        End If
        iRet = iNumRecords
        Return iRet
    End Function

    'Gets the next free record ID for the specified table from tNextIds
    Private Function GetNextRecId(ByRef iDBLink As Short, ByRef szTableName As String) As Integer
        ' wCurrentId starts at -1 and is returned unchanged when the counter table cannot be
        ' opened or locked.
        Dim wCurrentId As Integer
        Dim wTableType As Short
        Dim wNextIDGroup As Integer
        wNextIDGroup = 0
        wCurrentId = -1


        'find the record that contains next record IDs for that table type, read it in record buffer
        'Setting the value in the first four bytes to the nextId index for the specified table type
        'finds that value. Keys defined in CSCI2.h.  Note that status updates are also done in tNextIds,
        'to keep up with counts of older, non-created tables of various kinds. 

        Select Case szTableName
            Case "tAccount"
                ' Each supported table name selects the group number that keys its counter
                ' record in tNxtPIds. A name not listed leaves the group at 0.
                wNextIDGroup = 20
            Case "tProject"
                wNextIDGroup = 30
            Case "tVendor"
                wNextIDGroup = 40
            Case "tVenTr"
                wNextIDGroup = 43
            Case "tVenTrDt"
                wNextIDGroup = 44
            Case "tInvent"
                wNextIDGroup = 90
            Case "tJourEnt"
                wNextIDGroup = 100
            Case "tJEntLY"
                wNextIDGroup = 103
            Case "tTaxDtl"
                wNextIDGroup = 126
            Case "tITRec"
                wNextIDGroup = 150
            Case "tInvLoc"
                wNextIDGroup = 350 'could be location as well
            Case "tInvLot"
                wNextIDGroup = 388
        End Select

        ' This uses the class-level pRecord buffer, not a local one, so the key and counter
        ' bytes are written into that shared field.
        Array.Clear(pRecord, 0, pRecord.Length)

        'OK that is the correct base group part of the next record buffer
        If wSDBOpenTable(iDBLink, "tNxtPIds", 0, wTableType) = DBS_SUCCESS Then
            'set record key on NextRecID data to get correct record
            SimplyData.Item.SetBytes(pRecord, BitConverter.GetBytes(wNextIDGroup), 0, 4)

            'get current NextRecID data for our table
            If wSDBGetLock(iDBLink, wTableType, 0, pRecord, False) = DBS_SUCCESS Then
                'Numbers required here at absolute at dataType ending position in record
                wCurrentId = BitConverter.ToInt32(pRecord, 34)

                'increment next ID and write update back to record
                SimplyData.Item.SetBytes(pRecord, BitConverter.GetBytes(wCurrentId + 1), 34, 4)
                ' The counter is read under a lock at offset 34 and written back one higher.
                ' If it held 57, this returns 57 and leaves 58 stored for the next caller.
                iRet = wSDBUpdateRecord(iDBLink, wTableType, pRecord)
            End If

            'close DB (maybe not DBLink)
            wSDBCloseTable(iDBLink, wTableType)
        End If
        ' Returns the id taken before the increment, or -1 when the open or lock failed.
        Return wCurrentId
    End Function

    ''' <summary>
    ''' Inserts a fully built record buffer into the named table. It returns True only when the
    ''' package reports status 0, and failures go to errTable with a localized message.
    ''' </summary>
    Private Function InsertRecord(ByVal tablename As String, ByRef buffer() As Byte) As Boolean
        Dim wTableType As Short
        Dim wRed As Boolean = False

        ' The table is opened with mode 0 here, while the read methods pass 1.
        If wSDBOpenTable(iDBLink, tablename, 0, wTableType) = DBS_SUCCESS Then
            ' The status is kept in the class-level iRet field, so it stays visible after the
            ' call.
            iRet = wSDBInsertRecord(iDBLink, wTableType, buffer)
            If iRet <> DBS_SUCCESS Then
                Dim str(1) As String
                str(0) = iRet.ToString
                str(1) = tablename
                ' The localized message is filled with the status code and the table name, in
                ' that order.
                Dim outstr As String = IxviLor.ClientGlobals.MIUtils.MessageReplace(rmLocal, _
                                    "ssaInsertRecordError", str)
                InsertErrRow(errTable, 0, "", outstr, 0, "", "", False)
                wRed = False
            Else
                wRed = True
            End If

        End If
        ' The table is closed whether or not the insert worked.
        wSDBCloseTable(iDBLink, wTableType)
        Return wRed
    End Function

#End Region

#Region "utility sub functions"

    'sub to clear single table in existing dataset so that it can be filled again
    Public Sub ClearDataTable(ByVal tableName As String)
        ' A table name never loaded is ignored, so this is safe to call before any read.
        If dataDS.Tables(tableName) IsNot Nothing Then
            dataDS.Tables(tableName).Clear()
        End If
    End Sub

#End Region

End Class
