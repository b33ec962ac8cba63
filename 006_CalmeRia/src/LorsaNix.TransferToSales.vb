Imports System.Data.Odbc
Imports System.Text
Imports Infragistics.Win.UltraWinMaskedEdit
Imports CalmeRia.SimplyData

Imports Infragistics.Win
Imports CalmeRia.MIAccountingInterface
Imports System.Collections
Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports System.Resources

Partial Public Class LorsaNix
    Inherits MIAccountingInterface

    '--------------------------------------------------------------------
    Private Function TransferToSales(ByVal salesItem As String, ByVal quantity As Double, ByVal cost As Double, _
        ByVal transDate As Date, _
        ByVal reverse As Boolean, _
        ByVal transAcctId As String, _
        ByVal salesLoc As Object, _
        ByVal jobId As Object, _
        ByVal jobName As Object) As Boolean

        Dim apGlCrId As Integer
        Dim drItem As DataRow

        Dim sBuf() As Byte

        Dim apJeAt As String
        Dim JournalEntryTable As String
        Dim glJePjt As String

        Dim acctKey(0) As Integer

        Dim lItemGlAcct As Integer

        Dim invWoOutId As Integer
        Dim newRowId As Integer

        Dim bIsAfterCurrentFY As Boolean
        Dim drInvByLoc As DataRow

        ' The three journal table names come from TransformJournalEntryTable with the transaction
        ' date, and every header, account-line and project-line write below uses these returned
        ' names rather than the literal names.
        apJeAt = TransformJournalEntryTable("tJEntAct", transDate)
        JournalEntryTable = TransformJournalEntryTable("tJourEnt", transDate)
        glJePjt = TransformJournalEntryTable("tJEntPrj", transDate)

        ' A zero quantity returns True with nothing written; returning here also keeps the
        ' unit-price division further down from dividing by zero.
        If quantity = 0 Then
            TransferToSales = True
            Exit Function
        End If

        ' One 4001-byte record buffer (indexes 0 to 4000) is reused for every insert and cleared
        ' before each new record, so fields from the previous record never carry over.
        ReDim sBuf(4000)

        '......Validate the Sales Location
        If salesLoc Is Nothing OrElse IsDBNull(salesLoc) OrElse salesLoc.trim.length = 0 Then
            ' A missing, null or blank location logs an error row and returns False before
            ' anything is read or written.
            InsertErrRow(errTable, _
                         0, _
                         "", _
                         IxviLor.ClientGlobals.MIUtils.MessageReplace(rmLocal, "ssaNoSalesLoc", New String() {MIAccountingInterface.DisplayableSalesItem(salesItem)}), _
                         0, _
                         "", _
                         "", _
                         False)
            TransferToSales = False
            Exit Function
        End If

        '......Get the Sales Item record
        Dim salesItemRow As DataRow = Me.GetSalesItem(salesItem)
        If (salesItemRow Is Nothing) Then
            ' An unknown sales item logs an error row and returns False, still before any write.
            InsertErrRow(errTable, _
                         0, "", _
                         IxviLor.ClientGlobals.MIUtils.MessageReplace(rmLocal, "ssaItemNotFound2", New String() {DisplayableSalesItem(salesItem)}), _
                         0, _
                         "", _
                         "", _
                         False)
            TransferToSales = False
            Exit Function
        End If

        Try
            ' Any exception here, including a location string that is not a whole number, counts
            ' as "no stock row" and falls through to creating one.
            drInvByLoc = GetSalesItemInvByLoc(salesItemRow("lId"), Integer.Parse(salesLoc))
        Catch ex As Exception
            drInvByLoc = Nothing
        End Try

        If drInvByLoc Is Nothing Then
            ' The stock row for this item and location is inserted with only its two key fields
            ' set, then read back so drInvByLoc holds the stored row for the updates below.
            Array.Clear(sBuf, 0, sBuf.Length)
            SetBufValue("tInvByLn", "lInventId", sBuf, salesItemRow("lId"))
            SetBufValue("tInvByLn", "lInvLocId", sBuf, Integer.Parse(salesLoc))

            If Not InsertRecord("tInvByLn", sBuf) Then
                TransferToSales = False
                ' BCExit only ends the function, so the False already set is the result; as with
                ' every early exit in this method, writes made before the failure are not undone
                ' here.
                GoTo BCExit
            End If

            drInvByLoc = GetSalesItemInvByLoc(salesItemRow("lId"), Integer.Parse(salesLoc))
        End If

        '......A negative reversed transfer is posted as a positive transfer
        If quantity < 0 Then
            If reverse Then
                ' Only a negative reversed quantity is flipped, e.g. quantity -3 with reverse True
                ' becomes quantity 3 with reverse False; cost is left as passed, and a negative
                ' quantity without reverse stays negative.
                quantity = Math.Abs(quantity)
                reverse = False
            End If
        End If


        '......Update the stock quantity on the Item Inv by Loc record
        Dim itemKey(1) As Integer
        ' The stock row is keyed by item id then location id, in that order.
        itemKey(0) = drInvByLoc("lInventId")
        itemKey(1) = drInvByLoc("lInvLocId")

        ' Unit price ignores sign: cost 50 over quantity 10, or cost -50 over 10, both give 5.
        Dim uPrice As Double = Math.Abs(cost / quantity)

        Dim itChanges(2) As SimplyData.RecordChangeInfo
        If reverse Then
            ' Shrinking the array to two elements drops the third change, so a reversal never
            ' touches dLastPPrce.
            ReDim Preserve itChanges(1)
            ' On reversal the stock count falls by quantity while dCostStk still gets cost added
            ' as passed.
            itChanges(0) = New SimplyData.RecordChangeInfo("dInStock", (-quantity), SimplyData.recordChangeType.addDeltaToDouble)   'reverse the quantity change
            itChanges(1) = New SimplyData.RecordChangeInfo("dCostStk", cost, SimplyData.recordChangeType.addDeltaToDouble)          'reverse the cost change
        Else
            itChanges(0) = New SimplyData.RecordChangeInfo("dInStock", quantity, SimplyData.recordChangeType.addDeltaToDouble)
            itChanges(1) = New SimplyData.RecordChangeInfo("dCostStk", cost, SimplyData.recordChangeType.addDeltaToDouble)
            itChanges(2) = New SimplyData.RecordChangeInfo("dLastPPrce", uPrice, SimplyData.recordChangeType.setValue)
        End If

        ' Stock is adjusted before any journal record exists, so a later failure leaves the stock
        ' change in place.
        If Not UpdateRecord("tInvByLn", itemKey, itChanges) Then
            TransferToSales = False
            Exit Function
        End If


        '.....Step 1: - tJourEnt Record (Sales type - 1)
        Array.Clear(sBuf, 0, sBuf.Length)
        ' This id links every record that follows: both account lines, both project lines, the
        ' tITRec row and the tCompShr update.
        newRowId = GetNextRecId(iDBLink, JournalEntryTable)
        SetBufValue(JournalEntryTable, "lId", sBuf, newRowId)
        SetBufValue(JournalEntryTable, "lCompId", sBuf, 1)
        SetBufValue(JournalEntryTable, "nModule", sBuf, 4S)
        SetBufValue(JournalEntryTable, "nType", sBuf, 1S)
        SetBufValue(JournalEntryTable, "lCurrncyId", sBuf, 1)
        SetBufValue(JournalEntryTable, "dExchRate", sBuf, 0.0)
        ' The entry is not tied to any other record, and it uses company 1 and currency 1 with a
        ' zero exchange rate, as every other company field in this method does.
        SetBufValue(JournalEntryTable, "lRecId", sBuf, -1)
        SetBufValue(JournalEntryTable, "nPymtClass", sBuf, 0S)
        SetBufValue(JournalEntryTable, "sSource", sBuf, INTEGRATION_SBMVENDOR)
        SetBufValue(JournalEntryTable, "dtJourDate", sBuf, transDate)
        SetBufValue(JournalEntryTable, "sComment", sBuf, "Sales Transfer of IxviLor Item")
        ' The flag is stored as 1 or 0 from isPostedAfterLastFYEnd on the transaction date.
        SetBufValue(JournalEntryTable, "bAftYEnd", sBuf, If(isPostedAfterLastFYEnd(transDate), 1, 0))
        If Not InsertRecord(JournalEntryTable, sBuf) Then
            TransferToSales = False
            Exit Function
        End If


        '.....Step 2: Distribute the Amount to the Item's Asset Account
        lItemGlAcct = salesItemRow("lAcNAsset")

        Array.Clear(sBuf, 0, sBuf.Length)
        SetBufValue(apJeAt, "lJEntId", sBuf, newRowId)
        SetBufValue(apJeAt, "lCompId", sBuf, 1)
        SetBufValue(apJeAt, "nLineNum", sBuf, 1S)

        '......Make sure the sign is correctly set for the Sales Item's account
        Dim correctedAmt As Double = CorrectCreditSign(lItemGlAcct, cost)
        ' correctedAmt, not cost, is also what the asset account balance is updated with further
        ' down, so the journal line and the balance always get the same value.
        SetBufValue(apJeAt, "dAmount", sBuf, correctedAmt)
        SetBufValue(apJeAt, "dAmountFor", sBuf, 0.0)
        SetBufValue(apJeAt, "lAcctId", sBuf, lItemGlAcct)

        If Not InsertRecord(apJeAt, sBuf) Then
            TransferToSales = False
            Exit Function
        End If


        '.....Step 3: - If Allocation from Jobs, update the tJEntPrj table
        Array.Clear(sBuf, 0, sBuf.Length)

        ' The asset account row is read here because both the bAllocate test and
        ' updateAccountRecord below need it.
        Dim itemAcctKey(0) As Integer
        itemAcctKey(0) = lItemGlAcct
        Dim drItemAcct As DataRow = ReadRecord("tAccount", itemAcctKey)

        ' A project line is written only when jobId is non-null and non-empty; the project is
        ' found by the name that ClassNameFromJob builds from the job id and name.
        If Not IsDBNull(jobId) AndAlso jobId.Length > 0 Then
            Dim DDS As New Hashtable
            DDS.Add("sName", ClassNameFromJob(jobId, jobName))
            drItem = ReadRecord("tProject", DDS, 1S)

            If Not drItem Is Nothing AndAlso drItemAcct("bAllocate") Then
                Array.Clear(sBuf, 0, sBuf.Length)
                SetBufValue(glJePjt, "lJEntId", sBuf, newRowId)
                SetBufValue(glJePjt, "nLineNumAc", sBuf, 1S)
                SetBufValue(glJePjt, "lPrjId", sBuf, drItem("lId"))
                SetBufValue(glJePjt, "lCompId", sBuf, 1)
                SetBufValue(glJePjt, "nLineNumPj", sBuf, 1S)
                SetBufValue(glJePjt, "dAmount", sBuf, -cost)
                If Not InsertRecord(glJePjt, sBuf) Then
                    TransferToSales = False
                    GoTo BCExit
                End If
            End If
        End If

        ' The flag holds the result of dateIsBeforeCurrentFY and is passed unchanged to both
        ' account updates and to updateCompShrRecord.
        bIsAfterCurrentFY = Me.dateIsBeforeCurrentFY(transDate)
        If Not updateAccountRecord(drItemAcct, bIsAfterCurrentFY, correctedAmt, True, 0D) Then
            TransferToSales = False
            Exit Function
        End If

        '.....Step 4: Distribute to the Expense Account
        Array.Clear(sBuf, 0, sBuf.Length)

        '......Get the Accounts Payable Account 
        apGlCrId = Me.GetSSAAccountId(Integer.Parse(transAcctId))

        '......Make sure the sign is correctly set for Accounts Payable account
        Dim correctCreditAmount As Double = CorrectCreditSign(apGlCrId, -cost)

        SetBufValue(apJeAt, "lJEntId", sBuf, newRowId)
        SetBufValue(apJeAt, "lCompId", sBuf, 1)
        SetBufValue(apJeAt, "nLineNum", sBuf, 2S)
        SetBufValue(apJeAt, "dAmount", sBuf, correctCreditAmount)
        SetBufValue(apJeAt, "dAmountFor", sBuf, 0.0)
        SetBufValue(apJeAt, "lAcctId", sBuf, apGlCrId)

        If Not InsertRecord(apJeAt, sBuf) Then
            TransferToSales = False
            Exit Function
        Else

            '......Read Chart of Accounts record for the credit account
            Array.Clear(sBuf, 0, sBuf.Length)
            acctKey(0) = apGlCrId
            Dim drAPGlCr As DataRow = ReadRecord("tAccount", acctKey)

            If Not IsDBNull(jobId) AndAlso jobId.Length > 0 Then
                Dim DDS As New Hashtable
                DDS.Add("sName", ClassNameFromJob(jobId, jobName))
                drItem = ReadRecord("tProject", DDS, 1S)

                If Not drItem Is Nothing AndAlso drAPGlCr("bAllocate") Then
                    Array.Clear(sBuf, 0, sBuf.Length)
                    SetBufValue(glJePjt, "lJEntId", sBuf, newRowId)
                    SetBufValue(glJePjt, "nLineNumAc", sBuf, 2S)
                    SetBufValue(glJePjt, "lPrjId", sBuf, drItem("lId"))
                    SetBufValue(glJePjt, "lCompId", sBuf, 1)
                    SetBufValue(glJePjt, "nLineNumPj", sBuf, 1S)
                    SetBufValue(glJePjt, "dAmount", sBuf, cost)
                    If Not InsertRecord(glJePjt, sBuf) Then
                        TransferToSales = False
                        GoTo BCExit
                    End If
                End If
            End If

            If Not Me.updateAccountRecord(drAPGlCr, bIsAfterCurrentFY, correctCreditAmount, True, 0D) Then
                TransferToSales = False
                Exit Function
            End If

            '.....Since we created a new record update the tCompShr record to point to this
            Dim dicKey As New Hashtable
            ' The tCompShr row for company 1 is looked up by lCompId.
            dicKey.Add("lCompId", 1)

            Dim drTCompShr As DataRow = ReadRecord("tCompShr", dicKey, 0S)

            ' The company shared record is told about the new journal entry id before its latest
            ' transaction date is checked.
            If Not updateCompShrRecord(drTCompShr, bIsAfterCurrentFY, newRowId) Then
                TransferToSales = False
                Exit Function
            End If
            ' The row is read again so the date comparison sees the values as they are after
            ' updateCompShrRecord.
            drTCompShr = ReadRecord("tCompShr", dicKey, 0S)

            ' dtLtstTran only moves forward; an earlier or equal transaction date leaves it as it
            ' is.
            If transDate > drTCompShr("dtLtstTran") Then
                ' itemKey and itChanges are resized and reused to update tCompShr row 1.
                ReDim itemKey(0)
                itemKey(0) = 1

                ReDim itChanges(0)
                itChanges(0) = New SimplyData.RecordChangeInfo("dtLtstTran", transDate, SimplyData.recordChangeType.setValue)
                If Not UpdateRecord("tCompShr", itemKey, itChanges) Then
                    TransferToSales = False
                    GoTo BCExit
                End If
            End If


            '.....Inventory In Transit record (one to keep track of the transfer).
            Array.Clear(sBuf, 0, sBuf.Length)
            ' The tITRec header gets its own new id and points back to the journal entry through
            ' lJourId.
            invWoOutId = GetNextRecId(iDBLink, "tITRec")

            SetBufValue("tITRec", "lId", sBuf, invWoOutId)
            SetBufValue("tITRec", "lJourId", sBuf, newRowId)
            SetBufValue("tITRec", "nJournal", sBuf, 14S)
            SetBufValue("tITRec", "dtJournal", sBuf, transDate)
            SetBufValue("tITRec", "dtUsing", sBuf, transDate)
            ' The source text comes from the rmLocal resource "salesTransferSource", so it is the
            ' same for every transfer.
            SetBufValue("tITRec", "sSource1", sBuf, rmLocal.GetString("salesTransferSource"))
            SetBufValue("tITRec", "dInvAmt", sBuf, cost)
            ' The reverse flag stored here is the value after the negative-quantity adjustment
            ' above, not the value passed in.
            SetBufValue("tITRec", "bReversal", sBuf, reverse)
            SetBufValue("tITRec", "lCurIdUsed", sBuf, 1)

            If Not InsertRecord("tITRec", sBuf) Then
                TransferToSales = False
                Exit Function
            End If

            '......Create the tITRLine record
            Array.Clear(sBuf, 0, sBuf.Length)
            ' The single line under the tITRec header is linked by lITRecId and records the item,
            ' its asset account and its location.
            SetBufValue("tITRLine", "lITRecId", sBuf, invWoOutId)
            SetBufValue("tITRLine", "nLineNum", sBuf, 1S)
            SetBufValue("tITRLine", "sSource", sBuf, salesItemRow("sPartCode"))
            SetBufValue("tITRLine", "lInventId", sBuf, salesItemRow("lId"))
            SetBufValue("tITRLine", "lAcctId", sBuf, lItemGlAcct)
            ' The quantity sign follows the same rule as the dInStock change: negated on reversal.
            If (reverse) Then
                SetBufValue("tITRLine", "dQty", sBuf, -quantity)
            Else
                SetBufValue("tITRLine", "dQty", sBuf, quantity)
            End If
            SetBufValue("tITRLine", "dAmt", sBuf, cost)
            SetBufValue("tITRLine", "dCost", sBuf, cost)
            SetBufValue("tITRLine", "bReversal", sBuf, reverse)
            SetBufValue("tITRLine", "lInvLocId", sBuf, drInvByLoc("lInvLocId"))

            If Not InsertRecord("tITRLine", sBuf) Then
                TransferToSales = False
                Exit Function
            Else

                ' tCompOth row 1 holds the company-wide bInvFIFO setting, which decides whether
                ' lot records are kept at all.
                Dim itCompKey(0) As Integer
                itCompKey(0) = 1
                Dim drCompInv As DataRow = ReadRecord("tCompOth", itCompKey)
                '....Check to see if we are using FIFO and update the lots
                '......FIFO : Update tInvLot structutre
                If drCompInv("bInvFIFO") Then
                    ' The tITRec id is passed along so that any new lot records where it came
                    ' from; the unit cost that UpdateFIFOLots compares is read from fifoInfo.
                    Dim fifoInfo As New SimplyData.FIFOUpdateInfo(drInvByLoc("lInventId"), _
                                                                  drInvByLoc("lInvLocId"), _
                                                                  invWoOutId, _
                                                                  quantity, _
                                                                  cost, _
                                                                  reverse)
                    ' A lot failure returns False after the stock, journal and tITRec writes have
                    ' already been made.
                    If Not UpdateFIFOLots(fifoInfo) Then TransferToSales = False : Exit Function
                End If
            End If

            '...Mark the tInventory file as updated
            UpdateTableStatus("tInvent")

            ' True is set only here, after every write above has succeeded.
            TransferToSales = True
            Exit Function
        End If

