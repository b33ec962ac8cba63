Imports CalmeRia.MIAccountingInterface

Public Class MISAEProcessSalesOrders
    Inherits MIProcessSalesOrders

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        ' Get our own resource manager
        Dim asm As System.Reflection.Assembly = Me.GetType.Assembly
        Dim curCultureStr As String = Windows.Forms.Application.CurrentCulture.ThreeLetterISOLanguageName.ToUpper
        rmLocal = New System.Resources.ResourceManager(asm.GetName().Name + ".SAERes" & curCultureStr, asm)

    End Sub

    Public Overrides Sub ShowHelp()
        Windows.Forms.Help.ShowHelp(Me, IxviLor.ClientGlobals.HelpIndex.HelpFileName, HelpNavigator.TopicId, IxviLor.ClientGlobals.HelpIndex.MISAEProcessSalesOrders_base)
    End Sub

    ''' <summary>
    ''' Setting Handled stops the help request from also reaching parent controls, so only this
    ''' screen's topic opens.
    ''' </summary>
    Private Sub MISAEProcessSalesOrders_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        ShowHelp()
        hlpevent.Handled = True
    End Sub

    ''' <summary>
    ''' Load hides controls this variant does not use, then signs on to the accounting system and
    ''' offers to load orders. If there is no accounting interface or sign-on fails, the grid stays
    ''' empty.
    ''' </summary>
    Private Sub MISAEProcessSalesOrders_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' GetFirst below loads every matching order in one pass, without fetching in batches, so
        ' this button has nothing to do here.
        btnGetMore.Hide()

        ' Band 0 is the order header row and band 1 is its lines. SBMWO and SBMMO are still filled
        ' on the header at 311-318 but kept out of sight.
        SalesOrdersGrid.DisplayLayout.Bands(0).Columns("SalesLoc").Hidden = True
        SalesOrdersGrid.DisplayLayout.Bands(0).Columns("SalesLocDesc").Hidden = True
        SalesOrdersGrid.DisplayLayout.Bands(0).Columns("SBMWO").Hidden = True
        SalesOrdersGrid.DisplayLayout.Bands(0).Columns("SBMWODescr").Hidden = True
        SalesOrdersGrid.DisplayLayout.Bands(0).Columns("SBMMO").Hidden = True
        SalesOrdersGrid.DisplayLayout.Bands(0).Columns("SBMMODescr").Hidden = True

        ' Location is read per detail line at 398, so it is shown on the line band only.
        SalesOrdersGrid.DisplayLayout.Bands(1).Columns("SalesLoc").Hidden = False
        SalesOrdersGrid.DisplayLayout.Bands(1).Columns("SalesLocDesc").Hidden = True
        SalesOrdersGrid.DisplayLayout.Bands(1).Columns("BackOrder").Hidden = True

        refSpecificSOLine = True

        If acctXfc Is Nothing Then
            Return
        End If
        If Not acctXfc.LogOn(False, False) Then
            Return
        End If
        ' Selecting allLocsVal leaves the detail filter at 279 without a location clause, so lines
        ' from every location are read.
        acctXfc.FillSalesLocsCombo(cmbFromLocation, True, False)
        cmbFromLocation.Value = allLocsVal
        ' Passing True makes GetFirst ask first; answering No logs off again.
        GetFirst(True)
    End Sub

    ''' <summary>
    ''' Rebuilds both tables from the accounting system. Each matching order header is read, then
    ''' its open lines. Each line is matched to a work order line, manufacturing order or mapped
    ''' item. An order appears only if at least one of its lines qualifies. It always ends by
    ''' logging off and showing any collected errors.
    ''' </summary>
    Public Overrides Sub GetFirst(Optional ByVal confirm As Boolean = False)
        Dim SalesLocs As Object
        Dim HeaderView As Object
        Dim DetailView As Object
        If acctXfc Is Nothing Then
            Return
        End If
        If confirm Then
            If MessageBox.Show(rmLocal.GetString("askFetchSalesOrders"), "", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                If acctXfc.IsLoggedOn Then
                    acctXfc.LogOff(False)
                End If
                Return
            End If
        End If
        If Not acctXfc.IsLoggedOn Then
            If Not acctXfc.LogOn(False, False) Then
                Return
            End If
        End If

        ' Disable find button to prevent parallel find operations
        btnFind.Enabled = False

        Me.Cursor = Cursors.WaitCursor

        ' Clear the detail grid so we don't post these details to the master in case of error
        myDS.Tables("SODetails").Clear()

        ' Now clear the master grid
        myDS.Tables("SalesOrders").Clear()

        ' Then fetch all the selected orders from the accounting database
        Dim arg(0) As String
        ' Progress for the status window: with 12 orders counted, the 3rd fetched gives (3 / 12) *
        ' 100 = 25.
        Dim loopOnPct As Double
        Dim OrderCount As Integer
        Dim orderStatus As New MIConnectStatus
        orderStatus.Show()

        Try
            Dim sellingCmpList As Array = CType(acctXfc, MISAEInterface).CreateAccpacCmpList(6)
            Dim shipFromCmpList As Array = CType(acctXfc, MISAEInterface).CreateAccpacCmpList(1)
            ' Opens the location, order header and order detail views; the late-bound calls below
            ' depend on these objects.
            CType(acctXfc, MISAEInterface).OpenView(SalesLocs, "IC0370", True)
            CType(acctXfc, MISAEInterface).OpenView(HeaderView, "OE0520", True)
            CType(acctXfc, MISAEInterface).OpenView(DetailView, "OE0500", True)


            ' Composing header and detail ties each to the other through slot 0. Each
            ' DetailView.Browse at 285 then walks only the lines of the header currently fetched.
            sellingCmpList(0) = DetailView
            shipFromCmpList(0) = HeaderView
            HeaderView.Compose(sellingCmpList)
            DetailView.Compose(shipFromCmpList)
            HeaderView.Init()

            Dim i As Integer = 0
            Dim ordsNotProcessed As New HashSet(Of String)
            ' Always drops orders on hold, those with COMPLETE of 3 or more, and type 3. Type 4 is
            ' dropped too unless Include Quotes is checked.
            Dim filter As String = "ONHOLD = 0 AND COMPLETE < 3 AND TYPE != 3"
            If chkIncludeQuotes.Checked = False Then
                filter &= " AND TYPE != 4"
            End If
            ' Dates are formatted as yyyyMMdd numbers so EXPDATE compares by range. Both ends are
            ' inclusive.
            filter = filter & " AND EXPDATE >= " & CDate(fromDate.Value).ToString("yyyyMMdd") & " AND EXPDATE <= " & CDate(toDate.Value).ToString("yyyyMMdd")
            HeaderView.Init()
            ' The count only drives the progress percentage. The rows themselves come from the
            ' Browse/Fetch loop.
            OrderCount = HeaderView.FilterCount(filter, 0)

            HeaderView.Browse(filter, True)
            While HeaderView.Fetch(False)
                Dim ordNumber As String = HeaderView.Fields.FieldByName("ORDNUMBER").Value
                arg(0) = ordNumber
                i += 1
                loopOnPct = ((i / OrderCount) * 100)
                orderStatus.UpdateStatus(IxviLor.ClientGlobals.MIUtils.MessageReplace(rmLocal, "readingSOsstatus", arg), loopOnPct)

                ' The order-number filter used for the work order and manufacturing order lookups.
                ' It is replaced by an item filter at 366, but only after the lookup for this
                ' order has already run, and it is rebuilt for the next order.
                Dim ohStr As String = "oeOrdNo = '" & SanitizeFilter(ordNumber) & "'"

                ' We need to only pull in the orders that have lines which have not been fulfilled in full
                Dim SORow As DataRow
                ' The header row is built now but added to the table only when the first
                ' qualifying line is found at 395. Orders with no qualifying line never reach the
                ' grid.
                SORow = myDS.Tables("SalesOrders").NewRow
                SORow.Item("OrderRef") = ordNumber
                SORow.Item("TxnId") = HeaderView.Fields.FieldByName("ORDUNIQ").Value
                SORow.Item("Date") = HeaderView.Fields.FieldByName("ORDDATE").Value
                SORow.Item("Customer") = HeaderView.Fields.FieldByName("CUSTOMER").Value
                SORow.Item("Memo") = HeaderView.Fields.FieldByName("REFERENCE").Value

                'Now get the details
                Dim detailFilter As String = "LINETYPE = 1 AND COMPLETE = 0 AND QTYORDERED > QTYSHIPPED"
                ' The location value is taken from the combo as it stands when the order is read.
                If cmbFromLocation.Value <> allLocsVal Then
                    detailFilter &= " AND LOCATION = """ & cmbFromLocation.Value & """"
                End If
                ' soRowPending tracks whether the header row is still unadded. lookupPending makes
                ' the MIWOD/MIMOH searches run once per order, on its first fetched line.
                Dim soRowPending As Boolean = True
                Dim lookupPending As Boolean = True

                DetailView.Browse(detailFilter, True)
                While DetailView.Fetch(False)
                    Dim woAdded As Boolean = False
                    Dim moAdded As Boolean = False
                    Dim includeLine As Boolean = False
                    Dim Item As String = DetailView.Fields.FieldByName("ITEM").Value
                    Dim DT As DataRow = myDS.Tables("SODetails").NewRow
                    DT.Item("Item") = Item
                    DT.Item("ItemDescr") = DetailView.Fields.FieldByName("DESC").Value
                    DT.Item("OrderRef") = ordNumber
                    DT.Item("TxnId") = HeaderView.Fields.FieldByName("ORDUNIQ").Value
                    DT.Item("Line") = DetailView.Fields.FieldByName("DETAILNUM").Value
                    ' The line's expected date is copied only when the view returns one; otherwise
                    ' Date stays DBNull.
                    If DetailView.Fields.FieldByName("EXPDATE").Value IsNot Nothing AndAlso Not IsDBNull(DetailView.Fields.FieldByName("EXPDATE").Value) Then
                        DT.Item("Date") = DetailView.Fields.FieldByName("EXPDATE").Value
                    End If
                    ' Tweaking logic below to control lookup behavior appropriately
                    '
                    If soRowPending Then
                        ' Both result tables stay loaded for the rest of this order's lines, which
                        ' are matched against them below.
                        If lookupPending Then

                            ' Bring the SBM references on the SO if present
                            MiSourceComponent1.FindByRecSearch("MIWOD", ohStr, -1, Nothing, Nothing, False, 5, True, False)       ' look for header now
                            MiSourceComponent1.FindByRecSearch("MIMOH", ohStr, -1, Nothing, Nothing, False, 5, True, False)       ' look for header now
                            ' get the wo
                            If MiSourceComponent1.DS.Tables("MIWOD").Rows.Count > 0 Then
                                ' The first row found supplies the order-level references;
                                ' per-line matches follow below.
                                Dim arow As DataRow = MiSourceComponent1.DS.Tables("MIWOD").Rows(0)
                                SORow.Item("SBMWO") = arow("wohId")
                                SORow.Item("SBMWODescr") = arow("wohId@MIWOH>descr")
                            End If
                            ' get the MO
                            If MiSourceComponent1.DS.Tables("MIMOH").Rows.Count > 0 Then
                                Dim arow As DataRow = MiSourceComponent1.DS.Tables("MIMOH").Rows(0)
                                SORow.Item("SBMMO") = arow("mohId")
                                SORow.Item("SBMMODescr") = arow("descr")
                            End If
                            lookupPending = False
                        End If
                    End If

                    ' MOH
                    If MiSourceComponent1.DS.Tables("MIMOH").Rows.Count > 0 Then
                        ' A manufacturing order row belongs to this line when its oeOrdDtLn equals
                        ' DETAILNUM. The first match wins.
                        For Each ARow As DataRow In MiSourceComponent1.DS.Tables("MIMOH").Rows
                            If ARow("oeOrdDtLn") = DetailView.Fields.FieldByName("DETAILNUM").Value Then
                                DT.Item("SBMMO") = ARow("mohId")
                                DT.Item("SBMItem") = ARow("buildItem")
                                ' Bugfix for non-item buildable detail
                                If Not ARow("buildNonItem") Then
                                    DT.Item("itemType") = ARow("buildItem@MIITEM>type")
                                    DT.Item("itemTrack") = ARow("buildItem@MIITEM>track")
                                    DT.Item("SBMItemDesc") = ARow("buildItem@MIITEM>descr")
                                End If
                                moAdded = True
                                Exit For
                            End If
                        Next
                    End If
                    ' WO
                    If MiSourceComponent1.DS.Tables("MIWOD").Rows.Count > 0 Then
                        ' The work order match runs after the MO match. If both match, SBMItem,
                        ' itemType and SBMItemDesc end up with the work order values, while
                        ' itemTrack keeps the MO value.
                        For Each ARow As DataRow In MiSourceComponent1.DS.Tables("MIWOD").Rows
                            If ARow("oeOrdDtLn") = DetailView.Fields.FieldByName("DETAILNUM").Value Then
                                DT.Item("SBMWO") = ARow("wohId")
                                DT.Item("WOLine") = ARow("lineNbr")
                                DT.Item("SBMItem") = ARow("partId")
                                'Populate revID while creating the if item is serialized or lot tracked
                                DT.Item("revId") = ARow("bomRev")
                                DT.Item("itemType") = ARow("partId@MIITEM>type")
                                DT.Item("SBMItemDesc") = ARow("partId@MIITEM>descr")
                                woAdded = True
                                Exit For
                            End If
                        Next
                    End If
                    '

                    If Not chkExcludeProcessed.Checked OrElse (Not woAdded AndAlso Not moAdded) Then

                        ' ordsNotProcessed holds unformatted item ids whose mapping already failed
                        ' in this run. Each bad mapping is therefore reported once, not once per
                        ' order line.
                        If Not woAdded AndAlso Not moAdded AndAlso Not ordsNotProcessed.Contains(DetailView.Fields.FieldByName("UNFMTITEM").Value) Then
                            ' See if it is actually an unformatted item
                            ohStr = "sales = '" + SanitizeFilter(DetailView.Fields.FieldByName("UNFMTITEM").Value) + "|" + SanitizeFilter(Item) + "' OR sales = '" + SanitizeFilter(DetailView.Fields.FieldByName("UNFMTITEM").Value) + "'"
                            '
                            ' Now look for the MIITEM that has this unformatted item id
                            MiSourceComponent1.FindByRecSearch("MIITEM", ohStr, 0, Nothing, Nothing, False, 5, True, False)  ' look for header now
                            ' Only the first row returned is examined. With UNFMTITEM A100 and
                            ' ITEM A-100, the search accepts sales values 'A100|A-100' or 'A100',
                            ' but only the first form is accepted at 373.
                            If MiSourceComponent1.DS.Tables("MIITEM").Rows.Count > 0 Then
                                ' Now search for the desired sales syntax
                                Dim aRow As DataRow = MiSourceComponent1.DS.Tables("MIITEM").Rows(0)
                                If aRow("sales") = DetailView.Fields.FieldByName("UNFMTITEM").Value & "|" & Item Then
                                    DT.Item("SBMItem") = aRow("itemId")
                                    DT.Item("SBMItemDesc") = aRow("descr")
                                    DT.Item("itemType") = aRow("type")
                                    DT.Item("itemTrack") = aRow("track")
                                    DT.Item("revId") = aRow("revId")
                                    ' When Finished Goods Only is checked, mapped items of any
                                    ' other type are dropped.
                                    includeLine = Not chkFGOnly.Checked OrElse aRow("type") = IxviLor.Globals.gItemType.FinishedGood
                                Else
                                    ' A row matching only the bare unformatted id is a mapping
                                    ' error. The line is not added, and the error goes to the
                                    ' accounting error table.
                                    Dim msg As Object = IxviLor.ClientGlobals.MIUtils.MessageReplace(rmLocal, "invalidSalesItemMapping", _
                                                                                                   New String() {DetailView.Fields.FieldByName("UNFMTITEM").Value, aRow("itemId")})

                                    CType(acctXfc, MISAEInterface).ReportSAEError(New Exception(msg))

                                    ' add this one to the list of skippers
                                    ordsNotProcessed.Add(DetailView.Fields.FieldByName("UNFMTITEM").Value)
                                End If
                            End If
                        End If

                        ' Lines linked to a WO or MO are added even when Finished Goods Only is
                        ' checked; only item-mapped lines face that filter.
                        If includeLine Or woAdded Or moAdded Then
                            ' First time through the loop, we must add the row before setting other fields
                            If soRowPending Then
                                myDS.Tables("SalesOrders").Rows.Add(SORow)
                                soRowPending = False
                            End If
                            DT.Item("SalesLoc") = DetailView.Fields.FieldByName("LOCATION").Value
                            ' Init clears the location view's key before it is set. If the
                            ' location does not exist, SalesLocDesc stays empty.
                            SalesLocs.Init()
                            SalesLocs.Fields.FieldByName("LOCATION").SetValue(DetailView.Fields.FieldByName("LOCATION").Value, True)
                            If SalesLocs.Exists Then
                                SalesLocs.Read(False)
                                DT.Item("SalesLocDesc") = SalesLocs.Fields.FieldByName("DESC").Value
                            End If
                            ' Qty is the full ordered quantity, not ordered minus shipped.
                            ' ComputeTransferQty uses it as is.
                            DT.Item("Qty") = DetailView.Fields.FieldByName("QTYORDERED").Value
                            DT.Item("BackOrder") = 0D
                            myDS.Tables("SODetails").Rows.Add(DT)
                        End If
                    End If

                End While
            End While
        Catch ex As Exception
            ' Any failure stops the whole fetch. Rows added so far stay in the tables.
            CType(acctXfc, MISAEInterface).ReportSAEError(ex)
            IxviLor.ClientGlobals.MIShowErrors.CheckForErrors(acctXfc.errTable, "", True, False, "")
        Finally
            ' The status window closes whether the fetch ends normally or by exception.
            orderStatus.Close()
        End Try

        'Finally ..
        Me.Cursor = Cursors.Default
        ' The session lasts only for the fetch. Later actions such as DisplaySalesOrder run
        ' without this logon.
        acctXfc.LogOff(False)

        IxviLor.ClientGlobals.MIShowErrors.CheckForErrors(acctXfc.errTable, "", True, False, "")
    End Sub

    ''' <summary>
    ''' Returns the line's full Qty, negated when reversing: Qty 5 with reverse gives -5.
    ''' noTransferNoBackorders is never changed.
    ''' </summary>
    Protected Overrides Function ComputeTransferQty(ByRef gr As Infragistics.Win.UltraWinGrid.UltraGridRow, ByVal reverse As Boolean, ByRef noTransferNoBackorders As String) As Double
        ComputeTransferQty = CDbl(gr.Cells("Qty").Value)
        If reverse Then
            ComputeTransferQty = -ComputeTransferQty
        End If
    End Function

    Protected Overrides Function SanitizeFilter(ByVal str As String) As String
        Return MyBase.SanitizeFilter(str)
    End Function

    Private Sub SalesOrdersGrid_ClickCellButton(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinGrid.CellEventArgs) Handles SalesOrdersGrid.ClickCellButton
        ' Both bands carry OrderRef, so a header or a line button opens the same order. Buttons on
        ' other columns do nothing.
        If e.Cell.Column.Key = "OrderRef" Then
            acctXfc.DisplaySalesOrder(CStr(e.Cell.Row.Cells("OrderRef").Value), 0)
        End If
    End Sub

    ''' <summary>
    ''' Reloads the order list, asking first.
    ''' </summary>
    Private Sub MIWorkOrderDetails_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs)
        GetFirst(True)
    End Sub

    Private Sub MIMODetails_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs)
        GetFirst(True)
    End Sub

    ''' <summary>
    ''' Changing Include Quotes alters the header filter, so Find is enabled again once the box has
    ''' validated.
    ''' </summary>
    Private Sub chkIncludeQuotes_Validated(sender As Object, e As EventArgs) Handles chkIncludeQuotes.Validated
        btnFind.Enabled = True
    End Sub

End Class
