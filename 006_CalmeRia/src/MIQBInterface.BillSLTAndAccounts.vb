Imports MIAccountingUIConnect
Imports System.Collections.Generic
Imports System.Linq
Imports System.Windows.Forms
Imports Interop
Imports IxviLor

Partial Class MIQBInterface
    Inherits MIAccountingInterface

#Region "Modify bills for SLT"
    ''' <summary>
    ''' After successfully booking Bills (ver 5.6.6)
    ''' the inventory legs could be modified to contain detail of the 
    ''' actual items along with serial/lot number/qty etc
    ''' </summary>
    Private Overloads Sub UpdateBillSLTInfo(ByRef ds As DataSet, ByRef stat As MIConnectStatus)
        ' Process SLT items - collect a list of the qb bills that must be updated
        ' with slt information
        Dim strQBBill(0), strQBTxnId, strQBStatus As String
        ' Holds distinct QB transaction ids in the "Type:TxnID" form split below, so a transaction
        ' referenced by many log rows is read and rewritten only once.
        Dim sltList As ArrayList = New ArrayList
        For Each dr As DataRow In ds.Tables("MILOGD").Rows
            ' Log rows whose transaction id is null or blank carry no QB transaction and are
            ' skipped.
            If Not IsDBNull(dr("xvarBillId")) AndAlso dr("xvarBillId").trim.length <> 0 Then
                ' Get corresponding hist rows
                Dim histRows() As DataRow = ds.Tables("MISLHIST").Select("detail = " & dr("detail").ToString)
                ' Update the xvcBill information - used to reference the qb bill in reports etc
                For Each hr As DataRow In histRows
                    ' Stamps each history row of this log detail with the log row's transaction
                    ' id. The grouping pass below finds history rows only by this id, so unstamped
                    ' rows would be left out of the description lines.
                    If IsDBNull(hr("xvarBillId")) OrElse hr("xvarBillId") <> dr("xvarBillId") Then
                        hr("xvarBillId") = dr("xvarBillId")
                    End If
                Next
                If Not sltList.Contains(dr("xvarBillId")) Then
                    sltList.Add(dr("xvarBillId"))
                End If
            End If
        Next

        ' For each SLT object that needs updating
        For Each sltObject As String In sltList
            ' The id has the form "Type:TxnID". For example, "Bill:ABC-123" gives objectInfo(0) =
            ' "Bill" and objectInfo(1) = "ABC-123", which is the TxnID queried below. An id
            ' without a colon leaves objectInfo(1) out of range.
            Dim objectInfo() As String
            objectInfo = sltObject.Split(New Char() {CType(":", Char)})
            strQBBill(0) = objectInfo(1)
            ' Any type other than "Bill" is handled as a vendor credit, both here and in the
            ' branch further down.
            If objectInfo(0) = "Bill" Then
                stat.UpdateStatus(rmLocal.GetString("updatingBillSLTInfo"))
            Else
                stat.UpdateStatus(rmLocal.GetString("updatingVendorCreditSLTInfo"))
            End If

            ' Create a hash table of sales items whose information is used to replace the
            ' inventory part information in the qb transaction
            Dim saleshash As Hashtable = New Hashtable
            ' Consolidate all Sales item together from each row in MISLHIST for one PO
            For Each sltRow As DataRow In ds.Tables("MISLHIST").Rows
                ' Only history rows stamped with this transaction's id feed its description lines.
                If IsDBNull(sltRow("xvarBillId")) OrElse sltRow("xvarBillId") <> sltObject Then Continue For
                Dim s As String
                ' The group key is item, lot, tracking type and sales item. xvarSalesId is
                ' preferred over the part's default sales item, and nothing is appended when both
                ' are null. Two rows for part P, lot L1, with qty 2 and 3 share one key and become
                ' one entry of qty 5.
                s = sltRow("itemId") & "|" & sltRow("lotId") & "|" & sltRow("itemId@MIITEM>track").ToString & "|"
                If Not IsDBNull(sltRow("xvarSalesId")) Then
                    s = s & sltRow("xvarSalesId")
                Else
                    ' Use the default item if shflg2 is non-zero and ListID or TxnID doesn't exist
                    If Not IsDBNull(sltRow("itemId@MIITEM>sales")) Then
                        s = s & sltRow("itemId@MIITEM>sales")
                    End If
                End If
                If saleshash.ContainsKey(s) Then
                    ' The hashtable holds the sltHistInfo object itself, so adding to qty here
                    ' updates the stored entry in place.
                    CType(saleshash(s), sltHistInfo).qty += sltRow("qty")
                Else
                    ' The sales item is chosen with the same precedence as the key's last field.
                    ' It stays an empty string when neither sales id exists, and such an entry
                    ' cannot match a named QB item line later.
                    Dim outItem As String = ""
                    If Not IsDBNull(sltRow("xvarSalesId")) Then
                        ' Use the salesId of the bought item first/preferentially
                        outItem = outItem & sltRow("xvarSalesId")
                    Else
                        ' Use the default item if shflg2 is non-zero and ListID or TxnID doesn't exist
                        If Not IsDBNull(sltRow("itemId@MIITEM>sales")) Then
                            outItem = CStr(sltRow("itemId@MIITEM>sales"))
                        End If
                    End If
                    ' descr starts empty and is filled in by the next loop once the text has been
                    ' formatted.
                    saleshash.Add(s, New sltHistInfo(CStr(sltRow("itemId")), _
                      CStr(sltRow("lotId")), outItem, CType(sltRow("itemId@MIITEM>track"), IxviLor.Globals.gItemTrack), _
                      "", CDec(sltRow("qty"))))
                End If
            Next
            ' Maps each entry's matching text to the entry. Existing QB description lines are
            ' tested against these keys with StartsWith. A second entry with the same text is
            ' kept under that text followed by its group key.
            Dim sltDescrHash As Hashtable = New Hashtable
            ' Now cycle through the sales item hash and add the details
            ' to the note fields for each line item
            For Each s As String In saleshash.Keys()
                Dim h As sltHistInfo = CType(saleshash(s), sltHistInfo)
                ' sline carries the template arguments: first the sales item and the formatted lot
                ' or serial number. For lots, index 0 is then overwritten with the quantity while
                ' index 1 keeps the lot number.
                Dim sline(1), descr As String
                sline(0) = h.salesItem
                ' Only lot-tracked entries get a quantity line. Every other tracking type is
                ' formatted as a serial number with no quantity.
                If h.track = IxviLor.Globals.gItemTrack.Lot Then
                    sline(1) = IxviLor.ClientGlobals.MIUtils.FormatString(IxviLor.ClientGlobals.MIConfigManager.Options("lotFmt"), h.lotId)
                    ' Add xacct row for lot tracked items
                    descr = rmLocal.GetString("LotTrackInfoPrefix") + _
                          IxviLor.ClientGlobals.MIUtils.MessageReplace(rmLocal, "LotTrackInfoLine", sline)
                    ' The quantity uses the "qdec" format. The key added below is the text before
                    ' this quantity line, so an existing QB line for the same lot still matches
                    ' after its quantity changes.
                    sline(0) = IxviLor.ClientGlobals.MIUtils.FormatValue("qdec", h.qty)
                    h.descr = descr + IxviLor.ClientGlobals.MIUtils.MessageReplace(rmLocal, "SLTInfoLineQty", sline)
                Else
                    sline(1) = IxviLor.ClientGlobals.MIUtils.FormatString(IxviLor.ClientGlobals.MIConfigManager.Options("srlFmt"), h.lotId)
                    ' Add xaccts row for serialized items
                    descr = rmLocal.GetString("SerialTrackInfoPrefix") + _
                          IxviLor.ClientGlobals.MIUtils.MessageReplace(rmLocal, "SerialTrackInfoLine", sline)
                    ' For serial numbers, the stored description and the matching key are the same
                    ' text.
                    h.descr = descr
                End If
                If sltDescrHash.ContainsKey(descr) Then descr &= "|" & s
                sltDescrHash.Add(descr, h)
            Next
            ' Now sort the sltDescr keys as ascending alphabetic order of the
            ' actual lot/serial numbers
            Dim sltDescrKeys(sltDescrHash.Keys.Count - 1) As String
            sltDescrHash.Keys.CopyTo(sltDescrKeys, 0)
            ' With no comparer, the keys are ordered by the current culture's comparison of the
            ' whole text. The order therefore follows the prefix first, then the order of fields
            ' in the line template.
            Array.Sort(sltDescrKeys)

            ' Now for each bill or vendor credit that is tied to this recordId
            ' query the bill to get the item list. Then, for each such item delete it
            ' and add the item as a subtotal line, each detailing the listId, qty
            ' and serial no. etc.
            ' Exceptions:
            ' qty of other items is 0, we do not want to update 0 qty items, we can only
            ' delete - so in this case update 1 item with the accumulated information and
            ' delete all the other items.
            ' SBM items have already been deleted when the qb pu was queried during exchange
            ' but now might be out of order, so need to go line by line deleting where
            ' necessary being careful NOT to delete the last line

            If objectInfo(0) = "Bill" Then
                ' Bill path: read the bill with its lines, then send one BillMod. That BillMod
                ' keeps the ordinary lines, drops the old description lines and appends the new
                ' ones.
                ClearRequests()
                Dim removeLines As ArrayList = New ArrayList
                Dim req As QBFC12.IBillQuery = msgSetRq.AppendBillQueryRq()
                req.ORBillQuery.TxnIDList.Add(strQBBill(0))
                req.IncludeLineItems.SetValue(True)
                Dim resp As QBFC12.IResponse = Me.RequestResponse(True)
                ' Exit Sub here, and at the "No bill match" branch, ends the whole run, so
                ' transactions later in sltList are not updated either.
                If ClientGlobals.MIShowErrors.CheckForErrors(errTable, "", True, False) Then Exit Sub
                Dim billRetList As QBFC12.IBillRetList
                Dim billRet As QBFC12.IBillRet

                billRetList = resp.Detail
                Dim salesItemList As ArrayList = New ArrayList
                If billRetList IsNot Nothing Then
                    ' Read Edit sequence and TxnId of the bill in question
                    For i As Integer = 0 To billRetList.Count - 1
                        billRet = billRetList.GetAt(i)
                        If billRet.ORItemLineRetList IsNot Nothing Then
                            ' TxnID and EditSequence come from the bill just read. BillMod must
                            ' carry the current EditSequence, so the modify fails if the bill
                            ' changed in QB after this query.
                            strQBTxnId = billRet.TxnID.GetValue()
                            strQBStatus = billRet.EditSequence.GetValue()
                            For j As Integer = 0 To billRet.ORItemLineRetList.Count - 1
                                Dim lineItem As QBFC12.IORItemLineRet = billRet.ORItemLineRetList.GetAt(j)
                                Dim lineTxnId As String = lineItem.ItemLineRet.TxnLineID.GetValue
                                Dim removeLine As Boolean = False
                                ' Cache the inventory items available in QB
                                If lineItem.ItemLineRet.ItemRef IsNot Nothing AndAlso Not lineItem.ItemLineRet.ItemRef.FullName.IsEmpty Then
                                    ' Names are upper-cased so the check before adding description
                                    ' lines matches sales item names case-insensitively.
                                    salesItemList.Add(lineItem.ItemLineRet.ItemRef.FullName.GetValue.ToUpper)
                                End If
                                ' Search for sbm items that did not have a corresponding sales item
                                ' or for sbm items that have non zero qty and thus must be updated
                                ' not deleted - find them based on the name which is a substring of
                                ' the note line
                                If lineItem.ItemLineRet.ItemRef Is Nothing OrElse lineItem.ItemLineRet.ItemRef.FullName.IsEmpty Then
                                    If lineItem.ItemLineRet.Desc IsNot Nothing AndAlso Not lineItem.ItemLineRet.Desc.IsEmpty Then
                                        ' See if this a descriptive line - then all but the last detail line
                                        ' should be deleted
                                        For Each s As String In sltDescrHash.Keys
                                            If lineItem.ItemLineRet.Desc.GetValue.StartsWith(s.Trim) Then
                                                removeLine = True
                                                Exit For
                                            End If
                                        Next
                                    End If
                                End If
                                ' Every line not flagged is listed by its TxnLineID. In a QBFC
                                ' mod, listed existing lines are kept unchanged and lines left out
                                ' of the list are removed, so the flagged description lines are
                                ' the ones dropped.
                                If Not removeLine Then removeLines.Add(lineTxnId)
                            Next
                        End If
                    Next
                Else
                    'No bill match
                    Exit Sub
                End If

                ' Update the descritive line corresponding to SBM items for which
                ' sales items exist in QB. For the last descriptive line this might
                ' not be necessary if the last descriptive line was allowed to
                ' remain when all other sbm items were deleted - so update it
                ' separately (hence the need for the "Remove" variable)
                ClearRequests()
                ' The mod is built on a freshly cleared request set, so it is sent alone.
                Dim billModRq As QBFC12.IBillMod = msgSetRq.AppendBillModRq()
                billModRq.TxnID.SetValue(strQBTxnId)
                billModRq.EditSequence.SetValue(strQBStatus)

                'Delete lines for which the sales item has not been booked in
                'and those subtotal lines related to them
                For Each lTxnlId As String In removeLines
                    Dim deletedLineItem As QBFC12.IORItemLineMod = billModRq.ORItemLineModList.Append()
                    deletedLineItem.ItemLineMod.TxnLineID.SetValue(lTxnlId)
                Next

                ' Add note information into the last sbm descriptive line
                ' or(lines)
                For Each sltLineKey As String In sltDescrKeys
                    If salesItemList.Contains(CType(sltDescrHash(sltLineKey), sltHistInfo).salesItem.ToUpper) Then
                        Dim subtotalLine As QBFC12.IORItemLineMod = billModRq.ORItemLineModList.Append()
                        ' A TxnLineID of -1 adds a new line. With only Desc set, it becomes a
                        ' description-only line carrying the lot or serial text. It is added only
                        ' when its sales item appears on the bill.
                        subtotalLine.ItemLineMod.TxnLineID.SetValue(CStr(-1))
                        subtotalLine.ItemLineMod.Desc.SetValue(CType(sltDescrHash(sltLineKey), sltHistInfo).descr)
                    End If
                Next
                ' Errors from this send are reported by the CheckForErrors call at the end of the
                ' loop body.
                RequestResponse(True)
            Else
                ' Vendor credit path: read the credit, delete it, then add a replacement. The
                ' replacement is rebuilt from the old credit's date, memo and item lines plus the
                ' SLT description lines.
                ClearRequests()
                Dim req As QBFC12.IVendorCreditQuery = msgSetRq.AppendVendorCreditQueryRq()
                req.ORTxnQuery.TxnIDList.Add(strQBBill(0))
                req.IncludeLineItems.SetValue(True)

                Dim cust, description, salesItem, salesLocRef As String
                Dim unitcost As Double
                Dim qty As Double
                Dim transactionDate As DateTime
                Dim resp As QBFC12.IResponse = Me.RequestResponse(True)
                If ClientGlobals.MIShowErrors.CheckForErrors(errTable, "", True, False) Then Exit Sub

                Dim vendorCreditRetList As QBFC12.IVendorCreditRetList = resp.Detail
                Dim salesItemHash As Hashtable = New Hashtable
                Dim vendorCredit As QBFC12.IVendorCreditRet
                If vendorCreditRetList IsNot Nothing Then
                    ' Only the first credit returned is used; the query asks for a single TxnID.
                    vendorCredit = vendorCreditRetList.GetAt(0)
                    transactionDate = vendorCredit.TxnDate.GetValue
                    cust = Nothing
                    If vendorCredit.Memo IsNot Nothing Then cust = vendorCredit.Memo.GetValue
                    If vendorCredit.ORItemLineRetList IsNot Nothing Then
                        strQBTxnId = vendorCredit.TxnID.GetValue
                        For i As Integer = 0 To vendorCredit.ORItemLineRetList.Count - 1
                            Dim lineItem As QBFC12.IORItemLineRet = vendorCredit.ORItemLineRetList.GetAt(i)
                            ' Description-only lines carry no item; the SLT lines are added again below.
                            If lineItem.ItemLineRet.ItemRef Is Nothing Then Continue For
                            salesItem = lineItem.ItemLineRet.ItemRef.FullName.GetValue
                            qty = lineItem.ItemLineRet.Quantity.GetValue
                            description = Nothing
                            If lineItem.ItemLineRet.Desc IsNot Nothing Then description = lineItem.ItemLineRet.Desc.GetValue
                            unitcost = lineItem.ItemLineRet.Cost.GetValue
                            salesLocRef = Nothing
                            If lineItem.ItemLineRet.InventorySiteRef IsNot Nothing Then
                                If Not lineItem.ItemLineRet.InventorySiteRef.FullName Is Nothing Then
                                    salesLocRef = lineItem.ItemLineRet.InventorySiteRef.FullName.GetValue
                                End If
                            End If
                            ' Place the item info into the table
                            ' A repeated sales item is kept under its line index so every line is rebuilt.
                            If salesItemHash.ContainsKey(salesItem) Then
                                salesItemHash.Add(i, New VendorCreditLineInfo(salesItem, CType(qty, Decimal), description, CType(unitcost, Decimal), salesLocRef))
                            Else
                                salesItemHash.Add(salesItem, New VendorCreditLineInfo(salesItem, CType(qty, Decimal), description, CType(unitcost, Decimal), salesLocRef))
                            End If
                        Next
                    End If
                Else
                    Exit Sub
                End If

                ' Delete and recreate the Vendor Credit
                ClearRequests()
                ' The delete is sent on its own before the replacement is built. The new credit
                ' therefore gets a new TxnID, which is written back into the dataset below.
                Dim txnDelRq As QBFC12.ITxnDel
                txnDelRq = msgSetRq.AppendTxnDelRq()
                txnDelRq.TxnDelType.SetValue(QBFC12.ENTxnDelType.tdtVendorCredit)
                txnDelRq.TxnID.SetValue(strQBTxnId)
                RequestResponse(True)

                ClearRequests()
                Dim vendorCreditAdd As QBFC12.IVendorCreditAdd = msgSetRq.AppendVendorCreditAddRq

                Dim lineItemAdd As QBFC12.IORItemLineAddList = vendorCreditAdd.ORItemLineAddList
                vendorCreditAdd.TxnDate.SetValue(transactionDate)
                ' Vendor and reference number are always set from SBMVendorName and the fixed text
                ' "SBMTRANSFER". They are not copied from the deleted credit.
                vendorCreditAdd.VendorRef.FullName.SetValue(SBMVendorName)
                vendorCreditAdd.RefNumber.SetValue("SBMTRANSFER")
                If cust IsNot Nothing Then vendorCreditAdd.Memo.SetValue(cust)
                ' Hashtable values come back in no defined order, so the item lines need not keep
                ' their original order.
                For Each lineCreditItem As VendorCreditLineInfo In salesItemHash.Values()
                    With lineCreditItem
                        Dim itemLine As QBFC12.IItemLineAdd
                        itemLine = lineItemAdd.Append.ItemLineAdd
                        itemLine.ItemRef.FullName.SetValue(.salesItem)
                        itemLine.Quantity.SetValue(CDbl(.quantity))
                        If Not .itemDescr Is Nothing Then
                            itemLine.Desc.SetValue(.itemDescr)
                        End If
                        itemLine.Cost.SetValue(CDbl(.cost))
                        If .salesLoc IsNot Nothing Then
                            itemLine.InventorySiteRef.FullName.SetValue(.salesLoc)
                        End If
                    End With
                Next

                ' Add note information into the last line: order is not preserved at qb's end
                For Each sltLineKey As String In sltDescrKeys
                    ' Description lines are appended after all item lines, and only for sales
                    ' items present on the credit. Unlike the bill path, this match is
                    ' case-sensitive.
                    If salesItemHash.ContainsKey(CType(sltDescrHash(sltLineKey), sltHistInfo).salesItem) Then
                        Dim itemLine As QBFC12.IItemLineAdd
                        itemLine = lineItemAdd.Append.ItemLineAdd
                        itemLine.Desc.SetValue(CType(sltDescrHash(sltLineKey), sltHistInfo).descr)
                    End If
                Next

                resp = RequestResponse(True)
                Dim vendorCreditRet As QBFC12.IVendorCreditRet

                ' The add's response detail is the new credit, and its TxnID forms the replacement
                ' id.
                vendorCreditRet = resp.Detail
                strQBTxnId = vendorCreditRet.TxnID.GetValue
                ' Uses the same "Type:TxnID" form as the ids in sltList, so reports can resolve
                ' the rebuilt credit.
                Dim vendorCreditUID As String = "VendorCredit:" & strQBTxnId

                ' Change to UID to facilitate report parsuit
                For Each sltRow As DataRow In ds.Tables("MILOGD").Select("xvarBillId = '" & sltObject & "'")
                    sltRow("xvarBillId") = vendorCreditUID
                Next
                For Each sltRow As DataRow In ds.Tables("MISLHIST").Select("xvarBillId = '" & sltObject & "'")
                    sltRow("xvarBillId") = vendorCreditUID
                Next

            End If
            ' Runs after each transaction's requests in both branches, so errors are reported per
            ' transaction.
            ClientGlobals.MIShowErrors.CheckForErrors(errTable, "", True, False)
        Next

    End Sub
#End Region

#Region "Read sales items from QB - concrete implementation"
    ''' <summary>
    ''' Sends one AccountAdd for each selected grid row flagged as missing, all in a single batch,
    ''' and returns the error table of the interface used.
    ''' </summary>
    Public Overrides Function CreateAccounts(ByVal acctGrid As Infragistics.Win.UltraWinGrid.UltraGrid, _
                                             ByRef useQBXFC As CalmeRia.MIAccountingInterface) As DataTable
        Dim cops As MIQBInterface
        Dim loggedOn As Boolean = False
        ' With no interface passed in, this instance's own session is used. Passing an interface
        ' of another type makes CType throw InvalidCastException.
        If (useQBXFC Is Nothing) Then
            cops = Me
        Else
            cops = CType(useQBXFC, CalmeRia.MIQBInterface)
        End If

        ' Logs on only when needed and remembers doing so, so a session the caller already opened
        ' is left open at the end.
        If Not cops.IsLoggedOn Then
            If cops.LogOn(False) Then
                loggedOn = True
            Else
                Return cops.errTable
            End If
        End If
        cops.ClearRequests()
        cops.ClearErrors()
        ' roeContinue lets QB process the remaining AccountAdd requests in the batch after one of
        ' them fails.
        cops.msgSetRq.Attributes.OnError = QBFC12.ENRqOnError.roeContinue
        Dim requestQty As Integer = 0
        For Each row As Infragistics.Win.UltraWinGrid.UltraGridRow In acctGrid.Selected.Rows
            ' Rows are picked by comparing the issue cell with the localized "accountMissing"
            ' text.
            If row.Cells("issue").Value = cops.rmLocal.GetString("accountMissing") Then
                Dim acctInfo As String = Nothing
                Dim acctId As String = CType(row.Cells("name").Value, String)
                ' A colon-separated name is split into a parent path and a leaf. For example,
                ' "Assets:Current:Stock" gives acctInfo "Assets:Current" and acctId "Stock". A
                ' name without a colon is the leaf, with no parent.
                Dim tokens() As String = acctId.Split(New Char() {CType(":", Char)})
                If tokens.Length > 1 Then
                    Dim subtokens(tokens.Length - 2) As String
                    For i As Integer = 0 To tokens.Length - 2
                        subtokens(i) = tokens(i)
                    Next
                    acctInfo = String.Join(":", subtokens)
                    acctId = tokens(tokens.Length - 1)
                End If
                ' The 31-character limit applies to the leaf only. Over-long names are reported in
                ' a warning box and skipped without adding a request.
                If acctId.Length > 31 Then
                    Dim lineData(0) As String
                    lineData(0) = acctId
                    MessageBox.Show(ClientGlobals.MIUtils.MessageReplace(cops.rmLocal, "sbmAccountNameTooLong", lineData), "", _
                                    MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Continue For
                Else

                    Dim accountAddRq As QBFC12.IAccountAdd
                    accountAddRq = cops.msgSetRq.AppendAccountAddRq
                    Dim acctNo As String = CType(row.Cells("acctId").Value, String)
                    ' Account numbers longer than seven characters are left off, not truncated;
                    ' the account is still added by name.
                    If acctNo.Length <= 7 Then
                        accountAddRq.AccountNumber.SetValue(acctNo)
                    End If
                    accountAddRq.Name.SetValue(acctId)
                    If Not acctInfo Is Nothing Then
                        accountAddRq.ParentRef.FullName.SetValue(acctInfo)
                    End If
                    accountAddRq.AccountType.SetValue(GetAccountingAccountType(CType(row.Cells("type").Value, Integer)))
                    requestQty += 1
                End If
            End If
        Next
        ' Nothing is sent when no row produced a request.
        If requestQty > 0 Then
            cops.RequestResponse(True)
        End If
        ' Logs off only if this call did the logging on.
        If loggedOn Then
            cops.LogOff()
        End If
        Return cops.errTable
    End Function

    ''' <summary>
    ''' Adds one account immediately, unless CheckAccountExists reports it by number and name.
    ''' </summary>
    Protected Overrides Sub CreateAccount(ByVal acctNum As String, _
                                          ByVal acctName As String, _
                                          ByVal sbmAcctType As IxviLor.Globals.gGLAcctTypes)
        If CheckAccountExists(acctNum, acctName) Then Return
        ' The set is cleared first so only this account's request goes out.
        msgSetRq.ClearRequests()
        ' Set the callback option
        msgSetRq.Attributes.OnError = QBFC12.ENRqOnError.roeContinue
        Dim acctInfo As String = Nothing
        ' Uses the same parent/leaf split as CreateAccounts: the text before the last colon
        ' becomes the parent's full name.
        Dim tokens() As String = acctName.Split(New Char() {CType(":", Char)})
        If tokens.Length > 1 Then
            Dim subtokens(tokens.Length - 2) As String
            For i As Integer = 0 To tokens.Length - 2
                subtokens(i) = tokens(i)
            Next
            acctInfo = String.Join(":", subtokens)
            acctName = tokens(tokens.Length - 1)
        End If
        If acctName.Length > 31 Then
            Dim lineData(0) As String
            lineData(0) = acctName
            Dim msg As String = ClientGlobals.MIUtils.MessageReplace(rmLocal, "sbmAccountNameTooLong", lineData)
            ' Here an over-long leaf name is recorded in errTable instead of being shown in a box,
            ' and no AccountAdd is appended.
            InsertErrRow(errTable, 3, "", msg, 0, "", "", False)
        Else
            Dim accountAddRq As QBFC12.IAccountAdd
            accountAddRq = msgSetRq.AppendAccountAddRq
            If Not acctNum Is Nothing Then
                If acctNum.Length <= 7 Then
                    accountAddRq.AccountNumber.SetValue(acctNum)
                End If
            End If
            accountAddRq.Name.SetValue(acctName)
            If Not acctNum Is Nothing Then
                accountAddRq.AccountNumber.SetValue(acctNum)
            End If
            If Not acctInfo Is Nothing Then
                accountAddRq.ParentRef.FullName.SetValue(acctInfo)
            End If
            accountAddRq.AccountType.SetValue(GetAccountingAccountType(sbmAcctType))
        End If
        RequestResponse(True)

        ' The set is left cleared with continue-on-error, so the next user of msgSetRq starts from
        ' an empty set.
        msgSetRq.ClearRequests()
        ' Set the callback option
        msgSetRq.Attributes.OnError = QBFC12.ENRqOnError.roeContinue
    End Sub