' Every GoTo jumps here with the result already set to False.
BCExit:

    End Function
    '---------------------------------------
    '---------------------------------------
    ' Updated the FIFO Lot Quantity - Either By Adding or Subtracting in the tInvLot table for the Item Location
    '--------------------------------------------------------------------
    Private Function UpdateFIFOLots(ByRef fifoInfo As SimplyData.FIFOUpdateInfo) As Boolean
        ' Posts a quantity and value change to tInvLot, in one of three ways: into the lot that
        ' matches the unit cost, into a new lot, or by consuming lots in ascending lId order for
        ' reversals that do not fit a single lot.
        Dim itemChanges() As SimplyData.RecordChangeInfo
        Dim sBufInvLot(4000) As Byte
        Dim itemKey(0) As Integer
        Dim newRowId As Integer
        Dim filter As String
        Dim query As String
        Dim invLotRow As DataRow = Nothing       'start with a NULL row and we read appropriately if at start

        ' This value is always overwritten with a lot id before any UpdateRecord uses it.
        itemKey(0) = 1

        ReDim itemChanges(2)

        '......Get the FIFO lot record 
        If Not fifoInfo.reverse Then            'add to FIFO by looking for lot with same cost (does not need to have enough quantity)
            ' Only one lot row is fetched for the item and location, and only that row is compared
            ' by unit cost; other lots with the same cost are not searched.
            filter = "lInventId = " & fifoInfo.lInventId.ToString() & " AND lInvLocId = " & fifoInfo.lInvLocId.ToString()
            invLotRow = FetchRecord("tInvLot", filter, False)
            ' Any row in errTable, including rows added before this call, makes the function
            ' return False.
            If errTable.Rows.Count > 0 Then GoTo exit_false

            '......If one exists for the unit cost add to it
            If Not invLotRow Is Nothing AndAlso invLotRow("dUnitCost") = fifoInfo.unitCost Then
                'add to the existing lot
                itemKey(0) = invLotRow("lId")
                ' Adding to a matching lot: a lot at unit cost 5 holding 10, given quantity 4 and
                ' cost 20, ends with dQty 14 and dValue raised by 20.
                ReDim itemChanges(1)
                itemChanges(0) = New SimplyData.RecordChangeInfo("dQty", fifoInfo.quantity, SimplyData.recordChangeType.addDeltaToDouble)
                itemChanges(1) = New SimplyData.RecordChangeInfo("dValue", fifoInfo.cost, SimplyData.recordChangeType.addDeltaToDouble)

                If Not UpdateRecord("tInvLot", itemKey, itemChanges) Then GoTo exit_false
            Else
                ' If not, create a new lot record for this.
                Array.Clear(sBufInvLot, 0, sBufInvLot.Length)
                ' A new lot starts with dOrigQty equal to dQty, is stamped with the current time
                ' rather than the transaction date, and records its originating tITRec id.
                newRowId = GetNextRecId(iDBLink, "tInvLot")
                SetBufValue("tInvLot", "lId", sBufInvLot, newRowId)
                SetBufValue("tInvLot", "lInventId", sBufInvLot, fifoInfo.lInventId)
                SetBufValue("tInvLot", "lInvLocId", sBufInvLot, fifoInfo.lInvLocId)
                SetBufValue("tInvLot", "dOrigQty", sBufInvLot, fifoInfo.quantity)
                SetBufValue("tInvLot", "dQty", sBufInvLot, fifoInfo.quantity)
                SetBufValue("tInvLot", "dValue", sBufInvLot, fifoInfo.cost)
                SetBufValue("tInvLot", "dUnitCost", sBufInvLot, fifoInfo.unitCost)
                SetBufValue("tInvLot", "dtEntDate", sBufInvLot, DateTime.Now)
                SetBufValue("tInvLot", "lOrigITId", sBufInvLot, fifoInfo.lITRecId)
                SetBufValue("tInvLot", "szSource", sBufInvLot, "IxviLor Sales Transfer")

                If Not InsertRecord("tInvLot", sBufInvLot) Then GoTo exit_false
            End If

        Else
            ' A reversal first tries the single fetched lot, and uses it only if the unit cost
            ' matches and the lot holds enough quantity.
            invLotRow = FetchRecord("tInvLot", "lInventId = " & fifoInfo.lInventId.ToString() & " AND lInvLocId = " & fifoInfo.lInvLocId.ToString(), False)

            If errTable.Rows.Count > 0 Then GoTo exit_false

            '......If one exists for the unit cost with enough quantity update it
            If Not invLotRow Is Nothing AndAlso invLotRow("dUnitCost") = fifoInfo.unitCost AndAlso invLotRow("dQty") >= fifoInfo.quantity Then
                'update the existing lot                    
                itemKey(0) = invLotRow("lId")
                ReDim itemChanges(1)
                ' The lot quantity is reduced, while dValue gets fifoInfo.cost added as passed.
                itemChanges(0) = New SimplyData.RecordChangeInfo("dQty", -fifoInfo.quantity, SimplyData.recordChangeType.addDeltaToDouble)
                itemChanges(1) = New SimplyData.RecordChangeInfo("dValue", fifoInfo.cost, SimplyData.recordChangeType.addDeltaToDouble)

                If Not UpdateRecord("tInvLot", itemKey, itemChanges) Then GoTo exit_false
            Else
                'take the quantity from the lots of this inventory item and lot location
                Dim lotId As Integer = 0
                ' lotId remembers the last emptied lot so each query starts after it. Example:
                ' need 7, lot 3 holds 4 and lot 8 holds 10; lot 3 is zeroed leaving 3 to take,
                ' then lot 8 loses 3 and its value drops by its unit cost times 3.
                Do While fifoInfo.quantity > 0

                    query = "SELECT * FROM tInvLot t " & _
                            "WHERE lInventId = " & fifoInfo.lInventId.ToString() & _
                              " AND lInvLocId = " & fifoInfo.lInvLocId.ToString() & _
                              " AND dQty > 0 AND lId > " & lotId.ToString() & " ORDER BY lId"

                    ' Each pass fetches the first remaining lot, in ascending lId order, that
                    ' still has stock.
                    invLotRow = FetchRecord("tInvLot", query)
                    If errTable.Rows.Count > 0 Then GoTo exit_false

                    If Not invLotRow Is Nothing Then
                        ' THERE ARE NO TRANSFERS FOR IXVILOR ITEMS -- THIS IS CODE FOR ACTUALLY MAKING SALES
                        itemKey(0) = invLotRow("lId")
                        ReDim itemChanges(1)
                        ' Strictly greater: a lot holding exactly the remaining quantity goes to
                        ' the zeroing branch, which brings the remaining quantity to 0 and ends
                        ' the loop.
                        If invLotRow("dQty") > fifoInfo.quantity Then
                            itemChanges(0) = New SimplyData.RecordChangeInfo("dQty", -fifoInfo.quantity, SimplyData.recordChangeType.addDeltaToDouble)            'reverse the quantity change
                            itemChanges(1) = New SimplyData.RecordChangeInfo("dValue", -(invLotRow("dUnitCost") * fifoInfo.quantity), SimplyData.recordChangeType.addDeltaToDouble)            'reverse the cost change
                            fifoInfo.quantity = 0
                        Else
                            itemChanges(0) = New SimplyData.RecordChangeInfo("dQty", 0.0, SimplyData.recordChangeType.setValue)            'reverse the quantity change
                            itemChanges(1) = New SimplyData.RecordChangeInfo("dValue", 0.0, SimplyData.recordChangeType.setValue)            'reverse the cost change
                            ' fifoInfo is passed ByRef, so the caller's object also sees the
                            ' reduced quantity.
                            fifoInfo.quantity -= invLotRow("dQty")
                            lotId = invLotRow("lId")
                        End If
                        If UpdateRecord("tInvLot", itemKey, itemChanges) Then
                            ' success, so on to the next one
                        Else
                            GoTo exit_false
                        End If
                    Else
                        '......No more lots with quantity exist, so assume a problem.

                        InsertErrRow(errTable, 0, "", rmLocal.GetString("invLotUpdateError"), 0, "", "", False)
                        GoTo exit_false
                    End If
                Loop
            End If
        End If

        UpdateFIFOLots = True

        Exit Function

