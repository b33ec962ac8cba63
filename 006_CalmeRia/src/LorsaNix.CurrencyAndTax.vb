Imports CalmeRia.SimplyData
Imports System.Runtime.InteropServices
Imports CalmeRia.General

Partial Public Class LorsaNix
    Inherits MIAccountingInterface

#Region "member variables"
#End Region

#Region "private updates"
    ''' <summary>
    ''' All eight field changes are applied to the tAccount row keyed by lId in one UpdateRecord
    ''' call, and the result is False if that call fails. dYtc always gets the home amount. A
    ''' prior-year date also adds it to dYts and dYtcLY. Example: prior year, home 100, source 80,
    ''' not home currency gives dYtc, dYts and dYtcLY +100, dForYtc, dForYts and dForYtcLY +80, and
    ''' bUsedLY set to 1.
    ''' </summary>
    Private Function updateAccountRecord(ByVal drAccount As DataRow, ByVal tranDtIsBeforeCurrentFY As Boolean, ByVal homeCurrencyAmount As Decimal, Optional ByVal isHomeCurrency As Boolean = True, Optional ByVal sourceCurrencyAmount As Decimal = 0) As Boolean
        '' we are using the current year but update the prior year amount if the tran date of a/r note is in prior year.
        '' we are using the current year amt in SSA because they does NOT have separate data files.  We are putting the amt in the correct column.
        Dim bUsedLY As Byte = drAccount("bUsedLY")
        ' Both flags start from the row's current values. The setValue changes below therefore
        ' rewrite the untouched flag with what it already holds instead of clearing it.
        Dim bUsed As Byte = drAccount("bUsed")
        Dim dYts As Decimal = 0
        Dim dYtcLY As Decimal = 0

        ' Only one of the two used flags is raised, chosen by the fiscal year of the transaction.
        If tranDtIsBeforeCurrentFY = True Then
            bUsedLY = 1
            dYts = homeCurrencyAmount
            dYtcLY = homeCurrencyAmount
        Else
            bUsed = 1
        End If

        Dim dForYtc As Decimal = 0
        Dim dForYtcLY As Decimal = 0
        Dim dForYts As Decimal = 0
        ' When isHomeCurrency is True, sourceCurrencyAmount is ignored and every foreign field
        ' gets a zero delta, so adding it leaves those fields as they were.
        If isHomeCurrency = False Then
            dForYtc = sourceCurrencyAmount
            If tranDtIsBeforeCurrentFY = True Then
                dForYts = sourceCurrencyAmount
                dForYtcLY = sourceCurrencyAmount
            End If
        End If

        ' Declaring changes(7) gives eight slots, 0 to 7. All eight are filled before UpdateRecord
        ' receives the array.
        Dim changes(7) As RecordChangeInfo

        changes(0) = New RecordChangeInfo("dYtc", homeCurrencyAmount, recordChangeType.addDeltaToDouble)
        changes(1) = New RecordChangeInfo("dForYtc", dForYtc, recordChangeType.addDeltaToDouble)
        changes(2) = New RecordChangeInfo("bUsedLY", bUsedLY, recordChangeType.setValue)
        changes(3) = New RecordChangeInfo("bUsed", bUsed, recordChangeType.setValue)
        changes(4) = New RecordChangeInfo("dYts", dYts, recordChangeType.addDeltaToDouble)
        changes(5) = New RecordChangeInfo("dYtcLY", dYtcLY, recordChangeType.addDeltaToDouble)
        changes(6) = New RecordChangeInfo("dForYtcLY", dForYtcLY, recordChangeType.addDeltaToDouble)

        changes(7) = New RecordChangeInfo("dForYts", dForYts, recordChangeType.addDeltaToDouble)

        Dim keyV() As Integer = {CInt(drAccount("lId"))}

        If UpdateRecord("tAccount", keyV, changes) = False Then
            updateAccountRecord = False
            Exit Function
        End If

        Return True

    End Function

    ''' <summary>
    ''' Marks the company record as posted to this year or last year and stores the journal number
    ''' that came first. The write happens only while the matching flag is still unset. After that,
    ''' later calls change nothing and still return True, so lFirstJNum and l1stJNLY keep the first
    ''' number posted in each year.
    ''' </summary>
    Private Function updateCompShrRecord(ByVal drCompShr As DataRow, ByVal tranDtIsBeforeCurrentFY As Boolean, ByVal firstJournalNumber As Integer) As Boolean

        ' The Not on the raw column value depends on bPstedToTY converting to Boolean; the
        ' prior-year branch does the same with bPstedToLY.
        If tranDtIsBeforeCurrentFY = False AndAlso Not drCompShr("bPstedToTY") Then
            '' this is the first tran for the reference # it's OK for all of 
            Dim changes(1) As RecordChangeInfo

            changes(0) = New RecordChangeInfo("bPstedToTY", True, recordChangeType.setValue)
            changes(1) = New RecordChangeInfo("lFirstJNum", firstJournalNumber, recordChangeType.setValue)

            If Not UpdateRecord("tCompShr", {CInt(drCompShr("lCompId"))}, changes) Then
                Return False
            End If

        ElseIf tranDtIsBeforeCurrentFY AndAlso Not drCompShr("bPstedToLY") Then
            '' this is the first tran for the reference # it's OK for all of 
            Dim changes(1) As RecordChangeInfo

            changes(0) = New RecordChangeInfo("bPstedToLY", True, recordChangeType.setValue)
            changes(1) = New RecordChangeInfo("l1stJNLY", firstJournalNumber, recordChangeType.setValue)

            If Not UpdateRecord("tCompShr", {CInt(drCompShr("lCompId"))}, changes) Then
                Return False
            End If
        End If
        Return True

    End Function

    ''' <summary>
    ''' The amount goes into exactly one of dAmtYtdHm or dAmtLYHm, and the other gets a zero delta;
    ''' bUsed is always set to 1. Example: 250 with a prior-year date gives dAmtLYHm +250 and
    ''' dAmtYtdHm +0.
    ''' </summary>
    Private Function updateVendorRecord(ByVal drVendor As DataRow, ByVal tranDtIsBeforeCurrentFY As Boolean, ByVal amount As Decimal) As Boolean
        '' we are using the current year for vendor but update the prior year amount if the tran date of a/p note is in prior year.
        '' we are using the current year amt in SSA because they does NOT have separate data files.  We are putting the amt in the correct column.
        Dim dAmtYtdHm As Decimal = 0
        Dim dAmtLYHm As Decimal = 0
        If tranDtIsBeforeCurrentFY = False Then
            dAmtYtdHm = amount
        Else
            dAmtLYHm = amount
        End If


        ' Three slots, indices 0 to 2, all filled before the single UpdateRecord on the vendor's
        ' lId.
        Dim changes(2) As RecordChangeInfo

        changes(0) = New RecordChangeInfo("dAmtYtdHm", dAmtYtdHm, recordChangeType.addDeltaToDouble)
        changes(1) = New RecordChangeInfo("bUsed", 1, recordChangeType.setValue)
        changes(2) = New RecordChangeInfo("dAmtLYHm", dAmtLYHm, recordChangeType.addDeltaToDouble)

        Dim keyV() As Integer = {CInt(drVendor("lId"))}
        If UpdateRecord("tVendor", keyV, changes) = False Then
            updateVendorRecord = False
            Exit Function
        End If

        Return True
    End Function

