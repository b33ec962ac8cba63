Imports System.Linq

Imports IxviLor.Client
Imports IxviLor.Client.MISourceComponent
Imports IxviLor.ClientGlobals
Imports IxviLor.ClientGlobals.MIShowErrors
Imports System.Xml
Imports System.Windows.Forms
Imports System.Text
Imports MIUIBase.MIConnectStatus

Partial Public Class MISPTInterface
    Inherits MIAccountingInterface

#Region "SalesInvoiceInfoInterface"
    ''' <summary>
    ''' Builds the export request for invoices and writes the result to filename; failures are
    ''' recorded in errTable rather than thrown, so the caller must check for errors before reading
    ''' the file.
    ''' </summary>
    Private Sub ReadSIInfo_getSI(ByVal filename As String, ByVal fromDate As Date, ByVal toDate As Date, _
                                 ByVal fromOrdRef As String, ByVal toOrdRef As String, ByVal readTypes As List(Of MIAccountingInterface.readSalesInvoiceTypes))
        Dim Exporter As Object = CreateExporter(5)

        Try
            With Exporter
                ' The field list is cleared before the fields below are added, so the list holds
                ' only what this request adds.
                .ClearExportFieldList()

                .AddToExportFieldList(56)
                .AddToExportFieldList(33)
                .AddToExportFieldList(3)
                .AddToExportFieldList(32)
                .AddToExportFieldList(2)
                .AddToExportFieldList(37)
                .AddToExportFieldList(36)
                .AddToExportFieldList(34)
                .AddToExportFieldList(35)
                .AddToExportFieldList(52)
                .AddToExportFieldList(49)
                .SetFileType(1)  'use XML

                .SetFilename(filename)
                ' A type filter is set only when exactly one read type is requested; with several
                ' types or none, no type filter is applied here and every transaction in the other
                ' ranges is exported.
                If readTypes.Count = 1 AndAlso readTypes.Single = 0 Then
                    .SetFilterValue(4, 1, "Sale", "Sale") 'Invoice
                ElseIf readTypes.Count = 1 AndAlso readTypes.Single = readSalesInvoiceTypes.estimates Then
                    .SetFilterValue(4, 1, "Quote", "Quote") 'Estimate
                End If

                'Default to grab date from 1/1/1900 if not given
                If Not IsDBNull(fromDate) AndAlso Not IsDBNull(toDate) Then
                    ' A fromDate of DateTime.MinValue means no lower bound was given, so the range
                    ' starts at 1/1/1900 while toDate still bounds the end.
                    If fromDate <> DateTime.MinValue Then
                        .SetDateFilterValue(1, fromDate.ToShortDateString(), toDate.ToShortDateString())
                    Else
                        .SetDateFilterValue(1, "1/1/1900", toDate.ToShortDateString())
                    End If
                Else
                    .SetDateFilterValue(1, "1/1/1900", DateTime.MaxValue)
                End If

                'Filter on Order Ref
                If toOrdRef IsNot Nothing AndAlso fromOrdRef IsNot Nothing Then
                    ' Both order references form an inclusive range; when only one is given, the
                    ' other side is filled with the fixed bound shown in that branch, and with
                    ' neither no reference filter is set.
                    .SetFilterValue(0, 0, fromOrdRef, toOrdRef)
                ElseIf toOrdRef IsNot Nothing Then
                    .SetFilterValue(0, 0, "", toOrdRef)
                ElseIf fromOrdRef IsNot Nothing Then
                    .SetFilterValue(0, 0, fromOrdRef, "ZZZZZZZZZZZZZZZZZZZZ")
                End If
                ' The export writes to the file set above, and ReadSIInfo_processSIXML later loads
                ' that same file.
                .Export()
            End With
        Catch ex As Exception
            ' The error carries the localized prefix; ReadSalesInvoiceInfo checks ErrExists right
            ' after this call and stops before any parsing.
            InsertErrRow(Me.errTable, 0, "", rmLocal.GetString("sptErrPrefix") & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Parses the exported XML one "PAW_Invoice" element at a time, matches each sales line's
    ''' Item_ID against MIITEM.sales, and appends one soTable row per distinct matched item with its
    ''' scaled quantities summed.
    ''' </summary>
    Private Sub ReadSIInfo_processSIXML(ByVal filename As String, ByRef frm As MIConnectStatus, ByRef soTable As DataTable, ByVal qScale As Decimal, ByVal dateOffset As Integer, ByVal offsetUnits As String, _
                                        ByVal toDate As Date, ByVal locId As String, ByVal itemFilter As String)
        Dim doc As New XmlDocument()
        Dim params(0) As String
        Dim pct As Double


        'Initialize MISourceComponent Component
        Using mainMSC As New IxviLor.Client.MISourceComponent.MISourceComponent
            'Initialize Main Structure
            Dim MainStructure As New MyStructureClass

            'Initialize Data set with SO structure
            MainStructure.TableName = "MIITEM"
            MainStructure.IsReadOnly = True
            MainStructure.PageSize = 1 'Force return 1 row, so PageCount and AbsolutePage is filled out
            MainStructure.ImplicitList = ""

            'Add structure to MSC "structure"
            mainMSC.ListCollection.Add(MainStructure)

            'Create empty Dataset
            mainMSC.CreateDataSet(False)

            Dim rowList As XmlNodeList

            'Read Load Info from XML
            Try
                ' A load failure records an error naming the file and returns, leaving soTable
                ' unchanged.
                doc.Load(filename)
                rowList = doc.GetElementsByTagName("PAW_Invoice")

            Catch ex As Exception
                Dim err As String = rmLocal.GetString("sptErrPrefix") & ex.Message & ControlChars.CrLf & ControlChars.CrLf & _
                                    "Filename: " & filename
                InsertErrRow(Me.errTable, 0, "", err)
                Return 'If document fails to load, cannot process this load 
            End Try

            ' tot is only divided by inside the loop, so an empty node list never divides by zero.
            Dim tot As Integer = rowList.Count
            Dim i As Integer = 0

            Dim RowNode As XmlNode
            Dim itemsList As XmlNodeList

            Try
                For Each RowNode In rowList
                    Dim asIsLine As Boolean = False
                    Dim soNum As String = ""
                    Dim shipBy As String = ""
                    Dim ordDate As String = ""
                    Dim tran As String = ""

                    ' For example, i = 3 of tot = 12 gives pct 25; i counts every invoice,
                    ' including skipped ones, so the progress still runs through the whole list.
                    pct = (i / tot) * 100
                    frm.UpdateStatus(MIUtils.MessageReplace(rmLocal, "readingSOsstatus", params), CInt(pct))

                    'Parse each row and update database
                    For j As Integer = 0 To RowNode.ChildNodes.Count - 1
                        ' Child elements are matched by name, so their order in the XML does not
                        ' matter; if an element repeats, the last one wins.
                        Select Case RowNode.ChildNodes(j).Name
                            Case "Invoice_Number"
                                soNum = RowNode.ChildNodes(j).InnerText
                            Case "SalesLines"
                                itemsList = RowNode.ChildNodes(j).ChildNodes
                                ' asIsLine records that the invoice had a SalesLines element;
                                ' without it the invoice adds no rows.
                                asIsLine = True
                            Case "Ship_By"
                                shipBy = RowNode.ChildNodes(j).InnerText
                            Case "Date"
                                ordDate = RowNode.ChildNodes(j).InnerText
                            Case "Transaction_Number"
                                tran = RowNode.ChildNodes(j).InnerText
                        End Select
                    Next

                    ' Invoices with no ship-by date are kept, and those with one are kept only
                    ' when it falls on or before toDate, so the ship-by date, not the invoice
                    ' date, decides this cutoff.
                    If shipBy Is Nothing OrElse IsDBNull(shipBy) OrElse shipBy = "" OrElse ConvertPeachtreeDate(shipBy) <= toDate Then
                        ' Both tables are keyed by itemId and rebuilt for each invoice, so totals
                        ' never mix across invoices.
                        Dim RowTotals As New Hashtable
                        Dim RowSalesID As New Hashtable
                        params(0) = ""
                        If Not soNum Is Nothing Then
                            params(0) = soNum
                        End If
                        frm.UpdateStatus(MIUtils.MessageReplace(rmLocal, "readingInvoicesStatus", params), 0)


                        If asIsLine Then
                            Dim ItemNode As XmlNode
                            For Each ItemNode In itemsList
                                Dim itemKey As String = ""
                                Dim itemQ As Decimal = 0

                                'Parse each row and update database
                                For itmCpt As Integer = 0 To ItemNode.ChildNodes.Count - 1
                                    Select Case ItemNode.ChildNodes(itmCpt).Name
                                        Case "Item_ID"
                                            itemKey = ItemNode.ChildNodes(itmCpt).InnerText
                                        Case "Quantity"
                                            ' A quantity that does not parse leaves itemQ at 0,
                                            ' and the check below then drops the line.
                                            Try
                                                itemQ = CDec(ItemNode.ChildNodes(itmCpt).InnerText)
                                            Catch ex As Exception
                                            End Try
                                    End Select
                                Next

                                ' Only positive quantities are looked up; zero, negative and
                                ' unparsed lines are ignored.
                                If itemQ > 0 Then
                                    ' Single quotes in the item key are doubled so it stays one
                                    ' string literal; itemFilter is appended as given, wrapped in
                                    ' parentheses so any OR inside it stays under the AND.
                                    Dim filterItems As String = "MIITEM.sales = '" & itemKey.Replace("'", "''") & "'"
                                    If Not itemFilter Is Nothing Then
                                        filterItems &= " AND (" & itemFilter & ")"
                                    End If

                                    'Filter MIItem Component
                                    mainMSC.FindByRecSearch("MIITEM", filterItems)

                                    'Import Data into Main Dataset
                                    If mainMSC.DS.Tables("MIITEM").Rows.Count > 0 Then
                                        ' When several items share the same sales code, only the
                                        ' first returned row is used.
                                        Dim iId As String = CStr(mainMSC.DS.Tables("MIITEM").Rows(0)("itemId"))
                                        ' For example, two lines for one item with quantities 4
                                        ' and 6 and qScale 2.5 give 10 and 15, so the row's qOrd
                                        ' becomes 25.
                                        Dim Q As Double = CDbl(itemQ * qScale)
                                        If RowTotals.ContainsKey(iId) Then
                                            RowTotals(iId) += Q
                                        Else
                                            RowTotals.Add(iId, Q)
                                            ' salesId is taken from the first line that reached
                                            ' this item and is not updated by later lines.
                                            RowSalesID.Add(iId, mainMSC.DS.Tables("MIITEM").Rows(0)("sales"))
                                        End If
                                    End If
                                End If
                            Next

                            For Each itemId As String In RowTotals.Keys
                                Dim newRow As DataRow
                                newRow = soTable.NewRow()
                                ' soId joins the invoice number and transaction number with "|",
                                ' so "1001" and "57" give "1001|57", keeping invoices with the
                                ' same number but different transactions apart.
                                newRow("soId") = soNum & "|" & tran
                                ' Every row gets soLine 0; within one invoice the item, not the
                                ' line, tells rows apart.
                                newRow("soLine") = 0
                                newRow("itemId") = itemId
                                newRow("salesId") = RowSalesID(itemId)
                                newRow("qOrd") = RowTotals(itemId)
                                ' The ship-by date is preferred over the invoice date; either one
                                ' is shifted by dateOffset in offsetUnits through
                                ' MIUtils.OffsetDate, and with neither the date is left null.
                                If Not shipBy Is Nothing AndAlso Not IsDBNull(shipBy) AndAlso shipBy <> "" Then
                                    newRow("ordDate") = MIUtils.OffsetDate(ConvertPeachtreeDate(shipBy), dateOffset, offsetUnits)
                                ElseIf ordDate <> "" Then
                                    newRow("ordDate") = MIUtils.OffsetDate(ConvertPeachtreeDate(ordDate), dateOffset, offsetUnits)
                                Else
                                    newRow("ordDate") = DBNull.Value
                                End If

                                ' locId is written only when one is given; otherwise the column
                                ' keeps its default.
                                If locId IsNot Nothing Then
                                    newRow("locId") = locId
                                End If
                                newRow("extraData") = ""
                                soTable.Rows.Add(newRow)
                            Next
                        End If
                    End If
                    i += 1
                Next

            Catch ex As Exception
                ' Any error while parsing stops the remaining invoices, but rows already added to
                ' soTable stay.
                InsertErrRow(Me.errTable, 0, "", ex.Message)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Runs the export and then the parse inside one status window, checking ErrExists after each
    ''' step so a failed export is never parsed.
    ''' </summary>
    Public Overrides Sub ReadSalesInvoiceInfo(ByRef soTable As DataTable, ByVal salesLoc As String, ByVal qScale As Decimal, _
                                              ByVal dateOffset As Integer, ByVal offsetUnits As String, ByVal fromDate As Date, _
                                              ByVal toDate As Date, ByVal locId As String, ByVal fromOrdRef As String, _
                                              ByVal toOrdRef As String, ByVal itemFilter As String, ByVal readTypes As List(Of MIAccountingInterface.readSalesInvoiceTypes), _
                                              Optional ByVal locsRows() As DataRow = Nothing)
        ' VerifyLogonCompany sets LoggedIn, and LogOff is called at the end only when it is set.
        Dim LoggedIn As Boolean = False
        If Me.VerifyLogonCompany(LoggedIn) Then
            Using frm As New MIConnectStatus(InterfaceDisplayName)
                frm.Show()
                ' The same temporary file name goes to both steps, linking the export output to
                ' the parser input.
                Dim filename As String = getTempFileName()
                ClearRequests()

                ReadSIInfo_getSI(filename, fromDate, toDate, fromOrdRef, toOrdRef, readTypes)

                If ErrExists(frm) Then
                    If LoggedIn Then LogOff()
                    Exit Sub
                End If

                ReadSIInfo_processSIXML(filename, frm, soTable, qScale, dateOffset, offsetUnits, toDate, locId, itemFilter)
                System.IO.File.Delete(filename)

                'If Err Exists Abort
                If ErrExists(frm) Then
                    If LoggedIn Then LogOff()
                    Exit Sub
                End If

                If LoggedIn Then
                    LogOff()
                End If
            End Using
            ' Errors collected during the run are passed to CheckForErrors once the status window
            ' has been disposed.
            IxviLor.ClientGlobals.MIShowErrors.CheckForErrors(errTable)
        End If
    End Sub


    ''' <summary>
    ''' Reports whether a sales order number exists by exporting with that number as both bounds and
    ''' checking that at least one "PAW_SalesOrder" element comes back.
    ''' </summary>
    Friend Function SONumInUse(ByVal soNum As String) As Boolean
        Dim LoggedIn As Boolean = False
        If Me.VerifyLogonCompany(LoggedIn) Then
            Dim fn As String, myTempFileNameCounter As Integer
            myTempFileNameCounter = 0
            ' The temporary file name is obtained through MIUtils.GetSafeTempFileName with a
            ' counter starting at 0.
            fn = MIUtils.GetSafeTempFileName(myTempFileNameCounter)
            Dim Exporter As Object = CreateExporter(8)
            Try
                With Exporter
                    .ClearExportFieldList()

                    .AddToExportFieldList(0)
                    .AddToExportFieldList(1)
                    .AddToExportFieldList(2)
                    .AddToExportFieldList(3)
                    .SetFileType(1) 'use XML
                    .SetFilename(fn)
                    .SetFilterValue(0, 0, soNum, soNum) 'Filter on SalesOrder
                    .SetSortField(1)
                    ' A wide fixed date range is set so the date does not narrow the search by
                    ' order number.
                    .SetDateFilterValue(1, "1/1/1900", "1/1/2300")

                    .Export()
                End With

                Dim doc As New XmlDocument()

                'Import Data
                doc.Load(fn)

                'Only checks to make sure at least one Order returned
                Dim rowsList As XmlNodeList

                rowsList = doc.GetElementsByTagName("PAW_SalesOrder")

                ' Logging off before returning means the success path never reaches the LogOff
                ' further down.
                If LoggedIn Then
                    LogOff()
                End If

                If rowsList.Count > 0 Then
                    Return True
                End If

                Return False
            Catch ex As Exception
                ' On failure the error is recorded and passed to CheckForErrors at once, then the
                ' function falls through to log off and return False, so an error reads as not in
                ' use.
                InsertErrRow(Me.errTable, 0, "", rmLocal.GetString("sptErrPrefix") & ex.Message)
                CheckForErrors(errTable)
            Finally
                System.IO.File.Delete(fn)
            End Try

            If LoggedIn Then
                LogOff()
            End If
        End If

        ' False is also returned when VerifyLogonCompany fails.
        Return False
    End Function

#End Region
End Class
