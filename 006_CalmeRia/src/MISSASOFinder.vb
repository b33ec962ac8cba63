Imports System.Resources
Imports System.Windows.Forms
Imports Infragistics.Win.UltraWinGrid

Public Class MISSASOFinder
    Inherits MIAccountingSOFinder

    ''' <summary>
    ''' Typed view of the inherited acctXfc. It is assigned in the constructor and tested for
    ''' Nothing in Load before any location lookup.
    ''' </summary>
    Private ssaXfc As LorsaNix
    ''' <summary>
    ''' Stays False until Load has filled the location combo and chosen its default value. Until
    ''' then GetFirst returns at once, so it never filters on an empty combo.
    ''' </summary>
    Private readyForGetFirst As Boolean = False

    ''' <summary>
    ''' The constructor builds a language-specific resource manager named from the assembly name
    ''' plus ".SSARes" plus the upper-cased three-letter ISO language of the current culture. For an
    ''' English culture, "eng" becomes "ENG", giving "&lt;assembly name&gt;.SSARes" followed by
    ''' "ENG".
    ''' </summary>
    Public Sub New(ByRef cmHeader As System.Windows.Forms.CurrencyManager, ByRef cmDetails As CurrencyManager, Optional ByVal singleLine As Boolean = False, Optional ByVal findMode As soFindMode = soFindMode.linkWO, Optional ByVal salesRef As String = Nothing)

        MyBase.New(cmHeader, cmDetails, singleLine, findMode, salesRef)
        InitializeComponent()

        Dim ssaAsm As System.Reflection.Assembly
        ssaAsm = Me.GetType.Assembly
        Dim lang As String
        lang = Application.CurrentCulture.ThreeLetterISOLanguageName.ToUpper

        rmLocal = New ResourceManager(ssaAsm.GetName.Name & ".SSARes" & lang, ssaAsm)

        aggregateDetails = False
        ' CType throws InvalidCastException if acctXfc is some other interface type. If acctXfc is
        ' Nothing, ssaXfc is Nothing, and Load then skips all reading.
        ssaXfc = CType(acctXfc, LorsaNix)

    End Sub

    ''' <summary>
    ''' Rebuilds the SalesOrders and SODetails tables from scratch. It reads every sales order
    ''' header in turn, keeps those that pass the cleared, date and location filters, and loads
    ''' their lines. It then adds only the lines that match a manufacturing item, together with any
    ''' linked MOs and WOs.
    ''' </summary>
    Protected Overrides Sub GetFirst()
        If Not (readyForGetFirst) Then Return
        Me.Cursor = Cursors.WaitCursor
        Dim fileNo As Short
        Dim errnum As Short
        If (acctXfc.LogOn(False, False)) Then
            acctXfc.ClearErrors()
            myDS.Tables("SODetails").Clear()
            myDS.Tables("SalesOrders").Clear()
            With CType(acctXfc, LorsaNix)
                Dim hTable As String = "tSalOrdr"
                Dim curRec As Integer = 0
                ' The record count read before the table is opened fixes how many read attempts
                ' the loop makes.
                Dim nbrRecords As Integer = .GetNumRecords(.iDBLink, hTable)
                Dim readFirst As Boolean = True
                ' One 2000-byte buffer is reused for every record and zeroed at the top of each
                ' pass, so no bytes from the previous record leak into the next.
                Dim SSARec(1999) As Byte
                Dim sStatus As String

                If .dataDS.Tables(hTable) Is Nothing Then
                    .CreateDataTable(hTable)
                End If

                .dataDS.Tables(hTable).Clear()
                If .dataDS.Tables("tSOLine") IsNot Nothing Then
                    .dataDS.Tables("tSOLine").Clear()
                End If

                errnum = .wSDBOpenTable(.iDBLink, hTable, 1, fileNo)
                If (errnum = 0) Then
                    Using connStat As MIConnectStatus = New MIConnectStatus(acctXfc.InterfaceDisplayName())
                        connStat.Show()
                        For i As Integer = 0 To nbrRecords - 1
                            Array.Clear(SSARec, 0, 2000)
                            ' The first read is a positioned fetch. The four bytes of curRec
                            ' (zero) are written at the start of the buffer, and every later pass
                            ' uses a sequential next-record read.
                            If (readFirst) Then
                                Dim bytes() As Byte
                                bytes = BitConverter.GetBytes(curRec)
                                SimplyData.Item.SetBytes(SSARec, bytes, 0, 4)
                                ' CShort would throw OverflowException for counts above 32767, so
                                ' in that case 0 is passed instead of the count.
                                If nbrRecords > Short.MaxValue Then
                                    errnum = .wSDBGetSetFWD(.iDBLink, fileNo, 0, SSARec, 0, 0, False)
                                Else
                                    errnum = .wSDBGetSetFWD(.iDBLink, fileNo, 0, SSARec, 0, CShort(nbrRecords), False)
                                End If

                                readFirst = False
                            Else
                                errnum = .wSDBGetNextRecord(.iDBLink, fileNo, SSARec, False)
                            End If
                            If (errnum = 0) Then
                                Dim args(0) As String
                                args(0) = CStr(.GetBufValue(hTable, "sSONum", SSARec))
                                sStatus = IxviLor.ClientGlobals.MIUtils.MessageReplace(rmLocal, "readingSalesOrder", args)
                                ' "/" is floating-point division here. For example, i = 49 of 200
                                ' records gives 24.5, and CInt rounds that to 24 percent. With
                                ' zero records the loop body never runs, so there is no division
                                ' by zero.
                                connStat.UpdateStatus(sStatus, CInt(i / nbrRecords * 100))
                                ' Closing the status window counts as a cancel request: the
                                ' interface is told to abort, logged off, and any collected errors
                                ' are shown.
                                If Not (connStat.Visible) Then
                                    .UserAbort()
                                    .LogOff(False)
                                    connStat.Close()
                                    IxviLor.ClientGlobals.MIShowErrors.CheckForErrors(.errTable, "", True, False, "")
                                    Me.Cursor = Cursors.Default
                                    Return
                                End If
                                ' Cleared orders are dropped first. The date test runs only when
                                ' both bounds are set away from Date.MinValue and Date.MaxValue,
                                ' and then it is inclusive at both ends.
                                Dim passFilter As Boolean = Not (.GetBufValue(hTable, "bCleared", SSARec))
                                If (passFilter) AndAlso (fromDate.Value > Date.MinValue) AndAlso (toDate.Value < Date.MaxValue) Then
                                    passFilter = (.GetBufValue(hTable, "dtSODate", SSARec) >= fromDate.Value) AndAlso
                                                 (.GetBufValue(hTable, "dtSODate", SSARec) <= toDate.Value)
                                End If
                                ' The location filter compares the record's location id, as text,
                                ' with the combo value. Combo item values are the tInvLoc lId
                                ' strings built in Load.
                                If passFilter AndAlso cmbFromLocation.Value <> allLocsVal Then
                                    passFilter = (.GetBufValue(hTable, "lInvLocId", SSARec).ToString = cmbFromLocation.Value)
                                End If
                                If (passFilter) Then
                                    ' Each order that passes is copied into the interface's
                                    ' tSalOrdr table, and all of its lines are pulled into tSOLine
                                    ' by matching lSOId to the header's lId.
                                    .AddRecordToDS(hTable, SSARec, 0)

                                    Dim whereClause As New Hashtable
                                    whereClause.Add("lSOId", .GetBufValue(hTable, "lId", SSARec))
                                    .ReadAllChildRecords("tSOLine", whereClause, False)
                                End If
                            Else
                                ' A failed read logs an error row and ends the loop, but the table
                                ' is still closed below.
                                MIAccountingInterface.InsertErrRow(.errTable, 0, "", "Error " & errnum.ToString & " reading " & hTable & " in Simply!", 0, "", "", False)
                                Exit For
                            End If
                        Next
                        .wSDBCloseTable(.iDBLink, fileNo)
                    End Using
                Else
                    MIAccountingInterface.InsertErrRow(.errTable, 0, "", "Error " & errnum.ToString & " opening " & hTable & " in Simply!", 0, "", "", False)
                End If
                ' The display rows are built only when CheckForErrors returns False. When it
                ' returns True, the grid tables stay empty from the Clear calls above.
                If Not (IxviLor.ClientGlobals.MIShowErrors.CheckForErrors(.errTable, Me.Text, True, False, "")) Then
                    For Each dr As DataRow In .dataDS.Tables("tSalOrdr").Rows
                        Dim maxAvailToShip As Double
                        ' The order's lines are taken in nLineNum order, so detail rows appear in
                        ' the same order as on the sales order.
                        Dim drs() As DataRow = .dataDS.Tables("tSOLine").Select("lSOId = " & dr.Item("lId"), "nLineNum ASC")
                        Dim drHead As DataRow = myDS.Tables("SalesOrders").NewRow
                        drHead.Item("OrderRef") = dr.Item("sSONum")
                        drHead.Item("TxnId") = dr.Item("lId").ToString()

                        ' A ship date equal to Date.MaxValue is treated as no date, and the Date
                        ' column is left unset.
                        If dr.Item("dtShipDate") < Date.MaxValue Then
                            drHead.Item("Date") = dr.Item("dtShipDate")
                        End If
                        drHead.Item("Customer") = dr.Item("sName")
                        drHead.Item("SalesLoc") = dr.Item("lInvLocId")
                        Dim drLoc As DataRow
                        ' Rows.Find needs tInvLoc to be loaded with a primary key on lId. Load
                        ' reads tInvLoc before the first GetFirst call.
                        drLoc = .dataDS.Tables("tInvLoc").Rows.Find(dr.Item("lInvLocId"))
                        If Not (drLoc Is Nothing) Then
                            drHead.Item("SalesLocDesc") = drLoc.Item("sGrpCode")
                        End If
                        drHead.Item("Memo") = dr.Item("sComment")
                        ' The header row is added only together with its first qualifying detail,
                        ' so orders with no matching lines never appear. bFirstDetailInHead makes
                        ' the MO and WO searches run once per order.
                        Dim bFirstTime As Boolean = True
                        Dim bFirstDetailInHead As Boolean = True

                        For i As Integer = 0 To drs.Length - 1
                            maxAvailToShip = CDbl(drs(i).Item("dRemaining"))
                            ' Lines with nothing left to ship are skipped.
                            If (maxAvailToShip > 0#) Then
                                ' A transfer reference may carry a prefix before a pipe. For
                                ' "12|WIDGET" only lines whose part code is "WIDGET" are kept. A
                                ' value with no pipe is compared whole.
                                If transferSalesRef IsNot Nothing Then
                                    Dim sSalesCode As String = transferSalesRef
                                    Dim parts As String() = transferSalesRef.Split(New Char() {CChar("|")})
                                    If parts.Length > 1 Then
                                        sSalesCode = parts(1)
                                    End If

                                    If drs(i).Item("sPartCode") <> sSalesCode Then Continue For
                                End If

                                Dim drDetail As DataRow = myDS.Tables("SODetails").NewRow
                                drDetail.Item("Item") = drs(i).Item("sPartCode")
                                drDetail.Item("ItemDescr") = drs(i).Item("sDesc")
                                drDetail.Item("OrderRef") = dr.Item("sSONum")
                                drDetail.Item("TxnId") = dr.Item("lId").ToString()

                                drDetail.Item("Line") = drs(i).Item("nLineNum")

                                Dim whereClause As String
                                ' Single quotes are doubled for the filter text. Without a target
                                ' item, part code A'B on inventory id 57 gives the filter sales =
                                ' '57|A''B'.
                                If targetItemId IsNot Nothing Then
                                    whereClause = "itemId = '" & targetItemId.Replace("'", "''") & "'"


                                Else
                                    whereClause = "sales = '" &
                                                                    CStr(drs(i).Item("lInventId") & "|" &
                                                                    drs(i).Item("sPartCode")).Replace("'", "''") & "'"

                                End If


                                MiSourceComponent1.FindByRecSearch("MIITEM", whereClause, 0, Nothing, Nothing, False, 5, True, False)
                                ' Only the first row found is used. The exact comparisons below
                                ' then reject a row whose key differs from the wanted value.
                                If (MiSourceComponent1.DS.Tables("MIITEM").Rows.Count > 0) Then
                                    Dim drMIItem As DataRow = MiSourceComponent1.DS.Tables("MIITEM").Rows(0)

                                    If targetItemId IsNot Nothing Then
                                        If drMIItem.Item("itemId") <> targetItemId Then Continue For
                                    End If

                                    ' With no transfer reference, the item's sales link must equal
                                    ' "lInventId|sPartCode" for this line exactly.
                                    If transferSalesRef Is Nothing Then
                                        Dim _targetCode As String = drs(i).Item("lInventId") & "|" &
                                                drs(i).Item("sPartCode")

                                        If drMIItem.Item("sales") <> _targetCode Then Continue For
                                    Else
                                        If targetItemId IsNot Nothing Then
                                            If drMIItem.Item("itemId") <> targetItemId Then Continue For
                                        End If
                                    End If

                                    drDetail.Item("SBMItem") = drMIItem.Item("itemId")
                                    drDetail.Item("itemType") = drMIItem.Item("type")
                                    drDetail.Item("revId") = drMIItem.Item("revId")

                                    ' MO headers and WO details are searched by the key
                                    ' "sSONum|lId", the same form ConstructOeOrdNo returns. The
                                    ' MIMOH and MIWOD results then stay in place for this order's
                                    ' later lines.
                                    If bFirstTime Then
                                        If bFirstDetailInHead Then
                                            whereClause = "oeOrdNo = '" & _
                                        CStr(dr.Item("sSONum") & "|" & dr.Item("lId").ToString).Replace("'", "''") & "'"

                                            MiSourceComponent1.FindByRecSearch("MIMOH",
                                                whereClause, -1, Nothing, Nothing, False, 5, True, False)
                                            MiSourceComponent1.FindByRecSearch("MIWOD",
                                                whereClause, -1, Nothing, Nothing, False, 5, True, False)

                                            ' The header shows every MO id as a comma list. Its
                                            ' description is the last MO's text, or the shared
                                            ' "multiple" text when there is more than one. For
                                            ' example, MO1 and MO2 give "MO1, MO2" plus the
                                            ' multipleMOs string.
                                            If (MiSourceComponent1.DS.Tables("MIMOH").Rows.Count > 0) Then
                                                drHead.Item("SBMMO") = ""
                                                For Each drMoh As DataRow In MiSourceComponent1.DS.Tables("MIMOH").Rows
                                                    If (drHead.Item("SBMMO").Length > 0) Then
                                                        drHead.Item("SBMMO") &= ", "
                                                    End If
                                                    drHead.Item("SBMMO") &= drMoh.Item("mohId")
                                                    drHead.Item("SBMMODescr") = drMoh.Item("descr")
                                                Next
                                                If (MiSourceComponent1.DS.Tables("MIMOH").Rows.Count > 1) Then
                                                    drHead.Item("SBMMODescr") = rmCommon.GetString("SOFinder.multipleMOs")
                                                End If
                                            End If
                                            ' WO ids are joined the same way, and the description
                                            ' comes from the linked WO header's descr.
                                            If (MiSourceComponent1.DS.Tables("MIWOD").Rows.Count > 0) Then
                                                drHead.Item("SBMWO") = ""
                                                For Each drWod As DataRow In MiSourceComponent1.DS.Tables("MIWOD").Rows
                                                    If (drHead.Item("SBMWO").Length > 0) Then
                                                        drHead.Item("SBMWO") &= ", "
                                                    End If
                                                    drHead.Item("SBMWO") &= drWod.Item("wohId")
                                                    drHead.Item("SBMWODescr") = drWod.Item("wohId@MIWOH>descr")
                                                Next
                                                If (MiSourceComponent1.DS.Tables("MIWOD").Rows.Count > 1) Then
                                                    drHead.Item("SBMWODescr") = rmCommon.GetString("SOFinder.multipleWOs")
                                                End If
                                            End If
                                            bFirstDetailInHead = False
                                        End If

                                    End If
                                    If (MiSourceComponent1.DS.Tables("MIMOH").Rows.Count > 0) Then
                                        drDetail.Item("SBMMO") = ""
                                        For Each drMoh As DataRow In MiSourceComponent1.DS.Tables("MIMOH").Rows
                                            If (drMoh.Item("oeOrdDtLn") = 0 OrElse drMoh.Item("oeOrdDtLn") = drs(i).Item("nLineNum")) Then
                                                If drMoh.Item("buildItem") = drDetail.Item("SBMItem") Then
                                                    If (drDetail.Item("SBMMO").Length > 0) Then
                                                        drDetail.Item("SBMMO") &= ", "
                                                    End If
                                                    drDetail.Item("SBMMO") &= drMoh.Item("mohId")
                                                End If
                                            End If
                                        Next
                                    End If

                                    If (MiSourceComponent1.DS.Tables("MIWOD").Rows.Count > 0) Then
                                        drDetail.Item("WOLine") = ""
                                        drDetail.Item("SBMWO") = ""
                                        For Each drWod As DataRow In MiSourceComponent1.DS.Tables("MIWOD").Rows
                                            ' WO lines use the same line rule, but only stock-type
                                            ' parts that match the line's item count. WOLine lists
                                            ' "woh-line" pairs, for example "W1-3, W2-1".
                                            If (drWod.Item("oeOrdDtLn") = 0 OrElse drWod.Item("oeOrdDtLn") = drs(i).Item("nLineNum")) Then
                                                If (drWod.Item("partId") = drDetail.Item("SBMItem") AndAlso
                                                drWod.Item("partId@MIITEM>type") = IxviLor.Globals.gItemType.Stock) Then '2 is stock
                                                    If (drDetail.Item("SBMWO").Length > 0) Then
                                                        drDetail.Item("SBMWO") &= ", "
                                                    End If
                                                    drDetail.Item("SBMWO") &= drWod.Item("wohId")
                                                    If (drDetail.Item("WOLine").Length > 0) Then
                                                        drDetail.Item("WOLine") &= ", "
                                                    End If
                                                    drDetail.Item("WOLine") &= drWod.Item("wohId") & "-" & drWod.Item("lineNbr")
                                                End If
                                            End If
                                        Next
                                    End If

                                    ' The quantity shown is the line's remaining amount, never its
                                    ' ordered amount.
                                    drDetail.Item("Qty") = maxAvailToShip
                                    If bFirstTime Then
                                        myDS.Tables("SalesOrders").Rows.Add(drHead)
                                    End If
                                    myDS.Tables("SODetails").Rows.Add(drDetail)


                                    bFirstTime = False

                                End If

                            End If
                        Next

                    Next
                End If
                acctXfc.LogOff(False)
                Me.Cursor = Cursors.Default
            End With
        Else
            Me.Cursor = Cursors.Default


        End If
    End Sub


    ''' <summary>
    ''' Rebuilds the "OrderRef|TxnId" key from a grid row, for example "SO100|42". This matches the
    ''' oeOrdNo search key used in GetFirst.
    ''' </summary>
    Protected Overrides Function ConstructOeOrdNo(ByRef gr As Infragistics.Win.UltraWinGrid.UltraGridRow) As String
        Return (gr.Cells("OrderRef").Value & "|" & gr.Cells("TxnId").Value)
    End Function

    ''' <summary>
    ''' Opens this dialog's own help topic and marks the request handled, so no other help handler
    ''' runs.
    ''' </summary>
    Private Sub MISSASOFinder_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        Help.ShowHelp(Me, IxviLor.ClientGlobals.HelpIndex.HelpFileName, HelpNavigator.TopicId,
                      IxviLor.ClientGlobals.HelpIndex.MISSASOFinder_base)
        hlpevent.Handled = True
    End Sub

    Private Sub MISSASOFinder_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The Get More button is hidden because GetFirst reads every sales order in a single pass.
        btnGetMore.Hide()
        SalesOrdersGrid.DisplayLayout.Bands.Item(0).Columns.Item("SalesLoc").Hidden = True
        SalesOrdersGrid.DisplayLayout.Bands.Item(1).Columns.Item("SalesLoc").Hidden = True
        SalesOrdersGrid.DisplayLayout.Bands.Item(1).Columns.Item("SalesLocDesc").Hidden = True
        SalesOrdersGrid.DisplayLayout.Bands.Item(1).Columns.Item("Date").Hidden = True

        ' The location list and the default location are set up only when the interface logs on.
        ' Otherwise readyForGetFirst stays False and no orders are read.
        If ssaXfc IsNot Nothing AndAlso (ssaXfc.LogOn(False, False)) Then
            cmbFromLocation.Items.Clear()
            ' The "all locations" entry comes first and carries allLocsVal, which GetFirst treats
            ' as no location filter.
            cmbFromLocation.Items.Add(New Infragistics.Win.ValueListItem(allLocsVal, rmCommon.GetString("allLocs")))
            ssaXfc.ReadAllRecords("tInvLoc", True)
            For Each aiRow As DataRow In ssaXfc.dataDS.Tables("tInvLoc").Rows
                cmbFromLocation.Items.Add(New Infragistics.Win.ValueListItem(aiRow.Item("lId").ToString, CType(aiRow.Item("sGrpCode"), String)))
            Next
            cmbFromLocation.Value = allLocsVal
            If cmWOH IsNot Nothing Then
                Dim loc As String
                ' In linkWO mode the default location comes from the current WO detail, and in
                ' selectForMOH mode none is chosen. In every other mode it comes from the current
                ' MO header.
                Select Case myFindMode
                    Case soFindMode.linkWO
                        loc = CStr(CType(cmWOD.Current, DataRowView).Item("locId"))
                    Case soFindMode.selectForMOH
                    Case Else
                        loc = CStr(CType(cmMOH.Current, DataRowView).Item("locId"))
                End Select
                Using iLocDB As IxviLor.Client.MISourceComponent.MISourceComponent = _
                    New IxviLor.Client.MISourceComponent.MISourceComponent()
                    Dim strucLoc As New IxviLor.Client.MISourceComponent.MyStructureClass
                    strucLoc.TableName = "MIDLOC"
                    strucLoc.IsReadOnly = True
                    strucLoc.PageSize = 1
                    strucLoc.ImplicitList = ""
                    ' A missing location becomes an empty string, giving the filter locId = ''.
                    ' Quotes in the id are doubled.
                    strucLoc.TableFilter = String.Format("locId = '{0}'", If(loc, "").Replace("'", "''"))
                    iLocDB.ListCollection.Add(strucLoc)
                    iLocDB.CreateDataSet(False, False)
                    If (iLocDB.DS.Tables("MIDLOC").Rows.Count > 0) Then
                        Dim sLocCode As String = CStr(iLocDB.DS.Tables("MIDLOC").Rows(0).Item("icLoc"))
                        ' A blank icLoc keeps "all locations" as the selection.
                        If (sLocCode.Trim.Length > 0) Then
                            cmbFromLocation.Value = sLocCode
                        End If
                    End If
                End Using
            End If
            ' The flag must be set before this call, or GetFirst would return without reading.
            readyForGetFirst = True
            GetFirst()

        End If

    End Sub
End Class
