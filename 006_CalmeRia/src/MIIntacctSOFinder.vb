Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.Misc
Imports Infragistics.Win
Imports IxviLor.SharedGlobals
Imports IxviLor.ClientGlobals
Imports IxviLor.NetControlLibrary
Imports Infragistics.Win.UltraWinEditors
Imports IxviLor.TblDefManager.clsTblDefs.eDataType
Imports System.Data.SqlClient
Imports CalmeRia.clsErrTblConstants
Imports CalmeRia.MIAccountingListFinder
''' <summary>
''' Caches the service's sales orders, locations and customers, plus the local item, MO and WO
''' tables, on the first GetFirst call. It then rebuilds the SalesOrders and SODetails tables from
''' those caches with PopulateDataTable, whenever the dialog loads or more rows are requested.
''' </summary>
Public Class MIIntacctSOFinder


    ''' <summary>
    ''' DirectCast fails when the form is created if acctXfc is not an MIIntacctInterface.
    ''' </summary>
    Private ReadOnly _interface As MIIntacctInterface = DirectCast(acctXfc, MIIntacctInterface)

    ''' <summary>
    ''' Rows of MIITEM that have a sales account; order lines are matched to items through the sales
    ''' column.
    ''' </summary>
    Private _items As DataTable
    ''' <summary>
    ''' MIMOH rows with a customer order number, matched to sales orders by oeOrdNo and to lines by
    ''' oeOrdDtLn.
    ''' </summary>
    Private _MOs As DataTable
    Private _WOs As DataTable
    ''' <summary>
    ''' Stays Nothing until the first fetch, and GetFirst uses that as its only "not loaded yet"
    ''' test.
    ''' </summary>
    Private _orders As List(Of IntacctAPI.SOTransaction)
    ''' <summary>
    ''' Keyed by location Id; it fills the location combo and gives line location names.
    ''' </summary>
    Private _locations As Dictionary(Of String, IntacctAPI.Location)
    ''' <summary>
    ''' Keyed by customer Id so each order's header row can show the customer name.
    ''' </summary>
    Private _customers As Dictionary(Of String, IntacctAPI.Customer)
    ''' <summary>
    ''' Maximum number of sales order header rows shown; it grows by MAX_RETURNED with each Get More
    ''' click.
    ''' </summary>
    Private _currentReturnable As Integer

    ''' <summary>
    ''' Picks the resource set by the UI culture's three-letter language code in upper case, so
    ''' English gives the base name followed by ".IntacctResENG".
    ''' </summary>
    Public Sub New()
        InitializeComponent()

        Dim thisAsm As System.Reflection.Assembly = Me.GetType.Assembly
        Dim sLang As String = System.Windows.Forms.Application.CurrentCulture.ThreeLetterISOLanguageName.ToUpper
        rmCommon = New System.Resources.ResourceManager(thisAsm.GetName.Name & ".IntacctRes" & sLang, thisAsm)
        _currentReturnable = MAX_RETURNED
        aggregateDetails = False
    End Sub
    ''' <summary>
    ''' Passes the currency managers and find options to the base finder, and starts paging at the
    ''' same size as the parameterless constructor.
    ''' </summary>
    Sub New(ByRef cmHeader As CurrencyManager, ByRef cmDetails As CurrencyManager, Optional ByVal singleLine As Boolean = False, Optional ByVal findMode As soFindMode = soFindMode.linkWO, Optional ByVal salesRef As String = Nothing)
        MyBase.New(cmHeader, cmDetails, singleLine, findMode, salesRef)
        InitializeComponent()
        _currentReturnable = MAX_RETURNED
        aggregateDetails = False
    End Sub

    ''' <summary>
    ''' Fetches from the service and local tables only on the first call; later calls just rebuild
    ''' the grid tables from the caches.
    ''' </summary>
    Protected Overrides Sub GetFirst()
        'during loadlists, these may have been loaded already, so load only if null
        Try
            If _orders Is Nothing OrElse _locations Is Nothing OrElse _customers Is Nothing Then
                _interface.ChangeConnectionStatus(rmLocal.GetString("gettingSalesOrders"), 0)
                ' Only sales-class transactions are requested.
                _orders = _interface.GetSOTransactions({IntacctAPI.SOTransaction.Classes.Sales})
                _locations = _interface.GetLocations().ToDictionary(Function(l) l.Id)

                ' Restricts the customer query to the two fields needed for the name lookup.
                Dim s() As String = {"customerid", "name"}
                _customers = _interface.GetCustomers(s).ToDictionary(Function(c) c.Id)

                _items = MiSourceComponent1.DS.Tables("MIITEM")
                'find items with a sales account (for the lists)
                MiSourceComponent1.FindByRecSearch("MIITEM", "sales <> '' AND sales <> ' '", -1, Nothing, Nothing, False, 5, True, False)
                _MOs = MiSourceComponent1.DS.Tables("MIMOH")
                'find MOs with a customer PO
                MiSourceComponent1.FindByRecSearch("MIMOH", "oeOrdNo <> '' AND oeOrdNo <> ' '", -1, Nothing, Nothing, False, 5, True, False)
                _WOs = MiSourceComponent1.DS.Tables("MIWOD")
                'find WOs with a customer PO
                MiSourceComponent1.FindByRecSearch("MIWOD", "oeOrdNo <> '' AND oeOrdNo <> ' '", -1, Nothing, Nothing, False, 5, True, False)
            End If
            ' cmbFromLocation has no value until the Load handler fills it, so the first call only
            ' loads data and Load does the first populate.
            If _orders IsNot Nothing AndAlso cmbFromLocation.Value IsNot Nothing Then
                PopulateDataTable()
            End If
        Catch irex As IntacctAPI.IntacctResponseException
            ' Each error reported by the service becomes a separate warning row.
            For Each e As IntacctAPI.IntacctResponseBase.ErrorInfo In irex.Errors
                MIAccountingInterface.InsertErrRow(acctXfc.errTable, errSev.Warning, String.Empty, e.DescriptionDetail, 0, irex.Message)
            Next
        Catch ex As Exception
            MIAccountingInterface.InsertErrRow(acctXfc.errTable, errSev.Error, String.Empty, rmLocal.GetString("unexpectedErrorNoMessage"), 0, ex.Message)
        Finally
            _interface.CloseConnectionStatus()
            ' Errors are cleared once they have been shown, so the next load starts with an empty
            ' error table.
            If MIShowErrors.CheckForErrors(acctXfc.errTable, "Error loading Sales Order finder.") Then
                acctXfc.ClearErrors()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Clears both grid tables and refills them with orders whose due date falls in the chosen
    ''' range. An order counts toward the page only once it has at least one qualifying line.
    ''' </summary>
    Private Sub PopulateDataTable()
        Try
            Dim curItems As Integer = 0, orderAdded As Boolean
            btnGetMore.Hide()
            myDS.Tables.Item("SODetails").Clear()
            myDS.Tables.Item("SalesOrders").Clear()
            ' The range includes both ends; the query is lazy, so each Count call below filters
            ' _orders again.
            Dim targetOrders As IEnumerable(Of IntacctAPI.SOTransaction) = _orders.Where(Function(o) o.Due >= fromDate.Value And o.Due <= toDate.Value)
            For Each o As IntacctAPI.SOTransaction In targetOrders
                ' With a page of 50 and 80 orders in range, the loop stops after the 50th header
                ' row and shows Get More. After a click the page becomes 100, all 80 orders fit,
                ' and the button stays hidden.
                If curItems = _currentReturnable AndAlso targetOrders.Count > curItems Then
                    btnGetMore.Show()
                    Return
                Else
                    ' The header row is added with the first qualifying line, so an order with no
                    ' qualifying lines adds nothing and does not count.
                    orderAdded = False

                    For Each i As IntacctAPI.SOTransaction.Item In o.Items
                        ' allLocsVal turns the location filter off.
                        If cmbFromLocation.Value = allLocsVal OrElse i.Location = cmbFromLocation.Value Then
                            ' When transferSalesRef is set, every line looks up items by that
                            ' reference instead of by its own item ID.
                            Dim lookUpSales As String = "sales = '" & If(Not String.IsNullOrEmpty(transferSalesRef), transferSalesRef, i.ID).Replace("'", "''") & "'"
                            Dim itemRecs As DataRow() = _items.Select(lookUpSales)
                            ' Lines with no matching item are dropped.
                            If itemRecs.Length > 0 Then

                                For Each iRec As DataRow In itemRecs
                                    ' And binds tighter than OrElse, so a line passes in three
                                    ' cases: its ID equals the transfer reference, this record is
                                    ' the target item for the line's sales code, or no target item
                                    ' is set. With no target, one line mapped by two items yields
                                    ' two detail rows.
                                    If Not String.IsNullOrEmpty(transferSalesRef) AndAlso i.ID = transferSalesRef _
                                        OrElse (Not String.IsNullOrEmpty(targetItemId) AndAlso iRec("itemId") = targetItemId AndAlso
                                        iRec("sales") = i.ID) OrElse String.IsNullOrEmpty(targetItemId) Then

                                        'do the MOs and WOs
                                        Dim moRecs As DataRow() = _MOs.Select("oeOrdNo = '" & o.ID.Replace("'", "''") & "'"), _
                                            woRecs As DataRow() = _WOs.Select("oeOrdNo = '" & o.ID.Replace("'", "''") & "'")

                                        ' The header only shows the first MO and WO found for the
                                        ' order.
                                        If Not orderAdded Then
                                            Dim orNew As DataRow = myDS.Tables.Item("SalesOrders").NewRow
                                            orNew("OrderRef") = o.ID
                                            orNew("TxnId") = o.FullId
                                            orNew("Date") = o.Due
                                            orNew("Memo") = o.Reference
                                            orNew("Customer") = _customers(o.CustomerId).Name
                                            If moRecs.Length > 0 Then
                                                orNew("SBMMO") = moRecs(0)("mohId")
                                                orNew("SBMMODescr") = moRecs(0)("descr")
                                            End If
                                            If woRecs.Length > 0 Then
                                                orNew("SBMWO") = woRecs(0)("wohId")
                                                orNew("SBMWODescr") = woRecs(0)("wohId@MIWOH>descr")
                                            End If
                                            myDS.Tables.Item("SalesOrders").Rows.Add(orNew)
                                            orderAdded = True
                                            curItems += 1
                                        End If
                                        Dim ln As DataRow = myDS.Tables.Item("SODetails").NewRow
                                        ln("Item") = i.ID
                                        ln("ItemDescr") = i.Description
                                        ln("OrderRef") = o.ID
                                        ln("TxnId") = o.FullId
                                        ' Service line numbers start at zero, while MO and WO
                                        ' lines start at one, so line "0" is stored and matched as
                                        ' 1.
                                        ln("Line") = CInt(i.Line) + 1
                                        ln("SalesLoc") = i.Location
                                        ' Locations missing from the cache get an empty
                                        ' description instead of an error.
                                        ln("SalesLocDesc") = If(_locations.ContainsKey(i.Location),
                                                                _locations.Item(i.Location).Name, String.Empty)
                                        ln("Date") = o.Due
                                        ln("SBMItem") = iRec("itemId")
                                        ln("itemType") = iRec.Item("type")
                                        ln("revId") = iRec.Item("revId")
                                        ln("Qty") = i.Quantity
                                        If moRecs.Length > 0 Then
                                            ln("SBMMO") = String.Empty
                                            For Each moRec As DataRow In moRecs
                                                If moRec("oeOrdDtLn") = CInt(i.Line) + 1 Then
                                                    If ln("SBMMO").Length > 0 Then
                                                        ln("SBMMO") &= ", "
                                                    End If
                                                    ln("SBMMO") &= moRec("mohId")
                                                End If
                                            Next
                                        End If
                                        ' WOLine is built in step with SBMWO, so the nth WO line
                                        ' number belongs to the nth work order.
                                        If woRecs.Length > 0 Then
                                            ln("SBMWO") = String.Empty
                                            For Each woRec As DataRow In woRecs
                                                If woRec("oeOrdDtLn") = CInt(i.Line) + 1 Then
                                                    If ln("SBMWO").Length > 0 Then
                                                        ln("SBMWO") &= ", "
                                                        ln("WOLine") &= ", "
                                                    End If
                                                    ln("SBMWO") &= woRec("wohId")
                                                    ln("WOLine") &= woRec("lineNbr")
                                                End If
                                            Next
                                        End If
                                        myDS.Tables.Item("SODetails").Rows.Add(ln)
                                    End If
                                Next
                            End If
                        End If
                    Next
                End If
            Next o
        Catch ex As Exception
            ' An exception ends the rebuild, and any rows already added stay in the tables.
            MIAccountingInterface.InsertErrRow(acctXfc.errTable, errSev.Error, String.Empty, rmLocal.GetString("errorGettingSalesOrders"), 0, ex.Message)
        Finally
            If MIShowErrors.CheckForErrors(acctXfc.errTable, rmLocal.GetString("errorGettingSalesOrders")) Then
                acctXfc.ClearErrors()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' The caches are already loaded at this point, so GetFirst only repopulates with the larger
    ''' page.
    ''' </summary>
    Private Sub btnGetMore_Click(sender As Object, e As EventArgs) Handles btnGetMore.Click
        _currentReturnable += MAX_RETURNED
        GetFirst()
    End Sub
    ''' <summary>
    ''' Reads _locations, so GetFirst must have loaded the caches before the form loads.
    ''' </summary>
    Private Sub MIIntacctSOFinder_Load(sender As Object, e As EventArgs) Handles Me.Load
        If acctXfc.IsLoggedOn Then
            Me.Text = "Intacct Sales Order Finder"
            SalesOrdersGrid.DisplayLayout.Bands(0).Columns("SalesLoc").Hidden = True

            SalesOrdersGrid.DisplayLayout.Bands(0).Columns("SalesLocDesc").Hidden = True

            cmbFromLocation.Clear()
            cmbFromLocation.Items.Add(New ValueListItem(allLocsVal, rmCommon.GetString("allLocs")))
            For Each l As IntacctAPI.Location In If(_locations, New Dictionary(Of String, IntacctAPI.Location)).Values
                cmbFromLocation.Items.Add(New ValueListItem(l.Id, l.Name))
            Next
            ' The default selection shows lines from every location.
            cmbFromLocation.Value = allLocsVal
            ' Populates only if the orders were fetched; a failed fetch leaves the grid empty.
            If _orders IsNot Nothing AndAlso _locations IsNot Nothing AndAlso _customers IsNot Nothing Then
                PopulateDataTable()
            End If
        End If

    End Sub
End Class
