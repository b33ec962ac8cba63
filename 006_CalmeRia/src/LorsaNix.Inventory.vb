Imports System.Text
Imports IxviLor.ClientGlobals.MIUtils
Imports IxviLor.ClientGlobals
Imports CalmeRia.SimplyData
Imports System.Data.SqlClient
Imports System.ServiceModel
Imports ILoader

Partial Public Class LorsaNix
    Inherits MIAccountingInterface


#Region "Common variables"
#Region "Accounting variables"
#End Region
#End Region

#Region "Exported funcions - Transactions"
#Region "Inventory transactions"
    ''' <summary>
    ''' Reports every sales location named in procTable that does not exist in Simply. Results go
    ''' into errTable rather than a return code, and the same errTable is returned on every path,
    ''' including the early returns. An empty procTable records a "transfer list empty" error and
    ''' never logs on.
    ''' </summary>
    Public Overrides Function CheckSalesLocationRefs(ByRef procTable As DataTable) As DataTable
        ' procTable is actually a DataTable to be used at call for sales location table. 
        ' It should contain All the user formulas' sales locs.
        If procTable.Rows.Count = 0 Then
            InsertErrRow(errTable, 0, "", rmLocal.GetString("transferListEmpty"), 0, "", "", False)
            Return errTable
        Else
            Dim dr As DataRow
            Dim LoggedOn As Boolean = False
            ' LoggedOn records whether this call opened the session. The Finally block logs off
            ' only in that case, so a session the caller already had stays open.
            If Not IsLoggedOn Then
                If Not LogOn(False, False) Then
                    Return errTable
                Else
                    LoggedOn = True
                End If
            End If
            ' A default status object is created even in silent mode so that the Finally block can
            ' always dispose it. Only the non-silent branch shows the window.
            Dim Status As MIConnectStatus = New MIConnectStatus
            If Not silent Then
                Status.Dispose()
                Status = New MIConnectStatus(InterfaceDisplayName)
                Status.Show()
            End If
            Try
                Dim curProc As Integer = 0
                Dim NumProc As Double
                Dim msg As String

                ' Only filter against rows with a DB salesLoc.
                Dim dt As IEnumerable(Of DataRow) = From dr_ As DataRow In procTable.Rows Where Not IsDBNull(dr_("salesLoc")) AndAlso Not String.IsNullOrEmpty(CStr(dr_("salesLoc")))

                ' Rows with a DBNull or empty salesLoc are filtered out before this point. If none
                ' remain, nothing is fetched from Simply and errTable is returned unchanged.
                If dt.Any Then
                    ' Get our array of all Simply sales locations.
                    Dim arrSalesLocs As ArrayList = GetSalesLocs()

                    ' The whole list of Simply sales locations is fetched once and reused for
                    ' every row, so each row costs only a lookup. When the list comes back as
                    ' Nothing, no row is checked and no error is added.
                    If Not arrSalesLocs Is Nothing Then
                        For Each dr In dt
                            ' First check sales location refs.
                            msg = MessageReplace(rmLocal, "checkingSalesLocationExists", New String() {CStr(dr("salesLoc"))})
                            ' Progress is computed before curProc is incremented and is divided by
                            ' the full row count, including the rows filtered out. With 4 rows,
                            ' the reported values are 0, 25, 50 and 75.
                            NumProc = (curProc / procTable.Rows.Count) * 100
                            curProc += 1
                            If Not silent Then
                                Status.UpdateStatus(msg, CInt(NumProc))
                            End If

                            ' Check that the salesloc name in the user formula exists, using our array.
                            If Not SalesLocExists(dr("salesLoc"), arrSalesLocs) Then
                                msg = MessageReplace(rmLocal, "salesLocationNotFound", New String() {CStr(dr("salesLoc"))})
                                ' A missing location is recorded and the loop continues, so one
                                ' call reports every missing location rather than only the first.
                                InsertErrRow(errTable, 0, "", msg, 0, "", "", False)
                            End If

                            If Not silent Then
                                ' Closing the status window is treated as a cancel. Rows after
                                ' this one are not checked, but errors already recorded are still
                                ' returned.
                                If Not Status.Visible Then
                                    UserAbort()
                                    Exit For
                                End If
                            End If
                        Next
                    End If
                End If
            Catch ex As Exception
                ' Any exception ends the scan and is recorded as a single error with the
                ' ssaErrPrefix text. The Finally block still logs off and disposes the status
                ' window.
                InsertErrRow(errTable, 0, "", rmLocal.GetString("ssaErrPrefix") & ex.Message, 0, "", "", False)
            Finally
                If LoggedOn Then
                    LogOff(False)
                End If
                Status.Dispose()
            End Try
            Return errTable
        End If
    End Function

    ''' <summary>
    ''' Sets the "qty" column of procTable in place to the quantity to transfer for each sales item
    ''' at the given salesLoc. The quantity is derived from Simply stock figures according to level,
    ''' and reverse switches the direction of the transfer. Problems are collected in errTable,
    ''' which is returned.
    ''' </summary>
    Public Overrides Function UpdateQuantitiesForTransfer(ByRef procTable As DataTable, ByVal level As Integer, _
                ByVal reverse As Boolean, ByVal salesLoc As Object) As DataTable
        If procTable.Rows.Count = 0 Then
            InsertErrRow(errTable, 0, "", rmLocal.GetString("ssaTransferListEmpty"), 0, "", "", False)
            Return errTable
        End If
        ' Only the location, category and minimum forecast levels have a quantity rule below. Any
        ' other level is rejected before logging on.
        Select Case level
            Case General_Definitions.ForecastLevel.location, General_Definitions.ForecastLevel.category, General_Definitions.ForecastLevel.minimum
                ' Do nothing; these are OK.
            Case Else
                InsertErrRow(errTable, 0, "", rmLocal.GetString("ssaUnsupportedLevel"), 0, "", "", False)
                Return errTable
        End Select
        Dim LoggedOn As Boolean = False
        If Not IsLoggedOn Then
            If Not LogOn(False, False) Then
                Return errTable
            Else
                LoggedOn = True
            End If
        End If
        ' Unlike CheckSalesLocationRefs, this method always shows the status window and has no
        ' silent check. Cancelling it is detected through Status.Visible in the row loop.
        Dim Status As New MIConnectStatus(InterfaceDisplayName)
        Status.Show()
        Try
            Dim curProc As Integer = 0
            Dim NumProc As Double
            Dim aborted As Boolean = False

            'build an arraylist of sales numbers (items)
            Dim items As New ArrayList
            ' Several procTable rows can share one sales item. The distinct values are collected
            ' so that Simply is queried once per item.
            For Each x As DataRow In procTable.Rows
                If Not items.Contains(x("sales")) Then
                    items.Add(x("sales"))
                End If
                'set quantity to zero, makes sure that all items get at least some default quantity
                x("qty") = 0
            Next

            ' The For Each casts each ArrayList entry to String, so a "sales" value that cannot
            ' convert to String throws here. The outer Catch then ends the whole run.
            For Each item As String In items
                Dim arr(0) As String
                arr(0) = item
                curProc += 1
                NumProc = (curProc / items.Count) * 100
                Status.UpdateStatus(MessageReplace(rmLocal, "checkingNeededQuantities", arr), CInt(NumProc))

                ' Single quotes are doubled so the item can sit inside a quoted DataTable.Select
                ' literal. For example, O'Ring becomes sales = 'O''Ring'.
                Dim rows() As DataRow = procTable.Select("sales = '" & System.Text.RegularExpressions.Regex.Replace(item, "'", "''") & "'")

                ' Get item row.
                Dim simplyItemRow As DataRow = CType(GetSalesItem(item), DataRow)
                Dim quantity As Double = 0
                Dim simplyItemByLnRow As DataRow = Nothing
                If Not simplyItemRow Is Nothing Then
                    ' salesLoc is parsed as an integer location id. A parse failure, or a failed
                    ' inventory-by-location lookup, leaves simplyItemByLnRow as Nothing, and every
                    ' row of the item is then reported as not found.
                    Try
                        ' Get inventory by location row.
                        simplyItemByLnRow = GetSalesItemInvByLoc(CInt(simplyItemRow("lId")), Integer.Parse(CStr(salesLoc)))
                    Catch ex As Exception
                        simplyItemByLnRow = Nothing
                    End Try
                End If

                If Not simplyItemByLnRow Is Nothing Then
                    Select Case level
                        Case General_Definitions.ForecastLevel.location
                            ' At location level, non-reverse pulls in only a negative stock
                            ' balance. For example, dInStock -5 gives 5, and dInStock 7 gives 0.
                            ' Reverse sends out all positive stock, so 7 gives -7, while -3 gives
                            ' 0.
                            quantity = CDbl(simplyItemByLnRow("dInStock"))
                            If Not reverse Then
                                If quantity < 0 Then
                                    ' If quantity is negative, make it positive.
                                    quantity = -quantity
                                Else
                                    ' If quantity is zero, don't try to reduce it.
                                    quantity = 0
                                End If
                            Else
                                If quantity < 0 Then
                                    ' If quantity is negative, return it to zero.
                                    quantity = 0
                                End If
                                ' Make it negative.
                                quantity = -quantity
                            End If

                        Case General_Definitions.ForecastLevel.category
                            ' Nothing on sales order for this item; skip it.
                            If simplyItemByLnRow("dQOnSalOrd") = 0 Then
                                ' Continue For here continues the outer item loop, so the
                                ' distribution below is skipped. The item's rows keep the qty of 0
                                ' set earlier.
                                Continue For
                            ElseIf reverse Then
                                ' Reverse returns only stock beyond what is on sales order. For
                                ' example, with 3 on order and 8 in stock the result is -5. When
                                ' stock does not exceed the amount on order, quantity stays 0.
                                If simplyItemByLnRow("dQOnSalOrd") < simplyItemByLnRow("dInStock") Then
                                    ' Don't transfer out any stocked items
                                    quantity = CDbl(simplyItemByLnRow("dInStock") - simplyItemByLnRow("dQOnSalOrd"))
                                    quantity = -quantity
                                End If
                            Else
                                ' Non-reverse brings in only the shortfall against sales orders.
                                ' For example, with 10 on order and 4 in stock the result is 6.
                                If simplyItemByLnRow("dQOnSalOrd") > simplyItemByLnRow("dInStock") Then
                                    quantity = CDbl(simplyItemByLnRow("dQOnSalOrd") - simplyItemByLnRow("dInStock"))
                                End If
                            End If

                        Case General_Definitions.ForecastLevel.minimum
                            ' At minimum level, dOrderPt is the target. For example, with an order
                            ' point of 20 and 12 in stock, non-reverse gives 8. With 25 in stock,
                            ' reverse gives -5. Stock equal to the order point gives 0 in both
                            ' directions.
                            Dim minQty As Double = simplyItemByLnRow("dOrderPt")
                            If Not reverse Then
                                If simplyItemByLnRow("dInStock") < minQty Then
                                    quantity = CDbl(minQty - simplyItemByLnRow("dInStock"))
                                End If
                            ElseIf simplyItemByLnRow("dInStock") > minQty Then
                                ' Don't transfer in stocked items.
                                quantity = CDbl(simplyItemByLnRow("dInStock") - minQty)
                                quantity = -quantity
                            End If
                    End Select
                End If

                Dim rw As DataRow
                For Each rw In rows
                    ' A missing item or location row is reported once per procTable row, using
                    ' that row's itemId, and its qty stays 0.
                    If simplyItemRow Is Nothing OrElse simplyItemByLnRow Is Nothing Then
                        ' Item not found; insert error message.
                        Dim errArgs(1) As String
                        errArgs(0) = item
                        errArgs(1) = CStr(rw("itemId"))
                        Dim Id As String = MessageReplace(rmLocal, "ssaItemNotFound", errArgs)
                        InsertErrRow(errTable, 3, "", Id, 0, "", "", False)
                        rw("qty") = 0
                    Else
                        ' A negative quantity is a transfer out. It is assigned in full to the
                        ' first row of the item and is not split by qStk.
                        If quantity < 0 Then
                            rw("qty") = quantity
                            quantity = 0
                            Exit For
                        Else
                            ' A positive quantity is spread over rows up to each row's qStk. For
                            ' example, 10 over rows with qStk 4, 3 and 5 gives 4, then 3, then 3,
                            ' and the loop stops. Rows whose qStk is 0 or negative receive
                            ' nothing.
                            If rw("qStk") >= quantity Then
                                rw("qty") = quantity
                                quantity = 0
                                Exit For
                            ElseIf rw("qStk") > 0 Then
                                rw("qty") = rw("qStk")
                                quantity -= rw("qStk")
                            End If
                        End If
                    End If

                    ' Cancelling exits this row loop, and the outer item loop stops after this
                    ' item.
                    If Not Status.Visible Then
                        ' User has hit the cancel button.
                        UserAbort()
                        aborted = True
                        Exit For
                    End If
                Next
                ' Rounding errors can distribute "extra" items to the last item.
                If Not rw Is Nothing Then
                    ' rw still holds the last row visited, or the row where the loop exited. Any
                    ' quantity left unassigned is added to it. For example, 10 over rows with qStk
                    ' 4 and 3 leaves 3, so the last row ends with 3 + 3 = 6. After a full
                    ' assignment quantity is 0 and nothing changes.
                    rw("qty") += quantity
                End If

                If Not Status.Visible Then
                    If Not aborted Then
                        UserAbort()
                    End If
                    Exit For
                End If
            Next

        Catch ex As Exception
            InsertErrRow(errTable, 0, "", rmLocal.GetString("ssaErrPrefix") & ex.Message, 0, "", "", False)
        Finally
            If LoggedOn Then
                LogOff(False)
            End If
            ' The status window is closed here on both the normal and exception paths. The session
            ' is logged off only if this call opened it.
            Status.Close()
        End Try
        Return errTable
    End Function
