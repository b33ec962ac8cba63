Imports System.Text
Imports System.Xml

Imports CalmeRia.MIAccountingInterface
Imports CalmeRia.IntegratedAcctDefs
Imports CalmeRia.SPTInterface
Imports CalmeRia.SPTDefs
Imports Infragistics.Win.UltraWinGrid
Imports System.Windows.Forms
Imports IxviLor.ClientGlobals


''' <summary>
''' Open sales orders are loaded into two tables of myDS. SalesOrders holds the headers and is band
''' 0 of the grid. SODetails holds the lines and is band 1. Both are filled from XML files that the
''' accounting exporter writes to temporary files, and the files are then read back with
''' XmlDocument.
''' </summary>
Partial Public Class MISPTProcessSalesOrders
    Inherits MIProcessSalesOrders

    ''' <summary>
    ''' This is the same object as the base acctXfc, cast once in the constructor. GetFirst reads
    ''' canCheckSOShipped from it, and ProcessSIPost2011R2 reads the remaining quantities per line
    ''' through it.
    ''' </summary>
    Private ReadOnly _sptXfc As MISPTInterface
    ''' <summary>
    ''' This is a late-bound exporter object. Each Request method replaces it, so its member calls
    ''' are resolved at run time and must match the members the exporter actually has.
    ''' </summary>
    Private _exporter As Object


    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        Dim a As Reflection.Assembly = Me.GetType.Assembly
        ' The resource set name is the assembly name plus ".SPTRes" plus the upper-cased
        ' three-letter culture language. For example, an assembly named X under an English culture
        ' gives "X.SPTResENG".
        Dim L As String = Application.CurrentCulture.ThreeLetterISOLanguageName.ToUpper
        rmLocal = New System.Resources.ResourceManager(a.GetName.Name + ".SPTRes" + L, a)

        ' The cast throws InvalidCastException if acctXfc is a different interface type. If
        ' acctXfc is Nothing at this point, CType returns Nothing and _sptXfc stays Nothing.
        _sptXfc = CType(acctXfc, MISPTInterface)

    End Sub

    ''' <summary>
    ''' Get all of the open SO lines from Sage
    ''' </summary>
    ''' <param name="confirm">True to ask user if they really want to get SO's</param>
    ''' <remarks></remarks>
    Public Overrides Sub GetFirst(Optional ByVal confirm As Boolean = False)
        ' When the user declines, any open session is ended and the method returns without
        ' touching the current grid contents.
        If confirm Then
            Dim res As DialogResult = MessageBox.Show(rmLocal.GetString("askFetchSalesOrders"), "", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If res = DialogResult.No Then
                If acctXfc.IsLoggedOn Then
                    acctXfc.LogOff()
                End If
                Exit Sub
            End If
        End If

        ' The error table is cleared first so that CheckForErrors in the Finally block reports
        ' only the problems from this fetch.
        acctXfc.ClearErrors()
        btnFind.Enabled = False
        ' Get More is hidden because this screen fetches the whole date range in one pass.
        btnGetMore.Hide()

        ' Because of AndAlso, LogOn is only called when acctXfc exists. If LogOn returns False,
        ' the whole fetch is skipped.
        If acctXfc IsNot Nothing AndAlso acctXfc.LogOn Then
            Dim sptXfc As MISPTInterface = CType(acctXfc, MISPTInterface)

            If sptXfc.VerifyCompany Then
                Cursor = Cursors.WaitCursor
                ' Details are cleared before headers, so no line row is left behind under a header
                ' that has been removed.
                myDS.Tables("SODetails").Clear()
                myDS.Tables("SalesOrders").Clear()

                Dim id As Integer = 0
                Dim SOTempFile As String = MIUtils.GetSafeTempFileName(id)
                id = 0
                ' Two temp files are used. The first holds the sales order export. The second is
                ' overwritten by each customer's invoice export in the loop below.
                Dim SITempFile As String = MIUtils.GetSafeTempFileName(id)

                Dim frm As New MIConnectStatus(acctXfc.InterfaceDisplayName)
                ' ProcessSOXML fills this with the distinct customer IDs of open orders, using
                ' each ID as both key and value. Only the keys are read later.
                Dim customerList As New Hashtable

                Try
                    frm.Show()
                    frm.UpdateStatus(rmLocal.GetString("SPTProcessSalesOrders.WaitingSPT"), 0)

                    ' The order of these calls matters: RequestSOXML writes the file and
                    ' ProcessSOXML reads it. Export errors are logged rather than thrown, so a
                    ' failed export shows up as a load error in ProcessSOXML.
                    Call RequestSOXML(SOTempFile, fromDate.Text, toDate.Text)
                    Call ProcessSOXML(frm, SOTempFile, customerList)

                    ' This is the number of customers per percent of progress. For example, 250
                    ' customers gives 2.5, so when curCtr is 5 the status shows 5 / 2.5 = 2.
                    Dim pctIncrement As Double = customerList.Count / 100
                    Dim curCtr As Integer = 0
                    ' There are two ways to drop shipped quantities. If the interface can report
                    ' remaining quantity per line, that is used directly. Otherwise each
                    ' customer's sale invoices are exported and their quantities are subtracted
                    ' from matching lines.
                    If _sptXfc.canCheckSOShipped Then
                        'Just remove any SO lines for items already shipped. 
                        'The remainder must be completely un-shipped so they are good to go.
                        Call ProcessSIPost2011R2()
                    Else
                        'Go through each SI for regular SO lines to find those that already have been shipped or are partially shipped
                        For Each customerID As String In customerList.Keys
                            ' Each pass shows progress, exports one customer's invoices into the
                            ' shared SI file, and applies them before the next customer overwrites
                            ' that file.
                            frm.UpdateStatus(rmLocal.GetString("SPTProcessSalesOrders.updating"), CInt(curCtr / pctIncrement))
                            Call RequestSIXML(SITempFile, customerID, fromDate.Text)
                            Call ProcessSIXML(SITempFile)

                            ' Closing or hiding the status window stops the loop. Customers after
                            ' that point have no invoices applied, so their lines keep their full
                            ' ordered quantities.
                            If frm.Visible = False Then
                                Exit For
                            End If
                            curCtr += 1
                        Next
                    End If

                Catch ex As Exception
                    ' Any unexpected failure is recorded in the error table, and the status window
                    ' is hidden. Tables filled so far stay in the grid.
                    InsertErrRow(acctXfc.errTable, 0, "", rmLocal.GetString("sptErrPrefix") & ex.Message)
                    frm.Hide()
                Finally
                    ' This runs on success and failure alike: errors are shown, the status form is
                    ' closed, the cursor is reset and the session is logged off.
                    MIShowErrors.CheckForErrors(acctXfc.errTable, "", True)
                    frm.Close()
                    Cursor = Cursors.Default
                    acctXfc.LogOff()
                    IO.File.Delete(SOTempFile)
                    IO.File.Delete(SITempFile)
                End Try

            End If
        End If
    End Sub

    ''' <summary>
    ''' Compute transfer quantity 
    ''' </summary>
    ''' <param name="gr">row in the grid</param>
    ''' <param name="reverse">
    ''' true to reverse the amount</param>
    ''' <returns></returns>
    ''' <remarks>This method must return units of this line's UOM. It does.</remarks>
    Protected Overrides Function ComputeTransferQty(ByRef gr As UltraGridRow, _
            ByVal reverse As Boolean, _
            ByRef noTransferNoBackorders As String) As Double
        ' Qty already holds the open quantity left after shipped or invoiced amounts were removed,
        ' so it is transferred whole. noTransferNoBackorders is never assigned here.
        Dim qty As Double = gr.Cells("Qty").Value
        ' Reversing only flips the sign; for example, 4 becomes -4.
        If reverse Then
            qty = -qty
        End If
        Return qty
    End Function

#Region " Sage Peachtree Methods "


    ''' <summary>
    ''' The sales order export is written as XML to filename, limited to transactions dated between
    ''' the two bounds. Exceptions are logged to the error table instead of being rethrown, so the
    ''' caller always continues to ProcessSOXML.
    ''' </summary>
    Private Sub RequestSOXML(ByVal filename As String, Optional ByVal strFrom As String = "", Optional ByVal strTo As String = "")

        '- Export Sales Order Transactions
        _exporter = CType(acctXfc, MISPTInterface).CreateExporter(8)
        Try
            With _exporter
                .ClearExportFieldList()

                ' 0 = Transaction Date
                ' 3 = Transaction Number
                ' 22 = GUID - For future use as the primary key, since the order number is non-numeric.
                ' 4 = Customer ID
                ' 2 = Note Text
                ' 40 = Sales Order - If Yes then the transaction is a Sales Order.  If No then it is an Invoice.
                ' 24 = Quantity
                ' 41 = SO_Description
                ' 27 = Item_ID - The Peach item ID.
                ' 38 = SO_LineItem - The line number of SO Item.
                ' 29 = Sales_Order_Number - Receipt Number, this would be the SO ID
                ' 28 = Checkbox AR_Sales_Orders_Checkbox Destination_Field_Names = AR_Sales_Orders_Checkbox
                ' 30 = Shipped.  We want everything even if it has been shipped

                .AddToExportFieldList(0)
                .AddToExportFieldList(3)
                .AddToExportFieldList(22)
                .AddToExportFieldList(4)
                .AddToExportFieldList(2)
                .AddToExportFieldList(40)
                .AddToExportFieldList(24)
                .AddToExportFieldList(41)
                .AddToExportFieldList(27)
                .AddToExportFieldList(38)
                .AddToExportFieldList(29)
                .AddToExportFieldList(28)
                .AddToExportFieldList(30)

                .SetFileType(1) ' 2 = ascii delimited. 1 = XML.
                .SetFilename(filename)

                ' A blank bound or DateTime.MinValue falls back to the earliest fixed date. Thanks
                ' to OrElse, CDate only runs on non-empty text. Text that is not a date throws,
                ' and the Catch below logs it.
                If IsDBNull(strFrom) OrElse strFrom = "" OrElse DateTime.Compare(CDate(strFrom), DateTime.MinValue) = 0 Then
                    strFrom = "1/1/1900"
                End If
                ' The upper bound works the same way: a blank bound or DateTime.MaxValue falls
                ' back to a fixed far-future date.
                If IsDBNull(strTo) OrElse strTo = "" OrElse DateTime.Compare(CDate(strTo), DateTime.MaxValue) = 0 Then
                    strTo = "1/1/2300"
                End If
                .SetDateFilterValue(1, strFrom, strTo)

                .SetSortField(1) '- Sort field display = Transaction Date 
                ' Export writes the file that ProcessSOXML then loads.
                .Export()
            End With
        Catch ex As Exception
            InsertErrRow(acctXfc.errTable, 0, "", rmLocal.GetString("sptErrPrefix") & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Each PAW_SalesOrder element is read into header fields, and closed orders are skipped. Each
    ''' line that has an item and a positive quantity is matched to the item master and checked
    ''' against existing work and manufacturing orders. It then becomes an SODetails row if the
    ''' FG-only and exclude-processed checkboxes allow it.
    ''' </summary>
    Private Sub ProcessSOXML(ByRef frm As MIConnectStatus, ByVal filename As String, ByRef customerList As Hashtable)
        Dim pct As Double

        Dim values(0) As String

        Dim msgs(0) As String
        Dim doc As New XmlDocument
        Dim nIterator As XmlNodeList
        Dim linesIterator As XmlNodeList

        Try
            ' If the file is missing or unreadable, the failure is logged together with the file
            ' name and the method returns, leaving both tables empty.
            doc.Load(filename)
            nIterator = doc.GetElementsByTagName("PAW_SalesOrder")
        Catch ex As Exception
            msgs(0) = rmLocal.GetString("sptErrPrefix") & ex.Message & vbCrLf & vbCrLf & "Filename: " & filename
            InsertErrRow(acctXfc.errTable, 0, "", msgs(0))
            Exit Sub
        End Try

        Dim currentVal As Integer = 0


        ' Only items whose sales field is not empty are loaded, because that field is the key
        ' matched against the accounting item ID.
        Dim filter As String = "not MIITEM.sales = ''"
        MiSourceComponent1.FindByRecSearch("MIITEM", filter, -1, Nothing, Nothing, False, 5, True, False)
        ' The table is copied so the item list stays unchanged while MiSourceComponent1 is reused
        ' for the MIWOD and MIMOH searches inside the loop.
        Dim itemsDt As DataTable = MiSourceComponent1.DS.Tables("MIITEM").Copy()

        Try
            ' If the export has no sales order elements, nothing is added.
            If Not nIterator Is Nothing AndAlso nIterator.Count <> 0 Then
                Dim TotalNodes As Integer = nIterator.Count
                For Each node As System.Xml.XmlNode In nIterator
                    ' These fields are reset for every order. Closed defaults to False, so an
                    ' order without a Closed element is treated as open.
                    Dim hasLines As Boolean = False
                    Dim APWoh_ID As String = ""
                    Dim TransactionNumber As String = ""
                    Dim TransactionDateStr As String = ""
                    Dim BillingDate As String = ""
                    Dim customerId As String = ""
                    Dim SalesOrderNumber As String = ""
                    Dim Note As String = ""
                    Dim Closed As Boolean
                    ' Child elements are matched by name, so their order in the XML does not
                    ' matter, and names not listed here are ignored.
                    For i As Integer = 0 To node.ChildNodes.Count - 1
                        Select Case node.ChildNodes(i).Name
                            Case "Date"
                                TransactionDateStr = node.ChildNodes(i).InnerText
                            Case "Customer_ID"
                                customerId = node.ChildNodes(i).InnerText
                            Case "Transaction_Number"
                                TransactionNumber = node.ChildNodes(i).InnerText
                            Case "GUID"
                                APWoh_ID = node.ChildNodes(i).InnerText
                            Case "Sales_Order_Number"
                                SalesOrderNumber = node.ChildNodes(i).InnerText
                            Case "Note"
                                Note = node.ChildNodes(i).InnerText
                            Case "SOLines"
                                linesIterator = node.ChildNodes(i).ChildNodes
                                hasLines = True
                            Case "Closed"
                                ' Only the exact text FALSE means open. Any other text, including
                                ' an empty element, marks the order closed.
                                If node.ChildNodes(i).InnerText = "FALSE" Then
                                    Closed = False
                                Else
                                    Closed = True
                                End If
                            Case "Ship_By"
                                BillingDate = node.ChildNodes(i).InnerText
                        End Select
                    Next
                    values(0) = SalesOrderNumber
                    ' The percentage is computed before the counter is incremented. For example,
                    ' with 4 orders the status shows 0, 25, 50 and 75.
                    pct = currentVal / TotalNodes * 100
                    frm.UpdateStatus(MIUtils.MessageReplace(rmLocal, "readingSOsstatus", values), CInt(pct))
                    currentVal += 1

                    If Not Closed Then
                        ' Every open order's customer is recorded, even when none of its lines end
                        ' up in the grid, so that the invoice pass covers that customer.
                        If Not customerList.ContainsKey(customerId) Then
                            customerList.Add(customerId, customerId)
                        End If

                        ' firstFullSOLine becomes True once the header row has been added.
                        ' firstTime makes the WO and MO lookup run at most once per order.
                        Dim firstFullSOLine As Boolean = False
                        Dim firstTime As Boolean = True
                        ' The header row is created now but added only when its first qualifying
                        ' line is added. An order with no shown lines therefore never appears.
                        Dim newRecord As DataRow = myDS.Tables("SalesOrders").NewRow
                        newRecord("OrderRef") = SalesOrderNumber
                        newRecord("TxnId") = APWoh_ID
                        newRecord("oldTransNum") = TransactionNumber

                        ' The ship-by date is preferred for the displayed date. The transaction
                        ' date is used only when the ship-by date is blank.
                        If (BillingDate IsNot Nothing AndAlso Trim(BillingDate) <> "") Then
                            ' Show the Ship By Date instead of the SO transaction date
                            newRecord("Date") = CType(acctXfc, MISPTInterface).ConvertPeachtreeDate(BillingDate)
                        Else
                            ' Reverting back to SO transaction date if the Ship By Date doesn't exist for some reason.
                            newRecord("Date") = CType(acctXfc, MISPTInterface).ConvertPeachtreeDate(TransactionDateStr)
                        End If

                        If Note IsNot Nothing AndAlso Not String.Equals(Note, "") Then
                            newRecord("Memo") = Note
                        End If
                        If (customerId IsNot Nothing) Then
                            newRecord("Customer") = customerId
                        End If

                        If hasLines Then
                            ' linesIterator holds the children of the last SOLines element seen in
                            ' this order.
                            For Each lineNode As XmlNode In linesIterator
                                Dim qty As Double = 0
                                Dim Descr As String = ""
                                Dim itemId As String = ""
                                Dim rowIndex As String = ""

                                For i As Integer = 0 To lineNode.ChildNodes.Count - 1
                                    Select Case lineNode.ChildNodes(i).Name
                                        Case "Item_ID"
                                            itemId = lineNode.ChildNodes(i).InnerText
                                        Case "SO_Description"
                                            Descr = lineNode.ChildNodes(i).InnerText
                                        Case "Quantity"
                                            ' A quantity that is not numeric leaves qty at 0, so
                                            ' the check below drops the line.
                                            Try
                                                qty = CDbl(lineNode.ChildNodes(i).InnerText)
                                            Catch ex As Exception

                                            End Try
                                        ' DistributionNumber identifies the line within the order.
                                        ' It is stored as both Line and sptLineNumber and is later
                                        ' compared with oeOrdDtLn and with the remaining-quantity
                                        ' line numbers.
                                        Case "DistributionNumber"
                                            rowIndex = lineNode.ChildNodes(i).InnerText
                                    End Select
                                Next

                                ' Lines without an item ID, or with a zero or negative quantity,
                                ' are skipped entirely.
                                If itemId IsNot Nothing AndAlso Not String.Equals(itemId, "") AndAlso qty > 0.0 Then
                                    Dim SOMIDSFound As Boolean = False
                                    Dim WOLineFound As Boolean = False

                                    Dim lineRecord As DataRow = myDS.Tables("SODetails").NewRow
                                    lineRecord("Item") = itemId

                                    If Descr <> "" Then
                                        lineRecord("ItemDescr") = Descr
                                    End If

                                    If SalesOrderNumber <> "" Then
                                        lineRecord("OrderRef") = SalesOrderNumber
                                    End If
                                    lineRecord("TxnId") = APWoh_ID
                                    lineRecord("oldTransNum") = TransactionNumber
                                    lineRecord("Line") = rowIndex
                                    lineRecord("sptLineNumber") = rowIndex
                                    ' The accounting item ID is matched against the item master
                                    ' sales column. It is passed through SanitizeFilter before
                                    ' being quoted into the Select expression.
                                    filter = "sales = '" & SanitizeFilter(itemId) & "'"

                                    Dim matRows As DataRow() = itemsDt.Select(filter)
                                    ' Only the first matching item is used. A line whose item has
                                    ' no match is dropped.
                                    If matRows.Length > 0 Then
                                        Dim MIITEMRow As DataRow = matRows(0)
                                        lineRecord("SBMItem") = MIITEMRow("itemId")
                                        lineRecord("SBMItemDesc") = MIITEMRow("descr")
                                        lineRecord("itemType") = MIITEMRow("type")
                                        lineRecord("itemTrack") = MIITEMRow("track")
                                        lineRecord("revId") = MIITEMRow("revId")

                                        ' This is True when the FG-only box is unchecked, or when
                                        ' the matched item's type is FG.
                                        Dim fgFound As Boolean = Not chkFGOnly.Checked OrElse MIITEMRow("type") = gItemType.FG
                                        If Not firstFullSOLine Then
                                            If firstTime Then

                                                ' The key has the form
                                                ' SalesOrderNumber|TransactionNumber, the same
                                                ' format ConstructOeOrdNo builds. For example,
                                                ' OrderRef 1001 with transaction number 77 gives
                                                ' "1001|77".
                                                filter = "oeOrdNo = '" & SanitizeFilter(SalesOrderNumber) & "|" & SanitizeFilter(TransactionNumber) & "'"
                                                ' The results stay in MiSourceComponent1.DS and are
                                                ' reused for every later line of this order, because
                                                ' the search is not repeated.
                                                MiSourceComponent1.FindByRecSearch("MIWOD", filter, -1, Nothing, Nothing, False, 5, True, False)
                                                MiSourceComponent1.FindByRecSearch("MIMOH", filter, -1, Nothing, Nothing, False, 5, True, False)
                                                If MiSourceComponent1.DS.Tables("MIMOH").Rows.Count > 0 Then
                                                    newRecord("SBMMO") = ""
                                                    For Each row As DataRow In MiSourceComponent1.DS.Tables("MIMOH").Rows
                                                        ' The header lists all MO IDs joined by commas; for
                                                        ' example, M1 then M2 gives "M1,M2". The description
                                                        ' is replaced with the multiple-orders text when
                                                        ' there is more than one.
                                                        If newRecord("SBMMO").Length > 0 Then newRecord("SBMMO") &= ","
                                                        newRecord("SBMMO") &= row("mohId")
                                                        newRecord("SBMMODescr") = row("descr")
                                                    Next
                                                    If MiSourceComponent1.DS.Tables("MIMOH").Rows.Count > 1 Then newRecord("SBMMODescr") = rmCommon.GetString("SOFinder.multipleMOs")
                                                End If
                                                ' The WO IDs are joined the same way. The
                                                ' description comes from the header description
                                                ' linked through wohId.
                                                If MiSourceComponent1.DS.Tables("MIWOD").Rows.Count > 0 Then
                                                    newRecord("SBMWO") = ""
                                                    For Each row As DataRow In MiSourceComponent1.DS.Tables("MIWOD").Rows
                                                        If newRecord("SBMWO").Length > 0 Then newRecord("SBMWO") &= ","
                                                        newRecord("SBMWO") &= row("wohId")
                                                        newRecord("SBMWODescr") = row("wohId@MIWOH>descr")
                                                    Next
                                                    If MiSourceComponent1.DS.Tables("MIWOD").Rows.Count > 1 Then newRecord("SBMWODescr") = rmCommon.GetString("SOFinder.multipleWOs")
                                                End If
                                                firstTime = False
                                            End If
                                        End If
                                        ' The first MO whose oeOrdDtLn equals this line's
                                        ' DistributionNumber is shown on the line. If none
                                        ' matches, the cell stays empty.
                                        If MiSourceComponent1.DS.Tables("MIMOH").Rows.Count > 0 Then
                                            lineRecord("SBMMO") = ""
                                            For Each row As DataRow In MiSourceComponent1.DS.Tables("MIMOH").Rows
                                                If row("oeOrdDtLn") = rowIndex Then
                                                    lineRecord("SBMMO") = row("mohId")
                                                    SOMIDSFound = True
                                                    Exit For
                                                End If
                                            Next
                                        End If
                                        ' Because this loop has no Exit For, the last matching WO
                                        ' row wins. WOLine is written as wohId-lineNbr, for
                                        ' example "W5-2".
                                        If MiSourceComponent1.DS.Tables("MIWOD").Rows.Count > 0 Then
                                            lineRecord("SBMWO") = ""
                                            lineRecord("WOLine") = ""
                                            For Each row As DataRow In MiSourceComponent1.DS.Tables("MIWOD").Rows
                                                If row("oeOrdDtLn") = rowIndex Then
                                                    lineRecord("SBMWO") = row("wohId")
                                                    lineRecord("WOLine") = row("wohId") & "-" & row("lineNbr")
                                                    WOLineFound = True
                                                End If
                                            Next
                                        End If
                                        ' When exclude-processed is checked, any line already
                                        ' linked to a WO or MO is skipped.
                                        If (Not chkExcludeProcessed.Checked) OrElse (Not WOLineFound AndAlso Not SOMIDSFound) Then
                                            ' Otherwise a line is shown if it passes the FG rule
                                            ' or is already linked to a WO or MO.
                                            If fgFound Or WOLineFound Or SOMIDSFound Then
                                                If Not firstFullSOLine Then
                                                    ' The header row is added together with the first
                                                    ' line shown for this order.
                                                    myDS.Tables("SalesOrders").Rows.Add(newRecord)
                                                    firstFullSOLine = True
                                                End If
                                                ' Each line takes the date chosen for its header.
                                                lineRecord("Date") = newRecord("Date")
                                                lineRecord("Qty") = qty
                                                myDS.Tables("SODetails").Rows.Add(lineRecord)
                                            End If
                                        End If
                                    End If
                                End If
                            Next
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            ' An exception here stops the remaining orders, but rows already added stay in the
            ' tables.
            InsertErrRow(acctXfc.errTable, 0, "", rmLocal.GetString("sptErrPrefix") & ex.Message)
        End Try
    End Sub

    'The following method is used to remove all the SO line detail info for items already shipped. 
    'The ones left should be suitable for fully shipping to clear the Invoice.
    ''' <summary>
    ''' Remove any sales order lines for items already shipped
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ProcessSIPost2011R2()
        ' This collects the TxnIds of headers to remove. It starts with one empty slot, which is
        ' filled before the array grows.
        Dim SOdeleted() As String = {""}

        For Each order As System.Data.DataRow In myDS.Tables("SalesOrders").Rows
            Dim lineNumbers() As Integer = New Integer() {0}
            Dim remainingQty() As Double = New Double() {0}
            Dim shipped() As Double = New Double() {0}

            ' The three arrays are read back as parallel per-line lists for this order, all
            ' indexed by i.
            _sptXfc.GetSOLineItemRemInfo(lineNumbers, remainingQty, shipped, order("TxnId"))
            Dim transDeletes As Integer = 0

            For i As Integer = 0 To lineNumbers.Length - 1
                'Find the line(s) corresponding to this order
                Dim filter As String = "sptLineNumber = '" & lineNumbers(i) & "' AND TxnId = '" & order("TxnId") & "'"
                ' A line is changed only when exactly one detail row matches. Lines that were
                ' filtered out earlier produce no match and are ignored.
                Dim lineFound() As System.Data.DataRow = myDS.Tables("SODetails").Select(filter)
                If lineFound.Length = 1 Then
                    ' A remaining quantity of zero means the line was fully shipped, so its row is
                    ' removed.
                    If remainingQty(i) = 0 Then
                        'It has been already shipped
                        lineFound(0).Delete()
                    ElseIf lineFound(0)("Qty") >= remainingQty(i) Then
                        ' The shown quantity is reduced to what remains; for example, ordered 10
                        ' with 4 remaining becomes 4. The counter records lines still open with a
                        ' remaining quantity.
                        lineFound(0)("Qty") = remainingQty(i)
                        transDeletes += 1
                    End If

                End If
            Next

            ' An order none of whose lines had a remaining quantity recorded is queued for
            ' removal.
            If transDeletes = 0 Then
                'Theoretically it cannot get here
                If SOdeleted(0).Trim.Length > 0 Then
                    ' The first TxnId fills slot 0 in place. Each later one grows the array by one
                    ' slot and fills the new last slot.
                    ReDim Preserve SOdeleted(SOdeleted.Length)
                End If
                SOdeleted(SOdeleted.Length - 1) = order("TxnId")
            End If
        Next

        ' Headers are removed after the loop so that SalesOrders.Rows is not changed while the
        ' loop above is enumerating it. If nothing was queued, the empty slot matches no row.
        For Each oldTransactionNum As String In SOdeleted
            Dim filter As DataRow() = myDS.Tables("SalesOrders").Select("TxnId = '" & oldTransactionNum & "'")
            If filter.Length = 1 Then
                filter(0).Delete()
            End If
        Next

    End Sub
    ''' <summary>
    ''' The sale invoices for one customer, dated up to tomorrow, are exported to filename as XML
    ''' for ProcessSIXML to read.
    ''' </summary>
    Private Sub RequestSIXML(ByVal filename As String, _
            ByVal customerID As String, _
            Optional ByVal strFrom As String = "" _
        )
        'Export Invoice Transactions
        _exporter = CType(acctXfc, MISPTInterface).CreateExporter(5)
        Try
            With _exporter
                .ClearExportFieldList()

                ' 56 = Applied_Amount
                ' 33 = Number_Applied_From
                ' 26 = Date_Paid
                ' 32 = Invoice_Number
                ' 37 = Item_ID - The Peach item ID.
                ' 36 = Quantity
                ' 4 = Customer_ID
                ' 34 = Apply_to_Sales_Order
                ' 35 = SalesOrderNumber - Receipt Number, this would be the SO ID

                .AddToExportFieldList(56)
                .AddToExportFieldList(33)
                .AddToExportFieldList(26)
                .AddToExportFieldList(32)
                .AddToExportFieldList(37)
                .AddToExportFieldList(36)
                .AddToExportFieldList(4)
                .AddToExportFieldList(34)
                .AddToExportFieldList(35)

                ' The upper bound is one day past now, so invoices dated today are included.
                If strFrom = "" Then
                    'get everything, even not-yet-applied invoice lines
                    .SetDateFilterValue(1, "1/1/1900", Now.AddDays(1).ToShortDateString)
                Else
                    'get those from the last processing time only
                    .SetDateFilterValue(1, strFrom, Now.AddDays(1).ToShortDateString)
                End If


                ' Setting the lower and upper filter values to the same customer ID restricts the
                ' export to that single customer.
                .SetFilterValue(1, 0, customerID, customerID)
                ' Setting both bounds to Sale limits the export to sale transactions.
                .SetFilterValue(4, 1, "Sale", "Sale")

                .SetFileType(1) ' 2 = ascii delimited. 1 = XML.
                .SetFilename(filename)
                .Export()
            End With
        Catch ex As Exception
            ' Failures are both shown in a dialog and logged, and the caller's loop then moves on
            ' to ProcessSIXML.
            MessageBox.Show(" text: " & ex.ToString, ex.ToString, MessageBoxButtons.OK, MessageBoxIcon.Error)
            InsertErrRow(acctXfc.errTable, 0, "", rmLocal.GetString("sptErrPrefix") & ex.Message)
        End Try

    End Sub


    ''' <summary>
    ''' Each sales invoice line that is applied to a sales order removes its quantity from the
    ''' SODetails rows with the same item and OrderRef.
    ''' </summary>
    Private Sub ProcessSIXML(ByVal filename As String)
        Dim doc As New XmlDocument
        Dim nIterator As XmlNodeList

        Try
            doc.Load(filename)
            nIterator = doc.GetElementsByTagName("PAW_Invoice")
        Catch ex As Exception
            Dim msg As String = rmLocal.GetString("sptErrPrefix") & ex.Message & vbCrLf & vbCrLf & "Filename: " & filename
            InsertErrRow(acctXfc.errTable, 0, "", msg)
            Exit Sub
        End Try

        ' This variable is shared across invoices, but it is only read after the current invoice
        ' has set hasLines.
        Dim linesIterator As XmlNodeList = Nothing

        Try
            For Each node As XmlNode In nIterator
                Dim hasLines As Boolean = False
                For i As Integer = 0 To node.ChildNodes.Count - 1
                    Select Case node.ChildNodes(i).Name
                        Case "SalesLines"
                            linesIterator = node.ChildNodes(i).ChildNodes
                            hasLines = True
                    End Select
                Next

                If hasLines Then
                    For Each lineNode As XmlNode In linesIterator
                        Dim Applied_To_Sales_Order As Boolean = False
                        Dim SalesOrderNumber As String = ""
                        Dim itemId As String = ""
                        Dim qty As Decimal = 0
                        For i As Integer = 0 To lineNode.ChildNodes.Count - 1
                            Select Case lineNode.ChildNodes(i).Name
                                Case "Apply_To_Sales_Order"
                                    ' The element text is converted to Boolean. Text that is not a
                                    ' Boolean literal throws, and the outer Catch then stops
                                    ' processing this file.
                                    Applied_To_Sales_Order = lineNode.ChildNodes(i).InnerText
                                Case "Item_ID"
                                    itemId = lineNode.ChildNodes(i).InnerText
                                Case "SalesOrderNumber"
                                    SalesOrderNumber = lineNode.ChildNodes(i).InnerText
                                Case "Quantity"
                                    Try
                                        ' A quantity that is not numeric leaves qty at 0, so the
                                        ' line is skipped below.
                                        qty = lineNode.ChildNodes(i).InnerText
                                    Catch ex As Exception

                                    End Try
                            End Select
                        Next

                        If Applied_To_Sales_Order AndAlso itemId <> "" And SalesOrderNumber <> "" And qty <> 0 Then
                            Const sorting As String = "Qty DESC"
                            'look for the best SO from which to subtract
                            Dim filter As String = "Item = '" & SanitizeFilter(itemId) & "' AND OrderRef = '" & SanitizeFilter(SalesOrderNumber) & "'"
                            ' Rows are sorted with the largest quantity first. For example, an
                            ' invoice of 7 against rows of 5 and 4 deletes the 5 row, leaving 2,
                            ' and then reduces the 4 row to 2.
                            Dim rows As DataRow() = myDS.Tables("SODetails").Select(filter, sorting)
                            For Each dr As DataRow In rows
                                Try
                                    ' The cell value is converted to Decimal so the subtraction
                                    ' uses the same type as qty.
                                    Dim drQty As Decimal = dr("Qty")
                                    If qty < drQty Then
                                        'less than what was originally ordered
                                        dr("Qty") = drQty - qty
                                        Exit For
                                    Else
                                        'Exceeding the order either by matching it or using multiple invoices
                                        qty = qty - drQty
                                        dr.Delete()
                                    End If
                                Catch ex As Exception

                                End Try
                            Next

                        End If

                    Next
                End If
            Next
        Catch ex As Exception
            ' An unexpected failure stops the rest of this file. Subtractions already made stay in
            ' place.
            MessageBox.Show(rmLocal.GetString("sptErrPrefix") & ex.Message, rmLocal.GetString("sptErrPrefix"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            InsertErrRow(acctXfc.errTable, 0, "", rmLocal.GetString("sptErrPrefix") & ex.Message)
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Columns specific to this interface are added and unused base columns are hidden before the
    ''' first fetch fills the grid.
    ''' </summary>
    Private Sub MISPTProcessSalesOrders_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        lblFromLocation.Hide()
        cmbFromLocation.Hide()

        ' These columns must exist before ProcessSOXML writes oldTransNum and sptLineNumber.
        ' DataSet table lookup ignores case, so soDetails resolves to SODetails.
        myDS.Tables("SalesOrders").Columns.Add("oldTransNum", GetType(System.String))
        myDS.Tables("soDetails").Columns.Add("oldTransNum", GetType(System.String))
        myDS.Tables("SODetails").Columns.Add("sptLineNumber", GetType(System.String))

        ' The internal Line column is hidden. sptLineNumber holds the same value and is shown
        ' under a localized caption.
        SalesOrdersGrid.DisplayLayout.Bands(1).Columns("Line").Hidden = True
        SalesOrdersGrid.DisplayLayout.Bands(1).Columns("sptLineNumber").Header.Caption = rmLocal.GetString("colCaption.sptLineNumber")
        SalesOrdersGrid.DisplayLayout.Bands(1).Columns("BackOrder").Hidden = True

        SalesOrdersGrid.DisplayLayout.Bands(0).Columns("SalesLoc").Hidden = True
        SalesOrdersGrid.DisplayLayout.Bands(1).Columns("SalesLoc").Hidden = True

        SalesOrdersGrid.DisplayLayout.Bands(0).Columns("SBMWO").Hidden = True
        SalesOrdersGrid.DisplayLayout.Bands(0).Columns("SBMWODescr").Hidden = True
        SalesOrdersGrid.DisplayLayout.Bands(0).Columns("SBMMO").Hidden = True
        SalesOrdersGrid.DisplayLayout.Bands(0).Columns("SBMMODescr").Hidden = True
        SalesOrdersGrid.DisplayLayout.Bands(0).Columns("oldTransNum").Hidden = True
        SalesOrdersGrid.DisplayLayout.Bands(1).Columns("oldTransNum").Hidden = True

        SalesOrdersGrid.DisplayLayout.Bands(0).Columns("SalesLocDesc").Hidden = True
        SalesOrdersGrid.DisplayLayout.Bands(1).Columns("SalesLocDesc").Hidden = True
        SalesOrdersGrid.DisplayLayout.Bands(1).Columns("Date").Hidden = True

        refSpecificSOLine = True

        ' The user is asked to confirm before the first fetch runs.
        GetFirst(True)
    End Sub


    ''' <summary>
    ''' After the detail form closes, the list is fetched again, with confirmation, so new links to
    ''' work orders show up.
    ''' </summary>
    Private Sub MIWorkOrderDetails_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs)
        GetFirst(True)
    End Sub

    ''' <summary>
    ''' The list is refreshed the same way after the MO detail form closes.
    ''' </summary>
    Private Sub MIMODetails_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs)
        GetFirst(True)
    End Sub

    Protected Overrides Sub locIdChanged()
        Call MyBase.locIdChanged()
        Dim icLoc As String = CType(MiSourceComponent1.DS.Tables("MIDLOC").Rows(0).Item("icLoc"), String).Trim()
    End Sub

    Private Sub SalesOrdersGrid_ClickCellButton(ByVal sender As Object, ByVal e As CellEventArgs) Handles SalesOrdersGrid.ClickCellButton
        ' Only the OrderRef button opens the order in the accounting package. Other button columns
        ' do nothing here.
        If e.Cell.Column.Key = "OrderRef" Then
            acctXfc.DisplaySalesOrder(e.Cell.Row.Cells("OrderRef").Value, 0)
        End If
    End Sub

    Public Overrides Sub ShowHelp()
        Help.ShowHelp(Me, HelpIndex.HelpFileName, HelpNavigator.TopicId, HelpIndex.MISPTProcessSalesOrders_base)
    End Sub

    Private Sub MISPTProcessSalesOrders_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        ShowHelp()
        ' Marking the event handled stops further processing of the help request after this topic
        ' is shown.
        hlpevent.Handled = True
    End Sub

    Protected Overrides Function ConstructOeOrdNo(ByRef gr As UltraGridRow) As String
        ' This builds the same OrderRef|oldTransNum key that ProcessSOXML searches on. Orders
        ' created from a grid row are therefore found on later fetches; for example, 1001 and 77
        ' give "1001|77".
        Return CStr(gr.Cells("OrderRef").Value & "|" & gr.Cells("oldTransNum").Value)
    End Function

    Protected Overrides Function SanitizeFilter(ByVal str As String) As String
        ' Filtering is delegated to the base unchanged.
        Return MyBase.SanitizeFilter(str)
    End Function

End Class
