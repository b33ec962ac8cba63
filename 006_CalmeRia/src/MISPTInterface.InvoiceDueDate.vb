Imports IxviLor.ClientGlobals
Imports IxviLor.SharedGlobals

Partial Public Class MISPTInterface
    Inherits MIAccountingInterface

#Region "Peachtree Specific Interface Functions"

    ''' <summary>
    ''' Returns the due date, fills termsDesc and sets DiscountDate and DiscountRate as side
    ''' effects. The lookup runs in up to three stages: an export filtered on the full vendor ID, a
    ''' retry with the ID passed through Truncate with 20, and the company defaults when the vendor
    ''' is flagged for standard terms. If nothing matches, the due date equals txnDate and termsDesc
    ''' becomes "0 Days".
    ''' </summary>
    Private Function ComputeInvoiceDueDate(ByVal vendorName As String, ByVal txnDate As Date, ByRef termsDesc As String) As Date
        Dim invoiceDiscountDays As Integer
        Dim DueInMonth As Date
        Dim loggedOnHere As Boolean
        Dim invoiceDiscountPercentage As Decimal

        DueInMonth = txnDate
        loggedOnHere = False

        DiscountDate = txnDate
        DiscountRate = 0D

        ' hopefully check has already been made for this TRUE condition; this logon seems kind of sketchy
        If Not IsLoggedOn Then
            ' This exit skips the lookup and returns txnDate as the due date. DiscountDate and
            ' DiscountRate have already been reset.
            If Not LogOn(False, False) Then Return DueInMonth
            ' Records that this call opened the session, so the LogOff after the Try closes only a
            ' session opened here.
            loggedOnHere = True
        End If

        Try
            Dim i_temp As Integer = 0
            ' The same file name is used again by the retry export, and processVendorXML reads it
            ' after each export.
            Dim filename As String = MIUtils.GetSafeTempFileName(i_temp)

            ' export vendor terms
            Dim exportObj As Object = PeachtreeInstance.CreateExporter(0)
            With exportObj
                ' Clearing first means the exporter carries only the fields listed next.
                ' processVendorXML picks them out of the file by element name.
                .ClearExportFieldList()
                ' note that the output number includes the separate set of terms data
                .AddToExportFieldList(0)
                .AddToExportFieldList(19)
                .AddToExportFieldList(20)
                .AddToExportFieldList(21)
                .AddToExportFieldList(22)
                .AddToExportFieldList(23)
                .AddToExportFieldList(27)
                .AddToExportFieldList(128)
                .AddToExportFieldList(24)
                .AddToExportFieldList(25)
                ' An empty vendorName sets no filter or sort, so every vendor is exported and each
                ' ID is compared against the empty string.
                If vendorName <> "" Then
                    .SetFilterValue(1, 0, vendorName, vendorName) ' don't strip commas
                    .SetSortField(1) ' make sure to sort by vendor ID
                End If
                .SetFileType(1)
                .SetFilename(filename)
                .Export()
            End With
            exportObj = Nothing

            ' process the information
            Dim result As Integer = processVendorXML(filename, vendorName, txnDate, DueInMonth, termsDesc, invoiceDiscountDays, invoiceDiscountPercentage)

            ' If the export or the XML read logged an error row, the rest of the lookup is
            ' skipped. DiscountDate and DiscountRate then keep their reset values.
            If MIShowErrors.CheckForErrors(errTable, "", True, False, "") Then Exit Try

            ' if we didn't find the vendor & terms assigned, try again with the vendor ID truncated
            If result = 0 Then
                exportObj = PeachtreeInstance.CreateExporter(0)
                ' The truncated value replaces vendorName, so it is also what processVendorXML
                ' compares IDs against on this pass.
                vendorName = Truncate(vendorName, 20)
                With exportObj
                    .ClearExportFieldList()
                    ' note that the output number includes the separate set of terms data
                    .AddToExportFieldList(0)
                    .AddToExportFieldList(19)
                    .AddToExportFieldList(20)
                    .AddToExportFieldList(21)
                    .AddToExportFieldList(22)
                    .AddToExportFieldList(23)
                    .AddToExportFieldList(27)
                    .AddToExportFieldList(128)
                    .AddToExportFieldList(24)
                    .AddToExportFieldList(25)
                    If vendorName <> "" Then
                        ' Apart from the truncated ID, this pass differs from the first only in
                        ' the first argument given to SetFilterValue.
                        .SetFilterValue(0, 0, vendorName, vendorName) ' don't strip commas
                        .SetSortField(1) ' make sure to sort by vendor ID
                    End If
                    .SetFileType(1)
                    .SetFilename(filename)
                    .Export()
                End With
                exportObj = Nothing

                ' process the information
                result = processVendorXML(filename, vendorName, txnDate, DueInMonth, termsDesc, invoiceDiscountDays, invoiceDiscountPercentage)

                If MIShowErrors.CheckForErrors(errTable, "", True, False, "") Then Exit Try
            End If
            ' Result 2 hands over to the company defaults, which also overwrite termsDesc and the
            ' discount outputs. Result 1 keeps the date processVendorXML computed.
            If result = 2 Then
                DueInMonth = ReadDefaultVendorTerms(txnDate, termsDesc, invoiceDiscountDays, invoiceDiscountPercentage)
            ElseIf result = 0 Then
                DueInMonth = txnDate
                termsDesc = "0 Days"
            End If
            ' With 10 discount days and a rate of 2, DiscountDate is 10 days after txnDate and
            ' DiscountRate is 2. If no Discount_Days element was read, the count stays 0 and
            ' DiscountDate equals txnDate.
            DiscountDate = txnDate.AddDays(invoiceDiscountDays)
            DiscountRate = invoiceDiscountPercentage


        Catch ex As Exception
            ' A conversion failure inside processVendorXML also lands here. It is recorded in
            ' errTable instead of being rethrown, so the caller still gets a date back.
            Dim msg As String = rmLocal.GetString("sptErrPrefix") & ex.Message
            InsertErrRow(errTable, 0, "", msg, 0, "", "", False)
        End Try
        ' Runs whether the Try finished, exited early or caught an exception.
        If loggedOnHere Then LogOff(False)

        Return DueInMonth
    End Function

    ''' <summary>
    ''' Scans the exported vendor nodes for one whose ID matches vendorname ignoring case and turns
    ''' its term flags into a due date through the ByRef dueDate. It returns 0 when the file cannot
    ''' be read or no ID matched, 1 when term fields set it, and 2 for standard terms. The return
    ''' value is never reset between vendor nodes.
    ''' </summary>
    Private Function processVendorXML(ByVal filename As String, ByVal vendorname As String, ByVal txnDate As Date, ByRef dueDate As Date, _
        ByRef termsDesc As String, ByRef DiscountDays As Integer, ByRef DiscountPercent As Decimal) As Integer

        Dim returnval As Integer = 0
        Const term_COD As Integer = 0
        Const term_PREPAID As Integer = 1
        Const term_DUE_MONTH_END As Integer = 2
        Const term_DUE_IN_X As Integer = 3
        Const term_DUE_NEXT_MONTH As Integer = 4
        Const term_INVALID As Integer = 5

        Dim doc As New System.Xml.XmlDocument()
        Dim vendorlist As System.Xml.XmlNodeList
        Dim vendornode As System.Xml.XmlNode
        Dim DueWhenVal As Integer
        Dim dueInDays As Integer
        Dim retrievedlist As Boolean
        Dim n As Integer
        Try
            ' With XmlResolver set to Nothing, Load does not resolve external resources referenced
            ' by the file.
            doc.XmlResolver = Nothing
            doc.Load(filename)
            vendorlist = doc.GetElementsByTagName("PAW_Vendor")
        Catch ex As Exception
            Dim msg As String = rmLocal.GetString("sptErrPrefix") & ex.Message & ControlChars.CrLf & ControlChars.CrLf & "Filename: " & filename
            InsertErrRow(errTable, 0, "", msg, 0, "", "", False)
            ' A load failure is logged with the file name and returns 0, leaving every ByRef
            ' output as passed in.
            Return returnval
        End Try
        ' -1 means no term kind has been chosen yet. The due-date switch below runs only for
        ' values of 0 or more.
        DueWhenVal = -1
        If vendorlist.Count <> 0 Then
            For Each vendornode In vendorlist
                retrievedlist = False
                ' Children are read in document order. termsDesc, DiscountDays and DiscountPercent
                ' are written for every node visited, so values from earlier non-matching nodes
                ' remain unless the matching node supplies its own.
                For n = 0 To vendornode.ChildNodes.Count - 1
                    Select Case vendornode.ChildNodes.Item(n).Name
                        Case "ID"
                            If vendornode.ChildNodes.Item(n).InnerText.ToLower = vendorname.ToLower Then
                                ' Resetting here drops any term kind picked up from earlier vendor
                                ' nodes, so only flags at or after the matching ID count.
                                DueWhenVal = -1
                                retrievedlist = True
                            End If
                        Case "Use_COD_Terms"
                            If vendornode.ChildNodes.Item(n).InnerText = "TRUE" Then
                                DueWhenVal = term_COD
                                returnval = 1
                            End If
                        Case "Use_Prepaid_Terms"
                            If vendornode.ChildNodes.Item(n).InnerText = "TRUE" Then
                                DueWhenVal = term_PREPAID
                                returnval = 1
                            End If
                        Case "Use_Due_Month_End_Terms"
                            If vendornode.ChildNodes.Item(n).InnerText = "TRUE" Then
                                DueWhenVal = term_DUE_MONTH_END
                                returnval = 1
                            End If
                        Case "Use_Standard_Terms"
                            If vendornode.ChildNodes.Item(n).InnerText = "TRUE" Then
                                returnval = 2
                                ' This Exit For leaves only the loop over children, skipping the
                                ' rest of this node. The outer loop then stops if the ID had
                                ' already matched.
                                Exit For
                            End If
                        Case "Terms_Type"
                            If vendornode.ChildNodes.Item(n).InnerText = "TRUE" Then
                                DueWhenVal = term_DUE_NEXT_MONTH
                                returnval = 1
                            End If
                        Case "Due_Days"
                            ' if we've already found that it's due later, don't mess with it now
                            If DueWhenVal = -1 Then
                                DueWhenVal = term_DUE_IN_X
                            End If
                            ' dueInDays is stored even when a flag already chose the term kind,
                            ' because the next-month calculation adds it too.
                            dueInDays = CInt(vendornode.ChildNodes.Item(n).InnerText)
                            returnval = 1
                        Case "Terms_Text"
                            termsDesc = vendornode.ChildNodes.Item(n).InnerText
                        Case "Discount_Days"
                            DiscountDays = CInt(vendornode.ChildNodes.Item(n).InnerText)
                        Case "Discount_Percent"
                            DiscountPercent = CDec(vendornode.ChildNodes.Item(n).InnerText)
                        Case Else
                            MsgBox(vendornode.ChildNodes.Item(n).Name & " = " & vendornode.ChildNodes.Item(n).InnerText)


                    End Select
                Next n
                If retrievedlist Then
                    Exit For
                End If
            Next
            ' When no ID matched anywhere, the invalid kind is forced. The switch below then
            ' returns 0 with dueDate set to txnDate.
            If Not retrievedlist Then
                DueWhenVal = term_INVALID
            End If
            ' compute vendor due date
            If DueWhenVal >= 0 Then
                Select Case DueWhenVal
                    Case term_DUE_MONTH_END
                        ' An invoice on day 10 of a 30-day month adds 30 - 10 = 20 days and lands
                        ' on day 30.
                        dueDate = txnDate.AddDays(DateTime.DaysInMonth(txnDate.Year, txnDate.Month) - txnDate.Day)
                    Case term_DUE_IN_X
                        ' With 30 due days, the date is 30 days after txnDate, crossing month ends
                        ' as AddDays does.
                        dueDate = txnDate.AddDays(dueInDays)
                    Case term_DUE_NEXT_MONTH
                        ' Day 10 of a 30-day month with 15 due days adds 20 + 15 = 35 days and
                        ' lands on day 15 of the next month.
                        dueDate = txnDate.AddDays(DateTime.DaysInMonth(txnDate.Year, txnDate.Month) - txnDate.Day + dueInDays)
                    Case term_INVALID
                        dueDate = txnDate
                        returnval = 0
                    Case Else
                        ' COD and prepaid terms reach this branch, so they are due on the invoice
                        ' date.
                        dueDate = txnDate
                End Select
            End If
        End If
        Return returnval

    End Function

    ''' <summary>
    ''' As a last resort after we fail to find terms for the vendor, exports the company-level
    ''' default purchase terms and reads them.
    ''' </summary>
    ''' <param name="txnDate"></param>
    ''' <param name="termsDesc"></param>
    ''' <returns>the due date computed from the default terms</returns>
    ''' <remarks>This function logs on if required</remarks>
    Private Function ReadDefaultVendorTerms(ByVal txnDate As Date, ByRef termsDesc As String, ByRef DiscountDays As Integer, ByRef DiscountPercent As Decimal) As Date
        Dim loggedOnHere As Boolean
        Dim defaultDueDate As Date

        defaultDueDate = txnDate
        loggedOnHere = False

        ' hopefully check has already been made for this TRUE condition; this logon seems kind of sketchy
        If Not IsLoggedOn Then
            ' This exit returns txnDate as the due date, and the ByRef outputs are left
            ' untouched.
            If Not LogOn(False, False) Then Return defaultDueDate
            loggedOnHere = True
        End If

        Try
            Dim i_temp As Integer = 0
            Dim filename As String = MIUtils.GetSafeTempFileName(i_temp)

            ' export company-level purchase terms
            Dim exportObj As Object = PeachtreeInstance.CreateExporter(30)
            With exportObj
                .ClearExportFieldList()
                .AddToExportFieldList(2)
                .AddToExportFieldList(3)
                .AddToExportFieldList(4)
                .AddToExportFieldList(5)
                .AddToExportFieldList(6)
                .AddToExportFieldList(7)
                .AddToExportFieldList(20)
                .AddToExportFieldList(8)
                .AddToExportFieldList(9)

                .SetFileType(1)
                .SetFilename(filename)
                .Export()
            End With
            exportObj = Nothing

            ' process the information
            Dim result As Boolean = processVendorDefaultsXML(filename, txnDate, defaultDueDate, termsDesc, DiscountDays, DiscountPercent)

            If MIShowErrors.CheckForErrors(errTable, "", True, False, "") Then Exit Try

            ' On False, the export is repeated once to the same file and read again. The second
            ' result and the second error check are not acted on, so the return is whatever
            ' defaultDueDate holds afterwards.
            If Not result Then
                exportObj = PeachtreeInstance.CreateExporter(30)
                With exportObj
                    .ClearExportFieldList()
                    .AddToExportFieldList(2)
                    .AddToExportFieldList(3)
                    .AddToExportFieldList(4)
                    .AddToExportFieldList(5)
                    .AddToExportFieldList(6)
                    .AddToExportFieldList(7)
                    .AddToExportFieldList(20)
                    .AddToExportFieldList(8)
                    .AddToExportFieldList(9)
                    .SetFileType(1)
                    .SetFilename(filename)
                    .Export()
                End With
                exportObj = Nothing

                ' process the information
                processVendorDefaultsXML(filename, txnDate, defaultDueDate, termsDesc, DiscountDays, DiscountPercent)

                MIShowErrors.CheckForErrors(errTable, "", True, False, "")
            End If


        Catch ex As Exception
            Dim msg As String = rmLocal.GetString("sptErrPrefix") & ex.Message
            InsertErrRow(errTable, 0, "", msg, 0, "", "", False)
        End Try
        ' Closes only a session that this call opened itself.
        If loggedOnHere Then LogOff(False)

        Return defaultDueDate
    End Function

#End Region

End Class
