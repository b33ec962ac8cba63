Option Strict Off
Option Explicit On

Imports Infragistics.Win
Imports Infragistics.Win.UltraWinGrid
Imports System.Linq
Imports IxviLor.ClientGlobals
Imports IxviLor.ClientGlobals.CtrlUtils

''' <summary>
''' Reads open sales orders and their lines from the accounting link, then fills the base form's
''' SalesOrders and SODetails tables, one header row per order and one detail row per qualifying
''' line, with any manufacturing and work orders linked to each.
''' </summary>
Public Class MISSAProcessSalesOrders
  Inherits MIProcessSalesOrders

  ''' <summary>
  ''' Set from acctXfc in the constructor, so it is Nothing when acctXfc is; Load checks this before
  ''' filling the location combo and fetching.
  ''' </summary>
  Private ssaXfc As LorsaNix

  Public Sub New()

    ' This call is required by designer.
    InitializeComponent()

    ' Add any initialization after the InitializeComponent() call.
    Dim rf As System.Reflection.Assembly = Me.GetType.Assembly
    Dim culture As String
    culture = System.Windows.Forms.Application.CurrentCulture.ThreeLetterISOLanguageName.ToUpper
    ' The resource name is the assembly name plus ".SSARes" plus the upper-cased three-letter
    ' language, e.g. assembly "X" under English gives "X.SSAResENG".
    rmLocal = New System.Resources.ResourceManager(rf.GetName.Name & ".SSARes" & culture, rf)
    ssaXfc = acctXfc
  End Sub

  ''' <summary>
  ''' Clears and rebuilds both grid tables in one pass over every sales order record. With confirm
  ''' set, the user may decline, which logs off and leaves the current rows untouched.
  ''' </summary>
  Public Overrides Sub GetFirst(Optional ByVal confirm As Boolean = False)

    If confirm Then
      If MessageBox.Show(rmLocal.GetString("askFetchSalesOrders"), "", _
          MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
        If acctXfc.IsLoggedOn Then acctXfc.LogOff(False)
        Exit Sub
      End If
    End If


    ' Everything is read in a single pass, so the get-more button is hidden.
    btnFind.Enabled = False
    btnGetMore.Hide()

    ' Call logon just to be sure that our connection is still active.
    If Not acctXfc Is Nothing AndAlso acctXfc.LogOn(False, False) Then
      Cursor = Cursors.WaitCursor

      acctXfc.ClearErrors()

      ' Both grid tables are emptied so rows from an earlier fetch never mix with this one.
      myDS.Tables("SODetails").Clear()
      myDS.Tables("SalesOrders").Clear()
      Dim missingShipDateSO As List(Of DataRow)

      ' Using disposes the status window on every exit, including the user-cancel path.
      Using status As New MIConnectStatus(acctXfc.InterfaceDisplayName)
        status.Show()

        Dim tableName As String = "tSalOrdr"
        Dim rWord As Short
        Dim returnVal As Short
        ' A 2000-byte record buffer is reused for every read and zeroed at the start of each pass.
        Dim bufRow(1999) As Byte
        Dim encodedLong() As Byte
        ' The loop reads exactly this many records, and the count is also the denominator for the
        ' progress percentage.
        Dim numRecs As Integer = ssaXfc.GetNumRecords(ssaXfc.iDBLink, tableName)
        Dim okToRead As Boolean = True
        Dim iRead As Integer
        Dim bufStr As String

        If ssaXfc.dataDS.Tables(tableName) Is Nothing Then ssaXfc.CreateDataTable(tableName)

        ' The cached order and line tables are emptied so that the later scan over tSalOrdr and
        ' the Select over tSOLine see only this run's rows.
        ssaXfc.dataDS.Tables(tableName).Clear()
        If ssaXfc.dataDS.Tables("tSOLine") IsNot Nothing Then
          ssaXfc.dataDS.Tables("tSOLine").Clear()
        End If

        ' Read all records in our temp table into the DataSet.
        returnVal = ssaXfc.wSDBOpenTable(ssaXfc.iDBLink, tableName, 1, rWord)

        ' A return value of 0 is treated as success; anything else is logged as an error.
        If returnVal = 0 Then
          For iRead = 0 To numRecs - 1
            System.Array.Clear(bufRow, 0, 2000)
            ' Only the first read positions the table, with record number 0 written into the first
            ' 4 bytes of the buffer. Every later read steps forward with GetNextRecord.
            If okToRead Then
              Dim recNum As Integer = 0
              encodedLong = BitConverter.GetBytes(recNum)
              SimplyData.Item.SetBytes(bufRow, encodedLong, 0, 4)
              ' When the record count is above 32767, 0 is passed instead of the count.
              If numRecs > 32767 Then
                returnVal = ssaXfc.wSDBGetSetFWD(ssaXfc.iDBLink, rWord, 0, bufRow, 0, 0, False)
              Else
                returnVal = ssaXfc.wSDBGetSetFWD(ssaXfc.iDBLink, rWord, 0, bufRow, 0, numRecs, False)
              End If
              okToRead = False
            Else
              returnVal = ssaXfc.wSDBGetNextRecord(ssaXfc.iDBLink, rWord, bufRow, False)
            End If

            If returnVal = 0 Then

              Dim soNum As String
              soNum = ssaXfc.GetBufValue(tableName, "sSONum", bufRow)
              bufStr = MIUtils.MessageReplace(rmLocal, "readingSalesOrder", New String() {soNum})
              ' VB's / divides as floating point, so record 50 of 200 reports 25 percent.
              status.UpdateStatus(bufStr, iRead / numRecs * 100)
              ' Closing the status window counts as a cancel: the session is aborted and logged
              ' off, errors are shown, and reading stops. Rows already read are still processed
              ' below.
              If Not status.Visible Then
                ssaXfc.UserAbort()
                ssaXfc.LogOff(False)
                status.Dispose()
                MIShowErrors.CheckForErrors(ssaXfc.errTable, "", True, False, "")
                Exit For
              End If

              ' Cleared orders are skipped.
              Dim addToDS As Boolean = Not ssaXfc.GetBufValue(tableName, "bCleared", bufRow)
              ' The date filter applies only when both bounds are moved off their extremes, and
              ' both ends are inclusive.
              If addToDS AndAlso fromDate.Value > Date.MinValue AndAlso toDate.Value < Date.MaxValue Then
                addToDS = ssaXfc.GetBufValue(tableName, "dtSODate", bufRow) >= fromDate.Value _
                          AndAlso ssaXfc.GetBufValue(tableName, "dtSODate", bufRow) <= toDate.Value
              End If
              ' Location is compared as text against the combo value; the all-locations value
              ' turns this filter off.
              If addToDS AndAlso cmbFromLocation.Value <> allLocsVal Then
                addToDS = ssaXfc.GetBufValue(tableName, "lInvLocId", bufRow).ToString() = cmbFromLocation.Value
              End If
              If addToDS Then

                ' The header goes into tSalOrdr, then every line whose lSOId equals the order's
                ' lId is read into tSOLine for the Select further down.
                ssaXfc.AddRecordToDS(tableName, bufRow, 0)

                Dim fromTable As String = "tSOLine"
                Dim fromCriteria As New Hashtable
                fromCriteria.Add("lSOId", ssaXfc.GetBufValue(tableName, "lId", bufRow))
                ssaXfc.ReadAllChildRecords(fromTable, fromCriteria, False)

              End If
            Else
              ' On a read error the message is logged and the loop stops, but the table is still
              ' closed below.
              MIAccountingInterface.InsertErrRow(ssaXfc.errTable, 0, "", _
                           String.Format("Error {0} reading {1} in Simply!", returnVal, tableName), 0, "", "", False)
              Exit For
            End If
          Next
          ssaXfc.wSDBCloseTable(ssaXfc.iDBLink, rWord)
        Else
          MIAccountingInterface.InsertErrRow(ssaXfc.errTable, 0, "", _
                       String.Format("Error {0} opening {1} in Simply!", returnVal, tableName), 0, "", "", False)
        End If

        ' Keep the orders without a ship date aside for the message and remove them from the list we show.
        Dim salesOrders As List(Of DataRow) = ssaXfc.dataDS.Tables("tSalOrdr").Rows.Cast(Of DataRow)().ToList()
        ' Date.MaxValue in dtShipDate marks an order with no ship date. Those orders are removed
        ' only from this local list; they stay in dataDS and are counted for the final message.
        missingShipDateSO = salesOrders.Where(Function(soRow) soRow("dtShipDate") = Date.MaxValue).ToList()
        If missingShipDateSO.Any() Then
          salesOrders.RemoveAll(Function(soRow) soRow("dtShipDate") = Date.MaxValue)
        End If

        Dim lRow As DataRow
        Dim colKx As Integer
        Dim colASRow As DataRow
        Dim colSORows() As DataRow
        Dim addColHdr As Boolean
        ' row filter
        Dim addItm As Boolean
        Dim bldItmReady As Boolean
        Dim dRow As DataRow

        For Each lRow In salesOrders
          addColHdr = False
          bldItmReady = False
          ' The order's lines are taken in line-number order; lId is numeric, so the filter leaves
          ' it unquoted.
          colSORows = ssaXfc.dataDS.Tables("tSOLine").Select(String.Format("lSOId = {0}", lRow("lId")), "nLineNum ASC")
          colASRow = myDS.Tables("SalesOrders").NewRow()

          colASRow("OrderRef") = lRow("sSONum")
          colASRow("TxnId") = lRow("lId").ToString()
          colASRow("Date") = lRow("dtSODate")
          ' The ship date replaces the order date whenever one is set.
          If lRow("dtShipDate") < Date.MaxValue Then
            colASRow("Date") = lRow("dtShipDate")
          End If

          colASRow("Customer") = lRow("sName")
          colASRow("SalesLoc") = lRow("lInvLocId")
          ' Rows.Find needs tInvLoc to have a primary key on the location id. An unknown location
          ' leaves SalesLocDesc empty.
          Dim dsInvLoc As DataRow = ssaXfc.dataDS.Tables("tInvLoc").Rows.Find(lRow("lInvLocId"))
          If dsInvLoc IsNot Nothing Then
            colASRow("SalesLocDesc") = dsInvLoc("sGrpCode")
          End If
          colASRow("Memo") = lRow("sComment")

          ' Loop through Line Items
          For colKx = 0 To colSORows.Length - 1
            Dim remainingQty As Double = colSORows(colKx)("dRemaining")
            ' Lines with nothing remaining are skipped.
            If remainingQty > 0 Then
              Dim modifiedRow As Boolean = False
              Dim addedODRow As Boolean = False
              Dim colDRow As DataRow
              colDRow = myDS.Tables("SODetails").NewRow()

              colDRow("Item") = colSORows(colKx)("sPartCode")
              colDRow("ItemDescr") = colSORows(colKx)("sDesc")
              colDRow("OrderRef") = lRow("sSONum")
              colDRow("TxnId") = lRow("lId").ToString()
              colDRow("Line") = colSORows(colKx)("nLineNum")
              colDRow("Date") = lRow("dtShipDate")

              ' See if can find corresponding inventory item
              Dim filter As String = String.Format("sales = '{0}|{1}'", colSORows(colKx)("lInventId"), SanitizeFilter(colSORows(colKx)("sPartCode")))
              MiSourceComponent1.FindByRecSearch("MIITEM", filter, 0, Nothing, Nothing, False, 5, True, False)
              If MiSourceComponent1.DS.Tables("MIITEM").Rows.Count > 0 Then
                Dim itmRow As DataRow = MiSourceComponent1.DS.Tables("MIITEM").Rows(0)
                colDRow("SBMItem") = itmRow("itemId")
                colDRow("SBMItemDesc") = itmRow("descr")
                colDRow("itemType") = itmRow("type")
                colDRow("itemTrack") = itmRow("track")
                colDRow("revId") = itmRow("revId")

                ' When finished-goods-only is checked, only finished items qualify on their own;
                ' lines already linked to an MO or WO still qualify below.
                addItm = (Not chkFGOnly.Checked OrElse itmRow("type") = gItemType.Finished)

                If Not addColHdr Then
                  ' MO and WO lookups run once per order, on the first line that matches an item.
                  ' Later lines of the same order reuse the MIMOH and MIWOD results, because
                  ' bldItmReady is reset only per order.
                  If Not bldItmReady Then
                    ' The filter compares the part of oeOrdNo before the first '|', or the whole
                    ' value when there is none. So "SO100|57" compares as "SO100", matching the
                    ' form ConstructOeOrdNo writes.
                    Dim newFltr As String = String.Format("ISNULL(SUBSTRING(oeOrdNo, 0, NULLIF(CHARINDEX('|', oeOrdNo), 0)), oeOrdNo)  = '{0}'", SanitizeFilter(lRow("sSONum").ToString()))
                    MiSourceComponent1.FindByRecSearch("MIMOH", newFltr, -1, Nothing, Nothing, False, 5, True, False)
                    MiSourceComponent1.FindByRecSearch("MIWOD", newFltr, -1, Nothing, Nothing, False, 5, True, False)
                    If MiSourceComponent1.DS.Tables("MIMOH").Rows.Count > 0 Then
                      colASRow("SBMMO") = ""
                      For Each rowIdx As DataRow In MiSourceComponent1.DS.Tables("MIMOH").Rows
                        ' Ids are joined with commas. The description keeps the last row's value
                        ' and is replaced with the multiple-orders text when more than one row
                        ' exists; the WO block below does the same.
                        If (colASRow("SBMMO").Length > 0) Then colASRow("SBMMO") &= ", "
                        colASRow("SBMMO") &= rowIdx("mohId")
                        colASRow("SBMMODescr") = rowIdx("descr")
                      Next
                      If MiSourceComponent1.DS.Tables("MIMOH").Rows.Count > 1 Then
                        colASRow("SBMMODescr") = rmCommon.GetString("SOFinder.multipleMOs")
                      End If
                    End If
                    If MiSourceComponent1.DS.Tables("MIWOD").Rows.Count > 0 Then
                      colASRow("SBMWO") = ""
                      For Each rowIdx As DataRow In MiSourceComponent1.DS.Tables("MIWOD").Rows
                        If (colASRow("SBMWO").Length > 0) Then colASRow("SBMWO") &= ", "
                        colASRow("SBMWO") &= rowIdx("wohId")
                        colASRow("SBMWODescr") = rowIdx("wohId@MIWOH>descr")
                      Next
                      If MiSourceComponent1.DS.Tables("MIWOD").Rows.Count > 1 Then
                        colASRow("SBMWODescr") = rmCommon.GetString("SOFinder.multipleWOs")
                      End If
                    End If
                    bldItmReady = True
                  End If
                End If

                If MiSourceComponent1.DS.Tables("MIMOH").Rows.Count > 0 Then
                  colDRow("SBMMO") = ""
                  For Each dRow In MiSourceComponent1.DS.Tables("MIMOH").Rows
                    ' An MO counts for this line when its order line is 0 (linked to the whole
                    ' order) or equals this line number, and its build item is the matched item.
                    If dRow("oeOrdDtLn") = 0 OrElse dRow("oeOrdDtLn") = colSORows(colKx)("nLineNum") Then
                      If dRow("buildItem") = colDRow("SBMItem") Then
                        If colDRow("SBMMO").Length > 0 Then colDRow("SBMMO") &= ", "
                        colDRow("SBMMO") &= dRow("mohId")
                        modifiedRow = True
                      End If
                    End If
                  Next
                End If

                If MiSourceComponent1.DS.Tables("MIWOD").Rows.Count > 0 Then
                  colDRow("WOLine") = ""
                  colDRow("SBMWO") = ""
                  For Each dRow In MiSourceComponent1.DS.Tables("MIWOD").Rows
                    If dRow("oeOrdDtLn") = 0 OrElse dRow("oeOrdDtLn") = colSORows(colKx)("nLineNum") Then
                      ' Only finished-type work order parts that match the item count. WOLine
                      ' lists "wohId-lineNbr", e.g. "W12-3".
                      If dRow("partId") = colDRow("SBMItem") _
                      AndAlso dRow("partId@MIITEM>type") = gItemType.Finished Then
                        If colDRow("SBMWO").Length > 0 Then colDRow("SBMWO") &= ", "
                        colDRow("SBMWO") &= dRow("wohId")
                        If colDRow("WOLine").Length > 0 Then colDRow("WOLine") &= ", "
                        colDRow("WOLine") &= String.Format("{0}-{1}", dRow("wohId"), dRow("lineNbr"))
                        addedODRow = True
                      End If
                    End If
                  Next
                End If

                ' Check to see if we get to add row now.
                If Not chkExcludeProcessed.Checked OrElse Not (addedODRow OrElse modifiedRow) Then
                  If addItm OrElse addedODRow OrElse modifiedRow Then
                    ' The header row is added just before the order's first kept detail, so orders
                    ' with no kept lines never appear.
                    If Not addColHdr Then
                      myDS.Tables("SalesOrders").Rows.Add(colASRow)
                      addColHdr = True
                    End If
                    ' The remaining quantity, not the ordered quantity, becomes the line's
                    ' quantity.
                    colDRow("Qty") = remainingQty
                    myDS.Tables("SODetails").Rows.Add(colDRow)
                  End If
                End If
              End If
            End If
          Next
        Next
      End Using

      Cursor = Cursors.Default
      acctXfc.LogOff(False)

      ' The message reports how many orders were left out for lacking a ship date.
      If missingShipDateSO IsNot Nothing AndAlso missingShipDateSO.Any() Then
        MessageBox.Show(MIUtils.MessageReplace(rmLocal, "salesOrdersWithNoShipDate", {missingShipDateSO.Count}),
                        "", MessageBoxButtons.OK, MessageBoxIcon.Information)
      End If
    End If
  End Sub


  ''' <summary>
  ''' Produces "OrderRef|TxnId", e.g. "SO100|57", the format that the filter in GetFirst splits at
  ''' '|'.
  ''' </summary>
  Protected Overrides Function ConstructOeOrdNo(
          ByRef gr As Infragistics.Win.UltraWinGrid.UltraGridRow) As String
    Return gr.Cells("OrderRef").Value & "|" & gr.Cells("TxnId").Value
  End Function

  ''' <summary>
  ''' The transfer quantity is the row's Qty, which is the remaining quantity set in GetFirst;
  ''' reverse negates it. noTransferNoBackorders is not touched.
  ''' </summary>
  Protected Overrides Function ComputeTransferQty(
          ByRef gr As Infragistics.Win.UltraWinGrid.UltraGridRow,
          ByVal reverse As Boolean,
          ByRef noTransferNoBackorders As String) As Double
    ComputeTransferQty = gr.Cells("Qty").Value
    If reverse Then ComputeTransferQty = -ComputeTransferQty
  End Function

  ''' <summary>
  ''' Defers entirely to the base implementation.
  ''' </summary>
  Protected Overrides Function SanitizeFilter(ByVal str As String) As String
    Return MyBase.SanitizeFilter(str)
  End Function

  Public Overrides Sub ShowHelp()
    Help.ShowHelp(Me, HelpIndex.HelpFileName, HelpNavigator.TopicId, HelpIndex.MISSAProcessSalesOrders_base)
  End Sub

  ''' <summary>
  ''' Marking the event handled stops it from passing on after the topic is shown.
  ''' </summary>
  Private Sub MISSAProcessSalesOrders_HelpRequested(sender As Object, hlpevent As HelpEventArgs) Handles Me.HelpRequested
    ShowHelp()
    hlpevent.Handled = True
  End Sub

  Private Sub MISSAProcessSalesOrders_Load(sender As Object, e As System.EventArgs) Handles Me.Load
    ' Hides the columns this screen does not fill or show: BackOrder is never set, and date and
    ' location appear only on the order rows.
    SalesOrdersGrid.DisplayLayout.Bands(1).Columns("BackOrder").Hidden = True
    SalesOrdersGrid.DisplayLayout.Bands(0).Columns("SBMWO").Hidden = True
    SalesOrdersGrid.DisplayLayout.Bands(0).Columns("SBMWODescr").Hidden = True
    SalesOrdersGrid.DisplayLayout.Bands(0).Columns("SBMMO").Hidden = True
    SalesOrdersGrid.DisplayLayout.Bands(0).Columns("SBMMODescr").Hidden = True
    SalesOrdersGrid.DisplayLayout.Bands(0).Columns("SalesLoc").Hidden = True
    SalesOrdersGrid.DisplayLayout.Bands(1).Columns("SalesLoc").Hidden = True
    SalesOrdersGrid.DisplayLayout.Bands(1).Columns("SalesLocDesc").Hidden = True
    SalesOrdersGrid.DisplayLayout.Bands(1).Columns("Date").Hidden = True
    refSpecificSOLine = True
    ' Without a link object, the combo stays empty and nothing is fetched.
    If Not ssaXfc Is Nothing Then
      ssaXfc.FillSalesLocsCombo(cmbFromLocation, True, False)
      ' Asks before the first fetch; declining leaves the grid empty and logs off.
      GetFirst(True)
    End If
  End Sub

  Private Sub MIWorkOrderDetails_FormClosed(sender As Object, e As FormClosedEventArgs)
    ' Offers a refetch through GetFirst(True) so that the linked WO columns can be refreshed;
    ' declining keeps the current rows.
    GetFirst(True)
  End Sub


  Private Sub MIMODetails_FormClosed(sender As Object, e As FormClosedEventArgs)
    ' Same refetch offer as above, for the MO details form.
    GetFirst(True)
  End Sub

End Class
