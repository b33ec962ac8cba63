Imports System
Imports System.Data
Imports System.Collections
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic
Imports System.Web.Services.Protocols
Imports System.Runtime.Serialization.Formatters
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Runtime.CompilerServices
Imports IxviLor.Shared.Transformation

Imports System.Threading.Thread
Imports IxviLor.ClientGlobals
Imports System.ComponentModel.DataAnnotations

Namespace IxviLor.Client.MISourceComponent
    Partial Public Class MISourceComponent
        Inherits System.ComponentModel.Component


#Region "Component Designer generated code "

#End Region

#Region "Methods"

        ''' <summary>
        ''' Returns the server's count result as a DataSet and does not touch DS; on any exception
        ''' it returns an empty or partial DataSet, and the error details are in ErrorTable.
        ''' </summary>
        Public Function FindByCountSearch(ByVal TableName As String,
                            ByVal Search As String, Optional ByVal newPageSize As Integer = 0,
                            Optional ByVal DetailFilters As Hashtable = Nothing, Optional ByVal useCache As Boolean = False,
                      Optional ByVal cacheSlidingExpirationSeconds As Double = 5) As DataSet

            Dim ret As New DataSet
            ' Zero means keep the current page size; any other value is written to every
            ' m_ListCollection entry for this table before the request is sent.
            If newPageSize <> 0 Then
                For i As Integer = 0 To m_ListCollection.Count - 1
                    If m_ListCollection(i).TableName = TableName Then m_ListCollection(i).PageSize = newPageSize
                Next
            End If

            ' Flattens the filters into "key|value" strings, so {"Status": "Open"} becomes
            ' {"Status|Open"}; Nothing or an empty Hashtable gives an empty array, and the element
            ' order follows the Hashtable's own order.
            Dim DF(-1) As String
            If Not DetailFilters Is Nothing Then
                ReDim DF(DetailFilters.Count - 1)
                Dim DFI As Integer = 0
                For Each s As String In DetailFilters.Keys
                    Dim sFieldVal As String = s & "|" & DetailFilters.Item(s)
                    DF(DFI) = sFieldVal
                    DFI += 1
                Next
            End If

            Try
                ' Avoids the user being logged off while importing BOM and PO
                MIUtils.ResetTimeoutTimer()


                ' Both branches build their request from GetArray(); the web path serializes it
                ' with SerializeParam into a byte array, and the direct path passes it
                ' unserialized to the Source constructor.
                If mUseWS Then
                    Dim ArrObj() As Object = GetArray()
                    Dim b_Object() As Byte = SerializeParam(ArrObj)
                    ret = SProxy.GetCountSearch(b_Object, TableName, Search, DF, useCache, cacheSlidingExpirationSeconds)
                Else
                    ' A non-empty string from CheckActiveUser stops the call before the server is
                    ' reached, and the empty DataSet is returned.
                    If CheckActiveUser() <> "" Then Return ret
                    Dim s As New IxviLor.Server.Source(GetArray())
                    ret = s.SrcGetCountSearch(TableName, Search, DF, useCache, cacheSlidingExpirationSeconds)
                End If

                ' The server reports its errors in a table named "Errors" inside the result; it is
                ' moved into ErrorTable and removed, so callers only see data tables.
                If Not ret Is Nothing Then
                    ErrorTable.Clear()
                    If ret.Tables.Contains("Errors") Then
                        ErrorTable = ret.Tables("Errors")
                        ret.Tables.Remove("Errors")
                    End If

                End If
            Catch Excep As System.Net.WebException
                ' Network failures are recorded with code 703 and the exception text.
                InsertErrRow(0, "", Excep.Message, 703)
            Catch Excep As System.Exception

                ' Server errors are recognised by the tag "MISYSer" followed by the code inside
                ' the message, for example "MISYSer700"; a known code is recorded without the
                ' message text, and anything else is recorded with code 0 and the full message.
                If InStr(Excep.Message, "MISYSer" & 700) Then
                    InsertErrRow(0, "", "", 700)
                ElseIf InStr(Excep.Message, "MISYSer" & 751) Then          ' PK violation
                    InsertErrRow(0, "", "", 751)
                ElseIf InStr(Excep.Message, "MISYSer" & 752) Then          ' Duplicate Key violation
                    InsertErrRow(0, "", "", 752)
                Else
                    InsertErrRow(0, "", Excep.Message, 0)
                End If


            End Try
            Return ret
        End Function


        ''' <summary>
        ''' Works like FindByCountSearch but calls the full-query search; there are no cache
        ''' arguments, and the result is returned instead of being merged into DS.
        ''' </summary>
        Public Function FindBySearchFullQuery(ByVal TableName As String,
                            ByVal Search As String, Optional ByVal newPageSize As Integer = 0,
                            Optional ByVal DetailFilters As Hashtable = Nothing) As DataSet

            Dim ret As New DataSet
            If newPageSize <> 0 Then
                For i As Integer = 0 To m_ListCollection.Count - 1
                    If m_ListCollection(i).TableName = TableName Then m_ListCollection(i).PageSize = newPageSize
                Next
            End If

            Dim DF(-1) As String
            If Not DetailFilters Is Nothing Then
                ReDim DF(DetailFilters.Count - 1)
                Dim DFI As Integer = 0
                For Each s As String In DetailFilters.Keys
                    Dim sFieldVal As String = s & "|" & DetailFilters.Item(s)
                    DF(DFI) = sFieldVal
                    DFI += 1
                Next
            End If

            Try
                ' Avoids the user being logged off while importing BOM and PO
                MIUtils.ResetTimeoutTimer()

                If mUseWS Then
                    Dim ArrObj() As Object = GetArray()
                    Dim b_Object() As Byte = SerializeParam(ArrObj)
                    ret = SProxy.GetRecSearchFullQuery(b_Object, TableName, Search, DF)
                Else
                    If CheckActiveUser() <> "" Then Return ret
                    Dim s As New IxviLor.Server.Source(GetArray())
                    ret = s.SrcGetSearchFullQuery(TableName, Search, DF)
                End If

                If Not ret Is Nothing Then
                    ErrorTable.Clear()
                    If ret.Tables.Contains("Errors") Then
                        ErrorTable = ret.Tables("Errors")
                        ret.Tables.Remove("Errors")
                    End If
                End If
            Catch Excep As System.Net.WebException
                InsertErrRow(0, "", Excep.Message, 703)
            Catch Excep As System.Exception

                If InStr(Excep.Message, "MISYSer" & 700) Then
                    InsertErrRow(0, "", "", 700)
                ElseIf InStr(Excep.Message, "MISYSer" & 751) Then          ' PK violation
                    InsertErrRow(0, "", "", 751)
                ElseIf InStr(Excep.Message, "MISYSer" & 752) Then          ' Duplicate Key violation
                    InsertErrRow(0, "", "", 752)
                Else
                    InsertErrRow(0, "", Excep.Message, 0)
                End If
            End Try

            Return ret
        End Function
        ''' <summary>
        ''' Unlike the two functions above, returns nothing: the search result replaces the matching
        ''' tables in DS, so bound controls show the new rows.
        ''' </summary>
        Public Sub FindByRecSearch(ByVal TableName As String,
                                   ByVal Search As String, Optional ByVal newPageSize As Integer = 0,
                                   Optional ByVal DetailFilters As Hashtable = Nothing, Optional ByVal groupByFields As String = Nothing,
                                   Optional ByVal useCache As Boolean = False, Optional ByVal cacheSlidingExpirationSeconds As Double = 5,
                                   Optional ByVal addWhereToFilter As Boolean = True,
                                   Optional ByVal removeDuplicateRecords As Boolean = False)
            If newPageSize <> 0 Then
                For i As Integer = 0 To m_ListCollection.Count - 1
                    If m_ListCollection(i).TableName = TableName Then m_ListCollection(i).PageSize = newPageSize
                Next
            End If

            Dim DF(-1) As String
            If Not DetailFilters Is Nothing Then
                ReDim DF(DetailFilters.Count - 1)
                Dim DFI As Integer = 0
                For Each s As String In DetailFilters.Keys
                    Dim sFieldVal As String = s & "|" & DetailFilters.Item(s)
                    DF(DFI) = sFieldVal
                    DFI += 1
                Next
            End If

            Dim ret As New DataSet
            Dim bindingSuspended As Boolean = False
            Try
                ' Avoids the user being logged off while importing BOM and PO
                MIUtils.ResetTimeoutTimer()

                If mUseWS Then
                    ' With no proxy, the DataSet stays empty and the merge below has no tables to
                    ' clear or add.
                    If Not SProxy Is Nothing Then
                        Dim ArrObj() As Object = GetArray()
                        Dim b_Object() As Byte = SerializeParam(ArrObj)
                        ret = SProxy.GetRecSearch(b_Object, TableName, Search, DF, groupByFields, useCache, cacheSlidingExpirationSeconds, addWhereToFilter, removeDuplicateRecords)
                    End If
                Else
                    If CheckActiveUser() <> "" Then Exit Sub
                    Dim s As New IxviLor.Server.Source(GetArray())
                    ret = s.SrcGetRecSearch(TableName, Search, DF, groupByFields, useCache, cacheSlidingExpirationSeconds, addWhereToFilter, removeDuplicateRecords)
                End If

                ' An "Errors" table is moved out only when ErrorTable exists; otherwise it stays
                ' in the result and is merged into DS with the data.
                If Not ret Is Nothing AndAlso Not ErrorTable Is Nothing Then
                    ErrorTable.Clear()
                    If ret.Tables.Contains("Errors") Then
                        ErrorTable = ret.Tables("Errors")
                        ret.Tables.Remove("Errors")
                    End If
                End If

                ' There is nothing to merge when the server returned no DataSet, or when DS is
                ' Nothing.
                If ret Is Nothing OrElse DS Is Nothing Then Exit Sub
                If parentForm IsNot Nothing Then
                    parentForm.BindingContext(Me, TableName).SuspendBinding()
                End If
                bindingSuspended = True

                ' Constraints are off while tables are emptied and refilled, so rows that are
                ' briefly orphaned or duplicated during the merge do not throw.
                DS.EnforceConstraints = False
                For Each dt As DataTable In ret.Tables
                    ' Every table name in the result must already exist in DS; otherwise the
                    ' lookup returns Nothing, and the exception is recorded through the catch
                    ' below.
                    DS.Tables(dt.TableName).Clear()
                Next
                UpdateFromISODateFields(ret)
                ' Accepting changes before the merge brings the fetched rows into DS as Unchanged,
                ' so a later FlushDT does not send them back as edits.
                ret.AcceptChanges()
                DS.Merge(ret)
                ' Constraints are switched back on only for ungrouped searches; after a grouped
                ' search DS keeps EnforceConstraints False until a later call resets it.
                If String.IsNullOrWhiteSpace(groupByFields) Then
                    DS.EnforceConstraints = True
                End If

                If parentForm IsNot Nothing Then
                    parentForm.BindingContext(Me, TableName).ResumeBinding()
                End If
                bindingSuspended = False
            Catch Excep As System.Net.WebException
                InsertErrRow(0, "", Excep.Message, 703)
            Catch Excep As System.Exception

                If InStr(Excep.Message, "MISYSer" & 700) Then
                    InsertErrRow(0, "", "", 700)
                    Exit Sub
                ElseIf InStr(Excep.Message, "MISYSer" & 751) Then
                    InsertErrRow(0, "", "", 751)
                ElseIf InStr(Excep.Message, "MISYSer" & 752) Then          ' Duplicate Key violation
                    InsertErrRow(0, "", "", 752)
                Else
                    InsertErrRow(0, "", Excep.Message, 0)
                End If
            Finally
                If bindingSuspended Then RestoreMergeState(TableName, String.IsNullOrWhiteSpace(groupByFields))
            End Try
        End Sub

        ''' <summary>
        ''' Fetches the record matching the key values and replaces DS's copy of every table the
        ''' server returns; a server error leaves DS unchanged and is recorded in ErrorTable.
        ''' </summary>
        Public Sub ReadOne(ByVal tblName As String, ByVal fldValues() As Object, Optional ByVal useCache As Boolean = False, Optional ByVal cacheSlidingExpirationSeconds As Double = 5)
            Dim bindingSuspended As Boolean = False
            Try
                ' Avoids the user being logged off while importing BOM and PO
                MIUtils.ResetTimeoutTimer()

                Dim InvDS As DataSet
                If mUseWS Then
                    Dim ArrObj() As Object = GetArray()
                    Dim b_Object() As Byte = SerializeParam(ArrObj)
                    InvDS = SProxy.ReadOne(b_Object, tblName, fldValues, useCache, cacheSlidingExpirationSeconds)
                Else
                    If CheckActiveUser() <> "" Then Exit Sub
                    Dim s As New IxviLor.Server.Source(GetArray())
                    InvDS = s.SrcReadOne(tblName, fldValues, useCache, cacheSlidingExpirationSeconds)
                End If

                If InvDS IsNot Nothing Then
                    ErrorTable.Clear()
                    If InvDS.Tables.Contains("Errors") Then
                        ErrorTable = InvDS.Tables("Errors")
                        InvDS.Tables.Remove("Errors")
                    End If
                End If
                ' A Nothing result ends the call here, before binding is suspended or any table is
                ' cleared.
                If InvDS Is Nothing Then Exit Sub
                For Each dt As DataTable In InvDS.Tables
                    If Not DS.Tables.Contains(dt.TableName) Then Throw New DataException("Table " & dt.TableName & " is not in DS.")
                Next

                If parentForm IsNot Nothing Then
                    parentForm.BindingContext(Me, tblName).SuspendBinding()
                End If
                bindingSuspended = True

                DS.EnforceConstraints = False
                For Each dt As DataTable In InvDS.Tables
                    DS.Tables(dt.TableName).Clear()
                Next
                UpdateFromISODateFields(InvDS)
                InvDS.AcceptChanges()
                DS.Merge(InvDS)
                ' Unlike FindByRecSearch, this method always turns constraints back on, so the
                ' merged rows must satisfy DS's keys and relations.
                DS.EnforceConstraints = True

                If parentForm IsNot Nothing Then
                    parentForm.BindingContext(Me, tblName).ResumeBinding()
                End If
                bindingSuspended = False

            Catch Excep As System.Net.WebException
                InsertErrRow(0, "", Excep.Message, 703)
            Catch Excep As System.Exception
                If InStr(Excep.Message, "MISYSer" & 700) Then
                    InsertErrRow(0, "", "", 700)

                    Exit Sub
                ElseIf InStr(Excep.Message, "MISYSer" & 751) Then          ' PK violation
                    InsertErrRow(0, "", "", 751)
                ElseIf InStr(Excep.Message, "MISYSer" & 752) Then          ' Duplicate Key violation
                    InsertErrRow(0, "", "", 752)
                Else
                    InsertErrRow(0, "", Excep.Message, 0)
                End If

            Finally
                If bindingSuspended Then RestoreMergeState(tblName, True)
            End Try
        End Sub

        ''' <summary>
        ''' Makes one ReadOne request per key array and gathers all the returned rows into tblName;
        ''' with three key arrays, three requests are sent and up to three records end up in the
        ''' table.
        ''' </summary>
        Public Sub ReadAll(ByVal tblName As String, ByVal fldValues As Object()(), Optional ByVal useCache As Boolean = False, Optional ByVal cacheSlidingExpirationSeconds As Double = 5)
            Dim InvDS As New DataSet
            Dim bindingSuspended As Boolean = False
            Try
                ' Avoids the user being logged off while importing BOM and PO
                MIUtils.ResetTimeoutTimer()


                ' The error table is cleared once, before the loop, so errors from every request
                ' pile up in it instead of replacing each other.
                ErrorTable.Clear()
                If parentForm IsNot Nothing Then
                    parentForm.BindingContext(Me, tblName).SuspendBinding()
                End If
                bindingSuspended = True

                DS.EnforceConstraints = False
                ' Only the target table is emptied, and only once, so each record merged in the
                ' loop adds to the records before it.
                DS.Tables(tblName).Clear()
                For Each fldValue As Object() In fldValues
                    If mUseWS Then
                        Dim ArrObj() As Object = GetArray()
                        Dim b_Object() As Byte = SerializeParam(ArrObj)
                        InvDS = SProxy.ReadOne(b_Object, tblName, fldValue, useCache, cacheSlidingExpirationSeconds)

                    Else
                        If CheckActiveUser() <> "" Then Exit Sub
                        Dim s As New IxviLor.Server.Source(GetArray())
                        InvDS = s.SrcReadOne(tblName, fldValue, useCache, cacheSlidingExpirationSeconds)
                    End If

                    If (Not InvDS Is Nothing) Then
                        If InvDS.Tables.Contains("Errors") Then
                            ' Merge, not assignment, keeps the errors from earlier iterations.
                            ErrorTable.Merge(InvDS.Tables("Errors"))
                            InvDS.Tables.Remove("Errors")
                        End If
                    End If

                    ' A request that returned nothing is skipped, and the loop continues with the
                    ' next key array.
                    If InvDS Is Nothing Then Continue For
                    UpdateFromISODateFields(InvDS)
                    InvDS.AcceptChanges()
                    DS.Merge(InvDS)
                Next

                ' Constraints come back on only after all records are merged, so the combined set
                ' must satisfy DS's keys.
                DS.EnforceConstraints = True

                If parentForm IsNot Nothing Then
                    parentForm.BindingContext(Me, tblName).ResumeBinding()
                End If
                bindingSuspended = False

            Catch Excep As System.Net.WebException
                InsertErrRow(0, "", Excep.Message, 703)
            Catch Excep As System.Exception
                If InStr(Excep.Message, "MISYSer" & 700) Then
                    InsertErrRow(0, "", "", 700)
                    Exit Sub
                ElseIf InStr(Excep.Message, "MISYSer" & 751) Then          ' PK violation
                    InsertErrRow(0, "", "", 751)
                ElseIf InStr(Excep.Message, "MISYSer" & 752) Then          ' Duplicate Key violation
                    InsertErrRow(0, "", "", 752)
                Else
                    InsertErrRow(0, "", Excep.Message, 0)
                End If
            Finally
                If bindingSuspended Then RestoreMergeState(tblName, True)
                InvDS = Nothing
            End Try
        End Sub

        '****************************************************
        '*Function: CheckRecordExists
        '*Purpose:  Reads one record, checks if it exists based on the DS.Table
        '*Returns:  True/False
        '*
        '****************************************************
        Public Function CheckRecordExists(ByVal tblName As String, ByVal fldValues() As Object) As Boolean
            ' Returns True only when the result contains a table named tblName that has at least
            ' one row; a missing table, a Nothing result, an inactive user or any exception all
            ' return False.
            Try
                ' Avoids the user being logged off while importing BOM and PO
                MIUtils.ResetTimeoutTimer()


                Dim InvDS As DataSet
                If mUseWS Then
                    Dim ArrObj() As Object = GetArray()
                    Dim b_Object() As Byte = SerializeParam(ArrObj)
                    InvDS = SProxy.CheckRecordExists(b_Object, tblName, fldValues)
                Else
                    If CheckActiveUser() <> "" Then Return False
                    Dim s As New IxviLor.Server.Source(GetArray())
                    InvDS = s.SrcCheckRecordExists(tblName, fldValues)
                End If

                If Not InvDS Is Nothing Then
                    ErrorTable.Clear()
                    If InvDS.Tables.Contains("Errors") Then
                        ErrorTable = InvDS.Tables("Errors")
                        InvDS.Tables.Remove("Errors")
                    End If
                End If

                ' Exit Function returns the Boolean default, which is False.
                If InvDS Is Nothing Then Exit Function

                ' A missing table is treated the same as an empty one.
                If (InvDS.Tables.Contains(tblName)) Then
                    If InvDS.Tables(tblName).Rows.Count = 0 Then
                        Return False
                    Else
                        Return True
                    End If
                End If
                Return False

            Catch Excep As System.Net.WebException
                InsertErrRow(0, "", Excep.Message, 703)
            Catch Excep As System.Exception
                If InStr(Excep.Message, "MISYSer" & 700) Then
                    InsertErrRow(0, "", "", 700)

                    Exit Function
                ElseIf InStr(Excep.Message, "MISYSer" & 751) Then          ' PK violation
                    InsertErrRow(0, "", "", 751)
                ElseIf InStr(Excep.Message, "MISYSer" & 752) Then          ' Duplicate Key violation
                    InsertErrRow(0, "", "", 752)
                Else
                    InsertErrRow(0, "", Excep.Message, 0)
                End If

            End Try

            ' Reached only after an exception was caught and recorded, so a failed check reads as
            ' "record not found".
            Return False

        End Function

        '*Action: when drRow is passed then it will just update one record and when no drRow is passed the whole table is sent

        Public Sub FlushDT(ByVal TableName As String, Optional ByVal fieldName As String = Nothing, Optional ByVal drRow As DataRow = Nothing)
            ' Three cases: with no fieldName the whole table is sent and any drRow is ignored;
            ' with a fieldName but no drRow the field-level flush is used; with both, only the row
            ' whose key values are taken from drRow is sent.
            Dim DSChanged As DataSet
            Dim fkeyFldValues() As Object

            ' Date fields are converted before the copy, so both DS and DScopy hold the converted
            ' values, and UpdateFromISODateFields converts them back in the server's answer below.
            UpdateISODateFields(DS)

            ' The direct path hands this snapshot to the server, while the web path passes DS
            ' itself to the proxy.
            Dim DScopy As DataSet = DS.Copy()

            If Not drRow Is Nothing Then
                ' Key values are read in PrimaryKey column order; for a key (OrderNo, LineNo) the
                ' array becomes {drRow("OrderNo"), drRow("LineNo")}, and a table with no primary
                ' key gives an empty array, which still picks the single-row branch.
                Dim pkCols() As DataColumn = DS.Tables(TableName).PrimaryKey
                ReDim fkeyFldValues(pkCols.Length - 1)
                For k As Integer = 0 To pkCols.Length - 1
                    fkeyFldValues(k) = drRow(pkCols(k).ColumnName)
                Next
            Else
                fkeyFldValues = Nothing
            End If

            Try
                ' AddVsDel runs with AllowEvents False, and the flag is set back to True right
                ' after it.
                AllowEvents = False
                AddVsDel(DS.Tables(TableName))
                AllowEvents = True

                MIUtils.ResetTimeoutTimer()

                SetRequestDateTime()

                If mUseWS Then
                    Dim ArrObj() As Object = GetArray()
                    Dim b_Object() As Byte = SerializeParam(ArrObj)
                    ' This branch order repeats the rules above for the web path: FlushDT, then
                    ' FlushDTField, then FlushDR.
                    If fieldName Is Nothing Then
                        DSChanged = SProxy.FlushDT(b_Object, DS, TableName)
                    ElseIf fkeyFldValues Is Nothing Then
                        DSChanged = SProxy.FlushDTField(b_Object, DS, TableName, fieldName)
                    Else
                        DSChanged = SProxy.FlushDR(b_Object, DS, TableName, fieldName, fkeyFldValues)
                    End If
                Else
                    If CheckActiveUser() <> "" Then Exit Sub
                    Dim s As New IxviLor.Server.Source(GetArray())
                    If fieldName Is Nothing Then
                        ' The direct path uses one SrcFlush entry point and passes Nothing for
                        ' whichever arguments the chosen case leaves out.
                        DSChanged = s.SrcFlush(DScopy, TableName, Nothing, Nothing)
                    ElseIf fkeyFldValues Is Nothing Then
                        DSChanged = s.SrcFlush(DScopy, TableName, fieldName, Nothing)
                    Else
                        DSChanged = s.SrcFlush(DScopy, TableName, fieldName, fkeyFldValues)
                    End If
                End If

                ' The server's "Errors" table replaces ErrorTable and is removed before the merge,
                ' so it never enters DS.
                ErrorTable.Clear()
                If DSChanged.Tables.Contains("Errors") Then
                    ErrorTable = DSChanged.Tables("Errors")
                    DSChanged.Tables.Remove("Errors")
                End If
                UpdateFromISODateFields(DSChanged)

                ' Merging the server's answer brings its changed rows back into DS.
                DS.Merge(DSChanged)

            Catch Excep As System.Net.WebException
                InsertErrRow(0, "", Excep.Message, 703)
                Exit Sub
            Catch Excep As System.Exception
                If InStr(Excep.Message, "MISYSer" & 700) Then
                    InsertErrRow(0, "", "", 700)
                    Exit Sub
                ElseIf InStr(Excep.Message, "MISYSer" & 751) Then          ' PK violation
                    InsertErrRow(0, "", "", 751)
                ElseIf InStr(Excep.Message, "MISYSer" & 752) Then          ' Duplicate Key violation
                    InsertErrRow(0, "", "", 752)
                Else
                    InsertErrRow(0, "", Excep.Message, 0)
                End If

            Finally
                ' Runs even after an early Exit Sub or an exception, so events are never left
                ' switched off.
                AllowEvents = True
            End Try
        End Sub

        Private Sub RestoreMergeState(ByVal bindName As String, ByVal enforce As Boolean)
            Try
                If enforce AndAlso DS IsNot Nothing Then DS.EnforceConstraints = True
            Catch
                ' The failure that left them off is already in ErrorTable.
            End Try
            If parentForm IsNot Nothing Then
                parentForm.BindingContext(Me, bindName).ResumeBinding()
            End If
        End Sub


#End Region

    End Class


End Namespace
