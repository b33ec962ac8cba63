Imports Interop.QBFC12
Imports IxviLor.ClientGlobals

Partial Public Class MIQBInterface
    Inherits MIAccountingInterface

#Region " Variables "
#End Region

#Region " Constructors "
#End Region

#Region " Properties "

#End Region

#Region " Methods "
    ''' <summary>
    ''' Builds one journal entry per ProcTbl0 row from the ProcTbl1 rows that share its entry
    ''' number, then sends them in batches. Posting stops if it hits a blocked date or a vendor
    ''' error. All failures are reported through errTable rather than thrown. Consolidation 0 writes
    ''' a detailed memo and optional class on each line; levels 1 to 3 reuse one entry-level memo on
    ''' every line.
    ''' </summary>
    Public Overrides Function AddLedgerEntriesFromDS(ByVal subledgerDS As DataSet, ByVal consolidation As Int32) As DataTable
        ' Records whether this call opened the session, so that it logs off only sessions it
        ' opened and leaves a caller's session open.
        Dim loggedOnHere As Boolean = False
        If Not IsLoggedOn Then
            ' If logon fails, nothing is posted and errTable is returned as it stands.
            If LogOn(False, False) = False Then Return errTable
            loggedOnHere = True
        End If
        Dim msg As String
        Dim divideDate As Date
        'for turnkey clients, do not allow posting before divide date
        Dim hasDivDate As Boolean = HasDivideDate(divideDate)
        'still need closing date restriction
        Dim prefs As IAccountingPreferences
        Dim qbPrefs As IPreferencesRet = GetQBPrefs()
        If qbPrefs Is Nothing Then
            If loggedOnHere Then LogOff(False)
            MIAccountingInterface.InsertErrRow(errTable, 0, "", rmLocal.GetString("qbErrPrefix"), 0, "", "", False)
            Return errTable
        End If
        prefs = qbPrefs.AccountingPreferences
        Dim hasCloseDate As Boolean = False
        Dim closeDate As Date
        ' ClosingDate is Nothing when the company file has no closing date, and then the
        ' closing-date check is skipped.
        If Not prefs.ClosingDate Is Nothing Then
            hasCloseDate = True
            closeDate = prefs.ClosingDate.GetValue
        End If
        ' Both checks use <=, so a transaction dated exactly on the closing or divide date counts
        ' as before it.
        If hasCloseDate Or hasDivDate Then
            For Each row As DataRow In subledgerDS.Tables("ProcTbl0").Rows
                If hasCloseDate Then
                    ' The closing date can be overridden by answering Yes. The first row the user
                    ' confirms turns off the closing-date check, so later rows are not asked about again.
                    If row("tranDt") <= closeDate Then
                        msg = MIUtils.MessageReplace(rmLocal, "postingBeforeClosingDate", New String() {row("tranDt").ToShortDateString, closeDate.ToShortDateString})
                        If MessageBox.Show(msg, _
                                "", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = _
                                DialogResult.No Then
                            If loggedOnHere Then LogOff(False)
                            MIAccountingInterface.InsertErrRow(errTable, 0, "", rmLocal.GetString("postCanceledByUser"), 0, "", "", False)
                            Return errTable
                        End If
                        hasCloseDate = False
                    End If
                End If
                If hasDivDate Then
                    ' The divide date is a hard block: the user gets an OK-only message and the
                    ' whole post is cancelled.
                    If row("tranDt") <= divideDate Then
                        If loggedOnHere Then LogOff(False)
                        msg = MIUtils.MessageReplace(rmLocal, "postingBeforeDivideDate", New String() {row("tranDt").ToShortDateString, divideDate.ToShortDateString})
                        MessageBox.Show(msg, _
                            "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        If loggedOnHere Then LogOff(False)
                        MIAccountingInterface.InsertErrRow(errTable, 0, "", rmLocal.GetString("postCanceledByUser"), 0, "", "", False)
                        Return errTable
                    End If
                End If
            Next
        End If
        ' With roeContinue, the remaining requests in a set are still processed when one of them
        ' fails.
        msgSetRq.Attributes.OnError = ENRqOnError.roeContinue
        'Create SBM vendor if needed
        Me.CreateSBMVendor()
        If errTable.Rows.Count > 0 Then
            If loggedOnHere Then LogOff(False)
            Return errTable
        End If
        ' Starts the journal batches from an empty request set.
        Me.ClearRequests()
        Dim connectStatus As New MIConnectStatus(InterfaceDisplayName)
        connectStatus.Show()
        Dim i As Int32 = 0
        Dim pct As Double = 0
        Try
            msg = rmLocal.GetString("creatingPOVendors")
            ' Only rows of these types get a vendor created from their suplId. The percentage is
            ' taken over all ProcTbl0 rows, so with 50 matches out of 200 rows the bar stops at
            ' 24.
            For Each subledgerRow As DataRow In subledgerDS.Tables("ProcTbl0").Select("type IN (11, 12, 20)")
                pct = i / subledgerDS.Tables("ProcTbl0").Rows.Count * 100
                i += 1
                connectStatus.UpdateStatus(msg, CInt(pct))
                CreateVendorFromSupplier(subledgerRow("suplId"))
                If errTable.Rows.Count > 0 Then
                    If loggedOnHere Then LogOff(False)
                    Return errTable
                End If
            Next
            ' Classes are created only at consolidation 0, the only level that sets ClassRef on
            ' lines.
            If consolidation = 0 Then
                CreateNeededClasses(subledgerDS.Tables("ProcTbl0"), connectStatus)
            End If
            msg = MIUtils.MessageReplace(rmLocal, "preparingTransactionsToSend", New String() {subledgerDS.Tables("ProcTbl0").Rows.Count.ToString})
            Dim sMsg1 As String = rmLocal.GetString("updatingTransactions")
            i = 0
            Dim addCount As Int32 = 0
            For Each row As DataRow In subledgerDS.Tables("ProcTbl0").Rows
                pct = i / subledgerDS.Tables("ProcTbl0").Rows.Count * 100
                i += 1
                connectStatus.UpdateStatus(msg, CInt(pct))
                'get all
                Dim filter As Object = "entry = " & (CType(row("entry"), Double)).ToString
                Dim rows() As DataRow = subledgerDS.Tables("ProcTbl1").Select(filter)
                ' An entry with no detail rows produces no journal entry and does not count toward
                ' the batch size.
                If rows.Length = 0 Then Continue For
                addCount += 1
                ' addCount adds one per entry plus one per detail line. Once it passes 500, the
                ' pending set is sent and cleared before the next entry is appended, so no entry
                ' is ever split across two batches.
                If addCount > 500 AndAlso
                    msgSetRq.RequestList.Count > 0 Then
                    connectStatus.Cursor = Cursors.WaitCursor
                    connectStatus.UpdateStatus(sMsg1, CInt(pct))
                    RequestResponse(True)
                    connectStatus.Cursor = Cursors.Default
                    ClearRequests()
                    addCount = 0
                End If
                ' RefNumber ties the entry back to its journal; for example, jrnlNo 1207 gives
                ' "IxviLor-1207".
                Dim jeAddRq As IJournalEntryAdd = msgSetRq.AppendJournalEntryAddRq
                Dim jeCrList As IORJournalLineList = jeAddRq.ORJournalLineList
                Dim journal As Int32 = row("jrnlNo")
                jeAddRq.RefNumber.SetValue("IxviLor-" & journal.ToString)
                jeAddRq.TxnDate.SetValue(CType(row("tranDt"), Date))
                Dim memo As String
                'create memo from appropriate row using consolidation
                Select Case consolidation
                    Case 0
                        Dim desc As String() = CType(rows(0)("desc"), String).Split(New Char() {"/"c})
                        memo = rmLocal.GetString("consolidation0") & ", USER: " & row("userId") & ", DATE: " & _
                        CType(row("tranDt"), Date).ToShortDateString & _
                        ", ENTRY: " & CType(desc(0), Int32).ToString & ", JOURNAL: " & journal.ToString
                        memo &= ", COMMENT: " & row("comment")
                    Case 1
                        memo = rmLocal.GetString("consolidation1") & ", DATE: " & _
                        CType(row("tranDt"), Date).ToShortDateString & _
                        ", JOURNAL: " & journal.ToString & ", COMMENT: " & row("comment")
                    Case 2
                        memo = rmLocal.GetString("consolidation2") & ", DATE: " & _
                        CType(row("tranDt"), Date).ToShortDateString & _
                        ", JOURNAL: " & journal.ToString & ", COMMENT: " & row("comment")
                    Case 3
                        memo = rmLocal.GetString("consolidation3") & ", DATE: " & _
                        CType(row("tranDt"), Date).ToShortDateString & _
                        ", JOURNAL: " & journal.ToString & ", COMMENT: " & row("comment")
                End Select
                'determine if assets AND liabilities - if so, assume cash account and make an exception
                Dim hasAssetsAndLiabs As Boolean = False
                ' Despite its name, hasAssetsAndLiabs becomes True whenever any asset row exists.
                ' All asset amounts are summed into cashAmt and all liability amounts into
                ' liabAmt.
                Dim hasLiabs As Boolean = False
                Dim cashAmt As Decimal = 0
                Dim liabAmt As Decimal = 0
                For Each tranRow As DataRow In rows
                    If tranRow("AcctType") = gGLAcctTypes.glAT_Asset Then
                        hasAssetsAndLiabs = True
                        cashAmt += tranRow("Amnt")
                    ElseIf tranRow("AcctType") = gGLAcctTypes.glAT_Liability Then
                        hasLiabs = True
                        liabAmt += tranRow("Amnt")
                    End If
                Next
                'record if we already added the cash amount
                Dim cashLineAdded As Boolean = False
                'now enter all
                For Each tranRow As DataRow In rows
                    ' The count grows even for asset rows that are then skipped.
                    addCount += 1
                    ' All asset rows collapse into one line on the first asset row's account. For
                    ' example, asset amounts of -100 and -50 give a single credit line of 150.
                    If tranRow("AcctType") = gGLAcctTypes.glAT_Asset AndAlso _
                    hasAssetsAndLiabs AndAlso cashLineAdded Then Continue For
                    Dim lineAdd As IORJournalLine = jeCrList.Append
                    Dim amt As Decimal
                    If tranRow("AcctType") = gGLAcctTypes.glAT_Asset AndAlso _
                    hasAssetsAndLiabs Then
                        amt = cashAmt
                        cashLineAdded = True
                    ElseIf tranRow("AcctType") = gGLAcctTypes.glAT_Liability AndAlso _
                    hasLiabs Then
                        amt = CType(tranRow("Amnt"), Decimal)
                    Else
                        amt = CType(tranRow("Amnt"), Decimal)
                    End If
                    'create account specific memo
                    Dim transMemo As String = String.Empty
                    ' Only consolidation 0 builds a separate memo for each line; the other levels
                    ' copy the entry memo.
                    If consolidation = 0 Then
                        Dim desc As String() = CType(tranRow("desc"), String).Split(New Char() {"/"c})
                        ' PO receipts name both the PO and the supplier. Vendor closes name only
                        ' the supplier. The supplier part is left out when suplName is null.
                        If row("type") = gTransTypes.POReceipt Then
                            transMemo = transMemo & "PO: " & row("poId") & ", "
                            If Not IsDBNull(row("suplName")) Then _
                            transMemo = transMemo & "SUPPLIER: " & row("suplName") & " (" & _
                            row("suplId") & "), "
                        ElseIf row("type") = gTransTypes.POCloseVend Then
                            If Not IsDBNull(row("suplName")) Then _
                            transMemo = transMemo & "SUPPLIER: " & row("suplName") & " (" & _
                            row("suplId") & "), "

                        End If
                        transMemo = transMemo & "DATE: " & _
                        CType(row("tranDt"), Date).ToShortDateString
                        ' USER, ENTRY and DETAIL are added only when desc has exactly three parts.
                        ' For example, "17/JD/Bolts" gives "USER: JD, ENTRY: 17, DETAIL: Bolts".
                        If desc.Length = 3 Then
                            transMemo = transMemo & ", USER: " & desc(1)
                            transMemo = transMemo & ", ENTRY: " & desc(0)
                            transMemo = transMemo & ", DETAIL: " & desc(2)
                        End If
                        transMemo = transMemo & ", JOURNAL: " & journal.ToString
                    Else
                        transMemo = memo
                    End If
                    ' The sign chooses the side. A negative amount becomes a credit of its
                    ' absolute value, so -25.50 credits 25.50, while zero or a positive amount
                    ' becomes a debit.
                    If amt < 0 Then
                        lineAdd.JournalCreditLine.Amount.SetValue(Math.Abs(amt))
                        lineAdd.JournalCreditLine.EntityRef.FullName.SetValue(SBMVendorName)
                        lineAdd.JournalCreditLine.AccountRef.FullName.SetValue(tranRow("name"))
                        lineAdd.JournalCreditLine.Memo.SetValue(transMemo)
                        ' A class is set only at consolidation 0, when the row has a non-empty
                        ' jobId and the QBClassesFromJobs option is not "0". The class name comes
                        ' from ClassNameFromJob using the job id and name.
                        If consolidation = 0 AndAlso Not IsDBNull(row("jobId")) AndAlso row("jobId").Length > 0 AndAlso MIConfigManager.GetOptionXML("QBClassesFromJobs") <> "0" Then _
                        lineAdd.JournalCreditLine.ClassRef.FullName.SetValue(ClassNameFromJob(row("jobId"), row("jobName")))
                    Else
                        lineAdd.JournalDebitLine.Amount.SetValue(CType(amt, Double))
                        lineAdd.JournalDebitLine.EntityRef.FullName.SetValue(SBMVendorName)
                        lineAdd.JournalDebitLine.AccountRef.FullName.SetValue(tranRow("name"))
                        lineAdd.JournalDebitLine.Memo.SetValue(transMemo)
                        If consolidation = 0 AndAlso Not IsDBNull(row("jobId")) AndAlso row("jobId").Length > 0 AndAlso MIConfigManager.GetOptionXML("QBClassesFromJobs") <> "0" Then _
                        lineAdd.JournalDebitLine.ClassRef.FullName.SetValue(ClassNameFromJob(row("jobId"), row("jobName")))
                    End If

                Next
            Next
            ' Sends whatever remains after the last batch. A response of Nothing returns errTable
            ' at once, and the Finally block still runs.
            If msgSetRq.RequestList.Count > 0 Then
                connectStatus.Cursor = Cursors.WaitCursor
                connectStatus.UpdateStatus(msg, CInt(pct))
                Dim response As IResponse
                response = RequestResponse(True)
                connectStatus.Cursor = Cursors.Default
                If response Is Nothing Then
                    If loggedOnHere Then LogOff(False)
                    Return errTable
                End If
            End If

        Catch ex As Exception
            ' Any exception is recorded as an error row with the qbErrPrefix text rather than
            ' rethrown, so the caller sees only errTable.
            MIAccountingInterface.InsertErrRow(errTable, 0, "", rmLocal.GetString("qbErrPrefix") & ex.Message, 0, "", "", False)
        Finally
            ' The Finally block runs on every Return inside the Try, so the status window is
            ' always closed.
            If loggedOnHere Then LogOff(False)
            connectStatus.Close()
        End Try
        Return errTable
    End Function

    ''' <summary>
    ''' Returns the average cost of an inventory or inventory assembly item. It returns 0 when logon
    ''' fails, the item is not found, the item is of another type, or no average cost is set.
    ''' </summary>
    Friend Overrides Function GetItemCost(ByVal salesRef As String) As Decimal
        Dim loggedOnHere As Boolean = False
        If Not IsLoggedOn Then
            If LogOn(False, False) = False Then Return 0
            loggedOnHere = True
        End If
        Dim item As Object = GetSalesItem(salesRef)
        Dim itemCost As Decimal = 0
        If Not item Is Nothing Then
            ' item is late-bound, so its Type string decides which interface it is cast to before
            ' AverageCost is read.
            If item.Type.GetAsString = "ItemInventoryAssemblyRet" AndAlso _
            CType(item, IItemInventoryAssemblyRet).AverageCost IsNot Nothing Then
                itemCost = CType(item, IItemInventoryAssemblyRet).AverageCost.GetValue
            ElseIf item.Type.GetAsString = "ItemInventoryRet" AndAlso _
            CType(item, IItemInventoryRet).AverageCost IsNot Nothing Then
                itemCost = CType(item, IItemInventoryRet).AverageCost.GetValue
            End If
        End If
        If loggedOnHere Then LogOff(False)
        Return itemCost
    End Function
#End Region
End Class
