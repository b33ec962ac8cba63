Imports System.Windows.Forms
Imports Microsoft.BusinessSolutions.SmallBusinessAccounting
Imports CalmeRia.Common
Imports IxviLor
Imports IxviLor.ClientGlobals

Imports IxviLor.ClientGlobals.gForms


Public Class MISBASOFinder
    Inherits MIAccountingSOFinder

    Public Sub New(ByRef cmHeader As CurrencyManager, ByRef cmDetails As CurrencyManager, _
                    Optional ByVal singleLine As Boolean = False, _
                    Optional ByVal findMode As soFindMode = soFindMode.linkWO, Optional ByVal salesRef As String = Nothing)
        MyBase.New(cmHeader, cmDetails, singleLine, findMode, salesRef)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim callingAssembly As System.Reflection.Assembly = Me.GetType.Assembly
        ' Upper-casing the three-letter ISO code picks a culture-specific resource set, so an
        ' English culture yields the base name ending in ".SBAResENG".
        Dim threeLetterIsoLanguageName As String = Application.CurrentCulture.ThreeLetterISOLanguageName.ToUpper
        rmLocal = New System.Resources.ResourceManager(callingAssembly.GetName.Name & ".SBARes" & threeLetterIsoLanguageName, _
                                                  callingAssembly)

    End Sub

    ''' <summary>
    ''' Rebuilds both grid tables from scratch on each call: it reads the sales orders in the date
    ''' range, keeps the uninvoiced ones, and fills SalesOrders with one row per order and SODetails
    ''' with one row per distinct item.
    ''' </summary>
    Protected Overrides Sub GetFirst()


        ' With no accounting connection there is nothing to read, so the form closes instead of
        ' showing empty grids.
        If (acctXfc Is Nothing) Then
            Me.Close()
            Return
        End If
        ' Logs on before any accounting data is read; the matching LogOff comes after the scan.
        acctXfc.LogOn(False, False)

        btnGetMore.Hide()
        Cursor = Cursors.WaitCursor
        ' Detail rows are cleared before their parent orders, so both tables start empty for this
        ' run.
        myDS.Tables("SODetails").Clear()
        myDS.Tables("SalesOrders").Clear()

        ' Single-slot argument array for the status message; slot 0 holds the number of the order
        ' being read.
        Dim objStatus(0) As String
        Dim gaugePos As Double

        ' The status dialog shows progress while the orders are read and is disposed in the
        ' Finally block.
        Dim statusDlg As New MIConnectStatus
        Try
            statusDlg.Show()


            'Iterate through all the SOs we know about.
            Dim sodv As DataView = CType(acctXfc, MISBAInterface).SbaInstance. _
            SalesOrders.DataView

            ' Set row filter to the integration date range
            sodv.RowFilter = String.Format("FinancialDateTime >= #{0}# AND FinancialDateTime < #{1}#", _
                                           CDate(fromDate.Value).Date.ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture), _
                                           CDate(toDate.Value).Date.AddDays(1).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture))

            ' Each row the date filter leaves is turned back into a full ISalesOrder through
            ' GetByDataRow.
            For i As Integer = 0 To sodv.Count - 1
                Dim row As DataRowView = sodv.Item(i)

                Dim so As ISalesOrder = CType(CType(acctXfc, MISBAInterface).SbaInstance. _
                                              SalesOrders.GetByDataRow(row.Row), ISalesOrder)
                ' Percentage through the filtered list, e.g. i = 5 of 20 rows gives 25.
                gaugePos = (i / sodv.Count) * 100.0
                ' The message uses objStatus(0) as set so far, which is the number of the most
                ' recent uninvoiced order seen, since it is assigned below.
                statusDlg.UpdateStatus(IxviLor.ClientGlobals.MIUtils.MessageReplace(rmLocal, "readingSOsstatus", objStatus), CInt(gaugePos))

                ' Only orders not yet invoiced are listed; invoiced ones add nothing to either
                ' table.
                If (so.InvoicedStatus = InvoicedStatus.NotInvoiced) Then
                    ' The composite key "number|guid" is the same form ConstructOeOrdNo builds.
                    ' The filter therefore matches work and manufacturing orders linked either by
                    ' the bare order number or by this key.
                    Dim key As String = String.Format("{0}|{1}", so.DocumentDisplayNumber, so.Guid)
                    objStatus(0) = CStr(so.DocumentDisplayNumber)
                    ' Apostrophes are doubled so a quote inside the number or key cannot end the
                    ' quoted filter value early.
                    Dim filterStr As String = String.Format("oeOrdNo = '{0}' OR oeOrdNo = '{1}'", Replace(CStr(so.DocumentDisplayNumber), "'", "''"), Replace(key, "'", "''"))

                    ' Retrieve associated MAS MOs and WOs for later matching
                    MiSourceComponent1.FindByRecSearch("MIWOD", filterStr, -1, Nothing, Nothing, False, 5, True, False)
                    ' The MIWOD and MIMOH rows fetched here for this order are read again for
                    ' every item line below.
                    MiSourceComponent1.FindByRecSearch("MIMOH", filterStr, -1, Nothing, Nothing, False, 5, True, False)

                    ' The order row is built here, but it is only added to the table when its
                    ' first new detail row is added. An order with no item lines never appears.
                    Dim orderRow As DataRow = myDS.Tables("SalesOrders").NewRow
                    orderRow("OrderRef") = so.DocumentDisplayNumber
                    orderRow("TxnId") = so.Guid.ToString
                    If Not so.DeliveryDate.IsNull Then orderRow("Date") = so.DeliveryDate.Value
                    orderRow("Customer") = so.CustomerName
                    If (so.InternalComments IsNot Nothing) Then orderRow("Memo") = so.InternalComments

                    ' Enter MAS work order(s) (if any)
                    If (MiSourceComponent1.DS.Tables("MIWOD").Rows.Count > 0) Then
                        ' Starts as an empty string so work order ids can be joined with ", ",
                        ' e.g. "W1, W2".
                        orderRow("SBMWO") = ""
                        For Each woDetRow As DataRow In MiSourceComponent1.DS.Tables("MIWOD").Rows
                            If (orderRow("SBMWO").Length > 0) Then
                                orderRow("SBMWO") &= ", "
                            End If
                            orderRow("SBMWO") &= woDetRow("wohId")
                            ' Each pass overwrites the description. With one work order it is that
                            ' order's description.
                            orderRow("SBMWODescr") = woDetRow("wohId@MIWOH>descr")
                        Next
                        ' With more than one work order, a single description would be misleading,
                        ' so a generic resource text replaces it.
                        If (MiSourceComponent1.DS.Tables("MIWOD").Rows.Count > 1) Then
                            ' multiple WOs
                            orderRow("SBMWODescr") = rmCommon.GetString("SOFinder.multipleWOs")
                        End If
                    End If

                    ' Enter MAS MO(s) (if any)
                    If (MiSourceComponent1.DS.Tables("MIMOH").Rows.Count > 0) Then
                        ' Manufacturing orders are joined the same way as work orders, and the
                        ' description follows the same one-or-many rule.
                        orderRow("SBMMO") = ""
                        For Each moRow As DataRow In MiSourceComponent1.DS.Tables("MIMOH").Rows
                            If (orderRow("SBMMO").Length > 0) Then
                                orderRow("SBMMO") &= ", "
                            End If
                            orderRow("SBMMO") &= moRow("mohId")
                            orderRow("SBMMODescr") = moRow("descr")
                        Next
                        If (MiSourceComponent1.DS.Tables("MIMOH").Rows.Count > 1) Then
                            ' multiple MOs
                            orderRow("SBMMODescr") = rmCommon.GetString("SOFinder.multipleMOs")
                        End If
                    End If

                    ' Ensures the order row is added once, together with its first detail row.
                    Dim addOrderRow As Boolean = True
                    Dim lineCount As Integer = 0
                    For iLine As Integer = 0 To so.SalesOrderLines.Count - 1
                        If (TypeOf (so.SalesOrderLines.Item(iLine)) Is IDescriptionLine) Then
                            lineCount = lineCount + 1
                        ElseIf (TypeOf (so.SalesOrderLines.Item(iLine)) Is IItemLine) Then
                            lineCount = lineCount + 1
                            Dim line As IItemLine = CType(so.SalesOrderLines.Item(iLine), IItemLine)

                            ' The accounting item name is what gets matched against the
                            ' manufacturing item's sales reference.
                            Dim lineItemId As String = line.LineItem.Name
                            If ((Me.transferSalesRef IsNot Nothing) AndAlso (lineItemId <> Me.transferSalesRef)) Then
                                Continue For
                            End If

                            Dim excludeItem As Boolean = False
                            Dim detailRow As DataRow = myDS.Tables("SODetails").NewRow()

                            detailRow("Item") = lineItemId
                            detailRow("ItemDescr") = line.LineItem.SalesDescription
                            detailRow("OrderRef") = so.DocumentDisplayNumber
                            detailRow("TxnId") = so.Guid.ToString
                            detailRow("Line") = lineCount

                            ' With a target item set, the lookup is by manufacturing item id.
                            ' Otherwise it is by the sales reference equal to the line's item
                            ' name.
                            If (targetItemId IsNot Nothing) Then
                                filterStr = String.Format("itemId = '{0}'", Replace(targetItemId, "'", "''"))
                            Else
                                filterStr = String.Format("sales = '{0}'", Replace(lineItemId, "'", "''"))
                            End If
                            ' Only the first matching item row is used. When none matches,
                            ' SBMItem, itemType and revId stay unset.
                            MiSourceComponent1.FindByRecSearch("MIITEM", filterStr, 0, Nothing, Nothing, False, 5, True, False)
                            If (MiSourceComponent1.DS.Tables("MIITEM").Rows.Count > 0) Then
                                Dim itemRow As DataRow = MiSourceComponent1.DS.Tables("MIITEM").Rows(0)

                                If (transferSalesRef Is Nothing) Then
                                    If (itemRow("sales") <> lineItemId) Then
                                        Continue For
                                    End If
                                ElseIf (targetItemId IsNot Nothing) Then
                                    If (itemRow("itemId") <> targetItemId) Then
                                        Continue For
                                    End If
                                End If
                                ' Links the accounting line to the manufacturing item, whose id
                                ' drives the work and manufacturing order matching below.
                                detailRow("SBMItem") = itemRow("itemId")
                                detailRow("itemType") = itemRow("type")
                                detailRow("revId") = itemRow("revId")
                            End If

                            ' Enter MAS work order(s) (if any)
                            If (MiSourceComponent1.DS.Tables("MIWOD").Rows.Count > 0) Then
                                ' determine which work orders are associated with this sales order line
                                detailRow("WOLine") = ""
                                detailRow("SBMWO") = ""
                                For Each woDetRow As DataRow In MiSourceComponent1.DS.Tables("MIWOD").Rows
                                    ' A work order detail belongs to this line only when its part
                                    ' is this line's item and that part is a BuildIt item.
                                    If ((Not IsDBNull(detailRow("SBMItem"))) AndAlso (woDetRow("partId") = detailRow("SBMItem")) AndAlso _
                                        (woDetRow("partId@MIITEM>type") = gItemType.BuildIt)) Then
                                        If (detailRow("SBMWO").Length > 0) Then
                                            detailRow("SBMWO") &= ", "
                                        End If
                                        detailRow("SBMWO") &= woDetRow("wohId")
                                        If (detailRow("WOLine").Length > 0) Then
                                            detailRow("WOLine") &= ", "
                                        End If
                                        ' Each entry pairs the work order with its detail line,
                                        ' e.g. "W100-2".
                                        detailRow("WOLine") &= String.Format("{0}-{1}", woDetRow("wohId"), woDetRow("lineNbr"))
                                        excludeItem = True
                                    End If
                                Next
                            End If

                            ' Enter MAS MO(s) (if any)
                            If (MiSourceComponent1.DS.Tables("MIMOH").Rows.Count > 0) Then
                                detailRow("SBMMO") = ""
                                For Each moRow As DataRow In MiSourceComponent1.DS.Tables("MIMOH").Rows
                                    ' A manufacturing order belongs to this line when its build
                                    ' item is this line's item.
                                    If ((Not IsDBNull(detailRow("SBMItem"))) AndAlso (moRow("buildItem") = detailRow("SBMItem"))) Then
                                        If (detailRow("SBMMO").Length > 0) Then
                                            detailRow("SBMMO") &= ", "
                                        End If
                                        detailRow("SBMMO") &= moRow("mohId")
                                        excludeItem = True
                                    End If
                                Next
                            End If

                            detailRow("Qty") = line.Quantity
                            ' Looks for an existing detail row of the same order and item. A Guid
                            ' string contains no apostrophes, so only the item name is escaped.
                            filterStr = String.Format("TxnId = '{0}' AND Item = '{1}'", _
                                detailRow("TxnId"), _
                                detailRow("Item").ToString.Replace("'", "''"))

                            Dim itemRows As DataRow() = Me.myDS.Tables("SODetails").Select(filterStr, "Item ASC")
                            If (itemRows IsNot Nothing) AndAlso (itemRows.Length > 0) Then
                                ' Repeated lines for one item merge into one row. For example,
                                ' lines of 3 and 2 of item A give one row with Qty 5, keeping the
                                ' first line's Line number. The order links are overwritten with
                                ' the latest values.
                                itemRows(0).Item("Qty") += detailRow("Qty")
                                itemRows(0).Item("SBMMO") = detailRow("SBMMO")
                                itemRows(0).Item("SBMWO") = detailRow("SBMWO")
                                itemRows(0).Item("WOLine") = detailRow("WOLine")
                            Else
                                If (addOrderRow) Then
                                    Me.myDS.Tables("SalesOrders").Rows.Add(orderRow)
                                End If

                                Me.myDS.Tables("SODetails").Rows.Add(detailRow)
                                addOrderRow = False
                            End If
                        End If
                    Next
                End If
            Next
        Finally
            ' The status dialog is disposed whether the scan finishes or throws.
            If (statusDlg IsNot Nothing) Then
                statusDlg.Dispose()
            End If
            Cursor = Cursors.Default
            acctXfc.LogOff(False)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the "number|guid" key from a grid row, so a link written with it is matched by the
    ''' oeOrdNo filter on the next GetFirst.
    ''' </summary>
    Protected Overrides Function ConstructOeOrdNo(ByRef gr As Infragistics.Win.UltraWinGrid.UltraGridRow) As String

        Return gr.Cells("OrderRef").Value & "|" & gr.Cells("TxnId").Value

    End Function

    Private Sub MISBASOFinder_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        Help.ShowHelp(Me, IxviLor.ClientGlobals.HelpIndex.HelpFileName, HelpNavigator.TopicId, HelpIndex.MISBASOFinder_base)
        hlpevent.Handled = True
    End Sub

   
    ''' <summary>
    ''' Location selection does not apply here, so its controls and the location columns are hidden.
    ''' Band 0 holds orders and band 1 holds their detail lines.
    ''' </summary>
    Private Sub MISBASOFinder_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        lblFromLocation.Hide()
        cmbFromLocation.Hide()
        ' "Line" column is hidden in the SODetailsGrid
        Me.SalesOrdersGrid.DisplayLayout.Bands(1).Columns("Line").Hidden = True
        Me.SalesOrdersGrid.DisplayLayout.Bands(0).Columns("SalesLoc").Hidden = True
        Me.SalesOrdersGrid.DisplayLayout.Bands(0).Columns("SalesLocDesc").Hidden = True
        Me.SalesOrdersGrid.DisplayLayout.Bands(1).Columns("SalesLoc").Hidden = True
        Me.SalesOrdersGrid.DisplayLayout.Bands(1).Columns("SalesLocDesc").Hidden = True

        ' In the details band the date is hidden; it is shown on the order row.
        Me.SalesOrdersGrid.DisplayLayout.Bands(1).Columns("Date").Hidden = True
    End Sub

End Class
