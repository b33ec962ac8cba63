#Region " Option Statements "

Option Explicit On
Option Strict Off
Imports System.Collections.Generic
Imports CalmeRia
Imports IxviLor.Client.MISourceComponent
Imports IxviLor.ClientGlobals
Imports MIStandardTableDefs

#End Region

#Region " IxviLor Namespace "

#Region " MI_IAPI Class "
' =======================================================================
' MI_IAPI Class -- Class for implementation of floor functions
' =======================================================================
Partial Public Class MI_IAPI

#Region " Public Declarations "

#Region " Members "

#End Region

#End Region

#Region " Private Declarations "

#Region " Members "

#End Region

#End Region

#Region " Receive PO "

    ''' <summary>
    ''' Receive an item on a Purhase Order
    ''' </summary>
    ''' <param name="PONo">The number of the PO to receive from</param>
    ''' <param name="qty">The quantity to receive</param>
    ''' <param name="usePOUnits">If true, pass the quantity in terms of PO units, otherwise pass the corresponding base unit's qty</param>
    ''' <param name="transDate">The date of the transaction</param>
    ''' <param name="comment">The comment for the entry (optional)</param>
    ''' <param name="binNo">If specified, the bin that will be used. If none is specified, then the default bin is used (if enabled for the location/item)</param>
    ''' <param name="slInfoList">List of serial/lot information for the transaction (Serial and Lot-Tracked items)</param>
    ''' <returns>A result code from the Transaction performed.</returns>
    ''' <remarks></remarks>
    Public Function ReceiveItemOnPO(PONo As String, poLine As Integer, qty As Decimal, usePOUnits As Boolean, transDate As DateTime, Optional reverse As Boolean = False, Optional comment As String = Nothing, Optional binNo As String = Nothing, Optional slInfoList As List(Of SLTInfo) = Nothing) As TransactionResult
        ' Errors left over from an earlier call are cleared first, so the CheckForErrors calls
        ' below react only to problems raised by this receipt.
        ClearErrors()

        Dim bLoggedOn As Boolean
        Dim result As TransactionResult


        ' bLoggedOn records whether this call opened the session. The Finally block then logs
        ' off only a session it opened itself and leaves a caller's existing session open.
        bLoggedOn = False

        If loggedOn = False Then
            ' A failed logon returns before the Try block, so no logoff is attempted for it.
            If Logon(False) = False Then
                Return TransactionResult.HasErrors
            End If
            bLoggedOn = True
        End If

        Try
            ' The licence check comes first, then the purchase permission check. Each returns
            ' a message when it fails; that message becomes the error and ends the receipt
            ' before any table is touched.
            Dim sError As String = MIPermissions.CheckLicense2(3)

            If sError IsNot Nothing Then
                AddError(sError)
                Return TransactionResult.HasErrors
            End If
            sError = MIPermissions.CheckPermission2(IxviLor.Globals.gPermissions.POReceive)

            If sError IsNot Nothing Then
                AddError(sError)
                Return TransactionResult.HasErrors
            End If

            ' The serial/lot list and the bin are checked against the configured options and
            ' permissions. A True result ends the call, and those checks have already supplied
            ' the error text.
            If AnyOptionsAndPermissionsErrors(slInfoList, binNo, Nothing) Then
                Return TransactionResult.HasErrors
            End If

            ' srcXCHK is created only when needed. Row 0 of its MIXCHK table is the single
            ' transaction row that every receipt overwrites.
            EnsureSrcXCHK()

            Dim src As MISourceComponent = srcXCHK
            Dim row As DataRow

            row = src.DS.Tables("MIXCHK").Rows(0)


            row("xvarPOId") = PONo ' PO number
            row("xvarXol") = poLine ' PO Line number
            ' byLot carries usePOUnits. True means qty is in purchase order units; False means
            ' it is the matching base-unit quantity.
            row("byLot") = usePOUnits ' We were told to pass the purchased units
            ' The transaction date is stored as an ISO-format string, not as a DateTime value.
            row("date") = MIGlobalUtils.ConvertToISODateString(transDate, True)


            If comment IsNot Nothing Then
                row("comment") = comment
            End If
            ' mode, dbMode and type together mark the row as a PO receipt entry. inverseDir
            ' set to True posts the receipt in the reverse direction.
            row("mode") = gMIXCHKMode.gMIXCHKModePOXCHK
            row("dbMode") = gMIXCHKDBMode.gMIXCHKDBModeEntry
            row("type") = gTransTypes.gTransTypePOXchk
            row("inverseDir") = reverse
            row("qty") = qty
            ' The bin column is written only when a bin is given. The row is the blank one that
            ' EnsureSrcXCHK has just added, so no earlier receipt's bin is left in it.
            If binNo IsNot Nothing Then row("binId") = binNo

            ' The first flush is keyed on the PO line column and runs before any serial/lot
            ' rows are built. If it reports errors, the receipt ends without creating them.
            src.FlushDT("MIXCHK", "xvarXol", row)
            ConvertErrors(src.ErrorTable)
            If CheckForErrors() Then
                Return TransactionResult.HasErrors
            End If


            ' Serial/lot rows are built only for a non-empty list. Nothing and an empty list
            ' both skip this step.
            If slInfoList IsNot Nothing AndAlso slInfoList.Count > 0 Then
                CreateSLPRCFromSLInfo(src, slInfoList)
                ConvertErrors(src.ErrorTable)

                If CheckForErrors() Then
                    Return TransactionResult.HasErrors
                End If

            End If

            ' The final flush has no key column and runs after the serial/lot rows exist. Only
            ' then is the table processed, waiting with the value 100.
            src.FlushDT("MIXCHK", Nothing, row)
            ConvertErrors(src.ErrorTable)
            If CheckForErrors() Then
                Return TransactionResult.HasErrors
            End If
            ProcessTableAndWait(src, "MIXCHK", "Receive Item On PO", 100)
            ConvertErrors(src.ErrorTable)
            If CheckForErrors() Then
                Return TransactionResult.HasErrors
            End If
            ' The row is fetched again from MIXCHK after processing instead of reusing the
            ' reference held before it.
            row = src.DS.Tables("MIXCHK").Rows(0)
            ' A receipt posts one entry, so the same entry number is logged as both first and
            ' last; for example, entry 812 is logged as the range 812 to 812.
            LastTransLogInfo.SetInfo(ConversionUtilities.ConvertToInteger(row.Item("entry")), ConversionUtilities.ConvertToInteger(row.Item("entry")), transDate, Nothing)
            ' The result code comes from CheckTransactionResults on the processed row, not
            ' merely from the absence of errors.
            result = CheckTransactionResults(row)

        Catch ex As Exception
            ' Any exception becomes an error message with a HasErrors result. The Finally
            ' block still runs, so a session opened here is logged off.
            AddError(ex.Message)
            result = TransactionResult.HasErrors
        Finally
            If bLoggedOn Then
                DoLogoff()
            End If
        End Try

        Return result
    End Function