#End Region

#Region "currency sync"

    ''' <summary>
    ''' Returns True unconditionally; AutoSynchCurrency below does the same.
    ''' </summary>
    Public Overrides Function CanSynchCurrency() As Boolean
        Return True
    End Function

    Public Overrides Function AutoSynchCurrency() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Copies every accounting currency into the MICCD list keyed by currency code. It updates rows
    ''' that exist and adds rows that don't, setting name, decimals, separators, symbol, symbol
    ''' position and the latest rate dated no later than today, then saves everything in one update.
    ''' It does nothing when the company is not multicurrency.
    ''' </summary>
    Public Overrides Sub SynchCurrency()
        Dim bWasLoggedOn As Boolean
        bWasLoggedOn = False
        Dim dr As DataRow
        Dim dr2 As DataRow
        Dim i As Integer
        Dim intCurRate As Integer

        ' bWasLoggedOn means this call opened the session. Each exit path logs off only in that
        ' case, so a session the caller already held stays open.
        If IsLoggedOn = False Then
            If LogOn(False, False) = False Then
                Exit Sub
            End If
            bWasLoggedOn = True
        End If

        If UsingMulticurrency() = False Then
            If bWasLoggedOn = True Then
                LogOff(False)
            End If
            Exit Sub
        End If


        Using f As New MIConnectStatus(InterfaceDisplayName())
            f.Show()

            '' do not pass home currency data from ssa use our standard 1 code + country data.
            Using _SA As New IxviLor.Client.MISourceComponent.MISourceComponent()
                ' The MICCD list is made writable before CreateDataSet loads it. Rows.Find below
                ' needs the loaded table to have a primary key on curId.
                Dim myAS As New IxviLor.Client.MISourceComponent.MyStructureClass
                myAS.TableName = "MICCD"
                myAS.IsReadOnly = False
                myAS.PageSize = -1
                myAS.ImplicitList = ""
                _SA.ListCollection.Add(myAS)
                _SA.CreateDataSet(False, False)

                ReadAllRecords("tCurrncy", True)

                ' A failed read of tCurrncy stops the run before anything in MICCD is changed. The
                ' Using blocks dispose the status form and the component on this Exit Sub.
                If errTable.Rows.Count > 0 Then
                    If bWasLoggedOn = True Then
                        LogOff(False)
                    End If

                    IxviLor.ClientGlobals.MIShowErrors.CheckForErrors(errTable, "Synchronize Sage 50 Can Currency", True, False, "")

                    Exit Sub
                End If

                i = 0
                For Each dr In dataDS.Tables("tCurrncy").Rows
                    ' Progress is taken before i is incremented and VB's / does floating division.
                    ' With four currencies the bar shows 0, 25, 50, 75 and never 100 inside the
                    ' loop.
                    intCurRate = CInt((i / dataDS.Tables("tCurrncy").Rows.Count) * 100)
                    i = i + 1
                    f.UpdateStatus(rmLocal.GetString("updatingCurrencyData"), intCurRate)
                    ' A code not yet in MICCD gets a new row holding only curId. New and existing
                    ' rows then go through the same field copy.
                    dr2 = _SA.DS.Tables("MICCD").Rows.Find(dr("sCurCode"))
                    If dr2 Is Nothing Then
                        dr2 = _SA.DS.Tables("MICCD").NewRow
                        dr2("curId") = dr("sCurCode")
                        _SA.DS.Tables("MICCD").Rows.Add(dr2)
                    End If

                    dr2("curName") = dr("sDesc")
                    dr2("decimals") = dr("nDecPlace")
                    dr2("thousSep") = dr("cThouSep")
                    dr2("decSep") = dr("cDecSep")
                    ' A blank or whitespace-only decimal separator is replaced with "." so the
                    ' currency never has an empty one.
                    If CStr(dr2("decSep")).Trim.Length = 0 Then
                        dr2("decSep") = "."
                    End If

                    dr2("symbol") = dr("sSym")
                    ' Zero stays 0 and every other nSymPos value becomes 2, so 1 is never written
                    ' here.
                    If dr("nSymPos") = 0 Then
                        dr2("symPos") = 0
                    Else
                        dr2("symPos") = 2
                    End If

                    Dim ht As New Hashtable
                    Dim dblRate As Double
                    ' The rate starts at 1. A currency with no exchange-rate rows, or only
                    ' future-dated ones, is therefore stored with rate 1.
                    dblRate = 1
                    ht.Add("lCurrncyId", dr("lId"))
                    ' tCurrExR in dataDS is reloaded with only this currency's rows. The loop
                    ' keeps the last rate whose date is not after today and stops at the first
                    ' future one, which assumes the rows come back in ascending date order.
                    ' Example: rows at 1.30 (last month), 1.35 (last week) and 1.40 (next week)
                    ' give 1.35.
                    ReadAllChildRecords("tCurrExR", ht, True)
                    For Each dr3 As DataRow In dataDS.Tables("tCurrExR").Rows
                        If CDate(dr3("dtDate")) > Today Then
                            Exit For
                        End If
                        dblRate = CDbl(dr3("dExchRate"))
                    Next

                    dr2("rate") = dblRate
                Next

                ' All added and changed MICCD rows are written in this one call. Its errors are
                ' shown only after the status form is hidden.
                _SA.Update()

                f.Hide()

                IxviLor.ClientGlobals.MIShowErrors.CheckForErrors(_SA.ErrorTable, "", True, False, "")
            End Using
        End Using

        If bWasLoggedOn = True Then
            LogOff(False)
        End If

    End Sub

    ''' <summary>
    ''' Adds amt to dFTCBHm and srcAmt to dFTCBSrc for one account and currency pair. If the pair
    ''' has no tActFBal row yet, one is first inserted with only the two key fields set. The result
    ''' is False when the insert or the update fails.
    ''' </summary>
    Private Function UpdateAccountForeignBalances(lAcctId As Integer, lCurrncyId As Integer, _
                                                  amt As Double, srcAmt As Double) As Boolean

        Dim bOK As Boolean = False

        Dim changes(1) As RecordChangeInfo
        Dim keyV(1) As Integer
        changes(0) = New RecordChangeInfo("dFTCBHm", amt, recordChangeType.addDeltaToDouble)
        changes(1) = New RecordChangeInfo("dFTCBSrc", srcAmt, recordChangeType.addDeltaToDouble)

        keyV(0) = lAcctId
        keyV(1) = lCurrncyId

        ' ReadRecord returning Nothing on the composite key (lAcctId, lCurrncyId) is taken to mean
        ' the row does not exist yet.
        If ReadRecord("tActFBal", keyV) Is Nothing Then
            ' Zeroing the buffer makes both balances start at 0, so the deltas added next become
            ' the opening values. Example: a first posting of 500 home and 380 source leaves
            ' dFTCBHm 500 and dFTCBSrc 380.
            Array.Clear(pRecord, 0, pRecord.Length)
            SetBufValue("tActFBal", "lAcctId", pRecord, CInt(lAcctId))
            SetBufValue("tActFBal", "lCurrncyId", pRecord, CInt(lCurrncyId))
            If InsertRecord("tActFBal", pRecord) = False Then
                Return bOK
            End If
        End If
        If UpdateRecord("tActFBal", keyV, changes) = False Then
            Return bOK
        End If
        bOK = True
        Return bOK
    End Function

