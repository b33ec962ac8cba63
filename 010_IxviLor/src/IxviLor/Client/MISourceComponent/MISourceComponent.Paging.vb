#Region "Imports"

Imports IxviLor.SharedGlobals
Imports IxviLor.ClientGlobals
Imports System.Net
Imports System.Data
Imports System.Data.SqlClient
Imports System.Drawing
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.ComponentModel.Design
Imports System.Windows.Forms.Design

#End Region

Namespace IxviLor.Client.MISourceComponent

  Partial Public Class MISourceComponent

    Inherits System.ComponentModel.Component
    Implements IListSource, ISupportInitialize

    '----------------------------------------------------------------------------------------------------------------
    '----------------------------------------------------------------------------------------------------------------
    '----------------------------------------------------------------------------------------------------------------
    '----------------------------------------------------------------------------------------------------------------

    Public Sub ResetTable(ReadName As String)
      ' Only the one table named ReadName is read, so the request carries a single InfoTable built
      ' from the matching ListCollection entry rather than the whole list.
      Dim tableArray(0) As InfoTable
      Dim Y, Z As Integer
      Dim ser As Byte()
      Dim T As DataTable
      Dim DS As DataSet

      ' A linear scan by name that stops at the first match, so a later entry with the same name
      ' is never read.
      For N As Integer = 0 To Me.m_ListCollection.Count - 1

        If Me.m_ListCollection(N).TableName = ReadName Then

          tableArray(0) = New InfoTable
          tableArray(0).TableName = Me.m_ListCollection.Item(N).TableName
          tableArray(0).IsReadOnly = Me.m_ListCollection.Item(N).IsReadOnly
          tableArray(0).PageSize = Me.m_ListCollection.Item(N).PageSize
          tableArray(0).KeyIndex = Me.m_ListCollection.Item(N).KeyIndex
          tableArray(0).KeyOrder = Me.m_ListCollection.Item(N).KeyOrder
          ' Z counts the explicit tables. The explicit name, read-only and foreign-key arrays are
          ' filled in parallel from index 0 to Z - 1.
          Z = Me.m_ListCollection.Item(N).ExplicitList.Count
          tableArray(0).FKList = Me.m_ListCollection.Item(N).ImplicitList

          ' With no explicit tables, the three arrays are left as Nothing rather than empty
          ' arrays, and Exit For skips the copy loop.
          If Z < 1 Then
            tableArray(0).ExplicitList = Nothing
            tableArray(0).ExplicitIsReadOnly = Nothing
            tableArray(0).ExplicitFKList = Nothing
            Exit For
          Else
            ' ReDim takes an upper bound, so Z = 3 gives three slots, indices 0 to 2.
            ReDim tableArray(0).ExplicitList(Z - 1)
            ReDim tableArray(0).ExplicitIsReadOnly(Z - 1)
            ReDim tableArray(0).ExplicitFKList(Z - 1)
          End If

          For Y = 0 To Z - 1

            tableArray(0).ExplicitList(Y) = Me.m_ListCollection.Item(N).ExplicitList(Y).MyName
            tableArray(0).ExplicitIsReadOnly(Y) = Me.m_ListCollection.Item(N).ExplicitIsReadOnly(Y).ReadOnlyList
            ' ExpImplicitList is read with the same index as ExplicitList, so it needs at least Z
            ' entries.
            tableArray(0).ExplicitFKList(Y) = Me.m_ListCollection.Item(N).ExpImplicitList(Y).MyName
          Next
          Exit For
        End If
      Next

      Try
        ' Every read method here calls this before it contacts the server.
        Call MIUtils.ResetTimeoutTimer(Nothing)

        If mUseWS Then
          ' The web service takes the table descriptions as a serialized byte array, and the local
          ' path receives the same False argument.
          ser = SerializeParam(tableArray)
          DS = SProxy.ReadData(ser, False)
        Else
          ' A non-empty result from CheckActiveUser ends the call: nothing is sent, the datasets
          ' are untouched, and ErrorTable gets Source's error rows when Source could not answer.
          If CheckActiveUser() <> "" Then Exit Sub
          DS = (New Server.Source(tableArray)).SrcRead(False)
        End If

        ' Each non-Nothing response replaces ErrorTable. The old one is cleared, then swapped for
        ' the server's Errors table when present, so ErrorTable holds only the latest call's
        ' errors.
        If Not DS Is Nothing Then
          'Do not use the returned schema.  Use the schema from the form
          Me.ErrorTable.Clear()
          If DS.Tables.Contains("Errors") Then
            Me.ErrorTable = DS.Tables.Item("Errors")
            ' Removing Errors before the merge keeps it out of the bound dataset and out of the
            ' clear loop, which looks up each returned table in Me.DS by name.
            DS.Tables.Remove("Errors")
          End If
        End If

        If Not DS Is Nothing Then
          ' Me.DS is the component's dataset member, while the bare DS is the local response.
          ' Constraints are off while tables are emptied and refilled, so rows can arrive in any
          ' order. Turning them back on rechecks everything, and a violation lands in the generic
          ' catch with code 0.
          Me.DS.EnforceConstraints = False

          'Clear all tables before beginning the merge
          For Each T In DS.Tables
            ' Every table in the response must exist in Me.DS. The name lookup returns Nothing for
            ' an unknown table, and Clear would then throw.
            Me.DS.Tables(T.TableName).Clear()
          Next
          ' Like the paging methods, dates are converted and the rows accepted before the merge.
          UpdateFromISODateFields(DS)
          DS.AcceptChanges()
          Me.DS.Merge(DS)
          Me.DS.EnforceConstraints = True
        End If

      Catch Ex As Net.WebException
        ' Transport failures on the web service path are recorded with code 703 and the exception
        ' text.
        Call InsertErrRow(0, "", Ex.Message, 703, "")
      Catch Ex As Exception
        ' Server errors are recognised by a marker in the message text: "MISYSer" & 700 builds
        ' "MISYSer700". A message containing "MISYSer751" matches the second branch and records
        ' 751 with no text. The checks run in the order 700, 751, 752, and anything else is
        ' recorded with code 0 and the full message.
        If InStr(Ex.Message, "MISYSer" & 700) Then
          Call InsertErrRow(0, "", "", 700, "") 'No message for errors or transaction errors
        ElseIf InStr(Ex.Message, "MISYSer" & 751) Then
          Call InsertErrRow(0, "", "", 751, "") 'No message for errors or transaction errors
        ElseIf InStr(Ex.Message, "MISYSer" & 752) Then
          Call InsertErrRow(0, "", "", 752, "") 'No message for errors or transaction errors
        Else
          Call InsertErrRow(0, "", Ex.Message, 0, "")
        End If
        RestoreAfterFailedMerge(ReadName)
        Exit Sub
      End Try

    End Sub

    ''' <summary>
    ''' Loads the first page of TableName and replaces the matching tables of the bound dataset with
    ''' it. GetLast, GetNext, GetPrevious and RefreshTable follow the same sequence: fetch, strip
    ''' errors, clear, then merge.
    ''' </summary>
    Public Sub GetFirst(ByVal TableName As String, Optional ByVal pageSize As Integer = 0, Optional ByVal Filter As String = Nothing)

      Try
        Call MIUtils.ResetTimeoutTimer(Nothing)

        Dim DS As DataSet
        Dim T As DataTable

        If mUseWS Then
          ' The result of GetArray is serialized for the service. The local path passes the same
          ' array unserialized to Server.Source.
          Dim Ser As Byte() = SerializeParam(GetArray())
          ' A pageSize of 0 picks the unfiltered call, and Filter is then ignored. Any other value
          ' sends both the page size and the filter.
          If pageSize = 0 Then
            DS = SProxy.GetFirst(Ser, TableName)
          Else
            DS = SProxy.GetFirstWithFilter(Ser, TableName, pageSize, Filter)
          End If
        Else

          If CheckActiveUser() <> "" Then Exit Sub
          Dim srcServer As New Server.Source(GetArray())
          If pageSize = 0 Then
            DS = srcServer.SrcGetFirst(TableName, 0, Nothing)
          Else
            DS = srcServer.SrcGetFirst(TableName, pageSize, Filter)
          End If
        End If

        If Not DS Is Nothing Then

          Me.ErrorTable.Clear()
          If DS.Tables.Contains("Errors") Then
            Me.ErrorTable = DS.Tables.Item("Errors")
            DS.Tables.Remove("Errors")
          End If

          ' A response that held only an Errors table is empty after the removal above, so the
          ' bound data is left as it was.
          If DS.Tables.Count > 0 Then
            If Not parentForm Is Nothing Then
              ' Binding for TableName is suspended so bound controls do not react to each row
              ' removed and added. It resumes only after constraints are back on.
              parentForm.BindingContext(Me, TableName).SuspendBinding()
            End If

            Me.DS.EnforceConstraints = False

            'Clear all tables before beginning the merge
            For Each T In DS.Tables

              ' Only tables present in the response are cleared; other tables in Me.DS keep their
              ' rows.
              Me.DS.Tables(T.TableName).Clear()
            Next

            ' Dates are converted in the response before AcceptChanges, so the conversion edits
            ' are committed along with the fetched values.
            UpdateFromISODateFields(DS)
            ' AcceptChanges marks the incoming rows Unchanged. Merge keeps row states, so without
            ' this the fetched rows would show as pending inserts in the bound dataset.
            DS.AcceptChanges()
            Me.DS.Merge(DS)
            Me.DS.EnforceConstraints = True

            If Not parentForm Is Nothing Then
              parentForm.BindingContext(Me, TableName).ResumeBinding()
            End If
          End If
        End If

      Catch Ex As Net.WebException
        Call InsertErrRow(0, "", Ex.Message, 703, "") ''Connectivity Error. Check network connectivity and try again.
      Catch Ex As Exception
        If InStr(Ex.Message, "MISYSer" & 700) Then
          Call InsertErrRow(0, "", "", 700, "") 'No message for errors or transaction errors
        ElseIf InStr(Ex.Message, "MISYSer" & 751) Then
          Call InsertErrRow(0, "", "", 751, "") 'No message for errors or transaction errors
        ElseIf InStr(Ex.Message, "MISYSer" & 752) Then
          Call InsertErrRow(0, "", "", 752, "") 'No message for errors or transaction errors
        Else
          Call InsertErrRow(0, "", Ex.Message, 0, "")
        End If
        RestoreAfterFailedMerge(TableName)

      End Try

    End Sub

    ''' <summary>
    ''' Same sequence as GetFirst, but it asks for the last page of TableName.
    ''' </summary>
    Public Sub GetLast(ByVal TableName As String, Optional ByVal pageSize As Integer = 0, Optional ByVal Filter As String = Nothing)

      Try
        Call MIUtils.ResetTimeoutTimer(Nothing)

        Dim DS As DataSet
        Dim T As DataTable

        If mUseWS Then
          Dim ser As Byte() = SerializeParam(GetArray())
          If pageSize = 0 Then
            DS = SProxy.GetLast(ser, TableName)
          Else
            DS = SProxy.GetLastWithFilter(ser, TableName, pageSize, Filter)
          End If
        Else

          If CheckActiveUser() <> "" Then Exit Sub
          Dim srcServer As New Server.Source(GetArray())
          If pageSize = 0 Then
            DS = srcServer.SrcGetLast(TableName, 0, Nothing)
          Else
            DS = srcServer.SrcGetLast(TableName, pageSize, Filter)
          End If
        End If

        If Not DS Is Nothing Then

          Me.ErrorTable.Clear()
          If DS.Tables.Contains("Errors") Then
            Me.ErrorTable = DS.Tables.Item("Errors")
            DS.Tables.Remove("Errors")
          End If

          If DS.Tables.Count > 0 Then
            If Not parentForm Is Nothing Then
              parentForm.BindingContext(Me, TableName).SuspendBinding()
            End If

            Me.DS.EnforceConstraints = False

            'Clear all tables before beginning the merge
            For Each T In DS.Tables

              Me.DS.Tables(T.TableName).Clear()
            Next

            UpdateFromISODateFields(DS)
            DS.AcceptChanges()
            Me.DS.Merge(DS)
            Me.DS.EnforceConstraints = True

            If Not parentForm Is Nothing Then
              parentForm.BindingContext(Me, TableName).ResumeBinding()
            End If
          End If
        End If

      Catch Ex As Net.WebException
        Call InsertErrRow(0, "", Ex.Message, 703, "") ''Connectivity Error. Check network connectivity and try again.

      Catch Ex As Exception
        If InStr(Ex.Message, "MISYSer" & 700) Then
          Call InsertErrRow(0, "", "", 700, "") 'No message for errors or transaction errors
        ElseIf InStr(Ex.Message, "MISYSer" & 751) Then
          Call InsertErrRow(0, "", "", 751, "") 'No message for errors or transaction errors
        ElseIf InStr(Ex.Message, "MISYSer" & 752) Then
          Call InsertErrRow(0, "", "", 752, "") 'No message for errors or transaction errors
        Else
          Call InsertErrRow(0, "", Ex.Message, 0, "")
        End If
        RestoreAfterFailedMerge(TableName)

      End Try

    End Sub

    ''' <summary>
    ''' Pages forward from KeyValue. repLastLine is passed through unchanged to either server path.
    ''' </summary>
    Public Sub GetNext(ByVal TableName As String, ByVal KeyValue() As Object, Optional ByVal pageSize As Integer = 0, Optional ByVal Filter As String = Nothing, Optional ByVal repLastLine As Boolean = True)

      Try
        Call MIUtils.ResetTimeoutTimer(Nothing)


        Dim DS As DataSet
        Dim T As DataTable

        If mUseWS Then
          Dim ser As Byte() = SerializeParam(GetArray())
          If pageSize = 0 Then
            DS = SProxy.GetNext(ser, TableName, KeyValue, repLastLine)
          Else
            DS = SProxy.GetNextWithFilter(ser, TableName, KeyValue, pageSize, Filter, repLastLine)
          End If
        Else

          If CheckActiveUser() <> "" Then Exit Sub
          Dim srcServer As New Server.Source(GetArray())
          If pageSize = 0 Then
            DS = srcServer.SrcGetNext(TableName, KeyValue, 0, Nothing, repLastLine)
          Else
            DS = srcServer.SrcGetNext(TableName, KeyValue, pageSize, Filter, repLastLine)
          End If

        End If

        If Not DS Is Nothing Then
          Me.ErrorTable.Clear()
          If DS.Tables.Contains("Errors") Then
            Me.ErrorTable = DS.Tables.Item("Errors")
            DS.Tables.Remove("Errors")
          End If
        End If

        ' The Nothing check repeats because the error handling and the merge are separate blocks.
        ' A response of Nothing changes neither ErrorTable nor the data.
        If Not DS Is Nothing Then
          If DS.Tables.Count > 0 Then
            If Not parentForm Is Nothing Then
              parentForm.BindingContext(Me, TableName).SuspendBinding()
            End If
            Me.DS.EnforceConstraints = False

            'Clear all tables before beginning the merge
            For Each T In DS.Tables

              Me.DS.Tables(T.TableName).Clear()
            Next

            UpdateFromISODateFields(DS)
            DS.AcceptChanges()
            Me.DS.Merge(DS)
            Me.DS.EnforceConstraints = True
            If Not parentForm Is Nothing Then
              parentForm.BindingContext(Me, TableName).ResumeBinding()
            End If

          End If
        End If

      Catch Ex As Net.WebException
        Call InsertErrRow(0, "", Ex.Message, 703, "") ''Connectivity Error. Check network connectivity and try again.
      Catch Ex As Exception
        If InStr(Ex.Message, "MISYSer" & 700) Then
          Call InsertErrRow(0, "", "", 700, "") 'No message for errors or transaction errors
        ElseIf InStr(Ex.Message, "MISYSer" & 751) Then
          Call InsertErrRow(0, "", "", 751, "") 'No message for errors or transaction errors
        ElseIf InStr(Ex.Message, "MISYSer" & 752) Then
          Call InsertErrRow(0, "", "", 752, "") 'No message for errors or transaction errors
        Else
          Call InsertErrRow(0, "", Ex.Message, 0, "")
        End If
        RestoreAfterFailedMerge(TableName)

      End Try

    End Sub

    ''' <summary>
    ''' Pages backward from KeyValue with the same flow as GetNext, calling SrcGetPrev on the local
    ''' path.
    ''' </summary>
    Public Sub GetPrevious(ByVal TableName As String, ByVal KeyValue() As Object, Optional ByVal pageSize As Integer = 0, Optional ByVal Filter As String = Nothing, Optional ByVal repLastLine As Boolean = True)

      Try
        Call MIUtils.ResetTimeoutTimer(Nothing)

        Dim DS As DataSet
        Dim T As DataTable

        If mUseWS Then
          Dim ser As Byte() = SerializeParam(GetArray())
          If pageSize = 0 Then
            DS = SProxy.GetPrevious(ser, TableName, KeyValue, repLastLine)
          Else
            DS = SProxy.GetPreviousWithFilter(ser, TableName, KeyValue, pageSize, Filter, repLastLine)
          End If
        Else
          If CheckActiveUser() <> "" Then Exit Sub

          Dim srcServer As New Server.Source(GetArray())
          If pageSize = 0 Then
            DS = srcServer.SrcGetPrev(TableName, KeyValue, 0, Nothing, repLastLine)
          Else
            DS = srcServer.SrcGetPrev(TableName, KeyValue, pageSize, Filter, repLastLine)
          End If
        End If

        If Not DS Is Nothing Then
          Me.ErrorTable.Clear()
          If DS.Tables.Contains("Errors") Then
            Me.ErrorTable = DS.Tables.Item("Errors")
            DS.Tables.Remove("Errors")
          End If
        End If

        If Not DS Is Nothing Then
          If DS.Tables.Count > 0 Then
            If Not parentForm Is Nothing Then
              parentForm.BindingContext(Me, TableName).SuspendBinding()
            End If

            Me.DS.EnforceConstraints = False

            'Clear all tables before beginning the merge
            For Each T In DS.Tables

              Me.DS.Tables(T.TableName).Clear()
            Next

            UpdateFromISODateFields(DS)
            DS.AcceptChanges()

            Me.DS.Merge(DS)
            Me.DS.EnforceConstraints = True
            If Not parentForm Is Nothing Then
              parentForm.BindingContext(Me, TableName).ResumeBinding()
            End If


          End If
        End If
      Catch Ex As System.Net.WebException
        Call InsertErrRow(0, "", Ex.Message, 703, "") ''Connectivity Error. Check network connectivity and try again.
      Catch Ex As Exception
        If InStr(Ex.Message, "MISYSer" & 700) Then
          Call InsertErrRow(0, "", "", 700, "") 'No message for errors or transaction errors
        ElseIf InStr(Ex.Message, "MISYSer" & 751) Then
          Call InsertErrRow(0, "", "", 751, "") 'No message for errors or transaction errors
        ElseIf InStr(Ex.Message, "MISYSer" & 752) Then
          Call InsertErrRow(0, "", "", 752, "") 'No message for errors or transaction errors
        Else
          Call InsertErrRow(0, "", Ex.Message, 0, "")
        End If
        RestoreAfterFailedMerge(TableName)
      End Try

    End Sub

    ''' <summary>
    ''' Builds a schema-only dataset. Every listed table and each of its explicit tables become
    ''' separate entries, each read at one row, and then all rows are cleared.
    ''' </summary>
    Public Function CreateEmptyDataSet() As Boolean

      Try
        ' For example, an entry Orders with explicit table OrderLines yields the list Orders,
        ' OrderLines, and each is later read as its own top-level entry.
        Dim LiTe As New List(Of String)
        For I As Integer = 0 To Me.ListCollection.Count - 1
          Dim LiTe2 As String = Me.ListCollection(I).TableName
          LiTe.Add(LiTe2)
          For K As Integer = 0 To Me.ListCollection(I).ExplicitList.Count - 1
            Dim LiTe3 As String = Me.ListCollection(I).ExplicitList(K).MyName
            LiTe.Add(LiTe3)
          Next
        Next
        ' Only names survive the rebuild. Read-only flags, keys and explicit lists of the old
        ' entries are not copied into the new ones.
        Me.ListCollection.Clear()
        For X As Integer = 0 To LiTe.Count - 1
          Dim MyItem As New MyStructureClass
          MyItem.TableName = LiTe(X)
          ' A page size of 1 keeps the read small, since only the schema is kept afterwards.
          MyItem.PageSize = 1
          Me.ListCollection.Add(MyItem)
        Next
        ' ReadData catches its own exceptions, so True means only that nothing escaped to this
        ' method. Server failures are reported through ErrorTable and InsertErrRow, not through
        ' the return value.
        Call ReadData()
        ' DataSet.Clear removes the rows from every table but keeps the columns and relations read
        ' above.
        Me.DS.Clear()
        For Each R As MyStructureClass In Me.ListCollection
          ' After the empty read, every entry's page size is set to -1 for the reads that follow.
          R.PageSize = -1
        Next
        Return True
      Catch ex As Exception
        Call InsertErrRow(0, "", ex.Message, 0, "")
        Return False
      End Try
    End Function
    ''' <summary>
    ''' Reads all listed tables and installs the response as the component's dataset instead of
    ''' merging, so any schema or rows held before are discarded.
    ''' </summary>
    Public Sub ReadData()

      Try
        Call MIUtils.ResetTimeoutTimer(Nothing)

        Dim ser As Byte()
        Dim DS As DataSet

        If mUseWS Then
          ser = SerializeParam(GetArray())
          DS = SProxy.ReadData(ser, False)
        Else
          If CheckActiveUser() <> "" Then Exit Sub
          DS = (New Server.Source(GetArray())).SrcRead(False)
        End If

        If Not DS Is Nothing Then


          'Do not use the returned schema.  Use the schema from the form
          Me.ErrorTable.Clear()
          If DS.Tables.Contains("Errors") Then
            Me.ErrorTable = DS.Tables.Item("Errors")
            DS.Tables.Remove("Errors")
          End If
        End If

        If Not DS Is Nothing Then

          ' The old set is disposed before the swap, and m_DS stays Nothing until the new set is
          ' assigned a few lines below.
          If Not (Me.m_DS Is Nothing) Then
            Me.m_DS.Dispose()
            Me.m_DS = Nothing
          End If
          ' Here the date conversion and AcceptChanges apply to the very set that becomes m_DS.
          UpdateFromISODateFields(DS)
          DS.AcceptChanges()
          Me.m_DS = DS
          ' ResetManager runs only after m_DS points to the new set.
          Me.ResetManager()

        End If

      Catch Ex As Net.WebException
        Call InsertErrRow(0, "", Ex.Message, 703, "") ''Connectivity Error. Check network connectivity and try again.
      Catch Ex As Exception
        If InStr(Ex.Message, "MISYSer" & 700) Then
          Call InsertErrRow(0, "", "", 700, "") 'No message for errors or transaction errors
        ElseIf InStr(Ex.Message, "MISYSer" & 751) Then
          Call InsertErrRow(0, "", "", 751, "")
        ElseIf InStr(Ex.Message, "MISYSer" & 752) Then
          Call InsertErrRow(0, "", "", 752, "") 'No message for errors or transaction errors
        Else
          Call InsertErrRow(0, "", Ex.Message, 0, "")
        End If
        Exit Sub
      End Try

    End Sub

    ''' <summary>
    ''' Reloads TableName around KeyValue. Unlike the paging methods, it makes one server call in
    ''' both cases and always passes pageSize and Filter as given, including 0 and Nothing.
    ''' </summary>
    Public Sub RefreshTable(ByVal TableName As String, ByVal KeyValue() As Object,
                           Optional ByVal pageSize As Integer = 0, Optional ByVal Filter As String = Nothing)

      Try
        Call MIUtils.ResetTimeoutTimer(Nothing)

        Dim DS As DataSet
        Dim T As DataTable

        If mUseWS Then
          Dim Ser As Byte() = SerializeParam(GetArray())
          DS = SProxy.RefreshTable(Ser, TableName, KeyValue, pageSize, Filter)
        Else

          If CheckActiveUser() <> "" Then Exit Sub
          Dim srcServer As New Server.Source(GetArray())
          DS = srcServer.SrcRefresh(TableName, KeyValue, pageSize, Filter)
        End If

        If Not DS Is Nothing Then
          Me.ErrorTable.Clear()
          If DS.Tables.Contains("Errors") Then
            Me.ErrorTable = DS.Tables.Item("Errors")
            DS.Tables.Remove("Errors")
          End If
        End If

        If Not DS Is Nothing Then
          If DS.Tables.Count > 0 Then
            If Not parentForm Is Nothing Then
              parentForm.BindingContext(Me, TableName).SuspendBinding()
            End If
            ' From here on it matches the paging methods: clear the returned tables, convert
            ' dates, accept changes, merge, then re-enable constraints and binding.
            Me.DS.EnforceConstraints = False

            'Clear all tables before beginning the merge
            For Each T In DS.Tables

              Me.DS.Tables(T.TableName).Clear()
            Next

            UpdateFromISODateFields(DS)
            DS.AcceptChanges()
            Me.DS.Merge(DS)
            Me.DS.EnforceConstraints = True

            If Not parentForm Is Nothing Then
              parentForm.BindingContext(Me, TableName).ResumeBinding()
            End If
          End If
        End If

      Catch Ex As Net.WebException
        Call InsertErrRow(0, "", Ex.Message, 703, "") ''Connectivity Error. Check network connectivity and try again.
      Catch Ex As Exception
        If InStr(Ex.Message, "MISYSer" & 700) Then
          Call InsertErrRow(0, "", "", 700, "") 'No message for errors or transaction errors
        ElseIf InStr(Ex.Message, "MISYSer" & 751) Then
          Call InsertErrRow(0, "", "", 751, "") 'No message for errors or transaction errors
        ElseIf InStr(Ex.Message, "MISYSer" & 752) Then
          Call InsertErrRow(0, "", "", 752, "") 'No message for errors or transaction errors
        Else
          Call InsertErrRow(0, "", Ex.Message, 0, "")
        End If
        RestoreAfterFailedMerge(TableName)
      End Try

    End Sub

    Private Sub RestoreAfterFailedMerge(ByVal TableName As String)
      ' Constraints are off only inside the merge block, so this acts only when the merge stopped
      ' before they were turned back on.
      If Me.DS Is Nothing OrElse Me.DS.EnforceConstraints Then Exit Sub
      Try
        Me.DS.EnforceConstraints = True
      Catch
        ' The violation was already recorded by the caller's error row.
      End Try
      If Not parentForm Is Nothing Then
        parentForm.BindingContext(Me, TableName).ResumeBinding()
      End If
    End Sub

    ''' <summary>
    ''' Retrieves a custom record set
    ''' </summary>
    ''' <param name="fullSQLQuery">The SQL query to execute, check MIQE.USP_MIQUERY for query options</param>
    ''' <param name="mainTableName">The datatable name</param>
    ''' <param name="commandType">The querytype, default text</param>
    ''' <param name="commandParams">The SQL parameters to send in case the query has variables</param>
    ''' <param name="useCache">If set to true, the query/recordset will be saved in the cache</param>
    ''' <param name="cacheSlidingExpirationSeconds">The cache sliding expiration</param>
    ''' <returns>A dataset containing the queried table</returns>
    ''' <remarks></remarks>
    Public Function GetCustomRecordSet(ByVal fullSQLQuery As String, ByVal mainTableName As String, Optional ByVal commandType As CommandType = CommandType.Text, Optional ByVal commandParams() As SqlParameter = Nothing, Optional ByVal useCache As Boolean = False, Optional ByVal cacheSlidingExpirationSeconds As Double = 5) As DataSet
      ' Created up front so the early return after a failed user check hands back an empty DataSet
      ' rather than Nothing. A server call that returns Nothing still makes the function return
      ' Nothing.
      Dim DS As New DataSet
      Try
        Call MIUtils.ResetTimeoutTimer(Nothing)

        If mUseWS Then
          Dim ser As Byte() = SerializeParam(GetArray())
          ' Parameters are converted with ToMISqlParameterArrayList only when given; otherwise
          ' Nothing is sent. The result goes back to the caller and is never merged into the
          ' component's dataset.
          DS = SProxy.GetCustomRecordSet(ser, fullSQLQuery, mainTableName, commandType, If(commandParams IsNot Nothing, ToMISqlParameterArrayList(commandParams), Nothing), useCache, cacheSlidingExpirationSeconds)
        Else

          If CheckActiveUser() <> "" Then Return DS
          DS = (New Server.Source(GetArray())).SrcGetCustomRecordSet(fullSQLQuery, mainTableName, commandType, If(commandParams IsNot Nothing, ToMISqlParameterArrayList(commandParams), Nothing), useCache, cacheSlidingExpirationSeconds)
        End If

        ' Only the Errors table is taken out, and the rest of the response is returned as the
        ' server built it.
        If Not DS Is Nothing Then
          'Do not use the returned schema.  Use the schema from the form
          Me.ErrorTable.Clear()
          If DS.Tables.Contains("Errors") Then
            Me.ErrorTable = DS.Tables.Item("Errors")
            DS.Tables.Remove("Errors")
          End If
        End If
      Catch Ex As Net.WebException
        Call InsertErrRow(0, "", Ex.Message, 703, "") ''Connectivity Error. Check network connectivity and try again.
      Catch Ex As Exception
        If InStr(Ex.Message, "MISYSer" & 700) Then
          Call InsertErrRow(0, "", "", 700, "") 'No message for errors or transaction errors
        ElseIf InStr(Ex.Message, "MISYSer" & 751) Then
          Call InsertErrRow(0, "", "", 751, "") 'No message for errors or transaction errors
        ElseIf InStr(Ex.Message, "MISYSer" & 752) Then
          Call InsertErrRow(0, "", "", 752, "") 'No message for errors or transaction errors
        Else
          Call InsertErrRow(0, "", Ex.Message, 0, "")
        End If
      End Try
      ' After a caught exception, this returns whatever DS held at that point: the empty set if
      ' the server call itself threw.
      Return DS
    End Function
  End Class


End Namespace
