Imports System.Drawing
Imports System.Windows.Forms
Imports IxviLor.NetControlLibrary

Namespace IxviLor.Client.MIPermissionsTree
''' <summary>
''' A TreeView of check boxes with two levels. The top-level nodes are modules and carry a string
''' Tag. Their children are single rights, and each child's Integer Tag is a bit position in
''' permissions. Checking a right writes the whole bit set back to the "permissions" column of the
''' current row. The rule tables then force dependent rights on or off and grey them.
''' </summary>
Public Class MIPermissionsTree
    Inherits TreeView

    ''' <summary>
    ''' Holds the rights being edited and is indexed by child Tag. UpdateTree replaces it with a
    ''' BitArray built from the row, so the array handed to BuildTree is only held until UpdateTree
    ''' runs at the end of that method.
    ''' </summary>
    Private permissions As BitArray
    ''' <summary>
    ''' The row that AfterCheck writes into. UpdateTree sets it, so any user check on a right needs
    ''' UpdateTree to have run first.
    ''' </summary>
    Private myRowView As DataRowView

    ''' <summary>
    ''' Both fonts are built from the control's font when the field initialisers run. BuildTree
    ''' gives modules boldFont, and AddSubNodes gives rights normFont.
    ''' </summary>
    Private normFont As New Font(Me.Font, Me.Font.Style)
    Private boldFont As New Font(Me.Font, Me.Font.Style Or FontStyle.Bold)

    ''' <summary>
    ''' These constants serve two purposes in the table: they are image indices for module rows, and
    ''' plain numbers for some child rows. For example, IDS_MIBOXES_R is the number given to
    ''' Locations Modify, so that right uses bit 13.
    ''' </summary>
    Public Const IDS_MIBOXES_N As Integer = 12
    Public Const IDS_MIBOXES_R As Integer = 13
    Public Const IDS_MICARDS_N As Integer = 16
    Public Const IDS_MICARDS_R As Integer = 17
    Public Const IDS_MIDESIGN_N As Integer = 28
    Public Const IDS_MIDESIGN_R As Integer = 29
    Public Const IDS_MIDESKCAL_N As Integer = 30
    Public Const IDS_MIDESKCAL_R As Integer = 31
    Public Const IDS_MIINTEGRTY_N As Integer = 36
    Public Const IDS_MIINTEGRTY_R As Integer = 37
    Public Const IDS_MILOCATIONS_N As Integer = 46
    Public Const IDS_MILOCATIONS_R As Integer = 47
    Public Const IDS_MISCALES_N As Integer = 54
    Public Const IDS_MISCALES_R As Integer = 55
    Public Const IDS_MITRUCK_N As Integer = 68
    Public Const IDS_MITRUCK_R As Integer = 69
    Public Const IDS_PHYSICAL_INVENTORY As Integer = 81
    Public Const IDS_PURCHASING As Integer = 84
    Public Const IDS_REPORTS As Integer = 85
    Public Const IDS_STOCKTRANSFER As Integer = 88
    Public Const IDS_MIOPTIONS_N As Integer = 89
    Public Const IDS_MIOPTIONS_R As Integer = 90

    ''' <summary>
    ''' True while AfterCheck copies a module's state to its children. Each child's nested
    ''' AfterCheck then skips recomputing the parent, which is still being changed.
    ''' </summary>
    Private doingParent As Boolean = False
    ''' <summary>
    ''' True only inside SetAll. It makes CheckRelatedPermissions return at once while every node is
    ''' being set, so the rules run a single time at the end.
    ''' </summary>
    Private overrideRelations As Boolean = False
    ''' <summary>
    ''' Captured in BuildTree before any node is greyed. ResetNodeColors uses it to restore the
    ''' normal text colour.
    ''' </summary>
    Private defaultColor As Color
    ''' <summary>
    ''' Filled once in the constructor. Its negation is passed for every POs and AddPOCosts row of
    ''' the table.
    ''' </summary>
    Private advancedPurchasingLicenseExists As Boolean

    ''' <summary>
    ''' A flat, ordered table. A row with an empty parent starts a module, and the rows after it
    ''' naming that module are its children. BuildTree and AddSubNodes walk the table in order, so
    ''' the table must start with a module row and each module's children must come directly after
    ''' it.
    ''' </summary>
    Friend PermissionsTreeNames() As MenuTreeCtl

    Sub New()
        MyBase.New()

        ' The result is read only here, when the table is built. Changing the license later has no
        ' effect on an existing control.
        advancedPurchasingLicenseExists = IxviLor.ClientGlobals.MIPermissions.CheckLicense(3, False, Nothing)

        With Me
            ' Module rows carry image indices and a string in the fifth slot. Child rows carry -1
            ' for both images and a number in the fifth slot, which becomes the bit index.
            ' BaseAccess under Setup carries 0, and BuildTree and ResetNodeColors keep that node
            ' checked and grey.
            PermissionsTreeNames = New MenuTreeCtl() {New MenuTreeCtl("Setup", "", IDS_MIOPTIONS_N, IDS_MIOPTIONS_R, "Setup", "", False, False, False), _
                                                      New MenuTreeCtl("BaseAccess", "Setup", -1, -1, 0, "", False, False, False), _
                                                      New MenuTreeCtl("Modify", "Setup", -1, -1, 1, "", False, False, False), _
                                                      New MenuTreeCtl("View", "Setup", -1, -1, 2, "", False, False, False), _
                                                      New MenuTreeCtl("SBMDesktop", "", IDS_MIOPTIONS_N, IDS_MIOPTIONS_R, "SBMDesktop", "", False, False, False), _
                                                      New MenuTreeCtl("CustomizeUI", "SBMDesktop", -1, -1, IDS_MIOPTIONS_N, "", False, False, False), _
                                                      New MenuTreeCtl("Items", "", IDS_MIBOXES_N, IDS_MIBOXES_R, "Items", "", False, False, False), _
                                                      New MenuTreeCtl("Modify", "Items", -1, -1, 5, "", False, False, False), _
                                                      New MenuTreeCtl("View", "Items", -1, -1, 6, "", False, False, False), _
                                                      New MenuTreeCtl("AdjCosts", "Items", -1, -1, 25, "", False, False, False), _
                                                      New MenuTreeCtl("ResetStats", "Items", -1, -1, 27, "", False, False, False), _
                                                      New MenuTreeCtl("Suppliers", "", IDS_MITRUCK_N, IDS_MITRUCK_R, "Suppliers", "", False, False, False), _
                                                      New MenuTreeCtl("Modify", "Suppliers", -1, -1, 7, "", False, False, False), _
                                                      New MenuTreeCtl("View", "Suppliers", -1, -1, 8, "", False, False, False), _
                                                      New MenuTreeCtl("ResetStats", "Suppliers", -1, -1, IDS_MIDESIGN_N, "", False, False, False), _
                                                      New MenuTreeCtl("AccountSets", "", IDS_MIDESKCAL_N, IDS_MIDESKCAL_R, "AccountSets", "", False, False, False), _
                                                      New MenuTreeCtl("Modify", "AccountSets", -1, -1, 9, "", False, False, False), _
                                                      New MenuTreeCtl("View", "AccountSets", -1, -1, 10, "", False, False, False), _
                                                      New MenuTreeCtl("GLAccounts", "", IDS_MIDESKCAL_N, IDS_MIDESKCAL_R, "GLAccounts", "", False, False, False), _
                                                      New MenuTreeCtl("Modify", "GLAccounts", -1, -1, 64, "", False, False, False), _
                                                      New MenuTreeCtl("View", "GLAccounts", -1, -1, 63, "", False, False, False), _
                                                      New MenuTreeCtl("BOMs", "", IDS_MISCALES_N, IDS_MISCALES_R, "BOMs", "", False, False, False), _
                                                      New MenuTreeCtl("Modify", "BOMs", -1, -1, 11, "", False, False, False), _
                                                      New MenuTreeCtl("View", "BOMs", -1, -1, IDS_MIBOXES_N, "", False, False, False), _
                                                      New MenuTreeCtl("Locations", "", IDS_MILOCATIONS_N, IDS_MILOCATIONS_R, "Locations", "", False, False, False), _
                                                      New MenuTreeCtl("Modify", "Locations", -1, -1, IDS_MIBOXES_R, "", False, False, False), _
                                                      New MenuTreeCtl("View", "Locations", -1, -1, 14, "", False, False, False), _
                                                      New MenuTreeCtl("Jobs", "", IDS_MICARDS_N, IDS_MICARDS_R, "Jobs", "", False, False, False), _
                                                      New MenuTreeCtl("Modify", "Jobs", -1, -1, 15, "", False, False, False), _
                                                      New MenuTreeCtl("View", "Jobs", -1, -1, IDS_MICARDS_N, "", False, False, False), _
                                                      New MenuTreeCtl("PurgeDetails", "Jobs", -1, -1, IDS_MIDESIGN_R, "", False, False, False), _
                                                      New MenuTreeCtl("POs", "", IDS_PURCHASING, IDS_PURCHASING, "POs", "", False, Not advancedPurchasingLicenseExists, False), _
                                                      New MenuTreeCtl("Modify", "POs", -1, -1, IDS_MICARDS_R, "", False, Not advancedPurchasingLicenseExists, False), _
                                                      New MenuTreeCtl("View", "POs", -1, -1, 18, "", False, Not advancedPurchasingLicenseExists, False), _
                                                      New MenuTreeCtl("Release", "POs", -1, -1, IDS_MIDESKCAL_N, "", False, Not advancedPurchasingLicenseExists, False), _
                                                      New MenuTreeCtl("Expedite", "POs", -1, -1, IDS_MIDESKCAL_R, "", False, Not advancedPurchasingLicenseExists, False), _
                                                      New MenuTreeCtl("Receive", "POs", -1, -1, 32, "", False, Not advancedPurchasingLicenseExists, False), _
                                                      New MenuTreeCtl("Close", "POs", -1, -1, 34, "", False, Not advancedPurchasingLicenseExists, False), _
                                                      New MenuTreeCtl("Invoice", "POs", -1, -1, 33, "", False, Not advancedPurchasingLicenseExists, False), _
                                                      New MenuTreeCtl("PurgeClosed", "POs", -1, -1, 35, "", False, Not advancedPurchasingLicenseExists, False), _
                                                      New MenuTreeCtl("Print", "POs", -1, -1, 19, "", False, Not advancedPurchasingLicenseExists, False), _
                                                      New MenuTreeCtl("AddPOCosts", "", IDS_PURCHASING, IDS_PURCHASING, "POs", "", False, Not advancedPurchasingLicenseExists, False), _
                                                      New MenuTreeCtl("Modify", "AddPOCosts", -1, -1, IDS_MIINTEGRTY_N, "", False, Not advancedPurchasingLicenseExists, False), _
                                                      New MenuTreeCtl("View", "AddPOCosts", -1, -1, IDS_MIINTEGRTY_R, "", False, Not advancedPurchasingLicenseExists, False), _
                                                      New MenuTreeCtl("WOs", "", IDS_PURCHASING, IDS_PURCHASING, "WOs", "", False, False, False), _
                                                      New MenuTreeCtl("Modify", "WOs", -1, -1, IDS_MISCALES_N, "", False, False, False), _
                                                      New MenuTreeCtl("View", "WOs", -1, -1, 53, "", False, False, False), _
                                                      New MenuTreeCtl("Release", "WOs", -1, -1, IDS_MISCALES_R, "", False, False, False), _
                                                      New MenuTreeCtl("Start", "WOs", -1, -1, 56, "", False, False, False), _
                                                      New MenuTreeCtl("Complete", "WOs", -1, -1, 57, "", False, False, False), _
                                                      New MenuTreeCtl("Close", "WOs", -1, -1, 58, "", False, False, False), _
                                                      New MenuTreeCtl("PurgeClosed", "WOs", -1, -1, 60, "", False, False, False), _
                                                      New MenuTreeCtl("Print", "WOs", -1, -1, 59, "", False, False, False), _
                                                      New MenuTreeCtl("MOs", "", IDS_PURCHASING, IDS_PURCHASING, "MOs", "", False, False, False), _
                                                      New MenuTreeCtl("Modify", "MOs", -1, -1, IDS_MITRUCK_N, "", False, False, False), _
                                                      New MenuTreeCtl("View", "MOs", -1, -1, 67, "", False, False, False), _
                                                      New MenuTreeCtl("Release", "MOs", -1, -1, IDS_MITRUCK_R, "", False, False, False), _
                                                      New MenuTreeCtl("Start", "MOs", -1, -1, 70, "", False, False, False), _
                                                      New MenuTreeCtl("Complete", "MOs", -1, -1, 71, "", False, False, False), _
                                                      New MenuTreeCtl("Close", "MOs", -1, -1, 72, "", False, False, False), _
                                                      New MenuTreeCtl("PurgeClosed", "MOs", -1, -1, 74, "", False, False, False), _
                                                      New MenuTreeCtl("Print", "MOs", -1, -1, 73, "", False, False, False), _
                                                      New MenuTreeCtl("PhysicalInv", "", IDS_PHYSICAL_INVENTORY, IDS_PHYSICAL_INVENTORY, "PhysicalInv", "", False, False, False), _
                                                      New MenuTreeCtl("ModBatch", "PhysicalInv", -1, -1, 22, "", False, False, False), _
                                                      New MenuTreeCtl("Post", "PhysicalInv", -1, -1, 21, "", False, False, False), _
                                                      New MenuTreeCtl("ResetVar", "PhysicalInv", -1, -1, 38, "", False, False, False), _
                                                      New MenuTreeCtl("StockTrans", "", IDS_STOCKTRANSFER, IDS_STOCKTRANSFER, "StockTrans", "", False, False, False), _
                                                      New MenuTreeCtl("ModBatch", "StockTrans", -1, -1, 39, "", False, False, False), _
                                                      New MenuTreeCtl("PostBatch", "StockTrans", -1, -1, 40, "", False, False, False), _
                                                      New MenuTreeCtl("DirectTrans", "StockTrans", -1, -1, 41, "", False, False, False), _
                                                      New MenuTreeCtl("EnableAutoBuild", "StockTrans", -1, -1, 42, "", False, False, False), _
                                                      New MenuTreeCtl("StockChk", "", IDS_STOCKTRANSFER, IDS_STOCKTRANSFER, "StockChk", "", False, False, False), _
                                                      New MenuTreeCtl("ModBatch", "StockChk", -1, -1, 43, "", False, False, False), _
                                                      New MenuTreeCtl("PostBatch", "StockChk", -1, -1, 44, "", False, False, False), _
                                                      New MenuTreeCtl("DirectTrans", "StockChk", -1, -1, 45, "", False, False, False), _
                                                      New MenuTreeCtl("EnableAutoBuild", "StockChk", -1, -1, IDS_MILOCATIONS_N, "", False, False, False), _
                                                      New MenuTreeCtl("Bins", "", IDS_MILOCATIONS_N, IDS_MILOCATIONS_R, "Bins", "", False, False, False), _
                                                      New MenuTreeCtl("Assign", "Bins", -1, -1, IDS_MILOCATIONS_R, "", False, False, False), _
                                                      New MenuTreeCtl("Delete", "Bins", -1, -1, 48, "", False, False, False), _
                                                      New MenuTreeCtl("View", "Bins", -1, -1, 49, "", False, False, False), _
                                                      New MenuTreeCtl("SLT", "", IDS_MIBOXES_N, IDS_MIBOXES_R, "SLT", "", False, False, False), _
                                                      New MenuTreeCtl("Assign", "SLT", -1, -1, 78, "", False, False, False), _
                                                      New MenuTreeCtl("Delete", "SLT", -1, -1, 80, "", False, False, False), _
                                                      New MenuTreeCtl("View", "SLT", -1, -1, 77, "", False, False, False), _
                                                      New MenuTreeCtl("Modify", "SLT", -1, -1, 79, "", False, False, False), _
                                                      New MenuTreeCtl("PurgeHist", "SLT", -1, -1, IDS_PHYSICAL_INVENTORY, "", False, False, False), _
                                                      New MenuTreeCtl("Schedule", "", IDS_MILOCATIONS_N, IDS_MILOCATIONS_R, "Schedule", "", False, False, False), _
                                                      New MenuTreeCtl("View", "Schedule", -1, -1, 75, "", False, False, False), _
                                                      New MenuTreeCtl("Modify", "Schedule", -1, -1, 76, "", False, False, False), _
                                                      New MenuTreeCtl("WorkCenters", "", IDS_MIDESIGN_N, IDS_MIDESIGN_R, "WorkCenters", "", False, False, False), _
                                                      New MenuTreeCtl("Modify", "WorkCenters", -1, -1, IDS_REPORTS, "", False, False, False), _
                                                      New MenuTreeCtl("View", "WorkCenters", -1, -1, IDS_PURCHASING, "", False, False, False), _
                                                      New MenuTreeCtl("Tools", "", IDS_MIDESIGN_N, IDS_MIDESIGN_R, "Tools", "", False, False, False), _
                                                      New MenuTreeCtl("Modify", "Tools", -1, -1, 83, "", False, False, False), _
                                                      New MenuTreeCtl("View", "Tools", -1, -1, 82, "", False, False, False), _
                                                      New MenuTreeCtl("ShopFloorOps", "", IDS_MIDESIGN_N, IDS_MIDESIGN_R, "ShopFloorOps", "", False, False, False), _
                                                      New MenuTreeCtl("Post", "ShopFloorOps", -1, -1, 86, "", False, False, False), _
                                                      New MenuTreeCtl("ModBatch", "ShopFloorOps", -1, -1, 87, "", False, False, False), _
                                                      New MenuTreeCtl("Plan", "ShopFloorOps", -1, -1, IDS_STOCKTRANSFER, "", False, False, False), _
                                                      New MenuTreeCtl("Reports", "", IDS_REPORTS, IDS_REPORTS, "Reports", "", False, False, False), _
                                                      New MenuTreeCtl("Print", "Reports", -1, -1, 50, "", False, False, False), _
                                                      New MenuTreeCtl("Modify", "Reports", -1, -1, 51, "", False, False, False), _
                                                      New MenuTreeCtl("InstallCustom", "Reports", -1, -1, 52, "", False, False, False), _
                                                      New MenuTreeCtl("Dashboard", "", IDS_MIINTEGRTY_N, IDS_MIINTEGRTY_R, "Dashboard", "", False, False, False), _
                                                      New MenuTreeCtl("Modify", "Dashboard", -1, -1, 62, "", False, False, False), _
                                                      New MenuTreeCtl("View", "Dashboard", -1, -1, 61, "", False, False, False), _
                                                      New MenuTreeCtl("TaxServices", "", IDS_MIINTEGRTY_N, IDS_MIINTEGRTY_R, "TaxServices", "", False, False, False), _
                                                      New MenuTreeCtl("View", "TaxServices", -1, -1, 65, "", False, False, False), _
                                                      New MenuTreeCtl("Modify", "TaxServices", -1, -1, 66, "", False, False, False), _
                                                      New MenuTreeCtl("Other", "", IDS_MIINTEGRTY_N, IDS_MIINTEGRTY_R, "Other", "", False, False, False), _
                                                      New MenuTreeCtl("ShowCosts", "Other", -1, -1, 26, "", False, False, False), _
                                                      New MenuTreeCtl("Import", "Other", -1, -1, 3, "", False, False, False), _
                                                      New MenuTreeCtl("Export", "Other", -1, -1, 4, "", False, False, False), _
                                                      New MenuTreeCtl("PeriodEnd", "Other", -1, -1, 24, "", False, False, False), _
                                                      New MenuTreeCtl("PurgeHist", "Other", -1, -1, 20, "", False, False, False)}
        End With
    End Sub

    ''' <summary>
    ''' Builds the nodes from the table and resources, then loads the checks from drv. It records
    ''' the normal colour, applies the dependency rules, and pins the tag-0 right. Call it once
    ''' before UpdateTree is used on its own to switch rows. Resource keys are "PTreeNode." followed
    ''' by the row's function name or parent name.
    ''' </summary>
    Public Sub BuildTree(ByVal rm As Resources.ResourceManager, ByRef permissions As BitArray, ByRef drv As DataRowView)
        Me.permissions = permissions

        'bold all the text nodes at first.
        Me.Font = Me.boldFont

        ' BeginUpdate stops repainting while nodes are added, and EndUpdate paints once
        ' afterwards.
        BeginUpdate()

        ' Clean up leftover junk if our tree was rebuilt before
        Nodes.Clear()

        ' By default, make each tree item have a check box with it, so 
        ' the user can check yes or no on an item.
        CheckBoxes = True

        Dim node As TreeNode
        Dim nodx As TreeNode
        Dim ix As Integer
        ' ix is passed ByRef to AddSubNodes. That call consumes a whole run of child rows and
        ' leaves ix on the last one, so Next resumes at the following module row.
        For ix = 0 To Me.PermissionsTreeNames.Length - 1
            With Me.PermissionsTreeNames(ix)
                If .hidden Then Continue For
                ' A non-empty parent marks a child row. It is attached under node, the last module
                ' added, which is why the first visible row must be a module.
                If Len(.sParent) Then
                    AddSubNodes(node, PermissionsTreeNames, ix, rm)
                Else
                    ' The node text comes from resources, Name holds the function name, and Tag
                    ' holds the row's tag. Image indices are set only when the row has a
                    ' non-negative normal image.
                    Dim str As String = rm.GetString("PTreeNode." & .sFunction)
                    node = New TreeNode
                    node.NodeFont = boldFont
                    node.Text = str
                    node.Tag = .sTag
                    node.Name = .sFunction
                    If .iNormalImg >= 0 Then
                        node.ImageIndex = .iNormalImg
                        node.SelectedImageIndex = .iSelectImg
                    End If
                    Me.Nodes.Add(node)
                End If
            End With
        Next

        EndUpdate()

        ' Expands every module, so all rights are visible straight after the build.
        ExpandAll()

        ' Loads the checks from the row's bytes. This replaces the permissions field that was
        ' stored above.
        UpdateTree(drv)

        ' Read after the checks are loaded but before any node is greyed, so it is the plain text
        ' colour.
        Me.defaultColor = Me.Nodes.Item(0).ForeColor

        ' The rules run only after the row's bits are loaded, because they read the permissions
        ' array and not the nodes.
        CheckRelatedPermissions()

        ' parent node is a special node; treat it different than the others since it has no rights.
        nodx = FindNodeForTag(0)
        If Not nodx.Checked Then nodx.Checked = True
        nodx.ForeColor = Color.LightGray

    End Sub

    ''' <summary>
    ''' Switches the tree to another row. The "permissions" column must hold a Byte array. BitArray
    ''' numbers bits from the lowest bit of byte 0, so bit 13 is bit 5 of byte 1. AfterCheck is
    ''' detached while the checks are set, so loading neither writes back to the row nor fires the
    ''' rules.
    ''' </summary>
    Public Sub UpdateTree(ByRef drv As DataRowView)
        Dim oneNode As TreeNode
        Dim subNode As TreeNode
        Dim ix As Integer

        ' Show list box checked values based on permissions
        myRowView = drv
        RemoveHandler AfterCheck, AddressOf Me.MIPermissionsTree_AfterCheck
        Dim bytePerms As Byte() = CType(myRowView.Item("permissions"), Byte())
        Me.permissions = New BitArray(bytePerms)
        For Each oneNode In Nodes
            For Each subNode In oneNode.Nodes
                ' Only second-level nodes are read. A negative tag means the node has no bit.
                ix = CInt(subNode.Tag)
                If ix >= 0 Then
                    ' The row's array must reach the highest tag used. Tag 90 sits in byte 11, so
                    ' at least 12 bytes are needed, or Item throws. Greying left by the rules is
                    ' cleared first, except on the tag-0 right, so BeforeCheck lets the new state in.
                    If ix > 0 Then subNode.ForeColor = oneNode.ForeColor
                    subNode.Checked = (permissions.Item(ix) = True)
                End If
            Next
        Next
        AddHandler AfterCheck, AddressOf Me.MIPermissionsTree_AfterCheck
        ' This runs after the handler is attached again. A module shows checked only when every
        ' one of its rights is checked.
        For Each oneNode In Nodes
            UpdateParentChecked(oneNode)
        Next

    End Sub

    ''' <summary>
    ''' Adds the run of rows whose resolved parent path matches pnodx, recursing for deeper paths.
    ''' It returns in ix the last row it consumed. Each parent name is split on backslashes, and
    ''' each part is looked up in resources and joined with "\". The result can then be compared
    ''' with FullPath, which uses the default "\" separator.
    ''' </summary>
    Private Sub AddSubNodes(ByRef pnodx As TreeNode, ByRef menu As Array, ByRef ix As Integer, ByVal rm As Resources.ResourceManager)
        Dim i As Integer
        Dim j As Integer
        Dim c As MenuTreeCtl
        Dim nodx As TreeNode
        Dim strName As String
        Dim SParent As String
        Dim sname() As String
        Dim ms As Integer
        ' The loop starts from the row that BuildTree found. ix is written back only at the end.
        ms = ix
        For i = ms To menu.Length - 1
            c = CType(menu(i), MenuTreeCtl)
            sname = c.sParent.Split("\"c)
            SParent = ""
            For j = 0 To sname.Length - 1
                If j > 0 Then SParent &= "\"
                SParent &= rm.GetString("PTreeNode." & sname(j))
            Next
            ' An exact path match means the row is a direct child of pnodx, so it gets the normal
            ' font, its tag and its function name.
            If SParent = pnodx.FullPath Then
                strName = rm.GetString("PTreeNode." & c.sFunction)
                With pnodx
                    If c.iNormalImg >= 0 Then
                        .Nodes.Add(New TreeNode(strName, c.iNormalImg, c.iSelectImg))
                    Else
                        .Nodes.Add(New TreeNode(strName))
                    End If
                    .LastNode.Tag = c.sTag
                    .LastNode.Name = c.sFunction
                    nodx = .LastNode
                    nodx.NodeFont = Me.normFont
                End With
            ElseIf Len(SParent) > Len(pnodx.FullPath) Then
                If InStr(SParent, pnodx.FullPath) Then
                    AddSubNodes(nodx, menu, i, rm)
                Else
                    ' Any other row ends this run. Stepping i back one lets the caller's Next land
                    ' on that row. For example, if Setup's children are rows 1 to 3, row 4 stops
                    ' the loop, i becomes 3, and BuildTree resumes at row 4.
                    i -= 1
                    GoTo DoneSubNodes
                End If
            Else
                i -= 1
                GoTo DoneSubNodes
            End If
        Next
' If the loop runs out of rows, i equals menu.Length. The caller's loop then ends on its next
' step.
DoneSubNodes:
        ix = i

    End Sub

    ''' <summary>
    ''' A module check copies its state to each child, and each child's own AfterCheck then stores
    ''' its bit. A child check sets its bit and rebuilds the byte array. It then stores that array
    ''' in the row, refreshes the module's box and re-applies the rules. The rules can check further
    ''' nodes, which re-enters this handler.
    ''' </summary>
    Private Sub MIPermissionsTree_AfterCheck(ByVal sender As Object, ByVal e As TreeViewEventArgs) Handles Me.AfterCheck
        ' Bounds 0 to 32 give 33 bytes, so the stored array is always 264 bits long, whatever
        ' length was read. CopyTo throws if permissions holds more bits than that.
        Dim bytePerms(32) As Byte

        If e.Node.Parent Is Nothing Then
            'this is the parent node.
            'set all children to the state of the parent.
            Dim o As TreeNode
            For Each o In e.Node.Nodes
                ' The flag is set around each child's change because that change runs this handler
                ' again at once, for the child.
                doingParent = True
                o.Checked = e.Node.Checked
                doingParent = False
            Next
        Else
            'this is one of the sub nodes.
            Dim ix As Integer = CInt(e.Node.Tag)
            If ix >= 0 Then
                ' Tag 34 set to True, for example, sets bit 2 of byte 4 in the array written to
                ' the row.
                permissions.Set(ix, e.Node.Checked)
                permissions.CopyTo(bytePerms, 0)
                myRowView.BeginEdit()
                myRowView.Item("permissions") = bytePerms
                ' During a module cascade the parent is already being set by the user, so
                ' recomputing it from half-updated children is skipped.
                If Not doingParent Then UpdateParentChecked(e.Node.Parent)
                CheckRelatedPermissions()
            End If
        End If
    End Sub

    ''' <summary>
    ''' A module is checked only if all its rights are, and a module with no rights comes out
    ''' checked. The handler is detached so that setting the module does not copy its state back
    ''' down to the children.
    ''' </summary>
    Private Sub UpdateParentChecked(ByVal parent As TreeNode)
        Dim check As Boolean = True
        Dim o As TreeNode

        For Each o In parent.Nodes
            If Not o.Checked Then check = False
        Next

        RemoveHandler AfterCheck, AddressOf MIPermissionsTree_AfterCheck
        parent.Checked = check
        AddHandler AfterCheck, AddressOf MIPermissionsTree_AfterCheck

    End Sub

    ''' <summary>
    ''' Sets every right on or off. Colours are reset first because BeforeCheck also fires for
    ''' changes made by code and would refuse grey nodes. ResetNodeColors re-greys the tag-0 right,
    ''' so SetAll(False) leaves it checked. The rules are applied once after all nodes are set.
    ''' </summary>
    Public Sub SetAll(ByVal state As Boolean)
        Dim oneNode As TreeNode

        ResetNodeColors()
        overrideRelations = True
        For Each oneNode In Nodes
            oneNode.Checked = state
        Next
        overrideRelations = False
        CheckRelatedPermissions()
    End Sub

#Region " Permission Relations "

    ''' <summary>
    ''' In each array the first number is the subject bit and the rest are related bits. If any
    ''' related bit is set, the subject is checked and greyed. With the table, {2, 1} means Setup
    ''' Modify (bit 1) forces Setup View (bit 2). {61, 62} appears twice, and the second pass gives
    ''' the same result.
    ''' </summary>
    Friend permissionRelationsForceOn() As Object = New Object() {New Integer() {2, 1}, _
            New Integer() {6, 5}, _
            New Integer() {8, 7}, _
            New Integer() {10, 9}, _
            New Integer() {12, 11}, _
            New Integer() {14, 13}, _
            New Integer() {16, 15}, _
            New Integer() {17, 34, 31, 33, 32, 30}, _
            New Integer() {18, 17, 37, 34, 31, 33, 32, 30}, _
            New Integer() {37, 36}, _
            New Integer() {54, 58, 57, 55, 56}, _
            New Integer() {53, 54, 58, 57, 55, 56}, _
            New Integer() {61, 62}, _
            New Integer() {63, 64}, _
            New Integer() {65, 66}, _
            New Integer() {61, 62}, _
            New Integer() {68, 72, 71, 69, 70}, _
            New Integer() {67, 68, 72, 71, 69, 70}, _
            New Integer() {75, 76}, _
            New Integer() {77, 79, 78, 81, 80}, _
            New Integer() {84, 85}, _
            New Integer() {82, 83}}

    ''' <summary>
    ''' Here a clear related bit forces the subject off. With {25, 26}, if bit 26 (Other ShowCosts)
    ''' is clear, bit 25 (Items AdjCosts) is unchecked and greyed.
    ''' </summary>
    Friend permissionRelationsForceOff() As Object = New Object() {New Integer() {25, 26}}

    ''' <summary>
    ''' Applies both rule tables by reading the bit array. The first element of each array only
    ''' selects the subject node. A subject whose node is not in the tree is skipped. Forcing a
    ''' subject raises AfterCheck, which runs this method again before the outer loop continues.
    ''' Chains therefore resolve: setting bit 34 forces 17, and bit 17 then forces 18.
    ''' </summary>
    Private Sub CheckRelatedPermissions()
        Dim o As Object
        Dim forceOnRelation() As Integer
        If Not overrideRelations Then
            For Each o In permissionRelationsForceOn
                forceOnRelation = CType(o, Integer())
                Dim mustCheck As Boolean = True
                Dim anyWereChecked As Boolean = False
                Dim subjectNodeTag As Integer
                Dim subjectNode As TreeNode = Nothing
                Dim relatedNodeTag As Integer
                For Each relatedNodeTag In forceOnRelation
                    If mustCheck Then
                        subjectNodeTag = forceOnRelation(0)
                        subjectNode = FindNodeForTag(subjectNodeTag)
                        mustCheck = False
                    ElseIf Not subjectNode Is Nothing AndAlso Me.permissions.Item(relatedNodeTag) Then
                        'see if the related permission was checked.
                        anyWereChecked = True
                        ' The subject is changed only when its bit disagrees, so the nested
                        ' AfterCheck calls stop once every forced bit holds.
                        If Not permissions.Item(subjectNodeTag) Then
                            subjectNode.Checked = True
                        End If
                    End If
                Next
                ' A forced subject turns grey so the user cannot undo it. Otherwise it takes its
                ' module's colour, which releases a node greyed by an earlier pass.
                If Not subjectNode Is Nothing Then
                    If anyWereChecked Then
                        subjectNode.ForeColor = Color.LightGray
                    Else
                        subjectNode.ForeColor = subjectNode.Parent.ForeColor
                    End If
                End If
            Next

            Dim forceOffRelation() As Integer
            For Each o In permissionRelationsForceOff
                forceOffRelation = CType(o, Integer())
                Dim mustCheck As Boolean = True
                Dim anyWereChecked As Boolean = False
                Dim subjectNodeTag As Integer
                Dim subjectNode As TreeNode = Nothing
                Dim relatedNodeTag As Integer
                For Each relatedNodeTag In forceOffRelation
                    If mustCheck Then
                        subjectNodeTag = forceOffRelation(0)
                        subjectNode = FindNodeForTag(subjectNodeTag)
                        mustCheck = False
                    ElseIf Not subjectNode Is Nothing AndAlso Not Me.permissions.Item(relatedNodeTag) Then
                        'see if the related permission was NOT checked.
                        anyWereChecked = True
                        ' The same pattern in reverse: the subject is unchecked only while its bit
                        ' is still set.
                        If Me.permissions.Item(subjectNodeTag) Then
                            subjectNode.Checked = False
                        End If
                    End If
                Next
                If Not subjectNode Is Nothing Then
                    If anyWereChecked Then
                        subjectNode.ForeColor = Color.LightGray
                    Else
                        subjectNode.ForeColor = subjectNode.Parent.ForeColor
                    End If
                End If
            Next

        End If
    End Sub

    ''' <summary>
    ''' Searches only the rights level and returns the first child whose Tag equals tag, or Nothing.
    ''' Module tags are strings and are never compared.
    ''' </summary>
    Private Function FindNodeForTag(ByVal tag As Integer) As TreeNode
        For Each node1 As TreeNode In Nodes
            For Each node2 As TreeNode In node1.Nodes
                If node2.Tag = tag Then Return node2
            Next
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' The check uses ARGB values so that only the colour itself is compared, not whether it was
    ''' set as a named colour. This applies to changes made by code as well as clicks.
    ''' </summary>
    Private Sub MIPermissionsTree_BeforeCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles Me.BeforeCheck
        ' don't allow light gray node to be checked by user
        If e.Node.ForeColor.ToArgb() = Color.LightGray.ToArgb() Then
            e.Cancel = True
        Else
            e.Cancel = False
        End If
    End Sub

    ''' <summary>
    ''' Puts every node back to the colour recorded in BuildTree, which clears all greying from the
    ''' rules. SetAll can then change every right.
    ''' </summary>
    Private Sub ResetNodeColors()
        Dim node1 As TreeNode
        For Each node1 In Nodes
            node1.ForeColor = Me.defaultColor
            For Each node2 As TreeNode In node1.Nodes
                node2.ForeColor = Me.defaultColor
            Next
        Next
        ' reset back to normal so can resave correctly

        ' parent node is a special node; treat it different than the others since it has no rights.

        node1 = FindNodeForTag(0)
        If Not node1.Checked Then node1.Checked = True
        node1.ForeColor = Color.LightGray

    End Sub
#End Region

End Class
End Namespace