#End Region

#Region "tax information"

    ''' <summary>
    ''' Returns a new, empty procDtl table each time. Its columns match what SetTaxDistributions
    ''' reads from dtTaxDtl: poLine, txIdx, taxCode, taxBase, taxAmt and taxIncl. The key poLine
    ''' plus txIdx makes a second row for the same line and tax index raise a ConstraintException.
    ''' </summary>
    Private Function CreatePOTaxDetailTable() As DataTable
        '' This table is used in create purchase orders to keep track of tax information before it is subtotaled for the PO tax detail table.
        '' This table cannot be passed to the subcomponent as the subcomponent expects a tax table that has been subtotaled by tax code.
        '' poLine = PODtl.lId: This is needed to tie this transaction back to the PODtl sub component line indicated by the id.
        '' txIdx = tTaxCd.Idx: Tax index decribes the index of the tax code applied to the line item.
        '' podId = PODist.lId: Tax can be withheld on a freight line allocation.  This is needed to tie this transaction back to the allocation.
        '' taxCode = sName: The tax code to apply.
        '' taxClass = nAgency: This is used to determine whether to apply the tax.
        '' taxBase = .dAmtBase: Used in calculating the size of tax allocations.  This is needed to subtotal the group of taxes.
        '' taxRate = .dTaxRate: The tax rate that this tax code applies.  This is needed to subtotal the group of taxes.
        '' taxAmt = .dTaxAmt: The amount of tax to be charged.
        '' taxIncl = .bInPrice
        Dim lngPOLine As Integer = 0
        Dim shtTxIdx As Short = 0
        Dim tbl As New DataTable
        tbl.TableName = "procDtl"

        Dim col As DataColumn
        col = New DataColumn
        col.ColumnName = "poLine"
        col.DataType = lngPOLine.GetType
        tbl.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "txIdx"
        col.DataType = shtTxIdx.GetType
        tbl.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "podId"
        col.DataType = lngPOLine.GetType
        tbl.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "taxCode"
        col.DataType = System.Type.GetType("System.String")
        tbl.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "taxClass"
        col.DataType = shtTxIdx.GetType
        tbl.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "taxBase"
        col.DataType = System.Type.GetType("System.Decimal")
        tbl.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "taxRate"
        col.DataType = System.Type.GetType("System.Decimal")
        tbl.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "taxAmt"
        col.DataType = System.Type.GetType("System.Decimal")
        tbl.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "taxIncl"
        col.DataType = shtTxIdx.GetType
        tbl.Columns.Add(col)

        Dim pk(1) As DataColumn
        pk(0) = tbl.Columns("poLine")
        pk(1) = tbl.Columns("txIdx")
        tbl.PrimaryKey = pk

        Return tbl
    End Function

    ''' <summary>
    ''' Builds dtTaxDist on the first call; later calls only clear its rows. The same instance,
    ''' columns and key survive between purchase orders, so callers run this before each batch of
    ''' SetTaxDistributions calls.
    ''' </summary>
    Private Sub CreateTaxDistributionTable()
        '' SSATaxDistribution table is used to aid in the creation of purchase orders.
        '' lineId: tLineItm.lID
        '' lTaxAuth: tTaxAuth.lID
        '' taxAmt: Tax amount to be paid to the tax authority composed of items with this tax code.
        '' nstatus: status of this line item in the a/p note
        '' taxIncld: bInPrice
        '' taxRefundbl: tTaxAuth.bRefundbl: Whether the tax can be recovered or not
        If Not dtTaxDist Is Nothing Then
            dtTaxDist.Clear()
            Exit Sub
        End If

        Dim lngPOLine As Integer = 0
        dtTaxDist = New DataTable
        dtTaxDist.TableName = "SSATaxDistribution"

        Dim col As DataColumn
        col = New DataColumn
        col.ColumnName = "poLine"
        col.DataType = lngPOLine.GetType
        dtTaxDist.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "lTaxAuth"
        col.DataType = System.Type.GetType("System.Int32")
        col.DefaultValue = 0
        dtTaxDist.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "taxAmt"
        col.DataType = System.Type.GetType("System.Double")
        dtTaxDist.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "nstatus"
        col.DataType = System.Type.GetType("System.Int16")
        dtTaxDist.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "taxIncld"
        col.DataType = System.Type.GetType("System.Boolean")
        col.DefaultValue = False
        dtTaxDist.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "taxRefundbl"
        col.DataType = System.Type.GetType("System.Boolean")
        col.DefaultValue = False
        dtTaxDist.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "taxCode"
        col.DataType = System.Type.GetType("System.String")
        col.DefaultValue = ""
        dtTaxDist.Columns.Add(col)

        ' The key on poLine plus lTaxAuth means SetTaxDistributions raises a ConstraintException
        ' if it adds a second row for the same line and authority.
        Dim pk(1) As DataColumn
        pk(0) = dtTaxDist.Columns("poLine")
        pk(1) = dtTaxDist.Columns("lTaxAuth")
        dtTaxDist.PrimaryKey = pk
    End Sub

    ''' <summary>
    ''' Appends tax distribution rows for one line to dtTaxDist, which must already exist. It needs
    ''' tTaxAuth loaded in dataDS whenever dtTaxDtl is given. With dtTaxDtl, each tax code's amount
    ''' is scaled to dAmount. Without it, the tax is split across tTxCdDtl rows by their dPct.
    ''' </summary>
    Private Sub SetTaxDistributions(lTaxRev As Integer, lPOLine As Short, dAmount As Decimal, dTaxAmount As Decimal, dtTaxDtl As DataTable)
        '' lTaxRev is the lTaxRev indicated in the tTaxAuth table for the line tax.
        '' lPOLine is the Id of the lineitm record to which these distributions should be assigned.
        '' dAmount is the amount of the line item used to calculate the tax charge for each distribution.
        '' dTaxAmount is the amount of tax to be paid
        '' dtTaxDtl is the data table which contains the tax code name, fixed freight allocation flag, fixed freight allocation amount, and the tax amounts.
        If Not dataDS.Tables.Contains("tTxCdDtl") Then
            ' If tTxCdDtl was never loaded, no rows are added and the caller gets no signal.
            Exit Sub
        End If

        '' Limit the returned rows to those lines for this tax revision.
        Dim drTxDtls() As DataRow = dataDS.Tables("tTxCdDtl").Select("lLastRev = " & lTaxRev)

        If Not dtTaxDtl Is Nothing Then
            '' Limit the data rows to those lines for this tax revision and line.
            Dim drPoDtls() As DataRow = dtTaxDtl.Select("poLine = " & CInt(lPOLine), "txIdx ASC")

            '' calculate the tax dollars; freight line allocations are not included in tax dollars
            Dim dTaxDollars As Decimal = 0
            Dim dr As DataRow
            ' Sums the tax amounts of this line's tax-included detail rows. That total is added to
            ' every code's base below, so included tax counts as part of the line value.
            For Each dr In drPoDtls
                If CBool(dr("taxIncl")) = True Then
                    dTaxDollars += dr("taxAmt")
                End If
            Next

            '' process lines in tax order.
            '' if total amount <> 0 then
            '' Add a line item for each distribution of the tax.
            '' Subtract the amount the line item amount
            For Each dr In drPoDtls
                ' Doubling single quotes keeps a tax code containing an apostrophe from breaking
                ' the Select filter. Codes with no matching authority are skipped.
                Dim drAuth As DataRow() = dataDS.Tables("tTaxAuth").Select("sName = '" & dr("taxCode").ToString().Replace("'", "''") & "'")
                If drAuth.Length = 0 Then
                    Continue For
                End If
                Dim lTaxAuth As Integer = CInt(drAuth(0)("lId"))

                '' Process the distributions
                Dim drTxDtl As DataRow
                ' Only the first tTxCdDtl row for the authority is used. Both exits below leave
                ' after that row, whether or not a distribution was added.
                For Each drTxDtl In drTxDtls
                    If drTxDtl("lTaxAuth") = lTaxAuth Then
                        Dim dTax As Double = 0
                        '' This line taxes a line and freight
                        Dim dLine As Double = dr("taxBase") + dTaxDollars
                        ' A near-zero denominator leaves dTax at 0, so no row is added for that
                        ' code.
                        If Math.Abs(dLine) > 0.0000005 Then
                            dTax = (dr("taxAmt") * dAmount) / dLine
                        End If

                        If dTax = 0 Then
                            '' Ensure that there are no 0 value distributions
                            Exit For
                        End If
                        Dim dRow As DataRow = dtTaxDist.NewRow
                        dRow("poLine") = lPOLine
                        dRow("lTaxAuth") = CInt(drTxDtl("lTaxAuth"))
                        dRow("taxAmt") = dTax
                        dRow("nstatus") = drTxDtl("nstatus")
                        dRow("taxIncld") = CBool(drTxDtl("bInPrice"))
                        dRow("taxRefundbl") = CBool(drTxDtl("bRefundbl"))
                        dRow("taxCode") = dr("taxCode")
                        dtTaxDist.Rows.Add(dRow)
                        Exit For
                    End If
                Next
            Next
        Else
            ' With no detail table, the split uses only the dPct values of this revision's
            ' tTxCdDtl rows.
            If drTxDtls.Length > 0 Then
                Dim dPct As Double = 0
                Dim dTaxIncl As Double = 0
                Dim dTaxAmt As Double = CDbl(dTaxAmount)
                Dim drTxDtl As DataRow
                ' Only rows with a nonzero dPct count. Their total goes in dPct, and the part
                ' flagged bInPrice goes in dTaxIncl.
                For Each drTxDtl In drTxDtls
                    If drTxDtl("dPct") <> 0D Then
                        dPct += drTxDtl("dPct")
                        If CBool(drTxDtl("bInPrice")) = True Then
                            dTaxIncl += drTxDtl("dPct")
                        End If
                    End If
                Next

                '' Calculate the assumed tax in the dollar amount if the tax is in the price.
                If Math.Abs(dTaxIncl) > 0 Then
                    ' The tax hidden inside a tax-inclusive amount is amount times r over (1 + r).
                    ' Example: dAmount 113 with 13 percent included gives 113 × 0.13 / 1.13 = 13,
                    ' added to dTaxAmount.
                    dTaxIncl = dTaxIncl / 100
                    dTaxAmt += (CDbl(dAmount) * dTaxIncl) / (1 + dTaxIncl)
                End If

                '' Calculate each tax and freight allocation in dollars based on pct allocated
                For Each drTxDtl In drTxDtls
                    If drTxDtl("dPct") <> 0D Then
                        Dim drDtl As DataRow = dtTaxDist.NewRow
                        drDtl("poLine") = lPOLine
                        drDtl("lTaxAuth") = CInt(drTxDtl("lTaxAuth"))
                        drDtl("taxAmt") = (dTaxAmt * drTxDtl("dPct")) / dPct
                        drDtl("nstatus") = drTxDtl("nstatus")
                        drDtl("taxIncld") = CBool(drTxDtl("bInPrice"))
                        drDtl("taxRefundbl") = CBool(drTxDtl("bRefundbl"))
                        dtTaxDist.Rows.Add(drDtl)
                    End If
                Next
            End If
        End If

    End Sub

    ''' <summary>
    ''' Loads tTaxAuth only when dataDS does not already hold it, then returns the row for this id
    ''' with the highest lLastRev. It returns Nothing when errTable has rows, when no row matches,
    ''' or when every revision is 0 or lower, because key(1) starts at 0 and only a larger value
    ''' replaces it.
    ''' </summary>
    Private Function GetLastTaxAuthRev(ltxauth As Integer) As DataRow
        '' For the lastrev of the tax authority.
        GetLastTaxAuthRev = Nothing
        If dataDS.Tables.Contains("tTaxAuth") = False Then
            ReadAllRecords("tTaxAuth", True)
        End If

        ' errTable is checked even when no read happened in this call, so errors already recorded
        ' also make it return Nothing.
        If errTable.Rows.Count > 0 Then
            Exit Function
        End If

        Dim drTaxAuth As DataRow
        Dim key(1) As Object
        key(0) = ltxauth
        key(1) = 0
        Dim drRet As DataRow = Nothing
        For Each drTaxAuth In dataDS.Tables("tTaxAuth").Select("lId = " & ltxauth)
            If drTaxAuth("lLastRev") > key(1) Then
                key(1) = drTaxAuth("lLastRev")
                drRet = drTaxAuth
            End If
        Next

        Return drRet
    End Function
    ''' <summary>
    ''' Unlike the tax-authority lookup, this always reloads tTaxCode. The result starts at 1, so it
    ''' is never below 1 and stays 1 on a read error or when no row matches. Example: revisions 1, 3
    ''' and 2 for the code give 3.
    ''' </summary>
    Private Function GetLastTaxCodeRev(ltxcod As Integer) As Integer
        '' For the lastrev of the tax code.
        GetLastTaxCodeRev = 1
        ReadAllRecords("tTaxCode", True)
        If errTable.Rows.Count > 0 Then
            Exit Function
        End If

        Dim dr As DataRow
        For Each dr In dataDS.Tables("tTaxCode").Rows
            If dr("lId") = ltxcod Then
                If dr("lLastRev") > GetLastTaxCodeRev Then
                    GetLastTaxCodeRev = dr("lLastRev")
                End If
            End If
        Next
    End Function
