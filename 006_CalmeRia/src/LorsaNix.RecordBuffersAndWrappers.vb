Imports CalmeRia.SimplyData
Partial Public Class LorsaNix
    Inherits MIAccountingInterface

#Region "SSA declarations"
#End Region


    ''' <summary>
    ''' Only "tSalOrdr" has a known length. Any other table shows a message box and returns -1, so a
    ''' caller that sizes a buffer from the result must handle a negative value.
    ''' </summary>
    Function GetRecordSize(ByVal table As String) As Integer
        Select Case table
            Case "tSalOrdr"
                Return 1256
            Case Else
                MsgBox("Record size undefined for " + table + "!")
                Return -1
        End Select
    End Function

    ''' <summary>
    ''' Reads the size from the Item that GetFieldsInfo returns for the table, keyed by field name.
    ''' SetBufValue and GetBufValue read size and offset from that same lookup.
    ''' </summary>
    Function GetFieldSize(ByVal table As String, ByVal field As String) As Integer
        Dim fieldInfo As Item = GetFieldsInfo(table)(field)
        Return fieldInfo.size
    End Function

    Function GetFieldOffset(ByVal table As String, ByVal field As String) As Integer
        Dim fieldInfo As Item = GetFieldsInfo(table)(field)
        Return fieldInfo.fieldOffset
    End Function

    ''' <summary>
    ''' Encodes one value into bytes at the field's offset, using the field's declared type. A
    ''' DBNull value leaves the buffer untouched, so the field keeps its earlier contents. A
    ''' conversion error is logged to errTable instead of thrown, so the caller continues with a
    ''' partly written buffer.
    ''' </summary>
    Sub SetBufValue(ByVal table As String, ByVal field As String, ByRef bytes As Byte(), ByVal value As Object)
        If IsDBNull(value) Then
            Exit Sub
        End If
        Try
            Dim fieldInfo As Item = GetFieldsInfo(table)(field)
            Dim fieldOffset As Integer = fieldInfo.fieldOffset
            Dim size As Integer = fieldInfo.size
            Select Case fieldInfo.type
                Case "String"
                    If IsDBNull(value) Then
                        Exit Sub
                    End If
                    Item.String2Byte(bytes, value, fieldOffset, size)
                ' The value is typed Object, so the GetBytes overload is chosen at run time.
                ' GetBytes has no Decimal overload, which is why Decimal is turned into Integer,
                ' Short or Double first, matching the field type. For example, an Integer 42 gives the little-endian bytes 2A 00 00 00, and
                ' SetBytes then places them using the field size.
                Case "Char", "Long", "Short", "Real"
                    If TypeOf value Is Decimal Then
                        Select Case fieldInfo.type
                            Case "Long"
                                value = CType(value, Integer)
                            Case "Short"
                                value = CType(value, Short)
                            Case Else
                                value = CType(value, Double)
                        End Select
                    End If
                    Item.SetBytes(bytes, BitConverter.GetBytes(value), fieldOffset, size)
                ' A Boolean takes two bytes: 1 or 0, then a forced zero. GetBufValue reads only
                ' the first byte.
                Case "Boolean"
                    If CType(value, Boolean) Then
                        bytes(fieldOffset) = 1
                    Else
                        bytes(fieldOffset) = 0
                    End If
                    bytes(fieldOffset + 1) = 0 'zero byte
                Case "Date"
                    ' The date becomes the eight-digit number year*10000 + month*100 + day. It is
                    ' packed as BCD into five bytes, and all five are always copied in, whatever
                    ' the field's size.
                    Dim l As Integer = Integer.Parse(CType(value, Date).ToString("yyyyMMdd"))
                    Dim bytesl(4) As Byte
                    Item.pLongToBcd(bytesl, l, 5)
                    For i As Integer = 0 To 4
                        bytes(fieldOffset + i) = bytesl(i)
                    Next
            End Select
        Catch ex As Exception
            Dim err As String
            If IsDBNull(value) Then
                err = "Field: " & field & ", Value: NULL, Error: " & ex.Message
            Else
                err = "Field: " & field & ", Value: " & value & ", Error: " & ex.Message
            End If
            ' The logged text carries the field name, the value and the exception message.
            MIAccountingInterface.InsertErrRow(errTable, 0, "", err, 0, "", "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Reverses SetBufValue and returns a boxed String, Char, Integer, Short, Double, Boolean or
    ''' DateTime. An unrecognised type gives Nothing. Only the Date case catches its own errors, so
    ''' a bad field name or offset throws to the caller.
    ''' </summary>
    Function GetBufValue(ByVal table As String, ByVal field As String, ByRef bytes As Byte()) As Object
        Dim fieldInfo As Item = GetFieldsInfo(table)(field)
        Dim value As Object
        Dim fieldOffset As Integer = fieldInfo.fieldOffset
        Dim size As Integer = fieldInfo.size
        Select Case fieldInfo.type
            Case "String"
                Dim s As String
                Item.Byte2String(bytes, s, fieldOffset, size)
                value = s
            Case "Char"
                ' The single stored byte becomes the low byte of a UTF-16 char with a zero high
                ' byte, so byte values 0 to 255 map to the same code points.
                value = BitConverter.ToChar(New Byte() {bytes(fieldOffset), 0}, 0)
            Case "Long"
                ' "Long" fields hold 32 bits and are read as Int32, not Int64.
                value = BitConverter.ToInt32(bytes, fieldOffset)
            Case "Short"
                value = BitConverter.ToInt16(bytes, fieldOffset)
            Case "Real"
                value = BitConverter.ToDouble(bytes, fieldOffset)
            Case "Boolean"
                ' Any nonzero first byte reads as True.
                If (bytes(fieldOffset) = 0) Then
                    value = False
                Else
                    value = True
                End If
            Case "Date"
                Dim bytesl(4) As Byte
                ' Copies size bytes into a five-byte array, so the BCD decode always works on that
                ' fixed width.
                For i As Integer = 0 To size - 1
                    bytesl(i) = bytes(fieldOffset + i)
                Next
                Dim l As Long = Item.lBcdToLong(bytesl, size)
                Dim s As String = l.ToString()
                Try
                    ' Zero or empty means no date stored, and DateTime.MaxValue stands for that.
                    If s.Length = 0 OrElse s = "0" Then
                        value = DateTime.MaxValue
                    Else
                        ' The digits are split at positions 0, 4 and 6 as yyyyMMdd. Fewer than
                        ' eight digits makes Substring throw, and an impossible month or day makes
                        ' the DateTime constructor throw. Both are caught below and give MaxValue.
                        Dim year As Integer = Integer.Parse(s.Substring(0, 4))
                        Dim month As Integer = Integer.Parse(s.Substring(4, 2))
                        Dim day As Integer = Integer.Parse(s.Substring(6, 2))
                        value = New DateTime(year, month, day)
                    End If
                Catch ex As Exception
                    value = DateTime.MaxValue
                End Try
            Case Else
                value = Nothing
        End Select
        Return value
    End Function

#Region "old databank wrapper"

    ''' <summary>
    ''' Every wrapper in this region forwards its arguments unchanged to the Old or New entry point
    ''' and returns that call's status code as it is. ByRef outputs such as pTBLinkNo come back from
    ''' whichever library was called.
    ''' </summary>
    Public Function wSDBOpenTable(ByVal wDBLinkNo As Short, ByVal pszTableName As String, ByVal wFlags As Short, ByRef pTBLinkNo As Short) As Short
        If SSAVersion = "2008-2012" Then
            wSDBOpenTable = wSDBOpenTableOld(wDBLinkNo, pszTableName, wFlags, pTBLinkNo)
        Else
            wSDBOpenTable = wSDBOpenTableNew(wDBLinkNo, pszTableName, wFlags, pTBLinkNo)
        End If
    End Function

    Public Function wSDBCloseTable(ByVal wDBLinkNo As Short, ByVal wTBLinkNo As Short) As Short
        If SSAVersion = "2008-2012" Then
            wSDBCloseTable = wSDBCloseTableOld(wDBLinkNo, wTBLinkNo)
        Else
            wSDBCloseTable = wSDBCloseTableNew(wDBLinkNo, wTBLinkNo)
        End If
    End Function

    ''' <summary>
    ''' pNumRecs receives the record count for the table link opened by wSDBOpenTable.
    ''' </summary>
    Public Function wSDBGetNumRecs(ByVal wDBLinkNo As Short, ByVal wTBLinkNo As Short, ByRef pNumRecs As Integer) As Short
        If SSAVersion = "2008-2012" Then
            wSDBGetNumRecs = wSDBGetNumRecsOld(wDBLinkNo, wTBLinkNo, pNumRecs)
        Else
            wSDBGetNumRecs = wSDBGetNumRecsNew(wDBLinkNo, wTBLinkNo, pNumRecs)
        End If
    End Function

    Public Function wSDBGetRecord(ByVal wDBLinkNo As Short, ByVal wTBLinkNo As Short, ByVal wKey As Short, ByVal pRecord() As Byte) As Short
        If SSAVersion = "2008-2012" Then
            wSDBGetRecord = wSDBGetRecordOld(wDBLinkNo, wTBLinkNo, wKey, pRecord)
        Else
            wSDBGetRecord = wSDBGetRecordNew(wDBLinkNo, wTBLinkNo, wKey, pRecord)
        End If
    End Function

    ''' <summary>
    ''' The same key number, record buffer and lock flag are handed on to the chosen library.
    ''' wSDBGetNextRecord then continues the walk on the same table link.
    ''' </summary>
    Public Function wSDBGetSetFWD(ByVal wDBLinkNo As Short, ByVal wTBLinkNo As Short, ByVal wKey As Short, ByVal pRecord() As Byte, ByVal wFilterSeg As Short, ByVal wExpRecs As Short, ByVal bLock As Boolean) As Short
        If SSAVersion = "2008-2012" Then
            wSDBGetSetFWD = wSDBGetSetFWDOld(wDBLinkNo, wTBLinkNo, wKey, pRecord, wFilterSeg, wExpRecs, bLock)
        Else
            wSDBGetSetFWD = wSDBGetSetFWDNew(wDBLinkNo, wTBLinkNo, wKey, pRecord, wFilterSeg, wExpRecs, bLock)
        End If
    End Function

    Public Function wSDBGetNextRecord(ByVal wDBLinkNo As Short, ByVal wTBLinkNo As Short, ByVal pRecord() As Byte, ByVal bLock As Boolean) As Short
        If SSAVersion = "2008-2012" Then
            wSDBGetNextRecord = wSDBGetNextRecordOld(wDBLinkNo, wTBLinkNo, pRecord, bLock)
        Else
            wSDBGetNextRecord = wSDBGetNextRecordNew(wDBLinkNo, wTBLinkNo, pRecord, bLock)
        End If
    End Function

    Public Function wSDBInsertRecord(ByVal wDBLinkNo As Short, ByVal wTBLinkNo As Short, ByVal pRecord() As Byte) As Short
        If SSAVersion = "2008-2012" Then
            wSDBInsertRecord = wSDBInsertRecordOld(wDBLinkNo, wTBLinkNo, pRecord)
        Else
            wSDBInsertRecord = wSDBInsertRecordNew(wDBLinkNo, wTBLinkNo, pRecord)
        End If
    End Function

    ''' <summary>
    ''' bConcCheck goes through unchanged. Locking a record before wSDBUpdateRecord depends on both
    ''' calls reaching the same library.
    ''' </summary>
    Public Function wSDBGetLock(ByVal wDBLinkNo As Short, ByVal wTBLinkNo As Short, ByVal wKey As Short, ByVal pRecord() As Byte, ByVal bConcCheck As Boolean) As Short
        If SSAVersion = "2008-2012" Then
            wSDBGetLock = wSDBGetLockOld(wDBLinkNo, wTBLinkNo, wKey, pRecord, bConcCheck)
        Else
            wSDBGetLock = wSDBGetLockNew(wDBLinkNo, wTBLinkNo, wKey, pRecord, bConcCheck)
        End If
    End Function

    Public Function wSDBUpdateRecord(ByVal wDBLinkNo As Short, ByVal wTBLinkNo As Short, ByVal pRecord() As Byte) As Short
        If SSAVersion = "2008-2012" Then
            wSDBUpdateRecord = wSDBUpdateRecordOld(wDBLinkNo, wTBLinkNo, pRecord)
        Else
            wSDBUpdateRecord = wSDBUpdateRecordNew(wDBLinkNo, wTBLinkNo, pRecord)
        End If
    End Function

    ''' <summary>
    ''' The filter string goes through as text; its syntax is whatever the chosen library accepts.
    ''' </summary>
    Public Function wSDBSelectRecords(ByVal wDBLinkNo As Short, ByVal wTBLinkNo As Short, ByVal pszFilter As String, ByVal wKey As Short, ByVal bAscending As Boolean) As Short
        If SSAVersion = "2008-2012" Then
            wSDBSelectRecords = wSDBSelectRecordsOld(wDBLinkNo, wTBLinkNo, pszFilter, wKey, bAscending)
        Else
            wSDBSelectRecords = wSDBSelectRecordsNew(wDBLinkNo, wTBLinkNo, pszFilter, wKey, bAscending)
        End If
    End Function

    ''' <summary>
    ''' The result set's link comes back in wTBLinkNo, and wSDBFetchRecord takes it to read rows
    ''' into pRecord.
    ''' </summary>
    Public Function wSDBExecSelectSQL(ByVal wDBLinkNo As Short, ByVal pszSqlSmt As String, ByRef wTBLinkNo As Short) As Short
        If SSAVersion = "2008-2012" Then
            wSDBExecSelectSQL = wSDBExecSelectSQLOld(wDBLinkNo, pszSqlSmt, wTBLinkNo)
        Else
            wSDBExecSelectSQL = wSDBExecSelectSQLNew(wDBLinkNo, pszSqlSmt, wTBLinkNo)
        End If
    End Function

    ''' <summary>
    ''' pFetched is filled by the native call with the count of rows actually fetched, which can be
    ''' fewer than wFetch.
    ''' </summary>
    Public Function wSDBFetchRecord(ByVal wDBLinkNo As Short, ByVal wTBLinkNo As Short, ByVal pRecord() As Byte, ByVal wFetch As Short, ByRef pFetched As Short) As Short
        If SSAVersion = "2008-2012" Then
            wSDBFetchRecord = wSDBFetchRecordOld(wDBLinkNo, wTBLinkNo, pRecord, wFetch, pFetched)
        Else
            wSDBFetchRecord = wSDBFetchRecordNew(wDBLinkNo, wTBLinkNo, pRecord, wFetch, pFetched)
        End If
    End Function

    ''' <summary>
    ''' Begin, commit and rollback act on the whole database link. They must all reach the same
    ''' library, which holds only while SSAVersion stays the same.
    ''' </summary>
    Public Function wSDBTransBegin(ByVal wDBLinkNo As Short) As Short
        If SSAVersion = "2008-2012" Then
            wSDBTransBegin = wSDBTransBeginOld(wDBLinkNo)
        Else
            wSDBTransBegin = wSDBTransBeginNew(wDBLinkNo)
        End If
    End Function

    Public Function wSDBTransCommit(ByVal wDBLinkNo As Short) As Short
        If SSAVersion = "2008-2012" Then
            wSDBTransCommit = wSDBTransCommitOld(wDBLinkNo)
        Else
            wSDBTransCommit = wSDBTransCommitNew(wDBLinkNo)
        End If
    End Function

    Public Function wSDBTransRollback(ByVal wDBLinkNo As Short) As Short
        If SSAVersion = "2008-2012" Then
            wSDBTransRollback = wSDBTransRollbackOld(wDBLinkNo)
        Else
            wSDBTransRollback = wSDBTransRollbackNew(wDBLinkNo)
        End If
    End Function
#End Region

End Class
