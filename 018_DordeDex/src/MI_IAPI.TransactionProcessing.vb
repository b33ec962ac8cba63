Imports IxviLor.Client.MISourceComponent
Imports IxviLor.ClientGlobals
Imports IxviLor.TblDefManager

Partial Public Class MI_IAPI

#Region " Class Member Declarations "

#End Region

#Region "DoDirectItemTransfer"

  ''' <summary>
  ''' Posts one direct stock transfer through the MIXCHK row in process mode. It returns HasErrors
  ''' on any failure, or one of the Completed values from CheckTransactionResults, telling the
  ''' caller whether bins or serial/lot numbers still need assigning.
  ''' </summary>
  Private Function DoDirectItemTransfer(ByVal itemNo As String, ByVal bomRev As String, ByVal qty As Decimal, ByVal location As String, _
                                        ByVal transDate As Date, ByVal type As gTransTypes, Optional ByVal toLocation As String = Nothing, _
                                        Optional ByVal reverse As Boolean = False, Optional ByVal comment As String = Nothing, _
                                        Optional ByVal autobuildOverride As gAutoBuild = gAutoBuild.AS_SET, Optional ByVal jobNo As String = Nothing, _
                                        Optional ByVal binNo As String = Nothing, Optional ByVal slInfoList As List(Of SLTInfo) = Nothing, _
                                        Optional ByVal toBinNo As String = Nothing) As TransactionResult
    ' Cleared first so messages from an earlier call cannot make the CheckForErrors tests below
    ' fail.
    ClearErrors()

    ' bLoggedOn is True only when this call opened the session itself, so the Finally block logs
    ' off only that session and leaves a caller's existing session open. A failed logon returns
    ' before the Try, so no logoff is attempted.
    Dim bLoggedOn As Boolean = False
    If Not loggedOn Then
      If Not Logon(False) Then
        Return TransactionResult.HasErrors
      End If
      bLoggedOn = True
    End If

    ' A user without the direct-transfer permission always gets an override of NEVER, whatever the
    ' caller passed.
    If Not MIPermissions.CheckPermission(IxviLor.Globals.gPermissions.StockTransDirect) Then
      autobuildOverride = gAutoBuild.NEVER
    End If

    ' Keys are run through the MIXCHK field masks so they match the stored format. Optional keys
    ' are formatted only when supplied, which keeps Nothing as Nothing so the matching row fields
    ' are skipped below.
    itemNo = GetFormattedStringFromFieldMask(gTables.MIXCHK, "itemId", itemNo)
    location = GetFormattedStringFromFieldMask(gTables.MIXCHK, "locId", location)
    If binNo IsNot Nothing Then
      binNo = GetFormattedStringFromFieldMask(gTables.MIXCHK, "binId", binNo)
    End If
    If toLocation IsNot Nothing Then
      toLocation = GetFormattedStringFromFieldMask(gTables.MIXCHK, "xVarlocId", toLocation)
    End If
    If bomRev IsNot Nothing Then
      bomRev = GetFormattedStringFromFieldMask(gTables.MIXCHK, "revId", bomRev)
    End If
    If toBinNo IsNot Nothing Then
      toBinNo = GetFormattedStringFromFieldMask(gTables.MIXCHK, "xvarBinId", toBinNo)
    End If

    Try
      ' CheckPermission2 returns a message when access is denied and Nothing when it is allowed;
      ' the message becomes the call's error.
      Dim sPermMessage As String = MIPermissions.CheckPermission2(IxviLor.Globals.gPermissions.performMOAndPTDirectTransfer)
      If sPermMessage IsNot Nothing Then
        AddError(sPermMessage)
        Return TransactionResult.HasErrors
      End If

      ' Validates the serial/lot list, bin and job against the system options and permissions
      ' before the component is touched.
      If AnyOptionsAndPermissionsErrors(slInfoList, binNo, jobNo) Then
        Return TransactionResult.HasErrors
      End If

      ' Must run before srcXCHK is read, because the field may not have been created yet.
      EnsureSrcXCHK()

      Dim src As MISourceComponent = srcXCHK

#Region " MIXCHK - set up "

      ' Only row 0 is used: one transfer is one row.
      With src.DS.Tables(gTables.MIXCHK).Rows(0)
        .Item("itemId") = itemNo
        If bomRev IsNot Nothing Then .Item("revId") = bomRev
        .Item("locId") = location
        If toLocation IsNot Nothing Then .Item("xvarToLoc") = toLocation
        ' The date is stored as an ISO string, not as a Date value.
        .Item("date") = MIGlobalUtils.ConvertToISODateString(transDate)
        If comment IsNot Nothing Then .Item("comment") = comment
        .Item("ovride") = autobuildOverride
        If jobNo IsNot Nothing Then .Item("jobId") = jobNo
        ' Direct mode with the process dbMode posts the transaction, where the Check methods use
        ' preview.
        .Item("mode") = gMIXCHKMode.direct
        .Item("dbMode") = gMIXCHKDBMode.process
        .Item("type") = type
        .Item("inverseDir") = reverse
        .Item("qty") = qty
        If binNo IsNot Nothing Then
          .Item("binId") = binNo
        End If
        If toBinNo IsNot Nothing Then
          .Item("xvarBinId") = toBinNo
        End If

        ' The item and bin are copied into each serial/lot entry before CreateSLPRCFromSLInfo
        ' builds rows from the list, so this order matters.
        FillInItemID(slInfoList, itemNo)
        FillInBinID(slInfoList, binNo, itemNo)
        CreateSLPRCFromSLInfo(src, slInfoList)
        ' Every component step follows the same pattern: copy the component's error table into
        ' this object's errors, then stop at the first stage that failed.
        ConvertErrors(src.ErrorTable)
        If CheckForErrors() Then Return TransactionResult.HasErrors

        ' Unlike the MO and WO paths, there is no earlier flush on a key field; the whole row is
        ' sent once with a Nothing key.
        src.FlushDT(gTables.MIXCHK, Nothing, src.DS.Tables(gTables.MIXCHK).Rows(0))
        ConvertErrors(src.ErrorTable)
        If CheckForErrors() Then Return TransactionResult.HasErrors

        ' Runs the table on the component and waits for it to finish, under this caption.
        ProcessTableAndWait(src, gTables.MIXCHK, "Do Direct Item Transfer", 100)
        ConvertErrors(src.ErrorTable)
        If CheckForErrors() Then Return TransactionResult.HasErrors
        With src.DS.Tables(gTables.MIXCHK).Rows(0)

          ' A direct transfer writes one log entry, so the same "entry" value serves as both the
          ' first and last entry of the range.
          LastTransLogInfo.SetInfo(ConvertToInteger(.Item("entry")), ConvertToInteger(.Item("entry")), transDate, Nothing)

          ' Reads the bin and serial/lot counts from the processed row.
          Return CheckTransactionResults(src.DS.Tables(gTables.MIXCHK).Rows(0))
        End With
      End With
#End Region

    Catch ex As Exception
      ' Exceptions never leave the method; they become an error message. Finally still logs off on
      ' every path, including the early Returns inside the Try.
      AddError(ex.Message)
      Return TransactionResult.HasErrors
    Finally
      If bLoggedOn Then
        DoLogoff()
      End If
    End Try
  End Function

#End Region

  ''' <summary>
  ''' Chooses the result from the row's bincnt and sltcnt. The combined case is tested first so it
  ''' wins: bincnt=2, sltcnt=3 gives CompletedNeedsBinAndSL, bincnt=2, sltcnt=0 gives
  ''' CompletedNeedsBinAssign, and both 0 gives Completed.
  ''' </summary>
  Private Function CheckTransactionResults(ByVal dr As DataRow) As TransactionResult

    Dim bHasBins As Boolean = False, bHasSL As Boolean = False
    If ConvertToInteger(dr("bincnt")) > 0 Then bHasBins = True
    If ConvertToInteger(dr("sltcnt")) > 0 Then bHasSL = True
    If bHasBins AndAlso bHasSL Then Return TransactionResult.CompletedNeedsBinAndSL
    If bHasBins Then Return TransactionResult.CompletedNeedsBinAssign
    If bHasSL Then Return TransactionResult.CompletedNeedsSLAssign
    Return TransactionResult.Completed

  End Function