#End Region

#Region " Physical Inventory "

    ''' <summary>
    ''' Begin a batch for physical inventory.
    ''' </summary>
    ''' <param name="batchId">The ID of the batch to use</param>
    ''' <param name="itemNo">The ID of the item for which to perform the physical inventory</param>
    ''' <param name="location">The ID of the location for which to perform the physical inventory</param>
    ''' <param name="entryType">The type of entry to be created</param>
    ''' <param name="countedStock">The quantity of stock counted in the entry</param>
    ''' <param name="countedWIP">The quantity of WIP stock counted in the entry</param>
    ''' <param name="transDate">The date of the entry</param>
    ''' <param name="recordedStock">(Provisional) The quantity of stock on hand at the time the entry was counted</param>
    ''' <param name="recordedWIP">(Provisional) The quantity of WIP stock at the time the entry was counted</param>
    ''' <param name="comment">The text to be used as the comment for the entry (optional)</param>
    ''' <param name="binNo">If specified, the bin that will be used. If none is specified, then the default bin is used (if enabled for the location/item)</param>
    ''' <param name="slInfoList">The serial/lot transaction information (if applicable to the item)</param>
    ''' <returns>A TransactionResult value representing the result of the transaction.</returns>
    ''' <remarks></remarks>
    Public Function RecordPhysicalInventory(batchId As String, itemNo As String, location As String, entryType As PhysicalInventoryEntryType, countedStock As Decimal, countedWIP As Decimal, transDate As DateTime, Optional recordedStock As Decimal = 0, Optional recordedWIP As Decimal = 0, Optional comment As String = Nothing, Optional binNo As String = Nothing, Optional slInfoList As List(Of SLTInfo) = Nothing) As TransactionResult
        ' Errors from earlier calls are cleared so that only this entry's problems decide the
        ' result.
        ClearErrors()

        Dim bLoggedOn As Boolean


        bLoggedOn = False

        If loggedOn = False Then
            If Logon(False) = False Then
                Return TransactionResult.HasErrors
            End If
            bLoggedOn = True
        End If

        Try
            Dim sError As String

            ' Physical inventory needs only this permission; unlike the receipt, no licence
            ' check is made here.
            sError = MIPermissions.CheckPermission2(IxviLor.Globals.gPermissions.PhysicalInv)

            If sError IsNot Nothing Then
                AddError(sError)
                Return TransactionResult.HasErrors
            End If
            If AnyOptionsAndPermissionsErrors(slInfoList, binNo, Nothing) Then
                Return TransactionResult.HasErrors
            End If

            ' srcPIB is created only when needed and holds the batch header, detail, lot
            ' header and lot detail tables used below.
            EnsureSrcPIB()


            ' Read the batch header table.
            srcPIB.ReadOne("MIPIBH", New Object() {connection.userId, batchId, 0}, False, 5)
            ConvertErrors(srcPIB.ErrorTable)
            If CheckForErrors() Then
                Return TransactionResult.HasErrors
            End If
            ' The header is read by connection.userId, batchId and 0. An empty MIPIBH table
            ' afterwards means no such batch, and the call stops with that batch id in the
            ' message.
            If (srcPIB.DS.Tables("MIPIBH").Rows.Count = 0) Then
                AddError("Batch " & batchId & " not found!")
                Return TransactionResult.HasErrors
            End If

            ' Get the highest entry number in the batch
            Dim HighestEntry As Integer = 0
            Dim row As DataRow


            ' The next entry number is one above the highest entry already in MIPIBD. For
            ' example, existing entries 1, 2 and 5 give 6; an empty table gives 1.
            For Each row In srcPIB.DS.Tables("MIPIBD").Rows
                If ConversionUtilities.ConvertToInteger(row.Item("entry")) > HighestEntry Then
                    HighestEntry = ConversionUtilities.ConvertToInteger(row.Item("entry"))
                End If
            Next row

            HighestEntry += 1

            ' New entry. Fill the data table.

            If slInfoList IsNot Nothing Then
                For Each slInfo As SLTInfo In slInfoList
                    ' Only list items whose itemId matches itemNo are used, here and again
                    ' when detail rows are built. Entries for other items are skipped without
                    ' error.
                    If (slInfo.itemId = itemNo) Then
                        ' Apostrophes are doubled so the filter string stays valid; for
                        ' example, lot A'7 becomes 'A''7' inside the criteria.
                        Dim rowCriteria As String = "itemId = '" & Replace(itemNo, "'", "''") & "' AND lotId = '" & Replace(slInfo.slId, "'", "''") & "'"
                        srcPIB.FindByRecSearch("MISLNH", rowCriteria, 0, Nothing, Nothing, False, 5, True, False)
                        ' When MISLNH has no header for this item and lot, a new header row is
                        ' added. Each lot is then known before detail rows refer to it.
                        If (srcPIB.DS.Tables("MISLNH").Rows.Count = 0) Then
                            Dim newrow As DataRow = srcPIB.DS.Tables("MISLNH").NewRow
                            newrow("itemId") = slInfo.itemId
                            newrow("lotId") = slInfo.slId
                            srcPIB.DS.Tables("MISLNH").Rows.Add(newrow)
                        End If
                    End If
                Next
                ' The lot headers are saved before the batch detail is built. This save runs
                ' whenever a list was passed, even if no new header row was added.
                srcPIB.Update()
                ConvertErrors(srcPIB.ErrorTable)
                If CheckForErrors() Then
                    Return TransactionResult.HasErrors
                End If
            End If

            row = srcPIB.DS.Tables("MIPIBD").NewRow

            row.Item("userId") = connection.userId
            row.Item("batchId") = batchId
            row.Item("type") = entryType
            row.Item("bType") = 0 ' For now, Item Transactions only. More to be added, later.
            row.Item("entry") = HighestEntry
            ' The line number is the current row count plus one, taken before the new row is
            ' added. With 3 rows already present, the new line is 4. The count covers all
            ' entries in the table, not just this one.
            row.Item("lineNbr") = srcPIB.DS.Tables("MIPIBD").Rows.Count + 1
            row.Item("itemId") = itemNo
            row.Item("locId") = location
            row.Item("date") = transDate
            row.Item("comment") = comment
            If (binNo IsNot Nothing) Then row.Item("binId") = binNo

            ' Which quantities are written depends on the entry type. SEPARATE writes both
            ' stock and WIP, WipOnly writes WIP only, and every other type writes stock only.
            ' Columns not written keep their new-row defaults.
            If (entryType = PhysicalInventoryEntryType.SEPARATE) Then
                row.Item("qty") = countedStock
                row.Item("wip") = countedWIP
            ElseIf (entryType = PhysicalInventoryEntryType.WipOnly) Then
                row.Item("wip") = countedWIP
            Else
                row.Item("qty") = countedStock
            End If

            srcPIB.DS.Tables("MIPIBD").Rows.Add(row)

            ' Zero for both recorded values means they were not supplied, so
            ' UpdateRecordedItemQtys fills them. An explicit 0 and 0 therefore cannot be
            ' stored. A pair such as 0 and 2.5 is stored exactly as given.
            If (recordedStock = 0) AndAlso (recordedWIP = 0) Then
                UpdateRecordedItemQtys(row)
            Else
                row.Item("recQty") = recordedStock
                row.Item("recWip") = recordedWIP
            End If


            If slInfoList IsNot Nothing Then
                ' Detail numbers restart at 1 on each call and share this call's entry number.
                ' Three matching lots get details 1, 2 and 3.
                Dim detailCount As Integer = 1
                For Each slInfo As SLTInfo In slInfoList
                    If (slInfo.itemId = itemNo) Then
                        Dim newDetailrow As DataRow = srcPIB.DS.Tables("MIPIBDD").NewRow
                        newDetailrow.Item("userId") = connection.userId
                        newDetailrow.Item("batchId") = batchId
                        newDetailrow.Item("bType") = 0 ' For now, Item Transactions only. More to be added, later.
                        newDetailrow.Item("entry") = HighestEntry
                        newDetailrow.Item("detail") = detailCount
                        detailCount += 1
                        newDetailrow.Item("itemId") = slInfo.itemId
                        newDetailrow.Item("locId") = location
                        If binNo IsNot Nothing Then newDetailrow.Item("binId") = binNo
                        newDetailrow.Item("lotId") = slInfo.slId

                        ' Each lot row follows the same entry-type rule as the main row,
                        ' taking its stock and WIP quantities from the SLTInfo.
                        If (entryType = PhysicalInventoryEntryType.SEPARATE) Then
                            newDetailrow.Item("qty") = slInfo.quantity
                            newDetailrow.Item("wip") = slInfo.wipQuantity
                        ElseIf (entryType = PhysicalInventoryEntryType.WipOnly) Then
                            newDetailrow.Item("wip") = slInfo.wipQuantity
                        Else
                            newDetailrow.Item("qty") = slInfo.quantity
                        End If

                        srcPIB.DS.Tables("MIPIBDD").Rows.Add(newDetailrow)
                    End If
                Next
            End If

            ' Flush the table
            srcPIB.FlushDT("MIPIBD", Nothing, row)
            ' The detail flush and the save that follows both stop the call at the first
            ' reported error. Any new lot header rows saved earlier stay saved.
            ConvertErrors(srcPIB.ErrorTable)
            If CheckForErrors() Then
                Return TransactionResult.HasErrors
            End If

            ' Save the batch
            srcPIB.Update()
            ' This save writes the new MIPIBD row and its MIPIBDD lot rows. Completed is
            ' returned only when every step before it reported no errors.
            ConvertErrors(srcPIB.ErrorTable)
            If CheckForErrors() Then
                Return TransactionResult.HasErrors
            End If

        Catch ex As Exception
            ' An exception adds its message and returns HasErrors. The Finally block still
            ' logs off a session opened here.
            AddError(ex.Message)
            Return TransactionResult.HasErrors
        Finally
            If bLoggedOn Then
                DoLogoff()
            End If

        End Try

        Return TransactionResult.Completed
    End Function

#End Region

#Region " Work Order Cost Transactions "

    ' +-----------------------------------------------------------+'
    ' +          Regarding the Autobuild Override                 +'
    ' +-----------------------------------------------------------+'
    ' The Autobuild override provided with the following functions
    ' will only be used if the user has the ability to override
    ' autobuild settings: IxviLor.Globals.gPermissions.StockTransAutoBuild

#Region "                 Reserve Work Order                          "

    ''' <summary>
    ''' Reserve raw materials for a Work Order
    ''' </summary>
    ''' <param name="WorkOrderId">The ID of the Work Order for which to reserve the items</param>
    ''' <param name="WorkOrderLine">Tthe line of the work order detail, referring to the assembly to reserve material for</param>
    ''' <param name="qty">The qty to reserve</param>
    ''' <param name="transDate">The date of the transaction</param>
    ''' <param name="reverse">True if the reservation should be reversed. False otherwise</param>
    ''' <param name="comment">The transaction's comment</param>
    ''' <param name="autobuildOverride">AutoBuild override, only used if the user has the proper permissions.</param>
    ''' <param name="slInfoList">The Serial/Lot information list (for items that use Serial/Lot tracking)</param>
    ''' <returns>A TransactionResult value representing the result of the transaction.</returns>
    ''' <remarks></remarks>
    Public Function ReserveWorkOrder(WorkOrderId As String, WorkOrderLine As Integer, qty As Decimal, transDate As DateTime, Optional reverse As Boolean = False, Optional comment As String = Nothing, Optional autobuildOverride As Autobuild = Autobuild.AsSet, Optional slInfoList As List(Of SLTInfo) = Nothing) As TransactionResult
        ' A reservation posts the WOQTY transaction type. It passes no bin and a first-entry
        ' override of 0, and the reverse flag, comment, autobuild value and lot list go
        ' through unchanged.
        Return ProcessWODetail(WorkOrderId, WorkOrderLine, qty, transDate, gTransTypes.gTransTypeWOQTY, reverse, comment, autobuildOverride, slInfoList, Nothing, 0)
    End Function

