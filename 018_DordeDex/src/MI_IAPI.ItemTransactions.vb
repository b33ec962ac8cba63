Option Explicit On

Imports IxviLor.Client.MISourceComponent
Imports IxviLor.TblDefManager
Imports IxviLor.ClientGlobals
Imports System.Data.OleDb
Imports CalmeRia

Partial Public Class MI_IAPI

  

    ''' <summary>
    ''' Checks a physical-count entry without posting it. Logs on if needed, formats the keys to
    ''' their field masks, confirms the batch and item exist and allows a bin only for StockOnly
    ''' entries. Returns an ItemInfo built from the item row, or Nothing with the reason added
    ''' through AddError.
    ''' </summary>
    Public Function CheckRecordPhysicalInventory(ByVal batchId As String, _
                                                 ByVal itemNo As String, _
                                                 ByVal location As String, _
                                                 ByVal entryType As PhysicalInventoryEntryType, _
                                                 Optional ByVal binNo As String = Nothing) As ItemInfo

        Dim thItemInfo As ItemInfo = Nothing

        ' Clears errors from any earlier call, so the CheckForErrors calls below react only to
        ' this call.
        ClearErrors()

        Dim bLogonOK As Boolean = False


        ' Logs on only when no session exists. bLogonOK records that this call opened the session,
        ' so the Finally block logs off only sessions it started. A failed logon returns before
        ' the Try, so no logoff is attempted.
        If Not loggedOn Then
            If Not Logon(False) Then
                Return Nothing
            Else
                bLogonOK = True
            End If
        End If

        ' srcPIB must exist before it is aliased; every read below goes into its DS.
        EnsureSrcPIB()

        Dim batch As MISourceComponent = srcPIB

        ' Each key is reformatted to its table's field mask before lookup, so callers may pass
        ' unpadded values. The formatted itemNo and location are the ones copied into the returned
        ' ItemInfo.
        batchId = GetFormattedStringFromFieldMask("MIPIBH", "batchId", batchId)
        itemNo = GetFormattedStringFromFieldMask("MIITEM", "itemId", itemNo)
        location = GetFormattedStringFromFieldMask("MIDLOC", "locId", location)

        ' The MIPIBH key is userId, batchId, 0, so a batch id that belongs to another user is
        ' reported as not found.
        Try
            ' check for batch and get it's ID

            batch.ReadOne("MIPIBH", New Object() {connection.userId, batchId, 0})

            ' Component errors are copied into this object's error list first, so a failed read
            ' returns before the row count is inspected.
            ConvertErrors(batch.ErrorTable)
            If CheckForErrors() Then
                Return Nothing
            End If

            ' A read that succeeds but finds nothing leaves the table empty, and that is how a
            ' missing batch is detected.
            If batch.DS.Tables("MIPIBH").Rows.Count = 0 Then
                AddError("Batch " & batchId & " not found!")
                Return Nothing
            End If

            ' An unknown item likewise shows up as zero MIITEM rows.
            batch.ReadOne("MIITEM", New Object() {itemNo})
            If batch.DS.Tables("MIITEM").Rows.Count = 0 Then
                AddError("Specified Item No. does not exist!")
                Return Nothing
            End If

            Dim itemRow As DataRow = batch.DS.Tables("MIITEM").Rows(0)

            ' The bin rule is checked only after the batch and item are found, so an entry that is
            ' wrong in both ways reports the missing item first.
            If entryType <> PhysicalInventoryEntryType.StockOnly AndAlso Not binNo Is Nothing Then

                AddError("Can only specifiy a Bin No. for Stock Only type Physical Inventory entry!")
                Return Nothing

            End If

            ' isParentItem is always True on this path. needsSLAssignment is set only when the
            ' item's tracking converts to something other than ItemTracking.None, which tells the
            ' caller that serial/lot data is needed.
            thItemInfo = New ItemInfo
            thItemInfo.itemId = itemNo
            thItemInfo.isParentItem = True
            thItemInfo.description = ConvertToString(itemRow("descr"))
            thItemInfo.itemType = ConvertToInternalItemType(itemRow("type"))
            thItemInfo.itemTrack = ConvertToExternalItemTracking(itemRow("track"))

            If thItemInfo.itemTrack <> ItemTracking.None Then
                thItemInfo.needsSLAssignment = True
            End If
            thItemInfo.location = location

            Return thItemInfo

        Catch ex As Exception

            AddError(ex.Message)

            Return Nothing

        Finally
            ' Runs on every exit from the Try, including the early Return Nothing paths and the
            ' Catch.
            If bLogonOK Then
                DoLogoff()
            End If

        End Try

    End Function

    ''' <summary>
    ''' Validates a tool dispense. Logs on if needed, requires the tools license and view-tools
    ''' permission, confirms the tool id exists in MITOOL, then delegates the item, quantity,
    ''' location and bin checks to CheckDispenseItemRequirements. Returns the first ItemInfo that
    ''' method yields, or Nothing.
    ''' </summary>
    Public Function CheckDispenseToolRequirements(ByVal toolName As String, _
                                 ByVal itemNo As String, _
                                 ByVal qty As Decimal, _
                                 ByVal location As String, _
                                 Optional ByVal binNo As String = Nothing) As ItemInfo

        ClearErrors()

        Dim bLogonOK As Boolean = False

        If Not loggedOn Then
            If Not Logon(False) Then
                Return Nothing
            Else
                bLogonOK = True
            End If
        End If

        ' Check permissions

        Dim msg As String = MIPermissions.CheckLicense2(gLicenseTypes.ShopFloor)
        ' CheckLicense2 and CheckPermission2 return a message when the check fails and Nothing
        ' when it passes, so any non-Nothing result ends the call.
        If Not msg Is Nothing Then
            AddError(msg)
            Return Nothing
        End If

        msg = MIPermissions.CheckPermission2(IxviLor.Globals.gPermissions.ToolsInquiry)
        If Not msg Is Nothing Then
            AddError(msg)
            Return Nothing
        End If

        Try

            ' make sure tool exists

            Using tool As New MISourceComponent

                ' Describes a read-only, one-row listing of MITOOL filtered by tool id. One row is
                ' enough to prove the tool exists.
                Dim tblInfo As New MyStructureClass

                ' A Nothing name becomes an empty string, and each single quote is doubled so the
                ' name cannot close the filter literal early: A'B becomes toolId = 'A''B'.
                Dim filterToolName As String = If(toolName, String.Empty).Replace("'", "''")

                tblInfo.TableName = "MITOOL"
                tblInfo.IsReadOnly = True
                tblInfo.PageSize = 1
                tblInfo.ImplicitList = ""
                tblInfo.TableFilter = $"toolId = '{filterToolName}'"

                ' CreateDataSet fills tool.DS from the entries in ListCollection, so the listing
                ' must be added first.
                tool.ListCollection.Add(tblInfo)

                tool.CreateDataSet()

                ConvertErrors(tool.ErrorTable)
                If CheckForErrors() Then
                    Return Nothing
                End If

                ' No matching row means no such tool. Leaving the Using block here still disposes
                ' the component.
                If tool.DS.Tables("MITOOL").Rows.Count = 0 Then
                    AddError($"Tool {toolName} not found!")
                    Return Nothing
                End If

            End Using

            ' check if we can disopense the item
            Dim itemInfoList As List(Of ItemInfo) = CheckDispenseItemRequirements(itemNo, qty, location, binNo)

            ' A Nothing or empty list is treated as failure. Only the first element is returned,
            ' even when the list holds more.
            If itemInfoList Is Nothing OrElse itemInfoList.Count = 0 Then
                Return Nothing
            End If

            Return itemInfoList(0)

        Catch ex As Exception

            AddError(ex.Message)

            Return Nothing

        Finally
            ' Logs off only when this call opened the session, on success, failure and exception
            ' alike.
            If bLogonOK Then
                DoLogoff()
            End If
        End Try

    End Function

    ''' <summary>
    ''' Posts a dispense through DoDirectItemTransfer with no BOM revision and no destination
    ''' location. The trans type is ITEM_DISPN unless dispenseFrom is Reserve, which selects
    ''' ITEM_DISP_FROM_RSV.
    ''' </summary>
    Public Function DispenseItem(ByVal itemNo As String, _
                                 ByVal qty As Decimal, _
                                 ByVal location As String, _
                                 ByVal transDate As Date, _
                                 Optional ByVal dispenseFrom As DispenseFromUsage = DispenseFromUsage.Stock, _
                                 Optional ByVal reverse As Boolean = False, _
                                 Optional ByVal comment As String = Nothing, _
                                 Optional ByVal autobuildOverride As Autobuild = Autobuild.AsSet, _
                                 Optional ByVal jobNo As String = Nothing, _
                                 Optional ByVal binNo As String = Nothing, _
                                 Optional ByVal slInfoList As List(Of SLTInfo) = Nothing _
                                    ) As TransactionResult

        Dim iInternalTransType As gTransTypes = gTransTypes.DISPENSE_STK

        If dispenseFrom = DispenseFromUsage.Reserve Then
            iInternalTransType = gTransTypes.DISPENSE_RES
        End If

        ' The public Autobuild value is converted to its internal form before being passed on.
        Return DoDirectItemTransfer(itemNo, Nothing, qty, location, transDate, iInternalTransType, _
                                    Nothing, _
                                    reverse, _
                                    comment, ConvertToInternalAutobuild(autobuildOverride), _
                                    jobNo, _
                                    binNo, _
                                    slInfoList)

    End Function

    ''' <summary>
    ''' Posts an ITEM_SCRAP transaction through DoDirectItemTransfer, with the same argument pattern
    ''' as DispenseItem.
    ''' </summary>
    Public Function ScrapItem(ByVal itemNo As String, _
                                 ByVal qty As Decimal, _
                                 ByVal location As String, _
                                 ByVal transDate As Date, _
                                 Optional ByVal reverse As Boolean = False, _
                                 Optional ByVal comment As String = Nothing, _
                                 Optional ByVal autobuildOverride As Autobuild = Autobuild.AsSet, _
                                 Optional ByVal jobNo As String = Nothing, _
                                 Optional ByVal binNo As String = Nothing, _
                                 Optional ByVal slInfoList As List(Of SLTInfo) = Nothing _
                                    ) As TransactionResult


        Return DoDirectItemTransfer(itemNo, Nothing, qty, location, transDate, gTransTypes.WASTE_STK, _
                                                           Nothing, _
                                                           reverse, _
                                                           comment, ConvertToInternalAutobuild(autobuildOverride), _
                                                           jobNo, _
                                                           binNo, _
                                                           slInfoList)

    End Function

    ''' <summary>
    ''' Bulk allocation always passes gAutoBuild.BUILD_ASK and no serial/lot list; the caller cannot
    ''' override either.
    ''' </summary>
    Public Function AllocateBulkItem(ByVal itemNo As String, _
                                 ByVal qty As Decimal, _
                                 ByVal location As String, _
                                 ByVal transDate As Date, _
                                 Optional ByVal reverse As Boolean = False, _
                                 Optional ByVal comment As String = Nothing, _
                                 Optional ByVal jobNo As String = Nothing, _
                                 Optional ByVal binNo As String = Nothing _
                                    ) As TransactionResult

        Return DoDirectItemTransfer(itemNo, Nothing, qty, location, transDate, gTransTypes.COMMIT_ITEM_STK, Nothing, reverse, comment, gAutoBuild.BUILD_ASK,
                                    jobNo, binNo, Nothing)

    End Function

    ''' <summary>
    ''' Reservation always uses gAutoBuild.BUILD_IF_STOCK and passes no serial/lot list. BinId goes
    ''' in the bin position.
    ''' </summary>
    Public Function ReserveItem(ByVal itemNo As String, _
                             ByVal qty As Decimal, _
                             ByVal location As String, _
                             ByVal transDate As Date, _
                             Optional ByVal reverse As Boolean = False, _
                             Optional ByVal comment As String = Nothing, _
                             Optional ByVal jobNo As String = Nothing, _
                             Optional ByVal BinId As String = Nothing _
                                        ) As TransactionResult


        Return DoDirectItemTransfer(itemNo, Nothing, qty, location, transDate, gTransTypes.RESERVE_ITEM, Nothing, reverse, comment, gAutoBuild.BUILD_IF_STOCK, jobNo, BinId)

    End Function

    ''' <summary>
    ''' Moves stock between locations as an ITEM_XTRN_XFR. Reversal is not offered; reverse is
    ''' always passed as False.
    ''' </summary>
    Public Function MoveItem(ByVal itemNo As String, _
                             ByVal qty As Decimal, _
                             ByVal fromLocation As String, _
                             ByVal toLocation As String, _
                             ByVal transDate As Date, _
                             Optional ByVal comment As String = Nothing, _
                             Optional ByVal jobNo As String = Nothing, _
                             Optional ByVal fromBinNo As String = Nothing,
                             Optional ByVal toBinNo As String = Nothing, _
                             Optional ByVal slInfoList As List(Of SLTInfo) = Nothing) As TransactionResult


        ' fromLocation fills the source location and toLocation the destination argument. toBinNo
        ' is passed last, after slInfoList.
        Return DoDirectItemTransfer(itemNo, Nothing, qty, fromLocation, transDate, gTransTypes.MOVE_STK, toLocation, False, comment, gAutoBuild.BUILD_IF_STOCK, jobNo, fromBinNo,
                                    slInfoList, toBinNo)

    End Function

    ''' <summary>
    ''' Transfers an item to sales in several stages. It fills the shared MIXCHK row, preprocesses
    ''' it in MODE_SL to get procTbl0 for the accounting reference checks, and posts the inventory
    ''' side in MODE_NORMAL. It then works out the cost, posts the sales side through the accounting
    ''' interface and runs POSTPROC. Last, it stores the bill transaction id and the serial/lot
    ''' data.
    ''' </summary>
    Public Function TransferItemToSales(ByVal itemNo As String, _
                             ByVal salesItem As String, _
                             ByVal qty As Decimal, _
                             ByVal sbmLocation As String, _
                             ByVal salesLocation As String, _
                             ByVal transdate As Date, _
                             Optional ByVal reverse As Boolean = False, _
                             Optional ByVal comment As String = Nothing, _
                             Optional ByVal autobuildOverride As Autobuild = Autobuild.AsSet, _
                             Optional ByVal jobNo As String = Nothing, _
                             Optional ByVal binNo As String = Nothing, _
                             Optional ByVal slInfoList As List(Of SLTInfo) = Nothing) As TransactionResult

        ClearErrors()


        ' check system condition - if we can do this at all, if not - just exit

        Dim thRes As TransactionResult = TransactionResult.HasErrors

        ' True only when this call opened the session; the Finally block uses it to log off.
        Dim bLogonOK As Boolean = False

        If Not loggedOn Then
            If Not Logon(False) Then
                Return TransactionResult.HasErrors
            Else
                bLogonOK = True
            End If
        End If

        ' A user without the autobuild permission has any requested override replaced with
        ' gAutoBuild.BUILD_ASK.
        autobuildOverride = If(MIPermissions.CheckPermission(IxviLor.Globals.gPermissions.StockTransAutoBuild, False), autobuildOverride, gAutoBuild.BUILD_ASK)

        ' Declared outside the Try so the Finally block can test whether the shared component was
        ' ever reached.
        Dim src As MISourceComponent = Nothing

        Try

            Dim msg As String = MIPermissions.CheckPermission2(IxviLor.Globals.gPermissions.StockTransDirect)
            If Not msg Is Nothing Then

                AddError(msg)
                Return TransactionResult.HasErrors

            End If
            ' Checked after the transfer permission, so a user lacking both sees the permission
            ' message.
            If Not bCanTransferToSales Then

                AddError(noTransferToSalesMessage)

                Return TransactionResult.HasErrors

            End If

            ' Validates the serial/lot list, bin and job against system options and permissions
            ' before anything is written to the row.
            If AnyOptionsAndPermissionsErrors(slInfoList, binNo, jobNo) Then
                Return TransactionResult.HasErrors
            End If

            ' Paired with ReleaseOtherThreads in the Finally block, so a return at any later point
            ' still releases.
            WaitForOtherThreads()

            EnsureSrcXCHK()

            src = Me.srcXCHK

            ' Row 0 is the single working row, shared by all stages below.
            Dim rXCHK As DataRow = src.DS.Tables("MIXCHK").Rows(0)
            ' The type is set before the itemId flush, and the flush lets the component fill
            ' fields derived from the item. The read of itemId@MIITEM>sales just below depends on
            ' that flush having run.
            rXCHK("type") = gTransTypes.SALES_ITEM
            rXCHK("itemId") = itemNo
            src.FlushDT("MIXCHK", "itemId", rXCHK)

            ConvertErrors(src.ErrorTable)
            If CheckForErrors() Then
                Return TransactionResult.HasErrors
            End If

            ' With no salesItem given, the item master's sales-item column is used. That value
            ' also goes to the accounting post.
            If salesItem Is Nothing Then
                ' if salesItem is not provided, get it from the item master
                salesItem = ConvertToString(rXCHK("itemId@MIITEM>sales"))
            End If

            ' rely on standard XCHK logic to set default location for sales - for this, mimicking the user flow...
            rXCHK("locId") = sbmLocation
            ' The row stores the date as an ISO-format string, not as a Date.
            rXCHK("date") = MIGlobalUtils.ConvertToISODateString(transdate, True)

            If comment IsNot Nothing Then
                rXCHK.Item("comment") = comment
            End If

            ' Stores the override already downgraded above when the autobuild permission is
            ' missing.
            rXCHK("ovride") = autobuildOverride

            ' jobId gets its own flush so values derived from the job settle before the main
            ' flush. jobId@MIJOBH>jobName is later sent to the accounting interface.
            If jobNo IsNot Nothing Then
                rXCHK("jobId") = jobNo
                src.FlushDT("MIXCHK", "jobId", rXCHK)
                ConvertErrors(src.ErrorTable)

                If CheckForErrors() Then
                    Return TransactionResult.HasErrors
                End If
            End If

            rXCHK("dbMode") = gMIXCHKDBMode.MODE_PREPROC
            rXCHK("inverseDir") = reverse
            rXCHK("qty") = qty

            If binNo IsNot Nothing Then
                rXCHK("binId") = binNo
            End If

            ' Falls back to the item-master column only if salesItem is still Nothing after the
            ' default above.
            If salesItem Is Nothing Then
                rXCHK("xvarICId") = rXCHK("itemId@MIITEM>sales")
            Else
                rXCHK("xvarICId") = salesItem
            End If

            If salesLocation IsNot Nothing Then
                rXCHK("xvarICLoc") = salesLocation
            End If

            ' A flush with no field name pushes the whole row before processing starts.
            src.FlushDT("MIXCHK", Nothing, rXCHK)

            ConvertErrors(src.ErrorTable)
            If CheckForErrors() Then
                Return TransactionResult.HasErrors
            End If

            ' First call preprocessor and see if we are OK. It will default
            ' some stuff and return to us walue. 

            rXCHK("mode") = gMIXCHKMode.MODE_SL
            ' MODE_SL with PREPROC asks the component to validate and default values without
            ' posting. Its output arrives as procTbl0 in ProcDS.
            rXCHK("dbMode") = gMIXCHKDBMode.MODE_PREPROC

            ' A procTbl0 left in DS from an earlier run is removed first, so stale preprocessor
            ' results cannot be merged or read later in this call.
            If src.DS.Tables("procTbl0") IsNot Nothing Then
                src.DS.Tables.Remove("procTbl0")
            End If

            src.ProcessTable("MIXCHK")
            ConvertErrors(src.ErrorTable)
            If CheckForErrors() Then
                Return TransactionResult.HasErrors
            End If

            ' check license and permissions, also early location and accounts reference checks 

            Using acctInterface As MIAccountingInterface = Me.LoadAccountingInterface()

                ' A Nothing interface ends the call with HasErrors. Otherwise the Using block
                ' disposes it on every exit path.
                If acctInterface Is Nothing Then
                    Return TransactionResult.HasErrors
                End If

                With acctInterface
                    ' Sales item and sales location references are checked against the
                    ' preprocessor output before anything is posted.
                    .CheckSalesRefs(src.ProcDS.Tables("procTbl0"))
                    .CheckSalesLocationRefs(src.ProcDS.Tables("procTbl0"))
                End With

                ConvertErrors(acctInterface.errTable)
                If CheckForErrors() Then
                    Return TransactionResult.HasErrors
                End If

                ' A copy of the preprocessor table is merged into DS, so the cost lookup below can
                ' read procTbl0 from DS. The Finally block removes it again.
                src.DS.Merge(src.ProcDS.Tables("procTbl0").Copy)


                rXCHK("mode") = gMIXCHKMode.MODE_NORMAL

                ' Serial/lot entries are stamped with the item id and turned into MISLPRC rows
                ' before normal processing. That table is later sent to the accounting interface
                ' and checked before the serial/lot updates.
                FillInItemID(slInfoList, itemNo)
                CreateSLPRCFromSLInfo(src, slInfoList)

                ConvertErrors(src.ErrorTable)
                If CheckForErrors() Then
                    Return TransactionResult.HasErrors
                End If

                rXCHK("mode") = gMIXCHKMode.MODE_NORMAL
                rXCHK("dbMode") = gMIXCHKDBMode.MODE_NORMAL
                ' Normal mode posts the inventory side and waits for processing to finish.
                ProcessTableAndWait(src, "MIXCHK", "Transfer Item To Sales (MM side)", 100)

                ConvertErrors(src.ErrorTable)
                If CheckForErrors() Then
                    Return TransactionResult.HasErrors
                End If

                ' Row 0 is fetched again after processing, so entry and job values are read from
                ' the current row.
                rXCHK = src.DS.Tables("MIXCHK").Rows(0)

                Dim acctId As String = Nothing
                Dim acctName As String = Nothing

                Dim trueCost As Decimal

                ' If the preprocessor returned a row, its account and cost are used as-is.
                ' Otherwise the item's standard or average unit cost, depending on the costMethod
                ' option, is multiplied by qty: cAvg 2.50 and qty 4 give trueCost 10.00.
                If src.DS.Tables("procTbl0") IsNot Nothing AndAlso src.DS.Tables("procTbl0").Rows.Count > 0 Then

                    acctId = ConvertToString(src.DS.Tables("procTbl0").Rows(0)("acctId"))
                    acctName = ConvertToString(src.DS.Tables("procTbl0").Rows(0)("acctName"))

                    trueCost = ConvertToDecimal(src.DS.Tables("procTbl0").Rows(0)("cost"))

                Else

                    'just transferring, cost is the std/avg cost

                    If ConvertToInternalCostMethod(MIConfigManager.Options("costMethod")) = gCostMethod.STD Then

                        trueCost = ConvertToDecimal(src.DS.Tables("MIITEM").Rows(0)("cStd"))

                    Else

                        trueCost = ConvertToDecimal(src.DS.Tables("MIITEM").Rows(0)("cAvg"))

                    End If

                    trueCost = trueCost * qty

                End If

                ' The inventory entry number goes into the accounting comment, for example
                ' "USERID: u1 ENTRY: 42", so the two sides can be matched.
                Dim iEntry As Integer = ConvertToInteger(rXCHK("entry"))

                Dim txnComment As String = "USERID: " & ConvertToMISession(MISession.getCurrentSession).sUserId & " ENTRY: " & CStr(iEntry)

                ' Passed to the accounting post and later stored with UpdateBillTxnId against this
                ' transaction's log key.
                Dim billTxnId As String = Nothing

                    ' Logs on to accounting only after the inventory side has been processed,
                    ' right before the sales-side post.
                    If Not LogOnToAccountingInterface(acctInterface) Then
                        Return TransactionResult.HasErrors
                    End If

                    ' Posts the sales side with the total cost computed above. The job, job name,
                    ' sales location and serial/lot rows come from the processed row and MISLPRC.
                    acctInterface.TransferItemToSales(salesItem, _
                                                          qty, _
                                                          trueCost, _
                                                          transdate, _
                                                          txnComment, _
                                                          reverse, _
                                                          acctId, _
                                                          acctName, _
                                                          billTxnId, _
                                                          rXCHK("jobId"), _
                                                          rXCHK("jobId@MIJOBH>jobName"), _
                                                          rXCHK("xvarICLoc"), _
                                                          src.DS.Tables("MISLPRC"))

                ConvertErrors(acctInterface.errTable)
                If CheckForErrors() Then
                    Return TransactionResult.HasErrors
                End If

                ' Both entry arguments receive the same entry number, because this transfer
                ' produces one log entry.
                rXCHK = src.DS.Tables("MIXCHK").Rows(0)
                Me.LastTransLogInfo.SetInfo(ConvertToInteger(rXCHK("entry")), ConvertToInteger(rXCHK("entry")), transdate)

              
                ' The result is taken before POSTPROC. The Finally block uses it to decide whether
                ' a posting still needs forcing.
                thRes = CheckTransactionResults(src.DS.Tables("MIXCHK").Rows(0))

                ' POSTPROC finishes the posting on the inventory side now that the accounting post
                ' has succeeded.
                rXCHK.Item("dbMode") = gMIXCHKDBMode.MODE_POSTPROC

                ProcessTableAndWait(src, "MIXCHK", "Transfer Item To Sales (Accounting Interface side)", 100)

                ConvertErrors(src.ErrorTable)
                If CheckForErrors() Then
                    Return TransactionResult.HasErrors
                End If

                ' The log key is date, user and entry, in that order, as taken from
                ' LastTransLogInfo.
                Dim idVals() As Object = {LastTransLogInfo.transactionDate, LastTransLogInfo.userId, LastTransLogInfo.entry1}

                UpdateBillTxnId(idVals, billTxnId)

                If CheckForErrors() Then
                    Return TransactionResult.HasErrors
                End If

                ' Serial/lot data is pushed to the bill only when MISLPRC has rows; a transfer
                ' without tracking skips this whole block.
                If src.DS.Tables("MISLPRC") IsNot Nothing AndAlso src.DS.Tables("MISLPRC").Rows.Count > 0 Then

                    acctInterface.UpdateBillSLTInfo(idVals)

                    ConvertErrors(acctInterface.errTable)
                    If CheckForErrors() Then
                        Return TransactionResult.HasErrors
                    End If

                    If MIConfigManager.GetOptionXML("sltSOSw") = "1" Then
                        ' Update sales order SLT information, but only valid when
                        ' valid SO is available.
                        Dim objsoID As Object = srcXCHK.DS.Tables("MIXCHK").Rows(0)("xvarSOId")
                        ' Sales order serial/lot data is updated only when xvarSOId is non-null
                        ' and non-blank and sales order updates are allowed.
                        If Not IsDBNull(objsoID) AndAlso ConvertToString(objsoID).Trim.Length > 0 AndAlso Me.bCanUpdateSalesOrders Then

                            Dim soid As String = ConvertToString(objsoID)

                            acctInterface.UpdateSOSLTInfo(soid, True)

                            ConvertErrors(acctInterface.errTable)
                            If CheckForErrors() Then
                                Return TransactionResult.HasErrors
                            End If

                        End If

                    End If
                End If
            End Using

        Catch ex As Exception

            AddError(ex.Message)

            thRes = TransactionResult.HasErrors

        Finally

            ' Releases what WaitForOtherThreads took, on every path through the Try.
            ReleaseOtherThreads()

            'Forcing to POSTPROC will post the transaction
            If Not thRes = TransactionResult.HasErrors Then
                ' Forces POSTPROC only when a non-error result was recorded and the row is still
                ' in MODE_NORMAL, meaning the inventory side processed but POSTPROC did not run.
                If Not IsNothing(src) Then
                    Dim DBMode As Integer = ConvertToInternalMIXCHKDBMode(src.DS.Tables("MIXCHK").Rows(0)("dbMode"))
                    If DBMode = gMIXCHKDBMode.MODE_NORMAL Then
                        src.DS.Tables("MIXCHK").Rows(0).Item("dbMode") = gMIXCHKDBMode.MODE_POSTPROC
                        src.ProcessTable("MIXCHK")
                    End If
                End If

            End If

            ' procTbl0 is removed from the shared component, so the next call starts without it.
            If Not src Is Nothing Then
                If Not src.DS.Tables("procTbl0") Is Nothing Then
                    src.DS.Tables.Remove("procTbl0")
                End If
            End If

            If bLogonOK Then
                DoLogoff()
            End If

        End Try

        ' Returns HasErrors unless CheckTransactionResults ran and its value was not replaced by
        ' the Catch block.
        Return thRes

    End Function

    ''' <summary>
    ''' Completes a BOM assembly through DoDirectItemTransfer, passing the revision. FromStock gives
    ''' ASSY_CMPL, FromReserve gives ASSY_CMPL_FROM_RSV and FromWIP gives ASSY_CMPL_FROM_WIP.
    ''' </summary>
    Public Function BuildAssembly(ByVal bomItem As String, _
                                  ByVal bomRev As String, _
                             ByVal qty As Decimal, _
                             ByVal location As String, _
                             ByVal transDate As Date, _
                                  Optional ByVal completeFrom As CompleteStockUsage = CompleteStockUsage.FromStock, _
                             Optional ByVal reverse As Boolean = False, _
                             Optional ByVal comment As String = Nothing, _
                             Optional ByVal autobuildOverride As Autobuild = Autobuild.AsSet, _
                             Optional ByVal jobNo As String = Nothing, _
                             Optional ByVal binNo As String = Nothing, _
                             Optional ByVal slInfoList As List(Of SLTInfo) = Nothing) As TransactionResult

        Dim iTransType As gTransTypes = gTransTypes.BUILD_STK

        If completeFrom = CompleteStockUsage.FromReserve Then
            iTransType = gTransTypes.BUILD_RES
        End If

        If completeFrom = CompleteStockUsage.FromWIP Then
            iTransType = gTransTypes.BUILD_WIP
        End If


        Return DoDirectItemTransfer(bomItem, bomRev, qty, location, transDate, iTransType, _
                                    Nothing, _
                                    reverse, _
                                    comment, ConvertToInternalAutobuild(autobuildOverride), _
                                    jobNo, _
                                    binNo, _
                                    slInfoList)

    End Function

    ''' <summary>
    ''' Allocates an assembly's components. Reserve selects ASSY_ALLOC_FROM_RSV; anything else gives
    ''' ASSY_ALLOC. No bin is passed.
    ''' </summary>
    Public Function AllocateAssemblyComponents(ByVal bomItem As String, _
                                  ByVal bomRev As String, _
                             ByVal qty As Decimal, _
                             ByVal location As String, _
                             ByVal transDate As Date, _
                                               Optional ByVal allocateFrom As DispenseFromUsage = DispenseFromUsage.Stock, _
                             Optional ByVal reverse As Boolean = False, _
                             Optional ByVal comment As String = Nothing, _
                             Optional ByVal autobuildOverride As Autobuild = Autobuild.AsSet, _
                             Optional ByVal jobNo As String = Nothing, _
                             Optional ByVal slInfoList As List(Of SLTInfo) = Nothing) As TransactionResult

        Dim iInternalTransType As gTransTypes = gTransTypes.COMMIT_STK

        If allocateFrom = DispenseFromUsage.Reserve Then
            iInternalTransType = gTransTypes.COMMIT_RES
        End If

        Return DoDirectItemTransfer(bomItem, bomRev, qty, location, transDate, iInternalTransType, _
                                    Nothing, _
                                    reverse, _
                                    comment, ConvertToInternalAutobuild(autobuildOverride), _
                                    jobNo, _
                                    Nothing, _
                                    slInfoList)

    End Function

    ''' <summary>
    ''' Reserves the components of an assembly as ASSY_RSRV. The override is passed as given, with
    ''' no bin or serial/lot list.
    ''' </summary>
    Public Function ReserveAssemblyComponents(ByVal bomItem As String, _
                                  ByVal bomRev As String, _
                             ByVal qty As Decimal, _
                             ByVal location As String, _
                             ByVal transDate As Date, _
                             Optional ByVal reverse As Boolean = False, _
                             Optional ByVal comment As String = Nothing, _
                             Optional ByVal jobNo As String = Nothing, _
                             Optional ByVal autoBuildOverride As Autobuild = Autobuild.AsSet) As TransactionResult

        Return DoDirectItemTransfer(bomItem, bomRev, qty, location, transDate, _
                                                           gTransTypes.ASSY_RSRV, _
                                                           Nothing, _
                                                           reverse, _
                                                           comment, _
                                                           autoBuildOverride, jobNo)
    End Function

    ''' <summary>
    ''' Reserves only the parent assembly (ASSY_RSRV_PARENT_ONLY). Otherwise it matches
    ''' ReserveAssemblyComponents.
    ''' </summary>
    Public Function ReserveAssembly(ByVal bomItem As String, _
                              ByVal bomRev As String, _
                         ByVal qty As Decimal, _
                         ByVal location As String, _
                         ByVal transDate As Date, _
                         Optional ByVal reverse As Boolean = False, _
                         Optional ByVal comment As String = Nothing, _
                        Optional ByVal jobNo As String = Nothing, _
                         Optional ByVal autoBuildOverride As Autobuild = Autobuild.AsSet) As TransactionResult

        Return DoDirectItemTransfer(bomItem, bomRev, qty, location, transDate, _
                                                           gTransTypes.ASSY_RSRV_PARENT_ONLY, _
                                                           Nothing, _
                                                           reverse, _
                                                           comment, _
                                                           autoBuildOverride, jobNo)
    End Function

    ''' <summary>
    ''' Dispenses an assembly's components. reserveFrom Reserve selects ASSY_DISPN_FROM_RSV,
    ''' otherwise ASSY_DISPN. No bin is passed.
    ''' </summary>
    Public Function DispenseAssemblyComponents(ByVal bomItem As String, _
                                  ByVal bomRev As String, _
                             ByVal qty As Decimal, _
                             ByVal location As String, _
                             ByVal transDate As Date, _
                                                   Optional ByVal reserveFrom As DispenseFromUsage = DispenseFromUsage.Stock, _
                             Optional ByVal reverse As Boolean = False, _
                             Optional ByVal comment As String = Nothing, _
                             Optional ByVal autobuildOverride As Autobuild = Autobuild.AsSet, _
                             Optional ByVal jobNo As String = Nothing, _
                             Optional ByVal slInfoList As List(Of SLTInfo) = Nothing) As TransactionResult

        Dim iInternalTransType As gTransTypes = gTransTypes.DISP_STK_KIT

        If reserveFrom = DispenseFromUsage.Reserve Then
            iInternalTransType = gTransTypes.DISP_RES_KIT
        End If

        Return DoDirectItemTransfer(bomItem, bomRev, qty, location, transDate, iInternalTransType, _
                            Nothing, _
                            reverse, _
                            comment, ConvertToInternalAutobuild(autobuildOverride), _
                            jobNo, _
                            Nothing, _
                            slInfoList)
    End Function

    ''' <summary>
    ''' Scraps a component out of WIP as ITEM_SCRAP_FROM_WIP, with the same argument pattern as
    ''' ScrapItem.
    ''' </summary>
    Public Function ScrapWIPComponent(ByVal itemNo As String, _
                                 ByVal qty As Decimal, _
                                 ByVal location As String, _
                                 ByVal transDate As Date, _
                                 Optional ByVal reverse As Boolean = False, _
                                 Optional ByVal comment As String = Nothing, _
                                 Optional ByVal autobuildOverride As Autobuild = Autobuild.AsSet, _
                                 Optional ByVal jobNo As String = Nothing, _
                                 Optional ByVal binNo As String = Nothing, _
                                 Optional ByVal slInfoList As List(Of SLTInfo) = Nothing _
                                    ) As TransactionResult


        Return DoDirectItemTransfer(itemNo, Nothing, qty, location, transDate, _
                                    gTransTypes.SCRAP_COMPONENT, _
                                    Nothing, _
                                    reverse, _
                                    comment, ConvertToInternalAutobuild(autobuildOverride), _
                                    jobNo, _
                                    binNo, _
                                    slInfoList)
    End Function

    ''' <summary>
    ''' Records a receipt from a supplier on the shared MIXCHK row. It sets item, location,
    ''' supplier, cost and lot flag, builds MISLPRC rows, flushes the row, then processes and waits.
    ''' It records the entry in LastTransLogInfo and returns the checked result, or HasErrors with
    ''' errors added.
    ''' </summary>
    Public Function ReceiveItemFromSupplier(ByVal supplierNo As String, _
                                            ByVal itemNo As String, _
                                            ByVal location As String, _
                                            ByVal qty As Decimal, _
                                            ByVal useLotQty As Boolean, _
                                            ByVal itemCost As Decimal, _
                                            ByVal transDate As Date, _
                                            Optional ByVal reverse As Boolean = False, _
                                            Optional ByVal comment As String = Nothing, _
                                            Optional ByVal binNo As String = Nothing,
                                            Optional ByVal slInfoList As List(Of SLTInfo) = Nothing, _
                                            Optional ByVal jobId As String = Nothing) As TransactionResult

        ClearErrors()

        Dim bLogonOK As Boolean = False

        If Not loggedOn Then
            If Not Logon(False) Then
                Return TransactionResult.HasErrors
            Else
                bLogonOK = True
            End If
        End If

        Try

            Dim msg As String = MIPermissions.CheckPermission2(IxviLor.Globals.gPermissions.StockTransDirect)
            If Not msg Is Nothing Then

                AddError(msg)
                Return TransactionResult.HasErrors

            End If


            ' Nothing is passed for the job, so jobId is not part of the option and permission
            ' check here.
            If AnyOptionsAndPermissionsErrors(slInfoList, binNo, Nothing) Then
                Return TransactionResult.HasErrors
            End If

            EnsureSrcXCHK()

            Dim src As MISourceComponent = srcXCHK

            Dim rXCHK As DataRow = src.DS.Tables("MIXCHK").Rows(0)

            rXCHK("itemId") = itemNo
            rXCHK("locId") = location
            rXCHK("xvarSuplId") = supplierNo
            rXCHK("date") = MIGlobalUtils.ConvertToISODateString(transDate, True)

            If comment IsNot Nothing Then
                rXCHK.Item("comment") = comment
            End If

            rXCHK("mode") = gMIXCHKMode.MODE_NORMAL
            ' Processing is started with dbMode PREPROC, unlike TransferItemToSales, which
            ' switches to MODE_NORMAL before its posting run.
            rXCHK("dbMode") = gMIXCHKDBMode.MODE_PREPROC
            rXCHK("type") = gTransTypes.RECEIVE_STK
            rXCHK("inverseDir") = reverse
            rXCHK("qty") = qty
            ' byLot tells processing whether qty is counted in lots rather than single units.
            rXCHK("byLot") = useLotQty

            ' The caller's unit cost goes into xvarCost; it is not looked up from the item.
            rXCHK("xvarCost") = itemCost

            If Not binNo Is Nothing Then
                rXCHK("binId") = binNo
            End If

            If jobId IsNot Nothing Then
                rXCHK("jobId") = jobId
            End If

            ' Serial/lot rows are built before the row is flushed, the opposite order from
            ' TransferItemToSales.
            CreateSLPRCFromSLInfo(src, slInfoList)
            ConvertErrors(src.ErrorTable)
            If CheckForErrors() Then
                Return TransactionResult.HasErrors
            End If

            src.FlushDT("MIXCHK", Nothing, rXCHK)

            ConvertErrors(src.ErrorTable)

            If CheckForErrors() Then
                Return TransactionResult.HasErrors
            End If

            ProcessTableAndWait(src, "MIXCHK", "Receive Item From Supplier", 100)

            ConvertErrors(src.ErrorTable)

            If CheckForErrors() Then
                Return TransactionResult.HasErrors
            End If

            ' Both the entry number and the result flags come from the row as it stands after
            ' processing.
            Dim rRes As DataRow = src.DS.Tables("MIXCHK").Rows(0)

            Me.LastTransLogInfo.SetInfo(ConvertToInteger(rRes("entry")), ConvertToInteger(rRes("entry")), transDate)

            Return CheckTransactionResults(rRes)

        Catch ex As Exception

            AddError(ex.Message)

            Return TransactionResult.HasErrors

        Finally
            If bLogonOK Then
                DoLogoff()
            End If

        End Try

    End Function

End Class
