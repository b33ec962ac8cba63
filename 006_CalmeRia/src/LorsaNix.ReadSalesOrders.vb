Imports System.Runtime.InteropServices
Imports IxviLor.ClientGlobals
Imports IxviLor.Client.MISourceComponent
Imports SBAIAPI
Imports IxviLor.Client.MISourceComponent.MyStructureClass
Imports Simply.ConnectionManagerServiceClient
Imports System.ServiceModel
Imports IxviLor.NET.Framework.Controls.Constants
Imports Simply.ConnectionManagerService
Imports IxviLor.Controls.Util
Partial Public Class LorsaNix
    Inherits MIAccountingInterface

#Region " Get Type "

    ''' <summary>
    ''' Get a standard account type from Simply's account type.
    ''' </summary>
    ''' <param name="ssaAccountType">Simply's account type value.</param>
    ''' <returns>The account type based on the value in the integrated accounting system.</returns>
    ''' <remarks></remarks>
    Public Overrides Function GetSBMAccountType(ByVal ssaAccountType As String) As gGLAcctTypes
        ' Any text not listed below falls to NoType, so callers always get a value back.
        Select Case ssaAccountType
            Case "Income"
                Return gGLAcctTypes.Income
            Case "CostOfGoodsSold"
                Return gGLAcctTypes.CostOfGoodsSold
            Case "Expense"
                Return gGLAcctTypes.Expense
            Case "OtherIncome"
                Return gGLAcctTypes.OtherIncome
            Case "OtherExpense"
                Return gGLAcctTypes.OtherExpense
            Case "Cash"
                Return gGLAcctTypes.Cash
            Case "Bank"
                Return gGLAcctTypes.Bank
            Case "OtherCurrentAsset"
                Return gGLAcctTypes.OtherCurrentAsset
            Case "InventoryAsset"
                Return gGLAcctTypes.InventoryAsset
            Case "OtherAsset"
                Return gGLAcctTypes.OtherAsset
            Case "FixedAsset"
                Return gGLAcctTypes.FixedAsset
            Case "CreditCard"
                Return gGLAcctTypes.CreditCard
            Case "CurrentLiability"
                Return gGLAcctTypes.CurrentLiability
            ' The accounting system spells this type with a hyphen, which an enum member can't
            ' hold, so it maps to the underscored member.
            Case "Long-TermLiability"
                Return gGLAcctTypes.Long_TermLiability
            Case "AccountsPayable"
                Return gGLAcctTypes.AccountsPayable
            Case "AccountsReceivable"
                Return gGLAcctTypes.AccountsReceivable
            Case "Equity"
                Return gGLAcctTypes.Equity
            Case Else
                Return gGLAcctTypes.NoType
        End Select

    End Function

#End Region

