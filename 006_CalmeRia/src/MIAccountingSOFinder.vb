Option Explicit On

Imports IxviLor.Client.CustExceptions.IxviLorClientExceptionManager
Imports System.ComponentModel.Design
Imports System.IO
Imports Infragistics.Win.UltraWinGrid
Imports System.Resources
Imports IxviLor.ClientGlobals

''' <summary>
''' Dialog that loads sales orders into a two-band grid (orders, then their lines) and writes the
''' chosen order back into the caller's bound rows. It reaches those rows through CurrencyManagers
''' handed to the constructor. The find mode decides which row is written and which band the user
''' may select. GetFirst is where rows get loaded. In this class it does nothing, so a derived class
''' that overrides it supplies the rows that Load, Find and Enter in either date box ask for.
''' </summary>
Public Class MIAccountingSOFinder
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' cmWOH and cmMOH are both set to the same header manager by the parameterised constructor.
    ''' Either name reads the caller's current header row.
    ''' </summary>
    Protected cmWOH As CurrencyManager
    ''' <summary>
    ''' Detail manager. Single-line WO linking writes its Current row; multi-line WO linking walks
    ''' its whole List.
    ''' </summary>
    Protected cmWOD As CurrencyManager
    Protected cmMOH As CurrencyManager

    ''' <summary>
    ''' Starts as linkWO so the parameterless constructor still has a mode. The other constructor
    ''' overwrites it.
    ''' </summary>
    Protected myFindMode As soFindMode = soFindMode.linkWO
    Protected doSingleLine As Boolean 'do single line processing (as opposed to multiline)
    Protected transferSalesRef As String 'for stock transfer, the sales order link (reference)

    ''' <summary>
    ''' Result fields. DoSelect and UnLink set them. In stockTransfer mode they are the only record
    ''' of the choice, because DoSelect writes no bound row in that mode.
    ''' </summary>
    Public oeOrdNo As String
    Public oeOrdLine As Integer
    ''' <summary>
    ''' Sales location picked by DoSelect. It stays "" when the accounting interface does not allow
    ''' a sales location.
    ''' </summary>
    Public icLoc As String = ""
    ''' <summary>
    ''' Resource manager for captions and messages. Both constructors build it from the executing
    ''' assembly.
    ''' </summary>
    Protected rmCommon As ResourceManager
    ''' <summary>
    ''' Taken from the accounting interface when one was created; otherwise it stays Nothing.
    ''' </summary>
    Protected rmLocal As ResourceManager
    ''' <summary>
    ''' Nothing after the parameterless constructor. Load then skips log-on and loading, and
    ''' FormClosed skips log-off. Link and unlink paths call it without a check, so they assume it
    ''' exists.
    ''' </summary>
    Protected acctXfc As MIAccountingInterface
    ''' <summary>
    ''' Defaults to 25; the parameterised constructor replaces it with the configured page size.
    ''' </summary>
    Protected MAX_RETURNED As Integer = 25
    Protected myDS As New DataSet
    ''' <summary>
    ''' Set in Load from the caller's current header or detail row, according to the mode, before
    ''' GetFirst runs.
    ''' </summary>
    Protected targetItemId As String = Nothing ' item to find orders for (will be nothing if not single-line WO)

    Protected aggregateDetails As Boolean = True
    Protected allLocsVal As String = "--ALL--"

    ''' <summary>
    ''' Each mode picks the bound row that Select and Unlink write. linkMO writes the MO header,
    ''' linkWO writes WO detail rows, selectForMOH writes only oeOrdNo on the header, and
    ''' stockTransfer writes xvarSOId and xvarSOLn on the header.
    ''' </summary>
    Public Enum soFindMode
        linkWO
        linkMO
        stockTransfer
        selectForMOH ' currently, only used for fund requests
    End Enum

    '=================================================================================================
    '   Constructors and initialization
    '=================================================================================================
    Sub New()
        ' for ctor error avoidance / prevention in the windows form designer
        MyBase.New()
        InitializeComponent()
        ' initialize the resource file manager
        Dim currentAssembly As System.Reflection.Assembly = Me.GetType().Assembly
        ' The resource base name is the assembly name, then ".Res", then the upper-cased
        ' three-letter language code of the current culture.
        Dim LanguageCode As String = Application.CurrentCulture.ThreeLetterISOLanguageName.ToUpper    '  this returns "ENU", for example
        Me.rmCommon = New ResourceManager(currentAssembly.GetName.Name & ".Res" & LanguageCode, currentAssembly)
    End Sub

    ''' <summary>
    ''' Both managers are only stored. The caller's positions at the moment Load and Select run
    ''' decide which rows get read and written.
    ''' </summary>
    Sub New(ByRef cmHeader As CurrencyManager, ByRef cmDetails As CurrencyManager, _
    Optional ByVal singleLine As Boolean = False, Optional ByVal findMode As soFindMode = soFindMode.linkWO, Optional ByVal salesRef As String = Nothing)
        MyBase.New()
        ' The accounting interface is created before InitializeComponent, so rmLocal is available
        ' from the start.
        acctXfc = MIAccountingInterface.CreateAccountingInterface
        If Not (acctXfc Is Nothing) Then rmLocal = acctXfc.rmLocal
        InitializeComponent()
        ' initialize the resource file manager
        Dim currentAssembly As System.Reflection.Assembly = Me.GetType().Assembly
        Dim LanguageCode As String = Application.CurrentCulture.ThreeLetterISOLanguageName.ToUpper    '  this returns "ENU", for example
        ' For an assembly named A and language code C, the resource base name is "A.ResC".
        Me.rmCommon = New ResourceManager(currentAssembly.GetName.Name & ".Res" & LanguageCode, currentAssembly)

        ' The parameterised constructor is the only place MAX_RETURNED is replaced with the
        ' configured page size.
        MAX_RETURNED = IxviLor.ClientGlobals.MIConfigManager.GetPageSize(True)
        myFindMode = findMode
        cmWOH = cmHeader
        ' WO and MO headers share one manager. Which name the code uses depends only on the mode.
        cmMOH = cmHeader
        cmWOD = cmDetails
        doSingleLine = singleLine
        ' Stock transfer reference, either "x|item" or a bare item. DoSelect compares its item
        ' part with the selected line's item.
        transferSalesRef = salesRef
    End Sub

    '============================================================================================
    '   common routines to all subclasses
    '============================================================================================
    Private Sub MIAccountingSOFinder_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Logs off only when an interface exists; the log-on happens in Load.
        If Not (acctXfc Is Nothing) Then acctXfc.LogOff(False)
    End Sub

    ''' <summary>
    ''' Clears the link on the row the mode selects. oeOrdNo is set to "" and the line to 0,
    ''' customer to "", and ship date to DBNull. Location is cleared only where the accounting
    ''' system allows a sales location. The dialog then closes without setting DialogResult itself.
    ''' </summary>
    Protected Overridable Sub UnLink()
        oeOrdNo = ""
        oeOrdLine = 0 ' always 0 for unlinking
        ' Each branch wraps its writes in BeginEdit/EndEdit, so bound controls see a single
        ' change.
        If myFindMode = soFindMode.linkMO Then
            Dim mr As DataRowView = CType(cmMOH.Current, DataRowView)
            mr.BeginEdit()
            mr("oeOrdNo") = oeOrdNo
            mr("oeOrdDtLn") = oeOrdLine
            If acctXfc.CanSpecifySalesLocation(False) Then mr("icLoc") = ""
            mr("customer") = ""
            mr("soShipDt") = DBNull.Value
            mr.EndEdit()
        ElseIf myFindMode = soFindMode.linkWO Then
            Dim wd As DataRowView = CType(cmWOD.Current, DataRowView)
            wd.BeginEdit()
            wd("oeOrdNo") = oeOrdNo
            wd("oeOrdDtLn") = oeOrdLine
            wd("customer") = ""
            wd("soShipDt") = DBNull.Value
            If acctXfc.CanSpecifySalesLocation(False) Then wd("icLoc") = ""
            wd.EndEdit()
        ElseIf myFindMode = soFindMode.selectForMOH Then
            ' selectForMOH only ever links the order number, so that is the only field cleared.
            Dim wh As DataRowView = CType(cmWOH.Current, DataRowView)
            wh.BeginEdit()
            wh("oeOrdNo") = oeOrdNo
            wh.EndEdit()
        ElseIf myFindMode = soFindMode.stockTransfer Then
            ' Current is used late-bound here. The header row is expected to expose BeginEdit,
            ' Item and EndEdit, and xvarSOId/xvarSOLn are cleared with the same empty values.
            With cmWOH.Current
                .BeginEdit()
                .Item("xvarSOId") = oeOrdNo
                .Item("xvarSOLn") = oeOrdLine
                .EndEdit()
            End With
        End If
        Me.Close()
    End Sub

    ''' <summary>
    ''' Does nothing in this class. Load, the Find button and Enter in either date editor all call
    ''' it to fill the SalesOrders and SODetails tables.
    ''' </summary>
    Protected Overridable Sub GetFirst()

    End Sub

    Protected Overridable Sub btnFind_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnFind.Click
        ' The Enter-key handlers in both date editors reuse this handler, so overriding it changes
        ' those paths too.
        GetFirst()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Setting DialogResult before Close tells the caller nothing was linked.
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub btnUnlink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUnlink.Click
        ' Unlinking needs no selection; it only clears the caller's current row.
        Me.UnLink()
    End Sub

    Private Sub MIAccountingSOFinder_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' The range is saved as day offsets from today, so it rolls forward over time. A from-date
        ' 365 days back is stored as "-365", and the next Load sets today.AddDays(-365).
        Dim retVal1 As Long = DateDiff(DateInterval.Day, Date.Today, CDate(fromDate.Value).Date)
        IxviLor.ClientGlobals.MIConfigManager.SetUserConfigSetting("SOfromDate", retVal1.ToString)
        ' Same encoding for the end date. A to-date 730 days ahead is stored as "730".
        Dim retVal2 As Long = DateDiff(DateInterval.Day, Date.Today, CDate(Me.toDate.Value).Date)
        IxviLor.ClientGlobals.MIConfigManager.SetUserConfigSetting("SOtoDate", retVal2.ToString)
    End Sub

    Private Sub MIAccountingSOFinder_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Skipped in the designer, where there is no data source or accounting link.
        If Not Me.DesignMode Then
            ' add tables to the dataset
            Dim MOMI As New DataTable("SalesOrders")

            ' Header table. TxnId is the parent key for the details relation, OrderRef is the sort
            ' key and the value written as the link, and the SBMWO/SBMMO columns show existing
            ' links.
            MOMI.Columns.Add("OrderRef", GetType(String))
            MOMI.Columns.Add("TxnId", GetType(String))
            MOMI.Columns.Add("Date", GetType(DateTime))
            MOMI.Columns.Add("Customer", GetType(String))
            MOMI.Columns.Add("SalesLoc", GetType(String))
            MOMI.Columns.Add("SalesLocDesc", GetType(String))
            MOMI.Columns.Add("Memo", GetType(String))
            MOMI.Columns.Add("SBMWO", GetType(String))
            MOMI.Columns.Add("SBMWODescr", GetType(String))
            MOMI.Columns.Add("SBMMO", GetType(String))
            MOMI.Columns.Add("SBMMODescr", GetType(String))
            MOMI.Columns.Add("TxnType", GetType(String))
            ' Empty-string defaults make new rows hold "" rather than DBNull for SalesLoc and
            ' TxnType. The location code reads these values.
            MOMI.Columns("SalesLoc").DefaultValue = ""
            MOMI.Columns("TxnType").DefaultValue = ""

            myDS.Tables.Add(MOMI)

            ' Detail table. SBMItem is the manufacturing item the link checks compare against.
            ' TxnLineId is preferred over Line as the stored line. WOLine collects "wohId-lineNbr"
            ' cross-references.
            Dim MODets As New DataTable("SODetails")
            MODets.Columns.Add("OrderRef", GetType(String))
            MODets.Columns.Add("TxnId", GetType(String))
            MODets.Columns.Add("TxnLineId", GetType(Integer))
            MODets.Columns.Add("Line", GetType(Integer))
            MODets.Columns.Add("Item", GetType(String))
            MODets.Columns.Add("ItemDescr", GetType(String))
            MODets.Columns.Add("SalesLoc", GetType(String))
            MODets.Columns.Add("SalesLocDesc", GetType(String))
            MODets.Columns.Add("Date", GetType(DateTime))
            MODets.Columns.Add("SBMItem", GetType(String))
            MODets.Columns.Add("Qty", GetType(Decimal))
            MODets.Columns.Add("SBMWO", GetType(String))
            MODets.Columns.Add("WOLine", GetType(String))
            MODets.Columns.Add("SBMMO", GetType(String))
            MODets.Columns.Add("itemType", GetType(Integer))
            MODets.Columns.Add("revId", GetType(String))
            MODets.Columns.Add("TxnType", GetType(String))
            MODets.Columns("SalesLoc").DefaultValue = ""
            MODets.Columns("TxnType").DefaultValue = ""

            myDS.Tables.Add(MODets)

            ' The relation adds constraints by default. TxnId must be unique in SalesOrders, and
            ' every SODetails row must match an existing header TxnId, or adding the row fails. It
            ' also creates the grid's second band.
            MOMI.ChildRelations.Add("Details", myDS.Tables("SalesOrders").Columns("TxnId"), myDS.Tables("SODetails").Columns("TxnId"))

            ' DataMember is set before DataSource, so the grid binds straight to the SalesOrders
            ' view and its Details child band.
            SalesOrdersGrid.DataMember = "SalesOrders"
            ' Sorting on the view manager's settings makes the grid list orders by OrderRef.
            myDS.DefaultViewManager.DataViewSettings("SalesOrders").Sort = "OrderRef"
            SalesOrdersGrid.DataSource = myDS.DefaultViewManager

            'in each band of the grid, disallow edits and the ability to get the focus

            For Each gc As UltraGridColumn In SalesOrdersGrid.DisplayLayout.Bands(0).Columns
                ' Read-only, tab-skipping cells keep the grid a pure picker; values change only
                ' through the link code.
                gc.CellActivation = Activation.NoEdit
                gc.TabStop = False
            Next

            ' Band 1 exists only because of the Details relation, so this band setup has to follow
            ' the DataSource assignment.
            SalesOrdersGrid.DisplayLayout.Bands(1).Columns("OrderRef").Hidden = True
            SalesOrdersGrid.DisplayLayout.Bands(1).Columns("TxnId").Hidden = True
            SalesOrdersGrid.DisplayLayout.Bands(1).Columns("TxnLineId").Hidden = True
            SalesOrdersGrid.DisplayLayout.Bands(1).Columns("TxnType").Hidden = True
            ' TxnId and TxnType remain readable in code even though they are hidden.
            SalesOrdersGrid.DisplayLayout.Bands(0).Columns("TxnId").Hidden = True
            SalesOrdersGrid.DisplayLayout.Bands(0).Columns("TxnType").Hidden = True
            For Each gc As UltraGridColumn In SalesOrdersGrid.DisplayLayout.Bands(1).Columns
                gc.CellActivation = Activation.NoEdit
                gc.TabStop = False
            Next

            'Header Band Columns
            With SalesOrdersGrid.DisplayLayout.Bands(0)
                ' Captions come from rmCommon; a missing resource key leaves the caption Nothing.
                .Columns("OrderRef").Header.Caption = rmCommon.GetString("colCaption.SalesOrderRef")
                .Columns("SBMMO").Header.Caption = rmCommon.GetString("colCaption.SBMMO")
                .Columns("SBMMODescr").Header.Caption = rmCommon.GetString("colCaption.SBMMODescr")
                .Columns("SBMWO").Header.Caption = rmCommon.GetString("colCaption.SBMWO")
                .Columns("SBMWODescr").Header.Caption = rmCommon.GetString("colCaption.SBMWODescr")
                .Columns("SalesLoc").Header.Caption = rmCommon.GetString("colCaption.SalesLoc")
                ' SalesLoc and SalesLocDesc share one caption.
                .Columns("SalesLocDesc").Header.Caption = rmCommon.GetString("colCaption.SalesLoc")
                .Columns("TxnType").Header.Caption = rmCommon.GetString("colCaption.TxnType")
                ' Clicking a header re-sorts the grid on that one column.
                .Override.HeaderClickAction = HeaderClickAction.SortSingle
            End With
            'Line Band
            With SalesOrdersGrid.DisplayLayout.Bands(1)
                .Columns("WOLine").Header.Caption = rmCommon.GetString("colCaption.SBMWOLine")
                .Columns("ItemDescr").Header.Caption = rmCommon.GetString("colCaption.ItemDescr")
                .Columns("SBMItem").Header.Caption = rmCommon.GetString("colCaption.SBMItem")
                .Columns("itemType").Hidden = True
                .Columns("revId").Hidden = True
                .Columns("SalesLoc").Header.Caption = rmCommon.GetString("colCaption.SalesLoc")
                .Columns("SalesLocDesc").Header.Caption = rmCommon.GetString("colCaption.SalesLoc")
                .Columns("SBMMO").Header.Caption = rmCommon.GetString("colCaption.SBMMO")
                .Columns("SBMWO").Header.Caption = rmCommon.GetString("colCaption.SBMWO")
            End With

            ' Selectable rows depend on the mode. In selectForMOH only order headers can be
            ' selected; otherwise only detail lines can. DoSelect reads Selected.Rows(0) and the
            ' link methods use ParentRow, so this choice decides which band those rows belong to.
            If myFindMode = soFindMode.selectForMOH Then
                Me.SalesOrdersGrid.DisplayLayout.Bands(0).Override.SelectTypeCell = Infragistics.Win.UltraWinGrid.SelectType.None
                Me.SalesOrdersGrid.DisplayLayout.Bands(0).Override.SelectTypeCol = Infragistics.Win.UltraWinGrid.SelectType.None
                Me.SalesOrdersGrid.DisplayLayout.Bands(0).Override.SelectTypeRow = Infragistics.Win.UltraWinGrid.SelectType.Default
                Me.SalesOrdersGrid.DisplayLayout.Bands(1).Override.SelectTypeRow = Infragistics.Win.UltraWinGrid.SelectType.None
            Else
                Me.SalesOrdersGrid.DisplayLayout.Bands(0).Override.SelectTypeCell = Infragistics.Win.UltraWinGrid.SelectType.None
                Me.SalesOrdersGrid.DisplayLayout.Bands(0).Override.SelectTypeCol = Infragistics.Win.UltraWinGrid.SelectType.None
                Me.SalesOrdersGrid.DisplayLayout.Bands(0).Override.SelectTypeRow = Infragistics.Win.UltraWinGrid.SelectType.None
                Me.SalesOrdersGrid.DisplayLayout.Bands(1).Override.SelectTypeRow = Infragistics.Win.UltraWinGrid.SelectType.Default
            End If

            ' An empty setting means no range has been saved. The default starts one year before
            ' today.
            If IxviLor.ClientGlobals.MIConfigManager.GetUserConfigSetting("SOfromDate", True).Length = 0 Then
                fromDate.Value = DateTime.Today.AddYears(-1)
            Else
                Try
                    ' Non-numeric saved text lands in the Catch and falls back to the one-year
                    ' default.
                    Dim retVal As Long = Long.Parse(IxviLor.ClientGlobals.MIConfigManager.GetUserConfigSetting("SOfromDate", True))
                    fromDate.Value = DateTime.Today.AddDays(retVal)
                Catch ex As Exception
                    fromDate.Value = DateTime.Today.AddYears(-1)
                End Try
            End If
            If IxviLor.ClientGlobals.MIConfigManager.GetUserConfigSetting("SOtoDate", True).Length = 0 Then
                ' The default end is two years after today. Saved offsets and parse failures are
                ' handled as for the start date.
                Me.toDate.Value = DateTime.Today.AddYears(2)
            Else
                Try
                    Dim retVal As Long = Long.Parse(IxviLor.ClientGlobals.MIConfigManager.GetUserConfigSetting("SOtoDate", True))
                    Me.toDate.Value = DateTime.Today.AddDays(retVal)
                Catch ex As Exception
                    Me.toDate.Value = DateTime.Today.AddYears(2)
                End Try
            End If
            If Not (acctXfc Is Nothing) Then
                ' When log-on fails, the company name stays blank and no rows load.
                If acctXfc.LogOn(False, False) Then
                    companyName.Text = acctXfc.companyFileName

                    If (myFindMode = soFindMode.linkMO) Then
                        ' find out if the order has a component of our item of interest
                        Dim currMOH As DataRowView = CType(cmMOH.Current, DataRowView)
                        ' MO linking targets the MO header's build item. A DBNull build item
                        ' leaves targetItemId as Nothing.
                        If Not (IsDBNull(currMOH("buildItem"))) Then targetItemId = CStr(currMOH("buildItem"))
                    ElseIf (myFindMode = soFindMode.linkWO) Then
                        ' find out if the order has a component of our item of interest --
                        ' (or, if not single line, any item)
                        Dim currWOD As DataRowView = CType(cmWOD.Current, DataRowView)
                        ' Only single-line WO linking narrows the search to the current detail's
                        ' part. Multi-line linking matches any item.
                        If (Me.doSingleLine) Then
                            If (IsDBNull(currWOD("partId"))) Then
                                targetItemId = Nothing
                            Else
                                targetItemId = CStr(currWOD("partId"))
                            End If
                        Else
                            targetItemId = Nothing
                        End If

                    ElseIf (myFindMode = soFindMode.selectForMOH) Then
                        ' selectForMOH performs no item filtering.
                        targetItemId = Nothing  ' no link checking here -- find any sales order for the customer
                    ElseIf Not (cmWOH Is Nothing) Then
                        ' find out if the order has a component of our item of interest
                        Dim currMOH As DataRowView = CType(cmMOH.Current, DataRowView)
                        ' Stock transfer takes its target from the header's itemId. When no header
                        ' manager exists, no target is set.
                        If (IsDBNull(currMOH("itemId"))) Then
                            targetItemId = Nothing
                        Else
                            targetItemId = CStr(currMOH("itemId"))
                        End If
                    Else
                        targetItemId = Nothing
                    End If

                    ' Runs after targetItemId is set, so an overriding GetFirst can use it to
                    ' filter.
                    GetFirst() 'load initial set of rows
                End If
            End If
        End If
    End Sub

    '=========================================================================================
    '   select button handler
    '=========================================================================================
    Protected Overridable Function DoSelect() As Boolean
        'get the current row
        If SalesOrdersGrid.Selected.Rows.Count = 0 Then
            ' Without a selection nothing is written, and the dialog stays open because False is
            ' returned.
            MessageBox.Show(Me.rmCommon.GetString("warnNoSOSelected"), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If
        If myFindMode = soFindMode.linkMO Then
            Return LinkMOToSO()
        ElseIf myFindMode = soFindMode.linkWO Then
            Return LinkWOToSO()
        ElseIf myFindMode = soFindMode.selectForMOH Then
            With SalesOrdersGrid.Selected
                ' In this mode the selection is a header row. The order number is written to the
                ' header and the line is forced to 0.
                oeOrdNo = ConstructOeOrdNo(.Rows(0))
                oeOrdLine = 0
                'set the value bindings for the sales order link column
                Dim mr As DataRowView = CType(cmMOH.Current, DataRowView)
                mr.BeginEdit()
                mr("oeOrdNo") = oeOrdNo
                mr.EndEdit()
                Return True
            End With
        Else
            With SalesOrdersGrid.Selected
                oeOrdNo = ConstructOeOrdNo(.Rows(0))
                If Not (transferSalesRef Is Nothing) Then   ' for stock transfer, find sales order line that matches the item in question
                    ' Split on "|": "SO1|WIDGET" gives "WIDGET", while a reference with no pipe is
                    ' used whole as the item.
                    Dim lk() As String = transferSalesRef.Split(New [Char]() {"|"c})
                    Dim tsItem As String = transferSalesRef
                    If (lk.Length > 1) Then tsItem = lk(1)

                    ' The comparison ignores case. "widget" on the sales line matches "WIDGET"
                    ' from the reference, and that line number is kept.
                    If (.Rows(0).Cells("Item").Value.ToUpper = tsItem.ToUpper) Then
                        oeOrdLine = CInt(.Rows(0).Cells("Line").Value)
                        DoSelect = True
                    Else
                        MessageBox.Show(rmCommon.GetString("MISOFinder.transferItemNotFound"), "", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        DoSelect = False
                    End If
                Else
                    oeOrdLine = CInt(.Rows(0).Cells("Line").Value)
                    DoSelect = True
                End If

                ' This runs after the line was chosen, so with aggregation on oeOrdLine is 0 even
                ' when the item matched.
                If Me.aggregateDetails Then oeOrdLine = 0  ' always aggregate by order

                ' The location comes from the detail line when the system allows per-line
                ' locations, otherwise from the parent order. A DBNull location becomes "".
                If acctXfc.CanSpecifySalesLocation(False) Then
                    If (acctXfc.CanSpecifySalesOrderItemLocations) Then
                        icLoc = If(Not (IsDBNull(.Rows(0).Cells("SalesLoc").Value)), CStr(.Rows(0).Cells("SalesLoc").Value), "")
                    Else
                        icLoc = If(Not (IsDBNull(.Rows(0).ParentRow.Cells("SalesLoc").Value)), CStr(.Rows(0).ParentRow.Cells("SalesLoc").Value), "")
                    End If
                End If
            End With
        End If
    End Function
    ''' <summary>
    ''' Every write of oeOrdNo goes through this function. Overriding it changes the stored link in
    ''' all modes at once.
    ''' </summary>
    Protected Overridable Function ConstructOeOrdNo(ByRef gr As UltraGridRow) As String
        Return CStr(gr.Cells("OrderRef").Value)
    End Function
    Public Overridable Function LinkMOToSO() As Boolean
        ' Every failure or refusal path returns False, which keeps the dialog open.
        LinkMOToSO = False ' until proven otherwise
        Dim foundGoodLink As Boolean = False
        Dim selRow As UltraGridRow = SalesOrdersGrid.Selected.Rows(0)
        With selRow
            ' if the selected order is already linked, inform the user and check to see if they really want to link to it
            Dim alreadyLinked As Boolean = False
            Dim existingMO As String = Nothing
            ' A blank SBMMO counts as unlinked. Only non-empty text triggers the confirmation
            ' prompt.
            If Not IsDBNull(.Cells("SBMMO").Value) Then
                If CStr(.Cells("SBMMO").Value).Trim.Length > 0 Then
                    alreadyLinked = True
                    existingMO = CStr(.Cells("SBMMO").Value)
                End If
            End If
            If (alreadyLinked) Then
                If MessageBox.Show(IxviLor.ClientGlobals.MIUtils.MessageReplace(Me.rmCommon, "warnSOAlreadyLinkedToMO", _
                 New String() {CStr(.Cells("OrderRef").Value), CStr(.Cells("Item").Value), existingMO}), _
                 Me.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then Return False
            End If

            Dim mr As DataRowView = CType(cmMOH.Current, DataRowView)
            If Not IsDBNull(.Cells("SBMItem").Value) Then
                ' The line is usable only when its SBMItem equals the MO's build item. Any other
                ' line ends at the noUsefulSODetails message.
                If .Cells("SBMItem").Value = mr("buildItem") Then
                    foundGoodLink = True
                    Dim cancelUpdate As Boolean = False
                    ' is the quantity less than required amount?
                    If .Cells("Qty").Value > mr("ordQty") Then
                        If MessageBox.Show(rmCommon.GetString("warnSOQtyLessThanMOQty"), Me.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then Return False
                    End If
                    If Not cancelUpdate Then
                        mr.BeginEdit()
                        mr("oeOrdNo") = Me.ConstructOeOrdNo(selRow)
                        If Me.aggregateDetails Then
                            mr("oeOrdDtLn") = 0
                        Else
                            ' A nonzero TxnLineId is preferred. When TxnLineId is 0 and Line is 3,
                            ' the stored line is 3.
                            If (Not IsDBNull(.Cells("TxnLineId").Value)) AndAlso (.Cells("TxnLineId").Value <> 0) Then
                                mr("oeOrdDtLn") = .Cells("TxnLineId").Value
                            Else
                                mr("oeOrdDtLn") = .Cells("Line").Value
                            End If
                        End If

                        If acctXfc.CanSpecifySalesLocation(False) Then
                            If (acctXfc.CanSpecifySalesOrderItemLocations) Then
                                ' A DBNull location leaves the MO's icLoc as it was rather than
                                ' clearing it.
                                If Not IsDBNull(.Cells("SalesLoc").Value) Then mr("icLoc") = .Cells("SalesLoc").Value
                            ElseIf Not IsDBNull(.ParentRow.Cells("SalesLoc").Value) Then
                                mr("icLoc") = .ParentRow.Cells("SalesLoc").Value
                            End If
                        End If
                        ' Customer and ship date always come from the parent order row, not from
                        ' the line.
                        mr("customer") = .ParentRow.Cells("Customer").Value
                        mr("soShipDt") = .ParentRow.Cells("Date").Value
                        mr.EndEdit()
                    End If
                End If
            End If
            If Not foundGoodLink Then
                ' Only the part of OrderRef before the first "|" is shown. "1001|A" appears as
                ' "1001".
                MessageBox.Show(IxviLor.ClientGlobals.MIUtils.MessageReplace(Me.rmCommon, "noUsefulSODetails", _
                        New String() {CStr(.Cells("OrderRef").Value).Split(New [Char]() {"|"c})(0)}), _
                        Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End If
            Return True
        End With
    End Function
    Public Overridable Function LinkWOToSO() As Boolean
        ' False until a detail row with a matching item is linked.
        LinkWOToSO = False ' until proven otherwise
        Dim foundGoodLink As Boolean = False, linked As Boolean = False
        Dim selRow As UltraGridRow = SalesOrdersGrid.Selected.Rows(0)
        With selRow
            ' if the selected order is already linked, inform the user and check to see if they really want to link to it
            Dim alreadyLinked As Boolean = False
            Dim existingWO As String = Nothing
            Dim itemId As String = ""
            ' Single-line mode checks only the selected line. Multi-line mode scans every sibling
            ' line, and the last linked one it finds supplies the item and WO shown in the prompt.
            If doSingleLine Then
                If Not IsDBNull(.Cells("SBMWO").Value) Then
                    If CStr(.Cells("SBMWO").Value).Trim.Length > 0 Then
                        alreadyLinked = True
                        existingWO = CStr(.Cells("SBMWO").Value)
                        itemId = CStr(.Cells("Item").Value)
                    End If
                End If
            Else
                For Each w As UltraGridRow In .ParentRow.ChildBands(0).Rows
                    If Not IsDBNull(w.Cells("SBMWO").Value) Then
                        If CStr(w.Cells("SBMWO").Value).Trim.Length > 0 Then
                            alreadyLinked = True
                            existingWO = CStr(w.Cells("SBMWO").Value)
                            itemId = CStr(w.Cells("Item").Value)
                        End If
                    End If
                Next
            End If

            If alreadyLinked Then
                If MessageBox.Show(IxviLor.ClientGlobals.MIUtils.MessageReplace(Me.rmCommon, "warnSOAlreadyLinkedToWO", _
                  New String() {CStr(.Cells("OrderRef").Value), itemId, existingWO}), _
                 Me.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then Return False
            End If

            'get the quantities ordered by line
            Dim cumQtys As New Hashtable
            ' Multi-line linking matches the whole sales order against every WO detail, not just
            ' the selected line.
            If Not doSingleLine Then

                Dim oh As DataRow = CType(cmWOH.Current, DataRowView).Row

                ' accumulate quantities
                Dim cumQty As New Hashtable
                ' Tracks one sales location per item. The check stops the link before any row is
                ' written when one item appears on lines with different locations.
                Dim loc As New Hashtable
                For Each w As UltraGridRow In .ParentRow.ChildBands(0).Rows
                    If Not IsDBNull(w.Cells("SBMItem").Value) Then
                        If cumQty.ContainsKey(w.Cells("SBMItem").Value) Then
                            ' Sales quantities are summed per item. Lines of 5 and 3 for WIDGET
                            ' give 8.
                            cumQty(w.Cells("SBMItem").Value) += w.Cells("Qty").Value
                        Else
                            cumQty.Add(w.Cells("SBMItem").Value, w.Cells("Qty").Value)
                        End If
                    End If
                    If acctXfc.CanSpecifySalesLocation(False) AndAlso acctXfc.CanSpecifySalesOrderItemLocations Then
                        If loc.ContainsKey(w.Cells("SBMItem").Value) Then
                            If loc.Item(w.Cells("SBMItem").Value) <> w.Cells("SalesLoc").Value Then
                                MessageBox.Show(IxviLor.ClientGlobals.MIUtils.MessageReplace(Me.rmCommon, "soCannotLinkAllMultLocs", _
                                    New String() {CStr(w.Cells("OrderRef").Value), CStr(w.Cells("Item").Value)}), _
                                    Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                Return False
                            End If
                        Else
                            loc.Add(w.Cells("SBMItem").Value, w.Cells("SalesLoc").Value)
                        End If
                    End If
                Next

                ' WO requirements are summed per part the same way. Two WO lines of 4 each give 8,
                ' so an 8-unit sales total raises no prompt.
                For Each wd As DataRowView In cmWOD.List
                    If cumQtys.ContainsKey(wd("partId")) Then
                        cumQtys(wd("partId")) += wd("reqQty")
                    Else
                        cumQtys.Add(wd("partId"), wd("reqQty"))
                    End If
                Next

                ' Every WO detail whose part appears on the order gets linked. Parts the order
                ' does not contain are left untouched.
                For Each wd As DataRowView In cmWOD.List
                    If cumQty.ContainsKey(wd("partId")) Then
                        foundGoodLink = True
                        Dim cancelUpdate As Boolean = False
                        'is the quantity less than required amount?
                        If cumQty(wd("partId")) > cumQtys(wd("partId")) Then
                            If MessageBox.Show(IxviLor.ClientGlobals.MIUtils.MessageReplace(Me.rmCommon, "warnSOQtyLessThanWOQty", _
                              New String() {CStr(wd("lineNbr"))}), _
                              Me.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then cancelUpdate = True
                        End If
                        If Not cancelUpdate Then
                            linked = True
                            wd.BeginEdit()
                            wd("oeOrdNo") = Me.ConstructOeOrdNo(.ParentRow)
                            wd("oeOrdDtLn") = 0
                            If acctXfc.CanSpecifySalesLocation(False) Then
                                If acctXfc.CanSpecifySalesOrderItemLocations Then
                                    ' The location is the one recorded for this part in the
                                    ' earlier loop.
                                    wd("icLoc") = loc.Item(wd("partId"))
                                Else
                                    wd("icLoc") = .ParentRow.Cells("SalesLoc").Value
                                End If
                            End If
                            wd("customer") = .ParentRow.Cells("Customer").Value
                            wd("soShipDt") = .ParentRow.Cells("Date").Value
                            wd.EndEdit()
                            'build sales order cross reference
                            For Each s As UltraGridRow In .ParentRow.ChildBands(0).Rows
                                If Not IsDBNull(s.Cells("SBMItem").Value) Then
                                    If s.Cells("SBMItem").Value = wd("partId") Then
                                        If Not IsDBNull(s.Cells("WOLine").Value) AndAlso s.Cells("WOLine").Value.Length > 0 Then
                                            ' The grid's WOLine cell gains each linked WO line, so
                                            ' a line linked twice reads "W100-1, W100-2".
                                            s.Cells("WOLine").Value &= ", " & wd("wohId") & "-" & wd("lineNbr")
                                        Else
                                            s.Cells("WOLine").Value = wd("wohId") & "-" & wd("lineNbr")
                                        End If
                                    End If
                                End If
                            Next
                        End If
                    End If
                Next

                ' The WO header gets the order number only when at least one detail was linked.
                If linked Then
                    oh.BeginEdit()
                    oh.Item("oeOrdNo") = Me.ConstructOeOrdNo(.ParentRow)
                    oh.EndEdit()
                End If
            Else
                ' Single-line mode writes only the caller's current detail row and checks it
                ' against the selected line's item.
                Dim curWOD As DataRowView = CType(cmWOD.Current, DataRowView)
                If Not IsDBNull(.Cells("SBMItem").Value) Then
                    If .Cells("SBMItem").Value = curWOD("partId") Then
                        foundGoodLink = True
                        Dim cancelUpdate As Boolean = False
                        ' is the quantity less than required amount?
                        If .Cells("Qty").Value > curWOD("reqQty") Then
                            If MessageBox.Show(IxviLor.ClientGlobals.MIUtils.MessageReplace(Me.rmCommon, "warnSOQtyLessThanWOQty", _
                              New String() {CStr(curWOD("lineNbr"))}), _
                              Me.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then cancelUpdate = True
                        End If
                        If Not cancelUpdate Then
                            linked = True
                            curWOD.BeginEdit()
                            curWOD("oeOrdNo") = Me.ConstructOeOrdNo(selRow)
                            If Me.aggregateDetails Then
                                curWOD("oeOrdDtLn") = 0
                            Else
                                If (Not IsDBNull(.Cells("TxnLineId").Value)) AndAlso (.Cells("TxnLineId").Value <> 0) Then
                                    curWOD("oeOrdDtLn") = .Cells("TxnLineId").Value
                                Else
                                    curWOD("oeOrdDtLn") = .Cells("Line").Value
                                End If
                            End If

                            If acctXfc.CanSpecifySalesLocation(False) Then
                                If (acctXfc.CanSpecifySalesOrderItemLocations) Then
                                    ' Per-line locations come from the selected line, otherwise
                                    ' from its order. A DBNull location is copied as DBNull.
                                    curWOD("icLoc") = .Cells("SalesLoc").Value
                                Else
                                    curWOD("icLoc") = .ParentRow.Cells("SalesLoc").Value
                                End If
                            End If
                            curWOD("customer") = .ParentRow.Cells("Customer").Value
                            curWOD("soShipDt") = .ParentRow.Cells("Date").Value
                            curWOD.EndEdit()
                            ' Appends this WO line to the selected grid line's cross-reference, as
                            ' the multi-line branch does.
                            If Not IsDBNull(.Cells("WOLine").Value) AndAlso .Cells("WOLine").Value.Length > 0 Then
                                .Cells("WOLine").Value &= ", " & curWOD("wohId") & "-" & curWOD("lineNbr")
                            Else
                                .Cells("WOLine").Value = curWOD("wohId") & "-" & curWOD("lineNbr")
                            End If
                        End If
                    End If
                End If
            End If

        End With
        ' Reached when no line matched. The order number is cut at the first "|", as in
        ' LinkMOToSO.
        If Not foundGoodLink Then
            MessageBox.Show(IxviLor.ClientGlobals.MIUtils.MessageReplace(Me.rmCommon, "noUsefulSODetails", _
                        New String() {CStr(selRow.Cells("OrderRef").Value).Split(New [Char]() {"|"c})(0)}), _
                        Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If
        Return linked
    End Function

    Private Sub btnSelect_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSelect.Click
        ' The dialog closes with OK only after a successful write. A refusal or failed match
        ' leaves it open for another choice.
        If Me.DoSelect() Then
            Me.DialogResult = DialogResult.OK
            Me.Close()
        End If
    End Sub
    Private Sub fromDate_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles fromDate.KeyPress
        ' Enter in either date editor runs the same search as the Find button.
        If e.KeyChar = Convert.ToChar(Keys.Return) Then
            Me.btnFind_Click(sender, e)
        End If
    End Sub

    Private Sub toDate_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles toDate.KeyPress
        If e.KeyChar = Convert.ToChar(Keys.Return) Then
            Me.btnFind_Click(sender, e)
        End If
    End Sub

End Class
