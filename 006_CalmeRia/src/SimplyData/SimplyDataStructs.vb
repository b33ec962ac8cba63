Imports LorsaNix

Namespace SimplyData

''' <summary>
''' Describes one typed field inside a raw record: the field's name, its byte offset, a type tag
''' that picks the encoding, and its byte size. GetValue decodes the field from a record buffer and
''' SetValue encodes into one. Any type tag other than "String", "Char", "Long", "Short", "Real",
''' "Boolean" or "Date" makes GetValue return Nothing and SetValue write nothing.
''' </summary>
Friend Class Item

    ''' <summary>
    ''' Native converters between packed-decimal bytes and an integer, imported from two libraries
    ''' under the same entry-point names. The Old pair and the New pair differ only in which library
    ''' they bind to.
    ''' </summary>
    Private Declare Function lBcdToLongOld Lib "SimplyAccounting_dblyr.dll" Alias "lBcdToLong" (ByVal pRecord() As Byte, _
                                                                                         ByVal length As Short) As Integer
    Private Declare Function pLongToBcdOld Lib "SimplyAccounting_dblyr.dll" Alias "pLongToBcd" (ByVal pRecord() As Byte, _
                                                                                          ByVal lValue As Integer, _
                                                                                          ByVal length As Short) As Integer

    Private Declare Function lBcdToLongNew Lib "Sage_SA_dblyr.dll" Alias "lBcdToLong" (ByVal pRecord() As Byte, _
                                                                                         ByVal length As Short) As Integer
    Private Declare Function pLongToBcdNew Lib "Sage_SA_dblyr.dll" Alias "pLongToBcd" (ByVal pRecord() As Byte, _
                                                                                          ByVal lValue As Integer, _
                                                                                          ByVal length As Short) As Integer

    ''' <summary>
    ''' Chooses the library by an exact string match on SSAVersion. Only "2008-2012" selects the
    ''' older library, and any other value, including Nothing, selects the newer one. pLongToBcd
    ''' below uses the same rule.
    ''' </summary>
    Public Shared Function lBcdToLong(ByVal pRecord() As Byte, _
                                          ByVal length As Short) As Integer
        If LorsaNix.SSAVersion = "2008-2012" Then
            Return lBcdToLongOld(pRecord, length)
        Else
            Return lBcdToLongNew(pRecord, length)
        End If

    End Function

    Public Shared Function pLongToBcd(ByVal pRecord() As Byte, _
                                         ByVal lValue As Integer, _
                                         ByVal length As Short) As Integer
        If LorsaNix.SSAVersion = "2008-2012" Then
            Return pLongToBcdOld(pRecord, lValue, length)
        Else
            Return pLongToBcdNew(pRecord, lValue, length)
        End If
    End Function

    Public name As String
    ''' <summary>
    ''' Offset of the field's first byte, counted from the start of the record.
    ''' </summary>
    Public fieldOffset As Integer
    Public type As String
    Public size As Integer
    Public descr As String = ""

    Public Sub New(ByVal name As String, ByVal offset As Integer, _
                   ByVal type As String, _
                   ByVal size As Integer, _
                   ByVal description As String)

        Me.name = name
        Me.fieldOffset = offset
        Me.type = type
        Me.size = size
        descr = description

    End Sub

    ''' <summary>
    ''' Reads at most strSize bytes from start and stops at the first zero byte. Each byte becomes
    ''' the character with that code, so bytes 65, 66, 0, 67 give "AB".
    ''' </summary>
    Friend Shared Sub Byte2String(ByRef ArrayOfBytes() As Byte, _
                              ByRef StringEqv As String, ByVal start As Short, _
                              ByVal strSize As Short)

        Dim nChar As Short

        StringEqv = ""
        For nChar = 0 To (strSize - 1)
            If ArrayOfBytes(start + nChar) = 0 Then Exit For
            StringEqv = StringEqv & Convert.ToChar(ArrayOfBytes(start + nChar))
        Next

    End Sub
    'Purpose : copyACCPACRdp/ACCLITERdp VB string to byte array
    '*****************************************************************************
    Friend Shared Sub String2Byte(ByRef ArrayOfBytes() As Byte, _
                        ByRef StringEqv As String, _
                        ByVal start As Short, _
                        ByVal strSize As Short)

        Dim pAryErr As Integer

        ' Because StringEqv is ByRef, the caller's string is shortened here as well.
        If StringEqv.Length > strSize Then
            StringEqv = StringEqv.Substring(0, strSize)
        End If

        ' Writes exactly strSize bytes. Positions past the text are zero-filled, so text of
        ' exactly strSize characters gets no zero terminator. Each character keeps only the low
        ' byte of its UTF-16 code.
        For pAryErr = 0 To (strSize - 1)
            If StringEqv.ToCharArray Is Nothing OrElse pAryErr > StringEqv.ToCharArray.Length - 1 Then
                ArrayOfBytes(start + pAryErr) = 0
            Else
                ArrayOfBytes(start + pAryErr) = BitConverter.GetBytes(StringEqv.ToCharArray()(pAryErr))(0)
            End If
        Next

    End Sub
    'Purpose : copy byte array to byte array
    '*****************************************************************************

    Friend Shared Sub SetBytes(ByRef byteCopyto() As Byte, ByRef byteCopyFrom() As Byte, _
                          ByVal nStart As Short, ByVal nSize As Short)

        Dim nIndex As Short

        For nIndex = 0 To nSize - 1
            If nIndex < byteCopyFrom.Length Then
                byteCopyto(nStart + nIndex) = byteCopyFrom(nIndex)
            End If
        Next

    End Sub

    Public Function GetValue(ByRef bytes() As Byte) As Object

        ' Numeric cases read the bytes in the machine's byte order and ignore size, so a Long
        ' always reads four bytes, a Short two and a Real eight.
        Select Case type
            Case "String"
                Dim s As String
                Byte2String(bytes, s, fieldOffset, size)
                Return s

            Case "Char"
                ' A one-byte character, read as a code from 0 to 255.
                Return BitConverter.ToChar(New Byte() {bytes(fieldOffset), 0}, 0)

            Case "Long"
                Return CInt(BitConverter.ToInt32(bytes, fieldOffset))

            Case "Short"
                Return BitConverter.ToInt16(bytes, fieldOffset)

            Case "Real"
                Return BitConverter.ToDouble(bytes, fieldOffset)

            Case "Boolean"
                If bytes(fieldOffset) = 0 Then Return False Else Return True

            Case "Date"
                Dim val As String
                Dim yr As Integer
                Dim mo, da As Integer
                Dim i As Integer
                Dim b(4) As Byte

                ' The five-byte buffer means size must not exceed 5.
                For i = 0 To size - 1
                    b(i) = bytes(fieldOffset + i)
                Next
                ' The decoded integer's decimal digits are read as four digits for the year, two
                ' for the month and two for the day.
                val = lBcdToLong(b, size).ToString

                Try
                    ' Zero marks an empty date and is returned as DateTime.MaxValue. So is any
                    ' value with fewer than eight digits or an invalid day, because Substring or
                    ' the Date constructor throws into the Catch.
                    If val = "0" Then Return DateTime.MaxValue
                    yr = Integer.Parse(val.Substring(0, 4))
                    mo = Integer.Parse(val.Substring(4, 2))
                    da = Integer.Parse(val.Substring(6, 2))
                    Return New Date(yr, mo, da)
                Catch ex As Exception
                    Return DateTime.MaxValue
                End Try

            Case Else
                Return Nothing
        End Select

    End Function
    ''' <summary>
    ''' Same decoding as the overload above, for a record that starts at recordOffset inside a
    ''' larger buffer.
    ''' </summary>
    Public Function GetValue(ByRef bytes() As Byte, ByVal recordOffset As Integer) As Object


        Select Case type
            Case "String"
                Dim s As String
                ' CShort throws an OverflowException when recordOffset + fieldOffset exceeds
                ' 32767.
                Byte2String(bytes, s, CShort(recordOffset + fieldOffset), CShort(size))
                Return s

            Case "Char"
                Return BitConverter.ToChar(New Byte() {bytes(recordOffset + fieldOffset), 0}, 0)

            Case "Long"
                Return BitConverter.ToInt32(bytes, recordOffset + fieldOffset)

            Case "Short"
                Return BitConverter.ToInt16(bytes, recordOffset + fieldOffset)

            Case "Real"
                Return BitConverter.ToDouble(bytes, recordOffset + fieldOffset)

            Case "Boolean"
                If bytes(recordOffset + fieldOffset) = 0 Then Return False Else Return True

            Case "Date"
                Dim val As String
                Dim yr As Integer
                Dim mo, da As Integer
                Dim i As Integer
                Dim b(4) As Byte

                For i = 0 To size - 1
                    b(i) = bytes(recordOffset + fieldOffset + i)
                Next
                val = lBcdToLong(b, size).ToString

                Try
                    If val = "0" Then Return DateTime.MaxValue
                    yr = Integer.Parse(val.Substring(0, 4))
                    mo = Integer.Parse(val.Substring(4, 2))
                    da = Integer.Parse(val.Substring(6, 2))
                    Return New Date(yr, mo, da)
                Catch ex As Exception
                    Return DateTime.MaxValue
                End Try

            Case Else
                Return Nothing
        End Select

    End Function
    Public Sub SetValue(ByRef bytes() As Byte, ByVal value As Object)
        ' A DBNull value leaves the record bytes unchanged.
        If IsDBNull(value) Then Return

        Select Case type
            Case "String"
                String2Byte(bytes, value, fieldOffset, size)

            Case "Char", "Long", "Short", "Real"
                ' BitConverter.GetBytes has no Decimal overload, so a Decimal is converted to
                ' Integer for Long, Short for Short, and Double otherwise. The late-bound call
                ' then picks the overload from the value's runtime type.
                If TypeOf value Is Decimal Then
                    If type = "Long" Then
                        value = CInt(value)
                    ElseIf type = "Short" Then
                        value = CShort(value)
                    Else
                        value = CDbl(value)
                    End If
                End If
                ' Only the first size bytes of the converted value are kept. For example, an
                ' Integer 258 written to a two-byte field gives bytes 2 then 1 in little-endian
                ' order.
                SetBytes(bytes, CType(BitConverter.GetBytes(value), Byte()), fieldOffset, size)

            Case "Boolean"
                If CBool(value) Then
                    bytes(fieldOffset) = 1
                Else
                    bytes(fieldOffset) = 0
                End If
                ' A Boolean field takes two bytes, and the second is always cleared.
                bytes(fieldOffset + 1) = 0

            Case "Date"
                ' The date is turned into an eight-digit yyyyMMdd integer, then packed into five
                ' BCD bytes.
                Dim dateValue As DateTime = CDate(value)
                Dim longValue As Int32 = Int32.Parse(dateValue.ToString("yyyyMMdd"))
                Dim bcdLongDate(4) As Byte
                Dim j As Integer

                pLongToBcd(bcdLongDate, longValue, 5)

                ' Five bytes are always written from fieldOffset, whatever size holds.
                For j = 0 To 4
                    bytes(fieldOffset + j) = bcdLongDate(j)
                Next
        End Select

    End Sub

End Class

''' <summary>
''' Pairs a field name with a new value and the kind of change to apply.
''' </summary>
Friend Class RecordChangeInfo
    Public field As String
    Public value As Object
    Public changeType As recordChangeType

    Public Sub New(ByVal fieldName As String, _
                   ByVal changeValue As Object, _
                   ByVal type As recordChangeType)

        field = fieldName
        value = changeValue
        changeType = type

    End Sub

End Class
''' <summary>
''' One inventory cost update for first-in-first-out costing. It carries the item, location and
''' record ids, the quantity, the total cost and a reversal flag.
''' </summary>
Friend Class FIFOUpdateInfo
    Public lInventId, lInvLocId, lITRecId As Integer
    Public quantity As Double
    Public unitCost As Double
    Public cost As Double
    Public reverse As Boolean
    Public Sub New(ByVal invId As Integer, _
                   ByVal invLocId As Integer, _
                   ByVal itrecId As Integer, _
                   ByVal qty As Double, _
                   ByVal theCost As Double, _
                   ByVal isReverse As Boolean)
        cost = theCost
        ' The unit cost is always non-negative, while cost keeps its sign. For example, a cost of
        ' -50 over a quantity of 4 gives 12.5. A quantity of zero throws nothing: it gives
        ' Infinity, or NaN when the cost is also zero.
        unitCost = Math.Abs(theCost / qty)
        lInventId = invId
        lInvLocId = invLocId
        lITRecId = itrecId
        quantity = qty
        reverse = isReverse
    End Sub


End Class
End Namespace
