' CreateICReceiptHeader, which the sales transfers call after CreateSBMVendor and before
' CreateICReceiptDetail, modelled on CreateICAdjustmentHeader.
Partial Public Class MISAEInterface
    Inherits MIAccountingInterface

    ''' <summary>
    ''' Opens the receipt views, starts a new receipt header (IC0590) and fills it: date, the
    ''' description ICReadReceipt looks for ("USERID: originator ENTRY: refVal"), the reference, the
    ''' vendor (SBMVendorName) and the type (1 receipt, 3 return when reverse). False when a view
    ''' cannot be opened or Accpac reports an error.
    ''' </summary>
    Private Function CreateICReceiptHeader(ByVal transDate As DateTime, ByVal refVal As String, ByVal originator As String, ByVal reverse As Boolean) As Boolean
        Dim succeeded As Boolean = False
        Try
            If Not ICOpenReceiptBatch() Then Exit Function

            mICREEH.Init()
            mICREEH.Fields.FieldByName("PROCESSCMD").SetValue(1, False)
            mICREEH.Process()

            mICREEH.Fields.FieldByName("RECPDATE").SetValue(transDate, True)
            mICREEH.Fields.FieldByName("RECPDESC").SetValue("USERID: " & originator & " ENTRY: " & refVal, False)
            mICREEH.Fields.FieldByName("REFERENCE").SetValue(refVal, False)
            mICREEH.Fields.FieldByName("VDCODE").SetValue(SBMVendorName, True)
            mICREEH.Fields.FieldByName("RECPTYPE").SetValue(If(reverse, 3, 1), True)

            succeeded = True
        Catch ex As Exception
            ReportSAEError(ex)
        End Try
        Return succeeded
    End Function

End Class
