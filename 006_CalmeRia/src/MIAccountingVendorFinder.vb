Option Explicit On 

Imports System
Imports System.Data
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinGrid
Imports IxviLor.Client
Imports IxviLor.Client.MIUltraDataGrid
Imports IxviLor.ClientGlobals
Imports IxviLor.SharedGlobals
Imports IxviLor.TblDefManager

''' <summary>
''' Lists vendors from the accounting interface in a grid and works in one of two modes chosen by
''' the constructor. In find mode the Select button returns one vendor name through
''' selectedVendorName. In import mode the selected rows are written into the MISUPL supplier
''' records. The base class only builds the table and the grid; filling rows is left to the GetFirst
''' and DoFind overrides.
''' </summary>
Public Class MIAccountingVendorFinder
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Taken from the accounting interface in the find-mode constructor. It supplies every message
    ''' string shown by this form.
    ''' </summary>
    Protected rmLocal As System.Resources.ResourceManager
    ''' <summary>
    ''' Created only by the Boolean constructor. Load closes the form when it is Nothing, and Closed
    ''' logs it off.
    ''' </summary>
    Protected acctXfc As MIAccountingInterface
    ''' <summary>
    ''' Chooses between find mode (true) and import mode (false). Load reads it to decide whether
    ''' multi-row selection is allowed.
    ''' </summary>
    Protected useForFind As Boolean = False
    ''' <summary>
    ''' Set only by the Select button and cleared by Done. Callers read it after the dialog closes
    ''' with DialogResult.OK.
    ''' </summary>
    Public selectedVendorName As String
    ''' <summary>
    ''' Built in Load and bound to vendorsGrid. Overrides of GetFirst and DoFind are expected to add
    ''' rows using the column names defined there.
    ''' </summary>
    Protected myTable As DataTable
    ''' <summary>
    ''' Defaults to 25. The Boolean constructor replaces it with the configured page size. Load uses
    ''' it as the cap on how many rows may be selected in import mode.
    ''' </summary>
    Protected MAX_RETURNED As Integer = 25

    ''' <summary>
    ''' With this constructor acctXfc stays Nothing, so outside design mode Load closes the form at
    ''' once.
    ''' </summary>
    Sub New()
        MyBase.New()

        InitializeComponent()

        Me.btnImport.Hide()
    End Sub

    Sub New(ByVal forFind As Boolean)
        MyBase.New()

        ' The interface is created before InitializeComponent so rmLocal is ready for any message
        ' the form shows.
        acctXfc = MIAccountingInterface.CreateAccountingInterface()
        If Not acctXfc Is Nothing Then
            rmLocal = acctXfc.rmLocal
        End If

        'This call is required by Windows Form Designer
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        MAX_RETURNED = MIConfigManager.GetPageSize(True)
        Me.useForFind = forFind
        ' Only the buttons for the chosen mode stay visible. Find mode keeps Select, and import
        ' mode keeps Import and Select All.
        If forFind Then
            Me.btnImport.Hide()
            Me.btnSelectAll.Hide()
        Else
            Me.btnSelect.Hide()
        End If
    End Sub

    ''' <summary>
    ''' Hook called once from Load, after the table columns exist and before the grid is bound. The
    ''' base version adds no rows.
    ''' </summary>
    Protected Overridable Sub GetFirst()
        'do nothing here, you need to implement this
    End Sub

    ''' <summary>
    ''' Hook run by the Find button and by Enter in findText. The base version does nothing.
    ''' </summary>
    Protected Overridable Sub DoFind()
        'do nothing here, you need to implement this
    End Sub

    Private Sub btnSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectAll.Click
        ' Selects every row currently in the grid. In import mode the selection is still limited
        ' by MaxSelectedRows, which Load sets.
        Me.vendorsGrid.Selected.Rows.AddRange(CType(Me.vendorsGrid.Rows.All, UltraGridRow()))
    End Sub

    Private Sub btnSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelect.Click
        ' Without a selection the form stays open and selectedVendorName keeps its value.
        If Me.vendorsGrid.Selected.Rows.Count = 0 Then
            MessageBox.Show(rmLocal.GetString("selectVendorRowFirst"), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            Exit Sub
        End If

        ' Only the first selected row is used; find mode does not switch on extended selection.
        Me.selectedVendorName = CStr(Me.vendorsGrid.Selected.Rows(0).Cells("name").Value)
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Protected Overridable Sub btnFind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFind.Click
        Me.DoFind()
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        ' Clearing the name lets a caller that ignores DialogResult still tell that no vendor was
        ' chosen.
        Me.selectedVendorName = Nothing

        Me.Close()
    End Sub

    ''' <summary>
    ''' Runs on every close, including the early closes in Load, so LogOff is called even when LogOn
    ''' failed or was never reached.
    ''' </summary>
    Private Sub MIAccountingVendorFinder_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        If Not acctXfc Is Nothing Then
            acctXfc.LogOff(False)
        End If
    End Sub

    Private Sub btnImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImport.Click
        Me.DoImportSelected()
    End Sub

    Private Sub MIAccountingVendorFinder_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'do the LogOn here
        If Me.DesignMode = False Then
            ' Sets the search mode to the "All" item before anything else, so DoFind always sees a
            ' value.
            Me.findType.Value = "All"

            If Me.acctXfc Is Nothing Then
                Me.Close()
                Exit Sub
            End If

            ' When LogOn returns false, no table is built and the form closes.
            If Me.acctXfc.LogOn(False, False) = False Then
                Me.Close()
                Exit Sub
            End If

            'fill in the displayed company
            Me.companyName.Text = Me.acctXfc.companyFileName

            ' The column names here are the cell keys that DoImportSelected reads. Renaming any of
            ' them breaks the import.
            Me.myTable = New DataTable("QBVendors")
            Me.myTable.Columns.Add("Name", GetType(System.String))
            Me.myTable.Columns.Add("Company", GetType(System.String))
            Me.myTable.Columns.Add("Active", GetType(System.Boolean)).DefaultValue = True
            Me.myTable.Columns.Add("Currency", GetType(System.String))
            Me.myTable.Columns.Add("CurrencyCode", GetType(System.String))
            Me.myTable.Columns.Add("Address1", GetType(System.String))
            Me.myTable.Columns.Add("Address2", GetType(System.String))
            Me.myTable.Columns.Add("Address3", GetType(System.String))
            Me.myTable.Columns.Add("Address4", GetType(System.String))
            Me.myTable.Columns.Add("City", GetType(System.String))
            Me.myTable.Columns.Add("State", GetType(System.String))
            Me.myTable.Columns.Add("Zip", GetType(System.String))
            Me.myTable.Columns.Add("Country", GetType(System.String))
            Me.myTable.Columns.Add("Phone", GetType(System.String))
            Me.myTable.Columns.Add("Fax", GetType(System.String))
            Me.myTable.Columns.Add("Contact", GetType(System.String))
            Me.myTable.Columns.Add("Email", GetType(System.String))
            Me.myTable.Columns.Add("Website", GetType(System.String))

            ' Gives every string column added above an empty-string default, so cells that an
            ' override leaves unset hold "" rather than DBNull when they are copied into a
            ' supplier row. MapNameToSales is added after this loop and is not affected.
            For Each col As DataColumn In Me.myTable.Columns
                If col.DataType Is GetType(System.String) Then col.DefaultValue = ""
            Next

            ' A flag column with a default of false. A new supplier gets distId "1" only when this
            ' flag is true.
            Me.myTable.Columns.Add("MapNameToSales", GetType(System.Boolean))
            Me.myTable.Columns("MapNameToSales").DefaultValue = False

            ' Rows are loaded before DataSource is assigned, so the grid binds to an already
            ' filled table.
            Me.GetFirst()

            'set the control to display the table
            Me.vendorsGrid.DataSource = Me.myTable

            'set no column resizing
            Me.vendorsGrid.DisplayLayout.AutoFitColumns = False

            'disable all columns
            For Each col As DataColumn In Me.myTable.Columns
                ' Must follow the DataSource assignment, because band 0 has these columns only
                ' after binding. Every cell becomes read-only.
                Me.vendorsGrid.DisplayLayout.Bands(0).Columns(col.ColumnName).CellActivation = Activation.NoEdit
            Next

            ' These three columns are hidden from the user but are still read during import.
            Me.vendorsGrid.HideColumn("CurrencyCode")
            Me.vendorsGrid.HideColumn("Currency")
            Me.vendorsGrid.HideColumn("MapNameToSales")

            'set to allow multi select of rows
            If Me.useForFind = False Then
                ' Extended selection is enabled only in import mode; find mode keeps the grid's
                ' default selection type.
                Me.vendorsGrid.DisplayLayout.Bands(0).Override.SelectTypeRow = SelectType.Extended

                'set max selected rows to match max returned
                Me.vendorsGrid.DisplayLayout.Bands(0).Override.MaxSelectedRows = Me.MAX_RETURNED
            End If

        End If

    End Sub

    ''' <summary>
    ''' Imports or updates each selected row as a MISUPL record, one row per Update call. After each
    ''' failure it asks whether to continue, then shows a summary and closes the form. If the
    ''' permission check fails, nothing happens and the form stays open.
    ''' </summary>
    Protected Overridable Sub DoImportSelected()
        Dim needToSyncCurs As Boolean = False

        If MIPermissions.CheckPermission(IxviLor.Globals.gPermissions.MaintainSuppliers, True) = True Then
            If Me.vendorsGrid.Selected.Rows.Count = 0 Then
                MessageBox.Show(rmLocal.GetString("selectVendorRowFirst"), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                Exit Sub
            End If

            ' Only a warning; the import goes on whether or not a phone or fax mask is defined.
            If Not String.IsNullOrEmpty(MITblDefManager.GetFieldMask("MISUPL", "phone", True)) OrElse _
                Not String.IsNullOrEmpty(MITblDefManager.GetFieldMask("MISUPL", "fax", True)) Then
                MessageBox.Show(rmLocal.GetString("warnPhoneMask"), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            End If

            Dim importCount As Integer = 0
            Dim updateCount As Integer = 0
            Dim errorCount As Integer = 0

            ' The data source is disposed when the loop ends, including after an early Exit For.
            Using mySource As New IxviLor.Client.MISourceComponent.MISourceComponent
                'use some things in memory for cascading effect

                Dim mscCmd As IxviLor.Client.MISourceComponent.MyStructureClass
                mscCmd = New IxviLor.Client.MISourceComponent.MyStructureClass()
                mscCmd.TableName = "MISUPL"
                mscCmd.IsReadOnly = True
                ' A page size of 1 fits the ReadOne calls below, which look up a single supplier
                ' by key.
                mscCmd.PageSize = 1
                mscCmd.ImplicitList = ""
                mySource.ListCollection.Add(mscCmd)

                ' SynchCurrency runs before CreateDataSet. The MICCD list is registered only here,
                ' so the currency lookup is used only when needToSyncCurs is true.
                If Me.acctXfc.UsingMulticurrency() Then
                    needToSyncCurs = True
                    Me.acctXfc.SynchCurrency()
                    mscCmd = New IxviLor.Client.MISourceComponent.MyStructureClass()
                    mscCmd.TableName = "MICCD"
                    mscCmd.IsReadOnly = True
                    mscCmd.PageSize = -1
                    mscCmd.ImplicitList = ""
                    mySource.ListCollection.Add(mscCmd)
                End If

                ' Builds DS with the lists registered above. The MISUPL table reference is taken
                ' once and reused for every new row.
                mySource.CreateDataSet(False, False)
                Dim table As DataTable = mySource.DS.Tables("MISUPL")

                For Each row As UltraGridRow In Me.vendorsGrid.Selected.Rows
                    ' The key comes from the vendor name: cleaned, with spaces stripped, then cut
                    ' to the field length. For example, with a length of 10, a 17-character
                    ' cleaned name keeps its first 10 characters. Two names that share those
                    ' characters map to the same suplId, so the later one updates the record the
                    ' earlier one created.
                    Dim pkLen As Integer = CInt(MITblDefManager.GetFieldDef("MISUPL", "suplId", True)("LENGTH"))
                    Dim suplId As String = IxviLor.ClientGlobals.MIUtils.CleanPKString(CStr(row.Cells("Name").Value), False, False, True)
                    suplId = IxviLor.ClientGlobals.MIUtils.StripSpaces(suplId)
                    If suplId.Length > pkLen Then suplId = suplId.Substring(0, pkLen)

                    Dim pka(0) As String
                    pka(0) = suplId

                    ' When a row comes back, the vendor is treated as existing and updated;
                    ' otherwise a new record is built.
                    mySource.ReadOne("MISUPL", pka, False, 5)
                    If mySource.DS.Tables("MISUPL").Rows.Count > 0 Then
                        ' update
                        Dim suplRow As DataRow = mySource.DS.Tables("MISUPL").Rows(0)
                        ' Each field is assigned only when it differs from the grid value. When no
                        ' field differs, the row stays unmodified and the Update below is skipped.
                        If suplRow!name <> row.Cells("Name").Value Then suplRow!name = row.Cells("Name").Value
                        Dim active As Integer
                        ' Active maps inversely onto supStatus: an active vendor gets 0 and an
                        ' inactive one gets 1.
                        If CBool(row.Cells("Active").Value) = True Then
                            active = 0
                        Else
                            active = 1
                        End If
                        If IsDBNull(suplRow!supStatus) OrElse CInt(suplRow!supStatus) <> active Then suplRow!supStatus = active
                        If Not Object.Equals(suplRow!adr1, row.Cells("Address1").Value) Then suplRow!adr1 = row.Cells("Address1").Value
                        If Not Object.Equals(suplRow!adr2, row.Cells("Address2").Value) Then suplRow!adr2 = row.Cells("Address2").Value
                        If Not Object.Equals(suplRow!adr3, row.Cells("Address3").Value) Then suplRow!adr3 = row.Cells("Address3").Value
                        If Not Object.Equals(suplRow!adr4, row.Cells("Address4").Value) Then suplRow!adr4 = row.Cells("Address4").Value
                        If Not Object.Equals(suplRow!city, row.Cells("City").Value) Then suplRow!city = row.Cells("City").Value
                        If Not Object.Equals(suplRow!state, row.Cells("State").Value) Then suplRow!state = row.Cells("State").Value
                        If Not Object.Equals(suplRow!zip, row.Cells("Zip").Value) Then suplRow!zip = row.Cells("Zip").Value
                        If Not Object.Equals(suplRow!country, row.Cells("Country").Value) Then suplRow!country = row.Cells("Country").Value
                        If Not Object.Equals(suplRow!phone, row.Cells("Phone").Value) Then suplRow!phone = row.Cells("Phone").Value
                        If Not Object.Equals(suplRow!fax, row.Cells("Fax").Value) Then suplRow!fax = row.Cells("Fax").Value
                        If Not Object.Equals(suplRow!contact, row.Cells("Contact").Value) Then suplRow!contact = row.Cells("Contact").Value
                        If Not Object.Equals(suplRow!email1, row.Cells("Email").Value) Then suplRow!email1 = row.Cells("Email").Value
                        If Not Object.Equals(suplRow!website, row.Cells("Website").Value) Then suplRow!website = row.Cells("Website").Value

                        If suplRow.RowState = DataRowState.Modified Then
                            mySource.Update()
                            If MIShowErrors.CheckForErrors(mySource.ErrorTable, Me.Text, True, False, "") = True Then
                                ' Delete followed by AcceptChanges removes the failed row from the
                                ' table, so no pending change is left for the next Update.
                                suplRow.Delete()
                                suplRow.AcceptChanges()
                                errorCount += 1
                                ' Answering No ends the loop but still reaches the summary and
                                ' Close below.
                                If MessageBox.Show(rmLocal.GetString("askContinue"), Me.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                                    'get out now, skip the rest 
                                    Exit For
                                End If
                            Else
                                updateCount += 1
                            End If

                            ' Marks everything as saved, so the next Update sends only the next
                            ' supplier's changes.
                            mySource.DS.AcceptChanges()

                        End If

                    Else
                        'new supplier
                        Dim newRow As DataRow = table.NewRow
                        newRow("suplId") = suplId
                        newRow("name") = row.Cells("Name").Value
                        Dim active As Integer
                        If CBool(row.Cells("Active").Value) = True Then
                            active = 0
                        Else
                            active = 1
                        End If
                        newRow("supStatus") = active
                        newRow("adr1") = row.Cells("Address1").Value
                        newRow("adr2") = row.Cells("Address2").Value
                        newRow("adr3") = row.Cells("Address3").Value
                        newRow("adr4") = row.Cells("Address4").Value
                        newRow("city") = row.Cells("City").Value
                        newRow("state") = row.Cells("State").Value
                        newRow("zip") = row.Cells("Zip").Value
                        newRow("country") = row.Cells("Country").Value
                        newRow("phone") = row.Cells("Phone").Value
                        newRow("fax") = row.Cells("Fax").Value
                        newRow("contact") = row.Cells("Contact").Value
                        newRow("email1") = row.Cells("Email").Value
                        newRow("website") = row.Cells("Website").Value

                        Dim boolMapNameToSales As Boolean = CBool(row.Cells("MapNameToSales").Value)
                        If boolMapNameToSales = True Then
                            newRow("distId") = "1"
                        End If

                        If needToSyncCurs = True Then
                            ' Matches either the currency code or the name, with single quotes
                            ' doubled for the filter syntax. For example, code USD and name US
                            ' Dollar give "curId = 'USD' OR curName = 'US Dollar'". The first
                            ' match wins. When nothing matches, cur is left unset.
                            Dim curRows() As DataRow = mySource.DS.Tables("MICCD").Select(String.Format("curId = '{0}' OR curName = '{1}'", Convert.ToString(row.Cells("CurrencyCode").Value).Replace("'", "''"), Convert.ToString(row.Cells("Currency").Value).Replace("'", "''")))
                            If curRows.Length > 0 Then
                                newRow("cur") = curRows(0)("curId")
                            End If
                        Else
                            ' Without multicurrency, every new supplier gets the home currency
                            ' from the options.
                            newRow("cur") = MIConfigManager.Options("homeCur")
                        End If

                        table.Rows.Add(newRow)

                        mySource.Update()
                        If IxviLor.ClientGlobals.MIShowErrors.CheckForErrors(mySource.ErrorTable, Me.Text, True, False, "") = True Then
                            errorCount += 1
                            ' Deleting a row that is still in the Added state takes it out of the
                            ' table, so the AcceptChanges below does not keep it.
                            newRow.Delete()
                            If MessageBox.Show(rmLocal.GetString("askContinue"), Me.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                                'get out now, skip the rest 
                                Exit For
                            End If
                        Else
                            importCount += 1
                        End If

                        mySource.DS.AcceptChanges()

                    End If

                Next

            End Using

            ' For example, 3 imports and 2 updates pass {"3","2"} into the success message. When
            ' nothing was saved and nothing failed, every selected vendor already matched its
            ' record. When there were only failures, no summary is shown.
            If importCount > 0 OrElse updateCount > 0 Then
                Dim args() As String = {importCount.ToString(), updateCount.ToString()}
                MessageBox.Show(IxviLor.ClientGlobals.MIUtils.MessageReplace(Me.rmLocal, "vendorImportSuccess", args), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            ElseIf errorCount = 0 Then
                MessageBox.Show(rmLocal.GetString("vendorsAllExist"), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            End If

            ' The form closes after any import attempt that passed the permission check, whatever
            ' the result.
            Me.Close()
        End If

    End Sub

    Private Sub findText_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles findText.KeyPress
        ' Enter in the search box calls the Find handler directly, so an override of btnFind_Click
        ' also runs here.
        If e.KeyChar = Convert.ToChar(Keys.Enter) Then
            Me.btnFind_Click(sender, e)
        End If
    End Sub

End Class
