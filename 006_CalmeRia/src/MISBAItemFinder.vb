Imports IxviLor.ClientGlobals


Partial Public Class MISBAItemFinder
    ' This class derives the basic features of the Item Finder from MIAccountingItemFinder,
    ' but redefines GetFirst to enable the item finder to get item information
    ' from the appropriate source application
    Inherits MIAccountingItemFinder


    ''' <summary>
    ''' Set only once LogOn in GetFirst has returned, so the Closed handler calls LogOff only after
    ''' a successful log-on, and not when the form closed early because acctXfc was Nothing.
    ''' </summary>
    Private loggedIn As Boolean = False

    ''' <summary>
    ''' A mode of 1 shows the import controls and hides Select; any other mode shows only Select and
    ''' hides the import, template and select-all controls.
    ''' </summary>
    Public Sub New(ByVal mode As Integer, Optional ByVal dialogTitle As String = Nothing)
        MyBase.New(mode)
        InitializeComponent()
        Dim resAssembly As System.Reflection.Assembly = Me.GetType().Assembly
        Dim languageSuffix As String = System.Windows.Forms.Application.CurrentCulture.ThreeLetterISOLanguageName.ToUpper()
        ' The resource name is the assembly name plus ".SBARes" plus the culture's upper-cased
        ' three-letter language code, so an English culture gives the suffix "ENG".
        rmLocal = New System.Resources.ResourceManager(resAssembly.GetName().Name & ".SBARes" & languageSuffix, resAssembly)
        If Not dialogTitle Is Nothing Then
            Me.Text = dialogTitle
        End If
        If mode = ItemFinderMode.Import Then
            btnSelect.Hide()
        Else
            btnImport.Hide()
            templateItemId.Hide()
            useTemplate.Hide()
            btnSelectAll.Hide()
        End If
    End Sub

    Private Sub MISBAItemFinder_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'hide the unneeded buttons and columns
        btnGetMore.Hide()
        btnImportRange.Hide()
        ' FullName only repeats Name and Cost is always left null by GetFirst, so neither column
        ' is shown.
        inventoryGrid.DisplayLayout.Bands(0).Columns("FullName").Hidden = True
        inventoryGrid.DisplayLayout.Bands(0).Columns("Cost").Hidden = True

    End Sub

    Protected Overrides Sub GetFirst()

        ' With no accounting source there is nothing to read, so the dialog closes before logging
        ' on and loggedIn stays False.
        If acctXfc Is Nothing Then
            Me.Close()
            Exit Sub
        End If

        acctXfc.LogOn(False, False)
        loggedIn = True

        Dim itemView As DataView
        itemView = CType(acctXfc, MISBAInterface).ItemsView()
        itemView.RowFilter = "AccountType = 'Inventory Item'"

        ' Clearing first makes a repeated call replace the rows instead of adding duplicates.
        salesItemTable.Clear()

        Dim rv As DataRowView
        For Each rv In itemView
            Dim dr As DataRow = salesItemTable.NewRow
            dr("Name") = rv("Name")
            dr("FullName") = rv("Name")
            dr("GroupName") = rv("ItemGroupName")
            dr("Descr") = rv("SalesDescription")

            ' The row filter lets only inventory items through, so every row gets the first type
            ' name.
            dr("Type") = AccountingItemTypeNames(0)
            If fmode = ItemFinderMode.Import Then
                dr("AsAssembly") = False    'MI doesn't support inventory assemblies.
            End If
            dr("Active") = rv("Active")

            dr("OnHand") = rv("OnHandQuantity")
            dr("ReorderPoint") = DBNull.Value
            dr("Cost") = DBNull.Value
            dr("Price") = rv("Price")
            salesItemTable.Rows.Add(dr)

        Next
    End Sub

    Private Sub MISBAItemFinder_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed

        If loggedIn Then
            ' Pairs with the LogOn in GetFirst so the session is not left open.
            acctXfc.LogOff(False)
        End If

    End Sub

    Private Sub MISBAItemFinder_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles MyBase.HelpRequested
        Help.ShowHelp(Me, HelpIndex.HelpFileName, HelpNavigator.TopicId, HelpIndex.MISBAItemFinder_base)
        hlpevent.Handled = True
    End Sub
End Class
