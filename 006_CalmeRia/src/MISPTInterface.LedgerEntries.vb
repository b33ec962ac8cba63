Imports System.Xml
Imports CalmeRia.SPT
Imports IxviLor.ClientGlobals
Imports IxviLor.NetControlLibrary


Partial Public Class MISPTInterface
    Inherits MIAccountingInterface
    ''' <summary>
    ''' Returns the company names reported for the given data path, or for the instance's own when
    ''' none is given, in list order.
    ''' </summary>
    Private Function CompanyArrayFromFileLocation(Optional ByVal dataPath As String = Nothing) As ArrayList
        Dim ary As New ArrayList
        ' With no instance, the caller gets an empty list rather than an error.
        If PeachtreeInstance Is Nothing Then Return ary
        Dim compArry
        Try
            compArry = PeachtreeInstance.GetCompanyInfoList(If(dataPath, PeachtreeInstance.DataPath.ToString))
        Catch ex As Exception
            ' Any failure while listing companies also yields an empty list, so callers cannot
            ' tell "no companies" from "lookup failed".
            Return ary
        End Try
        For i As Integer = 0 To (compArry.Count - 1)
            ' Each element is read late-bound; only its Name goes into the result.
            Dim elem = compArry.Item(i)
            ary.Add(elem.Name)
        Next
        Return ary
    End Function

    ''' <summary>
    ''' Posts one two-line journal entry: credit first, then debit. The XML is built in a temp file
    ''' and passed to the importer. Failures are added to errTable rather than thrown.
    ''' </summary>
    Public Overrides Sub AddLedgerEntry(ByVal memo As String, ByVal creditAccountName As String, _
      ByVal creditAmount As Decimal, ByVal debitAccountName As String, ByVal debitAmount As _
      Decimal, ByVal tranDate As Date)

        'set up the xml file with the journal entry
        Dim createdLogon As Boolean = False
        Dim filename As String
        ' The flag comes back true only when this call opened the session, so only in that case is
        ' the session closed at the end.
        If VerifyLogonCompany(createdLogon) Then
            filename = getTempFileName()
            Try                 'create the xml for the purchase and load it in

                createALExml(filename, creditAccountName, creditAmount, debitAccountName, _
                            debitAmount, tranDate)


                exportALE(filename)
            Catch eGen As Exception
                ' Errors from building the file or importing it are logged with the localized
                ' prefix, and the session is still closed afterwards.
                InsertErrRow(errTable, 0, "", rmLocal.GetString("sptErrPrefix") & eGen.Message)
            End Try
            System.IO.File.Delete(filename)
            If createdLogon Then LogOff(False)
        End If
    End Sub
    Private Sub createALExml(ByVal filename As String, ByVal creditAccountName As String, _
     ByVal creditAmount As Decimal, ByVal debitAccountName As String, ByVal debitAmount As _
     Decimal, ByVal tranDate As Date)

        ' Disposing the writer at End Using closes the file, so the importer can open it once this
        ' method returns.
        Using writer As XmlTextWriter = New XmlTextWriter(filename, System.Text.Encoding.UTF8)
            'Write some global elements according to the DTD
            writer.WriteStartElement("PAW_GLJournal_Entries")
            ' The namespace declarations are written as plain attributes so the xsi: and paw:
            ' prefixes used below resolve in the output.
            writer.WriteAttributeString("xmlns:paw", "urn:schemas-peachtree-com/paw8.02-datatypes")
            writer.WriteAttributeString("xmlns:xsi", "http://www.w3.org/2000/10/XMLSchema-instance")
            writer.WriteAttributeString("xmlns:xsd", "http://www.w3.org/2000/10/XMLSchema-datatypes")
            'Add the PAW_GLJournal_Entry section
            writer.WriteStartElement("PAW_GLJournal_Entry")
            writer.WriteAttributeString("xsi:type", "paw:gljournal_entry")
            'set the date
            writer.WriteStartElement("Date")
            writer.WriteAttributeString("xsi:type", "paw:date")
            ' PeachtreeExportDate gives the text form of the date that the importer reads.
            writer.WriteString(PeachtreeExportDate(tranDate))
            writer.WriteEndElement()
            ' Fixed at 2 because exactly two Transaction elements follow, one for the credit and
            ' one for the debit.
            writer.WriteElementString("Number_of_Distributions", "2")
            'start the transactions
            writer.WriteStartElement("Transactions")
            'start the Credit transaction
            writer.WriteStartElement("Transaction")
            writer.WriteStartElement("GL_Account")
            writer.WriteAttributeString("xsi:type", "paw:id")
            writer.WriteString(creditAccountName)
            writer.WriteEndElement()
            ' The amount is written exactly as given; no sign change or rounding is applied here.
            writer.WriteElementString("Amount", creditAmount.ToString)
            writer.WriteEndElement()
            'Now the debit entry
            writer.WriteStartElement("Transaction")
            writer.WriteStartElement("GL_Account")
            writer.WriteAttributeString("xsi:type", "paw:id")
            writer.WriteString(debitAccountName)
            writer.WriteEndElement()
            writer.WriteElementString("Amount", debitAmount.ToString)
            writer.WriteEndElement()
            writer.WriteEndElement() 'for the two transactions
            writer.WriteEndElement() 'end of the PAW_Journal_Entry
            'end of the document
            writer.WriteEndElement()
        End Using
    End Sub

    Private Sub exportALE(ByVal filename As String)
        ' Builds an importer, selects its field list and file type, and imports the named file.
        ' The numeric codes are passed through unchanged.
        Dim importer = CreateImporter(15)
        Try
            With importer
                ' Clearing first ensures only the four fields added next are imported, in this
                ' order.
                .ClearImportFieldList()
                .AddToImportFieldList(4)
                .AddToImportFieldList(3)
                .AddToImportFieldList(6)
                .AddToImportFieldList(0)
                .SetFileType(1)
                .SetFilename(filename)
                .Import()
            End With
        Catch ex As Exception
            ' Import failures go to errTable and are not rethrown, so callers carry on and inspect
            ' the table afterwards.
            InsertErrRow(errTable, 0, "", rmLocal.GetString("sptErrPrefix") & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Posts every header row of ProcTbl0 with its detail rows from ProcTbl1, which are matched on
    ''' entry. The order is: log on, create the vendor, create the suppliers, then, for
    ''' consolidation 0 only, the classes, and finally the entries. It returns errTable, holding any
    ''' errors collected along the way.
    ''' </summary>
    Public Overrides Function AddLedgerEntriesFromDS(ByVal subledgerDS As DataSet, _
      ByVal consolidation As Integer) As DataTable
        Dim createdLogon As Boolean = False
        If Not VerifyLogonCompany(createdLogon) Then Return errTable
        CreateSBMVendor()
        ' Any error from CreateSBMVendor stops the run before files are built or the status window
        ' opens.
        If errTable.Rows.Count > 0 Then
            If createdLogon Then LogOff(False)
            Return errTable
        End If
        Dim filename As String = getTempFileName()
        Dim connectUI As New MIConnectStatus(InterfaceDisplayName)
        connectUI.Show()
        Dim i As Integer = 0
        Dim percentDone As Double = 0
        Dim strStatusMsg As String
        Dim neededrows() As DataRow
        Dim useIxviLorSegment As Boolean
        Select Case consolidation
            ' Consolidation modes 1 to 3 set useIxviLorSegment, which is passed on to every
            ' GLsetHeaderNodes call.
            Case 1, 2, 3
                useIxviLorSegment = True
            Case Else
                useIxviLorSegment = False
        End Select
        Dim OStream As XmlTextWriter = Nothing
        Try
            'Need to make sure all Subledger vendors requiring AP are in Peachtree and have their corp credit
            'account set.
            Dim neededVendors() As DataRow = subledgerDS.Tables("ProcTbl0").Select("type IN (11, 12, 20)")
            strStatusMsg = rmLocal.GetString("creatingPOVendors")
            Dim supplierList As New Hashtable
            For Each dr As DataRow In neededVendors
                If Not supplierList.ContainsKey(dr("suplId")) Then supplierList.Add(dr("suplId"), dr("suplId"))
            Next
            Dim iter As IEnumerator = supplierList.Keys.GetEnumerator
            While iter.MoveNext
                Dim supp As String = iter.Current
                ' Progress is computed before incrementing, so with 4 suppliers the window shows
                ' 0, 25, 50 and 75 percent.
                percentDone = i / supplierList.Keys.Count * 100
                i += 1
                connectUI.UpdateStatus(strStatusMsg, percentDone)
                CreateVendorFromSupplier(supp)
            End While

            'Now we need to make sure the classes exist we will be using
            If consolidation = 0 Then CreateNeededClasses(subledgerDS.Tables("ProcTbl0"), connectUI)

            Dim params(0) As String
            params(0) = subledgerDS.Tables("ProcTbl0").Rows.Count.ToString
            strStatusMsg = IxviLor.ClientGlobals.MIUtils.MessageReplace(rmLocal, "preparingTransactionsToSend", params)

            Dim strUpdatingTrans As String = rmLocal.GetString("updatingTransactions")
            i = 0
            Dim transCount As Integer = 0
            If sptVersion >= "20" Then
                NetSDKAddLedgerEntries(subledgerDS, consolidation, connectUI, strStatusMsg, strUpdatingTrans)
            Else

                Dim headerDoc As New XmlDocument
                Dim theBatch As XmlElement = headerDoc.CreateElement("PAW_GLJournal_Entries")
                headerDoc.AppendChild(theBatch)
                ' The writer overwrites the temp file, which is reused for every batch.
                OStream = New XmlTextWriter(filename, System.Text.Encoding.UTF8)
                For Each subLedgerRow As DataRow In subledgerDS.Tables("ProcTbl0").Rows
                    percentDone = i / subledgerDS.Tables("ProcTbl0").Rows.Count * 100
                    i += 1
                    connectUI.UpdateStatus(strStatusMsg, percentDone)
                    ' The header's entry value is used as a filter on ProcTbl1 to find its detail
                    ' rows.
                    Dim whereclause As String = ("entry = " & CDbl(subLedgerRow("entry")).ToString)
                    neededrows = subledgerDS.Tables("ProcTbl1").Select(whereclause)

                    ' A header with no details is skipped and not counted toward the batch limit.
                    If neededrows.Length = 0 Then Continue For
                    transCount += 1
                    Dim jrnlNo As Integer = CInt(subLedgerRow("jrnlNo"))
                    ' The control number is "IxviLor-" plus the journal number, so journal 42
                    ' becomes "IxviLor-42".
                    Dim controlnum As String = "IxviLor-" & jrnlNo.ToString
                    Dim transdate As String = PeachtreeExportDate(CDate(subLedgerRow("tranDt")))
                    Dim header As XmlElement
                    Dim row As XmlNode
                    Dim amt As Decimal
                    Dim detailCnt As Integer = 0
                    Dim bigPiece, largeTxt As String
                    Dim TotalDebits As Decimal = 0

                    Dim description As String
                    Select Case consolidation
                        Case 0
                            ' Only the first slash-separated piece of the first detail's desc is
                            ' used, as ENTRY. It goes through CInt, so a non-numeric piece throws
                            ' and the outer Catch ends the whole run.
                            Dim descArry As String() = CStr(neededrows(0)("desc")).Split(CChar("/"))
                            largeTxt = rmLocal.GetString("consolidation0") & ", USER: " & subLedgerRow("userId") & _
                              ", DATE: " & CDate(subLedgerRow("tranDt")).ToShortDateString & ", ENTRY: " & _
                              CInt(descArry(0)).ToString & ", JOURNAL: " & jrnlNo.ToString
                            largeTxt &= ", COMMENT: " & subLedgerRow("comment")
                        Case 1
                            largeTxt = (rmLocal.GetString("consolidation1") & ", DATE: " & _
                              CDate(subLedgerRow("tranDt")).ToShortDateString & ", JOURNAL: " & _
                              jrnlNo.ToString & ", COMMENT: " & subLedgerRow("comment"))
                        Case 2
                            largeTxt = (rmLocal.GetString("consolidation2") & ", DATE: " & _
                              CDate(subLedgerRow("tranDt")).ToShortDateString & ", JOURNAL: " & _
                              jrnlNo.ToString & ", COMMENT: " & subLedgerRow("comment"))
                        Case 3
                            largeTxt = (rmLocal.GetString("consolidation3") & ", DATE: " & _
                              CDate(subLedgerRow("tranDt")).ToShortDateString & ", JOURNAL: " & _
                              jrnlNo.ToString & ", COMMENT: " & subLedgerRow("comment"))
                        Case Else
                            largeTxt = ""
                    End Select
                    ' The header text is cut to 160 characters. In modes 1 to 3 it also becomes
                    ' each line's description.
                    largeTxt = MIAccountingInterface.Truncate(largeTxt, 160)
                    ' header and row are unassigned before this call and used after it, so the
                    ' call must supply them: header is the distribution-count node, row the parent
                    ' for Transaction elements.
                    GLsetHeaderNodes(headerDoc, theBatch, header, row, transdate, _
                      useIxviLorSegment, controlnum, neededrows.Length)
                    For Each subLedgerDtl As DataRow In neededrows
                        transCount += 1
                        ' Amounts are rounded to cents before being added to the running total
                        ' used for balancing.
                        amt = Math.Round(subLedgerDtl!Amnt, 2)
                        TotalDebits = TotalDebits + amt
                        detailCnt += 1


                        Dim buildAdditonalDesc As String = ""

                        If consolidation = 0 Then

                            Dim descArry As String() = CStr(subLedgerDtl("desc")).Split(CChar("/"))

                            If subLedgerRow("type") = gTransTypes.POPUR Then
                                buildAdditonalDesc &= "PO: " & subLedgerRow("poId") & ", "

                                'Skip if no Supplier Name
                                If Not IsDBNull(subLedgerRow("suplName")) Then _
                                  buildAdditonalDesc &= "SUPPLIER: " & subLedgerRow("suplName") & _
                                  " (" & subLedgerRow("suplId") & "), "
                            ElseIf subLedgerRow("type") = gTransTypes.AP Then
                                If Not IsDBNull(subLedgerRow("suplName")) Then _
                                  buildAdditonalDesc &= "SUPPLIER: " & subLedgerRow("suplName") & _
                                  " (" & subLedgerRow("suplId") & "), "
                            End If

                            bigPiece = buildAdditonalDesc & "DATE: " & _
                              CDate(subLedgerRow("tranDt")).ToShortDateString
                            ' Only a desc with exactly three pieces adds the user, entry and
                            ' detail text. For example, "12/U1/D" appends ", USER: U1, ENTRY: 12,
                            ' DETAIL: D".
                            If descArry.Length = 3 Then 'make sure we have the additional diff info
                                'expected entry from ixviLor
                                bigPiece = bigPiece & ", USER: " & descArry(1)
                                bigPiece = bigPiece & ", ENTRY: " & descArry(0)
                                bigPiece = bigPiece & ", DETAIL: " & descArry(2)
                            End If
                            bigPiece = bigPiece & ", JOURNAL: " & jrnlNo.ToString 'append the Peach journal num
                            'check last one for the split Amount
                            If detailCnt = neededrows.Length AndAlso TotalDebits <> 0 Then _
                              amt = amt - TotalDebits
                            description = bigPiece
                        Else
                            description = largeTxt
                        End If
                        'Create a clean transaction for every GL entry
                        Dim rowTran As XmlElement = headerDoc.CreateElement("Transaction")
                        row.AppendChild(rowTran)
                        'DEBIT
                        Dim xChild As XmlElement = headerDoc.CreateElement("GL_Account", "paw:id")
                        xChild.InnerText = CStr(subLedgerDtl("acctId"))
                        rowTran.AppendChild(xChild)
                        'Added description for conformity
                        xChild = headerDoc.CreateElement("Description")
                        xChild.InnerText = MIAccountingInterface.Truncate(description, 160)
                        rowTran.AppendChild(xChild)
                        xChild = headerDoc.CreateElement("Amount")
                        xChild.InnerText = amt.ToString
                        rowTran.AppendChild(xChild)
                        'Get the jobId if passed
                        If Not IsDBNull(subLedgerRow("jobId")) AndAlso
                          Trim(CStr(subLedgerRow("jobID"))) <> "" Then
                            'Add the Class
                            xChild = headerDoc.CreateElement("Job_ID")
                            ' ClassNameFromJob builds the text from the job id and name. A Job_ID
                            ' element is added only when jobId is non-null and not blank.
                            xChild.InnerText = ClassNameFromJob(subLedgerRow("jobId"),
                              subLedgerRow("jobName"))

                            rowTran.AppendChild(xChild)
                        End If

                        ' An entry is split only at a point where it balances: once 500 or more
                        ' lines have been written and the running total is zero, the current
                        ' header is finalized and a new entry is started. The split resets the
                        ' counters.
                        If detailCnt >= SPT_RowLimit AndAlso TotalDebits = 0 Then
                            header.InnerText = CStr(detailCnt)
                            GLsetHeaderNodes(headerDoc, theBatch, header, row, transdate, _
                              useIxviLorSegment, controlnum, neededrows.Length)
                            TotalDebits = 0
                            detailCnt = 0
                        End If

                    Next
                    ' The count is known only after the loop, so the header node is filled last.
                    header.InnerText = CStr(detailCnt) 'need to set this last

                    ' Once more than SPT_RowLimit transactions have built up, the document is
                    ' written out and imported. The writer and document are then recreated on the
                    ' same file for the next batch.
                    If transCount > SPT_RowLimit Then
                        connectUI.Cursor = Cursors.WaitCursor
                        connectUI.UpdateStatus(strUpdatingTrans, percentDone)
                        headerDoc.WriteTo(OStream)
                        OStream.Flush()
                        OStream.Close()
                        'happy Time Call In The Data
                        exportALEFDSxml(filename)
                        OStream = New XmlTextWriter(filename, System.Text.Encoding.UTF8)
                        headerDoc = New XmlDocument
                        theBatch = headerDoc.CreateElement("PAW_GLJournal_Entries")
                        headerDoc.AppendChild(theBatch)
                        connectUI.Cursor = Cursors.Default
                        ' Requests are cleared after each import, and a reported error stops any
                        ' further header rows from being processed.
                        ClearRequests()
                        If ErrExists(connectUI) Then Exit For
                        transCount = 0
                    End If
                Next

                ' Imports whatever the loop left in the last, partly filled batch.
                If transCount > 0 Then
                    connectUI.Cursor = Cursors.WaitCursor
                    connectUI.UpdateStatus(strStatusMsg, percentDone)
                    headerDoc.WriteTo(OStream)
                    OStream.Flush()
                    OStream.Close()
                    'happy Time Call In The Data
                    exportALEFDSxml(filename)
                    connectUI.Cursor = Cursors.Default
                End If
            End If
        Catch eGen As Exception
            InsertErrRow(errTable, 0, "", rmLocal.GetString("sptErrPrefix") & eGen.Message)
        Finally
            ' The writer is disposed even after an exception, so the temp file is not left open.
            ' The session and the status window are also closed here.
            If OStream IsNot Nothing Then OStream.Dispose()
            If createdLogon Then LogOff(False)
            connectUI.Close()
        End Try
        Return errTable
    End Function

End Class