#Region " Sales Items "

    ''' <summary>
    ''' Read sales Item inventory information based on locations the user wants to recognize as sales locations.
    ''' SSA does not have sales inventory levels linked to inventory items.  So, we read through the list of
    ''' sales locations or finished goods locations and get the quantity in stock at those locations.
    ''' </summary>
    ''' <param name="siTable"></param>
    ''' <remarks></remarks>
    Public Overrides Sub ReadSalesInv(ByRef siTable As DataTable)

        ' Records whether this call opened the session, so only a session opened here is closed at
        ' the end; a session already open on entry is left open for the caller.
        Dim didLogon As Boolean = False
        If Not IsLoggedOn Then
            ' If logon fails the method returns without touching siTable and without showing
            ' errors.
            If LogOn(False, False) = False Then
                Exit Sub
            Else
                didLogon = True
            End If
        End If

        ' The loop treats this form becoming hidden as a user cancel, so the form works both as a
        ' progress display and as the cancel control.
        Using iStatusForm As New MIConnectStatus(InterfaceDisplayName)

            iStatusForm.Show()

            Dim siRow As DataRow
            ' find the quantity in stock for each item, then compare the onhand
            ' to the sales item in Global
            For Each siRow In siTable.Rows

                ' update the status
                iStatusForm.UpdateStatus(MessageReplace(rmLocal, "readingSIstatus", New String() {siRow("itemId")}), 0)
                ' salesId is the accounting system's item key; the split below shows it can have
                ' the form "inventId|partCode", the same form ReadSalesOrderInfo builds.
                Dim itemRow As DataRow = GetSalesItem(siRow("salesId"))
                ' Reset before the lookup, so a row whose item or location can't be found, or that
                ' has no stock record at that location, reports zero rather than a value it held
                ' before.
                siRow("qStk") = 0
                If itemRow Is Nothing Then
                    Dim itemName(1) As String
                    Dim itemNameArr() As String
                    ' For example, a salesId of "57|WIDGET-A" splits into "57" and "WIDGET-A", so
                    ' the message names the part code; a key with no pipe is shown whole.
                    itemNameArr = CStr(siRow("salesId")).Split("|"c)
                    If itemNameArr.Length > 1 Then
                        itemName(0) = itemNameArr(1)
                    Else
                        itemName(0) = itemNameArr(0)
                    End If

                    itemName(1) = siRow("itemId")
                    Dim msg As String = MessageReplace(rmLocal, "ssaItemNotFound", itemName)
                    ' The error is only queued in errTable and the loop continues, so every
                    ' missing item is reported together by CheckForErrors after the loop.
                    MIAccountingInterface.InsertErrRow(errTable, 3, "", msg, 0, "", "", False)

                Else
                    ' A location id that isn't numeric is logged as invalid instead of being
                    ' parsed, so one bad row doesn't stop the pass.
                    If IsNumeric(siRow("salesLocId")) Then
                        ' The item's internal lId plus the location id pick a single stock row;
                        ' when none exists, qStk stays 0.
                        Dim itemInvRow As DataRow = GetSalesItemInvByLoc(itemRow("lId"), Integer.Parse(siRow("salesLocId")))
                        If itemInvRow IsNot Nothing Then
                            siRow("qStk") = itemInvRow("dInStock")
                        End If
                    Else
                        Dim locArray(1) As String
                        locArray(0) = siRow("salesLocId")
                        locArray(1) = siRow("locId")

                        Dim msg As String = MessageReplace(rmLocal, "ssaLocationInvalid", locArray)
                        MIAccountingInterface.InsertErrRow(errTable, 3, "", msg, 0, "", "", False)
                    End If

                End If


                ' Checked after each row, so a cancel takes effect only between items. Rows
                ' already processed keep their new qStk and the remaining rows keep what they
                ' held.
                If iStatusForm.Visible = False Then
                    UserAbort()
                    Exit For
                End If

            Next siRow
            ' Reached after both a full pass and a cancel, because the cancel only leaves the
            ' loop.
            If didLogon Then LogOff(False)
        End Using
        ' check for errors before returning
        MIShowErrors.CheckForErrors(errTable, "", True, False, "")

    End Sub

    ''' <summary>
    ''' Read sales item information for a specific item.
    ''' </summary>
    ''' <param name="itemId"></param>
    ''' <param name="salesItem"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function ReadSalesInv(ByVal itemId As String, ByVal salesItem As String) As DataTable
        ' The base class supplies the result table; this override adds one row per stock location
        ' of the item and returns the table even when logon fails.
        Dim siTable As DataTable = MyBase.ReadSalesInv(itemId, salesItem)

        Dim didLogon As Boolean = False
        If Not IsLoggedOn Then
            If LogOn(False, False) = False Then
                ' On logon failure the table comes back exactly as the base class built it, and no
                ' error is shown.
                Return siTable
            Else
                didLogon = True
            End If
        End If

        ' salesItem is the same "inventId|partCode" key used as salesId by the bulk read and by
        ' ReadSalesOrderInfo.
        Dim itemRow As DataRow = GetSalesItem(salesItem)
        If itemRow IsNot Nothing Then
            ' All inventory locations are loaded so that each stock row's lInvLocId can be turned
            ' into a location code by the Select below.
            ReadAllRecords("tInvLoc", True)
            Dim inLocs As New Hashtable
            ' The link column lInventId, set to this item's lId, is passed to ReadAllChildRecords
            ' to pick out this item's stock-by-location rows.
            inLocs.Add("lInventId", itemRow("lId"))
            ReadAllChildRecords("tInvByLn", inLocs, True)

            ' Each stock row becomes one output row. For example, a row with lInvLocId 3, dInStock
            ' 12 and dQOnSalOrd 4 gives salesLocId "3", qStk 12 and qOnSalesOrder 4.
            For Each siRow As DataRow In dataDS.Tables("tInvByLn").Rows
                ' The filter is built from a numeric id, so it needs no quotes; when no location
                ' matches, salesLocName is left unset on the new row.
                Dim salesLocationRows() As DataRow = dataDS.Tables("tInvLoc").Select("lId = " & siRow("lInvLocId").ToString)
                Dim newSiRow As DataRow = siTable.NewRow
                newSiRow("salesItem") = itemRow("sPartCode")
                newSiRow("salesItemDesc") = itemRow("sName")
                newSiRow("salesLocId") = siRow("lInvLocId").ToString
                If salesLocationRows IsNot Nothing AndAlso salesLocationRows.Length > 0 Then newSiRow("salesLocName") = salesLocationRows(0)("sgrpCode")
                newSiRow("qStk") = siRow("dInStock")
                newSiRow("qOnSalesOrder") = siRow("dQOnSalOrd")
                siTable.Rows.Add(newSiRow)
            Next siRow
        Else
            ' Builds the same message as the bulk read: the part code after the pipe (or the whole
            ' key if there is no pipe), followed by the caller's itemId.
            Dim s(1) As String
            Dim salesItemArr() As String
            salesItemArr = salesItem.Split("|"c)
            If salesItemArr.Length > 1 Then
                s(0) = salesItemArr(1)
            Else
                s(0) = salesItemArr(0)
            End If
            s(1) = itemId
            Dim msg As String = MessageReplace(rmLocal, "ssaItemNotFound", s)
            MIAccountingInterface.InsertErrRow(errTable, 3, "", msg, 0, "", "", False)
        End If
        ' Closes the session only if this call opened it.
        If didLogon Then LogOff(False)

        ' check for errors before returning
        MIShowErrors.CheckForErrors(errTable, "", True, False, "")

        ' Queued errors have already been shown by this point; for an item that wasn't found, the
        ' table holds only what the base class put in it.
        Return siTable
    End Function

