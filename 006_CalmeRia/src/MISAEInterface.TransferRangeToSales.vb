Option Strict Off
Option Explicit On

Imports System.Runtime.CompilerServices
Imports CalmeRia.MIAccountingInterface
Imports IxviLor
Imports IxviLor.Client.Modules
Imports IxviLor.ClientGlobals
Imports IxviLor.NetControlLibrary

Partial Public Class MISAEInterface
    Inherits MIAccountingInterface

    ''' <summary>
    ''' Returns errTable. Rows need qty, cost, sales and salesLoc, and the adjustment path also
    ''' needs acctId. procTable is passed ByRef, and rows rejected for negative cost have qty set to
    ''' 0, so the caller sees them as not transferred.
    ''' </summary>
    Public Overrides Function TransferRangeToSales(ByRef procTable As DataTable, transDate As Date, refId As String, reverse As Boolean, ByRef accountingTxnIds As Hashtable) As DataTable

        Dim bTrtotals As Boolean = False

        ' An empty list is reported as an error, but a list whose quantities are all zero returns
        ' without adding any error row.
        If procTable.Rows.Count = 0 Then
            InsertErrRow(errTable, 1, "", rmLocal.GetString("TransferListEmpty"), 0)
            Return errTable
        End If

        For Each row As DataRow In procTable.Rows
            If row("qty") <> 0D Then
                bTrtotals = True
                Exit For
            End If
        Next

        If Not bTrtotals Then
            ' Nothing to Transfer
            Return errTable
        End If

        ' Records whether this call opened the session, so Finally logs off only a session it
        ' started itself.
        Dim bLoggedIn As Boolean = False
        If Not IsLoggedOn Then
            If Not LogOn() Then Return errTable
            bLoggedIn = True
        End If

        CheckMatchingGLAccounts(procTable, Me)

        Dim status As New MIConnectStatus(InterfaceDisplayName())
        status.Show()

        status.UpdateStatus(rmLocal.GetString("status.TransferringToSales"), 0)
        ' Counts every row, zero-quantity ones included, so progress runs over the whole table;
        ' with 4 rows, the third row shows (2 / 4) * 100 = 50.
        Dim row0 As Integer = 0

        Try
            SAECheckTransAccounts(procTable)
            ' Exit Try still runs Finally, so the log-off and the status window closing happen
            ' before errTable is returned.
            If errTable.Rows.Count > 0 Then Exit Try

            OpenView(mICITEM, "IC0310")
            OpenView(mICUNIT, "IC0750")
            OpenView(mICACCT, "IC0100")

            If msAccpacICVersion.Trim.Length = 0 Then
                msAccpacICVersion = GetApplicationVersion("IC")
            End If

            Dim clist As Array
            ' This is a string comparison, not a numeric one: "61A" >= "56A" is true and "55A" is
            ' false. Only the newer layout gets the longer list, with two extra empty slots.
            If msAccpacICVersion >= "56A" Then
                clist = CreateAccpacCmpList(11)
                clist(9) = Nothing
                clist(10) = Nothing
            Else
                clist = CreateAccpacCmpList(9)
            End If
            ' Only slot 0 (unit view) and slot 5 (account view) are filled; the rest must stay
            ' Nothing.
            clist(0) = mICUNIT
            clist(1) = Nothing ' UOMCONV
            clist(2) = Nothing ' UNITPRICE
            clist(3) = Nothing ' UOMSTD
            clist(4) = Nothing
            clist(5) = mICACCT
            clist(6) = Nothing
            clist(7) = Nothing
            clist(8) = Nothing
            mICITEM.Compose(clist)

            Dim bCreateReceiptHeader As Boolean = False
            Dim bCreateReceiptDetail As Boolean = False
            Dim bCreateReceiptError As Boolean = False

            ' sRefid keeps refId from "USERID:" onward, and originator is the text before it minus
            ' one separator character; "ABC|USERID:joe" gives ri=4, sRefid "USERID:joe" and
            ' originator "ABC". When the marker starts at position 0, the fixed originator is
            ' used.
            Dim ri As Integer = refId.IndexOf("USERID:")
            Dim sRefid As String = refId.Substring(ri)

            Dim originator As String
            If ri > 0 Then ' Save original userid for commit date
                originator = refId.Substring(0, ri - 1)
            Else
                originator = "SBMTRANSFER"
            End If

            ' option to transfer from inventory from Sales Master
            If reverse = False AndAlso MIConfigManager.GetOptionXML("SAESalesTransfer") = "1" Then

                ' create receipt
                CreateSBMVendor()
                ' CreateSBMVendor reports failures through errTable, and this check stops the
                ' transfer before any transaction is opened.
                If errTable.Rows.Count > 0 Then Exit Try
                ' The header, every detail and the final header insert all share this transaction,
                ' so one failed detail discards the whole receipt.
                dbCmpLnk.TransactionBegin()

                If CreateICReceiptHeader(transDate, sRefid, originator, reverse) Then

                    For Each row As DataRow In procTable.Rows
                        If row("qty") <> 0D Then
                            Dim itemId() As String = {SplitItemRef(CStr(row("sales")), 1)}
                            Dim status0 As String = MIUtils.MessageReplace(rmLocal, "creatingReceiptForTransfer", itemId)
                            Dim pct As Double = (row0 / procTable.Rows.Count) * 100
                            status.UpdateStatus(status0, pct)

                            ' Check sales cost code 5805
                            If reverse = False AndAlso row("cost") < 0D Then
                                ' This path runs only when not reversing, so negative cost is
                                ' always rejected here. The rejection does not set the error flag,
                                ' so the other rows can still commit.
                                status0 = MIUtils.MessageReplace(rmLocal, "saeNegativeItemCost", itemId)
                                InsertErrRow(errTable, 0, "", status0, 0)
                                row("qty") = 0D
                            Else

                                Dim mainITEMID As String = SplitItemRef(row("sales"), 0)

                                ' Quantity and cost are sent as absolute values, so direction
                                ' comes from the reverse flag and not the sign; a qty of -5 is
                                ' posted as 5.
                                If CreateICReceiptDetail(mainITEMID, row("salesLoc"), Math.Abs(row("qty")), Math.Abs(row("cost")), transDate, sRefid, reverse, Nothing) Then
                                    bCreateReceiptDetail = True
                                Else
                                    bCreateReceiptError = True
                                End If

                            End If
                        End If
                        row0 += 1
                        ' Closing the status window aborts the run; clearing the detail flag
                        ' forces the rollback below.
                        If Not status.Visible Then
                            UserAbort()
                            bCreateReceiptDetail = False
                            Exit For
                        End If
                    Next

                    ' The batch commits only if at least one detail succeeded and none failed.
                    If bCreateReceiptDetail And Not bCreateReceiptError Then
                        mICREEH.Fields.FieldByName("STATUS").SetValue(2, True)
                        mICREEH.Insert()
                        dbCmpLnk.TransactionCommit()
                    Else
                        dbCmpLnk.TransactionRollback()
                    End If
                Else
                    dbCmpLnk.TransactionRollback()
                End If

            Else ' create adjustment
                ' Taken for every reversal and whenever the sales-transfer option is not "1".
                dbCmpLnk.TransactionBegin()
                If CreateICAdjustmentHeader(transDate, sRefid, originator) Then
                    For Each row As DataRow In procTable.Rows
                        If row("qty") <> 0D Then

                            Dim itemId() As String = {SplitItemRef(CStr(row("sales")), 1)}
                            Dim status0 As String = MIUtils.MessageReplace(rmLocal, "creatingReceiptForTransfer", itemId)
                            Dim pct As Double = (row0 / procTable.Rows.Count) * 100
                            status.UpdateStatus(status0, pct)

                            ' Check sales cost code 5805
                            If reverse = False AndAlso row("cost") < 0D Then
                                status0 = MIUtils.MessageReplace(rmLocal, "saeNegativeItemCost", itemId)
                                InsertErrRow(errTable, 0, "", status0, 0)
                                row("qty") = 0D
                            Else

                                Dim mainITEMID As String = SplitItemRef(row("sales"), 0)

                                ' Same as the receipt path, except that each detail also carries
                                ' the row's acctId.
                                If CreateICAdjustmentDetail(mainITEMID, row("salesLoc"), Math.Abs(row("qty")), Math.Abs(row("cost")), transDate, sRefid, reverse, row("acctId"), Nothing) Then
                                    bCreateReceiptDetail = True
                                Else
                                    bCreateReceiptError = True
                                End If

                            End If
                        End If
                        row0 += 1
                        If Not status.Visible Then
                            UserAbort()
                            bCreateReceiptDetail = False
                            Exit For
                        End If
                    Next
                    If bCreateReceiptDetail And Not bCreateReceiptError Then
                        mICADEH.Fields.FieldByName("STATUS").SetValue(2, True)
                        mICADEH.Insert()
                        dbCmpLnk.TransactionCommit()
                    Else
                        dbCmpLnk.TransactionRollback()
                    End If
                Else
                    dbCmpLnk.TransactionRollback()
                End If
            End If

        Catch err As Exception
            ReportSAEError(err)
            ' The rollback runs only when a transaction is open, since the exception may come
            ' before TransactionBegin, for example from the view setup or the version check.
            If dbCmpLnk.TransactionGetLevel > 0 Then dbCmpLnk.TransactionRollback()
        Finally
            If bLoggedIn Then LogOff()
            status.Close()
        End Try
        Return errTable

    End Function

End Class
