Imports CalmeRia.QBOCalls
Imports CalmeRia.mmc
Imports CalmeRia.qboTerms
Imports IxviLor.ClientGlobals
Imports CalmeRia.QBOObjects
Imports IxviLor.Client.Integrations.QuickBooksOnline
Imports System.ServiceModel

''' <summary>
''' Requests go out through _service, and results come back on _callback events; only
''' _callback_ItemsRetrieved fills the grid, so every search path ends there.
''' </summary>
Public Class MIQBOItemFinder
    Inherits MIAccountingItemFinder

    ''' <summary>
    ''' The Find button's design-time X position, captured before any findType change moves the
    ''' button, so Range mode can put it back beside findTo.
    ''' </summary>
    Private btnFindXLoc As Integer
    ''' <summary>
    ''' Page size sent as PerPage, and also the most rows populateDataTable adds from one result
    ''' list.
    ''' </summary>
    Private _currentReturnable As Integer
    ''' <summary>
    ''' One-based page number: Find, Enter and GetFirst's callers start at 1, and only Get More
    ''' increments it.
    ''' </summary>
    Private _currentPage As Integer = 1
    Private WithEvents _callback As New CalvoVanRequestCallback
	Private _service As CalvoVan.ServiceClient
	Private ReadOnly _qboXfc As MIQBOInterface

	Private Property _itemList() As List(Of CalvoVan.QBOItem)
	''' <summary>
	''' Total item count; it is only overwritten when a callback reports a count above zero, so a
	''' later page reporting zero keeps the earlier total for the Get More test.
	''' </summary>
	Private Property _itemCount() As Integer

	Public Sub New(ByVal mode As Integer, Optional ByVal dialogTitle As String = Nothing)
		MyBase.New(mode)
		InitializeComponent()

		Dim bundleAssm As System.Reflection.Assembly
		bundleAssm = Me.GetType().Assembly()

		Dim l As String
		' The resource name is the assembly name plus ".QBORes" plus this code, so an English
		' culture gives "<assembly>.QBOResENG".
		l = System.Windows.Forms.Application.CurrentCulture.ThreeLetterISOLanguageName.ToUpper()
		rmLocal = New System.Resources.ResourceManager(bundleAssm.GetName.Name + ".QBORes" + l, bundleAssm)

		Me.btnFindXLoc = Me.btnFind.Location.X
        If dialogTitle IsNot Nothing Then
            Me.Text = dialogTitle
        End If

        ' Per limitations in dot net framework, this base class needs a specific Ultragrid
        ' with the templateItemId and other underlying conditions for import/export, so it
        ' actually doesn't do anything pertinent to the Item Finder itself.
        btnImportRange.Hide()

        ' Broke this out because of wanting to use this grid outside of
        ' the context of import, but there is some overloading of existing
        ' grids for import/export so I felt better keeping them separate
        ' so there would be no confusion.
        If mode = ItemFinderMode.Import Then
            btnSelect.Hide()
        Else
            btnImport.Hide()
            templateItemId.Hide()
            useTemplate.Hide()
            btnSelectAll.Hide()
        End If

        Me._qboXfc = CType(Me.acctXfc, MIQBOInterface)
		' The smaller limit wins; for example, if MAX_RETURNED were 100 and the interface allowed
		' 1000, pages would hold 100 items.
		Me._currentReturnable = Math.Min(MAX_RETURNED, Me._qboXfc.MaxRecordsReturnable)
	End Sub

	Private Sub MIQBOItemFinder_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
		' The designer also raises Load, and it has no logged-on interface to query.
		If Me.DesignMode Then Return

		If Me._qboXfc.IsLoggedOn Then

			' Setting Value raises findType_ValueChanged, which hides the range controls and moves
			' Find into findTo's place.
			Me.findType.Value = "All"		' Default to all

			Me.btnGetMore.Hide()			' Not shown until first page is filled
			Me.inventoryGrid.HideColumn("Price")

			Me.lblSalesLoc.Hide()
			Me.cmbFromLocation.Hide()

			'get items first
			If Me._qboXfc.CanSpecifySalesLocation(False) Then

				' The first page loads automatically only when CanSpecifySalesLocation(False) is
				' True; otherwise the grid stays empty until a search is run.
				Me.GetFirst()
			End If
		Else
			Me.Close()
		End If
	End Sub

	''' <summary>
	''' Sends an unfiltered request for the first page only; the Active filter covering both True
	''' and False keeps inactive items in the results.
	''' </summary>
	Protected Overrides Sub GetFirst()
		Dim sqlParams As CalvoVan.SQLQueryParams

		' If RefreshService returns False, nothing is sent and no status is shown.
		If Me._qboXfc.RefreshService(Me._service, Me._callback) Then
			Me._qboXfc.ChangeConnectionStatus(Me.rmLocal.GetString("gettingItemData"), 0)

			sqlParams = New CalvoVan.SQLQueryParams() With {
			 .PerPage = Me._currentReturnable,
			 .AndFilters = New List(Of String) From {"Active IN (True, False)"}
			}
			Me._service.GetItems(sqlParams, True)
		End If
	End Sub

	''' <summary>
	''' Replaces the grid's rows with the given list and decides whether Get More should appear.
	''' </summary>
	Private Sub populateDataTable(ByVal tItemList As List(Of CalvoVan.QBOItem))
		Dim newRow As DataRow
		Dim idx As Integer

		salesItemTable.Clear()

		Me.btnGetMore.Hide()

		idx = 0
		For Each item In tItemList
			' Any item type not matched below stays an inventory item.
			Dim tType = MIAccountingItemFinder.AccountingItemTypes.inventoryItem
			Select Case item.Type
				Case CalvoVan.Enums.ItemTypeEnum.Inventory
					tType = MIAccountingItemFinder.AccountingItemTypes.inventoryItem
				Case CalvoVan.Enums.ItemTypeEnum.Assembly
					tType = MIAccountingItemFinder.AccountingItemTypes.inventoryAssembly
				Case CalvoVan.Enums.ItemTypeEnum.NonInventory
					tType = MIAccountingItemFinder.AccountingItemTypes.nonInventoryItem
			End Select

			newRow = salesItemTable.NewRow()
			newRow("FullName") = item.FullyQualifiedName
			newRow("Name") = item.Name
			newRow("Descr") = item.Description
			newRow("StockUOfM") = item.UOMSetRef.name
			newRow("Type") = Me.AccountingItemTypeNames(tType)
			newRow("Active") = item.Active
			newRow("Cost") = item.PurchaseCost
			newRow("OnHand") = item.QtyOnHand
			newRow("ReorderPoint") = item.ReorderPoint

			' AsAssembly is written only when the table defines that column.
			If newRow.Table.Columns.Contains("AsAssembly") Then newRow("AsAssembly") = (item.Type = CalvoVan.Enums.ItemTypeEnum.Assembly)

			salesItemTable.Rows.Add(newRow)

			idx = idx + 1
			' For example, with a page size of 50 and 120 items in total, page 1 shows Get More
			' because 120 > 50, but page 3 hides it because 120 is not more than 150.
			If idx = Me._currentReturnable Then
				If Me._itemCount > (Me._currentPage * Me._currentReturnable) Then
					Me.btnGetMore.Show()
				End If
				Exit For
			End If
		Next
	End Sub

	Private Sub btnGetMore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetMore.Click
		Me._currentPage += 1
		Me.DoFind()
	End Sub

	''' <summary>
	''' Builds name filters from the search box. An empty search text adds no name filter, so any
	''' find type then behaves like All.
	''' </summary>
	Protected Sub DoFind()
		Dim find As String = Me.findText.Text.Trim(" "c).ToLower()
		Dim findTo As String = Me.findTo.Text.ToLower().Trim()
		Dim idType As Object

		Me._qboXfc.SanitizeQBOSearchString(find)
		Me._qboXfc.SanitizeQBOSearchString(findTo)

		' The wait cursor is reset in _callback_ItemsRetrieved or _callback_ExceptionThrown, or
		' here when no request is sent.
		Me.Cursor = Cursors.WaitCursor

		Dim andFilters As New List(Of String)
		If find.Length > 0 Then
			idType = Me.findType.Value
			If idType = "StartsWith" Then
				andFilters.Add(String.Format("FullyQualifiedName LIKE '{0}%'", find))
			ElseIf idType = "Contains" Then
				andFilters.Add(String.Format("FullyQualifiedName LIKE '%{0}%'", find))
			ElseIf idType = "EndsWith" Then
				andFilters.Add(String.Format("FullyQualifiedName LIKE '%{0}'", find))
			ElseIf idType = "Range" Then
				andFilters.Add(String.Format("FullyQualifiedName >= '{0}'", find))
				' A range uses both bounds; an empty To box still adds a bound of ''.
				andFilters.Add(String.Format("FullyQualifiedName <= '{0}'", findTo))
			End If
		End If

		' Added to every search so that inactive items are not filtered out.
		andFilters.Add("Active IN (True, False)")

		If Me._qboXfc.RefreshService(Me._service, Me._callback) Then
			Me._qboXfc.ChangeConnectionStatus(Me.rmLocal.GetString("gettingItemData"), 0)

			Dim sqlParams As New CalvoVan.SQLQueryParams() With {
			 .PerPage = Me._currentReturnable,
			 .AndFilters = andFilters,
			 .Page = Me._currentPage
			}
			' The second argument is True only when the first page is requested.
			Me._service.GetItems(sqlParams, Me._currentPage = 1)
		Else
			Me.Cursor = Cursors.Default
		End If
	End Sub

	Private Sub findType_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles findType.ValueChanged
		' Show these only if type selected is Range
		If Me.findType.Value = "Range" Then
			' In Range mode Find returns to its design position, right of findTo; otherwise it
			' takes findTo's place while findTo is hidden.
			Me.btnFind.Location = New System.Drawing.Point(Me.btnFindXLoc, Me.btnFind.Location.Y)
			Me.ToLabel.Show()
			Me.findTo.Show()
			If Me.fmode = ItemFinderMode.Import Then
				Me.btnImportRange.Show()
			End If
		Else
			Me.btnFind.Location = Me.findTo.Location
			Me.ToLabel.Hide()
			Me.findTo.Hide()
			Me.btnImportRange.Hide()
		End If

	End Sub

    Private Sub btnFind_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnFind.Click
        ' When ever a new search is done, always go to page 1
        Me._currentPage = 1
        Me.DoFind()
    End Sub

	Private Sub findText_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles findText.KeyPress
		' Enter starts a new search from page 1, the same as clicking Find.
		If e.KeyChar = Convert.ToChar(Keys.Return) Then
			Me._currentPage = 1
			Me.DoFind()
		End If
	End Sub

	Private Sub findTo_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles findTo.KeyPress
		If e.KeyChar = Convert.ToChar(Keys.Return) Then
			Me._currentPage = 1
			Me.DoFind()
		End If
	End Sub

	Private Sub MIQBOItemFinder_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
		' btnImport is visible only in import mode, because the constructor hides it otherwise, so
		' this picks the help topic by mode.
		If Me.btnImport.Visible Then
			Help.ShowHelp(Me, HelpIndex.HelpFileName, HelpNavigator.TopicId, HelpIndex.MIQBOItemFinder_import)
		Else
			Help.ShowHelp(Me, HelpIndex.HelpFileName, HelpNavigator.TopicId, HelpIndex.MIQBOItemFinder_base)
		End If
		hlpevent.Handled = True
	End Sub

	Private Sub _callback_ItemsRetrieved() Handles _callback.ItemsRetrieved
		Me._itemList = Me._callback.Items
		If Me._callback.ItemCount > 0 Then Me._itemCount = Me._callback.ItemCount
		Me.populateDataTable(Me._itemList)
		' Closes the status that GetFirst or DoFind opened before sending the request.
		Me._qboXfc.CloseConnectionStatus()
		Me.Cursor = Cursors.Default
	End Sub

	Private Sub _callback_TokenChanged(ByVal token As CalvoVan.QBOAccessToken, ByVal tokenRefreshed As Boolean) Handles _callback.TokenChanged
		' The changed token is passed on to the interface to save.
		Me._qboXfc.SaveTokenAndCheckAccess(token, True)
	End Sub

	Private Sub _callback_ExceptionThrown() Handles _callback.ExceptionThrown
		' Service failures are passed to the interface to handle.
		Me._qboXfc.HandleServiceException(Me._callback.ExceptionDetails)
		Me.Cursor = Cursors.Default
	End Sub
End Class
