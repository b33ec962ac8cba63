Option Strict Off
Option Explicit On
Imports System.Text
Imports System.Data.SqlClient
Imports IxviLor.SharedGlobals
Imports ILoader
Imports MIUIBase
Imports IxviLor.ClientGlobals


Partial Public Class MISAEInterface
    Inherits MIAccountingInterface

    ''' <summary>
    ''' Reads the item by its base part and returns ITEMNO, adding "|" and FMTITEMNO when the two
    ''' differ: ITEMNO "A100" with FMTITEMNO "A-100" gives "A100|A-100". A blank name, a failed
    ''' logon or a missing item returns "".
    ''' </summary>
    Public Overrides Function ParseSalesItemRef(ByVal itemName As String, Optional ByVal displayErrors As Boolean = True) As String
        Dim rv As String = ""
        Dim bLogoff As Boolean = False
        Dim item As Object
        If itemName.Trim.Length > 0 Then
            Try
                If IsLoggedOn = False Then
                    ' bLogoff records that this call opened the session, so it closes only a
                    ' session it started.
                    If Me.LogOn(False, False) = False Then Return ""
                    bLogoff = True
                End If
                item = GetSalesItem(itemName)
                If item Is Nothing Then
                Else
                    'check for transfered item match
                    rv = item.FieldByName("ITEMNO").Value
                    If MICompareEqual(item.FieldByName("ITEMNO").Value, item.FieldByName("FMTITEMNO").Value) = False Then rv &= "|" & item.FieldByName("FMTITEMNO").Value
                End If
            Catch ex As Exception
                ReportSAEError(ex)
            End Try
            ' Runs after the Try because the Catch swallows the exception, so logoff happens
            ' whether or not the lookup failed.
            If bLogoff Then LogOff(False)
        End If
        Return rv
    End Function

    ''' <summary>
    ''' When the manufacturing item is lot or serial tracked, confirms that the ledger item has the
    ''' matching flag. Failures go into errTable, and the errors are shown right away when
    ''' showErrors is set.
    ''' </summary>
    Public Overrides Function CheckSalesItemSLTMode(ByVal sbmItemId As String, ByVal sbmItemTrack As gItemTrack, _
                                          ByVal salesItem As String, Optional ByVal showErrors As Boolean = True) As Boolean
        Dim bLogoff As Boolean = False
        Dim rv As Boolean = True
        Try
            If IsLoggedOn = False Then
                If Me.LogOn(False, False) = False Then Return False
                bLogoff = True
            End If
            If msAccpacICVersion.Trim.Length = 0 Then msAccpacICVersion = GetApplicationVersion("IC")
            ' For versions below "56A" (for example "55A") the check is skipped and rv stays True.
            If msAccpacICVersion < "56A" Then Exit Try
            Dim item As Object = GetSalesItem(salesItem)
            If item Is Nothing Then
                Dim msgData(0) As String
                msgData(0) = DisplayableSalesItem(salesItem)
                Dim msg As String = MIUtils.MessageReplace(rmLocal, "ItemNotFound2", msgData)

                InsertErrRow(errTable, 0, "", msg, 0, "", "", False)
                If showErrors Then MIShowErrors.CheckForErrors(errTable, "", True, False, "")
                rv = False
                Exit Try
            End If
            Dim msgData2(1) As String
            msgData2(0) = sbmItemId
            ' Messages name the manufacturing item id and the base part of the ledger reference.
            msgData2(1) = SplitItemRef(salesItem, 0)
            If sbmItemTrack = gItemTrack.LotTrack Then
                ' With Option Strict Off the LOTITEM field value is treated as a Boolean, and the
                ' same holds for SERIALNO below.
                If Not item.FieldByName("LOTITEM").Value Then
                    InsertErrRow(errTable, 0, "", MIUtils.MessageReplace(rmLocal, "err.SAEMaptoLotItem", msgData2), 0, "", "", False)
                    If showErrors Then MIShowErrors.CheckForErrors(errTable, "", True, False, "")
                    rv = False
                End If
            ElseIf sbmItemTrack = gItemTrack.SerialTrack Then
                If Not item.FieldByName("SERIALNO").Value Then
                    InsertErrRow(errTable, 0, "", MIUtils.MessageReplace(rmLocal, "err.SAEMaptoSerialItem", msgData2), 0, "", "", False)
                    If showErrors Then MIShowErrors.CheckForErrors(errTable, "", True, False, "")
                    rv = False
                End If
            End If
        Catch ex As Exception
            ' An exception is reported, and rv keeps whatever value it had reached, which is
            ' usually True.
            ReportSAEError(ex)
        End Try
        If bLogoff Then LogOff(False)
        Return rv
    End Function


    ''' <summary>
    ''' Opens the IC0310 view, clears it, sets ITEMNO to the base part, and reads the record only if
    ''' Exists is true. Returns the Fields of the shared mICITEM view, or Nothing when the item is
    ''' missing or an error occurs.
    ''' </summary>
    Friend Overrides Function GetSalesItem(ByVal itemName As String) As Object

        'Accpac data object
        Dim item As Object = Nothing

        Try
            ' Open the view

            OpenView(mICITEM, "IC0310", True)

            ' Initialize the view object -- clear all the views fields.
            mICITEM.Init()

            'search for the item
            mICITEM.Fields.FieldByName("ITEMNO").SetValue(SplitItemRef(itemName, 0), False)

            If mICITEM.Exists Then
                'item found
                mICITEM.Read(False)
                item = mICITEM.Fields
            End If

        Catch e As Exception
            ReportSAEError(e)
        End Try

        Return item
    End Function

    Friend Overrides Function GetItemCost(ByVal salesRef As String) As Decimal
        Dim rv As Decimal = 0

        MsgBox("GetItemCost is not yet coded for Sage Accpac ERP")

        Return rv
    End Function


    ''' <summary>
    ''' Posts a stock movement for one item. It checks the cost and the transfer account, reads the
    ''' item, and then either writes a receipt or an adjustment inside a company transaction. It
    ''' returns the shared errTable with any rows added along the way.
    ''' </summary>
    Public Overrides Function TransferItemToSales(ByVal salesItem As String, ByVal quantity As Decimal, ByVal cost As Decimal, _
                                        ByVal transDate As Date, ByVal refId As String, ByVal reverse As Boolean, _
                            ByVal transAcctId As String, ByVal transAcctName As String, _
                            ByRef accountingTxnId As String, ByVal jobId As Object, ByVal jobName As Object, _
                            ByVal salesLoc As Object, Optional ByRef dtslprc As DataTable = Nothing) As DataTable
        Dim bLogoff As Boolean = False
        ' A negative cost on a forward transfer of positive quantity is rejected before logon, so
        ' no session or dialog is opened.
        If cost < 0 AndAlso reverse = False AndAlso quantity > 0 Then
            Dim msgData(0) As String
            msgData(0) = SplitItemRef(salesItem, 1)
            Dim msg As String = MIUtils.MessageReplace(rmLocal, "saeNegativeItemCost", msgData)

            InsertErrRow(errTable, 0, "", msg, 0, "", "", False)
            Return errTable
        End If

        If IsLoggedOn = False Then
            If Me.LogOn(False, False) = False Then Return errTable
            bLogoff = True
        End If
        ' Silent mode skips both the GL account check and the progress dialog.
        If silent = False Then CheckMatchingGLAccounts(transAcctId, transAcctName, Me)
        Dim dlg As MIConnectStatus = Nothing
        If silent = False Then
            dlg = New MIConnectStatus(InterfaceDisplayName)
            dlg.Show()
            dlg.UpdateStatus(rmLocal.GetString("status.TransferringToSales"), 0)
        End If
        Try


            ' Exit Try goes straight to Finally, which disposes the dialog and logs off.
            If CheckAccountExists(transAcctId, transAcctName) = False Then
                ' Insert error row.
                Dim msgTrans(0) As String
                msgTrans(0) = transAcctId
                Dim msg As String = MIUtils.MessageReplace(rmLocal, "TransAccountMissing", msgTrans)
                InsertErrRow(errTable, 1, "", msg, 0, "", "", False)
                Exit Try
            End If

            'In AccPac the lot ticket and grade are not part of the item but may be known at receipt time
            'in AccPac the receipt is entered for the part with lot fields for that level of part growth
            'if they do not want to enter details on each lot then the complete the lot fields only defining
            'a single lot.  They can then come back and edit inventory to split the lots later.

            ' Open the view
            OpenView(mICITEM, "IC0310", True)
            OpenView(mICUNIT, "IC0750", True)
            OpenView(mICACCT, "IC0100", True)

            Dim cmpList As Array
            If msAccpacICVersion.Trim.Length = 0 Then msAccpacICVersion = GetApplicationVersion("IC")
            ' Version 56A and later need eleven compose slots instead of nine. Positions follow
            ' the order in which IC0310 takes its composed views, with the unit view at 0 and the
            ' account view at 5.
            If msAccpacICVersion >= "56A" Then
                cmpList = CreateAccpacCmpList(11)
                cmpList(9) = Nothing
                cmpList(10) = Nothing
            Else
                cmpList = CreateAccpacCmpList(9)
            End If
            cmpList(0) = mICUNIT
            cmpList(1) = Nothing
            cmpList(2) = Nothing
            cmpList(3) = Nothing 'skip
            cmpList(4) = Nothing 'skip
            cmpList(5) = mICACCT
            cmpList(6) = Nothing ' skip
            cmpList(7) = Nothing
            cmpList(8) = Nothing 'skip
            mICITEM.Compose(cmpList)

            Dim baseItem As String = SplitItemRef(salesItem, 0)

            'search for the item
            If Not ReadSalesItem(baseItem) Then
                'item no longer exists in ACCPAC
                Dim msgData(0) As String
                msgData(0) = salesItem
                Dim msg As String = MIUtils.MessageReplace(rmLocal, "ItemNotFound2", msgData)

                InsertErrRow(errTable, 1, "", msg, 0, "", "", False)
                Exit Try
            End If

            'set the reference based on userid and progid, later maybe pass invoice # as reference
            Dim UserIdPos As Integer = refId.IndexOf("USERID:")
            Dim refVal As String = If(UserIdPos >= 0, refId.Substring(UserIdPos), refId)
            Dim progId As String
            If UserIdPos > 0 Then
                progId = refId.Substring(0, UserIdPos - 1)
            Else
                progId = "SBMTRANSFER"
            End If
            ' A negative quantity is made positive and the direction is flipped unless a range
            ' transfer is under way. For example, -5 with reverse False becomes 5 with reverse
            ' True.
            If quantity < 0 Then
                quantity = Math.Abs(quantity)
                If InSLTRangeTransfer = False Then reverse = Not reverse
            End If
            ' The receipt path is taken only when the SAESalesTransfer option is "1" and this is
            ' not a 56A-or-later reversal of a lot or serial item. Those reversals, and every
            ' transfer when the option is off, fall through to the adjustment path.
            If Not (reverse AndAlso msAccpacICVersion >= "56A" AndAlso (mICITEM.Fields.FieldByName("SERIALNO").Value OrElse mICITEM.Fields.FieldByName("LOTITEM").Value)) Then
                If MIConfigManager.GetOptionXML("SAESalesTransfer") = "1" Then
                    CreateSBMVendor()
                    ' Any row already in errTable stops the transfer before a transaction opens,
                    ' including rows left by earlier checks.
                    If errTable.Rows.Count Then Exit Try
                    dbCmpLnk.TransactionBegin()
                    If CreateICReceiptHeader(transDate, refVal, progId, reverse) = False Then dbCmpLnk.TransactionRollback() : Exit Try
                    Dim detailOk As Boolean = CreateICReceiptDetail(baseItem, salesLoc, quantity, cost, transDate, refVal, reverse, dtslprc)
                    If detailOk Then 'post it
                        ' STATUS 2 posts the receipt when the header is inserted, and the commit
                        ' then makes the header and detail permanent together.
                        mICREEH.Fields.FieldByName("STATUS").SetValue(2, True) 'post
                        mICREEH.Insert()
                        dbCmpLnk.TransactionCommit()
                    Else
                        dbCmpLnk.TransactionRollback()
                    End If
                    ' Leaving the Try here keeps the adjustment path below from also running for
                    ' the same transfer.
                    Exit Try 'lot/serial item doing transfers done with receipts and 'or' issues on reversal(s)
                End If
            End If
            ' Adjustment path: a header is created, then a detail line that charges transAcctId,
            ' and the whole adjustment is posted only if both succeed.
            dbCmpLnk.TransactionBegin()

            Dim ok As Boolean = CreateICAdjustmentHeader(transDate, refVal, progId)
            If ok Then
                'create the adjustment detail
                ok = CreateICAdjustmentDetail(SplitItemRef(salesItem, 0), salesLoc, quantity, cost, transDate, refVal, reverse, transAcctId, dtslprc)
                If ok Then
                    'post it
                    mICADEH.Fields.FieldByName("STATUS").SetValue(2, True) 'post
                    mICADEH.Insert()
                    dbCmpLnk.TransactionCommit()
                Else
                    dbCmpLnk.TransactionRollback()
                End If
            Else
                dbCmpLnk.TransactionRollback()
            End If
        Catch e As Exception
            ReportSAEError(e)

            ' The rollback is guarded by the transaction level, so exceptions raised before
            ' TransactionBegin do not attempt one.
            If dbCmpLnk.TransactionGetLevel > 0 Then dbCmpLnk.TransactionRollback()
        Finally
            ' Finally runs on every exit from the Try, including each Exit Try, so the dialog is
            ' always closed and a session this call opened is logged off.
            dlg?.Dispose()
            If bLogoff Then LogOff(False)
        End Try

        ' Callers inspect the returned table. It holds every error row added by the paths above,
        ' with severity 1 for account and item failures.
        Return errTable
    End Function

End Class
