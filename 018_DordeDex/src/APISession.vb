' Adapts the inventory API to the argument order and result type its calling forms use.
' MMConnectionDefinition fixes the accounting-interface flag on. APISession shadows each check and
' transaction with the callers' argument order and sends every base result through ToResult, which
' sets NeedsBins and needsSLT and maps the outcome to APIResult. The partial MI_IAPI adds the
' result enum, the tracking prompts, key lookup and key generation for mapped records, and generic
' create, update, delete, process and bin-assignment calls. Each of those builds a
' MISourceComponent, fills its data table, flushes and processes or updates it, and passes the
' source's ErrorTable to ConvertErrors. Callers read NeedsBins and needsSLT right after a call,
' because the next wrapped call may overwrite them.
Imports System.Dynamic
Imports IxviLor.Client.MISourceComponent

''' <summary>
''' The names the REST service (004) and the tray program (012) call this API by: APISession is
''' MI_IAPI under the later name, and PrinterController holds it as MMConnectionDefinition. The
''' constructor drops useAccountingInterface (always on: 012 posts transfers to sales with it).
''' </summary>
Public Class MMConnectionDefinition
    Inherits MI_IAPI

    ''' <summary>
    ''' True goes in the fifth position, the accounting-interface argument, so every session built
    ''' from this class has it on. The other seven arguments keep their order.
    ''' </summary>
    Public Sub New(serverURL As String, companyName As String, userName As String, userPwd As String, compatabilityVersion As String, macAddress As String, physicalPath As String)
        MyBase.New(serverURL, companyName, userName, userPwd, True, compatabilityVersion, macAddress, physicalPath)
    End Sub
End Class

''' <summary>
''' The checks and transactions in the forms 004 and 012 call (argument order of the later
''' revision), each answering APIResult; NeedsBins and needsSLT tell what the lines still need.
''' </summary>
Public Class APISession
    Inherits MMConnectionDefinition

    ''' <summary>
    ''' Adds nothing to construction. The class exists for its Shadows members, and those hide the
    ''' base ones only when the call is made through an APISession-typed reference; through an
    ''' MI_IAPI reference the base signatures are called.
    ''' </summary>
    Public Sub New(serverURL As String, companyName As String, userName As String, userPwd As String, compatabilityVersion As String, macAddress As String, physicalPath As String)
        MyBase.New(serverURL, companyName, userName, userPwd, compatabilityVersion, macAddress, physicalPath)
    End Sub

    ''' <summary>The reads as 004 calls them: join fields in the place of the result tables.</summary>
    Public Shadows Function ReadFirst(tableName As String, pageSize As Integer, filter As String, joinFields As String, Optional formatting As DataTableFormatting = Nothing) As MISourceComponent
        ' The empty string fills the base method's result-table argument, so joinFields lands in
        ' the slot after it and formatting is passed on unchanged.
        Return MyBase.ReadFirst(tableName, pageSize, filter, "", joinFields, formatting)
    End Function

    ''' <summary>
    ''' Same mapping as ReadFirst, with the empty string in the result-table slot.
    ''' </summary>
    Public Shadows Function ReadLast(tableName As String, pageSize As Integer, filter As String, joinFields As String, Optional formatting As DataTableFormatting = Nothing) As MISourceComponent
        Return MyBase.ReadLast(tableName, pageSize, filter, "", joinFields, formatting)
    End Function

    ''' <summary>
    ''' There is no page size here. keyValue is handed on as it is, with the same empty result-table
    ''' argument before joinFields.
    ''' </summary>
    Public Shadows Function ReadOne(tableName As String, keyValue() As Object, joinFields As String, Optional formatting As DataTableFormatting = Nothing) As MISourceComponent
        Return MyBase.ReadOne(tableName, keyValue, "", joinFields, formatting)
    End Function

    ''' <summary>
    ''' The dashboard updates as 004 calls them: FAILURE when the update reported an error (no alert
    ''' of that ID, the user config not loaded or not saved).
    ''' </summary>
    Public Shadows Function UpdateDashboardAlert(alertID As String, includeInMultiChartView As Boolean) As APIResult
        ' Errors is cleared first so that AnyErrors reflects only this update. Without the clear,
        ' an error left over from an earlier call would turn a good update into FAILURE.
        Errors.Clear()
        ' Any value the base call returns is not used; the outcome is judged only by whether the
        ' call added errors.
        MyBase.UpdateDashboardAlert(alertID, includeInMultiChartView)
        Return If(AnyErrors, APIResult.FAILURE, APIResult.Success)
    End Function

    Public Shadows Function UpdateAllDashboardAlerts(includeInMultiChartView As Boolean) As APIResult
        ' Same clear, update, check sequence as UpdateDashboardAlert, applied to every alert at
        ' once.
        Errors.Clear()
        MyBase.UpdateAllDashboardAlerts(includeInMultiChartView)
        Return If(AnyErrors, APIResult.FAILURE, APIResult.Success)
    End Function

    ''' <summary>A check passes when it returns its lines (Nothing on failure).</summary>
    Private Function ToResult(items As List(Of ItemInfo)) As APIResult
        ' A Nothing list is the failure signal. In that case neither flag is touched, so NeedsBins
        ' and needsSLT keep the values from the previous call.
        If items Is Nothing Then Return APIResult.FAILURE
        ' Suppose line A has all flags False and line B has needsToBinAssignment True. Then
        ' NeedsBins becomes True, and needsSLT stays False unless some line has needsSLAssignment.
        NeedsBins = items.Any(Function(i) i.needsBinAssignment OrElse i.needsToBinAssignment)
        needsSLT = items.Any(Function(i) i.needsSLAssignment)
        ' Any list that is not Nothing counts as Valid, even an empty one. An empty list sets both
        ' flags to False, because Any over no lines is False.
        Return APIResult.Valid
    End Function

    Private Function ToResult(item As ItemInfo) As APIResult
        ' A single line is wrapped in a one-item list so the list rules apply to it. A Nothing
        ' item stays Nothing and gives FAILURE.
        Return ToResult(If(item Is Nothing, Nothing, New List(Of ItemInfo) From {item}))
    End Function

    Private Function ToResult(result As TransactionResult) As APIResult
        ' Both flags are set on every call. CompletedNeedsBinAndSL sets both,
        ' CompletedNeedsBinAssign sets only NeedsBins, CompletedNeedsSLAssign sets only needsSLT,
        ' and every other result clears both.
        NeedsBins = (result = TransactionResult.CompletedNeedsBinAssign OrElse result = TransactionResult.CompletedNeedsBinAndSL)
        needsSLT = (result = TransactionResult.CompletedNeedsSLAssign OrElse result = TransactionResult.CompletedNeedsBinAndSL)
        ' Only HasErrors fails. Every other result counts as Success, including those that still
        ' need bins or serial/lot numbers, so callers must read the flags to learn whether work
        ' remains.
        Return If(result = TransactionResult.HasErrors, APIResult.FAILURE, APIResult.Success)
    End Function

    Public Shadows Function CheckAllocateAssemblyComponentsRequirements(bomItem As String, bomRev As String, qty As Decimal, location As String, reverse As Boolean, aBuild As Autobuild, jobId As String) As APIResult
        ' In the base call jobId moves ahead of the autobuild argument, and aBuild is converted by
        ' ConvertToInternalAutobuild before it is passed.
        Return ToResult(MyBase.CheckAllocateAssemblyComponentsRequirements(bomItem, bomRev, qty, location, reverse, jobId, ConvertToInternalAutobuild(aBuild)))
    End Function

    Public Shadows Function CheckAllocateWorkOrderRequirements(workOrderId As String, workOrderLine As Integer, qty As Decimal, stockUsage As StartStockUsage, reverse As Boolean, aBuild As Autobuild) As APIResult
        ' Arguments pass through in the same order, and aBuild goes on without conversion.
        Return ToResult(MyBase.CheckAllocateWorkOrderRequirements(workOrderId, workOrderLine, qty, stockUsage, reverse, aBuild))
    End Function

    Public Shadows Function CheckBuildAssemblyRequirements(bomItem As String, bomRev As String, qty As Decimal, location As String, reverse As Boolean, aBuild As Autobuild, jobId As String, binNo As String) As APIResult
        ' binNo moves from last place to just after location, and jobId comes before the converted
        ' autobuild.
        Return ToResult(MyBase.CheckBuildAssemblyRequirements(bomItem, bomRev, qty, location, binNo, reverse, jobId, ConvertToInternalAutobuild(aBuild)))
    End Function

    Public Shadows Function CheckCompleteMORequirements(moId As String, qty As Decimal, reverse As Boolean, aBuild As Autobuild, bin As String) As APIResult
        ' A straight pass-through. bin is the last argument, as in the caller's order.
        Return ToResult(MyBase.CheckCompleteMORequirements(moId, qty, reverse, aBuild, bin))
    End Function

    Public Shadows Function CheckCompleteWorkOrderRequirements(workOrderId As String, workOrderLine As Integer, qty As Decimal, stockUsage As CompleteStockUsage, reverse As Boolean, aBuild As Autobuild, binNo As String) As APIResult
        Return ToResult(MyBase.CheckCompleteWorkOrderRequirements(workOrderId, workOrderLine, qty, stockUsage, reverse, aBuild, binNo))
    End Function

    Public Shadows Function CheckDispenseAssemblyComponentsRequirements(bomItem As String, bomRev As String, qty As Decimal, location As String, reverse As Boolean, aBuild As Autobuild, jobId As String) As APIResult
        ' Here the converted autobuild goes before jobId, the reverse of
        ' CheckAllocateAssemblyComponentsRequirements. The order of these two must follow each
        ' base signature.
        Return ToResult(MyBase.CheckDispenseAssemblyComponentsRequirements(bomItem, bomRev, qty, location, reverse, ConvertToInternalAutobuild(aBuild), jobId))
    End Function

    Public Shadows Function CheckDispenseItemRequirements(itemNo As String, qty As Decimal, location As String, reverse As Boolean, jobId As String, binNo As String, aBuild As Autobuild) As APIResult
        ' binNo moves ahead of reverse, and jobId goes before the converted autobuild.
        Return ToResult(MyBase.CheckDispenseItemRequirements(itemNo, qty, location, binNo, reverse, jobId, ConvertToInternalAutobuild(aBuild)))
    End Function

    Public Shadows Function CheckDispenseTool(toolName As String, itemNo As String, qty As Decimal, location As String, Optional binNo As String = Nothing) As APIResult
        ' The base method is named CheckDispenseToolRequirements. binNo stays Nothing when the
        ' caller omits it.
        Return ToResult(MyBase.CheckDispenseToolRequirements(toolName, itemNo, qty, location, binNo))
    End Function

    Public Shadows Function CheckMoveItemRequirements(itemNo As String, qty As Decimal, fromLocation As String, toLocation As String, jobId As String, binNo As String, toBinNo As String) As APIResult
        ' The bins follow the two locations in the base call, and a fixed False comes before
        ' jobId; callers cannot set that flag from here.
        Return ToResult(MyBase.CheckMoveItemRequirements(itemNo, qty, fromLocation, toLocation, binNo, toBinNo, False, jobId))
    End Function

    Public Shadows Function CheckReceiveItemFromSupplierRequirements(supplierNo As String, itemNo As String, location As String, qty As Decimal, reverse As Boolean, jobId As String, cost As Decimal, binNo As String) As APIResult
        ' binNo moves to just after qty, with a fixed False after it, and cost is passed last.
        Return ToResult(MyBase.CheckReceiveItemFromSupplierRequirements(supplierNo, itemNo, location, qty, binNo, False, reverse, jobId, cost))
    End Function

    Public Shadows Function CheckReceiveItemOnPORequirements(PONo As String, poLine As Integer, qty As Decimal, reverse As Boolean, binNo As String) As APIResult
        ' A fixed False is inserted after qty, and binNo stays last.
        Return ToResult(MyBase.CheckReceiveItemOnPORequirements(PONo, poLine, qty, False, reverse, binNo))
    End Function

    Public Shadows Function CheckRecordPhysicalInventory(batchId As String, itemNo As String, location As String, entryType As PhysicalInventoryEntryType, Optional binNo As String = Nothing) As APIResult
        ' Passed straight through; binNo is Nothing when omitted.
        Return ToResult(MyBase.CheckRecordPhysicalInventory(batchId, itemNo, location, entryType, binNo))
    End Function

    Public Shadows Function CheckReserveMODetailRequirements(moId As String, moLine As Integer, qty As Decimal, reverse As Boolean, binNo As String, aBuild As Autobuild) As APIResult
        ' Straight pass-through, with aBuild unconverted.
        Return ToResult(MyBase.CheckReserveMODetailRequirements(moId, moLine, qty, reverse, binNo, aBuild))
    End Function

    Public Shadows Function CheckReserveMORequirements(moId As String, qty As Decimal, reverse As Boolean, aBuild As Autobuild) As APIResult
        Return ToResult(MyBase.CheckReserveMORequirements(moId, qty, reverse, aBuild))
    End Function

    Public Shadows Function CheckReserveWorkOrderRequirements(workOrderId As String, workOrderLine As Integer, qty As Decimal, reverse As Boolean, aBuild As Autobuild) As APIResult
        Return ToResult(MyBase.CheckReserveWorkOrderRequirements(workOrderId, workOrderLine, qty, reverse, aBuild))
    End Function

    Public Shadows Function CheckScrapItemRequirements(itemNo As String, qty As Decimal, location As String, reverse As Boolean, jobId As String, binNo As String, aBuild As Autobuild) As APIResult
        ' Same layout as the dispense-item check: binNo after location, jobId before the converted
        ' autobuild.
        Return ToResult(MyBase.CheckScrapItemRequirements(itemNo, qty, location, binNo, reverse, jobId, ConvertToInternalAutobuild(aBuild)))
    End Function

    Public Shadows Function CheckScrapMODetailRequirements(moId As String, moLine As Integer, qty As Decimal, fromStock As Boolean, reverse As Boolean, binNo As String) As APIResult
        ' Straight pass-through; fromStock keeps its place before reverse.
        Return ToResult(MyBase.CheckScrapMODetailRequirements(moId, moLine, qty, fromStock, reverse, binNo))
    End Function

    Public Shadows Function CheckScrapWIPComponentRequirements(itemNo As String, qty As Decimal, location As String, reverse As Boolean, jobId As String, binNo As String, aBuild As Autobuild) As APIResult
        ' Same layout as CheckScrapItemRequirements.
        Return ToResult(MyBase.CheckScrapWIPComponentRequirements(itemNo, qty, location, binNo, reverse, jobId, ConvertToInternalAutobuild(aBuild)))
    End Function

    Public Shadows Function CheckShopOperationWorkOrderRequirements(workOrderId As String, workOrderLine As Integer, opName As String, qty As Decimal, type As ShopOperationTypes, Optional runtime As Decimal = 0, Optional laborItem As String = Nothing, Optional scrapItem As String = Nothing, Optional aBuild As Autobuild = Autobuild.Never) As APIResult
        ' The optional defaults (runtime 0, no labor or scrap item, Autobuild.Never) are passed on
        ' explicitly when the caller omits them.
        Return ToResult(MyBase.CheckShopOperationWorkOrderRequirements(workOrderId, workOrderLine, opName, qty, type, runtime, laborItem, scrapItem, aBuild))
    End Function

    Public Shadows Function CheckShopOperationsMORequirements(moId As String, opName As String, qty As Decimal, type As ShopOperationTypes, Optional runtime As Decimal = 0, Optional laborItem As String = Nothing, Optional scrapItem As String = Nothing, Optional aBuild As Autobuild = Autobuild.Never, Optional binId As String = Nothing) As APIResult
        ' The wrapper's name says Operations, while the base method's name says Operation. binId
        ' is optional and passed last.
        Return ToResult(MyBase.CheckShopOperationMORequirements(moId, opName, qty, type, runtime, laborItem, scrapItem, aBuild, binId))
    End Function

    Public Shadows Function CheckStartMODetailRequirements(moId As String, moLine As Integer, qty As Decimal, stockUsage As StartStockUsage, reverse As Boolean, aBuild As Autobuild, binNo As String) As APIResult
        ' binNo moves ahead of aBuild in the base call.
        Return ToResult(MyBase.CheckStartMODetailRequirements(moId, moLine, qty, stockUsage, reverse, binNo, aBuild))
    End Function

    Public Shadows Function CheckStartMORequirements(moId As String, qty As Decimal, stockUsage As StartStockUsage, reverse As Boolean, aBuild As Autobuild) As APIResult
        Return ToResult(MyBase.CheckStartMORequirements(moId, qty, stockUsage, reverse, aBuild))
    End Function

    Public Shadows Function CheckTransferItemToSales(itemNo As String, qty As Decimal, location As String, reverse As Boolean, binNo As String, jobId As String, aBuild As Autobuild) As APIResult
        ' Calls the base's ...Requirements method. Nothing fills the base argument between reverse
        ' and jobId, so that argument is never set from here.
        Return ToResult(MyBase.CheckTransferItemToSalesRequirements(itemNo, qty, location, binNo, reverse, Nothing, jobId, ConvertToInternalAutobuild(aBuild)))
    End Function

    Public Shadows Function CheckTransferMOToSales(moId As String, qty As Decimal, reverse As Boolean, bin As String) As APIResult
        ' Calls the base's ...Requirements method; the arguments keep their order.
        Return ToResult(MyBase.CheckTransferMOToSalesRequirements(moId, qty, reverse, bin))
    End Function

    Public Shadows Function CheckTransferWorkOrderToSales(workOrderId As String, workOrderLine As Integer, qty As Decimal, reverse As Boolean, binNo As String) As APIResult
        ' Same renaming as CheckTransferMOToSales, with arguments in the same order.
        Return ToResult(MyBase.CheckTransferWorkOrderToSalesRequirements(workOrderId, workOrderLine, qty, reverse, binNo))
    End Function

    Public Shadows Function AllocateAssemblyComponents(bomItem As String, bomRev As String, qty As Decimal, transDate As Date, location As String, allocateFrom As DispenseFromUsage, reverse As Boolean, comment As String, aBuild As Autobuild, jobNo As String, slInfoList As List(Of SLTInfo)) As APIResult
        ' The base wants location before transDate. The two are swapped, and every other argument
        ' keeps its place.
        Return ToResult(MyBase.AllocateAssemblyComponents(bomItem, bomRev, qty, location, transDate, allocateFrom, reverse, comment, aBuild, jobNo, slInfoList))
    End Function

    Public Shadows Function AllocateBulkItem(itemNo As String, qty As Decimal, transDate As Date, location As String, comment As String, reverse As Boolean, jobNo As String, binNo As String) As APIResult
        ' Two swaps: location goes before transDate, and reverse before comment.
        Return ToResult(MyBase.AllocateBulkItem(itemNo, qty, location, transDate, reverse, comment, jobNo, binNo))
    End Function

    Public Shadows Function AllocateWorkOrder(workOrderId As String, workOrderLine As Integer, qty As Decimal, transDate As Date, stockUsage As StartStockUsage, reverse As Boolean, comment As String, aBuild As Autobuild, slInfoList As List(Of SLTInfo)) As APIResult
        ' Straight pass-through; transDate already follows qty.
        Return ToResult(MyBase.AllocateWorkOrder(workOrderId, workOrderLine, qty, transDate, stockUsage, reverse, comment, aBuild, slInfoList))
    End Function

    Public Shadows Function BuildAssembly(bomItem As String, bomRev As String, qty As Decimal, transDate As Date, location As String, completeFrom As CompleteStockUsage, reverse As Boolean, comment As String, aBuild As Autobuild, jobNo As String, binNo As String, slInfoList As List(Of SLTInfo)) As APIResult
        ' location and transDate are swapped, as in AllocateAssemblyComponents.
        Return ToResult(MyBase.BuildAssembly(bomItem, bomRev, qty, location, transDate, completeFrom, reverse, comment, aBuild, jobNo, binNo, slInfoList))
    End Function

    Public Shadows Function CompleteMO(moId As String, qty As Decimal, transDate As Date, reverse As Boolean, comment As String, aBuild As Autobuild, binNo As String, slInfoList As List(Of SLTInfo)) As APIResult
        ' Straight pass-through.
        Return ToResult(MyBase.CompleteMO(moId, qty, transDate, reverse, comment, aBuild, binNo, slInfoList))
    End Function

    Public Shadows Function CompleteMOOperation(moId As String, opName As String, qty As Decimal, transDate As Date, runtimeMinutes As Decimal, comment As String, aBuild As Autobuild, slInfoList As List(Of SLTInfo), binNo As String) As APIResult
        Return ToResult(MyBase.CompleteMOOperation(moId, opName, qty, transDate, runtimeMinutes, comment, aBuild, slInfoList, binNo))
    End Function

    Public Shadows Function CompleteWorkOrder(workOrderId As String, workOrderLine As Integer, qty As Decimal, transDate As Date, stockUsage As CompleteStockUsage, reverse As Boolean, comment As String, aBuild As Autobuild, binNo As String, slInfoList As List(Of SLTInfo), firstEntryOverride As Integer) As APIResult
        ' Straight pass-through, with firstEntryOverride passed last.
        Return ToResult(MyBase.CompleteWorkOrder(workOrderId, workOrderLine, qty, transDate, stockUsage, reverse, comment, aBuild, binNo, slInfoList, firstEntryOverride))
    End Function

    Public Shadows Function CompleteWorkOrderOperation(workOrderId As String, workOrderLine As Integer, opName As String, qty As Decimal, transDate As Date, runtimeMinutes As Decimal, comment As String, aBuild As Autobuild, slInfoList As List(Of SLTInfo)) As APIResult
        Return ToResult(MyBase.CompleteWorkOrderOperation(workOrderId, workOrderLine, opName, qty, transDate, runtimeMinutes, comment, aBuild, slInfoList))
    End Function

    Public Shadows Function DispenseAssemblyComponents(bomItem As String, bomRev As String, qty As Decimal, transDate As Date, location As String, reserveFrom As DispenseFromUsage, reverse As Boolean, comment As String, aBuild As Autobuild, jobNo As String, slInfoList As List(Of SLTInfo)) As APIResult
        ' location and transDate are swapped; reserveFrom keeps its place.
        Return ToResult(MyBase.DispenseAssemblyComponents(bomItem, bomRev, qty, location, transDate, reserveFrom, reverse, comment, aBuild, jobNo, slInfoList))
    End Function

    Public Shadows Function DispenseItem(itemNo As String, qty As Decimal, transDate As Date, location As String, dispenseFrom As DispenseFromUsage, reverse As Boolean, comment As String, aBuild As Autobuild, jobNo As String, binNo As String, slInfoList As List(Of SLTInfo)) As APIResult
        ' location and transDate are swapped; the rest keeps its order.
        Return ToResult(MyBase.DispenseItem(itemNo, qty, location, transDate, dispenseFrom, reverse, comment, aBuild, jobNo, binNo, slInfoList))
    End Function

    Public Shadows Function DispenseTool(toolName As String, itemNo As String, qty As Decimal, location As String, transDate As Date, comment As String, jobNo As String, binNo As String, slInfoList As List(Of SLTInfo)) As APIResult
        Return ToResult(MyBase.DispenseTool(toolName, itemNo, qty, location, transDate, comment, jobNo, binNo, slInfoList))
    End Function

    Public Shadows Function LogMOOperationLabor(moId As String, opName As String, laborItem As String, runtime As Decimal, qty As Decimal, transDate As Date, comment As String) As APIResult
        ' runtime moves from before qty to after transDate.
        Return ToResult(MyBase.LogMOOperationLabor(moId, opName, laborItem, qty, transDate, runtime, comment))
    End Function

    Public Shadows Function LogMOOperationTime(moId As String, opName As String, transDate As Date, runtimeMinutes As Decimal, comment As String) As APIResult
        ' Straight pass-through.
        Return ToResult(MyBase.LogMOOperationTime(moId, opName, transDate, runtimeMinutes, comment))
    End Function

    Public Shadows Function LogWorkOrderOperationLabor(workOrderId As String, workOrderLine As Integer, opName As String, laborItem As String, qty As Decimal, transDate As Date, comment As String, runtime As Decimal) As APIResult
        ' runtime moves from last place to just before comment.
        Return ToResult(MyBase.LogWorkOrderOperationLabor(workOrderId, workOrderLine, opName, laborItem, qty, transDate, runtime, comment))
    End Function

    Public Shadows Function LogWorkOrderOperationTime(workOrderId As String, workOrderLine As Integer, opName As String, runtimeMinutes As Decimal, transDate As Date, comment As String) As APIResult
        ' Straight pass-through; runtimeMinutes stays before transDate.
        Return ToResult(MyBase.LogWorkOrderOperationTime(workOrderId, workOrderLine, opName, runtimeMinutes, transDate, comment))
    End Function

    Public Shadows Function MoveItem(itemNo As String, qty As Decimal, transDate As Date, fromLocation As String, toLocation As String, jobNo As String, comment As String, fromBinNo As String, toBinNo As String, slInfoList As List(Of SLTInfo)) As APIResult
        ' transDate moves after both locations, and comment goes before jobNo.
        Return ToResult(MyBase.MoveItem(itemNo, qty, fromLocation, toLocation, transDate, comment, jobNo, fromBinNo, toBinNo, slInfoList))
    End Function

    Public Shadows Function ReceiveItemFromSupplier(supplierNo As String, itemNo As String, location As String, transDate As Date, qty As Decimal, useLotQty As Boolean, itemCost As Decimal, reverse As Boolean, comment As String, binNo As String, slInfoList As List(Of SLTInfo), jobId As String) As APIResult
        ' transDate moves from after location to after itemCost.
        Return ToResult(MyBase.ReceiveItemFromSupplier(supplierNo, itemNo, location, qty, useLotQty, itemCost, transDate, reverse, comment, binNo, slInfoList, jobId))
    End Function

    Public Shadows Function ReceiveItemOnPO(PONo As String, poLine As Integer, qty As Decimal, transDate As Date, usePOUnits As Boolean, reverse As Boolean, comment As String, binNo As String, slInfoList As List(Of SLTInfo)) As APIResult
        ' transDate and usePOUnits swap places.
        Return ToResult(MyBase.ReceiveItemOnPO(PONo, poLine, qty, usePOUnits, transDate, reverse, comment, binNo, slInfoList))
    End Function

    Public Shadows Function RecordPhysicalInventory(batchId As String, itemNo As String, location As String, entryType As PhysicalInventoryEntryType, countedStock As Decimal, countedWIP As Decimal, transDate As Date, comment As String, binNo As String, slInfoList As List(Of SLTInfo)) As APIResult
        ' comment, binNo and slInfoList are bound by name, so they stay correct whatever optional
        ' parameters the base has between them.
        Return ToResult(MyBase.RecordPhysicalInventory(batchId, itemNo, location, entryType, countedStock, countedWIP, transDate, comment:=comment, binNo:=binNo, slInfoList:=slInfoList))
    End Function

    Public Shadows Function ReserveAssembly(bomItem As String, bomRev As String, qty As Decimal, location As String, reverse As Boolean, comment As String, aBuild As Autobuild, jobNo As String, transDate As Date) As APIResult
        ' transDate moves from last place to after location, and jobNo goes ahead of aBuild.
        Return ToResult(MyBase.ReserveAssembly(bomItem, bomRev, qty, location, transDate, reverse, comment, jobNo, aBuild))
    End Function

    Public Shadows Function ReserveAssemblyComponents(bomItem As String, bomRev As String, qty As Decimal, location As String, reverse As Boolean, comment As String, aBuild As Autobuild, jobNo As String, transDate As Date) As APIResult
        ' Same reordering as ReserveAssembly.
        Return ToResult(MyBase.ReserveAssemblyComponents(bomItem, bomRev, qty, location, transDate, reverse, comment, jobNo, aBuild))
    End Function

    Public Shadows Function ReserveItem(itemNo As String, qty As Decimal, transDate As Date, location As String, reverse As Boolean, comment As String, jobNo As String, binNo As String) As APIResult
        ' location and transDate are swapped.
        Return ToResult(MyBase.ReserveItem(itemNo, qty, location, transDate, reverse, comment, jobNo, binNo))
    End Function

    Public Shadows Function ReserveMO(moId As String, qty As Decimal, transDate As Date, reverse As Boolean, comment As String, aBuild As Autobuild, slInfoList As List(Of SLTInfo)) As APIResult
        ' Straight pass-through.
        Return ToResult(MyBase.ReserveMO(moId, qty, transDate, reverse, comment, aBuild, slInfoList))
    End Function

    Public Shadows Function ReserveMODetail(moId As String, moLine As Integer, qty As Decimal, transDate As Date, reverse As Boolean, binNo As String, comment As String, aBuild As Autobuild, slInfoList As List(Of SLTInfo)) As APIResult
        ' Straight pass-through; binNo stays after reverse.
        Return ToResult(MyBase.ReserveMODetail(moId, moLine, qty, transDate, reverse, binNo, comment, aBuild, slInfoList))
    End Function

    Public Shadows Function ReserveWorkOrder(workOrderId As String, workOrderLine As Integer, qty As Decimal, transDate As Date, reverse As Boolean, comment As String, aBuild As Autobuild, slInfoList As List(Of SLTInfo)) As APIResult
        ' Straight pass-through.
        Return ToResult(MyBase.ReserveWorkOrder(workOrderId, workOrderLine, qty, transDate, reverse, comment, aBuild, slInfoList))
    End Function

    Public Shadows Function ScrapItem(itemNo As String, qty As Decimal, transDate As Date, location As String, reverse As Boolean, comment As String, aBuild As Autobuild, jobNo As String, binNo As String, slInfoList As List(Of SLTInfo)) As APIResult
        ' location and transDate are swapped; the rest keeps its order.
        Return ToResult(MyBase.ScrapItem(itemNo, qty, location, transDate, reverse, comment, aBuild, jobNo, binNo, slInfoList))
    End Function

    Public Shadows Function ScrapMODetail(moId As String, moLine As Integer, qty As Decimal, transDate As Date, fromStock As Boolean, reverse As Boolean, comment As String, aBuild As Autobuild, binNo As String, slInfoList As List(Of SLTInfo)) As APIResult
        ' Straight pass-through.
        Return ToResult(MyBase.ScrapMODetail(moId, moLine, qty, transDate, fromStock, reverse, comment, aBuild, binNo, slInfoList))
    End Function

    Public Shadows Function ScrapMOOperationAssembly(moId As String, opName As String, qty As Decimal, transDate As Date, comment As String, slInfoList As List(Of SLTInfo)) As APIResult
        ' Straight pass-through.
        Return ToResult(MyBase.ScrapMOOperationAssembly(moId, opName, qty, transDate, comment, slInfoList))
    End Function

    Public Shadows Function ScrapMOOperationComponent(moId As String, opName As String, itemNo As String, qty As Decimal, transDate As Date, comment As String, binNo As String, slInfoList As List(Of SLTInfo)) As APIResult
        ' binNo and comment swap places in the base call.
        Return ToResult(MyBase.ScrapMOOperationComponent(moId, opName, itemNo, qty, transDate, binNo, comment, slInfoList))
    End Function

    Public Shadows Function ScrapWIPComponent(itemNo As String, qty As Decimal, transDate As Date, location As String, reverse As Boolean, comment As String, aBuild As Autobuild, jobNo As String, binNo As String, slInfoList As List(Of SLTInfo)) As APIResult
        ' location and transDate are swapped, as in ScrapItem.
        Return ToResult(MyBase.ScrapWIPComponent(itemNo, qty, location, transDate, reverse, comment, aBuild, jobNo, binNo, slInfoList))
    End Function

    Public Shadows Function ScrapWorkOrderAssembly(workOrderId As String, workOrderLine As Integer, opName As String, qty As Decimal, transDate As Date, comment As String, Optional slInfoList As List(Of SLTInfo) = Nothing) As APIResult
        ' The base method is ScrapWorkOrderOperationAssembly. slInfoList is Nothing when omitted.
        Return ToResult(MyBase.ScrapWorkOrderOperationAssembly(workOrderId, workOrderLine, opName, qty, transDate, comment, slInfoList))
    End Function

    Public Shadows Function ScrapWorkOrderComponent(workOrderId As String, workOrderLine As Integer, opName As String, itemNo As String, qty As Decimal, transDate As Date, comment As String, binNo As String, slInfoList As List(Of SLTInfo)) As APIResult
        ' The base method is ScrapWorkOrderOperationComponent, with the arguments in the same
        ' order.
        Return ToResult(MyBase.ScrapWorkOrderOperationComponent(workOrderId, workOrderLine, opName, itemNo, qty, transDate, comment, binNo, slInfoList))
    End Function

    Public Shadows Function StartMO(moId As String, qty As Decimal, transDate As Date, stockUsage As StartStockUsage, reverse As Boolean, comment As String, aBuild As Autobuild, slInfoList As List(Of SLTInfo)) As APIResult
        ' Straight pass-through.
        Return ToResult(MyBase.StartMO(moId, qty, transDate, stockUsage, reverse, comment, aBuild, slInfoList))
    End Function

    Public Shadows Function StartMODetail(moId As String, moLine As Integer, qty As Decimal, transDate As Date, stockUsage As StartStockUsage, reverse As Boolean, comment As String, aBuild As Autobuild, binNo As String, slInfoList As List(Of SLTInfo)) As APIResult
        ' Straight pass-through; binNo stays after aBuild.
        Return ToResult(MyBase.StartMODetail(moId, moLine, qty, transDate, stockUsage, reverse, comment, aBuild, binNo, slInfoList))
    End Function

    Public Shadows Function StartMOOperation(moId As String, opName As String, qty As Decimal, transDate As Date, comment As String, aBuild As Autobuild, slInfoList As List(Of SLTInfo)) As APIResult
        ' Straight pass-through.
        Return ToResult(MyBase.StartMOOperation(moId, opName, qty, transDate, comment, aBuild, slInfoList))
    End Function

    Public Shadows Function StartWorkOrderOperation(workOrderId As String, workOrderLine As Integer, opName As String, qty As Decimal, transDate As Date, comment As String, aBuild As Autobuild, slInfoList As List(Of SLTInfo)) As APIResult
        ' Straight pass-through.
        Return ToResult(MyBase.StartWorkOrderOperation(workOrderId, workOrderLine, opName, qty, transDate, comment, aBuild, slInfoList))
    End Function

    Public Shadows Function TransferItemToSales(itemNo As String, salesItem As String, qty As Decimal, transDate As Date, location As String, salesLocation As String, binNo As String, reverse As Boolean, comment As String, aBuild As Autobuild, jobNo As String, slInfoList As List(Of SLTInfo)) As APIResult
        ' transDate moves after both locations, and binNo moves from after salesLocation to after
        ' jobNo.
        Return ToResult(MyBase.TransferItemToSales(itemNo, salesItem, qty, location, salesLocation, transDate, reverse, comment, aBuild, jobNo, binNo, slInfoList))
    End Function

    Public Shadows Function TransferMOToSales(moId As String, qty As Decimal, transDate As Date, reverse As Boolean, comment As String, binNo As String, slInfoList As List(Of SLTInfo), salesLocation As String, salesItem As String) As APIResult
        ' Straight pass-through; salesLocation and salesItem stay last.
        Return ToResult(MyBase.TransferMOToSales(moId, qty, transDate, reverse, comment, binNo, slInfoList, salesLocation, salesItem))
    End Function

    Public Shadows Function TransferWorkOrderToSales(workOrderId As String, workOrderLine As Integer, qty As Decimal, transDate As Date, reverse As Boolean, comment As String, binNo As String, slInfoList As List(Of SLTInfo)) As APIResult
        ' Straight pass-through.
        Return ToResult(MyBase.TransferWorkOrderToSales(workOrderId, workOrderLine, qty, transDate, reverse, comment, binNo, slInfoList))
    End Function
End Class

''' <summary>
''' The members of the later revision that 004 and 012 call: the result
''' enum, the bin and serial/lot prompts, and the generic table calls on a mapping.
''' </summary>
Partial Public Class MI_IAPI

    ''' <summary>
    ''' Result of a check or a transaction: it passed (Success, Valid) or it failed, the errors
    ''' being in Errors. The checks and transactions here tell no other outcomes apart.
    ''' </summary>
    Public Enum APIResult As Integer
        ''' <summary>
        ''' Success (0) and FAILURE (1) are the only two values. Every alias below equals one of
        ''' them, so comparing against any alias is comparing against 0 or 1.
        ''' </summary>
        Success = 0
        FAILURE = 1
        ' 004's other spellings: a passed check, and the same failure under other names
        Valid = Success
        ''' <summary>
        ''' Because aliases share a value, ToString on a failed result gives one of the shared
        ''' names, not necessarily the one the caller wrote.
        ''' </summary>
        Invalid = FAILURE
        Failed = FAILURE
        Fail = FAILURE
        [ERROR] = FAILURE
        E_FAIL = FAILURE
        ProcessingError = FAILURE
        ARFunctionFailure = FAILURE
    End Enum

    ''' <summary>Set by APISession's last check or transaction: some line still needs a bin.</summary>
    Public Property NeedsBins As Boolean

    ''' <summary>Set by APISession's last check or transaction: some line still needs serial/lot numbers.</summary>
    Public Property needsSLT As Boolean

    ''' <summary>Bins are asked for where bin tracking is on.</summary>
    Public ReadOnly Property PromptForBins As Boolean
        Get
            ' BinTracking is read on each access, so a change shows at once. This says whether to
            ' ask for bins at all, while NeedsBins says whether the last call left lines without
            ' bins.
            Return BinTracking
        End Get
    End Property

    ''' <summary>Serial/lot numbers are asked for where serial/lot tracking is on.</summary>
    Public ReadOnly Property PromptForSL As Boolean
        Get
            ' SerialLotTracking is read on each access; needsSLT is the per-call counterpart.
            Return SerialLotTracking
        End Get
    End Property

    Public Function IsLoggedIn() As Boolean
        ' Reports the loggedOn field as it is, without contacting the server.
        Return loggedOn
    End Function

    Public ReadOnly Property userID As String
        Get
            ' Read from the connection on each access; CreatePIBH uses it as the batch owner.
            Return connection.userId
        End Get
    End Property

    ''' <summary>
    ''' Logs on again after a Logoff that handed the seat to another program (004 TransferToSales).
    ''' </summary>
    Public Function LogBackOn(Optional isWebApp As Boolean = False) As Boolean
        ' The Boolean that Logon returns is handed back unchanged; isWebApp defaults to False.
        Return Logon(isWebApp)
    End Function

    ''' <summary>
    ''' Creates a physical-inventory batch header for the session's user (004 RecordPhysicalInventory).
    ''' </summary>
    Public Overloads Function CreatePIBH() As MISourceComponent
        ' Passes the session's user ID to the overload that takes one.
        Return CreatePIBH(userID)
    End Function

    Public Function GetUnformattedColValue(ByVal tableName As String, ByVal colName As String, ByVal formattedValue As String) As String
        ' Convert.ToString turns Nothing or DBNull into an empty string and any other value into
        ' its text, so callers always get a String.
        Return Convert.ToString(UnformattedColValue(tableName, colName, formattedValue))
    End Function

    ''' <summary>
    ''' The structure of tableName (its columns and captions), read with at most maxRows rows.
    ''' </summary>
    Public Function GetTable(tableName As String, Optional isReadOnly As Boolean = True, Optional maxRows As Integer = -1) As DataTable
        ' The Using block disposes the source on return. The DataTable returned outlives it
        ' because it is a Clone, which copies the columns and constraints but no rows.
        Using src As New MISourceComponent
            ' maxRows -1, the default, is passed as it is.
            src.ListCollection.Add(GetCl(tableName, isReadOnly, maxRows))
            src.CreateDataSet(False, False)
            ' Errors from building the dataset are converted even when the table does come back.
            ConvertErrors(src.ErrorTable)
            ' A missing dataset or table gives Nothing, with any error already converted above.
            If src.DS Is Nothing OrElse Not src.DS.Tables.Contains(tableName) Then Return Nothing
            Return src.DS.Tables(tableName).Clone()
        End Using
    End Function

    ''' <summary>
    ''' Gives each mapped column its standard grid definition (date, time and precision formats).
    ''' </summary>
    Public Sub SetStandardColDefs(mapping As Dictionary(Of String, TableColDef), tableName As String)
        For Each colDef In mapping.Values
            ' Only columns without a definition get one, so a definition set earlier is kept and a
            ' second call does no lookups.
            If colDef.StandardColumnDef Is Nothing Then colDef.StandardColumnDef = GetStandardColDef(tableName, colDef.DBName)
        Next
    End Sub

    ''' <summary>
    ''' The key values of a record for paging: the primary key columns of tableStructure, or
    ''' without it the mapping's key columns in key order, each read from pageKeys by its mapping
    ''' name, else its column name. Formatted values are turned back into stored values unless
    ''' mapType is NoFormattedValues.
    ''' </summary>
    Public Function GetKeys(resultSetDef As Dictionary(Of String, TableColDef), pageKeys As ExpandoObject, tableStructure As DataTable, mapType As MapFormat, Optional unformat As Boolean = True, Optional tableName As String = Nothing) As Object()
        ' Nothing, rather than an empty array, is returned so a caller can tell missing page keys
        ' apart from a mapping without key columns.
        If pageKeys Is Nothing Then Return Nothing
        ' ExpandoObject implements IDictionary(Of String, Object), so its members can be looked up
        ' by name.
        Dim data As IDictionary(Of String, Object) = pageKeys
        Dim keys As New List(Of Object)
        ' Default order: the mapping entries flagged IsKey, sorted by KeySeq.
        Dim keyCols = resultSetDef.Where(Function(k) k.Value.IsKey).OrderBy(Function(k) k.Value.KeySeq).ToList()
        ' When the table has a primary key, its columns set the order instead. Each column is
        ' matched to the entry whose DBName equals the column name ignoring case; a column with no
        ' entry gets a new TableColDef built from its name, True and its position. For example,
        ' primary key (ITEM, LOC) with only ITEM mapped as itemNo gives entries itemNo and LOC, in
        ' that order.
        If tableStructure IsNot Nothing AndAlso tableStructure.PrimaryKey.Length > 0 Then
            keyCols = tableStructure.PrimaryKey.Select(Function(c) resultSetDef.FirstOrDefault(Function(k) String.Equals(k.Value.DBName, c.ColumnName, StringComparison.OrdinalIgnoreCase))).
                Select(Function(k, i) If(k.Value Is Nothing, New KeyValuePair(Of String, TableColDef)(tableStructure.PrimaryKey(i).ColumnName, New TableColDef(tableStructure.PrimaryKey(i).ColumnName, True, i)), k)).ToList()
        End If
        For Each kvp In keyCols
            Dim value As Object = Nothing
            ' The mapping name is tried first, then the column name. If neither is present, value
            ' stays Nothing and Nothing is added for that key.
            If Not data.TryGetValue(kvp.Key, value) Then data.TryGetValue(kvp.Value.DBName, value)
            ' Only string values are unformatted, so a number or date already in stored form
            ' passes as it is. The table used is tableName, else tableStructure's name.
            If unformat AndAlso mapType <> MapFormat.NoFormattedValues AndAlso TypeOf value Is String Then
                value = UnformattedColValue(If(tableName, tableStructure?.TableName), kvp.Value.DBName, CStr(value))
            End If
            keys.Add(value)
        Next
        ' One entry per key column, in order, with Nothing for any value that was not found.
        Return keys.ToArray()
    End Function

    ''' <summary>
    ''' As above for a generic mapping (keyed by column); with GenericMapDescription the values
    ''' are read by each column's description.
    ''' </summary>
    Public Function GetKeys(resultSetDef As Dictionary(Of String, GenericTableColDef), lookup As Dictionary(Of String, String), pageKeys As ExpandoObject, tableStructure As DataTable, mapType As MapFormat) As Object()
        ' Same Nothing rule as the other overload.
        If pageKeys Is Nothing Then Return Nothing
        Dim data As IDictionary(Of String, Object) = pageKeys
        Dim keys As New List(Of Object)
        ' Here the order always comes from the mapping's KeySeq, and values are never unformatted.
        For Each kvp In resultSetDef.Where(Function(k) k.Value.IsKey).OrderBy(Function(k) k.Value.KeySeq)
            Dim value As Object = Nothing
            ' With GenericMapDescription the value is read under the column's description,
            ' otherwise under the dictionary key; a missing entry gives Nothing.
            data.TryGetValue(If(mapType = MapFormat.GenericMapDescription, kvp.Value.ColumnDescription, kvp.Key), value)
            keys.Add(value)
        Next
        Return keys.ToArray()
    End Function

    ''' <summary>
    ''' Has the server number a new record of table: a row without keys is processed, and the keys
    ''' it comes back with are returned in the mapping's key order. On failure the one value
    ''' "Failed to generate Keys".
    ''' </summary>
    Public Function GenerateKeys(table As String, mapping As Dictionary(Of String, TableColDef)) As Object()
        ' Key column names come from each definition's DBName, in KeySeq order.
        Return GenerateKeys(table, mapping.Values.Where(Function(c) c.IsKey).OrderBy(Function(c) c.KeySeq).Select(Function(c) c.DBName))
    End Function

    ''' <summary>
    ''' As above for a generic mapping, which is keyed by column name.
    ''' </summary>
    Public Function GenerateKeys(table As String, mapping As Dictionary(Of String, GenericTableColDef)) As Object()
        ' Here the dictionary key itself is the column name.
        Return GenerateKeys(table, mapping.Where(Function(m) m.Value.IsKey).OrderBy(Function(m) m.Value.KeySeq).Select(Function(m) m.Key))
    End Function

    Private Function GenerateKeys(table As String, keyColumns As IEnumerable(Of String)) As Object()
        ' Errors are cleared first so that CheckForErrors below sees only this attempt.
        ClearErrors()
        Using src As New MISourceComponent
            Try
                Dim dt As DataTable = OpenTable(src, table)
                If dt IsNot Nothing Then
                    ' Clearing leaves the blank row as the table's only row, so it is the only one
                    ' flushed and processed.
                    dt.Clear()
                    ' A new row with no values set is what gets processed to obtain keys.
                    dt.Rows.Add(dt.NewRow())
                    src.FlushDT(table)
                    ' Operation 0 is used, as in ApplyBinAssignments.
                    src.ProcessTable(table, 0, True, False, Nothing)
                End If
                ConvertErrors(src.ErrorTable)
                ' Keys are read only when no errors were recorded, from the last row. For example,
                ' key columns ITEM and LOC give a two-value array in that order.
                If Not CheckForErrors() AndAlso dt.Rows.Count > 0 Then
                    Dim row As DataRow = dt.Rows(dt.Rows.Count - 1)
                    Return keyColumns.Select(Function(c) row(c)).ToArray()
                End If
            Catch ex As Exception
                AddError(ex.Message)
            End Try
        End Using
        ' Every failure path ends here, with this one string in place of the keys and the errors
        ' kept in the session. Callers must check for it, because it has the same array type as
        ' real keys.
        Return New Object() {"Failed to generate Keys"}
    End Function

    Public Function GenericCreate(table As String, record As ExpandoObject, mapping As Dictionary(Of String, TableColDef), mapType As MapFormat) As MISourceComponent
        ' keys Nothing tells GenericWrite to add a new row. The last MapDataRow argument is False
        ' here and True on update.
        Return GenericWrite(table, record, Nothing, Sub(dr) MapDataRow(dr, record, mapping, mapType, False))
    End Function

    Public Function GenericCreate(table As String, record As ExpandoObject, mapping As Dictionary(Of String, GenericTableColDef), lookup As Dictionary(Of String, String), mapType As MapFormat) As MISourceComponent
        ' Same as the other create, with lookup passed on to MapDataRow.
        Return GenericWrite(table, record, Nothing, Sub(dr) MapDataRow(dr, record, mapping, lookup, mapType, False))
    End Function

    Public Function GenericUpdate(table As String, record As ExpandoObject, mapping As Dictionary(Of String, TableColDef), mapType As MapFormat) As MISourceComponent
        ' Keys come from the record itself with unformat False, so they are used as the record
        ' holds them. tableStructure is Nothing, so the mapping's key order applies.
        Return GenericWrite(table, record, GetKeys(mapping, record, Nothing, mapType, False, table), Sub(dr) MapDataRow(dr, record, mapping, mapType, True))
    End Function

    Public Function GenericUpdate(table As String, record As ExpandoObject, mapping As Dictionary(Of String, GenericTableColDef), lookup As Dictionary(Of String, String), mapType As MapFormat) As MISourceComponent
        ' Keys are read under description or column name, as mapType says, then the row is filled
        ' as an update.
        Return GenericWrite(table, record, GetKeys(mapping, lookup, record, Nothing, mapType), Sub(dr) MapDataRow(dr, record, mapping, lookup, mapType, True))
    End Function

    Public Function GenericDelete(table As String, record As ExpandoObject, mapping As Dictionary(Of String, TableColDef), mapType As MapFormat) As MISourceComponent
        ' Delete reads the row by its keys just as update does, then marks it deleted, and Update
        ' sends the deletion.
        Return GenericWrite(table, record, GetKeys(mapping, record, Nothing, mapType, False, table), Sub(dr) dr.Delete())
    End Function

    Public Function GenericDelete(table As String, record As ExpandoObject, mapping As Dictionary(Of String, GenericTableColDef), lookup As Dictionary(Of String, String), mapType As MapFormat) As MISourceComponent
        ' Same as the other delete, with keys read by the generic GetKeys.
        Return GenericWrite(table, record, GetKeys(mapping, lookup, record, Nothing, mapType), Sub(dr) dr.Delete())
    End Function

    ''' <summary>
    ''' Updates each record in turn on one source; the first record that fails stops the batch.
    ''' </summary>
    Public Function GenericBatchUpdate(table As String, records As IEnumerable(Of ExpandoObject), mapping As Dictionary(Of String, GenericTableColDef), lookup As Dictionary(Of String, String), mapType As MapFormat) As MISourceComponent
        ' Each record gets its own source from GenericUpdate. The previous source is disposed
        ' before the next one is made, so only the last is returned, and the caller must dispose
        ' it.
        Dim src As MISourceComponent = Nothing
        For Each record In records
            If src IsNot Nothing Then src.Dispose()
            src = GenericUpdate(table, record, mapping, lookup, mapType)
            ' Each source is new, so ErrorTable holds only that record's errors. Records before
            ' the failing one have already been written.
            If src.ErrorTable.Rows.Count > 0 Then Exit For
        Next
        ' With no records at all, a fresh source is opened on the table. The caller still gets a
        ' source, with the table's structure or an error row if the table is unknown.
        If src Is Nothing Then
            src = New MISourceComponent
            OpenTable(src, table)
        End If
        Return src
    End Function

    ''' <summary>
    ''' Fills the request row of a process table from record (with its serial/lot rows), then runs
    ''' operation op. The explicit tables are read along with it, each with pageSize rows.
    ''' </summary>
    Public Function GenericProcess(tableName As String, record As ExpandoObject, mapping As Dictionary(Of String, ProcessTableColDef), lookup As Dictionary(Of String, String), mapType As MapFormat, Optional sltInfos As List(Of SLTInfo) = Nothing, Optional op As Integer = 0, Optional explicitTables As String() = Nothing, Optional pageSize As Integer = 0) As MISourceComponent
        ' The source is not disposed here but returned, so the caller owns it.
        ClearErrors()
        Dim src As New MISourceComponent
        Try
            ' A pageSize of 0 becomes -1, the value GetTable passes by default.
            src.ListCollection.Add(GetCl(tableName, True, If(pageSize = 0, -1, pageSize)))
            ' Nothing for explicitTables is treated as no extra tables.
            For Each explicitTable In If(explicitTables, New String() {})
                src.ListCollection.Add(GetCl(explicitTable, True, If(pageSize = 0, -1, pageSize)))
            Next
            src.CreateDataSet(False, False)
            Dim dt As DataTable = src.DS.Tables(tableName)
            ' The first row read is reused if there is one. Otherwise a detached new row is filled
            ' and then added.
            Dim dr As DataRow = If(dt.Rows.Count > 0, dt.Rows(0), dt.NewRow())
            MapDataRow(dr, record, mapping, lookup, mapType, False)
            ' Only a new row is detached. Rows.Add on a row that already belongs to the table
            ' throws, hence the check.
            If dr.RowState = DataRowState.Detached Then dt.Rows.Add(dr)
            ' Serial/lot rows are created only when there is at least one entry.
            If sltInfos IsNot Nothing AndAlso sltInfos.Count > 0 Then CreateSLPRCFromSLInfo(src, sltInfos)
            src.FlushDT(tableName)
            ' op picks the operation; the default 0 matches the other process calls here.
            src.ProcessTable(tableName, op, True, False, Nothing)
        Catch ex As Exception
            ' An exception becomes an error row on the source instead of escaping, so
            ' ConvertErrors still runs and the source is still returned.
            AddSourceError(src, tableName, ex)
        End Try
        ConvertErrors(src.ErrorTable)
        Return src
    End Function

    ''' <summary>
    ''' Assigns bins to the lines of a logged transaction: one MIBINQ row per entry of binProcList
    ''' for the log entry and detail given, processed together.
    ''' </summary>
    Public Function ApplyBinAssignments(itemId As String, logTranDt As String, logUserId As String, logEntry As Integer, logDetail As Integer, binProcList As List(Of ExpandoObject), mapping As Dictionary(Of String, TableColDef)) As MISourceComponent
        ' The source is returned undisposed, and its ErrorTable carries any failure.
        ClearErrors()
        Dim src As New MISourceComponent
        Try
            src.ListCollection.Add(GetCl("MIBINQ", True, -1))
            src.CreateDataSet(False, False)
            Dim dt As DataTable = src.DS.Tables("MIBINQ")
            ' Rows the read brought back are dropped, so only the given assignments are processed.
            dt.Clear()
            ' Nothing for binProcList gives no rows, and the empty table is still flushed and
            ' processed.
            For Each item In If(binProcList, New List(Of ExpandoObject))
                Dim dr As DataRow = dt.NewRow()
                ' MapOnly fills the row from the entry. The log fields below then overwrite
                ' whatever the mapping set, but itemId is filled only where the mapping left it
                ' null.
                MapDataRow(dr, item, mapping, MapFormat.MapOnly, False)
                ' An entry without itemId takes the argument's value; an entry with its own itemId
                ' keeps it.
                If dt.Columns.Contains("itemId") AndAlso IsDBNull(dr("itemId")) Then dr("itemId") = itemId
                ' Each field is set only when the table has that column, so a table without one
                ' does not throw.
                If dt.Columns.Contains("logTranDt") Then dr("logTranDt") = logTranDt
                If dt.Columns.Contains("logUserId") Then dr("logUserId") = logUserId
                If dt.Columns.Contains("logEntry") Then dr("logEntry") = logEntry
                If dt.Columns.Contains("logDetail") Then dr("logDetail") = logDetail
                dt.Rows.Add(dr)
            Next
            src.FlushDT("MIBINQ")
            ' All the rows are processed together in one call, with operation 0.
            src.ProcessTable("MIBINQ", 0, True, False, Nothing)
        Catch ex As Exception
            AddSourceError(src, "MIBINQ", ex)
        End Try
        ConvertErrors(src.ErrorTable)
        Return src
    End Function

    ''' <summary>
    ''' Create (keys Nothing: a new row), update or delete (the row read by keys) one record of
    ''' table, then send it with Update. A failure is left as a row of the source's ErrorTable.
    ''' </summary>
    Private Function GenericWrite(table As String, record As ExpandoObject, keys As Object(), fill As Action(Of DataRow)) As MISourceComponent
        ' Errors are cleared first, so only this write's errors are converted below.
        ClearErrors()
        Dim src As New MISourceComponent
        Try
            ' Nothing here means the table is unknown. OpenTable has already put an error row on
            ' the source, so nothing is written.
            Dim dt As DataTable = OpenTable(src, table)
            If dt IsNot Nothing Then
                Dim dr As DataRow
                If keys Is Nothing Then
                    ' On create, old rows are dropped so that the new row is the only change
                    ' flushed.
                    dt.Clear()
                    dr = dt.NewRow()
                    fill(dr)
                    dt.Rows.Add(dr)
                Else
                    ' The row is read into the same table by its keys.
                    src.ReadOne(table, keys, False)
                    ' With a primary key, the row is found by the key values, which must be in
                    ' primary key order. Without one, the first row read is taken.
                    dr = If(dt.PrimaryKey.Length > 0, dt.Rows.Find(keys), dt.Rows.Cast(Of DataRow).FirstOrDefault())
                    ' A missing row throws, and the Catch below turns that into an error row. For
                    ' example, table T with keys A1 and 5 gives "No T record has the key A1, 5".
                    If dr Is Nothing Then Throw New ArgumentException(String.Format("No {0} record has the key {1}", table, String.Join(", ", keys)))
                    fill(dr)
                End If
                src.FlushDT(table)
                ' Update sends the flushed changes.
                src.Update()
                ' Changes are accepted only when no error was reported, so after a failed write
                ' the row's changes stay pending in the returned dataset.
                If src.ErrorTable.Rows.Count = 0 Then src.DS.AcceptChanges()
            End If
        Catch ex As Exception
            ' The exception becomes an error row, so the caller sees every failure through the
            ' source's ErrorTable.
            AddSourceError(src, table, ex)
        End Try
        ConvertErrors(src.ErrorTable)
        Return src
    End Function

    ''' <summary>
    ''' One entry of a custom field's pick list (pList, split on commas): its label without the
    ''' quotes, and its position, which is the value stored for it.
    ''' </summary>
    Private Shared Function GetPresentsTupleList(entry As String, index As Integer) As Tuple(Of String, Integer)
        ' Trims spaces, then the double quotes around the entry. For example, ' "Red" ' at index 2
        ' gives (Red, 2).
        Return Tuple.Create(entry.Trim().Trim(""""c), index)
    End Function

    ''' <summary>
    ''' Reads the structure of table into src; Nothing when src has no such table (its error, or
    ''' one saying so, is then in the source's ErrorTable).
    ''' </summary>
    Private Function OpenTable(src As MISourceComponent, table As String) As DataTable
        ' False and -1 go where GetTable passes isReadOnly and maxRows, so the table is opened
        ' writable.
        src.ListCollection.Add(GetCl(table, False, -1))
        src.CreateDataSet(False, False)
        If src.DS IsNot Nothing AndAlso src.DS.Tables.Contains(table) Then Return src.DS.Tables(table)
        ' An error row is added only when the source has reported none, so the source's own error
        ' is not doubled.
        If src.ErrorTable.Rows.Count = 0 Then AddSourceError(src, table, New ArgumentException(String.Format("No table definition for {0}", table)))
        Return Nothing
    End Function

    ''' <summary>
    ''' One error row, in the column order of the source's ErrorTable (PRIORITY, TABLE, ERRMSG,
    ''' ERRCODE, EXCEPTION_MSG, FRIENDLY_NAME, FRIENDLY_KEY).
    ''' </summary>
    Private Shared Sub AddSourceError(src As MISourceComponent, table As String, ex As Exception)
        ' An ErrorTable without columns gets these seven first so the row below fits; existing
        ' columns are used as they are.
        If src.ErrorTable.Columns.Count = 0 Then
            For Each col In {"PRIORITY", "TABLE", "ERRMSG", "ERRCODE", "EXCEPTION_MSG", "FRIENDLY_NAME", "FRIENDLY_KEY"}
                src.ErrorTable.Columns.Add(col)
            Next
        End If
        ' Priority and error code are 0, with the exception's message and full text, and an empty
        ' friendly name and key.
        src.ErrorTable.Rows.Add(0, table, ex.Message, 0, ex.ToString(), "", "")
    End Sub

End Class
