Imports CalmeRia.MIAccountingInterface
Imports IxviLor.ClientGlobals

Partial Public Class MISAEInterface
    Inherits MIAccountingInterface

    ''' <summary>
    ''' Attempt to assign SN/LOT to sales items in the posting pass.
    ''' </summary>
    ''' <param name="dtslprc">The datatable holding the SLPRC records.</param>
    ''' <param name="transDate">The transaction date of the pass</param>
    ''' <param name="reverse">Whether the caller is attempting a reversal.</param>
    ''' <param name="salesLoc">Location of the shipment</param>
    ''' <param name="unitcst">Unit Cost (optionally used on receipts)</param>
    Private Function DoSNLTPreAssignment(ByRef dtslprc As DataTable, ByVal transDate As Date, ByVal reverse As Boolean, ByVal salesLoc As Object, ByVal unitcst As Decimal) As Boolean

        Dim dr As DataRow
        Dim shipment As DataRow()
        Dim status As Integer

        Try
            ' Reversals pass status 40 and normal passes pass status 8 to PostSN and PostLT.
            If reverse Then
                status = 40
            Else
                status = 8
            End If
            'Select rows with a quantity
            shipment = dtslprc.Select("recQty > 0.0", "seqNo ASC")

            ' Reads the SERIALNO flag from the record mICITEM currently holds, so that item
            ' must already be fetched; a false flag sends the rows to the lot path instead.
            If mICITEM.Fields.FieldByName("SERIALNO").Value Then
                If mSNVersion.Trim.Length = 0 Then mSNVersion = GetApplicationVersion("SN")

                ' Versions are compared as strings, so "52A" sorts below "53A" and returns
                ' True with no serials assigned; an unknown version is treated the same way.
                If mSNVersion.Trim.Length = 0 OrElse mSNVersion < SAE_VERSION Then
                    Return True
                End If

                ' The row's own recQty is passed as the quantity, so each row becomes one
                ' serial posting.
                For Each dr In shipment
                    'Convert each row to a record in Serial Table
                    PostSN(dr, transDate, status, unitcst, salesLoc, dr("recQty"))
                Next
            Else
                If mLTVersion.Trim.Length = 0 Then mLTVersion = GetApplicationVersion("LT")

                If mLTVersion.Trim.Length = 0 OrElse mLTVersion < SAE_VERSION Then
                    Return True
                End If

                For Each dr In shipment
                    'Convert each row to a record in Lot Table
                    PostLT(dr, status, unitcst, salesLoc, dr("recQty"))
                Next
            End If

            ' An exception skips this line, so the function returns the default False.
            Return True

        Catch ex As Exception

            ReportSAEError(ex)

        End Try

    End Function

    Private Function ICReadAdjustment(ByRef drvslth As DataRowView) As Boolean

        Dim browseString As String
        Dim entry As Long

        Try
            If Not ICOpenAdjustmentBatch() Then Exit Function

            ' With userId ABC and entry 7, the filter ends in HDRDESC LIKE "USERID: ABC ENTRY:
            ' 7", matching the description written when the entry was posted.
            browseString = "(TRANSDATE = " & drvslth("tranDate") & " AND HDRDESC LIKE " & Chr(34) & "USERID: " & CStr(drvslth("userId")) & " ENTRY: "
            entry = CLng(drvslth("entry"))
            browseString = browseString & entry.ToString & Chr(34) & ")"

            With mICADEH
                .Init()
                .Browse(browseString, True)
                ' A failed fetch is retried once with the same filter before the missing
                ' header is recorded as an error.
                If Not .Fetch(False) Then
                    .Init()
                    .Browse(browseString, True)
                    If Not .Fetch(False) Then
                        InsertErrRow(errTable, 1, "", rmLocal.GetString("err.ICADEH"), 0, "", "", False)
                        Exit Function
                    End If
                End If
            End With

            ' Headers with status 20 also position the IC0132 view, opened on first need, with
            ' the same filter; its fetch result is not checked.
            If mICADEH.Fields.FieldByName("STATUS").Value = 20 Then
                If mICADJH Is Nothing Then
                    OpenView(mICADJH, "IC0132", True)
                End If

                With mICADJH
                    .Init()
                    Call .Browse(browseString, True)
                    .Fetch(False)
                End With
            End If

            ' The detail is looked up under the header's ADJENSEQ plus the same comment text,
            ' so it only matches lines from the fetched header.
            browseString = "(ADJENSEQ = " & mICADEH.Fields.FieldByName("ADJENSEQ").Value &
                            " AND COMMENTS LIKE " & Chr(34) & "USERID: " & CStr(drvslth("userId")) & " ENTRY: "
            ' CLng throws on a null entry, which ends the read through ReportSAEError.
            entry = CLng(drvslth("entry"))
            browseString = browseString & entry.ToString & Chr(34) & ")"

            With mICADED
                .Init()
                .Browse(browseString, True)
                If Not .Fetch(False) Then
                    InsertErrRow(errTable, 1, "", rmLocal.GetString("err.ICADED"), 0, "", "", False)
                    Exit Function
                End If
            End With

            Return True

        Catch ex As Exception

            ReportSAEError(ex)

        End Try

    End Function

    Private Function ICReadReceipt(ByRef drvslth As DataRowView) As Boolean

        Dim browseString As String
        Dim entry As Long

        Try

            ' The receipt batch must open before mICREEH and mICREED are used below.
            If Not ICOpenReceiptBatch() Then Exit Function

            browseString = "(RECPDATE = " & drvslth("tranDate") & " AND RECPDESC LIKE " & Chr(34) & "USERID: " & CStr(drvslth("userId")) & " ENTRY: "
            entry = CLng(drvslth("entry"))
            browseString = browseString & entry.ToString & Chr(34) & ")"

            With mICREEH
                .Init()
                .Browse(browseString, True)
                If Not .Fetch(False) Then
                    .Init()
                    .Browse(browseString, True)
                    If Not .Fetch(False) Then
                        InsertErrRow(errTable, 1, "", rmLocal.GetString("err.ICREEH"), 0, "", "", False)
                        Exit Function
                    End If
                End If
            End With

            ' Status 20 headers position the IC0570 view; other statuses go through the
            ' composed receipt views below.
            If mICREEH.Fields.FieldByName("STATUS").Value = 20 Then
                If mICRECPH Is Nothing Then
                    OpenView(mICRECPH, "IC0570", True)
                End If

                With mICRECPH
                    .Init()
                    Call .Browse(browseString, True)
                    .Fetch(False)
                End With
            Else

                ' One Nothing check guards all four views, because they are opened and
                ' composed together.
                If mICRCPH Is Nothing Then
                    Dim cpyh As Array = CreateAccpacCmpList(2)
                    Dim cpyd As Array = CreateAccpacCmpList(4)
                    Dim cpys As Array = CreateAccpacCmpList(1)
                    OpenView(mICRCPH, "IC0560", True)
                    OpenView(mICRCPD, "IC0550", True)
                    OpenView(mICRCPDS, "IC0558", True)
                    OpenView(mICRCPDL, "IC0553", True)
                    'Chain views for browse.
                    'Specifically chained is: RCPH->RCPD->RCPDS/RCPDL
                    cpyh(0) = mICRCPD
                    ' Index 1 of each list is left as Nothing, so only the detail is attached
                    ' to the header and only the serial and lot views follow the detail.
                    cpyh(1) = Nothing

                    cpyd(0) = mICRCPH
                    cpyd(1) = Nothing
                    cpyd(2) = mICRCPDS
                    cpyd(3) = mICRCPDL

                    ' The serial and lot views share this one-slot list, so both are composed
                    ' against the same detail view.
                    cpys(0) = mICRCPD

                    mICRCPH.Compose(cpyh)
                    mICRCPD.Compose(cpyd)
                    mICRCPDS.Compose(cpys)
                    mICRCPDL.Compose(cpys)
                End If

                mICRCPH.Init()

                ' The receipt header is found by the TRANSNUM already fetched in mICREEH,
                ' which ties the two views to the same receipt.
                browseString = "TRANSNUM = " & mICREEH.Fields.FieldByName("TRANSNUM").Value
                mICRCPH.Browse(browseString, True)
                If Not mICRCPH.Fetch(False) Then
                    ' Failures in this branch reuse the err.ICREEH message, so the error row
                    ' does not say which view failed.
                    InsertErrRow(errTable, 1, "", rmLocal.GetString("err.ICREEH"), 0, "", "", False)
                    Exit Function
                End If

                mICRCPD.Init()
                ' The detail filter takes SEQUENCENO from the receipt header just fetched and
                ' adds the same user and entry comment.
                browseString = "(SEQUENCENO = " & mICRCPH.Fields.FieldByName("SEQUENCENO").Value & _
                                " AND COMMENTS LIKE " & Chr(34) & "USERID: " & CStr(drvslth("userId")) & " ENTRY: "
                entry = CLng(drvslth("entry"))
                browseString = browseString & entry.ToString & Chr(34) & ")"
                mICRCPD.Browse(browseString, True)
                If Not mICRCPD.Fetch(False) Then
                    InsertErrRow(errTable, 1, "", rmLocal.GetString("err.ICREEH"), 0, "", "", False)
                    Exit Function
                End If
            End If

            ' Runs on both status paths: the mICREED detail is always checked against
            ' mICREEH's SEQUENCENO before True is returned.
            browseString = "(SEQUENCENO = " & mICREEH.Fields.FieldByName("SEQUENCENO").Value & _
                " AND COMMENTS LIKE " & Chr(34) & "USERID: " & CStr(drvslth("userId")) & " ENTRY: "
            entry = CLng(drvslth("entry"))
            browseString = browseString & entry.ToString & Chr(34) & ")"
            With mICREED
                .Init()
                .Browse(browseString, True)
                If Not .Fetch(False) Then
                    InsertErrRow(errTable, 1, "", rmLocal.GetString("err.ICREED"), 0, "", "", False)
                    Exit Function
                End If
            End With

            Return True

        Catch ex As Exception

            ReportSAEError(ex)

        End Try

    End Function

End Class
