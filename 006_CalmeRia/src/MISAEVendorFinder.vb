Imports IxviLor.Client.MISourceComponent
Imports IxviLor.ClientGlobals
Imports IxviLor.SharedGlobals

''' <summary>
''' Lists accounts-payable vendors read from the AP0015 view a page at a time and imports the
''' selected ones into the MISUPL supplier table. DoFind turns the find box into a browse filter
''' kept in vendorFilter, and GetFirst and the Get More button both call ReadAPVendors, which uses
''' lastVendor to continue from where the previous page stopped. DoImportSelected reads each chosen
''' vendor's full view record by ID, then either updates the matching supplier or adds a new one,
''' with CopyAPFields doing the shared field mapping. The view is the source for names, terms,
''' currency, status and tax fields; address and contact fields come from the grid row.
''' </summary>
Public Class MISAEVendorFinder
    Inherits MIAccountingVendorFinder

    Public Sub New(Optional ByVal forFind As Boolean = False)
        MyBase.New(forFind)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' The resource set name joins the assembly name, ".SAERes" and the upper-cased
        ' three-letter language code, so an English culture looks up a set ending in ".SAERes"
        ' followed by "ENG".
        Dim at As System.Reflection.Assembly = Me.GetType().Assembly
        Dim culture As String = System.Windows.Forms.Application.CurrentCulture.ThreeLetterISOLanguageName.ToUpper()
        rmLocal = New System.Resources.ResourceManager(at.GetName().Name & ".SAERes" & culture, at)

        ' The session must be logged on before UsingMulticurrency is asked and before any view is
        ' opened.
        acctXfc.LogOn(False, False)
        If acctXfc.UsingMulticurrency() Then
            multicurrency = True
        End If

    End Sub

    ''' <summary>
    ''' Browse filter built by DoFind from the find box; an empty string means every vendor.
    ''' </summary>
    Public vendorFilter As String = ""
    ''' <summary>
    ''' VENDORID of the last record on the current page, used as the starting point of the next
    ''' page; empty means start from the beginning.
    ''' </summary>
    Private lastVendor As String = ""
    ''' <summary>
    ''' True when the last read stopped at the page limit, so more vendors may follow.
    ''' </summary>
    Private moreVendors As Boolean = False
    ''' <summary>
    ''' Set once in the constructor; decides whether the Currency column is shown.
    ''' </summary>
    Private multicurrency As Boolean = False

    Private Sub MISAEImportVendors_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' In import mode the grid may select as many rows as the table holds when the form loads;
        ' in find mode the base class's limit is kept.
        If Not Me.useForFind Then
            Me.vendorsGrid.DisplayLayout.Bands.Item(0).Override.MaxSelectedRows = Me.myTable.Rows.Count
        End If

        If Me.multicurrency Then
            Me.vendorsGrid.DisplayLayout.Bands(0).Columns("Currency").Hidden = False
        End If
    End Sub

    Private Sub MISAEVendorFinder_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        ' The import button is visible only in import mode, so it decides which help topic is
        ' shown.
        If Me.btnImport.Visible Then
            Help.ShowHelp(Me, HelpIndex.HelpFileName, HelpNavigator.TopicId, HelpIndex.MISAEVendorFinder_import)
        Else
            Help.ShowHelp(Me, HelpIndex.HelpFileName, HelpNavigator.TopicId, HelpIndex.MISAEVendorFinder_base)
        End If
        hlpevent.Handled = True
    End Sub

    Protected Overrides Sub GetFirst()
        ' Clearing the bookmark makes ReadAPVendors start from the first matching vendor instead
        ' of continuing the previous page.
        Me.lastVendor = ""
        ReadAPVendors()
    End Sub

    Private Sub btnGetMore_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGetMore.Click
        Me.myTable.Clear()
        ' ClearErrors runs here only when a further page exists; ReadAPVendors clears errors again
        ' in either case.
        If Me.moreVendors Then
            Me.acctXfc.ClearErrors()
        End If
        ReadAPVendors()
    End Sub

    Protected Overrides Sub DoFind()
        MyBase.DoFind()
        ' For find type "StartsWith" and text " Acme ", the trimmed and encoded text gives
        ' VENDNAME LIKE "Acme%"; "Contains" gives "%Acme%" and "EndsWith" gives "%Acme".
        Select Case Me.findType.Value
            Case Is = "StartsWith"
                Me.vendorFilter = "VENDNAME LIKE """ & MIEncoding.DataSetFilterEncode(Trim(Me.findText.Text)) & "%"""
            Case Is = "Contains"
                Me.vendorFilter = "VENDNAME LIKE ""%" & MIEncoding.DataSetFilterEncode(Trim(Me.findText.Text)) & "%"""
            Case Is = "EndsWith"
                Me.vendorFilter = "VENDNAME LIKE ""%" & MIEncoding.DataSetFilterEncode(Trim(Me.findText.Text)) & """"
            Case Else
                Me.vendorFilter = ""
        End Select

        ' Read the records
        GetFirst()
    End Sub

    Protected Overrides Sub DoImportSelected()
        Dim apobj As Object
        Dim factor As Integer

        ' Without the vendor permission nothing is imported and the form stays open.
        If Not MIPermissions.CheckPermission(IxviLor.Globals.gPermissions.MaintainSuppliers, True) Then
            Exit Sub
        End If

        If vendorsGrid.Selected.Rows.Count = 0 Then
            MessageBox.Show(rmLocal.GetString("selectVendorRowFirst"), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            Exit Sub
        End If

        Dim cnt As Integer = 0
        Dim ecnt As Integer = 0
        ' A one-table source on MISUPL with page size 1 is used to look up and save one supplier
        ' at a time.
        Using mysrc As New IxviLor.Client.MISourceComponent.MISourceComponent
            Dim uplstruct As New IxviLor.Client.MISourceComponent.MyStructureClass
            uplstruct.TableName = "MISUPL"
            uplstruct.IsReadOnly = True
            uplstruct.PageSize = 1
            uplstruct.ImplicitList = ""
            Dim uplcol As New IxviLor.Client.MISourceComponent.MyColClass
            uplcol.Add(uplstruct)
            mysrc.ListCollection = uplcol
            mysrc.CreateDataSet(False, False)
            Dim mysupl As DataTable = mysrc.DS.Tables("MISUPL")

            Try
                ' Open the views
                CType(acctXfc, MISAEInterface).OpenView(apobj, "AP0015", True)

                For Each row As Infragistics.Win.UltraWinGrid.UltraGridRow In vendorsGrid.Selected.Rows
                    ' The supplier ID column length comes from the table definition; for a length
                    ' of 12, a 15-character vendor ID keeps only its first 12 characters.
                    Dim ln As Integer = CInt(IxviLor.TblDefManager.MITblDefManager.GetFieldDef("MISUPL", "suplId", True)("LENGTH"))
                    Dim vendorId As String = MIUtils.CleanPKString(CStr(row.Cells("Name").Value), False, False, True)
                    If vendorId.Length > ln Then
                        vendorId = vendorId.Substring(0, ln)
                    End If
                    apobj.Fields.FieldByName("VENDORID").SetValue(CStr(row.Cells("Name").Value), False)
                    ' A vendor the view cannot read by this ID is skipped without any message and
                    ' is not counted.
                    If apobj.Read(False) Then
                        Dim pk() As String = {vendorId}
                        mysrc.ReadOne("MISUPL", pk, False, 5)
                        ' A row found means the supplier already exists and is updated in place;
                        ' otherwise a new supplier row is added.
                        If mysrc.DS.Tables("MISUPL").Rows.Count > 0 Then
                            Dim dr As DataRow = mysrc.DS.Tables("MISUPL").Rows(0)
                            ' update an existing vendor
                            CopyAPFields(apobj, row, dr)
                            If CBool(MIConfigManager.Options("poTaxSw")) Then
                                ' The tax group is copied and flushed only when it differs from
                                ' the view's value.
                                If CType(acctXfc, MISAEInterface).MICompareEqual(dr.Item("txGroup"), apobj.Fields.FieldByName("CODETAXGRP").Value) = False Then
                                    CType(acctXfc, MISAEInterface).CopyField(apobj, Nothing, dr, "CODETAXGRP", "txGroup", False, True)
                                    mysrc.FlushDT("MISUPL", "txGroup", dr)
                                End If
                                ' Tax classes and registration numbers 1 to 5 map to the view's
                                ' TAXCLASS1..5 and IDTAXREGI1..5 fields.
                                For factor = 1 To 5
                                    CType(acctXfc, MISAEInterface).CopyField(apobj, Nothing, dr, "TAXCLASS" & CStr(factor), "taxClass" & CStr(factor), True, False)
                                    CType(acctXfc, MISAEInterface).CopyField(apobj, Nothing, dr, "IDTAXREGI" & CStr(factor), "taxReg" & CStr(factor), True, False)
                                Next
                            End If
                            ' Only a row that the copies actually changed is saved, so an
                            ' unchanged supplier is neither written nor counted.
                            If dr.RowState = DataRowState.Modified Then
                                mysrc.Update()
                                If MIShowErrors.CheckForErrors(mysrc.ErrorTable, Me.Text, True, False, "") Then
                                    ' Answering No stops the loop and leaves the remaining
                                    ' selected rows unprocessed; Yes discards this row's changes
                                    ' and moves on.
                                    If MessageBox.Show(rmLocal.GetString("askContinue"), Me.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                                        Exit For
                                    Else
                                        dr.Delete()
                                        dr.AcceptChanges()
                                    End If
                                Else
                                    ' ecnt counts suppliers updated without errors, and cnt counts
                                    ' suppliers created.
                                    ecnt += 1
                                End If
                                ' Accepting changes after each row keeps a failed or saved row
                                ' from being written again by the next Update.
                                mysrc.DS.AcceptChanges()
                            End If
                        Else
                            ' Create a new entry
                            Dim dr As DataRow = mysupl.NewRow()
                            ' The new supplier's key is the cleaned and truncated form of the ID
                            ' that was used to read the view.
                            dr("suplId") = vendorId
                            CopyAPFields(apobj, row, dr)
                            If CBool(MIConfigManager.Options("poTaxSw")) Then
                                CType(acctXfc, MISAEInterface).CopyField(apobj, Nothing, dr, "CODETAXGRP", "txGroup", False, True)
                                For factor = 1 To 5
                                    CType(acctXfc, MISAEInterface).CopyField(apobj, Nothing, dr, "TAXCLASS" & CStr(factor), "taxClass" & CStr(factor), False, False)
                                    CType(acctXfc, MISAEInterface).CopyField(apobj, Nothing, dr, "IDTAXREGI" & CStr(factor), "taxReg" & CStr(factor), False, False)
                                Next
                            End If
                            mysupl.Rows.Add(dr)
                            If CBool(MIConfigManager.Options("poTaxSw")) Then
                                mysrc.FlushDT("MISUPL", "txGroup", dr)
                            End If
                            mysrc.Update()
                            If MIShowErrors.CheckForErrors(mysrc.ErrorTable, Me.Text, True, False, "") Then
                                If MessageBox.Show(rmLocal.GetString("askContinue"), Me.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                                    Exit For
                                Else
                                    dr.Delete()
                                    dr.AcceptChanges()
                                End If
                            Else
                                cnt += 1
                            End If
                            mysrc.DS.AcceptChanges()
                        End If
                    End If
                Next
            Catch ex As Exception
                ' Any exception ends the whole loop; the suppliers saved before it remain and are
                ' still reported in the summary below.
                CType(acctXfc, MISAEInterface).ReportSAEError(ex)
            End Try
        End Using
        ' The all-exist message also appears when every selected row failed, was skipped or was
        ' unchanged.
        If cnt > 0 OrElse ecnt > 0 Then
            MessageBox.Show(MIUtils.MessageReplace(rmLocal, "vendorImportSuccess", New String() {cnt.ToString, ecnt.ToString}), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
        Else
            MessageBox.Show(rmLocal.GetString("vendorsAllExist"), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
        End If

        ' The form closes after any import attempt, including one stopped by the user or by an
        ' exception.
        Me.Close()

    End Sub

    ''' <summary>
    ''' tblvw must already hold the vendor's record read by VENDORID; gridRow supplies values
    ''' captured when the page was browsed.
    ''' </summary>
    Private Sub CopyAPFields(ByRef tblvw As Object, ByRef gridRow As Infragistics.Win.UltraWinGrid.UltraGridRow, ByRef dr As DataRow)
        CType(acctXfc, MISAEInterface).CopyField(tblvw, Nothing, dr, "SHORTNAME", "shortName", True, False)
        CType(acctXfc, MISAEInterface).CopyField(tblvw, Nothing, dr, "VENDNAME", "name", True, False)
        CType(acctXfc, MISAEInterface).CopyField(Nothing, gridRow, dr, "Address1", "adr1", True, False)
        CType(acctXfc, MISAEInterface).CopyField(Nothing, gridRow, dr, "Address2", "adr2", True, False)
        CType(acctXfc, MISAEInterface).CopyField(Nothing, gridRow, dr, "Address3", "adr3", True, False)
        CType(acctXfc, MISAEInterface).CopyField(Nothing, gridRow, dr, "Address4", "adr4", True, False)
        CType(acctXfc, MISAEInterface).CopyField(Nothing, gridRow, dr, "City", "city", True, False)
        CType(acctXfc, MISAEInterface).CopyField(Nothing, gridRow, dr, "State", "state", True, False)
        CType(acctXfc, MISAEInterface).CopyField(Nothing, gridRow, dr, "Zip", "zip", True, False)
        CType(acctXfc, MISAEInterface).CopyField(Nothing, gridRow, dr, "Country", "country", True, False)
        CType(acctXfc, MISAEInterface).CopyField(Nothing, gridRow, dr, "Phone", "phone", True, False)
        CType(acctXfc, MISAEInterface).CopyField(Nothing, gridRow, dr, "Fax", "fax", True, False)
        CType(acctXfc, MISAEInterface).CopyField(Nothing, gridRow, dr, "Contact", "contact", True, False)
        ' The grid's Email column was filled from EMAIL2, so email1 and email2 both come from that
        ' view field.
        CType(acctXfc, MISAEInterface).CopyField(Nothing, gridRow, dr, "Email", "email1", True, False)
        CType(acctXfc, MISAEInterface).CopyField(tblvw, Nothing, dr, "TERMSCODE", "terms", True, False)
        ' With multicurrency off, every supplier gets the configured home currency and the view's
        ' currency and rate type are ignored.
        If CBool(MIConfigManager.Options("multiCurSw")) Then
            CType(acctXfc, MISAEInterface).CopyField(tblvw, Nothing, dr, "CURNCODE", "cur", True, True)
            CType(acctXfc, MISAEInterface).CopyField(tblvw, Nothing, dr, "RATETYPE", "rateType", True, True)
        Else
            dr.Item("cur") = MIConfigManager.Options("homeCur")
        End If

        ' Status codes are 0 for active and 1 for inactive.
        If CBool(gridRow.Cells("Active").Value) Then
            dr("supStatus") = 0
        Else
            dr("supStatus") = 1
        End If

        Dim actv As Integer
        If tblvw.Fields.FieldByName("SWACTV").Value Then
            actv = 0    ' active
        Else
            actv = 1    ' inactive
        End If

        ' The view's SWACTV value replaces the grid's status whenever they differ, so the final
        ' status always follows the view record.
        If dr("supStatus") <> actv Then
            dr.Item("supStatus") = actv
        End If
        CType(acctXfc, MISAEInterface).CopyField(tblvw, Nothing, dr, "EMAIL2", "email2", True, False)
        CType(acctXfc, MISAEInterface).CopyField(tblvw, Nothing, dr, "WEBSITE", "website", True, False)
    End Sub

    Private Sub ReadAPVendors()
        Dim apobj As Object

        acctXfc.ClearErrors()

        Me.myTable.Clear()

        Dim filter As String
        ' Counts down from the page limit; reaching zero marks a full page.
        Dim retCount As Integer = MAX_RETURNED
        CType(acctXfc, MISAEInterface).OpenView(apobj, "AP0015", True)
        apobj.Init()
        filter = Me.vendorFilter
        ' The bookmark is added to any name filter, for example VENDNAME LIKE "Acme%" AND VENDORID
        ' >= "V100".
        If Me.lastVendor.Trim.Length > 0 Then
            If filter.Trim.Length > 0 Then
                filter = filter & " AND "
            End If
            ' Because the comparison is >=, the last vendor of the previous page is fetched again
            ' as the first row of the next page.
            filter = filter & "VENDORID >= """ & Me.lastVendor & """"
        End If

        apobj.Browse(filter, True)
        Do While apobj.Fetch(False)
            Dim dr As DataRow = Me.myTable.NewRow
            dr("Name") = apobj.Fields.FieldByName("VENDORID").Value
            dr("Company") = apobj.Fields.FieldByName("VENDNAME").Value
            dr("Address1") = apobj.Fields.FieldByName("TEXTSTRE1").Value
            dr("Address2") = apobj.Fields.FieldByName("TEXTSTRE2").Value
            dr("Address3") = apobj.Fields.FieldByName("TEXTSTRE3").Value
            dr("Address4") = apobj.Fields.FieldByName("TEXTSTRE4").Value
            dr("City") = apobj.Fields.FieldByName("NAMECITY").Value
            dr("State") = apobj.Fields.FieldByName("CODESTTE").Value
            dr("Zip") = apobj.Fields.FieldByName("CODEPSTL").Value
            dr("Country") = apobj.Fields.FieldByName("CODECTRY").Value
            dr("Phone") = apobj.Fields.FieldByName("TEXTPHON1").Value
            dr("Fax") = apobj.Fields.FieldByName("TEXTPHON2").Value
            dr("Email") = apobj.Fields.FieldByName("EMAIL2").Value
            dr("Contact") = apobj.Fields.FieldByName("NAMECTAC").Value
            dr("Currency") = apobj.Fields.FieldByName("CURNCODE").Value
            dr("Active") = apobj.Fields.FieldByName("SWACTV").Value
            Me.myTable.Rows.Add(dr)
            retCount -= 1
            ' The loop stops on the page limit without fetching further, so the view still holds
            ' the last row added.
            If retCount = 0 Then
                Exit Do
            End If
        Loop

        ' A page that ends exactly at the limit shows Get More even if no vendor follows; the next
        ' page then holds only the repeated last vendor.
        If retCount = 0 Then
            Me.moreVendors = True
            ' The view's current record is the last row added to the page, so its ID becomes the
            ' starting point of the next read.
            Me.lastVendor = CStr(apobj.Fields.FieldByName("VENDORID").Value)
            Me.btnGetMore.Show()
        Else
            Me.moreVendors = False
            Me.lastVendor = ""
            Me.btnGetMore.Hide()
        End If
    End Sub

End Class
