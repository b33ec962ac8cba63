' Lists QuickBooks Online vendors a page at a time for the vendor finder. GetFirst and the Find
' button reset the page to 1, and DoFind turns the search box into one DisplayName LIKE filter.
' requestVendors sends the request only when the interface can refresh the service. The reply
' comes back later through the VendorsRetrieved callback, which refills myTable and clears the
' wait cursor and status. Token changes and service exceptions also arrive through the callback
' and are passed to the shared MIQBOInterface.
Imports System.Reflection

''' <summary>
''' QuickBooks Online vendor finder, modelled on MIQBOCustomerFinder: vendors come a page at a time
''' from the CalvoVan service (GetVendors), which answers through the VendorsRetrieved callback;
''' import and find behave as in the other vendor finders (MIAccountingVendorFinder).
''' </summary>
Public Class MIQBOVendorFinder : Inherits MIAccountingVendorFinder
    Private _currentReturnable As Integer
    Private _currentPage As Integer = 1
    Private WithEvents _callback As New CalvoVanRequestCallback()
    Private _service As CalvoVan.ServiceClient
    Private ReadOnly _qboXfc As MIQBOInterface
    Private _vendorCount As Integer

    ''' <summary>
    ''' Outside design mode this loads the QBORes resources for the UI language and keeps the page
    ''' size at the smaller of MAX_RETURNED and the interface's MaxRecordsReturnable. For example,
    ''' limits of 500 and 1000 would give 500 per page. In design mode _qboXfc stays Nothing.
    ''' </summary>
    Public Sub New(Optional ByVal forFind As Boolean = False)
        MyBase.New(forFind)
        InitializeComponent()
        If Not IxviLor.ClientGlobals.MIUtils.RunningInDesignMode() Then
            Dim a As Assembly = Me.GetType().Assembly
            Dim fiName As String = System.Windows.Forms.Application.CurrentCulture.ThreeLetterISOLanguageName().ToUpper()
            Me.rmLocal = New System.Resources.ResourceManager(a.GetName().Name + ".QBORes" & fiName, a)
            _qboXfc = CType(Me.acctXfc, MIQBOInterface)
            _currentReturnable = Math.Min(MAX_RETURNED, _qboXfc.MaxRecordsReturnable)
        End If
    End Sub

    Protected Overrides Sub GetFirst()
        _currentPage = 1
        requestVendors(New List(Of String))
    End Sub

    Protected Overrides Sub DoFind()
        ' DoFind does not reset _currentPage. btnFind_Click does that first, so a new search
        ' starts on page 1.
        Dim findStr As String = Me.findText.Text.Trim(" "c)
        _qboXfc.SanitizeQBOSearchString(findStr)
        Dim find As New List(Of String)
        ' An empty search, or a findType other than the three below, leaves the filter list empty,
        ' so the request is unfiltered.
        If findStr.Length > 0 Then
            Select Case Me.findType.Value
                Case "StartsWith"
                    find.Add(String.Format("DisplayName LIKE '{0}%'", findStr))
                Case "Contains"
                    find.Add(String.Format("DisplayName LIKE '%{0}%'", findStr))
                Case "EndsWith"
                    find.Add(String.Format("DisplayName LIKE '%{0}'", findStr))
            End Select
        End If
        requestVendors(find)
    End Sub

    Private Sub requestVendors(ByVal filters As List(Of String))
        ' If RefreshService returns False, nothing is sent and the cursor and status are left
        ' unchanged.
        If _qboXfc.RefreshService(_service, _callback) Then
            Me.Cursor = Cursors.WaitCursor
            _qboXfc.ChangeConnectionStatus(Me.rmLocal.GetString("gettingVendorData"), 0)
            ' The last argument is the comparison _currentPage = 1, so it is True only for a
            ' first-page request. The call returns before the data does: the rows arrive in
            ' _callback_VendorsRetrieved.
            _service.GetVendors(New CalvoVan.SQLQueryParams With {.PerPage = _currentReturnable, .Page = _currentPage, .AndFilters = filters}, _currentPage = 1)
        End If
    End Sub

    Protected Overrides Sub btnFind_Click(sender As Object, e As EventArgs)
        _currentPage = 1
        Me.DoFind()
    End Sub

    Private Sub populateDataTable(ByVal vendors As List(Of CalvoVan.QBOVendor))
        ' Clearing first means each page or search replaces the rows rather than adding to them.
        myTable.Clear()
        For Each vend In vendors
            Dim dr As DataRow = myTable.NewRow()
            dr.Item("Name") = vend.DisplayName
            dr.Item("Company") = vend.CompanyName
            dr.Item("Active") = vend.Active
            ' When CurrencyRef or BillAddr is Nothing, those columns keep the row's default
            ' values.
            If vend.CurrencyRef IsNot Nothing Then
                dr.Item("Currency") = vend.CurrencyRef.Name
                dr.Item("CurrencyCode") = vend.CurrencyRef.Value
            End If
            If vend.BillAddr IsNot Nothing Then
                dr.Item("Address1") = vend.BillAddr.Line1
                dr.Item("Address2") = vend.BillAddr.Line2
                dr.Item("Address3") = vend.BillAddr.Line3
                dr.Item("Address4") = vend.BillAddr.Line4
                dr.Item("City") = vend.BillAddr.City
                dr.Item("State") = vend.BillAddr.CountrySubDivisionCode
                dr.Item("Zip") = vend.BillAddr.PostalCode
                dr.Item("Country") = vend.BillAddr.Country
            End If
            dr.Item("Phone") = vend.PrimaryPhone
            dr.Item("Fax") = vend.Fax
            dr.Item("Contact") = vend.ContactName
            dr.Item("Email") = vend.PrimaryEmailAddr
            dr.Item("Website") = vend.WebAddr
            myTable.Rows.Add(dr)
        Next
    End Sub

#Region "Callback Handlers"

    Private Sub _callback_VendorsRetrieved() Handles _callback.VendorsRetrieved
        ' A reply that counts no vendors keeps the count from an earlier reply. A null vendor list
        ' still clears the table.
        If _callback.VendorCount > 0 Then _vendorCount = _callback.VendorCount
        populateDataTable(If(_callback.Vendors, New List(Of CalvoVan.QBOVendor)))
        _qboXfc.CloseConnectionStatus()
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub _callback_TokenChanged(token As CalvoVan.QBOAccessToken, tokenRefreshed As Boolean) Handles _callback.TokenChanged
        ' The token is saved with True whatever tokenRefreshed says.
        _qboXfc.SaveTokenAndCheckAccess(token, True)
    End Sub

    Private Sub _callback_ExceptionThrown() Handles _callback.ExceptionThrown
        _qboXfc.HandleServiceException(_callback.ExceptionDetails)
        Me.Cursor = Cursors.Default
    End Sub

#End Region

End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class MIQBOVendorFinder

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.SuspendLayout()
        Me.Name = "MIQBOVendorFinder"
        Me.Text = "QuickBooks Online Vendors"
        Me.ResumeLayout(False)
    End Sub

End Class