#Region "Get sales item from QB"
    ''' <summary>
    ''' Looks up the stock record of one item at one site. Returns Nothing when there is no
    ''' response, no match, or the record is not for an inventory or inventory assembly item.
    ''' </summary>
    Private Function GetSalesItemSite(ByVal itemName As String, ByVal site As String) As QBFC12.IItemSitesRet
        msgSetRq.ClearRequests()
        ' Set the callback option
        msgSetRq.Attributes.OnError = QBFC12.ENRqOnError.roeContinue
        Dim itemSitesReq As QBFC12.IItemSitesQuery = msgSetRq.AppendItemSitesQueryRq()
        ' Both filters match on full names, so itemName and site must be given as QB's full names.
        itemSitesReq.ORItemSitesQuery.ItemSitesFilter.ORItemSitesFilter.ItemSiteFilter.ItemFilter.ORItemFilter.FullNameList.Add(itemName)
        itemSitesReq.ORItemSitesQuery.ItemSitesFilter.ORItemSitesFilter.ItemSiteFilter.SiteFilter.ORSiteFilter.FullNameList.Add(site)
        Dim resp As QBFC12.IResponse = RequestResponse(False)
        If resp Is Nothing Then Return Nothing
        Dim itemList As QBFC12.IItemSitesRetList = resp.Detail
        ' Status code 1 is QB's result for a query with no matching object; it and an empty list
        ' both give Nothing. Otherwise only the first match is used.
        If resp.StatusCode = 1 OrElse itemList Is Nothing OrElse itemList.Count = 0 Then Return Nothing
        Dim itemSitesRet As QBFC12.IItemSitesRet = itemList.GetAt(0)
        If itemSitesRet.ORItemAssemblyORInventory Is Nothing OrElse _
            (itemSitesRet.ORItemAssemblyORInventory.ItemInventoryRef Is Nothing AndAlso _
            itemSitesRet.ORItemAssemblyORInventory.ItemInventoryAssemblyRef Is Nothing) Then
            Return Nothing
        End If
        Return itemSitesRet
    End Function

    ''' <summary>
    ''' Runs the same item and site query, but returns the on-hand quantity. Every failure returns
    ''' 0, so the caller cannot tell a missing item or a non-inventory item from empty stock.
    ''' </summary>
    Private Function GetSalesItemQtyOnHand(ByVal itemName As String, ByVal site As String) As Double
        msgSetRq.ClearRequests()
        ' Set the callback option
        msgSetRq.Attributes.OnError = QBFC12.ENRqOnError.roeContinue
        Dim itemSitesReq As QBFC12.IItemSitesQuery = msgSetRq.AppendItemSitesQueryRq()
        itemSitesReq.ORItemSitesQuery.ItemSitesFilter.ORItemSitesFilter.ItemSiteFilter.ItemFilter.ORItemFilter.FullNameList.Add(itemName)
        itemSitesReq.ORItemSitesQuery.ItemSitesFilter.ORItemSitesFilter.ItemSiteFilter.SiteFilter.ORSiteFilter.FullNameList.Add(site)
        Dim resp As QBFC12.IResponse = RequestResponse(False)
        If resp Is Nothing Then Return 0
        Dim itemList As QBFC12.IItemSitesRetList = resp.Detail
        If resp.StatusCode = 1 OrElse itemList Is Nothing OrElse itemList.Count = 0 Then Return 0
        Dim itemSitesRet As QBFC12.IItemSitesRet = itemList.GetAt(0)
        If itemSitesRet.ORItemAssemblyORInventory Is Nothing OrElse _
           (itemSitesRet.ORItemAssemblyORInventory.ItemInventoryRef Is Nothing AndAlso _
           itemSitesRet.ORItemAssemblyORInventory.ItemInventoryAssemblyRef Is Nothing) Then
            Return 0
        End If
        ' A record without QuantityOnHand also reads as 0.
        If Not itemSitesRet.QuantityOnHand Is Nothing Then
            Return itemSitesRet.QuantityOnHand.GetValue
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Fills qStk on every row of siTable from QB, either per item at salesLocId or for the whole
    ''' item. Rows need itemId and salesId, plus salesLocId in site mode.
    ''' </summary>
    Public Overrides Sub ReadSalesInv(ByRef siTable As DataTable)
        Dim loggedOn As Boolean = False
        If Not IsLoggedOn Then
            If Not LogOn(False) Then Exit Sub
            loggedOn = True
        End If

        ' We wish to set the use of multilocation 
        ' inventory based on the existence of storageLoc
        ' and shelf1 fields
        UsingMultilocationInventory(False)

        ' Closing this status window is how the user stops the read.
        Using uiStatus As MIConnectStatus = New MIConnectStatus(InterfaceDisplayName)
            uiStatus.Show()
            If isUsingMultilocationInventory Then
                For Each dr As DataRow In siTable.Rows
                    ' Sized for two arguments, though only the item id is filled.
                    Dim msgString(1) As String
                    msgString(0) = CType(dr("itemId"), String)
                    uiStatus.UpdateStatus(ClientGlobals.MIUtils.MessageReplace(rmLocal, "readingSIstatus", msgString))
                    'Update the salesID field in MIPART with the correct value
                    'The salesId has a 1:1 correspondence with the relevant part
                    'Corresponding location is given by salesLocId
                    dr("qStk") = GetSalesItemQtyOnHand(CType(dr("salesId"), String), _
                                                       CType(dr("salesLocId"), String))
                    ' Checked after each row. Once the window is hidden, UserAbort runs and the
                    ' loop stops; rows not yet reached keep their previous qStk.
                    If Not uiStatus.Visible Then
                        UserAbort()
                        Exit For
                    End If
                Next
            Else
                For Each dr As DataRow In siTable.Rows
                    Dim msgString(0) As String
                    msgString(0) = CType(dr("itemId"), String)
                    uiStatus.UpdateStatus(ClientGlobals.MIUtils.MessageReplace(rmLocal, "readingSIstatus", msgString))
                    'Update the salesId field in MIPART with the correct value
                    'The salesId has a 1:1 correspondence with the relevant part
                    Dim rfData As Object = GetSalesItem(CType(dr("salesId"), String))
                    ' Reset to 0 before the lookup, so missing items and items that are neither
                    ' inventory nor assembly read as 0 stock.
                    dr("qStk") = 0
                    ' Only an item that is not found logs an error. Found items of other types
                    ' silently stay at 0.
                    If rfData Is Nothing Then
                        Dim msg As String
                        Dim msgString2(1) As String
                        msgString2(0) = CType(dr("salesId"), String)
                        msgString2(1) = CType(dr("itemId"), String)
                        msg = ClientGlobals.MIUtils.MessageReplace(rmLocal, "qbItemNotFound", msgString2)
                        InsertErrRow(errTable, 3, "", msg, 0, "", "", False)
                    ElseIf TypeOf rfData Is QBFC12.IItemInventoryRet AndAlso _
                    Not CType(rfData, QBFC12.IItemInventoryRet).QuantityOnHand Is Nothing Then
                        dr("qStk") = CType(rfData, QBFC12.IItemInventoryRet).QuantityOnHand.GetValue
                    ElseIf TypeOf rfData Is QBFC12.IItemInventoryAssemblyRet AndAlso _
                    Not CType(rfData, QBFC12.IItemInventoryAssemblyRet).QuantityOnHand Is Nothing Then
                        dr("qStk") = CType(rfData, QBFC12.IItemInventoryAssemblyRet).QuantityOnHand.GetValue
                    End If
                    If Not uiStatus.Visible Then
                        UserAbort()
                        Exit For
                    End If
                Next
            End If
            ' Logs off inside the Using block, before the status window is disposed.
            If loggedOn Then
                LogOff()
            End If
        End Using
        ' Errors gathered while reading are shown once, after the window has closed.
        ClientGlobals.MIShowErrors.CheckForErrors(errTable, "", True, False)
    End Sub
#End Region

#End Region

End Class
