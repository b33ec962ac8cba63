Imports System.ComponentModel
Imports Infragistics.Win.UltraWinGrid
Imports IxviLor.Client.Common
Imports IxviLor.Client

''' <summary>
''' Lists the accounting package's inventory items in salesItemTable. GetFirst reads every item
''' record into interfaceSA.dataDS, then reads each item's stock at the location chosen in
''' cmbFromLocation and, in mode 1, checks for a bill of materials. btnFind_Click filters the item
''' records that GetFirst has already read, so GetFirst must have run first. Once logged on, both
''' methods log off at errxit on success and on error.
''' </summary>
Public Class MISSAItemFinder

    ''' <summary>
    ''' mode goes to the base class and also decides which buttons show. Mode 1 hides Select and
    ''' keeps the import controls. Any other value hides import, template and Select All. A
    ''' dialogTitle that is not Nothing replaces the title set in the designer.
    ''' </summary>
    Public Sub New(ByVal mode As Integer, Optional dialogTitle As String = Nothing)
        MyBase.New(mode)

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        'Set up the Local resource object.
        Dim executionAssembly As Reflection.Assembly = Me.GetType.Assembly
        ' The resource name is the assembly name, then ".QBRes", then the culture's three-letter
        ' language code in upper case. For example, an assembly "X" under an English culture gives
        ' "X.QBResENG".
        Dim rmLang = System.Windows.Forms.Application.CurrentCulture.ThreeLetterISOLanguageName.ToUpper
        rmLocal = New System.Resources.ResourceManager(executionAssembly.GetName().Name & ".QBRes" & rmLang, executionAssembly)

        ' Set custom title, if provided
        If dialogTitle IsNot Nothing Then
            Me.Text = dialogTitle
        End If

        ' Hide the buttons that are not relevant for this client.
        Me.btnImportRange.Hide()
        Me.btnGetMore.Hide()
        If mode = 1 Then
            Me.btnSelect.Hide()
        Else
            ' Only mode 1 offers importing, so hide the import controls otherwise
            Me.btnImport.Hide()
            Me.templateItemId.Hide()
            Me.useTemplate.Hide()
            Me.btnSelectAll.Hide()
        End If

    End Sub
    ''' <summary>
    ''' FullName, GroupName and track stay in salesItemTable but are hidden from the grid. Starting
    ''' findType at "All" makes a first Find reload everything. The location combo is filled only
    ''' when acctXfc exists, and GetFirst and Find read its value for every item.
    ''' </summary>
    Private Sub MISSAItemFinder_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load

        ' Set the columns as they need to appear.

        inventoryGrid.DisplayLayout.AutoFitColumns = False
        inventoryGrid.DisplayLayout.Bands(0).Columns("FullName").Hidden = True
        inventoryGrid.DisplayLayout.Bands(0).Columns("GroupName").Hidden = True
        inventoryGrid.DisplayLayout.Bands(0).Columns("track").Hidden = True

        Me.findType.Value = "All"

        If acctXfc IsNot Nothing Then
            CType(acctXfc, MIAccountingInterface).FillSalesLocsCombo(Me.cmbFromLocation, False, False)
        End If

    End Sub
    ''' <summary>
    ''' Calls the base class first and logs on only if not already logged on. A failed logon closes
    ''' the form before anything is read.
    ''' </summary>
    Protected Overrides Sub GetFirst()
        MyBase.GetFirst()

        Dim interfaceSA As LorsaNix = acctXfc
        If Not acctXfc.IsLoggedOn Then
            If Not acctXfc.LogOn(False, False) Then
                Me.Close()
                Exit Sub
            End If
        End If
        interfaceSA.ReadAllRecords("tInvent", True)

        ' An error from the bulk read skips building rows but still reaches errxit, so the session
        ' is logged off.
        If IxviLor.ClientGlobals.MIShowErrors.CheckForErrors(interfaceSA.errTable, Me.Text, True, False, "") Then
            GoTo errxit
        End If

        Dim myRow As DataRow
        Dim itemFromSA As DataRow
        Dim additionalProperities As Hashtable
        Dim locDetail As DataRow, bom As DataRow

        For Each itemFromSA In interfaceSA.dataDS.Tables("tInvent").Rows
            myRow = salesItemTable.NewRow
            ' FullName joins the record id and the part code with a bar. For example, lId 42 and
            ' part "BOLT-10" give "42|BOLT-10".
            myRow("FullName") = itemFromSA("lId") & "|" & itemFromSA("sPartCode")
            myRow("Name") = itemFromSA("sPartCode")
            myRow("Descr") = itemFromSA("sName")
            ' Active is the inverse of the record's bInactive flag.
            myRow("Active") = Not (itemFromSA("bInactive"))
            myRow("StockUofM") = itemFromSA("sStockUnit")
            myRow("Type") = AccountingItemTypeNames(0)

            additionalProperities = New Hashtable
            ' Stock comes from one read per item, keyed by the item id and the selected location
            ' id, so load time grows with the number of items.
            additionalProperities.Add("lInventId", CInt(itemFromSA("lId")))
            additionalProperities.Add("lInvLocId", CInt(cmbFromLocation.Value))
            locDetail = interfaceSA.ReadRecord("tInvByLn", additionalProperities, 0)
            ' An error on any item stops the loop. Rows added before that item stay in
            ' salesItemTable.
            If IxviLor.ClientGlobals.MIShowErrors.CheckForErrors(interfaceSA.errTable, Me.Text, True, False, "") Then
                GoTo errxit
            End If
            ' With no location record, the stock, reorder and cost columns are left unset for that
            ' row.
            If locDetail IsNot Nothing Then
                myRow("OnHand") = locDetail("dInStock")
                myRow("ReorderPoint") = locDetail("dOrderPt")
                myRow("Price") = locDetail("dLastCost")
                myRow("Cost") = locDetail("dLastPPrce")
            End If

            ' Only in mode 1: if a tInvBOM record exists for this item id, the row becomes an
            ' assembly (second type name, AsAssembly True).
            If fmode = 1 Then
                bom = interfaceSA.FetchRecord("tInvBOM", "lInventId = " & CStr(itemFromSA("lId").ToString), True)
                If bom IsNot Nothing Then
                    myRow("Type") = AccountingItemTypeNames(1)
                    myRow("AsAssembly") = True
                End If
            End If


            salesItemTable.Rows.Add(myRow)
        Next

' Reached both when the loop ends and by the GoTo on an error.
errxit:
        acctXfc.LogOff(False)

    End Sub

    Private Sub MISSAItemFinder_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        System.Windows.Forms.Help.ShowHelp(Me, IxviLor.ClientGlobals.HelpIndex.HelpFileName, Windows.Forms.HelpNavigator.TopicId, IxviLor.ClientGlobals.HelpIndex.MISSAItemFinder_base)
        hlpevent.Handled = True
    End Sub

    ''' <summary>
    ''' "All" hands off to GetFirst, which reads the item list again from the package. Other choices
    ''' filter the rows already held in dataDS but still read location and BOM data for each
    ''' matching item.
    ''' </summary>
    Private Sub btnFind_Click(sender As Object, e As EventArgs) Handles btnFind.Click

        ' Clear any errors of the last find.
        acctXfc.ClearErrors()

        If Me.findType.Value = "All" Then
            GetFirst()
            Exit Sub
        End If

        Dim interfaceSA As LorsaNix = acctXfc
        If Not acctXfc.IsLoggedOn Then
            If Not acctXfc.LogOn(False, False) Then
                Me.Close()
                Exit Sub
            End If
        End If
        ' Emptied first so the grid holds only the matches of this search.
        salesItemTable.Clear()

        Dim myRow As DataRow
        Dim itemFromSA As DataRow
        Dim additionalProperities As Hashtable
        Dim locDetail As DataRow, bom As DataRow

        ' get the Sage 50 CAN Items
        For Each itemFromSA In interfaceSA.dataDS.Tables("tInvent").Rows

            ' first filter them by using either Starting With, Containing or EndsWith text
            ' pass the filter if the criterion is met
            Select Case findType.Value
                ' Matching ignores case and passes if either the name or the part code matches.
                ' For example, "bol" with StartsWith matches part "BOLT-10". Empty text matches
                ' every item. A findType value other than the three cases here passes every item
                ' unfiltered.
                Case "StartsWith"
                    If Not (CStr(itemFromSA("sName")).ToLower.StartsWith(Me.findText.Text.ToLower) _
                    OrElse CStr(itemFromSA("sPartCode")).ToLower.StartsWith(Me.findText.Text.ToLower)) Then Continue For
                Case "Contains"
                    If Not (CStr(itemFromSA("sName")).ToLower.Contains(Me.findText.Text.ToLower) _
                    OrElse CStr(itemFromSA("sPartCode")).ToLower.Contains(Me.findText.Text.ToLower)) Then Continue For
                Case "EndsWith"
                    If Not (CStr(itemFromSA("sName")).ToLower.EndsWith(Me.findText.Text.ToLower) _
                    OrElse CStr(itemFromSA("sPartCode")).ToLower.EndsWith(Me.findText.Text.ToLower)) Then Continue For
            End Select

            ' At this point, the current item meets the filter criterion
            ' Create a row for it and give it the properties.

            myRow = salesItemTable.NewRow
            myRow("FullName") = itemFromSA("lId") & "|" & itemFromSA("sPartCode")
            myRow("Name") = itemFromSA("sPartCode")
            myRow("Descr") = itemFromSA("sName")
            myRow("Active") = Not (itemFromSA("bInactive"))
            myRow("StockUofM") = itemFromSA("sStockUnit")
            myRow("Type") = AccountingItemTypeNames(0)

            additionalProperities = New Hashtable
            additionalProperities.Add("lInventId", CInt(itemFromSA("lId")))
            additionalProperities.Add("lInvLocId", CInt(cmbFromLocation.Value))
            locDetail = interfaceSA.ReadRecord("tInvByLn", additionalProperities, 0)
            If IxviLor.ClientGlobals.MIShowErrors.CheckForErrors(interfaceSA.errTable, Me.Text, True, False, "") Then
                GoTo errxit
            End If
            If locDetail IsNot Nothing Then
                myRow("OnHand") = locDetail("dInStock")
                myRow("ReorderPoint") = locDetail("dOrderPt")
                myRow("Price") = locDetail("dLastCost")
                myRow("Cost") = locDetail("dLastPPrce")
            End If

            ' The assembly check runs only in mode 1, as in GetFirst.
            If Me.fmode = 1 Then
                bom = interfaceSA.FetchRecord("tInvBOM", "lInventId = " & CStr(itemFromSA("lId").ToString), True)
                If bom IsNot Nothing Then
                    myRow("Type") = AccountingItemTypeNames(1)
                    myRow("AsAssembly") = True
                End If
            End If

            salesItemTable.Rows.Add(myRow)

        Next
' Reached after the loop or on an error, so the session is always logged off here.
errxit:
        acctXfc.LogOff(False)

    End Sub

    ''' <summary>
    ''' Pressing Enter in the search box runs the same search as the Find button.
    ''' </summary>
    Private Sub findText_KeyPress(sender As Object, e As KeyPressEventArgs) Handles findText.KeyPress
        If e.KeyChar = Convert.ToChar(Keys.Enter) Then
            btnFind_Click(sender, e)
        End If
    End Sub

End Class
