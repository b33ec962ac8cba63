Imports IxviLor.ClientGlobals

Partial Public Class MISAEInterface
    Inherits MIAccountingInterface

    ''' <summary>
    ''' Adds one lot history record for the lot ID and expiry date in drSLPRC, at location loc,
    ''' for recqty units.
    ''' </summary>
    Private Sub PostLT(ByRef drSLPRC As DataRow, ByVal typ As Integer, ByVal cst As Decimal, ByVal loc As String, ByVal recqty As Decimal)
        Try
            If mLTHIST Is Nothing Then
                OpenView(mLTHIST, "LT0002", True)
            End If

            ' The view is shared across calls, so Init clears the values left over from the
            ' previous insert.
            mLTHIST.Init()
            mLTHIST.Fields.FieldByName("ITEMNUM").SetValue(mICITEM.Fields.FieldByName("ITEMNO").Value, True)
            mLTHIST.Fields.FieldByName("LOTNUM").SetValue(drSLPRC!lotId, True)
            mLTHIST.Fields.FieldByName("LOCATION").SetValue(loc, True)
            ' typ 8 selects one activity status and any other typ selects the other.
            If typ = 8 Then
                mLTHIST.Fields.FieldByName("ACTSTATUS").SetValue(130, True)
            Else
                mLTHIST.Fields.FieldByName("ACTSTATUS").SetValue(140, True)
            End If
            mLTHIST.Fields.FieldByName("ACTQ").SetValue(recqty, True)
            ' ACTCOST holds the extended cost, for example a unit cost of 2.50 times 4 units
            ' gives 10.00.
            mLTHIST.Fields.FieldByName("ACTCOST").SetValue(cst * recqty, True)
            mLTHIST.Fields.FieldByName("MODULE").SetValue("IXVILOR", True)
            mLTHIST.Fields.FieldByName("SPOILDATE").SetValue(SetAccpacSLTExpiryDate(drSLPRC!expireDate), True)
            mLTHIST.Insert()
        Catch ex As Exception
            ReportSAEError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Creates a new serial record or updates the existing one, using drSLPRC's lot ID as the
    ''' serial number.
    ''' </summary>
    Private Sub PostSN(ByRef drSLPRC As DataRow, ByVal tranDt As DateTime, ByVal typ As Integer, ByVal cst As Decimal, _
            ByVal loc As String, ByVal recqty As Decimal)
        Try
            Dim exists As Boolean
            Dim v As Array
            Dim msg As String
            Dim lst() As String

            ' mSNUMBER alone guards the setup, because all three views are opened together in
            ' this block.
            If mSNUMBER Is Nothing Then
                v = CreateAccpacCmpList(1)
                OpenView(mSNUMBER, "SN0001", True)
                OpenView(mSNHIST, "SN0004", True)
                OpenView(mSNOPT, "SN0003", True)
                ' The one-slot array v is reused to compose each view with the other, so the
                ' history view follows the serial view.
                v(0) = mSNHIST
                mSNUMBER.Compose(v)
                v(0) = mSNUMBER
                mSNHIST.Compose(v)
                mSNOPT.Init()
                mSNOPT.Read(False)
                mSNLotNumLen = mSNOPT.Fields.FieldByName("MASKLEN").Value
                mSNMask = mSNOPT.Fields.FieldByName("MASKEG").Value
            End If

            'Make sure serial numbers that are being imported aren't longer than the allowed length
            If CStr(drSLPRC!lotId).Trim.Length > mSNLotNumLen Then
                ' The trimmed length is compared, so with a limit of 10 a 12-character ID is
                ' logged to errTable and the method returns before any view is touched.
                ReDim lst(0)
                lst(0) = drSLPRC!lotId
                msg = MIUtils.MessageReplace(rmLocal, "SerialNumberTooLong", lst)
                InsertErrRow(errTable, 1, "", msg, 0, "", "", False)
                Exit Sub
            End If

            mSNHIST.Init()
            mSNUMBER.Init()
            mSNUMBER.Fields.FieldByName("ITEMNUM").SetValue(mICITEM.Fields.FieldByName("ITEMNO").Value, True)
            mSNUMBER.Fields.FieldByName("SERIALNUM").SetValue(drSLPRC!lotId, True)
            ' Exists checks the item and serial key just set. Reading the stored record first
            ' means fields not assigned below keep their stored values, and exists later
            ' chooses Update over Insert.
            exists = CBool(mSNUMBER.Exists)
            If exists Then
                mSNUMBER.Read(False)
            End If
            mSNUMBER.Fields.FieldByName("CATEGORY").SetValue(mICITEM.Fields.FieldByName("CATEGORY").Value, True)
            mSNUMBER.Fields.FieldByName("TRANSDATE").SetValue(tranDt, False)
            mSNUMBER.Fields.FieldByName("ITEMNUMF").SetValue(mICITEM.Fields.FieldByName("FMTITEMNO").Value, True)
            mSNUMBER.Fields.FieldByName("LOCATION").SetValue(loc, True)
            mSNUMBER.Fields.FieldByName("STOCKDATE").SetValue(tranDt, True)
            mSNUMBER.Fields.FieldByName("SERIALNUMF").SetValue(ApplyMask(drSLPRC!lotId, mSNMask), True)
            mSNUMBER.Fields.FieldByName("EXPIRYDATE").SetValue(SetAccpacSLTExpiryDate(drSLPRC!expireDate), True)
            ' Quantity sign and typ together choose the pair: positive with typ 8 or negative
            ' with other typ gives 40/120, while the other two cases give 10/130.
            If recqty > 0 Then
                If typ = 8 Then
                    mSNUMBER.Fields.FieldByName("STATUS").SetValue(40, True)
                    mSNUMBER.Fields.FieldByName("TRANSTYPE").SetValue(120, True)
                Else
                    mSNUMBER.Fields.FieldByName("STATUS").SetValue(10, True)
                    mSNUMBER.Fields.FieldByName("TRANSTYPE").SetValue(130, True)
                End If
            Else
                If typ = 8 Then
                    mSNUMBER.Fields.FieldByName("STATUS").SetValue(10, True)
                    mSNUMBER.Fields.FieldByName("TRANSTYPE").SetValue(130, True)
                Else
                    mSNUMBER.Fields.FieldByName("STATUS").SetValue(40, True)
                    mSNUMBER.Fields.FieldByName("TRANSTYPE").SetValue(120, True)
                End If
            End If
            ' COST is the unit cost cst, whereas PostLT stores cst multiplied by quantity.
            mSNUMBER.Fields.FieldByName("COST").SetValue(cst, True)
            mSNUMBER.Fields.FieldByName("MODULE").SetValue("IXVILOR", True)
            mSNUMBER.Fields.FieldByName("MAKEHIST").SetValue(1, True)
            If exists Then
                mSNUMBER.Update()
            Else
                mSNUMBER.Insert()
            End If
        Catch ex As Exception
            ' An exception stops the remaining steps of this call, including the Insert or
            ' Update.
            ReportSAEError(ex)
        End Try
    End Sub
End Class
