#Region "Imports"
Imports IxviLor.ClientGlobals
Imports System.Runtime.InteropServices
Imports System.Data.SqlClient
Imports InfraUltraGridHelper
Imports InfraUltraComboHelper
#End Region
Partial Public Class MISAEInterface
  Inherits MIAccountingInterface

#Region "Specific Transaction Posting"
  Private Function SetSrceCode(ByVal drHD As DataRow, ByVal consol As Integer) As String
    'Src Code:
    '1 - Inventory: purchasing receiving & physical inventory
    '2 - Sales Entry XE, sales & bidding checkout
    '3 - Other Codes: activities from other modules
    '4 - Payroll Entry: job time cards, templates
    '5 - Accounts Payable Entry
    '6 - MO Entry- Direct Lbr: regular PO, receiving, checkout, backflush, charges
    '7 - CI Entry: Cash Spent
    '0 - Closing Entry

    Dim nIndex As Integer
    ' Any non-zero consol skips the type test and always yields index 1.
    If consol = 0 Then
      ' For example, with consol 0, a cash spent transaction gives mGLSrcList(7) and a supplier
      ' bill gives mGLSrcList(4).
      Select Case drHD("type")
                Case gTransTypes.inCashSpent
                    nIndex = 7

                Case gTransTypes.inFinishedPartsInvoice,
                     gTransTypes.inShipping,
                     gTransTypes.inCustomerCredit
                    nIndex = 2

                Case gTransTypes.inChargetoWO,
                     gTransTypes.inWOMatRequirements,
                     gTransTypes.inCheckIssueMat,
                     gTransTypes.inBackflushIssue
                    nIndex = 5

                Case gTransTypes.inBillSupllier
                    nIndex = 4

                Case gTransTypes.PaymentApplied
                    nIndex = 0

                Case gTransTypes.inMatReq,
                     gTransTypes.inIssueMat,
                     gTransTypes.inWOReceipt
                    nIndex = 3

                ' Every type not listed above, including ordinary receiving, falls to index 6.
                Case Else
                    nIndex = 6

            End Select
        Else
            nIndex = 1

        End If

        Return mGLSrcList(nIndex)

    End Function

#End Region



  ' Override this to return False if we don't want to Export the Supplier
  Public Overrides Function CanExportSupplier() As Boolean
    ' Always False, so suppliers are never exported from this interface.
    Return False
  End Function

  Public Overrides Function CheckVendorExists(ByVal vendorNum As String) As Boolean
    Dim bVendExists As Boolean
    Try
            bVendExists = False
            ' The view is opened on every call, so each check starts from a freshly opened view
            ' before Init clears it.
            OpenView(mAPVEN, "AP0015", True)

            mAPVEN.Init()
            mAPVEN.Fields.FieldByName("VENDORID").SetValue(vendorNum, False)
      bVendExists = mAPVEN.Exists

    Catch ex As Exception

            ' After an error is reported the function returns False, so callers cannot tell a
            ' failed lookup from a missing vendor.
            ReportSAEError(ex)

        End Try
    Return bVendExists
  End Function
  Public Overrides ReadOnly Property InvoiceNoMask() As String
        Get
            Return ">CCCCCCCCCCCCCCCCCCCCCC"
        End Get
    End Property

  Public Overrides ReadOnly Property SalesLocMask() As String
        Get
            Return ">CCCCCC"
        End Get
    End Property

#Region "Create Vendors if missing"


  Protected Overrides Function CreateVendor(ByVal vendorName As String) As Boolean
    'Return False so that we return an error (do not add vendor to PMA)
    Dim strtak As String
    Dim mVendName As String

    ' The old integration's vendor name is looked up under SBMVENDORID instead.
    If (vendorName = OLD_INTEGRATION_SBMVENDOR) Then
      mVendName = SBMVENDORID
    Else
      mVendName = vendorName
    End If
    If Not CheckVendorExists(mVendName) Then
      Dim args(0) As String
      args(0) = mVendName
      strtak = IxviLor.ClientGlobals.MIUtils.MessageReplace(rmLocal, "SBMVendorMissing", args)
      ' No vendor is added here; the error row and the False result are the only outcome.
      InsertErrRow(errTable, 1, "", strtak, 0, "", "", False)
      Return False
    Else
      Return True
    End If
  End Function
  Public Overrides Sub CreateVendorFromSupplier(suplId As String)
    'this is used by exports only.
    'make sure we check for the existence of the supplier in AP Vendor

    Dim strtak As String
    ' Same check as CreateVendor, but there is no legacy name mapping and no result, so the error
    ' row is the only signal.
    If Not CheckVendorExists(suplId) Then

      Dim args(0) As String
      args(0) = suplId
      strtak = IxviLor.ClientGlobals.MIUtils.MessageReplace(rmLocal, "SBMVendorMissing", args)
      InsertErrRow(errTable, 1, "", strtak, 0, "", "", False)
    End If
  End Sub

#End Region

End Class