#End Region

#Region "                 Allocate Work Order                         "

    ''' <summary>
    ''' Allocate raw materials for a Work Order
    ''' </summary>
    ''' <param name="WorkOrderId">The ID of the Work Order for which to allocate the items</param>
    ''' <param name="WorkOrderLine">Tthe line of the work order detail, referring to the assembly to allocate material for</param>
    ''' <param name="qty">The qty to allocate</param>
    ''' <param name="transDate">The date of the transaction</param>
    ''' <param name="stockUsage">Specifies if the stock will be allocated directly from stock to WIP, or from Reserve to WIP</param>
    ''' <param name="reverse">True if the reservation should be reversed. False otherwise</param>
    ''' <param name="comment">The transaction's comment</param>
    ''' <param name="autobuildOverride">AutoBuild override, only used if the user has the proper permissions.</param>
    ''' <param name="slInfoList">The Serial/Lot information list (for items that use Serial/Lot tracking)</param>
    ''' <returns>A TransactionResult value representing the result of the transaction.</returns>
    ''' <remarks></remarks>
    Public Function AllocateWorkOrder(WorkOrderId As String, WorkOrderLine As Integer, qty As Decimal, transDate As DateTime, Optional stockUsage As StartStockUsage = StartStockUsage.StockToWIP, Optional reverse As Boolean = False, Optional comment As String = Nothing, Optional autobuildOverride As Autobuild = Autobuild.AsSet, Optional slInfoList As List(Of SLTInfo) = Nothing) As TransactionResult
        ' ReserveToWIP posts WOQTY2. Any other value, including the default StockToWIP, posts
        ' WQTY2. Neither path passes a bin or a first-entry override.
        Select Case stockUsage
            Case StartStockUsage.ReserveToWIP
                'Qty is taken from reserve, thus the transaction is entered in WOQTY2 mode
                Return ProcessWODetail(WorkOrderId, WorkOrderLine, qty, transDate, gTransTypes.gTransTypeWOQTY2, reverse, comment, autobuildOverride, slInfoList, Nothing, 0)
            Case Else
                'Qty is taken from stock, thus the transaction is entered in WQTY2 mode
                Return ProcessWODetail(WorkOrderId, WorkOrderLine, qty, transDate, gTransTypes.gTransTypeWQTY2, reverse, comment, autobuildOverride, slInfoList, Nothing, 0)
        End Select
    End Function