#End Region
#End Region

#Region "Exported functions - Maintenance"
#Region "Inventory maintenance"
    ''' <summary>
    ''' Creates a Simply inventory item copied from templateItem when itemName is not found. When it
    ''' is found, it renames the item if modifyExisting is set. The return value encodes the
    ''' outcome. A new item returns "id|partCode". An existing or renamed item, or a failed template
    ''' read, returns itemName. A failed write, a missing template or an exception returns Nothing.
    ''' </summary>
    Public Overrides Function AddInventoryItem(ByVal itemName As String, ByVal descr As String, _
            ByVal cost As Decimal, ByVal unitOfMeasure As String, ByVal templateItem As String, _
            ByVal modifyExisting As Boolean, Optional ByVal extendedDescription As String = "") As String
        Dim LoggedOn As Boolean = False
        Dim inTrans As Boolean = False

        If Not IsLoggedOn Then
            If Not LogOn(False, False) Then
                Return Nothing
            Else
                LoggedOn = True
            End If
        End If

        Try
            Dim iPartNumber As Integer
            ' itemName may carry a prefix before "|". For "123|ABC" the part code is "ABC", and a
            ' name without "|" is used whole. Only the first two segments are considered.
            Dim s() As String = itemName.Split(New Char() {"|"c})
            Dim partCode As String
            If s.Length > 1 Then
                partCode = s(1)
            Else
                partCode = s(0)
            End If
            partCode = Truncate(partCode, 52) ' Part Code only goes up to 52.

            ' Find template item,
            Dim simplyItemRow As DataRow = GetSalesItem(itemName)
            If simplyItemRow Is Nothing Then
                Dim tplItem As DataRow
                tplItem = GetSalesItem(templateItem)
                ' Without a template, the jump skips all writing and falls through to the final
                ' Return Nothing. It records no error.
                If tplItem Is Nothing Then
                    ' This is a kludge until we refresh the item B location data on a section basis in GetSalesItem (Case C-005299)
                    GoTo NextItem
                End If
                'Get all the needed data
                Dim keys As New Hashtable
                keys.Add("lInventId", tplItem("lId"))
                ' ReadAllChildRecords fills the dataDS tables with the template's location, price
                ' and tax rows, and the inserts below copy from them. The error check after each
                ' read counts every row in errTable, so an error recorded before this call also
                ' stops creation here.
                ReadAllChildRecords("tInvByLn", keys, True)
                If errTable.Rows.Count > 0 Then
                    Return itemName
                End If
                keys.Clear()
                keys.Add("lInventId", tplItem("lId"))
                keys.Add("lCurrncyId", 1)
                ReadAllChildRecords("tInvPrc", keys, True)
                If errTable.Rows.Count > 0 Then
                    Return itemName
                End If
                keys.Clear()
                keys.Add("lInvId", tplItem("lId"))
                ReadAllChildRecords("tInvTxDt", keys, True)
                If errTable.Rows.Count > 0 Then
                    Return itemName
                End If

                ' All inserts for the new item run in one Simply transaction. Every failure below
                ' rolls back and returns Nothing, so no partial item is left behind.
                wSDBTransBegin(iDBLink)
                inTrans = True

                Dim table As String = "tInvent"
                iPartNumber = GetNextRecId(iDBLink, table)

                ' pRecord is one buffer shared by every insert. It is cleared before each record
                ' so that fields from the previous table or row do not carry over.
                Array.Clear(pRecord, 0, pRecord.Length)

                SetBufValue(table, "lId", pRecord, iPartNumber)
                SetBufValue(table, "sPartCode", pRecord, partCode)
                SetBufValue(table, "sName", pRecord, descr)
                SetBufValue(table, "sNameF", pRecord, descr)
                ' Only the ledger accounts and category come from the template. The stock unit is
                ' fixed to "Each" and the relations are fixed to 1, so the unitOfMeasure and cost
                ' arguments are not written.
                SetBufValue(table, "sStockUnit", pRecord, "Each")
                SetBufValue(table, "bService", pRecord, False)
                SetBufValue(table, "bSellAsStk", pRecord, True)
                SetBufValue(table, "bSellToStk", pRecord, True)
                SetBufValue(table, "dSellRel", pRecord, 1.0)
                SetBufValue(table, "dBuyRel", pRecord, 1.0)
                SetBufValue(table, "lAcNAsset", pRecord, tplItem("lAcNAsset"))
                SetBufValue(table, "lAcNExp", pRecord, tplItem("lAcNExp"))
                SetBufValue(table, "lAcNRev", pRecord, tplItem("lAcNRev"))
                SetBufValue(table, "lAcNVar", pRecord, tplItem("lAcNVar"))
                SetBufValue(table, "lCompId", pRecord, 1)
                SetBufValue(table, "lInvCatId", pRecord, tplItem("lInvCatId"))
                If InsertRecord(table, pRecord) = False Then
                    wSDBTransRollback(iDBLink)
                    Return Nothing
                End If

                table = "tInvUDF"
                Array.Clear(pRecord, 0, pRecord.Length)
                SetBufValue(table, "lInventId", pRecord, iPartNumber)
                If Not InsertRecord(table, pRecord) Then
                    wSDBTransRollback(iDBLink)
                    Return Nothing
                End If

                table = "tInvExt"
                Dim itBy As DataRow
                ' One tInvExt record is written for each location row read from the template,
                ' matching the tInvByLn records added further down.
                For Each itBy In dataDS.Tables("tInvByLn").Rows
                    Array.Clear(pRecord, 0, pRecord.Length)
                    SetBufValue(table, "lInventId", pRecord, iPartNumber)
                    SetBufValue(table, "lInvLocId", pRecord, itBy("lInvLocId"))
                    If InsertRecord(table, pRecord) = False Then
                        wSDBTransRollback(iDBLink)
                        Return Nothing
                    End If
                Next

                table = "tInvInfo"
                Array.Clear(pRecord, 0, pRecord.Length)
                SetBufValue(table, "lInventId", pRecord, iPartNumber)
                If InsertRecord(table, pRecord) = False Then
                    wSDBTransRollback(iDBLink)
                    Return Nothing
                End If

                table = "tInvTxDt"
                Dim itSa As DataRow
                For Each itSa In dataDS.Tables(table).Rows
                    Array.Clear(pRecord, 0, pRecord.Length)

                    SetBufValue(table, "lInvId", pRecord, iPartNumber)
                    SetBufValue(table, "lTaxAuth", pRecord, itSa("lTaxAuth"))

                    If InsertRecord(table, pRecord) = False Then
                        wSDBTransRollback(iDBLink)
                        Return Nothing
                    End If
                Next

                table = "tInvPrc"
                Dim itPr As DataRow
                For Each itPr In dataDS.Tables("tInvPrc").Rows
                    Array.Clear(pRecord, 0, pRecord.Length)

                    SetBufValue(table, "lInventId", pRecord, iPartNumber)
                    ' Prices are copied only for currency 1, the same filter used when reading
                    ' tInvPrc, so the price flags follow the template for each price list.
                    SetBufValue(table, "lCurrncyId", pRecord, 1)
                    SetBufValue(table, "lPrcListId", pRecord, itPr("lPrcListId"))
                    SetBufValue(table, "bSpecified", pRecord, itPr("bSpecified"))

                    If InsertRecord(table, pRecord) = False Then
                        wSDBTransRollback(iDBLink)
                        Return Nothing
                    End If
                Next

                table = "tInvByLn"
                Dim it As DataRow
                For Each it In dataDS.Tables("tInvByLn").Rows
                    Array.Clear(pRecord, 0, pRecord.Length)

                    SetBufValue(table, "lInventId", pRecord, iPartNumber)
                    SetBufValue(table, "lInvLocId", pRecord, it("lInvLocId"))
                    ' Each location copies the template's dOrderPt. That value is what the minimum
                    ' level of UpdateQuantitiesForTransfer later compares stock against.
                    SetBufValue(table, "dOrderPt", pRecord, it("dOrderPt"))

                    If InsertRecord(table, pRecord) = False Then
                        wSDBTransRollback(iDBLink)
                        Return Nothing
                    End If
                Next

                ' tInvent's status record is updated inside the same transaction, so a failure
                ' there also undoes the new item.
                If UpdateTableStatus("tInvent") = False Then
                    wSDBTransRollback(iDBLink)
                    Return Nothing
                End If

                wSDBTransCommit(iDBLink)

                ' Returns the new record id and part code joined by "|". For example, id 1045 with
                ' part "ABC" gives "1045|ABC".
                Return iPartNumber.ToString & "|" & partCode
            End If

            ' Without modifyExisting, an existing item is an error. The item is left untouched and
            ' itemName is still returned.
            If Not modifyExisting Then
                Dim arr(0) As String
                arr(0) = itemName
                Dim Id As String = MessageReplace(rmLocal, "ssaItemAlreadyExists", arr)
                InsertErrRow(errTable, 3, "", Id, 0, "", "", False)
                Return itemName
            Else
                wSDBTransBegin(iDBLink)
                inTrans = True
                ' A rename changes only sName and sNameF, keyed by the existing lId. Cost, unit
                ' and accounts are not updated.
                Dim keys(0) As Integer
                keys(0) = CInt(simplyItemRow("lId"))
                Dim upd As New Hashtable
                upd.Add("sName", descr)
                upd.Add("sNameF", descr)
                If ReadAndUpdateRecord("tInvent", keys, upd) = False Then
                    wSDBTransRollback(iDBLink)
                    Return Nothing
                End If

                If UpdateTableStatus("tInvent") = False Then
                    wSDBTransRollback(iDBLink)
                    Return Nothing
                End If

                wSDBTransCommit(iDBLink)
                Return itemName

            End If
