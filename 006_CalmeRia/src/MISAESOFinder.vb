Imports System.Windows.Forms
Imports IxviLor.ClientGlobals
Imports System.Data
Imports Infragistics.Win.UltraWinGrid
Imports IxviLor.Client.MISourceComponent

''' <summary>
''' Sage 300 finder form that fills the base class's SalesOrders and SODetails tables from the
''' accounting views and links a selected line to the current MO or WO rows. Only band 1 (detail)
''' rows can be selected, so the link methods always start from a detail row and reach the order
''' through ParentRow.
''' </summary>
Public Class MISAESOFinder
    Inherits MIAccountingSOFinder

    ' True if GetFirst should restart the fetch after changing the status
    Private readyForGetFirst As Boolean = False

    ' Field what contains the last value of the order ref field of the last
    ' sales order fetched (if any fetched)
    Private lastSO As String = ""

    ''' <summary>
    ''' All arguments go unchanged to the base constructor; the form then adds its own local
    ''' resource manager and turns off detail aggregation. It does no reading here, because Load
    ''' must log on and fill the location list first.
    ''' </summary>
    Public Sub New(ByRef cmHeader As CurrencyManager, ByRef cmDetails As CurrencyManager,
                   Optional ByVal singleLine As Boolean = False,
                   Optional ByVal findMode As MIAccountingSOFinder.soFindMode = MIAccountingSOFinder.soFindMode.linkWO,
                   Optional ByVal salesRef As String = Nothing)

        ' This call is required by the Windows Form Designer.
        MyBase.New(cmHeader, cmDetails, singleLine, findMode, salesRef)
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim asm As System.Reflection.Assembly = Me.GetType().Assembly
        ' Holds the upper-cased three-letter language name of the current culture, for example
        ' "ENG" for English. The resource set name is therefore the assembly name plus ".SAERes"
        ' plus that code, such as "<assembly>.SAERes" & "ENG".
        Dim twoLetterISO As String =
        System.Windows.Forms.Application.
        CurrentCulture.ThreeLetterISOLanguageName.ToUpper

        ' rmLocal supplies the progress text "readingSOsstatus" used while reading orders, while
        ' rmCommon supplies the captions and warnings.
        rmLocal = New System.Resources.ResourceManager(asm.GetName.Name & ".SAERes" & twoLetterISO, asm)
        ' Sets the base class's aggregateDetails flag before any read takes place.
        Me.aggregateDetails = False
    End Sub

    ''' <summary>
    ''' Restarts paging by clearing lastSO, so the header filter drops its ORDUNIQ lower bound.
    ''' Until Load has logged on successfully and set readyForGetFirst, a call here reads nothing.
    ''' </summary>
    Protected Overrides Sub GetFirst()
        If readyForGetFirst Then
            lastSO = ""
            ReadOEOrders()
        End If
    End Sub

    ''' <summary>
    ''' Marks the event as handled so the help request does not pass on to parent controls after the
    ''' form's own topic is shown.
    ''' </summary>
    Private Sub MISAESOFinder_HelpRequested(sender As Object, hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        Help.ShowHelp(Me, HelpIndex.HelpFileName, HelpNavigator.TopicId, HelpIndex.MISAESOFinder_base)
        hlpevent.Handled = True
    End Sub
    ''' <summary>
    ''' Load configures both grid bands, fills the location combo from the accounting system, picks
    ''' a default location from the active order, and only then allows GetFirst to read.
    ''' </summary>
    Private Sub MISAESOFinder_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

        ' Header rows (band 0) cannot be selected and their link and location columns are hidden.
        ' As a result, Selected.Rows(0) in the link methods is always a detail line.
        SalesOrdersGrid.DisplayLayout.Bands(0).Override.SelectTypeRow = SelectType.None
        SalesOrdersGrid.DisplayLayout.Bands(0).Columns("SBMMO").Hidden = True
        SalesOrdersGrid.DisplayLayout.Bands(0).Columns("SBMMODescr").Hidden = True
        SalesOrdersGrid.DisplayLayout.Bands(0).Columns("SBMWO").Hidden = True
        SalesOrdersGrid.DisplayLayout.Bands(0).Columns("SBMWODescr").Hidden = True
        SalesOrdersGrid.DisplayLayout.Bands(0).Columns("SalesLoc").Hidden = True
        SalesOrdersGrid.DisplayLayout.Bands(0).Columns("SalesLocDesc").Hidden = True

        ' Row and cell selections
        SalesOrdersGrid.DisplayLayout.Bands(1).Override.SelectTypeRow =
            SelectType.Single
        ' Detail rows are selected one at a time as whole rows, and neither cells nor columns can
        ' be selected, so only a single line can be linked per call.
        SalesOrdersGrid.DisplayLayout.Bands(1).Override.SelectTypeCell =
            SelectType.None
        SalesOrdersGrid.DisplayLayout.Bands(1).Override.SelectTypeCol =
            SelectType.None

        ' Only the detail band's MO and WO columns get localized captions, because those are the
        ' columns that stay visible.
        SalesOrdersGrid.DisplayLayout.Bands(1).Columns("SBMMO").Header.Caption = rmCommon.GetString("colCaption.SBMMO")
        SalesOrdersGrid.DisplayLayout.Bands(1).Columns("SBMWO").Header.Caption = rmCommon.GetString("colCaption.SBMWO")
        SalesOrdersGrid.DisplayLayout.Bands(1).Columns("SalesLoc").Hidden = False
        SalesOrdersGrid.DisplayLayout.Bands(1).Columns("SalesLocDesc").Hidden = True

        ' Get More stays hidden until a read stops at MAX_RETURNED lines.
        Me.btnGetMore.Hide()

        ' Clear the list
        Dim locView
        ' The combo is filled only when an interface exists and a silent logon succeeds. Otherwise
        ' readyForGetFirst stays False and GetFirst never reads.
        If Not acctXfc Is Nothing Then
            If acctXfc.LogOn(False) Then
                cmbFromLocation.Items.Clear()
                ' The first entry stands for all locations. Its value, allLocsVal, is what
                ' ReadOEOrders compares against to decide whether to add a LOCATION filter.
                cmbFromLocation.Items.Add(New Infragistics.Win.ValueListItem(allLocsVal, rmCommon.GetString("allLocs")))
                ' Browses every record of the view opened under that ID and adds each LOCATION
                ' value as both the item value and its display text.
                CType(acctXfc, MISAEInterface).OpenView(locView, "IC0370")
                locView.Init()
                locView.Browse("", True)
                Do While locView.Fetch(False)
                    cmbFromLocation.Items.Add(New Infragistics.Win.ValueListItem( _
                        locView.Fields.FieldByName("LOCATION").Value.ToString, _
                        locView.Fields.FieldByName("LOCATION").Value.ToString))
                Loop
                ' All locations is the default selection; the block below may replace it with the
                ' active order's location.
                cmbFromLocation.Value = allLocsVal

                ' For detail mode, try to set the default "from" location
                ' so that it would equal the active MO location.
                If Not cmWOH Is Nothing Then
                    ' Starts as a single space; it keeps that value in the selectForMOH case and
                    ' when the MO header's locId is null.
                    Dim myLoc As String = " "

                    ' In linkWO mode the location comes from the current WO detail row. In every
                    ' mode other than selectForMOH it comes from the current MO header.
                    Select Case myFindMode
                        Case soFindMode.linkWO
                            myLoc = CType(cmWOD.Current, DataRowView)("locId")
                        Case soFindMode.selectForMOH
                        Case Else
                            Dim drv As DataRowView = cmMOH.Current
                            If Not IsDBNull(drv("locId")) Then _
                                myLoc = drv("locId")
                    End Select
                    ' Looks up the IxviLor location record to find its mapped accounting location.
                    ' The filter doubles single quotes, so a locId of O'HARE becomes "locId =
                    ' 'O''HARE'". The default changes only when a row is found and its icLoc is
                    ' not blank.
                    Using sc As New IxviLor.Client.MISourceComponent.MISourceComponent
                        Dim myData As New IxviLor.Client.MISourceComponent.MyStructureClass
                        myData.TableName = "MIDLOC"
                        myData.IsReadOnly = True
                        myData.PageSize = 1
                        myData.ImplicitList = ""
                        ' PageSize 1 is enough because only the first matching row is read.
                        myData.TableFilter = "locId = '" & Replace(myLoc, "'", "''") & "'"
                        sc.ListCollection.Add(myData)
                        sc.CreateDataSet()
                        If sc.DS.Tables("MIDLOC").Rows.Count > 0 Then
                            Dim icLoc As String = sc.DS.Tables("MIDLOC").Rows(0)("icLoc")
                            If icLoc.Trim.Length > 0 Then _
                                Me.cmbFromLocation.Value = icLoc
                        End If
                    End Using ' sc
                End If ' not cmWOH is nothing

                ' Reading is enabled only after the combo holds valid values, since ReadOEOrders
                ' builds its detail filter from cmbFromLocation.Value.
                readyForGetFirst = True
            End If
        End If

    End Sub

    ''' <summary>
    ''' ReadOEOrders reads one page of orders. Each header is kept only if at least one of its lines
    ''' passes the filters and is either already linked in IxviLor or maps to a IxviLor item. A header
    ''' row is added to SalesOrders only together with its first accepted line.
    ''' </summary>
    Private Sub ReadOEOrders()
        If acctXfc Is Nothing Then
            ' Without an accounting interface, nothing can be read, so the form is closed.
            Me.Close()
            Exit Sub
        End If

        ' Each read ends with LogOff, so a later Get More or GetFirst call logs on again here.
        If Not acctXfc.IsLoggedOn Then
            acctXfc.LogOn()
        End If

        Me.btnGetMore.Hide()
        Me.Cursor = Cursors.WaitCursor
        ' Both tables are emptied on every call, so Get More replaces the grid contents with the
        ' next page rather than appending to them. Details are cleared before headers.
        myDS.Tables("SODetails").Clear()
        myDS.Tables("SalesOrders").Clear()
        Dim objectslist(0) As String
        Dim i As Double
        ' A progress window is shown for the whole read and closed in Finally, even when the read
        ' fails.
        Dim msgctrl As New MIConnectStatus
        Dim oeOrf, oeDtl, icLoc As Object
        msgctrl.Show()
        Try
            ' Each view gets a list sized for the views it will be composed with. Only slot 0 is
            ' filled, because each view is composed with exactly one partner.
            Dim olist As Array = CType(acctXfc, MISAEInterface).CreateAccpacCmpList(6)
            Dim oordlist As Array = CType(acctXfc, MISAEInterface).CreateAccpacCmpList(1)
            CType(acctXfc, MISAEInterface).OpenView(icLoc, "IC0370")
            CType(acctXfc, MISAEInterface).OpenView(oeOrf, "OE0520")
            CType(acctXfc, MISAEInterface).OpenView(oeDtl, "OE0500")
            olist(0) = oeDtl
            oOrdlist(0) = oeOrf
            ' Composing the header and detail views with each other lets the detail browse inside
            ' the header loop walk the lines of whichever order oeOrf is currently positioned on.
            ' For that reason, the detail filter never names an order.
            oeOrf.Compose(olist)
            oeDtl.Compose(oordlist)
            Dim soCount As Integer = 0
            ' Counts down once per detail line added. It is checked only after all of an order's
            ' lines are read, so an order is never split across pages.
            Dim MaxReturned As Integer = MAX_RETURNED

            ' Construct the filter for header
            ' We want to be able to link COs as well as SOs.
            Dim filterString As String = "ONHOLD = 0 AND COMPLETE < 3 AND " & _
                                        "(TYPE != 3"  ' No returns

            If Me.cbIncludeQuotes.Checked = False Then
                filterString = filterString & " AND TYPE != 4 "   ' No quotes
            End If

            ' Dates are written as yyyyMMdd, which turns both bounds into eight-digit numbers. The
            ' range includes the from date and the to date.
            filterString = filterString & ") AND " & _
                    "EXPDATE >= " & CDate(Me.fromDate.Value).ToString("yyyyMMdd") & _
                    " AND EXPDATE <= " & CDate(Me.toDate.Value).ToString("yyyyMMdd")

            ' On Get More, lastSO holds the ORDUNIQ of the order where the previous page stopped.
            ' Because the test is >, the new page starts with the order after that one.
            If lastSO.Trim.Length > 0 Then
                filterString = filterString & " AND ORDUNIQ > """ & lastSO & """"
            End If

            ' Construct the filter for details
            Dim myDFilterString As String = "LINETYPE = 1 AND COMPLETE = 0"
            ' Location values are wrapped in double quotes for the view filter, while IxviLor
            ' filters elsewhere use single quotes with doubling.
            If cmbFromLocation.Value <> allLocsVal Then _
                myDFilterString = myDFilterString & " AND LOCATION = """ & cmbFromLocation.Value & """"

            ' If we have a Sales Reference, we are looking for the sales
            ' order details that correspond itto so we can cut the reading
            ' one SO earlier.
            Dim salesTokens As String() = Nothing
            ' The sales reference is split on "|". Token 0 is the unformatted item and is pushed
            ' into the detail filter to cut down the lines read, while the exact match is done per
            ' line below.
            If Not transferSalesRef Is Nothing Then
                salesTokens = transferSalesRef.Split("|")
                myDFilterString = myDFilterString & " AND UNFMTITEM = """ & salesTokens(0) & """"
            End If

            oeOrf.Init()
            ' The header filter count is used only to scale the progress bar. For example, the 3rd
            ' of 12 matching orders gives i = 3 / 12 * 100 = 25.
            Dim lngRecords As Integer = CType(oeOrf.FilterCount(filterString, 0), Integer)
            ' Init is called again after FilterCount so the browse starts from a fresh record
            ' position.
            oeOrf.Init()
            oeOrf.Browse(filterString, True)
            Do While CType(oeOrf.Fetch(False), Boolean)
                Dim orderRef As String = oeOrf.Fields.FieldByName("ORDNUMBER").Value  ' Returns order reference
                objectslist(0) = orderRef
                soCount = soCount + 1
                i = CDbl(soCount) / CDbl(lngRecords) * 100
                msgctrl.UpdateStatus(MIUtils.MessageReplace(Me.rmLocal, "readingSOsstatus", objectslist), CInt(i))

                ' Filter on the IxviLor order-number link, used for the MIWOD and MIMOH lookups. For
                ' lines with no link, it is reused at the item lookup with new text.
                Dim salesOrderFind As String = "oeOrdNo = '" & Replace(orderRef, "'", "''") & "'"
                Dim row As DataRow = myDS.Tables("SalesOrders").NewRow
                row("OrderRef") = orderRef
                row("TxnId") = oeOrf.Fields.FieldByName("ORDUNIQ").Value
                If Not IsDBNull(oeOrf.Fields.FieldByName("EXPDATE").Value) Then _
                    row("Date") = oeOrf.Fields.FieldByName("EXPDATE").Value
                row("Customer") = oeOrf.Fields.FieldByName("CUSTOMER").Value
                row("Memo") = oeOrf.Fields.FieldByName("REFERENCE").Value
                ' True until this order's first line is accepted. The header row is built now but
                ' added only at that point, so orders with no usable lines never appear in the
                ' grid.
                Dim addedRowToSOs As Boolean = True

                ' Ensures the MIWOD and MIMOH lookups run once per order, on the first line that
                ' passes the sales-reference check. Later lines of the same order reuse the rows
                ' left in MiSourceComponent1.DS.
                Dim getHeaderSBMDetails As Boolean = True
                oeDtl.Browse(myDFilterString, True)
                Do While CType(oeDtl.Fetch(False), Boolean)
                    Dim lineItem As String = oeDtl.Fields.FieldByName("ITEM").Value
                    Dim unfItem As String = oeDtl.Fields.FieldByName("UNFMTITEM").Value
                    ' Search for line item in the transfer sales
                    ' line ref if we have one.

                    If Not transferSalesRef Is Nothing Then
                        ' The candidate is "unfItem" when the reference has one token, and
                        ' "unfItem|lineItem" when it has more. For example, the reference
                        ' "AB100|AB-100" accepts only a line whose UNFMTITEM is AB100 and whose
                        ' ITEM is AB-100.
                        Dim salesRefCandidate As String = unfItem
                        If salesTokens.Length > 1 Then
                            salesRefCandidate = salesRefCandidate & "|" & lineItem
                        End If
                        If transferSalesRef <> salesRefCandidate Then Continue Do
                    End If

                    Dim addedDetailRow As Boolean = False
                    Dim row2 As DataRow = myDS.Tables("SODetails").NewRow
                    row2("Item") = lineItem
                    row2("ItemDescr") = oeDtl.Fields.FieldByName("DESC").Value
                    row2("OrderRef") = orderRef
                    row2("TxnId") = oeOrf.Fields.FieldByName("ORDUNIQ").Value
                    row2("Line") = oeDtl.Fields.FieldByName("DETAILNUM").Value
                    row2("SalesLoc") = oeDtl.Fields.FieldByName("LOCATION").Value
                    ' Each line's location is looked up in the location view, so the description
                    ' is filled only when that location exists. Otherwise SalesLocDesc stays
                    ' empty.
                    icLoc.Init()
                    icLoc.Fields.FieldByName("LOCATION").SetValue(oeDtl.Fields.FieldByName("LOCATION").Value, True)
                    If icLoc.Exists Then
                        row2("SalesLocDesc") = icLoc.Fields.FieldByName("DESC").Value
                    End If
                    ' The line's expected date is copied only when the field is neither Nothing
                    ' nor DBNull. Otherwise the detail Date cell stays empty.
                    If oeDtl.Fields.FieldByName("EXPDATE").Value IsNot Nothing Then _
                        If Not IsDBNull(oeDtl.Fields.FieldByName("EXPDATE").Value) Then _
                            row2("Date") = oeDtl.Fields.FieldByName("EXPDATE").Value
                    If addedRowToSOs Then
                        If getHeaderSBMDetails Then
                            Dim mohFind As String = salesOrderFind
                            Dim wodFind As String = salesOrderFind
                            ' With a target item, only MOs that build that item and WO lines for
                            ' that part count as links.
                            If Not Me.targetItemId Is Nothing Then
                                mohFind = mohFind & " AND buildItem = '" & Replace(targetItemId, "'", "''") & "'"
                                wodFind = wodFind & " AND partId = '" & Replace(targetItemId, "'", "''") & "'"
                            End If

                            Me.MiSourceComponent1.FindByRecSearch(
                                "MIWOD", wodFind, , Nothing, Nothing, False, 5, True)

                            Me.MiSourceComponent1.FindByRecSearch("MIMOH", mohFind, , Nothing, Nothing, False, 5, True)

                            ' Only the first matching WO and MO go on the header row. These header
                            ' columns are the ones hidden at Load.
                            If Me.MiSourceComponent1.DS.Tables("MIWOD").Rows.Count > 0 Then
                                Dim rowSO As DataRow = Me.MiSourceComponent1.DS.Tables("MIWOD").Rows(0)
                                row("SBMWO") = rowSO("wohId")
                                row("SBMWODescr") = rowSO("wohId@MIWOH>descr")
                            End If
                            If Me.MiSourceComponent1.DS.Tables("MIMOH").Rows.Count > 0 Then
                                Dim rowSO As DataRow = Me.MiSourceComponent1.DS.Tables("MIMOH").Rows(0)
                                row("SBMMO") = rowSO("mohId")
                                row("SBMMODescr") = rowSO("descr")
                            End If
                            getHeaderSBMDetails = False
                        End If
                    End If
                    ' A line counts as linked to an MO only when both the order number and the
                    ' detail number match. The itemType is copied only when the MO builds a real
                    ' item, not a non-item.
                    If Me.MiSourceComponent1.DS.Tables("MIMOH").Rows.Count > 0 Then
                        For Each xRow As DataRow In Me.MiSourceComponent1.DS.Tables("MIMOH").Rows
                            If Not IsDBNull(xRow("oeOrdNo")) Then
                                If xRow("oeOrdNo") = orderRef _
                                    AndAlso
                                   xRow("oeOrdDtLn") = oeDtl.Fields.FieldByName("DETAILNUM").Value Then
                                    row2("SBMMO") = xRow("mohId")
                                    row2("SBMItem") = xRow("buildItem")
                                    If Not xRow("buildNonItem") Then row2("itemType") = xRow("buildItem@MIITEM>type")
                                    addedDetailRow = True
                                    Exit For
                                End If
                            End If
                        Next
                    End If

                    ' The WO check runs after the MO check, so a line matching both ends with the
                    ' WO's SBMItem and itemType.
                    If Me.MiSourceComponent1.DS.Tables("MIWOD").Rows.Count > 0 Then
                        For Each xWodRow As DataRow In Me.MiSourceComponent1.DS.Tables("MIWOD").Rows
                            If Not IsDBNull(xWodRow("oeOrdNo")) Then
                                If xWodRow("oeOrdNo") = orderRef _
                                    AndAlso
                                   xWodRow("oeOrdDtLn") = oeDtl.Fields.FieldByName("DETAILNUM").Value Then
                                    row2("SBMWO") = xWodRow("wohId")
                                    row2("WOLine") = xWodRow("lineNbr")
                                    row2("SBMItem") = xWodRow("partId")
                                    row2("revId") = xWodRow("bomRev")
                                    row2("itemType") = xWodRow("partId@MIITEM>type")
                                    addedDetailRow = True
                                    Exit For
                                End If
                            End If
                        Next
                    End If
                    ' A line with no existing link is shown only if it maps to a IxviLor item. With
                    ' a target item, the lookup is by itemId; otherwise it is by the sales
                    ' reference built from the line. For example, unfItem AB100 with item AB-100
                    ' gives "sales = 'AB100|AB-100'", while equal codes X1 give "sales = 'X1'".
                    If Not addedDetailRow Then
                        If Not Me.targetItemId Is Nothing Then
                            salesOrderFind = "itemId = '" & Replace(targetItemId, "'", "''") & "'"
                        Else
                            salesOrderFind = "sales = '" & Replace(unfItem, "'", "''")
                            If unfItem <> lineItem Then
                                salesOrderFind = salesOrderFind & "|" & Replace(lineItem, "'", "''")
                            End If
                            salesOrderFind = salesOrderFind & "'"
                        End If

                        Me.MiSourceComponent1.FindByRecSearch(
                            "MIITEM", salesOrderFind, 0, Nothing, Nothing, False, 5, True)
                        If Me.MiSourceComponent1.DS.Tables("MIITEM").Rows.Count > 0 Then
                            Dim rowItem As DataRow =
                                Me.MiSourceComponent1.DS.Tables("MIITEM").Rows(0)

                            ' With no transfer reference, the item's sales field must equal the
                            ' sales reference built from the line. With a reference and a target item, the
                            ' itemId must equal the target. With a reference but no target, the
                            ' first row found is accepted.
                            If transferSalesRef Is Nothing Then
                                ' Without a sales reference, the row returned
                                ' must have the full sales reference.
                                If rowItem("sales") <> If(unfItem <> lineItem, unfItem & "|" & lineItem, unfItem) Then Continue Do
                            Else
                                ' Verify that the item codes match properly
                                If Not targetItemId Is Nothing AndAlso rowItem("itemId") <> targetItemId Then Continue Do
                            End If
                            row2("SBMItem") = rowItem("itemId")
                            row2("itemType") = rowItem("type")
                            row2("revId") = rowItem("revId")
                        Else
                            ' Lines with neither a link nor a matching IxviLor item are skipped, so
                            ' they never appear in SODetails.
                            Continue Do
                        End If
                    End If
                    row2("Qty") = oeDtl.Fields.FieldByName("QTYORDERED").Value

                    ' If we have not included the header, let's do it.
                    If addedRowToSOs Then myDS.Tables("SalesOrders").Rows.Add(row)
                    addedRowToSOs = False

                    myDS.Tables("SODetails").Rows.Add(row2)
                    ' For example, with 3 lines left on the page and an order holding 5 accepted
                    ' lines, all 5 are added and MaxReturned ends at -2, which then stops the
                    ' header loop.
                    MaxReturned = MaxReturned - 1
                Loop
                If MaxReturned <= 0 Then Exit Do
            Loop

            ' After the loop, oeOrf is still on the order where reading stopped. Its ORDUNIQ
            ' becomes the starting point for Get More. If reading ran out before the limit, paging
            ' is reset.
            If MaxReturned <= 0 Then
                lastSO = oeOrf.Fields.FieldByName("ORDUNIQ").Value
                Me.btnGetMore.Show()
            Else
                lastSO = ""
                Me.btnGetMore.Hide()
            End If
        Catch ex As Exception
            ' Errors are reported through the interface and its error table, and are not rethrown.
            ' Any rows added before the failure stay in the grid, and the cursor reset and LogOff
            ' below still run.
            CType(acctXfc, MISAEInterface).ReportSAEError(ex)
            MIShowErrors.CheckForErrors(acctXfc.errTable, "", True)
        Finally
            msgctrl.Close()
        End Try
        Me.Cursor = Cursors.Default

        acctXfc.LogOff()

    End Sub

    ''' <summary>
    ''' Clears earlier interface errors so CheckForErrors reports only this read. lastSO is kept, so
    ''' the next page starts after the order where the last one stopped.
    ''' </summary>
    Private Sub btnGetMore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
                                 Handles btnGetMore.Click
        Me.Cursor = Cursors.WaitCursor
        acctXfc.ClearErrors()
        ReadOEOrders()
        Me.Cursor = Cursors.Default

    End Sub
    ''' <summary>
    ''' Attempt to link the MO to the selected sales order if feasible.
    ''' </summary>
    ''' <returns>True on success, false on failure.</returns>
    ''' <remarks>We do the following:
    ''' (1)retrieve the selected Grid row,
    ''' (2) check that the selected row is fit for 
    ''' producing an SBM order</remarks>
    Public Overrides Function LinkMOToSO() As Boolean
        ' The result stays False on every early return and becomes True only when the selected
        ' line's item matches the MO's build item.
        LinkMOToSO = False
        Dim itemFound As Boolean = False

        ' Does the current order include the desired item?

        Dim activeRow As Infragistics.Win.UltraWinGrid.UltraGridRow
        ' Requires a selected detail row. Because only band 1 allows row selection, this row has a
        ' ParentRow that holds the order's Customer.
        activeRow = Me.SalesOrdersGrid.Selected.Rows(0)

        ' Before proceeding, check if the row is already linked to an MO
        Dim alreadyHasMO As Boolean = False
        Dim moKey As String
        ' An existing MO link on the line does not block linking. The user confirms, and the
        ' message names the order, the item and the linked MO.
        If Not IsDBNull(activeRow.Cells("SBMMO").Value) AndAlso _
            CType(activeRow.Cells("SBMMO").Value, String).Trim.Length > 0 Then
            alreadyHasMO = True
            moKey = CType(activeRow.Cells("SBMMO").Value, String)
        End If

        If alreadyHasMO Then
            Dim miscParams(2) As String
            miscParams(0) = CType(activeRow.Cells("OrderRef").Value, String)
            miscParams(1) = CType(activeRow.Cells("Item").Value, String)
            miscParams(2) = moKey
            If System.Windows.Forms.MessageBox.Show(MIUtils.MessageReplace(rmCommon, "warnSOAlreadyLinkedToMO", miscParams), Me.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then Return False
        End If

        Dim mohv As DataRowView = cmMOH.Current
        ' The line's mapped IxviLor item must equal the MO's buildItem. If it does not, or the line
        ' has no SBMItem, the noUsefulSODetails error is shown.
        If Not IsDBNull(activeRow.Cells("SBMItem").Value) AndAlso _
            activeRow.Cells("SBMItem").Value = mohv("buildItem") Then
            itemFound = True
            Dim abortMOhLink As Boolean = False
            ' The user is asked only when the sales quantity exceeds the MO quantity; for example,
            ' a line for 12 against an MO of 10 prompts. Answering No leaves the MO untouched and
            ' the function returns False.
            If activeRow.Cells("Qty").Value > mohv("ordQty") Then
                If System.Windows.Forms.MessageBox.Show(rmCommon.GetString("warnSOQtyLessThanMOQty"), Me.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                    abortMOhLink = True
                    Return False
                End If
            End If
            If Not abortMOhLink Then
                mohv.BeginEdit()
                ' The MO gets the order number from ConstructOeOrdNo, the sales line number, the
                ' line's location, the order's customer and the line's date, all inside one
                ' BeginEdit/EndEdit pair.
                mohv("oeOrdNo") = ConstructOeOrdNo(activeRow)
                mohv("oeOrdDtLn") = activeRow.Cells("Line").Value
                mohv("icLoc") = activeRow.Cells("SalesLoc").Value
                ' Get the customer number from the header

                mohv("customer") = activeRow.ParentRow.Cells("Customer").Value
                ' Get the ship date from the date field in the main grid
                mohv("soShipDt") = activeRow.Cells("Date").Value
                mohv.EndEdit()
            End If
        End If

        If Not itemFound Then
            ' Only the part of OrderRef before any "|" is named in the error message.
            Dim oneLine As String() = CType(activeRow.Cells("OrderRef").Value, String).Split("|")
            Dim msgParams(0) As String
            msgParams(0) = oneLine(0)
            System.Windows.Forms.MessageBox.Show(MIUtils.MessageReplace(rmCommon, "noUsefulSODetails", msgParams), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If
        LinkMOToSO = True
    End Function

    ''' <summary>
    ''' Attempt to link the WO to the selected sales order if feasible.
    ''' </summary>
    ''' <returns>True on success, false on failure.</returns>
    Public Overrides Function LinkWOToSO() As Boolean
        ' The result stays False on every early return and becomes True only when at least one
        ' item is linked.
        LinkWOToSO = False
        Dim itemFound As Boolean = False
        Dim woLinked As Boolean = False

        Dim activeRow As Infragistics.Win.UltraWinGrid.UltraGridRow
        activeRow = Me.SalesOrdersGrid.Selected.Rows(0)

        ' Before proceeding, check if the order is already linked to a WO
        Dim alreadyHasWO As Boolean = False
        Dim woKey As String
        Dim woItem As String = ""
        ' In single-line mode only the selected line is checked. Otherwise every line of its order
        ' is scanned, and when several lines are linked, the message names the last one found.
        If doSingleLine Then
            If Not IsDBNull(activeRow.Cells("SBMWO").Value) AndAlso _
                CType(activeRow.Cells("SBMWO").Value, String).Trim.Length > 0 Then
                alreadyHasWO = True
                woKey = CType(activeRow.Cells("SBMWO").Value, String)
                woItem = CType(activeRow.Cells("Item").Value, String)
            End If
        Else
            For Each detailRow As UltraGridRow In activeRow.ParentRow.ChildBands(0).Rows
                If Not IsDBNull(detailRow.Cells("SBMWO").Value) AndAlso _
                    CType(detailRow.Cells("SBMWO").Value, String).Trim.Length > 0 Then
                    alreadyHasWO = True
                    woKey = CType(detailRow.Cells("SBMWO").Value, String)
                    woItem = CType(detailRow.Cells("Item").Value, String)
                End If
            Next
        End If

        If alreadyHasWO Then
            Dim miscParams(2) As String
            miscParams(0) = CType(activeRow.Cells("OrderRef").Value, String)
            miscParams(1) = woItem
            miscParams(2) = woKey
            If System.Windows.Forms.MessageBox.Show(MIUtils.MessageReplace(rmCommon, "warnSOAlreadyLinkedToWO", miscParams), Me.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then Return False
        End If

        ' Filled only in whole-order mode, where it holds the total required quantity per WO part.
        Dim woReqQtys As New Hashtable
        If Not doSingleLine Then
            Dim wohRow As DataRow = CType(cmWOH.Current, DataRowView).Row
            Dim soQtys As New Hashtable
            Dim soLocs As New Hashtable

            ' Sum the sales order quantities and collect the locations by item
            For Each detailRow As UltraGridRow In activeRow.ParentRow.ChildBands(0).Rows
                If Not IsDBNull(detailRow.Cells("SBMItem").Value) Then
                    If soQtys.ContainsKey(detailRow.Cells("SBMItem").Value) Then
                        soQtys(detailRow.Cells("SBMItem").Value) += detailRow.Cells("Qty").Value
                    Else
                        soQtys.Add(detailRow.Cells("SBMItem").Value, detailRow.Cells("Qty").Value)
                    End If
                End If
                ' When item-level sales locations are in use, all lines for one item must share a
                ' location. If they differ, the function returns before any row is edited. When
                ' these checks are off, soLocs stays empty.
                If acctXfc.CanSpecifySalesLocation(False) AndAlso acctXfc.CanSpecifySalesOrderItemLocations() Then
                    If soLocs.ContainsKey(detailRow.Cells("SBMItem").Value) Then
                        If soLocs(detailRow.Cells("SBMItem").Value) <> detailRow.Cells("SalesLoc").Value Then
                            Dim msgParams(1) As String
                            msgParams(0) = CType(detailRow.Cells("OrderRef").Value, String)
                            msgParams(1) = CType(detailRow.Cells("Item").Value, String)
                            System.Windows.Forms.MessageBox.Show(MIUtils.MessageReplace(rmCommon, "soCannotLinkAllMultLocs", msgParams), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            Return False
                        End If
                    Else
                        soLocs.Add(detailRow.Cells("SBMItem").Value, detailRow.Cells("SalesLoc").Value)
                    End If
                End If
            Next

            ' Sum the work order quantities by item
            For Each woDetail As DataRowView In cmWOD.List
                If woReqQtys.ContainsKey(woDetail("partId")) Then
                    woReqQtys(woDetail("partId")) += woDetail("reqQty")
                Else
                    woReqQtys.Add(woDetail("partId"), woDetail("reqQty"))
                End If
            Next

            For Each woDetail As DataRowView In cmWOD.List
                If soQtys.ContainsKey(woDetail("partId")) Then
                    itemFound = True
                    Dim abortWOLink As Boolean = False
                    If soQtys(woDetail("partId")) > woReqQtys(woDetail("partId")) Then
                        Dim miscParams(0) As String
                        miscParams(0) = woDetail("lineNbr")
                        If System.Windows.Forms.MessageBox.Show(MIUtils.MessageReplace(rmCommon, "warnSOQtyLessThanWOQty", miscParams), Me.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                            abortWOLink = True
                        End If
                    End If
                    If Not abortWOLink Then
                        woLinked = True
                        woDetail.BeginEdit()
                        woDetail("oeOrdNo") = ConstructOeOrdNo(activeRow.ParentRow)
                        woDetail("oeOrdDtLn") = 0
                        woDetail("icLoc") = soLocs(woDetail("partId"))
                        ' Get the customer number and ship date from the header
                        woDetail("customer") = activeRow.ParentRow.Cells("Customer").Value
                        woDetail("soShipDt") = activeRow.ParentRow.Cells("Date").Value
                        woDetail.EndEdit()
                        ' Records the link on every sales line of that item as "wohId-lineNbr",
                        ' comma-separated when there are several, such as "W1-1, W1-2".
                        For Each detailRow As UltraGridRow In activeRow.ParentRow.ChildBands(0).Rows
                            If Not IsDBNull(detailRow.Cells("SBMItem").Value) AndAlso _
                                detailRow.Cells("SBMItem").Value = woDetail("partId") Then
                                If Not IsDBNull(detailRow.Cells("WOLine").Value) AndAlso _
                                    detailRow.Cells("WOLine").Value.Length > 0 Then
                                    detailRow.Cells("WOLine").Value &= ", " & woDetail("wohId") & "-" & woDetail("lineNbr")
                                Else
                                    detailRow.Cells("WOLine").Value = woDetail("wohId") & "-" & woDetail("lineNbr")
                                End If
                            End If
                        Next
                    End If
                End If
            Next

            ' The WO header gets the order number whenever at least one part was linked.
            If woLinked Then
                wohRow.BeginEdit()
                wohRow("oeOrdNo") = ConstructOeOrdNo(activeRow.ParentRow)
                wohRow.EndEdit()
            End If
        Else
            ' Single-line mode links only the current WO detail, and uses the selected sales
            ' line's number, location and date, as LinkMOToSO does for the MO.
            Dim odRow As DataRowView = cmWOD.Current
            If Not IsDBNull(activeRow.Cells("SBMItem").Value) AndAlso _
                activeRow.Cells("SBMItem").Value = odRow("partId") Then
                itemFound = True
                Dim abortWOLink As Boolean = False
                ' Please note that the grid editing feature is disabled
                ' Therefore, we can get the "Qty" field from the sales order.
                If activeRow.Cells("Qty").Value > odRow("reqQty") Then
                    Dim miscParams(0) As String
                    miscParams(0) = odRow("lineNbr")
                    If System.Windows.Forms.MessageBox.Show(MIUtils.MessageReplace(rmCommon, "warnSOQtyLessThanWOQty", miscParams), Me.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                        abortWOLink = True
                    End If
                End If
                If Not abortWOLink Then
                    woLinked = True
                    odRow.BeginEdit()
                    odRow("oeOrdNo") = ConstructOeOrdNo(activeRow)
                    odRow("oeOrdDtLn") = activeRow.Cells("Line").Value
                    odRow("icLoc") = activeRow.Cells("SalesLoc").Value
                    ' Get the customer number from the header
                    odRow("customer") = activeRow.ParentRow.Cells("Customer").Value
                    ' Get the ship date from the date field in the main grid
                    odRow("soShipDt") = activeRow.Cells("Date").Value
                    odRow.EndEdit()
                    If Not IsDBNull(activeRow.Cells("WOLine").Value) AndAlso _
                        activeRow.Cells("WOLine").Value.Length > 0 Then
                        activeRow.Cells("WOLine").Value &= ", " & odRow("wohId") & "-" & odRow("lineNbr")
                    Else
                        activeRow.Cells("WOLine").Value = odRow("wohId") & "-" & odRow("lineNbr")
                    End If
                End If
            End If
        End If

        ' Reached when no WO part matches any mapped item on the order, or, in single-line mode,
        ' when the selected line does not match the current WO line.
        If Not itemFound Then
            Dim oneLine As String() = CType(activeRow.Cells("OrderRef").Value, String).Split("|")
            Dim msgParams(0) As String
            msgParams(0) = oneLine(0)
            System.Windows.Forms.MessageBox.Show(MIUtils.MessageReplace(rmCommon, "noUsefulSODetails", msgParams), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If
        If Not woLinked Then Return False
        LinkWOToSO = True
    End Function
End Class
