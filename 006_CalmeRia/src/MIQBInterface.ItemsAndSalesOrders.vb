Imports IxviLor.Client.MISourceComponent
Imports System.Text
Imports IxviLor.Shared
Imports IxviLor.ClientGlobals
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports Interop.QBFC12

Partial Public Class MIQBInterface
    Inherits MIAccountingInterface

#Region "- Class Functions -"
    'This function adds an inventory or noninventory item to QB
    '     modifyExisting indicates if we should change the existing price and cost of the item if it already exists.
    '     templateItem is the item which the unit of measure will be copied from.
    Public Overrides Function AddInventoryItem(ByVal itemName As String, _
                                               ByVal descr As String, _
                                               ByVal cost As Decimal, _
                                               ByVal unitOfMeasure As String, _
                                               ByVal templateItem As String, _
                                               ByVal modifyExisting As Boolean, _
                                               Optional ByVal extendedDescription As String = "") As String


        ' True only when this call opened the session itself, so the Finally block closes only
        ' sessions it opened and leaves a caller's open session alone.
        Dim IsNewSession As Boolean = False

        If Not Me.IsLoggedOn Then
            If Not LogOn(False, False) Then
                ' A failed logon returns Nothing before any request is built.
                Return Nothing
            Else
                IsNewSession = True
            End If
        Else
            'clear the msg set request of any iterator requests
            Me.ClearRequests()
        End If

        Try
            Dim uomIDRef As String = Nothing
            ' A unit of measure is added only with SDK 8.0 support and a non-blank name; the
            ' returned reference is later set as the item's unit-of-measure set full name.
            If Me.supportsSDK80 AndAlso unitOfMeasure IsNot Nothing AndAlso unitOfMeasure.Trim.Length > 0 Then
                uomIDRef = Me.AddUnitOfMeasure(unitOfMeasure)
            End If

            'add the new item
            Dim parentRef As String = Nothing
            ' The account names stay Nothing unless the template supplies them, and each is copied
            ' onto the new item only when it is not Nothing.
            Dim assetAccount As String = Nothing
            Dim incomeAcct As String = Nothing
            Dim cogsAcct As String = Nothing
            Dim expenseAcct As String = Nothing
            ' Left at the enum's default when the template is not a non-inventory item.
            Dim orType As Interop.QBFC12.ENORSalesPurchase
            Dim reorderPoint As Double = 0.0
            ' Stays empty when the template is missing or of another type; then none of the add
            ' branches below matches and the method reaches the final Return Nothing.
            Dim typeS As String = ""

            Me.msgSetRq.ClearRequests()
            msgSetRq.Attributes.OnError = Interop.QBFC12.ENRqOnError.roeContinue

            ' Names are cut to their first 31 characters before the lookup, so the lookup and the
            ' add use the same name; a 40-character name keeps only characters 1 to 31.
            If itemName.Length > 31 Then itemName = itemName.Substring(0, 31)

            Dim resp As Interop.QBFC12.IResponse = Nothing
            ' The result is late bound; Nothing means no item with this name exists yet and a new
            ' one must be created from the template.
            Dim retObj As Object = GetSalesItem(itemName)

            If retObj Is Nothing Then

                'Now, get a sales item to use as a template.
                retObj = GetSalesItem(templateItem)
                If retObj IsNot Nothing Then
                    ' The template's parent full name is kept so the new item is created under the
                    ' same parent as the template.
                    If retObj.ParentRef IsNot Nothing Then
                        parentRef = retObj.ParentRef.FullName.GetValue
                    End If

                    ' The template's type string decides which add request is built, so the new
                    ' item has the same kind as the template.
                    typeS = retObj.Type.GetAsString
                    ' Inventory and assembly items both carry asset, income and cost-of-goods
                    ' accounts, so both are read the same way.
                    If typeS = "ItemInventoryRet" Or typeS = "ItemInventoryAssemblyRet" Then
                        assetAccount = retObj.AssetAccountRef.FullName.GetValue
                        incomeAcct = retObj.IncomeAccountRef.FullName.GetValue
                        cogsAcct = retObj.COGSAccountRef.FullName.GetValue

                        If typeS = "ItemInventoryRet" Then
                            ' An inventory template gives its reorder point and an assembly
                            ' template gives its build point; both land in reorderPoint, which
                            ' stays 0 when the template has none.
                            If DirectCast(retObj, Interop.QBFC12.IItemInventoryRet).ReorderPoint IsNot Nothing Then
                                reorderPoint = DirectCast(retObj, Interop.QBFC12.IItemInventoryRet).ReorderPoint.GetValue()
                            End If
                        ElseIf typeS = "ItemInventoryAssemblyRet" Then
                            If DirectCast(retObj, Interop.QBFC12.IItemInventoryAssemblyRet).BuildPoint IsNot Nothing Then
                                reorderPoint = DirectCast(retObj, Interop.QBFC12.IItemInventoryAssemblyRet).BuildPoint.GetValue()
                            End If
                        End If
                    ElseIf typeS = "ItemNonInventoryRet" Then

                        Dim itemNonInvRet As Interop.QBFC12.IItemNonInventoryRet = Nothing

                        itemNonInvRet = DirectCast(retObj, Interop.QBFC12.IItemNonInventoryRet)

                        ' A non-inventory template has one of two shapes: a sales-and-purchase
                        ' shape with separate income and expense accounts, or a single-account
                        ' shape read in the other branch.
                        orType = itemNonInvRet.ORSalesPurchase.ortype

                        If orType = ENORSalesPurchase.orspSalesAndPurchase Then
                            incomeAcct = itemNonInvRet.ORSalesPurchase.SalesAndPurchase.IncomeAccountRef.FullName.GetValue

                            expenseAcct = itemNonInvRet.ORSalesPurchase.SalesAndPurchase.ExpenseAccountRef.FullName.GetValue
                        ElseIf orType = ENORSalesPurchase.orspSalesOrPurchase Then
                            ' The single account of that shape is kept in expenseAcct and later
                            ' written back as the new item's only account.
                            expenseAcct = itemNonInvRet.ORSalesPurchase.SalesOrPurchase.AccountRef.FullName.GetValue()
                        End If
                    End If
                End If

                'Add the item.

                Dim added As String = ""

                ' From here the add request matches the template's type, and each branch rebuilds
                ' the request set because the lookups above used it.
                If typeS = "ItemInventoryRet" Then

                    'clear the msg set request of any iterator requests
                    Me.msgSetRq.ClearRequests()
                    msgSetRq.Attributes.OnError = Interop.QBFC12.ENRqOnError.roeContinue

                    Dim invAdd As Interop.QBFC12.IItemInventoryAdd
                    invAdd = Me.msgSetRq.AppendItemInventoryAddRq()

                    invAdd.Name.SetValue(itemName)
                    invAdd.SalesDesc.SetValue(descr)
                    ' The cost is rounded to 5 decimals and made positive; -12.3456789 becomes
                    ' 12.34568.
                    invAdd.PurchaseCost.SetValue(Convert.ToDouble(Math.Abs(System.Math.Round(cost, 5))))
                    If uomIDRef IsNot Nothing Then invAdd.UnitOfMeasureSetRef.FullName.SetValue(uomIDRef)
                    If parentRef IsNot Nothing Then invAdd.ParentRef.FullName.SetValue(parentRef)
                    If assetAccount IsNot Nothing Then invAdd.AssetAccountRef.FullName.SetValue(assetAccount)
                    If incomeAcct IsNot Nothing Then invAdd.IncomeAccountRef.FullName.SetValue(incomeAcct)
                    If cogsAcct IsNot Nothing Then invAdd.COGSAccountRef.FullName.SetValue(cogsAcct)
                    invAdd.ReorderPoint.SetValue(reorderPoint)

                    ' A Nothing response ends the method with Nothing, and the caller gets no item
                    ' name.
                    resp = Me.RequestResponse(True)
                    If resp Is Nothing Then Return Nothing

                    ' The returned name is the parent's full name, a colon, then the item name;
                    ' parent "Widgets" and item "W-100" give "Widgets:W-100".
                    If parentRef IsNot Nothing Then added += parentRef + ":"
                    added += itemName

                    Return (added)

                ElseIf typeS = "ItemInventoryAssemblyRet" Then

                    'clear the msg set request of any iterator requests
                    Me.msgSetRq.ClearRequests()
                    msgSetRq.Attributes.OnError = Interop.QBFC12.ENRqOnError.roeContinue

                    Dim invAssembAdd As Interop.QBFC12.IItemInventoryAssemblyAdd
                    invAssembAdd = Me.msgSetRq.AppendItemInventoryAssemblyAddRq()

                    invAssembAdd.Name.SetValue(itemName)
                    invAssembAdd.SalesDesc.SetValue(descr)
                    invAssembAdd.PurchaseCost.SetValue(Convert.ToDouble(Math.Abs(System.Math.Round(cost, 5))))
                    If uomIDRef IsNot Nothing Then invAssembAdd.UnitOfMeasureSetRef.FullName.SetValue(uomIDRef)
                    If parentRef IsNot Nothing Then invAssembAdd.ParentRef.FullName.SetValue(parentRef)
                    If assetAccount IsNot Nothing Then invAssembAdd.AssetAccountRef.FullName.SetValue(assetAccount)
                    If incomeAcct IsNot Nothing Then invAssembAdd.IncomeAccountRef.FullName.SetValue(incomeAcct)
                    If cogsAcct IsNot Nothing Then invAssembAdd.COGSAccountRef.FullName.SetValue(cogsAcct)
                    ' Assemblies take the template's build point in place of a reorder point.
                    invAssembAdd.BuildPoint.SetValue(reorderPoint)

                    resp = Me.RequestResponse(True)
                    If resp Is Nothing Then Return Nothing

                    If parentRef IsNot Nothing Then added += parentRef + ":"
                    added += itemName

                    Return (added)

                ElseIf typeS = "ItemNonInventoryRet" Then
                    'clear the msg set request of any iterator requests
                    Me.msgSetRq.ClearRequests()
                    msgSetRq.Attributes.OnError = Interop.QBFC12.ENRqOnError.roeContinue

                    Dim nonInvAdd As Interop.QBFC12.IItemNonInventoryAdd
                    nonInvAdd = Me.msgSetRq.AppendItemNonInventoryAddRq()

                    nonInvAdd.Name.SetValue(itemName)

                    If uomIDRef IsNot Nothing Then nonInvAdd.UnitOfMeasureSetRef.FullName.SetValue(uomIDRef)

                    ' The description and cost go to different fields by shape: SalesDesc and
                    ' PurchaseCost with both accounts, or Desc and Price with the single account.
                    If orType = ENORSalesPurchase.orspSalesAndPurchase Then
                        nonInvAdd.ORSalesPurchase.SalesAndPurchase.SalesDesc.SetValue(descr)
                        nonInvAdd.ORSalesPurchase.SalesAndPurchase.IncomeAccountRef.FullName.SetValue(incomeAcct)
                        nonInvAdd.ORSalesPurchase.SalesAndPurchase.ExpenseAccountRef.FullName.SetValue(expenseAcct)
                        nonInvAdd.ORSalesPurchase.SalesAndPurchase.PurchaseCost.SetValue(Convert.ToDouble(Math.Abs(System.Math.Round(cost, 5))))
                    ElseIf orType = ENORSalesPurchase.orspSalesOrPurchase Then
                        nonInvAdd.ORSalesPurchase.SalesOrPurchase.Desc.SetValue(descr)
                        nonInvAdd.ORSalesPurchase.SalesOrPurchase.AccountRef.FullName.SetValue(expenseAcct)
                        nonInvAdd.ORSalesPurchase.SalesOrPurchase.ORPrice.Price.SetValue(Convert.ToDouble(Math.Abs(System.Math.Round(cost, 5))))
                    End If

                    resp = Me.RequestResponse(True)
                    If resp Is Nothing Then Return Nothing

                    If parentRef IsNot Nothing Then added += parentRef + ":"
                    added += itemName

                    Return (added)

                End If

            Else
                ' When the item exists and changes are not allowed, a warning row is recorded and
                ' the bare item name is returned, not its full name, so the caller still gets a
                ' usable name.
                If Not modifyExisting Then
                    Dim replaceArray(0) As String
                    replaceArray(0) = itemName
                    Dim reason As String = MIUtils.MessageReplace(Me.rmLocal, "qbItemAlreadyExists", replaceArray)
                    InsertErrRow(Me.errTable, 3, "", reason, 0, "", "", False)
                    Return itemName
                End If

                'Get more item info
                If TypeOf retObj Is Interop.QBFC12.IItemInventoryAssemblyRet Then
                    ' The list ID and edit sequence from the lookup identify the record and the
                    ' version being changed; a stale edit sequence would make the change request
                    ' fail.
                    Dim LID As String = DirectCast(retObj, Interop.QBFC12.IItemInventoryAssemblyRet).ListID.GetValue
                    Dim ES As String = DirectCast(retObj, Interop.QBFC12.IItemInventoryAssemblyRet).EditSequence.GetValue
                    Me.msgSetRq.ClearRequests()
                    msgSetRq.Attributes.OnError = Interop.QBFC12.ENRqOnError.roeContinue
                    Dim modify As IItemInventoryAssemblyMod = Me.msgSetRq.AppendItemInventoryAssemblyModRq()
                    modify.ListID.SetValue(LID)
                    modify.EditSequence.SetValue(ES)
                    modify.SalesDesc.SetValue(descr)
                    ' Only the sales description and purchase cost change; the parent, accounts
                    ' and unit of measure of the existing item are left as they are.
                    modify.PurchaseCost.SetValue(Convert.ToDouble(Math.Abs(System.Math.Round(cost, 5))))

                    resp = Me.RequestResponse(False)
                    If resp Is Nothing Then Return Nothing
                    retObj = resp.Detail
                    ' Status code 1 is handled as a missing record and yields Nothing.
                    If resp.StatusCode = 1 Then  'Not found
                        Return Nothing
                    Else
                        If retObj IsNot Nothing Then
                            ' The full name comes from the changed record in the response, so it
                            ' includes the parent path.
                            Return DirectCast(retObj, Interop.QBFC12.IItemInventoryAssemblyRet).FullName.GetValue
                        Else
                            Return Nothing
                        End If
                    End If
                ElseIf TypeOf retObj Is Interop.QBFC12.IItemInventoryRet Then
                    Dim LID As String = DirectCast(retObj, Interop.QBFC12.IItemInventoryRet).ListID.GetValue
                    Dim ES As String = DirectCast(retObj, Interop.QBFC12.IItemInventoryRet).EditSequence.GetValue
                    Me.msgSetRq.ClearRequests()
                    msgSetRq.Attributes.OnError = Interop.QBFC12.ENRqOnError.roeContinue
                    Dim modify As IItemInventoryMod = Me.msgSetRq.AppendItemInventoryModRq()
                    modify.ListID.SetValue(LID)
                    modify.EditSequence.SetValue(ES)
                    modify.SalesDesc.SetValue(descr)
                    modify.PurchaseCost.SetValue(Convert.ToDouble(Math.Abs(System.Math.Round(cost, 5))))

                    resp = Me.RequestResponse(False)
                    If resp Is Nothing Then Return Nothing
                    retObj = resp.Detail
                    If resp.StatusCode = 1 Then  'Not found
                        Return Nothing
                    Else
                        If retObj IsNot Nothing Then
                            ' The full name comes from the changed record in the response, so it
                            ' includes the parent path.
                            Return DirectCast(retObj, Interop.QBFC12.IItemInventoryRet).FullName.GetValue
                        Else
                            Return Nothing
                        End If
                    End If
                Else
                    Return Nothing
                End If
            End If
        Catch ex As Exception
            ' An exception is recorded as an error row with the localized prefix, and control then
            ' reaches the final Return Nothing after the Finally block.
            MIAccountingInterface.InsertErrRow(Me.errTable, 0, "", Me.rmLocal.GetString("qbErrPrefix") + ex.Message, 0, "", "", False)
        Finally
            ' Closes only the session opened at the start of this call.
            If IsNewSession Then
                LogOff(False)
            End If
        End Try

        Return Nothing
    End Function

    Public Overrides Function AddSalesOrder(ByVal customer As String, _
                                         ByVal orderNum As String, _
                                         ByVal shipDate As Date, _
                                         ByVal comment As String, _
                                         ByVal salesItem As String, _
                                         ByVal qty As Decimal, _
                                         ByVal itemPrice As Decimal, _
                                         ByRef newSOConfig As MIAccountingNewSOConfig) As String

        ' Set when this call logs on, so the Finally block logs off only its own session.
        Dim IsNewSession As Boolean = False

        If Not Me.IsLoggedOn Then
            If Not LogOn(False, False) Then Return Nothing
            IsNewSession = True
        End If
        Try
            'clear the msg set request of any iterator requests
            Me.ClearRequests()

            ' One sales order with a single line for the given item, quantity and price.
            Dim salesOrderAdd As Interop.QBFC12.ISalesOrderAdd = Me.msgSetRq.AppendSalesOrderAddRq()

            salesOrderAdd.CustomerRef.FullName.SetValue(customer)
            ' The order number is cut to 21 characters; the stored number is read back from the
            ' response, not from this argument.
            If orderNum IsNot Nothing Then salesOrderAdd.RefNumber.SetValue(MIAccountingInterface.Truncate(orderNum, 21))
            ' The transaction date is always today; only the ship date comes from the caller.
            salesOrderAdd.TxnDate.SetValue(Date.Today)
            salesOrderAdd.ShipDate.SetValue(shipDate)

            If comment IsNot Nothing Then salesOrderAdd.Memo.SetValue(comment)

            Dim salesOrderLine As Interop.QBFC12.IORSalesOrderLineAdd = salesOrderAdd.ORSalesOrderLineAddList.Append()
            salesOrderLine.SalesOrderLineAdd.ItemRef.FullName.SetValue(salesItem)
            salesOrderLine.SalesOrderLineAdd.Quantity.SetValue(Convert.ToDouble(qty))
            ' The rate is rounded to 5 decimals; the quantity is passed without rounding.
            salesOrderLine.SalesOrderLineAdd.ORRatePriceLevel.Rate.SetValue(Convert.ToDouble(Math.Round(itemPrice, 5)))

            Dim resp As Interop.QBFC12.IResponse = Me.RequestResponse(True)
            If resp Is Nothing Then Return Nothing
            ' Any nonzero status, not only an error, returns Nothing, so a caller gets a result
            ' only for a clean add.
            If resp.StatusCode <> 0 Then Return Nothing

            ' TxnID and RefNumber are read back from the created order, so the reference number
            ' returned is the one actually stored.
            Dim soRet As Interop.QBFC12.ISalesOrderRet = CType(resp.Detail, Interop.QBFC12.ISalesOrderRet)
            Dim soIDRet As String = soRet.TxnID.GetValue
            Dim refNum As String = soRet.RefNumber.GetValue

            'it is possible that the New sales order form has been opened.  If so, we want to display the order if possible.
            Me.DisplaySalesOrder(soIDRet)

            ' Returns the reference number, transaction ID and sales-order type joined by "|";
            ' DisplaySalesOrder and UpdateSOSLTInfo read this form back.
            Return String.Format("{0}|{1}|{2}", refNum, soIDRet, MIQBInterface.SalesTransaction.SalesTransactionType.SalesOrder)
        Catch ex As Exception
            MIAccountingInterface.InsertErrRow(Me.errTable, 0, "", Me.rmLocal.GetString("qbErrPrefix") + ex.Message, 0, "", "", False)
            Return Nothing
        Finally
            If IsNewSession Then
                LogOff(False)
            End If
        End Try

    End Function

    ''' <summary>
    ''' Try to find an already entered sales order and display it in the data entry module.
    ''' Note: we have to try open it as an estimate, as a sales order or a sales receipt
    ''' </summary>
    Public Overrides Sub DisplaySalesOrder(ByVal id As String, Optional ByVal lineNum As Integer = 0)
        ' A piped id such as "1042|80-ABC|type" splits into TxnID "80-ABC" for the requests and
        ' "1042" for the not-found message; a plain id is used for both.
        Dim originalId As String = id
        If id.Contains("|") Then
            Dim t() As String = id.Split("|"c)
            id = t(1)
            originalId = t(0)
        End If
        Dim IsNewSession As Boolean = False

        ' If logon fails, the method exits silently with no message.
        If Not Me.IsLoggedOn Then
            If Not LogOn(False, False) Then Exit Sub
            IsNewSession = True
        End If

        'If we find it still entering data, we are OK, if not, we will have to display it as finished
        Me.ClearRequests()
        ' The same TxnID is tried in turn as a sales order, an estimate and a sales receipt,
        ' stopping at the first request that succeeds.
        Dim txnDisplay As Interop.QBFC12.ITxnDisplayMod
        txnDisplay = Me.msgSetRq.AppendTxnDisplayModRq
        txnDisplay.TxnDisplayModType.SetValue(Interop.QBFC12.ENTxnDisplayModType.tdmtSalesOrder)
        txnDisplay.TxnID.SetValue(id)

        Dim found As Boolean = False

        Try
            Dim resp As Interop.QBFC12.IResponse = Me.RequestResponse(False)
            ' A Nothing response makes the comparison False, and exceptions are swallowed, so any
            ' failure just moves on to the next transaction type.
            If resp?.StatusCode.ToString = "0" Then
                found = True
            End If
        Catch ex As Exception
        End Try
        'try an estimate
        If Not found Then
            Me.ClearRequests()
            Dim txnDisplay1 As Interop.QBFC12.ITxnDisplayMod
            txnDisplay1 = Me.msgSetRq.AppendTxnDisplayModRq
            txnDisplay1.TxnDisplayModType.SetValue(Interop.QBFC12.ENTxnDisplayModType.tdmtEstimate)
            txnDisplay1.TxnID.SetValue(id)

            Try
                Dim resp As Interop.QBFC12.IResponse = Me.RequestResponse(False)
                If resp?.StatusCode.ToString = "0" Then
                    found = True
                End If
            Catch ex As Exception
            End Try
        End If
        'try a sales receipt
        If Not found Then
            Me.ClearRequests()
            Dim txnDisplay1 As Interop.QBFC12.ITxnDisplayMod
            txnDisplay1 = Me.msgSetRq.AppendTxnDisplayModRq
            txnDisplay1.TxnDisplayModType.SetValue(Interop.QBFC12.ENTxnDisplayModType.tdmtSalesReceipt)
            txnDisplay1.TxnID.SetValue(id)

            Try
                Dim resp As Interop.QBFC12.IResponse = Me.RequestResponse(False)
                If resp?.StatusCode.ToString = "0" Then
                    found = True
                End If
            Catch ex As Exception
            End Try
        End If

        ' The session is closed before the message box, so it is not held open while the user
        ' reads the message.
        If IsNewSession Then
            LogOff(False)
        End If

        ' Reached only when all three display requests failed; the user sees the reference number
        ' from a piped id, or else the raw id.
        If Not found Then
            Dim msg As String()
            ReDim msg(0)
            msg(0) = originalId
            Dim text As String = MIUtils.MessageReplace(Me.rmLocal, "soNotFound", msg)
            MessageBox.Show(text, "", MessageBoxButtons.OK, MessageBoxIcon.Hand)
        End If
    End Sub

    Public Overrides Function UpdateSOSLTInfo(loghKeys() As Object) As updateSOSLTresult
        Dim filter As String
        ' The whole update is skipped unless the sltSOSw option is "1".
        If Not IxviLor.ClientGlobals.MIConfigManager.GetOptionXML("sltSOSw") = "1" Then Return MIAccountingInterface.updateSOSLTresult.notEnabled       'Must be turned on
        '1. Get all the seriallot info needed to update the lots that have been sold
        Using sc As New IxviLor.Client.MISourceComponent.MISourceComponent
            ' Reads the lot history read-only, without paging, for a single log entry.
            Dim sclass As New IxviLor.Client.MISourceComponent.MyStructureClass
            sclass.TableName = "MISLHIST"
            sclass.IsReadOnly = True
            sclass.PageSize = -1
            sclass.ImplicitList = "itemId@MIITEM>track;itemId@MIITEM>sales"
            ' The filter picks rows of the given log entry, matched on date, user and entry, that
            ' have type 8 and a sales order id; quotes in the text keys are doubled.
            filter = $"MISLHIST.tranDate = '{Convert.ToString(loghKeys(0)).Replace("'", "''")}' AND MISLHIST.userId = '{Convert.ToString(loghKeys(1)).Replace("'", "''")}' AND MISLHIST.entry = {loghKeys(2)} AND MISLHIST.type = 8 AND MISLHIST.xvarSOId IS NOT NULL"
            sclass.TableFilter = filter
            sc.ListCollection.Add(sclass)

            sc.CreateDataSet(False, False)

            ' With no matching rows, the method returns before logging on or showing the status
            ' window.
            If sc.DS.Tables("MISLHIST").Rows.Count = 0 Then Return MIAccountingInterface.updateSOSLTresult.noDataToUpdate

            Dim neededLogon As Boolean = False
            ' Logs on only when needed and remembers that it did, so it logs off only its own
            ' session at the end.
            If Not Me.IsLoggedOn Then
                'log on
                If Not LogOn(False, False) Then Return MIAccountingInterface.updateSOSLTresult.failed
                neededLogon = True
            End If

            Try
            Using status As New MIConnectStatus(InterfaceDisplayName)
                status.Show()

                ' Builds a distinct list of the sales order ids in this log entry, so each order
                ' is updated once even when many lots were shipped on it.
                Dim SOList As New ArrayList
                For Each row As DataRow In sc.DS.Tables("MISLHIST").Rows
                    If Not IsDBNull(row("xvarSOId")) AndAlso Not SOList.Contains(row("xvarSOId")) Then
                        SOList.Add(row("xvarSOId"))
                    End If
                Next

                'if we have two different ids for each SO.  One where the SO has been entered and one where it has not
                '    so, we save both to reduce round trips
                For Each SOid As String In SOList
                    ' The same order may be stored with or without the "|" and sales-order type
                    ' suffix; altSOid strips that suffix so rows in both forms are matched.
                    Dim altSOid = SOid.Replace($"|{SalesTransaction.SalesTransactionType.SalesOrder}", "")
                    filter = $"MISLHIST.xvarSOId IS NOT NULL AND MISLHIST.type = 8 AND MISLHIST.xvarSOId IN ('{SOid.Replace("'", "''")}', '{altSOid.Replace("'", "''")}')"
                    ' Searches the lot history for all type 8 rows of this order in either id
                    ' form, not only those of this log entry, so the order is rewritten from its
                    ' full history.
                    sc.FindByRecSearch("MISLHIST", filter, -1, Nothing, Nothing, False, 5, True, False)
                    ' The in-memory table is then filtered to this order's rows in either id form
                    ' before they are passed on.
                    Dim rows() As DataRow = sc.DS.Tables("MISLHIST").Select($"xvarSOId IN ('{SOid.Replace("'", "''")}', '{altSOid.Replace("'", "''")}')")
                    ' The row-based overload writes these rows onto the sales order and reports
                    ' progress in the shared status window.
                    UpdateSOSLTInfo(rows, SOid, status)
                Next
            End Using
            Finally
            ' Closes the session only if this call opened it; the status window has already been
            ' closed by its Using block.
            If neededLogon Then LogOff(False)
            End Try
        End Using

        Return MIAccountingInterface.updateSOSLTresult.completed
    End Function

    Public Overrides Function UpdateSOSLTInfo(ByVal soId As String, ByVal cleanFirst As Boolean) As updateSOSLTresult
        ' Does nothing unless the sltSOSw option is "1".
        If Not IxviLor.ClientGlobals.MIConfigManager.GetOptionXML("sltSOSw") = "1" Then Return MIAccountingInterface.updateSOSLTresult.notEnabled       'Must be turned on

        Using sc As New IxviLor.Client.MISourceComponent.MISourceComponent
            Dim sclass As New IxviLor.Client.MISourceComponent.MyStructureClass
            sclass.TableName = "MISLHIST"
            sclass.IsReadOnly = True
            sclass.PageSize = -1
            sclass.ImplicitList = "itemId@MIITEM>track;itemId@MIITEM>sales"
            ' Strips the "|" and sales-order type suffix, so rows stored under either id form of
            ' the order are found.
            Dim altSOid = soId.Replace($"|{SalesTransaction.SalesTransactionType.SalesOrder}", "")

            ' Unlike the log-entry overload, this loads rows of types 8 and 40 for the order
            ' across all history.
            sclass.TableFilter = $"MISLHIST.xvarSOId IS NOT NULL AND MISLHIST.type IN (8, 40) AND MISLHIST.xvarSOId IN ('{soId.Replace("'", "''")}', '{altSOid.Replace("'", "''")}')"
            sc.ListCollection.Add(sclass)

            sc.CreateDataSet(False, False)

            If sc.DS.Tables("MISLHIST").Rows.Count = 0 Then
                ' With no history left, the order's existing lot details can still be cleared when
                ' cleanFirst is set; this happens without the status window.
                If cleanFirst Then Me.CleanSOSLTInfo(soId)
                Return MIAccountingInterface.updateSOSLTresult.noDataToUpdate
            End If

            Dim neededLogon As Boolean = False
            If Not Me.IsLoggedOn Then
                'log on
                If Not LogOn(False, False) Then Return MIAccountingInterface.updateSOSLTresult.failed
                neededLogon = True
            End If

            Try
            Using status As New MIConnectStatus(InterfaceDisplayName)
                status.Show()
                ' Existing lot details are cleared before writing, so the order ends up holding
                ' only the rows found now.
                If cleanFirst Then Me.CleanSOSLTInfo(soId, status)

                ' Selects this order's rows in either id form from the loaded table.
                Dim rows() As DataRow = sc.DS.Tables("MISLHIST").Select($"xvarSOId IN ('{soId.Replace("'", "''")}', '{altSOid.Replace("'", "''")}')")
                ' The row-based overload writes the selected rows onto the sales order and reports
                ' progress in the status window.
                UpdateSOSLTInfo(rows, soId, status)
            End Using
            Finally
            ' Closes the session only if this call opened it.
            If neededLogon Then LogOff(False)
            End Try
        End Using

        Return MIAccountingInterface.updateSOSLTresult.completed
    End Function

#End Region
End Class
