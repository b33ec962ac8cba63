Imports System.Xml
Imports IxviLor.Client.MISourceComponent
Imports IxviLor.ClientGlobals

Partial Public Class MISPTInterface
    Inherits MIAccountingInterface

    ''' <summary>
    ''' Export the SOs from Peachtree to the given file
    ''' </summary>
    ''' <param name="filename"></param>
    ''' <remarks>Reads Sales Orders from Peachtree</remarks>
    Private Sub ReadSOInfo_getSO(ByVal filename As String, ByVal fromDate As Date, ByVal toDate As Date, Optional ByVal fromOrdRef As String = Nothing, Optional ByVal toOrdRef As String = "ZZZZZZZZZZZZZZZZZZZZ")

        ' The exporter is held as Object, so every call below is bound at run time. Any failure
        ' during setup or export lands in the Catch and becomes an error row rather than an
        ' exception for the caller.
        Dim oExporter As Object = CreateExporter(8)
        Try
            ' The field list is cleared first so that only the fields added below go into the
            ' file, whatever the exporter held before.
            oExporter.ClearExportFieldList()
            oExporter.AddToExportFieldList(3)
            oExporter.AddToExportFieldList(30)
            oExporter.AddToExportFieldList(5)
            oExporter.AddToExportFieldList(26)
            oExporter.AddToExportFieldList(29)
            oExporter.AddToExportFieldList(28)
            oExporter.AddToExportFieldList(4)
            oExporter.AddToExportFieldList(2)
            oExporter.AddToExportFieldList(27)
            oExporter.AddToExportFieldList(40)
            oExporter.AddToExportFieldList(38)
            oExporter.AddToExportFieldList(41)
            ' The file type and target filename are set before any filters, and Export is called
            ' only after all settings are in place.
            oExporter.SetFileType(1)
            oExporter.SetFilename(filename)
            If Not IsDBNull(fromDate) AndAlso Not IsDBNull(toDate) Then
                ' The wide fixed range replaces the caller's dates only when both are at their
                ' defaults (fromDate left as Nothing and toDate at Date.MaxValue). If just one of
                ' them is left at its default, the caller's values go through the Else branch
                ' unchanged.
                If fromDate = Nothing And toDate = Date.MaxValue Then 'HACK: Nothing is currently turned into 1899 or so...but the export needs 1900 
                    oExporter.SetDateFilterValue(1, CDate("1/1/1900").ToShortDateString, CDate("1/1/2300").ToShortDateString)
                Else
                    ' Dates are passed as short-date strings, so their format follows the current
                    ' culture of the running thread.
                    oExporter.SetDateFilterValue(1, fromDate.ToShortDateString, toDate.ToShortDateString)
                End If
            End If
            ' With the defaults, the order reference range runs from an unset lower bound up to a
            ' string of twenty Z characters.
            oExporter.SetFilterValue(0, 0, fromOrdRef, toOrdRef) ' Start with this range
            ' Sorting uses the same field index (0) as the order reference filter above.
            oExporter.SetSortField(0)
            oExporter.Export()
        Catch ex As Exception
            ' Failures are recorded in errTable with the localized prefix and the method returns
            ' normally, so callers must inspect errTable to learn that the export did not happen.
            InsertErrRow(errTable, 0, "", rmLocal.GetString("sptErrPrefix") & ex.Message, 0, "", "", False)
        End Try
    End Sub
    ''' <summary>
    ''' The method reads the exported XML and keeps open orders, or closed ones when includeClosed
    ''' is set, whose Ship_By is empty or on or before toDate. Each line whose item matches an
    ''' MIITEM row by its sales field is added to soTable. soTable must already have the soId,
    ''' customer, soLine, itemId, salesId, qOrd, ordDate, extraData and locId columns.
    ''' </summary>
    Private Sub ReadSOInfo_processSOXML(ByVal filename As String, ByRef soTable As DataTable, ByRef frm As MIConnectStatus, ByVal dateOffset As Integer, ByVal offsetUnits As String, ByVal toDate As DateTime, Optional ByVal includeClosed As Boolean = False, _
                                       Optional ByVal itemFilter As String = Nothing, Optional locId As String = Nothing)
        Dim SOLineNodes As XmlNodeList
        Dim xmlDoc As New Xml.XmlDocument
        Dim statusMessage(0) As String
        Dim pctDone As Double
        Dim cCnt, cRow As Integer

        ' The item lookup data lives in srcComp, so it is disposed when this Using block ends and
        ' is only available inside it.
        Using srcComp As New IxviLor.Client.MISourceComponent.MISourceComponent

            Dim miItemClass As New MyStructureClass
            miItemClass.TableName = "MIITEM"
            miItemClass.IsReadOnly = True
            miItemClass.PageSize = 1
            miItemClass.ImplicitList = ""
            srcComp.ListCollection.Add(miItemClass)
            srcComp.CreateDataSet(False, False)
            ' Only items whose sales field is not empty are loaded, so only those items can match
            ' an order line below.
            Dim searchCriteria As String = "not sales = ''"
            srcComp.FindByRecSearch("MIITEM", searchCriteria, -1, Nothing, Nothing, False, 5.0, True, False)

            Dim xmlSOHdrList As XmlNodeList
            Try
                ' If the file is missing or is not well-formed XML, an error row naming the file
                ' is added and the method exits before soTable is touched.
                xmlDoc.Load(filename)
                xmlSOHdrList = xmlDoc.GetElementsByTagName("PAW_SalesOrder")
            Catch ex As Exception
                Dim strMsg As String = rmLocal.GetString("sptErrPrefix") & ex.Message & _
                          vbCrLf & vbCrLf & "Filename: " & filename
                InsertErrRow(errTable, 0, "", strMsg, 0, "", "", False)
                Exit Sub
            End Try
            ' cCnt is the divisor for progress. With no headers the loop never runs, so no
            ' division by zero occurs.
            cCnt = xmlSOHdrList.Count
            cRow = 0
            Dim xmlNode As XmlNode

            Try
                For Each xmlNode In xmlSOHdrList
                    ' These values are declared inside the loop, so a header that lacks an element
                    ' gets the default rather than the previous order's value.
                    Dim soHdrNo As String = ""
                    Dim soTrnNo As String = ""
                    Dim soClosed As Boolean = False
                    Dim soTrnDate As String = ""
                    Dim soModDate As String = ""
                    Dim custName As String = ""
                    Dim includeSOLines As Boolean = False

                    ' Child elements are matched by name. A missing element keeps its default, and
                    ' a repeated element leaves the last value read.
                    For iNode As Integer = 0 To xmlNode.ChildNodes.Count - 1
                        Select Case xmlNode.ChildNodes(iNode).Name
                            Case "Closed"
                                Try
                                    ' CBool accepts text such as True or False. Any other text
                                    ' throws, and the order is then treated as open.
                                    soClosed = CBool(xmlNode.ChildNodes(iNode).InnerText)
                                Catch ex As Exception
                                    soClosed = False
                                End Try

                            Case "Date"
                                soModDate = xmlNode.ChildNodes(iNode).InnerText

                            Case "Transaction_Number"
                                soTrnNo = xmlNode.ChildNodes(iNode).InnerText

                            Case "Sales_Order_Number"
                                soHdrNo = xmlNode.ChildNodes(iNode).InnerText

                            Case "SOLines"
                                SOLineNodes = xmlNode.ChildNodes(iNode).ChildNodes
                                includeSOLines = True

                            Case "Ship_By"
                                soTrnDate = xmlNode.ChildNodes(iNode).InnerText

                            Case "Customer_ID"
                                custName = xmlNode.ChildNodes(iNode).InnerText

                        End Select

                    Next
                    ' Progress is computed before cRow is incremented. For example, with 4 headers
                    ' the updates show 0, 25, 50 and 75 percent, never 100.
                    pctDone = cRow / cCnt * 100
                    statusMessage(0) = soHdrNo
                    frm.UpdateStatus(IxviLor.ClientGlobals.MIUtils.MessageReplace(rmLocal, "readingSOsstatus", statusMessage), CInt(pctDone))
                    cRow += 1
                    ' Closed orders are dropped here unless includeClosed is True.
                    If includeClosed OrElse Not soClosed Then
                        ' An order with no Ship_By text is always kept. Otherwise its converted
                        ' ship-by date must not be later than toDate.
                        If soTrnDate Is Nothing OrElse IsDBNull(soTrnDate) OrElse soTrnDate = "" OrElse ConvertPeachtreeDate(soTrnDate) <= toDate Then
                            If includeSOLines Then
                                For Each soLineNode As XmlNode In SOLineNodes
                                    'Now that we have an Item Number, we have to figure OUT the ItemID, BUT ONLY FOR ITEMS WE TRACK
                                    Dim itemNo As String = ""
                                    Dim qOrd As Double = 0
                                    Dim soLineNo As String = ""
                                    For iNode As Integer = 0 To soLineNode.ChildNodes.Count - 1
                                        Select Case soLineNode.ChildNodes(iNode).Name
                                            Case "Item_ID"
                                                itemNo = soLineNode.ChildNodes(iNode).InnerText
                                            Case "Quantity"
                                                ' CDbl throws on non-numeric text. The exception is
                                                ' caught at the outer handler, which ends processing
                                                ' of all remaining orders.
                                                qOrd = CDbl(soLineNode.ChildNodes(iNode).InnerText)
                                            Case "DistributionNumber"
                                                soLineNo = soLineNode.ChildNodes(iNode).InnerText

                                        End Select
                                    Next
                                    ' Lines with a zero or negative quantity, or with no item,
                                    ' produce no row.
                                    If qOrd > 0 AndAlso itemNo <> "" Then
                                        ' Single quotes are doubled so the item number stays a
                                        ' literal in the DataTable.Select expression. For example,
                                        ' O'Neil becomes 'O''Neil'.
                                        Dim searchCrit As String = ("sales = '" & itemNo.Replace("'", "''") & "'")
                                        If itemFilter IsNot Nothing Then
                                            ' itemFilter is appended as raw expression text, so it
                                            ' must be valid DataColumn expression syntax over
                                            ' MIITEM's columns.
                                            searchCrit &= " AND (" & itemFilter & ")"
                                        End If
                                        Dim fndRows() As DataRow = srcComp.DS.Tables("MIITEM").Select(searchCrit)
                                        ' A line whose item is not found adds no row and no error.
                                        ' When several items match, the first row is used.
                                        If fndRows.Length > 0 Then
                                            Dim itemId As String = CStr(fndRows(0)("itemId")) ' Needed for PO
                                            Dim newRow As DataRow = soTable.NewRow
                                            ' soId joins the order number and transaction number
                                            ' with a pipe, for example 1001|57.
                                            newRow("soId") = soHdrNo & "|" & soTrnNo
                                            newRow("customer") = custName
                                            newRow("soLine") = soLineNo
                                            newRow("itemId") = itemId
                                            newRow("salesId") = itemNo
                                            newRow("qOrd") = qOrd
                                            ' The ship-by date is preferred for the demand date
                                            ' and the order date is the fallback. Either one is
                                            ' shifted by dateOffset in offsetUnits.
                                            If Not soTrnDate Is Nothing AndAlso Not IsDBNull(soTrnDate) AndAlso soTrnDate <> "" Then
                                                newRow("ordDate") = IxviLor.ClientGlobals.MIUtils.OffsetDate(ConvertPeachtreeDate(soTrnDate), dateOffset, offsetUnits)
                                            Else
                                                newRow("ordDate") = IxviLor.ClientGlobals.MIUtils.OffsetDate(ConvertPeachtreeDate(soModDate), dateOffset, offsetUnits)
                                            End If
                                            If Not soModDate Is Nothing AndAlso Not IsDBNull(soModDate) Then
                                                ' extraData is a pipe-separated list of key=value
                                                ' pairs. SODate is the offset order date written as
                                                ' eight digits (yyyyMMdd), followed by the order and
                                                ' transaction numbers.
                                                newRow("extraData") = "SODate=" & IxviLor.ClientGlobals.MIUtils.OffsetDate(ConvertPeachtreeDate(soModDate), dateOffset, offsetUnits).ToString("yyyyMMdd") & "|SONo=" & soHdrNo & "|TxnId=" & soTrnNo
                                            End If
                                            ' locId is written only when a value is given.
                                            ' Otherwise the column keeps its default.
                                            If locId IsNot Nothing Then
                                                newRow("locId") = locId
                                            End If
                                            soTable.Rows.Add(newRow)
                                        End If
                                    End If
                                Next
                            End If
                        End If
                    End If
                Next

            Catch ex As Exception
                ' Rows added before the failure stay in soTable. The orders that follow it are not
                ' processed.
                InsertErrRow(errTable, 0, "", rmLocal.GetString("sptErrPrefix") & ex.Message, 0, "", "", False)
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Export the SQs from Peachtree to the given file
    ''' </summary>
    ''' <param name="filename"></param>
    ''' <remarks>Reads Sales Quotes from Peachtree</remarks>
    Private Sub ReadSOInfo_getSQ(ByVal filename As String, ByVal fromDate As Date, Optional ByVal fromOrdRef As String = Nothing, Optional ByVal toOrdRef As String = "ZZZZZZZZZZZZZZZZZZZZ")

        ' Quotes are exported using the same late-bound pattern as orders, with their own field
        ' list.
        Dim oExporter As Object = CreateExporter(5)

        Try
            oExporter.ClearExportFieldList()
            oExporter.AddToExportFieldList(3)
            oExporter.AddToExportFieldList(38)
            oExporter.AddToExportFieldList(5)
            oExporter.AddToExportFieldList(32)
            oExporter.AddToExportFieldList(37)
            oExporter.AddToExportFieldList(36)
            oExporter.AddToExportFieldList(4)
            oExporter.AddToExportFieldList(34)
            oExporter.AddToExportFieldList(35)
            oExporter.AddToExportFieldList(52)
            oExporter.AddToExportFieldList(49)
            oExporter.AddToExportFieldList(6)
            oExporter.SetFileType(1)
            oExporter.SetFilename(filename)
            ' Only a lower date bound comes from the caller. The upper bound is Date.MaxValue
            ' passed directly, rather than as a short-date string as in the order export.
            If Not IsDBNull(fromDate) Then
                If fromDate = Nothing Then 'HACK: Nothing is currently turned into 1899 or so...but the export needs 1900 
                    oExporter.SetDateFilterValue(1, "1/1/1900", Date.MaxValue)
                Else
                    oExporter.SetDateFilterValue(1, fromDate.ToShortDateString, Date.MaxValue)
                End If
            End If
            ' Both ends of this filter are "Quote", so only exact matches are exported.
            oExporter.SetFilterValue(4, 1, "Quote", "Quote")
            ' Unlike the order export, no sort field is set here.
            oExporter.SetFilterValue(0, 0, fromOrdRef, toOrdRef) ' Start with this range
            oExporter.Export()
        Catch ex As Exception
            ' As with the order export, failures go only to errTable and the method returns
            ' normally.
            InsertErrRow(errTable, 0, "", rmLocal.GetString("sptErrPrefix") & ex.Message, 0, "", "", False)
        End Try
    End Sub
End Class