#Region "Sales Orders"


    ''' <summary>
    ''' Get sales order data from the accounting system.
    ''' </summary>
    ''' <param name="soTable">The DataTable into which the data will be inserted.</param>
    ''' <param name="locsRows">The IxviLor_Domain locations being used to determine sales location.</param>
    ''' <param name="itemTable">Not used.</param>
    ''' <param name="qScale">Scale applied to the ordered quantity.</param>
    ''' <param name="dateOffset">Number of units to offset the system date.</param>
    ''' <param name="offsetUnits">Which unit of time to offset the system date (Day | Week | Month).</param>
    ''' <param name="fromDate">Sales orders on or after this date will be read.</param>
    ''' <param name="toDate">Sales orders on or before this date will be read.</param>
    ''' <param name="locId">The id of the IxviLor_Domain location to be used (NOT USED IN SSA).</param>
    ''' <param name="includeClosed"></param>
    ''' <param name="fromOrdRef"></param>
    ''' <param name="toOrdRef"></param>
    ''' <param name="itemFilter"></param>
    ''' <param name="considerInvoices">Not used.</param>
    ''' <param name="readTypes"></param>
    ''' <remarks></remarks>
    Public Overrides Sub ReadSalesOrderInfo(ByRef soTable As DataTable, ByRef locsRows() As DataRow, ByRef itemTable As DataTable,
                                            ByVal qScale As Decimal, ByVal dateOffset As Integer, ByVal offsetUnits As String,
                                            ByVal fromDate As DateTime, ByVal toDate As DateTime, ByVal locId As String,
                                            ByVal includeClosed As Boolean, ByVal fromOrdRef As String, ByVal toOrdRef As String,
                                            ByVal itemFilter As String, ByVal considerInvoices As Boolean,
                                            ByVal readTypes As List(Of MIAccountingInterface.ReadSalesOrderType))

        ' Same logon pattern as the sales-item reads: a failed logon exits with nothing added to
        ' soTable, and didLogon limits LogOff to a session opened here.
        Dim didLogon As Boolean = False
        If Not IsLoggedOn Then
            If LogOn(False, False) = False Then
                Exit Sub
            Else
                didLogon = True
            End If
        End If

        ' A local component that looks up, on the manufacturing side, the item matching a sales id
        ' (MIITEM) and the location matching a sales location (MIDLOC).
        Using sbmSO As New MISourceComponent()
            Dim msInfo As New MyStructureClass
            msInfo.TableName = "MIITEM"
            msInfo.IsReadOnly = True
            msInfo.PageSize = 1 ' we need to read in as many locations as there might be for any one item
            msInfo.ImplicitList = ""
            sbmSO.ListCollection.Add(msInfo)

            msInfo = New MyStructureClass
            msInfo.TableName = "MIDLOC" ' this table is a list table for user interface controls
            msInfo.IsReadOnly = True
            ' MIDLOC is loaded in full once here and then filtered in memory by icLoc for every
            ' order line.
            msInfo.PageSize = -1 ' read all locations
            msInfo.ImplicitList = ""
            sbmSO.ListCollection.Add(msInfo)

            ' Runs after both list entries are added, so sbmSO.DS holds the MIITEM and MIDLOC
            ' tables that the output loop queries.
            sbmSO.CreateDataSet(False, False)

            ' read the sales orders
            Using iStatusForm As New MIConnectStatus(InterfaceDisplayName)

                iStatusForm.Show()

                Dim tableName As String = "tSalOrdr"
                Dim iResult As Short
                ' Stays 0 and is written as the starting row number into the first record buffer.
                Dim recsToRead As Integer = 0
                ' The table's record count; it sets how many read attempts the loop makes and is
                ' the divisor for the progress percentage.
                Dim recsRead As Integer = GetNumRecords(iDBLink, tableName)
                Dim winCritDSS As Short
                Dim firstTime As Boolean = True
                ' A fixed 4000-byte buffer (indices 0 to 3999) that each read fills with one
                ' record; GetBufValue pulls fields out of it by name.
                Dim ptrRecord(3999) As Byte

                ' Created in dataDS on first use so that AddRecordToDS has a table to add header
                ' rows to.
                If dataDS.Tables(tableName) Is Nothing Then
                    CreateDataTable(tableName)
                End If

                ' Zero means success for the wSDB calls here; a nonzero code is logged with its
                ' number, and the read ends.
                iResult = wSDBOpenTable(iDBLink, tableName, 1, winCritDSS)
                If iResult = 0 Then
                    For readInBounds As Integer = 0 To recsRead - 1
                        ' Cleared before every read so that bytes left from a previous record
                        ' can't appear in the next one.
                        Array.Clear(ptrRecord, 0, 4000)
                        ' On the first pass the start row (0) goes into the first 4 bytes of the
                        ' buffer and wSDBGetSetFWD opens the set; later passes step forward with
                        ' wSDBGetNextRecord.
                        If firstTime Then
                            Dim beginRowNum() As Byte = BitConverter.GetBytes(recsToRead)
                            SimplyData.Item.SetBytes(ptrRecord, beginRowNum, 0, 4)
                            ' A count above Short.MaxValue (32767) isn't passed and 0 is sent
                            ' instead; the loop still makes recsRead read attempts.
                            If recsRead > Short.MaxValue Then
                                iResult = wSDBGetSetFWD(iDBLink, winCritDSS, 0, ptrRecord, 0, 0, False)
                            Else
                                iResult = wSDBGetSetFWD(iDBLink, winCritDSS, 0, ptrRecord, 0, recsRead, False)
                            End If
                            firstTime = False
                        Else
                            iResult = wSDBGetNextRecord(iDBLink, winCritDSS, ptrRecord, False)
                        End If

                        If iResult = 0 Then
                            ' Progress example: readInBounds 25 with recsRead 200 gives 12.5
                            ' percent.
                            iStatusForm.UpdateStatus(MessageReplace(rmLocal, "readingSalesOrder", New String() {GetBufValue(tableName, "sSONum", ptrRecord)}),
                                                     (readInBounds / recsRead) * 100)

                            ' On cancel this path logs off, closes the form and shows queued
                            ' errors itself, because Exit Sub skips the cleanup at the end;
                            ' headers already read stay in dataDS, but nothing reaches soTable.
                            If iStatusForm.Visible = False Then
                                UserAbort()
                                wSDBCloseTable(iDBLink, winCritDSS)
                                If didLogon Then LogOff(False)
                                iStatusForm.Close()
                                ' Check for errors before closing
                                MIShowErrors.CheckForErrors(errTable, "", True, False, "")
                                Exit Sub
                            End If

                            Dim keepIt As Boolean = False
                            ' Cleared orders are dropped unless includeClosed is set.
                            If Not includeClosed AndAlso CBool(GetBufValue(tableName, "bCleared", ptrRecord)) Then Continue For
                            ' If only orders are requested, quotes are skipped; if only quotes are
                            ' requested, orders are skipped. With both or neither requested, every
                            ' record passes this filter.
                            If readTypes.Contains(MIAccountingInterface.ReadSalesOrderType.orders) AndAlso Not readTypes.Contains(MIAccountingInterface.ReadSalesOrderType.quotes) Then
                                If CBool(GetBufValue(tableName, "bQuote", ptrRecord)) Then
                                    Continue For
                                End If
                            ElseIf readTypes.Contains(MIAccountingInterface.ReadSalesOrderType.quotes) AndAlso Not readTypes.Contains(MIAccountingInterface.ReadSalesOrderType.orders) Then
                                If Not GetBufValue(tableName, "bQuote", ptrRecord) Then
                                    Continue For
                                End If
                            End If

                            ' The header's inventory location is compared as text with each domain
                            ' location's icLoc.
                            Dim salesOrderItemLocation As String = GetBufValue(tableName, "lInvLocId", ptrRecord).ToString
                            ' keepIt becomes True only when the order's location is one of
                            ' locsRows; all other orders are dropped.
                            For Each locRow As DataRow In locsRows
                                If locRow("icLoc") = salesOrderItemLocation Then
                                    keepIt = True
                                    Exit For
                                End If
                            Next locRow
                            ' Records whose ship date reads as Date.MaxValue are skipped entirely;
                            ' ordDate is later taken from dtShipDate.
                            If GetBufValue(tableName, "dtShipDate", ptrRecord) <> Date.MaxValue Then
                                If keepIt Then
                                    ' The date range applies only when both bounds are set; if
                                    ' either one is left at its extreme, no date filtering
                                    ' happens.
                                    If fromDate > Date.MinValue AndAlso toDate < Date.MaxValue Then
                                        keepIt = (GetBufValue(tableName, "dtSODate", ptrRecord) >= fromDate AndAlso
                                                   GetBufValue(tableName, "dtSODate", ptrRecord) <= toDate)
                                    End If
                                    ' Order numbers are compared as strings, so "100" counts as
                                    ' less than "20".
                                    If keepIt AndAlso fromOrdRef IsNot Nothing Then
                                        keepIt = GetBufValue(tableName, "sSONum", ptrRecord) >= fromOrdRef
                                    End If
                                    If keepIt AndAlso toOrdRef IsNot Nothing Then
                                        keepIt = GetBufValue(tableName, "sSONum", ptrRecord) <= toOrdRef
                                    End If
                                    If keepIt Then
                                        ' The header is stored in tSalOrdr first; its lines then
                                        ' go into tSOLine keyed by lSOId, which the output loop
                                        ' joins on.
                                        AddRecordToDS(tableName, ptrRecord, 0)

                                        ' now read detail records for this record and put them in the data set
                                        Dim linkVal As New Hashtable
                                        linkVal.Add("lSOId", GetBufValue(tableName, "lId", ptrRecord))

                                        ReadAllChildRecords("tSOLine", linkVal, False)

                                    End If
                                End If

                            End If
                        Else
                            ' A read failure stops reading, but headers already kept still produce
                            ' rows below, and the table is still closed.
                            MIAccountingInterface.InsertErrRow(errTable, 0, "", String.Format("Error {0} reading {1} in Simply!", iResult, tableName), 0, "", "", False)
                            Exit For
                        End If
                    Next
                    wSDBCloseTable(iDBLink, winCritDSS)
                Else
                    MIAccountingInterface.InsertErrRow(errTable, 0, "", String.Format("Error {0} opening {1} in Simply!", iResult, tableName), 0, "", "", False)
                End If


                Dim qOrd As Double


                'finally, insert the records into the data table
                For Each so As DataRow In dataDS.Tables("tSalOrdr").Rows

                    ' Lines are joined to their header by lSOId and sorted by line number, so
                    ' soLine values come out in ascending order.
                    Dim lines() As DataRow = dataDS.Tables("tSOLine").Select(String.Format("lSOId = {0}", so("lId")), "nLineNum ASC")

                    For iCnt As Integer = 0 To lines.Length - 1
                        qOrd = lines(iCnt)("dOrdered")
                        ' Lines with a zero or negative ordered quantity produce no row.
                        If qOrd > 0 Then
                            ' Example: lInventId 57 and sPartCode "WIDGET-A" give "57|WIDGET-A",
                            ' the same key form that the sales-item reads split on the pipe.
                            Dim salesID As String = String.Format("{0}|{1}", lines(iCnt)("lInventId"), lines(iCnt)("sPartCode"))
                            Dim where As String = String.Format("MIITEM.sales = '{0}'", salesID)
                            ' itemFilter is added in parentheses with AND, so a line whose item
                            ' fails the filter finds no MIITEM row and is skipped.
                            If itemFilter IsNot Nothing Then
                                where = where & String.Format(" AND ({0})", itemFilter)
                            End If
                            sbmSO.FindByRecSearch("MIITEM", where, 0, Nothing, Nothing, False, 5, True, False)
                            ' Only the first matching item row is used.
                            If sbmSO.DS.Tables("MIITEM").Rows.Count > 0 Then
                                Dim item As String = sbmSO.DS.Tables("MIITEM").Rows(0)("itemId")
                                ' The ordered quantity is scaled by qScale; for example, qOrd 10
                                ' with qScale 0.5 gives 5.
                                Dim q As Double
                                If considerInvoices Then
                                    q = qOrd * qScale
                                Else
                                    q = qOrd * qScale
                                End If
                                Dim soRow As DataRow = soTable.NewRow
                                ' soId combines the order number and the header's internal id, for
                                ' example "1042|88", so orders with the same number stay distinct.
                                soRow("soId") = String.Format("{0}|{1}", so("sSONum"), so("lId"))
                                soRow("soLine") = lines(iCnt)("nLineNum")
                                soRow("customer") = so("sName")
                                soRow("itemId") = item
                                soRow("salesId") = salesID
                                soRow("qOrd") = q
                                ' ordDate is the unshifted ship date, while SODate in extraData is
                                ' the order date shifted by dateOffset in offsetUnits and written
                                ' as yyyyMMdd.
                                soRow("ordDate") = so("dtShipDate")
                                soRow("extraData") = String.Format("SODate={0}|SONo={1}|{2}", MIUtils.OffsetDate(CDate(so("dtSODate")), dateOffset, offsetUnits).ToString("yyyyMMdd"), so("sSONum"), so("lId"))
                                ' Quotes get "|Estimate" appended to extraData, and the estimate
                                ' column carries the same flag.
                                If CBool(so("bQuote")) Then
                                    soRow("extradata") &= "|Estimate"
                                End If
                                soRow("estimate") = so("bQuote")
                                'adding a query using the locid stored in sales order line
                                Dim loc() As DataRow = sbmSO.DS.Tables("MIDLOC").Select(String.Format("icLoc = '{0}'", so("lInvLocId")))
                                If loc IsNot Nothing AndAlso loc.Length > 0 Then
                                    soRow("locId") = loc(0)("locId")
                                    soRow("salesLocId") = so("lInvLocId").ToString
                                    soTable.Rows.Add(soRow)
                                End If

                            End If
                        End If
                    Next

                Next


                ' Closes the session only if this call opened it; the cancel path does its own
                ' LogOff.
                If didLogon Then LogOff(False)
            End Using

        End Using
        ' check for errors before returning
        MIShowErrors.CheckForErrors(errTable, "", True, False, "")

    End Sub

#End Region

#End Region

End Class
