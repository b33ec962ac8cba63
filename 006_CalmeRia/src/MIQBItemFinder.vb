Imports Interop.QBFC12
Imports IxviLor.NetControlLibrary
Imports IxviLor.Client

Public Class MIQBItemFinder
    ''' <summary>
    ''' Holds the full name of the last inventory item read. GetFirst and btnGetMore_Click store it,
    ''' and the next Get More request starts its name range from it. lastAssembly and lastNonInv do
    ''' the same for assemblies and non-inventory items.
    ''' </summary>
    Private lastPart As String = ""
    Private lastAssembly As String = ""
    Private lastNonInv As String = ""
    ''' <summary>
    ''' Set when the last page of that item type came back full (count equal to MAX_RETURNED), which
    ''' means more items may remain. btnGetMore_Click queries only the types whose flag is set, and
    ''' hides the button once all three flags are False.
    ''' </summary>
    Private moreParts As Boolean = False
    Private moreAssemblies As Boolean = False
    Private moreNonInv As Boolean = False
    ''' <summary>
    ''' Holds the designer X position of btnFind. findType_ValueChanged uses it to move the button
    ''' back when Range mode shows the To box.
    ''' </summary>
    Private btnFindXLoc As Integer
    ''' <summary>
    ''' Maps a unit-of-measure set name to the name of its base unit. GetUnitsOfMeasure fills it
    ''' once, and every item loop reads it to fill StockUOfM.
    ''' </summary>
    Dim unitsOfMeasureSets As New Hashtable
    ''' <summary>
    ''' Guards GetUnitsOfMeasure so the set query runs at most once per dialog instance.
    ''' </summary>
    Dim readUOfM As Boolean = False
    ''' <summary>
    ''' Copy of the constructor's mode. A value of 1 adds non-inventory items to every listing and
    ''' search; any other value lists only inventory and assembly items.
    ''' </summary>
    Private findMode As Integer = 0

    ''' <summary>
    ''' Mode 1 shows Import, the template controls and Select All, and hides Select. Any other mode
    ''' keeps Select and hides the import controls. A dialogTitle, when given, replaces the designer
    ''' caption.
    ''' </summary>
    Public Sub New(ByVal mode As Integer, Optional ByVal dialogTitle As String = Nothing)
        MyBase.New(mode)
        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        Dim de As System.Reflection.Assembly = Me.GetType.Assembly
        ' The three-letter ISO language code is upper-cased and appended to the resource base
        ' name. Under an English culture, an assembly named X loads X.QBResENG. rmLocal then
        ' supplies the localized status and error messages used throughout this class.
        Dim localeID As String = Application.CurrentCulture.ThreeLetterISOLanguageName.ToUpper
        rmLocal = New System.Resources.ResourceManager(de.GetName.Name + ".QBRes" + localeID, de)
        ' This is read after InitializeComponent, so it captures the designer position (656)
        ' before any find mode moves the button.
        Me.btnFindXLoc = Me.btnFind.Location.X

        If dialogTitle IsNot Nothing Then
            Me.Text = dialogTitle
        End If
        ' no import range button for QB
        Me.btnImportRange.Hide()
        If mode = 1 Then
            btnSelect.Hide()
        Else
            Me.btnImport.Hide()
            Me.templateItemId.Hide()
            Me.useTemplate.Hide()
            Me.btnSelectAll.Hide()
        End If
        Me.findMode = mode
    End Sub

    Private Sub MIQBItemFinder_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The query runs only at run time, because in the designer there is no accounting
        ' connection to load from.
        If Not Me.DesignMode Then
            ' Starts in All mode so the first view is the unfiltered list that GetFirst loads.
            Me.findType.Value = "All"
            cmbFromLocation.Hide()
            ' get first sales items in list
            Me.GetFirst()
            ' None of this class's queries ever fill Price, so the column is hidden.
            Me.inventoryGrid.DisplayLayout.Bands(0).Columns("Price").Hidden = True
        End If

    End Sub
    ''' <summary>
    ''' Get the first inventory, assembly and non-inventory items from the accounting company
    ''' </summary>
    Protected Overrides Sub GetFirst()

        ' Logs on on demand: if no session exists, LogOn is tried, and nothing is loaded when it
        ' fails. Units of measure are read before the item loops because each loop looks up
        ' StockUOfM in unitsOfMeasureSets.
        If acctXfc.IsLoggedOn OrElse acctXfc.LogOn(False, False) Then
            ' get list of units of measure now
            If Not readUOfM Then GetUnitsOfMeasure()
            ' Errors and earlier rows are cleared first, so the grid shows only this fetch.
            ' ClearRequests empties the message set so it carries just the one query appended
            ' next.
            acctXfc.ClearErrors()
            Me.salesItemTable.Clear()
            DirectCast(acctXfc, MIQBInterface).ClearRequests()
            ' Three queries run one after another: inventory, then assembly, then non-inventory in
            ' mode 1. Each is capped at MAX_RETURNED, includes inactive items, and returns only
            ' the elements added to IncludeRetElementList.
            Dim itemQueryRq As IItemInventoryQuery = DirectCast(acctXfc, MIQBInterface).msgSetRq.AppendItemInventoryQueryRq()
            ' what can we pop in here? List?
            itemQueryRq.ORListQueryWithOwnerIDAndClass.ListWithClassFilter.ActiveStatus.SetValue(ENActiveStatus.asAll)
            itemQueryRq.ORListQueryWithOwnerIDAndClass.ListWithClassFilter.MaxReturned.SetValue(MAX_RETURNED)
            itemQueryRq.IncludeRetElementList.Add("Name")
            itemQueryRq.IncludeRetElementList.Add("FullName")
            itemQueryRq.IncludeRetElementList.Add("SalesDesc")
            itemQueryRq.IncludeRetElementList.Add("Type")
            itemQueryRq.IncludeRetElementList.Add("IsActive")
            itemQueryRq.IncludeRetElementList.Add("ReorderPoint")
            itemQueryRq.IncludeRetElementList.Add("PurchaseCost")
            itemQueryRq.IncludeRetElementList.Add("QuantityOnHand")
            ' UnitOfMeasureSetRef is requested only when the connection reports supportsSDK80.
            ' Otherwise the ref comes back Nothing and StockUOfM stays empty.
            If DirectCast(acctXfc, MIQBInterface).supportsSDK80 Then
                itemQueryRq.IncludeRetElementList.Add("UnitOfMeasureSetRef")
            End If
            Dim response As IResponse = DirectCast(acctXfc, MIQBInterface).RequestResponse(True)
            ' When CheckForErrors reports errors, the method stops. Rows added by earlier sections
            ' stay in the table, and the later item types are not fetched.
            If IxviLor.ClientGlobals.MIShowErrors.CheckForErrors(Me.acctXfc.errTable, Me.Text, True, False, "") Then
                Exit Sub
            End If


            Dim itemRetList As IItemInventoryRetList = response.Detail
            Dim iRet As IItemInventoryRet

            Dim salesItemRow As DataRow

            ' iterate through inventory items - if any
            If Not itemRetList Is Nothing Then
                ' Each row writes its FullName into lastPart, so after the loop lastPart holds the
                ' last full name returned. That name is where Get More resumes.
                For i As Integer = 0 To itemRetList.Count - 1
                    iRet = itemRetList.GetAt(i)
                    salesItemRow = Me.salesItemTable.NewRow()
                    salesItemRow("Name") = iRet.Name.GetValue()
                    ' An item without a full name gets no FullName value and does not move
                    ' lastPart.
                    If Not iRet.FullName Is Nothing AndAlso Not iRet.FullName.IsEmpty Then
                        salesItemRow("FullName") = iRet.FullName.GetValue
                        lastPart = iRet.FullName.GetValue
                    End If
                    If Not iRet.SalesDesc Is Nothing AndAlso Not iRet.SalesDesc.IsEmpty Then
                        salesItemRow("Descr") = iRet.SalesDesc.GetValue
                    End If
                    If Not iRet.QuantityOnHand Is Nothing Then salesItemRow("OnHand") = iRet.QuantityOnHand.GetValue
                    salesItemRow("Active") = iRet.IsActive.GetValue
                    ' Indexes 0, 1 and 2 of AccountingItemTypeNames label inventory, assembly and
                    ' non-inventory rows respectively throughout this class.
                    salesItemRow("Type") = Me.AccountingItemTypeNames(0)
                    ' AsAssembly is written only when fmode is 1: False for inventory items here,
                    ' and True for assemblies below.
                    If fmode = 1 Then salesItemRow("AsAssembly") = False


                    If Not iRet.ReorderPoint Is Nothing Then salesItemRow("ReorderPoint") = iRet.ReorderPoint.GetValue
                    If Not iRet.PurchaseCost Is Nothing Then salesItemRow("Cost") = iRet.PurchaseCost.GetValue
                    ' The set's full name is the key into unitsOfMeasureSets. A set missing from
                    ' the map, such as an inactive one (only active sets are loaded), leaves
                    ' StockUOfM empty.
                    If Not iRet.UnitOfMeasureSetRef Is Nothing Then
                        Dim uofMSetString As String = iRet.UnitOfMeasureSetRef.FullName.GetValue
                        If Me.unitsOfMeasureSets.ContainsKey(uofMSetString) Then
                            salesItemRow("StockUOfM") = Me.unitsOfMeasureSets(uofMSetString)
                        End If
                    End If
                    Me.salesItemTable.Rows.Add(salesItemRow)
                Next
                ' A full page suggests more items exist. If MAX_RETURNED were 50 and exactly 50
                ' came back, moreParts is set and Get More is shown; 49 would clear it and hide
                ' the button. This section runs first, so it is the only one here that hides the
                ' button; later sections can only show it.
                If itemRetList.Count = MAX_RETURNED Then
                    moreParts = True
                    Me.btnGetMore.Show()
                Else
                    moreParts = False
                    Me.btnGetMore.Hide()
                End If
            End If
            ' Get assembly items
            DirectCast(acctXfc, MIQBInterface).ClearRequests()
            ' The assembly query is built the same way as the inventory query, but it does not
            ' request ReorderPoint or PurchaseCost, so assembly rows carry no cost or reorder
            ' level.
            Dim asmblyQueryRq As IItemInventoryAssemblyQuery = DirectCast(acctXfc, MIQBInterface).msgSetRq.AppendItemInventoryAssemblyQueryRq()
            asmblyQueryRq.ORListQueryWithOwnerIDAndClass.ListWithClassFilter.ActiveStatus.SetValue(ENActiveStatus.asAll)
            asmblyQueryRq.ORListQueryWithOwnerIDAndClass.ListWithClassFilter.MaxReturned.SetValue(MAX_RETURNED)
            asmblyQueryRq.IncludeRetElementList.Add("Name")
            asmblyQueryRq.IncludeRetElementList.Add("FullName")
            asmblyQueryRq.IncludeRetElementList.Add("SalesDesc")
            asmblyQueryRq.IncludeRetElementList.Add("Type")
            asmblyQueryRq.IncludeRetElementList.Add("IsActive")
            asmblyQueryRq.IncludeRetElementList.Add("QuantityOnHand")
            If DirectCast(acctXfc, MIQBInterface).supportsSDK80 Then
                asmblyQueryRq.IncludeRetElementList.Add("UnitOfMeasureSetRef")
            End If
            response = DirectCast(acctXfc, MIQBInterface).RequestResponse(True)

            If IxviLor.ClientGlobals.MIShowErrors.CheckForErrors(Me.acctXfc.errTable, Me.Text, True, False, "") Then
                Exit Sub
            End If

            ' A Nothing detail means no assemblies came back, and the loop is skipped.
            Dim asmblyRetList As IItemInventoryAssemblyRetList = response.Detail
            Dim aRet As IItemInventoryAssemblyRet

            ' iterate through assembly items - if any
            If Not asmblyRetList Is Nothing Then
                For i As Integer = 0 To asmblyRetList.Count - 1
                    aRet = asmblyRetList.GetAt(i)
                    salesItemRow = Me.salesItemTable.NewRow()
                    salesItemRow("Name") = aRet.Name.GetValue()
                    If Not aRet.FullName Is Nothing AndAlso Not aRet.FullName.IsEmpty Then
                        salesItemRow("FullName") = aRet.FullName.GetValue
                        lastAssembly = aRet.FullName.GetValue
                    End If
                    If Not aRet.SalesDesc Is Nothing AndAlso Not aRet.SalesDesc.IsEmpty Then
                        salesItemRow("Descr") = aRet.SalesDesc.GetValue
                    End If
                    If Not aRet.QuantityOnHand Is Nothing Then salesItemRow("OnHand") = aRet.QuantityOnHand.GetValue
                    salesItemRow("Active") = aRet.IsActive.GetValue
                    salesItemRow("Type") = Me.AccountingItemTypeNames(1)
                    If Not aRet.UnitOfMeasureSetRef Is Nothing Then
                        Dim uofMSetString As String = aRet.UnitOfMeasureSetRef.FullName.GetValue
                        If Me.unitsOfMeasureSets.ContainsKey(uofMSetString) Then
                            salesItemRow("StockUOfM") = Me.unitsOfMeasureSets(uofMSetString)
                        End If
                    End If

                    If fmode = 1 Then salesItemRow("AsAssembly") = True
                    Me.salesItemTable.Rows.Add(salesItemRow)
                Next
                ' Unlike the inventory section, a short page here does not hide Get More, because
                ' a full inventory page may already have shown it.
                If asmblyRetList.Count = MAX_RETURNED Then
                    moreAssemblies = True
                    Me.btnGetMore.Show()
                Else
                    moreAssemblies = False
                End If
            End If
            ' Non-inventory items are fetched only in mode 1, so in other modes moreNonInv keeps
            ' its earlier value of False.
            If Me.findMode = 1 Then
                DirectCast(acctXfc, MIQBInterface).ClearRequests()
                Dim noninvItemQueryRq As IItemNonInventoryQuery = DirectCast(acctXfc, MIQBInterface).msgSetRq.AppendItemNonInventoryQueryRq()
                noninvItemQueryRq.ORListQueryWithOwnerIDAndClass.ListWithClassFilter.ActiveStatus.SetValue(ENActiveStatus.asAll)
                noninvItemQueryRq.ORListQueryWithOwnerIDAndClass.ListWithClassFilter.MaxReturned.SetValue(MAX_RETURNED)
                noninvItemQueryRq.IncludeRetElementList.Add("Name")
                noninvItemQueryRq.IncludeRetElementList.Add("FullName")
                noninvItemQueryRq.IncludeRetElementList.Add("SalesOrPurchase")
                noninvItemQueryRq.IncludeRetElementList.Add("SalesAndPurchase")
                noninvItemQueryRq.IncludeRetElementList.Add("Type")
                noninvItemQueryRq.IncludeRetElementList.Add("IsActive")
                If DirectCast(acctXfc, MIQBInterface).supportsSDK80 Then
                    noninvItemQueryRq.IncludeRetElementList.Add("UnitOfMeasureSetRef")
                End If
                response = DirectCast(acctXfc, MIQBInterface).RequestResponse(True)

                If IxviLor.ClientGlobals.MIShowErrors.CheckForErrors(Me.acctXfc.errTable, Me.Text, True, False, "") Then
                    Exit Sub
                End If

                Dim noninvItemRetList As IItemNonInventoryRetList = response.Detail
                Dim nRet As IItemNonInventoryRet

                ' iterate through non-inventory items - if any
                If Not noninvItemRetList Is Nothing Then
                    For i As Integer = 0 To noninvItemRetList.Count - 1
                        nRet = noninvItemRetList.GetAt(i)
                        salesItemRow = Me.salesItemTable.NewRow()
                        salesItemRow("Name") = nRet.Name.GetValue()
                        If Not nRet.FullName Is Nothing AndAlso Not nRet.FullName.IsEmpty Then
                            salesItemRow("FullName") = nRet.FullName.GetValue
                            ' lastNonInv tracks the last non-inventory full name in the same way
                            ' lastPart does for inventory.
                            lastNonInv = nRet.FullName.GetValue
                        End If
                        If Not nRet.ORSalesPurchase Is Nothing Then
                            ' A non-inventory item carries either a SalesAndPurchase block, which
                            ' supplies SalesDesc and PurchaseCost, or a SalesOrPurchase block,
                            ' which supplies only Desc. In the second case no cost is stored.
                            If nRet.ORSalesPurchase.ortype = ENORSalesPurchase.orspSalesAndPurchase Then
                                If Not nRet.ORSalesPurchase.SalesAndPurchase.SalesDesc Is Nothing AndAlso _
                                    Not nRet.ORSalesPurchase.SalesAndPurchase.SalesDesc.IsEmpty Then
                                    salesItemRow("Descr") = nRet.ORSalesPurchase.SalesAndPurchase.SalesDesc.GetValue
                                End If
                                If Not nRet.ORSalesPurchase.SalesAndPurchase.PurchaseCost Is Nothing AndAlso _
                                    Not nRet.ORSalesPurchase.SalesAndPurchase.PurchaseCost.IsEmpty Then
                                    salesItemRow("Cost") = nRet.ORSalesPurchase.SalesAndPurchase.PurchaseCost.GetValue
                                End If
                            ElseIf nRet.ORSalesPurchase.ortype = ENORSalesPurchase.orspSalesOrPurchase Then
                                If Not nRet.ORSalesPurchase.SalesOrPurchase.Desc Is Nothing AndAlso _
                                    Not nRet.ORSalesPurchase.SalesOrPurchase.Desc.IsEmpty Then
                                    salesItemRow("Descr") = nRet.ORSalesPurchase.SalesOrPurchase.Desc.GetValue
                                End If
                            End If

                        End If
                        salesItemRow("Active") = nRet.IsActive.GetValue
                        salesItemRow("Type") = Me.AccountingItemTypeNames(2)
                        If Not nRet.UnitOfMeasureSetRef Is Nothing Then
                            Dim uofMSetString As String = nRet.UnitOfMeasureSetRef.FullName.GetValue
                            If Me.unitsOfMeasureSets.ContainsKey(uofMSetString) Then
                                salesItemRow("StockUOfM") = Me.unitsOfMeasureSets(uofMSetString)
                            End If
                        End If
                        Me.salesItemTable.Rows.Add(salesItemRow)
                    Next
                    If noninvItemRetList.Count = MAX_RETURNED Then
                        moreNonInv = True
                        Me.btnGetMore.Show()
                    Else
                        moreNonInv = False
                    End If
                End If
            End If

        End If
    End Sub
    Private Sub GetUnitsOfMeasure()
        ' readUOfM is set before anything else, so the query is never retried, even when the SDK
        ' check fails or the response has errors.
        Me.readUOfM = True
        If DirectCast(acctXfc, MIQBInterface).supportsSDK80 Then
            ' get units of measure
            acctXfc.ClearErrors()
            DirectCast(acctXfc, MIQBInterface).ClearRequests()
            Dim uomsq As IUnitOfMeasureSetQuery = DirectCast(acctXfc, MIQBInterface).msgSetRq.AppendUnitOfMeasureSetQueryRq
            ' Only active sets are loaded, so items pointing at an inactive set get no StockUOfM.
            uomsq.ORListQuery.ListFilter.ActiveStatus.SetValue(ENActiveStatus.asActiveOnly)
            uomsq.IncludeRetElementList.Add("BaseUnit")
            uomsq.IncludeRetElementList.Add("Name")
            Dim response As IResponse = DirectCast(acctXfc, MIQBInterface).RequestResponse(False)
            ' A response whose status code is 3250 is skipped without a message and leaves the map
            ' empty. For any other response, a non-zero status whose severity is not Info is added
            ' to errTable with the localized qbErrPrefix, and CheckForErrors then shows it and
            ' ends the method.
            If response.StatusCode <> 3250 Then
                Dim statusCode As Integer = response.StatusCode
                If statusCode.ToString <> "0" AndAlso response.StatusSeverity <> "Info" Then
                    MIAccountingInterface.InsertErrRow(Me.acctXfc.errTable, 0, "", rmLocal.GetString("qbErrPrefix") + response.StatusMessage.ToString(), 0, "", "", False)
                    response = Nothing
                End If
                If IxviLor.ClientGlobals.MIShowErrors.CheckForErrors(Me.acctXfc.errTable, Me.Text, True, False, "") Then
                    Exit Sub
                End If
                Dim uomsRetList As IUnitOfMeasureSetRetList = response.Detail
                If Not uomsRetList Is Nothing Then
                    Dim i As Integer
                    For i = 0 To uomsRetList.Count - 1
                        Dim uomsr As IUnitOfMeasureSetRet = uomsRetList.GetAt(i)
                        ' A set is added only when it has a name and a base unit with a name. For
                        ' example, a set named Weight whose base unit is lb maps Weight to lb.
                        If Not uomsr.BaseUnit Is Nothing AndAlso Not uomsr.BaseUnit.Name Is Nothing AndAlso Not uomsr.Name Is Nothing AndAlso Not Me.unitsOfMeasureSets.ContainsKey(MIQBInterface.UOfMRefPrefix + uomsr.Name.GetValue) Then
                            Me.unitsOfMeasureSets.Add(uomsr.Name.GetValue, uomsr.BaseUnit.Name.GetValue)
                        End If
                    Next
                End If
            End If
        End If
    End Sub

    'MI 5658 update to more better control items.
    Private Sub btnGetMore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetMore.Click
        ' Each click replaces the grid contents with the next page of every item type whose more
        ' flag is set. Previous pages are not kept in the table.
        If acctXfc.IsLoggedOn OrElse acctXfc.LogOn(False, False) Then
            Me.salesItemTable.Clear()
            If moreParts Then
                acctXfc.ClearErrors()
                DirectCast(acctXfc, MIQBInterface).ClearRequests()
                Dim itemQueryRq As IItemInventoryQuery = DirectCast(acctXfc, MIQBInterface).msgSetRq.AppendItemInventoryQueryRq()
                itemQueryRq.ORListQueryWithOwnerIDAndClass.ListWithClassFilter.ActiveStatus.SetValue(ENActiveStatus.asAll)
                ' FromName starts the name range at the last full name read, so the query resumes
                ' where the previous page of inventory items ended.
                itemQueryRq.ORListQueryWithOwnerIDAndClass.ListWithClassFilter.ORNameFilter.NameRangeFilter.FromName.SetValue(lastPart)
                itemQueryRq.ORListQueryWithOwnerIDAndClass.ListWithClassFilter.MaxReturned.SetValue(MAX_RETURNED)
                itemQueryRq.IncludeRetElementList.Add("Name")
                itemQueryRq.IncludeRetElementList.Add("FullName")
                itemQueryRq.IncludeRetElementList.Add("SalesDesc")
                itemQueryRq.IncludeRetElementList.Add("Type")
                itemQueryRq.IncludeRetElementList.Add("IsActive")
                itemQueryRq.IncludeRetElementList.Add("ReorderPoint")
                itemQueryRq.IncludeRetElementList.Add("PurchaseCost")
                itemQueryRq.IncludeRetElementList.Add("QuantityOnHand")
                If DirectCast(acctXfc, MIQBInterface).supportsSDK80 Then
                    itemQueryRq.IncludeRetElementList.Add("UnitOfMeasureSetRef")
                End If
                ' Uses the same error handling as GetFirst. Because the table was cleared above,
                ' an error leaves only the rows added before it.
                Dim response As IResponse = DirectCast(acctXfc, MIQBInterface).RequestResponse(True)
                If IxviLor.ClientGlobals.MIShowErrors.CheckForErrors(Me.acctXfc.errTable, Me.Text, True, False, "") Then
                    Exit Sub
                End If

                Dim itemRetList As IItemInventoryRetList = response.Detail
                Dim iRet As IItemInventoryRet

                Dim salesItemRow As DataRow

                ' iterate through inventory items
                For i As Integer = 0 To itemRetList.Count - 1
                    iRet = itemRetList.GetAt(i)
                    ' The name range starts at the previous page's last name, which is not listed again.
                    If i = 0 AndAlso Not iRet.FullName Is Nothing AndAlso iRet.FullName.GetValue = lastPart Then Continue For
                    salesItemRow = Me.salesItemTable.NewRow()
                    salesItemRow("Name") = iRet.Name.GetValue()
                    If Not iRet.FullName Is Nothing AndAlso Not iRet.FullName.IsEmpty Then
                        salesItemRow("FullName") = iRet.FullName.GetValue
                        ' lastPart advances to the last name on this page, ready for the next
                        ' click.
                        lastPart = iRet.FullName.GetValue
                    End If
                    If Not iRet.SalesDesc Is Nothing AndAlso Not iRet.SalesDesc.IsEmpty Then salesItemRow("Descr") = iRet.SalesDesc.GetValue
                    If Not iRet.QuantityOnHand Is Nothing Then salesItemRow("OnHand") = iRet.QuantityOnHand.GetValue
                    salesItemRow("Active") = iRet.IsActive.GetValue
                    salesItemRow("Type") = Me.AccountingItemTypeNames(0)
                    If Not iRet.UnitOfMeasureSetRef Is Nothing Then
                        Dim uofMSetString As String = iRet.UnitOfMeasureSetRef.FullName.GetValue
                        If Me.unitsOfMeasureSets.ContainsKey(uofMSetString) Then
                            salesItemRow("StockUOfM") = Me.unitsOfMeasureSets(uofMSetString)
                        End If
                    End If

                    If fmode = 1 Then salesItemRow("AsAssembly") = False

                    If Not iRet.ReorderPoint Is Nothing Then salesItemRow("ReorderPoint") = iRet.ReorderPoint.GetValue
                    If Not iRet.PurchaseCost Is Nothing Then salesItemRow("Cost") = iRet.PurchaseCost.GetValue
                    Me.salesItemTable.Rows.Add(salesItemRow)
                Next
                ' A short page ends inventory paging; a full page leaves moreParts True for
                ' another click.
                If itemRetList.Count < MAX_RETURNED Then moreParts = False
            End If
            ' Assembly paging mirrors the inventory block and resumes from lastAssembly.
            If moreAssemblies Then
                acctXfc.ClearErrors()
                DirectCast(acctXfc, MIQBInterface).ClearRequests()
                Dim asmblyQueryRq As IItemInventoryAssemblyQuery = DirectCast(acctXfc, MIQBInterface).msgSetRq.AppendItemInventoryAssemblyQueryRq()
                asmblyQueryRq.ORListQueryWithOwnerIDAndClass.ListWithClassFilter.ActiveStatus.SetValue(ENActiveStatus.asAll)
                asmblyQueryRq.ORListQueryWithOwnerIDAndClass.ListWithClassFilter.ORNameFilter.NameRangeFilter.FromName.SetValue(lastAssembly)
                asmblyQueryRq.ORListQueryWithOwnerIDAndClass.ListWithClassFilter.MaxReturned.SetValue(MAX_RETURNED)
                asmblyQueryRq.IncludeRetElementList.Add("Name")
                asmblyQueryRq.IncludeRetElementList.Add("FullName")
                asmblyQueryRq.IncludeRetElementList.Add("SalesDesc")
                asmblyQueryRq.IncludeRetElementList.Add("Type")
                asmblyQueryRq.IncludeRetElementList.Add("IsActive")
                asmblyQueryRq.IncludeRetElementList.Add("QuantityOnHand")
                If DirectCast(acctXfc, MIQBInterface).supportsSDK80 Then
                    asmblyQueryRq.IncludeRetElementList.Add("UnitOfMeasureSetRef")
                End If
                Dim response As IResponse = DirectCast(acctXfc, MIQBInterface).RequestResponse(True)
                If IxviLor.ClientGlobals.MIShowErrors.CheckForErrors(Me.acctXfc.errTable, Me.Text, True, False, "") Then
                    Exit Sub
                End If

                Dim asmblyRetList As IItemInventoryAssemblyRetList = response.Detail
                Dim aRet As IItemInventoryAssemblyRet

                Dim salesItemRow As DataRow

                ' iterate through assembly items
                For i As Integer = 0 To asmblyRetList.Count - 1
                    aRet = asmblyRetList.GetAt(i)
                    ' The name range starts at the previous page's last name, which is not listed again.
                    If i = 0 AndAlso Not aRet.FullName Is Nothing AndAlso aRet.FullName.GetValue = lastAssembly Then Continue For
                    salesItemRow = Me.salesItemTable.NewRow()
                    salesItemRow("Name") = aRet.Name.GetValue()
                    If Not aRet.FullName Is Nothing AndAlso Not aRet.FullName.IsEmpty Then
                        salesItemRow("FullName") = aRet.FullName.GetValue
                        lastAssembly = aRet.FullName.GetValue
                    End If
                    If Not aRet.SalesDesc Is Nothing AndAlso Not aRet.SalesDesc.IsEmpty Then salesItemRow("Descr") = aRet.SalesDesc.GetValue
                    If Not aRet.QuantityOnHand Is Nothing Then salesItemRow("OnHand") = aRet.QuantityOnHand.GetValue
                    salesItemRow("Active") = aRet.IsActive.GetValue
                    salesItemRow("Type") = Me.AccountingItemTypeNames(1)
                    If Not aRet.UnitOfMeasureSetRef Is Nothing Then
                        Dim uofMSetString As String = aRet.UnitOfMeasureSetRef.FullName.GetValue
                        If Me.unitsOfMeasureSets.ContainsKey(uofMSetString) Then
                            salesItemRow("StockUOfM") = Me.unitsOfMeasureSets(uofMSetString)
                        End If
                    End If
                    If fmode = 1 Then salesItemRow("AsAssembly") = True
                    Me.salesItemTable.Rows.Add(salesItemRow)

                Next
                If asmblyRetList.Count < MAX_RETURNED Then
                    moreAssemblies = False
                End If
            End If
            ' Non-inventory paging also requires mode 1 and resumes from lastNonInv.
            If moreNonInv AndAlso Me.findMode = 1 Then
                acctXfc.ClearErrors()
                DirectCast(acctXfc, MIQBInterface).ClearRequests()
                Dim noninvItemQueryRq As IItemNonInventoryQuery = DirectCast(acctXfc, MIQBInterface).msgSetRq.AppendItemNonInventoryQueryRq()
                noninvItemQueryRq.ORListQueryWithOwnerIDAndClass.ListWithClassFilter.ActiveStatus.SetValue(ENActiveStatus.asAll)
                noninvItemQueryRq.ORListQueryWithOwnerIDAndClass.ListWithClassFilter.ORNameFilter.NameRangeFilter.FromName.SetValue(lastNonInv)
                noninvItemQueryRq.ORListQueryWithOwnerIDAndClass.ListWithClassFilter.MaxReturned.SetValue(MAX_RETURNED)
                noninvItemQueryRq.IncludeRetElementList.Add("Name")
                noninvItemQueryRq.IncludeRetElementList.Add("FullName")
                noninvItemQueryRq.IncludeRetElementList.Add("SalesOrPurchase")
                noninvItemQueryRq.IncludeRetElementList.Add("SalesAndPurchase")
                noninvItemQueryRq.IncludeRetElementList.Add("Type")
                noninvItemQueryRq.IncludeRetElementList.Add("IsActive")
                If DirectCast(acctXfc, MIQBInterface).supportsSDK80 Then
                    noninvItemQueryRq.IncludeRetElementList.Add("UnitOfMeasureSetRef")
                End If
                Dim response As IResponse = DirectCast(acctXfc, MIQBInterface).RequestResponse(True)
                If IxviLor.ClientGlobals.MIShowErrors.CheckForErrors(Me.acctXfc.errTable, Me.Text, True, False, "") Then
                    Exit Sub
                End If

                Dim noninvItemRetList As IItemNonInventoryRetList = response.Detail
                Dim nRet As IItemNonInventoryRet

                Dim salesItemRow As DataRow

                ' iterate through non-inventory items - if any
                If Not noninvItemRetList Is Nothing Then
                    For i As Integer = 0 To noninvItemRetList.Count - 1
                        nRet = noninvItemRetList.GetAt(i)
                        ' The name range starts at the previous page's last name, which is not listed again.
                        If i = 0 AndAlso Not nRet.FullName Is Nothing AndAlso nRet.FullName.GetValue = lastNonInv Then Continue For
                        salesItemRow = Me.salesItemTable.NewRow()
                        salesItemRow("Name") = nRet.Name.GetValue()
                        If Not nRet.FullName Is Nothing AndAlso Not nRet.FullName.IsEmpty Then
                            salesItemRow("FullName") = nRet.FullName.GetValue
                            lastNonInv = nRet.FullName.GetValue
                        End If
                        If Not nRet.ORSalesPurchase Is Nothing Then
                            If nRet.ORSalesPurchase.ortype = ENORSalesPurchase.orspSalesAndPurchase Then
                                If Not nRet.ORSalesPurchase.SalesAndPurchase.SalesDesc Is Nothing AndAlso _
                                    Not nRet.ORSalesPurchase.SalesAndPurchase.SalesDesc.IsEmpty Then
                                    salesItemRow("Descr") = nRet.ORSalesPurchase.SalesAndPurchase.SalesDesc.GetValue
                                End If
                                If Not nRet.ORSalesPurchase.SalesAndPurchase.PurchaseCost Is Nothing AndAlso _
                                    Not nRet.ORSalesPurchase.SalesAndPurchase.PurchaseCost.IsEmpty Then
                                    salesItemRow("Cost") = nRet.ORSalesPurchase.SalesAndPurchase.PurchaseCost.GetValue
                                End If
                            ElseIf nRet.ORSalesPurchase.ortype = ENORSalesPurchase.orspSalesOrPurchase Then
                                If Not nRet.ORSalesPurchase.SalesOrPurchase.Desc Is Nothing AndAlso _
                                    Not nRet.ORSalesPurchase.SalesOrPurchase.Desc.IsEmpty Then
                                    salesItemRow("Descr") = nRet.ORSalesPurchase.SalesOrPurchase.Desc.GetValue
                                End If
                            End If

                        End If
                        salesItemRow("Active") = nRet.IsActive.GetValue
                        salesItemRow("Type") = Me.AccountingItemTypeNames(2)
                        If Not nRet.UnitOfMeasureSetRef Is Nothing Then
                            Dim uofMSetString As String = nRet.UnitOfMeasureSetRef.FullName.GetValue
                            If Me.unitsOfMeasureSets.ContainsKey(uofMSetString) Then
                                salesItemRow("StockUOfM") = Me.unitsOfMeasureSets(uofMSetString)
                            End If
                        End If
                        Me.salesItemTable.Rows.Add(salesItemRow)
                    Next
                    If noninvItemRetList.Count < MAX_RETURNED Then
                        moreNonInv = False
                    End If
                End If
            End If
            ' Get More is hidden only once all three types have returned a short page.
            If Not moreParts And Not moreAssemblies And Not moreNonInv Then
                Me.btnGetMore.Hide()
            End If
        End If

    End Sub
    ''' <summary>
    ''' Always True for this finder.
    ''' </summary>
    Protected Overrides Function CanReadBOMs() As Boolean
        Return True
    End Function
    Private Sub MIQBItemFinder_Closed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        ' Ends the accounting session when the dialog closes; every handler logs on again on
        ' demand if needed.
        Me.acctXfc.LogOff(False)
    End Sub

    ''' <summary>
    ''' Find with All reloads the first pages through GetFirst, which also restores paging. Every
    ''' other mode runs one filtered query per item type and offers no Get More.
    ''' </summary>
    Private Sub btnFind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFind.Click
        ' need to handle "All" case first
        If Me.findType.Value = "All" Then
            Me.GetFirst()
            Exit Sub
        End If
        If acctXfc.IsLoggedOn OrElse acctXfc.LogOn(False, False) Then
            acctXfc.ClearErrors()
            Me.salesItemTable.Clear()
            ' Filtered results are a single page per item type, so Get More is hidden and the
            ' inventory and assembly flags are reset.
            Me.btnGetMore.Hide()
            Me.moreParts = False
            Me.moreAssemblies = False
            DirectCast(acctXfc, MIQBInterface).ClearRequests()
            Dim itemQueryRq As IItemInventoryQuery = DirectCast(acctXfc, MIQBInterface).msgSetRq.AppendItemInventoryQueryRq()
            ' StartsWith, Contains and EndsWith send findText with the matching criterion. Range
            ' sets only the bounds whose boxes are not blank, so From A with an empty To box lists
            ' every name from A onward. The same switch is repeated for assemblies and
            ' non-inventory items.
            Select Case Me.findType.Value
                ' what can we pop in here? List?
                Case "StartsWith"
                    itemQueryRq.ORListQueryWithOwnerIDAndClass.ListWithClassFilter.ORNameFilter.NameFilter.Name.SetValue(Me.findText.Text)
                    itemQueryRq.ORListQueryWithOwnerIDAndClass.ListWithClassFilter.ORNameFilter.NameFilter.MatchCriterion.SetValue(ENMatchCriterion.mcStartsWith)
                Case "Contains"
                    itemQueryRq.ORListQueryWithOwnerIDAndClass.ListWithClassFilter.ORNameFilter.NameFilter.Name.SetValue(Me.findText.Text)
                    itemQueryRq.ORListQueryWithOwnerIDAndClass.ListWithClassFilter.ORNameFilter.NameFilter.MatchCriterion.SetValue(ENMatchCriterion.mcContains)
                Case "EndsWith"
                    itemQueryRq.ORListQueryWithOwnerIDAndClass.ListWithClassFilter.ORNameFilter.NameFilter.Name.SetValue(Me.findText.Text)
                    itemQueryRq.ORListQueryWithOwnerIDAndClass.ListWithClassFilter.ORNameFilter.NameFilter.MatchCriterion.SetValue(ENMatchCriterion.mcEndsWith)
                Case "Range"
                    ' A box holding only spaces counts as blank and sets no bound, but a non-blank
                    ' value is sent untrimmed.
                    If Me.findText.Text.Trim.Length > 0 Then itemQueryRq.ORListQueryWithOwnerIDAndClass.ListWithClassFilter.ORNameFilter.NameRangeFilter.FromName.SetValue(Me.findText.Text)
                    If Me.findTo.Text.Trim.Length > 0 Then itemQueryRq.ORListQueryWithOwnerIDAndClass.ListWithClassFilter.ORNameFilter.NameRangeFilter.ToName.SetValue(Me.findTo.Text)
            End Select
            itemQueryRq.ORListQueryWithOwnerIDAndClass.ListWithClassFilter.ActiveStatus.SetValue(ENActiveStatus.asAll)
            itemQueryRq.ORListQueryWithOwnerIDAndClass.ListWithClassFilter.MaxReturned.SetValue(MAX_RETURNED)
            itemQueryRq.IncludeRetElementList.Add("Name")
            itemQueryRq.IncludeRetElementList.Add("FullName")
            itemQueryRq.IncludeRetElementList.Add("SalesDesc")
            itemQueryRq.IncludeRetElementList.Add("Type")
            itemQueryRq.IncludeRetElementList.Add("IsActive")
            itemQueryRq.IncludeRetElementList.Add("PurchaseCost")
            itemQueryRq.IncludeRetElementList.Add("QuantityOnHand")
            If DirectCast(acctXfc, MIQBInterface).supportsSDK80 Then
                itemQueryRq.IncludeRetElementList.Add("UnitOfMeasureSetRef")
            End If
            Dim response As IResponse = DirectCast(acctXfc, MIQBInterface).RequestResponse(True)
            If IxviLor.ClientGlobals.MIShowErrors.CheckForErrors(Me.acctXfc.errTable, Me.Text, True, False, "") Then
                Exit Sub
            End If

            Dim itemRetList As IItemInventoryRetList = response.Detail
            Dim iRet As IItemInventoryRet

            Dim salesItemRow As DataRow

            ' Shared by the inventory and assembly loops to hold the unit-of-measure set name.
            Dim uofMSet As String

            ' iterate through inventory items
            If Not itemRetList Is Nothing Then
                ' Unlike GetFirst, this loop does not update lastPart, because filtered results
                ' are not paged.
                For i As Integer = 0 To itemRetList.Count - 1
                    iRet = itemRetList.GetAt(i)
                    salesItemRow = Me.salesItemTable.NewRow()
                    salesItemRow("Name") = iRet.Name.GetValue()
                    If Not iRet.FullName Is Nothing AndAlso Not iRet.FullName.IsEmpty Then salesItemRow("FullName") = iRet.FullName.GetValue
                    If Not iRet.SalesDesc Is Nothing AndAlso Not iRet.SalesDesc.IsEmpty Then salesItemRow("Descr") = iRet.SalesDesc.GetValue
                    If Not iRet.PurchaseCost Is Nothing Then salesItemRow("Cost") = iRet.PurchaseCost.GetValue
                    If Not iRet.QuantityOnHand Is Nothing Then salesItemRow("OnHand") = iRet.QuantityOnHand.GetValue
                    salesItemRow("Active") = iRet.IsActive.GetValue
                    salesItemRow("Type") = Me.AccountingItemTypeNames(0)
                    If fmode = 1 Then salesItemRow("AsAssembly") = False
                    If Not iRet.UnitOfMeasureSetRef Is Nothing Then
                        uofMSet = iRet.UnitOfMeasureSetRef.FullName.GetValue
                        If Me.unitsOfMeasureSets.ContainsKey(uofMSet) Then
                            salesItemRow("StockUOfM") = Me.unitsOfMeasureSets(uofMSet)
                        End If
                    End If
                    If Not iRet.ReorderPoint Is Nothing Then salesItemRow("ReorderPoint") = iRet.ReorderPoint.GetValue
                    Me.salesItemTable.Rows.Add(salesItemRow)
                Next
            End If
            ' always get assemblies
            acctXfc.ClearErrors()
            ' Assemblies are queried whatever the filter, using the same name filter as the
            ' inventory query.
            DirectCast(acctXfc, MIQBInterface).ClearRequests()
            Dim asmblyQueryRq As IItemInventoryAssemblyQuery = DirectCast(acctXfc, MIQBInterface).msgSetRq.AppendItemInventoryAssemblyQueryRq()
            Select Case Me.findType.Value
                Case "StartsWith"
                    asmblyQueryRq.ORListQueryWithOwnerIDAndClass.ListWithClassFilter.ORNameFilter.NameFilter.Name.SetValue(Me.findText.Text)
                    asmblyQueryRq.ORListQueryWithOwnerIDAndClass.ListWithClassFilter.ORNameFilter.NameFilter.MatchCriterion.SetValue(ENMatchCriterion.mcStartsWith)
                Case "Contains"
                    asmblyQueryRq.ORListQueryWithOwnerIDAndClass.ListWithClassFilter.ORNameFilter.NameFilter.Name.SetValue(Me.findText.Text)
                    asmblyQueryRq.ORListQueryWithOwnerIDAndClass.ListWithClassFilter.ORNameFilter.NameFilter.MatchCriterion.SetValue(ENMatchCriterion.mcContains)
                Case "EndsWith"
                    asmblyQueryRq.ORListQueryWithOwnerIDAndClass.ListWithClassFilter.ORNameFilter.NameFilter.Name.SetValue(Me.findText.Text)
                    asmblyQueryRq.ORListQueryWithOwnerIDAndClass.ListWithClassFilter.ORNameFilter.NameFilter.MatchCriterion.SetValue(ENMatchCriterion.mcEndsWith)
                Case "Range"
                    If Me.findText.Text.Trim.Length > 0 Then asmblyQueryRq.ORListQueryWithOwnerIDAndClass.ListWithClassFilter.ORNameFilter.NameRangeFilter.FromName.SetValue(Me.findText.Text)
                    If Me.findTo.Text.Trim.Length > 0 Then asmblyQueryRq.ORListQueryWithOwnerIDAndClass.ListWithClassFilter.ORNameFilter.NameRangeFilter.ToName.SetValue(Me.findTo.Text)
            End Select
            asmblyQueryRq.ORListQueryWithOwnerIDAndClass.ListWithClassFilter.ActiveStatus.SetValue(ENActiveStatus.asAll)
            asmblyQueryRq.ORListQueryWithOwnerIDAndClass.ListWithClassFilter.MaxReturned.SetValue(MAX_RETURNED)
            asmblyQueryRq.IncludeRetElementList.Add("Name")
            asmblyQueryRq.IncludeRetElementList.Add("FullName")
            asmblyQueryRq.IncludeRetElementList.Add("SalesDesc")
            asmblyQueryRq.IncludeRetElementList.Add("Type")
            asmblyQueryRq.IncludeRetElementList.Add("IsActive")
            asmblyQueryRq.IncludeRetElementList.Add("QuantityOnHand")
            If DirectCast(acctXfc, MIQBInterface).supportsSDK80 Then
                asmblyQueryRq.IncludeRetElementList.Add("UnitOfMeasureSetRef")
            End If
            response = DirectCast(acctXfc, MIQBInterface).RequestResponse(True)
            If IxviLor.ClientGlobals.MIShowErrors.CheckForErrors(Me.acctXfc.errTable, Me.Text, True, False, "") Then
                Exit Sub
            End If

            Dim asmblyRetList As IItemInventoryAssemblyRetList = response.Detail
            Dim aRet As IItemInventoryAssemblyRet

            ' iterate through assembly items
            If Not asmblyRetList Is Nothing Then
                For i As Integer = 0 To asmblyRetList.Count - 1
                    aRet = asmblyRetList.GetAt(i)
                    salesItemRow = Me.salesItemTable.NewRow()
                    salesItemRow("Name") = aRet.Name.GetValue()
                    If Not aRet.FullName Is Nothing AndAlso Not aRet.FullName.IsEmpty Then salesItemRow("FullName") = aRet.FullName.GetValue
                    If Not aRet.SalesDesc Is Nothing AndAlso Not aRet.SalesDesc.IsEmpty Then salesItemRow("Descr") = aRet.SalesDesc.GetValue
                    If Not aRet.QuantityOnHand Is Nothing Then salesItemRow("OnHand") = aRet.QuantityOnHand.GetValue
                    salesItemRow("Active") = aRet.IsActive.GetValue
                    salesItemRow("Type") = Me.AccountingItemTypeNames(1)
                    If fmode = 1 Then salesItemRow("AsAssembly") = True
                    If Not aRet.UnitOfMeasureSetRef Is Nothing Then
                        uofMSet = aRet.UnitOfMeasureSetRef.FullName.GetValue
                        If Me.unitsOfMeasureSets.ContainsKey(uofMSet) Then
                            salesItemRow("StockUOfM") = Me.unitsOfMeasureSets(uofMSet)
                        End If
                    End If
                    Me.salesItemTable.Rows.Add(salesItemRow)
                Next
            End If
            ' always get noninventory items if we are a vendor item finder
            If Me.findMode = 1 Then
                acctXfc.ClearErrors()
                DirectCast(acctXfc, MIQBInterface).ClearRequests()
                Dim noninvItemQueryRq As IItemNonInventoryQuery = DirectCast(acctXfc, MIQBInterface).msgSetRq.AppendItemNonInventoryQueryRq()
                Select Case Me.findType.Value
                    ' what can we pop in here? List?
                    Case "StartsWith"
                        noninvItemQueryRq.ORListQueryWithOwnerIDAndClass.ListWithClassFilter.ORNameFilter.NameFilter.MatchCriterion.SetValue(ENMatchCriterion.mcStartsWith)
                        noninvItemQueryRq.ORListQueryWithOwnerIDAndClass.ListWithClassFilter.ORNameFilter.NameFilter.Name.SetValue(Me.findText.Text)
                    Case "Contains"
                        noninvItemQueryRq.ORListQueryWithOwnerIDAndClass.ListWithClassFilter.ORNameFilter.NameFilter.MatchCriterion.SetValue(ENMatchCriterion.mcContains)
                        noninvItemQueryRq.ORListQueryWithOwnerIDAndClass.ListWithClassFilter.ORNameFilter.NameFilter.Name.SetValue(Me.findText.Text)
                    Case "EndsWith"
                        noninvItemQueryRq.ORListQueryWithOwnerIDAndClass.ListWithClassFilter.ORNameFilter.NameFilter.MatchCriterion.SetValue(ENMatchCriterion.mcEndsWith)
                        noninvItemQueryRq.ORListQueryWithOwnerIDAndClass.ListWithClassFilter.ORNameFilter.NameFilter.Name.SetValue(Me.findText.Text)
                    Case "Range"
                        If Me.findText.Text.Trim.Length > 0 Then noninvItemQueryRq.ORListQueryWithOwnerIDAndClass.ListWithClassFilter.ORNameFilter.NameRangeFilter.FromName.SetValue(Me.findText.Text)
                        If Me.findTo.Text.Trim.Length > 0 Then noninvItemQueryRq.ORListQueryWithOwnerIDAndClass.ListWithClassFilter.ORNameFilter.NameRangeFilter.ToName.SetValue(Me.findTo.Text)
                End Select
                noninvItemQueryRq.ORListQueryWithOwnerIDAndClass.ListWithClassFilter.ActiveStatus.SetValue(ENActiveStatus.asAll)
                noninvItemQueryRq.ORListQueryWithOwnerIDAndClass.ListWithClassFilter.MaxReturned.SetValue(MAX_RETURNED)
                noninvItemQueryRq.IncludeRetElementList.Add("Name")
                noninvItemQueryRq.IncludeRetElementList.Add("FullName")
                noninvItemQueryRq.IncludeRetElementList.Add("ORSalesPurchase")

                noninvItemQueryRq.IncludeRetElementList.Add("SalesOrPurchase")
                noninvItemQueryRq.IncludeRetElementList.Add("SalesAndPurchase")
                noninvItemQueryRq.IncludeRetElementList.Add("Type")
                noninvItemQueryRq.IncludeRetElementList.Add("IsActive")
                ' This query does not request UnitOfMeasureSetRef, and its loop sets no StockUOfM,
                ' so non-inventory rows from a filtered search carry no unit.
                response = DirectCast(acctXfc, MIQBInterface).RequestResponse(True)
                If IxviLor.ClientGlobals.MIShowErrors.CheckForErrors(Me.acctXfc.errTable, Me.Text, True, False, "") Then
                    Exit Sub
                End If

                Dim noninvItemRetList As IItemNonInventoryRetList = response.Detail
                Dim nRet As IItemNonInventoryRet

                ' iterate through non-inventory items
                If Not noninvItemRetList Is Nothing Then
                    For i As Integer = 0 To noninvItemRetList.Count - 1
                        nRet = noninvItemRetList.GetAt(i)
                        salesItemRow = Me.salesItemTable.NewRow()
                        salesItemRow("Name") = nRet.Name.GetValue()
                        If Not nRet.FullName Is Nothing AndAlso Not nRet.FullName.IsEmpty Then salesItemRow("FullName") = nRet.FullName.GetValue
                        If Not nRet.ORSalesPurchase Is Nothing Then

                            If nRet.ORSalesPurchase.ortype = ENORSalesPurchase.orspSalesAndPurchase Then
                                If Not nRet.ORSalesPurchase.SalesAndPurchase.SalesDesc Is Nothing AndAlso _
                                    Not nRet.ORSalesPurchase.SalesAndPurchase.SalesDesc.IsEmpty Then
                                    salesItemRow("Descr") = nRet.ORSalesPurchase.SalesAndPurchase.SalesDesc.GetValue
                                End If
                                If Not nRet.ORSalesPurchase.SalesAndPurchase.PurchaseCost Is Nothing AndAlso _
                                    Not nRet.ORSalesPurchase.SalesAndPurchase.PurchaseCost.IsEmpty Then
                                    salesItemRow("Cost") = nRet.ORSalesPurchase.SalesAndPurchase.PurchaseCost.GetValue
                                End If
                            ElseIf nRet.ORSalesPurchase.ortype = ENORSalesPurchase.orspSalesOrPurchase Then
                                If Not nRet.ORSalesPurchase.SalesOrPurchase.Desc Is Nothing AndAlso _
                                    Not nRet.ORSalesPurchase.SalesOrPurchase.Desc.IsEmpty Then
                                    salesItemRow("Descr") = nRet.ORSalesPurchase.SalesOrPurchase.Desc.GetValue
                                End If


                            End If
                        End If
                        salesItemRow("Active") = nRet.IsActive.GetValue
                        salesItemRow("Type") = Me.AccountingItemTypeNames(2)
                        Me.salesItemTable.Rows.Add(salesItemRow)
                    Next
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Walks an assembly's component lines recursively and returns the names of components that are
    ''' inactive, either in the accounting company or, for items active there, in the local MIITEM
    ''' table. Each inactive name also adds an informational row to errTable, which the top call
    ''' (parentName Nothing) shows and clears. An assembly that cannot be read yields an empty list
    ''' with nothing reported.
    ''' </summary>
    Protected Overrides Function GetInactiveAssemblyItemParts(ByVal rootItemName As String, ByVal parentName As String, ByRef statForm As MIConnectStatus) As List(Of String)
        Dim InactivePartNames As New List(Of String)
        If acctXfc.IsLoggedOn OrElse acctXfc.LogOn(False, False) Then
            statForm.UpdateStatus(rmLocal.GetString("statusCheckingAssemblyParts") & rootItemName, 0)
            Dim iaRet As IItemInventoryAssemblyRet = Me.acctXfc.GetItemAssembly(rootItemName)
            If iaRet Is Nothing Then Return New List(Of String)
            Dim lineList As IItemInventoryAssemblyLineList = iaRet.ItemInventoryAssemblyLineList
            ' Maps the cleaned item ID to the accounting IsActive flag. A component that appears
            ' on several lines gets a single entry, taken from the last line read.
            Dim partActivity As New Dictionary(Of String, Boolean)
            If Not lineList Is Nothing Then
                For i As Integer = 0 To lineList.Count - 1
                    Dim line As IItemInventoryAssemblyLine = lineList.GetAt(i)
                    If Not line.ItemInventoryRef Is Nothing Then
                        Dim componentName As String = line.ItemInventoryRef.FullName.GetValue
                        ' Blank component names and items the company cannot return are skipped,
                        ' and so are component types other than inventory, assembly or
                        ' non-inventory.
                        If componentName.Trim.Length = 0 Then Continue For
                        ' GetSalesItem returns the item as an Object, so the members used below
                        ' are late-bound, and its Type string decides how it is treated.
                        Dim comp As Object = Me.acctXfc.GetSalesItem(componentName)
                        If comp Is Nothing Then Continue For
                        If New String() {"ItemInventoryAssemblyRet", "ItemInventoryRet", "ItemNonInventoryRet"}.Contains(comp.Type.GetAsString()) Then
                            Dim cleanedName As String = IxviLor.ClientGlobals.MIUtils.CleanPKString(comp.Name.GetValue(), False, False, True)
                            partActivity(cleanedName) = comp.IsActive.GetValue()
                            ' Nested assemblies are searched too, with this assembly passed as
                            ' parent, so the nested call leaves its error rows in errTable for the
                            ' top call to show.
                            If comp.Type.GetAsString() = "ItemInventoryAssemblyRet" Then
                                InactivePartNames.AddRange(GetInactiveAssemblyItemParts(comp.FullName.GetValue(), iaRet.FullName.GetValue(), statForm))
                            End If
                        End If
                    End If
                Next
            End If
            If partActivity.Any() Then
                Dim namesOfInacties As New List(Of String)
                ' Components that are inactive in the accounting company are reported without any
                ' local lookup.
                For Each inactiveName As String In (From itemKV In partActivity Where Not itemKV.Value Select itemKV.Key)
                    namesOfInacties.Add(inactiveName)
                    Dim errText As String = IxviLor.ClientGlobals.MIUtils.MessageReplace(rmLocal, "err.inactiveItemOnBOMDFix", inactiveName, rootItemName, "0")
                    InsertErrRow(acctXfc.errTable, IxviLor.Globals.gErrLevels.informational, errText, "", 0, "", "")
                Next
                ' Components that are active there are loaded from MIITEM in one batch, and any
                ' whose local status is Inactive are reported as well. An item missing from MIITEM
                ' is not reported.
                Dim activeItemNames = (From itemKV In partActivity Where itemKV.Value Select itemKV.Key)
                If activeItemNames.Any Then
                    ' Using disposes the temporary source component once its rows have been
                    ' checked.
                    Using sc = LoadItemsIntoSourceComponent(activeItemNames.ToList)
                        If Not sc Is Nothing Then
                            For Each itemRow As DataRow In sc.DS.Tables("MIITEM").Rows
                                If itemRow("status") = IxviLor.Globals.gMIITEMStatus.Inactive Then
                                    namesOfInacties.Add(itemRow("itemID"))
                                    Dim errText As String = IxviLor.ClientGlobals.MIUtils.MessageReplace(rmLocal, "err.inactiveItemOnBOMDFix", itemRow("itemID"), rootItemName, "0")
                                    InsertErrRow(acctXfc.errTable, IxviLor.Globals.gErrLevels.informational, errText, "", 0, "", "")
                                End If
                            Next
                        End If
                    End Using
                End If
                ' Only the top call shows and clears errors, so a nested assembly's findings
                ' appear in the same message as its parent's.
                If parentName Is Nothing Then
                    IxviLor.ClientGlobals.MIShowErrors.CheckForErrors(Me.acctXfc.errTable, Me.Text, True, False, "")
                    acctXfc.ClearErrors()
                End If
                ' Nested results were added to InactivePartNames during the loop, and this call's
                ' own names follow them. The same name can appear more than once if several
                ' assemblies use it.
                InactivePartNames.AddRange(namesOfInacties)
            End If
        End If
        Return InactivePartNames
    End Function
    ''' <summary>
    ''' Imports a QuickBooks assembly's bill of materials into MIBOMH and MIBOMD at revision 0,
    ''' importing each stocked component into MIITEM and recursing into nested assemblies. Returns
    ''' True when the BOM was saved or already existed. Returns False when the assembly or its item
    ''' row is missing, a component fails to import, an inactive component blocks the BOM, or the
    ''' save fails.
    ''' </summary>
    Protected Overrides Function CreateBOM(ByVal rootItemName As String, ByVal parentName As String, ByRef statForm As MIConnectStatus) As Boolean
        ' BOM header
        If acctXfc.IsLoggedOn OrElse acctXfc.LogOn(False, False) Then
            Dim iaRet As IItemInventoryAssemblyRet = Me.acctXfc.GetItemAssembly(rootItemName)
            If iaRet Is Nothing Then Return False
            statForm.UpdateStatus(rmLocal.GetString("statusCreatingBOM") & rootItemName, 0)
            ' Only the top call reads the item ID mask and maxItemIdLen; AddImportedItem and the
            ' nested calls rely on them being set here first.
            If parentName Is Nothing Then
                Me.itemMask = IxviLor.TblDefManager.MITblDefManager.GetFieldMask("MIITEM", "itemId", True)
                maxItemIdLen = IxviLor.Globals.MIGlobalUtils.MaxMaskChars(Me.itemMask)
            End If

            Dim findKeys(0) As String
            ' The assembly's own item must already be in MIITEM, either cached or read from the
            ' database; otherwise no BOM is created.
            findKeys(0) = IxviLor.ClientGlobals.MIUtils.CleanPKString(iaRet.Name.GetValue(), False, False, True)
            ' Rows.Find uses the table's primary key, which here is the item ID alone.
            Dim itemRow As DataRow = Me.MiSourceComponent2.DS.Tables("MIITEM").Rows.Find(findKeys)
            If itemRow Is Nothing Then
                Me.MiSourceComponent2.ReadOne("MIITEM", findKeys, False, 5)
                If Me.MiSourceComponent2.DS.Tables("MIITEM").Rows.Count = 0 Then
                    Return False
                End If
                itemRow = MiSourceComponent2.DS.Tables("MIITEM").Rows(0)
            End If
            ' A revId on the item means it already has a BOM, which is left untouched and treated
            ' as success.
            If Not IsDBNull(itemRow("revId")) Then Return True
            ' The key grows to the item ID plus revision "0", which is the BOM header key. A
            ' header that is already cached or stored also counts as success.
            ReDim Preserve findKeys(1)
            findKeys(1) = "0"
            If MiSourceComponent2.DS.Tables("MIBOMH").Rows.Find(findKeys) IsNot Nothing Then Return True
            If MiSourceComponent2.CheckRecordExists("MIBOMH", findKeys) Then Return True
            ' The header is added now and is deleted again if an inactive component turns up in
            ' the loop.
            Dim bomHRow As DataRow = Me.MiSourceComponent2.DS.Tables("MIBOMH").NewRow()
            bomHRow("bomItem") = findKeys(0)
            bomHRow("bomRev") = findKeys(1)
            Me.MiSourceComponent2.DS.Tables("MIBOMH").Rows.Add(bomHRow)

            ' Setting revId marks the item as having this BOM, and it is saved or rejected
            ' together with the header.
            itemRow("revId") = "0"
            ' BOM detail
            Dim bomEntry As Integer = 1000
            Dim lineNbr As Integer = 1
            Dim lineList As IItemInventoryAssemblyLineList = iaRet.ItemInventoryAssemblyLineList
            ' Inactive-component errors collect in a local table, and after the loop they decide
            ' whether this BOM is saved.
            Dim bomErrorTable As DataTable = BuildErrTable()
            Dim bomOK As Boolean = True
            Dim sbmItemName As String

            If Not lineList Is Nothing Then
                For i As Integer = 0 To lineList.Count - 1
                    Dim line As IItemInventoryAssemblyLine = lineList.GetAt(i)
                    If Not line.ItemInventoryRef Is Nothing Then
                        Dim componentName As String = line.ItemInventoryRef.FullName.GetValue
                        If componentName.Trim.Length = 0 Then
                            Continue For
                        End If
                        ' See if we can find the item
                        Dim comp As Object = Me.acctXfc.GetSalesItem(componentName)
                        If comp Is Nothing Then
                            Continue For  ' odd...
                        End If
                        ' only add items that are (or can be) stocked
                        If comp.Type.GetAsString() <> "ItemInventoryAssemblyRet" AndAlso _
                        comp.Type.GetAsString() <> "ItemInventoryRet" AndAlso _
                        comp.Type.GetAsString() <> "ItemNonInventoryRet" Then
                            ' Any other item type cannot be stocked and is left off the BOM.
                            Continue For
                        End If
                        ' add component item
                        If Not Me.AddImportedItem(comp, comp.Type.GetAsString() = "ItemInventoryAssemblyRet", sbmItemName) Then
                            ' A component that cannot be imported, because of an apostrophe or a
                            ' name too long for the item mask, stops the whole BOM.
                            Return False
                        End If
                        ' When the configuration restricts inactive items on BOMs, the component's
                        ' MIITEM status is checked, from the cached row or a one-off read. An
                        ' inactive component deletes the header, stops further detail rows, and
                        ' records an error that makes the BOM fail after the loop.
                        If IxviLor.ClientGlobals.MIConfigManager.RestrictInactiveItemsOnBOMs Then
                            Dim imi As DataRow = MiSourceComponent2.DS.Tables("MIITEM").Rows.Find(New Object() {sbmItemName})
                            If imi Is Nothing Then
                                Using sourceComponent = LoadItemIntoSourceComponent(sbmItemName)
                                    ' Returns False if the component cannot be read back from
                                    ' MIITEM.
                                    If sourceComponent.DS.Tables("MIITEM").Rows.Count = 0 Then Return False
                                    imi = sourceComponent.DS.Tables("MIITEM").Rows(0)
                                End Using
                            End If
                            If imi("status") = IxviLor.Globals.gMIITEMStatus.Inactive Then
                                ' After the header is deleted, later components are still imported
                                ' as items, but because bomOK stays False no more detail rows are
                                ' added.
                                bomHRow.Delete()
                                bomOK = False
                                Dim errText As String = IxviLor.ClientGlobals.MIUtils.MessageReplace(rmLocal, "err.inactiveItemOnBOMDFix", sbmItemName, findKeys(0), findKeys(1))
                                InsertErrRow(bomErrorTable, IxviLor.Globals.gErrLevels.informational, errText, "", 0, "", "")
                            End If
                        End If
                        If bomOK Then
                            Dim bomDRow As DataRow = Me.MiSourceComponent2.DS.Tables("MIBOMD").NewRow
                            bomDRow("bomItem") = findKeys(0)
                            bomDRow("bomRev") = findKeys(1)
                            bomDRow("bomEntry") = bomEntry
                            bomEntry += 1
                            bomDRow("lineNbr") = lineNbr
                            lineNbr += 1
                            bomDRow("partId") = sbmItemName
                            ' The quantity is taken unchanged from the assembly's component line.
                            bomDRow("qty") = line.Quantity.GetValue
                            Me.MiSourceComponent2.DS.Tables("MIBOMD").Rows.Add(bomDRow)
                            ' if this is a nested assembly, add components
                            If comp.Type.GetAsString() = "ItemInventoryAssemblyRet" Then
                                ' A nested assembly gets its own BOM, with this assembly as
                                ' parent. The nested call saves and accepts changes on the same
                                ' MiSourceComponent2, and on failure rejects every pending change
                                ' in that DataSet, including this BOM's header and rows; this call
                                ' then returns False.
                                If Not Me.CreateBOM(comp.FullName.GetValue(), iaRet.FullName.GetValue(), statForm) Then
                                    Return False
                                End If
                            End If
                        End If
                    End If
                Next
            End If
            ' With no inactive-component errors, the changes are written, and a save error rejects
            ' them. On success importedBOMs grows by one, and the items imported since the last
            ' save are added to importedItems.
            If Not IxviLor.ClientGlobals.MIShowErrors.CheckForErrors(bomErrorTable, Me.Text, True, False, "") Then
                Me.MiSourceComponent2.Update()
                If IxviLor.ClientGlobals.MIShowErrors.CheckForErrors(Me.MiSourceComponent2.ErrorTable, Me.Text, True, False, "") Then
                    Me.MiSourceComponent2.DS.RejectChanges()
                    Return False
                End If
                Me.MiSourceComponent2.DS.AcceptChanges()
                Me.importedBOMs += 1
                Me.importedItems += Me.newItemsImported
                Me.newItemsImported = 0
                Return True
            End If
            ' Inactive components were found, so every pending change in the DataSet is discarded.
            Me.MiSourceComponent2.DS.RejectChanges()
            Return False
        End If
        Return False
    End Function
    ''' <summary>
    ''' Add Accounting item to MIITEM table, and set it as an assembly if necessary
    ''' </summary>
    ''' <param name="itemRet">the accounting item return object</param>
    ''' <param name="asAssem">import the item as an assembly or not</param>
    ''' <returns>success status</returns>
    Private Function AddImportedItem(ByVal itemRet As Object, ByVal asAssem As Boolean, ByRef sbmItemName As String) As Boolean
        ' Returns True with sbmItemName set to the cleaned item ID when the item was added or
        ' already exists. Returns False after showing a message when the name contains an
        ' apostrophe or either name does not fit the item ID mask.
        Dim itemName As String = itemRet.Name.GetValue()
        Dim fullname As String = itemRet.FullName.GetValue()
        If itemName.Contains("'") Then
            MessageBox.Show(IxviLor.ClientGlobals.MIUtils.MessageReplace(rmCommon, "invalidItemNameBadChar", New String() {itemName, "'"}), Me.Text, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning)
            Return False
        ElseIf Not IxviLor.Globals.MIGlobalUtils.FitsMask(itemName, Me.itemMask) Or Not IxviLor.Globals.MIGlobalUtils.FitsMask(fullname, Me.itemMask) Then
            ' Name is checked before FullName, so when both are too long the message quotes Name,
            ' together with maxItemIdLen as set by CreateBOM.
            Dim errMsgSub(1) As String
            If Not IxviLor.Globals.MIGlobalUtils.FitsMask(itemName, Me.itemMask) Then
                errMsgSub(0) = itemName
            Else
                errMsgSub(0) = fullname
            End If
            errMsgSub(1) = Me.maxItemIdLen.ToString
            MessageBox.Show(IxviLor.ClientGlobals.MIUtils.MessageReplace(rmLocal, "itemNameTooLong", errMsgSub), Me.Text, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation)
            Return False
        End If
        Dim findKeys(0) As String
        ' CleanPKString turns the accounting name into the MIITEM key. CreateBOM and
        ' GetInactiveAssemblyItemParts make the same call, so their keys match.
        findKeys(0) = IxviLor.ClientGlobals.MIUtils.CleanPKString(itemName, False, False, True)
        sbmItemName = findKeys(0)
        ' An item that is already cached or stored is reused as it is, and nothing in it is
        ' updated from the accounting data.
        If Me.MiSourceComponent2.DS.Tables("MIITEM").Rows.Find(findKeys) IsNot Nothing Then Return True
        If Me.MiSourceComponent2.CheckRecordExists("MIITEM", findKeys) Then Return True
        Dim newrow As DataRow = Me.MiSourceComponent2.DS.Tables("MIITEM").NewRow()
        Dim shortDescr As String = ""
        ' Only inventory and assembly items supply SalesDesc, and it is cut to 60 characters: a
        ' 75-character description keeps its first 60. Non-inventory items get an empty descr.
        If (itemRet.Type.GetAsString() = "ItemInventoryRet" OrElse itemRet.Type.GetAsString() = "ItemInventoryAssemblyRet") AndAlso Not itemRet.SalesDesc Is Nothing AndAlso Not itemRet.SalesDesc.IsEmpty Then shortDescr = itemRet.SalesDesc.GetValue
        If shortDescr.Length > 60 Then shortDescr = shortDescr.Substring(0, 60)
        newrow("itemId") = findKeys(0)
        newrow("descr") = shortDescr
        ' The full accounting name is kept in sales.
        newrow("sales") = fullname

        ' Only inventory items carry a reorder point into ordLvl.
        If itemRet.Type.GetAsString() = "ItemInventoryRet" AndAlso Not itemRet.ReorderPoint Is Nothing Then
            newrow("ordLvl") = itemRet.ReorderPoint.GetValue()
        End If

        ' Assemblies become AssemblyItem. Everything else becomes StockItem and takes the
        ' inventory purchase cost when it is non-zero, so a zero cost leaves itemCost unset.
        If asAssem Then
            newrow("type") = IxviLor.Globals.gItemType.AssemblyItem
        Else
            newrow("type") = IxviLor.Globals.gItemType.StockItem
            If itemRet.Type.GetAsString() = "ItemInventoryRet" AndAlso Not itemRet.PurchaseCost Is Nothing AndAlso itemRet.PurchaseCost.GetValue <> 0 Then
                newrow("itemCost") = itemRet.PurchaseCost.GetValue()
            End If

        End If
        ' Status mirrors the accounting IsActive flag, which CreateBOM reads when inactive items
        ' are restricted on BOMs.
        newrow("status") = If(itemRet.IsActive.GetValue, IxviLor.Globals.gMIITEMStatus.Active, IxviLor.Globals.gMIITEMStatus.Inactive)
        ' With Use Template checked and a template item loaded in MiSourceComponent1, its
        ' order-level and glId fields overwrite the values set above, including ordLvl. For
        ' non-assemblies type is copied too, so the template can replace StockItem, while
        ' assemblies keep AssemblyItem.
        If Me.useTemplate.Checked AndAlso Me.MiSourceComponent1.DS.Tables("MIITEM").Rows.Count > 0 Then
            ' selectively take certain fields for template
            Dim templateRow As DataRow = Me.MiSourceComponent1.DS.Tables("MIITEM").Rows(0)
            Dim templateFields As String
            If asAssem Then
                templateFields = "ordLvl,ordQty,minLvl,maxLvl,glId"
            Else
                templateFields = "type,ordLvl,ordQty,minLvl,maxLvl,glId"
            End If
            ' Field names are split on commas and copied one by one from the template row.
            For Each fieldName In templateFields.Split(",")
                newrow(fieldName) = templateRow(fieldName)
            Next
        End If
        Me.MiSourceComponent2.DS.Tables("MIITEM").Rows.Add(newrow)
        ' This count accumulates until a successful save in CreateBOM moves it into importedItems.
        Me.newItemsImported += 1
        Return True
    End Function

    ''' <summary>
    ''' The help topic follows the mode: the import topic when Import is visible, and the base topic
    ''' otherwise. Setting Handled marks the request as dealt with.
    ''' </summary>
    Private Sub MIQBItemFinder_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles MyBase.HelpRequested
        If Me.btnImport.Visible Then
            Help.ShowHelp(Me, IxviLor.ClientGlobals.HelpIndex.HelpFileName, HelpNavigator.TopicId, IxviLor.ClientGlobals.HelpIndex.MIQBItemFinder_import)
        Else
            Help.ShowHelp(Me, IxviLor.ClientGlobals.HelpIndex.HelpFileName, HelpNavigator.TopicId, IxviLor.ClientGlobals.HelpIndex.MIQBItemFinder_base)
        End If
        hlpevent.Handled = True
    End Sub

    ''' <summary>
    ''' Range shows the To box and moves Find back to its designer X (656). All disables findText.
    ''' Every mode other than Range hides the To box and moves Find into its place at x 470. Import
    ''' Range appears only in Range mode with fmode 1.
    ''' </summary>
    Private Sub findType_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles findType.ValueChanged
        Me.findText.Enabled = True
        If Me.findType.Value = "Range" Then
            Me.btnFind.Location = New Drawing.Point(Me.btnFindXLoc, Me.btnFind.Location.Y)
            Me.ToLabel.Show()
            Me.findTo.Show()
            If fmode = 1 Then
                Me.btnImportRange.Show()
            End If
        ElseIf Me.findType.Value = "All" Then
            Me.findText.Enabled = False
            Me.btnFind.Location = Me.findTo.Location
            Me.ToLabel.Hide()
            Me.findTo.Hide()
            Me.btnImportRange.Hide()
        Else
            Me.btnFind.Location = Me.findTo.Location
            Me.ToLabel.Hide()
            Me.findTo.Hide()
            Me.btnImportRange.Hide()
        End If

    End Sub
    Private Sub findText_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles findText.KeyPress
        ' Enter in the From box runs the same search as the Find button, including the All
        ' shortcut.
        If e.KeyChar = Convert.ToChar(Windows.Forms.Keys.Return) Then
            btnFind_Click(sender, e)
        End If
    End Sub
    Private Sub findTo_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles findTo.KeyPress
        ' Enter in the To box searches as well, so a range can be submitted from either box.
        If e.KeyChar = Convert.ToChar(Windows.Forms.Keys.Return) Then
            btnFind_Click(sender, e)
        End If
    End Sub
End Class
