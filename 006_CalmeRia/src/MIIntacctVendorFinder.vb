Imports IxviLor.Client.MISourceComponent
Imports IxviLor.ClientGlobals
Imports IxviLor.TblDefManager
Imports Toolkit
Imports IntacctAPI
Imports Infragistics.Win
Partial Public Class MIIntacctVendorFinder
    Inherits MIAccountingVendorFinder

    ''' <summary>
    ''' Cast once in the constructor and used only to show and close the connection status; the
    ''' vendor and term fetches cast acctXfc again themselves.
    ''' </summary>
    Private _interface As MIIntacctInterface

    ''' <summary>
    ''' Full vendor list, either passed to the constructor or loaded once by GetFirst; DoFind
    ''' filters it and fillDataRow looks vendors up in it by Id, so it must stay the unfiltered
    ''' list.
    ''' </summary>
    Private _vendors As List(Of Vendor)
    ''' <summary>
    ''' Terms keyed by term Name, filled only when GetFirst loads the vendors itself; ToDictionary
    ''' throws on a duplicate name, and the general Exception handler in GetFirst then reports it.
    ''' </summary>
    Private _terms As Dictionary(Of String, APTerm)

    ''' <summary>
    ''' Row limit for populateDataTable, starting at MAX_RETURNED and grown by btnGetMore; DoFind
    ''' never resets it, so a new search keeps the larger limit.
    ''' </summary>
    Private _currentReturnable As Integer

    ''' <summary>
    ''' True only through the constructor that takes a vendor list; Load then limits the grid to
    ''' single row selection.
    ''' </summary>
    Private _resolveCaseMode As Boolean

    ''' <summary>
    ''' Preloaded vendors make GetFirst skip the service call, and with it the terms fetch, so
    ''' _terms stays Nothing and fillDataRow writes no terms in this mode.
    ''' </summary>
    Public Sub New(vendors As List(Of Vendor))
        ' The chained constructor sets _resolveCaseMode to False, so the assignments below must
        ' come after this call.
        MyClass.New(True)
        _vendors = vendors
        _resolveCaseMode = True
    End Sub

    Public Sub New(Optional forFind As Boolean = False)
        MyBase.New(forFind)

        'initialize the interface
        _interface = CType(acctXfc, MIIntacctInterface)

        _resolveCaseMode = False

        Me.InitializeComponent()

        'Create a resource manager for our localize Global strings
        Dim asm As System.Reflection.Assembly = Me.GetType.Assembly
        ' The resource set name is the assembly name plus ".IntacctRes" plus the upper-cased
        ' three-letter language code, for example "<assembly>.IntacctResENG" under an English
        ' culture.
        Dim sCurrentThreeLetterLanguage As String = Application.CurrentCulture.ThreeLetterISOLanguageName.ToUpper
        ' rmLocal must be set here because GetFirst and the import read every message through it.
        rmLocal = New System.Resources.ResourceManager(asm.GetName().Name & ".IntacctRes" & sCurrentThreeLetterLanguage, asm)

        _currentReturnable = MAX_RETURNED
    End Sub

    ''' <summary>
    ''' Vendors and terms are fetched at most once and cached; any exception becomes an error row,
    ''' and the Finally block closes the status and shows whatever errors are left.
    ''' </summary>
    Protected Overrides Sub GetFirst()
        'Grab vendors through our interface
        Try
            _interface.ChangeConnectionStatus(rmLocal.GetString("gettingVendors"), 0)
            ' Skipped when the list was preloaded or already fetched, so later calls only
            ' repopulate from the cache.
            If _vendors Is Nothing Then
                _vendors = DirectCast(acctXfc, MIIntacctInterface).GetVendors()

                'If we haven't retrieved our terms yet, retrieve them here
                If _terms Is Nothing Then
                    Dim terms As List(Of APTerm) = DirectCast(acctXfc, MIIntacctInterface).GetAPTerms()
                    If Not terms Is Nothing Then
                        _terms = terms.ToDictionary(Function(t) t.Name)
                    End If
                End If

                ' Errors are cleared before leaving so the check in Finally finds an empty table
                ' and does not show them a second time; the grid stays empty.
                If MIShowErrors.CheckForErrors(acctXfc.errTable, rmLocal.GetString("errorGettingVendors"), True, False, "") Then
                    acctXfc.ClearErrors()
                    Exit Sub
                End If
            End If

            ' Guards against GetVendors returning Nothing, which would leave the grid empty
            ' without an error.
            If Not _vendors Is Nothing Then
                populateDataTable(_vendors)
            End If
        Catch err As IntacctResponseException
            'An error message is displayed by the Interface
            MIAccountingInterface.InsertErrRow(acctXfc.errTable, 1, "", rmLocal.GetString("errorGettingVendors"), 0, err.Message, "", False)
        Catch ex As Exception
            MIAccountingInterface.InsertErrRow(acctXfc.errTable, 0, "", rmLocal.GetString("unexpectedErrorNoMessage"), 0, ex.Message, "", False)
        Finally
            ' Runs on every path, including the early Exit Sub, so the status display never stays
            ' open.
            _interface.CloseConnectionStatus()

            'Check for errors from the interface.  Since the vendor lookup is on the accountingVendorFinder
            'form which is a MI form but does not have its own accountingInterface the errors will
            'be in the interface which this form created.  So no MIUI code is run below.
            If MIShowErrors.CheckForErrors(acctXfc.errTable, rmLocal.GetString("errorGettingVendors"), True, False, "") Then
                ' Clearing here stops these errors from being shown again by later checks of
                ' acctXfc.errTable, such as the ones in DoImportSelected.
                acctXfc.ClearErrors()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Matching is case-insensitive because both the vendor name and the search text are
    ''' lower-cased; nothing happens until vendors are loaded.
    ''' </summary>
    Protected Overrides Sub DoFind()
        If Not _vendors Is Nothing Then
            Dim filterList As List(Of Vendor)
            ' Surrounding spaces are dropped first, so "  Acme " searches for "acme" and a blank
            ' entry shows every vendor.
            Dim findStr As String = Me.findText.Text.Trim.ToLower
            If findStr.Length > 0 Then
                'first create a sub list of all vendors filtered by our set search type.
                filterList = New List(Of Vendor)
                ' findType holds the match mode as text; any value other than the three cases
                ' lists every vendor.
                Select Case Me.findType.Value
                    Case "StartsWith"
                        For Each vend As Vendor In _vendors
                            Dim vendorName As String = vend.Name
                            ' Names shorter than the search text can never match, so they are
                            ' skipped before lower-casing.
                            If vendorName.Length >= findStr.Length Then
                                If vendorName.ToLower.StartsWith(findStr) Then
                                    filterList.Add(vend)
                                End If
                            End If
                        Next
                    ' For example "acme" matches "The Acme Co" here, but not under StartsWith.
                    Case "Contains"
                        For Each vend As Vendor In _vendors
                            Dim vendorName As String = vend.Name
                            If vendorName.Length >= findStr.Length Then
                                If vendorName.ToLower.Contains(findStr) Then
                                    filterList.Add(vend)
                                End If
                            End If
                        Next

                    Case "EndsWith"
                        For Each vend As Vendor In _vendors
                            Dim vendorName As String = vend.Name
                            If vendorName.Length >= findStr.Length Then
                                If vendorName.ToLower.EndsWith(findStr) Then
                                    filterList.Add(vend)
                                End If
                            End If
                        Next

                    ' This reuses the cached list itself rather than a copy, which is fine because
                    ' populateDataTable only reads it.
                    Case Else
                        'should never happen but just in case make Filter list everything.
                        filterList = _vendors
                End Select

                'populate the datatable based off the filtered list
                populateDataTable(filterList)
            Else
                'if there is nothing to filter the list by just show all vendors
                populateDataTable(_vendors)
            End If
        End If
    End Sub

    ''' <summary>
    ''' The table is rebuilt from the first vendor on every call, so Get More shows a longer list
    ''' rather than a next page; with a limit of 100 and 250 vendors, 100 rows are added and the
    ''' button shows, but with exactly 100 vendors the loop ends on its own and the button stays
    ''' hidden.
    ''' </summary>
    Private Sub populateDataTable(vendors As List(Of Vendor))
        Dim rowCount As Integer = 0
        ' Hidden first so it only reappears when the list was cut short.
        Me.btnGetMore.Hide()
        Me.myTable.Clear()

        For Each vend As Vendor In vendors
            If rowCount = _currentReturnable Then
                If vendors.Count > rowCount Then
                    Me.btnGetMore.Show()
                End If
                Exit Sub
            End If

            Dim row As DataRow = Me.myTable.NewRow
            ' The grid's Name column holds the vendor Id and Company holds the name; fillDataRow,
            ' the import and containsMatches all read the Id from Name.
            row("Name") = vend.Id
            row("Company") = vend.Name
            row("Address1") = vend.Address1
            row("Address2") = vend.Address2
            row("City") = vend.City
            row("State") = vend.State
            row("Zip") = vend.Zip
            row("Country") = vend.Country
            row("Phone") = vend.Phone
            row("Fax") = vend.Fax
            row("Contact") = vend.Contact
            row("Email") = vend.Email1
            row("Currency") = vend.Currency
            ' Status goes into Active, and fillDataRow later converts it with CBool to set
            ' supStatus.
            row("Active") = vend.Status
            Me.myTable.Rows.Add(row)
            rowCount += 1
        Next
    End Sub

    ''' <summary>
    ''' Copies one grid row into an MISUPL row, either a new row or an existing one; it is used for
    ''' both inserts and updates.
    ''' </summary>
    Private Function fillDataRow(ByVal dataRow As DataRow, ByVal vendorRow As UltraWinGrid.UltraGridRow) As DataRow
        With dataRow
            Dim vendId As String = CStr(vendorRow.Cells("Name").Value)
            'We limit this to 12 char which is the max of MISUPL
            vendId = vendId.ToUpper
            ' Upper-cased, then cut to 12 characters, so "acme-supplies-east" becomes
            ' "ACME-SUPPLIE".
            If vendId.Length > 12 Then
                .Item("suplId") = vendId.Substring(0, 12)
            Else
                .Item("suplId") = vendId
            End If

            .Item("Name") = vendorRow.Cells("Company").Value
            ' An active vendor gets supStatus 0 and any other one gets 1.
            .Item("supStatus") = If(CBool(vendorRow.Cells("Active").Value) = True, 0, 1)
            .Item("adr1") = vendorRow.Cells("Address1").Value
            .Item("adr2") = vendorRow.Cells("Address2").Value
            .Item("city") = vendorRow.Cells("City").Value
            .Item("state") = vendorRow.Cells("State").Value
            .Item("zip") = vendorRow.Cells("Zip").Value
            .Item("country") = vendorRow.Cells("Country").Value
            ' Phone and fax are passed through GetNumericCharacters before saving, which is why
            ' the import first warns when MISUPL masks these fields.
            .Item("fax") = Convert.ToString(vendorRow.Cells("Fax").Value).GetNumericCharacters
            .Item("phone") = Convert.ToString(vendorRow.Cells("Phone").Value).GetNumericCharacters
            .Item("email1") = vendorRow.Cells("Email").Value
            .Item("contact") = vendorRow.Cells("Contact").Value

            'Our names are the Ids so find the associated term.
            Dim foundVendor As Vendor = _vendors.Find(Function(v As Vendor) v.Id = vendorRow.Cells("Name").Value)
            Dim vend_Website As String = foundVendor.Website
            .Item("website") = vend_Website

            ' _terms is Nothing when the vendors were preloaded or GetAPTerms returned Nothing,
            ' and the terms field is then left as it was.
            If Not _terms Is Nothing Then
                Dim termId As String = foundVendor.Term
                'technically a terms in Intacct might not be in our term dictionary if it is a 1099 'enable early payment' term
                If _terms.ContainsKey(termId) Then
                    ' Since the dictionary is keyed by Name, this writes termId itself.
                    .Item("terms") = _terms(termId).Name
                End If
            End If
        End With
        Return dataRow
    End Function

    ''' <summary>
    ''' Each selected vendor is saved one at a time: an existing supplier with the same Id is
    ''' updated, and otherwise a new one is added with mapped currency; the counts drive the closing
    ''' summary.
    ''' </summary>
    Protected Overrides Sub DoImportSelected()
        ' Without the permission nothing is imported and the form stays open.
        If MIPermissions.CheckPermission(IxviLor.Globals.gPermissions.MaintainSuppliers, True) Then
            If Me.vendorsGrid.Selected.Rows.Count = 0 Then
                MessageBox.Show(rmLocal.GetString("selectVendorRowFirst"), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            ' Only a warning; the import goes on.
            If Not String.IsNullOrEmpty(MITblDefManager.GetFieldMask("MISUPL", "phone", True)) OrElse Not String.IsNullOrEmpty(MITblDefManager.GetFieldMask("MISUPL", "fax", True)) Then
                MessageBox.Show(rmLocal.GetString("warnPhoneMask"), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

            Dim rowsImported As Integer = 0
            Dim rowsUpdated As Integer = 0
            Dim rowsNotImported As Integer = 0

            'Create the source component to fill the MISUPL table
            Using source As New MISourceComponent
                Dim MISUPL_SA As New MyStructureClass
                'We change currency on the receiving side since we need the MIVDR rows for smart currency.
                With MISUPL_SA
                    .TableName = "MISUPL"
                    .IsReadOnly = True
                    .ImplicitList = ""
                End With

                'Bring over the refresh items for currency
                acctXfc.SynchCurrency()

                'This gets our currency Ids so later on we can map the name to an id.
                Dim MICCD_SA As New MyStructureClass
                With MICCD_SA
                    .TableName = "MICCD"
                    .IsReadOnly = True
                    .ImplicitList = ""
                End With

                source.ListCollection.Add(MISUPL_SA)
                source.ListCollection.Add(MICCD_SA)

                ' Both structures must be in ListCollection before this call, because the tables
                ' are then read from the DataSet by name.
                source.CreateDataSet(False, False)
                Dim misuplTable As DataTable = source.DS.Tables("MISUPL")
                Dim miccdTable As DataTable = source.DS.Tables("MICCD")

                For Each vendorRow As UltraWinGrid.UltraGridRow In Me.vendorsGrid.Selected.Rows
                    ' A duplicate Id ends the import at once, without the summary or closing the
                    ' form; vendors already saved by earlier Update calls stay saved.
                    If containsMatches(vendorRow, Me.vendorsGrid.Selected.Rows) Then
                        'If there are any other matches of the name in the selected rows show a message and return
                        MessageBox.Show("Found more than one " & vendorRow.Cells("Name").Value.ToString & " within selection. Please choose only one.", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Exit Sub
                    End If

                    Dim row As DataRow
                    Dim importedBefore As Integer = rowsImported
                    Dim updatedBefore As Integer = rowsUpdated
                    'We limit this to 12 char which is the max of MISUPL
                    Dim suplId As String
                    ' suplId is used only to look for an existing supplier and in the currency
                    ' message.
                    If vendorRow.Cells("Name").Value.ToString.Length > 12 Then
                        suplId = IxviLor.ClientGlobals.MIUtils.CleanPKString(vendorRow.Cells("Name").Value.ToString.Substring(0, 12), False, False, True)
                    Else
                        suplId = IxviLor.ClientGlobals.MIUtils.CleanPKString(CStr(vendorRow.Cells("Name").Value), False, False, True)
                    End If

                    ' Single quotes are doubled for the Select expression, so O'Neil is searched
                    ' as 'O''Neil'.
                    Dim existingRows() As DataRow = misuplTable.Select("suplId = '" & Replace(suplId, "'", "''") & "'")

                    If existingRows.Length > 0 Then
                        'The vendor Id already exists in IxviLor Manufacturing, modify it
                        row = fillDataRow(existingRows(0), vendorRow)
                        ' Only a row that fillDataRow actually changed is saved and counted, so an
                        ' unchanged vendor adds to no count.
                        If existingRows(0).RowState = DataRowState.Modified Then
                            source.Update()
                            rowsUpdated += 1
                        End If
                    Else
                        row = fillDataRow(misuplTable.NewRow, vendorRow)

                        'Set it the foreignParent flag to vendor if the MapVendorToSales is set.
                        If CBool(vendorRow.Cells("MapNameToSales").Value) = True Then
                            ' New suppliers only; an existing supplier's distId is never changed
                            ' here.
                            row("distId") = 1
                        End If

                        'get the source currency id for the given currency code. 
                        'make sure to add single quotes in case we have a numeric currency code (like the European Union's code of 978)
                        Dim currenciesWithName = miccdTable.Select("curId = '" & vendorRow.Cells("Currency").Value & "'")
                        ' A matching code is stored as-is; otherwise a warning goes to
                        ' acctXfc.errTable and the home currency is used.
                        If currenciesWithName.Length > 0 Then
                            row("cur") = currenciesWithName(0)("curId")
                        Else
                            Dim sErr As String = String.Format("The Currency ({0}) does not match any Currency in IxviLor Mfg. " & _
                                                               "Vendor {1} will be set to the source Currency defined in IxviLor Mfg.", _
                                                               vendorRow.Cells("Currency").Value, suplId)
                            MIAccountingInterface.InsertErrRow(acctXfc.errTable, 3, "", sErr, 0, "", "", False)
                            row("cur") = MIConfigManager.Options("homeCur")
                        End If

                        ' Each vendor is saved as soon as it is added, not in one batch at the
                        ' end.
                        misuplTable.Rows.Add(row)
                        source.Update()
                        rowsImported += 1
                    End If

                    'Check for errors from the source component.
                    If MIShowErrors.CheckForErrors(source.ErrorTable, Me.Text, True, False, "") _
                        OrElse MIShowErrors.CheckForErrors(acctXfc.errTable, Me.Text, True, False, "") Then
                        ' The row is removed from the DataSet and counted as not imported;
                        ' answering No skips the remaining selected rows but still shows the
                        ' summary.
                        row.Delete()
                        rowsImported = importedBefore
                        rowsUpdated = updatedBefore
                        rowsNotImported += 1
                        If MessageBox.Show(rmLocal.GetString("askContinue"), Me.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                            Exit For
                        End If
                    End If

                    'Accept the change to release the table
                    source.DS.AcceptChanges()
                Next
            End Using

            ' The total is imported plus updated, so 3 new and 2 changed vendors give "5", "3" and
            ' "2"; if nothing changed and nothing failed the all-exist message shows, and if all
            ' failed no message shows.
            If rowsImported > 0 Or rowsUpdated > 0 Then
                MessageBox.Show(MIUtils.MessageReplace(rmLocal, "vendorImportSuccess", {(rowsImported + rowsUpdated).ToString, rowsImported.ToString, rowsUpdated.ToString}), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
            ElseIf rowsNotImported = 0 Then
                MessageBox.Show(rmLocal.GetString("vendorsAllExist"), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

            ' Reached after every completed loop, including one cut short by No, but not after the
            ' duplicate-Id exit.
            Me.Close()
        End If
    End Sub

    Private Sub MIIntacctVendorFinder_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        Help.ShowHelp(Me, HelpIndex.HelpFileName, HelpNavigator.TopicId, HelpIndex.MIIntacctVendorFinder_base)
        ' Marking the event handled stops the help request from being passed on to the parent
        ' control.
        hlpevent.Handled = True
    End Sub

    Private Sub MIIntacctVendorFinder_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The window's title and columns are only set when the interface is logged on.
        If acctXfc.IsLoggedOn Then
            Me.Text = "Intacct Vendor Finder"

            ' populateDataTable never fills Address3 or Address4, and Currency is shown because
            ' the import maps it.
            vendorsGrid.DisplayLayout.Bands(0).Columns("Address3").Hidden = True
            vendorsGrid.DisplayLayout.Bands(0).Columns("Address4").Hidden = True
            vendorsGrid.DisplayLayout.Bands(0).Columns("Currency").Hidden = False

            If Not useForFind Then
                'If we are importing set the max selections to the number of loaded vendor rows
                vendorsGrid.DisplayLayout.Bands(0).Override.MaxSelectedRows = myTable.Rows.Count
            End If

            If _resolveCaseMode Then
                'If we are in case resolve mode we should only allow single row selection.
                'This also means the callee of this form is overwriting the methods the import button calls.
                MessageBox.Show("Found more than one matching vendor in Intacct. Please choose the vendor you wish to use.",
                                Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
                ' A single row selection lets the caller receive exactly one vendor.
                vendorsGrid.DisplayLayout.Override.SelectTypeRow = UltraWinGrid.SelectType.Single
            End If
        End If
    End Sub

    Private Sub btnGetMore_Click(sender As Object, e As EventArgs) Handles btnGetMore.Click
        ' Raising the limit and running DoFind again keeps the current filter and rebuilds the
        ' list from the top with more rows.
        _currentReturnable += MAX_RETURNED
        DoFind()
    End Sub

    ''' <summary>
    ''' The count includes the row itself, so true means at least one other selected row has the
    ''' same Id ignoring case; "acme" and "ACME" together return true, and the loop stops at the
    ''' second match.
    ''' </summary>
    Private Function containsMatches(ByVal vendorRow As UltraWinGrid.UltraGridRow, ByVal selectedRowsCollection As UltraWinGrid.SelectedRowsCollection) As Boolean
        Dim rowName As String = vendorRow.Cells("Name").Value.ToString.ToUpper
        Dim matchCount As Integer = 0

        For Each row As UltraWinGrid.UltraGridRow In selectedRowsCollection
            If row.Cells("Name").Value.ToString.ToUpper = rowName Then
                matchCount += 1
                If matchCount > 1 Then
                    Exit For
                End If
            End If
        Next

        Return matchCount > 1
    End Function
End Class
