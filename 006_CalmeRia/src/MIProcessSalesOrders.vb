Imports IxviLor.ClientGlobals
Imports IxviLor.TblDefManager
Imports System.Reflection
Imports IxviLor.NetControlLibrary
Imports System.Runtime.InteropServices

' Elements to consider in the generic design of the MIProcessSalesOrders docking/user control:
'   Associated enumeration:
'       Sales order naming field value (OrderRef for MI API sales order)
'   Screen display:
'       Extra buttons for vendor-specific functions
'       Layout and location of controls
'       Header band columns and their captions
'       Detail band columns and their captions
'       Handling of new columns specific to vendor sales order implementation
'       Retrieve orders documents naming convention
'   Creating work orders:
'       Vendor rules for returning from create WO button click
'           Vendor determination of sales order line
'       Creation of WO line/extra lines
'       BOM revision retrieval
'       Setting oeOrdNo field in WO line to what end customer Sales Order value to link is
'       Setting icLoc field in WO line to what sales location is
'   Creating manufacturing orders:
'       Same as for WOs but setting of oeOrdNo at MO header level
'       and setting of ordQty at MO header level
'   Order transfers:
'       Vendor override of transfer order quantity
'       Vendor override transaction description as posted in MIXCHK (method of transferring
'           Sales Order information to acct system)
'   Automatically refresh order documents list after process finish

