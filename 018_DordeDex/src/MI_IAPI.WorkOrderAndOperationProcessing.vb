Imports IxviLor.Client.MISourceComponent
Imports IxviLor.ClientGlobals
Imports IxviLor.TblDefManager
Imports System.Globalization

Partial Public Class MI_IAPI


    ''' <summary>
    ''' Process a Work Order Detail
    ''' </summary>
    ''' <param name="WorkOrderId">ID of work order</param>
    ''' <param name="WorkOrderLine">Line number of work order</param>
    ''' <param name="qty">Quantity</param>
    ''' <param name="transDate">Transaction date</param>
    ''' <param name="type">Mode -- mode is sign dependent (+ vs -), and can be 16 (consume inspection), 17 (release from inspection), or 18 (reject from inspection index)</param>
    ''' <param name="reverse">If  true, reverse the transaction.</param>
    ''' <param name="comment">Comment to be added to the transaction journal.</param>
    ''' <param name="autobuildOverride">Pass 0 (default) to use the default autobuilding rules for this transaction; pass 1 (or true) to suppress autobuilding; pass 2 (or false) to force autobuilding.  Default is 0 (use default autobuilding rules for this process).</param>
    ''' <param name="slInfoList">List of serial or lot transaction information structures</param>
    ''' <param name="binNo">To override primary bin number selection.</param>
    ''' <param name="firstEntryOverride">(optional) The journal first entry number for the batch in which it was processed when that is different from the entry that would be automatically allocated by the default entry allocation method.</param>
    ''' <returns>True for success, False if there was an error.</returns>
    ''' <remarks></remarks>
    Private Function ProcessWODetail(ByVal WorkOrderId As String, ByVal WorkOrderLine As Integer, ByVal qty As Decimal, ByVal transDate As Date, _
        ByVal type As gTransTypes, _
        Optional ByVal reverse As Boolean = False, Optional ByVal comment As String = Nothing, _
        Optional ByVal autobuildOverride As Autobuild = Autobuild.AsSet, Optional ByVal slInfoList As List(Of SLTInfo) = Nothing, Optional ByVal binNo As String = Nothing, Optional ByVal firstEntryOverride As Integer = 0) As TransactionResult

        ' Errors are reset first so that CheckForErrors later sees only the problems raised by
        ' this call.
        ClearErrors()

        Dim Result As TransactionResult
        ' Records whether this call opened the session. The Finally block then logs off only a
        ' session it started itself and leaves a caller's session open.
        Dim bDidLogon As Boolean = False

        If Not loggedOn Then
            ' A failed logon returns before the Try block, so no logoff is attempted for a session
            ' that was never opened.
            If Not Me.Logon(False) Then
                Return TransactionResult.HasErrors
            End If
            bDidLogon = True
        End If

        'Trap for security purposes - but no error message.  The transaction will just not autobuild.
        If Not MIPermissions.CheckPermission(42) Then
            ' Without permission 42 autobuilding is silently forced off rather than the
            ' transaction failing. Any autobuildOverride the caller passed is discarded.
            autobuildOverride = Autobuild.Never
        End If

        ' The id is formatted with the MIXWOPC wohId mask. The flushed key, the MIWOH read and the
        ' error messages then all use the same formatted id.
        WorkOrderId = GetFormattedStringFromFieldMask("MIXWOPC", "wohId", WorkOrderId)

        Try
            Dim sError As String = MIPermissions.CheckPermission2(56)  ' We already have established we are logged on above, so check if WO functionalities are enabled, and if so, check for WO Prcdss permission
            ' The check returns a message to report, or Nothing when it passes.
            If sError IsNot Nothing Then
                AddError(sError)
                Return TransactionResult.HasErrors
            End If

            ' The serial/lot list and the bin override are checked against options and permissions
            ' before any table in the component is written.
            If AnyOptionsAndPermissionsErrors(slInfoList, binNo, Nothing) Then
                Return TransactionResult.HasErrors
            End If

            ' Both components must exist before the With block, because everything below reads and
            ' writes srcXMOPC's data set.
            EnsureSrcXMOPC()
            EnsureSrcXCHK()

            With srcXMOPC
                ' Row 0 is the single processing row. Here it is filled in stages and flushed
                ' after each key field, so an invalid type or work order stops the call before the
                ' detail fields are set.
                Dim procRow As DataRow = .DS.Tables("MIXWOPC").Rows(0)
                procRow("type") = type
                procRow("wohId") = WorkOrderId
                .FlushDT("MIXWOPC", "wohId", procRow)
                ConvertErrors(.ErrorTable)
                If CheckForErrors() Then
                    Return TransactionResult.HasErrors
                End If

                ' Reads the work order header. The detail lines are then searched in the MIWOD
                ' table of the same data set.
                .ReadOne("MIWOH", New Object() {WorkOrderId})
                ConvertErrors(.ErrorTable)
                If CheckForErrors() Then
                    Return TransactionResult.HasErrors
                End If

                ' An empty MIWOH table after an error-free read means the id does not exist. It is
                ' reported separately because no error was raised by the read.
                If .DS.Tables("MIWOH").Rows.Count = 0 Then
                    AddError("Work Order " & WorkOrderId & " not found!")
                    Return TransactionResult.HasErrors
                End If

                'Search all detail lines for the one we want
                Dim rowD As DataRow
                ' A value of -1 marks "not found". The loop below changes it only when a detail
                ' line's lineNbr equals WorkOrderLine exactly.
                Dim iWODId As Integer = -1
                ' Only the first matching line is used. After Exit For, rowD still refers to that
                ' line, and the partId lookup further down depends on this.
                For Each rowD In .DS.Tables("MIWOD").Rows
                    If ConvertToInteger(rowD("lineNbr")) = WorkOrderLine Then
                        iWODId = ConvertToInteger(rowD("wodId"))
                        Exit For
                    End If
                Next
                ' Returning here also guarantees that rowD is the matched line when its partId is
                ' read below.
                If iWODId = -1 Then 'not found
                    AddError("Line " & WorkOrderLine.ToString & " for Work Order " & WorkOrderId & " not found!")
                    Return TransactionResult.HasErrors
                End If

                ' The key flushed to the processing row is the internal wodId, not the caller's
                ' line number. lineNbr is filled in afterwards with the rest of the detail fields.
                procRow("wodId") = iWODId
                .FlushDT("MIXWOPC", "wodId", procRow)
                ConvertErrors(.ErrorTable)
                If CheckForErrors() Then
                    Return TransactionResult.HasErrors
                End If

                procRow("lineNbr") = WorkOrderLine
                ' The date is stored as an ISO date string, not as a Date value.
                procRow("date") = MIGlobalUtils.ConvertToISODateString(transDate)
                If (comment IsNot Nothing) Then
                    procRow("comment") = comment
                End If
                procRow("ovride") = autobuildOverride
                procRow("mode") = gMIXMOPCMode.WO_PROCESS
                procRow("dbMode") = gMIXCHKDBMode.gciMIXCHKDBModeStandard
                procRow("inverseDir") = reverse
                procRow("qty") = qty
                ' Only a non-Nothing bin overrides primary bin selection. An empty string is still
                ' written as given.
                If binNo IsNot Nothing Then
                    procRow("binId") = binNo
                End If

                ' This must run before CreateSLPRCFromSLInfo, because that method writes no row
                ' for any entry whose itemId is Nothing.
                FillInItemID(slInfoList, ConvertToString(rowD("partId")))
                ' Here the serial/lot rows are written before the final flush of the processing
                ' row. The shop-operation methods write them after their flush.
                CreateSLPRCFromSLInfo(srcXMOPC, slInfoList)

                ' This final flush passes no column name, unlike the keyed flushes above, and
                ' comes after every detail field has been set.
                .FlushDT("MIXWOPC", Nothing, procRow)
                ConvertErrors(.ErrorTable)
                If CheckForErrors() Then
                    Return TransactionResult.HasErrors
                End If

                ' Errors from processing land in the same ErrorTable and are converted just below,
                ' before the row is read back.
                ProcessTableAndWait(srcXMOPC, "MIXWOPC", "Process WO Detail", 100)
                ConvertErrors(.ErrorTable)

                If CheckForErrors() Then
                    Result = TransactionResult.HasErrors
                Else
                    Const mixwoid As String = "MIXWOPC"
                    Dim row As DataRow = .DS.Tables(mixwoid).Rows(0)
                    ' A positive firstEntryOverride replaces the entry number that processing
                    ' produced, while lastEntry is always taken from the row. For example, an
                    ' override of 500 logs a range starting at 500; an override of 0 keeps
                    ' row("entry").
                    Dim entry As Integer = If(firstEntryOverride > 0, firstEntryOverride, ConvertToInteger(row("entry")))
                    LastTransLogInfo.SetInfo(entry,
                                             ConvertToInteger(row("lastEntry")), transDate, Nothing)

                    ' The final result comes from CheckTransactionResults on the processed row,
                    ' not merely from the absence of converted errors.
                    Result = CheckTransactionResults(row)
                End If
            End With

        Catch ex As Exception
            ' Any exception becomes an ordinary error result. The Finally block still runs for
            ' this path and for every early Return inside the Try block.
            AddError(ex.Message)
            Result = TransactionResult.HasErrors

        Finally
            ' Logs off only if this call logged on.
            If bDidLogon Then
                DoLogoff()
            End If

        End Try

        Return Result
    End Function

    ''' <summary>
    ''' Takes the passed slInfoList, and uses it to fill in the MISLPRC tables of the passed transSrc
    ''' </summary>
    ''' <param name="transSrc"></param>
    ''' <param name="slInfoList"></param>
    ''' <remarks></remarks>
    Public Sub CreateSLPRCFromSLInfo(ByVal transSrc As MISourceComponent, _
                                     ByVal slInfoList As List(Of SLTInfo))

        ' Cleared every time, so rows from an earlier transaction on the same component are not
        ' carried into this one. A Nothing list leaves the table empty.
        transSrc.DS.Tables("MISLPRC").Clear()

        If slInfoList IsNot Nothing Then

            'Eliminate rows with bin but no serial or lot (unless the item is not under serial lot tracking) because that would be the reservation we avoided down-stream for serial or lot.
            If Not bSerialLotTrackingWIP AndAlso bBinTracking Then

                ' Set only when an entry is split. A split appends to the list, so the pass stops
                ' and the Do loop rescans from the start.
                Dim bDidJigger As Boolean
                Do
                    bDidJigger = False
                    ' The For bound is evaluated once per pass, so entries appended during a pass
                    ' are seen only after the Do loop restarts.
                    For iSlot1 As Integer = 0 To slInfoList.Count - 1
                        ' A candidate is an entry with a non-empty bin but no serial/lot id.
                        If slInfoList(iSlot1).binNo IsNot Nothing AndAlso _
                            slInfoList(iSlot1).binNo.Length > 0 AndAlso _
                            slInfoList(iSlot1).slId Is Nothing Then
                            ' A partner must be another entry with the same item, parent item,
                            ' location, sequence number and serial/lot transaction type. It must
                            ' also be tracked and carry a serial/lot id.
                            For iSlot2 As Integer = 0 To slInfoList.Count - 1
                                If iSlot2 <> iSlot1 AndAlso _
                                    slInfoList(iSlot2).transSeqNo = slInfoList(iSlot1).transSeqNo AndAlso _
                                    slInfoList(iSlot2).slTransType = slInfoList(iSlot1).slTransType AndAlso _
                                    slInfoList(iSlot2).trackType > 0 AndAlso _
                                    slInfoList(iSlot2).parentItemId = slInfoList(iSlot1).parentItemId AndAlso _
                                    slInfoList(iSlot2).slId IsNot Nothing AndAlso slInfoList(iSlot2).slId.Length > 0 AndAlso _
                                    slInfoList(iSlot2).itemId = slInfoList(iSlot1).itemId AndAlso _
                                    slInfoList(iSlot2).locId = slInfoList(iSlot1).locId Then
                                    ' The partner must also have no bin. The bin entry then takes
                                    ' over the partner's serial/lot id and tracking type.
                                    If slInfoList(iSlot2).binNo Is Nothing OrElse slInfoList(iSlot2).binNo.Length = 0 Then
                                        slInfoList(iSlot1).slId = slInfoList(iSlot2).slId
                                        slInfoList(iSlot1).trackType = slInfoList(iSlot2).trackType
                                        ' Example: a bin entry of 10 paired with a lot entry of 4
                                        ' keeps the lot with quantity 4, and a new entry of 6 with
                                        ' the same bin is appended. A bin entry of 4 or less is
                                        ' not split and keeps its own quantity.
                                        If slInfoList(iSlot1).quantity > slInfoList(iSlot2).quantity Then
                                            Dim remQty As Decimal = slInfoList(iSlot1).quantity - slInfoList(iSlot2).quantity
                                            Dim infoSlot0 As _
                                                New SLTInfo(remQty, Nothing, slInfoList(iSlot2).transSeqNo, slInfoList(iSlot2).itemId, slInfoList(iSlot2).parentSlId, slInfoList(iSlot2).parentItemId, slInfoList(iSlot1).binNo, 0, slInfoList(iSlot2).autoCreate, slInfoList(iSlot2).slTransType, slInfoList(iSlot1).binTransType,
                                                    slInfoList(iSlot2).locId, ConvertToExternalItemTracking(slInfoList(iSlot2).trackType), ConvertToExternalItemTracking(slInfoList(iSlot2).parentTrackType))
                                            slInfoList.Add(infoSlot0)
                                            ' The bin entry is capped at the partner's quantity,
                                            ' so the lot is assigned no more than the partner
                                            ' entry carried.
                                            slInfoList(iSlot1).quantity = slInfoList(iSlot2).quantity
                                            bDidJigger = True
                                        End If
                                        ' Clearing the partner's itemId consumes it: the writing
                                        ' loop below skips entries with no itemId, so its quantity
                                        ' now appears only through the bin entry.
                                        slInfoList(iSlot2).itemId = Nothing
                                        ' Each bin entry takes at most one partner in a pass.
                                        Exit For
                                    End If
                                End If
                            Next
                        End If
                        ' After a split the pass stops at once, because the list has grown. A
                        ' pairing without a split lets the pass continue with the next entry.
                        If bDidJigger Then
                            Exit For
                        End If
                    Next
                Loop While bDidJigger

            End If


            'Now fill in the serial-lot records for the base item -- any detail
            '   items will be resolved at the time of the header item processing
            '   based on the BOM.

            Dim iSLPRCLine As Integer = 1

            ' srcPIB must exist before MISLNH is read for each entry below.
            EnsureSrcPIB()

            For Each infoSlot As SLTInfo In slInfoList

                ' Entries whose itemId is Nothing produce no row, including partners consumed by
                ' the pairing above.
                If infoSlot.itemId IsNot Nothing Then
                    Dim slprcrow As DataRow = transSrc.DS.Tables("MISLPRC").NewRow
                    slprcrow("lineNbr") = iSLPRCLine
                    slprcrow("itemId") = GetFormattedStringFromFieldMask("MISLPRC", "itemId", infoSlot.itemId)
                    If infoSlot.slId IsNot Nothing Then
                        ' The serial/lot id is formatted with the lot format option for
                        ' lot-tracked items and with the serial format option for anything else.
                        If infoSlot.trackType = gItemTrack.LOT Then
                            slprcrow("lotId") = MIUtils.FormatString(GetStringOption("lotFmt"), infoSlot.slId)
                        Else
                            slprcrow("lotId") = MIUtils.FormatString(GetStringOption("srlFmt"), infoSlot.slId)
                        End If
                        slprcrow("xtype") = infoSlot.slTransType
                    Else
                        ' An entry without a serial/lot id writes a null lotId. Unless it has a
                        ' bin, its xtype stays unset.
                        slprcrow("lotId") = DBNull.Value
                    End If
                    slprcrow("recQty") = infoSlot.quantity
                    slprcrow("locId") = GetFormattedStringFromFieldMask("MISLPRC", "locId", infoSlot.locId)
                    If infoSlot.binNo IsNot Nothing Then
                        slprcrow("binId") = GetFormattedStringFromFieldMask("MISLPRC", "binId", infoSlot.binNo)
                        ' For a bin-only entry, xtype is the bin transaction type. An entry with
                        ' both a bin and a serial/lot keeps the serial/lot transaction type.
                        If infoSlot.slId Is Nothing Then
                            slprcrow("xtype") = infoSlot.binTransType
                        End If
                    Else
                        slprcrow("binId") = DBNull.Value
                    End If
                    If infoSlot.parentItemId IsNot Nothing Then
                        slprcrow("prntItemId") = GetFormattedStringFromFieldMask("MISLPRC", "prntItemId", infoSlot.parentItemId)
                    Else
                        slprcrow("prntItemId") = DBNull.Value
                    End If
                    If infoSlot.parentSlId IsNot Nothing Then
                        ' The parent id is formatted by the parent's own tracking type,
                        ' independently of the child's.
                        If infoSlot.parentTrackType = gItemTrack.LOT Then
                            slprcrow("prntLotId") = MIUtils.FormatString(GetStringOption("lotFmt"), infoSlot.parentSlId)
                        Else
                            slprcrow("prntLotId") = MIUtils.FormatString(GetStringOption("srlFmt"), infoSlot.parentSlId)
                        End If
                    Else
                        slprcrow("prntLotId") = DBNull.Value
                    End If
                    slprcrow("autoCreate") = infoSlot.autoCreate '(optional) If the serial/lot number does not exist in MISL table, force it to be created automatically. Default is True.  This option is only available when calling a WO Adjust record (MIXWOPC) or a MO Switch Compoonent record (MIXMOMVC).

                    ' The MISLNH read is keyed on the item and serial/lot ids exactly as the
                    ' caller gave them, unformatted. It runs even for entries with no serial/lot
                    ' id.
                    srcPIB.ReadOne("MISLNH", New Object() {infoSlot.itemId, infoSlot.slId})
                    Dim slnhTable As DataTable = srcPIB.DS.Tables("MISLNH")
                    ' A missing table or an empty result gives Nothing, which falls through to the
                    ' default expiry.
                    Dim slnhRow As DataRow = If(slnhTable Is Nothing, Nothing, slnhTable.Rows.Cast(Of DataRow)().FirstOrDefault)
                    If slnhRow IsNot Nothing AndAlso
                        Not IsDBNull(slnhRow("expireDate")) Then
                        Dim expireDate As Date
                        ' The stored expiry is parsed as an eight-digit year-month-day string
                        ' using the invariant culture. An unparseable value gets the same
                        ' far-future default as a missing one.
                        If Date.TryParseExact(CType(slnhRow("expireDate"), String), "yyyyMMdd", CultureInfo.InvariantCulture, DateTimeStyles.None, expireDate) Then
                            slprcrow("expireDt") = expireDate
                        Else
                            slprcrow("expireDt") = New Date(2099, 12, 31)
                        End If
                    Else
                        slprcrow("expireDt") = New Date(2099, 12, 31)
                    End If

                    ' Each row is added and flushed on its own. This method checks no errors from
                    ' these flushes; the callers convert the component's ErrorTable after
                    ' processing.
                    transSrc.DS.Tables("MISLPRC").Rows.Add(slprcrow)
                    transSrc.FlushDT("MISLPRC", Nothing, slprcrow)

                    iSLPRCLine += 1
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Checks that the manufacturing order and operation exist and fills the shared MIXMOPC row
    ''' according to the shop operation type. It then writes serial/lot rows, runs processing and
    ''' returns the result judged from the processed row.
    ''' </summary>
    Private Function PerformMOShopOperation(ByVal MfgOrderId As String, ByVal opName As String, ByVal type As ShopOperationTypes,
        ByVal qty As Decimal, ByVal transactionDate As Date, Optional ByVal runtime As Decimal = 0, Optional ByVal itemId As String = Nothing,
        Optional ByVal comment As String = Nothing, Optional ByVal autobuildOverride As gAutoBuild = gAutoBuild.AS_SET, Optional ByVal slInfoList As List(Of SLTInfo) = Nothing, Optional ByVal binNo As String = Nothing) As TransactionResult

        ClearErrors()

        Dim Result As TransactionResult
        Dim bDidLogon As Boolean = False

        If Not loggedOn Then
            If Not Me.Logon(False) Then
                Return TransactionResult.HasErrors
            End If
            bDidLogon = True
        End If

        'Trap for security purposes - but no error message.
        If Not MIPermissions.CheckPermission(42) Then
            ' Same silent fallback as in ProcessWODetail: without permission 42 the caller's
            ' override is replaced.
            autobuildOverride = gAutoBuild.NEVER  '=1
        End If

        ' All ids are formatted with the MIXMOPC masks before use. The MIMOH read, the MIMORD
        ' comparison and the stored row then share one form.
        MfgOrderId = GetFormattedStringFromFieldMask("MIXMOPC", "mohId", MfgOrderId)
        opName = GetFormattedStringFromFieldMask("MIXMOPC", "opCode", opName)
        If itemId IsNot Nothing Then
            itemId = GetFormattedStringFromFieldMask("MIXMOPC", "itemId", itemId)
        End If

        ' A component scrap needs an item number, because an assembly scrap differs from it only
        ' by writing an empty itemId. A blank or whitespace-only id is rejected.
        If _
            type = ShopOperationTypes.ScrapComponent Then
            If _
                itemId Is Nothing OrElse itemId.Trim.Length = 0 Then
                AddError("You have specified scrapping a component but have not specified a component Item No.!")
                Return TransactionResult.HasErrors


            End If
        End If

        Try
            ' One licence and two permissions are checked in turn. The first failing check's
            ' message is reported and nothing is written.
            Dim sError As String = MIPermissions.CheckLicense2(23)
            If sError IsNot Nothing Then
                AddError(sError)
                Return TransactionResult.HasErrors
            End If
            sError = MIPermissions.CheckPermission2(70)
            If sError IsNot Nothing Then
                AddError(sError)
                Return TransactionResult.HasErrors
            End If
            sError = MIPermissions.CheckPermission2(86)
            If sError IsNot Nothing Then
                AddError(sError)
                Return TransactionResult.HasErrors
            End If

            If AnyOptionsAndPermissionsErrors(slInfoList, binNo, Nothing) Then
                Return TransactionResult.HasErrors
            End If

            ' Unlike ProcessWODetail, only srcXMOPC is ensured here.
            EnsureSrcXMOPC()
            With srcXMOPC
                'First verify that the Mfg. Order and operation exist
                .ReadOne("MIMOH", New Object() {MfgOrderId})
                ConvertErrors(.ErrorTable)
                If CheckForErrors() Then
                    Return TransactionResult.HasErrors
                End If

                ' An error-free read that returns no header row means the order does not exist.
                If .DS.Tables("MIMOH").Rows.Count = 0 Then
                    AddError("Mfg. Order " & MfgOrderId & " not found!")
                    Return TransactionResult.HasErrors
                End If

                Dim rowO As DataRow
                Dim bOpFound As Boolean = False
                ' The operation must appear among the MIMORD rows loaded with the header. The
                ' match is an exact string comparison with the formatted opName.
                For Each rowO In .DS.Tables("MIMORD").Rows
                    If ConvertToString(rowO("opCode")) = opName Then
                        bOpFound = True
                        Exit For
                    End If
                Next
                If Not bOpFound Then
                    AddError("Operation " & opName & " for Mfg. Order " & MfgOrderId & " not found!")
                    Return TransactionResult.HasErrors
                End If

                ' Unlike ProcessWODetail, every field is set before a single flush rather than
                ' being flushed key by key.
                Dim procRow As DataRow = .DS.Tables("MIXMOPC").Rows(0)
                procRow("mohId") = MfgOrderId
                procRow("opCode") = opName
                procRow("date") = MIGlobalUtils.ConvertToISODateString(transactionDate)
                If comment IsNot Nothing Then
                    procRow("comment") = comment
                End If

                procRow("ovride") = autobuildOverride
                procRow("mode") = gMIXMOPCMode.gciMIXMOPCDefault
                procRow("dbMode") = gMIXCHKDBMode.gciMIXCHKDBModeStandard
                If binNo IsNot Nothing Then
                    procRow("binId") = binNo
                End If

                ' runtime is written only for Complete, LogTime and LogLabor. itemId is written
                ' only for LogLabor and the two scrap types. Any other type value leaves type
                ' unset.
                Select Case type
                    Case ShopOperationTypes.Start
                        procRow("type") = gMIXMOPCTypes.START_OPERATION
                    Case ShopOperationTypes.Complete
                        procRow("runtime") = runtime
                        procRow("type") = gMIXMOPCTypes.COMPLETE_OPERATION
                    Case ShopOperationTypes.LogTime
                        procRow("runtime") = runtime
                        procRow("type") = gMIXMOPCTypes.LOG_TIME
                    Case ShopOperationTypes.LogLabor
                        procRow("itemId") = itemId
                        procRow("runtime") = runtime
                        procRow("type") = gMIXMOPCTypes.DISPENSE_LABOR
                    Case ShopOperationTypes.ScrapComponent
                        procRow("itemId") = itemId
                        procRow("type") = gMIXMOPCTypes.SCRAP_OPERATION
                    ' Both scrap kinds share one type code; the empty itemId is what sets an
                    ' assembly scrap apart from a component scrap here.
                    Case ShopOperationTypes.ScrapAssembly
                        procRow("itemId") = ""
                        procRow("type") = gMIXMOPCTypes.SCRAP_OPERATION
                End Select
                procRow("qty") = qty
                .FlushDT("MIXMOPC", Nothing, procRow)
                ConvertErrors(.ErrorTable)

                If CheckForErrors() Then
                    Return TransactionResult.HasErrors
                End If

                ' Serial/lot rows are written only after the processing row has flushed without
                ' errors.
                CreateSLPRCFromSLInfo(srcXMOPC, slInfoList)

                ProcessTableAndWait(srcXMOPC, "MIXMOPC", "Perform MO Shop Operation", 100)
                ConvertErrors(.ErrorTable)

                If CheckForErrors() Then
                    Result = TransactionResult.HasErrors
                Else
                    Const mixmopc As String = "MIXMOPC"
                    Dim row As DataRow = .DS.Tables(mixmopc).Rows(0)
                    ' Entry numbers are logged before CheckTransactionResults runs, so they are
                    ' recorded whenever processing raised no errors.
                    LastTransLogInfo.SetInfo(ConvertToInteger(row("entry")),
                                             ConvertToInteger(row("lastEntry")), transactionDate, Nothing)

                    Result = CheckTransactionResults(row)
                End If
            End With

        Catch ex As Exception
            ' Exceptions become an error result, and the Finally block below still decides the
            ' logoff.
            AddError(ex.Message)
            Result = TransactionResult.HasErrors

        Finally
            If bDidLogon Then
                DoLogoff()
            End If

        End Try

        Return Result
    End Function

    ''' <summary>
    ''' Posts a shop operation through a work order line. It resolves the line to its manufacturing
    ''' order and confirms the operation exists on that order. It then fills and processes the
    ''' shared MIXWOPC row, keyed by the work order and the line's wodId.
    ''' </summary>
    Private Function PerformWOShopOperation(ByVal WorkOrderId As String, ByVal WorkOrderLine As Integer, ByVal opName As String,
        ByVal type As ShopOperationTypes, ByVal qty As Decimal, ByVal transactionDate As Date, Optional ByVal runtime As Decimal = 0,
        Optional ByVal itemId As String = Nothing, Optional ByVal comment As String = Nothing, Optional ByVal autobuildOverride As gAutoBuild = gAutoBuild.AS_SET, Optional ByVal slInfoList As List(Of SLTInfo) = Nothing, Optional ByVal binNo As String = Nothing) As TransactionResult

        ClearErrors()

        Dim Result As TransactionResult
        Dim bDidLogon As Boolean = False

        If Not loggedOn Then
            If Not Me.Logon(False) Then
                Return TransactionResult.HasErrors
            End If
            bDidLogon = True
        End If

        'Trap for security purposes - but no error message.
        If Not MIPermissions.CheckPermission(42) Then
            autobuildOverride = gAutoBuild.NEVER  '=1
        End If

        ' The ids use MIXWOPC masks even though the operation is then checked against the
        ' manufacturing order's MIMORD rows.
        WorkOrderId = GetFormattedStringFromFieldMask("MIXWOPC", "wohId", WorkOrderId)
        opName = GetFormattedStringFromFieldMask("MIXWOPC", "opCode", opName)
        If itemId IsNot Nothing Then
            itemId = GetFormattedStringFromFieldMask("MIXWOPC", "itemId", itemId)
        End If

        If _
            type = ShopOperationTypes.ScrapComponent Then
            If _
                itemId Is Nothing OrElse itemId.Trim.Length = 0 Then
                AddError("You have specified scrapping a component but have not specified a component Item No.!")
                Return TransactionResult.HasErrors


            End If
        End If

        Try
            ' Only the licence and one permission are checked here, one fewer than in
            ' PerformMOShopOperation.
            Dim sError As String = MIPermissions.CheckLicense2(23)
            If sError IsNot Nothing Then
                AddError(sError)
                Return TransactionResult.HasErrors
            End If
            sError = MIPermissions.CheckPermission2(70)
            If sError IsNot Nothing Then
                AddError(sError)
                Return TransactionResult.HasErrors
            End If

            If AnyOptionsAndPermissionsErrors(slInfoList, binNo, Nothing) Then
                Return TransactionResult.HasErrors
            End If

            EnsureSrcXMOPC()
            With srcXMOPC
                'First verify that the Work Order and its detail line referred to and the MO that then is referred to by that detail line and the operation exist
                .ReadOne("MIWOH", New Object() {WorkOrderId})
                ConvertErrors(.ErrorTable)
                If CheckForErrors() Then
                    Return TransactionResult.HasErrors
                End If

                If .DS.Tables("MIWOH").Rows.Count = 0 Then
                    AddError("Work Order " & WorkOrderId & " not found!")
                    Return TransactionResult.HasErrors
                End If

                Dim row As DataRow
                Dim bFoundLine As Boolean = False
                ' The matching line's wodId and mohId are taken in the same pass. A line whose
                ' mohId is null is rejected at once.
                Dim iWODId As Integer = 0
                Dim MfgOrderId As String = Nothing
                For Each row In .DS.Tables("MIWOD").Rows
                    If ConvertToInteger(row("lineNbr")) = WorkOrderLine Then
                        bFoundLine = True
                        iWODId = ConvertToInteger(row("wodId"))
                        If IsDBNull(row("mohId")) Then
                            AddError("Line " & WorkOrderLine & " for Work Order " & WorkOrderId & " does not refer to a Mfg. Order!")
                            Return TransactionResult.HasErrors
                        End If
                        MfgOrderId = ConvertToString(row("mohId"))
                        Exit For
                    End If
                Next
                If Not bFoundLine Then
                    AddError("Line " & WorkOrderLine & " for Work Order " & WorkOrderId & " not found!")
                    Return TransactionResult.HasErrors
                End If

                ' The order read is keyed by the mohId taken from the line, so that order must
                ' exist for the operation to be posted.
                .ReadOne("MIMOH", New Object() {MfgOrderId})
                ConvertErrors(.ErrorTable)
                If CheckForErrors() Then
                    Return TransactionResult.HasErrors
                End If

                If .DS.Tables("MIMOH").Rows.Count = 0 Then
                    AddError("Mfg. Order " & MfgOrderId & " referred to on Work Order " & WorkOrderId & " Line " & WorkOrderLine & " not found!")
                    Return TransactionResult.HasErrors
                End If

                ' bFoundLine is reused for the operation search.
                bFoundLine = False
                For Each row In .DS.Tables("MIMORD").Rows
                    If ConvertToString(row("opCode")) = opName Then
                        bFoundLine = True
                        Exit For
                    End If
                Next
                If Not bFoundLine Then
                    AddError("Operation " & opName & " for Mfg. Order " & MfgOrderId & " referred to on Work Order " & WorkOrderId & " Line " & WorkOrderLine & " not found!")
                    Return TransactionResult.HasErrors
                End If

                ' The row is keyed by the work order and its internal wodId. The manufacturing
                ' order id is used only for the checks above and is not written to the row.
                Dim procRow As DataRow = .DS.Tables("MIXWOPC").Rows(0)
                procRow("wohId") = WorkOrderId
                procRow("wodId") = iWODId
                procRow("opCode") = opName
                procRow("date") = MIGlobalUtils.ConvertToISODateString(transactionDate)
                If comment IsNot Nothing Then
                    procRow("comment") = comment
                End If

                procRow("ovride") = autobuildOverride
                procRow("mode") = gMIXMOPCMode.gciMIXMOPCDefault
                procRow("dbMode") = gMIXCHKDBMode.gciMIXCHKDBModeStandard
                ' Same field rules as the MO mapping, using the MIXWOPC shop-operation type codes.
                Select Case type
                    Case ShopOperationTypes.Start
                        procRow("type") = gMIXWOPCShopOps.START_OPERATION
                    Case ShopOperationTypes.Complete
                        procRow("runtime") = runtime
                        procRow("type") = gMIXWOPCShopOps.COMPLETE_OPERATION
                    Case ShopOperationTypes.LogTime
                        procRow("runtime") = runtime
                        procRow("type") = gMIXWOPCShopOps.LOG_TIME
                    Case ShopOperationTypes.LogLabor
                        procRow("runtime") = runtime
                        procRow("itemId") = itemId
                        procRow("type") = gMIXWOPCShopOps.DISPENSE_LABOR
                    Case ShopOperationTypes.ScrapComponent
                        procRow("itemId") = itemId
                        procRow("type") = gMIXWOPCShopOps.SCRAP_OPERATION
                    Case ShopOperationTypes.ScrapAssembly
                        procRow("itemId") = ""
                        procRow("type") = gMIXWOPCShopOps.SCRAP_OPERATION
                End Select
                procRow("qty") = qty
                ' The bin override is set after qty here; since the row is flushed once below, the
                ' order of these assignments has no effect.
                If binNo IsNot Nothing Then
                    procRow("binId") = binNo
                End If

                .FlushDT("MIXWOPC", Nothing, procRow)
                ConvertErrors(.ErrorTable)

                If CheckForErrors() Then
                    Return TransactionResult.HasErrors
                End If

                ' As in PerformMOShopOperation, serial/lot rows follow only a flush that raised no
                ' errors.
                CreateSLPRCFromSLInfo(srcXMOPC, slInfoList)

                ProcessTableAndWait(srcXMOPC, "MIXWOPC", "Perform WO Shop Operation", 100)
                ConvertErrors(.ErrorTable)

                If CheckForErrors() Then
                    Result = TransactionResult.HasErrors
                Else
                    Const mixwopc As String = "MIXWOPC"
                    ' row2 reads the processed MIXWOPC row, because row still refers to the last
                    ' MIMORD row examined.
                    Dim row2 As DataRow = .DS.Tables(mixwopc).Rows(0)
                    LastTransLogInfo.SetInfo(ConvertToInteger(row2("entry")),
                                             ConvertToInteger(row2("lastEntry")), transactionDate, Nothing)

                    Result = CheckTransactionResults(row2)
                End If
            End With

        Catch ex As Exception
            AddError(ex.Message)
            Result = TransactionResult.HasErrors

        Finally
            If bDidLogon Then
                DoLogoff()
            End If

        End Try

        Return Result
    End Function

    ''' <summary>
    ''' Creates srcItemInfo on first use, with read-only MIITEM and MIBINQ tables of page size 1,
    ''' and builds its data set. Later calls only clear its ErrorTable, so earlier errors are not
    ''' converted again.
    ''' </summary>
    Private Sub EnsureSrcItemInfo()
        If srcItemInfo Is Nothing Then
            srcItemInfo = New MISourceComponent
            With srcItemInfo
                Dim NewTable As New MyStructureClass
                NewTable.TableName = "MIITEM"
                NewTable.IsReadOnly = True
                NewTable.PageSize = 1
                .ListCollection.Add(NewTable)

                NewTable = New MyStructureClass
                NewTable.TableName = "MIBINQ"
                NewTable.IsReadOnly = True
                NewTable.PageSize = 1
                .ListCollection.Add(NewTable)

                .CreateDataSet(False)
            End With
        Else
            srcItemInfo.ErrorTable.Clear()
        End If
    End Sub

End Class