NextItem:
        Catch ex As Exception
            If inTrans Then
                wSDBTransRollback(iDBLink)
            End If
            ' Any exception is recorded as one error, and the method returns Nothing after the
            ' Finally block logs off any session it opened.
            InsertErrRow(errTable, 0, "", rmLocal.GetString("ssaErrPrefix") & ex.Message, 0, "", "", False)
        Finally
            If LoggedOn Then
                LogOff(False)
            End If
        End Try
        Return Nothing
    End Function

#End Region

#End Region

#Region "BL internal functions"
    ''' <summary>
    ''' Updates a record in Simply
    ''' </summary>
    ''' <param name="tableName">Table in DB</param>
    ''' <param name="keys">Primary key(s)</param>
    ''' <param name="changeInfos">Fields and values to change</param>
    ''' <returns>True if successful</returns>
    ''' <remarks>Each call to this function results in a record lock, update, and unlock in DB</remarks>
    Friend Function UpdateRecord(ByVal tableName As String, ByVal keys() As Integer, ByVal changeInfos() As RecordChangeInfo) As Boolean
        ' rec serves as the key buffer going in and the record buffer after the lock. It is sized
        ' at 4001 bytes for any table passed.
        Dim rec(4000) As Byte
        Dim tblref As Short
        Dim recKey() As Byte

        UpdateRecord = False

        ' A table that cannot be opened returns False without adding to errTable. Every later exit
        ' closes tblref.
        If wSDBOpenTable(iDBLink, tableName, 0, tblref) <> DBS_SUCCESS Then
            Return False
        End If

        ' Keys are packed as 4-byte integers at offsets 0 and 4 in BitConverter byte order. A
        ' third key, if given, is ignored.
        recKey = BitConverter.GetBytes(keys(0))
        SimplyData.Item.SetBytes(rec, recKey, 0, 4)
        If keys.Length = 2 Then
            recKey = BitConverter.GetBytes(keys(1))
            SimplyData.Item.SetBytes(rec, recKey, 4, 4)
        End If

        ' Lock it
        iRet = wSDBGetLock(iDBLink, tblref, 0, rec, False)
        If iRet <> DBS_SUCCESS Then
            InsertErrRow(errTable, 0, "", MessageReplace(rmLocal, "ssaLockRecordError", New String() {iRet.ToString, tableName}), 0, "", "", False)
            wSDBCloseTable(iDBLink, tblref)
            Return False
        End If

        ' Loop through fields, set values
        If Not changeInfos Is Nothing Then
            For Each change As RecordChangeInfo In changeInfos
                Try
                    ' A delta adds to the stored value. For example, 10 stored with a change of
                    ' 2.5 becomes 12.5. Any other change type overwrites the field.
                    If change.changeType = SimplyData.recordChangeType.addDeltaToDouble Then
                        Dim oldAmount As Double = CDbl(GetBufValue(tableName, change.field, rec))
                        SetBufValue(tableName, change.field, rec, oldAmount + change.value)
                    Else
                        SetBufValue(tableName, change.field, rec, change.value)
                    End If
                Catch ex As Exception
                    ' Probable cause is DBNull data.
                    Dim msg As String
                    If IsDBNull(change.value) Then
                        msg = "Field: " & change.field & ", Value: NULL, Error: " & ex.Message
                    Else
                        msg = "Field: " & change.field & ", Value: " _
                            & change.value & ", Error: " & ex.Message
                    End If
                    ' A field that cannot be set is recorded as an error, but the loop goes on and
                    ' the record is still written with the fields that succeeded.
                    InsertErrRow(errTable, 0, "", msg, 0, "", "", False)
                End Try
            Next
        End If

        ' Update record
        iRet = wSDBUpdateRecord(iDBLink, tblref, rec)
        ' The return value reflects only this write status, so errors recorded for single fields
        ' can still come with True.
        If iRet = DBS_SUCCESS Then
            ' success
            UpdateRecord = True
        Else
            InsertErrRow(errTable, 0, "", MessageReplace(rmLocal, "ssaUpdateRecordError", New String() {iRet.ToString, tableName}), 0, "", "", False)
        End If
        wSDBCloseTable(iDBLink, tblref)
    End Function

    ''' <summary>
    ''' Records table update date in tTBStat
    ''' </summary>
    ''' <param name="tableName">Table updated</param>
    ''' <returns>True if successful</returns>
    ''' <remarks>This is so that MAS sees that a table has been updated. Each call to this
    ''' function results in a record lock, update, and unlock in DB</remarks>
    Friend Function UpdateTableStatus(ByVal tableName As String) As Boolean
        ' Only these five tables have a tTBStat key. Any other name returns False without touching
        ' the database.
        Dim keys(0) As Integer

        Select Case tableName
            Case "tAccount"
                keys(0) = 20
            Case "tProject"
                keys(0) = 30
            Case "tInvent"
                keys(0) = 90
            Case "tVendor"
                keys(0) = 40
            Case "tVenTr"
                keys(0) = 43
            Case Else
                Return False
        End Select

        ' With Nothing for changeInfos, UpdateRecord locks the tTBStat row and writes it back with
        ' no field changed.
        Return UpdateRecord("tTBStat", keys, Nothing)

    End Function
#Region "Credit/Debit Corrections"
    ''' <summary>
    ''' Sate import writes credit fields as negative numbers. This is correct for
    ''' revenue, but not for liability or ownerequity. We don't want to mess with
    ''' those types, since we eventually send our credits as negatives there 
    ''' once the complete journal entry has been rendered.
    ''' </summary>
    ''' <param name="simplyAcctId">Account Id, as it occurs in these tables</param>
    ''' <param name="amount">credit/debit amount</param>
    ''' <returns>Possibly corrected credit</returns>
    ''' <remarks></remarks>
    Friend Function CorrectCreditSign(ByVal simplyAcctId As Integer, ByVal amount As Double) As Double
        ' tActRang is read once and kept in dataDS, so later calls reuse the cached account
        ' ranges.
        If Not dataDS.Tables.Contains("tActRang") Then
            ReadAllRecords("tActRang", False)
        End If
        For Each ar As DataRow In dataDS.Tables("tActRang").Rows
            ' The first range that contains the account decides the result. Only account classes 2
            ' and 3 flip the sign, so 150 becomes -150 and -40 becomes 40. An account in no range
            ' is returned unchanged.
            If simplyAcctId >= ar("lStartAcct") AndAlso simplyAcctId <= ar("lEndAcct") Then
                If CShort(ar("nAcctClass")) = 2 OrElse CShort(ar("nAcctClass")) = 3 Then ' Liabilities and Owners Equity
                    ' If the natural sign of the item is positive, the follow-on processing will negate
                    ' the amount. So to compensate, we have go either positive -> negative, negative -> positive
                    ' Other asset-type and expense items retain their negative state, because they will be 
                    ' presented for journaling in their natural state.
                    amount = -amount
                End If
                Exit For
            End If
        Next
        Return amount
    End Function
    ''' <summary>
    ''' The string overload maps an external account number through GetSSAAccountId. A non-numeric
    ''' string, or any failure in that mapping, returns amount unchanged instead of throwing.
    ''' </summary>
    Friend Function CorrectCreditSign(ByVal sbmAcctId As String, ByVal amount As Double) As Double
        Dim simplyAcctId As Integer
        Try
            simplyAcctId = GetSSAAccountId(Integer.Parse(sbmAcctId)) ' User has changed acct to acct id map.
        Catch ex As Exception
            Return amount
        End Try
        amount = CorrectCreditSign(simplyAcctId, amount)
        Return amount
    End Function
    Friend Function CorrectCreditSign(ByRef drAccount As DataRow, ByVal amount As Double) As Double
        ' The DataRow overload takes the Simply account id straight from the row's lId column.
        Dim acctId As Integer = CInt(drAccount("lId"))
        amount = CorrectCreditSign(acctId, amount)
        Return amount
    End Function
#End Region
#End Region

#Region "tJournEnt"
    ''' <summary>
    ''' Maps a ledger table name to its last-year counterpart when txnDate falls before the current
    ''' fiscal year. Names not listed come back unchanged whatever the date.
    ''' </summary>
    Public Function TransformJournalEntryTable(ByVal tableName As String, ByVal txnDate As Date) As String
        ' Convert ledger table names to Last Year tables for dates before the current FY.
        Dim isCurrentFY As Boolean = Not dateIsBeforeCurrentFY(txnDate)
        ' The fiscal-year test runs before the Select, so it reads tCompany on every call, even
        ' when the name has no last-year table.
        Select Case tableName
            Case "tJEntAct"
                If isCurrentFY Then
                    Return tableName
                Else
                    Return "tJEntLYA"
                End If
            Case "tJEntPrj"
                If isCurrentFY Then
                    Return tableName
                Else
                    Return "tJEntLYP"
                End If
            Case "tJEntTax"
                If isCurrentFY Then
                    Return tableName
                Else
                    Return "tJEntLYT"
                End If
            Case "tJourEnt"
                If isCurrentFY Then
                    Return tableName
                Else
                    Return "tJEntLY"
                End If
            Case "tGJMsc"
                If isCurrentFY Then
                    Return tableName
                Else
                    Return "tGJMscLY"
                End If
            Case Else
                Return tableName
        End Select
    End Function

    ''' <summary>
    ''' The fiscal year start is dtSDate in the tCompany record with key 1. A date equal to that
    ''' start counts as current, and a date one day earlier counts as prior year.
    ''' </summary>
    Private Function dateIsBeforeCurrentFY(ByVal txnDate As Date) As Boolean
        Dim kyCompany(0) As Integer
        kyCompany(0) = 1


        ' ReadRecord is indexed directly, so a missing company record surfaces as an exception to
        ' the caller rather than as an errTable entry.
        Dim firstDateInCurrentFY As Date = ReadRecord("tCompany", kyCompany)("dtSDate")
        Return txnDate < firstDateInCurrentFY
    End Function

#End Region
End Class
