Imports Infragistics.Win.UltraWinGrid

Public Class MIAccountingLocFinder
    Public selectedLocId As String
    Public selectedLocName As String
    Public selectedLocDesc As String
    Protected rmLocal As System.Resources.ResourceManager
    Protected rmCommon As System.Resources.ResourceManager
    Protected acctXfc As MIAccountingInterface
    ''' <summary>
    ''' Starts at 25, but outside design mode the constructor replaces it with the configured page
    ''' size.
    ''' </summary>
    Protected MAX_RETURNED As Integer = 25
    Protected salesLocTable As DataTable

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        If IxviLor.ClientGlobals.MIUtils.RunningInDesignMode() = False Then
            'get the page size
            ' PageSize field is Int32
            MAX_RETURNED = IxviLor.ClientGlobals.MIConfigManager.GetPageSize(True)

            ' This may yield Nothing. The form still builds, and Load then closes it before any
            ' logon is tried.
            acctXfc = MIAccountingInterface.CreateAccountingInterface
            If (Not acctXfc Is Nothing) Then
                rmLocal = acctXfc.rmLocal
            End If
            Dim asm As Reflection.Assembly = Me.GetType.Assembly
            ' The resource base name is the assembly name, then ".Res", then the upper-cased
            ' three-letter language code. Under an English culture, "eng" becomes "ENG", giving
            ' "<AssemblyName>.ResENG".
            Dim culture As String = System.Windows.Forms.Application.CurrentCulture.ThreeLetterISOLanguageName.ToUpper
            Me.rmCommon = New System.Resources.ResourceManager( _
                asm.GetName().Name & ".Res" & culture, asm)

            ' The grid's columns come from this table's schema. Descr and Name default to "", so
            ' rows added without them hand DoSelect an empty string rather than DBNull.
            salesLocTable = New System.Data.DataTable("SalesLocs")
            salesLocTable.Columns.Add("Location", GetType(System.String) )
            salesLocTable.Columns.Add("Descr", GetType(System.String) )
            salesLocTable.Columns("Descr").DefaultValue = ""
            salesLocTable.Columns.Add("Name", GetType(System.String) )
            salesLocTable.Columns("Name").DefaultValue = ""
            salesLocTable.Columns.Add("Active", GetType(System.Boolean) )
            salesLocTable.Columns.Add("Address1", GetType(String))
            salesLocTable.Columns.Add("Address2", GetType(String))
            salesLocTable.Columns.Add("Address3", GetType(String))
            salesLocTable.Columns.Add("Address4", GetType(String))
            salesLocTable.Columns.Add("City", GetType(String))
            salesLocTable.Columns.Add("State", GetType(String))
            salesLocTable.Columns.Add("Zip", GetType(String))
            salesLocTable.Columns.Add("Country", GetType(String))
        End If
    End Sub

    ''' <summary>
    ''' The steps run in order. With no interface or a failed logon, the form closes before anything
    ''' is bound, and a failed logon first shows the interface's error table.
    ''' </summary>
    Private Sub MIAccountingLocFinder_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not Me.DesignMode Then
            If acctXfc Is Nothing Then
                Me.Close()
                Return
            End If
            If acctXfc.LogOn(False, False) = False Then
                IxviLor.ClientGlobals.MIShowErrors.CheckForErrors(acctXfc.errTable, "", True, False, "")
                Me.Close()
                Return
            End If

            ' set the company name
            companyName.Text = acctXfc.companyFileName
            ' The table must be bound first, because band 0's columns only exist after binding,
            ' and the loop below walks them.
            locsGrid.DataSource = salesLocTable
            locsGrid.DisplayLayout.AutoFitStyle = AutoFitStyle.ResizeAllColumns

            Dim col As UltraGridColumn
            Dim e1 As ColumnEnumerator = locsGrid.DisplayLayout.Bands(0).Columns.GetEnumerator()
            While e1.MoveNext
                col = e1.Current
                ' No column of salesLocTable has this key, so every column here becomes read-only
                ' and is skipped by Tab.
                If col.Key <> "AsAssembly" Then
                    col.CellActivation = Activation.NoEdit
                    col.TabStop = False
                End If
            End While

            ' This is empty in this class. An override is what fills salesLocTable, and it runs
            ' after the grid is bound and locked.
            GetFirst()

            locsGrid.DisplayLayout.Bands(0).Columns("Descr").Header.Caption = Me.rmCommon.GetString("colCaption.descr")
            ' Together with MaxSelectedRows, this limits the user to one row, matching the single
            ' location DoSelect returns.
            locsGrid.DisplayLayout.Bands(0).Override.SelectTypeRow = SelectType.Single
            locsGrid.DisplayLayout.Bands(0).Override.MaxSelectedRows = 1
            locsGrid.DisplayLayout.Override.HeaderClickAction = HeaderClickAction.SortSingle
        End If
    End Sub

    Protected Overridable Sub GetFirst()
    End Sub

    Protected Overridable Sub DoSelect()
        ' With no active row, nothing is set and the dialog stays open. The caller's selected
        ' fields keep their previous values.
        If locsGrid.ActiveRow Is Nothing = False Then
            ' Values are read by column key, so renaming a table column breaks these lookups.
            selectedLocId = CType(locsGrid.ActiveRow.Cells("Location").Value, String)
            selectedLocName = CType(locsGrid.ActiveRow.Cells("Name").Value, String)
            selectedLocDesc = CType(locsGrid.ActiveRow.Cells("Descr").Value, String)
            Me.DialogResult = DialogResult.OK
            Me.Close()
        End If
    End Sub

    Private Sub btnSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelect.Click
        DoSelect()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' The form's CancelButton points at this button, so pressing Escape also ends here and
        ' leaves the selected fields untouched.
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

End Class