#End Region

#Region "                 Complete Work Order                         "

    ''' <summary>
    ''' Complete a Work Order
    ''' </summary>
    ''' <param name="WorkOrderId">The ID of the Work Order for which to allocate the items</param>
    ''' <param name="WorkOrderLine">Tthe line of the work order detail, referring to the assembly to allocate material for</param>
    ''' <param name="qty">The qty to allocate</param>
    ''' <param name="transDate">The date of the transaction</param>
    ''' <param name="stockUsage">Specifies if the stock will be completed from WIP, from reserve, or from uninvoiced stock</param>
    ''' <param name="reverse">True if the reservation should be reversed. False otherwise</param>
    ''' <param name="comment">The transaction's comment</param>
    ''' <param name="autobuildOverride">AutoBuild override, only used if the user has the proper permissions.</param>
    ''' <param name="slInfoList">The Serial/Lot information list (for items that use Serial/Lot tracking)</param>
    ''' <returns>A TransactionResult value representing the result of the transaction.</returns>
    ''' <remarks></remarks>
    Public Function CompleteWorkOrder(WorkOrderId As String, WorkOrderLine As Integer, qty As Decimal, transDate As DateTime, Optional stockUsage As CompleteStockUsage = CompleteStockUsage.FromStock, Optional reverse As Boolean = False, Optional comment As String = Nothing, Optional autobuildOverride As Autobuild = Autobuild.AsSet, Optional binNo As String = Nothing, Optional slInfoList As List(Of SLTInfo) = Nothing, Optional firstEntryOverride As Integer = 0) As TransactionResult
        ' FromWIP posts XWQTY and FromReserve posts XWQTY2. Any other value, including the
        ' default FromStock, posts AWQTY. Only completion passes binNo and firstEntryOverride
        ' on to ProcessWODetail.
        Select Case stockUsage
            Case CompleteStockUsage.FromWIP
                'Qty is taken from WIP, thus the transaction is entered in XWQTY mode
                Return ProcessWODetail(WorkOrderId, WorkOrderLine, qty, transDate, gTransTypes.gTransTypeXWQTY, reverse, comment, autobuildOverride, slInfoList, binNo, firstEntryOverride)
            Case CompleteStockUsage.FromReserve
                'Qty is taken from reserve, thus the transaction is entered in XWQTY2 mode
                Return ProcessWODetail(WorkOrderId, WorkOrderLine, qty, transDate, gTransTypes.gTransTypeXWQTY2, reverse, comment, autobuildOverride, slInfoList, binNo, firstEntryOverride)
            Case Else
                'Qty is taken from uninvoiced stock, thus the transaction is entered in AWQTY mode
                Return ProcessWODetail(WorkOrderId, WorkOrderLine, qty, transDate, gTransTypes.gTransTypeAWQTY, reverse, comment, autobuildOverride, slInfoList, binNo, firstEntryOverride)
        End Select
    End Function