#Region " CheckMOTransactionRequirements "

  ''' <summary>
  ''' Previews an MO transaction for today's date, in preview dbMode, and returns the items that
  ''' ProcessPreviewResults builds. It returns Nothing on any error. A moLine below 0, the default
  ''' -1, skips line lookup and works at order level.
  ''' </summary>
  Private Function CheckMOTransactionRequirements(ByVal mfgOrderId As String, ByVal qty As Decimal, ByVal transType As gMIXMOPCTypes, Optional ByVal reverse As Boolean = False, Optional ByVal autobuildOverride As Autobuild = Autobuild.AsSet, Optional moLine As Integer = -1, Optional ByVal binNo As String = Nothing) As List(Of ItemInfo)

    ClearErrors()

    Dim bLoggedOn As Boolean = False
    If Not loggedOn Then
      If Not Logon(False) Then
        Return Nothing
      End If
      bLoggedOn = True
    End If

    mfgOrderId = GetFormattedStringFromFieldMask(gTables.MIXMOPC, "mohId", mfgOrderId)

    Try

      ' Like CheckPermission2, CheckLicense2 returns a message only when the check fails.
      Dim msg As String = MIPermissions.CheckLicense2(gLicenseFeature.SalesOrderEntry)
      If msg IsNot Nothing Then
        AddError(msg)
        Return Nothing
      End If

      EnsureSrcXMOPC()

      Dim src As MISourceComponent = srcXMOPC

      ' Tested after EnsureSrcXMOPC, so the component exists even when this gate rejects the call.
      If transType = gMIXMOPCTypes.TRANSFER_TO_SALES AndAlso Not bCanTransferToSales Then
        AddError(noTransferToSalesMessage)
        Return Nothing
      End If

      ' Rejection, pre-produce and sales-transfer types need the MO rejections permission; every
      ' other type needs the plain ProcessMO permission.
      Select Case transType
        Case gMIXMOPCTypes.deliverToSalesOrder, gMIXMOPCTypes.problemRejectMaterial, _
          gMIXMOPCTypes.preProduceMaterialIssue, gMIXMOPCTypes.preProduceRejectMaterial, gMIXMOPCTypes.TRANSFER_TO_SALES
          msg = MIPermissions.CheckPermission2(IxviLor.Globals.gPermissions.MOComplete)
        Case Else
          msg = MIPermissions.CheckPermission2(IxviLor.Globals.gPermissions.MOStart)
      End Select
      If msg IsNot Nothing Then
        AddError(msg)
        Return Nothing
      End If

      ' ReadOne takes the key values as an array, here just the formatted order id.
      Dim ary(0) As String
      ary(0) = mfgOrderId
      src.ReadOne(gTables.MIMOH, ary)
      ConvertErrors(src.ErrorTable)
      If CheckForErrors() Then Return Nothing

      ' An empty header table after the read means the order does not exist; ReadOne itself
      ' reports no error for this.
      If src.DS.Tables(gTables.MIMOH).Rows.Count = 0 Then
        AddError("Mfg. Order " & mfgOrderId & " not found!")
        Return Nothing
      End If

      With src.DS.Tables(gTables.MIXMOPC).Rows(0)

        ' Converts the caller's line number into the momdId stored on the transaction. The first
        ' MIMOMD row with a matching lineNbr wins. For example, moLine 3 found on a row with
        ' momdId 17 writes momdId=17 and lineNbr=3.
        If moLine >= 0 Then
          Dim iLine As Integer = -1
          Dim dr As DataRow = Nothing
          For Each dr In src.DS.Tables(gTables.MIMOMD).Rows
            If ConvertToInteger(dr.Item("lineNbr")) = moLine Then
              iLine = ConvertToInteger(dr.Item("momdId"))
              Exit For
            End If
          Next

          ' iLine stays -1 only when no row matched. When a row did match, Exit For leaves dr
          ' pointing at it, which the dType test below relies on.
          If iLine = -1 Then
            AddError("Line " & moLine.ToString & " for Mfg. Order " & mfgOrderId & " not found!")
            Return Nothing
          End If
          ' Lines with dType 1 are rejected with the comment-line message.
          If ConvertToInteger(dr("dType")) = 1 Then
            AddError("Line " & moLine.ToString & " for Mfg. Order " & mfgOrderId & " is a comment line.  Transaction not allowed!")
            Return Nothing
          End If

          .Item("momdId") = iLine
          .Item("lineNbr") = moLine
        End If

        .Item("type") = transType
        .Item("mohId") = mfgOrderId

        ' The row is flushed on mohId right after type and order id are set, before the remaining
        ' fields. The other fields are filled and flushed only after this keyed flush succeeds.
        src.FlushDT(gTables.MIXMOPC, "mohId", src.DS.Tables(gTables.MIXMOPC).Rows(0))
        ConvertErrors(src.ErrorTable)
        If CheckForErrors() Then Return Nothing

        ' Previews always use today's date; the posting methods use the caller's transDate
        ' instead.
        .Item("date") = MIGlobalUtils.ConvertToISODateString(Date.Today)
        .Item("ovride") = autobuildOverride
        .Item("mode") = gMIXMOPCMode.PROCESS
        .Item("dbMode") = gMIXCHKDBMode.preview
        .Item("inverseDir") = reverse
        .Item("qty") = qty

        If binNo IsNot Nothing Then
          .Item("binId") = binNo
        End If

        src.FlushDT(gTables.MIXMOPC, Nothing, src.DS.Tables(gTables.MIXMOPC).Rows(0))
        ConvertErrors(src.ErrorTable)
        If CheckForErrors() Then Return Nothing
      End With

      ProcessTableAndWait(src, gTables.MIXMOPC, "Check MO Transaction Requirements", 100)
      ConvertErrors(src.ErrorTable)
      If CheckForErrors() Then Return Nothing

      ' Builds the returned item list from the preview output on the component.
      Return ProcessPreviewResults(src)


    Catch ex As Exception
      AddError(ex.Message)
      Return Nothing
    Finally
      If bLoggedOn Then
        DoLogoff()
      End If
    End Try
  End Function

#End Region

#Region " CheckWOTransactionRequirements "

  ''' <summary>
  ''' WO counterpart of CheckMOTransactionRequirements: resolves a WO line to its wodId, previews
  ''' for today and returns the item list, or Nothing on error.
  ''' </summary>
  Private Function CheckWOTransactionRequirements(ByVal workOrderId As String, ByVal workOrderLine As Integer, ByVal qty As Decimal, ByVal transType As gTransTypes, Optional ByVal reverse As Boolean = False, Optional ByVal autobuildOverride As Autobuild = Autobuild.AsSet, Optional ByVal binNo As String = Nothing) As List(Of ItemInfo)

    If transType = gTransTypes.deliverToSalesOrder AndAlso Not bCanTransferToSales Then
      AddError(noTransferToSalesMessage)
      Return Nothing
    End If

    workOrderId = GetFormattedStringFromFieldMask(gTables.MIXWOPC, "wohId", workOrderId)

    ClearErrors()

    Dim bLoggedOn As Boolean = False
    If Not loggedOn Then
      If Not Logon(False) Then
        Return Nothing
      End If
      bLoggedOn = True
    End If

    Try
      Dim msg As String = Nothing
      ' Only the listed types are checked. Any other type leaves msg as Nothing and goes ahead
      ' without a permission test.
      Select Case transType
        Case gTransTypes.item_Used_by_NS_WO, gTransTypes.item_used_by_WO, gTransTypes.xfer_MO_WO
          msg = MIPermissions.CheckPermission2(IxviLor.Globals.gPermissions.WOStart)
        Case gTransTypes.item_completed_by_WO, gTransTypes.deliver_to_prior_WO, gTransTypes.deliverToSalesOrder
          msg = MIPermissions.CheckPermission2(IxviLor.Globals.gPermissions.WOComplete)
      End Select

      If msg IsNot Nothing Then
        AddError(msg)
        Return Nothing
      End If

      EnsureSrcXMOPC()

      Dim src As MISourceComponent = srcXMOPC

      With src.DS.Tables(gTables.MIXWOPC).Rows(0)

        .Item("type") = transType
        .Item("wohId") = workOrderId

        ' Here the key flush on wohId happens before the header read, the reverse of the MO
        ' preview order.
        src.FlushDT(gTables.MIXWOPC, "wohId", src.DS.Tables(gTables.MIXWOPC).Rows(0))
        ConvertErrors(src.ErrorTable)
        If CheckForErrors() Then Return Nothing

        Dim ary(0) As String
        ary(0) = workOrderId
        src.ReadOne(gTables.MIWOH, ary)
        ConvertErrors(src.ErrorTable)
        If CheckForErrors() Then Return Nothing

        If src.DS.Tables(gTables.MIWOH).Rows.Count = 0 Then
          AddError("Work Order " & workOrderId & " not found!")
          Return Nothing
        End If

        Dim sMoId As String = Nothing, sPartId As String = Nothing
        Dim iWODID As Integer = -1
        ' The first WOD row whose lineNbr matches supplies wodId. A non-null mohId marks the line
        ' as tied to an MO and fills sMoId; otherwise the line's partId fills sPartId.
        For Each dr As DataRow In src.DS.Tables(gTables.MIWOD).Rows
          If ConvertToInteger(dr.Item("lineNbr")) = workOrderLine Then
            iWODID = ConvertToInteger(dr.Item("wodId"))
            If Not IsDBNull(dr("mohId")) Then
              sMoId = ConvertToString(dr("mohId"))
            Else
              sPartId = ConvertToString(dr("partId"))
            End If
            Exit For
          End If
        Next

        If iWODID = -1 Then
          AddError("Line " & workOrderLine.ToString & " for Work Order " & workOrderId & " not found!")
          Return Nothing
        End If

        If sPartId Is Nothing AndAlso sMoId Is Nothing Then Return Nothing

        .Item("wodId") = iWODID

        ' A second keyed flush, on wodId, runs before the line number and remaining fields are
        ' written.
        src.FlushDT(gTables.MIXWOPC, "wodId", src.DS.Tables(gTables.MIXWOPC).Rows(0))
        ConvertErrors(src.ErrorTable)
        If CheckForErrors() Then Return Nothing

        .Item("lineNbr") = workOrderLine

        .Item("date") = MIGlobalUtils.ConvertToISODateString(Date.Today)
        .Item("ovride") = autobuildOverride
        .Item("mode") = gMIXMOPCMode.WO_PROCESS
        .Item("dbMode") = gMIXCHKDBMode.preview
        .Item("inverseDir") = reverse
        .Item("qty") = qty

        If binNo IsNot Nothing Then
          .Item("binId") = binNo
        End If

        src.FlushDT(gTables.MIXWOPC, Nothing, src.DS.Tables(gTables.MIXWOPC).Rows(0))
        ConvertErrors(src.ErrorTable)
        If CheckForErrors() Then Return Nothing
      End With

      ' Runs the preview on the MIXWOPC table and waits for it to finish.
      ProcessTableAndWait(src, gTables.MIXWOPC, "Check WO Transaction Requirements", 100)
      ConvertErrors(src.ErrorTable)
      If CheckForErrors() Then Return Nothing

      Return ProcessPreviewResults(src)

    Catch ex As Exception
      AddError(ex.Message)
      Return Nothing
    Finally
      If bLoggedOn Then
        DoLogoff()
      End If
    End Try

  End Function

#End Region

#Region " ProcessMO "

  ''' <summary>
  ''' Posts an order-level MO transaction in process mode with the caller's date. On success it
  ''' records the entry range in LastTransLogInfo and returns the bin/serial-lot result.
  ''' </summary>
  Private Function ProcessMO(ByVal mfgOrderId As String, ByVal qty As Decimal, ByVal transDate As Date, ByVal type As gMIXMOPCTypes, _
                             Optional ByVal reverse As Boolean = False, _
                             Optional ByVal comment As String = Nothing, _
                             Optional ByVal autobuildOverride As Autobuild = Autobuild.AsSet, _
                             Optional ByVal slInfoList As List(Of SLTInfo) = Nothing, _
                             Optional ByVal binNo As String = Nothing) As TransactionResult


    ClearErrors()

    Dim bLoggedOn As Boolean = False
    If Not loggedOn Then
      If Not Logon(False) Then
        Return TransactionResult.HasErrors
      End If
      bLoggedOn = True
    End If

    ' Without the direct-transfer permission the override is forced to Autobuild.Never.
    If Not MIPermissions.CheckPermission(IxviLor.Globals.gPermissions.StockTransDirect) Then
      autobuildOverride = Autobuild.Never
    End If

    mfgOrderId = GetFormattedStringFromFieldMask(gTables.MIXMOPC, "mohId", mfgOrderId)

    ' The result is held in ret so a single Return follows the Finally block; the early Returns
    ' inside the Try still run Finally first.
    Dim ret As TransactionResult
    Try
      Dim msg As String = MIPermissions.CheckLicense2(gLicenseFeature.SalesOrderEntry)
      If msg IsNot Nothing Then
        AddError(msg)
        Return TransactionResult.HasErrors
      End If

      If type = gMIXMOPCTypes.deliverToSalesOrder OrElse type = gMIXMOPCTypes.TRANSFER_TO_SALES Then
        msg = MIPermissions.CheckPermission2(IxviLor.Globals.gPermissions.MOComplete)
      Else
        msg = MIPermissions.CheckPermission2(IxviLor.Globals.gPermissions.MOStart)
      End If
      If msg IsNot Nothing Then
        AddError(msg)
        Return TransactionResult.HasErrors
      End If

      If AnyOptionsAndPermissionsErrors(slInfoList, binNo, Nothing) Then Return TransactionResult.HasErrors

      ' Both components are created, though only srcXMOPC is used in this method.
      EnsureSrcXMOPC()
      EnsureSrcXCHK()

      Dim srcMO As MISourceComponent = srcXMOPC

      With srcMO.DS.Tables(gTables.MIXMOPC).Rows(0)
        .Item("type") = type
        .Item("mohId") = mfgOrderId

        srcMO.FlushDT(gTables.MIXMOPC, "mohId", srcMO.DS.Tables(gTables.MIXMOPC).Rows(0))
        ConvertErrors(srcMO.ErrorTable)
        If CheckForErrors() Then Return TransactionResult.HasErrors

        .Item("date") = MIGlobalUtils.ConvertToISODateString(transDate)
        If comment IsNot Nothing Then
          .Item("comment") = comment
        End If
        .Item("ovride") = autobuildOverride
        .Item("mode") = gMIXMOPCMode.PROCESS
        .Item("dbMode") = gMIXCHKDBMode.process
        .Item("inverseDir") = reverse
        .Item("qty") = qty

        If binNo IsNot Nothing Then
          .Item("binId") = binNo
        End If

        ' Serial/lot rows are built before the final flush so they go with the transaction. Unlike
        ' the detail path, the item id is not filled into the list here.
        CreateSLPRCFromSLInfo(srcMO, slInfoList)

        srcMO.FlushDT(gTables.MIXMOPC, Nothing, srcMO.DS.Tables(gTables.MIXMOPC).Rows(0))
        ConvertErrors(srcMO.ErrorTable)
        If CheckForErrors() Then Return TransactionResult.HasErrors
      End With

      ProcessTableAndWait(srcMO, gTables.MIXMOPC, "Process MO", 100)
      ConvertErrors(srcMO.ErrorTable)
      If CheckForErrors() Then
        ret = TransactionResult.HasErrors
      Else
        With srcMO.DS.Tables(gTables.MIXMOPC).Rows(0)
          ' An MO transaction can write several log entries, so the range runs from "entry" to
          ' "lastEntry".
          LastTransLogInfo.SetInfo(ConvertToInteger(.Item("entry")), ConvertToInteger(.Item("lastEntry")), transDate, Nothing)
          ret = CheckTransactionResults(srcMO.DS.Tables(gTables.MIXMOPC).Rows(0))
        End With
      End If

    Catch ex As Exception
      AddError(ex.Message)
      ret = TransactionResult.HasErrors
    Finally
      If bLoggedOn Then
        DoLogoff()
      End If
    End Try

    Return ret

  End Function

#End Region

#Region " ProcessMODetail "

  ''' <summary>
  ''' Line-level version of ProcessMO. It validates the order and line, then posts. Serial/lot rows
  ''' are built only for item lines, using the line's part.
  ''' </summary>
  Private Function ProcessMODetail(ByVal mfgOrderId As String, ByVal moLine As Integer, ByVal qty As Decimal, ByVal transDate As Date, ByVal type As gMIXMOPCTypes, _
                                   Optional ByVal reverse As Boolean = False, _
                                   Optional ByVal comment As String = Nothing, _
                                   Optional ByVal autobuildOverride As Autobuild = Autobuild.AsSet, _
                                   Optional ByVal binNo As String = Nothing, _
                                   Optional ByVal slInfoList As List(Of SLTInfo) = Nothing) As TransactionResult


    ClearErrors()

    Dim bLoggedOn As Boolean = False
    If Not loggedOn Then
      If Not Logon(False) Then
        Return TransactionResult.HasErrors
      End If
      bLoggedOn = True
    End If

    ' Same rule as in ProcessMO, written as an inline If.
    autobuildOverride = If(MIPermissions.CheckPermission(IxviLor.Globals.gPermissions.StockTransDirect), autobuildOverride, gAutoBuild.Never)

    mfgOrderId = GetFormattedStringFromFieldMask(gTables.MIXMOPC, "mohId", mfgOrderId)

    Dim ret As TransactionResult
    Try
      Dim msg As String = MIPermissions.CheckLicense2(gLicenseFeature.SalesOrderEntry)
      If msg IsNot Nothing Then
        AddError(msg)
        Return TransactionResult.HasErrors
      End If

      ' Unlike ProcessMO, the permission is always ProcessMO whatever the type.
      msg = MIPermissions.CheckPermission2(IxviLor.Globals.gPermissions.MOStart)
      If msg IsNot Nothing Then
        AddError(msg)
        Return TransactionResult.HasErrors
      End If

      If AnyOptionsAndPermissionsErrors(slInfoList, binNo, Nothing) Then Return TransactionResult.HasErrors

      EnsureSrcXMOPC()
      EnsureSrcXCHK()

      Dim srcMO As MISourceComponent = srcXMOPC

      With srcMO.DS.Tables(gTables.MIXMOPC).Rows(0)
        .Item("type") = type
        .Item("mohId") = mfgOrderId

        srcMO.FlushDT(gTables.MIXMOPC, "mohId", srcMO.DS.Tables(gTables.MIXMOPC).Rows(0))
        ConvertErrors(srcMO.ErrorTable)
        If CheckForErrors() Then Return TransactionResult.HasErrors

        Dim ary(0) As String
        ary(0) = mfgOrderId
        srcMO.ReadOne(gTables.MIMOH, ary)
        ConvertErrors(srcMO.ErrorTable)
        If CheckForErrors() Then Return TransactionResult.HasErrors

        If srcMO.DS.Tables(gTables.MIMOH).Rows.Count = 0 Then
          AddError("Mfg. Order " & mfgOrderId & " not found!")
          Return TransactionResult.HasErrors
        End If

        ' drLine keeps the matched detail row, because its dType, nonItem and partId are needed
        ' after the loop.
        Dim iLine As Integer = -1
        Dim drLine As DataRow = Nothing

        For Each dr As DataRow In srcMO.DS.Tables(gTables.MIMOMD).Rows
          If ConvertToInteger(dr.Item("lineNbr")) = moLine Then
            iLine = ConvertToInteger(dr.Item("momdId"))
            drLine = dr
            Exit For
          End If
        Next

        If iLine = -1 Then
          AddError("Line " & moLine.ToString & " for Mfg. Order " & mfgOrderId & " not found!")
          Return TransactionResult.HasErrors
        End If
        ' Lines with dType 1 are refused with the comment-line message.
        If ConvertToInteger(drLine("dType")) = 1 Then
          AddError("Line " & moLine.ToString & " for Mfg. Order " & mfgOrderId & " is a comment line.  Transaction not allowed!")
          Return TransactionResult.HasErrors
        End If

        .Item("momdId") = iLine
        .Item("lineNbr") = moLine
        .Item("date") = MIGlobalUtils.ConvertToISODateString(transDate)
        If comment IsNot Nothing Then
          .Item("comment") = comment
        End If
        .Item("ovride") = autobuildOverride
        .Item("mode") = gMIXMOPCMode.PROCESS
        .Item("dbMode") = gMIXCHKDBMode.process
        .Item("inverseDir") = reverse
        .Item("qty") = qty
        If binNo IsNot Nothing Then
          .Item("binId") = binNo
        End If

        ' Non-item lines skip serial/lot handling entirely. For item lines, the line's partId is
        ' copied into each serial/lot entry before the rows are built.
        If Not ConvertToBoolean(drLine("nonItem")) Then
          FillInItemID(slInfoList, ConvertToString(drLine("partId")))
          CreateSLPRCFromSLInfo(srcMO, slInfoList)
        End If

        srcMO.FlushDT(gTables.MIXMOPC, Nothing, srcMO.DS.Tables(gTables.MIXMOPC).Rows(0))
        ConvertErrors(srcMO.ErrorTable)
        If CheckForErrors() Then Return TransactionResult.HasErrors
      End With

      ' Runs the posting on the MIXMOPC table and waits for it to finish.
      ProcessTableAndWait(srcMO, gTables.MIXMOPC, "Process MO Detail", 100)
      ConvertErrors(srcMO.ErrorTable)
      If CheckForErrors() Then
        ret = TransactionResult.HasErrors
      Else
        With srcMO.DS.Tables(gTables.MIXMOPC).Rows(0)
          ' Records the entry range from "entry" to "lastEntry" with the caller's transaction
          ' date.
          LastTransLogInfo.SetInfo(ConvertToInteger(.Item("entry")), ConvertToInteger(.Item("lastEntry")), transDate, Nothing)
          ret = CheckTransactionResults(srcMO.DS.Tables(gTables.MIXMOPC).Rows(0))
        End With
      End If

    Catch ex As Exception
      AddError(ex.Message)
      ret = TransactionResult.HasErrors
    Finally
      If bLoggedOn Then
        DoLogoff()
      End If
    End Try
    Return ret

  End Function

#End Region

End Class
