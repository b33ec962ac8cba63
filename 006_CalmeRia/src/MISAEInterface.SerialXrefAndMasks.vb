Option Strict Off
Option Explicit On
Imports Infragistics.Win.UltraWinGrid
Imports IxviLor.ClientGlobals
Imports CalmeRia.MIAccountingInterface.AccpacAccounts

Partial Public Class MISAEInterface
    Inherits MIAccountingInterface


    Private Function ICReadXserial(ByVal lot As String, ByVal loc As String, ByRef bExists As Boolean) As Boolean
        ICReadXserial = False
        Dim aComposite As Array = CreateAccpacCmpList(1)
        Dim aComposite2 As Array = CreateAccpacCmpList(1)

        Try
            ' The three views are opened together, and the first two are composed with each other
            ' once, so they stay linked for later calls.
            If mICXSER Is Nothing OrElse Not mTblViewCol.Contains("IC0830") Then
                OpenView(mICXSER, "IC0830", True)
                OpenView(mICXSERO, "IC0832", True)
                OpenView(mICXSHIS, "IC0835", True)
                aComposite(0) = mICXSERO
                aComposite2(0) = mICXSER
                mICXSER.Compose(aComposite)
                mICXSERO.Compose(aComposite2)
            End If

            ' Init clears the record before the keys are set, so no values from the previous lot
            ' carry over.
            mICXSER.Init()
            mICXSER.Fields.FieldByName("SERIALNUM").SetValue(lot, True)
            mICXSER.Fields.FieldByName("ITEMNUM").SetValue(mICITEM.Fields.FieldByName("ITEMNO").Value, True)
            bExists = mICXSER.Exists

            ' An existing record is read and a new one is processed. Either way only the location
            ' is set afterwards, and nothing is saved here.
            If bExists Then
                mICXSER.Read(False)
            Else
                mICXSER.Process()
            End If

            mICXSER.Fields.FieldByName("LOCATION").SetValue(loc, True)


            ICReadXserial = True


        Catch ex As System.Exception

            ' On any failure this returns False, and bExists keeps its incoming value if the
            ' failure came before Exists.
            ReportSAEError(ex)

        End Try
    End Function

    Private Function ReadICLotMask() As String
        Dim sMask As String

        sMask = mICITEM.Fields.FieldByName("LMSKSTRUCT").Value
        ' An empty mask is still returned, so callers must check the result. The error row names
        ' the item by its formatted number.
        If sMask.Length <= 0 Then
            Dim compArray(0) As String
            compArray(0) = mICITEM.Fields.FieldByName("FMTITEMNO").Value
            Dim sMsg As String = MIUtils.MessageReplace(rmLocal, "err.NoSAELotMask", compArray)
            InsertErrRow(errTable, 1, String.Empty, sMsg)
        End If

        ReadICLotMask = sMask
    End Function

    Private Function ReadICSerialMask() As String
        Dim sMask As String

        sMask = mICITEM.Fields.FieldByName("SMSKSTRUCT").Value
        ' Same rule as the lot mask.
        If sMask.Length <= 0 Then
            Dim compArray(0) As String
            compArray(0) = mICITEM.Fields.FieldByName("FMTITEMNO").Value
            Dim sMsg As String = MIUtils.MessageReplace(rmLocal, "err.NoSAESerialMask", compArray)
            InsertErrRow(errTable, 1, String.Empty, sMsg)
        End If

        ReadICSerialMask = sMask
    End Function

End Class
