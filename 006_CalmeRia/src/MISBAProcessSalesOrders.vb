Imports Infragistics.Win.UltraWinGrid
Imports IxviLor.ClientGlobals
Imports Infragistics.Win
Imports Microsoft.BusinessSolutions.SmallBusinessAccounting

''' <summary>
''' Specializes the base sales-order processing form for the Small Business Accounting connection.
''' It fills the SalesOrders and SODetails tables of myDS from the accounting company. It also
''' overrides how an order key and a transfer quantity are taken from a grid row.
''' </summary>
Public Class MISBAProcessSalesOrders

    Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
		Dim thisAssembly As System.Reflection.Assembly = Me.GetType().Assembly
		' The resource name ends with the upper-cased three-letter language name of the current
		' culture. For an English culture that gives "ENG", so the base name is the assembly name
		' plus ".SBAResENG".
		Dim m_sAcctLangRes As String = System.Windows.Forms.Application.CurrentCulture.ThreeLetterISOLanguageName.ToUpper()
		' Every later rmLocal.GetString call in this form depends on this resource manager having
		' been created here.
		rmLocal = New System.Resources.ResourceManager(thisAssembly.GetName.Name & ".SBARes" & m_sAcctLangRes, thisAssembly)

    End Sub

    ''' <summary>
    ''' Hides the location picker, the Get More button and the location, date and linked-order
    ''' columns before the first fetch. The column keys must exist in the band schemas, or the
    ''' indexer lookups fail.
    ''' </summary>
    Private Sub MISBAProcessSalesOrders_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
		lblFromLocation.Hide()
		cmbFromLocation.Hide()
		Dim workingBand As UltraGridBand = SalesOrdersGrid.DisplayLayout.Bands(1)
		workingBand.Columns("BackOrder").Header.Caption = rmLocal.GetString("colCaption.BackOrder")
		workingBand.Columns("BackOrder").CellAppearance.TextHAlign = Infragistics.Win.HAlign.Center
        workingBand.Columns("SBMWO").Hidden = True
        workingBand.Columns("SBMMO").Hidden = True
        SalesOrdersGrid.DisplayLayout.Bands(0).Columns("SalesLoc").Hidden = True
        SalesOrdersGrid.DisplayLayout.Bands(0).Columns("SalesLocDesc").Hidden = True
        SalesOrdersGrid.DisplayLayout.Bands(1).Columns("SalesLoc").Hidden = True
        SalesOrdersGrid.DisplayLayout.Bands(1).Columns("SalesLocDesc").Hidden = True
		SalesOrdersGrid.DisplayLayout.Bands(1).Columns("Date").Hidden = True
		btnGetMore.Hide()
        ' Loads at once without asking, because confirm defaults to False.
        GetFirst()
	End Sub

	Public Overrides Sub GetFirst(Optional ByVal confirm As Boolean = False)
		' Only a No answer on the confirm prompt stops the fetch. In that case an open accounting
		' session is closed and the grid keeps its current rows.
		If confirm Then
			If MessageBox.Show(rmLocal.GetString("askFetchSalesOrders"), "", System.Windows.Forms.MessageBoxButtons.YesNo, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.No Then
				If acctXfc.IsLoggedOn Then
					acctXfc.LogOff(False)
				End If
				Return
			End If
		End If
		btnFind.Enabled = False

		If acctXfc IsNot Nothing Then
			' A failed logon exits before anything is cleared, so the previous results and the
			' normal cursor remain.
			If Not acctXfc.LogOn(False, False) Then
				Exit Sub
			End If
			Me.Cursor = Cursors.WaitCursor
			' Both tables are emptied so each fetch rebuilds the grid; rows from an earlier date
			' range never mix with the new ones.
			myDS.Tables("SODetails").Clear()
			myDS.Tables("SalesOrders").Clear()

			' args(0) feeds the status message. It is Nothing on the first pass and is set only
			' for open orders after the status call, so the message shows the last open order
			' already read.
			Dim args(0) As String
			Dim percentDone As Double

			Using progress As New MIConnectStatus
				progress.Show()
				Dim salesOrderView As System.Data.DataView = CType(CType(CType(acctXfc, MISBAInterface).SbaInstance, Microsoft.BusinessSolutions.SmallBusinessAccounting.ISmallBusinessInstance).SalesOrders, Microsoft.BusinessSolutions.SmallBusinessAccounting.IBaseView).DataView
				' Both bounds are inclusive of whole days, and the dates are written in the
				' invariant format that filter expressions expect.
				salesOrderView.RowFilter = String.Format("FinancialDateTime >= #{0}# AND FinancialDateTime < #{1}#", CDate(fromDate.Value).Date.ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture), CDate(toDate.Value).Date.AddDays(1).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture))
				Dim currentOrder As Microsoft.BusinessSolutions.SmallBusinessAccounting.ISalesOrder

				For i As Integer = 0 To salesOrderView.Count - 1
					Dim iter As System.Data.DataRowView = salesOrderView.Item(CInt(i))
					' Maps each filtered view row back to its sales order object, so the typed
					' status, line and contract properties below can be read.
					currentOrder = CType(CType(CType(acctXfc, MISBAInterface).SbaInstance, Microsoft.BusinessSolutions.SmallBusinessAccounting.ISmallBusinessInstance).SalesOrders, Microsoft.BusinessSolutions.SmallBusinessAccounting.IBaseMasterView).GetByDataRow(iter.Row)
					' Uses the position before the order is processed. For example, index 3 of 12
					' gives 3 / 12 * 100 = 25, so the bar never reaches 100 inside the loop.
					percentDone = i / salesOrderView.Count * 100.0
					progress.UpdateStatus(MIUtils.MessageReplace(rmLocal, "readingSOsstatus", args), CInt(percentDone))

					Dim insertedHeader As Boolean = False
					' Orders that are not Open are skipped entirely, lines included.
					If currentOrder.InvoicedStatus = Microsoft.BusinessSolutions.SmallBusinessAccounting.InvoicedStatus.Open Then ' only consider open orders
						Dim oeOrdNoNewFormat As String
						' Linked records may hold the order number alone or as number|Guid, so the
						' filter matches either form. ConstructOeOrdNo builds the second form.
						oeOrdNoNewFormat = String.Format("{0}|{1}", currentOrder.DocumentDisplayNumber, currentOrder.Guid)
						args(0) = currentOrder.DocumentDisplayNumber
						Dim searchFilter As String
                        searchFilter = String.Format("oeOrdNo = '{0}' OR oeOrdNo = '{1}'", SanitizeFilter(currentOrder.DocumentDisplayNumber), SanitizeFilter(oeOrdNoNewFormat))
						' MIWOD and MIMOH now hold this order's linked records. Both the header
						' and every item line below reuse them, while only MIITEM is requeried
						' inside the line loop.
						MiSourceComponent1.FindByRecSearch("MIWOD", searchFilter, -1, Nothing, Nothing, False, 5.0, True, False)
						MiSourceComponent1.FindByRecSearch("MIMOH", searchFilter, -1, Nothing, Nothing, False, 5.0, True, False)
						' With Exclude Processed checked, any order already having an MIWOD or
						' MIMOH row is skipped. When it is unchecked, every open order goes on.
						If Not chkExcludeProcessed.Checked OrElse ((MiSourceComponent1.DS.Tables("MIWOD").Rows.Count = 0) AndAlso (MiSourceComponent1.DS.Tables("MIMOH").Rows.Count = 0)) Then
							' The header is added to SalesOrders only when its first qualifying
							' detail row is found, so orders without one never appear.
							Dim soheader As DataRow = myDS.Tables("SalesOrders").NewRow
							soheader("OrderRef") = currentOrder.DocumentDisplayNumber
							soheader("TxnId") = currentOrder.Guid.ToString
							' The delivery date is preferred; the financial date is used when it
							' is null.
							If Not CType(currentOrder, Microsoft.BusinessSolutions.SmallBusinessAccounting.IContract).DeliveryDate.IsNull Then
								soheader("Date") = CType(currentOrder, Microsoft.BusinessSolutions.SmallBusinessAccounting.IContract).DeliveryDate.Value
							Else
								soheader("Date") = currentOrder.FinancialDateTime
							End If
							soheader("Customer") = currentOrder.CustomerName
							If CType(currentOrder, Microsoft.BusinessSolutions.SmallBusinessAccounting.IContract).InternalComments IsNot Nothing Then
								soheader("Memo") = CType(currentOrder, Microsoft.BusinessSolutions.SmallBusinessAccounting.IContract).InternalComments
							End If
							' Joins wohId values with commas, so rows 101 and 102 give "101,102".
							' More than one row replaces the description with the localized
							' multiple text.
							If (MiSourceComponent1.DS.Tables("MIWOD").Rows.Count > 0) Then
								soheader("SBMWO") = ""
								For Each row As DataRow In MiSourceComponent1.DS.Tables("MIWOD").Rows
									If (soheader("SBMWO").Length > 0) Then soheader("SBMWO") &= ","
									soheader("SBMWO") &= row("wohId")
									soheader("SBMWODescr") = row("wohId@MIWOH>descr")
								Next
								If (MiSourceComponent1.DS.Tables("MIWOD").Rows.Count > 1) Then soheader("SBMWODescr") = rmCommon.GetString("SOFinder.multipleWOs")
							End If
							' Same joining as for work orders, using mohId and the MIMOH descr.
							If (MiSourceComponent1.DS.Tables("MIMOH").Rows.Count > 0) Then
								soheader("SBMMO") = ""
								For Each row As DataRow In MiSourceComponent1.DS.Tables("MIMOH").Rows
									If (soheader("SBMMO").Length > 0) Then soheader("SBMMO") &= ","
									soheader("SBMMO") &= row("mohId")
									soheader("SBMMODescr") = row("descr")
								Next
								If (MiSourceComponent1.DS.Tables("MIMOH").Rows.Count > 1) Then soheader("SBMMODescr") = rmCommon.GetString("SOFinder.multipleMOs")
							End If

							Dim lineCount As Integer = 0
							For j As Integer = 0 To currentOrder.SalesOrderLines.Count - 1
                                'The only valid eInsight document line items are Description Lines and Item Lines, skip all other
								If TypeOf currentOrder.SalesOrderLines.Item(j) Is IDescriptionLine Then
									lineCount += 1
								ElseIf TypeOf currentOrder.SalesOrderLines.Item(j) Is IItemLine Then
									lineCount += 1
									Dim soIL As IItemLine = CType(currentOrder.SalesOrderLines.Item(j), IItemLine)
									Dim item As String = CType(soIL.LineItem, Microsoft.BusinessSolutions.SmallBusinessAccounting.IAccount).Name
									Dim soDetail As DataRow = myDS.Tables("SODetails").NewRow
									soDetail("Item") = item
									soDetail("ItemDescr") = soIL.LineItem.SalesDescription
									soDetail("OrderRef") = currentOrder.DocumentDisplayNumber
									soDetail("TxnId") = currentOrder.Guid.ToString
									soDetail("Line") = lineCount
									Dim sumInfoSearchFilter As String = String.Format("sales = '{0}'", SanitizeFilter(item))
									' Finds the item whose sales field equals the accounting item
									' name and uses only the first match. An unmatched line gets
									' no detail row and cannot cause its header to be added.
									MiSourceComponent1.FindByRecSearch("MIITEM", sumInfoSearchFilter, 0, Nothing, Nothing, False, 5.0, True, False)
									If (MiSourceComponent1.DS.Tables("MIITEM").Rows.Count > 0) Then
										Dim partRow As DataRow = MiSourceComponent1.DS.Tables("MIITEM").Rows(0)
										soDetail("SBMItem") = partRow("itemId")
										soDetail("itemType") = partRow("type")
										soDetail("itemTrack") = partRow("track")
										soDetail("revId") = partRow("revId")
										' With FG Only checked, a non-finished item still
										' qualifies if a linked record below matches it, because
										' those matches set populateThisRow to True.
										Dim populateThisRow As Boolean = Not chkFGOnly.Checked OrElse (partRow("type") = gItemType.Finished)
										If (MiSourceComponent1.DS.Tables("MIMOH").Rows.Count > 0) Then
											soDetail("SBMMO") = ""
											For Each row As DataRow In MiSourceComponent1.DS.Tables("MIMOH").Rows
												' Only MIMOH rows whose buildItem equals this item
												' are listed, joined with ", ".
												If (row("buildItem") = soDetail("SBMItem")) Then
													If (soDetail("SBMMO").Length > 0) Then soDetail("SBMMO") &= ", "
													soDetail("SBMMO") &= row("mohId")
													populateThisRow = True
												End If
											Next
										End If
										If (MiSourceComponent1.DS.Tables("MIWOD").Rows.Count > 0) Then
											soDetail("WOLine") = ""
											soDetail("SBMWO") = ""
											For Each row As DataRow In MiSourceComponent1.DS.Tables("MIWOD").Rows
												If ((row("partId") = soDetail("SBMItem")) AndAlso (row("partId@MIITEM>type") = gItemType.Finished)) Then
													If (soDetail("SBMWO").Length > 0) Then soDetail("SBMWO") &= ", "
													soDetail("SBMWO") &= row("wohId")
													If (soDetail("WOLine").Length > 0) Then soDetail("WOLine") &= ", "
													soDetail("WOLine") &= $"{row("wohId")}-{row("lineNbr")}"
													populateThisRow = True
												End If
											Next
										End If
										If (populateThisRow) Then
											If (Not insertedHeader) Then
												myDS.Tables("SalesOrders").Rows.Add(soheader)
												insertedHeader = True
											End If
											' Qty and BackOrder are set only on rows that are
											' kept.
											soDetail("Qty") = soIL.Quantity
											soDetail("BackOrder") = soIL.BackOrder.Value
											myDS.Tables("SODetails").Rows.Add(soDetail)
										End If
									End If
								End If
							Next
						End If
					End If
				Next
			End Using
			Me.Cursor = Cursors.Default
			' Closes the session opened above once every order has been read.
			acctXfc.LogOff(False)
		End If
	End Sub

	''' <summary>
	''' Builds number|Guid from the row, matching the second form that GetFirst searches for in
	''' oeOrdNo.
	''' </summary>
	Protected Overrides Function ConstructOeOrdNo(ByRef gr As UltraWinGrid.UltraGridRow) As String
        Return gr.Cells("OrderRef").Value & "|" & gr.Cells("TxnId").Value
    End Function

	''' <summary>
	''' Returns the full ordered Qty, negated when reverse is True, so Qty 5 gives -5. BackOrder is
	''' not consulted and noTransferNoBackorders is left unchanged.
	''' </summary>
	Protected Overrides Function ComputeTransferQty(ByRef gr As UltraWinGrid.UltraGridRow, ByVal reverse As Boolean, ByRef noTransferNoBackorders As String) As Double
		Dim xferQty As Double = gr.Cells("Qty").Value
		If reverse Then xferQty = -xferQty
		Return xferQty
	End Function

	Private Sub SalesOrdersGrid_ClickCellButton(ByVal sender As Object, ByVal e As CellEventArgs) Handles SalesOrdersGrid.ClickCellButton
		' Only the OrderRef button opens the order, looked up by its display number.
		If (e.Cell.Column.Key = "OrderRef") Then
			acctXfc.DisplaySalesOrder(CStr(e.Cell.Row.Cells("OrderRef").Value), 0)
		End If
	End Sub

	Public Overrides Sub ShowHelp()
		Help.ShowHelp(Me, IxviLor.ClientGlobals.HelpIndex.HelpFileName, HelpNavigator.TopicId, IxviLor.ClientGlobals.HelpIndex.MISBAProcessSalesOrders_base)
	End Sub

	Private Sub MISBAProcessSalesOrders_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
		Me.ShowHelp()
		' Marking the event handled stops the help request from passing on to parent controls.
		hlpevent.Handled = True
	End Sub

	''' <summary>
	''' Refetches after a work order detail form closes, asking the user first. There is no Handles
	''' clause, so this runs only if attached with AddHandler.
	''' </summary>
	Private Sub MIWorkOrderDetails_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs)
		GetFirst(True)
	End Sub

	''' <summary>
	''' Same refetch-with-confirmation for a closed MO detail form, also without a Handles clause.
	''' </summary>
	Private Sub MIMODetails_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs)
		GetFirst(True)
	End Sub
End Class