exit_false:

        UpdateFIFOLots = False
        Exit Function

    End Function


    ''' <summary>
    ''' Lists every inventory location as a ValueListItem holding the id as text and sGrpDesc as the
    ''' display text, or returns Nothing when logon fails.
    ''' </summary>
    Public Overrides Function GetSalesLocs() As ArrayList
        Dim Locs As New ArrayList
        Dim loggedOnHere As Boolean = False

        If Not (IsLoggedOn) Then
            If Not LogOn(False, False) Then
                Return Nothing
            End If
            ' The class only logs off at the end if it logged on here, so a session that was
            ' already open stays open.
            loggedOnHere = True
        End If

        '......Read in all inventory locations
        ReadAllRecords("tInvLoc", True)

        For Each drLoc As DataRow In dataDS.Tables("tInvLoc").Rows
            Locs.Add(New ValueListItem(drLoc("lId").ToString(), drLoc("sGrpDesc")))
        Next

        If (loggedOnHere) Then
            LogOff(False)                ' we did the logon here, so we log off here
        End If

        Return Locs

    End Function

    Public Overrides Function DisplayableSalesLoc(ByVal salesLocRef As String) As String

        ' A logon is attempted on every call, and this method never logs off.
        If Not LogOn(False, False) Then
            Return Nothing
        End If

        Dim key(0) As Integer
        ' A location reference that is not a whole number throws here instead of returning
        ' Nothing.
        key(0) = Integer.Parse(salesLocRef)

        ' The logged-on state is checked again after each step because, as noted, such calls can
        ' log off.
        If Not IsLoggedOn Then        ' this call can cause a log off 
            If Not LogOn(False, False) Then
                Return Nothing
            End If
        End If

        Dim drInvLoc As DataRow = ReadRecord("tInvLoc", key)

        If Not IsLoggedOn Then        ' this call can cause a log off 
            If Not LogOn(False, False) Then
                Return Nothing
            End If
        End If

        ' An unknown location id returns Nothing instead of a name.
        If (drInvLoc Is Nothing) Then Return Nothing
        Return drInvLoc("sGrpDesc")

    End Function

    ''' <summary>
    ''' Returns True when a tITRec row exists with this vendor id and sSource1 equal to the invoice
    ''' number; with no return type declared, the Boolean values come back as Object.
    ''' </summary>
    Public Function CheckInvoiceNoUsed(ByRef drVendor As DataRow, _
                                      ByVal invoiceNo As String)


        Dim query As String

        ' Single quotes in the invoice number are doubled so the value stays inside its SQL string
        ' literal.
        query = "SELECT * FROM tITRec t WHERE lVenCusId = " + drVendor("lId").ToString() + _
                      " AND sSource1 = '" & Replace(invoiceNo, "'", "''") & "' " + _
                      "ORDER BY lId"

        Dim drTrans As DataRow = FetchRecord("tITRec", query)
        ' A fetch error, or any error row already in errTable, reports the number as unused.
        If (errTable.Rows.Count > 0) Then Return False

        '......If a transaction of the same vendor/invoice exists, return
        If (drTrans Is Nothing) Then Return False            ' On to the next one.


        ' A used number also adds an error row, so callers see the message in errTable.
        InsertErrRow(errTable, 0, "", rmLocal.GetString("invoiceNoAlreadyInvoiced"), 0, "", "", False)
        Return True

    End Function

End Class
