Option Strict Off
Option Explicit On
Option Infer On

Imports System.Collections.Generic
Imports Interop.QBFC12
Imports System.Text
Imports IxviLor.Radius.BusObj
Imports IxviLor.Radius
Imports CalmeRia.MIAccountingInterface
Imports System.Linq
Imports System.Windows.Forms

Partial Public Class MIQBInterface
    Inherits MIAccountingInterface

    ''' <summary>
    ''' Runs only when the sltSOSw option is "1". soId is split on "|": the first part is the
    ''' display number used in messages, the second (when present) is the QuickBooks TxnID, and a
    ''' third part that parses as a SalesTransactionType can switch the target to a sales receipt.
    ''' </summary>
    Private Overloads Sub UpdateSOSLTInfo(ByRef slhistRows() As System.Data.DataRow, _
                      ByVal soId As String, ByRef stat As MIConnectStatus)

        If IxviLor.ClientGlobals.MIConfigManager.GetOptionXML("sltSOSw") = "1" Then
            Dim sId() As String = soId.Split("|")
            Dim qbId As String
            ' With a single part, the same value serves as both the display number and the TxnID.
            If sId.Length > 1 Then
                qbId = sId(1)
            Else
                qbId = sId(0)
            End If

            'determine txn type
            Dim sTxnTypeId As SalesTransaction.SalesTransactionType = SalesTransaction.SalesTransactionType.SalesOrder
            Dim sTxnType As SalesTransaction.SalesTransactionType
            ' A missing or unparsable third part leaves the default of SalesOrder.
            If sId.Length > 2 AndAlso [Enum].TryParse(Of SalesTransaction.SalesTransactionType)(sId(2), sTxnType) Then
                sTxnTypeId = sTxnType
            End If
            Dim readingStatus As String
            Dim confirmMessageKey As String
            Dim updatingStatusKey As String
            ' Any type other than SalesOrder takes the sales receipt message keys and, further
            ' down, the sales receipt query and modification.
            If sTxnTypeId = SalesTransaction.SalesTransactionType.SalesOrder Then
                readingStatus = "readingSOsstatus"
                confirmMessageKey = "confirmAddSLTInfoToSalesOrder"
                updatingStatusKey = "updatingSO"
            Else
                readingStatus = "readingSRsstatus"
                confirmMessageKey = "confirmAddSLTInfoToSalesReceipt"
                updatingStatusKey = "updatingSR"
            End If

            Dim QBSOId As String = sId(0)
            Dim msg As String = IxviLor.ClientGlobals.MIUtils.MessageReplace(rmLocal, readingStatus, New String() {QBSOId})
            stat.UpdateStatus(msg, 0)

            ' Groups history rows by item, lot, track flag and sales item, so repeated movements
            ' of one lot add up to a single quantity.
            Dim soSltHist As New Hashtable
            For Each row As DataRow In slhistRows
                ' The key ends with xvarSalesId when it is set, otherwise the item's sales field,
                ' otherwise nothing; for example item A, lot L1, sales id S gives
                ' "A|L1|<track>|S".
                Dim sKey As String = String.Format("{0}|{1}|{2}|", row.Item("itemId"), row.Item("lotId"), row("itemId@MIITEM>track"))
                If Not IsDBNull(row.Item("xvarSalesId")) Then
                    sKey &= (row.Item("xvarSalesId"))
                ElseIf Not IsDBNull(row.Item("itemId@MIITEM>sales")) Then
                    sKey &= (row.Item("itemId@MIITEM>sales"))
                End If
                Dim qty As Decimal = CDec(row.Item("qty"))
                ' Return rows subtract, so a shipment of 5 and a return of 2 of the same lot leave
                ' 3.
                If row.Item("type") = IxviLor.Globals.gSLTransTypes.gsItemLineRet Then
                    qty = -qty
                End If
                If soSltHist.ContainsKey(sKey) Then
                    CType(soSltHist.Item(sKey), sltHistInfo).qty += qty
                Else
                    ' salesItem follows the same fallback as the key suffix, so it can be empty
                    ' when both sources are null.
                    Dim salesItem As String = ""
                    If Not IsDBNull(row.Item("xvarSalesId")) Then
                        salesItem &= (row.Item("xvarSalesId"))
                    ElseIf Not IsDBNull(row.Item("itemId@MIITEM>sales")) Then
                        salesItem = row.Item("itemId@MIITEM>sales")
                    End If

                    soSltHist.Add(sKey, New sltHistInfo(row.Item("itemId"), row.Item("lotId"), salesItem, row("itemId@MIITEM>track"), "", qty))
                End If
            Next

            'collapse list by lot/serial
            Dim descrKeys As New Hashtable
            ' keys is reused for two messages: first {sales item, formatted lot or serial} for the
            ' heading, then slot 0 is overwritten with the formatted quantity for SLTInfoLineQty.
            Dim keys(1) As String
            For Each key As String In soSltHist.Keys
                Dim sltHi As sltHistInfo = CType(soSltHist.Item(key), sltHistInfo)
                keys(0) = sltHi.salesItem
                Dim lotDesc As String
                ' Every track value other than lot takes the serial branch, with its own number
                ' format and prefix.
                If sltHi.track = gItemTrack.lot Then
                    keys(1) = IxviLor.ClientGlobals.MIUtils.FormatString(IxviLor.ClientGlobals.MIConfigManager.Options("lotFmt"), sltHi.lotId)
                    lotDesc = rmLocal.GetString("LotTrackInfoPrefix") & IxviLor.ClientGlobals.MIUtils.MessageReplace(rmLocal, "LotTrackInfoLine", keys)
                    keys(0) = IxviLor.ClientGlobals.MIUtils.FormatValue("qdec", sltHi.qty)
                    sltHi.descr = lotDesc & IxviLor.ClientGlobals.MIUtils.MessageReplace(rmLocal, "SLTInfoLineQty", keys)
                Else
                    keys(1) = IxviLor.ClientGlobals.MIUtils.FormatString(IxviLor.ClientGlobals.MIConfigManager.Options("srlFmt"), sltHi.lotId)
                    lotDesc = rmLocal.GetString("SerialTrackInfoPrefix") & IxviLor.ClientGlobals.MIUtils.MessageReplace(rmLocal, "SerialTrackInfoLine", keys)
                    keys(0) = IxviLor.ClientGlobals.MIUtils.FormatValue("qdec", sltHi.qty)
                    sltHi.descr = lotDesc & IxviLor.ClientGlobals.MIUtils.MessageReplace(rmLocal, "SLTInfoLineQty", keys)
                End If
                ' The hashtable is keyed by the heading text without the quantity followed by the
                ' grouping key, so two grouped entries with the same heading stay separate.
                descrKeys.Add(lotDesc & "|" & key, sltHi)
            Next

            'sort the list
            Dim descContact(descrKeys.Keys.Count - 1) As String
            descrKeys.Keys.CopyTo(descContact, 0)
            Array.Sort(descContact)

            ' More than 10 lines need the user's confirmation, and answering No leaves the
            ' transaction untouched.
            If descrKeys.Keys.Count > 10 Then
                If MessageBox.Show(IxviLor.ClientGlobals.MIUtils.MessageReplace(rmLocal, confirmMessageKey, New String() {descrKeys.Keys.Count.ToString, QBSOId}), _
                                       "", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                    Exit Sub
                End If
            End If

            ClearRequests()

            ' Maps each TxnLineID to keep onto True for a group line or False for an ordinary
            ' line. Lines missing from the modification request are removed by QuickBooks, so this
            ' map decides what survives.
            Dim freeLines As New Dictionary(Of String, Boolean)
            Dim txnList As List(Of SalesTransaction)
            If sTxnTypeId = SalesTransaction.SalesTransactionType.SalesOrder Then
                Dim soQuery As ISalesOrderQuery = msgSetRq.AppendSalesOrderQueryRq
                ' Sales orders are queried through ORTxnNoAccountQuery and receipts through
                ' ORTxnQuery, both with line items included.
                soQuery.ORTxnNoAccountQuery.TxnIDList.Add(qbId)
                soQuery.IncludeLineItems.SetValue(True)
                Dim res As IResponse = RequestResponse(True)
                ' On a query error the method stops before any modification is built.
                If IxviLor.ClientGlobals.MIShowErrors.CheckForErrors(errTable, "", True, False, "") = True Then
                    Exit Sub
                End If
                txnList = SalesTransaction.GetSalesOrderTransactionList(CType(res.Detail, ISalesOrderRetList))
            Else
                Dim srQuery As ISalesReceiptQuery = msgSetRq.AppendSalesReceiptQueryRq
                srQuery.ORTxnQuery.TxnIDList.Add(qbId)
                srQuery.IncludeLineItems.SetValue(True)
                Dim res As IResponse = RequestResponse(True)
                If IxviLor.ClientGlobals.MIShowErrors.CheckForErrors(errTable, "", True, False, "") = True Then
                    Exit Sub
                End If
                txnList = SalesTransaction.GetSalesReceiptTransactionList(CType(res.Detail, ISalesReceiptRetList))
            End If

            Dim invListNames As New ArrayList
            If txnList IsNot Nothing Then
                Dim txnId As String
                Dim editSequence As String
                ' Transactions that come back without lines are skipped.
                For Each txn As SalesTransaction In txnList.Where(Function(sTxn As SalesTransaction) sTxn.Lines IsNot Nothing)

                    txnId = txn.TxnID
                    editSequence = txn.EditSequence

                    'determine the freee lines on the SO
                    For Each sLine As SalesTransactionLine In txn.Lines
                        ' For a group only the group's line id is kept. Its name, and the name of
                        ' every ordinary line, go into invListNames in upper case for matching
                        ' later.
                        If sLine.IsGrouped Then
                            freeLines(sLine.GroupTxnLineID) = True
                            If sLine.ItemName IsNot Nothing Then
                                invListNames.Add(sLine.ItemName.ToUpper)
                            End If
                        Else
                            If Not String.IsNullOrEmpty(sLine.ItemName) Then
                                invListNames.Add(sLine.ItemName.ToUpper)
                            End If
                            ' A description-only line that starts with the current or an older
                            ' tracking prefix was written by an earlier run.
                            If String.IsNullOrEmpty(sLine.ItemName) AndAlso Not String.IsNullOrEmpty(sLine.ItemDescription) Then
                                Dim descr As String = sLine.ItemDescription
                                If descr.StartsWith(rmLocal.GetString("SerialTrackInfoPrefix")) OrElse _
                                    descr.StartsWith(rmLocal.GetString("LotTrackInfoPrefix")) OrElse _
                                    descr.StartsWith(rmLocal.GetString("oldSerialTrackInfoPrefix")) Then
                                    ' Continue For skips each earlier tracking line, so it is left
                                    ' out of freeLines and dropped, and the new tracking lines below
                                    ' take their place, while later ordinary lines are still kept.
                                    Continue For
                                ElseIf descr.StartsWith(rmLocal.GetString("oldLotTrackInfoPrefix")) Then
                                    Continue For
                                End If
                            End If
                            ' All other lines are kept unchanged by sending only their TxnLineID.
                            freeLines(sLine.TxnLineID) = False
                        End If
                    Next

                Next

                msg = IxviLor.ClientGlobals.MIUtils.MessageReplace(rmLocal, updatingStatusKey, New String() {QBSOId})
                stat.UpdateStatus(msg, 0)

                ClearRequests()
                If sTxnTypeId = SalesTransaction.SalesTransactionType.SalesOrder Then
                    Dim soMod As ISalesOrderMod = msgSetRq.AppendSalesOrderModRq
                    ' txnId and editSequence come from the last transaction scanned. QuickBooks
                    ' rejects the change if the transaction was edited after the query.
                    soMod.TxnID.SetValue(txnId)
                    soMod.EditSequence.SetValue(editSequence)

                    Dim slModLine As IORSalesOrderLineMod
                    ' Lists every kept line first, marking group lines through the group
                    ' modification element.
                    For Each kvp As KeyValuePair(Of String, Boolean) In freeLines
                        Dim lineId As String = kvp.Key
                        slModLine = soMod.ORSalesOrderLineModList.Append
                        If kvp.Value = True Then
                            slModLine.SalesOrderLineGroupMod.TxnLineID.SetValue(lineId)
                        Else
                            slModLine.SalesOrderLineMod.TxnLineID.SetValue(lineId)
                        End If
                    Next

                    For Each key As String In descContact
                        ' A tracking line is added only when its sales item matches, ignoring
                        ' case, an item name on the transaction, so history for items not on the
                        ' document is ignored.
                        If invListNames.Contains(CType(descrKeys.Item(key), sltHistInfo).salesItem.ToUpper) Then
                            slModLine = soMod.ORSalesOrderLineModList.Append
                            ' A TxnLineID of -1 asks QuickBooks to add a new line rather than
                            ' change an existing one.
                            slModLine.SalesOrderLineMod.TxnLineID.SetValue(-1)
                            slModLine.SalesOrderLineMod.Desc.SetValue(CType(descrKeys.Item(key), sltHistInfo).descr)
                        End If
                    Next

                Else

                    ' The sales receipt branch repeats the sales order steps with the receipt
                    ' request types.
                    Dim srMod As ISalesReceiptMod = msgSetRq.AppendSalesReceiptModRq
                    srMod.TxnID.SetValue(txnId)
                    srMod.EditSequence.SetValue(editSequence)

                    Dim srModLine As IORSalesReceiptLineMod
                    For Each kvp As KeyValuePair(Of String, Boolean) In freeLines
                        Dim lineId As String = kvp.Key
                        srModLine = srMod.ORSalesReceiptLineModList.Append
                        If kvp.Value = True Then
                            srModLine.SalesReceiptLineGroupMod.TxnLineID.SetValue(lineId)
                        Else
                            srModLine.SalesReceiptLineMod.TxnLineID.SetValue(lineId)
                        End If
                    Next

                    For Each key As String In descContact
                        If invListNames.Contains(CType(descrKeys.Item(key), sltHistInfo).salesItem.ToUpper) Then
                            srModLine = srMod.ORSalesReceiptLineModList.Append
                            srModLine.SalesReceiptLineMod.TxnLineID.SetValue(-1)
                            srModLine.SalesReceiptLineMod.Desc.SetValue(CType(descrKeys.Item(key), sltHistInfo).descr)
                        End If
                    Next

                End If

                ' Sends the modification, and any error is reported through CheckForErrors.
                RequestResponse(True)

                If IxviLor.ClientGlobals.MIShowErrors.CheckForErrors(errTable, "", True, False, "") = True Then
                    Return
                End If
            End If

        End If


    End Sub

    ''' <summary>
    ''' Removes tracking description lines from the transaction and keeps every other line. The
    ''' option check and id parsing match UpdateSOSLTInfo.
    ''' </summary>
    Private Overloads Sub CleanSOSLTInfo(ByVal soId As String, ByRef stat As MIConnectStatus)

        If IxviLor.ClientGlobals.MIConfigManager.GetOptionXML("sltSOSw") = "1" Then
            Dim sId() As String = soId.Split("|")
            Dim qbId As String
            If sId.Length > 1 Then
                qbId = sId(1)
            Else
                qbId = sId(0)
            End If
            ' A blank TxnID returns before anything is sent to QuickBooks.
            If qbId.Trim.Length = 0 Then
                Return
            End If

            'determine txn type
            Dim sTxnTypeId As SalesTransaction.SalesTransactionType = SalesTransaction.SalesTransactionType.SalesOrder
            Dim sTxnType As SalesTransaction.SalesTransactionType
            If sId.Length > 2 AndAlso [Enum].TryParse(Of SalesTransaction.SalesTransactionType)(sId(2), sTxnType) Then
                sTxnTypeId = sTxnType
            End If
            Dim readingStatus As String
            Dim updatingStatusKey As String
            If sTxnTypeId = SalesTransaction.SalesTransactionType.SalesOrder Then
                readingStatus = "readingSOsstatus"
                updatingStatusKey = "updatingSO"
            Else
                readingStatus = "readingSRsstatus"
                updatingStatusKey = "updatingSR"
            End If

            Dim QBSOId As String = sId(0)
            Dim msg As String = IxviLor.ClientGlobals.MIUtils.MessageReplace(rmLocal, readingStatus, New String() {QBSOId})
            stat.UpdateStatus(msg, 0)
            ClearRequests()

            Dim freeLines As New Dictionary(Of String, Boolean)
            Dim txnList As List(Of SalesTransaction)
            If sTxnTypeId = SalesTransaction.SalesTransactionType.SalesOrder Then
                Dim soQuery As ISalesOrderQuery = msgSetRq.AppendSalesOrderQueryRq
                soQuery.ORTxnNoAccountQuery.TxnIDList.Add(qbId)
                soQuery.IncludeLineItems.SetValue(True)
                Dim res As IResponse = RequestResponse(True)
                ' On a query error the method stops and the transaction is left as it was.
                If IxviLor.ClientGlobals.MIShowErrors.CheckForErrors(errTable, "", True, False, "") = True Then
                    Exit Sub
                End If
                txnList = SalesTransaction.GetSalesOrderTransactionList(CType(res.Detail, ISalesOrderRetList))
            Else
                Dim srQuery As ISalesReceiptQuery = msgSetRq.AppendSalesReceiptQueryRq
                srQuery.ORTxnQuery.TxnIDList.Add(qbId)
                srQuery.IncludeLineItems.SetValue(True)
                Dim res As IResponse = RequestResponse(True)
                If IxviLor.ClientGlobals.MIShowErrors.CheckForErrors(errTable, "", True, False, "") = True Then
                    Exit Sub
                End If
                txnList = SalesTransaction.GetSalesReceiptTransactionList(CType(res.Detail, ISalesReceiptRetList))
            End If

            If txnList IsNot Nothing Then
                Dim txnId As String
                Dim editSequence As String
                For Each txn As SalesTransaction In txnList.Where(Function(sTxn As SalesTransaction) sTxn.Lines IsNot Nothing)

                    txnId = txn.TxnID
                    editSequence = txn.EditSequence

                    'determine the freee lines on the SO
                    For Each sLine As SalesTransactionLine In txn.Lines
                        ' Group lines are kept by their group line id only.
                        If sLine.IsGrouped Then
                            freeLines(sLine.GroupTxnLineID) = True
                        Else
                            If String.IsNullOrEmpty(sLine.ItemName) AndAlso Not String.IsNullOrEmpty(sLine.ItemDescription) Then
                                Dim descr As String = sLine.ItemDescription
                                If descr.StartsWith(rmLocal.GetString("SerialTrackInfoPrefix")) OrElse _
                                    descr.StartsWith(rmLocal.GetString("LotTrackInfoPrefix")) OrElse _
                                    descr.StartsWith(rmLocal.GetString("oldSerialTrackInfoPrefix")) OrElse _
                                    descr.StartsWith(rmLocal.GetString("oldLotTrackInfoPrefix")) Then
                                    ' Continue For skips every tracking line wherever it appears,
                                    ' so all of them are omitted from the modification and
                                    ' removed, while later ordinary lines are still kept.
                                    Continue For
                                End If
                            End If
                            freeLines(sLine.TxnLineID) = False
                        End If
                    Next
                Next

                msg = IxviLor.ClientGlobals.MIUtils.MessageReplace(rmLocal, updatingStatusKey, New String() {QBSOId})
                stat.UpdateStatus(msg, 0)

                ClearRequests()

                If sTxnTypeId = SalesTransaction.SalesTransactionType.SalesOrder Then
                    Dim soMod As ISalesOrderMod = msgSetRq.AppendSalesOrderModRq
                    soMod.TxnID.SetValue(txnId)
                    soMod.EditSequence.SetValue(editSequence)

                    ' Only kept lines are sent and nothing is appended, so the modification just
                    ' drops the omitted tracking lines.
                    For Each kvp As KeyValuePair(Of String, Boolean) In freeLines
                        Dim soModLine As IORSalesOrderLineMod
                        Dim lineId As String = kvp.Key
                        soModLine = soMod.ORSalesOrderLineModList.Append
                        If kvp.Value = True Then
                            soModLine.SalesOrderLineGroupMod.TxnLineID.SetValue(lineId)
                        Else
                            soModLine.SalesOrderLineMod.TxnLineID.SetValue(lineId)
                        End If
                    Next

                Else

                    Dim srMod As ISalesReceiptMod = msgSetRq.AppendSalesReceiptModRq
                    srMod.TxnID.SetValue(txnId)
                    srMod.EditSequence.SetValue(editSequence)

                    For Each kvp As KeyValuePair(Of String, Boolean) In freeLines
                        Dim srModLine As IORSalesReceiptLineMod
                        Dim lineId As String = kvp.Key
                        srModLine = srMod.ORSalesReceiptLineModList.Append
                        If kvp.Value = True Then
                            srModLine.SalesReceiptLineGroupMod.TxnLineID.SetValue(lineId)
                        Else
                            srModLine.SalesReceiptLineMod.TxnLineID.SetValue(lineId)
                        End If
                    Next

                End If

                RequestResponse(True)

                If IxviLor.ClientGlobals.MIShowErrors.CheckForErrors(errTable, "", True, False, "") = True Then
                    Return
                End If
            End If

        End If

    End Sub

#Region "shared"
    ''' <summary>
    ''' Public entry point that wraps the private CleanSOSLTInfo with logon handling and a status
    ''' window.
    ''' </summary>
    Public Overrides Sub CleanSOSLTInfo(ByVal soId As String)
        Dim logonok As Boolean = False
        If Not IsLoggedOn Then
            ' If logon fails the method exits and the transaction is not touched.
            If LogOn(False, False) = False Then
                Exit Sub
            End If
            logonok = True
        End If
        ' The Using block disposes the status window even if the cleanup throws.
        Using stat As New MIConnectStatus(InterfaceDisplayName)
            stat.Show()
            CleanSOSLTInfo(soId, stat)
        End Using
        ' Logs off only when this call did the logon, so a session that was already open stays
        ' open.
        If logonok = True Then
            LogOff(False)
        End If
    End Sub

    ''' <summary>
    ''' loghKeys holds tranDate, userId and entry in that order. It selects one log header with its
    ''' details and the matching shipment history rows, then hands them to the UpdateBillSLTInfo
    ''' overload.
    ''' </summary>
    Public Overrides Function UpdateBillSLTInfo(loghKeys() As Object) As updateSOSLTresult
        Using msCompo As New IxviLor.Client.MISourceComponent.MISourceComponent
            Dim theStruct As New IxviLor.Client.MISourceComponent.MyStructureClass
            theStruct.TableName = "MILOGH"
            theStruct.IsReadOnly = True
            ' One header row is enough, and MILOGD is loaded as its child list through
            ' ExplicitList.
            theStruct.PageSize = 1
            ' Quotes in the date and user values are doubled inside the filter, and entry is
            ' appended as it is.
            theStruct.TableFilter = "MILOGH.tranDate = '" & Replace(loghKeys(0) & "", "'", "''") & "' AND MILOGH.userId = '" & Replace(loghKeys(1) & "", "'", "''") & "' AND MILOGH.entry = " & loghKeys(2)
            Dim theName As New IxviLor.Client.MISourceComponent.MyNameClass
            theName.MyName = "MILOGD"
            theStruct.ExplicitList.Add(theName)
            msCompo.ListCollection.Add(theStruct)

            theStruct = New IxviLor.Client.MISourceComponent.MyStructureClass
            theStruct.TableName = "MISLHIST"
            theStruct.IsReadOnly = True
            theStruct.PageSize = -1

            ' Adds the item's track and sales fields under the same column names that
            ' UpdateSOSLTInfo reads from history rows.
            theStruct.ImplicitList = "itemId@MIITEM>track;itemId@MIITEM>sales"
            theStruct.TableFilter = "MISLHIST.tranDate = '" & Replace(loghKeys(0) & "", "'", "''") & "' AND MISLHIST.userId = '" & Replace(loghKeys(1) & "", "'", "''") & "' AND MISLHIST.entry = " & loghKeys(2).ToString
            msCompo.ListCollection.Add(theStruct)
            msCompo.CreateDataSet(False, False)
            ' With no history the function returns noDataToUpdate before any logon or status
            ' window.
            If msCompo.DS.Tables("MISLHIST").Rows.Count = 0 Then
                Return updateSOSLTresult.noDataToUpdate
            End If

            Dim logonok As Boolean = False
            If Not IsLoggedOn Then
                If LogOn(False, False) = False Then
                    ' A failed logon returns didNotRun with nothing changed.
                    Return updateSOSLTresult.didNotRun 'logon failed
                End If
                logonok = True
            End If

            Using stat As New MIConnectStatus(InterfaceDisplayName)
                stat.Show()
                ' The overload receives the whole dataset and the status window. Afterwards only
                ' rows it changed in MISLHIST are saved.
                UpdateBillSLTInfo(msCompo.DS, stat)
                Dim theCache As DataTable = msCompo.DS.Tables("MISLHIST").GetChanges
                If theCache IsNot Nothing AndAlso theCache.Rows.Count > 0 Then
                    msCompo.Update()
                    ' Save errors are shown to the user, but the function still returns completed.
                    IxviLor.ClientGlobals.MIShowErrors.CheckForErrors(msCompo.ErrorTable, "", True, False, "")
                End If
            End Using
            If logonok = True Then
                LogOff(False)
            End If
        End Using
        Return updateSOSLTresult.completed
    End Function
#End Region


End Class
