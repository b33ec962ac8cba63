Imports IxviLor.Client.MISourceComponent
Imports IxviLor.SharedGlobals.MIGlobalConversions
Imports IxviLor.SharedGlobals.MIGlobalErrors
Imports IxviLor.SharedGlobals.MISharedGlobalFuncs
Imports IxviLor.ClientGlobals.MIGlobalUtils
Imports IxviLor.NetControlLibrary.frmLoader
Imports IxviLor.GlobalFiles.MIGlobalFiles
Imports IxviLor.TblDefManager.MITblDefManager
Imports IxviLor.ClientGlobals

Partial Public Class MI_IAPI


    ''' <summary>
    ''' Checks moving a stock item to sales through the shared direct-transaction check, with no BOM
    ''' revision. Here the auto-build default is AS_SET, not the ALWAYS used by the assembly
    ''' checks below. This is the only wrapper that forwards a sales item.
    ''' </summary>
    Public Function CheckTransferItemToSalesRequirements(itemNo As String, _
       qty As Decimal, sbmLocation As String, _
       Optional binNo As String = Nothing, Optional reverse As Boolean = False, Optional salesItem As String = Nothing, _
       Optional ByVal jobId As String = Nothing, _
       Optional autoBuildOverride As gAutoBuild = gAutoBuild.AS_SET) As List(Of ItemInfo)
        ' Every direct-transaction wrapper in this file passes Nothing for the two arguments that
        ' follow the auto-build value.
        Return CheckDirectTransactionRequirements(gTransTypes.SALES_ITEM, itemNo, Nothing, qty, sbmLocation, binNo, reverse, autoBuildOverride, Nothing, Nothing, salesItem, jobId)
    End Function

    ''' <summary>
    ''' The BOM item and revision go straight to the shared check together with bin, job and the
    ''' auto-build setting. This wrapper does no formatting or validation of its own.
    ''' </summary>
    Public Function CheckBuildAssemblyRequirements(bomItem As String,
                                                   bomRev As String,
                                                   qty As Decimal,
                                                   location As String,
                                                   Optional ByVal binNo As String = Nothing,
                                                   Optional reverse As Boolean = False,
                                                   Optional ByVal jobId As String = Nothing,
                                                   Optional AutoBuild As gAutoBuild = gAutoBuild.ALWAYS) As List(Of ItemInfo)
        Return CheckDirectTransactionRequirements(gTransTypes.BUILD_STK, bomItem, bomRev, qty, location, binNo, reverse, AutoBuild, Nothing, Nothing, Nothing, jobId)
    End Function

    ''' <summary>
    ''' Allocate and dispense take no bin parameter, so both pass Nothing in the bin position of the
    ''' shared check.
    ''' </summary>
    Public Function CheckAllocateAssemblyComponentsRequirements(bomItem As String, bomRev As String, qty As Decimal, location As String, Optional reverse As Boolean = False, Optional ByVal jobId As String = Nothing, Optional ByVal AutoBuild As gAutoBuild = gAutoBuild.ALWAYS) As List(Of ItemInfo)
        Return CheckDirectTransactionRequirements(gTransTypes.COMMIT_STK, bomItem, bomRev, qty, location, Nothing, reverse, AutoBuild, Nothing, Nothing, Nothing, jobId)
    End Function

    ''' <summary>
    ''' Here AutoBuild comes before jobId, the reverse of the allocate check. Callers passing these
    ''' two positionally must not assume the two signatures line up.
    ''' </summary>
    Public Function CheckDispenseAssemblyComponentsRequirements(bomItem As String, bomRev As String, qty As Decimal, location As String, Optional reverse As Boolean = False, Optional ByVal AutoBuild As gAutoBuild = gAutoBuild.ALWAYS, Optional ByVal jobId As String = Nothing) As List(Of ItemInfo)
        Return CheckDirectTransactionRequirements(gTransTypes.DISP_STK_KIT, bomItem, bomRev, qty, location, Nothing, reverse, AutoBuild, Nothing, Nothing, Nothing, jobId)
    End Function

    ''' <summary>
    ''' Scrapping WIP is checked against a single item with no revision, with bin and job forwarded
    ''' as given.
    ''' </summary>
    Public Function CheckScrapWIPComponentRequirements(itemNo As String,
                                                       qty As Decimal,
                                                       location As String,
                                                       Optional ByVal binNo As String = Nothing,
                                                       Optional reverse As Boolean = False,
                                                       Optional ByVal jobId As String = Nothing,
                                                       Optional ByVal AutoBuild As gAutoBuild = gAutoBuild.ALWAYS) As List(Of ItemInfo)
        Return CheckDirectTransactionRequirements(gTransTypes.SCRAP_COMPONENT, itemNo, Nothing, qty, location, binNo, reverse, AutoBuild, Nothing, Nothing, Nothing, jobId)
    End Function

#Region " Purchase Order Functions "

    ''' <summary>
    ''' Checks receiving an item from a supplier outside a PO. It fills the MIXCHK request for
    ''' today's date in check mode with type kiPOReceive, processes it and returns the preview list.
    ''' On any failure it returns Nothing and leaves the reasons in the error list.
    ''' </summary>
    Public Function CheckReceiveItemFromSupplierRequirements(supplierNo As String, _
                                                   ByVal itemNo As String, _
                                                   location As String, _
                                                   ByVal qty As Decimal, _
                                                   Optional ByVal binNo As String = Nothing, _
                                                   Optional useLotQty As Boolean = False, _
                                                   Optional reverse As Boolean = False, _
                                                   Optional ByVal jobId As String = Nothing, _
                                                   Optional ByVal cost As Decimal = 0) As List(Of ItemInfo)

        ' Clearing first means CheckForErrors below reports only errors raised during this call.
        ClearErrors()

        ' Records whether this call opened the session, so the Finally block logs off only in that
        ' case. A caller who was already logged on stays logged on afterwards.
        Dim bolLogonPerformed As Boolean = False
        If Not loggedOn Then
            If Not Logon(False) Then
                ' A failed logon returns before the Try, so no logoff is attempted.
                Return Nothing
            Else
                bolLogonPerformed = True
            End If
        End If

        ' Each key is passed through GetFormattedStringFromFieldMask for its MIXCHK column before
        ' it is written. Bin and job are formatted only when supplied, because a Nothing value is
        ' never written to the row at all.
        itemNo = GetFormattedStringFromFieldMask("MIXCHK", "itemId", itemNo, False)
        location = GetFormattedStringFromFieldMask("MIXCHK", "locId", location, False)
        If binNo IsNot Nothing Then binNo = GetFormattedStringFromFieldMask("MIXCHK", "binId", binNo, False)
        supplierNo = GetFormattedStringFromFieldMask("MIXCHK", "xvarSuplId", supplierNo, False)
        If jobId IsNot Nothing Then jobId = GetFormattedStringFromFieldMask("MIXCHK", "jobId", jobId, False)

        ' Every Return inside this Try, including the early error returns, still runs the Finally
        ' block. So DoLogoff is reached on each of them whenever this call did the logon.
        Try
            EnsureSrcXCHK()
            Dim src As MISourceComponent = srcXCHK
            With src
                ' This assumes the MIXCHK table already holds a row. If it is empty, Rows(0)
                ' throws, and the Catch turns that into an error message and a Nothing result.
                Dim row As DataRow = .DS.Tables("MIXCHK").Rows(0)
                With row
                    .Item("itemId") = itemNo
                    .Item("locId") = location
                    .Item("xvarSuplId") = supplierNo
                    .Item("date") = ConvertToISODateString(Date.Today)
                    ' The mode and dbMode pair selects the check variant on both levels, while the
                    ' kind of transaction travels separately in the type column.
                    .Item("mode") = gMIXCHKMode.CHECK
                    .Item("dbMode") = gMIXCHKDBMode.kiXCHKDBModeCheck
                    .Item("type") = gTransTypes.kiPOReceive
                    ' reverse goes into inverseDir, so the same request checks undoing a receipt
                    ' as well as making one.
                    .Item("inverseDir") = reverse
                    .Item("qty") = qty
                    ' useLotQty is stored in byLot and cost in xvarCost. When the caller gives no
                    ' cost, 0 is written.
                    .Item("byLot") = useLotQty
                    .Item("xvarCost") = cost
                    If binNo IsNot Nothing Then .Item("binId") = binNo
                    If jobId IsNot Nothing Then .Item("jobId") = jobId
                    ' The row is flushed before processing, and any error from that flush ends the
                    ' call. Processing therefore never runs on a row the source component
                    ' rejected.
                    src.FlushDT("MIXCHK", Nothing, row)
                    ConvertErrors(src.ErrorTable)
                    If CheckForErrors() Then Return Nothing
                    ' The MIXCHK table is processed only after a clean flush. Its errors are
                    ' checked the same way before ProcessPreviewResults builds the returned list.
                    ProcessTableAndWait(src, "MIXCHK", "Check Receive Item From Supplier Requirements", 100)
                    ConvertErrors(src.ErrorTable)
                    If CheckForErrors() Then Return Nothing
                    Return ProcessPreviewResults(src)
                End With
            End With

        Catch ex As Exception
            ' Any exception, including a missing row or a failed conversion, is reduced to its
            ' message in the error list. The caller gets Nothing, the same signal as a validation
            ' failure.
            AddError(ex.Message)
            Return Nothing
        Finally
            If bolLogonPerformed Then DoLogoff()
        End Try

    End Function

    ''' <summary>
    ''' Checks receiving against an existing PO line, with type kiPOBuild. Only the PO number is
    ''' formatted; the line, quantity and bin are written as given. The PO line's unit of measure
    ''' and stock conversion are attached to the first returned item.
    ''' </summary>
    Public Function CheckReceiveItemOnPORequirements(PONo As String, _
                                                     poLine As Integer, _
                                                     qty As Decimal, _
                                                     Optional usePOUnits As Boolean = False, _
                                                     Optional reverse As Boolean = False, _
                                                     Optional binNo As String = Nothing) As List(Of ItemInfo)

        ClearErrors()

        Dim bolLogonPerformed As Boolean = False
        If Not loggedOn Then
            If Not Logon(False) Then
                Return Nothing
            Else
                bolLogonPerformed = True
            End If
        End If

        PONo = GetFormattedStringFromFieldMask("MIXCHK", "xvarPOId", PONo, False)

        Try
            EnsureSrcXCHK()
            Dim src As MISourceComponent = srcXCHK
            With src
                Dim row As DataRow = .DS.Tables("MIXCHK").Rows(0)
                With row
                    .Item("xvarPOId") = PONo
                    .Item("xvarXol") = poLine
                    ' usePOUnits is written to byLot, the same column the supplier receipt fills
                    ' from useLotQty.
                    .Item("byLot") = usePOUnits
                    .Item("date") = ConvertToISODateString(Date.Today)
                    .Item("mode") = gMIXCHKMode.CHECK
                    .Item("dbMode") = gMIXCHKDBMode.kiXCHKDBModeCheck
                    .Item("type") = gTransTypes.kiPOBuild
                    .Item("inverseDir") = reverse
                    .Item("qty") = qty
                    If binNo IsNot Nothing Then .Item("binId") = binNo
                    ' This first flush names xvarXol, the PO line column. Its errors stop the call
                    ' before the row is read for PO details.
                    src.FlushDT("MIXCHK", "xvarXol", row)
                    ConvertErrors(src.ErrorTable)
                    If CheckForErrors() Then Return Nothing
                End With
                ' The row is fetched from the table again after the flush rather than reusing the
                ' earlier reference. The PO unit and conversion are then read from lookup columns
                ' keyed on PO id, revision and detail.
                row = .DS.Tables("MIXCHK").Rows(0)
                With row
                    ' Both values are captured here, before the second flush and processing, and
                    ' are held in locals until the result list exists.
                    Dim poUnits As String = ConvertToString(.Item("xvarPOId,xvarPORev,xvarXDtl@MIPOD>poUOfM"))
                    Dim poUnitsConversion As Decimal = ConvertToDecimal(.Item("xvarPOId,xvarPORev,xvarXDtl@MIPOD>poXStk"))
                    ' The second flush passes no column name, as the supplier receipt does, and is
                    ' followed by processing of MIXCHK.
                    src.FlushDT("MIXCHK", Nothing, row)
                    ConvertErrors(src.ErrorTable)
                    If CheckForErrors() Then Return Nothing
                    ProcessTableAndWait(src, "MIXCHK", "Check Receive Item On PO Requirements", 100)
                    ConvertErrors(src.ErrorTable)
                    If CheckForErrors() Then Return Nothing
                    Dim lst As List(Of ItemInfo) = ProcessPreviewResults(src)
                    ' A Nothing or empty result is returned untouched. Otherwise only lst(0)
                    ' carries the PO units: a conversion of 12 read from the line is set on item 0
                    ' and on no other item.
                    If lst IsNot Nothing AndAlso lst.Count > 0 Then
                        lst(0).poUnits = poUnits
                        lst(0).poUnitsConversion = poUnitsConversion
                    End If
                    Return lst
                End With
            End With

        Catch ex As Exception
            AddError(ex.Message)
            Return Nothing
        Finally
            If bolLogonPerformed Then DoLogoff()
        End Try

    End Function


#End Region
#Region " MO Functions "

    ''' <summary>
    ''' MO-level checks pass -1 where the detail checks pass moLine, and Nothing for the bin. All MO
    ''' checks default auto-build to Autobuild.Never unless the caller overrides it.
    ''' </summary>
    Public Function CheckReserveMORequirements(moId As String, qty As Decimal, Optional reverse As Boolean = False, Optional autoBuildOverride As Autobuild = Autobuild.Never) As List(Of ItemInfo)
        Return CheckMOTransactionRequirements(moId, qty, gMIXMOPCTypes.RESERVE_ASSY, reverse, autoBuildOverride, -1, Nothing)
    End Function

    ''' <summary>
    ''' stockUsage picks the transaction type. ReserveToWIP gives kiMOReserveWIP, and every other
    ''' value, including the default StockToWIP, gives kiMOIssue.
    ''' </summary>
    Public Function CheckStartMORequirements(moId As String, qty As Decimal, Optional stockUsage As StartStockUsage = StartStockUsage.StockToWIP, Optional reverse As Boolean = False, Optional autoBuildOverride As Autobuild = Autobuild.Never) As List(Of ItemInfo)
        Dim Type As gMIXMOPCTypes
        Select Case stockUsage
            Case StartStockUsage.ReserveToWIP
                Type = gMIXMOPCTypes.COMMIT_ASSY_RES
            Case Else
                Type = gMIXMOPCTypes.COMMIT_ASSY_STK
        End Select
        Return CheckMOTransactionRequirements(moId, qty, Type, reverse, autoBuildOverride, -1, Nothing)
    End Function

    ''' <summary>
    ''' This makes the same choice as CheckStartMORequirements but with the detail types.
    ''' ReserveToWIP gives kiMODetailReserveWIP and anything else gives kiMODetailIssue; the line
    ''' and bin are forwarded.
    ''' </summary>
    Public Function CheckStartMODetailRequirements(moId As String, moLine As Integer, qty As Decimal, Optional stockUsage As StartStockUsage = StartStockUsage.StockToWIP, Optional reverse As Boolean = False, Optional ByVal binNo As String = Nothing, Optional autoBuildOverride As Autobuild = Autobuild.Never) As List(Of ItemInfo)
        Dim Type As gMIXMOPCTypes
        Select Case stockUsage
            Case StartStockUsage.ReserveToWIP
                Type = gMIXMOPCTypes.COMMIT_ITEM_RES
            Case Else
                Type = gMIXMOPCTypes.COMMIT_ITEM_STK
        End Select
        Return CheckMOTransactionRequirements(moId, qty, Type, reverse, autoBuildOverride, moLine, binNo)
    End Function


    ''' <summary>
    ''' Reserving a detail line forwards the line and bin, as the detail start check does.
    ''' </summary>
    Public Function CheckReserveMODetailRequirements(moId As String, moLine As Integer, qty As Decimal, Optional reverse As Boolean = False, Optional ByVal binNo As String = Nothing, Optional autoBuildOverride As Autobuild = Autobuild.Never) As List(Of ItemInfo)
        Return CheckMOTransactionRequirements(moId, qty, gMIXMOPCTypes.RESERVE_ITEM, reverse, autoBuildOverride, moLine, binNo)
    End Function

    ''' <summary>
    ''' fromStock True selects kiMODetailScrap, while the default False selects kiMOScrap.
    ''' Auto-build is fixed at Never here and cannot be chosen by the caller.
    ''' </summary>
    Public Function CheckScrapMODetailRequirements(moId As String, moLine As Integer, qty As Decimal, Optional fromStock As Boolean = False, Optional reverse As Boolean = False, Optional ByVal binNo As String = Nothing) As List(Of ItemInfo)
        Dim Type As gMIXMOPCTypes = gMIXMOPCTypes.SCRAP_COMPONENT_WIP
        If fromStock Then Type = gMIXMOPCTypes.SCRAP_ITEM
        Return CheckMOTransactionRequirements(moId, qty, Type, reverse, Autobuild.Never, moLine, binNo)
    End Function


    ''' <summary>
    ''' Completion passes -1 for the line like the other order-level checks, but still forwards a
    ''' bin.
    ''' </summary>
    Public Function CheckCompleteMORequirements(moId As String, qty As Decimal, Optional reverse As Boolean = False, Optional autoBuildOverride As Autobuild = Autobuild.Never, Optional ByVal bin As String = Nothing) As List(Of ItemInfo)
        Return CheckMOTransactionRequirements(moId, qty, gMIXMOPCTypes.COMPLETE_ASSY, reverse, autoBuildOverride, -1, bin)
    End Function

    ''' <summary>
    ''' Transfer to sales fixes auto-build at AsSet, whereas the other MO checks default to Never
    ''' and let the caller override it.
    ''' </summary>
    Public Function CheckTransferMOToSalesRequirements(moId As String, qty As Decimal, Optional reverse As Boolean = False, Optional ByVal bin As String = Nothing) As List(Of ItemInfo)
        Return CheckMOTransactionRequirements(moId, qty, gMIXMOPCTypes.TRANSFER_TO_SALES, reverse, Autobuild.AsSet, -1, bin)
    End Function
#End Region

#Region " Work Order Functions "


    ''' <summary>
    ''' All work order checks pass the work order id and line to CheckWOTransactionRequirements.
    ''' Reserve and allocate forward no bin.
    ''' </summary>
    Public Function CheckReserveWorkOrderRequirements(workOrderId As String, workOrderLine As Integer, qty As Decimal, Optional reverse As Boolean = False, Optional autoBuildOverride As Autobuild = Autobuild.Never) As List(Of ItemInfo)
        Return CheckWOTransactionRequirements(workOrderId, workOrderLine, qty, gTransTypes.kiWOReserve, reverse, autoBuildOverride, Nothing)
    End Function

    ''' <summary>
    ''' ReserveToWIP maps to kiSHOPWorkOrderAllocateReserveComponentsToWIP. Every other stockUsage,
    ''' including the default, maps to kiSHOPWorkOrderAllocate.
    ''' </summary>
    Public Function CheckAllocateWorkOrderRequirements(workOrderId As String, workOrderLine As Integer, qty As Decimal, Optional stockUsage As StartStockUsage = StartStockUsage.StockToWIP, Optional reverse As Boolean = False, Optional autoBuildOverride As Autobuild = Autobuild.Never) As List(Of ItemInfo)
        Dim Type As gTransTypes
        Select Case stockUsage
            Case StartStockUsage.ReserveToWIP
                Type = gTransTypes.kiSHOPWorkOrderAllocateReserveComponentsToWIP
            Case Else
                Type = gTransTypes.kiSHOPWorkOrderAllocate
        End Select
        Return CheckWOTransactionRequirements(workOrderId, workOrderLine, qty, Type, reverse, autoBuildOverride, Nothing)
    End Function

    ''' <summary>
    ''' This is a three-way choice. FromWIP gives kiWOAssyCompleteFromWIP, FromReserve gives
    ''' kiWOAssyCompleteFromRsrv, and FromStock or any other value gives kiWOAssyCompleteFromStock.
    ''' </summary>
    Public Function CheckCompleteWorkOrderRequirements(workOrderId As String, workOrderLine As Integer, qty As Decimal, Optional stockUsage As CompleteStockUsage = CompleteStockUsage.FromStock, Optional reverse As Boolean = False, Optional autoBuildOverride As Autobuild = Autobuild.Never, Optional ByVal binNo As String = Nothing) As List(Of ItemInfo)
        Dim Type As gTransTypes
        Select Case stockUsage
            Case CompleteStockUsage.FromWIP
                Type = gTransTypes.kiWOAssyCompleteFromWIP
            Case CompleteStockUsage.FromReserve
                Type = gTransTypes.kiWOAssyCompleteFromRsrv
            Case Else
                Type = gTransTypes.kiWOAssyCompleteFromStock
        End Select
        Return CheckWOTransactionRequirements(workOrderId, workOrderLine, qty, Type, reverse, autoBuildOverride, binNo)
    End Function

    ''' <summary>
    ''' Auto-build is fixed at Never here, unlike the MO transfer to sales, which uses AsSet.
    ''' </summary>
    Public Function CheckTransferWorkOrderToSalesRequirements(workOrderId As String, workOrderLine As Integer, qty As Decimal, Optional reverse As Boolean = False, Optional ByVal binNo As String = Nothing) As List(Of ItemInfo)
        Return CheckWOTransactionRequirements(workOrderId, workOrderLine, qty, gTransTypes.kiWOTransferToSales, reverse, Autobuild.Never, binNo)
    End Function

