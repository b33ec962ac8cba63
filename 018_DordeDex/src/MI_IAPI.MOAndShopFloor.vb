Imports System.Collections.Generic
Imports System.Data

Imports IxviLor.Client.MISourceComponent
Imports IxviLor.NCL.Common
Imports IxviLor.ClientGlobals
Imports IxviLor.TblDefManager
Imports CalmeRia


Partial Public Class MI_IAPI


#Region "Sales and MO Transactions"

    ''' <summary>
    ''' This function will build items in a manufacturing order, or return consumed items to stock.
    ''' </summary>
    ''' <param name="moId">Manufacturing Order Number</param>
    ''' <param name="qty">The quantity you want to finish</param>
    ''' <param name="transDate">The transaction date</param>
    ''' <param name="reverse">Send INVERSE in the XCHK transaction (incremental build quantities can be negative)</param>
    ''' <param name="comment">The comment added to the item transaction</param>
    ''' <param name="binNo">Bin number</param>
    ''' <param name="slInfoList">Serial / Lot info for the item</param>
    ''' <param name="salesLocation">When transferring final product to Inventory, this is the location where it will be placed in stock.</param>
    ''' <param name="salesItem">When transferring final product to Inventory, this is the Item Number used in the transfer (otherwise if null, defaults to the Item Number on the Manufacturing Order)</param>
    ''' <param name="autobuildOverride">Optional parameter for <see cref="Autobuild"/> to select behavior with MO build transactions that use Super BOM kits</param>
    ''' <returns></returns>
    ''' <remarks>When Quantity is less than zero, this is considered a return to stock, and the negative quantities will be taken from Stock (and not reallocated to another MO). You can also call the function in reverse using the <paramref name="reverse"/> parameter</remarks>
    Public Function TransferMOToSales(
        ByVal moId As String, ByVal qty As Decimal, ByVal transDate As Date, Optional ByVal reverse As Boolean = False,
        Optional ByVal comment As String = Nothing, Optional ByVal binNo As String = Nothing,
        Optional ByVal slInfoList As List(Of SLTInfo) = Nothing, Optional ByVal salesLocation As String = Nothing,
        Optional ByVal salesItem As String = Nothing,
        Optional ByVal autobuildOverride As Autobuild = Autobuild.AsSet) As TransactionResult

        ' Errors from a previous call are cleared, so CheckForErrors reports only this
        ' transaction's problems.
        ClearErrors()
        ' Starts as HasErrors and changes only at CheckTransactionResults. The Finally block
        ' treats HasErrors as the signal to roll back, so every early Return inside the Try counts
        ' as a failure.
        Dim MoResult As TransactionResult = TransactionResult.HasErrors
        ' True only when this call did the logon itself, so the Finally block logs off only a
        ' session it opened. A failed logon returns before the Try, so there is nothing to undo.
        Dim SavedLoggedOnStatus As Boolean = False
        If Not loggedOn Then
            If Not Logon(False) Then
                Return TransactionResult.HasErrors
            End If
            SavedLoggedOnStatus = True
        End If
        ' Without the autobuild override permission, the caller's choice is replaced by gAutoBuild
        ' NEVER. With the permission, the argument passes through unchanged.
        autobuildOverride = IIf(MIPermissions.CheckPermission(IxviLor.Globals.gPermissions.StockTransAutoBuild, False), autobuildOverride, gAutoBuild.NEVER)
        ' Applies the mohId field mask so the id matches the stored formatting. The sales order
        ' step later compares this formatted value with the loaded MIMOH row.
        moId = GetFormattedStringFromFieldMask("MIXMOPC", "mohId", moId, False)
        ' Hides the field of the same name and stays Nothing until it is pointed at srcXMOPC
        ' below. The rollback in Finally is skipped while it is Nothing.
        Dim srcXCHK As MISourceComponent = Nothing

        ' Row 0 of this table carries the whole transaction, both for the processing steps and for
        ' the rollback.
        Dim tableName As String = "MIXMOPC"
        Try
            ' CheckPermission2 returns a message when access is denied and Nothing when it is
            ' allowed.
            Dim msg As String = MIPermissions.CheckPermission2(IxviLor.Globals.gPermissions.MOComplete)
            If msg IsNot Nothing Then
                AddError(msg)
                Return TransactionResult.HasErrors
            End If
            ' Checked after the permission check and before any source component is touched, so a
            ' disabled accounting link costs no processing.
            If Not bCanTransferToSales Then
                AddError(noTransferToSalesMessage)
                Return TransactionResult.HasErrors
            End If
            ' Serial/lot and bin options are validated before any thread waiting or source setup
            ' happens.
            If AnyOptionsAndPermissionsErrors(slInfoList, binNo, Nothing) Then
                Return TransactionResult.HasErrors
            End If

            ' Paired with ReleaseOtherThreads in Finally. That call runs on every exit from the
            ' Try, including the earlier permission returns.
            WaitForOtherThreads()
            EnsureSrcXMOPC()
            EnsureSrcXCHK()
            ' From here on srcXCHK and srcXMOPC are the same component. The processing, serial/lot
            ' and rollback steps therefore all act on the MIXMOPC row filled below.
            srcXCHK = srcXMOPC

            With srcXMOPC
                ' Row 0 is reused across calls. Type, mode, date, qty, direction, override and MO
                ' id are written on every call. Location, bin and comment are written only when
                ' the caller supplies them.
                Dim row As DataRow = .DS.Tables(tableName).Rows(0)
                row("type") = gMIXMOPCTypes.TRANSFER_TO_SALES
                ' Mode stays Preview. Whether the work is committed is driven by the dbMode
                ' column: ProcessDT, then FinalizeDatabaseTXN, or AbortDatabaseTXN on failure.
                row("mode") = gMIXMOPCMode.Preview
                row("date") = MIGlobalUtils.ConvertToISODateString(transDate, True)
                row("qty") = qty
                row("inverseDir") = reverse
                row("ovride") = autobuildOverride
                ' The sales location is written only when given. The accounting post later reads
                ' xvarICLoc from the processed row, whatever it then holds.
                If salesLocation IsNot Nothing Then
                    row("xvarICLoc") = salesLocation
                End If
                row("mohId") = moId
                If binNo IsNot Nothing Then
                    row("binId") = binNo
                End If
                If comment IsNot Nothing Then
                    row("comment") = comment
                End If
                ' With no salesItem, the row's own itemId@MIITEM>sales column is copied as the
                ' transfer item. Otherwise the caller's item is used.
                If (salesItem Is Nothing) Then
                    row("xvarICId") = row("itemId@MIITEM>sales")
                Else
                    row("xvarICId") = salesItem
                End If
                ' The first flush is keyed on mohId, then a second flush with no key field pushes
                ' the rest of the row. Errors are checked after each flush, so a bad MO id stops
                ' before the full row is flushed.
                .FlushDT(tableName, "mohId", row)
                ConvertErrors(.ErrorTable)
                If CheckForErrors() Then Return TransactionResult.HasErrors
                .FlushDT(tableName, Nothing, row)
                ConvertErrors(.ErrorTable)
                If CheckForErrors() Then Return TransactionResult.HasErrors
                ' Builds MISLPRC serial/lot rows on the shared component from slInfoList. Those
                ' rows go to the accounting interface, and their presence decides whether the
                ' serial/lot bill and sales order updates run.
                CreateSLPRCFromSLInfo(srcXCHK, slInfoList)
                ConvertErrors(.ErrorTable)
                If CheckForErrors() Then Return TransactionResult.HasErrors
                ' ProcessDT processes the MI side but leaves the database transaction open. If
                ' anything fails before dbMode becomes FinalizeDatabaseTXN, the Finally block sees
                ' ProcessDT and aborts.
                row("dbMode") = gMIXCHKDBMode.ProcessDT
                ' Blocks until processing leaves the Processing state, so the processed row and
                ' procTbl0 can be read next.
                ProcessTableAndWait(srcXCHK, tableName, "Transfer MO To Sales (MM side)", 100)
                ConvertErrors(.ErrorTable)
                If CheckForErrors() Then Return TransactionResult.HasErrors
                ' The row is fetched again after processing rather than reusing the earlier
                ' reference.
                row = .DS.Tables(tableName).Rows(0)
                ' Row 0 of procTbl0, produced by the processing step, supplies the sales item,
                ' cost, account and job values for the accounting post.
                Dim saleItemRow As DataRow = .ProcDS.Tables("procTbl0").Rows(0)
                Dim acctId As String = ConversionUtilities.ConvertToString(saleItemRow("acctId"))
                Dim acctName As String = ConversionUtilities.ConvertToString(saleItemRow("acctName"))

                ' Cost comes from the processed result, not from the caller, so the accounting
                ' side receives the value the MI side computed.
                Dim cost As Decimal = ConversionUtilities.ConvertToDecimal(saleItemRow("cost"))
                Dim TransId As Integer = ConversionUtilities.ConvertToInteger(row("entry"))
                ' For example, user U1 with entry 42 gives the detail text "USERID: U1 ENTRY: 42".
                Dim details As String = "USERID: " & ConversionUtilities.ConvertToMISession(MISession.getCurrentSession()).sUserId & " ENTRY: " & CStr(TransId)
                ' Starts as Nothing and is passed to TransferItemToSales. After finalizing,
                ' UpdateBillTxnId records it against the transaction keys.
                Dim billTxnId As String = Nothing
                ' The Using disposes the accounting interface on every exit, including early
                ' returns. A failed load or logon returns HasErrors while dbMode is still
                ' ProcessDT, so the Finally block aborts.
                Using accountingInterface As MIAccountingInterface = LoadAccountingInterface()
                    If accountingInterface Is Nothing Then
                        Return TransactionResult.HasErrors
                    End If
                    If Not LogOnToAccountingInterface(accountingInterface) Then
                        Return TransactionResult.HasErrors
                    End If
                    ' Posts the sale with the same qty, date and reverse flag as the MI side. It
                    ' adds the cost and account from procTbl0, the location from the row and the
                    ' MISLPRC serial/lot table.
                    accountingInterface.TransferItemToSales(ConversionUtilities.ConvertToString(saleItemRow("sales")),
                                                            qty, cost, transDate, details, reverse, acctId, acctName,
                                                            billTxnId,
                                                            saleItemRow("jobId"), saleItemRow("jobName"),
                                                            row("xvarICLoc"), .DS.Tables("MISLPRC"))

                    ' Accounting errors join the same error list. A failure here leaves dbMode at
                    ' ProcessDT, which triggers the abort in Finally.
                    ConvertErrors(accountingInterface.errTable)
                    If CheckForErrors() Then Return TransactionResult.HasErrors

                    ' do this early so it gets into the error log if slt fails
                    row = .DS.Tables(tableName).Rows(0)
                    ' Reads entry and lastEntry from the processed row and records them with the
                    ' transaction date before the finalize step.
                    LastTransLogInfo.SetInfo(ConversionUtilities.ConvertToInteger(row("entry")), ConversionUtilities.ConvertToInteger(row("lastEntry")), transDate, Nothing)

                    ' The only place MoResult can leave HasErrors. The result is judged from row 0
                    ' after the accounting post has succeeded.
                    MoResult = CheckTransactionResults(.DS.Tables(tableName).Rows(0))

                    ' now  finalize the database TXN fully
                    .DS.Tables(tableName).Rows(0)("dbMode") = gMIXCHKDBMode.FinalizeDatabaseTXN
                    ' This second processing pass commits the transaction that ProcessDT held
                    ' open. After it, the Finally rollback no longer applies because dbMode is no
                    ' longer ProcessDT.
                    ProcessTableAndWait(srcXCHK, tableName, "Transfer MO To Sales (Accounting Interface side)", 100)
                    ConvertErrors(.ErrorTable)
                    If CheckForErrors() Then Return TransactionResult.HasErrors
                    ' Key order is date, user, then first entry. The same array identifies the
                    ' bill for UpdateBillTxnId and UpdateBillSLTInfo.
                    Dim txnKeys As Object() = {LastTransLogInfo.transactionDate, LastTransLogInfo.userId, LastTransLogInfo.entry1}
                    UpdateBillTxnId(txnKeys, billTxnId)
                    ' A failure here returns HasErrors after the MI side is finalized, so no abort
                    ' follows.
                    If CheckForErrors() Then Return TransactionResult.HasErrors

                    ' The serial/lot follow-up runs only when MISLPRC exists and has rows, which
                    ' are created from slInfoList above.
                    If srcXCHK.DS.Tables("MISLPRC") IsNot Nothing AndAlso srcXCHK.DS.Tables("MISLPRC").Rows.Count > 0 Then

                        ' Copies the serial/lot info onto the bill identified by txnKeys before
                        ' any sales order update.
                        accountingInterface.UpdateBillSLTInfo(txnKeys)
                        ConvertErrors(accountingInterface.errTable)
                        If CheckForErrors() Then Return TransactionResult.HasErrors
                        ' The sales order step needs all of the following: interface support, the
                        ' option switch, the user's flag and a loaded MIMOH table.
                        If accountingInterface.CanUpdateSalesOrderSLTInfo() Then
                            If MIConfigManager.GetOptionXML("sltSOSw") = "1" Then   ' Should be Update Sales Orders with S/L info
                                ' does this user have permissions to do this?
                                ' Check if a sales order is attached
                                If srcXMOPC.DS.Tables.Contains("MIMOH") AndAlso
                                        bCanUpdateSalesOrders Then

                                    ' If no MIMOH row is loaded or it belongs to a different MO, the
                                    ' table is reread for moId. A matching row is used as it stands.
                                    If srcXMOPC.DS.Tables("MIMOH").Rows.Count = 0 OrElse srcXMOPC.DS.Tables("MIMOH").Rows(0)("mohId") <> moId Then
                                        ' Reads the single MIMOH record keyed by the formatted
                                        ' moId into the same component.
                                        srcXMOPC.ReadOne("MIMOH", {moId}, False, 5)
                                        ConvertErrors(srcXMOPC.ErrorTable)

                                        If CheckForErrors() Then Return TransactionResult.HasErrors
                                        ' A reread that returns no row means the MO does not
                                        ' exist, and the transfer reports it by MO id.
                                        If .DS.Tables("MIMOH").Rows.Count = 0 Then
                                            AddError(String.Format("Mfg. Order {0} not found!", moId))
                                            Return TransactionResult.HasErrors
                                        End If
                                    End If

                                    ' Only an MO with a non-blank sales order number gets its
                                    ' sales order updated. DBNull or whitespace skips the step
                                    ' without an error.
                                    If Not IsDBNull(srcXMOPC.DS.Tables("MIMOH").Rows(0)("oeOrdNo")) AndAlso
                                       Not String.IsNullOrWhiteSpace(CStr(srcXMOPC.DS.Tables("MIMOH").Rows(0)("oeOrdNo"))) Then
                                        ' Passes the MO's sales order number with True to update
                                        ' that order's serial/lot info.
                                        accountingInterface.UpdateSOSLTInfo(ConversionUtilities.ConvertToString(srcXMOPC.DS.Tables("MIMOH").Rows(0)("oeOrdNo")), True)

                                        ConvertErrors(accountingInterface.errTable)
                                        If CheckForErrors() Then Return TransactionResult.HasErrors
                                    End If
                                End If
                            End If
                        End If
                    End If
                End Using
            End With

        Catch ex As Exception
            ' Any exception becomes an error message and forces MoResult to HasErrors, so the
            ' rollback below runs.
            AddError(ex.Message)
            MoResult = TransactionResult.HasErrors
        Finally
            ' Runs on every exit path, matching the WaitForOtherThreads call.
            ReleaseOtherThreads()
            ' Rollback needs both a failure and the local srcXCHK to be set. Before srcXCHK is
            ' set, this call has not processed anything.
            If MoResult = TransactionResult.HasErrors AndAlso srcXCHK IsNot Nothing Then
                ' dbMode decides the rollback. ProcessDT means the MI side was processed but not
                ' finalized. Any other value is left alone.
                Dim dbMode As gMIXCHKDBMode = ConversionUtilities.ConvertToInternalMIXCHKDBMode(srcXCHK.DS.Tables(tableName).Rows(0)("dbMode"))
                ' Failures before ProcessDT was written leave nothing open, and failures after
                ' finalizing find a different dbMode. Only the window in between is aborted.
                If dbMode = gMIXCHKDBMode.ProcessDT Then
                    ' This means that there was an issue talking to the accounting system and we need to roll back everything
                    srcXCHK.DS.Tables(tableName).Rows(0)("dbMode") = gMIXCHKDBMode.AbortDatabaseTXN
                    ' Processes the abort directly, without polling through ProcessTableAndWait.
                    srcXCHK.ProcessTable(tableName, 0, True, False, Nothing)
                End If
            End If

            ' Logs off only if this call did the logon.
            If SavedLoggedOnStatus Then DoLogoff()
        End Try

        ' After a successful finalize, this is the value from CheckTransactionResults.
        Return MoResult
    End Function


#End Region


#Region "Manufacturing Order Detail "


    ''' <summary>
    ''' Starts Detail on a Manufacturing order. This may either create new detail or include an existing detail line
    ''' </summary>
    ''' <param name="moId">The Manufacturing Order ID</param>
    ''' <param name="moLine">The unique moLine. Use zero to discover and create a new line number</param>
    ''' <param name="qty">The quantity to start</param>
    ''' <param name="transDate">The transaction date</param>
    ''' <param name="stockUsage">Specifies behavior if the component is Tracked in Stock. The default behavior is that stock is produced to WIP</param>
    ''' <param name="reverse">Send INVERSE in the XCHK transaction (8.4.6 and above)</param>
    ''' <param name="comment">Optional Comment</param>
    ''' <param name="autobuildOverride">Override Autobuild Switches. Default value is Autobuild As Set</param>
    ''' <param name="binNo">Bin number from which to draw the item if needed. An error will be returned if the bin location does not have enough inventory to start the entire transaction quantity using only the specified bin</param>
    ''' <param name="slInfoList">An additional serial/lot list for those items that are tracked in Serial and Lot. If the MO Component is tracked as serial/lot and the serial lot quantity required to start is greater than zero then a slInfoList must be specified.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function StartMODetail(ByVal moId As String, ByVal moLine As Integer, ByVal qty As Decimal,
                                  ByVal transDate As Date, Optional ByVal stockUsage As StartStockUsage = StartStockUsage.StockToWIP,
                                  Optional reverse As Boolean = False,
                                  Optional comment As String = Nothing, Optional ByVal autobuildOverride As Autobuild = Autobuild.AsSet,
                                  Optional ByVal binNo As String = Nothing, Optional ByVal slInfoList As List(Of SLTInfo) = Nothing) As TransactionResult
        ' ReserveToWIP maps to Allocate3ToWIP. Every other StartStockUsage value, including the
        ' default StockToWIP, maps to Allocate1ToWIP. Validation and processing all happen in
        ' ProcessMODetail.
        Dim transactionType As IxviLor.Globals.gMIXMOPCTypes
        Select Case stockUsage
            Case StartStockUsage.ReserveToWIP
                transactionType = IxviLor.Globals.gMIXMOPCTypes.COMMIT_ITEM_RES
            Case Else
                transactionType = IxviLor.Globals.gMIXMOPCTypes.COMMIT_ITEM_STK
        End Select
        ' ProcessMODetail takes comment, autobuild, bin and serial/lot in that order, which
        ' differs from this method's own parameter order.
        Return ProcessMODetail(moId, moLine, qty, transDate, transactionType, reverse, comment, autobuildOverride, binNo, slInfoList)
    End Function

    ''' <summary>
    ''' Starts Detail on a Manufacturing order. This may either create new detail or include an existing detail line. Reserves to IntrnlOrder based on the Transfer Mfg Orders to IntrnlOrder Preference (and if it allows reopening).
    ''' </summary>
    ''' <param name="moId">The Manufacturing Order ID</param>
    ''' <param name="moLine">The unique moLine. Use zero to discover and create a new line number</param>
    ''' <param name="qty">The quantity to reverse reserve</param>
    ''' <param name="transDate">The transaction date</param>
    ''' <param name="reverse">Send INVERSE in the XCHK transaction</param>
    ''' <param name="comment">Optional Comment</param>
    ''' <param name="autobuildOverride">Override Autobuild Switches <see cref="Autobuild"/>. Default value is Autobuild As Set</param>
    ''' <param name="slInfoList">An additional serial/lot list for those items that are tracked in Serial and Lot. If the MO Component is tracked as serial/lot and the serial lot quantity required to start is greater than zero then a slInfoList must be specified.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ReserveMODetail(ByVal moId As String, ByVal moLine As Integer, ByVal qty As Decimal,
                                  ByVal transDate As Date, Optional reverse As Boolean = False, Optional ByVal BinNo As String = Nothing,
                                  Optional comment As String = Nothing, Optional ByVal autobuildOverride As Autobuild = Autobuild.AsSet,
                                  Optional ByVal slInfoList As List(Of SLTInfo) = Nothing) As TransactionResult
        ' The type is always Allocate2ToIntrnOrder. BinNo comes right after reverse in this
        ' signature, while in the start and scrap methods it follows autobuildOverride, so
        ' positional callers must follow this order.
        Return ProcessMODetail(moId, moLine, qty, transDate, IxviLor.Globals.gMIXMOPCTypes.RESERVE_ITEM, reverse, comment, autobuildOverride, BinNo, slInfoList)
    End Function

    ''' <summary>
    ''' Scraps Detail on a Manufacturing order. This may either create new detail or include an existing detail line
    ''' </summary>
    ''' <param name="moId">The Manufacturing Order ID</param>
    ''' <param name="moLine">The unique moLine. Use zero to discover and create a new line number</param>
    ''' <param name="qty">The quantity to start</param>
    ''' <param name="transDate">The transaction date</param>
    ''' <param name="reverse">Send INVERSE in the XCHK transaction</param>
    ''' <param name="comment">Optional Comment</param>
    ''' <param name="autobuildOverride">Override Autobuild Switches <see cref="Autobuild"/>. Default value is Autobuild As Set</param>
    ''' <param name="binNo">Bin number from which to draw the item if needed. An error will be returned if the bin location does not have enough inventory to start the entire transaction quantity using only the specified bin</param>
    ''' <param name="slInfoList">An additional serial/lot list for those items that are tracked in Serial and Lot. If the MO Component is tracked as serial/lot and the serial lot quantity required to start is greater than zero then a slInfoList must be specified.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ScrapMODetail(ByVal moId As String, ByVal moLine As Integer, ByVal qty As Decimal,
                                  ByVal transDate As Date, Optional ByVal fromStock As Boolean = False, Optional ByVal reverse As Boolean = False,
                                  Optional comment As String = Nothing, Optional ByVal autobuildOverride As Autobuild = Autobuild.AsSet,
                                  Optional ByVal binNo As String = Nothing, Optional ByVal slInfoList As List(Of SLTInfo) = Nothing) As TransactionResult

        ' The default is scrapping the MO component, and fromStock switches to the from-stock
        ' variant. Nothing else differs from the other detail methods.
        Dim transactionType As IxviLor.Globals.gMIXMOPCTypes = IxviLor.Globals.gMIXMOPCTypes.SCRAP_COMPONENT_WIP
        If fromStock Then
            transactionType = IxviLor.Globals.gMIXMOPCTypes.SCRAP_ITEM
        End If

        Return ProcessMODetail(moId, moLine, qty, transDate, transactionType,
                               reverse, comment, autobuildOverride, binNo, slInfoList)
    End Function

#End Region


#Region "Tool Methods"

    ''' <summary>
    ''' Dispenses an item from stock for a named tool, then resets that tool's cycleUsed count to
    ''' zero. The tool must exist in MITOOL. The dispense goes through DispenseItem with
    ''' Autobuild.AsSet and is not reversed. The reset happens only after the dispense succeeds, so
    ''' a failed dispense leaves the cycle count as it was.
    ''' </summary>
    Public Function DispenseTool(
        ByVal toolName As String, ByVal itemNo As String, ByVal qty As Decimal,
        ByVal location As String, ByVal transactionDate As Date, Optional ByVal comment As String = Nothing,
        Optional ByVal jobNo As String = Nothing, Optional ByVal binNo As String = Nothing,
        Optional ByVal slInfoList As List(Of SLTInfo) = Nothing) As TransactionResult


        ClearErrors()
        ' Assigned only by DispenseItem and returned only after that assignment.
        Dim DispenseResult As TransactionResult

        Dim SavedLoggedOnStatus As Boolean = False
        If Not loggedOn Then
            If Not Logon(False) Then
                Return TransactionResult.HasErrors
            End If
            SavedLoggedOnStatus = True
        End If
        Dim errMsg As String
        ' The PPT license and the tool permission are both checked before the Try block is
        ' entered.
        errMsg = IxviLor.ClientGlobals.MIPermissions.CheckLicense2(gLicenseTypes.ShopFloor)
        If errMsg IsNot Nothing Then
            AddError(errMsg)
            Return TransactionResult.HasErrors
        End If

        errMsg = IxviLor.ClientGlobals.MIPermissions.CheckPermission2(IxviLor.Globals.gPermissions.PostShopFloorOps)
        If errMsg IsNot Nothing Then
            AddError(errMsg)
            Return TransactionResult.HasErrors
        End If

        Try
            Using src As New IxviLor.Client.MISourceComponent.MISourceComponent
                Dim list As New IxviLor.Client.MISourceComponent.MyStructureClass
                ' The read list targets MITOOL alone; the filter below picks the tool by id.
                list.TableName = "MITOOL"
                list.IsReadOnly = True
                ' One row is enough: it proves the tool exists, and it is the row whose cycle
                ' count is reset.
                list.PageSize = 1
                list.ImplicitList = ""
                ' Single quotes in the tool name are doubled before it enters the filter. For
                ' example, A'1 becomes toolId = 'A''1'.
                list.TableFilter = String.Format("toolId = '{0}'", Replace(toolName, "'", "''"))
                src.ListCollection.Add(list)
                ' Builds the dataset from the list just added, which reads the MITOOL row.
                src.CreateDataSet(False, False)
                ConvertErrors(src.ErrorTable)
                If CheckForErrors() Then Return TransactionResult.HasErrors
                ' An empty result means there is no tool with that id, and the dispense is never
                ' attempted.
                If src.DS.Tables("MITOOL").Rows.Count = 0 Then
                    AddError(String.Format("Tool {0} not found!", toolName))
                    Return TransactionResult.HasErrors
                End If
                ' Build an item Here
                DispenseResult = DispenseItem(itemNo, qty, location, transactionDate, DispenseFromUsage.Stock, False, comment, Autobuild.AsSet, jobNo, binNo, slInfoList)
                ' A failed dispense returns its result before the cycle reset.
                If DispenseResult = TransactionResult.HasErrors Then Return DispenseResult

                ' Reset the cycle 
                src.DS.Tables("MITOOL").Rows(0)("cycleUsed") = 0
                ' Writes the cycle reset. Its errors are converted here but checked only after the
                ' Using block has disposed the component.
                src.Update()
                ConvertErrors(src.ErrorTable)
            End Using
            ' Update errors override a successful dispense result.
            If CheckForErrors() Then
                Return TransactionResult.HasErrors
            End If
            Return DispenseResult
        Catch ex As Exception
            AddError(ex.Message)
            Return TransactionResult.HasErrors
        Finally
            ' Logs off only if this call did the logon.
            If SavedLoggedOnStatus Then
                DoLogoff()
            End If
        End Try
    End Function

#End Region

#Region "MO Operations"

    ''' <summary>
    ''' Attempts to start an operation, and creates an empty XMOPC row which can be added to.
    ''' </summary>
    ''' <param name="moId"></param>
    ''' <param name="opName"></param>
    ''' <param name="qty"></param>
    ''' <param name="transactionDate"></param>
    ''' <param name="comment"></param>
    ''' <param name="autobuildOverride"></param>
    ''' <param name="slInfoList"></param>
    ''' <returns></returns>
    ''' <remarks>This will not create any sub-lines below the parent START line, even if such sub lines are required. You must check the SUBLN flag on the result to see if these are required, and then add them yourself as START SUBLINEs.
    ''' For example, if your instance has the Lot Parent Policy of Lot Controls Parent Item Inventory and you do a START, MI Core will create sub-lines COMPONENT and INVMOVE only. In this case the consumed lot will get ALL the inventory reduced. However if your instance is set to the Lot Parent Policy Lot Satisfies Parent Allocation, then for the Start parent transaction MI Core looks for COMPONENT, ENDPROD, and INVMOVE sub-lines.</remarks>
    Public Function StartMOOperation(ByVal moId As String, ByVal opName As String, ByVal qty As Decimal, ByVal transactionDate As Date,
                                     Optional ByVal comment As String = Nothing, Optional ByVal autobuildOverride As Autobuild = Autobuild.AsSet,
                                     Optional ByVal slInfoList As List(Of SLTInfo) = Nothing) As TransactionResult
        ' A start sends no runtime, item or bin. The public Autobuild value is converted to the
        ' internal gAutoBuild before forwarding.
        Return PerformMOShopOperation(moId, opName, ShopOperationTypes.Start, qty, transactionDate, 0, Nothing, comment, ConversionUtilities.ConvertToInternalAutobuild(autobuildOverride), slInfoList, Nothing)
    End Function

    ''' <summary>
    ''' Attempts to start an operation, and creates an empty XWOPC row which can be added to.
    ''' </summary>
    ''' <param name="WorkOrderId"></param>
    ''' <param name="WorkOrderLine"></param>
    ''' <param name="opName"></param>
    ''' <param name="qty"></param>
    ''' <param name="transactionDate"></param>
    ''' <param name="comment"></param>
    ''' <param name="autobuildOverride"></param>
    ''' <param name="slInfoList"></param>
    ''' <returns></returns>
    ''' <remarks>This will not create any sub-lines below the parent START line, even if such sub lines are required. You must check the SUBLN flag on the result to see if these are required, and then add them yourself as START SUBLINEs.
    ''' For example, if your instance has the Lot Parent Policy of Lot Controls Parent Item Inventory and you do a START, MI Core will create sub-lines COMPONENT and INVMOVE only. In this case the consumed lot will get ALL the inventory reduced. However if your instance is set to the Lot Parent Policy Lot Satisfies Parent Allocation, then for the Start parent transaction MI Core looks for COMPONENT, ENDPROD, and INVMOVE sub-lines.</remarks>
    Public Function StartWorkOrderOperation(ByVal WorkOrderId As String, ByVal WorkOrderLine As Integer, ByVal opName As String, ByVal qty As Decimal, ByVal transactionDate As Date,
                                     Optional ByVal comment As String = Nothing, Optional ByVal autobuildOverride As Autobuild = Autobuild.AsSet,
                                     Optional ByVal slInfoList As List(Of SLTInfo) = Nothing) As TransactionResult
        ' Same as StartMOOperation, but addressed by work order id and line through
        ' PerformWOShopOperation.
        Return PerformWOShopOperation(WorkOrderId, WorkOrderLine, opName, ShopOperationTypes.Start, qty, transactionDate, 0, Nothing, comment, ConversionUtilities.ConvertToInternalAutobuild(autobuildOverride), slInfoList, Nothing)
    End Function

    ''' <summary>
    ''' Complete an operation, und creates an empty XMOPC line which can be added to
    ''' </summary>
    ''' <param name="moId"></param>
    ''' <param name="opName"></param>
    ''' <param name="qty"></param>
    ''' <param name="transactionDate"></param>
    ''' <param name="runtimeMinutes"></param>
    ''' <param name="comment"></param>
    ''' <param name="autobuildOverride"></param>
    ''' <param name="slInfoList"></param>
    ''' <param name="binNo">The Item must either specify a bin number or will be built based on First Available in the Receipt Bin Method, requested location, and material type.</param>
    ''' <returns></returns>
    ''' <remarks>When the Item's Track Build Location in Stock flag is enabled and this field is not specified then for Trigger Item Built and Trigger and Deduct Items Built the system will build inventory to the first defined build location and will NOT build to Input Only materials (such as coolant), to Tool locations, to Internal Order items, or to Supplier locations. For the Build Item Without Triggers transaction, the system will build to First Available.</remarks>
    Public Function CompleteMOOperation(ByVal moId As String, ByVal opName As String, ByVal qty As Decimal, ByVal transactionDate As Date,
                                        Optional ByVal runtimeMinutes As Decimal = 0, Optional ByVal comment As String = Nothing,
                                        Optional ByVal autobuildOverride As Autobuild = Autobuild.AsSet, Optional ByVal slInfoList As List(Of SLTInfo) = Nothing,
                                        Optional ByVal binNo As String = Nothing) As TransactionResult
        ' Complete forwards runtimeMinutes as the runtime and is the only MO operation besides
        ' component scrap that passes a bin.
        Return PerformMOShopOperation(moId, opName, ShopOperationTypes.Complete, qty, transactionDate, runtimeMinutes, Nothing, comment, ConversionUtilities.ConvertToInternalAutobuild(autobuildOverride), slInfoList, binNo)
    End Function

    ''' <summary>
    ''' Complete an operation, und creates an empty XWOPC line which can be added to
    ''' </summary>
    ''' <param name="WorkOrderId"></param>
    ''' <param name="WorkOrderLine"></param>
    ''' <param name="opName"></param>
    ''' <param name="qty"></param>
    ''' <param name="transactionDate"></param>
    ''' <param name="runtimeMinutes"></param>
    ''' <param name="comment"></param>
    ''' <param name="autobuildOverride"></param>
    ''' <param name="slInfoList"></param>
    ''' <returns></returns>
    ''' <remarks>When the Item's Track Build Location in Stock flag is enabled and this field is not specified then for Trigger Item Built and Trigger and Deduct Items Built the system will build inventory to the first defined build location and will NOT build to Input Only materials (such as coolant), to Tool locations, to Internal Order items, or to Supplier locations. For the Build Item Without Triggers transaction, the system will build to First Available.</remarks>
    Public Function CompleteWorkOrderOperation(ByVal WorkOrderId As String, ByVal WorkOrderLine As Integer, ByVal opName As String, ByVal qty As Decimal, ByVal transactionDate As Date,
                                        Optional ByVal runtimeMinutes As Decimal = 0, Optional ByVal comment As String = Nothing,
                                        Optional ByVal autobuildOverride As Autobuild = Autobuild.AsSet, Optional ByVal slInfoList As List(Of SLTInfo) = Nothing) As TransactionResult
        ' Unlike the MO variant, the bin argument is always Nothing, because this signature has no
        ' binNo.
        Return PerformWOShopOperation(WorkOrderId, WorkOrderLine, opName, ShopOperationTypes.Complete, qty, transactionDate, runtimeMinutes, Nothing, comment, ConversionUtilities.ConvertToInternalAutobuild(autobuildOverride), slInfoList, Nothing)
    End Function

    ''' <summary>
    ''' Log an operation's time, und creates an empty XMOPC which can be added to
    ''' </summary>
    ''' <param name="moId"></param>
    ''' <param name="opName"></param>
    ''' <param name="transactionDate"></param>
    ''' <param name="comment"></param>
    ''' <returns></returns>
    Public Function LogMOOperationTime(ByVal moId As String, ByVal opName As String, ByVal transactionDate As Date, runtimeMinutes As Decimal, Optional ByVal comment As String = Nothing) As TransactionResult
        ' Time logging forwards quantity 0 and autobuild Off, with no item, serial/lot list or
        ' bin. runtimeMinutes is the value being logged.
        Return PerformMOShopOperation(moId, opName, ShopOperationTypes.LogTime, 0.0, transactionDate, runtimeMinutes, Nothing, comment, gAutoBuild.NEVER, Nothing, Nothing)
    End Function

    ''' <summary>
    ''' Log an operation's time, und creates an empty XWOPC which can be added to
    ''' </summary>
    ''' <param name="WorkOrderId"></param>
    ''' <param name="WorkOrderLine"></param>
    ''' <param name="opName"></param>
    ''' <param name="transactionDate"></param>
    ''' <param name="comment"></param>
    ''' <returns></returns>
    Public Function LogWorkOrderOperationTime(ByVal WorkOrderId As String, ByVal WorkOrderLine As Integer, ByVal opName As String, runtimeMinutes As Decimal, ByVal transactionDate As Date, Optional ByVal comment As String = Nothing) As TransactionResult
        ' runtimeMinutes comes before transactionDate in this signature, the reverse of
        ' LogMOOperationTime.
        Return PerformWOShopOperation(WorkOrderId, WorkOrderLine, opName, ShopOperationTypes.LogTime, 0.0, transactionDate, runtimeMinutes, Nothing, comment, gAutoBuild.NEVER, Nothing, Nothing)
    End Function

    ''' <summary>
    ''' Log an operation's labor, und creates an empty XMOPC which can be added to
    ''' </summary>
    ''' <param name="moId"></param>
    ''' <param name="opName"></param>
    ''' <param name="laborItem"></param>
    ''' <param name="qty"></param>
    ''' <param name="transactionDate"></param>
    ''' <param name="runtime"></param>
    ''' <param name="comment"></param>
    ''' <returns></returns>
    Public Function LogMOOperationLabor(ByVal moId As String, ByVal opName As String, ByVal laborItem As String, ByVal qty As Decimal, ByVal transactionDate As Date, runtime As Decimal, Optional ByVal comment As String = Nothing) As TransactionResult
        ' The labor item goes into the item argument, the same slot ScrapMOOperationComponent uses
        ' for the component item.
        Return PerformMOShopOperation(moId, opName, ShopOperationTypes.LogLabor, qty, transactionDate, runtime, laborItem, comment, gAutoBuild.NEVER, Nothing, Nothing)
    End Function

    ''' <summary>
    ''' Log an operation's Labor, und creates an empty XWOPC which can be added to
    ''' </summary>
    ''' <param name="WorkOrderId"></param>
    ''' <param name="WorkOrderLine"></param>
    ''' <param name="opName"></param>
    ''' <param name="laborItem"></param>
    ''' <param name="qty"></param>
    ''' <param name="transactionDate"></param>
    ''' <param name="comment"></param>
    ''' <returns></returns>
    Public Function LogWorkOrderOperationLabor(ByVal WorkOrderId As String, ByVal WorkOrderLine As Integer, ByVal opName As String, ByVal laborItem As String, ByVal qty As Decimal, ByVal transactionDate As Date, Optional ByVal runTime As Decimal = 0.0, Optional ByVal comment As String = Nothing) As TransactionResult
        ' runTime is optional here with a default of 0, while the MO variant requires it.
        Return PerformWOShopOperation(WorkOrderId, WorkOrderLine, opName, ShopOperationTypes.LogLabor, qty, transactionDate, runTime, laborItem, comment, gAutoBuild.NEVER, Nothing, Nothing)
    End Function

    ''' <summary>
    ''' Attempts to scrap the operation assembly, and creates an empty XMOPC row which can be added to.
    ''' </summary>
    ''' <param name="moId"></param>
    ''' <param name="opName"></param>
    ''' <param name="qty"></param>
    ''' <param name="transactionDate"></param>
    ''' <param name="comment"></param>
    ''' <param name="slInfoList"></param>
    ''' <returns></returns>
    Public Function ScrapMOOperationAssembly(ByVal moId As String, ByVal opName As String, ByVal qty As Decimal, ByVal transactionDate As Date,
                                     Optional ByVal comment As String = Nothing,
                                     Optional ByVal slInfoList As List(Of SLTInfo) = Nothing) As TransactionResult
        ' Assembly scrap always forwards autobuild Off, with no runtime, item or bin.
        Return PerformMOShopOperation(moId, opName, ShopOperationTypes.ScrapAssembly, qty, transactionDate, 0, Nothing, comment, gAutoBuild.NEVER, slInfoList, Nothing)
    End Function

    ''' <summary>
    ''' Attempts to scrap the operation assembly, and creates an empty XWOPC row which can be added to.
    ''' </summary>
    ''' <param name="WorkOrderId"></param>
    ''' <param name="WorkOrderLine"></param>
    ''' <param name="opName"></param>
    ''' <param name="qty"></param>
    ''' <param name="transactionDate"></param>
    ''' <param name="comment"></param>
    ''' <param name="slInfoList"></param>
    ''' <returns></returns>
    Public Function ScrapWorkOrderOperationAssembly(ByVal WorkOrderId As String, ByVal WorkOrderLine As Integer, ByVal opName As String, ByVal qty As Decimal, ByVal transactionDate As Date,
                                     Optional ByVal comment As String = Nothing,
                                     Optional ByVal slInfoList As List(Of SLTInfo) = Nothing) As TransactionResult
        ' Work order counterpart of assembly scrap, with the same fixed values.
        Return PerformWOShopOperation(WorkOrderId, WorkOrderLine, opName, ShopOperationTypes.ScrapAssembly, qty, transactionDate, 0, Nothing, comment, gAutoBuild.NEVER, slInfoList, Nothing)
    End Function

    ''' <summary>
    ''' Attempts to scrap the operation component, and creates an empty XMOPC row which can be added to.
    ''' </summary>
    ''' <param name="moId"></param>
    ''' <param name="opName"></param>
    ''' <param name="itemNo"></param>
    ''' <param name="qty"></param>
    ''' <param name="transactionDate"></param>
    ''' <param name="binNo"></param>
    ''' <param name="comment"></param>
    ''' <param name="slInfoList"></param>
    ''' <returns></returns>
    Public Function ScrapMOOperationComponent(ByVal moId As String, ByVal opName As String, ByVal itemNo As String, ByVal qty As Decimal, ByVal transactionDate As Date,
                                     Optional ByVal binNo As String = Nothing, Optional ByVal comment As String = Nothing,
                                     Optional ByVal slInfoList As List(Of SLTInfo) = Nothing) As TransactionResult
        ' The component item and bin are forwarded. Runtime is always 0 and autobuild is Off.
        Return PerformMOShopOperation(moId, opName, ShopOperationTypes.ScrapComponent, qty, transactionDate, 0, itemNo, comment, gAutoBuild.NEVER, slInfoList, binNo)
    End Function

    ''' <summary>
    ''' Attempts to scrap the operation component, and creates an empty XWOPC row which can be added to.
    ''' </summary>
    ''' <param name="WorkOrderId"></param>
    ''' <param name="WorkOrderLine"></param>
    ''' <param name="opName"></param>
    ''' <param name="itemNo"></param>
    ''' <param name="qty"></param>
    ''' <param name="transactionDate"></param>
    ''' <param name="comment"></param>
    ''' <param name="binNo"></param>
    ''' <param name="slInfoList"></param>
    ''' <returns></returns>
    Public Function ScrapWorkOrderOperationComponent(ByVal WorkOrderId As String, ByVal WorkOrderLine As Integer, ByVal opName As String, ByVal itemNo As String, ByVal qty As Decimal, ByVal transactionDate As Date,
                                     Optional ByVal comment As String = Nothing, Optional ByVal binNo As String = Nothing,
                                     Optional ByVal slInfoList As List(Of SLTInfo) = Nothing) As TransactionResult
        ' Here comment comes before binNo in the signature, the reverse of
        ' ScrapMOOperationComponent.
        Return PerformWOShopOperation(WorkOrderId, WorkOrderLine, opName, ShopOperationTypes.ScrapComponent, qty, transactionDate, 0, itemNo, comment, gAutoBuild.NEVER, slInfoList, binNo)
    End Function

#End Region


#Region "Helper functions"

    ''' <summary>
    ''' Unhooks the user config save handler and then logs the connection off. Every method that
    ''' logged on for itself calls this from its Finally block. When there is no connection, only
    ''' the handler is removed.
    ''' </summary>
    Private Sub DoLogoff()
        RemoveHandler IxviLor.ClientGlobals.MIConfigManager.SaveUserConfigTrigger, AddressOf saveUserConfig
        If connection IsNot Nothing Then connection.DoLogoff()
    End Sub

    ''' <summary>
    ''' Assumes that itemList has at least 2 items, and that the first item is the parent item
    ''' </summary>
    ''' <param name="itemList"></param>
    ''' <remarks></remarks>
    Private Sub SetParentTrackType(itemList As List(Of ItemInfo))
        ' Nothing changes unless there are at least two items and the first is the parent. For
        ' example, with [P parent, A whose parent is P, B whose parent is Q], A.parentItemTrack
        ' becomes P's itemTrack and B is untouched.
        If itemList.Count > 1 AndAlso itemList(0).isParentItem Then
            Dim parentItemNo As String = itemList(0).itemId
            Dim parentTrackType As ItemTracking = itemList(0).itemTrack
            ' Matches each item whose parentItemId equals the first item's itemId, so the first
            ' item itself is updated if its parentItemId equals its own id.
            For Each item In itemList
                If item.parentItemId = parentItemNo Then
                    item.parentItemTrack = parentTrackType
                End If
            Next
        End If
    End Sub


    ''' <summary>
    ''' Added to prevent the "table already processing" error
    ''' </summary>
    ''' <param name="sourceComponent"></param>
    ''' <param name="tableName"></param>
    ''' <param name="processTitle"></param>
    ''' <param name="sleepIntervalMilliseconds"></param>
    ''' <remarks></remarks>
    Private Sub ProcessTableAndWait(
        ByVal sourceComponent As MISourceComponent, ByVal tableName As String,
        ByVal processTitle As String, Optional ByVal sleepIntervalMilliseconds As Integer = 100)
        ' Starts processing without waiting; the loop below polls until processing finishes.
        sourceComponent.ProcessTable(tableName, 0, False, False, Nothing)
        ' For example, the default 100 ms becomes 300 ms between polls.
        If IxviLor.ClientGlobals.MIUtils.SessionIsConnectedToAzure Then sleepIntervalMilliseconds *= 3 ' Account for the poor Azure performance.
        ' There is no timeout: the loop waits as long as ProcessResult reads Incomplete. The
        ' result is not inspected here, so callers convert the component's ErrorTable afterwards.
        Using processCheck = New ProcessCheck(sourceComponent, processTitle, "", 100, True)
            While processCheck.ProcessResult = ProcessCheck.ProcessResultType.Incomplete
                Threading.Thread.Sleep(sleepIntervalMilliseconds)
            End While
        End Using
    End Sub


    ''' <summary>
    ''' Checks results of an API directly calling XCHK for possible Lot selections or multiple bins, returning empty list if none exist
    ''' </summary>
    ''' <param name="transType"></param>
    ''' <param name="itemNo"></param>
    ''' <param name="bomRev"></param>
    ''' <param name="qty"></param>
    ''' <param name="location"></param>
    ''' <param name="binNo"></param>
    ''' <param name="reverse"></param>
    ''' <param name="autobuildOverride"></param>
    ''' <param name="toLocation"></param>
    ''' <param name="toBinNo"></param>
    ''' <param name="salesItem">Used to map the Sales Item if the usage line has a sales item specified instead of using the default from the Item record</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CheckDirectTransactionRequirements(
        ByVal transType As IxviLor.Globals.gTransTypes, ByVal itemNo As String, ByVal bomRev As String, ByVal qty As Decimal, ByVal location As String,
        Optional ByVal binNo As String = Nothing, Optional ByVal reverse As Boolean = False,
        Optional ByVal autobuildOverride As IxviLor.Globals.gAutoBuild = gAutoBuild.NEVER, Optional ByVal toLocation As String = Nothing, Optional ByVal toBinNo As String = Nothing, Optional ByVal salesItem As String = Nothing, Optional ByVal jobId As String = Nothing) As List(Of ItemInfo)
        ' Returns Nothing, not an empty list, on any logon, gate, permission, flush or processing
        ' failure, so callers must test for Nothing. Otherwise the list comes from
        ' ProcessPreviewResults.
        ClearErrors()
        ' True only if this call did the logon, so the Finally block logs off only that session.
        Dim SavedLoggedOnStatus As Boolean = False
        If Not loggedOn Then
            If Not Logon(False) Then
                Return Nothing
            End If
            SavedLoggedOnStatus = True
        End If

        ' Get format masks for next call to get record check new FLD and get the correct item, loc, and bin numbers based on formatting, and call prevent most problems
        ' If user enters "1" for an item and has leading zeroes turned on then this call will fix it.
        itemNo = GetFormattedStringFromFieldMask("MIXCHK", "itemId", itemNo, False)
        ' Location, bin, destination location, destination bin and job are each normalized with
        ' their own MIXCHK field mask. The optional ones are normalized only when supplied.
        location = GetFormattedStringFromFieldMask("MIXCHK", "locId", location, False)
        If binNo IsNot Nothing Then binNo = GetFormattedStringFromFieldMask("MIXCHK", "binId", binNo, False)
        If toLocation IsNot Nothing Then toLocation = GetFormattedStringFromFieldMask("MIXCHK", "xvarToLoc", toLocation, False)
        If toBinNo IsNot Nothing Then toBinNo = GetFormattedStringFromFieldMask("MIXCHK", "xvarBinId", toBinNo, False)
        If jobId IsNot Nothing Then jobId = GetFormattedStringFromFieldMask("MIXCHK", "jobId", jobId, False)

        ' Only the accounting interface transfer type needs the sales gate; other transaction
        ' types skip it.
        If transType = IxviLor.Globals.gTransTypes.TransferToAccountingInterface AndAlso Not bCanTransferToSales Then
            AddError(noTransferToSalesMessage)
            Return Nothing
        End If
        Try
            Dim msg As String = IxviLor.ClientGlobals.MIPermissions.CheckPermission2(IxviLor.Globals.gPermissions.StockChkDirect)

            If msg IsNot Nothing Then
                AddError(msg)
                Return Nothing
            End If
            ' Ensures srcXCHK exists before its MIXCHK row 0 is filled.
            EnsureSrcXCHK()
            With srcXCHK
                Dim tableName As String = "MIXCHK"
                ' Row 0 is reused. Item, location, date, override, modes, type, direction and qty
                ' are written on every call. The other columns are written only when supplied.
                Dim row As DataRow = .DS.Tables(tableName).Rows(0)
                row("itemId") = itemNo ' itemNo should be sufficient, get any FLD formats from formatting with FLDLOC here
                If bomRev IsNot Nothing Then row("revId") = bomRev ' if passed, revId will be use on the XMOITM to find the Component line
                row("locId") = location
                If toLocation IsNot Nothing Then row("xvarToLoc") = toLocation
                If jobId IsNot Nothing Then row("jobId") = jobId
                ' The preview always uses today's date; this method has no date parameter.
                row("date") = MIGlobalUtils.ConvertToISODateString(Date.Today, True)
                row("ovride") = autobuildOverride
                row("mode") = gMIXCHKMode.Preview
                ' Mode and dbMode are both preview values. Unlike TransferMOToSales, no finalize
                ' or abort step follows in this method.
                row("dbMode") = gMIXCHKDBMode.PreviewDTandAddSLTinfo
                row("type") = transType
                ' reverse is written as the inverse direction flag, the same column
                ' TransferMOToSales uses.
                row("inverseDir") = reverse
                row("qty") = qty
                ' The item-keyed flush runs before the sales item mapping below reads
                ' itemId@MIITEM>sales.
                .FlushDT(tableName, "itemId", row)
                ConvertErrors(.ErrorTable)
                If CheckForErrors() Then Return Nothing
                ' For transfers to the accounting interface, the sales item comes from the caller,
                ' or else from the item's own sales column, as in TransferMOToSales.
                If transType = IxviLor.Globals.gTransTypes.TransferToAccountingInterface Then
                    If salesItem Is Nothing Then
                        row("xvarICId") = row("itemId@MIITEM>sales")
                    Else
                        row("xvarICId") = salesItem
                    End If
                End If
                ' Bins are written after the item flush and are sent by the second, unkeyed flush.
                If binNo IsNot Nothing Then row("binId") = binNo
                If toBinNo IsNot Nothing Then row("xvarBinId") = toBinNo
                ConvertErrors(.ErrorTable)
                If CheckForErrors() Then Return Nothing
                .FlushDT(tableName, Nothing, row)
                ConvertErrors(.ErrorTable)
                If CheckForErrors() Then Return Nothing
                ' Processes the row and waits before the preview results are read.
                ProcessTableAndWait(srcXCHK, tableName, "Check Direct Transaction Requirements", 100)
                ConvertErrors(.ErrorTable)
                If CheckForErrors() Then Return Nothing
                ' Returns the ItemInfo list that ProcessPreviewResults builds from the processed
                ' srcXCHK component.
                Return ProcessPreviewResults(srcXCHK)
            End With
        Catch ex As Exception
            AddError(ex.Message)
            Return Nothing
        Finally
            ' Logs off only if this call did the logon.
            If SavedLoggedOnStatus Then DoLogoff()
        End Try
    End Function

#End Region

End Class
