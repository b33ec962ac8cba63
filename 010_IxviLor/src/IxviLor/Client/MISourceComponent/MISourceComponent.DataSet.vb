Imports IxviLor.Client.MIWebServices.localhost
Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports IxviLor.ClientGlobals
Imports IxviLor.TblDefManager
Imports IxviLor.Client.Constants
Imports IxviLor.Client.Handlers
Imports IxviLor.Client.Services


Namespace IxviLor.Client.MISourceComponent
Partial Public Class MISourceComponent
    Inherits System.ComponentModel.Component

    '
    'Class variables
    '

    '
    '   event delegates for adds/changes
    '

    ''' <summary>
    ''' Builds empty, row-less tables for every defined table, with column types taken from the
    ''' table definitions, and then rebuilds Manager over them.
    ''' </summary>
    Public Overloads Sub CreateDesignerDS()
        '
        ' This is for designer preview use only (not Live) 
        '
        m_DS = New DataSet()
        Dim aTable As System.Data.DataTable
        Dim aCol As System.Data.DataColumn
        Dim tblnames() As String = DefinedTables()
        Dim projectionCols() As String
        For Each tblname As String In tblnames
            aTable = New System.Data.DataTable(tblname)
            projectionCols = DefinedColumnsForTable(tblname)
            For Each projcol As String In projectionCols
                aCol = New System.Data.DataColumn(projcol)
                ' The type name is lowercased so the Select Case below matches it whatever its
                ' case.
                Dim value As String = CStr(MITblDefManager.GetFieldDef(tblname, projcol, True)("TYPE_NAME")).ToLower
                ' Set up DataTypes
                Select Case value
                    ' A type not listed here leaves the column at the DataColumn default type,
                    ' String.
                    Case "char", "varchar", "nvarchar", "text"
                        aCol.DataType = GetType(System.String)
                    Case "bit"
                        aCol.DataType = GetType(System.Boolean)
                    Case "datetime"
                        aCol.DataType = GetType(System.DateTime)
                    Case "int", "smallint"
                        aCol.DataType = GetType(System.Int32)
                    Case "numeric"
                        aCol.DataType = GetType(System.Decimal)
                    Case "binary"
                        aCol.DataType = GetType(System.Byte())
                End Select
                aTable.Columns.Add(aCol)
            Next
            m_DS.Tables.Add(aTable)
        Next
        ' ResetManager walks m_ListCollection, so the list collection must be set before this
        ' runs.
        ResetManager()
    End Sub

    ''' <summary>
    ''' Rebuilds OrderKeyCol from m_ListCollection in the same way ResetManager does, but leaves
    ''' Manager and its sorts untouched.
    ''' </summary>
    Public Sub ConstructOrderKeyCol()
        Dim i As Integer
        Dim tname As String
        Dim SettingsObj As SettingsClass
        Dim sorts() As String

        OrderKeyCol = Nothing
        ' A fresh collection drops entries for tables that are no longer listed.
        OrderKeyCol = New Collection

        For i = 0 To m_ListCollection.Count - 1
            tname = m_ListCollection.Item(i).TableName

            SettingsObj = New SettingsClass

            ' Each index string is a comma-separated column list; the table's KeyIndex picks one,
            ' so it must be below the number of strings returned.
            sorts = MITblDefManager.GetTableIndexes(tname)
            If sorts IsNot Nothing Then
                SettingsObj.Tablename = tname
                SettingsObj.Sort = sorts
                SettingsObj.SelIndex = m_ListCollection.Item(i).KeyIndex
                SettingsObj.SelString = sorts(SettingsObj.SelIndex)
                SettingsObj.SelAcs = m_ListCollection.Item(i).KeyOrder
                ' For a descending key every column gets its own DESC, e.g. "CODE,DATE" becomes
                ' "CODE DESC, DATE DESC".
                If Not SettingsObj.SelAcs Then
                    Dim stemp As String = ""
                    Dim slist() As String = Split(sorts(SettingsObj.SelIndex), ",")
                    Dim first As Boolean = True
                    For Each s As String In slist
                        If first Then
                            first = False
                        Else
                            stemp = stemp & ", "
                        End If
                        stemp = stemp & s & " DESC"
                    Next
                    SettingsObj.SelString = stemp
                End If

            Else
                ' A table with no index list stops the whole loop, so that table and every table
                ' after it get no entry in OrderKeyCol.
                MessageBox.Show("Error in SrcGetIndexes for " & m_ListCollection.Item(i).TableName)
                Exit Sub
            End If

            Try
                ' The table name is the key; a second entry for the same name throws, the error is
                ' swallowed, and the first entry stays.
                OrderKeyCol.Add(SettingsObj, SettingsObj.Tablename)
            Catch ex As Exception
                'Oridinarily this fails because it has already been added, otherwise a different fatal problem
            End Try


        Next

    End Sub
    ''' <summary>
    ''' Must run after every change of m_DS: it recreates Manager over the current dataset and
    ''' rebuilds OrderKeyCol while applying each listed table's chosen sort to the view settings.
    ''' </summary>
    Public Sub ResetManager()
        ' clear the manager's data source before recreating it
        Dim SettingsObj As SettingsClass = Nothing
        Dim i As Integer, tablename As String
        Manager = Nothing
        Manager = New DataViewManager(m_DS)
        OrderKeyCol = Nothing
        OrderKeyCol = New Collection

        ' With no dataset or no tables, Manager is still recreated but OrderKeyCol is left empty.
        If Not m_DS Is Nothing AndAlso m_DS.Tables.Count > 0 Then
            For i = 0 To m_ListCollection.Count - 1
                tablename = m_ListCollection.Item(i).TableName

                ' Be careful not to set sort = Nothing, this can screw up the bindings
                ' in NSpace Managed Code!

                SettingsObj = New SettingsClass

                ' Any listed table without an index list ends the method here, leaving that table
                ' and later ones without a sort or an OrderKeyCol entry.
                Dim sorts = MITblDefManager.GetTableIndexes(tablename)
                If sorts IsNot Nothing Then
                    SettingsObj.Tablename = tablename
                    SettingsObj.Sort = sorts
                    SettingsObj.SelIndex = m_ListCollection.Item(i).KeyIndex
                    SettingsObj.SelString = sorts(SettingsObj.SelIndex)
                    SettingsObj.SelAcs = m_ListCollection.Item(i).KeyOrder
                    If Not SettingsObj.SelAcs Then
                        Dim stemp As String = ""
                        Dim slist() As String = Split(sorts(SettingsObj.SelIndex), ",")
                        Dim first As Boolean = True
                        For Each s As String In slist
                            If first Then
                                first = False
                            Else
                                stemp = stemp & ", "
                            End If
                            stemp = stemp & s & " DESC"
                        Next
                        SettingsObj.SelString = stemp
                    End If

                Else
                    MessageBox.Show("Error in SrcGetIndexes for " & tablename)
                    Exit Sub
                End If

                ' The listed table must exist in m_DS by this name, because its view settings are
                ' looked up by that table.
                Manager.DataViewSettings(m_DS.Tables(tablename)).Sort = SettingsObj.SelString

                Try
                    ' A duplicate table name in the list fails here and stops a debug build at the
                    ' assert; the first entry stays.
                    OrderKeyCol.Add(SettingsObj, SettingsObj.Tablename)
                Catch ex As Exception
                    'Oridinarily this fails because it has already been added, otherwise a different fatal problem
                    Debug.Assert(False)    ' exception
                End Try


            Next
        End If

    End Sub

    ''' <summary>
    ''' Keeps three places in step for one table: the list collection entry (which GetArray sends to
    ''' the server), its OrderKeyCol settings and the Manager's view sort; returns the sort string
    ''' that was applied.
    ''' </summary>
    Public Function ChangeSort(ByVal tableName As String, ByVal sortIndex As Integer, ByVal ascending As Boolean) As String
        Dim sretval As String = ""

        ' Verify the sort# is valid
        Dim sorts() As String = MITblDefManager.GetTableIndexes(tableName)
        ' An index past the last index string returns an empty string and changes nothing.
        If sortIndex > sorts.Length - 1 Then Return sretval

        ' Set the List Collection
        For i As Integer = 0 To m_ListCollection.Count - 1
            ' Only the first list entry with this table name is updated.
            If m_ListCollection.Item(i).TableName = tableName Then
                m_ListCollection.Item(i).KeyIndex = sortIndex
                m_ListCollection.Item(i).KeyOrder = ascending
                Exit For
            End If
        Next

        ' Create the SortString (sretval) for the return value and Order Key Collection
        If Not ascending Then
            ' Example: index string "CODE,NAME" in descending order gives "CODE DESC, NAME DESC".
            Dim first As Boolean = True
            For Each s As String In Split(sorts(sortIndex), ",")
                If first Then
                    first = False
                Else
                    sretval &= ", "
                End If
                sretval &= s & " DESC"
            Next
        Else
            ' Ascending order uses the stored index string unchanged, without ASC markers.
            sretval = sorts(sortIndex)
        End If

        ' Set the Order Key Collection
        Dim Settings As SettingsClass = CType(OrderKeyCol.Item(tableName), SettingsClass)
        ' OrderKeyCol must already hold this table, since Collection.Item throws for an unknown
        ' key before this check is reached.
        If Not Settings Is Nothing Then
            Settings.SelAcs = ascending
            Settings.SelIndex = sortIndex
            Settings.Sort = sorts
            Settings.SelString = sretval
        End If

        ' Set the Manager
        Manager.DataViewSettings(m_DS.Tables(tableName)).Sort = sretval

        ' The same string is also what the Manager now sorts the table by.
        Return sretval

    End Function
    ''' <summary>
    ''' Returns the KeyIndex of the first list entry for the table, or 0 when the table is not
    ''' listed.
    ''' </summary>
    Public Function GetKeyIndex(tableName As String) As Integer
        For i As Integer = 0 To m_ListCollection.Count - 1
            If m_ListCollection.Item(i).TableName = tableName Then
                Return m_ListCollection.Item(i).KeyIndex
            End If
        Next
        Return 0
    End Function
    ''' <summary>
    ''' Returns the column names of the table's current key without any sort direction; index 0,
    ''' including an unlisted table, means the primary key instead of index string 0.
    ''' </summary>
    Public Function GetKeyIndexFields(tableName As String) As String()
        Dim index As Integer = 0
        For i As Integer = 0 To m_ListCollection.Count - 1
            If m_ListCollection.Item(i).TableName = tableName Then
                index = m_ListCollection.Item(i).KeyIndex
                Exit For
            End If

        Next
        ' Example: a table whose primary key is (ID) gives {"ID"}; a table with no primary key
        ' gives an empty array, because rtn is sized to -1.
        If index = 0 Then
            ' Default KeyIndexFields to the PK of the table
            Dim keylist As New List(Of String)
            For Each col As DataColumn In DS.Tables(tableName).PrimaryKey
                keylist.Add(col.ColumnName)
            Next
            Dim rtn(keylist.Count - 1) As String
            For i As Integer = 0 To keylist.Count - 1
                rtn(i) = keylist(i)
            Next
            Return rtn
        End If
        ' Other indexes read the raw ascending index string from OrderKeyCol, so "CODE, NAME"
        ' yields {"CODE", "NAME"} after the trim below.
        Dim sortField As String = CType(OrderKeyCol.Item(tableName), SettingsClass).Sort(index)
        Dim fields() As String = sortField.Split(New Char() {","c})
        For i As Integer = 0 To fields.Length - 1
            fields(i) = fields(i).Trim
        Next
        Return fields
    End Function

    ''' <summary>
    ''' Reads the dataset for every listed table, either through the proxy or through a local
    ''' Source. With silent set, failures become error rows instead of message boxes. Handlers are
    ''' attached only when the read fully succeeds.
    ''' </summary>
    Public Sub CreateDataSet(Optional ByVal silent As Boolean = False, Optional ByVal initializing As Boolean = False)
        '
        ' This function uses the derived collection class to set up the dataset
        '
        If SProxy Is Nothing And mUseWS = True Then
            ' Without a proxy in web-service mode nothing is read; m_DS is kept but Manager is
            ' cleared.
            If silent = True Then InsertErrRow(0, "", " Proxy was not created", 704, "")
            If silent = False Then
                MessageBox.Show(" Proxy was not created")
            End If
            Manager = Nothing
            Exit Sub
        End If

        Dim tmpDS As DataSet
        Try
            ' Restarts the timeout timer before every read.
            IxviLor.ClientGlobals.MIUtils.ResetTimeoutTimer(Nothing)
            If mUseWS Then
                ' GetArray describes every listed table; the web call takes it as serialized
                ' bytes, while the local Source takes the array itself.
                Dim ser As Byte() = SerializeParam(GetArray)
                tmpDS = SProxy.ReadData(ser, initializing)
            Else  'local
                Dim aSource As Server.Source = New IxviLor.Server.Source(GetArray)
                tmpDS = aSource.SrcRead(initializing)
            End If

            ' there is no data to create the dataset, give a message
            If tmpDS Is Nothing Then
                ' When nothing is returned, the old m_DS, Manager and ErrorTable all stay as they
                ' were.
                If silent = True Then InsertErrRow(0, "", " DataSet was not created", 704, "")
                If silent = False Then
                    MessageBox.Show(" DataSet was not created")
                End If
                Exit Sub
            End If
            ' From here on the previous errors are gone, so ErrorTable holds only this read's
            ' results.
            ErrorTable.Clear()

            ' The "Errors" table is taken out of the data before Manager and the handlers see it,
            ' and becomes ErrorTable.
            If tmpDS.Tables.Contains("Errors") Then
                ErrorTable = tmpDS.Tables.Item("Errors")
                tmpDS.Tables.Remove("Errors")
                ' Only the first error row decides: any PRIORITY other than Success ends the read.
                ' In silent mode no extra row is added, because the server's rows are already in
                ' ErrorTable.
                If ErrorTable.Rows.Count > 0 Then
                    If ErrorTable.Rows(0).Item("PRIORITY") <> gErrLevels.Success Then
                        Dim ErrorMessage As String = CStr(ErrorTable.Rows(0).Item("ERRMSG"))
                        If Not IsDBNull(ErrorTable.Rows(0).Item("EXCEPTION_MSG")) Then
                            ErrorMessage = ErrorMessage & vbCrLf & "Details: " & ErrorTable.Rows(0).Item("EXCEPTION_MSG")
                        End If
                        If silent = False Then
                            MessageBox.Show(ErrorMessage)
                        End If
                        Exit Sub
                    End If
                End If
            End If

            ' Any edits made while converting the date fields are committed by AcceptChanges, so
            ' they never show as pending user changes.
            UpdateFromISODateFields(tmpDS)
            tmpDS.AcceptChanges()
            ' The old dataset is disposed only once the new one is ready to replace it.
            If m_DS IsNot Nothing Then
                m_DS.Dispose()
                m_DS = Nothing
                m_DS = New DataSet
            End If
            m_DS = tmpDS
            ' Must come after m_DS is set, so the sorts and OrderKeyCol refer to the new tables.
            ResetManager()

        Catch ex As System.Net.WebException
            ' A transport failure discards the dataset and records code 703 with the exception
            ' text.
            m_DS = Nothing
            InsertErrRow(0, "", ex.Message, 703, "")
            If silent = False Then
                MessageBox.Show(ex.Message)
            End If
            Exit Sub

        Catch ex As Exception
            ' Every other failure also discards the dataset; the message box shows the raw text
            ' before it is sorted into a code.
            m_DS = Nothing

            If silent = False Then
                MessageBox.Show(ex.Message)
            End If
            ' A message that contains the tag "MISYSer" followed by a code is recorded as that
            ' code with no text, e.g. one containing "MISYSer751" gives a row with code 751; any
            ' other message is recorded in full with code 0.
            If InStr(ex.Message, "MISYSer" & 700) Then
                InsertErrRow(0, "", "", 700, "")
                Exit Sub
            End If
            If InStr(ex.Message, "MISYSer" & 751) Then
                InsertErrRow(0, "", "", 751, "")
                Exit Sub
            End If
            If InStr(ex.Message, "MISYSer" & 752) Then
                InsertErrRow(0, "", "", 752, "")
                Exit Sub
            End If
            InsertErrRow(0, "", ex.Message, 0, "")
            Exit Sub

        End Try

        ' Reached only after a successful read, so each new set of tables gets exactly one set of
        ' handlers.
        For Each tb As DataTable In m_DS.Tables
            AddHandler tb.ColumnChanged, AddressOf OnColumnChanged
            AddHandler tb.ColumnChanging, AddressOf OnColumnChanging
            AddHandler tb.RowChanged, AddressOf OnRowChanged
            AddHandler tb.RowChanging, AddressOf OnRowChanging
            AddHandler tb.RowDeleted, AddressOf Row_Deleted
            AddHandler tb.RowDeleting, AddressOf Row_Deleting
        Next

    End Sub


    '
    '  This set DS procedure is called if the user wants to supply the dataset
    '
    Public Overloads Sub SetDS(ByRef aDS As DataSet)

        ' The loop below reads m_DS, so it relies on the assignment through DS having replaced
        ' m_DS; calling this twice with the same dataset adds the handlers twice and raises every
        ' event twice.
        DS = aDS

        For Each tb As DataTable In m_DS.Tables
            AddHandler tb.ColumnChanged, AddressOf OnColumnChanged
            AddHandler tb.ColumnChanging, AddressOf OnColumnChanging
            AddHandler tb.RowChanged, AddressOf OnRowChanged
            AddHandler tb.RowChanging, AddressOf OnRowChanging
            AddHandler tb.RowDeleted, AddressOf Row_Deleted
            AddHandler tb.RowDeleting, AddressOf Row_Deleting
        Next
    End Sub

    '
    '   These functions are the object event handlers
    '
    Private Sub Row_Deleted(ByVal sender As Object, ByVal args As DataRowChangeEventArgs)
        ' Deletions are passed on through RowChanged, and Row_Deleting passes them on through
        ' RowChanging.
        If AllowEvents = True Then RaiseEvent RowChanged(sender, args)
    End Sub
    Private Sub Row_Deleting(ByVal sender As Object, ByVal args As DataRowChangeEventArgs)
        If AllowEvents = True Then RaiseEvent RowChanging(sender, args)
    End Sub
    Private Sub OnRowChanged(ByVal sender As Object, ByVal args As DataRowChangeEventArgs)
        If AllowEvents = True Then RaiseEvent RowChanged(sender, args)
    End Sub
    Private Sub OnRowChanging(ByVal sender As Object, ByVal args As DataRowChangeEventArgs)
        If AllowEvents = True Then RaiseEvent RowChanging(sender, args)
    End Sub
    Private Sub OnColumnChanging(ByVal sender As Object, ByVal args As DataColumnChangeEventArgs)
        ' Detached rows are skipped; the edited column is then compared with each comma-separated
        ' part of the table's current sort string.
        If AllowEvents = True Then
            ' Ignore changes to items that are not rows yet but are marked for change in this list
            If args.Row.RowState = DataRowState.Detached Then Exit Sub
            ' The column changed should check that it is not the key column
            Dim st() As String = Manager.DataViewSettings(args.Column.Table).Sort.Split(","c)
            ' Each part is trimmed and its direction word dropped, e.g. with sort
            ' "CODE DESC, NAME DESC" an edit to NAME raises KeySourceChanging.
            For i As Integer = 0 To st.Length - 1
                If args.Column.ColumnName = st(i).Trim.Split(" "c)(0) Then
                    RaiseEvent KeySourceChanging(sender, args)
                    Exit Sub
                End If
            Next
            ' Is not the key field
            RaiseEvent ColumnChanging(sender, args)
        End If
    End Sub
    ''' <summary>
    ''' Unlike OnColumnChanging, this checks the row state before AllowEvents and compares the
    ''' trimmed column name with the primary key columns.
    ''' </summary>
    Private Sub OnColumnChanged(ByVal sender As Object, ByVal args As DataColumnChangeEventArgs)

        ' The column changed should check that it is not the key column
        Dim pkcols() As DataColumn = args.Row.Table.PrimaryKey

        If (Not args.Row.RowState = DataRowState.Detached) Then
            If AllowEvents = True Then
                For i As Integer = 0 To pkcols.Length - 1
                    If args.Column.ColumnName.Trim = pkcols(i).ColumnName Then
                        RaiseEvent KeySourceChanged(sender, args)
                        Exit Sub
                    End If
                Next
                ' Is not the key field
                RaiseEvent ColumnChanged(sender, args)
                Exit Sub
            End If
        End If
    End Sub


    ''' <summary>
    ''' Turns m_ListCollection into the InfoTable array sent to the server, one entry per listed
    ''' table, and adds a date column beside each key column that has one; returns Nothing when
    ''' there is no list collection.
    ''' </summary>
    Public Function GetArray() As InfoTable()
        Dim i As Integer, j As Integer

        If m_ListCollection Is Nothing Then
            Return Nothing
        End If
        Dim iTable(m_ListCollection.Count - 1) As InfoTable

        For i = 0 To m_ListCollection.Count - 1
            iTable(i) = New InfoTable
            iTable(i).TableName = m_ListCollection.Item(i).TableName
            iTable(i).IsReadOnly = m_ListCollection.Item(i).IsReadOnly
            iTable(i).PageSize = m_ListCollection.Item(i).PageSize
            iTable(i).KeyIndex = m_ListCollection.Item(i).KeyIndex
            iTable(i).KeyOrder = m_ListCollection.Item(i).KeyOrder
            ' The number of explicit columns sizes the three parallel explicit arrays below.
            Dim count As Integer = m_ListCollection.Item(i).ExplicitList.Count
            iTable(i).FKList = m_ListCollection.Item(i).ImplicitList
            iTable(i).TableFilter = m_ListCollection.Item(i).TableFilter
            iTable(i).PermissionOverrides = m_ListCollection.Item(i).PermissionOverrides

            ' With no explicit columns all three explicit arrays are sent as Nothing.
            If count < 1 Then
                iTable(i).ExplicitList = Nothing
                iTable(i).ExplicitIsReadOnly = Nothing
                iTable(i).ExplicitFKList = Nothing
            Else
                ReDim iTable(i).ExplicitList(count - 1)
                ReDim iTable(i).ExplicitIsReadOnly(count - 1)
                ReDim iTable(i).ExplicitFKList(count - 1)
                For j = 0 To count - 1
                    iTable(i).ExplicitList(j) = m_ListCollection.Item(i).ExplicitList.Item(j).MyName
                    ' These defaults stay unless the parallel read-only or key list has exactly as
                    ' many items as the explicit list; a list of any other length is ignored.
                    iTable(i).ExplicitIsReadOnly(j) = False
                    iTable(i).ExplicitFKList(j) = Nothing
                Next
                If m_ListCollection.Item(i).ExplicitIsReadOnly.Count = count Then
                    For j = 0 To count - 1
                        iTable(i).ExplicitIsReadOnly(j) = m_ListCollection.Item(i).ExplicitIsReadOnly.Item(j).ReadOnlyList
                    Next
                End If
                If m_ListCollection.Item(i).ExpImplicitList.Count = count Then
                    For j = 0 To count - 1
                        iTable(i).ExplicitFKList(j) = m_ListCollection.Item(i).ExpImplicitList.Item(j).MyName
                    Next
                End If

            End If

            ' If the implicit list has an fk without the date field in it, add the unorderValueField with no label
            If iTable(i).FKList IsNot Nothing Then
                ' FKList entries are separated by ";" and each nonblank entry must hold ">" and
                ' "@", or the indexing below throws.
                Dim implicitkeys As String() = iTable(i).FKList.Split(";"c)
                For Each ikey As String In implicitkeys
                    If ikey.Trim.Length = 0 Then Continue For
                    Dim parts() As String = ikey.Split(">"c)
                    Dim src_fkc As String = parts(0)
                    Dim pkc As String = parts(1)
                    ' The text after the first "@" of the source part and the target column go to
                    ' GetRealDateCol; e.g. FKList "a@T>K" with a returned "K_DT" becomes
                    ' "a@T>K;a@T>K_DT".
                    Dim daterealcol As String = MITblDefManager.GetRealDateCol(src_fkc.Split("@"c)(1), pkc)
                    If daterealcol Is Nothing Then Continue For
                    Dim newikey As String = src_fkc & ">" & daterealcol
                    ' The check looks only at the entries first read, not at those appended in
                    ' this loop.
                    If Array.IndexOf(implicitkeys, newikey) >= 0 Then Continue For ' already in list
                    iTable(i).FKList &= ";" & newikey
                Next
            End If
            ' If explicit list has it, add the orderValueField
            If iTable(i).ExplicitFKList IsNot Nothing Then
                ' Each explicit column's key list gets the same date-column additions as FKList
                ' above.
                For j = 0 To iTable(i).ExplicitFKList.Length - 1
                    If iTable(i).ExplicitFKList(j) IsNot Nothing Then
                        Dim fklist As String() = iTable(i).ExplicitFKList(j).Split(";"c)
                        For Each fk As String In fklist
                            If fk.Trim.Length = 0 Then Continue For
                            Dim parts() As String = fk.Split(">"c)
                            Dim src_fkc As String = parts(0)
                            Dim pkc As String = parts(1)
                            Dim daterealcol As String = MITblDefManager.GetRealDateCol(src_fkc.Split("@"c)(1), pkc)
                            If daterealcol Is Nothing Then Continue For
                            Dim newfk As String = src_fkc & ">" & daterealcol
                            If Array.IndexOf(fklist, newfk) >= 0 Then Continue For ' already in list
                            iTable(i).ExplicitFKList(j) &= ";" & newfk
                        Next
                    End If
                Next
            End If
        Next

        Return iTable

    End Function
    ''' <summary>
    ''' Returns the number of rows in one table under an optional filter; on any failure it returns
    ''' 0 and records an error row where the code allows.
    ''' </summary>
    Public Function GetRowCount(TableName As String, Optional filter As String = Nothing) As Integer

        Dim tCount As Integer = 0
        ErrorTable.Clear()

        Try
            If mUseWS Then
                Dim ser As Byte() = SerializeParam(GetArray)
                tCount = SProxy.GetRowsCount(ser, TableName, filter)
            Else
                ' In local mode a non-empty active-user error returns 0; ErrorTable gets Source's
                ' error rows when Source could not answer.
                Dim err As String = CheckActiveUser()
                If Not err = "" Then
                    Return tCount
                End If
                Dim aSource As IxviLor.Server.Source = New IxviLor.Server.Source(GetArray)
                tCount = aSource.SrcGetRowCount(TableName, filter)

            End If
        Catch ex As System.Net.WebException

            InsertErrRow(0, "", ex.Message, 703, "")
            Exit Try
        Catch ex As Exception

            If InStr(ex.Message, "MISYSer" & 700) Then
                InsertErrRow(0, "", "", 700, "")
                Exit Try
            End If
            If InStr(ex.Message, "MISYSer" & 751) Then
                InsertErrRow(0, "", "", 751, "")
                Exit Try
            End If
            If InStr(ex.Message, "MISYSer" & 752) Then
                InsertErrRow(0, "", "", 752, "")
                Exit Try
            End If
            ' For a wrapped exception, the text before "--->" is split on ":" and the second piece
            ' recorded, e.g. "System.Exception: Timeout ---> ..." records " Timeout "; when that
            ' text holds no colon, the whole message is recorded.
            Dim ind As Integer = ex.Message.IndexOf("--->")
            If ind > 0 Then
                Dim errs() As String = ex.Message.Substring(0, ind).Split(":"c)
                If errs.Length > 1 Then
                    InsertErrRow(0, "", errs(1), 0, "")
                Else
                    InsertErrRow(0, "", ex.Message, 0, "")
                End If
            Else
                InsertErrRow(0, "", ex.Message, 0, "")
            End If
            Exit Try

        End Try

        ' Still 0 here after every recorded failure.
        Return tCount

    End Function
End Class
End Namespace