#End Region


    ''' <summary>
    ''' Checks a shop-floor operation on a manufacturing order. It validates the scrap item, license
    ''' and permission, then reads the MO and confirms the operation is on it. It then fills row 0
    ''' of MIXMOPC in check mode and returns the preview list, or Nothing with errors recorded.
    ''' </summary>
    Public Function CheckShopOperationMORequirements(moId As String, _
                                                     opName As String, _
                                                     qty As Decimal, _
                                                     type As ShopOperationTypes, _
                                                     Optional runtime As Decimal = 0, _
                                                     Optional laborItem As String = Nothing, _
                                                     Optional scrapItem As String = Nothing, _
                                                     Optional autoBuildOverride As Autobuild = Autobuild.Never, _
                                                     Optional ByVal binId As String = Nothing) As List(Of ItemInfo)
        ClearErrors()

        Dim bolLogonPerformed As Boolean = False
        If Not loggedOn Then
            If Not Logon(False) Then
                Return Nothing
            Else
                bolLogonPerformed = True
            End If
        End If

        ' The MO id and operation are formatted before anything else. The MIMORD match below
        ' compares against the formatted opName, so this step must stay ahead of that loop.
        moId = GetFormattedStringFromFieldMask("MIXMOPC", "mohId", moId, False)
        opName = GetFormattedStringFromFieldMask("MIXMOPC", "opCode", opName, False)
        If laborItem IsNot Nothing Then laborItem = GetFormattedStringFromFieldMask("MIXMOPC", "itemId", laborItem, False)
        If scrapItem IsNot Nothing Then scrapItem = GetFormattedStringFromFieldMask("MIXMOPC", "itemId", scrapItem, False)

        ' A component scrap needs a non-blank item, because ScrapAssembly writes a blank item with
        ' the same transaction type. Without this test the two requests could not be told apart.
        If type = ShopOperationTypes.ScrapComponent Then
            If scrapItem Is Nothing OrElse scrapItem.Trim.Length = 0 Then
                AddError("You have specified scrapping a component but have not specified a component Item No.!")
                Return Nothing
            End If
        End If

        Try
            Dim str As String
            ' If either check returns a non-Nothing string, the call ends with that string as its
            ' error, before any source component is used.
            str = MIPermissions.CheckLicense2(23)
            If str IsNot Nothing Then
                AddError(str)
                Return Nothing
            End If
            str = MIPermissions.CheckPermission2(70)
            If str IsNot Nothing Then
                AddError(str)
                Return Nothing
            End If
            EnsureSrcXMOPC()
            Dim src As MISourceComponent = srcXMOPC
            With src
                ' The scan below relies on MIMORD holding this MO's operations after the read. A
                ' read that raises no error but yields no header row is reported as not found.
                .ReadOne("MIMOH", (New Object() {moId}))
                ConvertErrors(.ErrorTable)
                If CheckForErrors() Then Return Nothing
                If .DS.Tables("MIMOH").Rows.Count = 0 Then
                    AddError("Mfg. Order " & moId & " not found!")
                    Return Nothing
                End If
                Dim bol As Boolean = False
                ' The first MIMORD row whose opCode equals the formatted opName is enough. If no
                ' row matches, the call stops before the request row is touched.
                For Each dr As DataRow In .DS.Tables("MIMORD").Rows
                    If ConvertToString(dr.Item("opCode")) = opName Then
                        bol = True
                        Exit For
                    End If
                Next
                If Not bol Then
                    AddError("Operation " & opName & " for Mfg. Order " & moId & " not found!")
                    Return Nothing
                End If

                Dim row As DataRow = .DS.Tables("MIXMOPC").Rows(0)
                With row
                    .Item("mohId") = moId
                    .Item("opCode") = opName
                    .Item("date") = ConvertToISODateString(Date.Today)
                    ' The auto-build override is written into ovride as its enum value.
                    .Item("ovride") = autoBuildOverride
                    .Item("mode") = gMIXMOPCMode.kiSvcCheck
                    .Item("dbMode") = gMIXCHKDBMode.kiXCHKDBModeCheck

                    ' Start and Complete set only the type. LogTime also writes runtime, LogLabor
                    ' writes the labor item and runtime, and ScrapComponent writes the item
                    ' checked above. A value outside these cases leaves the type column unchanged.
                    Select Case type
                        Case ShopOperationTypes.Start
                            .Item("type") = gMIXMOPCTypes.START_OPERATION
                        Case ShopOperationTypes.Complete
                            .Item("type") = gMIXMOPCTypes.COMPLETE_OPERATION
                        Case ShopOperationTypes.LogTime
                            .Item("runtime") = runtime
                            .Item("type") = gMIXMOPCTypes.LOG_TIME
                        Case ShopOperationTypes.LogLabor
                            .Item("itemId") = laborItem
                            .Item("runtime") = runtime
                            .Item("type") = gMIXMOPCTypes.DISPENSE_LABOR
                        Case ShopOperationTypes.ScrapComponent
                            .Item("itemId") = scrapItem
                            .Item("type") = gMIXMOPCTypes.SCRAP_OPERATION
                        Case ShopOperationTypes.ScrapAssembly
                            .Item("itemId") = "" 'blank item to scrap assembly operation
                            .Item("type") = gMIXMOPCTypes.SCRAP_OPERATION
                    End Select

                    ' qty is written for every operation, and the bin only when supplied.
                    .Item("qty") = qty
                    If binId IsNot Nothing Then .Item("binId") = binId
                    ' This follows the same flush, check, process, check sequence as the receipt
                    ' checks, here on MIXMOPC.
                    src.FlushDT("MIXMOPC", Nothing, row)
                    ConvertErrors(src.ErrorTable)
                    If CheckForErrors() Then Return Nothing
                    ProcessTableAndWait(src, "MIXMOPC", "Check Shop Operation MO Requirements", 100)
                    ConvertErrors(src.ErrorTable)
                    If CheckForErrors() Then Return Nothing
                    Return ProcessPreviewResults(src)
                End With
            End With

        Catch ex As Exception
            AddError(ex.Message)
            Return Nothing
        Finally
            If bolLogonPerformed Then DoLogoff()
        End Try


    End Function

    ''' <summary>
    ''' Checks a shop operation on a work order line. The line must refer to a manufacturing order,
    ''' and the operation is validated against that order's operations, not the work order's. The
    ''' request goes into MIXWOPC with the line's wodId, and this variant takes no bin.
    ''' </summary>
    Public Function CheckShopOperationWorkOrderRequirements(WorkOrderId As String, _
                                                     WorkOrderLine As Integer, _
                                                     opName As String, _
                                                     qty As Decimal, _
                                                     type As ShopOperationTypes, _
                                                     Optional runtime As Decimal = 0, _
                                                     Optional laborItem As String = Nothing, _
                                                     Optional scrapItem As String = Nothing, _
                                                     Optional autoBuildOverride As Autobuild = Autobuild.Never) As List(Of ItemInfo)
        ClearErrors()

        Dim bolLogonPerformed As Boolean = False
        If Not loggedOn Then
            If Not Logon(False) Then
                Return Nothing
            Else
                bolLogonPerformed = True
            End If
        End If

        ' These values are formatted against MIXWOPC columns, not the MIXMOPC columns used by the
        ' MO variant.
        WorkOrderId = GetFormattedStringFromFieldMask("MIXWOPC", "wohId", WorkOrderId, False)
        opName = GetFormattedStringFromFieldMask("MIXWOPC", "opCode", opName, False)
        If laborItem IsNot Nothing Then laborItem = GetFormattedStringFromFieldMask("MIXWOPC", "itemId", laborItem, False)
        If scrapItem IsNot Nothing Then scrapItem = GetFormattedStringFromFieldMask("MIXWOPC", "itemId", scrapItem, False)

        If type = ShopOperationTypes.ScrapComponent Then
            If scrapItem Is Nothing OrElse scrapItem.Trim.Length = 0 Then
                AddError("You have specified scrapping a component but have not specified a component Item No.!")
                Return Nothing
            End If
        End If

        Try
            Dim str As String
            str = MIPermissions.CheckLicense2(23)
            If str IsNot Nothing Then
                AddError(str)
                Return Nothing
            End If
            str = MIPermissions.CheckPermission2(70)
            If str IsNot Nothing Then
                AddError(str)
                Return Nothing
            End If
            ' The work order check runs through the same source component as the MO check. It
            ' reads MIWOH, MIWOD, MIMOH and MIMORD and writes MIXWOPC through that one instance.
            EnsureSrcXMOPC()
            Dim src As MISourceComponent = srcXMOPC
            With src
                .ReadOne("MIWOH", (New Object() {WorkOrderId}))
                ConvertErrors(.ErrorTable)
                If CheckForErrors() Then Return Nothing
                If .DS.Tables("MIWOH").Rows.Count = 0 Then
                    AddError("Work Order " & WorkOrderId & " not found!")
                    Return Nothing
                End If
                Dim bol As Boolean = False
                Dim dr As DataRow
                Dim wodId As Integer = 0
                Dim moId As String = Nothing
                For Each dr In .DS.Tables("MIWOD").Rows
                    If ConvertToInteger(dr.Item("lineNbr")) = WorkOrderLine Then
                        bol = True
                        wodId = ConvertToInteger(dr.Item("wodId"))
                        If IsDBNull(dr.Item("mohId")) Then
                            AddError("Line " & WorkOrderLine & " for Work Order " & WorkOrderId & " does not refer to a Mfg. Order!")
                            Return Nothing
                        End If
                        moId = ConvertToString(dr.Item("mohId"))
                        Exit For
                    End If
                Next
                If Not bol Then
                    AddError("Line " & WorkOrderLine & " for Work Order " & WorkOrderId & " not found!")
                    Return Nothing
                End If
                ' The second read loads the MO named on the line. The operation test then runs
                ' against that MO's MIMORD rows.
                .ReadOne("MIMOH", (New Object() {moId}))
                ConvertErrors(.ErrorTable)
                If CheckForErrors() Then Return Nothing
                If .DS.Tables("MIMOH").Rows.Count = 0 Then
                    AddError("Mfg. Order " & moId & " referred to on Work Order " & WorkOrderId & " Line " & WorkOrderLine & " not found!")
                    Return Nothing
                End If
                ' bol is reset because the line search left it True.
                bol = False
                For Each dr In .DS.Tables("MIMORD").Rows
                    If ConvertToString(dr.Item("opCode")) = opName Then
                        bol = True
                        Exit For
                    End If
                Next
                If Not bol Then
                    AddError("Operation " & opName & " for Mfg. Order " & moId & " referred to on Work Order " & WorkOrderId & " Line " & WorkOrderLine & " not found!")
                    Return Nothing
                End If
                Dim row As DataRow = .DS.Tables("MIXWOPC").Rows(0)
                With row
                    .Item("wohId") = WorkOrderId
                    .Item("wodId") = wodId
                    .Item("opCode") = opName
                    .Item("date") = ConvertToISODateString(Date.Today)
                    .Item("ovride") = autoBuildOverride
                    .Item("mode") = gMIXMOPCMode.kiSvcCheck
                    .Item("dbMode") = gMIXCHKDBMode.kiXCHKDBModeCheck

                    ' This uses the same mapping as the MO check but with the WO operation types.
                    ' ScrapAssembly again reuses the component scrap type.
                    Select Case type
                        Case ShopOperationTypes.Start
                            .Item("type") = gMIXWOPCShopOps.START_OPERATION
                        Case ShopOperationTypes.Complete
                            .Item("type") = gMIXWOPCShopOps.COMPLETE_OPERATION
                        Case ShopOperationTypes.LogTime
                            .Item("runtime") = runtime
                            .Item("type") = gMIXWOPCShopOps.LOG_TIME
                        Case ShopOperationTypes.LogLabor
                            .Item("runtime") = runtime
                            .Item("itemId") = laborItem
                            .Item("type") = gMIXWOPCShopOps.DISPENSE_LABOR
                        Case ShopOperationTypes.ScrapComponent
                            .Item("itemId") = scrapItem
                            .Item("type") = gMIXWOPCShopOps.SCRAP_OPERATION
                        Case ShopOperationTypes.ScrapAssembly
                            .Item("itemId") = "" 'specify "" to scrap the assembly item
                            .Item("type") = gMIXWOPCShopOps.SCRAP_OPERATION
                    End Select

                    ' Unlike the MO variant, no bin is written here; only qty follows the
                    ' operation fields before the flush and processing.
                    .Item("qty") = qty
                    src.FlushDT("MIXWOPC", Nothing, row)
                    ConvertErrors(src.ErrorTable)
                    If CheckForErrors() Then Return Nothing
                    ProcessTableAndWait(src, "MIXWOPC", "Check Shop Operation WO Requirements", 100)
                    ConvertErrors(src.ErrorTable)
                    If CheckForErrors() Then Return Nothing
                    Return ProcessPreviewResults(src)
                End With
            End With

        Catch ex As Exception
            AddError(ex.Message)
            Return Nothing
        Finally
            If bolLogonPerformed Then DoLogoff()
        End Try


    End Function

End Class
