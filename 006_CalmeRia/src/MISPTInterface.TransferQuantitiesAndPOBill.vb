Imports System.ServiceModel
Imports System.Text
Imports CalmeRia.SptNS
Imports IxviLor.ClientGlobals
Imports IxviLor.MIPolicy
Partial Public Class MISPTInterface
    Inherits MIAccountingInterface
    ''' <summary>
    ''' Fills in procTable's qty column in place and returns errTable with any messages, so callers
    ''' read the results from procTable and the errors from the returned table.
    ''' </summary>
    Public Overrides Function UpdateQuantitiesForTransfer(ByRef procTable As DataTable, ByVal level As Integer, ByVal reverse As Boolean, salesLoc As Object) As DataTable
        ' this routine receives as input a table of needed or returned components. 
        ' it determines quantities available for transfers based on the desired level and elimates the no longer available items.
        'it updates the quantities to be transferred (same quantities can go to more than one location).
        'this is explained in the help files (see Component Availabilty Options)
        If procTable.Rows.Count = 0 Then  'nothing in 
            InsertErrRow(errTable, 0, "", rmLocal.GetString("sptTransferListEmpty"))
            Return errTable
        End If
        ' Only levels 1 to 4 are handled by the Select Case below, so any other level is rejected
        ' before logon or the status form.
        If level <> 1 And level <> 4 And level <> 2 And level <> 3 Then  ' invalid call
            InsertErrRow(errTable, 0, "", rmLocal.GetString("sptUnsupportedLevel"))
            Return errTable
        End If
        ' VerifyLogonCompany sets wasLoggedOn, and the Finally block logs off only when that flag
        ' is set.
        Dim wasLoggedOn As Boolean = False
        If Not VerifyLogonCompany(wasLoggedOn) Then
            Return errTable
        End If
        Dim stForm As MIConnectStatus = New MIConnectStatus(InterfaceDisplayName)
        stForm.Show()
        Try
            Dim currentIndex As Integer = 0
            Dim progress As Double
            ' build a list of needed sales items.  Several components may need the same item.
            ' also initialize the qty to be transfred to 0. We fill this in now
            Dim alSalesItems As New ArrayList
            ' One sales item can be needed by several component rows, so the list holds each
            ' distinct sales value once.
            For Each r As DataRow In procTable.Rows
                If Not alSalesItems.Contains(r("sales")) Then
                    alSalesItems.Add(r("sales"))
                End If
                ' Every qty starts at zero so that rows the distribution loop never reaches end up
                ' with no transfer.
                r("qty") = 0
            Next
            'loop through the needed sales items
            For Each item As String In alSalesItems
                ' update status
                Dim arParams(0) As String
                arParams(0) = item
                currentIndex += 1
                progress = (CDbl(currentIndex) / CDbl(alSalesItems.Count)) * 100
                stForm.UpdateStatus(MIUtils.MessageReplace(rmLocal, "checkingNeededQuantities", arParams), CInt(progress))
                'get the items needed of each t component. could be more than 1 for multiple components needing 
                Dim rws() As DataRow = procTable.Select("sales = '" & item.Replace("'", "''") & "'")
                Dim sitm As PeachtreeItem = GetSalesItem(item)
                Dim dbReqPurchOrdQty As Double = 0, min As Double
                ' Determine quantity to be issued from sales location
                If Not sitm Is Nothing Then
                    ' A positive result is a quantity to move toward the rows, and a negative one
                    ' (reverse only) is a quantity to return; an item that does not match its
                    ' level's condition stays at 0.
                    Select Case level
                    ' Level 1 covers only a shortfall: quantity on hand of -5 gives 5, and 3 gives
                    ' 0; in reverse, 3 gives -3, and -5 gives 0.
                    Case 1
                        dbReqPurchOrdQty = sitm.QuantityOnHand
                        If Not reverse Then
                            If dbReqPurchOrdQty < 0 Then
                                dbReqPurchOrdQty = -dbReqPurchOrdQty
                            Else
                                dbReqPurchOrdQty = 0
                            End If
                        Else
                            If dbReqPurchOrdQty < 0 Then dbReqPurchOrdQty = 0
                            dbReqPurchOrdQty = -dbReqPurchOrdQty
                        End If
                    Case 2
                        'qty to be issued to top up qty in production to allow SO fulfillment
                        If Not reverse Then
                            ' For example, 10 on sales order with 4 on hand needs 6; in reverse,
                            ' 12 on hand against 10 on order gives -2.
                            If sitm.QuantityOnSalesOrder <> 0 AndAlso sitm.QuantityOnHand < sitm.QuantityOnSalesOrder Then
                                dbReqPurchOrdQty = sitm.QuantityOnSalesOrder - sitm.QuantityOnHand
                            End If
                        Else
                            If sitm.QuantityOnSalesOrder <> 0 AndAlso sitm.QuantityOnHand > sitm.QuantityOnSalesOrder Then
                                dbReqPurchOrdQty = sitm.QuantityOnHand - sitm.QuantityOnSalesOrder
                                dbReqPurchOrdQty = -dbReqPurchOrdQty
                            End If
                        End If
                    ' Unlike level 3, a minimum stock of zero still applies here, so a quantity on
                    ' hand of -2 with minimum 0 gives 2.
                    Case 4
                        'qty to be issued to top up qty to min stock level
                        min = sitm.MinimumStock
                        If Not reverse Then
                            If sitm.QuantityOnHand < min Then dbReqPurchOrdQty = min - sitm.QuantityOnHand
                        Else
                            If sitm.QuantityOnHand > min Then
                                dbReqPurchOrdQty = sitm.QuantityOnHand - min
                                dbReqPurchOrdQty = -dbReqPurchOrdQty
                            End If
                        End If
                    ' Same as level 4, except that items with no minimum stock set are skipped and
                    ' stay at 0.
                    Case 3
                        If Not reverse Then
                            If sitm.MinimumStock <> 0 AndAlso sitm.QuantityOnHand < sitm.MinimumStock Then
                                dbReqPurchOrdQty = sitm.MinimumStock - sitm.QuantityOnHand
                            End If
                        Else
                            If sitm.MinimumStock <> 0 AndAlso sitm.QuantityOnHand > sitm.MinimumStock Then
                                dbReqPurchOrdQty = sitm.QuantityOnHand - sitm.MinimumStock
                                dbReqPurchOrdQty = -dbReqPurchOrdQty
                            End If
                        End If
                    End Select
                End If
                'now distribute the purch qty needed over the rows for this needed item
                Dim rw As DataRow = Nothing
                ' Rows are filled in order, each up to its own qStk: needing 10 over qStk 4, 3, 8
                ' gives 4, 3, then 3, and the loop stops at the third row.
                For Each rw In rws
                    If sitm Is Nothing Then
                        Dim msg As String
                        Dim errParams(1) As String
                        errParams(0) = item
                        errParams(1) = CStr(rw("itemId"))
                        msg = MIUtils.MessageReplace(rmLocal, "sptItemNotFound", errParams)
                        InsertErrRow(errTable, 3, "", msg)
                        rw("qty") = 0
                    Else
                        ' A negative (return) quantity goes entirely on the first row for the
                        ' item.
                        If dbReqPurchOrdQty < 0 Then
                            rw("qty") = dbReqPurchOrdQty
                            dbReqPurchOrdQty = 0
                            Exit For
                        ElseIf (rw("qStk") >= dbReqPurchOrdQty) Then
                            rw("qty") = dbReqPurchOrdQty
                            dbReqPurchOrdQty = 0
                            Exit For
                        ElseIf rw("qStk") > 0 Then
                            rw("qty") = rw("qStk")
                            dbReqPurchOrdQty -= rw("qStk")
                        End If
                    End If
                    ' Closing the status form ends the row loop for the current item; the loop
                    ' over sales items is then exited below.
                    If Not stForm.Visible Then
                        Me.UserAbort()
                        Exit For
                    End If
                Next
                'and enter any remaining qty to the last row checked
                If Not rw Is Nothing Then
                    rw("qty") += dbReqPurchOrdQty
                End If
                If Not stForm.Visible Then
                    Exit For
                End If
            Next
        Catch ex As Exception
            ' Any exception ends processing of all remaining items and is reported as a single
            ' error row.
            InsertErrRow(errTable, 0, "", rmLocal.GetString("sptErrPrefix") & ex.Message)
        Finally
            If wasLoggedOn Then
                LogOff(False)
            End If
            stForm.Close()
        End Try
        Return errTable
    End Function
    ''' <summary>
    ''' Spreads the tax over the lines, then builds the bill in one or two passes of
    ''' createPObillDetails sharing the same AP account, terms and counter.
    ''' </summary>
    Public Overrides Sub CreatePOBill(ByRef drPOH As DataRow, ByRef procTable As DataTable, ByVal vendorName As String,
                                      ByVal memo As String, txnDate As Date, dueDate As Date, billRefId As String, ByRef acctInvoiceOptsCtl As MIAccountingInvoiceOpts, ByVal taxAmount As Decimal)
        ' The account check runs before the company logon is verified.
        Me.CheckMatchingGLAccounts(procTable, Me)
        ' Adding tax if not flaged
        If Not MIConfigManager.Options("poTaxSw") AndAlso taxAmount > 0 Then
            Dim totalWotAmount As Double = 0 'Summing WOT amount
            For Each rw As DataRow In procTable.Rows
                totalWotAmount = totalWotAmount + rw("amount")
            Next
            Dim percentage As Double = Convert.ToDouble(taxAmount) / totalWotAmount
            For Each rw As DataRow In procTable.Rows
                rw("taxAmount") = rw("amount") * percentage
            Next
        End If
        Dim wasLoggedOn As Boolean = False
        If Not VerifyLogonCompany(wasLoggedOn) Then
            Exit Sub
        End If
        Try
        Dim cntr As Integer = 0
        ' The AP account ID is fetched once and passed to both passes.
        Dim acctID As String = getAPAccountIDfromSPT() 'need for tax transfer
        Dim termDesc As String = ""
        ' termDesc starts empty and is passed to ComputeInvoiceDueDate before both passes receive
        ' it.
        Call ComputeInvoiceDueDate(vendorName, txnDate, termDesc)
        createPObillDetails(False, procTable, vendorName, memo, txnDate, dueDate, acctID, billRefId, termDesc, cntr, drPOH(0))
        ' The pass with the flag set to True runs only when the first pass leaves cntr above zero;
        ' both passes use the first column of the purchase order header row.
        If cntr > 0 Then
            createPObillDetails(True, procTable, vendorName, memo, txnDate, dueDate, acctID, billRefId, termDesc, cntr, drPOH(0))
        End If
        Finally
            If wasLoggedOn Then
                LogOff(False)
            End If
        End Try
    End Sub

End Class
