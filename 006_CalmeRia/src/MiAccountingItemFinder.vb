Imports Infragistics.Win.UltraWinGrid
Imports IxviLor.Client
Imports System.Data.Common
Imports System.Collections.Generic
Imports System.Text

''' <summary>
''' A dialog that shows accounting-package items in inventoryGrid through salesItemTable. Either one
''' row is returned to the caller through the selected* fields with DialogResult OK, or the selected
''' rows are written as new MIITEM records through the source component. The overridable members
''' (GetFirst, CanReadBOMs, CreateBOM, GetInactiveAssemblyItemParts) are hooks whose base versions
''' do nothing, return False or return an empty list.
''' </summary>
Public Class MIAccountingItemFinder
    ' Override this for the import and finder classes to select items into NetSuite or other accounting packages

    Public Enum AccountingItemTypes
        ''' <summary>
        ''' The ordinal order matters: AccountingItemTypeNames is indexed by these values, so
        ''' inventoryItem=0, inventoryAssembly=1, nonInventoryItem=2.
        ''' </summary>
        inventoryItem
        inventoryAssembly
        nonInventoryItem
    End Enum

    ' 0 = Inventory Items Only for StartList Source component
    ' 1 = Inventory items and assemblies, selected manually or en masse
    '     Raised columns: As assembly
    ' 2 = A single item can be selected (obsolete)
    Protected fmode As Integer
    ' Code to save as the selected item.
    Public selectedItemId As String
    ' Name to save as the selected description.
    Public selectedItemDesc As String
    ' Type to save as selected itemtype. 
    Public selectedItemType As String
    ''' <summary>
    ''' Per-package resource strings, taken from the accounting interface; it stays Nothing when no
    ''' interface is created.
    ''' </summary>
    Protected rmLocal As System.Resources.ResourceManager
    ''' <summary>
    ''' Shared resource strings, loaded from this assembly using the current culture's language.
    ''' </summary>
    Protected rmCommon As System.Resources.ResourceManager
    ''' <summary>
    ''' Connection to the accounting package. Load closes the form at once when this is Nothing.
    ''' </summary>
    Protected acctXfc As MIAccountingInterface
    ''' <summary>
    ''' The MIITEM.itemId field mask. Import checks each item name against it with FitsMask.
    ''' </summary>
    Protected itemMask As String
    ''' <summary>
    ''' Derived from itemMask with MaxMaskChars. It is shown as the limit in the "too long"
    ''' messages.
    ''' </summary>
    Protected maxItemIdLen As Integer ' maximum number of characters for itemID
    ''' <summary>
    ''' Built in Load for MIITEM. It serves both as the existence lookup (ReadOne) and as the table
    ''' new items are added to and saved from (Update).
    ''' </summary>
    Protected source As MISourceComponent.MISourceComponent   ' This is used to read the external items.
    ''' <summary>
    ''' Counts successful saves during one import. It is reset at the start of ImportSelectedItems
    ''' and reported in the summary message.
    ''' </summary>
    Protected importedItems As Integer
    ''' <summary>
    ''' Reset with importedItems and reported as the second value of the item-and-BOM summary
    ''' message.
    ''' </summary>
    Protected importedBOMs As Integer
    ''' <summary>
    ''' Reset at the start of each import alongside the other counters.
    ''' </summary>
    Protected newItemsImported As Integer
    ''' <summary>
    ''' The grid's data source. Its columns are fixed in the mode constructor, and derived loaders
    ''' are expected to fill its rows.
    ''' </summary>
    Protected salesItemTable As DataTable
    ''' <summary>
    ''' A starting value only; the mode constructor replaces it with the configured page size. In
    ''' mode 1 it caps how many grid rows can be selected.
    ''' </summary>
    Protected MAX_RETURNED As Integer = 25  ' Also in MIInstaller.MIDefaults
    ''' <summary>
    ''' Display names indexed by AccountingItemTypes. For example, index 2 (nonInventoryItem) gives
    ''' "Non-inventory Item", which import compares against the row's TYPE cell.
    ''' </summary>
    Public AccountingItemTypeNames As Object() = {"Inventory Item", _
                               "Inventory Assembly", _
                               "Non-inventory Item"}

    ''' <summary>
    ''' mode is stored in fmode and decides both the table schema and the grid's selection rules, so
    ''' it must be known before Load runs.
    ''' </summary>
    Public Sub New(ByVal mode As Integer)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Page size
        MAX_RETURNED = IxviLor.ClientGlobals.MIConfigManager.GetPageSize(True)

        ' Add any initialization after the InitializeComponent() call.
        Me.fmode = mode
        ' This may return Nothing. The form still builds, but Load closes it.
        Me.acctXfc = MIAccountingInterface.CreateAccountingInterface()
        If Not acctXfc Is Nothing Then
            Me.rmLocal = acctXfc.rmLocal
        End If
        ' The resource base name is the assembly name plus ".Res" plus the upper-cased
        ' three-letter language code. For example, an assembly "X" under an English culture gives
        ' "X.ResENG".
        Dim Assembly As Reflection.Assembly = Me.GetType().Assembly
        Dim ThreeLetterISOLanguage As String = Application.CurrentCulture.ThreeLetterISOLanguageName.ToUpper()
        rmCommon = New System.Resources.ResourceManager(Assembly.GetName().Name & ".Res" & ThreeLetterISOLanguage, Assembly)

        ' The schema here must match the column keys that Load, InitializeRow and
        ' ImportSelectedItems read by name.
        salesItemTable = New DataTable("SalesInventory")

        salesItemTable.Columns.Add("Name", GetType(String))
        salesItemTable.Columns.Add("FullName", GetType(String))
        salesItemTable.Columns.Add("DispFullName", GetType(String))
        salesItemTable.Columns.Add("GroupName", GetType(String))
        salesItemTable.Columns.Add("Descr", GetType(String))
        ' An empty default keeps import's Descr.Length call from meeting a null on rows added
        ' without a description.
        salesItemTable.Columns("Descr").DefaultValue = ""
        salesItemTable.Columns.Add("StockUOfM", GetType(String))
        salesItemTable.Columns("StockUOfM").DefaultValue = ""
        salesItemTable.Columns.Add("Type", GetType(String))
        If Me.fmode = ItemFinderMode.Import Then
            ' Only mode 1 gets this column. It is also the one grid column that Load leaves
            ' editable.
            salesItemTable.Columns.Add("AsAssembly", GetType(Boolean)).DefaultValue = False
        End If
        ' A default of 0 lets InitializeRow's CInt on track work for rows that never set it.
        salesItemTable.Columns.Add("track", GetType(Integer)).DefaultValue = 0
        ' Rows default to active, so import marks them as active items unless the loader says
        ' otherwise.
        salesItemTable.Columns.Add("Active", GetType(Boolean)).DefaultValue = True
        salesItemTable.Columns.Add("OnHand", GetType(Decimal)).DefaultValue = 0
        salesItemTable.Columns.Add("ReorderPoint", GetType(Decimal)).DefaultValue = 0
        ' Cost and Price default to 0. Import treats 0 as "no value" when it picks itemCost.
        salesItemTable.Columns.Add("Cost", GetType(Decimal)).DefaultValue = 0
        salesItemTable.Columns.Add("Price", GetType(Decimal)).DefaultValue = 0

    End Sub

    ''' <summary>
    ''' No accounting interface, resource managers or item table are created here, so Load closes
    ''' this instance right away at runtime.
    ''' </summary>
    Public Sub New()
        'Consumers of errors will only need a default constructor for services so do not attempt to create acct interface
        ' Also for testing to run without the account interface to increase speed of testing.
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The order matters here. The interface must log on before the company name is read. The
    ''' source component must exist before GetFirst or import. The unbound friendlyTrack column is
    ''' added before DataSource is set.
    ''' </summary>
    Private Sub MIAccountingItemFinder_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Skipped in the designer, where no accounting connection or configuration is available.
        If Not DesignMode Then

            ' A form built with the parameterless constructor always ends here.
            If acctXfc Is Nothing Then
                ' Exit Sub is needed after Close, because the rest of Load would use acctXfc.
                Me.Close()
                Exit Sub
            End If
            ' On a failed logon, the interface's error table is shown and the dialog closes
            ' without loading any items.
            If Not acctXfc.LogOn(False) Then
                IxviLor.ClientGlobals.MIShowErrors.CheckForErrors(Me.acctXfc.errTable, "", True)
                Me.Close()
                Exit Sub
            End If

            'Use gbljust for the location based solutions or quickbooks online, multiline gloc is a plus feature for Simply only in Sage Intacct.
            Me.cmbFromLocation.Visible = acctXfc.CanSpecifySalesLocation()
            ' The label follows the combo so both are shown or hidden together.
            Me.lblSalesLoc.Visible = Me.cmbFromLocation.Visible
            ' The company we are working with.
            Me.companyName.Text = Me.acctXfc.companyFileName

            ' Ok, get something to work with.
            Me.itemMask = IxviLor.TblDefManager.MITblDefManager.GetFieldMask("MIITEM", "itemId")
            ' itemMask must be read first, because this length comes from it.
            Me.maxItemIdLen = IxviLor.Globals.MIGlobalUtils.MaxMaskChars(Me.itemMask)
            ' A private component, separate from the designer ones. Import reads into it and
            ' writes through it.
            source = New MISourceComponent.MISourceComponent()
            Dim myStruct1 As New MISourceComponent.MyStructureClass

            ' For each table in the list, look at their keys and readability and sort order.
            myStruct1.TableName = "MIITEM"
            ' Page size 1 fits the one-key ReadOne lookups done during import.
            myStruct1.IsReadOnly = True
            myStruct1.PageSize = 1
            ' An empty implicit list means no child tables are loaded with MIITEM.
            myStruct1.ImplicitList = ""
            Dim listCollection1 As New MISourceComponent.MyColClass
            listCollection1.Add(myStruct1)

            ' The list must be assigned before CreateDataSet so that the dataset gets an MIITEM
            ' table.
            source.ListCollection = listCollection1
            ' source.DS.Tables("MIITEM") is only available after this call, and import depends on
            ' it.
            source.CreateDataSet()
            ' When a sales location can be picked, loading is left to
            ' cmbFromLocation_ValueChanged, which calls GetFirst once a location is chosen.
            If Not acctXfc.CanSpecifySalesLocation Then
                ' The base GetFirst does nothing, so without an override the grid stays empty.
                GetFirst()
            End If

            ' The unbound column shows the track code as text. InitializeRow fills it, and its
            ' caption comes from the per-package resources.
            inventoryGrid.DisplayLayout.Bands(0).Columns.Add("friendlyTrack", rmLocal.GetString("colCaption.track"))

            ' Binding the grid raises InitializeRow for each row already in the table.
            inventoryGrid.DataSource = salesItemTable
            inventoryGrid.DisplayLayout.AutoFitStyle = AutoFitStyle.ResizeAllColumns
            ' Assume all columns are disabled except we code it to be otherwise.
            Dim col1 As UltraGridColumn
            ' Every column except AsAssembly, including friendlyTrack, becomes read-only and is
            ' skipped by Tab, so the assembly flag is the only thing a user can edit.
            For Each col1 In inventoryGrid.DisplayLayout.Bands(0).Columns
                If col1.Key <> "AsAssembly" Then
                    col1.CellActivation = Activation.NoEdit
                    col1.TabStop = False
                End If
            Next
            inventoryGrid.DisplayLayout.Bands(0).Columns("GroupName").Hidden = True
            inventoryGrid.DisplayLayout.Bands(0).Columns("FullName").Hidden = True
            ' Users see the display form of the full name. The raw FullName column stays hidden
            ' but is what DoSelect and import read.
            inventoryGrid.DisplayLayout.Bands(0).Columns("DispFullName").Header.Caption = rmCommon.GetString("colCaption.fullName")
            inventoryGrid.DisplayLayout.Bands(0).Columns("Descr").Header.Caption = rmCommon.GetString("colCaption.descr")
            inventoryGrid.DisplayLayout.Bands(0).Columns("StockUOfM").Header.Caption = rmCommon.GetString("colCaption.stockUOfM")
            inventoryGrid.DisplayLayout.Bands(0).Columns("OnHand").Header.Caption = rmCommon.GetString("colCaption.onHand")
            inventoryGrid.DisplayLayout.Bands(0).Columns("ReorderPoint").Hidden = True
            inventoryGrid.DisplayLayout.Bands(0).Columns("track").Header.Caption = rmCommon.GetString("colCaption.track")
            If fmode = ItemFinderMode.Import Then
                inventoryGrid.DisplayLayout.Bands(0).Columns("AsAssembly").Header.Caption = rmCommon.GetString("colCaption.asAssembly")
                ' Mode 1 allows multi-row selection up to the configured page size.
                inventoryGrid.DisplayLayout.Bands(0).Override.SelectTypeRow = SelectType.Extended

                inventoryGrid.DisplayLayout.Bands(0).Override.MaxSelectedRows = MAX_RETURNED
            Else
                ' Any other mode allows one row only, which fits DoSelect's single-item result.
                inventoryGrid.DisplayLayout.Bands(0).Override.SelectTypeRow = SelectType.Single
                inventoryGrid.DisplayLayout.Bands(0).Override.MaxSelectedRows = 1
            End If
            Dim quantity As Boolean = False, formatStr, maskStr As String
            ' The quantity format key gives the input mask for OnHand. The quantity flag passed in
            ' is not used afterwards.
            IxviLor.ClientGlobals.MIUtils.GetNumericFormats("qdec", formatStr, maskStr, quantity, Nothing, 0)
            inventoryGrid.DisplayLayout.Bands(0).Columns("OnHand").MaskInput = maskStr
            inventoryGrid.DisplayLayout.Bands(0).Columns("OnHand").CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right

            Dim tempColumn As UltraGridColumn
            tempColumn = inventoryGrid.DisplayLayout.Bands(0).Columns("Cost")
            ' Cost and Price both use the money format key for their display format and input
            ' mask.
            IxviLor.ClientGlobals.MIUtils.GetNumericFormats("mdec", formatStr, maskStr, quantity, Nothing, 0)
            tempColumn.Format = formatStr
            tempColumn.MaskInput = maskStr
            tempColumn.CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right

            tempColumn = inventoryGrid.DisplayLayout.Bands(0).Columns("Price")
            IxviLor.ClientGlobals.MIUtils.GetNumericFormats("mdec", formatStr, maskStr, quantity, Nothing, 0)
            tempColumn.Format = formatStr
            tempColumn.MaskInput = maskStr
            tempColumn.CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right
            ' The Price column is captioned as the purchase price.
            tempColumn.Header.Caption = rmCommon.GetString("colCaption.PurchasePrice")
            ' The raw track code is hidden; friendlyTrack shows it as text instead.
            inventoryGrid.DisplayLayout.Bands(0).Columns("track").Hidden = True
            ' A header click sorts by one column at a time.
            inventoryGrid.DisplayLayout.Override.HeaderClickAction = HeaderClickAction.SortSingle

            ' Look for the first template item.
            Me.MiSourceComponent1.ReadOne("MIITEM", Nothing)
        End If

    End Sub
    ''' <summary>
    ''' Hook for filling salesItemTable. Load calls it, and the location combo calls it again on
    ''' each change.
    ''' </summary>
    Protected Overridable Sub GetFirst()

    End Sub
    ''' <summary>
    ''' Turns the active row into the selected* fields and closes with OK. With no active row, or
    ''' when a check fails, the dialog stays open.
    ''' </summary>
    Protected Overridable Sub DoSelect()

        If Not inventoryGrid.ActiveRow Is Nothing Then

            ' Save the relevant data
            Me.selectedItemId = CStr(inventoryGrid.ActiveRow.Cells("FullName").Value)
            ' Names that contain a single quote are refused with a warning, and the dialog stays
            ' open.
            If Me.selectedItemId.Contains("'") Then
                Dim completeErrorString As String
                Dim errorArray As String() = New String(1) {}
                errorArray(0) = Me.selectedItemId
                errorArray(1) = "'"
                completeErrorString = IxviLor.ClientGlobals.MIUtils.MessageReplace(rmCommon, "invalidItemNameBadChar", errorArray)
                MessageBox.Show(completeErrorString, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If

            ' selectedItemType is never set on this path.
            Me.selectedItemDesc = CStr(inventoryGrid.ActiveRow.Cells("Descr").Value)
            ' Now check the length of the cell
            Dim maxL As Integer = CInt(IxviLor.TblDefManager.MITblDefManager.GetFieldDef("MIITEM", "sales")("LENGTH"))
            If selectedItemId IsNot Nothing Then
                ' For example, with a length of 31, a 40-character full name gives the
                ' itemNameTooLong warning and the dialog stays open.
                If selectedItemId.Length > maxL Then
                    Dim errorArray As String() = New String(1) {}
                    errorArray(0) = Me.selectedItemId
                    errorArray(1) = maxL.ToString()
                    Dim tooLongMessage As String = IxviLor.ClientGlobals.MIUtils.MessageReplace(rmLocal, "itemNameTooLong", errorArray)
                    MessageBox.Show(tooLongMessage, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                End If
            End If

            ' Setting DialogResult before Close lets the caller tell a selection apart from
            ' Cancel.
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        End If

    End Sub
    Private Sub btnSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelect.Click
        DoSelect()

    End Sub

    Private Sub btnSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectAll.Click
        ' All grid rows are added to the selection. In mode 1 the MaxSelectedRows cap set in Load
        ' still applies.
        inventoryGrid.Selected.Rows.AddRange(CType(inventoryGrid.Rows.All, UltraGridRow()))

    End Sub
    ''' <summary>
    ''' Set by MouseUp, and read by DoubleClick to find out which part of the grid was clicked.
    ''' </summary>
    Private mouseUpUIElement As Infragistics.Win.UIElement
    ''' <summary>
    ''' In mode 1 a double-click does nothing, because that mode selects many rows and imports them
    ''' instead.
    ''' </summary>
    Private Sub inventoryGrid_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles inventoryGrid.DoubleClick
        If Me.fmode = ItemFinderMode.Import Then
            ' Do nothing
        Else
            ' for inventory item or work order, check for mouse click.
            If mouseUpUIElement Is Nothing Then
                ' Do nothing
            Else
                'Check what was double clicked on
                If mouseUpUIElement.GetContext(GetType(Infragistics.Win.UltraWinGrid.UltraGridCell)) IsNot Nothing OrElse mouseUpUIElement.GetContext(GetType(Infragistics.Win.UltraWinGrid.UltraGridRow)) IsNot Nothing Then
                    ' Only a double-click on a cell or row selects. Headers, scrollbars and empty
                    ' space are ignored.
                    DoSelect()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Import runs only from this button. Select uses DoSelect instead.
    ''' </summary>
    Private Sub btnImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImport.Click
        ImportSelectedItems()

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' This sets the same result as the button's designer DialogResult, and it also closes
        ' explicitly.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' When False, import never offers to create BOMs, so CreateBOM is never called.
    ''' </summary>
    Protected Overridable Function CanReadBOMs() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' In the first pass, each selected row is checked and saved as a new MIITEM record. In the
    ''' second pass, BOMs are offered for assembly rows not recorded in po. abortAll really means
    ''' "stop asking". After the user answers Yes to askAlwaysContinueImport, later problem rows are
    ''' skipped silently and never stop the loop.
    ''' </summary>
    Protected Overridable Sub ImportSelectedItems()
        Dim abortAll As Boolean = False
        ' Without this permission the method does nothing at all and the dialog stays open.
        If IxviLor.ClientGlobals.MIPermissions.CheckPermission(5) Then
            'If I use a NS purchase Custom Item Type then I need to change these custom item type checks. 
            'assembly item cpn you cannot get the BOM for purchase 
            'but the other built in NS items like inventory we can 
            'if an item in the grid is at least one assembly item and has subitems. Then we can create a BOM record. 
            Dim keepGoing As Boolean
            ' A one-element argument array, reused for the item-exists message.
            Dim msgArgs(0) As String
            ' With nothing selected the user is told and the dialog stays open.
            If Me.inventoryGrid.Selected.Rows.Count = 0 Then

                MessageBox.Show(rmCommon.GetString("selectItemRowFirst"), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            Else
                ' The status window is disposed at the end of the Using block. This includes an
                ' early Exit Sub during BOM creation.
                Using stat As New MIConnectStatus
                    ' Ok, open up the IxviLor items table.
                    stat.Show()
                    ' dt and source.DS.Tables("MIITEM") are the same table. ReadOne lookups and
                    ' new rows both go through it.
                    Dim dt As DataTable = source.DS.Tables("MIITEM")
                    ' The counters are reset on every import, so the summary reports this run
                    ' only.
                    Me.importedItems = 0
                    Me.importedBOMs = 0
                    Me.newItemsImported = 0

                    ' quantLoop starts at 1, so the first counted row already shows progress.
                    Dim quantLoop As Integer = 1, i As Integer, row As UltraGridRow
                    Dim itemStr, faStr As String, dRow As DataRow, maxLen As Integer
                    Dim status As String

                    ' The same sales-field length limit as in DoSelect, applied here to each row's
                    ' full name.
                    maxLen = CInt(IxviLor.TblDefManager.MITblDefManager.GetFieldDef("MIITEM", "sales")("LENGTH"))

                    ' We will need to look up the assemblies we add in the second pass.

                    ' We will need to look up the assemblies we add in the second pass.

                    ' Record of items not imported, for the assembly warning when checking for inactive items.
                    Dim po As New List(Of String)
                    ' When the option is on, assembly rows that are inactive items or have
                    ' inactive parts are kept out of both the import and the BOM pass.
                    Dim skipInactivePurchaseOnlyItems As Boolean = IxviLor.ClientGlobals.MIConfigManager.RestrictInactiveItemsOnBOMs


                    For Each row In inventoryGrid.Selected.Rows
                        ' Quote check first. On No the whole loop stops. On Yes the row is
                        ' skipped, and a second Yes stops all further prompts.
                        If CStr(row.Cells("Name").Value).Contains("'") Then
                            If abortAll = False Then
                                Dim completeErrorString As String
                                Dim errorArray As String() = New String(1) {}
                                errorArray(0) = CStr(row.Cells("Name").Value)
                                errorArray(1) = "'"
                                completeErrorString = IxviLor.ClientGlobals.MIUtils.MessageReplace(rmCommon, "importItemNameBadChar", errorArray)
                                If MessageBox.Show(completeErrorString, Me.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then
                                    Exit For ' Get out of the fora loop.  
                                Else
                                    If MessageBox.Show(rmCommon.GetString("askAlwaysContinueImport"), Me.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                                        abortAll = True
                                    End If
                                End If
                            End If
                            Continue For
                        End If
                        ' Progress percentage. For example, with 4 selected rows the status shows
                        ' 25, 50, 75 and 100. Rows skipped for a quote do not advance quantLoop.
                        i = CInt((quantLoop * 100) / inventoryGrid.Selected.Rows.Count)
                        quantLoop = quantLoop + 1
                        itemStr = CStr(row.Cells("Name").Value) ' All can be salesable.
                        ' In spite of its name, status holds the accounting full name. It is later
                        ' stored in the sales field.
                        status = CStr(row.Cells("FullName").Value)
                        stat.UpdateStatus(itemStr, i)
                        ' The name must fit the item mask, and the full name must fit the sales
                        ' field length. Failing either skips the row.
                        If Not IxviLor.Globals.MIGlobalUtils.FitsMask(itemStr, Me.itemMask) Or (status.Length > maxLen) Then

                            Dim errorArray As String() = New String(1) {}
                            If Not IxviLor.Globals.MIGlobalUtils.FitsMask(itemStr, Me.itemMask) Then
                                errorArray(0) = itemStr
                            Else
                                errorArray(0) = status
                            End If
                            errorArray(1) = Me.maxItemIdLen.ToString()
                            faStr = IxviLor.ClientGlobals.MIUtils.MessageReplace(Me.rmCommon, "itemNameTooLongSkip", errorArray)
                            If abortAll = False Then
                                If MessageBox.Show(faStr, Me.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then
                                    Exit For ' Get out of the fora loop.  
                                Else
                                    If MessageBox.Show(rmCommon.GetString("askAlwaysContinueImport"), Me.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                                        abortAll = True
                                    End If
                                End If
                            End If                            ' Skip it otherwise.
                        Else
                            ' Check the source component for a new item.
                            Dim key(0) As String
                            ' The cleaned name is both the lookup key and the new itemId. If it
                            ' cleans down to nothing, the row cannot be keyed.
                            key(0) = IxviLor.ClientGlobals.MIUtils.CleanPKString(CStr(row.Cells("Name").Value))
                            If String.IsNullOrEmpty(key(0)) Then
                                Dim errString As String = IxviLor.ClientGlobals.MIUtils.MessageReplace(Me.rmCommon, "invalidItemName", New String() {CStr(row.Cells("Name").Value)})
                                If abortAll = False Then
                                    If MessageBox.Show(errString, Me.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Error, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then
                                        ' We want to get outs of here, because we do not want to import these items.
                                        Exit For
                                    Else
                                        abortAll = (MessageBox.Show(rmCommon.GetString("askAlwaysContinueImport"), Me.Text, MessageBoxButtons.YesNo,
                                                  MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes)
                                    End If ' Skip the record.
                                End If
                            Else
                                ' Read the item that way.
                                Me.source.ReadOne("MIITEM", key)
                                Dim msgStr As String = ""
                                ' After ReadOne, a non-empty MIITEM table is taken to mean that
                                ' the item already exists.
                                If (source.DS.Tables("MIITEM").Rows.Count > 0) Then
                                    msgArgs(0) = CStr(row.Cells("FullName").Value)
                                    msgStr = IxviLor.ClientGlobals.MIUtils.MessageReplace(Me.rmCommon, "itemAlreadyExists", msgArgs)
                                    'Assembly item cpns do not have cost/price. 
                                    'Make sure that those conditions are taken into account. 
                                    If skipInactivePurchaseOnlyItems AndAlso row.Cells("AsAssembly").Value = True AndAlso
                                       source.DS.Tables("MIITEM").Rows(0)("status") = IxviLor.Globals.gMIITEMStatus.gsMIITEMStatusNotActive Then
                                        ' po holds full names. Adding one here keeps that assembly
                                        ' out of the later BOM pass, because its existing item is
                                        ' inactive.
                                        po.Add(msgArgs(0))
                                    End If
                                End If

                                ' An empty msgStr means no existing item was found, so the row
                                ' goes on to be created.
                                If msgStr.Length > 0 Then

                                    If abortAll = False Then
                                        If MessageBox.Show(msgStr, Me.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then
                                            Exit For ' Get out of the fora loop.  
                                        Else
                                            If MessageBox.Show(rmCommon.GetString("askAlwaysContinueImport"), Me.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                                                abortAll = True
                                            End If ' Skip if item Already in the grid.
                                        End If
                                    End If
                                Else
                                    ''After all validation checks... Get that item out of the selected pending items IF it is NON inventory item cpn
                                    If skipInactivePurchaseOnlyItems AndAlso
                                        row.Cells("AsAssembly").Value = True AndAlso
                                        GetInactiveAssemblyItemParts(CStr(row.Cells("Fullname").Value), Nothing, stat).Any() Then
                                        ' The row is not imported and is kept out of the BOM pass.
                                        po.Add(CStr(row.Cells("Fullname").Value))
                                        Continue For
                                    End If

                                    ' Create a new record.
                                    dRow = dt.NewRow()


                                    ' Description if string.empty will be set from qbo id possible importing name.
                                    itemStr = CStr(row.Cells("Descr").Value)
                                    ' For example, an 80-character description is stored as its
                                    ' first 60 characters.
                                    If itemStr.Length > 60 Then ' this is due to the constraints on desc in IxviLor
                                        itemStr = itemStr.Substring(0, 60)
                                    End If
                                    ' And Short name.

                                    dRow("itemId") = IxviLor.ClientGlobals.MIUtils.CleanPKString(CStr(row.Cells("Name").Value))
                                    dRow("descr") = itemStr
                                    ' Non-inventory items are saved without a sales full name. All
                                    ' other types store it.
                                    If row.Cells("TYPE").Value <> Me.AccountingItemTypeNames(AccountingItemTypes.nonInventoryItem) Then
                                        dRow("sales") = status 'It's a full name from a QB file
                                    End If
                                    If Not IsDBNull(row.Cells("ReorderPoint").Value) Then
                                        dRow("ordLvl") = row.Cells("ReorderPoint").Value
                                    End If
                                    ' Cost wins when it is non-zero. For example, Cost 0 and Price
                                    ' 12.5 give itemCost 12.5. When both are 0, itemCost is not
                                    ' set.
                                    If Not IsDBNull(row.Cells("Cost").Value) AndAlso row.Cells("Cost").Value <> 0 Then
                                        dRow("itemCost") = row.Cells("Cost").Value
                                    ElseIf Not IsDBNull(row.Cells("Price").Value) AndAlso row.Cells("Price").Value <> 0 Then
                                        dRow("itemCost") = row.Cells("Price").Value
                                    End If
                                    If Not IsDBNull(row.Cells("StockUOfM").Value) AndAlso row.Cells("StockUOfM").Value.Trim.Length > 0 Then
                                        ' Blank units are left unset. Longer units are cut to 20
                                        ' characters.
                                        dRow("uOfM") = MIAccountingInterface.Truncate(CStr(row.Cells("StockUOfM").Value), 20)
                                    End If
                                    ' Special case:
                                    If row.Cells("AsAssembly").Value = True Then
                                        ' Rows flagged AsAssembly are saved with the assembly item
                                        ' type.
                                        dRow("type") = IxviLor.Globals.gItemType.gsItemTypeAssembly
                                    End If
                                    If Not IsDBNull(row.Cells("track").Value) Then
                                        dRow("track") = row.Cells("track").Value
                                    End If

                                    If Me.useTemplate.Checked AndAlso ' Copy the values from the template record.
                                            Me.MiSourceComponent1.DS.Tables("MIITEM").Rows.Count > 0 Then

                                        Dim tplR As DataRow = Me.MiSourceComponent1.DS.Tables("MIITEM").Rows(0)
                                        ' I need a list here... we are missing relevant fields!
                                        For Each fieldName In If(row.Cells("AsAssembly").Value = True, "ordLvl,ordQty,minLvl,maxLvl,glId,track", "type,ordLvl,ordQty,minLvl,maxLvl,glId,track").Split(","c)
                                            dRow(fieldName) = tplR(fieldName)
                                        Next


                                    End If
                                    ' Mark as active if told otherwise.
                                    If Not IsDBNull(row.Cells("Active")) Then
                                        ' The grid's Active flag is mapped to the MIITEM active or
                                        ' not-active status code.
                                        dRow("status") = If(CBool(row.Cells("Active").Value), IxviLor.Globals.gMIITEMStatus.gsMIITEMStatusActive, IxviLor.Globals.gMIITEMStatus.gsMIITEMStatusNotActive)
                                    End If


                                    ' Add the item.
                                    dt.Rows.Add(dRow)
                                    ' Update the source.
                                    source.Update()
                                    ' True means the save reported errors. The user may stop the
                                    ' whole import, otherwise the row is dropped.
                                    If (IxviLor.ClientGlobals.MIShowErrors.CheckForErrors(Me.source.ErrorTable, Me.Text, True)) Then
                                        If MessageBox.Show(Me.rmCommon.GetString("askContinue"), Me.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                                            Exit For
                                        End If
                                        ' Delete followed by AcceptChanges removes the failed new
                                        ' row, so the next Update does not try to save it again.
                                        dRow.Delete()
                                        dRow.AcceptChanges()
                                    Else
                                        Me.importedItems += 1
                                    End If

                                    ' The whole dataset is accepted after each row, so every
                                    ' Update call sends only the current row.
                                    source.DS.AcceptChanges()
                                End If
                            End If
                        End If
                    Next
                    stat.Hide()
                    ' Now for the bom items to doIf there were items that were not in the grid as an assembly load bom
                    Dim MIBOMItems = Me.inventoryGrid.Selected.Rows.Cast(Of UltraGridRow)().Where(Function(bomRow) Not po.Contains(CStr(bomRow.Cells("Fullname").Value)) AndAlso bomRow.Cells("AsAssembly").Value = True)
                    keepGoing = MIBOMItems.Any

                    ' AndAlso keeps the question from appearing unless there are candidates, the
                    ' override can read BOMs and the BOM permission is granted.
                    If keepGoing AndAlso CanReadBOMs() AndAlso IxviLor.ClientGlobals.MIPermissions.CheckPermission(IxviLor.Globals.gPermissions.MaintainBOMs, False) AndAlso
                           MessageBox.Show(Me.rmLocal.GetString("askCreateBOMs"), Me.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                        ' The status window is shown again for the BOM pass after being hidden
                        ' when the item pass finished.
                        stat.Show()
                        For Each bomRow As UltraGridRow In MIBOMItems
                            ' A False result asks whether to go on. Answering No leaves the method
                            ' without the summary and without closing the dialog.
                            If Not CreateBOM(CStr(bomRow.Cells("Fullname").Value), Nothing, stat) Then
                                If MessageBox.Show(Me.rmCommon.GetString("askContinue"), Me.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                                    ' This exits inside the Using block, so the status window is
                                    ' still disposed.
                                    Exit Sub
                                End If
                            End If
                        Next
                    Else
                        ' No bom's got imported or possibly the user canceled out of the import.
                        keepGoing = False
                    End If
                End Using
            End If

            ' The summary, and the OK result, come only when something was saved.
            If Me.importedItems > 0 OrElse Me.importedBOMs > 0 Then
                Dim faStr() As String, completeMsg As String
                ' The two-value message reports item and BOM counts. The one-value message reports
                ' items only.
                If keepGoing Then
                    faStr = New String(1) {}
                    faStr(0) = Me.importedItems.ToString()
                    faStr(1) = Me.importedBOMs.ToString()
                    completeMsg = IxviLor.ClientGlobals.MIUtils.MessageReplace(Me.rmCommon, "itemAndBOMImportSuccess", faStr)
                Else
                    faStr = New String(0) {}
                    faStr(0) = Me.importedItems.ToString()
                    completeMsg = IxviLor.ClientGlobals.MIUtils.MessageReplace(Me.rmCommon, "itemImportSuccess", faStr)
                End If
                MessageBox.Show(completeMsg, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.DialogResult() = System.Windows.Forms.DialogResult.OK
            End If
            ' The dialog closes whenever the item pass was reached, even if nothing was imported,
            ' and the DialogResult is then left unset.
            Me.Close()
        End If

    End Sub

    ' Adds an item to the MIITEM table.
    ' <param name="itemName">The name/Number of the item to be created in the accounting package</param>
    ' <param name="fullName">The Full Name of the Item</param>
    ' <param name="itemType">The type of the item to be imported see IxviLor.Globals.gItemType</param>
    ' <param name="descr">The description of the item to be imported</param>
    ' <param name="reorderLevel">A number to set for the reorder points</param>
    ' <param name="ignoreErrors">Set when the user chooses not to be asked again; skips the item without asking</param>
    ' <param name="track">a number to set for the track field (what to track Serial/Lot numbers)</param>
    ' <returns>A boolean if successful</returns>
    Protected Overridable Function AddSBMItem(itemName As String, fullName As String, itemType As IxviLor.Globals.gItemType, descr As String, reorderLevel As Double, ByRef ignoreErrors As Boolean, Optional track As IxviLor.Globals.gItemTrack = IxviLor.Globals.gItemTrack.NONE) As Boolean
        ' okToAdd set to True in fact means "skip this item". The method then returns True so the
        ' caller carries on. False means the user chose to stop. ignoreErrors plays the same role
        ' as abortAll in ImportSelectedItems.
        Dim okToAdd As Boolean = False, faStr() As String
        ' A single quote in the name leads to a skip. The user is asked only when ignoreErrors is
        ' off.
        If itemName.Contains("'") Then
            If ignoreErrors Then
                okToAdd = True
            Else
                Dim completeErrorString As String, errorArray As String() = New String(1) {}
                errorArray(0) = itemName
                errorArray(1) = "'"
                completeErrorString = IxviLor.ClientGlobals.MIUtils.MessageReplace(rmCommon, "importItemNameBadChar", errorArray)
                If MessageBox.Show(completeErrorString, Me.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then
                    Return False 'user does not want to continue
                End If

                If MessageBox.Show(rmCommon.GetString("askAlwaysContinueImport"), Me.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                    ignoreErrors = True ' Do not ask these questions again.
                End If
                okToAdd = True
            End If
        End If
        ' And binds tighter than Or, so the full-name mask test is applied even when a quote has
        ' already marked the item for skipping.
        If Not okToAdd AndAlso Not IxviLor.Globals.MIGlobalUtils.FitsMask(itemName, itemMask) _
                Or Not IxviLor.Globals.MIGlobalUtils.FitsMask(fullName, itemMask) Then

            ' Item is way too long, so do we ignore this or just cancel?
            If ignoreErrors Then
                okToAdd = True ' just skip it and save it as a change later.
            Else

                faStr = New String(1) {}
                ' The message names whichever of the two names failed the mask. The limit shown is
                ' maxItemIdLen.
                If Not IxviLor.Globals.MIGlobalUtils.FitsMask(itemName, itemMask) Then
                    faStr(0) = itemName
                Else
                    faStr(0) = fullName
                End If

                faStr(1) = Me.maxItemIdLen.ToString()
                If MessageBox.Show(IxviLor.ClientGlobals.MIUtils.MessageReplace(Me.rmLocal, "itemNameTooLongSkip", faStr), Me.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then
                    Return False ' User does not want to continue.
                End If


                If MessageBox.Show(rmCommon.GetString("askAlwaysContinueImport"), Me.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                    ignoreErrors = True ' Do not ask these questions again.
                End If
                okToAdd = True
            End If
            ' Skip it otherwise.
        End If
        ' The existence lookup runs only for items not already marked to skip.
        If Not okToAdd Then

            Dim key(0) As String
            key(0) = IxviLor.ClientGlobals.MIUtils.CleanPKString(itemName)
            ' This uses the same shared source table as ImportSelectedItems. A non-empty result
            ' means the item already exists.
            Me.source.ReadOne("MIITEM", key)
            If (source.DS.Tables("MIITEM").Rows.Count > 0) Then
                If ignoreErrors Then
                    okToAdd = True
                Else
                    faStr = New String(0) {}
                    faStr(0) = fullName

                    Dim existsMessage As String = IxviLor.ClientGlobals.MIUtils.MessageReplace(Me.rmLocal, "itemAlreadyExists", faStr)
                    If MessageBox.Show(existsMessage, Me.Text, MessageBoxButtons.YesNo,
                                MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then
                        Return False ' User does not want to progress anymore.
                    End If

                    If MessageBox.Show(rmCommon.GetString("askAlwaysContinueImport"), Me.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                        ignoreErrors = True ' Do not ask these questions again.
                    End If
                    okToAdd = True ' Skip if item Already in the grid.
                End If
            End If
        End If

        ' Reached only when every check passed, so the item is new.
        If Not okToAdd Then


            ' Create a new record.
            Dim dRow As DataRow = Me.source.DS.Tables("MIITEM").NewRow()

            ' Description if string.empty will be set from qbo id possible importing name.
            ' This is due to a constraint in IxviLor on the description.
            If descr.Length > 60 Then
                ' For example, a 75-character description is stored as its first 60 characters.
                descr = descr.Substring(0, 60)
            End If
            ' And Short name.
            dRow("itemId") = IxviLor.ClientGlobals.MIUtils.CleanPKString(itemName)
            dRow("descr") = descr
            dRow("sales") = fullName
            ' type, ordLvl and track from the arguments may be replaced by the template values
            ' that follow, because the template copy runs after them.
            dRow("type") = itemType
            dRow("ordLvl") = reorderLevel
            dRow("track") = track
            If Me.useTemplate.Checked AndAlso ' Copy the values from the template record.
                   Me.MiSourceComponent1.DS.Tables("MIITEM").Rows.Count > 0 Then

                Dim tplR As DataRow = Me.MiSourceComponent1.DS.Tables("MIITEM").Rows(0)

                ' Unlike the grid import, this list always includes type, so a template overrides
                ' the itemType argument.
                For Each fieldName In "type,ordLvl,ordQty,minLvl,maxLvl,glId,track".Split(","c)
                    dRow(fieldName) = tplR(fieldName)
                Next

            End If

            ' Add the new record.
            Me.source.DS.Tables("MIITEM").Rows.Add(dRow)
            ' Update the source.
            Me.source.Update()
            ' When the save reports errors and the user chooses to go on, the row is removed and
            ' the method still returns True.
            If (IxviLor.ClientGlobals.MIShowErrors.CheckForErrors(Me.source.ErrorTable, Me.Text, True)) Then
                If MessageBox.Show(Me.rmLocal.GetString("askContinue"), Me.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                    Return False 'User asked not to continue
                End If
                ' Removing the failed row stops later Update calls from trying it again.
                dRow.Delete()
                dRow.AcceptChanges()
            Else
                Me.importedItems += 1
            End If

            ' The dataset is accepted so the next call starts from a table with no pending
            ' changes.
            Me.source.DS.AcceptChanges()
        End If
        ' True is returned for added items, skipped items, and failed saves the user chose to go
        ' past.
        Return True

    End Function

    ' <param name="rootItemName">The name of the Item</param>
    ' <param name="parentName">The name of the parent part of the BOM</param>
    ' <returns>A boolean</returns>
    Protected Overridable Function CreateBOM(rootItemName As String, parentName As String, ByRef statForm As MIConnectStatus) As Boolean
        ' The base version always reports failure. It is only reached when an override of
        ' CanReadBOMs returns True.
        Return False
    End Function

    ' <param name="rootItemName">The name of the Item</param>
    ' <param name="parentName">The name of the parent part of the BOM</param>
    ' <returns>A list of strings</returns>
    Protected Overridable Function GetInactiveAssemblyItemParts(rootItemName As String, parentName As String, ByRef statForm As MIConnectStatus) As List(Of String)
        ' default returns nothing as the outside app or service need to do this not Client GUI
        Return New List(Of String)
    End Function

    ''' <summary>
    ''' Loads the template item as soon as its itemId is edited, so that import can use Rows(0) of
    ''' MiSourceComponent1 as the template.
    ''' </summary>
    Private Sub MiSourceComponent1_KeySourceChanged(ByVal sender As Object, ByVal args As System.Data.DataColumnChangeEventArgs) Handles MiSourceComponent1.KeySourceChanged

        ' Changes to other columns are ignored.
        If args.Column.ColumnName = "itemId" Then
            ' Load the sales information if there is a template selected.
            ' What happens if it is not found?
            Dim key(0) As String
            ' The proposed value is used as given, without CleanPKString.
            key(0) = CStr(args.ProposedValue)
            Me.MiSourceComponent1.ReadOne("MIITEM", key)
            ' An empty result means no item has that id. The user is told and ReadData is called
            ' on the component.
            If Me.MiSourceComponent1.DS.Tables("MIITEM").Rows.Count = 0 Then
                MessageBox.Show(Me.rmLocal.GetString("templateNotFound"), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Me.MiSourceComponent1.ReadData()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Each location change calls GetFirst again, which is the only load path when a location can
    ''' be specified.
    ''' </summary>
    Private Sub cmbFromLocation_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbFromLocation.ValueChanged
        GetFirst()

    End Sub

    Private Sub inventoryGrid_InitializeRow(sender As Object, e As Infragistics.Win.UltraWinGrid.InitializeRowEventArgs) Handles inventoryGrid.InitializeRow
        ' A missing acctModule option counts as acctUnknown, so the generic display conversion
        ' applies.
        Dim accountingModule As IxviLor.Globals.gAcctModules = CType(CInt(If(IxviLor.ClientGlobals.MIConfigManager.Options("acctModule"), IxviLor.Globals.gAcctModules.acctUnknown)), IxviLor.Globals.gAcctModules)
        If accountingModule = IxviLor.Globals.gAcctModules.acctNetSuite OrElse _
            accountingModule = IxviLor.Globals.gAcctModules.acctMSNavision Then
            ' For these two modules the full name is shown as it is. Other modules pass it through
            ' DisplayableSalesItem.
            e.Row.Cells("DispFullName").Value = e.Row.Cells("FullName").Value
        Else
            e.Row.Cells("DispFullName").Value = MIAccountingInterface.DisplayableSalesItem(CStr(e.Row.Cells("FullName").Value))
        End If

        ' The unbound column exists only after Load adds it, so rows set up before that are
        ' skipped.
        If e.Row.Band.Columns.Exists("friendlyTrack") Then
            ' Turns the numeric track code into its display text from the MIITEM.track field
            ' definition.
            e.Row.Cells("friendlyTrack").Value = IxviLor.TblDefManager.MITblDefManager.GetPresentsString(IxviLor.TblDefManager.MITblDefManager.GetFieldDef("MIITEM", "track", True), CInt(e.Row.Cells("track").Value))
        End If

        ' Commits the cell writes above to the underlying data row.
        e.Row.Update()
    End Sub

    Private Sub inventoryGrid_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles inventoryGrid.MouseUp
        ' sender is used late-bound. The element found at the mouse-up point is kept for the
        ' DoubleClick handler.
        mouseUpUIElement = sender.DisplayLayout.UIElement.ElementFromPoint(New System.Drawing.Point(e.X, e.Y))
    End Sub


#Region "BuildErrTable"
    ''' <summary>
    ''' The column order is a contract: InsertErrRow fills rows by position, so reordering these
    ''' columns would put values into the wrong fields.
    ''' </summary>
    Protected Function BuildErrTable() As DataTable
        Dim dTable As New DataTable
        dTable.TableName = "Errors"
        Dim col As DataColumn

        col = New DataColumn
        col.ColumnName = "PRIORITY"
        col.DataType = System.Type.GetType("System.Int32")
        col.Caption = "Priority"
        dTable.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "TABLE"
        col.DataType = System.Type.GetType("System.String")
        col.Caption = "Table w/Error"
        dTable.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "ERRMSG"
        col.DataType = System.Type.GetType("System.String")
        col.Caption = "Error Message"
        dTable.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "ERRCODE"
        col.DataType = System.Type.GetType("System.Int32")
        col.Caption = "Error Code"
        dTable.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "EXCEPTION_MSG"
        col.DataType = System.Type.GetType("System.String")
        col.Caption = "Exception Message"
        dTable.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "FRIENDLY_NAME"
        col.DataType = System.Type.GetType("System.String")
        col.Caption = "Table Name"
        dTable.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "FRIENDLY_KEY"
        col.DataType = System.Type.GetType("System.String")
        col.Caption = "ID"
        ' The FRIENDLY_KEY default applies to rows added by InsertErrRow, which passes no value
        ' for this last column.
        col.DefaultValue = System.DBNull.Value
        dTable.Columns.Add(col)

        BuildErrTable = dTable
    End Function
#End Region

#Region "InsertErrRow"
    ''' <summary>
    ''' Appends one error row and returns the same table, so calls can be chained.
    ''' </summary>
    Protected Function InsertErrRow(ByVal ErrorTable As DataTable _
            , ByVal Priority As IxviLor.Globals.gErrLevels _
            , ByVal errMsg As String _
            , Optional ByVal tbl As String = "" _
            , Optional ByVal errCode As Integer = 0 _
            , Optional ByVal ExMsg As String = "" _
            , Optional ByVal tbl_Friend As String = "") As DataTable


        ' Six values go into the first six columns in order: PRIORITY, TABLE, ERRMSG, ERRCODE,
        ' EXCEPTION_MSG, FRIENDLY_NAME. FRIENDLY_KEY keeps its DBNull default.
        ErrorTable.Rows.Add(New Object() {Priority, tbl, errMsg, errCode, ExMsg, tbl_Friend})

        Return ErrorTable
    End Function
#End Region

#Region "Data Retrieval Functions"
    ' Acct_SBO needs to override this function and call the MIAccountingItemSelector function
    Protected Function LoadItemIntoSourceComponent(itemId As String) As MISourceComponent.MISourceComponent
        ' Wraps the single id in a one-element list and passes it on.
        Return LoadItemsIntoSourceComponent(New List(Of String)({itemId}))
    End Function
    ''' <summary>
    ''' Returns a new read-only MIITEM component filtered to the given ids, or Nothing when no
    ''' usable id remains.
    ''' </summary>
    Protected Function LoadItemsIntoSourceComponent(itemIDs As List(Of String)) As MISourceComponent.MISourceComponent
        ' Null and empty ids are removed from the caller's own list, not from a copy.
        itemIDs.RemoveAll(AddressOf String.IsNullOrEmpty)
        ' With no ids left there is nothing to filter on, so Nothing is returned and no component
        ' is built.
        If Not itemIDs.Any Then Return Nothing
        ' The ids are cleaned the same way import cleans the itemIds it stores, so lookups match
        ' what was saved.
        Dim cleanIDs As List(Of String) = (From str In itemIDs Select IxviLor.ClientGlobals.MIUtils.CleanPKString(str)).ToList
        Dim _selMiItems As New MISourceComponent.MISourceComponent
        Dim myStruct1 As New MISourceComponent.MyStructureClass
        myStruct1.TableName = "MIITEM"
        myStruct1.IsReadOnly = True
        If cleanIDs.Count = 1 Then
            myStruct1.PageSize = 1
            ' Single quotes are doubled inside the literal. For example, AB'1 becomes itemId =
            ' 'AB''1'.
            myStruct1.TableFilter = String.Format("itemId = '{0}'", If(cleanIDs.Item(0), String.Empty).Replace("'", "''"))
        Else
            ' With several ids the page size is -1 and duplicates are dropped. For example, ids A,
            ' B, A give itemId IN('A','B').
            myStruct1.PageSize = -1
            myStruct1.TableFilter = String.Format("itemId IN('{0}')", String.Join("','", cleanIDs.Distinct.Select(Function(id) If(id, String.Empty).Replace("'", "''"))))
        End If
        _selMiItems.ListCollection.Add(myStruct1)
        ' The component is returned with its dataset already created from the filter.
        _selMiItems.CreateDataSet(, False)
        Return _selMiItems
    End Function


#End Region

End Class
