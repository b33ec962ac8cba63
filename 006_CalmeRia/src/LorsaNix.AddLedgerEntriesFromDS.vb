Imports System.Math
Imports System.Collections
Imports System.XML
Imports IxviLor.DomUtils
Imports IxviLor
Imports CalmeRia.SimplyData
Imports IxviLor.ClientGlobals
Imports IxviLor.msgBoxDisplay

Partial Public Class LorsaNix
    Inherits MIAccountingInterface


    ''' <summary>
    ''' Posts every ProcTbl0 transaction as one general journal entry inside a single database
    ''' transaction: vendors first, then classes, then entries, then account status and company
    ''' markers, and finally a commit. Any failure rolls the whole batch back, and the error is
    ''' recorded in errTable. Callers can test Rows.Count on the returned table, as this method does
    ''' after each step.
    ''' </summary>
    Public Overrides Function AddLedgerEntriesFromDS(ByVal subledgerDS As DataSet, ByVal consolidation As Integer) As DataTable
        Dim vendorList As New Hashtable
        ' True only when this call opened the session, so LogOff runs only for a session this
        ' method owns.
        Dim connectedHere As Boolean = False
        If Not Me.IsLoggedOn Then
            If Not LogOn(False, False) Then Return errTable
            connectedHere = True
        End If
        Dim proctbl0Row As DataRow
        Dim rowsOfAcounts As DataRow()
        'find the earliest date in batch of transactions we want to transform
        Dim earliestTranDate As DateTime = Date.Now
        ' Nothing is Date.MinValue here, so the first row always replaces it and the loop leaves
        ' the latest date; on an empty table earliestTranDate stays at Now and this stays at
        ' MinValue.
        Dim currentTranDate As DateTime = Nothing
        For Each proctbl0Row In subledgerDS.Tables("ProcTbl0").Rows
            ' Because the start value is Now, a transaction dated in the future never becomes the
            ' earliest date.
            If proctbl0Row.Item("tranDt") < earliestTranDate Then earliestTranDate = proctbl0Row.Item("tranDt")
            If proctbl0Row.Item("tranDt") > currentTranDate Then currentTranDate = proctbl0Row.Item("tranDt")
        Next
        'set the FY start and end dates if we're in retained earnings process
        Call checkDates(earliestTranDate, currentTranDate)
        ' checkDates reports its problems through errTable, so any row there stops the run before
        ' vendors or entries are created.
        If errTable.Rows.Count > 0 Then
            If connectedHere Then Call LogOff(False)
            Return errTable
        End If
        'Create or get the IxviLor Vendor
        CreateSBMVendor()
        ' The default vendor is keyed by SBMVendorName in the same table that later holds supplier
        ' ids, so entries without a matching supplier can fall back to it.
        vendorList.Add(SBMVendorName, ssaVendorId)
        If errTable.Rows.Count > 0 Then
            If connectedHere Then Call LogOff(False)
            Return errTable
        End If
        'Create a progress form
        Dim transferringEntries As New MIConnectStatus(InterfaceDisplayName())
        ' The status form stays open for the whole run and is closed on every exit path.
        transferringEntries.Show()
        'define a few variables
        Dim progressCount As Integer = 0
        Dim stupdate As String
        Dim pctComplete As Double
        Dim jrIDNum As Integer
        Dim firstJEId As Integer = -1
        Dim thisTranDate As DateTime = Nothing
        Dim priorYear As Boolean = False
        Dim currentYear As Boolean = False
        Dim lastYear As Boolean = False
        'now find all purchase order and adjustment entries in the batch
        Call ClearErrors()
        Try
            ' Only rows of type 11, 12 or 20 get a vendor created from their supplier.
            rowsOfAcounts = subledgerDS.Tables("ProcTbl0").Select("type IN (11, 12, 20)")
            Dim interName As String = rmLocal.GetString("creatingPOVendors")
            Dim drow As DataRow
            For Each drow In rowsOfAcounts
                ' Update the status 
                pctComplete = (progressCount / subledgerDS.Tables("ProcTbl0").Rows.Count) * 100.0
                progressCount += 1
                transferringEntries.UpdateStatus(interName, CInt(pctComplete))
                CreateVendorFromSupplier(drow.Item("suplId"))
                ' A supplier seen twice keeps the id returned by its latest
                ' CreateVendorFromSupplier call.
                If vendorList.ContainsKey(drow.Item("suplId")) Then
                    vendorList(drow.Item("suplId")) = ssaVendorId
                Else
                    vendorList.Add(drow.Item("suplId"), ssaVendorId)
                End If
            Next
            'deal with classes/projects 
            If consolidation = 0 Then
                ' Classes are only created when consolidation is 0, which matches the project
                ' allocation below, also done only for consolidation 0.
                CreateNeededClasses(subledgerDS.Tables("ProcTbl0"), transferringEntries)
            End If
            'now start processing transactions
            wSDBTransBegin(iDBLink)
            stupdate = IxviLor.ClientGlobals.MIUtils.MessageReplace(rmLocal, "preparingTransactionsToSend", {subledgerDS.Tables("ProcTbl0").Rows.Count.ToString})
            progressCount = 0
            'set up the necessary data tables
            Call CreateDataTable("tJourEnt")
            Call CreateDataTable("tJEntLY")
            Call CreateDataTable("tJEntAct")
            Call CreateDataTable("tJEntPrj")
            Call CreateDataTable("tJEntLYA")
            Call CreateDataTable("tJEntLYP")
            Call CreateDataTable("tGJMsc")
            Call CreateDataTable("tGJMscLY")
            For Each proctbl0Row In subledgerDS.Tables("ProcTbl0").Rows
                ' The staging tables are cleared per transaction, so each holds only the rows of
                ' the entry being built.
                Call ClearDataTable("tJourEnt")
                Call ClearDataTable("tJEntLY")
                'transform table names if necessary
                Dim tJEntAct As String = TransformJournalEntryTable("tJEntAct", proctbl0Row.Item("tranDt"))
                Dim tJourEnt As String = TransformJournalEntryTable("tJourEnt", proctbl0Row.Item("tranDt"))
                Dim tJEntPrj As String = TransformJournalEntryTable("tJEntPrj", proctbl0Row.Item("tranDt"))
                Dim tGJMsc As String = TransformJournalEntryTable("tGJMsc", proctbl0Row.Item("tranDt"))
                'update progress bar
                pctComplete = (progressCount / subledgerDS.Tables("ProcTbl0").Rows.Count) * 100.0
                progressCount += 1
                transferringEntries.UpdateStatus(stupdate, CInt(pctComplete))
                'add the general journal entry
                Dim strEntry As String = "entry = " & CDbl(proctbl0Row.Item("entry")).ToString
                rowsOfAcounts = subledgerDS.Tables("ProcTbl1").Select(strEntry)
                ' A transaction with no account lines is skipped entirely: it uses no record id
                ' and does not affect the latest date or the year flags.
                If rowsOfAcounts.Length = 0 Then Continue For
                If proctbl0Row.Item("tranDt") > thisTranDate Then thisTranDate = proctbl0Row.Item("tranDt")
                ' One batch can set both lastYear and currentYear when its dates straddle the
                ' start of the current fiscal year.
                priorYear = dateIsBeforeCurrentFY(proctbl0Row.Item("tranDt"))
                If priorYear Then
                    lastYear = True
                Else
                    currentYear = True
                End If
                Dim newJGRow As DataRow = dataDS.Tables(tJourEnt).NewRow
                ' The first id issued in the batch is kept so that it can be written into tCompShr
                ' as the first journal number.
                jrIDNum = GetNextRecId(iDBLink, tJourEnt)
                If firstJEId < 1 Then firstJEId = jrIDNum
                newJGRow.Item("lId") = jrIDNum
                newJGRow.Item("lCompId") = 1
                ' A PO or AP entry whose supplier has a vendor gets that vendor with module 1, and
                ' GoTo 10 skips the default. Every other entry gets the default vendor with module
                ' 4, or -1 when there is none.
                If Not IsDBNull(proctbl0Row.Item("suplId")) Then
                    If vendorList.ContainsKey(proctbl0Row.Item("suplId")) Then
                        If proctbl0Row.Item("type") = gTransTypes.PO_ENTRY OrElse proctbl0Row.Item("type") = gTransTypes.AP_ENTRY Then
                            newJGRow.Item("lRecId") = vendorList(proctbl0Row.Item("suplId"))
                            newJGRow.Item("nModule") = 1            'GLModuleCode.ssmoAP
                            GoTo 10
                        End If
                    End If
                End If
                If vendorList.ContainsKey(SBMVendorName) Then
                    newJGRow.Item("lRecId") = vendorList.Item(SBMVendorName)
                    newJGRow.Item("nModule") = 4    'SSA module 4 is "Other"
                Else
                    newJGRow.Item("lRecId") = -1
                    newJGRow.Item("nModule") = 4    'SSA module 4 is "Other"
                End If
10:
                newJGRow.Item("nType") = 0
                newJGRow.Item("lCurrncyId") = 1
                newJGRow.Item("dExchRate") = 0
                If IsDBNull(newJGRow.Item("lRecId")) Then newJGRow.Item("lRecId") = 0
                newJGRow.Item("nPymtClass") = 0
                ' jrnlNo must convert to Integer; a failed conversion throws into the Catch, which
                ' rolls back the whole batch.
                Dim origJrnlNum As Integer = proctbl0Row.Item("jrnlNo")
                newJGRow.Item("sSource") = "IxviLor-" & origJrnlNum.ToString
                newJGRow.Item("dtJourDate") = proctbl0Row.Item("tranDt")
                ' Stored as 1 or 0 rather than as a Boolean.
                newJGRow.Item("bAftYEnd") = If(isPostedAfterLastFYEnd(proctbl0Row.Item("tranDt")), 1, 0)
                'only enter the source document variables if not consolidating
                Dim jrLine1 As String
                Dim jrLine2 As String
                Dim temp As String()
                ' Consolidation 0 gives a detailed header with user and entry number. Values 1 to
                ' 3 share a summary format that differs only in its resource prefix, and both
                ' header lines are the same.
                Select Case consolidation
                    Case 0
                        ' The entry number is the text before the first '/' of the first account
                        ' line's desc; for example, "12/jsmith/part" gives ENTRY: 12. Text that
                        ' does not parse as an integer throws and rolls back the batch.
                        temp = CStr(rowsOfAcounts(0).Item("desc")).Split("/"c)
                        jrLine1 = rmLocal.GetString("consolidation0") & ", USER: " & proctbl0Row.Item("userId") & ", DATE: " & CType(proctbl0Row.Item("tranDt"), Date).ToShortDateString & ", ENTRY: " & CInt(temp(0)).ToString & ", JOURNAL: " & origJrnlNum.ToString
                        jrLine2 = jrLine1 & ", COMMENT: " & proctbl0Row.Item("comment")
                    Case 1
                        jrLine1 = rmLocal.GetString("consolidation1") & ", DATE: " & CType(proctbl0Row.Item("tranDt"), Date).ToShortDateString & ", JOURNAL: " & origJrnlNum.ToString & ", COMMENT: " & proctbl0Row.Item("comment")
                        jrLine2 = jrLine1
                    Case 2
                        jrLine1 = rmLocal.GetString("consolidation2") & ", DATE: " & CType(proctbl0Row.Item("tranDt"), Date).ToShortDateString & ", JOURNAL: " & origJrnlNum.ToString & ", COMMENT: " & proctbl0Row.Item("comment")
                        jrLine2 = jrLine1
                    Case 3
                        jrLine1 = rmLocal.GetString("consolidation3") & ", DATE: " & CType(proctbl0Row.Item("tranDt"), Date).ToShortDateString & ", JOURNAL: " & origJrnlNum.ToString & ", COMMENT: " & proctbl0Row.Item("comment")
                        jrLine2 = jrLine1
                End Select
                ' Header comments are cut to 75 characters, so the COMMENT part of jrLine2 is the
                ' first thing lost.
                newJGRow.Item("sComment") = MIAccountingInterface.Truncate(jrLine2, 75)
                Call ClearDataTable("tGJMsc")
                Call ClearDataTable("tGJMscLY")
                ' The misc row shares the journal entry id and is inserted right after the header.
                Dim genJrnlRow As DataRow = dataDS.Tables(tGJMsc).NewRow
                genJrnlRow.Item("lId") = jrIDNum
                genJrnlRow.Item("lCompId") = 1
                'COLLAPSE CREDITS
                'collapse all CREDIT lines into a single SINGLE CREDIT
                Dim creditExists As Boolean = False
                Dim debitExists As Boolean = False
                Dim creditSum As Decimal = 0@
                Dim debitSum As Decimal = 0@
                ' Sums each side of the entry. For example, credit lines of 40 and 60 give a
                ' creditSum of 100, which is written once on the first credit line's account.
                For Each actRow As DataRow In rowsOfAcounts
                    If actRow.Item("AcctType") = gGLAcctTypes.ssGLCreditAcct Then
                        creditExists = True
                        creditSum += actRow.Item("Amnt")
                    ElseIf actRow.Item("AcctType") = gGLAcctTypes.ssGLDebitAcct Then
                        debitExists = True
                        debitSum += actRow.Item("Amnt")
                    End If
                Next
                Dim creditDone As Boolean = False
                ' lineNum advances even for skipped credit lines, so detail line numbers can have
                ' gaps. With credits in positions 2 and 4, the lines are numbered 1, 2, 3 and 5.
                Dim lineNum As Integer = 0
                Call ClearDataTable("tJEntAct")
                Call ClearDataTable("tJEntLYA")
                Call ClearDataTable("tJEntPrj")
                Call ClearDataTable("tJEntLYP")
                For Each actRow As DataRow In rowsOfAcounts
                    lineNum += 1
                    ' After the first credit line carries creditSum, later credit lines are
                    ' dropped and their accounts get no detail line.
                    If actRow.Item("AcctType") = gGLAcctTypes.ssGLCreditAcct AndAlso creditExists AndAlso creditDone Then Continue For
                    Dim actRowMulti As DataRow = dataDS.Tables(tJEntAct).NewRow
                    actRowMulti.Item("lJEntId") = jrIDNum
                    actRowMulti.Item("lCompId") = 1
                    actRowMulti.Item("nLineNum") = lineNum               'set a line number so that we can cross-reference allocations
                    Dim amnt As Decimal
                    If actRow.Item("AcctType") = gGLAcctTypes.ssGLCreditAcct AndAlso creditExists <> False Then
                        amnt = creditSum
                        creditDone = True
                    ElseIf actRow.Item("AcctType") = gGLAcctTypes.ssGLDebitAcct AndAlso debitExists <> False Then
                        amnt = actRow.Item("Amnt")
                    Else
                        amnt = actRow.Item("Amnt")
                    End If
                    Dim enterComment As String = ""
                    Dim myArr() As Integer
                    If consolidation = 0 Then
                        ' For consolidation 0 each detail comment is rebuilt from this line's
                        ' desc. Only a desc with exactly three '/' parts adds USER, ENTRY and
                        ' DETAIL; for example, "12/jsmith/part" gives "USER: jsmith, ENTRY: 12,
                        ' DETAIL: part".
                        Dim descParts As String() = CStr(actRow.Item("desc")).Split("/"c)
                        If proctbl0Row.Item("type") = gTransTypes.PO_ENTRY Then
                            enterComment &= "PO: " & proctbl0Row.Item("poId") & ", "
                            If Not IsDBNull(proctbl0Row.Item("suplName")) Then
                                enterComment &= "SUPPLIER: " & proctbl0Row.Item("suplName") & " (" & proctbl0Row.Item("suplId") & "), "
                            End If
                        ElseIf proctbl0Row.Item("type") = gTransTypes.AP_ENTRY Then
                            If Not IsDBNull(proctbl0Row.Item("suplName")) Then
                                enterComment &= "SUPPLIER: " & proctbl0Row.Item("suplName") & " (" & proctbl0Row.Item("suplId") & "), "
                            End If
                        End If
                        enterComment &= "DATE: " & CType(proctbl0Row.Item("tranDt"), Date).ToShortDateString
                        If descParts.Length = 3 Then
                            enterComment &= ", USER: " & descParts(1)
                            enterComment &= ", ENTRY: " & descParts(0)
                            enterComment &= ", DETAIL: " & descParts(2)
                        End If
                        enterComment &= ", JOURNAL: " & origJrnlNum.ToString
                    Else
                        enterComment = jrLine1
                    End If
                    ' A one-element key array is what ReadRecord expects for a lookup by account
                    ' id.
                    ReDim myArr(0)

                    ' If AcctId does not parse or the mapping throws, the exception is
                    ' passed on and the whole batch is rolled back.
                    myArr(0) = GetSSAAccountId(Integer.Parse(actRow.Item("AcctId")))
                    ' The amount before sign correction is kept for the project allocation, whose
                    ' sign depends only on iFileVer.
                    Dim originalAmount As Decimal = amnt
                    ' The account record supplies the sign rule for CorrectCreditSign, the
                    ' bAllocate flag and the target of the balance update.
                    Dim approDR As DataRow = ReadRecord("tAccount", myArr)
                    amnt = CorrectCreditSign(approDR, amnt)
                    If amnt < 0 Then
                        actRowMulti.Item("dAmount") = amnt
                        actRowMulti.Item("dAmountFor") = 0
                        Try
                            actRowMulti.Item("lAcctId") = GetSSAAccountId(Integer.Parse(actRow.Item("AcctId")))
                        Catch ex As Exception
                        End Try
                        actRowMulti.Item("szComment") = MIAccountingInterface.Truncate(enterComment, 75)
                    Else
                        actRowMulti.Item("dAmount") = amnt
                        actRowMulti.Item("dAmountFor") = 0
                        Try
                            actRowMulti.Item("lAcctId") = GetSSAAccountId(Integer.Parse(actRow.Item("AcctId")))
                        Catch ex As Exception
                        End Try
                        actRowMulti.Item("szComment") = MIAccountingInterface.Truncate(enterComment, 75)
                    End If
                    'Mate any + or - job to SimplyAIM's project
                    If consolidation = 0 Then
                        ' jobId is read late-bound, so it must be a string for Length to work.
                        If Not IsDBNull(proctbl0Row.Item("jobId")) Then
                            If proctbl0Row.Item("jobId").Length > 0 Then
                                Dim projKeys As New Hashtable
                                ' The project is looked up by the name ClassNameFromJob builds
                                ' from the job id and name; with no match, no allocation is
                                ' written.
                                projKeys.Add("sName", ClassNameFromJob(proctbl0Row.Item("jobId"), proctbl0Row.Item("jobName")))
                                Dim prjDR As DataRow = ReadRecord("tProject", projKeys, 1)
                                'insert the project line into simply
                                If prjDR IsNot Nothing AndAlso CBool(approDR("bAllocate")) Then
                                    Dim actRowProj As DataRow = dataDS.Tables(tJEntPrj).NewRow
                                    actRowProj("lJEntId") = jrIDNum
                                    ' nLineNumAc ties this allocation to the detail line that has
                                    ' the same lineNum.
                                    actRowProj("nLineNumAc") = lineNum                      'Tie the Line Number of JE Details
                                    actRowProj("lPrjId") = prjDR.Item("lId")                'Project Account to concerned Class Account
                                    actRowProj("lCompId") = 1
                                    ' Each detail line gets at most one allocation, always
                                    ' numbered 1.
                                    actRowProj("nLineNumPj") = 1
                                    ' For example, an originalAmount of 250 is allocated as 250
                                    ' when iFileVer is 22000 or higher, and as -250 below that.
                                    If iFileVer >= 22000 Then
                                        actRowProj("dAmount") = originalAmount
                                    Else
                                        actRowProj("dAmount") = -originalAmount
                                    End If
                                    'NOTE: profit and loss allocations will transact with the profit and loss
                                    'This may be undesirable for some clients, so they will be advised in the
                                    'integration documentation.
                                    dataDS.Tables(tJEntPrj).Rows.Add(actRowProj)
                                End If
                            End If
                        End If
                    End If
                    ' The account balance is updated with the sign-corrected amount before the
                    ' detail row is staged; because it runs inside the transaction, a later
                    ' rollback undoes it too.
                    Call updateAccountRecord(approDR, priorYear, amnt, True, 0)
                    dataDS.Tables(tJEntAct).Rows.Add(actRowMulti)
                Next
                ' One 4001-byte buffer is reused for every insert and is cleared before each use.
                Dim errString(4000) As Byte
                ' Inserts run in a fixed order: header, misc row, detail lines, then project
                ' lines. Detail and allocation rows refer to the header's id.
                Call UpdateRecordFromDS(tJourEnt, newJGRow, errString)
                If InsertRecord(tJourEnt, errString) Then
                    Call Array.Clear(errString, 0, errString.Length)
                    Call UpdateRecordFromDS(tGJMsc, genJrnlRow, errString)
                    If Not InsertRecord(tGJMsc, errString) Then
                        Call MIAccountingInterface.InsertErrRow(errTable, 0, "", "Error inserting general journal misc entry!", 0, "", "", False)
                        wSDBTransRollback(iDBLink)
                        If connectedHere Then Call LogOff(False)
                        transferringEntries.Close()
                        Return errTable
                    End If
                    For Each JEActRow As DataRow In dataDS.Tables(tJEntAct).Rows
                        Call Array.Clear(errString, 0, errString.Length)
                        Call UpdateRecordFromDS(tJEntAct, JEActRow, errString)
                        If Not InsertRecord(tJEntAct, errString) Then
                            Call MIAccountingInterface.InsertErrRow(errTable, 0, "", "Error inserting journal detail line!", 0, "", "", False)
                            wSDBTransRollback(iDBLink)
                            If connectedHere Then Call LogOff(False)
                            transferringEntries.Close()
                            Return errTable
                        End If
                    Next
                    For Each JEPrjRow As DataRow In dataDS.Tables(tJEntPrj).Rows
                        Call Array.Clear(errString, 0, errString.Length)
                        Call UpdateRecordFromDS(tJEntPrj, JEPrjRow, errString)
                        If Not InsertRecord(tJEntPrj, errString) Then
                            Call MIAccountingInterface.InsertErrRow(errTable, 0, "", "Error inserting journal project detail line!", 0, "", "", False)
                            wSDBTransRollback(iDBLink)
                            If connectedHere Then Call LogOff(False)
                            transferringEntries.Close()
                            Return errTable
                        End If
                    Next
                Else
                    Call MIAccountingInterface.InsertErrRow(errTable, 0, "", "Error inserting journal entry!", 0, "", "", False)
                    wSDBTransRollback(iDBLink)
                    If connectedHere Then Call LogOff(False)
                    transferringEntries.Close()
                    Return errTable
                End If
            Next
            'all done - do tAccount
            If Not UpdateTableStatus("tAccount") Then
                Call MIAccountingInterface.InsertErrRow(errTable, 0, "", "Error updating table status!", 0, "", "", False)
                wSDBTransRollback(iDBLink)
                If connectedHere Then Call LogOff(False)
                transferringEntries.Close()
                Return errTable
            End If
            ' tCompShr is read through lCompId 1, the same company id stamped on every row written
            ' above.
            Dim cshrKey As New Hashtable
            cshrKey.Add("lCompId", 1)
            Dim cshrDR As DataRow = ReadRecord("tCompShr", cshrKey, 0)
            ' Only the first posting into the current year sets bPstedToTY and records firstJEId
            ' as the first journal number. The last-year branch is only checked when this branch
            ' is not taken.
            If currentYear AndAlso Not cshrDR.Item("bPstedToTY") Then
                Dim recIDs(0) As Integer
                recIDs(0) = 1
                Dim chgArr(1) As RecordChangeInfo
                chgArr(0) = New RecordChangeInfo("bPstedToTY", True, recordChangeType.setValue)
                chgArr(1) = New RecordChangeInfo("lFirstJNum", firstJEId, recordChangeType.setValue)
                If Not UpdateRecord("tCompShr", recIDs, chgArr) Then
                    Call MIAccountingInterface.InsertErrRow(errTable, 0, "", "Error updating first journal entry for this year!", 0, "", "", False)
                    wSDBTransRollback(iDBLink)
                    If connectedHere Then Call LogOff(False)
                    transferringEntries.Close()
                    Return errTable
                End If
            ElseIf lastYear AndAlso Not cshrDR.Item("bPstedToLY") Then
                Dim recIDs(0) As Integer
                recIDs(0) = 1
                Dim chgArr(1) As RecordChangeInfo
                chgArr(0) = New RecordChangeInfo("bPstedToLY", True, recordChangeType.setValue)
                chgArr(1) = New RecordChangeInfo("l1stJNLY", firstJEId, recordChangeType.setValue)
                If Not UpdateRecord("tCompShr", recIDs, chgArr) Then
                    Call MIAccountingInterface.InsertErrRow(errTable, 0, "", "Error updating first journal entry for last year!", 0, "", "", False)
                    wSDBTransRollback(iDBLink)
                    If connectedHere Then Call LogOff(False)
                    transferringEntries.Close()
                    Return errTable
                End If
            End If
            ' The record is read again so that the date comparison sees any change made just
            ' above.
            cshrDR = ReadRecord("tCompShr", cshrKey, 0)
            ' thisTranDate only covers transactions that had account lines; the stored latest date
            ' only ever moves forward.
            If thisTranDate > cshrDR.Item("dtLtstTran") Then
                Dim recIDs(0) As Integer
                recIDs(0) = 1
                Dim chgArr(0) As RecordChangeInfo
                chgArr(0) = New RecordChangeInfo("dtLtstTran", thisTranDate, recordChangeType.setValue)
                If Not UpdateRecord("tCompShr", recIDs, chgArr) Then
                    Call MIAccountingInterface.InsertErrRow(errTable, 0, "", "Error updating latest transaction date!", 0, "", "", False)
                    wSDBTransRollback(iDBLink)
                    If connectedHere Then Call LogOff(False)
                    transferringEntries.Close()
                    Return errTable
                End If
            End If
            ' Nothing written by this run is committed until this call; every earlier error path
            ' rolled back instead.
            Call wSDBTransCommit(iDBLink)
        Catch ex As Exception
            ' Any unexpected exception is recorded with the localized prefix and undoes the whole
            ' batch.
            Call MIAccountingInterface.InsertErrRow(errTable, 0, "", rmLocal.GetString("ssaErrPrefix") & ex.Message, 0, "", "", False)
            wSDBTransRollback(iDBLink)
        Finally
            If connectedHere Then Call LogOff(False)
            transferringEntries.Close()
        End Try
        ' errTable holds rows only when something failed, since ClearErrors ran before the
        ' transaction started.
        Return errTable
    End Function

#Region "supporting functions"

    ''' <summary>
    ''' Evaluates to 10 for file versions 26101 and above, otherwise 0.
    ''' </summary>
    Private ReadOnly Property tCompanyOffSet() As Integer
        Get
            tCompanyOffSet = 0
            If iFileVer >= 26101 Then tCompanyOffSet = 10
        End Get
    End Property
#End Region
End Class
