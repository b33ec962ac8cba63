#Region " Imports "

Imports IxviLor.Globals.MIGlobalUtils
Imports IxviLor.ClientGlobals.MIUtils
Imports IxviLor.TblDefManager.MITblDefManager

#End Region

Namespace IxviLor.Client.MISourceComponent
	Partial Public Class MISourceComponent
		Inherits System.ComponentModel.Component
		Implements System.ComponentModel.ISupportInitialize
		Implements System.ComponentModel.IListSource

#Region " Methods "

        ''' <summary>
        ''' Added rows always count as needing an update. Modified rows count only when the column's
        ''' null-ness or value differs between the Original and Current versions. Unchanged, Deleted
        ''' and Detached rows return False. For example, Original DBNull and Current holding a date
        ''' gives True, and DBNull in both versions gives False.
        ''' </summary>
        Private Function ColNeedsUpdate(ByRef dr As DataRow, ByVal colName As String) As Boolean
            If dr.RowState = DataRowState.Added Then Return True
            If dr.RowState = DataRowState.Modified Then
                ' The case where both versions are null is settled first, so the value comparison
                ' further down never compares two DBNull values.
                If IsDBNull(dr(colName, DataRowVersion.Original)) AndAlso IsDBNull(dr(colName, DataRowVersion.Current)) Then
                    Return False
                ElseIf (IsDBNull(dr(colName, DataRowVersion.Original)) AndAlso Not IsDBNull(dr(colName, DataRowVersion.Current))) OrElse _
                  ((Not IsDBNull(dr(colName, DataRowVersion.Original))) AndAlso IsDBNull(dr(colName, DataRowVersion.Current))) OrElse _
                  dr(colName, DataRowVersion.Original) <> dr(colName, DataRowVersion.Current) Then
                    Return True
                End If
            End If
            Return False
        End Function

        'Updates the real date fields from the ISO date fields so they match
        Private Sub UpdateFromISODateFields(ByRef ds As DataSet)
            ' For each table, builds a map from date column name to the text column that holds its
            ' ISO form. The row overload then reads every mapped text column and writes the parsed
            ' date back into the date column.
            For Each dtbl As DataTable In ds.Tables
                Dim calcDates As New Hashtable
                For Each dc As DataColumn In dtbl.Columns
                    If dc.DataType Is GetType(DateTime) Then
                        ' Here the key is the DateTime column itself and the value is the text
                        ' column that GetRealDateCol returns for it. The pair is kept only if that
                        ' text column exists in the table.
                        Dim realColName As String = GetRealDateCol(dtbl.TableName, dc.ColumnName)
                        If realColName IsNot Nothing AndAlso dtbl.Columns.Contains(realColName) Then
                            calcDates.Add(dc.ColumnName, realColName)
                        End If
                    End If
                    ' In tables whose name starts with "proctbl" (ignoring case), a column named
                    ' like "isodate>DUE" is paired with "DUE". Substring(8) strips the
                    ' eight-character prefix, and the pairing needs "DUE" to exist and be a
                    ' DateTime column.
                    If dtbl.TableName.ToLower.StartsWith("proctbl") AndAlso _
                      dc.ColumnName.ToLower.StartsWith("isodate>") AndAlso _
                      dtbl.Columns.Contains(dc.ColumnName.Substring(8)) AndAlso dtbl.Columns(dc.ColumnName.Substring(8)).DataType Is GetType(DateTime) Then
                        ' Hashtable.Add throws if this date column was already mapped by the
                        ' GetRealDateCol branch above.
                        calcDates.Add(dc.ColumnName.Substring(8), dc.ColumnName)
                    End If
                Next
                ' A non-zero count converts to True, so tables with no date/text pairs are skipped
                ' without walking their rows.
                If calcDates.Keys.Count Then
                    For Each dr As DataRow In dtbl.Rows
                        UpdateFromISODateFields(dr, calcDates)
                    Next
                End If
            Next
        End Sub

        'Updates the real date fields of a row from its ISO date fields so they match
        Private Sub UpdateFromISODateFields(ByRef dr As DataRow, ByVal calcdates As Hashtable)
            ' Deleted rows are skipped because reading their current values throws.
            If dr.RowState = DataRowState.Deleted Then Exit Sub
            If calcdates.Keys.Count Then
                For Each realColName As String In calcdates.Keys
                    ' In "proctbl" tables the text is always parsed as a date-only ISO string,
                    ' whatever the column's definition says.
                    If dr.Table.TableName.ToLower.StartsWith("proctbl") Then
                        If IsDBNull(dr.Item(calcdates(realColName))) Then
                            If Not IsDBNull(dr(realColName)) Then
                                dr(realColName) = DBNull.Value
                            End If
                        Else
                            Dim Value As Date = ConvertFromISODateString(dr.Item(calcdates(realColName)))
                            ' The date column is written only when the value differs, so rows
                            ' whose dates already match do not become Modified.
                            If (IsDBNull(dr(realColName)) AndAlso Not IsDBNull(Value)) OrElse (dr(realColName) <> Value) Then
                                dr(realColName) = Value
                            End If
                        End If
                    Else
                        ' In other tables, a text column whose field definition has LENGTH 8 is
                        ' parsed as a date-only string. Any other length is parsed as a date-time
                        ' string.
                        If GetFieldDef(dr.Table.TableName, calcdates(realColName), False)("LENGTH") = 8 Then
                            If IsDBNull(dr.Item(calcdates(realColName))) Then
                                If Not IsDBNull(dr(realColName)) Then
                                    dr(realColName) = DBNull.Value
                                End If
                            Else
                                Dim Value As Date = ConvertFromISODateString(dr.Item(calcdates(realColName)))
                                If (IsDBNull(dr(realColName)) AndAlso Not IsDBNull(Value)) OrElse (dr(realColName) <> Value) Then
                                    dr(realColName) = Value
                                End If
                            End If
                        Else
                            If IsDBNull(dr.Item(calcdates(realColName))) Then
                                If Not IsDBNull(dr(realColName)) Then
                                    dr(realColName) = DBNull.Value
                                End If
                            Else
                                ' Text that is empty or only whitespace clears the date to DBNull
                                ' instead of being parsed. Only this date-time branch makes that
                                ' check.
                                If CStr(dr.Item(calcdates(realColName))).Trim.Length Then
                                    Dim Value As Date = ConvertFromISODateTimeString(dr.Item(calcdates(realColName)))
                                    If (IsDBNull(dr(realColName)) AndAlso Not IsDBNull(Value)) OrElse (dr(realColName) <> Value) Then
                                        dr(realColName) = Value
                                    End If
                                Else
                                    If Not IsDBNull(dr(realColName)) Then
                                        dr(realColName) = DBNull.Value
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next
            End If
        End Sub

        ''' <summary>
        ''' Runs only when the data set has pending changes. It pushes each changed date column into
        ''' its ISO text column, which is the opposite direction to UpdateFromISODateFields.
        ''' </summary>
        Private Sub UpdateISODateFields(ByRef ds As DataSet)
            If ds.HasChanges Then
                AllowEvents = False
                For Each dtbl As DataTable In ds.Tables
                    Dim calcDates As New Hashtable
                    For Each dc As DataColumn In dtbl.Columns
                        Dim blnIsKey As Boolean = False
                        ' Date columns that belong to the primary key are left out, so their text
                        ' columns are never rewritten in this direction.
                        For Each ky As DataColumn In dtbl.PrimaryKey
                            If ky.ColumnName = dc.ColumnName Then
                                blnIsKey = True
                                Exit For
                            End If
                        Next
                        If blnIsKey = False AndAlso dc.DataType Is GetType(DateTime) Then
                            Dim calcColname As String = GetRealDateCol(dtbl.TableName, dc.ColumnName)
                            If calcColname IsNot Nothing Then
                                calcDates.Add(dc.ColumnName, calcColname)
                            End If
                        End If
                    Next
                    ' Every row is passed on. The row overload itself drops rows that are neither
                    ' Added nor Modified.
                    If calcDates.Keys.Count Then
                        For Each dr As DataRow In dtbl.Rows
                            UpdateISODateFields(dr, calcDates)
                        Next
                    End If
                Next
                AllowEvents = True
            End If
        End Sub

        ''' <summary>
        ''' Can also be called for a single row. When calcdates is Nothing, it builds the same
        ''' non-key date-to-text map the data-set overload builds, using this row's table.
        ''' </summary>
        Private Sub UpdateISODateFields(ByRef dr As DataRow, Optional ByVal calcdates As Hashtable = Nothing)
            ' Only Added and Modified rows are processed, so Unchanged rows are never written to
            ' and Deleted rows are never read.
            If dr.RowState = DataRowState.Modified OrElse dr.RowState = DataRowState.Added Then
                If calcdates Is Nothing Then
                    calcdates = New Hashtable
                    For Each dc As DataColumn In dr.Table.Columns
                        Dim blnIsKey As Boolean = False
                        For Each ky As DataColumn In dr.Table.PrimaryKey
                            If ky.ColumnName = dc.ColumnName Then
                                blnIsKey = True
                                Exit For
                            End If
                        Next
                        If blnIsKey = False AndAlso dc.DataType Is GetType(DateTime) Then
                            Dim calcColname As String = GetRealDateCol(dr.Table.TableName, dc.ColumnName)
                            If calcColname IsNot Nothing Then
                                calcdates.Add(dc.ColumnName, calcColname)
                            End If
                        End If
                    Next
                End If
                If calcdates.Keys.Count Then
                    For Each k As String In calcdates.Keys
                        ' Only the date columns that ColNeedsUpdate reports as changed are
                        ' converted. For an Added row that is every mapped column.
                        If ColNeedsUpdate(dr, k) Then
                            ' A null date clears the text column, but only if the text column is
                            ' not already null, which keeps the row's state unchanged.
                            If IsDBNull(dr(k)) Then
                                If Not IsDBNull(dr(calcdates(k))) Then
                                    dr(calcdates(k)) = DBNull.Value
                                End If
                            Else
                                Dim dt As String
                                ' The LENGTH of the text column decides the format. A length of 8
                                ' gets a date-only string, and any other length gets a date-time
                                ' string.
                                If GetFieldDef(dr.Table.TableName, calcdates(k), False)("LENGTH") = 8 Then
                                    dt = ConvertToISODateString(dr(k), True)
                                Else
                                    dt = ConvertToISODateTimeString(dr(k))
                                End If
                                ' If the text column already holds the same string, it is left
                                ' untouched and the loop moves on to the next column.
                                If Not IsDBNull(dr(calcdates(k))) AndAlso dt = dr(calcdates(k)) Then
                                    Continue For
                                Else
                                    dr(calcdates(k)) = dt
                                End If
                            End If
                        End If
                    Next
                End If
            End If
        End Sub

        ''' <summary>
        ''' Adds seven columns in a fixed order: PRIORITY, TABLE, ERRMSG, ERRCODE, EXCEPTION_MSG,
        ''' FRIENDLY_NAME and FRIENDLY_KEY. InsertErrRow fills them by position, so the two must
        ''' change together. Calling this method twice throws, because the column names would
        ''' repeat.
        ''' </summary>
        Private Sub buildErrTable()
            ErrorTable.TableName = "Errors"
            Dim PriorityCol As New DataColumn
            PriorityCol.ColumnName = "PRIORITY"
            PriorityCol.DataType = System.Type.GetType("System.Int32")
            PriorityCol.Caption = "Priority"
            ErrorTable.Columns.Add(PriorityCol)
            Dim TableCol As New DataColumn
            TableCol.ColumnName = "TABLE"
            TableCol.DataType = System.Type.GetType("System.String")
            TableCol.Caption = "Table w/Error"
            ErrorTable.Columns.Add(TableCol)
            Dim MsgCol As New DataColumn
            MsgCol.ColumnName = "ERRMSG"
            MsgCol.DataType = System.Type.GetType("System.String")
            MsgCol.Caption = "Error Message"
            ErrorTable.Columns.Add(MsgCol)
            Dim CodeCol As New DataColumn
            CodeCol.ColumnName = "ERRCODE"
            CodeCol.DataType = System.Type.GetType("System.Int32")
            CodeCol.Caption = "Error Code"
            ErrorTable.Columns.Add(CodeCol)
            Dim ExceptionMsg As New DataColumn
            ExceptionMsg.ColumnName = "EXCEPTION_MSG"
            ExceptionMsg.DataType = System.Type.GetType("System.String")
            ExceptionMsg.Caption = "Exception Message"
            ErrorTable.Columns.Add(ExceptionMsg)
            Dim FriendlyName As New DataColumn
            FriendlyName.ColumnName = "FRIENDLY_NAME"
            FriendlyName.DataType = System.Type.GetType("System.String")
            FriendlyName.Caption = "Table Name"
            ErrorTable.Columns.Add(FriendlyName)
            Dim FriendlyKey As New DataColumn
            FriendlyKey.ColumnName = "FRIENDLY_KEY"
            FriendlyKey.DataType = System.Type.GetType("System.String")
            FriendlyKey.Caption = "ID"
            ' The DBNull default applies only to rows added without a value for this column.
            ' InsertErrRow always supplies an empty string here.
            FriendlyKey.DefaultValue = DBNull.Value
            ErrorTable.Columns.Add(FriendlyKey)
        End Sub

        Private Sub InsertErrRow(ByVal Priority As Integer, ByVal tbl As String, ByVal errMsg As String, Optional ByVal errCode As Integer = 0, Optional ByVal ExMsg As String = "")
            If Me.ErrorTable Is Nothing Then
                Exit Sub
            End If
            ' Values are matched to columns by position in the order buildErrTable created them.
            ' FRIENDLY_NAME and FRIENDLY_KEY are set to empty strings.
            Me.ErrorTable.Rows.Add(New Object() {Priority, tbl, errMsg, errCode, ExMsg, "", ""})
            ' Priorities below 2 are also written to the debug log, and the table and exception
            ' parts are left out when they are empty. For example, Priority 1, tbl "", errMsg "X",
            ' errCode 5 and ExMsg "" give "ERROR! message: X; code: 5".
            If Priority < 2 Then
                LogDebugMessage(String.Format("ERROR! message: {0}{1}; code: {2}{3}", errMsg, If(tbl <> "", String.Format("; table: {0}", tbl), ""), errCode, If(ExMsg <> "", String.Format("; exception message: {0}", ExMsg), "")))
            End If
        End Sub

#End Region

	End Class

End Namespace