#End Region

#Region "                 Transfer Work Order To Sales                "

    ''' <summary>
    ''' The transfer runs in two phases on srcXMOPC. First the MIXWOPC row is processed in Await
    ''' mode. Next the accounting interface records the sale. Finally the row is processed again
    ''' in Completed mode, followed by bill id and serial/lot updates.
    ''' </summary>
    Public Function TransferWorkOrderToSales(WorkOrderId As String, WorkOrderLine As Integer, qty As Decimal, transDate As DateTime, Optional reverse As Boolean = False, Optional comment As String = Nothing, Optional binNo As String = Nothing, Optional slInfoList As List(Of SLTInfo) = Nothing, Optional autobuildOverride As Autobuild = Autobuild.AsSet) As TransactionResult
        ClearErrors()

        Dim bLoggedOn As Boolean
        ' result starts as HasErrors, so any exit before CheckTransactionResults reports
        ' failure. The cancel branch in the Finally block only applies to a result that is not Completed.
        Dim result As TransactionResult = TransactionResult.HasErrors


        bLoggedOn = False

        If loggedOn = False Then
            If Logon(False) = False Then
                Return TransactionResult.HasErrors
            End If
            bLoggedOn = True
        End If
        ' The caller's autobuild choice is kept only when the user holds the override
        ' permission; otherwise it becomes Off. This happens before the Try block, so it
        ' applies to every later step.
        autobuildOverride = If(MIPermissions.CheckPermission(IxviLor.Globals.gPermissions.StockTransAutoBuild, False), autobuildOverride, Autobuild.Off)
        Dim src As MISourceComponent = Nothing
        Dim table As String = "MIXWOPC"

        Try
            Dim sError As String = MIPermissions.CheckPermission2(IxviLor.Globals.gPermissions.WOComplete)

            If sError IsNot Nothing Then
                AddError(sError)
                Return TransactionResult.HasErrors
            End If

            If Not bCanTransferToSales Then
                AddError(noTransferToSalesMessage)
                Return TransactionResult.HasErrors
            End If

            If AnyOptionsAndPermissionsErrors(slInfoList, binNo, Nothing) Then
                Return TransactionResult.HasErrors
            End If

            ' WaitForOtherThreads is paired with ReleaseOtherThreads in the Finally block,
            ' which runs on every exit from the Try, including the early returns.
            WaitForOtherThreads()

            ' Both source components are prepared, but every table read and processing step
            ' below goes through srcXMOPC.
            EnsureSrcXMOPC()
            EnsureSrcXCHK()

            src = srcXMOPC 'use of srcXMOPC for first stage of processing (IxviLor side).

            Dim row As DataRow = src.DS.Tables(table).Rows(0)

            ' Fill in the data table
            row.Item("type") = gTransTypes.gTransTypeXWO
            row.Item("mode") = gMIXMOPCMode.WO_PROCESS
            ' The row gets the work order id, date, direction and autobuild value. It is then
            ' flushed keyed on wohId before the detail line is looked up.
            row.Item("wohId") = WorkOrderId
            row.Item("date") = MIGlobalUtils.ConvertToISODateString(transDate, True)
            row.Item("inverseDir") = reverse
            row.Item("ovride") = autobuildOverride

            ' Flush the table
            src.FlushDT(table, "wohId", row)
            ConvertErrors(src.ErrorTable)
            If CheckForErrors() Then
                Return TransactionResult.HasErrors
            End If

            ' Now read the Work Order detail requested.
            Dim wodId As Integer = -1
            Dim partId As String = Nothing
            Dim icLoc As Object = Nothing

            ' Reading the MIWOH header fills the dataset, and the loop below searches that
            ' dataset's MIWOD rows for the requested line.
            src.ReadOne("MIWOH", New Object() {WorkOrderId}, False, 5)
            ConvertErrors(src.ErrorTable)
            If CheckForErrors() Then
                Return TransactionResult.HasErrors
            End If

            Dim detRow As DataRow
            ' The first detail with a matching line number supplies wodId, partId and icLoc.
            ' Without a match, wodId stays -1 and partId stays Nothing.
            For Each detRow In src.DS.Tables("MIWOD").Rows
                If ConversionUtilities.ConvertToInteger(detRow.Item("lineNbr")) = WorkOrderLine Then
                    wodId = ConversionUtilities.ConvertToInteger(detRow.Item("wodId"))
                    partId = ConversionUtilities.ConvertToString(detRow.Item("partId"))
                    icLoc = ConversionUtilities.ConvertToString(detRow.Item("icLoc"))
                    Exit For
                End If
            Next detRow
            ' A missing detail line ends the transfer with HasErrors before the line number,
            ' quantity or lots are written.
            If (partId Is Nothing) Then
                Return TransactionResult.HasErrors
            End If

            If comment IsNot Nothing Then
                row.Item("comment") = comment
            End If

            row.Item("lineNbr") = WorkOrderLine
            row.Item("wodId") = wodId

            ' The second flush is keyed on wodId and runs after the line number and detail id
            ' are set. The location, bin and quantity are written only after it succeeds.
            src.FlushDT(table, "wodId", row)
            ConvertErrors(src.ErrorTable)
            If CheckForErrors() Then
                Return TransactionResult.HasErrors
            End If

            ' The item column is cleared and the location is taken from the detail line, so
            ' the transfer always uses that line's location.
            row.Item("xvarICId") = DBNull.Value
            row.Item("xvarICLoc") = icLoc

            If binNo IsNot Nothing Then
                row.Item("binId") = binNo
            End If

            row.Item("qty") = qty


            ' Flush the table
            src.FlushDT(table, Nothing, row)
            ConvertErrors(src.ErrorTable)
            If CheckForErrors() Then
                Return TransactionResult.HasErrors
            End If


            ' FillInItemID receives the detail line's part, and serial/lot rows are then built
            ' in MISLPRC. Unlike the receipt, both calls are made whatever the list holds.
            FillInItemID(slInfoList, partId)
            CreateSLPRCFromSLInfo(src, slInfoList)
            ConvertErrors(src.ErrorTable)
            If CheckForErrors() Then
                Return TransactionResult.HasErrors
            End If

            ' The first processing run is made in Await mode. The row moves to Completed only
            ' after the accounting interface accepts the sale.
            row.Item("dbMode") = gMIXCHKDBMode.gMIXCHKDBModeAwait

            ProcessTableAndWait(src, table, "Transfer WO To Sales (MM side)", 100)

            ConvertErrors(src.ErrorTable)
            If CheckForErrors() Then
                Return TransactionResult.HasErrors
            End If
            row = src.DS.Tables(table).Rows(0)

            ' Row 0 of procTbl0, produced by the processing run, supplies the account id and
            ' name, cost, sales item, job id and job name sent to the accounting interface.
            Dim accInterfaceProcTbl As DataRow = src.ProcDS.Tables("procTbl0").Rows(0)
            Dim accID As String = ConversionUtilities.ConvertToString(accInterfaceProcTbl.Item("acctId"))
            Dim accDescription As String = ConversionUtilities.ConvertToString(accInterfaceProcTbl.Item("acctName"))
            Dim cost As Decimal = ConversionUtilities.ConvertToDecimal(accInterfaceProcTbl.Item("cost"))
            ' The comment joins the session user id and the new entry number; for example,
            ' entry 57 gives text ending in ENTRY: 57.
            Dim comments As String = "USERID: " & ConversionUtilities.ConvertToMISession(MISession.getCurrentSession).sUserId & " ENTRY: " & ConversionUtilities.ConvertToInteger(row.Item("entry"))

            Dim BilltxnId As String = Nothing

            ' The Using block disposes the accounting interface on every exit, including the
            ' early returns inside it.
            Using AccInt As MIAccountingInterface = LoadAccountingInterface()

                If AccInt Is Nothing Then
                    Return TransactionResult.HasErrors
                End If
                If Not LogOnToAccountingInterface(AccInt) Then
                    Return TransactionResult.HasErrors
                End If

                ' The location is uppercased when present and stays Nothing otherwise. Because
                ' icLoc is declared as Object, the ToUpper call is late-bound, which Option
                ' Strict Off allows.
                Dim uicLoc As Object = If(icLoc Is Nothing, Nothing, icLoc.ToUpper)

                ' The sales value is uppercased through ?., so Nothing stays Nothing.
                ' BilltxnId goes in as Nothing and is the same variable later passed to
                ' UpdateBillTxnId.
                AccInt.TransferItemToSales(ConversionUtilities.ConvertToString(accInterfaceProcTbl.Item("sales"))?.ToUpper, qty, cost, transDate, comments, reverse, accID, accDescription, BilltxnId, accInterfaceProcTbl.Item("jobId"), accInterfaceProcTbl.Item("jobName"), uicLoc, src.DS.Tables("MISLPRC"))
                ConvertErrors(AccInt.errTable)
                If CheckForErrors() Then
                    Return TransactionResult.HasErrors
                End If


                row = src.DS.Tables(table).Rows(0)
                ' The logged range runs from the row's entry to its lastEntry. It must be set
                ' before UpdateBillTxnId and UpdateBillSLTInfo, which build their keys from
                ' LastTransLogInfo.
                LastTransLogInfo.SetInfo(ConversionUtilities.ConvertToInteger(row.Item("entry")), ConversionUtilities.ConvertToInteger(row.Item("lastEntry")), transDate, Nothing)
                ' The result is taken before the completion run. A later error still returns
                ' HasErrors instead of this value.
                result = CheckTransactionResults(src.DS.Tables(table).Rows(0))

                ' tell XWO to mark the successful transfer and tell the accounting interface record it
                src.DS.Tables(table).Rows(0).Item("dbMode") = gMIXCHKDBMode.gMIXCHKDBModeCompleted
                ' This second processing run, in Completed mode, marks the transfer as done on
                ' the inventory side after the accounting interface has recorded the sale.
                ProcessTableAndWait(src, table, "Transfer WO To Sales (Accounting Interface side)", 100)
                ConvertErrors(src.ErrorTable)
                If CheckForErrors() Then
                    Return TransactionResult.HasErrors
                End If

                ' The bill transaction id is stored under the key formed by the transaction
                ' date, user id and first entry of the logged transaction.
                UpdateBillTxnId(New Object() {LastTransLogInfo.transactionDate, LastTransLogInfo.userId, LastTransLogInfo.entry1}, BilltxnId)

                If CheckForErrors() Then
                    Return TransactionResult.HasErrors
                End If

                'We are performing a SLT Generated transaction. 
                If src.DS.Tables("MISLPRC") IsNot Nothing AndAlso src.DS.Tables("MISLPRC").Rows.Count > 0 Then
                    'Update the billtxnId on the serial/lot info.
                    AccInt.UpdateBillSLTInfo(New Object() {LastTransLogInfo.transactionDate, LastTransLogInfo.userId, LastTransLogInfo.entry1})

                    ' The serial/lot bill update runs only when MISLPRC exists and has rows,
                    ' and its errors end the transfer.
                    ConvertErrors(AccInt.errTable)
                    If CheckForErrors() Then
                        Return TransactionResult.HasErrors
                    End If
                    'If Work Order part is also a Sales Order line, call the update SO function
                    If AccInt.CanUpdateSalesOrderSLTInfo() AndAlso MIConfigManager.GetOptionXML("sltSOSw") = "1" AndAlso (src.DS.Tables.Contains("MIWOD")) AndAlso Not (IsDBNull(src.DS.Tables("MIWOD").Rows(0).Item("oeOrdNo"))) AndAlso ConversionUtilities.ConvertToString(src.DS.Tables("MIWOD").Rows(0).Item("oeOrdNo")).Trim.Length > 0 AndAlso bCanUpdateSalesOrders Then
                        ' The sales order update needs all of these: interface support, option
                        ' sltSOSw equal to "1", an MIWOD table whose first row has a non-blank
                        ' oeOrdNo, and bCanUpdateSalesOrders.
                        AccInt.UpdateSOSLTInfo(ConversionUtilities.ConvertToString(src.DS.Tables("MIWOD").Rows(0).Item("oeOrdNo")), True)
                        ConvertErrors(AccInt.errTable)
                        If CheckForErrors() Then
                            Return TransactionResult.HasErrors
                        End If
                    End If
                End If
            End Using

        Catch ex As Exception
            ' An exception adds its message and sets HasErrors. That result also lets the
            ' cancel branch below run.
            AddError(ex.Message)
            result = TransactionResult.HasErrors
        Finally
            ' The thread release happens before the cancel check and the logoff, on every exit
            ' path.
            ReleaseOtherThreads()

            ' If the row is still in Await mode while the result is not Completed, it is switched
            ' to Cancel and processed once more without waiting.
            If src IsNot Nothing AndAlso ConversionUtilities.ConvertToInternalMIXCHKDBMode(src.DS.Tables(table).Rows(0).Item("dbMode")) = gMIXCHKDBMode.gMIXCHKDBModeAwait AndAlso result <> TransactionResult.Completed Then
                src.DS.Tables(table).Rows(0).Item("dbMode") = gMIXCHKDBMode.gMIXCHKDBModeCancel
                src.ProcessTable(table, 0, True, False, Nothing)
            End If

            ' Only a session opened by this call is logged off, after the release and cancel
            ' steps.
            If bLoggedOn Then
                DoLogoff()
            End If
        End Try

        Return result
    End Function

#End Region

#End Region

#Region " Manufacturing Order Cost Transactions "

    ' +-------------------------------------------------------------+'
    ' +              Regarding the AutoBuild Override               +'
    ' +-------------------------------------------------------------+'
    ' The Autobuild override provided with the following functions
    ' will only be used if the user has the ability to override
    ' autobuild settings: IxviLor.Globals.gPermissions.StockTransAutoBuild

#Region "                     Reserve MO                              "

    ''' <summary>
    ''' Reserve raw materials for a Manufacturing Order
    ''' </summary>
    ''' <param name="moId">The ID of the Manufacturing Order for which to reserve the component materials</param>
    ''' <param name="qty">The qty to reserve</param>
    ''' <param name="transDate">The date of the transaction</param>
    ''' <param name="reverse">True if the reservation should be reversed. False otherwise</param>
    ''' <param name="comment">The transaction's comment</param>
    ''' <param name="autobuildOverride">AutoBuild override, only used if the user has the proper permissions.</param>
    ''' <param name="slInfoList">The Serial/Lot information list (for items that use Serial/Lot tracking)</param>
    ''' <returns>A TransactionResult value representing the result of the transaction.</returns>
    ''' <remarks></remarks>
    Public Function ReserveMO(moId As String, qty As Decimal, transDate As DateTime, Optional reverse As Boolean = False, Optional comment As String = Nothing, Optional autobuildOverride As Autobuild = Autobuild.AsSet, Optional slInfoList As List(Of SLTInfo) = Nothing) As TransactionResult
        ' A reservation posts the XMORsrv type with no bin. The remaining arguments go to
        ' ProcessMO unchanged.
        Return ProcessMO(moId, qty, transDate, gMIXMOPCTypes.RESERVE_ASSY, reverse, comment, autobuildOverride, slInfoList, Nothing)
    End Function

#End Region

#Region "                     Start MO                                "

    ''' <summary>
    ''' Allocate raw materials for a Manufacturing Order
    ''' </summary>
    ''' <param name="moId">The ID of the Manufacturing Order for which to allocate the component materials</param>
    ''' <param name="qty">The qty to allocate</param>
    ''' <param name="transDate">The date of the transaction</param>
    ''' <param name="stockUsage">Specifies if the MO will be allocated directly from stock to WIP, or from Reserve to WIP</param>
    ''' <param name="reverse">True if the vreservation should be reversed. False otherwise</param>
    ''' <param name="comment">The transaction's comment</param>
    ''' <param name="autobuildOverride">AutoBuild override, only used if the user has the proper permissions.</param>
    ''' <param name="slInfoList">The Serial/Lot information list (for items that use Serial/Lot tracking)</param>
    ''' <returns>A TransactionResult value representing the result of the transaction.</returns>
    ''' <remarks></remarks>
    Public Function StartMO(moId As String, qty As Decimal, transDate As DateTime, Optional stockUsage As StartStockUsage = StartStockUsage.StockToWIP, Optional reverse As Boolean = False, Optional comment As String = Nothing, Optional autobuildOverride As Autobuild = Autobuild.AsSet, Optional slInfoList As List(Of SLTInfo) = Nothing) As TransactionResult
        Dim origin As gMIXMOPCTypes
        ' ReserveToWIP maps to XMOAsrv; any other value, including the default StockToWIP,
        ' maps to XMOAstk. Starting never passes a bin.
        Select Case stockUsage
            Case StartStockUsage.ReserveToWIP
                origin = gMIXMOPCTypes.COMMIT_ASSY_RES
            Case Else
                origin = gMIXMOPCTypes.COMMIT_ASSY_STK
        End Select

        Return ProcessMO(moId, qty, transDate, origin, reverse, comment, autobuildOverride, slInfoList, Nothing)
    End Function

#End Region

#Region "                     Complete MO                             "

    Public Function CompleteMO(moId As String, qty As Decimal, transDate As DateTime, Optional reverse As Boolean = False, Optional comment As String = Nothing, Optional autobuildOverride As Autobuild = Autobuild.AsSet, Optional binNo As String = Nothing, Optional slInfoList As List(Of SLTInfo) = Nothing) As TransactionResult
        ' Completion posts the XMOCstk type and is the only MO method that passes binNo on to
        ' ProcessMO.
        Return ProcessMO(moId, qty, transDate, gMIXMOPCTypes.COMPLETE_ASSY, reverse, comment, autobuildOverride, slInfoList, binNo)
    End Function

#End Region

#End Region

End Class
#End Region

#End Region