#End Region

#Region "account retrieval"


    ''' <summary>
    ''' Reloads all of tAccount and returns the first row whose sName equals the configured
    ''' SSATaxExpenseAccount name, or Nothing if none does. Read errors are not checked here.
    ''' </summary>
    Private Function GetSSATaxDistributionAccount() As DataRow
        '' SimplyBusiness does not expense the amount at which they purchase a tax liability.
        '' SimplyBusiness expenses the tax.  We create a transaction that transfers the tax 
        '' amount from a tax expense account to the a/p account.
        Dim sAcctName As String = IxviLor.ClientGlobals.MIConfigManager.GetOptionXML("SSATaxExpenseAccount")
        GetSSATaxDistributionAccount = Nothing
        '' find the SSATaxDistributionAccount
        ReadAllRecords("tAccount", True)
        Dim dr As DataRow
        For Each dr In dataDS.Tables("tAccount").Rows
            If dr("sName") = sAcctName Then
                Return dr
            End If
        Next
    End Function

    Private Function GetSSAAccountsPayable() As DataRow
        '' SSA users typically use only 1 accounts payable account but they are allowed to use multiple ap accounts.
        '' We use the accounts payable account indicated by the user in MLM setup or check MLM default account first

        Dim sAcctName As String = IxviLor.ClientGlobals.MIConfigManager.GetOptionXML("QBAPAccount")

        '' We use the accounts payable account indicated by the user in MLM setup.  
        '' If the account is not found by that name then we use the default accounts payable account.
        Dim drAP As DataRow
        Dim ht As New Hashtable
        ht.Add("sName", sAcctName)

        ' The first lookup matches the configured name and also requires the accounts payable
        ' account type.
        drAP = ReadRecord("tAccount", ht, eAcctTypes.actTypeAccountsPayable)

        If Not drAP Is Nothing Then
            Return drAP
        End If

        '' Check for the id number based upon the SSA Account number
        Dim arKey(0) As Integer
        ' The fallback fetches the default accounts payable account, whose id GetSSAAccountId gives
        ' for 2100, whatever its name.
        arKey(0) = GetSSAAccountId(2100)
        drAP = ReadRecord("tAccount", arKey)
        If Not drAP Is Nothing Then
            Return drAP
        End If

        '' Search all accounts for the account indicated in MLM
        Dim dr As DataRow
        ' The last resort scans every account by name whatever its type. Nothing is returned when
        ' all three lookups miss.
        ReadAllRecords("tAccount", True)
        For Each dr In dataDS.Tables("tAccount").Rows
            If dr("sName") = sAcctName Then
                Return dr
            End If
        Next

        '' No account has been found.
        Return Nothing
    End Function
#End Region

End Class
