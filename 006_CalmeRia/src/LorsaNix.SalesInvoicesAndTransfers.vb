Imports IxviLor.Client.MISourceComponent
Imports IxviLor.ClientGlobals.MIConfigManager
Imports IxviLor.ClientGlobals.MIShowErrors
Imports IxviLor.ClientGlobals.MIUtils
Imports IxviLor.ClientGlobals.SharedClientGlobalFunctions
Imports IxviLor.ClientGlobals.SharedClientGlobalVariables
Imports IxviLor.SharedGlobals.SharedGlobalFunctions
Imports System.Text
Imports System.ServiceModel
Imports Simply.ConnectionManagerService
Partial Public Class LorsaNix
    Inherits MIAccountingInterface

    ''' <summary>
    ''' Reads headers one by one through a 4000-byte buffer and keeps those that pass the
    ''' filters, together with their lines, then turns those lines into soTable rows. readTypes
    ''' picks invoices, estimates or both. Errors are gathered in errTable and raised by
    ''' CheckForErrors at the end.
    ''' </summary>
    Public Overrides Sub ReadSalesInvoiceInfo(ByRef soTable As DataTable, salesLoc As String, qScale As Decimal, dateOffset As Integer, offsetUnits As String, fromDate As DateTime, toDate As DateTime, locId As String, fromOrdRef As String, toOrdRef As String, itemFilter As String, readTypes As List(Of readSalesInvoiceTypes), Optional locsRows() As DataRow = Nothing)
        Dim r As Short
        Dim totCw As Integer
        Dim bLogOff As Boolean = False
        Dim si_row, so_row As DataRow
        Dim bFromPO As Boolean
        Dim tableName As String
        Dim prefix As Short
        Dim siid As Integer = 0
        Dim bFromFirstRec As Boolean
        Dim tempBuf(3999) As Byte
        Dim i As Integer
        Dim idArr() As Byte

        ' Logs on only when needed and records it in bLogOff, so a session the caller opened
        ' stays open; if logon fails, nothing is read and soTable is left untouched.
        If Not IsLoggedOn Then
            If Not LogOn(False, False) Then
                Exit Sub
            End If
            bLogOff = True
        End If

        Using srcCo As New IxviLor.Client.MISourceComponent.MISourceComponent
            'Read the necessary set of tables into the source component
            Dim itemStruc As New IxviLor.Client.MISourceComponent.MyStructureClass
            ' MIITEM is read with a page size of 1 because only the first row of each
            ' FindByRecSearch result is used as the matched item.
            itemStruc.TableName = "MIITEM"
            itemStruc.IsReadOnly = True
            itemStruc.PageSize = 1
            itemStruc.ImplicitList = ""
            srcCo.ListCollection.Add(itemStruc)

            'Need this because it's looped over elsewhere
            itemStruc = New IxviLor.Client.MISourceComponent.MyStructureClass
            itemStruc.TableName = "MIDLOC"
            itemStruc.IsReadOnly = True
            ' MIDLOC is loaded whole (page size -1) so estimate lines can look up their
            ' locations with Select on icLoc without further queries.
            itemStruc.PageSize = -1
            itemStruc.ImplicitList = ""
            srcCo.ListCollection.Add(itemStruc)

            ' The list must be complete before CreateDataSet, since the srcCo.DS tables used
            ' below come from it.
            srcCo.CreateDataSet(False, False)

            Using connectH As New MIConnectStatus(InterfaceDisplayName)
                connectH.Show()

                If readTypes.Contains(readSalesInvoiceTypes.salesInvoices) Then
                    ' Read tITRec
                    tableName = "tITRec"
                    ' totCw bounds the read loop and drives the progress percentage; a count
                    ' of zero skips the loop entirely.
                    totCw = GetNumRecords(iDBLink, tableName)

                    bFromFirstRec = True
                    If dataDS.Tables(tableName) Is Nothing Then
                        CreateDataTable(tableName)
                    End If
                    ' prefix is set by the open call and must be passed to every fetch and to
                    ' the close.
                    r = wSDBOpenTable(iDBLink, tableName, 1, prefix)
                    If r = DBS_SUCCESS Then
                        For i = 0 To totCw - 1
                            ' The buffer is cleared on each pass so bytes from a longer
                            ' previous record cannot leak into the fields of the next one.
                            Array.Clear(tempBuf, 0, 4000)
                            If bFromFirstRec Then
                                ' Before the first fetch, the first four bytes of the buffer
                                ' are set from siid to give the forward fetch its starting
                                ' key; every later record comes from GetNextRecord.
                                idArr = BitConverter.GetBytes(siid)
                                SimplyData.Item.SetBytes(tempBuf, idArr, 0, 4)
                                ' The count argument is a Short, so counts above
                                ' Short.MaxValue (32767) pass 0 instead of overflowing CShort.
                                If totCw > Short.MaxValue Then
                                    r = wSDBGetSetFWD(iDBLink, prefix, 0, tempBuf, 0, 0,
                                                      False)
                                Else
                                    r = wSDBGetSetFWD(iDBLink, prefix, 0, tempBuf, 0, CShort(totCw), False)
                                End If
                                bFromFirstRec = False
                            Else
                                r = wSDBGetNextRecord(iDBLink, prefix, tempBuf, False)
                            End If

                            If r = DBS_SUCCESS Then
                                Dim parms(0) As String
                                parms(0) = GetBufValue(tableName, "sSource1", tempBuf)
                                Dim status As String = MessageReplace(rmLocal, "readingSalesInvoice", parms)

                                ' Progress is the loop index over the record count; for
                                ' example, i = 25 of 200 gives 12.5, which CInt rounds to
                                ' even, showing 12 percent.
                                connectH.UpdateStatus(status, CInt((i / totCw) * 100))
                                ' Closing the status window is treated as a user abort, and
                                ' the session is released if this method opened it.
                                If Not connectH.Visible Then
                                    UserAbort()
                                    If bLogOff Then
                                        LogOff(False)
                                    End If

                                    connectH.Close()
                                    CheckForErrors(errTable, "", True, False, "")
                                End If

                                ' Only invoices with bFromPO set are candidates; the same
                                ' variable then carries the result of each later filter.
                                bFromPO = GetBufValue(tableName, "bFromPO", tempBuf)

                                If bFromPO Then
                                    ' The date filter applies only when both bounds are given,
                                    ' so with just one bound set every date passes. The values
                                    ' are compared as full DateTime values, time of day
                                    ' included.
                                    If fromDate > Date.MinValue AndAlso toDate < Date.MaxValue Then
                                        bFromPO =
                                            GetBufValue(tableName, "dtUsing", tempBuf) >= fromDate AndAlso
                                            GetBufValue(tableName, "dtUsing", tempBuf) <= toDate
                                    End If
                                End If

                                ' Reference bounds are inclusive and compared as strings, so
                                ' with fromOrdRef "100" the reference "99" passes because "9"
                                ' sorts after "1".
                                If bFromPO AndAlso (Not fromOrdRef Is Nothing) Then
                                    bFromPO = parms(0) >= fromOrdRef
                                End If

                                If bFromPO AndAlso (Not toOrdRef Is Nothing) Then
                                    bFromPO = parms(0) <= toOrdRef
                                End If

                                If bFromPO Then
                                    ' The header goes into dataDS, followed by all its tITLULi
                                    ' lines keyed by lITRecId, for conversion once reading is
                                    ' done.
                                    AddRecordToDS(tableName, tempBuf, 0) ' read itrec
                                    Dim parValues As New Hashtable
                                    parValues.Add("lITRecId", GetBufValue(tableName, "lId", tempBuf))
                                    ReadAllChildRecords("tITLULi", parValues, False)
                                End If

                            Else
                                ' A failed fetch records an error and stops reading this
                                ' table; records kept so far are still converted below.
                                InsertErrRow(errTable, 0, "",
                                             String.Format("Error {0} reading {1} in Simply!", r, tableName), 0,
                                             "", "", False)
                                Exit For
                            End If
                        Next
                        ' The table is closed only on the path where the open succeeded.
                        wSDBCloseTable(iDBLink, prefix)
                    Else
                        InsertErrRow(errTable, 0, "",
                                     String.Format("Error {0} opening {1} in Simply!", r, tableName), 0, "",
                                     "", False)
                    End If

                    ' Create return table
                    For Each si_row In dataDS.Tables("tITRec").Rows
                        ' Get the lines for each record
                        Dim units As Double
                        ' Lines for one header come back in nLineNum order, so soTable rows
                        ' keep the invoice's line order.
                        Dim irArr() As DataRow = dataDS.Tables("tITLULi").Select(
                            String.Format("lITRecId = {0}", si_row("lId")), "nLineNum ASC")
                        For s As Integer = 0 To irArr.Length - 1
                            ' items with units received
                            units = irArr(s)("dOrdered") - irArr(s)("dRemaining")
                            ' Units are dOrdered minus dRemaining, so 10 ordered with 4
                            ' remaining gives 6. Lines with nothing filled or with a blank
                            ' sItem are skipped.
                            If units > 0 AndAlso irArr(s)("sItem").Length > 0 Then
                                ' get salesId
                                Dim tempSales As DataRow = GetSalesItem(CStr(irArr(s)("sItem")))

                                If Not tempSales Is Nothing Then
                                    ' The sales key joins the package item id and part code
                                    ' with a pipe, for example "57|AB-1", and is matched
                                    ' against MIITEM.sales. Single quotes are doubled so the
                                    ' key survives inside the filter string.
                                    Dim salesId As String = String.Format("{0}|{1}", tempSales("lId"), tempSales("sPartCode"))
                                    Dim myWhere As String = String.Format("MIITEM.sales = '{0}'", salesId.Replace("'", "''"))
                                    'update the additional where string
                                    If Not itemFilter Is Nothing Then myWhere &= String.Format(" AND ({0})", itemFilter)

                                    ' If we found a matching itemid and unitId find the equivalency
                                    srcCo.FindByRecSearch("MIITEM", myWhere, 0, Nothing, Nothing, False, 5.0, True, False)
                                    ' A line whose item has no MIITEM match, or which
                                    ' itemFilter excludes, produces no row.
                                    If srcCo.DS.Tables("MIITEM").Rows.Count > 0 Then
                                        Dim itemId As String = srcCo.DS.Tables("MIITEM").Rows(0)("itemId")
                                        ' qScale multiplies the unit count, so 6 units at a
                                        ' scale of 2 give a qOrd of 12.
                                        Dim qOrd As Double = units * CDbl(qScale)
                                        ' Add  row to soTable with the right amount
                                        so_row = soTable.NewRow
                                        ' soId joins the invoice reference and header id with
                                        ' a pipe, so two invoices that share a reference stay
                                        ' distinct.
                                        so_row("soId") = String.Format("{0}|{1}", si_row("sSource1"), si_row("lId"))
                                        so_row("soLine") = irArr(s)("nLineNum")
                                        so_row("itemId") = itemId
                                        so_row("salesId") = salesId
                                        so_row("qOrd") = qOrd
                                        so_row("ordDate") = si_row("dtUsing")
                                        ' extraData takes the form
                                        ' "SODate=yyyyMMdd|SONo=ref|id". Its date is dtUsing
                                        ' shifted by dateOffset in offsetUnits through
                                        ' OffsetDate, while ordDate keeps the unshifted date.
                                        so_row("extraData") = String.Format("SODate={0}|SONo={1}|{2}",
                                                                            OffsetDate(CDate(si_row("dtUsing")),
                                                                                       dateOffset, offsetUnits).ToString(
                                                                                "yyyyMMdd"),
                                                                            si_row("sSource1"),
                                                                            si_row("lId"))
                                        ' locId is set only when the caller passed one.
                                        If Not locId Is Nothing Then so_row("locId") = locId
                                        soTable.Rows.Add(so_row)
                                    End If
                                End If
                            End If
                        Next
                    Next
                End If

                If readTypes.Contains(readSalesInvoiceTypes.estimates) Then
                    ' Read tSalOrdr
                    tableName = "tSalOrdr"
                    ' siid is reset so the estimates read starts from the same initial key as
                    ' the invoices read.
                    siid = 0
                    totCw = GetNumRecords(iDBLink, tableName)

                    bFromFirstRec = True
                    If dataDS.Tables(tableName) Is Nothing Then
                        CreateDataTable(tableName)
                    End If
                    r = wSDBOpenTable(iDBLink, tableName, 1, prefix)
                    If r = DBS_SUCCESS Then
                        For i = 0 To totCw - 1
                            Array.Clear(tempBuf, 0, 4000)
                            If bFromFirstRec Then
                                idArr = BitConverter.GetBytes(siid)
                                SimplyData.Item.SetBytes(tempBuf, idArr, 0, 4)

                                If totCw > Short.MaxValue Then
                                    r = wSDBGetSetFWD(iDBLink, prefix, 0, tempBuf, 0, 0,
                                                      False)
                                Else
                                    r = wSDBGetSetFWD(iDBLink, prefix, 0, tempBuf, 0, CShort(totCw), False)
                                End If

                                bFromFirstRec = False
                            Else
                                r = wSDBGetNextRecord(iDBLink, prefix, tempBuf, False)
                            End If

                            If r = DBS_SUCCESS Then
                                Dim parms(0) As String
                                parms(0) = GetBufValue(tableName, "sSONum", tempBuf)
                                Dim status As String = MessageReplace(rmLocal, "readingSalesOrder", parms)
                                connectH.UpdateStatus(status, CInt((i / totCw) * 100))
                                If Not connectH.Visible Then
                                    UserAbort()
                                    If bLogOff Then
                                        LogOff(False)
                                    End If
                                    connectH.Close()
                                    CheckForErrors(errTable, "", True, False, "")
                                End If

                                ' bLocOk starts False and becomes True only for records that
                                ' are not cleared, have bQuote set, sit in an allowed
                                ' location, and pass the date and reference filters.
                                Dim bLocOk As Boolean = False
                                ' Check cleared flag
                                If Not CBool(GetBufValue(tableName, "bCleared", tempBuf)) Then
                                    ' Check estimate flag
                                    If Not CBool(Not GetBufValue(tableName, "bQuote", tempBuf)) Then
                                        ' Check location id
                                        Dim itemLId As String = GetBufValue(tableName, "lInvLocId", tempBuf).ToString
                                        ' A Nothing salesLoc accepts every location. Otherwise
                                        ' it is a pipe-separated list of location ids matched
                                        ' exactly as strings, so "2|5" accepts lInvLocId 5 but
                                        ' not 52.
                                        If salesLoc Is Nothing Then
                                            bLocOk = True
                                        Else
                                            Dim itemL As String() = salesLoc.Split(CChar("|"))
                                            For l As Integer = 0 To itemL.Length - 1
                                                If itemL(l) = itemLId Then
                                                    bLocOk = True
                                                    Exit For
                                                End If
                                            Next
                                        End If

                                        ' Estimates are filtered on dtSODate, with the same
                                        ' rule as invoices that both bounds must be given.
                                        If bLocOk Then
                                            ' Verify that this Estimate comes within our chosen date range, reference number, etc...
                                            If fromDate > Date.MinValue AndAlso toDate < Date.MaxValue Then
                                                ' valid normal date
                                                bLocOk =
                                                    GetBufValue(tableName, "dtSODate", tempBuf) >= fromDate AndAlso
                                                    GetBufValue(tableName, "dtSODate", tempBuf) <= toDate
                                            End If
                                        End If

                                        If bLocOk AndAlso (Not fromOrdRef Is Nothing) Then
                                            bLocOk = (GetBufValue(tableName, "sSONum", tempBuf) >= fromOrdRef)
                                        End If

                                        If bLocOk AndAlso (Not toOrdRef Is Nothing) Then
                                            bLocOk = (GetBufValue(tableName, "sSONum", tempBuf) <= toOrdRef)
                                        End If

                                        If bLocOk Then
                                            ' The header and its tSOLine lines, keyed by lSOId,
                                            ' go into dataDS.
                                            AddRecordToDS(tableName, tempBuf, 0)
                                            Dim parValues As New Hashtable
                                            parValues.Add("lSOId", GetBufValue(tableName, "lId", tempBuf))
                                            ReadAllChildRecords("tSOLine", parValues, False)
                                        End If
                                    End If
                                End If

                            Else
                                InsertErrRow(errTable, 0, "",
                                             String.Format("Error {0} reading {1} in Simply!", r, tableName), 0,
                                             "", "", False)
                                Exit For
                            End If
                        Next
                        wSDBCloseTable(iDBLink, prefix)
                    Else
                        InsertErrRow(errTable, 0, "",
                                     String.Format("Error {0} opening {1} in Simply!", r, tableName), 0, "",
                                     "", False)
                    End If

                    ' Create return table
                    For Each so_row In dataDS.Tables("tSalOrdr").Rows
                        ' Get the lines for each record
                        Dim lUnits As Double
                        Dim locRow() As DataRow
                        Dim q_row As DataRow
                        Dim irArr() As DataRow = dataDS.Tables("tSOLine").Select(
                            String.Format("lSOId = {0}", so_row("lId")), "nLineNum ASC")
                        For s As Integer = 0 To irArr.Length - 1
                            ' items with units ordered
                            lUnits = irArr(s)("dOrdered")
                            ' Every line with a positive dOrdered counts in full; unlike
                            ' invoices, nothing is subtracted for quantity already filled.
                            If lUnits > 0 Then
                                ' update soId, soLine, qty ordered
                                Dim salesId As String = String.Format("{0}|{1}", irArr(s)("lInventId"),
                                                                      irArr(s)("sPartCode"))
                                Dim myWhere As String = String.Format("MIITEM.sales = '{0}'", salesId.Replace("'", "''"))
                                'update the additional where string
                                If Not itemFilter Is Nothing Then myWhere &= String.Format(" AND ({0})", itemFilter)

                                ' If we found a matching itemid and unitId find the equivalency
                                srcCo.FindByRecSearch("MIITEM", myWhere, 0, Nothing, Nothing, False, 5.0, True, False)
                                If srcCo.DS.Tables("MIITEM").Rows.Count > 0 Then
                                    Dim itemId As String = srcCo.DS.Tables("MIITEM").Rows(0)("itemId")
                                    Dim qOrd As Double = (lUnits * CType(qScale, Double))
                                    ' Add  row to soTable with the right amount
                                    q_row = soTable.NewRow
                                    ' soId uses sSONum and the header id, and ordDate comes
                                    ' from dtShipDate rather than the dtSODate used for
                                    ' filtering.
                                    q_row("soId") = String.Format("{0}|{1}", so_row("sSONum"), so_row("lId"))
                                    q_row("soLine") = irArr(s)("nLineNum")
                                    q_row("itemId") = itemId
                                    q_row("salesId") = salesId
                                    q_row("qOrd") = qOrd
                                    q_row("ordDate") = so_row("dtShipDate") ' Date of Order shipment

                                    q_row("extraData") = String.Empty
                                    ' estimate is copied from bQuote, which the filter above
                                    ' requires to be set.
                                    q_row("estimate") = so_row("bQuote")
                                    ' The package location id is mapped to an inventory
                                    ' location through MIDLOC.icLoc; a line whose location has
                                    ' no MIDLOC row is dropped even though its item matched.
                                    locRow = srcCo.DS.Tables("MIDLOC").Select(
                                        String.Format("icLoc = '{0}'", so_row("lInvLocId")))
                                    If Not locRow Is Nothing AndAlso locRow.Length > 0 Then
                                        q_row("locId") = locRow(0)("locId")
                                        q_row("salesLocId") = so_row("lInvLocId").ToString
                                        soTable.Rows.Add(q_row)
                                    End If
                                End If
                            End If
                        Next
                    Next
                End If

                ' Logoff happens while the status window and source component are still alive,
                ' before either is disposed.
                If bLogOff Then
                    LogOff(False)
                End If
            End Using
        End Using

        ' Errors gathered from both reads are raised together after cleanup.
        CheckForErrors(errTable, "", True, False, "")
    End Sub

    ''' <summary>
    ''' Returns False, with a warning in errTable, when the transaction date is later than the
    ''' package's session date in the company record. Returns True when the checkPastSession
    ''' option is "0" or when logon fails.
    ''' </summary>
    Public Overrides Function CheckValidSessionDate(transDate As DateTime) As Boolean
        Dim bLogOff As Boolean

        If CStr(GetOptionXML(Nothing, "checkPastSession", Nothing)) = "0" Then
            Return True
        End If

        bLogOff = False
        If Not IsLoggedOn Then
            If Not LogOn(False, False) Then
                Return True
            End If
            bLogOff = True
        End If

        Dim read_colValues As New Hashtable
        read_colValues.Add("lCompId", 1)
        ' Company settings are read from the tCompShr row with lCompId 1.
        Dim compRow As DataRow = ReadRecord("tCompShr", read_colValues, 0)
        ' Only the date parts are compared, so a transaction on the session date passes and
        ' one dated the next day fails.
        If CDate(compRow("dtUDate")).Date < transDate.Date Then
            ' The session opened here is released before the warning is built and False is
            ' returned.
            If bLogOff Then
                LogOff(False)
            End If
            Dim parmsL(1) As String
            parmsL(0) = transDate.ToShortDateString
            parmsL(1) = CDate(compRow("dtUDate")).ToShortDateString
            Dim warnMsg As String = MessageReplace(rmLocal, "warnPastSessionDate", parmsL)
            InsertErrRow(errTable, 0, "", warnMsg, 0, "", "", False)
            Return False
        End If

        If bLogOff Then
            LogOff(False)
        End If

        Return True
    End Function

    ''' <summary>
    ''' Checks dates, GL account matching, account existence and the session date in that order,
    ''' then posts one item through TransferToSales inside a package transaction. It commits on
    ''' success and rolls back on failure; errTable is returned in every case.
    ''' </summary>
    Public Overrides Function TransferItemToSales(salesItem As String, quantity As Decimal, cost As Decimal, transDate As Date, refId As String, reverse As Boolean, transAcctId As String, transAcctName As String, ByRef qbTxnId As String, jobId As Object, jobName As Object, salesLoc As Object, Optional ByRef dtslprc As DataTable = Nothing) As DataTable
        Dim bLogOff As Boolean = False

        If Not IsLoggedOn Then
            If Not LogOn(False, False) Then
                Return errTable
            End If

            bLogOff = True
        End If

        ' checkDates reports through errTable, so any row there stops the transfer before
        ' anything is written.
        Call checkDates(transDate, transDate)

        If errTable.Rows.Count > 0 Then
            If bLogOff Then LogOff(False)
            Return errTable
        End If

        ' GL account matching is skipped in silent mode, but the existence check below still
        ' runs.
        If Not silent Then
            CheckMatchingGLAccounts(transAcctId, transAcctName, Me)
        End If

        ' make sure the transactions account exists
        If Not CheckAccountExists(transAcctId, transAcctName) Then
            Dim msgParms(0) As String
            msgParms(0) = transAcctName
            Dim warnMsg As String = MessageReplace(rmLocal, "transAccountMissing", msgParms)
            InsertErrRow(errTable, 0, "", warnMsg, 0, "", "", False)
            If bLogOff Then LogOff(False)
            Return errTable
        End If

        ' The session is already open by this point, so CheckValidSessionDate does not log off
        ' on its own.
        If Not CheckValidSessionDate(transDate) Then
            If bLogOff Then
                LogOff(False)
            End If

            Return errTable
        End If

        ' When a non-blank jobId is given, a class named from the job is created before the
        ' transaction begins.
        If Not jobId Is Nothing AndAlso Not IsDBNull(jobId) AndAlso jobId.Trim.Length > 0 Then CreateClass(ClassNameFromJob(jobId, jobName))

        ' Begin, post and commit or rollback all use iDBLink, so the posting is
        ' all-or-nothing.
        wSDBTransBegin(iDBLink)

        If TransferToSales(salesItem, quantity, cost, transDate, reverse, transAcctId, salesLoc, jobId, jobName) Then
            wSDBTransCommit(iDBLink)
        Else
            wSDBTransRollback(iDBLink)
            If bLogOff Then
                LogOff(False)
            End If

            Return errTable
        End If

        If bLogOff Then
            LogOff(False)
        End If

        Return errTable
    End Function

    'TransferRangeToSales
    Public Overrides Function TransferRangeToSales(ByRef procTable As DataTable, transDate As Date, refId As String, reverse As Boolean, ByRef accountingTxnIds As Hashtable) As DataTable
        Call checkDates(transDate, transDate)

        If errTable.Rows.Count > 0 Then Return errTable

        ' If every row has a qty of 0 there is nothing to post, and the method returns before
        ' logging on; a negative qty still counts as work.
        Dim bIsCleared As Boolean = False
        For Each tfr_Row As DataRow In procTable.Rows
            If tfr_Row("qty") <> 0.0 Then bIsCleared = True : Exit For
        Next

        If Not bIsCleared Then Return errTable

        Dim bLogOff As Boolean = False

        If Not IsLoggedOn Then
            If Not LogOn(False, False) Then
                Return errTable
            End If

            bLogOff = True
        End If

        'verify that the .cdm tables are present for rest of function
        CheckMatchingGLAccounts(procTable, Me)

        Using connectH = New MIConnectStatus(InterfaceDisplayName)
            ' Account and session-date checks run before classes are created or the status
            ' window is shown, so a failure leaves the package unchanged.
            CheckTransAccounts(procTable)

            If errTable.Rows.Count > 0 Then
                If bLogOff Then LogOff(False)
                Return errTable
            End If

            If Not CheckValidSessionDate(transDate) Then
                If bLogOff Then LogOff(False)
                Return errTable
            End If

            ' Classes for every row's job are created before the transaction begins.
            CreateNeededClasses(procTable, Nothing)
            connectH.Show()

            Dim i As Integer = 0
            Dim msgParms(0) As String
            Dim status As String
            Dim percentDone As Double
            wSDBTransBegin(iDBLink)
            For Each tfr_Row As DataRow In procTable.Rows
                msgParms(0) = tfr_Row("sales")
                status = MessageReplace(rmLocal, "updatingDataForTransfer", msgParms)
                ' The percentage counts rows finished before this one, so the third of four
                ' rows shows 50.
                percentDone = CDbl(i / procTable.Rows.Count) * 100
                connectH.UpdateStatus(status, CInt(percentDone))
                ' The rollback undoes every row posted so far in this call.
                If Not TransferToSales(tfr_Row("sales"), tfr_Row("qty"), tfr_Row("cost"), transDate, reverse, tfr_Row("acctId"), tfr_Row("salesLoc"), tfr_Row("jobId"), tfr_Row("jobName")) Then
                    wSDBTransRollback(iDBLink)
                    If bLogOff Then LogOff(False)
                    Return errTable
                End If
                i += 1
            Next
            ' Commit is reached only after every row has posted.
            wSDBTransCommit(iDBLink)

            If bLogOff Then LogOff(False)
        End Using

        Return errTable
    End Function
End Class
