Imports IxviLor.ClientGlobals
''' <summary>
''' Base customer-picker dialog for the connected company file. Subclasses fill myTable by
''' overriding GetFirst and DoFind. The chosen row's name is returned in selectedCustomerName,
''' together with DialogResult OK.
''' </summary>
Public Class MIAccountingCustomerFinder
    Protected rmLocal As Resources.ResourceManager
    Protected acctXfc As MIAccountingInterface
    Protected useForFind As Boolean = False
    Public selectedCustomerName As String
    Protected myTable As DataTable
    ''' <summary>
    ''' Starts at 25 but is replaced in the constructor by the configured page size whenever the
    ''' form is not in design mode.
    ''' </summary>
    Protected MAX_RETURNED As Integer = 25

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Guards the designer from opening an accounting connection. In design mode acctXfc stays
        ' Nothing.
        If Not MIUtils.RunningInDesignMode Then
            acctXfc = MIAccountingInterface.CreateAccountingInterface()
            ' CreateAccountingInterface may give Nothing. Load then closes the form before
            ' anything touches acctXfc.
            If (Not acctXfc Is Nothing) Then
                rmLocal = acctXfc.rmLocal
            End If
            MAX_RETURNED = MIConfigManager.GetPageSize(True)

        End If
    End Sub 'New

    ''' <summary>
    ''' Empty hook that Load calls once, after the table's columns exist and before the grid is
    ''' bound. Overrides add the initial rows to myTable here.
    ''' </summary>
    Protected Overridable Sub GetFirst()

    End Sub

    ''' <summary>
    ''' Empty hook run by the Find button and by Enter in the search box. Overrides apply findType
    ''' and findText to myTable.
    ''' </summary>
    Protected Overridable Sub DoFind()

    End Sub

    Private Sub btnSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelect.Click

        ' A selection is required. Without one a message is shown and the dialog stays open with
        ' no result set.
        If (customersGrid.Selected.Rows.Count = 0) Then
            MessageBox.Show(acctXfc.rmCommon.GetString("selectCustomerRowFirst"), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            selectedCustomerName = customersGrid.Selected.Rows(0).Cells.Item("name").Value
            Me.DialogResult = DialogResult.OK
            Me.Close()
        End If

    End Sub

    Protected Overridable Sub btnFind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFind.Click
        DoFind()
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        ' Clears any earlier pick so the caller sees Nothing. The designer also gives this button
        ' DialogResult Cancel.
        selectedCustomerName = Nothing
        Me.Close()
    End Sub

    Private Sub MIAccountingVendorFinder_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed

        ' Runs on every close, including the early closes in Load after LogOn fails, so LogOff can
        ' be called on a session that never opened.
        If Not acctXfc Is Nothing Then
            acctXfc.LogOff(False)
        End If

    End Sub

    Private Sub MIAccountingVendorFinder_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If Not DesignMode Then

            ' Set before the early returns, so the search type shows "All" even when the form then
            ' closes.
            findType.Value = "All"
            If (acctXfc Is Nothing) Then
                Me.Close()
                Return
            End If
            If Not acctXfc.LogOn(False, False) Then
                Me.Close()
                Return
            End If

            companyName.Text = acctXfc.companyFileName

            ' Every column is a String that defaults to "". Rows added by GetFirst or DoFind
            ' without every field set hold empty strings rather than DBNull.
            myTable = New DataTable("QBCustomers")
            myTable.Columns.Add("Name", GetType(String))
            myTable.Columns.Add("Company", GetType(String))
            myTable.Columns.Add("Address1", GetType(String))
            myTable.Columns.Add("Address2", GetType(String))
            myTable.Columns.Add("Address3", GetType(String))
            myTable.Columns.Add("Address4", GetType(String))
            myTable.Columns.Add("City", GetType(String))
            myTable.Columns.Add("State", GetType(String))
            myTable.Columns.Add("Zip", GetType(String))
            myTable.Columns.Add("Country", GetType(String))
            myTable.Columns.Add("Phone", GetType(String))
            myTable.Columns.Add("Fax", GetType(String))
            myTable.Columns.Add("Contact", GetType(String))
            myTable.Columns.Add("Email", GetType(String))

            For Each dc As DataColumn In myTable.Columns
                dc.DefaultValue = ""
            Next

            ' Loads rows before DataSource is assigned, so the grid binds to data that is already
            ' filled.
            GetFirst()

            customersGrid.DataSource = myTable
            customersGrid.DisplayLayout.AutoFitColumns = False
        End If
    End Sub

    ''' <summary>
    ''' Same result as Select but needs no selection check, because the clicked row is passed in
    ''' directly.
    ''' </summary>
    Private Sub customersGrid_DoubleClickRow(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.DoubleClickRowEventArgs) Handles customersGrid.DoubleClickRow
        selectedCustomerName = e.Row.Cells.Item("name").Value
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub findText_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles findText.KeyPress

        ' Enter goes through the overridable btnFind_Click, so a subclass override of that handler
        ' also applies to the keyboard path.
        If (e.KeyChar = Convert.ToChar(Keys.Enter)) Then
            btnFind_Click(sender, e)
        End If

    End Sub

End Class
