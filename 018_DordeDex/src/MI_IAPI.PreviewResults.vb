Imports IxviLor.Client.MISourceComponent
Imports IxviLor.ClientGlobals
Imports System.Data
Imports IxviLor.Security
Imports System.Threading
Imports IxviLor.TblDefManager

Partial Public Class MI_IAPI


#Region "Private Methods"


    ''' <summary>
    ''' Runs every relevant check rather than stopping at the first failure, so each problem is
    ''' passed to AddError and the caller sees all of them. Returns True if any check failed. A
    ''' job value triggers the job tracking option check. A bin argument, or any SLTInfo with a
    ''' bin number, triggers the bin checks. Any serial/lot id triggers the serial/lot checks.
    ''' With a Nothing or empty list, no bin and no job, nothing is checked and the result is
    ''' False.
    ''' </summary>
    Private Function AnyOptionsAndPermissionsErrors(ByVal slInfoList As List(Of SLTInfo), ByVal bin As String, ByVal job As String) As Boolean

        Dim bAnyErrors As Boolean = False

        If AnyValue(job) Then

            Dim sError As String = MIPermissions.CheckEnabledOption("jobTrackSw")
            If sError IsNot Nothing Then
                AddError(sError)
                bAnyErrors = True

            End If

        End If

        ' The licence is checked first, and the option only when the licence passes, so a
        ' missing licence gives one error, not two.
        If AnyValue(bin) OrElse UsingBins(slInfoList) Then

            Dim sError As String = MIPermissions.CheckLicense2(2)
            If sError IsNot Nothing Then
                AddError(sError)
                bAnyErrors = True

            Else

                sError = MIPermissions.CheckEnabledOption("binTrackSw")
                If sError IsNot Nothing Then
                    AddError(sError)
                    bAnyErrors = True

                End If

            End If

        End If

        ' Same licence-then-option order as the bin branch, here with licence 21 and the lot
        ' tracking option.
        If UsingSLT(slInfoList) Then

            Dim sError As String = MIPermissions.CheckLicense2(21)
            If sError IsNot Nothing Then
                AddError(sError)
                bAnyErrors = True

            Else

                sError = MIPermissions.CheckEnabledOption("lotTrackSw")
                If sError IsNot Nothing Then
                    AddError(sError)
                    bAnyErrors = True

                End If

            End If

        End If

        Return bAnyErrors

    End Function
    ''' <summary>
    ''' Returns True as soon as one entry has a bin number. A Nothing or empty list counts as
    ''' not using bins.
    ''' </summary>
    Private Function UsingBins(ByVal slInfoList As List(Of SLTInfo)) As Boolean

        If slInfoList Is Nothing Then Return False

        For Each sltInfo In slInfoList
            If AnyValue(sltInfo.binNo) Then
                Return True
            End If
        Next

        Return False

    End Function
    ''' <summary>
    ''' An entry counts as serial/lot use when either its own slId or its parentSlId has a
    ''' value. So an entry with only a parent serial still triggers the serial/lot checks.
    ''' </summary>
    Private Function UsingSLT(ByVal slInfoList As List(Of SLTInfo)) As Boolean

        If slInfoList Is Nothing Then Return False

        For Each sltInfo In slInfoList
            If AnyValue(sltInfo.slId) OrElse AnyValue(sltInfo.parentSlId) Then
                Return True
            End If
        Next

        Return False

    End Function

    ''' <summary>
    ''' Blocks the calling thread on the shared handle until it is signalled. No timeout is
    ''' passed, so if no thread ever calls ReleaseOtherThreads the caller waits indefinitely.
    ''' </summary>
    Private Sub WaitForOtherThreads()

        accountingInterfaceWaitHandle.WaitOne()

    End Sub
    ''' <summary>
    ''' Signals the shared handle so that a thread blocked in WaitForOtherThreads can continue.
    ''' </summary>
    Private Sub ReleaseOtherThreads()

        accountingInterfaceWaitHandle.Set()

    End Sub

#End Region 'Private Methods
    ''' <summary>
    ''' Reads the order through srcXMOPC and counts it as routed when the read produced at least
    ''' one MIMORD row. Read errors are moved into this object's errors and the result is then
    ''' False, so False means either not routed or not readable.
    ''' </summary>
    Private Function IsRoutedMO(ByVal mfgOrderId As String) As Boolean

        EnsureSrcXMOPC()

        ' Maybe I should create my own? Why read the whole table when I just need one field?
        srcXMOPC.ReadOne("MIMOH", New String() {mfgOrderId}, False, 5)
        ' Errors must be moved off the source component before CheckForErrors, whose result
        ' decides what is returned below.
        ConvertErrors(srcXMOPC.ErrorTable)

        If CheckForErrors() Then
            Return False

        Else
            ' A missing MIMORD table and an empty one both mean the order is not routed.
            If srcXMOPC.DS.Tables("MIMORD") IsNot Nothing AndAlso srcXMOPC.DS.Tables("MIMORD").Rows.Count > 0 Then
                Return True
            Else
                Return False
            End If
        End If

    End Function

    ''' <summary>
    ''' Turns the previewed log tables in mySrc.ProcDS into ItemInfo entries. It gathers every
    ''' itemId from MILOGH and MILOGD and loads their MIITEM and MIBINQ rows with one search
    ''' each. It then walks the headers: disassembly and putaway headers add a parent entry, and
    ''' each header's matching MILOGD rows become component entries, with serial/lot and bin
    ''' needs taken from MISLTH and MIBINH. Negative detail, serial/lot and bin rows are flipped
    ''' in place, so this call changes the preview data in mySrc. Last, parent tracking is set
    ''' and duplicates are removed unless a temporary transfer is present.
    ''' </summary>
    Private Function ProcessPreviewResults(ByRef mySrc As MISourceComponent) As List(Of ItemInfo)

        ' ArrayList.Contains keeps the itemIds distinct in first-seen order. The check is a
        ' linear scan, so cost grows with the square of the number of distinct items.
        Dim alItemIds As New ArrayList
        Dim itemList As New List(Of ItemInfo)

        ' No header rows means no transactions, so an empty list is returned before any item
        ' lookup.
        If mySrc.ProcDS.Tables("MILOGH") Is Nothing OrElse mySrc.ProcDS.Tables("MILOGH").Rows.Count = 0 Then
            Return itemList
        End If

        Dim filter As String
        For Each dRow As DataRow In mySrc.ProcDS.Tables("MILOGH").Rows
            If Not alItemIds.Contains(dRow("itemId")) Then
                alItemIds.Add(dRow("itemId"))
            End If

        Next
        ' MILOGD is optional. Its item ids are added so that component items are looked up
        ' along with header items.
        If mySrc.ProcDS.Tables("MILOGD") IsNot Nothing Then
            For Each dRow As DataRow In mySrc.ProcDS.Tables("MILOGD").Rows
                If Not alItemIds.Contains(dRow("itemId")) Then
                    alItemIds.Add(dRow("itemId"))
                End If

            Next
        End If

        EnsureSrcItemInfo()

        filter = ""
        ' Builds one IN clause; for example, items A and O'B give itemId IN ('A','O''B').
        ' Embedded single quotes are doubled so each literal stays intact. MILOGH had at least
        ' one row, so the list holds at least one id here.
        For Each itemId As String In alItemIds

            If filter.Length = 0 Then
                filter = "itemId IN ("
            Else
                filter = filter & ","
            End If
            filter = filter & "'" & itemId.Replace("'", "''") & "'"
        Next
        filter = filter & ")"
        ' Both searches use the same item filter and load item master rows and MIBINQ rows
        ' into srcItemInfo.DS. MIITEM rows are then found by key below.
        srcItemInfo.FindByRecSearch("MIITEM", filter, -1, Nothing, Nothing, False, 5, True, False)
        srcItemInfo.FindByRecSearch("MIBINQ", filter, -1, Nothing, Nothing, False, 5, True, False)

        ' Headers are handled in table order, and a header's parent entry is added to itemList
        ' before any of its component entries.
        For Each dRow As DataRow In mySrc.ProcDS.Tables("MILOGH").Rows
            Dim lItemInfo As ItemInfo = Nothing
            Dim iItem As DataRow

            ' Only these three header types produce a parent entry. Every other header
            ' contributes only its detail rows.
            Dim transType As gTransTypes = ConvertToInternalTransactionType(dRow.Item("type"))
            Select Case transType
                Case gTransTypes.kDisassembled, gTransTypes.kReceiptPutaway, gTransTypes.kTransferPutaway
                    ' need to create one for lItemInfo
                    lItemInfo = New ItemInfo
                    lItemInfo.transType = ConvertToInternalTransactionType(dRow.Item("type"))
                    lItemInfo.itemId = GetFormattedStringFromFieldMask("MIITEM", "itemId", dRow.Item("itemId"), True)
                    If Not IsDBNull(dRow.Item("revId")) Then
                        lItemInfo.bomRevision = ConvertToString(dRow.Item("revId"))
                    End If
                    ' The parent quantity is always the absolute value, so a header qty of -5
                    ' gives 5.
                    lItemInfo.quantity = Math.Abs(ConvertToDecimal(dRow.Item("qty")))
                    lItemInfo.isParentItem = True
                    lItemInfo.location = GetFormattedStringFromFieldMask("MIDLOC", "locId", dRow.Item("locId"), True)
                    iItem = srcItemInfo.DS.Tables("MIITEM").Rows.Find(dRow.Item("itemId"))
                    lItemInfo.itemTrack = ConvertToExternalItemTracking(iItem.Item("track"))
                    lItemInfo.itemType = ConvertToInternalItemType(iItem.Item("type"))
                    lItemInfo.description = ConvertToString(iItem.Item("descr"))
                    lItemInfo.units = ConvertToString(iItem.Item("uOfM"))
                    lItemInfo.pick = ConvertToString(iItem.Item("pick"))
                    ' Any tracked parent is marked as needing a serial/lot assignment, whether
                    ' or not bSerialLotTracking is set.
                    If lItemInfo.itemTrack <> ItemTracking.None Then
                        lItemInfo.needsSLAssignment = True
                    End If
                    itemList.Add(lItemInfo)
            End Select

            ' Detail rows are tied to this header by the same tranDate, userId and entry.
            ' lItemInfos collects this header's component entries, and lastSLTItemInfo holds
            ' the most recent one added.
            If mySrc.ProcDS.Tables("MILOGD") IsNot Nothing Then
                'Filter MILOGD
                'one issue is all the ticket transfer production issues showing up in binMILOGD when they move from one bin to another within the same WIP location
                'that happens because of the speed of ticket transfers intermixed in barcode scans when scanning bins
                'to prevent this, we need to take the quanites within this transaction adn go through the detail type changes here
                Dim dRows() As DataRow = mySrc.ProcDS.Tables("MILOGD").Select("tranDate = '" & ConvertToString(dRow.Item("tranDate")) & "' AND userId = '" & ConvertToString(dRow.Item("userId")).Replace("'", "''") & "' AND entry = " & ConvertToInteger(dRow.Item("entry")))
                ' Reset for each header, so the return-receipt pairing below only compares
                ' detail rows of one transaction.
                Dim lastSLTItemInfo As ItemInfo = Nothing
                ' Holds this header's entries only. Rows are merged here first and appended to
                ' itemList after the detail loop.
                Dim lItemInfos As New List(Of ItemInfo)

                For Each dRow2 As DataRow In dRows

                    iItem = srcItemInfo.DS.Tables("MIITEM").Rows.Find(dRow2.Item("itemId"))
                    ' Detail rows whose item has no MIITEM row are skipped entirely.
                    If iItem IsNot Nothing Then
                        ' Component items flagged bHuman are never listed.
                        If ConvertToInternalItemType(iItem.Item("type")) = gItemType.kItemTypeComponent AndAlso ConvertToBoolean(iItem.Item("bHuman")) = True Then Continue For
                        Dim lSLT As DataRow = Nothing
                        If bSerialLotTracking AndAlso mySrc.ProcDS.Tables("MISLTH") IsNot Nothing Then
                            ' MISLTH is found by tranDate, userId, entry and detail, while
                            ' MIBINH also takes itemId first. Each key array must follow that
                            ' table's key column order.
                            lSLT = mySrc.ProcDS.Tables("MISLTH").Rows.Find(New Object() {dRow2.Item("tranDate"), dRow2.Item("userId"), dRow2.Item("entry"), dRow2.Item("detail")})
                        End If
                        Dim lBin As DataRow = Nothing
                        If bBinTracking AndAlso mySrc.ProcDS.Tables("MIBINH") IsNot Nothing Then
                            lBin = mySrc.ProcDS.Tables("MIBINH").Rows.Find(New Object() {dRow2.Item("itemId"), dRow2.Item("tranDate"), dRow2.Item("userId"), dRow2.Item("entry"), dRow2.Item("detail")})
                        End If
                        ' Under a transfer consume header, a detail row with neither a
                        ' serial/lot record nor a bin record is dropped.
                        If lBin Is Nothing AndAlso lSLT Is Nothing AndAlso ConvertToInternalTransactionType(dRow.Item("type")) = gTransTypes.kTransferConsume Then Continue For

                        'LET'S TRY AND FILTER OUT SOME BAD TRANSDETAIL SEGMENTS
                        'With transfer ticket consumption, production consumption, received item disassembly, etc., moving items back to their original bins, the ticket transfer code doesn't let us pick the items, it just grabs them
                        'We end up with ISSUE and RECEIPT types confused in this circumstance
                        'Detail type reversals needed, first,
                        If ConvertToDecimal(dRow2.Item("qty")) < 0 Then
                            ' The quantity becomes positive and the detail type is swapped to
                            ' its counterpart; for example, a ConsumeIssue of -3 becomes a
                            ' ConsumeReceipt of 3. The change is written into the preview row
                            ' itself, so later tests in this loop read the swapped type.
                            ' Detail types with no case here keep their type but still get the
                            ' positive quantity.
                            dRow2.Item("qty") = Math.Abs(ConvertToDecimal(dRow2.Item("qty")))
                            Select Case ConvertToInternalTransactionDetailType(dRow2.Item("type"))
                                Case gMILOGDTypes.kMILOGDType_ConsumeIssue
                                    'consume issue should be an issue, we got one that is -1, which means it's really a receipt we're zero'ing out
                                    dRow2.Item("type") = gMILOGDTypes.kMILOGDType_ConsumeReceipt
                                Case gMILOGDTypes.kMILOGDType_ReturnIssue
                                    dRow2.Item("type") = gMILOGDTypes.kMILOGDType_ReturnReceipt
                                Case gMILOGDTypes.kMILOGDType_ProduceIssue
                                    dRow2.Item("type") = gMILOGDTypes.kMILOGDType_ProduceReceipt
                                Case gMILOGDTypes.kMILOGDType_DisassemblyIssue
                                    'disassembly issue should be an issue, we got one that is -1, which means it's really a receipt we're zero'ing out
                                    dRow2.Item("type") = gMILOGDTypes.kMILOGDType_DisassemblyReceipt
                                Case gMILOGDTypes.kMILOGDType_ConsumeReceipt
                                    dRow2.Item("type") = gMILOGDTypes.kMILOGDType_ConsumeIssue
                                Case gMILOGDTypes.kMILOGDType_ReturnReceipt
                                    dRow2.Item("type") = gMILOGDTypes.kMILOGDType_ReturnIssue
                                Case gMILOGDTypes.kMILOGDType_ProduceReceipt
                                    dRow2.Item("type") = gMILOGDTypes.kMILOGDType_ProduceIssue
                                Case gMILOGDTypes.kMILOGDType_DisassemblyReceipt
                                    dRow2.Item("type") = gMILOGDTypes.kMILOGDType_DisassemblyIssue
                            End Select
                        End If
                        'END OF FILTERS

                        'this is an exception to the consumed detail getting into the results below when looking for a MILOGD with a type of issue or delete from stock
                        If ConvertToInternalTransactionType(dRow.Item("type")) = gTransTypes.kDisassembled OrElse ConvertToInternalTransactionType(dRow.Item("type")) = gTransTypes.kReceiptPutaway OrElse ConvertToInternalTransactionType(dRow.Item("type")) = gTransTypes.kTransferPutaway Then
                            ' Under a parent-producing header, a disassembly issue of a WIP
                            ' item is dropped when the item has no tracking or when the
                            ' lotTrackWipSw option is off.
                            If ConvertToInternalTransactionDetailType(dRow2.Item("type")) = gMILOGDTypes.kMILOGDType_DisassemblyIssue AndAlso ConvertToInternalItemType(iItem.Item("type")) = gItemType.kItemTypeWIP AndAlso (ConvertToInternalTrackingType(iItem.Item("track")) = gItemTrack.NONE OrElse Not ConvertToBoolean(MIConfigManager.Options("lotTrackWipSw"))) Then
                                Continue For
                            End If
                        End If

                        'this is to get rid of return to inventory MILOGD records which belong with the mfg order in MIRCVO/MIRCVD, not as a consume transaction against a production ticket which matches the itemId from the parent got received
                        If ConvertToInternalTransactionDetailType(dRow2.Item("type")) = gMILOGDTypes.kMILOGDType_ReturnIssue Then
                            Continue For
                        End If

                        ' Rows with the same parent item, item, location and detail type are
                        ' merged by adding quantities. For example, two ConsumeIssue rows of 2
                        ' and 3 for one item at one location give one entry of 5.
                        Dim bFound As Boolean = False
                        For Each i In lItemInfos
                            'Variable itemList and lItemInfos are not always the same.  For multiple items it only goes till here once added it
                            'clear explictly when new item added.
                            If i.parentItemId = ConvertToString(dRow.Item("itemId")) _
                                AndAlso i.itemId = ConvertToString(dRow2.Item("itemId")) _
                                AndAlso i.location = ConvertToString(dRow2.Item("locId")) _
                                AndAlso i.transDetailType = ConvertToInternalTransactionDetailType(dRow2.Item("type")) Then

                                ' Quantities were made positive above, so this sum only grows.
                                i.quantity += ConvertToDecimal(dRow2.Item("qty"))
                                bFound = True
                                Continue For
                            End If
                        Next


                        If Not bFound Then
                            'I probably don't need to parse this per receipt detail row but in a simple cases it'll work and for now that's all
                            ' the situation with return to inventory isn't covered

                            '
                            'this is a way for a machine to change it's mind when making a receipt of items on a ticket
                            ' the way this was done was to make a return to inventory transaction, which would create matching detail items in MILOGD with ISSUE and RECEIPT
                            ' the quantities of the MILOGH items for these records would be unchanged, though (which is cool), so we need to modify the MILOGD qty's of the ISSUE and RECEIPT records
                            ' to make them come out to zero (mostly)
                            ' we would look at a new record we're adding (issue or receipt) if it matched lastItemInfo, which is the tracking of previous items
                            ' we detect for the second one, which may be a receipt, receipt interchangeable or issue, for example
                            ' we need to fix the detail record and then also find the original record if we've added to it already to the new item lists and modify its quantity
                            '

                            If (ConvertToInternalTransactionDetailType(dRow2.Item("type")) <> gMILOGDTypes.kMILOGDType_ReturnIssue AndAlso ConvertToInternalTransactionDetailType(dRow2.Item("type")) <> gMILOGDTypes.kMILOGDType_ReturnReceipt) _
                                OrElse (lastSLTItemInfo Is Nothing OrElse lastSLTItemInfo.itemId <> ConvertToString(dRow2.Item("itemId")) OrElse lastSLTItemInfo.location <> ConvertToString(dRow2.Item("locId")) _
                                OrElse (lastSLTItemInfo.transDetailType <> gMILOGDTypes.kMILOGDType_DisassemblyIssue AndAlso lastSLTItemInfo.transDetailType <> gMILOGDTypes.kMILOGDType_DisassemblyReceipt)) Then

                                ' A new entry is made unless the row is a return receipt that
                                ' directly follows a disassembly issue or receipt entry for
                                ' the same item and location. In that case the row adds
                                ' nothing to the list.
                                Dim lSLTItemInfo As New ItemInfo
                                lSLTItemInfo.transType = ConvertToInternalTransactionType(dRow.Item("type"))
                                lSLTItemInfo.transDetailType = ConvertToInternalTransactionDetailType(dRow2.Item("type"))
                                lSLTItemInfo.transSeqNo = ConvertToInteger(dRow2.Item("detail"))
                                lSLTItemInfo.itemId = GetFormattedStringFromFieldMask("MIITEM", "itemId", dRow2.Item("itemId"), True)
                                lSLTItemInfo.quantity = ConvertToDecimal(dRow2.Item("qty"))

                                ' Parent fields are filled only when the detail item differs
                                ' from the header item. A detail row for the header's own item
                                ' leaves parentItemId and parentQuantity unset.
                                If ConvertToString(dRow.Item("itemId")) <> ConvertToString(dRow2.Item("itemId")) Then
                                    lSLTItemInfo.parentItemId = GetFormattedStringFromFieldMask("MIITEM", "itemId", dRow.Item("itemId"), True)
                                    lSLTItemInfo.parentQuantity = Math.Abs(ConvertToDecimal(dRow.Item("qty")))
                                End If
                                lSLTItemInfo.isParentItem = False
                                lSLTItemInfo.location = GetFormattedStringFromFieldMask("MIDLOC", "locId", dRow2.Item("locId"), True)
                                lSLTItemInfo.itemTrack = ConvertToExternalItemTracking(iItem.Item("track"))
                                lSLTItemInfo.itemType = ConvertToInternalItemType(iItem.Item("type"))
                                lSLTItemInfo.description = ConvertToString(iItem.Item("descr"))
                                lSLTItemInfo.units = ConvertToString(iItem.Item("uOfM"))
                                lSLTItemInfo.pick = ConvertToString(iItem.Item("pick"))
                                ' A serial/lot record marks the entry for assignment. Without
                                ' one, the entry's tracking is reported as None even for a
                                ' tracked item, so it is never offered a serial/lot
                                ' assignment.
                                If lSLT IsNot Nothing Then
                                    ' The consume and issue types listed first are left
                                    ' unchanged. The new and remove variants of count, receipt
                                    ' and produced are swapped; for example, a kTktNewReceipt
                                    ' with trnQty -2 becomes kTktRmvReceipt. The swap is
                                    ' written to the MISLTH row before slTransType is read
                                    ' from it.
                                    If ConvertToDecimal(lSLT.Item("trnQty")) < 0 Then
                                        'flip the signs in the SLT information if it's a negative quantity transaction
                                        'everything flows from the detail record
                                        Select Case ConvertToInternalSLTransactionType(lSLT.Item("type"))
                                            Case gSLTransTypes.kRcptNewConsume, gSLTransTypes.kRcptExistConsume, gSLTransTypes.kRcptNewIssue, gSLTransTypes.kRcptExistIssue, gSLTransTypes.kTktNewConsume, gSLTransTypes.kTktExistConsume, gSLTransTypes.kTktNewIssue, gSLTransTypes.kTktExistIssue
                                            Case gSLTransTypes.kRcptNewCount
                                                lSLT.Item("type") = gSLTransTypes.kRcptRmvCount
                                            Case gSLTransTypes.kRcptNewReceipt
                                                lSLT.Item("type") = gSLTransTypes.kRcptRmvReceipt
                                            Case gSLTransTypes.kTktNewProduced
                                                lSLT.Item("type") = gSLTransTypes.kTktRmvProduced
                                            Case gSLTransTypes.kTktNewCount
                                                lSLT.Item("type") = gSLTransTypes.kTktRmvCount
                                            Case gSLTransTypes.kTktNewReceipt
                                                lSLT.Item("type") = gSLTransTypes.kTktRmvReceipt
                                            Case gSLTransTypes.kRcptRmvCount
                                                lSLT.Item("type") = gSLTransTypes.kRcptNewCount
                                            Case gSLTransTypes.kRcptRmvReceipt
                                                lSLT.Item("type") = gSLTransTypes.kRcptNewReceipt
                                            Case gSLTransTypes.kTktRmvProduced
                                                lSLT.Item("type") = gSLTransTypes.kTktNewProduced
                                            Case gSLTransTypes.kTktRmvCount
                                                lSLT.Item("type") = gSLTransTypes.kTktNewCount
                                            Case gSLTransTypes.kTktRmvReceipt
                                                lSLT.Item("type") = gSLTransTypes.kTktNewReceipt
                                        End Select
                                    End If
                                    lSLTItemInfo.slTransType = ConvertToInternalSLTransactionType(lSLT.Item("type"))
                                    lSLTItemInfo.needsSLAssignment = True
                                Else
                                    lSLTItemInfo.itemTrack = ItemTracking.None
                                End If

                                If lBin IsNot Nothing Then
                                    ' With a negative bin quantity, a pick (0) becomes a
                                    ' putaway (1), and any other dType, including Receive,
                                    ' becomes a pick.
                                    If ConvertToDecimal(lBin.Item("trnQty")) < 0 Then
                                        'flip the signs in the SLT information if it's a negative quantity transaction
                                        'everything flows from the detail record

                                        'Detail Types
                                        '0 = pick, 1 = PutAway, 2 = Receive, 3 = USED TO BE Leave
                                        If ConvertToInteger(lBin.Item("dType")) = 0 Then
                                            lBin.Item("dType") = 1
                                        Else
                                            lBin.Item("dType") = 0
                                        End If
                                    End If
                                    ' binTransType uses the same codes as dType after any
                                    ' swap.
                                    lSLTItemInfo.binTransType = ConvertToInteger(lBin.Item("dType"))
                                    lSLTItemInfo.needsBinAssignment = True
                                End If


                                ' With no MIBINH record, the bin need is inferred from the
                                ' detail type. Receipts always need a putaway (1), while
                                ' issues need a pick (0) only when CheckItemInBin returns
                                ' something. Consume issues are checked with the entry
                                ' quantity and disassembly issues with zero. Other detail
                                ' types leave needsBinAssignment unset.
                                If bBinTracking AndAlso Not lSLTItemInfo.needsBinAssignment Then
                                    'Does the ITEM need to be picked from a bin, if we didn't get a MIBINH record for the detail record?
                                    Select Case ConvertToInternalTransactionDetailType(dRow2.Item("type"))
                                        Case gMILOGDTypes.kMILOGDType_ConsumeIssue
                                            lSLTItemInfo.needsBinAssignment = (CheckItemInBin(ConvertToString(dRow2.Item("itemId")), ConvertToString(dRow2.Item("locId")), lSLTItemInfo.quantity) IsNot Nothing)
                                            If lSLTItemInfo.needsBinAssignment Then
                                                lSLTItemInfo.binTransType = 0
                                            Else
                                                'Of course, we may very well be returning something to an existing bin position we came out of
                                            End If
                                        Case gMILOGDTypes.kMILOGDType_ConsumeReceipt
                                            lSLTItemInfo.needsBinAssignment = True
                                            lSLTItemInfo.binTransType = 1
                                        Case gMILOGDTypes.kMILOGDType_DisassemblyIssue
                                            lSLTItemInfo.needsBinAssignment = (CheckItemInBin(ConvertToString(dRow2.Item("itemId")), ConvertToString(dRow2.Item("locId")), 0) IsNot Nothing)
                                            If lSLTItemInfo.needsBinAssignment Then
                                                lSLTItemInfo.binTransType = 0
                                            Else
                                                'most likely we're placing an item back into it's original home bin location instead of just increasing the quantity
                                                'so let's put it away
                                            End If
                                        Case gMILOGDTypes.kMILOGDType_DisassemblyReceipt
                                            lSLTItemInfo.needsBinAssignment = True
                                            lSLTItemInfo.binTransType = 1
                                    End Select
                                End If

                                ' Under a parent-producing header, a detail row for the
                                ' header's own item (compared ignoring case) is folded into
                                ' the parent entry. The parent takes the row's detail,
                                ' serial/lot and bin types, and Continue For skips adding the
                                ' detail entry or making it lastSLTItemInfo. Under other
                                ' header types the row is listed like any component.
                                If ConvertToString(dRow2.Item("itemId")).ToUpper = ConvertToString(dRow.Item("itemId")).ToUpper Then
                                    Select Case ConvertToInternalTransactionType(dRow.Item("type"))
                                        Case gTransTypes.kDisassembled, gTransTypes.kReceiptPutaway, gTransTypes.kTransferPutaway
                                            lItemInfo.transDetailType = ConvertToInternalTransactionDetailType(dRow2.Item("type"))
                                            lItemInfo.slTransType = lSLTItemInfo.slTransType
                                            lItemInfo.binTransType = lSLTItemInfo.binTransType
                                            ' With bin tracking on, the parent's bin need is set
                                            ' only for consume detail types. For other types it
                                            ' stays as it was when the parent entry was built
                                            ' for this header.
                                            If bBinTracking Then
                                                Select Case ConvertToInternalTransactionDetailType(dRow2.Item("type"))
                                                    Case gMILOGDTypes.kMILOGDType_ConsumeIssue
                                                        lItemInfo.needsBinAssignment = (CheckItemInBin(ConvertToString(dRow2.Item("itemId")), ConvertToString(dRow2.Item("locId")), 0) IsNot Nothing)
                                                    Case gMILOGDTypes.kMILOGDType_ConsumeReceipt
                                                        lItemInfo.needsBinAssignment = True
                                                End Select
                                            End If
                                            Continue For
                                    End Select
                                End If

                                ' Only entries added here become lastSLTItemInfo, which is
                                ' what a following return receipt is compared with.
                                lItemInfos.Add(lSLTItemInfo)
                                lastSLTItemInfo = lSLTItemInfo

                            End If
                        End If
                    End If


                Next ' mySrc.Procds.Tables("MILOGD").Rows
                ' When the header's type converts to the execute-transfer serial/lot type,
                ' only the first entry is kept, and it takes the second entry's location as
                ' location2. This joins the two halves of a bin-to-bin move into one item, and
                ' it needs at least two entries for the header.
                If lItemInfos.Count > 0 Then
                    ' We pick up the record here to assign the lSLT parameters since they aren't available in the original MILOGH record.
                    If ConvertToInternalSLTransactionType(dRow.Item("type")) = gSLTransTypes.kRcptExecuteTransfer AndAlso lItemInfos.Count > 1 Then
                        'KLUDGE PATCH
                        'we try to transfer an item from one bin to another, the second item has to be the receive portion of that transaction
                        lItemInfos(0).location2 = lItemInfos(1).location
                        ' Follows the tracking flag, so a merged transfer asks for a
                        ' destination bin exactly when bin tracking is on.
                        lItemInfos(0).needsToBinAssignment = bBinTracking
                        itemList.Add(lItemInfos(0))

                    Else
                        ' Any other header, or one with a single entry, appends all its
                        ' entries in the order the detail rows produced them.
                        itemList.AddRange(lItemInfos)
                    End If
                End If
            End If


        Next

        ' Runs once over the full list of every header's entries, before any duplicates are
        ' removed.
        SetParentTrackType(itemList)

        'remove duplicate items from final list if we're working with SLT
        'this depends upon adding the entire transaction's list of MILOGD records into the list first before removing duplicates
        'We have filtered MILOGD now

        '
        ' Confirmed in MFG test driver when doing consumeitem that we are not dealing with consumereceipt types of detail types and this everything here is exact.
        ' However as we thought we deal with only ConsumeIssue
        ' ConsumeItem is also non SLTransfer types so we don't care about SLT here and we should not be handling removing duplicates
        '

        Dim bRemoveDuplicates As Boolean = True
        ' A single temporary transfer entry anywhere in the list turns off duplicate removal
        ' for the whole result.
        For Each iInfo In itemList
            If iInfo.slTransType = gSLTransTypes.kTempTransfer Then bRemoveDuplicates = False : Exit For
        Next

        If bRemoveDuplicates Then
            ' The list is replaced by the returned one, so the caller receives the filtered
            ' list.
            itemList = RemoveDuplicateItemsBasedOnLastTransType(itemList)
        End If
        Return itemList

    End Function
    ''' <summary>
    ''' Keeps only the entries of the list's last transaction type, so an item that appears once
    ''' per transaction type (for example the issue and the receipt half) is listed once.
    ''' </summary>
    Private Function RemoveDuplicateItemsBasedOnLastTransType(ByVal itemList As List(Of ItemInfo)) As List(Of ItemInfo)
        If itemList.Count = 0 Then Return itemList
        Return RemoveAllButTransType(itemList, itemList(itemList.Count - 1).transType)
    End Function

    ''' <summary>
    ''' Returns a new list holding only the entries of the given transaction type, in their
    ''' original order. The input list is left unchanged, and the result can be empty.
    ''' </summary>
    Private Function RemoveAllButTransType(ByVal itemList As List(Of ItemInfo), ByVal transType As gTransTypes) As List(Of ItemInfo)

        Dim results As New List(Of ItemInfo)
        For Each eItem In itemList
            If eItem.transType = transType Then
                results.Add(eItem)
            End If
        Next
        Return results

    End Function

#Region " Shared Declarations "

#End Region
End Class
