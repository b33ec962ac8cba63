Imports IxviLor.ClientGlobals

Partial Public Class MISAEInterface
    Inherits MIAccountingInterface

    '=========================================================================
    ' API method to display the sales Order passed in.
    '
    Public Overrides Sub DisplaySalesOrder(ByVal id As String, Optional ByVal lineNum As Integer = 0)
        Dim i As Integer
        Dim exePath As String
        Dim w As String
        Dim classID, codeBase As String

        ' True only when this call did the logon itself, so LogOff runs just in that case and a
        ' session the caller already had stays open.
        Dim needLogoff As Boolean = False

        ' if we are not logged on then log on now and RElease the OE session when done
        If Not IsLoggedOn() Then
            If Not LogOn() Then
                Exit Sub
            End If
            needLogoff = True
        End If

        Try
            ' using the sales order table retrieve this sales orders UniqueID
            ' that is used to open the sales order screen.
            OpenView(mOEORDH, "OE0520", True)

            ' The key order is set before the order number is put in, so that Exists and Read look
            ' the order up by its number.
            mOEORDH.Order = 1    ' Field fOrderNumber

            mOEORDH.Fields.FieldByName("ORDNUMBER").SetValue(id, True)

            ' An unknown order number launches nothing and adds no error row, but CheckForErrors
            ' below still runs.
            If mOEORDH.Exists Then
                mOEORDH.Read(False)

                Dim p As New ProcessStartInfo
                ' Values are separated by line feeds; an ORDUNIQ of 1234 gives "INQUIRYMODE=1", a
                ' line feed, "KEY=1234" and a closing line feed.
                Dim params As String = "INQUIRYMODE=1" & vbLf & "KEY=" & mOEORDH.Fields.FieldByName("ORDUNIQ").Value & vbLf
                ' The launch below depends on this call filling w, classID and codeBase, which are
                ' declared here without values.
                accpacSession.CreateObjectHandle("OE1100", params, w, classID, codeBase)

                Dim output As Process = Nothing
                Try
                    Dim parts As String()
                    ' The program folder is the code base path up to the first segment that starts
                    ' with "OE" (the test is case-sensitive); for "C:\App\OE1\x.dll" the working
                    ' directory is "C:\" and FileName becomes "C:\App". If no segment matches,
                    ' every segment, file name included, is joined.
                    parts = codeBase.Split("\"c)
                    p.WorkingDirectory = parts(0) & "\"
                    p.FileName = ""
                    For i = 0 To parts.Length - 1
                        If parts(i).StartsWith("OE") Then
                            Exit For
                        Else
                            If p.FileName.Length > 0 Then
                                p.FileName &= "\" & parts(i)
                            Else
                                p.FileName = parts(i)
                            End If
                        End If
                    Next

                    p.FileName &= "\runtime\a4wContainerXP.exe"
                    exePath = "/clsid:" & classID & " /codebase:" & Chr(34) & _
                         codeBase & Chr(34) & " /objecthandle:" & w
                    p.Arguments = exePath

                    ' Shell execute must be off for standard error to be redirected.
                    p.UseShellExecute = False
                    p.RedirectStandardError = True
                    output = MIUtils.OpenFile(p)

                    ' Reading standard error to its end before WaitForExit keeps a full pipe from
                    ' blocking both processes; it also means this method does not return until the
                    ' launched screen exits.
                    Dim errorText As String = output.StandardError.ReadToEnd
                    output.WaitForExit()
                    ' Anything the launched screen wrote to standard error becomes a Collection
                    ' error row.
                    If errorText.Length > 0 Then
                        ' Create an error row
                        InsertErrRow(errTable, MIErrorType.Collection, "", errorText, 0, "", "")
                    End If
                Catch ex As Exception
                    ReportSAEError(ex)
                Finally
                    ' Closing and disposing here releases the process handle whether the launch
                    ' worked or threw.
                    If output IsNot Nothing Then
                        output.Close()
                        output.Dispose()
                    End If
                End Try
            End If
            MIShowErrors.CheckForErrors(errTable, "", True)

        Catch ex As Exception
            ' Create an error row
            InsertErrRow(errTable, MIErrorType.Fatal, "", ex.Message, 0, "")
            ' A failure in the view lookup becomes a Fatal error row and is shown at once.
            MIShowErrors.CheckForErrors(errTable, "", True)
        End Try

        ' Both error paths are caught above, so the logoff always runs when this call did the
        ' logon.
        If needLogoff Then
            LogOff()
        End If
    End Sub

    '=========================================================================
    ' API method to read Items table in the middleware. (See MIAccounting.Read...)
    '
    Public Overrides Sub ReadSalesInv(ByRef siTable As DataTable)
        Dim dr As DataRow
        Dim item As Object
        Dim needLogoff As Boolean = False

        '-------------------------------------------------------------------------------
        ' if we are not logged on then log on now and RElease the IC session when done
        If Not IsLoggedOn() Then
            If LogOn() = False Then Exit Sub
            needLogoff = True
        End If

        ' The status window doubles as the cancel control: the user closing it makes Visible
        ' false, which the loop checks.
        Dim ms As New MIConnectStatus(InterfaceDisplayName)
        ms.Show()

        Try
            For Each dr In siTable.Rows
                ms.UpdateStatus(MIUtils.MessageReplace(rmLocal, "readingSIstatus", New String() {dr("itemId")}))
                ' The row's salesId goes through SplitItemRef before the lookup; Nothing means the
                ' item does not exist in the accounting data.
                item = GetSalesItem(SplitItemRef(dr("salesId")))
                ' The stock figure is cleared first, so a row whose item is not found ends with 0
                ' rather than an older value.
                dr("qStk") = 0
                If item Is Nothing Then
                    Dim parms() As String = _
                        {dr("salesId"), _
                         dr("itemId")}
                    Dim errorText As String
                    errorText = MIUtils.MessageReplace(rmLocal, "ItemNotFound", parms)

                    ' Create error row
                    InsertErrRow(errTable, MIErrorType.NonExistentMapping, "", errorText)
                Else
                    ' Access the location quantity view, positioned on the item and the sales location.
                    OpenView(mICLOCQT, "IC0374", True)
                    mICLOCQT.Fields.FieldByName("ITEMNO").SetValue(item.FieldByName("ITEMNO").Value, False)

                    '------------------------------------------------------------------------
                    ' SET LOCATION to the row's sales location
                    mICLOCQT.Fields.FieldByName("LOCATION").SetValue(dr("salesLocId"), False)

                    '------------------------------------------------------------------------
                    ' Process the IC0374
                    '
                    mICLOCQT.Process()

                    '------------------------------------------------------------------------
                    ' extract the Accpac qty onhand value from IC0374 (mICLOCQT)
                    ' and place it into the qStk column.
                    dr("qStk") = mICLOCQT.Fields.FieldByName("QTONHAND").Value

                End If

                ' Checked after each row, so the current row is finished before UserAbort runs and
                ' the loop stops.
                If Not ms.Visible Then
                    UserAbort()
                    Exit For
                End If
            Next dr
        Catch ex As Exception
            ' An exception ends the loop, so rows after the failing one keep whatever qStk they
            ' already had.
            ReportSAEError(ex)
        Finally
            ' Logoff and closing the status window happen even when the loop threw.
            If needLogoff Then
                LogOff()
            End If
            ms.Close()
        End Try
        ' Errors are shown only after the status window is closed.
        MIShowErrors.CheckForErrors(errTable, "", True)
    End Sub
    Public Overrides Function ReadSalesInv(ByVal itemId As String, ByVal salesItem As String) As DataTable
        Dim rtnSI As DataTable

        ' The table comes from the base class, so it is returned even when logon fails.
        rtnSI = MyBase.ReadSalesInv(itemId, salesItem)

        Dim needLogoff As Boolean = False

        '-------------------------------------------------------------------------------
        ' if we are not logged on then log on now and RElease the IC session when done
        If Not IsLoggedOn() Then
            If LogOn() = False Then Return rtnSI
            needLogoff = True
        End If


        Try
            ' The sales item is passed as given here, not through SplitItemRef as in the table
            ' overload.
            Dim item = GetSalesItem(salesItem)
            If item IsNot Nothing Then

                ' An empty browse filter fetches every location, so each location gets one row;
                ' three locations give three rows for the item.
                OpenView(mICLOC, "IC0370", True)
                mICLOC.Init()
                mICLOC.Browse("", True)
                While mICLOC.Fetch(False)
                    Dim newrow As DataRow = rtnSI.NewRow
                    newrow("salesItem") = item.FieldByName("FMTITEMNO").Value
                    newrow("salesItemDesc") = item.FieldByName("DESC").Value
                    newrow("salesLocId") = mICLOC.Fields.FieldByName("LOCATION").Value
                    newrow("salesLocName") = mICLOC.Fields.FieldByName("DESC").Value

                    '------------------------------------------------------------------------
                    ' open the Accpac views used to retrieve "Quantity Available (Calculated)" IC0374
                    OpenView(mICLOCQT, "IC0374", True)
                    ' ITEMNO = Item ref
                    mICLOCQT.Fields.FieldByName("ITEMNO").SetValue(item.FieldByName("ITEMNO").Value, False)

                    ' SET LOCATION to the location read from IC0370
                    mICLOCQT.Fields.FieldByName("LOCATION").SetValue(newrow("salesLocId"), False)

                    '------------------------------------------------------------------------
                    ' Process the IC0374 with the populated Item Ref. and from Location input fields 
                    ' to return item qty onhand, qty on sales order
                    mICLOCQT.Process()

                    ' extract the Accpac qty onhand and qty on sales order values from IC0374 to populate
                    ' the qStk and qOnSalesOrder columns
                    newrow("qStk") = mICLOCQT.Fields.FieldByName("QTONHAND").Value
                    ' Quantity on sales order is read only in this overload; the table overload
                    ' fills just qStk.
                    newrow("qOnSalesOrder") = mICLOCQT.Fields.FieldByName("QTSALORDR").Value


                    ' Rows are added one by one, so if an exception stops the loop, rows already
                    ' added stay in the returned table.
                    rtnSI.Rows.Add(newrow)

                End While
            Else
                Dim parms(1) As String
                ' For the message, "A|B" gives "B" and a value without a bar is used whole.
                Dim buf() As String = salesItem.Split("|"c)
                If buf.Length > 1 Then
                    parms(0) = buf(1)
                Else
                    parms(0) = buf(0)
                End If
                parms(1) = itemId
                Dim errorText As String
                errorText = MIUtils.MessageReplace(rmLocal, "ItemNotFound", parms)

                ' Create error row
                InsertErrRow(errTable, MIErrorType.NonExistentMapping, "", errorText)
            End If

        Catch ex As Exception
            ' The exception is reported but the partly filled table is still returned.
            ReportSAEError(ex)
        End Try
        If needLogoff Then
            LogOff()
        End If

        ' Errors gathered here, such as the item-not-found row, are shown before the table goes
        ' back to the caller.
        MIShowErrors.CheckForErrors(errTable, "", True)
        Return rtnSI
    End Function

End Class
