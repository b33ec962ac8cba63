Imports System.Reflection
Imports IxviLor

Public Class MISPTItemFinder

#Region "Variables"
  Private ReadOnly _btnFindXLoc As Integer
  Private _exporter As Object
#End Region

  ''' <summary>
  ''' Builds the finder in the given mode. The base constructor receives the mode first, and the
  ''' designer controls must exist before any line below touches btnFind, findType or the base
  ''' buttons. If dialogTitle is Nothing, the designer caption is kept.
  ''' </summary>
  Public Sub New(ByVal mode As Integer, Optional ByVal dialogTitle As String = Nothing)
    MyBase.New(mode)
    'This call is required by the windows form designer
    InitializeComponent()
    'Add any initialization after the InitializeComponent Call

    Dim currentAssem As Assembly = Me.GetType.Assembly
    Dim currentLangSpecific As String = Application.CurrentCulture.ThreeLetterISOLanguageName.ToUpper
    ' Loads strings from a resource set named after the assembly plus "SPTRes" and the upper-cased
    ' three-letter language code. For example, English gives "<assembly>.SPTResENG". Every
    ' rmLocal.GetString call below reads from this set.
    rmLocal = New System.Resources.ResourceManager(currentAssem.GetName.Name & ".SPTRes" & currentLangSpecific, currentAssem)

    If Not dialogTitle Is Nothing Then
      Me.Text = dialogTitle
    End If
    ' Keeps the designer X position of btnFind (656). This is needed because findType_ValueChanged
    ' moves the button onto findTo's spot and needs this value to move it back when "Range" is
    ' chosen.
    _btnFindXLoc = Me.btnFind.Location.X

    ' Import Range stays hidden until findType_ValueChanged selects "Range" in pick mode.
    Me.btnImportRange.Hide()
    ' In pick mode the dialog imports items, so Select is hidden and Cancel becomes "Done". In the
    ' other modes the import and template controls are hidden, leaving plain selection.
    If mode = MIAccountingItemFinder.FinderMODE.fmPickItems Then
      Me.btnSelect.Hide()
      Me.btnCancel.Text = "Done"
    Else
      Me.btnImport.Hide()
      Me.templateItemId.Hide()
      Me.useTemplate.Hide()
      Me.btnSelectAll.Hide()
    End If
    Me.btnGetMore.Hide()
    Try
      ' Removing index 1 three times shifts the list each time. From All, StartsWith, Contains,
      ' EndsWith, Range it takes out StartsWith, Contains and EndsWith, leaving only All and
      ' Range. If the list is shorter, the exception is swallowed and construction continues.
      Me.findType.Items.RemoveAt(1)
      Me.findType.Items.RemoveAt(1)
      Me.findType.Items.RemoveAt(1)
    Catch e As Exception

    End Try
  End Sub

  Private Sub MISPTItemFinder_Load(sender As Object, e As EventArgs) Handles Me.Load
    If Not Me.DesignMode Then
      Try
        ' Setting "All" raises findType_ValueChanged, which hides the To box and moves Find onto
        ' its spot. The grid columns are then hidden; if a column is absent, the error is ignored.
        Me.findType.Value = "All"
        Me.inventoryGrid.DisplayLayout.Bands(0).Columns("Type").Hidden = True
        Me.inventoryGrid.DisplayLayout.Bands(0).Columns("Cost").Hidden = True
      Catch ex As Exception

      End Try
    End If
  End Sub

  ''' <summary>
  ''' Loads the grid with every item. GetAllInventoryItems filters only when the type is exactly
  ''' "Range", so "ALL" exports everything.
  ''' </summary>
  Protected Overrides Sub GetFirst()
    GetResults("ALL")
  End Sub

  ''' <summary>
  ''' Runs one search: log on if needed, confirm the company, export to a fresh temp file, then fill
  ''' salesItemTable from that file. Both the error table and salesItemTable are cleared first, so
  ''' each search replaces the previous results.
  ''' </summary>
  Private Sub GetResults(ByVal searchType As String)
    Me.acctXfc.ClearErrors()
    Me.salesItemTable.Clear()
    Dim filename As String
    Dim seq As Integer = 0
    filename = ClientGlobals.MIUtils.GetSafeTempFileName(seq)
    If Not Me.acctXfc.IsLoggedOn Then
      ' If log-on fails, the form is closed and an error row is recorded. Nothing is exported.
      If Not Me.acctXfc.LogOn(False, False) Then
        Me.Close()
        MIAccountingInterface.InsertErrRow(Me.acctXfc.errTable, 0, "", Me.rmLocal.GetString("SPTnoLogin"), 0, "", "", False)
        Exit Sub
      End If
    End If

    ' If the company name has changed, then the user probably signed out of one
    ' company and signed into another. Therefore, we will log out and then
    ' back into the rea company.
    If Not CType(Me.acctXfc, MISPTInterface).VerifyCompany(False) Then
      ' A company mismatch records an error row and stops before any export, so the grid stays
      ' empty.
      MIAccountingInterface.InsertErrRow(Me.acctXfc.errTable, 0, "", Me.rmLocal.GetString("SPTcompanyChange"), 0, "", "", False)
      Exit Sub
    End If

    ' findText and findTo are passed on every search but are only used as bounds when searchType
    ' is "Range".
    GetAllInventoryItems(filename, searchType, findText.Text, findTo.Text)
    ProcessInventoryXML(filename)
    System.IO.File.Delete(filename)

  End Sub

  ''' <summary>
  ''' Drives the late-bound exporter, writing the selected inventory fields as XML to filename.
  ''' ProcessInventoryXML depends on the element names this field list produces. Any exception
  ''' becomes an error row and is shown at once, and the file may then be missing for the parse that
  ''' follows.
  ''' </summary>
  Private Sub GetAllInventoryItems(ByVal filename As String, Optional ByVal searchType As String = "ALL", Optional ByVal strFrom As String = "", Optional ByVal strTo As String = "")

    Me._exporter = CType(Me.acctXfc, MISPTInterface).CreateExporter(PeachtreeXMLExportType.Items)

    Try
      With Me._exporter
        ' The field list should stay in step with GetInventoryItemsByType, which exports the same
        ' fields.
        .ClearExportFieldList() 'Makes sure there are no leftover fields from the previous export

        .AddToExportFieldList(0)    'extList
        .AddToExportFieldList(1)    'Name
        .AddToExportFieldList(470)  'UseDescForSaleTSw
        .AddToExportFieldList(2)    'IsInactive
        .AddToExportFieldList(18)   'Description
        .AddToExportFieldList(3)    'Reorder point (MIN)
        .AddToExportFieldList(27)   'On Hand
        .AddToExportFieldList(23)   'QTY on PO
        .AddToExportFieldList(238)  'Stocking unit of measure
        .AddToExportFieldList(17)   'Item Type

        'This code will check for and set any search options if necessary
        ' Set export file name
        .SetFileType(1) 'XML Export file format
        .SetFilename(filename)    'Output file name path
        'Filter for specific range only
        If searchType = "Range" Then
          ' The range filter is only applied for "Range". All other search types export the whole
          ' item list.
          .SetFilterValue(0, 0, strFrom, strTo)
        End If
        .Export()
        '---------------------
      End With

    Catch ex As Exception
      MIAccountingInterface.InsertErrRow(Me.acctXfc.errTable, 0, "", Me.rmLocal.GetString("sptErrPrefix") + ex.Message, 0, "", "", False)
      ClientGlobals.MIShowErrors.CheckForErrors(Me.acctXfc.errTable, "", True, False, "")
    End Try

  End Sub

  ''' <summary>
  ''' Performs the same export as GetAllInventoryItems, with the same fields, file type and range
  ''' filter. ImportRange is its caller.
  ''' </summary>
  Private Sub GetInventoryItemsByType(ByVal filename As String, Optional ByVal searchType As String = "ALL", Optional ByVal strFrom As String = "", Optional ByVal strTo As String = "")

    Me._exporter = CType(Me.acctXfc, MISPTInterface).CreateExporter(PeachtreeXMLExportType.Items)

    Try
      With Me._exporter
        'Make sure there are no leftover fields from the previous export
        .ClearExportFieldList()

        ''Fields to be exported to the SPT XML file in proper order

        .AddToExportFieldList(0)    'extList
        .AddToExportFieldList(1)    'Name
        .AddToExportFieldList(470)  'UseDescForSaleTSw
        .AddToExportFieldList(2)    'IsInactive
        .AddToExportFieldList(18)   'Description
        .AddToExportFieldList(3)    'Reorder point (MIN)
        .AddToExportFieldList(27)   'On Hand
        .AddToExportFieldList(23)   'QTY on PO
        .AddToExportFieldList(238)  'Stocking unit of measure
        .AddToExportFieldList(17)   'Item Type

        'This code will check for and set any search options if necessary


        ' Set export file name
        .SetFileType(1) 'XML Export file format
        .SetFilename(filename)    'Output file name path


        'Filter for specific range only
        If searchType = "Range" Then
          .SetFilterValue(0, 0, strFrom, strTo)
        End If
        .Export()

        '---------------------
      End With

    Catch ex As Exception
      MIAccountingInterface.InsertErrRow(Me.acctXfc.errTable, 0, "", Me.rmLocal.GetString("sptErrPrefix") & ex.Message, 0, "", "", False)
      ClientGlobals.MIShowErrors.CheckForErrors(Me.acctXfc.errTable, "", True, False, "")
    End Try

  End Sub


  ''' <summary>
  ''' Parses the exported file and adds one salesItemTable row per PAW_Item element whose class
  ''' description is accepted. Child elements are matched by name, so their order in the file does
  ''' not matter.
  ''' </summary>
  Private Sub ProcessInventoryXML(ByVal filename As String)
    Dim row As DataRow
    Dim fieldname As String

    ' Serialized items count only when the lot-tracking option is on and the lot licence check
    ' also passes.
    Dim hasLotTrack As Boolean = CBool(IxviLor.ClientGlobals.MIConfigManager.Options("lotTrackSw")) AndAlso ClientGlobals.MIPermissions.CheckLicense(gLicenseTypes.SLT, False, Nothing)

    Try
      Dim doc As New Xml.XmlDocument
      ' With no resolver, the file's external DTDs and entities are not fetched while loading.
      doc.XmlResolver = Nothing
      doc.Load(filename)
      Dim nodeList As Xml.XmlNodeList = doc.GetElementsByTagName("PAW_Item")
      Dim n1 As Xml.XmlNode
      For Each n1 In nodeList
        row = Me.salesItemTable.NewRow
        ' String columns start as empty text so that later CStr calls on Name, FullName and Descr
        ' get a value even when an element is missing.
        row("Name") = ""
        row("FullName") = ""
        row("DispFullName") = ""
        row("GroupName") = ""
        row("Descr") = ""
        'Create a row in the table for every qualifying element in the XML file
        Dim row_ok As Boolean = False
        For nodepos As Integer = 0 To n1.ChildNodes.Count - 1
          fieldname = n1.ChildNodes(nodepos).Name
          'PICK only accounts and items here.
          Select Case fieldname
            Case "ID"
              row("Name") = n1.ChildNodes(nodepos).InnerText
              row("FullName") = n1.ChildNodes(nodepos).InnerText
            Case "isInactive"
              ' Only the exact text "TRUE" marks the item inactive. Any other value, including
              ' "true" or an empty value, leaves it active.
              If n1.ChildNodes(nodepos).InnerText = "TRUE" Then
                row("Active") = False
              Else
                row("Active") = True
              End If
            Case "Description"
              row("Descr") = n1.ChildNodes(nodepos).InnerText
            Case "Minimum_Stock"
              'Set ReorderPoint from the MIN column in SPT
              row("ReorderPoint") = n1.ChildNodes(nodepos).InnerText
            Case "QuantityOnHand"
              row("OnHand") = n1.ChildNodes(nodepos).InnerText
            Case "Stocking_UM"
              row("StockUOfM") = n1.ChildNodes(nodepos).InnerText
            Case "Last_Unit_Cost"
              row("Price") = n1.ChildNodes(nodepos).InnerText
            Case "Class_Description"
              ' Maps the class description to a finder type and a tracking mode. For example,
              ' "Serialized Assembly" becomes an assembly with serial tracking when hasLotTrack is
              ' True, and is skipped otherwise. "Master Stock item" and unknown classes are never
              ' added.
              Select Case n1.ChildNodes(nodepos).InnerText
                Case "Stock item", "Substock item"
                  row("Type") = MIAccountingItemFinder.AccountingItemTypes.inventoryItem
                  row("track") = IxviLor.Globals.gItemTrack.gItemTrack_None
                  row_ok = True
                Case "Master Stock item"
                  row_ok = False
                Case "Assembly"
                  row("Type") = MIAccountingItemFinder.AccountingItemTypes.inventoryAssembly
                  row("track") = IxviLor.Globals.gItemTrack.gItemTrack_None
                  row_ok = True
                Case "Serialized Stock item"
                  If hasLotTrack Then
                    row("Type") = MIAccountingItemFinder.AccountingItemTypes.inventoryItem
                    row("track") = IxviLor.Globals.gItemTrack.gItemTrack_Serial
                    row_ok = True
                  Else
                    row_ok = False
                  End If
                Case "Serialized Assembly"
                  If hasLotTrack Then
                    row("Type") = MIAccountingItemFinder.AccountingItemTypes.inventoryAssembly
                    row("track") = IxviLor.Globals.gItemTrack.gItemTrack_Serial
                    row_ok = True
                  Else
                    row_ok = False
                  End If
                Case Else
                  row_ok = False
              End Select
              ' In pick mode, assembly classes also set AsAssembly, even when the row is about to
              ' be dropped for lack of lot tracking.
              If Me.fmode = MIAccountingItemFinder.FinderMODE.fmPickItems Then
                If (n1.ChildNodes(nodepos).InnerText = "Assembly" Or n1.ChildNodes(nodepos).InnerText = "Serialized Assembly") Then
                  row("AsAssembly") = True
                End If
              End If
            Case Else

          End Select

        Next
        If row_ok Then
          salesItemTable.Rows.Add(row)
        End If
      Next
    Catch ex As Exception
      ' Parse failures record the temp file name with the message, then show the error table. Rows
      ' added before the failure stay in salesItemTable.
      MIAccountingInterface.InsertErrRow(Me.acctXfc.errTable, 0, "", Me.rmLocal.GetString("sptErrPrefix") & ex.Message & vbCrLf & vbCrLf & "Filename: " & filename, 0, "", "", False)
      IxviLor.ClientGlobals.MIShowErrors.CheckForErrors(Me.acctXfc.errTable, "", True, False, "")
    End Try
  End Sub

  ''' <summary>
  ''' The value comparison is on the item's data value, not its display text ("Range", not "Range
  ''' From").
  ''' </summary>
  Private Sub btnFind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFind.Click
    If findType.Value = "All" Then
      GetFirst()
    Else
      GetResults(CType(findType.Value, String))
    End If
  End Sub

  Private Sub findType_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles findType.ValueChanged
    ' "Range" restores Find to its saved position beside the To box. Every other type hides the To
    ' box and puts Find in its place. Import Range is offered only in pick mode.
    If findType.Value = "Range" Then
      Me.btnFind.Location = New Point(Me._btnFindXLoc, Me.btnFind.Location.Y)
      Me.ToLabel.Show()
      Me.findTo.Show()
      If Me.fmode = FinderMODE.fmPickItems Then
        Me.btnImportRange.Show()
      End If
    Else
      Me.btnFind.Location = Me.findTo.Location
      Me.ToLabel.Hide()
      Me.findTo.Hide()
      Me.btnImportRange.Hide()
    End If
  End Sub

  Private Sub MISPTItemFinder_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles MyBase.HelpRequested
    ' btnImport is visible only in pick mode, so the import help topic is chosen there. Marking
    ' the event handled stops it from reaching the parent form.
    If Me.btnImport.Visible Then
      Help.ShowHelp(Me, ClientGlobals.HelpIndex.HelpFileName, HelpNavigator.TopicId, ClientGlobals.HelpIndex.MISPTItemFinder_import)
    Else
      Help.ShowHelp(Me, ClientGlobals.HelpIndex.HelpFileName, HelpNavigator.TopicId, ClientGlobals.HelpIndex.MISPTItemFinder_base)
    End If
    hlpevent.Handled = True

  End Sub

  Private Sub btnImportRange_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnImportRange.Click
    ' ImportRange runs only when CheckPermission returns True for this permission.
    If IxviLor.ClientGlobals.MIPermissions.CheckPermission(IxviLor.Globals.gPermissions.ImportProc, True) Then
      ImportRange()
    End If
  End Sub

  ''' <summary>
  ''' Loop through each item found in exported XML file and add it directly to the SBM database
  ''' SBM's IAF only does this 3 items at a time.
  ''' </summary>
  ''' <remarks></remarks>
  Private Sub ImportRange()

    ' The counter is reset so that the closing message counts only this run's imports.
    importedItems = 0
    Dim isAssembly As Boolean = False
    Dim Status As New MIConnectStatus
    Status.Show()
    Status.UpdateStatus("Getting Stock Items", 0)
    Try

      Me.acctXfc.ClearErrors()
      Me.salesItemTable.Clear()
      Me.btnGetMore.Hide()
      Dim iPercent As Integer
      Dim iMaxPercent As Integer
      Dim filename As String
      Dim seq As Integer = 0
      filename = ClientGlobals.MIUtils.GetSafeTempFileName(seq)
      Dim searchType As String = "Range"
      iPercent = 15

      ' Exports the range typed in findText and findTo to the temp file, then parses it into
      ' salesItemTable.
      GetInventoryItemsByType(filename, searchType, findText.Text, findTo.Text)

      Status.UpdateStatus("Processing Stock Items", iPercent)
      ' Stops before parsing when CheckForErrors returns True. The Finally block still disposes
      ' the status window.
      If IxviLor.ClientGlobals.MIShowErrors.CheckForErrors(Me.acctXfc.errTable, Me.Text, True, False, "") Then
        Return
      End If
      ProcessInventoryXML(filename)
      iPercent = 25

      For Each row As DataRow In Me.salesItemTable.Rows
        ' Assemblies are left to the assembly pass below.
        If row("AsAssembly") Then Continue For
        ' A False result from AddSBMItem ends the whole import at that item. Rows already added
        ' stay imported and no summary is shown.
        If Not AddSBMItem(CStr(row("Name")), CStr(row("FullName")),
                          IxviLor.Globals.gItemType.gItemType_INV, CStr(row("Descr")),
                          CDbl(row("ReorderPoint")), isAssembly, row("track")) Then
          Exit Sub
        Else
          iPercent += iMaxPercent
          Status.UpdateStatus(row.Item("Name"), iPercent)
        End If
      Next

      Me.salesItemTable.Clear()
      Status.UpdateStatus("Getting Assembly Items", iPercent)
      GetInventoryItemsByType(filename, searchType, findText.Text, findTo.Text)
      iPercent += 15
      Status.UpdateStatus("Processing Assembly Items", iPercent)

      If IxviLor.ClientGlobals.MIShowErrors.CheckForErrors(Me.acctXfc.errTable, Me.Text, True, False, "") Then
        Return
      End If

      ProcessInventoryXML(filename)
      iPercent += 10
      If Me.salesItemTable.Rows.Count > 0 Then
        ' Spreads 25 percent over the rows. For example, 4 rows give CInt(6.25) = 6 per row, 10
        ' rows give CInt(2.5) = 2, and more than 50 rows give 0. With no rows, iMaxPercent keeps
        ' its earlier value.
        iMaxPercent = CInt(25 / Me.salesItemTable.Rows.Count)
      End If
      For Each row As DataRow In Me.salesItemTable.Rows
        ' The same export holds the stock items that the first pass imported: only assemblies are
        ' imported here, with their track value as in the first pass.
        If Not row("AsAssembly") Then Continue For
        If Not AddSBMItem(CStr(row("Name")), CStr(row("FullName")),
                          IxviLor.Globals.gItemType.gItemType_INV, CStr(row("Descr")),
                          CDbl(row("ReorderPoint")), isAssembly, row("track")) Then
          Exit Sub
        Else
          iPercent += iMaxPercent
          Status.UpdateStatus(row.Item("Name"), iPercent)
        End If
      Next

      Status.Close()
      If importedItems > 0 Then
        Dim itemCount(0) As String
        itemCount(0) = importedItems.ToString()
        ' The count fills the "itemImportSuccess" resource message. The result is assigned to the
        ' form's Text, which becomes both the message and its caption.
        Text = IxviLor.ClientGlobals.MIUtils.MessageReplace(rmLocal, "itemImportSuccess", itemCount)
        MessageBox.Show(Text, Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
      End If

    Catch ex As Exception
      MIAccountingInterface.InsertErrRow(Me.acctXfc.errTable, 0, "", Me.rmLocal.GetString("sptErrPrefix") + ex.Message, 0, "", "", False)
      ' Closing is wrapped on its own so that a failure here cannot hide the original error, which
      ' is shown next.
      Try
        Status.Close()
      Catch
      End Try
      IxviLor.ClientGlobals.MIShowErrors.CheckForErrors(Me.acctXfc.errTable, "", True, False, "")
    Finally
      Status.Dispose()
    End Try
  End Sub

  Private Sub findText_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles findText.KeyPress
    ' The Enter key (character 13) in either search box runs the same search as clicking Find.
    If e.KeyChar = Convert.ToChar(13) Then btnFind_Click(sender, e)
  End Sub

  Private Sub findTo_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles findTo.KeyPress
    If e.KeyChar = Convert.ToChar(13) Then btnFind_Click(sender, e)
  End Sub
End Class
