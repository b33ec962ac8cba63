Option Explicit On

Imports System
Imports System.Resources
Imports Infragistics
Imports ClientGlobals = IxviLor.ClientGlobals

''' <summary>
''' Dialog that collects retrieval criteria and hands them to the accounting interface. The
''' constructor creates acctXfc, which the Load handler then reads, so the order constructor, then
''' Load, then Retrieve is relied on.
''' </summary>
Public Class MIAddSOtoForecast

    ''' <summary>
    ''' Holds the table reference from the constructor or SetContext and passes it to
    ''' ReadSalesInvoiceInfo, so a later SetContext call redirects retrieval to a different table.
    ''' </summary>
    Private soTable As DataTable 'holder for the sales orders in the response table.
    Private rmLocal As ResourceManager 'resource manager for this form
    ''' <summary>
    ''' Query string from the query builder. It stays Nothing until the builder returns OK, so
    ''' choosing Use Item Filter without setting criteria passes Nothing.
    ''' </summary>
    Private itemFilter As String = Nothing
    ''' <summary>
    ''' Keeps the builder's criteria as XML so that reopening the builder restores the previous
    ''' filter instead of starting empty.
    ''' </summary>
    Private filterXML As System.Xml.XmlDocument
    Private acctXfc As MIAccountingInterface
    ''' <summary>
    ''' Items from GetSalesLocs, used to map checked display texts back to their DataValue. It stays
    ''' Nothing when the sales location group is hidden.
    ''' </summary>
    Private salesLocs As ArrayList

    ''' <summary>
    ''' InitializeComponent has to run first because every control set below is created there.
    ''' </summary>
    Public Sub New(ByRef salesOrderTable As DataTable, batchId As String, batchDescr As String)


        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        forecastNo.ValueData = batchId
        Me.forecastDescr.Text = batchDescr
        soTable = salesOrderTable

        ' The default window runs from two years before today to two years after it.
        Me.fromOrderDate.Value = System.DateTime.Today.AddYears(-2)
        Me.toOrderDate.Value = System.DateTime.Today.AddYears(2)
        StartPosition = FormStartPosition.CenterParent
        Me.offsetUnit.Value = "Days"
        Me.baseOffset.Value = 0
        ' rmLocal comes from the interface, so the error messages in btnAdd_Click depend on this
        ' assignment.
        acctXfc = MIAccountingInterface.CreateAccountingInterface()
        rmLocal = acctXfc.rmLocal
    End Sub

    ''' <summary>
    ''' Reuses an open form for another batch. Filters, dates and acctXfc are kept as they were.
    ''' </summary>
    Public Sub SetContext(ByRef salesOrderTable As DataTable, batchId As String, batchDescr As String)
        forecastNo.ValueData = batchId
        Me.forecastDescr.Text = batchDescr
        soTable = salesOrderTable
    End Sub

    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click

        'make sure a location is specified.
        Dim locFilter As String = Nothing
        ' locFilter stays Nothing, meaning no restriction, when the group is hidden or every
        ' location is checked. For example, checking "East" and "West" with DataValues E1 and W2
        ' gives "E1|W2". Matching is by display text, so two entries with the same text both
        ' contribute their values.
        If Me.salesLocGroup.Visible Then
            If salesLocsList.CheckedItems.Count = 0 Then
                MessageBox.Show(rmLocal.GetString("MIAddSOtoForecast.NoLocs"), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
            If salesLocsList.CheckedItems.Count <> salesLocsList.Items.Count Then
                locFilter = ""
                For Each locDescr As String In salesLocsList.CheckedItems
                    For Each loc As Infragistics.Win.ValueListItem In salesLocs
                        If loc.DisplayText = locDescr Then
                            If locFilter.Length > 0 Then
                                locFilter &= "|"
                            End If
                            locFilter &= loc.DataValue.ToString
                        End If
                    Next
                Next
            End If
        End If

        ' At least one transaction type must be checked, otherwise invoiceTypesList below would be
        ' empty.
        If salesTransactionTypesList.CheckedItems.Count = 0 Then
            MessageBox.Show(rmLocal.GetString("MIAddSOtoForecast.NoIncludedSalesTxnTypes"), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        Dim mMiLoRows As DataRow() = Nothing
        ' With location filtering available, each id is trimmed and joined into an IN clause, so
        ' "E1|W2" becomes "icLoc IN ('E1', 'W2')". In every other case all MIDLOC rows with a
        ' non-empty locId are passed.
        If MIAccountingInterface.CanDo(IxviLor.Globals.gAcctXfcCapability.canFilterLocations, acctXfc) Then
            If Not String.IsNullOrWhiteSpace(locFilter) Then
                Dim xfcCriteria As String = ""
                Dim locIds As String() = locFilter.Split("|"c)
                For i As Integer = 0 To locIds.Length - 1
                    locIds(i) = locIds(i).Trim
                    If xfcCriteria.Length = 0 Then
                        xfcCriteria = String.Format("icLoc IN ('{0}'", Replace(locIds(i), "'", "''"))
                    Else
                        xfcCriteria &= (String.Format(", '{0}'", Replace(locIds(i), "'", "''")))
                    End If
                Next
                xfcCriteria &= ")"
                mMiLoRows = MiSourceComponent1.DS.Tables("MIDLOC").Select(xfcCriteria)
            Else
                mMiLoRows = MiSourceComponent1.DS.Tables("MIDLOC").Select("locId <> ''")
            End If
        Else
            mMiLoRows = MiSourceComponent1.DS.Tables("MIDLOC").Select("locId <> ''")
        End If
        ' Matches checked entries against the same fields Load used when it added them. This keeps
        ' the check working after Load renames the estimates label.
        Dim invoiceTypesList As New List(Of MIAccountingInterface.readSalesInvoiceTypes)
        If salesTransactionTypesList.CheckedItems.Contains(_salesInvoicesDisplayText) Then
            invoiceTypesList.Add(MIAccountingInterface.readSalesInvoiceTypes.salesInvoices)
        End If
        If salesTransactionTypesList.CheckedItems.Contains(_salesEstimatesQuotesDisplayText) Then
            invoiceTypesList.Add(MIAccountingInterface.readSalesInvoiceTypes.estimates)
        End If
        If salesTransactionTypesList.CheckedItems.Contains(_salesReceiptsDisplayText) Then
            invoiceTypesList.Add(MIAccountingInterface.readSalesInvoiceTypes.salesReceipts)
        End If
        ' The three calls differ only in the item filter argument: the query builder string, a
        ' BETWEEN range, or Nothing for all items.
        If UseItemFilter.Checked Then
            acctXfc.ReadSalesInvoiceInfo(soTable, locFilter, CDec(qtyScale.Value), CInt(baseOffset.Value), offsetUnit.Value, fromOrderDate.Value, toOrderDate.Value, cmbLocId.Value,
                                            fromSORef.Value, toSORef.Value, itemFilter, invoiceTypesList, mMiLoRows)
        ElseIf useItemRange.Checked Then
            ' Appending "" turns a Nothing ValueData into an empty string, and single quotes are
            ' doubled, so the item A'1 becomes 'A''1'.
            Dim itemRangeFilter As String = "MIITEM.itemId BETWEEN '" & Replace(fromItem.ValueData & "", "'", "''") & "' AND '" & Replace(toItem.ValueData & "", "'", "''") & "'"
            acctXfc.ReadSalesInvoiceInfo(soTable, locFilter, CDec(qtyScale.Value), CInt(baseOffset.Value), offsetUnit.Value, fromOrderDate.Value, toOrderDate.Value, cmbLocId.Value,
                                            fromSORef.Value, toSORef.Value, itemRangeFilter, invoiceTypesList, mMiLoRows)
        Else
            acctXfc.ReadSalesInvoiceInfo(soTable, locFilter, CDec(qtyScale.Value), CInt(baseOffset.Value), offsetUnit.Value, fromOrderDate.Value, toOrderDate.Value, cmbLocId.Value,
                                            fromSORef.Value, toSORef.Value, Nothing, invoiceTypesList, mMiLoRows)
        End If
        ' Setting OK before closing tells the caller that retrieval ran. The designer's Cancel
        ' button returns Cancel.
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Close()
    End Sub

    ''' <summary>
    ''' Opens the query builder on MIITEM and restores any saved criteria. On OK it stores the query
    ''' string, serializes the builder into a fresh XmlDocument, shows the readable query and
    ''' selects Use Item Filter.
    ''' </summary>
    Private Sub btnSetItemFilter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetItemFilter.Click
        Using qb As New GallaLio.MIQueryBuilder
            qb.SetContext(Nothing, "MIITEM", Nothing, Me.Text, True, Nothing, False, Nothing)
            If filterXML IsNot Nothing Then
                qb.FromXml(filterXML.DocumentElement, True)
            End If
            qb.ShowDialog(Me)
            If qb.DialogResult = DialogResult.OK Then
                itemFilter = qb.queryString
                filterXML = New System.Xml.XmlDocument
                qb.ToXml(filterXML, filterXML.DocumentElement)
                Me.filterDisplay.Text = qb.GetQueryForDisplay
                UseItemFilter.Checked = True
            End If
        End Using
    End Sub

    ''' <summary>
    ''' The help topic depends on the concrete interface type, with the MIQB topic as the fallback.
    ''' Setting Handled stops the default help handling.
    ''' </summary>
    Private Sub MIAddSOtoForecast_HelpRequested(sender As Object, hlpevent As HelpEventArgs) Handles Me.HelpRequested
        If TypeOf acctXfc Is MISBAInterface Then
            Help.ShowHelp(Me, ClientGlobals.HelpIndex.HelpFileName, HelpNavigator.TopicId, ClientGlobals.HelpIndex.MISBAAddSOToForecast_base)
        ElseIf TypeOf acctXfc Is LorsaNix Then
            Help.ShowHelp(Me, ClientGlobals.HelpIndex.HelpFileName, HelpNavigator.TopicId, ClientGlobals.HelpIndex.MISSAAddSOToForecast_base)
        ElseIf TypeOf acctXfc Is MISAEInterface Then
            Help.ShowHelp(Me, ClientGlobals.HelpIndex.HelpFileName, HelpNavigator.TopicId, ClientGlobals.HelpIndex.MISAEAddSOToForecast_base)
        ElseIf TypeOf acctXfc Is MISPTInterface Then
            Help.ShowHelp(Me, ClientGlobals.HelpIndex.HelpFileName, HelpNavigator.TopicId, ClientGlobals.HelpIndex.MISPTAddSOToForecast_base)
        ElseIf TypeOf acctXfc Is MIQBOInterface Then
            Help.ShowHelp(Me, ClientGlobals.HelpIndex.HelpFileName, HelpNavigator.TopicId, ClientGlobals.HelpIndex.MIQBOAddSOToForecast_base)
        Else
            Help.ShowHelp(Me, ClientGlobals.HelpIndex.HelpFileName, HelpNavigator.TopicId, ClientGlobals.HelpIndex.MIQBAddSOToForecast_base)
        End If
        hlpevent.Handled = True
    End Sub


    ''' <summary>
    ''' Nothing is loaded when acctXfc is Nothing.
    ''' </summary>
    Private Sub MIAddSOtoForecast_Load(sender As Object, e As EventArgs) Handles Me.Load
        If acctXfc IsNot Nothing Then
            If Not acctXfc.CanSpecifySalesLocation(False) Then
                Me.salesLocGroup.Hide()
            Else
                'Adjust Location filter list
                salesLocs = acctXfc.GetSalesLocs
                If salesLocs IsNot Nothing Then
                    For Each loc As Infragistics.Win.ValueListItem In salesLocs
                        ' An item is pre-checked only when it is the single location, so a
                        ' one-location setup passes the empty-selection check in btnAdd_Click
                        ' without user action.
                        Me.salesLocsList.Items.Add(loc.DisplayText, salesLocs.Count = 1)
                    Next
                End If
            End If
            ' When this mapped entry is present it comes first, so SelectedIndex 0 picks it;
            ' otherwise index 0 picks the first MIDLOC locId.
            If acctXfc.useInvoiceSalesLoc Then
                Me.cmbLocId.Items.Add(New Infragistics.Win.ValueListItem("--MAPPED--", acctXfc.rmCommon.GetString("mappedLocation")))
            End If
            For Each loc As DataRow In Me.MiSourceComponent1.DS.Tables("MIDLOC").Rows
                Me.cmbLocId.Items.Add(New Infragistics.Win.ValueListItem(loc.Item("locId"), CStr(loc.Item("locId"))))
            Next
            Me.cmbLocId.SelectedIndex = 0
            If acctXfc.CanReadSalesInvoices() Then
                ' Sales invoices are the only type checked by default.
                Me.salesTransactionTypesList.Items.Add(_salesInvoicesDisplayText, True)
            End If
            ' The label is changed before it is added, so the list entry and the Contains check in
            ' btnAdd_Click use the same text.
            If TypeOf acctXfc Is MIIntacctInterface Then
                _salesEstimatesQuotesDisplayText = "Sales Quotes"
            End If
            If acctXfc.CanReadSalesEstimates Then
                Me.salesTransactionTypesList.Items.Add(_salesEstimatesQuotesDisplayText)
            End If
            If acctXfc.CanReadSalesReceipts Then
                Me.salesTransactionTypesList.Items.Add(_salesReceiptsDisplayText)
            End If
        End If
    End Sub

    ''' <summary>
    ''' These display texts also serve as the keys btnAdd_Click looks for among the checked items.
    ''' </summary>
    Private _salesInvoicesDisplayText As String = "Sales Invoices"
    Private _salesEstimatesQuotesDisplayText As String = "Estimates/Quotes"
    Private _salesReceiptsDisplayText As String = "Sales Receipts"

End Class
