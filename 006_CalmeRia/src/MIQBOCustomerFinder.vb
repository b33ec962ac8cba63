Imports System.Reflection

''' <summary>
''' Runs paged QuickBooks Online customer searches on DisplayName through an asynchronous service.
''' Results come back through _callback and fill myTable one page at a time.
''' </summary>
Public Class MIQBOCustomerFinder : Inherits MIAccountingCustomerFinder
    ''' <summary>
    ''' Page size: the smaller of MAX_RETURNED and the interface's MaxRecordsReturnable, so limits
    ''' of 500 and 1000 give 500. In design mode it is never set and stays 0.
    ''' </summary>
    Private _currentReturnable As Integer
    ''' <summary>
    ''' One-based page number. The Find button resets it to 1 and Get More raises it.
    ''' </summary>
    Private _currentPage As Integer = 1
    ''' <summary>
    ''' Raises CustomersRetrieved, TokenChanged and ExceptionThrown, which the handlers at the end
    ''' of the class take up.
    ''' </summary>
    Private WithEvents _callback As New CalvoVanRequestCallback()
    Private _service As CalvoVan.ServiceClient
    Private ReadOnly _qboXfc As MIQBOInterface
    ''' <summary>
    ''' Total matching customers from the last callback that reported a positive count.
    ''' populateDataTable uses it to decide whether more pages remain.
    ''' </summary>
    Private Property _customerCount As Integer

    ''' <summary>
    ''' A title passed in replaces the designer's caption. Outside design mode the interface and
    ''' page size are also set here.
    ''' </summary>
    Public Sub New(Optional ByVal dialogTitle As String = Nothing)
        ' This call is required by the Windows Form Designer.

        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        If Not IxviLor.ClientGlobals.MIUtils.RunningInDesignMode() Then
            ' Set up a resource manager just for Quickbooks-specific responses
            Dim a As Assembly = Me.GetType().Assembly
            Dim fiName As String = System.Windows.Forms.Application.CurrentCulture.ThreeLetterISOLanguageName().ToUpper()
            Me.rmLocal = New System.Resources.ResourceManager(a.GetName().Name + ".QBORes" & fiName, a)
            If Not dialogTitle Is Nothing Then
                Me.Text = dialogTitle
            End If
            _qboXfc = CType(Me.acctXfc, MIQBOInterface)
            _currentReturnable = Math.Min(MAX_RETURNED, _qboXfc.MaxRecordsReturnable)
        End If
    End Sub

    ''' <summary>
    ''' Requests the first page with no name filter and no page number. The rows arrive later in
    ''' _callback_CustomersRetrieved.
    ''' </summary>
    Protected Overrides Sub GetFirst()
        If _qboXfc.RefreshService(_service, _callback) Then
            _qboXfc.ChangeConnectionStatus(Me.rmLocal.GetString("gettingCustomerData"), 0)

            '-- CalvoVan.GetCustomers() is an asynchronous call
            Dim queryParams As New CalvoVan.SQLQueryParams
            queryParams.PerPage = _currentReturnable
            _service.GetCustomers(queryParams, True)

            '-- Processing to finalize Getting the First Customers List is performed in
            '-- _callback_CustomersRetrieved(), which handles the
            '-- CalvoVanRequestCallback.CustomersRetrieved() event.
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the grid's table from the interface's CustomersList and shows Get More only when
    ''' customers remain past the pages already shown.
    ''' </summary>
    Private Sub populateDataTable()
        myTable.Clear()
        btnGetMore.Hide()

        Dim totalRetrieved As Integer = 0

        For Each cust As CalvoVan.QBOCustomer In _qboXfc.CustomersList
            Dim dr As DataRow = myTable.NewRow()
            dr.Item("Name") = cust.FullName
            dr.Item("Company") = cust.DisplayName
            dr.Item("Address1") = cust.BillAddr.Line1
            dr.Item("Address2") = cust.BillAddr.Line2
            dr.Item("Address3") = cust.BillAddr.Line3
            dr.Item("Address4") = cust.BillAddr.Line4
            dr.Item("City") = cust.BillAddr.City
            dr.Item("State") = cust.BillAddr.CountrySubDivisionCode
            dr.Item("Zip") = cust.BillAddr.PostalCode
            dr.Item("Country") = cust.BillAddr.Country
            dr.Item("Phone") = cust.PrimaryPhone
            dr.Item("Fax") = cust.Fax
            dr.Item("Contact") = cust.ContactName
            dr.Item("Email") = cust.PrimaryEmailAddr
            myTable.Rows.Add(dr)
            ' A list shorter than the page size ends the loop before this count reaches
            ' _currentReturnable, so Get More stays hidden.
            totalRetrieved += 1
            ' time to stop
            If totalRetrieved = _currentReturnable Then
                ' With 100 per page and 250 customers, page 2 gives 250 > 200, so Get More shows.
                ' Page 3 gives 250 <= 300, so it stays hidden.
                If _customerCount <= (_currentPage * _currentReturnable) Then
                    Exit For
                Else
                    btnGetMore.Show()
                    Exit For
                End If
            End If
        Next

        ' Hide columns that have no data
        Me.hideColumnIfItHasNoData("Address2")
        Me.hideColumnIfItHasNoData("Address3")
        Me.hideColumnIfItHasNoData("Address4")
        Me.hideColumnIfItHasNoData("Contact")
        Me.hideColumnIfItHasNoData("Country")
        Me.hideColumnIfItHasNoData("Fax")
    End Sub

    Private Sub hideColumnIfItHasNoData(ByVal columnName As String)
        ' A column is hidden when no row holds a non-null, non-empty value. An empty table
        ' therefore hides every column passed in.
        customersGrid.DisplayLayout.Bands(0).Columns(columnName).Hidden = Not (From dr As DataRow In myTable.Rows
                         Where Not IsDBNull(dr.Item(columnName)) AndAlso
                         Not String.IsNullOrEmpty(CType(dr.Item(columnName), String))
                         Select dr).Any
    End Sub

    Private Sub btnGetMore_Click(sender As Object, e As EventArgs) Handles btnGetMore.Click
        ' Moves to the next page, then reruns the search with whatever text is in the box at that
        ' moment.
        _currentPage += 1
        DoFind()
    End Sub

    Protected Overrides Sub DoFind()
        '-- Validate textbox entries
        Dim findStr As String = Me.findText.Text.Trim(" "c).ToLower
        _qboXfc.SanitizeQBOSearchString(findStr)

        Me.Cursor = Cursors.WaitCursor

        Dim find As List(Of String) = New List(Of String)()
        ' Empty text, or a findType other than the three cases, adds no filter, so every customer
        ' is returned.
        If findStr.Length > 0 Then
            Select Case Me.findType.Value
                Case "StartsWith"
                    ' Searching "smi" with StartsWith gives DisplayName LIKE 'smi%'.
                    find.Add(String.Format("DisplayName LIKE '{0}%'", findStr))
                Case "Contains"
                    find.Add(String.Format("DisplayName LIKE '%{0}%'", findStr))
                Case "EndsWith"
                    find.Add(String.Format("DisplayName LIKE '%{0}'", findStr))
            End Select
        End If

        ' The wait cursor set above goes back to the default in the callback handlers, or below
        ' when the service cannot be refreshed.
        If _qboXfc.RefreshService(_service, _callback) Then
            _qboXfc.ChangeConnectionStatus(Me.rmLocal.GetString("gettingCustomerData"), 0)
            Dim queryParams As New CalvoVan.SQLQueryParams
            queryParams.PerPage = _currentReturnable
            queryParams.AndFilters = find
            queryParams.Page = _currentPage
            ' The second argument is True only for page 1, matching the call in GetFirst.
            _service.GetCustomers(queryParams, _currentPage = 1)
        Else
            Me.Cursor = Cursors.Default
        End If
    End Sub

    Protected Overrides Sub btnFind_Click(sender As Object, e As EventArgs)
        _currentPage = 1
        Me.DoFind()
    End Sub

    Private Sub findText_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles findText.KeyPress
        ' Enter searches from the first page, like the Find button.
        If e.KeyChar = Convert.ToChar(Keys.Return) Then
            _currentPage = 1
            Me.DoFind()
        End If
    End Sub

    Private Sub MIQBOCustomerFinder_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        Help.ShowHelp(Me, IxviLor.ClientGlobals.HelpIndex.HelpFileName, HelpNavigator.TopicId, IxviLor.ClientGlobals.HelpIndex.MIQBOCustomerFinder_base)
        hlpevent.Handled = True
    End Sub

#Region "Callback Handlers"

    ''' <summary>
    ''' Runs when the service returns a page. It stores the customers on the interface first,
    ''' because populateDataTable reads them from there.
    ''' </summary>
    Private Sub _callback_CustomersRetrieved() Handles _callback.CustomersRetrieved
        _qboXfc.CustomersList = _callback.Customers
        ' A zero count keeps the earlier total, so paging decisions still have a figure to use.
        If _callback.CustomerCount > 0 Then
            _customerCount = _callback.CustomerCount
        End If
        Me.populateDataTable()

        _qboXfc.CloseConnectionStatus()
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Keeps the token the service hands back on the interface so later requests can use it.
    ''' </summary>
    Private Sub _callback_TokenChanged(token As CalvoVan.QBOAccessToken, tokenRefreshed As Boolean) Handles _callback.TokenChanged
        _qboXfc.SaveTokenAndCheckAccess(token, True)
    End Sub

    Private Sub _callback_ExceptionThrown() Handles _callback.ExceptionThrown
        _qboXfc.HandleServiceException(_callback.ExceptionDetails)
        Me.Cursor = Cursors.Default
    End Sub
#End Region

End Class