Public Class MIProcessSalesOrders
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Raised only through DoManageBins, which passes its filter and bin count through
    ''' unchanged; what happens next is up to whoever handles the event.
    ''' </summary>
    Public Event ManageBins(filter As String, bincnt As Integer)

    ''' <summary>
    ''' The keys array is passed ByRef, so a handler can replace or resize it and
    ''' DoAssignSLNumbers' caller sees the new array afterwards.
    ''' </summary>
    Public Event AssignSLNumbers(ByRef keys() As [Object], soid As Object)

    ''' <summary>
    ''' Raised by SalesTransfer once for each sales order whose MIXCHK post returned no errors.
    ''' It carries the source component still holding that order's ProcTbl0 rows, the return
    ''' direction, a report title, the composite "orderRef|TxnId|TxnType" id and whatever
    ''' ComputeTransferQty left in noTransferNoBackorders.
    ''' </summary>
    Public Event RangeTransfer(ByRef src As IxviLor.Client.MISourceComponent.MISourceComponent, isReverse As Boolean, reportTitle As String, soid As String, noTransferNoBackorders As String)

    ''' <summary>
    ''' Taken from the accounting interface in the constructor, so it stays Nothing in design
    ''' mode or when CreateAccountingInterface returns Nothing.
    ''' </summary>
    Protected rmLocal As System.Resources.ResourceManager
    ''' <summary>
    ''' Built in the constructor from the assembly name plus ".Res" plus the upper-cased
    ''' three-letter language code. For an assembly named X on an English culture the base name
    ''' is "X.ResENG". Every caption and message in this class is read from it.
    ''' </summary>
    Protected rmCommon As System.Resources.ResourceManager
    ''' <summary>
    ''' Created once in the constructor. Load, CreateWOs, CreateMO and SalesTransfer call
    ''' members on it without a Nothing check, so at run time it must have been created.
    ''' </summary>
    Protected acctXfc As MIAccountingInterface
    ''' <summary>
    ''' Holds the SalesOrders header table and the SODetails line table built in Load, related
    ''' on TxnId. The grid binds to this DataSet's DefaultViewManager, and CreateMO writes new
    ''' order numbers straight into these rows.
    ''' </summary>
    Protected myDS As New System.Data.DataSet
    Protected prcStatus As ProcessState
    Protected statfrm As MIConnectStatus

    ''' <summary>
    ''' True links each work or manufacturing order line to one sales order line: oeOrdDtLn gets
    ''' TxnLineId or Line, and the grouping key includes the line. False is consolidated mode:
    ''' like items with the same date merge into one WO line, oeOrdDtLn is 0, and creating WOs
    ''' requires a header row to be selected.
    ''' </summary>
    Protected refSpecificSOLine As Boolean = True

    Protected allLocsVal As String = "--ALL--"

    ''' <summary>
    ''' The accounting interface is created before InitializeComponent, and only outside design
    ''' mode, so the designer can host the control without connecting to the accounting system.
    ''' </summary>
    Public Sub New()
        If Not (MIUtils.RunningInDesignMode()) Then
            acctXfc = MIAccountingInterface.CreateAccountingInterface()

            If Not (acctXfc Is Nothing) Then
                rmLocal = acctXfc.rmLocal
            End If
        End If

        InitializeComponent()

        ' The resource manager is keyed on the current UI culture at construction time; a
        ' later culture change has no effect on this instance.
        Dim asm As System.Reflection.Assembly = Me.[GetType]().Assembly
        Dim localeName As String = System.Windows.Forms.Application.CurrentCulture.ThreeLetterISOLanguageName.ToUpper()
        Me.rmCommon = New System.Resources.ResourceManager(asm.GetName().Name + ".Res" + localeName, asm)
    End Sub

    ''' <summary>
    ''' Visual Basic lets only the declaring class raise an event, so derived classes call this
    ''' wrapper to raise ManageBins.
    ''' </summary>
    Protected Overloads Sub DoManageBins(ByVal filter As String, ByVal bincnt As Integer)
        RaiseEvent ManageBins(filter, bincnt)
    End Sub

    ''' <summary>
    ''' Passes the array reference on ByRef, so any array a handler substitutes comes back to
    ''' the derived class that called this.
    ''' </summary>
    Protected Overloads Sub DoAssignSLNumbers(ByRef keys As Object(), ByVal soid As Object)
        RaiseEvent AssignSLNumbers(keys, soid)
    End Sub

    ''' <summary>
    ''' Empty in this class; a derived class supplies the help behaviour.
    ''' </summary>
    Public Overridable Sub ShowHelp()

    End Sub

    ''' <summary>
    ''' Builds the two in-memory tables, binds and formats the grid, restores the saved date
    ''' range, and sets buttons from licence, permission and option settings. All of it is
    ''' skipped when the control is sited in a designer.
    ''' </summary>
    Private Sub MIProcessSalesOrders_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim OrderRef As String
        Dim SrcAmt As String

        ' A control with no Site is treated as running, so the setup also runs when the
        ' control is created in code.
        If Me.Site Is Nothing OrElse Not Me.Site.DesignMode Then

            ' Default name of accounting company from accounting interface
            companyName.Text = acctXfc.companyFileName

            ' Set up display sets for the 'Sales Order' grid - each with its own filter and sort orders
            Dim soTable As New Data.DataTable("SalesOrders")

            ' Only the schema is built here; this class adds no rows to SalesOrders. The
            ' grid's band 0 columns and their captions depend on these exact column names.
            soTable.Columns.Add("OrderRef", GetType(System.String))
            soTable.Columns.Add("TxnId", GetType(System.String))
            soTable.Columns.Add("Date", GetType(System.DateTime))
            soTable.Columns.Add("Customer", GetType(System.String))
            soTable.Columns.Add("SalesLoc", GetType(System.String))
            soTable.Columns.Add("SalesLocDesc", GetType(System.String))
            soTable.Columns.Add("Memo", GetType(System.String))
            soTable.Columns.Add("SBMWO", GetType(System.String))
            soTable.Columns.Add("SBMWODescr", GetType(System.String))
            soTable.Columns.Add("SBMMO", GetType(System.String))
            soTable.Columns.Add("SBMMODescr", GetType(System.String))
            soTable.Columns.Add("TxnType", GetType(System.String))

            ' The defaults give newly added rows empty strings rather than DBNull when a
            ' loader leaves these values unset.
            soTable.Columns("SalesLoc").DefaultValue = ""
            soTable.Columns("Customer").DefaultValue = ""
            soTable.Columns("TxnType").DefaultValue = ""

            ' The table must be in myDS before the relation is added below, because that call
            ' looks the tables up by name in myDS.
            myDS.Tables.Add(soTable)

            ' The line table. It becomes grid band 1 through the "Details" relation, and most
            ' processing reads its cells by these column names.
            Dim DetailTable As New Data.DataTable("SODetails")

            DetailTable.Columns.Add("OrderRef", GetType(System.String))     ' Sales Order Id
            DetailTable.Columns.Add("TxnId", GetType(System.String))
            ' When present and non-zero, TxnLineId is preferred over Line as the sales order
            ' line reference stored in oeOrdDtLn.
            DetailTable.Columns.Add("TxnLineId", GetType(System.Int32))
            DetailTable.Columns.Add("Line", GetType(System.Int32))          ' Line no. on SO
            DetailTable.Columns.Add("Item", GetType(System.String))         ' Sales Item no.
            DetailTable.Columns.Add("ItemDescr", GetType(System.String))    ' Sales Item Descr.
            DetailTable.Columns.Add("SalesLoc", GetType(System.String))     ' Sales Loc
            DetailTable.Columns.Add("SalesLocDesc", GetType(System.String))     ' Sales Loc Descr
            DetailTable.Columns.Add("Date", GetType(System.DateTime))       ' Ship By Date
            DetailTable.Columns.Add("SBMItem", GetType(System.String))      ' Mapped SBM Item
            DetailTable.Columns.Add("SBMItemDesc", GetType(System.String))  ' Mapped SBM Item Desc
            ' Qty feeds the WO reqQty, the MO ordQty and, through ComputeTransferQty, the
            ' transfer quantity.
            DetailTable.Columns.Add("Qty", GetType(System.Double))          ' Quantity Sold (Total)
            DetailTable.Columns.Add("BackOrder", GetType(System.Double))    ' Quantity Back Ordered
            ' SBMWO, WOLine and SBMMO are written after creation. WOLine collects
            ' comma-separated "wohId-number" entries; SBMMO receives the new MO id.
            DetailTable.Columns.Add("SBMWO", GetType(System.String))
            DetailTable.Columns.Add("WOLine", GetType(System.String))
            DetailTable.Columns.Add("SBMMO", GetType(System.String))
            ' Compared with gItemType.Task; only task-type lines with a mapped item can go
            ' onto a work order.
            DetailTable.Columns.Add("itemType", GetType(System.Int32))      ' Mapped SBM Item type
            DetailTable.Columns.Add("itemTrack", GetType(System.Int32))     ' Mapped SBM Item tracking
            ' A line with a DBNull revId is skipped when building WO lines, because the
            ' revision goes into bomRev.
            DetailTable.Columns.Add("revId", GetType(System.String))        ' Item best revision ID


            ' Appended to the composite id sent to the transfer post. It is hidden in both
            ' bands.
            DetailTable.Columns.Add("TxnType", GetType(System.String))


            ' As in the header table, these defaults give new rows an empty string rather than
            ' DBNull.
            DetailTable.Columns("SalesLoc").DefaultValue = ""
            DetailTable.Columns("TxnType").DefaultValue = ""

            myDS.Tables.Add(DetailTable)

            ' Establish parent-child relations

            soTable.ChildRelations.Add("Details", myDS.Tables("SalesOrders").Columns("TxnId"), myDS.Tables("SODetails").Columns("TxnId"))

            ' Top-level grid control should be a parent table and the bottom-level a child
            SalesOrdersGrid.DataMember = "SalesOrders"
            ' Header rows are shown sorted by OrderRef.
            myDS.DefaultViewManager.DataViewSettings("SalesOrders").Sort = "OrderRef"
            ' The DataSource is set after DataMember and after the TxnId relation exists, so
            ' the grid builds band 0 from SalesOrders and band 1 from the Details relation.
            ' All the Bands(0) and Bands(1) indexing below depends on that order.
            SalesOrdersGrid.DataSource = myDS.DefaultViewManager

            Dim col As Infragistics.Win.UltraWinGrid.UltraGridColumn
            ' Both bands are display-only: no cell edits and no tab stops, so the user can
            ' only select rows.
            For Each col In SalesOrdersGrid.DisplayLayout.Bands(0).Columns
                col.CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit
                col.TabStop = False
            Next

            ' Turn off visibility of band fields that don't make any sense to display
            SalesOrdersGrid.DisplayLayout.Bands(1).Columns("OrderRef").Hidden = True
            ' Key columns used for the relation and for composing ids are hidden but still
            ' read by code.
            SalesOrdersGrid.DisplayLayout.Bands(1).Columns("TxnId").Hidden = True
            SalesOrdersGrid.DisplayLayout.Bands(1).Columns("TxnLineId").Hidden = True
            SalesOrdersGrid.DisplayLayout.Bands(1).Columns("TxnType").Hidden = True

            SalesOrdersGrid.DisplayLayout.Bands(0).Columns("TxnId").Hidden = True
            SalesOrdersGrid.DisplayLayout.Bands(0).Columns("TxnType").Hidden = True

            ' Identify fields that will not be changed
            For Each col In SalesOrdersGrid.DisplayLayout.Bands(1).Columns
                col.CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit
                col.TabStop = False
            Next

            ' Sales Order band (band zero of the grid) - column captions
            With SalesOrdersGrid.DisplayLayout.Bands(0)
                ' Header captions come from rmCommon, so the grid text follows the UI
                ' language.
                .Columns.Item("OrderRef").Header.Caption = rmCommon.GetString("colCaption.SalesOrderRef")
                .Columns.Item("SBMWO").Header.Caption = rmCommon.GetString("colCaption.SBMWO")
                .Columns.Item("SBMWODescr").Header.Caption = rmCommon.GetString("colCaption.SBMWODescr")
                .Columns.Item("SBMMO").Header.Caption = rmCommon.GetString("colCaption.SBMMO")
                .Columns.Item("SBMMODescr").Header.Caption = rmCommon.GetString("colCaption.SBMMODescr")
                .Columns.Item("SalesLoc").Header.Caption = rmCommon.GetString("colCaption.SalesLoc")
                .Columns.Item("SalesLocDesc").Header.Caption = rmCommon.GetString("colCaption.SalesLoc")
                .Columns.Item("TxnType").Header.Caption = rmCommon.GetString("colCaption.TxnType")
            End With

            Dim NumIsDbl As Boolean

            ' OrderRef here is the local string declared at the top of the method, not the
            ' column. After this call it holds the value that is applied below as the Qty
            ' input mask.
            MIUtils.GetNumericFormats("qdec", SrcAmt, OrderRef, NumIsDbl)

            ' SO Lines band (band one of the grid) - column captions
            With SalesOrdersGrid.DisplayLayout.Bands(1)
                .Columns.Item("SBMWO").Header.Caption = rmCommon.GetString("colCaption.SBMWO")
                .Columns.Item("WOLine").Header.Caption = rmCommon.GetString("colCaption.SBMWOLine")
                .Columns.Item("SBMMO").Header.Caption = rmCommon.GetString("colCaption.SBMMO")
                .Columns.Item("ItemDescr").Header.Caption = rmCommon.GetString("colCaption.ItemDescr")
                .Columns.Item("SBMItem").Header.Caption = rmCommon.GetString("colCaption.SBMItem")
                .Columns.Item("SBMItemDesc").Hidden = True
                .Columns.Item("itemType").Hidden = True
                .Columns.Item("itemTrack").Hidden = True
                .Columns.Item("revId").Hidden = True
                ' Right-aligns quantities. The mask from GetNumericFormats sets the number of
                ' decimals shown.
                .Columns.Item("Qty").CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right ' Force text to right align
                .Columns.Item("Qty").MaskInput = OrderRef   ' Change level of precision in accordance with Accounting Interface
                .Columns.Item("SalesLoc").Header.Caption = rmCommon.GetString("colCaption.SalesLoc")
                .Columns.Item("SalesLocDesc").Header.Caption = rmCommon.GetString("colCaption.SalesLoc")
            End With

            ' Allow rows to be selected from the Sales Order band

            SalesOrdersGrid.DisplayLayout.Bands(0).Override.SelectTypeRow = Infragistics.Win.UltraWinGrid.SelectType.Extended
            ' Extended row selection allows Ctrl/Shift multi-select of up to 100 headers. Cell
            ' and column selection are switched off in band 0, so a selection there always
            ' consists of rows.
            SalesOrdersGrid.DisplayLayout.Bands(0).Override.MaxSelectedRows = 100
            SalesOrdersGrid.DisplayLayout.Bands(0).Override.SelectTypeCell = Infragistics.Win.UltraWinGrid.SelectType.None
            SalesOrdersGrid.DisplayLayout.Bands(0).Override.SelectTypeCol = Infragistics.Win.UltraWinGrid.SelectType.None
            ' Lines can also be multi-selected, up to 100. CreateWOs and SalesTransfer then
            ' group them by OrderRef.
            SalesOrdersGrid.DisplayLayout.Bands(1).Override.SelectTypeRow = Infragistics.Win.UltraWinGrid.SelectType.Extended
            SalesOrdersGrid.DisplayLayout.Bands(1).Override.MaxSelectedRows = 100

            ' When the accounting interface can show its own sales orders, the OrderRef column
            ' becomes an edit-button column showing drill20.gif from the startup folder.
            ' Image.FromFile throws if that file cannot be read, and the rest of Load then
            ' does not run.
            If acctXfc.CanShowNativeSalesOrders Then
                Dim dic As Infragistics.Win.UltraWinGrid.UltraGridColumn
                dic = SalesOrdersGrid.DisplayLayout.Bands(0).Columns("OrderRef")
                dic.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.EditButton

                Dim img As Image
                img = Image.FromFile(Application.StartupPath & "\drill20.gif")

                dic.CellButtonAppearance.Image = img
                dic.Header.Appearance.Image = img
                ' Widens the column by 20 pixels so the button image does not crowd the order
                ' number.
                dic.Width += 20
            End If

            ' The setting stores a day offset from today, written by btnFind_Click, so the
            ' range moves with the calendar. An empty setting defaults to one month back. A
            ' stored "-14" gives today minus 14 days. Text that does not parse falls to the
            ' Catch branch and the same one-month default.
            If MIConfigManager.GetUserConfigSetting("SOfromDate", True).Length = 0 Then
                fromDate.Value = Date.Today.AddMonths(-1)
            Else
                Try
                    Dim offset As Long = Long.Parse(MIConfigManager.GetUserConfigSetting("SOfromDate", True))
                    fromDate.Value = Date.Today.AddDays(offset)

                Catch ex As Exception
                    fromDate.Value = Date.Today.AddMonths(-1)
                End Try
            End If

            ' Same scheme for the end of the range, defaulting to one month ahead when the
            ' setting is empty or does not parse.
            If MIConfigManager.GetUserConfigSetting("SOtoDate", True).Length = 0 Then
                toDate.Value = Date.Today.AddMonths(1)
            Else
                Try
                    Dim offset As Long = Long.Parse(MIConfigManager.GetUserConfigSetting("SOtoDate", True))
                    toDate.Value = Date.Today.AddDays(offset)

                Catch ex As Exception
                    toDate.Value = Date.Today.AddMonths(1)
                End Try
            End If

            ' Starts with no location and no job. The location is marked required in the
            ' designer, and the job becomes required only when jobReqSw is set.
            locId.ValueData = ""
            jobId.ValueData = ""

            ' Assigning fromDate and toDate above raises ValueChanged, which enables Retrieve.
            ' Disabling it here, after those assignments, leaves Retrieve off until the user
            ' actually changes a filter.
            btnFind.Enabled = False

            ' Job entry becomes mandatory only when the jobReqSw option is set. Masks come
            ' from the MIJOBH and MIDLOC field definitions, and ResetControl is called after
            ' each change to the control's settings.
            jobId.RequiredField = MIConfigManager.Options("jobReqSw")
            jobId.Mask = MITblDefManager.GetFieldMask("MIJOBH", "jobId", True)
            jobId.ResetControl()

            locId.Mask = MITblDefManager.GetFieldMask("MIDLOC", "locId", True)
            locId.ResetControl()

            ' The MO button is hidden entirely without the module licence. Every button's
            ' enabled state comes from a permission, and AfterSelectChange recalculates these
            ' states whenever the selection changes.
            btnCreateMO.Visible = MIPermissions.CheckLicense(gLicenseTypes.ManufacturingOrders, False, Nothing)
            btnCreateWOs.Enabled = MIPermissions.CheckPermission(gSecurityOptions.stExpandWo, False)
            btnCreateMO.Enabled = MIPermissions.CheckPermission(gSecurityOptions.stAssyMO, False)
            btnTransferOrder.Enabled = MIPermissions.CheckPermission(gSecurityOptions.stEnableTransfers, False)
            btnReturnOrder.Enabled = MIPermissions.CheckPermission(gSecurityOptions.stEnableTransfers, False)

            ' With auto-build switched on and permitted, the override combo is editable.
            ' Otherwise it is disabled, and the ovride field of the first MIXCHK row in
            ' MiSourceComponent3, which this combo is bound to, is forced to
            ' gAutoBuild.autoBuild. That value is written only after Bind has run.
            If (MIConfigManager.Options("stAutoBldSw") AndAlso MIPermissions.CheckPermission(gSecurityOptions.stAutoBuildSets, False)) Then
                autobuildOverride.Enabled = True
                autobuildOverride.ResetControl()
                autobuildOverride.Bind()
            Else
                autobuildOverride.Enabled = False
                autobuildOverride.ResetControl()
                autobuildOverride.Bind()
                MiSourceComponent3.DS.Tables("MIXCHK").Rows(0).Item("ovride") = gAutoBuild.autoBuild
            End If
        End If
    End Sub

    ''' <summary>
    ''' Does nothing in this class. It is called by Retrieve, Refresh and leaving the From
    ''' Location combo (with confirm True), so order loading happens wherever a derived class
    ''' overrides it.
    ''' </summary>
    Public Overridable Sub GetFirst(Optional confirm As Boolean = False)
        ' Implementing classes should get the first page of the open sales order document with matching filter
        ' as the value CompanyFileOpen.
        ' If there is no open sales order with the company file value when this method is called, the first page of all open vendor
        '   sales order documents with the matching filter should be loaded, sorted by company file value ascending, 
        '   with the top level selection being the first company file value in ascending order
        ' Otherwise, either the selected sales order with the current company file value or the sales order
        '   with the currently open company file value (if the current selected sales order has a different company file value)
        '   should appear first on the retrieval list.  In either case, the list of retrieved sales orders is sorted by the
        '   company file value ascending, with the top level selection being the current selected one or the one matching the currently
        '   open company file
    End Sub

    ''' <summary>
    ''' Saves both dates as whole-day offsets from today so Load can rebuild the range on the
    ''' next run. A From date ten days before today is stored as "-10", and a To date thirty
    ''' days ahead as "30". The list is reloaded after both settings are saved.
    ''' </summary>
    Protected Overridable Sub btnFind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFind.Click
        Dim offset As Long = DateDiff(DateInterval.Day, Date.Today(), CDate(fromDate.Value).Date())

        MIConfigManager.SetUserConfigSetting("SOfromDate", offset.ToString())

        offset = DateDiff(DateInterval.Day, Date.Today(), CDate(toDate.Value).Date())

        MIConfigManager.SetUserConfigSetting("SOtoDate", offset.ToString())

        GetFirst()
    End Sub

    ''' <summary>
    ''' A derived class can override the refresh behaviour separately from Retrieve; by default
    ''' both reload through GetFirst.
    ''' </summary>
    Public Overridable Sub RefreshOrdersList()
        GetFirst()
    End Sub

    Protected Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        RefreshOrdersList()
    End Sub

    ''' <summary>
    ''' Accepts either a header row or a line row. A line row has no child bands, so only its
    ''' own mapped item and type are tested. For a header, one task-type line with a mapped item
    ''' is enough. It then refuses rows whose own SBMWO or SBMMO is already filled. On refusal
    ''' it resets the cursor, shows a message naming the order and returns False.
    ''' </summary>
    Protected Overridable Function CheckWOAllowed(ByRef gridRow As Infragistics.Win.UltraWinGrid.UltraGridRow) As Boolean
        Dim baseResult As Boolean = False

        ' Replace OrderRef in this string array with what the "no task captions" fields are called for your 
        ' vendor API's sales order header structure
        Dim InsertParms(0) As String
        ' The order number fills the placeholder in whichever error message is shown below.
        InsertParms(0) = CStr(gridRow.Cells("OrderRef").Value)

        If (gridRow.ChildBands Is Nothing) Then
            ' The DBNull tests run first, joined with OrElse, so CStr and the type comparison
            ' never see a DBNull value.
            If Not (IsDBNull(gridRow.Cells("SBMItem").Value) OrElse IsDBNull(gridRow.Cells("itemType").Value)) AndAlso CStr(gridRow.Cells("SBMItem").Value).Trim.Length > 0 AndAlso gridRow.Cells("itemType").Value = gItemType.Task Then
                baseResult = True
            End If
        Else
            ' Only the first child band is examined, which is the Details relation set up in
            ' Load.
            For Each Detailrow As Infragistics.Win.UltraWinGrid.UltraGridRow In gridRow.ChildBands(0).Rows
                If Not (IsDBNull(Detailrow.Cells("SBMItem").Value) OrElse IsDBNull(Detailrow.Cells("itemType").Value)) AndAlso CStr(Detailrow.Cells("SBMItem").Value).Trim.Length > 0 AndAlso Detailrow.Cells("itemType").Value = gItemType.Task Then
                    baseResult = True
                    Exit For
                End If
            Next
        End If

        If Not (baseResult) Then
            Me.Cursor = Cursors.Default
            MessageBox.Show(MIUtils.MessageReplace(rmCommon, "noUsefulSODetails", InsertParms), "", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        ElseIf Not (IsDBNull(gridRow.Cells("SBMWO").Value) OrElse CStr(gridRow.Cells("SBMWO").Value).Trim.Length = 0) OrElse Not (IsDBNull(gridRow.Cells("SBMMO").Value) OrElse CStr(gridRow.Cells("SBMMO").Value).Trim.Length = 0) Then
            Me.Cursor = Cursors.Default
            MessageBox.Show(MIUtils.MessageReplace(rmCommon, "soAlreadyProcessed", InsertParms), "", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Needs a line row, because the order number is read from ParentRow. Unlike
    ''' CheckWOAllowed, any mapped item qualifies; the item type is not checked.
    ''' </summary>
    Protected Overridable Function CheckMOAllowed(ByRef detailRow As Infragistics.Win.UltraWinGrid.UltraGridRow) As Boolean
        ' defaults to checking WO allowed
        Dim baseResult As Boolean = False

        ' Replace OrderRef in this string array with what the "no task captions" fields are called for your 
        ' Vendor API's sales order header structure
        Dim InsertParms(0) As String
        InsertParms(0) = CStr(detailRow.ParentRow.Cells("OrderRef").Value)

        If Not (IsDBNull(detailRow.Cells("SBMItem").Value) OrElse CStr(detailRow.Cells("SBMItem").Value).Trim.Length = 0) Then
            baseResult = True
        End If

        If Not (baseResult) Then
            Me.Cursor = Cursors.Default
            MessageBox.Show(MIUtils.MessageReplace(rmCommon, "noUsefulSODetails", InsertParms), "", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        ElseIf Not (IsDBNull(detailRow.Cells("SBMWO").Value) OrElse CStr(detailRow.Cells("SBMWO").Value).Trim.Length = 0) OrElse Not (IsDBNull(detailRow.Cells("SBMMO").Value) OrElse CStr(detailRow.Cells("SBMMO").Value).Trim.Length = 0) Then
            Me.Cursor = Cursors.Default
            ' Grows the message parameters to two. The second is the line number in
            ' line-linked mode, or the sales item number in consolidated mode, each with its
            ' own message text.
            ReDim Preserve InsertParms(1)
            Dim msg As String
            If refSpecificSOLine Then
                InsertParms(1) = detailRow.Cells("Line").Value.ToString()
                msg = MIUtils.MessageReplace(rmCommon, "soLineAlreadyProcessed", InsertParms)
            Else
                InsertParms(1) = CStr(detailRow.Cells("Item").Value)
                msg = MIUtils.MessageReplace(rmCommon, "soItemAlreadyProcessed", InsertParms)
            End If
            MessageBox.Show(msg, "", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Handles both date editors. Any date change enables Retrieve, and Retrieve then saves the
    ''' new offsets.
    ''' </summary>
    Protected Sub fromDate_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles fromDate.ValueChanged, toDate.ValueChanged
        btnFind.Enabled = True
    End Sub

    ''' <summary>
    ''' Reuses the table when it already exists: the rows are cleared and the method returns, so
    ''' the schema below is only applied the first time per DataSet. A later change to these
    ''' columns does not reach a DataSet that already has the table.
    ''' </summary>
    Protected Sub BuildSalesProcTable(ByRef ds As DataSet)
        If ds.Tables.Contains("ProcTbl0") Then
            ds.Tables("ProcTbl0").Clear()
            Return
        End If

        Dim t As New DataTable

        t.TableName = "ProcTbl0"

        Dim c As New DataColumn
        c.ColumnName = "itemId"
        c.DataType = System.Type.GetType("System.String")
        t.Columns.Add(c)

        c = New DataColumn
        c.ColumnName = "entry"
        c.DataType = System.Type.GetType("System.Int32")
        ' Numeric columns default to zero, so rows filled by SalesTransfer never leave them
        ' DBNull.
        c.DefaultValue = 0
        t.Columns.Add(c)

        c = New DataColumn
        c.ColumnName = "itemDescr"
        c.DataType = System.Type.GetType("System.String")
        t.Columns.Add(c)

        c = New DataColumn
        c.ColumnName = "itemTrack"
        c.DataType = System.Type.GetType("System.Int32")
        c.DefaultValue = 0
        t.Columns.Add(c)

        c = New DataColumn          ' sales item no. (item sold)
        c.ColumnName = "sales"
        c.DataType = System.Type.GetType("System.String")
        t.Columns.Add(c)

        c = New DataColumn          ' sales qty
        c.ColumnName = "qty"
        ' Decimal column. SalesTransfer stores the Double from ComputeTransferQty here, and
        ' the DataRow converts it on assignment.
        c.DataType = System.Type.GetType("System.Decimal")
        c.DefaultValue = 0D
        t.Columns.Add(c)

        c = New DataColumn          ' sales cost of goods
        c.ColumnName = "cost"
        c.DataType = System.Type.GetType("System.Decimal")
        c.DefaultValue = 0D
        t.Columns.Add(c)

        c = New DataColumn
        c.ColumnName = "qStk"
        c.DataType = System.Type.GetType("System.Decimal")
        c.DefaultValue = 0D
        t.Columns.Add(c)

        c = New DataColumn
        c.ColumnName = "pendingWOQty"
        c.DataType = System.Type.GetType("System.Decimal")
        c.DefaultValue = 0D
        t.Columns.Add(c)

        c = New DataColumn
        c.ColumnName = "pendingMOQty"
        c.DataType = System.Type.GetType("System.Decimal")
        c.DefaultValue = 0D
        t.Columns.Add(c)

        c = New DataColumn
        c.ColumnName = "acctId"
        c.DataType = System.Type.GetType("System.String")
        t.Columns.Add(c)

        c = New DataColumn
        c.ColumnName = "acctName"
        c.DataType = System.Type.GetType("System.String")
        t.Columns.Add(c)

        c = New DataColumn
        c.ColumnName = "jobId"
        c.DataType = System.Type.GetType("System.String")
        t.Columns.Add(c)

        c = New DataColumn
        c.ColumnName = "jobName"
        c.DataType = System.Type.GetType("System.String")
        t.Columns.Add(c)

        c = New DataColumn
        c.ColumnName = "salesLoc"
        c.DataType = System.Type.GetType("System.String")
        t.Columns.Add(c)

        c = New DataColumn
        ' Receives the sales order line number (the grid's Line cell) for each transferred
        ' row.
        c.ColumnName = "xvarSOLn"
        c.DataType = System.Type.GetType("System.Int32")
        c.DefaultValue = 0
        t.Columns.Add(c)

        c = New DataColumn
        c.ColumnName = "locId"
        c.DataType = System.Type.GetType("System.String")
        t.Columns.Add(c)

        c = New DataColumn
        c.ColumnName = "binId"
        c.DataType = System.Type.GetType("System.String")
        t.Columns.Add(c)

        ' Set primary key field
        Dim pk(1) As DataColumn
        ' The key is itemId plus entry. SalesTransfer numbers entry 1, 2, 3 within each order,
        ' so two lines of the same item still get distinct keys. The same item twice with the
        ' same entry number would throw a constraint violation.
        pk(0) = t.Columns("itemId")
        pk(1) = t.Columns("entry")
        t.PrimaryKey = pk

        ds.Tables.Add(t)
    End Sub

    ' Combine error rows from fromTable into toTable
    ' This method updated to support possiblity that fromTable column structure/
    ' content may differ from toTable structure/content
    Protected Sub CombineErrors(ByRef toTable As Data.DataTable, ByRef fromTable As Data.DataTable)
        ' A Nothing source adds nothing. A Nothing target is replaced by a full copy of the
        ' source, and because toTable is ByRef the caller's variable then points at that copy.
        If fromTable Is Nothing Then
            Return
        End If
        If toTable Is Nothing Then
            toTable = fromTable.Copy
        Else
            ' Copies by column name, driven by the target's columns: extra source columns are
            ' ignored, while a target column missing from the source makes row(name) throw
            ' ArgumentException.
            For Each row As DataRow In fromTable.Rows
                Dim errRow As DataRow = toTable.NewRow
                For Each col As DataColumn In toTable.Columns
                    errRow(col.ColumnName) = row(col.ColumnName)
                Next
                toTable.Rows.Add(errRow)
            Next
        End If
    End Sub


    ''' <summary>
    ''' Hooks an event on an object known only through reflection. The handler is looked up by
    ''' name as a non-public instance method on the runtime type of Me, bound to Me, and
    ''' attached through the event's add accessor. GetMethod returns Nothing when no such method
    ''' is found, CreateDelegate then throws, and private methods declared on a base class are
    ''' not found this way.
    ''' </summary>
    Protected Overridable Sub AddEventHandlerViaReflection(ByVal theType As Type, ByRef theObject As [Object], ByVal eventName As String, ByVal eventMethodName As String)
        Dim eventInfo As EventInfo = theType.GetEvent(eventName)
        Dim handlerType As Type = eventInfo.EventHandlerType
        Dim handlerMethod As MethodInfo = Me.GetType().GetMethod(eventMethodName, BindingFlags.Instance Or BindingFlags.NonPublic)
        Dim delegateInstance As [Delegate] = [Delegate].CreateDelegate(handlerType, Me, handlerMethod)
        Dim addMethod As MethodInfo = eventInfo.GetAddMethod()


        Dim args(0) As Object

        args(0) = delegateInstance
        addMethod.Invoke(theObject, args)
    End Sub

    ''' <summary>
    ''' Returns the line's Qty, negated for returns: a Qty of 5 gives 5 for a transfer and -5
    ''' for a return. noTransferNoBackorders is left untouched here; it is ByRef so an override
    ''' can set it, and SalesTransfer passes it on in RangeTransfer.
    ''' </summary>
    Protected Overridable Function ComputeTransferQty(ByRef gr As Infragistics.Win.UltraWinGrid.UltraGridRow, ByVal reverse As Boolean, ByRef noTransferNoBackorders As String) As Double
        ' Replace "Qty" with the column that contains the sales item quantity appropriate to this vendor's needs
        Dim ComputedTransferQty As Double = gr.Cells("Qty").Value

        If reverse Then
            ComputedTransferQty = -ComputedTransferQty
        End If

        ComputeTransferQty = ComputedTransferQty
    End Function

    ''' <summary>
    ''' The sales order reference stored in oeOrdNo on WO headers, WO lines and MO headers.
    ''' CreateWOs also compares its results to make sure selected lines come from a single
    ''' order.
    ''' </summary>
    Protected Overridable Function ConstructOeOrdNo(ByRef gr As Infragistics.Win.UltraWinGrid.UltraGridRow) As String
        ' Replace gr.Cells("OrderRef").Value below with what the "OEORDNO" field is called corresponding to the vendor API's sales order header
        Return CStr(gr.Cells("OrderRef").Value)
    End Function

    ''' <summary>
    ''' Same routine as Return, with reverse False, so quantities keep their sign.
    ''' </summary>
    Private Sub btnTransferOrder_Click(sender As Object, e As EventArgs) Handles btnTransferOrder.Click
        SalesTransfer(False)

    End Sub

    ''' <summary>
    ''' Reverse True makes ComputeTransferQty negate quantities and sets inverseDir on the
    ''' MIXCHK row.
    ''' </summary>
    Private Sub btnReturnOrder_Click(sender As Object, e As EventArgs) Handles btnReturnOrder.Click
        SalesTransfer(True)
    End Sub

    ''' <summary>
    ''' Needs at least one selected row, because Selected.Rows(0) is read unconditionally. With
    ''' lines selected, it keeps those whose OrderRef matches the first selected line. With
    ''' headers selected, it returns every line of the first header only, so with orders A and B
    ''' selected only A's lines come back.
    ''' </summary>
    Protected Function GetSelectedDetailRows() As Microsoft.VisualBasic.Collection
        Dim selRows As New Microsoft.VisualBasic.Collection

        If Not (SalesOrdersGrid.Selected.Rows(0).Band.Index = 0) Then
            For Each gr As Infragistics.Win.UltraWinGrid.UltraGridRow In SalesOrdersGrid.Selected.Rows
                If gr.Cells("OrderRef").Value = SalesOrdersGrid.Selected.Rows(0).Cells("OrderRef").Value Then
                    selRows.Add(gr)
                End If
            Next gr
        Else
            For Each gr As Infragistics.Win.UltraWinGrid.UltraGridRow In SalesOrdersGrid.Selected.Rows(0).ChildBands(0).Rows
                selRows.Add(gr)
            Next gr
        End If

        Return selRows
    End Function

    ''' <summary>
    ''' Checks in a fixed order and stops at the first failure: something selected, automatic WO
    ''' numbering, a header selection in consolidated mode, the location found in MIDLOC, then
    ''' the job. Every failure shows its own message and returns False; CheckValidJob shows its
    ''' own, which is why its branch is empty.
    ''' </summary>
    Protected Overridable Function CreateWOsPreValidationCheck() As Boolean
        If SalesOrdersGrid.Selected.Rows.Count = 0 Then
            MessageBox.Show(rmCommon.GetString("selectSORowfirst"), "", MessageBoxButtons.OK, MessageBoxIcon.Error)

        ElseIf MIConfigManager.Options("woIdInc") = gAutoNumbering.manual Then
            MessageBox.Show(rmCommon.GetString("needsAutoWOInc"), "", MessageBoxButtons.OK, MessageBoxIcon.Error)

        ElseIf Not (SalesOrdersGrid.Selected.Rows(0).Band.Index = 0) AndAlso Not (refSpecificSOLine) Then
            MessageBox.Show(rmCommon.GetString("needsHeaderRowSelection"), "", MessageBoxButtons.OK, MessageBoxIcon.Error)

        Else
            ' Concatenating with "" turns a Nothing value into an empty string before quotes
            ' are doubled for the filter literal.
            Dim validLocFilter As String = "locId = '" & SanitizeFilter(CStr("" & locId.ValueData)) & "'"
            ' An empty MIDLOC result after this search is treated as an unknown location.
            MiSourceComponent1.FindByRecSearch("MIDLOC", validLocFilter, gFindMode.firstAfterCurr, Nothing, Nothing, False, 5, True, False)
            If MiSourceComponent1.DS.Tables("MIDLOC").Rows.Count = 0 Then
                MessageBox.Show(rmCommon.GetString("invalidLocation"), "", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ElseIf Not CheckValidJob() Then
            Else
                Return True
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Two paths. One header, or any line selection, opens the work order form with a header
    ''' and proposed lines that the user finishes and saves there. Several headers instead
    ''' create and save one work order per sales order directly through MiSourceComponent2.
    ''' Passing False skips the pre-validation, for callers that have already run it.
    ''' </summary>
    Protected Overridable Sub CreateWOs(Optional ByVal performPreValidationCheck As Boolean = True)
        If performPreValidationCheck AndAlso Not (CreateWOsPreValidationCheck()) Then Exit Sub

        ' Line selections always take the interactive path, whatever their count.
        If SalesOrdersGrid.Selected.Rows.Count = 1 OrElse Not (SalesOrdersGrid.Selected.Rows(0).Band.Index = 0) Then
            Dim DetailRow As Infragistics.Win.UltraWinGrid.UltraGridRow
            ' Every selected line must give the same ConstructOeOrdNo as the first selected
            ' row, because the single work order gets just one oeOrdNo.
            If Not SalesOrdersGrid.Selected.Rows(0).Band.Index = 0 Then
                For Each DetailRow In SalesOrdersGrid.Selected.Rows
                    If ConstructOeOrdNo(DetailRow) <> ConstructOeOrdNo(SalesOrdersGrid.Selected.Rows(0)) Then
                        MessageBox.Show(rmCommon.GetString("err.SelectLinesFromOneSO"), "", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Exit Sub
                    End If
                Next DetailRow
            End If
            ' Only the first selected row is checked here. For a line selection that is the
            ' first line; GetSelectedDetailRows below supplies the rest.
            If CheckWOAllowed(SalesOrdersGrid.Selected.Rows(0)) Then
                Me.Cursor = Cursors.WaitCursor

                Dim asm As System.Reflection.Assembly

                ' The form is created by name from the MITableMaintenance assembly. Its
                ' constructor receives a two-element array whose first element is a
                ' one-element array holding an empty string and whose second is Nothing.
                asm = System.Reflection.Assembly.Load("MITableMaintenance")

                Dim args(0) As [Object]

                args(0) = ""

                Dim defargs(1) As [Object]

                defargs(0) = args

                Dim theType As System.Type = asm.[GetType]("GallaLio.MIWorkOrderDetails")
                Dim theObject As [Object] = Activator.CreateInstance(theType, defargs)

                ' The FormClosed handler is attached before Show, so the close is always
                ' observed.
                AddEventHandlerViaReflection(theType, theObject, "FormClosed", "MIWorkOrderDetails_FormClosed")

                ' Late-bound calls: Show, ds and AddDetailLine are resolved at run time on the
                ' created form object.
                theObject.Show()

                Dim linkedWO As DataRow

                ' The form's first MIWOH row is taken as the new header. Location, optional
                ' job, description and the sales order reference are written inside
                ' BeginEdit/EndEdit.
                linkedWO = theObject.ds.tables("MIWOH").rows(0)
                With linkedWO
                    .BeginEdit()
                    .Item("locId") = locId.ValueData
                    If jobId.ValueData.Trim.Length > 0 Then
                        .Item("jobId") = jobId.ValueData
                    End If
                    .Item("descr") = rmCommon.GetString("newLinkedWODescr")
                    .Item("oeOrdNo") = ConstructOeOrdNo(SalesOrdersGrid.Selected.Rows(0))
                    .EndEdit()
                End With

                ' Lines are grouped by a string key. OrderedDictionary keeps insertion order,
                ' so the form receives lines in grid order.
                Dim consolidatedLines As New System.Collections.Specialized.OrderedDictionary

                Dim selRows As Collection = GetSelectedDetailRows()
                Dim line As Infragistics.Win.UltraWinGrid.UltraGridRow
                For Each line In selRows
                    ' The same eligibility test as CheckWOAllowed, plus a required revId.
                    If Not (IsDBNull(line.Cells("SBMItem").Value) OrElse IsDBNull(line.Cells("itemType").Value) OrElse IsDBNull(line.Cells("revId").Value)) AndAlso CStr(line.Cells("SBMItem").Value).Trim.Length > 0 AndAlso line.Cells("itemType").Value = gItemType.Task Then
                        Dim key As String
                        ' The key is the mapped item plus the short date, and in line-linked
                        ' mode also TxnLineId, or Line when TxnLineId is 0 or DBNull. For item
                        ' A100, a date and TxnLineId 7 the key is "A100|<date>|7". In
                        ' consolidated mode two A100 lines with the same date share a key, and
                        ' the second one's Qty is meant to be added to the first's reqQty.
                        If Not (IsDBNull(line.Cells("Date").Value)) Then
                            key = line.Cells("SBMItem").Value & "|" & CDate(line.Cells("Date").Value).ToShortDateString
                        Else
                            key = line.Cells("SBMItem").Value
                        End If

                        If refSpecificSOLine Then
                            If Not IsDBNull(line.Cells("TxnLineId").Value) AndAlso line.Cells("TxnLineId").Value <> 0 Then
                                key &= "|" & line.Cells("TxnLineId").Value.ToString
                            Else
                                key &= "|" & line.Cells("Line").Value.ToString
                            End If
                        End If

                        If consolidatedLines.Contains(key) Then
                            Dim kv As KeyValuePair
                            Dim als As ArrayList = CType(consolidatedLines.Item(key), ArrayList)
                            For Each kv In als
                                If kv.key = "reqQty" Then
                                    kv.value += line.Cells("Qty").Value
                                    Exit For
                                End If
                            Next
                            Continue For
                        End If

                        ' Each line is a list of name/value pairs, which the form's
                        ' AddDetailLine turns into a work order line.
                        Dim detailList As New ArrayList

                        detailList.Add(New KeyValuePair("partId", line.Cells("SBMItem").Value))
                        ' oeOrdNo always comes from the first selected row, which the earlier
                        ' check ties to one sales order.
                        detailList.Add(New KeyValuePair("oeOrdNo", ConstructOeOrdNo(SalesOrdersGrid.Selected.Rows(0))))

                        If refSpecificSOLine Then
                            If Not IsDBNull(line.Cells("TxnLineId").Value) AndAlso line.Cells("TxnLineId").Value <> 0 Then
                                detailList.Add(New KeyValuePair("oeOrdDtLn", line.Cells("TxnLineId").Value))
                            Else
                                detailList.Add(New KeyValuePair("oeOrdDtLn", line.Cells("Line").Value))
                            End If
                        Else
                            ' "Consolidated" mode
                            ' Pass 0 for the SO Detail line to create the WO Detail line on          
                            detailList.Add(New KeyValuePair("oeOrdDtLn", 0))
                        End If

                        ' Must assign bill of material revision to WO detail line
                        detailList.Add(New KeyValuePair("bomRev", line.Cells("revId").Value))

                        ' If qty provided then build WO detail line thru API
                        detailList.Add(New KeyValuePair("reqQty", line.Cells("Qty").Value))
                        ' The start date is left empty; the end date is the line's ship-by
                        ' date, or the first selected row's Date when the line has none.
                        detailList.Add(New KeyValuePair("realStartDt", DBNull.Value))
                        If Not IsDBNull(line.Cells("Date").Value) Then
                            detailList.Add(New KeyValuePair("realEndDt", line.Cells("Date").Value))
                        Else
                            ' For a header selection the first selected row is the header, so
                            ' its order date is the fallback.
                            detailList.Add(New KeyValuePair("realEndDt", SalesOrdersGrid.Selected.Rows(0).Cells("Date").Value))
                        End If
                        If jobId.ValueData.Trim.Length > 0 Then
                            detailList.Add(New KeyValuePair("jobId", jobId.ValueData))
                        End If
                        ' icLoc is set only when the accounting system supports sales
                        ' locations. It comes from the line when locations are tracked per
                        ' line, otherwise from the parent header, and is skipped when that
                        ' value is DBNull.
                        If acctXfc.CanSpecifySalesLocation(False) Then
                            If acctXfc.CanSpecifySalesOrderItemLocations Then
                                If Not (IsDBNull(line.Cells("SalesLoc").Value)) Then
                                    detailList.Add(New KeyValuePair("icLoc", line.Cells("SalesLoc").Value))
                                End If
                            Else
                                If Not (IsDBNull(line.ParentRow.Cells("SalesLoc").Value)) Then
                                    detailList.Add(New KeyValuePair("icLoc", line.ParentRow.Cells("SalesLoc").Value))
                                End If
                            End If
                        End If
                        ' Customer and ship date are read from the parent header row, so the
                        ' selected rows must be lines of band 1 or children of the selected
                        ' header.
                        detailList.Add(New KeyValuePair("customer", line.ParentRow.Cells("Customer").Value))
                        If Not (IsDBNull(line.Cells("Date").Value)) Then
                            detailList.Add(New KeyValuePair("soShipDt", line.Cells("Date").Value))
                        Else
                            detailList.Add(New KeyValuePair("soShipDt", SalesOrdersGrid.Selected.Rows(0).Cells("Date").Value))
                        End If
                        ' The first line with a given key is stored; later lines with that key
                        ' only take the merge branch above.
                        consolidatedLines.Add(key, detailList)
                    End If
                Next line

                Dim consolidatedLine As ArrayList
                ' Lines reach the form only after every selected line has been grouped.
                For Each consolidatedLine In consolidatedLines.Values
                    theObject.AddDetailLine(consolidatedLine)
                Next

                Me.Cursor = Cursors.Default
            Else
                Exit Sub
            End If
        Else
            ' Batch path: several headers are selected. Each accepted order gets its own saved
            ' work order, and any error stops the loop.
            Me.Cursor = Cursors.WaitCursor

            Dim hadError As Boolean = False
            Dim linesProcessed As Integer = 0

            ' Headers that fail CheckWOAllowed show their message and are skipped; they are
            ' not counted.
            For Each gridRow As Infragistics.Win.UltraWinGrid.UltraGridRow In SalesOrdersGrid.Selected.Rows
                If CheckWOAllowed(gridRow) Then
                    Dim newWO As DataRow
                    ' Both tables are cleared before each order, so after ProcessTable adds
                    ' the new header it is Rows(0) and the line numbering starts fresh.
                    MiSourceComponent2.DS.Tables("MIWOD").Clear()
                    MiSourceComponent2.DS.Tables("MIWOH").Clear()

                    ' Add a single new linked WO for this sales order
                    MiSourceComponent2.ProcessTable("MIWOH", 0, True, False, Nothing)

                    ' The new header row created by ProcessTable, then filled with location,
                    ' optional job, a description naming the order and the order reference.
                    newWO = MiSourceComponent2.DS.Tables("MIWOH").Rows(0)
                    With newWO
                        .BeginEdit()
                        .Item("locId") = locId.ValueData
                        If jobId.ValueData.Trim.Length > 0 Then
                            .Item("jobId") = jobId.ValueData
                        End If
                        Dim InsertParms(0) As String
                        InsertParms(0) = CStr(gridRow.Cells("OrderRef").Value)

                        .Item("descr") = MIUtils.MessageReplace(rmCommon, "newLinkedWODescr", InsertParms)
                        .Item("oeOrdNo") = ConstructOeOrdNo(gridRow)
                        .EndEdit()
                    End With

                    ' The header is flushed before any line is built, and its wohId is read
                    ' afterwards, so the lines and the grid display get the number the flush
                    ' left in the row.
                    MiSourceComponent2.FlushDT("MIWOH", "locId", newWO)
                    ' A header error ends the whole batch; hadError later triggers
                    ' RejectChanges and suppresses the summary.
                    If MIShowErrors.CheckForErrors(MiSourceComponent2.ErrorTable, "", True, False, "") Then
                        hadError = True
                        Exit For
                    End If
                    ' Get system assigned WO heading id for newly created WO.
                    Dim wohId As String = newWO.Item("wohId")
                    ' Line numbers restart at 1 for each work order.
                    Dim wodId As Integer = 1 ' next available line number

                    ' Loop through passed in detail rows from grid.
                    For Each Detailrow As Infragistics.Win.UltraWinGrid.UltraGridRow In gridRow.ChildBands(0).Rows
                        If Not (IsDBNull(Detailrow.Cells("SBMItem").Value) OrElse IsDBNull(Detailrow.Cells("itemType").Value) OrElse IsDBNull(Detailrow.Cells("revId").Value)) AndAlso CStr(Detailrow.Cells("SBMItem").Value).Trim.Length > 0 AndAlso Detailrow.Cells("itemType").Value = gItemType.Task Then

                            Dim lineFound As Boolean = False

                            ' Allow qtys to accumulate into the first detail line when like items for singular SO are detailed on multiple SO detail lines
                            For Each row As DataRow In MiSourceComponent2.DS.Tables("MIWOD").Rows
                                If Not (refSpecificSOLine) AndAlso (row("partId") = Detailrow.Cells("SBMItem").Value) Then
                                    If (IsDBNull(Detailrow.Cells("Date").Value)) OrElse (Detailrow.Cells("Date").Value = row("realEndDt")) Then
                                        row("reqQty") += Detailrow.Cells("Qty").Value
                                        lineFound = True
                                        Exit For
                                    End If
                                End If
                            Next row

                            If lineFound Then
                                Continue For
                            End If
                            ' wohId and wodId are set before the row is added to MIWOD; the
                            ' remaining fields are filled inside BeginEdit/EndEdit.
                            Dim line As DataRow = MiSourceComponent2.DS.Tables("MIWOD").NewRow
                            line("wohId") = wohId
                            line("wodId") = wodId
                            MiSourceComponent2.DS.Tables("MIWOD").Rows.Add(line)

                            With line
                                .BeginEdit()
                                ' lineNbr takes the current counter, which is then incremented
                                ' for the next line.
                                .Item("lineNbr") = wodId
                                wodId += 1

                                ' Assign WO location to match SBM WO location.

                                .Item("locId") = locId.ValueData

                                ' Assign jobId to WO, if specified
                                If jobId.ValueData.Trim.Length > 0 Then
                                    .Item("jobId") = jobId.ValueData
                                End If
                                ' Drop realStartDt
                                .Item("realStartDt") = DBNull.Value

                                ' Set realEndDt to the date of this SO detail line, if passed in, otherwise to the sales order date.
                                If Not (IsDBNull(Detailrow.Cells("Date").Value)) Then
                                    .Item("realEndDt") = Detailrow.Cells("Date").Value
                                Else
                                    .Item("realEndDt") = gridRow.Cells("Date").Value
                                End If
                                ' Assign SBM part when WO detail line was actually created.

                                .Item("partId") = Detailrow.Cells("SBMItem").Value
                                .Item("bomRev") = Detailrow.Cells("revId").Value

                                ' Assign quantity needed.
                                .Item("reqQty") = Detailrow.Cells("Qty").Value

                                ' Assign SO Doc number to linked record.
                                .Item("oeOrdNo") = ConstructOeOrdNo(gridRow)
                                .Item("customer") = gridRow.Cells("Customer").Value

                                If Not (IsDBNull(Detailrow.Cells("Date").Value)) Then
                                    .Item("soShipDt") = Detailrow.Cells("Date").Value
                                Else
                                    .Item("soShipDt") = gridRow.Cells("Date").Value
                                End If

                                If refSpecificSOLine Then
                                    If Not IsDBNull(Detailrow.Cells("TxnLineId").Value) AndAlso Detailrow.Cells("TxnLineId").Value <> 0 Then
                                        .Item("oeOrdDtLn") = Detailrow.Cells("TxnLineId").Value
                                    Else
                                        .Item("oeOrdDtLn") = Detailrow.Cells("Line").Value
                                    End If
                                Else
                                    ' "Consolidated" mode
                                    ' Pass 0 for the SO Detail line to create the WO Detail line on          
                                    .Item("oeOrdDtLn") = 0
                                End If

                                ' The same sales location rule as the interactive path, except
                                ' the value is assigned even when it is DBNull.
                                If acctXfc.CanSpecifySalesLocation(False) Then
                                    If acctXfc.CanSpecifySalesOrderItemLocations Then
                                        .Item("icLoc") = Detailrow.Cells("SalesLoc").Value
                                    Else
                                        .Item("icLoc") = gridRow.Cells("SalesLoc").Value
                                    End If
                                End If

                                .EndEdit()

                                ' Flush and check for errors after every WO Detail line creation/edit.
                                MiSourceComponent2.FlushDT("MIWOD", "realEndDt", line) ' this allows the qty cell formula to calc and fill-in qn and qs

                                ' The line is flushed three times, keyed on realEndDt, partId
                                ' and bomRev in that order, with an error check after each. An
                                ' error sets hadError but the remaining flushes still run.
                                If MIShowErrors.CheckForErrors(MiSourceComponent2.ErrorTable, "", True, False, "") Then
                                    hadError = True
                                End If

                                ' The partId flush runs after the end date is in place and
                                ' before the revision flush.
                                MiSourceComponent2.FlushDT("MIWOD", "partId", line)
                                If MIShowErrors.CheckForErrors(MiSourceComponent2.ErrorTable, "", True, False, "") Then
                                    hadError = True
                                End If

                                ' The revision flush comes last, after date and part have been
                                ' processed.
                                MiSourceComponent2.FlushDT("MIWOD", "bomRev", line) ' this refreshes and calculates the item qty on the order
                                If MIShowErrors.CheckForErrors(MiSourceComponent2.ErrorTable, "", True, False, "") Then
                                    hadError = True
                                End If

                                ' The grid's WOLine cell is updated only while no error has
                                ' occurred, appending to any earlier entry with a comma.
                                If Not (hadError) Then
                                    If Not (IsDBNull(Detailrow.Cells("WOLine").Value)) AndAlso Detailrow.Cells("WOLine").Value.Length > 0 Then
                                        Detailrow.Cells("WOLine").Value &= ", " & wohId & "-" & (wodId - 1)
                                    Else
                                        Detailrow.Cells("WOLine").Value = wohId & "-" & (wodId - 1)
                                    End If
                                End If
                            End With
                        End If

                        ' An error on one line stops work on this order's remaining lines, and
                        ' the check after the loop ends the batch.
                        If hadError Then
                            Exit For
                        End If
                    Next Detailrow

                    If hadError Then
                        Exit For
                    End If

                    ' Saves this order's header and lines. Errors from the save end the batch
                    ' before the grid is updated.
                    MiSourceComponent2.Update()

                    If MIShowErrors.CheckForErrors(MiSourceComponent2.ErrorTable, "", True, False, "") Then
                        hadError = True
                        Exit For
                    End If

                    ' Accepting here means a later RejectChanges only undoes changes made
                    ' since this point, so the work orders already saved for earlier orders
                    ' stay as they are in the DataSet.
                    MiSourceComponent2.DS.AcceptChanges()

                    ' Update WO in child grid display.

                    If Not (IsDBNull(gridRow.Cells("SBMWO").Value) OrElse gridRow.Cells("SBMWO").Value.Length = 0) Then
                        ' Appends the new WO id after any ids already shown, separated by a
                        ' comma.
                        gridRow.Cells("SBMWO").Value &= ", " & wohId

                    Else
                        gridRow.Cells("SBMWO").Value = wohId
                    End If
                    ' Commits the edited cell to the bound SalesOrders row.
                    gridRow.Update()

                    ' Counts sales orders turned into work orders; this count goes into the
                    ' success message.
                    linesProcessed += 1
                End If
            Next gridRow
            Me.Cursor = Cursors.Default

            ' On error, pending changes in MiSourceComponent2's DataSet are rolled back and no
            ' summary appears; the error was already shown by CheckForErrors.
            If hadError Then
                MiSourceComponent2.DS.RejectChanges()
            Else
                Dim InsertParms(0) As String
                InsertParms(0) = linesProcessed.ToString
                MessageBox.Show(MIUtils.MessageReplace(rmCommon, "processedSOsSuccessfully", InsertParms), "", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End If
    End Sub

    Protected Sub btnCreateWOs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCreateWOs.Click
        CreateWOs()
    End Sub

    ''' <summary>
    ''' An empty job always passes. Otherwise the job is read by key into MiSourceComponent1's
    ''' MIJOBH table, and zero rows means an unknown job. SalesTransfer relies on that table
    ''' still holding the job row after this returns True.
    ''' </summary>
    Protected Overridable Function CheckValidJob() As Boolean
        If jobId.ValueData.Trim.Length > 0 Then
            ' Verify that passed in job is valid.
            Dim InsertParms(0) As String
            InsertParms(0) = CStr(jobId.ValueData)
            MiSourceComponent1.ReadOne("MIJOBH", InsertParms, False, 5)
            If MiSourceComponent1.DS.Tables("MIJOBH").Rows.Count = 0 Then
                MessageBox.Show(rmCommon.GetString("invalidJob"), "", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Creates one manufacturing order for exactly one selected sales order line. After
    ''' validating location, job and the line, it opens the MO form through reflection, fills
    ''' its header from the line and its parent, and records the new MO id in the in-memory grid
    ''' tables.
    ''' </summary>
    Protected Overridable Sub CreateMO()
        Dim validLocFilter As String

        If SalesOrdersGrid.Selected.Rows.Count = 0 Then
            MessageBox.Show(rmCommon.GetString("selectSORowfirst"), "", MessageBoxButtons.OK, MessageBoxIcon.Error)
        ElseIf Not (SalesOrdersGrid.Selected.Rows(0).Band.Index = 1) Then
            MessageBox.Show(rmCommon.GetString("needsDetailRowSelection"), "", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Else
            validLocFilter = "locId = '" & SanitizeFilter(CStr("" & locId.ValueData)) & "'"
            MiSourceComponent1.FindByRecSearch("MIDLOC", validLocFilter, gFindMode.firstAfterCurr, Nothing, Nothing, False, 5, True, False)
            If MiSourceComponent1.DS.Tables("MIDLOC").Rows.Count = 0 Then
                MessageBox.Show(rmCommon.GetString("invalidLocation"), "", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ElseIf CheckValidJob() Then
                ' Checks only the first selected line. The button is enabled only when a
                ' single line is selected.
                If CheckMOAllowed(SalesOrdersGrid.Selected.Rows(0)) Then
                    Me.Cursor = Cursors.WaitCursor

                    Dim asmControlBoss As System.Reflection.Assembly
                    Dim generalMOInfo As DataRow
                    Dim oeOrdParms(0) As String
                    Dim gridRow As Infragistics.Win.UltraWinGrid.UltraGridRow
                    Dim amparr() As DataRow

                    ' Load form object into control boss and show the form
                    asmControlBoss = System.Reflection.Assembly.Load("MITableMaintenance")

                    Dim args0 As [Object]()
                    args0 = New [Object]() {""}
                    Dim args() As [Object]
                    ' The MO form's constructor takes four arguments: the same empty-string
                    ' argument array as the WO form, then three Nothing values.
                    args = New [Object]() {args0, Nothing, Nothing, Nothing}
                    Dim theType As System.Type = asmControlBoss.[GetType]("GallaLio.MIMODetails")
                    Dim theObject As [Object] = Activator.CreateInstance(theType, args)
                    AddEventHandlerViaReflection(theType, theObject, "FormClosed", "MIMODetails_FormClosed")
                    theObject.Show()

                    generalMOInfo = theObject.ds.tables("MIMOH").rows(0)
                    ' The location on the MO header is the Location No. field, matching the
                    ' work order paths.
                    generalMOInfo.Item("locId") = locId.ValueData
                    ' set location to be the same as the location the recipe is produced

                    If jobId.ValueData.Trim.Length > 0 Then
                        ' if job is specified, then set job.
                        generalMOInfo.Item("jobId") = jobId.ValueData
                    End If
                    gridRow = SalesOrdersGrid.Selected.Rows(0)
                    oeOrdParms(0) = CStr(SalesOrdersGrid.Selected.Rows(0).Cells("OrderRef").Value)
                    generalMOInfo.Item("descr") = MIUtils.MessageReplace(rmCommon, "newLinkedWODescr", oeOrdParms)
                    ' set description of MO
                    If refSpecificSOLine Then
                        If Not IsDBNull(gridRow.Cells("TxnLineId").Value) AndAlso gridRow.Cells("TxnLineId").Value <> 0 Then
                            generalMOInfo.Item("oeOrdDtLn") = SalesOrdersGrid.Selected.Rows(0).Cells("TxnLineId").Value
                        Else
                            generalMOInfo.Item("oeOrdDtLn") = SalesOrdersGrid.Selected.Rows(0).Cells("Line").Value
                        End If
                    Else
                        generalMOInfo.Item("oeOrdDtLn") = 0 ' not very meaningful for MO
                    End If
                    generalMOInfo.Item("oeOrdNo") = ConstructOeOrdNo(SalesOrdersGrid.Selected.Rows(0))
                    ' Processes pending window messages between field assignments, so the form
                    ' that was just shown can handle its own events in between.
                    Application.DoEvents()
                    ' Same sales location rule as for work orders, skipping DBNull values.
                    If acctXfc.CanSpecifySalesLocation(False) Then
                        If acctXfc.CanSpecifySalesOrderItemLocations Then
                            If Not (IsDBNull(gridRow.Cells("SalesLoc").Value)) Then
                                generalMOInfo.Item("icLoc") = gridRow.Cells("SalesLoc").Value
                            End If
                        Else
                            If Not (IsDBNull(gridRow.ParentRow.Cells("SalesLoc").Value)) Then
                                generalMOInfo.Item("icLoc") = gridRow.ParentRow.Cells("SalesLoc").Value
                            End If
                        End If
                    End If
                    Application.DoEvents()
                    generalMOInfo.Item("customer") = gridRow.ParentRow.Cells("Customer").Value

                    Application.DoEvents()
                    ' The ship date and end date come from the line's date, or from the parent
                    ' order's date when the line has none.
                    If Not (IsDBNull(gridRow.Cells("Date").Value)) Then
                        generalMOInfo.Item("soShipDt") = gridRow.Cells("Date").Value
                    Else
                        generalMOInfo.Item("soShipDt") = gridRow.ParentRow.Cells("Date").Value
                    End If
                    Application.DoEvents()
                    generalMOInfo.Item("buildItem") = gridRow.Cells("SBMItem").Value
                    Application.DoEvents()
                    ' The line's full Qty becomes the order quantity.
                    generalMOInfo.Item("ordQty") = gridRow.Cells("Qty").Value

                    generalMOInfo = theObject.ds.tables("MIMOH").rows(0)
                    Application.DoEvents()
                    generalMOInfo.Item("ordDt") = Date.Today
                    Application.DoEvents()
                    If Not (IsDBNull(gridRow.Cells("Date").Value)) Then
                        generalMOInfo.Item("endDt") = gridRow.Cells("Date").Value
                    Else
                        generalMOInfo.Item("endDt") = gridRow.ParentRow.Cells("Date").Value
                    End If
                    Application.DoEvents()

                    ' Called after ordDt and endDt are set, so the form works from both dates.
                    theObject.UpdateStartDate()

                    ' Finds the header row by OrderRef text in the filter expression. If it is
                    ' found, the MO id from the form's header row at this moment is written to
                    ' its SBMMO, and in line-linked mode also to the matching SODetails row.
                    amparr = myDS.Tables("SalesOrders").Select("OrderRef = '" & SanitizeFilter(CStr(SalesOrdersGrid.Selected.Rows(0).Cells("OrderRef").Value)) & "'")

                    If Not amparr Is Nothing AndAlso amparr.Length > 0 Then
                        amparr(0).Item("SBMMO") = generalMOInfo.Item("mohId")
                        If refSpecificSOLine Then
                            ' The line match uses OrderRef and Line, so it only applies in
                            ' line-linked mode, where a line number identifies the line.
                            amparr = myDS.Tables("SODetails").Select("OrderRef = '" & SanitizeFilter(CStr(SalesOrdersGrid.Selected.Rows(0).Cells("OrderRef").Value)) & "' AND Line = " & SalesOrdersGrid.Selected.Rows(0).Cells("Line").Value)
                            If Not amparr Is Nothing AndAlso amparr.Length > 0 Then
                                amparr(0).Item("SBMMO") = generalMOInfo.Item("mohId")
                            End If
                        End If

                        ' Accept change - mark changes for both row collections as committed.
                        myDS.AcceptChanges()
                    End If

                    ' The MO is not saved here; saving is left to the user in the open form.
                    Me.Cursor = Cursors.Default
                Else
                    Exit Sub
                End If
            End If
        End If
    End Sub

    Protected Sub btnCreateMO_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCreateMO.Click
        CreateMO()
    End Sub

    ''' <summary>
    ''' Posts a stock transfer to sales, or a return when reverse is True, for each distinct
    ''' sales order among the selected rows. Each order is confirmed, its lines are loaded into
    ''' ProcTbl0, MIXCHK is posted, and RangeTransfer is raised. The location, job, accounting
    ''' log-on and selection are checked once before the loop.
    ''' </summary>
    Protected Overridable Sub SalesTransfer(ByVal reverse As Boolean)
        Dim jobNo As String = Nothing
        Dim jobName As String = Nothing
        Dim InsertParms(0) As String
        InsertParms(0) = CStr(locId.ValueData)

        ' Reads the location by key. This check happens before the selection is looked at, so
        ' an empty location is reported first.
        MiSourceComponent1.ReadOne("MIDLOC", InsertParms, False, 5)

        If MiSourceComponent1.DS.Tables("MIDLOC").Rows.Count = 0 Then
            MessageBox.Show(rmCommon.GetString("invalidLocation"), "", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        If Not CheckValidJob() Then Exit Sub

        ' The job row comes from CheckValidJob's read into MiSourceComponent1. jobNo stays
        ' Nothing when no job is entered, which later leaves the job fields unset.
        If jobId.ValueData.Trim.Length > 0 Then
            jobNo = MiSourceComponent1.DS.Tables("MIJOBH").Rows(0).Item("jobId")
            jobName = MiSourceComponent1.DS.Tables("MIJOBH").Rows(0).Item("jobName") ' default job description
        End If

        ' When log-on fails the method just returns; LogOn does the user-facing reporting.
        If Not (acctXfc.LogOn(False, False)) Then
            Exit Sub
        End If

        ' The selection is checked only after log-on.
        If SalesOrdersGrid.Selected.Rows.Count = 0 Then
            MessageBox.Show(rmCommon.GetString("selectSORowfirst"), "", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        Dim soid As String
        Dim reason As String
        Dim response As DialogResult
        Dim rptTitle As String
        Dim titleparms(0) As String

        For Each gr As Infragistics.Win.UltraWinGrid.UltraGridRow In SalesOrdersGrid.Selected.Rows.Cast(Of Infragistics.Win.UltraWinGrid.UltraGridRow)().Distinct(New UltraGridRowComparer({"OrderRef", "TxnId", "TxnType"}))
            Dim orderRef As String = CStr(gr.Cells("OrderRef").Value)
            soid = orderRef
            ' A header row transfers the whole order; a line row transfers only the selected
            ' lines of that order, each with its own confirmation wording.
            If gr.Band.Index = 0 Then
                If reverse Then
                    reason = MIUtils.MessageReplace(rmCommon, "confirmReturnFromSO", New String() {orderRef})
                Else
                    reason = MIUtils.MessageReplace(rmCommon, "confirmTransferToSO", New String() {orderRef})
                End If
            Else
                If reverse Then
                    reason = MIUtils.MessageReplace(rmCommon, "confirmReturnSelectedFromSO", New String() {orderRef})
                Else
                    reason = MIUtils.MessageReplace(rmCommon, "confirmTransferSelectedToSO", New String() {orderRef})
                End If
            End If

            ' Yes continues with this order, No skips to the next, and Cancel stops all orders
            ' still unprocessed.
            response = MessageBox.Show(reason, "", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)

            If response = Windows.Forms.DialogResult.No Then
                ' skip the current row and continue with next row
                Continue For
            ElseIf response = Windows.Forms.DialogResult.Cancel Then
                Exit For
            End If

            ' The id sent to the post is OrderRef, then "|TxnId" and "|TxnType" when they are
            ' non-blank. Order 1001 with TxnId ABC and a blank type gives "1001|ABC".
            If Not IsDBNull(gr.Cells("TxnId").Value) AndAlso CStr(gr.Cells("TxnId").Value).Trim.Length > 0 Then
                soid &= "|" & gr.Cells("TxnId").Value
            End If

            If Not IsDBNull(gr.Cells("TxnType").Value) AndAlso Not String.IsNullOrWhiteSpace(CStr(gr.Cells("TxnType").Value)) Then
                soid &= "|" & gr.Cells("TxnType").Value
            End If

            ' The shared MIXCHK row in MiSourceComponent3 is refilled for every order:
            ' location, composite order id, direction and optional job. The mode set here is
            ' replaced just before posting.
            With MiSourceComponent3.DS.Tables("MIXCHK").Rows(0)
                .Item("mode") = gMIXCHKMode.singleGL
                .Item("type") = gTransTypes.salesOrder
                .Item("locId") = locId.ValueData
                .Item("xvarSOId") = soid
                .Item("inverseDir") = reverse
                If Not (jobNo Is Nothing) Then
                    .Item("jobId") = jobNo
                End If
            End With

            ' With stConfirmSw set, a second prompt names the report title. Its default button
            ' is Cancel, and it answers the same way as the first prompt.
            With MIConfigManager.Options
                If reverse Then
                    rptTitle = System.String.Format("{0} {1}", rmCommon.GetString("returnPerSo"), orderRef)
                Else
                    rptTitle = System.String.Format("{0} {1}", rmCommon.GetString("transferPerSo"), orderRef)
                End If

                titleparms(0) = rptTitle
                If .Item("stConfirmSw") Then
                    response = MessageBox.Show(MIUtils.MessageReplace(rmCommon, "ConfirmTransfer", titleparms), Me.Text, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button3)
                    If response = Windows.Forms.DialogResult.No Then
                        Continue For
                    ElseIf response = Windows.Forms.DialogResult.Cancel Then
                        Exit For
                    End If
                End If
            End With

            ' The transfer button stays disabled while orders post. It is restored from the
            ' permission after the loop ends, including when it is left early.
            btnTransferOrder.Enabled = False

            ' Entry numbers restart at 1 for each order, which stays unique because
            ' BuildSalesProcTable clears the table first.
            Dim cnt As Integer = 1
            Dim noTransferNoBackorders As String = Nothing
            BuildSalesProcTable(MiSourceComponent3.DS)

            ' For a header every line is loaded. For line selections only the selected rows of
            ' this order are loaded, because the selection can span several orders.
            If gr.Band.Index = 0 Then
                For Each DetailRow As Infragistics.Win.UltraWinGrid.UltraGridRow In gr.ChildBands(0).Rows
                    Dim selRow As DataRow
                    selRow = MiSourceComponent3.DS.Tables("ProcTbl0").NewRow
                    selRow("entry") = cnt
                    cnt += 1
                    selRow("itemId") = DetailRow.Cells("SBMItem").Value
                    selRow("itemDescr") = DetailRow.Cells("SBMItemDesc").Value
                    selRow("itemTrack") = DetailRow.Cells("itemTrack").Value
                    selRow("sales") = DetailRow.Cells("Item").Value
                    selRow("qty") = ComputeTransferQty(DetailRow, reverse, noTransferNoBackorders)

                    ' A line's own sales location wins when it is non-blank; otherwise the
                    ' parent order's location is used.
                    If Not IsDBNull(DetailRow.Cells("SalesLoc").Value) AndAlso DetailRow.Cells("SalesLoc").Value.Trim.Length > 0 Then
                        selRow.Item("salesLoc") = DetailRow.Cells("SalesLoc").Value
                    Else
                        selRow.Item("salesLoc") = DetailRow.ParentRow.Cells("SalesLoc").Value
                    End If

                    ' Add conditional attributes (deviations from standard sales tx)
                    If Not jobNo Is Nothing Then
                        selRow.Item("jobId") = jobNo
                        selRow.Item("jobName") = jobName
                    End If
                    ' The sales order line number lets the post tie each item back to its
                    ' line.
                    selRow.Item("xvarSOLn") = DetailRow.Cells("Line").Value
                    selRow.Item("locId") = locId.ValueData

                    MiSourceComponent3.DS.Tables("ProcTbl0").Rows.Add(selRow)
                Next
            Else
                ' Only get the rows for the correct SO in case the user is doing a transfer on detail rows from different SOs.
                For Each DetailRow As Infragistics.Win.UltraWinGrid.UltraGridRow In SalesOrdersGrid.Selected.Rows.Cast(Of Infragistics.Win.UltraWinGrid.UltraGridRow)().Where(Function(row) row.Cells("OrderRef").Value = orderRef)
                    Dim selRow As DataRow
                    selRow = MiSourceComponent3.DS.Tables("ProcTbl0").NewRow
                    selRow("entry") = cnt
                    cnt += 1
                    selRow("itemId") = DetailRow.Cells("SBMItem").Value
                    selRow("itemDescr") = DetailRow.Cells("SBMItemDesc").Value
                    selRow("itemTrack") = DetailRow.Cells("itemTrack").Value
                    selRow("sales") = DetailRow.Cells("Item").Value
                    selRow("qty") = ComputeTransferQty(DetailRow, reverse, noTransferNoBackorders)

                    If Not IsDBNull(DetailRow.Cells("SalesLoc").Value) AndAlso DetailRow.Cells("SalesLoc").Value.Trim.Length > 0 Then
                        selRow.Item("salesLoc") = DetailRow.Cells("SalesLoc").Value
                    Else
                        selRow.Item("salesLoc") = DetailRow.ParentRow.Cells("SalesLoc").Value
                    End If

                    ' Add conditional attributes (deviations from standard sales tx)
                    If Not jobNo Is Nothing Then
                        selRow.Item("jobId") = jobNo
                        selRow.Item("jobName") = jobName
                    End If
                    selRow.Item("xvarSOLn") = DetailRow.Cells("Line").Value
                    selRow.Item("locId") = locId.ValueData

                    ' Rows are added only after all fields are set, so the item-plus-entry key
                    ' is complete when the row enters the table.
                    MiSourceComponent3.DS.Tables("ProcTbl0").Rows.Add(selRow)
                Next
            End If

            ' Setup processing flags
            With MiSourceComponent3.DS.Tables("MIXCHK").Rows(0)
                ' Switches the row to a single-item sales transfer immediately before posting,
                ' replacing the singleGL mode set earlier in the loop.
                .Item("dbMode") = gMIXCHKDBMode.singleItem
                .Item("mode") = gMIXCHKMode.salesTransfer
            End With

            ' Post
            MiSourceComponent3.ProcessTable("MIXCHK", 0, True, False, Nothing)

            ' A posting error stops all remaining orders and skips RangeTransfer for this one.
            If MIShowErrors.CheckForErrors(MiSourceComponent3.ErrorTable, Me.Text, True, False, "") Then
                Exit For
            Else
                ' The title passed with the event is the control's resource name, not the
                ' per-order rptTitle built above.
                RaiseEvent RangeTransfer(MiSourceComponent3, reverse, rmCommon.GetString("MIProcessSalesOrders.name"), soid, noTransferNoBackorders)
            End If
        Next

        ' Re-evaluates the permission rather than restoring the earlier state, since the
        ' button was disabled during the loop.
        btnTransferOrder.Enabled = MIPermissions.CheckPermission(gSecurityOptions.stEnableTransfers, False)
    End Sub

    ''' <summary>
    ''' Leaving the From Location combo reloads the list at once, passing True to GetFirst.
    ''' </summary>
    Private Sub cmbFromLocation_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbFromLocation.Validated
        GetFirst(True)
    End Sub

    Private Sub cmbFromLocation_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbFromLocation.ValueChanged
        btnFind.Enabled = True
    End Sub

    ''' <summary>
    ''' Empty hook, called only after a non-empty location has been found in MIDLOC.
    ''' </summary>
    Protected Overridable Sub locIdChanged()
    End Sub

    ''' <summary>
    ''' Doubles single quotes so a value can sit inside a quoted filter literal: O'Neil becomes
    ''' O''Neil.
    ''' </summary>
    Protected Overridable Function SanitizeFilter(ByVal strRaw As String) As String
        Return strRaw.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Blank locations are not checked here; the button actions report them. An unknown
    ''' location shows a message and does not call locIdChanged.
    ''' </summary>
    Private Sub locId_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles locId.Validated
        If Not IsDBNull(locId.ValueData) AndAlso locId.ValueData.Trim.length <> 0 Then
            Dim validLocFilter As String = "locId = '" & SanitizeFilter(CStr("" & locId.ValueData)) & "'"
            MiSourceComponent1.FindByRecSearch("MIDLOC", validLocFilter, gFindMode.firstAfterCurr, Nothing, Nothing, False, 5, True, False)
            If MiSourceComponent1.DS.Tables("MIDLOC").Rows.Count = 0 Then
                MessageBox.Show(rmCommon.GetString("invalidLocation"), "", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
            locIdChanged()
        End If
    End Sub

    ''' <summary>
    ''' Toggling either filter checkbox enables Retrieve but does not reload by itself.
    ''' </summary>
    Private Sub chkExcludeProcessed_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkExcludeProcessed.Validated, chkFGOnly.Validated
        btnFind.Enabled = True
    End Sub

    ''' <summary>
    ''' Any non-empty job number opens the MINewJob dialog for that number; Using disposes the
    ''' dialog when it closes.
    ''' </summary>
    Private Sub jobId_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles jobId.Validated
        If Not IsDBNull(jobId.ValueData) AndAlso jobId.ValueData.Length > 0 Then
            Using newJob As New MINewJob(jobId.ValueData)
                newJob.ShowDialog()
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Clicking a cell that is not being edited first deselects every row, so the clicked row's
    ''' Selected is False before the toggle and the row always ends up selected on its own.
    ''' </summary>
    Private Sub SalesOrdersGrid_ClickCell(sender As Object, e As Infragistics.Win.UltraWinGrid.ClickCellEventArgs) Handles SalesOrdersGrid.ClickCell
        If Not (e.Cell.IsInEditMode) Then
            ' Clicking a cell leaves only its row selected
            Dim gr As Infragistics.Win.UltraWinGrid.UltraGridRow
            For Each gr In SalesOrdersGrid.Selected.Rows
                gr.Selected = False
            Next
            e.Cell.Row.Selected = Not (e.Cell.Row.Selected)
        End If
    End Sub

    ''' <summary>
    ''' Recomputes the action buttons from permissions on every selection change. A header
    ''' selection disables the MO button, and the transfer buttons need exactly one header. A
    ''' line selection enables the MO button only for exactly one line. Nothing changes before
    ''' the grid has a data source.
    ''' </summary>
    Private Sub SalesOrdersGrid_AfterSelectChange(sender As Object, e As Infragistics.Win.UltraWinGrid.AfterSelectChangeEventArgs) Handles SalesOrdersGrid.AfterSelectChange
        If Not (SalesOrdersGrid.DataSource Is Nothing) Then
            Dim canCreateWOs As Boolean = MIPermissions.CheckPermission(gSecurityOptions.stExpandWo, False)
            Dim canCreateMO As Boolean = MIPermissions.CheckPermission(gSecurityOptions.stAssyMO, False)
            Dim canTransfer As Boolean = MIPermissions.CheckPermission(gSecurityOptions.stEnableTransfers, False)
            ' When the change is reported as a cell selection, only a header-band first row
            ' updates the buttons, without the one-row limit on transfers.
            If (e.Type Is GetType(Infragistics.Win.UltraWinGrid.UltraGridCell)) Then
                If SalesOrdersGrid.Selected.Rows.Count > 0 Then
                    If SalesOrdersGrid.Selected.Rows(0).Band.Index = 0 Then
                        btnCreateWOs.Enabled = canCreateWOs
                        btnCreateMO.Enabled = False
                        btnTransferOrder.Enabled = canTransfer
                        btnReturnOrder.Enabled = canTransfer
                    End If
                End If
            ElseIf (e.Type Is GetType(Infragistics.Win.UltraWinGrid.UltraGridRow)) Then
                If SalesOrdersGrid.Selected.Rows.Count > 0 Then
                    If SalesOrdersGrid.Selected.Rows(0).Band.Index = 0 Then
                        btnCreateWOs.Enabled = canCreateWOs
                        btnCreateMO.Enabled = False
                        btnTransferOrder.Enabled = canTransfer AndAlso SalesOrdersGrid.Selected.Rows.Count = 1
                        btnReturnOrder.Enabled = canTransfer AndAlso SalesOrdersGrid.Selected.Rows.Count = 1
                    Else ' detail band row selection 
                        btnCreateWOs.Enabled = canCreateWOs
                        btnCreateMO.Enabled = canCreateMO AndAlso SalesOrdersGrid.Selected.Rows.Count = 1
                        btnTransferOrder.Enabled = canTransfer
                        btnReturnOrder.Enabled = canTransfer
                    End If
                End If
            End If
        End If
    End Sub

End Class
