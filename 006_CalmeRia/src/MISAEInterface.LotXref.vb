Imports CalmeRia.MIAccountingInterface
Imports MIUIBase.MIUIBaseFactory
Imports MIUIBase
Imports IxviLor.MIConst
Imports IxviLor
Imports IxviLor.MIAlternateQueries
Imports System.ServiceProcess
Imports IxviLor.NetControlLibrary
Imports IInvoice = CalmeRia.MIAccountingInterface.IInvoice
Imports DesktopIppOAuth2.SimplyBooks.Connection

Partial Public Class MISAEInterface
    Inherits MIAccountingInterface

#Region "Accpac Interface: AP and Purchases"

    Private Function ICReadXlot(ByVal lot As String, ByVal loc As String, ByRef bExists As Boolean) As Boolean
        ICReadXlot = False
        Dim xLotUIDAry As System.Array = CreateAccpacCmpList(1)
        Dim xLotUIDAry2 As System.Array = CreateAccpacCmpList(1)

        Try
            ' Views reopen when never opened or when mTblViewCol lacks the lot view's code.
            If mICXLOT Is Nothing OrElse
                Not mTblViewCol.Contains("IC0810") Then
                OpenView(mICXLOT, "IC0810", True)
                OpenView(mICXLOTO, "IC0812", True)
                OpenView(mICXLHIS, "IC0815", True)
                xLotUIDAry(0) = mICXLOTO
                xLotUIDAry2(0) = mICXLOT
                ' Each view is composed with the other, so both must be open first.
                mICXLOT.Compose(xLotUIDAry)
                mICXLOTO.Compose(xLotUIDAry2)
            End If
            'Init record structures
            mICXLOT.Init()

            mICXLOT.Fields.FieldByName("LOTNUM").SetValue(lot, True)
            ' The caller must have positioned mICITEM on the item beforehand.
            mICXLOT.Fields.FieldByName("ITEMNUM").SetValue(mICITEM.Fields.FieldByName("ITEMNO").Value, True)
            mICXLOT.Fields.FieldByName("LOCATION").SetValue(loc, True)

            ' Exists tests the record keyed by lot, item and location.
            bExists = mICXLOT.Exists
            'populate the Xlot structure with the requested one
            If bExists Then
                mICXLOT.Read(False)
            Else
                mICXLOT.Process()
            End If
            ' Only reached when every step succeeded; on any exception the error is reported and
            ' False is returned.
            ICReadXlot = True

        Catch ex As Exception
            ReportSAEError(ex)
        End Try
    End Function

#End Region

End Class
