Imports System.Text
Imports IxviLor.Client.MIUIBase
Imports IntacctAPI

Partial Public Class MIIntacctInterface
    Inherits MIAccountingInterface

    Public Overrides Function ReadSalesInv( _
                        ByVal itemId As String, _
                        ByVal salesItem As String) As DataTable
        ' The base result supplies the schema and any rows already present. Rows.Contains
        ' below looks up by primary key, so this table needs a single-column key that holds
        ' the location id.
        Dim sit As DataTable = MyBase.ReadSalesInv(itemId, salesItem)
        Try
            ChangeConnectionStatus(rmLocal.GetString("gettingICItemData"), 0)
            ' Only three fields are requested; whslineitems is what fills itm.Locations, which
            ' drives every branch below.
            Dim gil As New IntacctAPI.GetItemList(New String() _
                    {"itemid", _
                    "itemname", _
                    "whslineitems"})
            ' The filter is an exact itemid match on the sales item id; the itemId parameter
            ' is passed only to the base call.
            gil.Filter = New IntacctAPI.ListFilter().AddExpression("itemid", IntacctAPI.ListFilter.ExpressionOperators.EqualTo, salesItem)
            Dim ilr As IntacctAPI.ItemListResponse
            ilr = GetIntacctResponse(Of IntacctAPI.ItemListResponse)(gil, 0)
            Dim itm As Item = ilr.Items.FirstOrDefault 'Why are there sometimes items that aren't the one we're looking for???
            ' When the service returns no item, an errorMissingItem row naming the sales item
            ' is logged and the base table is returned unchanged.
            If Not itm Is Nothing Then
                If itm.Locations.Count > 0 Then
                    'there are warehouses setup
                    Dim itmTotals As New Dictionary(Of String, Dictionary(Of String, ItemTotalsResponse.ItemTotal))
                    Try
                        ' Totals come back keyed by item id, then by location id. An error
                        ' whose first number matches the tolerated code leaves the dictionary
                        ' empty, so every row below gets zero quantities.
                        itmTotals = GetIntacctResponse(Of IntacctAPI.ItemTotalsResponse)(New IntacctAPI.GetItemTotals(itm.ID, Nothing), 0).ItemTotals
                    Catch re As IntacctAPI.IntacctResponseException
                        ' Only the first error's number is checked; any other failure is
                        ' logged and processing goes on with empty totals.
                        If re.Errors.Item(0).Number <> "DL03000005" Then 'not a problem
                            logErrors(re.Errors)
                        End If
                    End Try

                    'Create our GetList with the Filter Object
                    Dim glwl As New IntacctAPI.GetLocationList(New String() _
                                                        {"warehouseid", _
                                                         "name"})
                    ' One equality per warehouse id, wrapped in an OR group only when there
                    ' are two or more, because a single expression needs no group. For
                    ' example, warehouses W1 and W2 give OR(warehouseid = W1, warehouseid =
                    ' W2).
                    Dim filLoc As New ListFilter
                    With filLoc
                        If itm.Locations.Count > 1 Then
                            .BeginLogical(ListFilter.LogicalOperators.OR_)
                        End If
                        For Each wh As Item.Location In itm.Locations
                            .AddExpression("warehouseid", ListFilter.ExpressionOperators.EqualTo, wh.ID)
                        Next
                        If itm.Locations.Count > 1 Then
                            .EndLogical()
                        End If
                    End With
                    glwl.Filter = filLoc
                    ' Returns the location records, with names, for the item's warehouses;
                    ' each is matched back to its warehouse by ID in the loop below.
                    Dim gcl As List(Of IntacctAPI.Location) = GetIntacctResponse(Of LocationListResponse)(glwl, 0).Locations
                    'now we're going to match warehouses up with locations
                    For Each wh As Item.Location In itm.Locations
                        ' Copies the loop variable so that the lambda on the next line
                        ' captures this iteration's value.
                        Dim whLocal As Item.Location = wh
                        Dim lcr As IntacctAPI.Location = gcl.Where(Function(l) l.ID = whLocal.ID).FirstOrDefault
                        If Not lcr Is Nothing Then
                            ' A location already in the table is skipped, so repeated calls or
                            ' a repeated warehouse id add the row only once.
                            If Not sit.Rows.Contains(lcr.Id) Then
                                Dim sinrw As DataRow = sit.NewRow()
                                sinrw("salesItem") = itm.ID
                                sinrw("salesItemDesc") = itm.Name
                                sinrw("salesLocId") = lcr.Id
                                sinrw("salesLocName") = lcr.Name
                                Dim ohQty As Decimal = 0
                                Dim ohldQty As Decimal = 0
                                ' Both nested keys must exist; otherwise the row shows zero
                                ' stock and zero on hold. The on-hold total is what fills
                                ' qOnSalesOrder.
                                If itmTotals.Count > 0 AndAlso _
                                        itmTotals.ContainsKey(itm.ID) AndAlso _
                                        itmTotals(itm.ID).ContainsKey(lcr.Id) Then
                                    ohQty = itmTotals(itm.ID)(lcr.Id).OnHand
                                    ohldQty = itmTotals(itm.ID)(lcr.Id).OnHold
                                End If
                                sinrw("qStk") = ohQty
                                sinrw("qOnSalesOrder") = ohldQty
                                sit.Rows.Add(sinrw)
                            End If
                        Else
                            ' A warehouse with no matching location record gets an
                            ' errorMissingWarehouse row and no data row; the other warehouses
                            ' are still processed.
                            MIAccountingInterface.InsertErrRow(errTable, _
                                    0, "", _
                                    IxviLor.ClientGlobals.MIUtils.MessageReplace(rmLocal, "errorMissingWarehouse", _
                                    {wh.ID}), 0, "", "", False)
                        End If
                    Next
                Else
                    ' An item with no warehouse lines produces an errorNoWarehouse row and no
                    ' data rows.
                    MIAccountingInterface.InsertErrRow(errTable, _
                            0, "", _
                            IxviLor.ClientGlobals.MIUtils.MessageReplace(rmLocal, "errorNoWarehouse", {itm.ID}), 0, "", "", False)
                End If
            Else
                MIAccountingInterface.InsertErrRow(errTable, _
                        0, "", _
                        IxviLor.ClientGlobals.MIUtils.MessageReplace( _
                        rmLocal, "errorMissingItem", {salesItem}), 0, "", "", False)
            End If
        Catch re As IntacctAPI.IntacctResponseException
            ' Service errors are logged from their error list, and any other exception becomes
            ' an unexpected-error row carrying its message.
            logErrors(re.Errors)
        Catch re As Exception
            MIAccountingInterface.InsertErrRow(errTable, 0, "", _
                    rmLocal.GetString("unexpectedErrorNoMessage"), _
                    0, re.Message, "", False)
        Finally
            CloseConnectionStatus()
            ' When the check reports errors, they have been shown, and the table is cleared so
            ' the next call starts empty.
            If IxviLor.ClientGlobals.MIShowErrors.CheckForErrors(errTable, _
                    rmLocal.GetString("errorGettingICItemData"), True, False, "") Then
                ClearErrors()
            End If
        End Try
        Return sit
    End Function

    ''' <summary>
    ''' Updates qStk in place for each row of siTable that has a service total for its salesId
    ''' and salesLocId; rows without a matching total keep their current value, and on-hold
    ''' quantities are not touched.
    ''' </summary>
    Public Overrides Sub ReadSalesInv(ByRef siTable As System.Data.DataTable)
        Try
            ChangeConnectionStatus(rmLocal.GetString("gettingICItemData"), 0)
            ' Distinct non-empty salesId values. The query is deferred and runs when the loop
            ' enumerates it.
            Dim itemIds = From r In siTable.Rows Where Not String.IsNullOrEmpty(r.Item("salesId")) Select r.Item("salesId") Distinct
            Dim itmTotals As New Dictionary(Of String, Dictionary(Of String, ItemTotalsResponse.ItemTotal))
            'Get all items and totals unfortunately the filter doesn't seem to work
            Try
                ' Both arguments are Nothing, so one call returns totals for every item, and
                ' matching is then done in memory.
                itmTotals = GetIntacctResponse(Of IntacctAPI.ItemTotalsResponse)(New IntacctAPI.GetItemTotals(Nothing, Nothing), 0).ItemTotals
            Catch re As IntacctAPI.IntacctResponseException
                If re.Errors.Item(0).Number <> "DL03000005" Then 'not a problem
                    logErrors(re.Errors)
                End If
            End Try
            ' Empty totals, such as after the tolerated error, leave every row unchanged.
            If itmTotals.Count > 0 Then
                For Each itemId As String In itemIds
                    If itmTotals.ContainsKey(itemId) Then
                        Dim itm As Dictionary(Of String, ItemTotalsResponse.ItemTotal) = itmTotals(itemId)
                        ' Example: totals for item A are {L1: OnHand 5}; rows (A, L1) and (A,
                        ' L2) give qStk 5 for the first row and leave the second unchanged.
                        Dim siRows As DataRow() = siTable.Select(String.Concat("salesId = '", itemId.Replace("'", "''"), "'"))
                        If siRows.Count > 0 Then
                            For siCt As Integer = 0 To siRows.Count - 1
                                With siRows(siCt)
                                    Dim locId As String = CStr(.Item("salesLocId"))
                                    If itm.ContainsKey(locId) Then
                                        .Item("qStk") = itm(locId).OnHand
                                    End If
                                End With
                            Next
                        End If
                    End If
                Next itemId
            End If
        Catch re As IntacctAPI.IntacctResponseException
            logErrors(re.Errors)
        Catch re As Exception
            MIAccountingInterface.InsertErrRow(errTable, 0, "", _
                    rmLocal.GetString("unexpectedErrorNoMessage"), _
                    0, re.Message, "", False)
        Finally
            CloseConnectionStatus()
            ' Errors are shown under the generic message and then cleared.
            If IxviLor.ClientGlobals.MIShowErrors.CheckForErrors(errTable, _
                    rmLocal.GetString("unexpectedErrorNoMessage"), True, False, "") Then
                ClearErrors()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Fetches invoices and/or quotes, keeps the lines that pass the date, reference and
    ''' location filters, and turns each line into rows for every local item linked through
    ''' MIITEM.sales. Quantities build up in soTable under the key (soId, soLine, itemId).
    ''' </summary>
    Public Overrides Sub ReadSalesInvoiceInfo(ByRef soTable As DataTable, _
                                        ByVal salesLoc As String, _
                                        ByVal qScale As Decimal, _
                                        ByVal dateOffset As Integer, _
                                        ByVal offsetUnits As String, _
                                        ByVal fromDate As Date, _
                                        ByVal toDate As Date, _
                                        ByVal locId As String, _
                                        ByVal fromOrdRef As String, _
                                        ByVal toOrdRef As String, _
                                        ByVal itemFilter As String, _
                                        ByVal readTypes As List(Of MIAccountingInterface.readSalesInvoiceTypes), _
                                        Optional ByVal locsRows() As DataRow = Nothing)
        ' Local copies of the filter parameters, which the query lambdas below read.
        Dim qLoc As String = salesLoc
        Dim qFromDate As Date = fromDate
        Dim qToDate As Date = toDate
        Dim qFromOrdRef As String = fromOrdRef
        Dim qToOrdRef As String = toOrdRef
        Try
            If Not IsLoggedOn Then
                LogOn(False, False)
            End If
            RaiseEvent ConnectionStatusChange(rmLocal.GetString("gettingInvoices"), 0)
            Dim itemTbl As DataTable
            Dim locTbl As DataTable
            ' Loads local items that have a sales id, where a blank or single space counts as
            ' none, narrowed further by itemFilter if given. It also loads location mappings,
            ' limited to locId when one is given, with quotes doubled. Both tables are taken
            ' before the component is disposed.
            Using smp As New IxviLor.Client.MISourceComponent.MISourceComponent
                Dim msc As New IxviLor.Client.MISourceComponent.MyStructureClass
                msc.TableName = "MIITEM"
                msc.IsReadOnly = True
                msc.PageSize = 0
                msc.ImplicitList = String.Empty
                msc.TableFilter = "MIITEM.sales <> '' AND MIITEM.sales <> ' '"
                If itemFilter IsNot Nothing Then
                    msc.TableFilter &= " AND " & itemFilter
                End If

                Dim locsc As IxviLor.Client.MISourceComponent.MyStructureClass _
                        = New IxviLor.Client.MISourceComponent.MyStructureClass
                locsc.TableName = "MIDLOC"
                locsc.IsReadOnly = True
                locsc.PageSize = 0
                locsc.ImplicitList = String.Empty
                If (locId IsNot Nothing) AndAlso (locId.Length > 0) Then
                    locsc.TableFilter = "locId = '" & locId.Replace("'", "''") & "'"
                End If

                smp.ListCollection.Add(msc)
                smp.ListCollection.Add(locsc)
                smp.CreateDataSet(False, False)
                itemTbl = smp.DS.Tables("MIITEM")
                locTbl = smp.DS.Tables("MIDLOC")
            End Using

            Dim solist As List(Of SOTransaction)

            ' The requested read types choose the transaction classes: both, invoices only, or
            ' quotes only.
            If readTypes.Contains(MIAccountingInterface.readSalesInvoiceTypes.salesInvoices) AndAlso readTypes.Contains(MIAccountingInterface.readSalesInvoiceTypes.estimates) Then
                solist = GetSOTransactions({SOTransaction.Classes.AR_Invoice, SOTransaction.Classes.Sales_Quote})
            ElseIf readTypes.Contains(MIAccountingInterface.readSalesInvoiceTypes.salesInvoices) Then
                solist = GetSOTransactions({SOTransaction.Classes.AR_Invoice})
            ElseIf readTypes.Contains(MIAccountingInterface.readSalesInvoiceTypes.estimates) Then
                solist = GetSOTransactions({SOTransaction.Classes.Sales_Quote})
            End If

            Dim icLoc As String()
            If qLoc IsNot Nothing Then
                ' salesLoc is a pipe-separated list of service location ids; for example
                ' "L1|L2" gives {"L1", "L2"}. It is used only when salesLoc is non-empty.
                icLoc = qLoc.Split("|"c)
            End If
            ' With both dates set, RecordDate must fall in that inclusive range; otherwise
            ' only records dated today or earlier pass. The reference range applies only when
            ' both ends are given, and each transaction is flattened into (Item, Transaction)
            ' pairs.
            Dim rt = From t In solist _
                     Where If(qFromDate <> #12:00:00 AM# AndAlso qToDate <> #12:00:00 AM# AndAlso qFromDate <> Nothing AndAlso qToDate <> Nothing, t.Created >= qFromDate AndAlso t.Created <= qToDate, Date.Compare(t.Created, Date.Today) <= 0) _
                     Where If(qFromOrdRef IsNot Nothing AndAlso qFromOrdRef.Length > 0 AndAlso qToOrdRef IsNot Nothing AndAlso qToOrdRef.Length > 0, t.ID >= qFromOrdRef AndAlso t.ID <= qToOrdRef, True) _
                     From i In t.Items _
                     Where If(qLoc IsNot Nothing AndAlso qLoc.Length > 0, icLoc.Contains(i.Location), True) _
                     Select New With _
                         {.Item = i, _
                          .Transaction = t}

            ' When errors are already recorded before processing, they are shown and cleared,
            ' and no rows are built.
            If Not IxviLor.ClientGlobals.MIShowErrors.CheckForErrors(errTable, _
                    rmLocal.GetString("errorGettingUoM"), True, False, "") Then
                ' so is typed Object because the query yields an anonymous type, so its
                ' members are resolved at run time.
                For Each so As Object In rt
                    ' One service item can map to several local items that share the same
                    ' sales id; each gets its own row.
                    Dim itmRows As DataRow() = itemTbl.Select("sales = '" & CStr(so.Item.Id & "").Replace("'", "''") & "'")
                    If itmRows.Length > 0 Then
                        For Each itmRow As DataRow In itmRows
                            Dim itemId As String = CStr(itmRow("itemId"))
                            ' The line quantity is scaled; for example, 4 × 2.5 gives 10.
                            Dim qOrd As Decimal = CDec(so.Item.Quantity) * qScale
                            Dim key() As Object = {so.Transaction.Id, so.Item.Line, itemId}
                            ' Find uses soTable's primary key, so the key order must match it.
                            ' A key already present is added to: 10 and then 3 on the same key
                            ' give qOrd 13.
                            Dim soRow As DataRow = soTable.Rows.Find(key)
                            If soRow IsNot Nothing Then
                                soRow("qOrd") += qOrd
                            Else
                                soRow = soTable.NewRow()
                                soRow("soId") = so.Transaction.Id
                                soRow("soLine") = so.Item.Line
                                soRow("itemId") = itemId
                                soRow("salesId") = so.Item.Id
                                soRow("qOrd") = qOrd
                                ' A Due of Date.MaxValue means no due date and is stored as
                                ' DBNull; any other date is shifted by dateOffset in
                                ' offsetUnits.
                                If so.Transaction.Due <> Date.MaxValue Then
                                    soRow("ordDate") = IxviLor.ClientGlobals.MIUtils.OffsetDate(CDate(so.Transaction.Due), dateOffset, offsetUnits)
                                Else
                                    soRow("ordDate") = DBNull.Value
                                End If
                                ' An explicit locId overrides the line's location. Otherwise
                                ' the service location is mapped through MIDLOC.icLoc to a
                                ' local locId, and the raw service id is kept when no mapping
                                ' exists.
                                If locId IsNot Nothing AndAlso locId.Length > 0 Then
                                    soRow("locId") = locId
                                Else
                                    Dim locRows As DataRow() = locTbl.Select("icLoc = '" & CStr(so.Item.Location & "").Replace("'", "''") & "'")
                                    If locRows.Length > 0 Then
                                        soRow("locId") = locRows(0)("locId")
                                    Else
                                        soRow("locId") = so.Item.Location
                                    End If
                                End If
                                soRow("extraData") = String.Empty
                                soTable.Rows.Add(soRow)
                            End If
                        Next
                    End If
                Next
            Else
                ClearErrors()
            End If
        Catch re As IntacctAPI.IntacctResponseException
            ' Service errors are logged under a message that names the object being read.
            logErrors(IxviLor.ClientGlobals.MIUtils.MessageReplace(rmLocal, "getIntacctObjectError", {"sales invoice"}), re.Errors)
        Catch re As Exception
            MIAccountingInterface.InsertErrRow(errTable, 0, "", re.Message, 0, "", "", False)
        Finally
            If IxviLor.ClientGlobals.MIShowErrors.CheckForErrors(errTable, _
                    rmLocal.GetString("errorGettingInvoices"), True, False, "") Then
                ClearErrors()
            End If
            ' Always raised, closing the status opened before the invoices were fetched.
            RaiseEvent ConnectionClosed()
        End Try
        ' A second check after the Try block shows any errors still in the table when the
        ' method returns.
        If IxviLor.ClientGlobals.MIShowErrors.CheckForErrors(errTable, _
                rmLocal.GetString("errorGettingInvoices"), True, False, "") Then
            ClearErrors()
        End If
    End Sub

End Class
