Imports System.IO
Imports Microsoft.VisualBasic.FileIO
Imports System.Data.SqlClient
Imports System.Reflection
Imports CalmeRia.MIAccountingInterface
Imports IxviLor.ClientGlobals
Imports IxviLor.SharedGlobals
Partial Public Class MISPTInterface
    Inherits MIAccountingInterface


#Region "NetSDK Functions"
    ''' <summary>
    ''' Every SDK object here is late-bound as Object and created through asmSPTNET. The session is
    ''' always ended and any opened company closed in Finally, including on the early Exit Sub paths
    ''' after a failed save.
    ''' </summary>
    Private Sub NetSDKAddLedgerEntries(ByVal subledgerDS As DataSet, ByVal consolidation As Integer, ByRef frm As MIConnectStatus, ByVal msg1 As String, ByVal msg2 As String)
        Dim drs() As DataRow
        ' One-element argument array for MessageReplace, filled with the company name or file name
        ' when an error message is built.
        Dim id() As String = New String(0) {}
        ' Despite its name, this counts ProcTbl0 rows already visited and drives the progress
        ' percentage.
        Dim errRowsSavedOK As Integer = 0 'for my status tracking
        ' Counts header rows plus their lines since the last ClearRequests, so it can pass
        ' SPT_RowLimit across several entries.
        Dim rowsForThisEntry As Integer = 0 ' for my status tracking
        Dim percentProcessed As Double

        ' If no install path is found, the assembly is not loaded here and asmSPTNET keeps
        ' whatever value it already had.
        Dim sptPath As String = GetSptInstallPath(sptVersion)

        If sptPath.Length > 0 Then
            ' load ver 27 dll
            asmSPTNET = System.Reflection.Assembly.LoadFrom(sptPath & "\API\Sage.Peachtree.API.dll")
        End If

        Dim PeachTreeSession As Object
        Dim openedCoPt As Object = Nothing
        PeachTreeSession = FetchSPTClass(asmSPTNET, "Sage.Peachtree.API.PeachtreeSession", Nothing)
        PeachTreeSession.Begin("<SAGE50-SDK-APPLICATION-KEY>")

        Try
            Dim companies As Object
            Dim matchingCompany As Object

            ' Example: "\\srv01\data\co" gives IndexOf("\", 2) = 7, so Substring(2, 5) yields
            ' "srv01", the machine whose company list is searched; a local path uses this
            ' computer's name.
            Dim uncCompanyFileName As String = GetUNCPath(companyFileName)
            Dim thisComputer As String
            If uncCompanyFileName.StartsWith("\\") Then
                Dim endOfIP As Integer = uncCompanyFileName.IndexOf("\", 2)
                thisComputer = uncCompanyFileName.Substring(2, endOfIP - 2)
            Else
                thisComputer = My.Computer.Name
            End If

            companies = PeachTreeSession.CompanyList(thisComputer)
            matchingCompany = Nothing
            PeachTreeSession.LookupOpenedCompany(matchingCompany)

            ' The company already open in the session is reused when its path matches, ignoring
            ' case and a trailing backslash; otherwise the company list is searched.
            If Not matchingCompany Is Nothing AndAlso matchingCompany.Path.ToLower.TrimEnd("\") = uncCompanyFileName.ToLower.TrimEnd("\"c) Then
                openedCoPt = PeachTreeSession.Open(matchingCompany)
            Else
                matchingCompany = Nothing
                For Each oneComp As Object In companies
                    ' Companies whose SchemaVersion is below "23.0" are skipped and never matched.
                    If oneComp.SchemaVersion < "23.0" Then Continue For

                    If oneComp.Path.ToLower.TrimEnd("\") = uncCompanyFileName.ToLower.TrimEnd("\"c) Then
                        matchingCompany = oneComp

                        ' see if we are authorized to open this company
                        ' if not, MIConnect is installed on a different computer than SPT, so don't bother with any permissions request.
                        Dim permissions As Integer = PeachTreeSession.VerifyAccess(oneComp)
                        ' Access is requested only when verification does not return 3, and the
                        ' company is opened only when the result is 3; otherwise openedCoPt stays
                        ' Nothing and an access error row is logged below.
                        If permissions <> 3 Then permissions = PeachTreeSession.RequestAccess(oneComp)
                        If permissions = 3 Then
                            openedCoPt = PeachTreeSession.Open(oneComp)
                        End If

                        Exit For
                    End If
                Next 'oneComp
            End If

            If Not openedCoPt Is Nothing Then
                ' ProcTbl0 contains the transactions. Each transaction is related to ProcTbl1
                ' with the entry column. So, for each record in ProcTbl0 there should be ProcTbl1 records
                ' as well.
                For Each oneRow1 As DataRow In subledgerDS.Tables("ProcTbl0").Rows
                    ' Computed before the counter is incremented, so with 4 rows the status shows
                    ' 0, 25, 50 and 75 percent.
                    percentProcessed = (errRowsSavedOK / subledgerDS.Tables("ProcTbl0").Rows.Count) * 100
                    errRowsSavedOK += 1
                    frm.UpdateStatus(msg1, percentProcessed)

                    ' Example: an entry value of 12 gives the filter "entry = 12", which selects
                    ' that transaction's lines from ProcTbl1.
                    Dim seln As String = "entry = " + CDbl(oneRow1("entry")).ToString

                    'get all of the transaction lines (acct, descr, amount) for each 'entry'...
                    drs = subledgerDS.Tables("ProcTbl1").Select(seln)

                    ' A header row with no detail lines posts nothing.
                    If drs.Length = 0 Then
                        Continue For 'NO FUNNY BUSINESS!!
                    End If

                    rowsForThisEntry += 1

                    ' Lines in the current unsaved journal entry; reset to zero after each
                    ' mid-transaction save.
                    Dim entryHasBeenSplit As Integer = 0
                    ' Running sum of rounded amounts in the unsaved entry; a split is only allowed
                    ' when it is exactly zero, so each saved part balances.
                    Dim creditTotal As Decimal = 0D
                    ' Number of lines already saved in earlier parts, used to detect the last line
                    ' of the whole transaction.
                    Dim splitCreditTotal As Decimal = 0D


                    ' Every part of a split transaction shares this journal number through the
                    ' "IxviLor-" reference number.
                    Dim jrnlNumber As Integer = oneRow1("jrnlNo")
                    'dim the spt header controls..

                    Dim refNum As String = "IxviLor-" + jrnlNumber.ToString
                    Dim hdrDescription As String
                    Dim descrDelim() As String

                    Select Case consolidation
                        Case 0
                            ' The first "/"-separated part of the first line's description is
                            ' taken as the entry number; if it is not numeric, CInt throws and the
                            ' Catch logs the message.
                            descrDelim = CStr(drs(0)("desc")).Split(CChar("/"))
                            hdrDescription = rmLocal.GetString("consolidation0") + ", USER: " & oneRow1.Item("userId") & ", DATE: " & CDate(oneRow1("tranDt")).ToShortDateString & ", ENTRY: " & CInt(descrDelim(0)).ToString & ", JOURNAL: " & jrnlNumber.ToString
                            hdrDescription &= ", COMMENT: " & oneRow1("comment")
                        Case 1
                            hdrDescription = rmLocal.GetString("consolidation1") + ", DATE: " + CDate(oneRow1("tranDt")).ToShortDateString + ", JOURNAL: " + jrnlNumber.ToString + ", COMMENT: " & oneRow1("comment")
                        Case 2
                            hdrDescription = rmLocal.GetString("consolidation2") + ", DATE: " + CDate(oneRow1("tranDt")).ToShortDateString + ", JOURNAL: " + jrnlNumber.ToString + ", COMMENT: " & oneRow1("comment")
                        Case 3
                            hdrDescription = rmLocal.GetString("consolidation3") + ", DATE: " + CDate(oneRow1("tranDt")).ToShortDateString + ", JOURNAL: " + jrnlNumber.ToString + ", COMMENT: " & oneRow1("comment")
                        Case Else
                            hdrDescription = ""
                    End Select

                    ' dont allow string to be > the max SPT allows for header lines
                    hdrDescription = Truncate(hdrDescription, 160)

                    Dim ledgerEntries As Object = openedCoPt.Factories.GeneralJournalEntryFactory.Create()
                    ledgerEntries.Date = CDate(oneRow1("tranDt"))
                    ledgerEntries.ReferenceNumber = refNum

                    For Each oneRow As DataRow In drs

                        Dim reference As String = ""

                        'for lines of the transactions set the header + line descriptions
                        Dim newGLLine As Object = ledgerEntries.AddLine

                        'round the amount TO 2 places to avoid errors when being posted
                        Dim dAmnt As Decimal = Math.Round(oneRow("Amnt"), 2)

                        ' An account ID not found in the company leaves the key as Nothing.
                        newGLLine.AccountReference = GetPTAccountKey(openedCoPt, CStr(oneRow("acctId")).Trim)
                        newGLLine.Amount = dAmnt
                        creditTotal += dAmnt
                        ' record the number of of entries being split per transaction
                        entryHasBeenSplit += 1
                        rowsForThisEntry = rowsForThisEntry + 1

                        ' Overwrite the description if consolidation is turned on...
                        If consolidation = 0 Then
                            descrDelim = CStr(oneRow("desc")).Split(CChar("/"))
                            'desc looks like this... "entry / user / detail"

                            'reset descriptions
                            'If the transaction is a poMiscCharges then put the supplier name on the description (Miscellanious charges do not have an ItemId).
                            If oneRow1("type") = gTransTypes.ptPurchMiscCharge Then
                                reference = reference + "PO: " & oneRow1("poId") & ", "

                                If Not IsDBNull(oneRow1("suplName")) Then
                                    reference = reference + "SUPPLIER: " & oneRow1("suplName") & " (" & oneRow1("suplId") & "), "
                                End If
                            ElseIf oneRow1("type") = gTransTypes.ptReturnCredit AndAlso Not IsDBNull(oneRow1("suplName")) Then
                                reference = reference + "SUPPLIER: " & oneRow1("suplName") & " (" & oneRow1("suplId") & "), "
                            End If

                            reference = reference + "DATE: " & CDate(oneRow1("tranDt")).ToShortDateString

                            If descrDelim.Length = 3 Then 'some shouldn't have three (invalid interfaced source data?)
                                reference = reference + ", USER: " + descrDelim(1)
                                reference = reference + ", ENTRY: " + descrDelim(0)
                                reference = reference + ", DETAIL: " + descrDelim(2)
                            End If

                            reference += ", JOURNAL: " + jrnlNumber.ToString

                            ' Only on the transaction's last line: any rounding remainder is taken
                            ' off that line. Example: 100.00 then -99.99 give a total of 0.01, so
                            ' the last line becomes -100.00 and the entry nets to zero.
                            If splitCreditTotal + entryHasBeenSplit = drs.Length AndAlso creditTotal <> 0D Then
                                newGLLine.Amount = newGLLine.Amount - creditTotal
                            End If
                        Else
                            ' In consolidated modes every line carries the header description.
                            reference = hdrDescription
                        End If
                        newGLLine.Description = Truncate(reference, 160)

                        ' The job ID and name are turned into a class name, and that name is
                        ' looked up as a job key.
                        If Not IsDBNull(oneRow1("jobId")) AndAlso Trim(CStr(oneRow1("jobID"))) <> "" Then
                            newGLLine.JobReference = GetPTJobClassKey(openedCoPt, ClassNameFromJob(oneRow1("jobId"), oneRow1("jobName")))
                        End If

                        'we may need to save the data in chunks depending upon the allowable actions or size limitations of the Code library
                        If entryHasBeenSplit >= SPT_RowLimit And drs.Length <> SPT_RowLimit AndAlso creditTotal = 0D Then
                            ' Saving one part and then failing leaves the earlier parts already
                            ' posted while processing stops.
                            If Not SavePTGeneralJournalEntry(ledgerEntries) Then
                                Exit Sub
                            End If

                            ledgerEntries = openedCoPt.Factories.GeneralJournalEntryFactory.Create()
                            ledgerEntries.Date = CDate(oneRow1("tranDt"))
                            ledgerEntries.ReferenceNumber = refNum

                            ' Adds the saved part's line count so the last-line check at the
                            ' balancing step still compares against drs.Length.
                            splitCreditTotal += entryHasBeenSplit
                            creditTotal = 0D
                            entryHasBeenSplit = 0
                        End If
                    Next 'drLedgerItems - each line detail of a particular "credit"


                    ' Saves the remaining lines; it is skipped when a split happened on the very
                    ' last line and left nothing unsaved.
                    If entryHasBeenSplit > 0 Then
                        If Not SavePTGeneralJournalEntry(ledgerEntries) Then
                            Exit Sub
                        End If
                    End If

                    'some reports have a ried of credits (i.e. zArtTransactions).
                    ' we need to avoid the UI `gilling...
                    ' we could conceivably have up to 500 (SPT_RowLimit) rows per page so only call clear request buffer when about to breach 500
                    If rowsForThisEntry > SPT_RowLimit Then
                        frm.Cursor = Cursors.WaitCursor
                        frm.UpdateStatus(msg2, percentProcessed)
                        frm.Cursor = Cursors.Default
                        ClearRequests()
                        If ErrExists(frm) Then
                            Exit For
                        Else
                            rowsForThisEntry = 0
                        End If
                    End If

                Next ' Next row of ProcTbl0


            ElseIf Not matchingCompany Is Nothing Then
                ' Reached when a matching company was found but could not be opened, which means
                ' access was not granted.
                id(0) = matchingCompany.CompanyName
                Dim sptErr As String = IxviLor.ClientGlobals.MIUtils.MessageReplace(rmLocal, "NoSPTAccessCredentials", id)
                InsertErrRow(errTable, 0, "", rmLocal.GetString("sptErrPrefix") + sptErr, 0, "", "", False)
            Else
                ' Reached when no company in the list matched the file path.
                id(0) = companyFileName
                Dim sptErr As String = IxviLor.ClientGlobals.MIUtils.MessageReplace(rmLocal, "NoSPTCompanyExists", id)
                InsertErrRow(errTable, 0, "", rmLocal.GetString("sptErrPrefix") + sptErr, 0, "", "", False)
            End If
        Catch ex As Exception
            ' Any late-bound or conversion failure ends the posting; entries saved before it
            ' remain posted.
            InsertErrRow(errTable, 0, "", rmLocal.GetString("sptErrPrefix") + ex.Message, 0, "", "", False)
            Exit Sub
        Finally
            If Not openedCoPt Is Nothing Then
                openedCoPt.Close()
            End If
            PeachTreeSession.End()
        End Try
    End Sub

    ''' <summary>
    ''' Loads the company's accounts filtered on Account.ID equal to id and returns the first
    ''' match's key. When nothing matches, the result is the default Nothing.
    ''' </summary>
    Private Function GetPTAccountKey(ByVal ptCo As Object, ByVal id As String) As Object
        Dim acctList As Object
        Dim loadFilter As Object

        acctList = ptCo.Factories.AccountFactory.List
        ' LoadModifiers is created by reflection, allowing a non-public constructor, and its
        ' Create supplies the filterable load options.
        loadFilter = Activator.CreateInstance(asmSPTNET.GetType("Sage.Peachtree.API.Collections.Generic.LoadModifiers"), True).Create
        loadFilter.Filters = CreateSPTFilterExpression(id, "Account.ID", "Equal")
        acctList.Load(loadFilter)

        If acctList.Count > 0 Then GetPTAccountKey = acctList.Item(0).Key

    End Function

    ''' <summary>
    ''' Same lookup as GetPTAccountKey but on jobs filtered by Job.ID. It returns Nothing when no
    ''' job matches, which is then assigned as the line's job reference.
    ''' </summary>
    Private Function GetPTJobClassKey(ByVal ptCo As Object, ByVal id As String) As Object

        Dim jobList As Object
        Dim loadFilter As Object

        jobList = ptCo.Factories.JobFactory.List
        loadFilter = Activator.CreateInstance(asmSPTNET.GetType("Sage.Peachtree.API.Collections.Generic.LoadModifiers"), True).Create
        loadFilter.Filters = CreateSPTFilterExpression(id, "Job.ID", "Equal")
        jobList.Load(loadFilter)

        If jobList.Count > 0 Then GetPTJobClassKey = jobList.Item(0).Key

    End Function

#End Region


End Class
