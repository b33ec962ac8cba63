Option Strict Off
Option Explicit On

Imports Interop.QBFC12
Imports IxviLor.ClientGlobals
Imports IxviLor.ClientGlobals.MIUtils
Imports IxviLor.ClientGlobals.MIFormatService

Partial Public Class MIQBInterface
    Inherits MIAccountingInterface

    ''' <summary>
    ''' The function computes one target quantity per distinct sales item and spreads it across the
    ''' rows that share that item. Errors are added to errTable, which is also what the function
    ''' returns.
    ''' </summary>
    Public Overrides Function UpdateQuantitiesForTransfer(ByRef procTable As DataTable, ByVal level As Integer, ByVal reverse As Boolean, ByVal salesLoc As Object) As DataTable
        'THIS WILL UPDATE THE QUANTITIES ON THE TRANASFER TABLE TO MEET THE DESIRED REQUEST

        If procTable.Rows.Count = 0 Then
            'NOTHING TO DO
            Call InsertErrRow(errTable, 0, "", rmLocal.GetString("qbTransferListEmpty"), 0, "", "", False)
            Return errTable
        End If

        ' Only levels 1, 2 and 4 are handled by the Select Case below, so any other value is
        ' rejected here before logging on.
        If Not level = 1 And Not level = 4 And Not level = 2 Then
            'UNSUPPORTED LEVEL
            Call InsertErrRow(errTable, 0, "", rmLocal.GetString("qbUnsupportedLevel"), 0, "", "", False)
            Return errTable
        End If

        'first, log on
        Dim logOff As Boolean = False

        ' A session opened here is closed again in Finally; an existing session is kept open and
        ' only ClearRequests is called on it.
        If Not IsLoggedOn() Then

            If Not Me.LogOn(False, False) Then
                Return errTable
            Else
                logOff = True
            End If

        Else
            ClearRequests()
        End If

        Dim status As New MIConnectStatus(InterfaceDisplayName)
        status.Show()

        'create a collection of unique sales item names
        Dim uniqueSit As New ArrayList
        ' Every row starts at zero, so an item that is skipped, missing or not an inventory type
        ' ends with no transfer.
        For Each mr As DataRow In procTable.Rows
            'set the Qty to zero
            If Not uniqueSit.Contains(mr("sales")) Then
                uniqueSit.Add(mr("sales"))
            End If
            mr.Item("qty") = 0
        Next

        Try

            Dim ctr As Integer = 0

            ' This call is made before the loop; the per-site branch below depends on
            ' isUsingMultilocationInventory.
            Me.UsingMultilocationInventory(False)

            For Each sin As String In uniqueSit
                ' Check for abort
                ctr += 1
                ' ctr is incremented first, so progress runs from 1/n*100 up to exactly 100; with
                ' 4 items the values are 25, 50, 75 and 100.
                Dim perc = ctr / uniqueSit.Count * 100
                Dim msgArgs(0) As String
                msgArgs(0) = sin
                status.UpdateStatus(MessageReplace(rmLocal, "checkingNeededQuantities", msgArgs), perc)

                ' Single quotes are doubled for the Select filter, so a name such as Bob's becomes
                ' 'Bob''s' and does not break the expression.
                Dim drs() As DataRow = procTable.Select("sales = '" & sin.Replace("'", "''") & "'")

                Dim qty As Double

                'get the current level and qty here
                Dim qbItem As Object = GetSalesItem(sin)

                ' qty is reset for every item so a value left over from the previous item is never
                ' carried forward.
                qty = 0

                If Not qbItem Is Nothing Then

                    ' Only inventory parts and assemblies get a computed quantity; other item
                    ' types keep qty at 0 and fall through to the row loop.
                    If TypeOf qbItem Is IItemInventoryRet OrElse TypeOf qbItem Is IItemInventoryAssemblyRet Then
                        'get qty on sales order, 
                        Dim reOrder As Double = 0
                        Dim current2 As Double = 0
                        Dim sOrder As Double = 0

                        ' The per-site figures are used only when multi-location inventory is on
                        ' and a non-blank salesLoc was passed; otherwise the item's company-wide
                        ' figures are read.
                        If isUsingMultilocationInventory AndAlso Not IsDBNull(salesLoc) AndAlso salesLoc.Trim.Length > 0 Then
                            'multiple location inventory
                            Dim sitir As IItemSitesRet = GetSalesItemSite(sin, salesLoc)
                            ' A missing site record leaves current2 and sOrder at 0 and takes only
                            ' the reorder or build point from the item. At level 4 this transfers
                            ' the full point, e.g. a reorder point of 20 gives qty 20.
                            If Not sitir Is Nothing Then
                                ' Assemblies use the build point and inventory parts use the
                                ' reorder level. A field that is absent in the response leaves the
                                ' value at 0.
                                If qbItem.Type.GetAsString = "ItemInventoryAssemblyRet" AndAlso Not sitir.AssemblyBuildPoint Is Nothing Then
                                    reOrder = sitir.AssemblyBuildPoint.GetValue
                                ElseIf qbItem.Type.GetAsString = "ItemInventoryRet" AndAlso Not sitir.ReorderLevel Is Nothing Then
                                    reOrder = sitir.ReorderLevel.GetValue
                                End If

                                If qbItem.Type.GetAsString = "ItemInventoryAssemblyRet" AndAlso Not sitir.QuantityOnHand Is Nothing Then
                                    current2 = sitir.QuantityOnHand.GetValue
                                ElseIf qbItem.Type.GetAsString = "ItemInventoryRet" AndAlso Not sitir.QuantityOnHand Is Nothing Then
                                    current2 = sitir.QuantityOnHand.GetValue
                                End If

                                If qbItem.Type.GetAsString = "ItemInventoryAssemblyRet" AndAlso Not sitir.QuantityOnSalesOrders Is Nothing Then
                                    sOrder = sitir.QuantityOnSalesOrders.GetValue
                                ElseIf qbItem.Type.GetAsString = "ItemInventoryRet" AndAlso Not sitir.QuantityOnSalesOrders Is Nothing Then
                                    sOrder = sitir.QuantityOnSalesOrders.GetValue
                                End If
                            Else
                                'must not exist in QB yet
                                If qbItem.Type.GetAsString = "ItemInventoryAssemblyRet" AndAlso Not CType(qbItem, IItemInventoryAssemblyRet).BuildPoint Is Nothing Then
                                    reOrder = CType(qbItem, IItemInventoryAssemblyRet).BuildPoint.GetValue
                                ElseIf qbItem.Type.GetAsString = "ItemInventoryRet" AndAlso Not CType(qbItem, IItemInventoryRet).ReorderPoint Is Nothing Then
                                    reOrder = CType(qbItem, IItemInventoryRet).ReorderPoint.GetValue
                                End If
                            End If
                        Else
                            If qbItem.Type.GetAsString = "ItemInventoryAssemblyRet" AndAlso Not CType(qbItem, IItemInventoryAssemblyRet).BuildPoint Is Nothing Then
                                reOrder = CType(qbItem, IItemInventoryAssemblyRet).BuildPoint.GetValue
                            ElseIf qbItem.Type.GetAsString = "ItemInventoryRet" AndAlso Not CType(qbItem, IItemInventoryRet).ReorderPoint Is Nothing Then
                                reOrder = CType(qbItem, IItemInventoryRet).ReorderPoint.GetValue
                            End If

                            If qbItem.Type.GetAsString = "ItemInventoryAssemblyRet" AndAlso Not CType(qbItem, IItemInventoryAssemblyRet).QuantityOnHand Is Nothing Then
                                current2 = CType(qbItem, IItemInventoryAssemblyRet).QuantityOnHand.GetValue
                            ElseIf qbItem.Type.GetAsString = "ItemInventoryRet" AndAlso Not CType(qbItem, IItemInventoryRet).QuantityOnHand Is Nothing Then
                                current2 = CType(qbItem, IItemInventoryRet).QuantityOnHand.GetValue
                            End If

                            If qbItem.Type.GetAsString = "ItemInventoryAssemblyRet" AndAlso Not CType(qbItem, IItemInventoryAssemblyRet).QuantityOnSalesOrder Is Nothing Then
                                sOrder = CType(qbItem, IItemInventoryAssemblyRet).QuantityOnSalesOrder.GetValue
                            ElseIf qbItem.Type.GetAsString = "ItemInventoryRet" AndAlso Not CType(qbItem, IItemInventoryRet).QuantityOnSalesOrder Is Nothing Then
                                sOrder = CType(qbItem, IItemInventoryRet).QuantityOnSalesOrder.GetValue
                            End If
                        End If

                        'now do the calculations

                        Select Case level

                            ' Level 1 only brings negative stock back to zero. For example, on
                            ' hand -5 gives 5 and on hand 3 gives 0. In reverse, on hand 3 gives
                            ' -3 and on hand -5 gives 0.
                            Case 1
                                'this necessitates an MR for qtyStk
                                qty = current2
                                If Not reverse Then
                                    If qty < 0 Then
                                        qty = qty * -1
                                    Else
                                        qty = 0
                                    End If
                                Else

                                    If qty < 0 Then qty = 0
                                    qty = -qty

                                End If

                            ' Level 2 covers sales orders beyond on-hand stock. For example,
                            ' sOrder 10 and on hand 4 give 6. In reverse, on hand 12 and sOrder 10
                            ' give -2.
                            Case 2
                                'includes sales order adjustment, can also reverse this
                                If sOrder = 0 Then
                                    'nothing to do
                                    Continue For
                                Else
                                    If Not reverse Then
                                        If current2 < sOrder Then
                                            qty = sOrder - current2
                                        End If
                                    Else

                                        If current2 > sOrder Then
                                            qty = current2 - sOrder
                                            qty = -qty
                                        End If
                                    End If
                                End If


                            ' Level 4 tops stock up to the reorder or build point. For example,
                            ' reOrder 20 and on hand 8 give 12. In reverse, on hand 25 and reOrder
                            ' 20 give -5.
                            Case 4

                                If Not reverse Then
                                    If current2 < reOrder Then 'note sOrder = 0
                                        'set to reorder level
                                        qty = reOrder - current2
                                    End If
                                Else
                                    'transfer has already been processed, to get back to zero we must go negative
                                    If current2 > reOrder Then 'note sorder = 0
                                        qty = current2 - reOrder
                                        qty = -qty
                                    End If
                                End If


                        End Select
                    Else
                        'nothing to do
                    End If
                End If

                ' The rows for this item are walked in table order. A negative qty goes entirely
                ' to the first row. A positive qty fills each row up to its qStk, and a row with
                ' qStk of 0 or less is skipped.
                Dim dr As DataRow
                For Each dr In drs
                    ' A sales item not found in the accounting package is reported once for every
                    ' row that refers to it.
                    If qbItem Is Nothing Then
                        'indicate error
                        Dim msg As String
                        Dim errArgs(1) As String
                        errArgs(0) = sin
                        errArgs(1) = dr.Item("itemId")
                        msg = MessageReplace(rmLocal, "qbItemNotFound", errArgs)
                        Call InsertErrRow(errTable, 3, "", msg, 0, "", "", False)
                        dr.Item("qty") = 0
                    Else

                        If Not (TypeOf qbItem Is IItemInventoryRet OrElse TypeOf qbItem Is IItemInventoryAssemblyRet) Then

                            dr.Item("qty") = 0

                        Else

                            If qty < 0 Then
                                'just set the dr qty
                                dr.Item("qty") = qty
                                qty = 0 'so that the subsequent rereorder/bulid step does not occur
                                Exit For
                            Else
                                ' Worked case: qty 12 with rows of qStk 5 and 4. The first row
                                ' takes 5, leaving 7. The second takes 4, leaving 3, and the loop
                                ' ends without an Exit For.
                                If dr.Item("qStk") >= qty Then
                                    dr.Item("qty") = qty
                                    qty = 0
                                    Exit For
                                Else
                                    If dr.Item("qStk") > 0 Then
                                        dr.Item("qty") = dr.Item("qStk")
                                        qty = qty - dr.Item("qStk")
                                    End If
                                End If
                            End If

                        End If

                    End If

                    ' Closing the progress window counts as an abort. It stops distribution for
                    ' the current item only.
                    If status.Visible = False Then
                        UserAbort()
                        Exit For
                    End If

                Next

                ' dr still holds the last row visited. After an Exit For, qty is already 0 and
                ' nothing changes. In the example above, the leftover 3 is added to the last row,
                ' giving it 7.
                If Not dr Is Nothing Then
                    'must do the re-order level here
                    dr.Item("qty") += qty
                End If
            Next

        Catch ex As Exception
            ' Any exception ends the whole pass; rows not yet reached keep the zero set before the
            ' loop.
            Call InsertErrRow(errTable, 0, "", rmLocal.GetString("qbErrPrefix") & ex.Message, 0, "", "", False)
        Finally

            ' Logging off and closing the window run even after an exception, so the session
            ' opened here is not left open.
            If logOff Then
                Me.LogOff(False)
            End If

            status.Close()

        End Try

        Return errTable

    End Function

    ''' <summary>
    ''' Every row's sales item is looked up one by one. A row whose item is missing is reported and
    ''' gets qty 0, so it transfers nothing.
    ''' </summary>
    Public Overrides Function CheckSalesRefs(ByRef procTable As DataTable) As DataTable

        If procTable.Rows.Count = 0 Then
            'NOTHING TO DO
            Call InsertErrRow(errTable, 0, "", rmLocal.GetString("qbTransferListEmpty"), 0, "", "", False)
            Return errTable
        End If

        'first, log on
        Dim logOff As Boolean = False

        If Not IsLoggedOn() Then

            If Not Me.LogOn(False, False) Then
                Return errTable
            Else
                logOff = True
            End If

        Else
            ClearRequests()
        End If

        ' A status object always exists so that Finally can dispose it; it is only replaced and
        ' shown when the call is not silent.
        Dim status As New MIConnectStatus
        If Not silent Then
            status = New MIConnectStatus(InterfaceDisplayName)
            status.Show()
        End If

        Try

            Dim ctr As Integer = 0

            For Each dr As DataRow In procTable.Rows

                Dim msgArgs(1) As String
                msgArgs(0) = dr("sales")
                msgArgs(1) = dr("itemId")
                Dim msg As String = MessageReplace(rmLocal, "checkingSIExists", msgArgs)
                ' Check for abort
                Dim perc = ctr / procTable.Rows.Count * 100
                ctr += 1
                If Not silent Then status.UpdateStatus(msg, perc)
                ' The lookup runs once per row, not once per distinct item, so an item named on
                ' several rows is checked and reported several times.
                Dim qbItem As Object = GetSalesItem(dr("sales"))
                If qbItem Is Nothing Then
                    'indicate error
                    msg = MessageReplace(rmLocal, "qbItemNotFound", msgArgs)
                    Call InsertErrRow(errTable, 3, "", msg, 0, "", "", False)
                    dr.Item("qty") = 0
                End If
                ' The window is only checked when it was shown; in silent mode the loop always
                ' runs to the end.
                If Not silent AndAlso status.Visible = False Then
                    UserAbort()
                    Exit For
                End If
            Next

        Catch ex As Exception
            Call InsertErrRow(errTable, 0, "", rmLocal.GetString("qbErrPrefix") & ex.Message, 0, "", "", False)
        Finally

            If logOff Then
                Me.LogOff(False)
            End If

            status.Dispose()

        End Try

        Return errTable

    End Function

    ''' <summary>
    ''' Unlike CheckSalesRefs, a site that is not found is only reported; the row's qty is left as
    ''' it is.
    ''' </summary>
    Public Overrides Function CheckSalesLocationRefs(ByRef procTable As DataTable) As DataTable

        'for QB this is the same as SalesRefs but checks the InventoryLocations for the sales location

        If procTable.Rows.Count = 0 Then
            'NOTHING TO DO
            Call InsertErrRow(errTable, 0, "", rmLocal.GetString("qbTransferListEmpty"), 0, "", "", False)
            Return errTable
        End If

        'first, log on
        Dim logOff As Boolean = False

        If Not IsLoggedOn() Then

            If Not Me.LogOn(False, False) Then
                Return errTable
            Else
                logOff = True
            End If

        Else
            ClearRequests()
        End If

        Dim status As New MIConnectStatus
        If Not silent Then
            status = New MIConnectStatus(InterfaceDisplayName)
            status.Show()
        End If

        Try

            Dim ctr As Integer = 0

            ' The query is deferred, so both Any and the For Each below walk procTable again. Only
            ' rows with a non-null, non-empty salesLoc are included.
            Dim query = From dr As DataRow In procTable.Rows _
                Where Not IsDBNull(dr("salesLoc")) AndAlso Not String.IsNullOrEmpty(dr("salesLoc"))

            If query.Any Then
                'only continue if any loc values
                Dim qbLocs As ArrayList = GetSalesLocs()
                If Not qbLocs Is Nothing Then

                    For Each dr As DataRow In query

                        Dim msg As String = MessageReplace(rmLocal, "checkingSalesLocationExists", New String() {dr("salesLoc")})
                        ' Check for abort
                        Dim perc = ctr / procTable.Rows.Count * 100
                        ctr += 1
                        If Not silent Then status.UpdateStatus(msg, perc)
                        If Not SalesLocExists(dr("salesLoc"), qbLocs) Then
                            'indicate error 
                            msg = MessageReplace(rmLocal, "salesLocationNotFound", New String() {dr("salesLoc")})
                            Call InsertErrRow(errTable, 0, "", msg, 0, "", "", False)
                        End If

                        If Not silent AndAlso status.Visible = False Then
                            UserAbort()
                            Exit For
                        End If

                    Next

                End If
            Else
                'no sales locs, so nothing to do
            End If

        Catch ex As Exception
            Call InsertErrRow(errTable, 0, "", rmLocal.GetString("qbErrPrefix") & ex.Message, 0, "", "", False)
        Finally

            If logOff Then
                Me.LogOff(False)
            End If

            status.Dispose()

        End Try

        Return errTable

    End Function

    ''' <summary>
    ''' Before adding anything, the active unit-of-measure sets are searched for a matching base
    ''' unit, so calling it again for the same unit reuses the existing set.
    ''' </summary>
    Private Function AddUnitOfMeasure(ByVal unitOfMeasure As String) As String
        ' adds the build unit of measure to QuickBooks
        ' returns the fully qualified name of the added unit of measure
        ' or nothing if the unit of measure does not need to be added

        If Not supportsSDK80 Then Return Nothing

        ClearErrors()
        ClearRequests()
        Dim uomQuery As IUnitOfMeasureSetQuery
        Dim uof As IUnitOfMeasureSetRetList
        Dim response As IResponse
        Dim uom As IUnitOfMeasureSetRet
        Dim uomAdd As IUnitOfMeasureSetAdd
        ' query to see if the unit of measure exists or not
        uomQuery = msgSetRq.AppendUnitOfMeasureSetQueryRq()
        ' Only active sets are queried, so a matching inactive set is not found and a new set is
        ' requested instead.
        uomQuery.ORListQuery.ListFilter.ActiveStatus.SetValue(ENActiveStatus.asActiveOnly)
        ' Only BaseUnit and Name are asked for, since those are the only fields the matching loop
        ' below reads.
        uomQuery.IncludeRetElementList.Add("BaseUnit")
        uomQuery.IncludeRetElementList.Add("Name")

        response = RequestResponse(False)
        If response.StatusCode = 3250 Then
            ' QuickBooks does not support units of measure
            Return Nothing
        End If
        ' A non-zero status with Info severity is let through, so an empty result continues on to
        ' the add step.
        If response.StatusCode.ToString <> "0" AndAlso response.StatusSeverity <> "Info" Then
            Call InsertErrRow(errTable, 0, "", rmLocal.GetString("qbErrPrefix") & response.StatusMessage.ToString, 0, "", "", False)
            Return Nothing
        End If
        uof = response.Detail
        'see if we need to add a unit of measure
        If Not uof Is Nothing Then
            For i As Integer = 0 To uof.Count - 1
                uom = uof.GetAt(i)
                ' The match is on base unit name and ignores case: asking for "EA" matches a set
                ' whose base unit is "ea" and returns that set's name.
                If uom.BaseUnit.Name.GetValue.Equals(unitOfMeasure, StringComparison.OrdinalIgnoreCase) Then
                    ClearRequests()
                    Return uom.Name.GetValue
                End If
            Next
        End If

        ClearRequests()
        'add the unit of measure
        uomAdd = msgSetRq.AppendUnitOfMeasureSetAddRq()
        ' The new set is named with UOfMRefPrefix in front of the unit. Its base unit name and
        ' abbreviation are both the plain unit text.
        uomAdd.Name.SetValue(UOfMRefPrefix & unitOfMeasure)
        uomAdd.BaseUnit.Name.SetValue(unitOfMeasure)
        uomAdd.BaseUnit.Abbreviation.SetValue(unitOfMeasure)
        uomAdd.UnitOfMeasureType.SetValue(ENUnitOfMeasureType.uomtOther)
        response = RequestResponse(True)
        ClearRequests()
        ' Only a Nothing response counts as failure here; the returned name is built locally, not
        ' read back from the response.
        If response Is Nothing Then Return Nothing
        Return UOfMRefPrefix & unitOfMeasure

    End Function


End Class
