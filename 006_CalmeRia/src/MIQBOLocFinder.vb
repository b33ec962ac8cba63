Imports CalmeRia.CalvoVan
Imports IxviLor.ClientGlobals
Imports System.ServiceModel

Partial Public Class MIQBOLocFinder
    Inherits MIAccountingLocFinder

    ''' <summary>
    ''' Page size actually requested. The constructor sets it once to the smaller of MAX_RETURNED
    ''' and the interface's MaxRecordsReturnable, and the callback also stops adding rows after this
    ''' many.
    ''' </summary>
    Private _currentReturnable As Integer
    ''' <summary>
    ''' One-based page counter. The Get More button increments it before each request, so the first
    ''' click asks for page 2.
    ''' </summary>
    Private _currentPage As Integer = 1
    Private ReadOnly _qboXfc As MIQBOInterface
    Private Property _locations As List(Of QBODepartment)
    Private Property _locationCount As Integer
    ''' <summary>
    ''' Declared WithEvents so the Handles clauses below receive the service's results, token
    ''' changes and errors.
    ''' </summary>
    Private WithEvents _callback As New CalvoVanRequestCallback
    Private _service As ServiceClient

    Sub New()
        InitializeComponent()
        _qboXfc = CType(acctXfc, MIQBOInterface)
        _currentReturnable = Math.Min(MAX_RETURNED, _qboXfc.MaxRecordsReturnable)
    End Sub

    ''' <summary>
    ''' Requests data only while no locations have arrived yet. RefreshService must return True
    ''' before _service is used, since it is given both _service and the callback.
    ''' </summary>
    Protected Overrides Sub GetFirst()
        If _locations Is Nothing Then
            If _qboXfc.RefreshService(_service, _callback) Then
                _qboXfc.ChangeConnectionStatus(rmLocal.GetString("gettingLocationData"), 0)
                ' The trailing True is the same flag the Get More request passes only when the
                ' page is 1.
                _service.GetDepartments(New SQLQueryParams With {.PerPage = _currentReturnable}, True)
            End If
        End If
    End Sub
    Private Sub btnGetMore_Click(sender As Object, e As EventArgs) Handles btnGetMore.Click

        If _qboXfc.RefreshService(_service, _callback) Then
            _qboXfc.ChangeConnectionStatus(rmLocal.GetString("gettingLocationData"), 0)
            _currentPage += 1
            ' The last argument is False here, because the counter is already at least 2 after the
            ' increment.
            _service.GetDepartments(New SQLQueryParams With {.PerPage = _currentReturnable, .Page = _currentPage}, _currentPage = 1)
        End If

    End Sub

    ''' <summary>
    ''' When the interface is not logged on, the dialog closes at once. Otherwise only the Location
    ''' column that the callback fills stays visible, and Get More stays hidden until a result
    ''' arrives.
    ''' </summary>
    Private Sub MIQBOLocFinder_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If _qboXfc.IsLoggedOn Then
            locsGrid.HideColumn("Name")
            locsGrid.HideColumn("Active")
            locsGrid.HideColumn("Descr")
            locsGrid.HideColumn("Address1")
            locsGrid.HideColumn("Address2")
            locsGrid.HideColumn("Address3")
            locsGrid.HideColumn("Address4")
            locsGrid.HideColumn("City")
            locsGrid.HideColumn("State")
            locsGrid.HideColumn("Zip")
            locsGrid.HideColumn("Country")
            btnGetMore.Hide()
        Else
            Me.Close()
        End If
    End Sub

    Private Sub MIQBOLocFinder_HelpRequested(ByVal sender As Object, hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        Help.ShowHelp(Me, HelpIndex.HelpFileName, HelpNavigator.TopicId, HelpIndex.MIQBOAccountFinder_base)
        hlpevent.Handled = True
    End Sub

    ''' <summary>
    ''' Each result replaces the table rather than appending to it. The total is kept from the last
    ''' nonzero count the service reported.
    ''' </summary>
    Private Sub _serviceCallback_DepartmentsRetrieved() Handles _callback.DepartmentsRetrieved
        _locations = _callback.Departments
        If _callback.DepartmentCount > 0 Then
            _locationCount = _callback.DepartmentCount
        End If
        btnGetMore.Hide()
        salesLocTable.Clear()
        Dim currentCount = 0
        For Each location As QBODepartment In _locations
            Dim row As DataRow = salesLocTable.NewRow()
            row("Location") = location.Name
            salesLocTable.Rows.Add(row)
            currentCount += 1
            ' Get More shows only after a full page when more remain. For example, with 25 per
            ' page on page 2, a total of 60 shows it (60 > 50), but a total of 50 does not.
            If currentCount = _currentReturnable Then
                If _locationCount > _currentPage * _currentReturnable Then
                    btnGetMore.Show()
                End If
                Exit For
            End If
        Next
        ' Closes the status that each request opened before calling the service.
        _qboXfc.CloseConnectionStatus()
    End Sub

    Private Sub _callback_TokenChanged(token As QBOAccessToken, tokenRefreshed As Boolean) Handles _callback.TokenChanged
        _qboXfc.SaveTokenAndCheckAccess(token, True)
    End Sub

    Private Sub _callback_ExceptionThrown() Handles _callback.ExceptionThrown
        _qboXfc.HandleServiceException(_callback.ExceptionDetails)
    End Sub


End Class
