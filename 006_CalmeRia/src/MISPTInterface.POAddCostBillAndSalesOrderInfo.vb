Imports System.Windows.Forms
Imports System.Data
Imports System.Data.OleDb
Imports System.Xml
Imports CalmeRia.MIAccountingInterface
Imports IxviLor.ClientGlobals
Imports MISourceComponent

Partial Public Class MISPTInterface
    Inherits MIAccountingInterface

    ''' <summary>
    ''' Finds the payables account ID in up to two export passes, each parsed from its own XML
    ''' temp file. The first ID found is returned, and a fixed fallback ID is returned
    ''' otherwise.
    ''' </summary>
    Private Function getAPAccountIDfromSPT() As String
        'search AP Acct in SPT
        Dim APAcctFile As String = getTempFileName()
        Dim APAcctFile2 As String = getTempFileName()

        Try
            ' The first pass exports accounts to XML with two filters, sorted on one field.
            ' The numeric arguments are passed exactly as the exporter takes them.
            Dim Exporter As Object = PeachtreeInstance.CreateExporter(14)
            Exporter.ClearExportFieldList()
            Exporter.AddToExportFieldList(0)
            Exporter.AddToExportFieldList(1)
            Exporter.AddToExportFieldList(3)
            Exporter.AddToExportFieldList(2)
            Exporter.SetFilterValue(5, 1, "Yes", "Yes")
            Exporter.SetFilterValue(1, 0, "Accounts Payable", "Accounts Payable")
            Exporter.SetSortField(1)
            Exporter.SetFileType(1)
            Exporter.SetFilename(APAcctFile)
            Exporter.Export()
            Exporter = Nothing

            'parse xml file for the first AP Account
            Dim xmlDoc As New XmlDocument
            ' The export writes PAW_Account elements. Each one's child elements carry the
            ' account fields, including an ID element.
            xmlDoc.Load(APAcctFile)
            Dim xmlList As XmlNodeList = xmlDoc.GetElementsByTagName("PAW_Account")

            Dim accountNode As XmlNode
            Dim AP_Account_Found As Boolean = False
            Dim AP_Account_Id As String = ""

            If xmlList.Count > 0 Then


                ' An account matches when any of its child elements has the text "Accounts
                ' Payable". The ID gathered from its children is then returned at once. Once
                ' the flag is set it stays set, so the loop returns on the first node where it
                ' became true.
                For Each accountNode In xmlList


                    For k As Integer = 0 To accountNode.ChildNodes.Count - 1
                        If accountNode.ChildNodes(k).InnerText = "Accounts Payable" Then AP_Account_Found = True
                        If accountNode.ChildNodes(k).Name = "ID" Then AP_Account_Id = accountNode.ChildNodes(k).InnerText
                    Next

                    If AP_Account_Found Then
                        getAPAccountIDfromSPT = AP_Account_Id
                        Exit Function
                    End If

                Next

            End If

            ' The second pass runs only when the first pass gave no match. It uses different
            ' filters and writes to a separate temp file. It returns the ID of the first
            ' exported account, whatever that account's name is.
            If Not AP_Account_Found Then
                Dim Exporter2 As Object = PeachtreeInstance.CreateExporter(14)
                Exporter2.ClearExportFieldList()
                Exporter2.AddToExportFieldList(0)
                Exporter2.AddToExportFieldList(1)
                Exporter2.AddToExportFieldList(2)
                Exporter2.AddToExportFieldList(3)
                Exporter2.SetFilterValue(5, 1, "Yes", "Yes")
                Exporter2.SetFilterValue(4, 1, "Active", "Active")
                Exporter2.SetFilterValue(3, 0, "Accounts Payable", "Accounts Payable")
                Exporter2.SetFileType(1)
                Exporter2.SetFilename(APAcctFile2)
                Exporter2.Export()
                Exporter2 = Nothing

                Dim xmlDoc2 As New XmlDocument
                xmlDoc2.Load(APAcctFile2)
                Dim xmlList2 As XmlNodeList = xmlDoc2.GetElementsByTagName("PAW_Account")

                If xmlList2.Count > 0 Then

                    Dim accountNode2 As XmlNode
                    For Each accountNode2 In xmlList2

                        For k As Integer = 0 To accountNode2.ChildNodes.Count - 1
                            If accountNode2.ChildNodes(k).Name = "ID" Then
                                getAPAccountIDfromSPT = accountNode2.ChildNodes(k).InnerText
                                Exit Function
                            End If
                        Next

                    Next

                End If

            End If
        Catch ex As Exception
            ' Any failure in exporting, loading or parsing is recorded as an error row instead
            ' of being thrown. Control then falls through to the fixed fallback ID below,
            ' which is also used when neither pass yields an ID.
            InsertErrRow(errTable, 0, "", rmLocal.GetString("sptErrPrefix") & ex.Message, 0, "", "", False)
        Finally
            System.IO.File.Delete(APAcctFile)
            System.IO.File.Delete(APAcctFile2)
        End Try

        ' Use 2000 account if no acct found
        getAPAccountIDfromSPT = "2000"

    End Function

    ''' <summary>
    ''' Posts one purchase-order additional cost as a vendor bill with a single line. It checks
    ''' the GL account, makes sure a class exists for the job, writes a purchase XML file and
    ''' imports it. Import errors go to errTable and are not raised to the caller.
    ''' </summary>
    Public Overrides Sub CreatePOAddCostBill(ByRef drPOH As DataRow, ByRef pocRow As DataRow, ByVal amount As Decimal,
                                 ByVal vendorName As String, ByVal memo As String,
                                 ByVal txnDate As Date, ByVal dueDate As Date,
                                 ByVal jobId As Object, ByVal jobName As Object,
                                 ByVal billRefId As String, ByVal taxAmount As Decimal,
                                 ByVal srcAmount As Decimal,
                                 ByVal srcTaxAmount As Decimal,
                                 ByVal rate As Decimal)

        Dim recsProcessed As Integer = 0

        Dim glAcct, glAcctName As String
        glAcct = pocRow("glAcct")
        glAcctName = pocRow("glAcct@MIGLACCT>name")
        ' Runs before any file is written, so the cost's GL account and name are checked on
        ' the accounting side first.
        CheckMatchingGLAccounts(glAcct, glAcctName, Me)

        ' Nothing and DBNull are both excluded before Trim is called on the late-bound job
        ' value. A blank job ID creates no class.
        If Not jobId Is Nothing AndAlso Not IsDBNull(jobId) AndAlso jobId.Trim.Length > 0 Then
            CreateClass(ClassNameFromJob(jobId, jobName))
        End If

        ' Add the PO bill with the additional cost
        If System.Math.Round(amount, glTotalDec) <> 0 Then
            ' Reached only when amount is nonzero after rounding to glTotalDec places. With 2
            ' places, 0.004 rounds to 0, so no bill file is written or imported.
            Dim BillFileName As String = getTempFileName()
            ' The account lookup runs again for every bill, so each call repeats the account
            ' export(s).
            Dim AccountID As String = getAPAccountIDfromSPT()
            Dim DisplayedTerms As String = ""

            ' DisplayedTerms starts empty and is written as the bill's DisplayedTerms element
            ' after this call. Date_Due is filled from the dueDate argument.
            ComputeInvoiceDueDate(vendorName, txnDate, DisplayedTerms)

            ' Ending the Using block closes the writer, so the file is complete before the
            ' importer reads BillFileName.
            Using writer As XmlTextWriter = New XmlTextWriter(BillFileName, System.Text.Encoding.UTF8)
                'Write the Header info to the XML file
                'can be BankCredits, BankDebits, or Purchases
                'For GL Accounts, always use the AP Account on the bill for both credits and debits.

                writer.WriteStartElement("PAW_Purchases")

                ' These namespace declarations are written as plain attributes so that the
                ' xsi:type attributes below resolve their prefixes.
                writer.WriteAttributeString("xmlns:paw", "urn:schemas-peachtree-com/paw8.02-datatypes")
                writer.WriteAttributeString("xmlns:xsi", "http://www.w3.org/2000/10/XMLSchema-instance")
                writer.WriteAttributeString("xmlns:xsd", "http://www.w3.org/2000/10/XMLSchema-datatypes")
                writer.WriteStartElement("PAW_Purchase")
                writer.WriteAttributeString("xsi:type", "paw:purchase")

                'VENDORID ELEMENT
                writer.WriteStartElement("VendorID")
                ' Child elements that carry IDs and dates each get an xsi:type attribute
                ' before their text, in the same start, attribute, text, end pattern.
                writer.WriteAttributeString("xsi:type", "paw:ID")
                writer.WriteString(vendorName)
                writer.WriteEndElement()

                writer.WriteElementString("Invoice_Number", Truncate(billRefId, 20))

                'Date ELEMENT
                writer.WriteStartElement("Date")
                writer.WriteAttributeString("xsi:type", "paw:date")
                writer.WriteString(PeachtreeExportDate(txnDate))
                writer.WriteEndElement()

                writer.WriteElementString("WaitingOnBill", CStr(False))

                'date_due ELEMENT
                writer.WriteStartElement("Date_Due")
                writer.WriteAttributeString("xsi:type", "paw:date")
                writer.WriteString(PeachtreeExportDate(dueDate))
                writer.WriteEndElement()

                'Always include the AP_Account even for a GL distribution????
                writer.WriteStartElement("AP_Account")      ' SPT - 37
                writer.WriteAttributeString("xsi:type", "paw:id")
                writer.WriteString(AccountID)    'DefaultOrTaxCode
                writer.WriteEndElement()

                'Discount_Date ELEMENT
                writer.WriteStartElement("Discount_Date")
                writer.WriteAttributeString("xsi:type", "paw:date")
                writer.WriteString(PeachtreeExportDate(DiscountDate))
                writer.WriteEndElement()

                'Discount_Amount ELEMENT
                'Multiply the Original Discount Percent by the Invoice Total Amount
                Dim invoiceAmount As Double
                ' invoiceAmount is the cost plus tax, and it feeds both the discount and the
                ' line Amount. Example: amount 100, taxAmount 8 and DiscountRate 2 give
                ' invoiceAmount 108 and a Discount_Amount of 2.16 after rounding.
                invoiceAmount = Convert.ToDouble(amount + taxAmount)
                Dim discountAmount As Double
                discountAmount = invoiceAmount * Convert.ToDouble(DiscountRate) / 100
                writer.WriteElementString("Discount_Amount", System.Math.Round(discountAmount, glTotalDec))

                writer.WriteElementString("DisplayedTerms", DisplayedTerms)

                'Note element
                writer.WriteElementString("Note", Truncate(memo & "PO Additional Cost " & pocRow("addCostId"), SPT_RowLimit))

                ' The sign of amount picks the bill kind. For example, -50 writes
                ' CreditMemoType True and 50 writes False. Zero cannot reach this line because
                ' of the rounding check above.
                If amount > 0 Then writer.WriteElementString("CreditMemoType", CStr(False)) Else writer.WriteElementString("CreditMemoType", CStr(True))

                ' Matches the single PurchaseLine written below. recsProcessed is incremented
                ' once, so it is always 1 when the import check runs.
                writer.WriteElementString("Number_of_Distributions", CStr(1))


                'Loop for each Additional Cost line - there will be only 1 additional cost line
                writer.WriteStartElement("PurchaseLines")

                recsProcessed += 1

                writer.WriteStartElement("PurchaseLine")

                writer.WriteElementString("DistributionNumber", CStr(1))
                writer.WriteElementString("Quantity", CStr(1))

                'GL_Account Element
                writer.WriteStartElement("GL_Account")      ' SPT - 41
                writer.WriteAttributeString("xsi:type", "paw:id")
                ' The same GL account that CheckMatchingGLAccounts checked is used as the
                ' distribution account of the only line.
                writer.WriteString(pocRow("glAcct"))
                writer.WriteEndElement()

                ' Enlarge the Extra Cost portion by the tax amount for posting distribution lines
                ' as GL lines to SPT for invoices.  Legacy interface did handle the tax amount in this way and it matched
                ' the multi-currency export

                writer.WriteElementString("Amount", CStr(System.Math.Round(invoiceAmount, glTotalDec)))     ' Enlarge by the invoice tax amount

                ' These calls close the elements in reverse order of opening. Dropping one
                ' would leave the XML unbalanced when the importer reads it.
                writer.WriteEndElement() 'PurchaseLine
                writer.WriteEndElement() 'PurchaseLines for that Invoice
                writer.WriteEndElement() 'PAW_Purchase
                writer.WriteEndElement() 'PAW_Purchases
            End Using

            ' If at least one line was added
            If recsProcessed > 0 Then
                Try
                    ' Imports the bill file as XML. The numeric arguments select which fields
                    ' the importer reads from the file, so they must agree with the elements
                    ' written above.
                    Dim Importer As Object = PeachtreeInstance.CreateImporter(1)
                    Importer.ClearImportFieldList()
                    With Importer
                        .AddToImportFieldList(3)
                        .AddToImportFieldList(15)
                        .AddToImportFieldList(16)
                        .AddToImportFieldList(17)
                        .AddToImportFieldList(40)
                        .AddToImportFieldList(25)
                        .AddToImportFieldList(21)
                        .AddToImportFieldList(2)
                        .AddToImportFieldList(0)
                        .AddToImportFieldList(34)
                        .AddToImportFieldList(32)
                        .AddToImportFieldList(30)
                        .AddToImportFieldList(29)
                        .SetFileType(1)
                        .SetFilename(BillFileName)
                        .Import()
                    End With
                Catch ex As Exception
                    ' An import failure becomes an error row for the caller to report. The
                    ' method still returns normally.
                    InsertErrRow(errTable, 0, "", rmLocal.GetString("sptErrPrefix") & ex.Message, 0, "", "", False)
                End Try
            End If
            System.IO.File.Delete(BillFileName)
        End If

    End Sub

    ''' <summary>
    ''' Maps the package's account-type wording to the local GL account type by delegating to
    ''' getSBMAcctTypeIDfromPTWords.
    ''' </summary>
    Public Overrides Function GetSBMAccountType(ByVal sptAccountType As String) As gGLAcctTypes
        GetSBMAccountType = getSBMAcctTypeIDfromPTWords(sptAccountType)
    End Function

    ''' <summary>
    ''' Exposes the exporter factory of the shared instance, so other code runs exports on the
    ''' same connection. CreateImporter below does the same for imports.
    ''' </summary>
    Public Function CreateExporter(ByVal type As Int16) As Object
        Return PeachtreeInstance.CreateExporter(type)
    End Function

    Public Function CreateImporter(ByVal type As Int16) As Object
        Return PeachtreeInstance.CreateImporter(type)
    End Function

    Public Overrides Function ConfigFileCompanySettingName() As String
        Return "SPTCompanyFile"
    End Function

    ''' <summary>
    ''' Checks that every row's sales item exists in the accounting package. A missing item is
    ''' logged and that row's qty is set to 0. The return value is errTable, which collects
    ''' every problem found.
    ''' </summary>
    Public Overrides Function CheckSalesRefs(ByRef procTable As DataTable) As DataTable
        ' An empty list is reported and returned at once, before any logon is attempted.
        If procTable.Rows.Count = 0 Then
            InsertErrRow(errTable, 0, "", rmLocal.GetString("sptTransferListEmpty"), 0, "", "", False)
            Return errTable
        End If

        ' Verify that are all the SIs exist and find out the value of every one of them
        Dim connectedHere = False
        ' The Finally block logs off only when connectedHere is True, so a connection that was
        ' already open before this call stays open.
        If Not VerifyLogonCompany(connectedHere) Then Return errTable

        ' The form is never shown in silent mode, but it still lets UpdateStatus and Dispose
        ' run without null checks.
        Dim frm As New MIConnectStatus ' Just so that frm is defined
        If Not silent Then
            frm = New MIConnectStatus(InterfaceDisplayName())
            frm.Show()
        End If
        Try
            Dim cnt = 0
            Dim ordStr As String
            For Each dr As DataRow In procTable.Rows
                Dim args(1) As String
                args(0) = dr("sales")
                args(1) = dr("itemId")
                ordStr = MIUtils.MessageReplace(rmLocal, "checkingSIExists", args)
                ' The percentage is computed before cnt is incremented. With 4 rows the dialog
                ' shows 0, 25, 50 and 75, and never 100 inside the loop.
                Dim pctComplete As Double = (cnt) / procTable.Rows.Count * 100
                cnt += 1
                frm.UpdateStatus(ordStr, pctComplete)
                ' When no item is returned, a level-3 error row is added and qty is set to 0
                ' on the caller's own row, so that row carries no quantity afterward.
                Dim rstItem = GetSalesItem(dr("sales"))
                If rstItem Is Nothing Then
                    ordStr = MIUtils.MessageReplace(rmLocal, "sptItemNotFound", args)
                    InsertErrRow(errTable, 3, "", ordStr, 0, "", "", False)
                    dr("qty") = 0
                End If
                ' The abort check is skipped in silent mode. The placeholder form is never
                ' visible, so the check would otherwise stop the loop after the first row.
                If Not silent Then
                    If Not frm.Visible Then
                        UserAbort()
                        Exit For
                    End If
                End If
            Next
        Catch ex As Exception
            InsertErrRow(errTable, 0, "", rmLocal.GetString("sptErrPrefix") & ex.Message, 0, "", "", False)
        Finally
            ' Runs after normal completion, an exception or an abort alike, releasing the
            ' connection opened here and the status form.
            If connectedHere Then LogOff(False)
            frm.Dispose()
        End Try
        CheckSalesRefs = errTable
    End Function

    Public Sub ClearRequests()

    End Sub

    ' Populates soTable using the SalesOrder Set in SBFReport
    Public Overrides Sub ReadSalesOrderInfo(ByRef soTable As DataTable,
            ByRef locsRows() As DataRow, ByRef itemTable As DataTable,
            ByVal qScale As Decimal, ByVal dateOffset As Int32,
            ByVal offsetUnits As String, ByVal fromDate As Date,
            ByVal toDate As Date, ByVal locId As String,
            ByVal includeClosed As Boolean, ByVal fromOrdRef As String,
            ByVal toOrdRef As String, ByVal itemFilter As String,
            ByVal considerInvoices As Boolean,
            ByVal readTypes As List(Of ReadSalesOrderType))

        ' Clear out all the old request files in the temp directory if there are any
        ClearRequests()

        Dim connectedHere = False

        ' If the logon check fails, nothing is read and soTable is left as it was passed in.
        If Not VerifyLogonCompany(connectedHere) Then Return

        'Open status dialog
        Dim frm As New MIConnectStatus(InterfaceDisplayName())
        frm.Show()

        'Clear the existing request (previously cleared at top if there were files in temp directory)
        ClearRequests()

        If connectedHere Then LogOff(False)

        ' If any errors, display them.
        MIShowErrors.CheckForErrors(errTable, "", True, False, "")

        'set up the temp files
        Dim reqFileName As String = getTempFileName()
        ' Separate temp files keep the order, invoice and quote responses from overwriting one
        ' another.
        Dim reqFileName2 As String = getTempFileName()
        Dim reqFileName3 As String = getTempFileName()

        Dim ctlordStr0(0) As String

        ctlordStr0(0) = ""
        ' The first status message uses an empty replacement argument and starts the progress
        ' at 0.
        Dim pctComplete0 As Integer = 0

        '' Submit the SO request
        ' Format the message
        frm.UpdateStatus(MIUtils.MessageReplace(rmLocal, "readingSOsstatus", ctlordStr0), pctComplete0)

        Try

            ' Orders are read first. Invoices are read only together with orders, and only
            ' when considerInvoices is set. Each step writes into soTable.
            If readTypes.Contains(MIAccountingInterface.ReadSalesOrderType.orders) Then

                ReadSOInfo_getSO(reqFileName, fromDate, toDate, fromOrdRef, toOrdRef)
                ' Each ErrExists check stops the read on an abort or on reported errors. Exit
                ' Sub inside the Try still runs the Finally, so the form is disposed.
                If ErrExists(frm) Then Exit Sub
                ReadSOInfo_processSOXML(reqFileName, soTable, frm, dateOffset, offsetUnits, toDate, includeClosed, itemFilter, locId)

                If considerInvoices Then
                    If ErrExists(frm) Then Exit Sub
                    ReadSOInfo_getSI(reqFileName2, fromDate)
                    If ErrExists(frm) Then Exit Sub
                    ReadSOInfo_processSIXML(reqFileName2, soTable, frm)
                    If ErrExists(frm) Then Exit Sub
                End If

            End If

            ' Quotes are read whether or not orders were. The request takes fromDate and the
            ' reference range, while toDate, qScale and the other filters are applied when the
            ' result is processed.
            If readTypes.Contains(MIAccountingInterface.ReadSalesOrderType.quotes) Then

                ReadSOInfo_getSQ(reqFileName3, fromDate, fromOrdRef, toOrdRef)
                If ErrExists(frm) Then Exit Sub
                ReadSOInfo_processSQXML(reqFileName3, soTable, frm, qScale, dateOffset, offsetUnits, fromDate, toDate, includeClosed, itemFilter, locId)

            End If

        Catch ex As Exception
            ' An unexpected exception from any request or processing step is recorded in
            ' errTable and not thrown to the caller.
            InsertErrRow(errTable, 0, "", rmLocal.GetString("sptErrPrefix") & ex.Message, 0, "", "", False)
        Finally
            frm.Dispose()
            System.IO.File.Delete(reqFileName)
            System.IO.File.Delete(reqFileName2)
            System.IO.File.Delete(reqFileName3)
        End Try

    End Sub

    ''' <summary>
    ''' Returns True when reading should stop, either because of an abort or because errors were
    ''' shown. In the error case the form is closed here, and the caller's Finally still
    ''' disposes it.
    ''' </summary>
    Private Function ErrExists(ByRef frm As MIConnectStatus) As Boolean
        ' A hidden status form is treated as a user abort, and it is checked before any errors
        ' are reported.
        If Not frm.Visible Then
            UserAbort()
            Return True
        End If
        ' CheckForErrors is called with the same arguments used earlier in ReadSalesOrderInfo.
        ' A True result closes the form and ends the read.
        If MIShowErrors.CheckForErrors(errTable, "", True, False, "") Then
            frm.Close()
            Return True
        Else
            Return False
        End If
    End Function

End Class
