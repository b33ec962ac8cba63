Option Strict Off
Option Explicit On

Imports IxviLor.Client.MISourceComponent
Imports IxviLor.ClientGlobals
Imports IxviLor.Client.Resources

''' <summary>
''' Options panel for the accounting link. It loads four stored option values into its controls,
''' marks the options dirty when a value differs from what is stored, writes the values back in
''' SaveSettings, and offers a one-off repair of item sales references.
''' </summary>
Public Class MISSAOptions

    Inherits MIAccountingOptions

    ''' <summary>
    ''' Every option is read from the config row at the currency manager's Current position. cm is
    ''' kept in ey so that the change handlers and SaveSettings later read and write that same row.
    ''' </summary>
    Public Sub New(ByRef xfc As MIAccountingInterface, ByRef cm As System.Windows.Forms.CurrencyManager)

        MyBase.New(xfc, cm)

        InitializeComponent()

        ' Work out the associated accounting software company and options
        Dim dvc As DataRowView = CType(cm.Current, DataRowView)

        ' The payables account is stored under the key QBAPAccount, the same key that SaveSettings
        ' writes and apAccount_ValueDataChanged compares against.
        Dim strAPAccount As String = MIConfigManager.GetOptionXML(dvc, "QBAPAccount", Nothing)
        ' ey is assigned before any ValueData is set, so a ValueDataChanged handler that runs
        ' while loading already finds ey in place.
        ey = cm
        apAccount.ValueData = strAPAccount

        Dim strTaxAccount As String = MIConfigManager.GetOptionXML(dvc, "SSATaxExpenseAccount", Nothing)
        TaxDistributionAccount.ValueData = strTaxAccount

        Dim ssaJobID As String = MIConfigManager.GetOptionXML(dvc, "SSAJobIdOnly", Nothing)
        ' Only the exact string "1" checks the box; a missing or any other value leaves it
        ' unchecked.
        If ssaJobID = "1" Then
            chkJobCode.Checked = True
        End If

        ' While bSetup is True, cmbSSAYear_ValueChanged does not mark the options dirty as the
        ' list is rebuilt and the stored version is selected.
        bSetup = True

        ' The designer's items are replaced by the two version constants, so index 0 is
        ' SSA_VERSION_OLD and index 1 is SSA_VERSION_NEW.
        cmbSSAYear.Items.Clear()
        Me.cmbSSAYear.Items.Add(SSA_VERSION_OLD)
        Me.cmbSSAYear.Items.Add(SSA_VERSION_NEW)

        origSSAVersion = MIConfigManager.GetOptionXML(dvc, "SSAVersion", Nothing)
        ' A missing version counts as the old one. Any stored value other than SSA_VERSION_OLD
        ' selects index 1.
        If origSSAVersion = "" Then
            origSSAVersion = SSA_VERSION_OLD
        End If
        If origSSAVersion = SSA_VERSION_OLD Then
            cmbSSAYear.SelectedIndex = 0
        Else
            cmbSSAYear.SelectedIndex = 1
        End If

        bSetup = False

        ' The progress label and bar are shown only during a repair run.
        lblProgress.Hide()
        ProgressBar1.Hide()
    End Sub

    ''' <summary>
    ''' Loads every item whose sales reference is non-empty and has no "|". Each reference is looked
    ''' up in the accounting package and rewritten as "lId|sPartCode", or cleared when not found.
    ''' All rows are then saved in one Update. Rewritten references contain "|", so the filter skips
    ''' them on a later run.
    ''' </summary>
    Private Sub btnValidateItemRefs_Click(sender As Object, e As System.EventArgs) Handles btnValidateItemRefs.Click
        Me.Cursor = Windows.Forms.Cursors.WaitCursor
        Using mSource As New IxviLor.Client.MISourceComponent.MISourceComponent()

            ' SETS UP ITEM TABLE
            Dim dataStruct As New IxviLor.Client.MISourceComponent.MyStructureClass
            dataStruct.TableName = "MIITEM"
            dataStruct.IsReadOnly = True
            dataStruct.PageSize = -1
            dataStruct.ImplicitList = ""
            dataStruct.TableFilter = "sales <> '' AND NOT sales LIKE '%|%'"
            mSource.ListCollection.Add(dataStruct)
            mSource.CreateDataSet(False, False)

            ' With no matching rows, the user is told so and the run ends before any logon.
            If mSource.DS.Tables("MIITEM").Rows.Count() = 0 Then
                MessageBox.Show("No item references need repairs!", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.Cursor = Windows.Forms.Cursors.Default
                Return
            Else
                Dim numItemRefs As Integer = mSource.DS.Tables("MIITEM").Rows.Count()
                If MessageBox.Show(numItemRefs.ToString() & " item references need repairs! Fix?", "", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                    Me.Cursor = Windows.Forms.Cursors.Default
                    Return
                End If
            End If

            ProgressBar1.Minimum = 0
            ' Value runs from 0 to count−1, so the bar stops one short of Maximum; with 10 rows it
            ' ends at 9 of 10.
            ProgressBar1.Maximum = mSource.DS.Tables("MIITEM").Rows.Count()
            lblProgress.Show()
            ProgressBar1.Show()

            Dim ssaI As New LorsaNix
            ' Here we'll need the interface.

            'Changing this part to try and LogOn freeing the resources that are needed in particular for dual SSA.        
            If Not ssaI.LogOn(False, False) Then
                lblProgress.Hide()
                ProgressBar1.Hide()
                Me.Cursor = Windows.Forms.Cursors.Default
                Exit Sub
            End If

            Dim iRefsRepaired As Integer = 0
            Dim iRefsRemoved As Integer = 0

            For r As Integer = 0 To mSource.DS.Tables("MIITEM").Rows.Count - 1
                ProgressBar1.Value = r
                Dim myItem As DataRow = mSource.DS.Tables("MIITEM").Rows(r)
                lblProgress.Text = String.Format("Checking {0}...", myItem("itemid"))
                Dim oCust As Object = myItem("sales")

                Dim strSSABase As String = CType(oCust, String)
                ' A result of Nothing means the package has no matching sales item, so the
                ' reference is blanked and counted as removed.
                Dim ssaR As DataRow = CType(ssaI.GetSalesItem(strSSABase), DataRow)
                If ssaR Is Nothing Then
                    myItem("sales") = ""
                    iRefsRemoved += 1
                Else
                    ' For example, a match with lId 42 and sPartCode "A-100" gives the stored
                    ' value "42|A-100".
                    myItem("sales") = String.Format("{0}|{1}", ssaR("lId"), ssaR("sPartCode"))
                    iRefsRepaired += 1
                End If
            Next r

            lblProgress.Text = String.Format("Repaired {0} invalid references and removed {1} references missing from Simply. Saving changes...", iRefsRepaired, iRefsRemoved)
            ' Nothing reaches the database before this call; every row changed in the loop is
            ' written here at once.
            mSource.Update()

            IxviLor.ClientGlobals.MIShowErrors.CheckForErrors(mSource.ErrorTable, "", True, False, "")
        End Using

        lblProgress.Hide()
        ProgressBar1.Hide()
        Me.Cursor = Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    '''  "Saves" the new values for global options
    ''' </summary>
    ''' <remarks>
    '''  Saves the configuration values in the form to the global MIConfig table
    ''' </remarks>
    Public Overrides Function SaveSettings() As Boolean
        ' A trimmed password longer than 129 characters is rejected before anything, including the
        ' base settings, is saved.
        If acctPassword.Text.Trim.Length > 129 Then
            MessageBox.Show(rmLocal.GetString("errPasswdTooLong"), "", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If

        ' The base class settings are saved first; if that fails, none of this panel's options are
        ' written.
        If MyBase.SaveSettings() = False Then
            Return False
        End If

        ' Save the configuration data for the selected hardware
        Dim dvc As DataRowView = CType(ey.Current, DataRowView)

        Call MIConfigManager.SetOptionXml(dvc, "QBAPAccount", CType(apAccount.ValueData, String))
        ' The version is written only while the combo is visible; otherwise the stored value stays
        ' as it was.
        If cmbSSAYear.Visible Then
            If Not IsDBNull(cmbSSAYear.SelectedIndex) Then
                Dim sVersion As String = cmbSSAYear.SelectedItem.DataValue
                Call MIConfigManager.SetOptionXml(dvc, "SSAVersion", sVersion)
            End If
        End If

        Call MIConfigManager.SetOptionXml(dvc, "SSATaxExpenseAccount", CType(TaxDistributionAccount.ValueData, String))

        ' The switch is stored as "1" when checked and "0" otherwise, matching the constructor's
        ' test for "1".
        Dim jobCode = "0"
        ''check box
        If chkJobCode.Checked Then
            jobCode = "1"
        End If

        Call MIConfigManager.SetOptionXml(dvc, "SSAJobIdOnly", jobCode)
        Return True
    End Function

    ''' <summary>
    ''' Holds the version read in the constructor, or SSA_VERSION_OLD when none was stored.
    ''' </summary>
    Public origSSAVersion = ""
    Private bSetup As Boolean = False
    Public Const SSA_VERSION_OLD = "2008-2012"
    Public Const SSA_VERSION_NEW = "2013 or Newer"

    ''' <summary>
    ''' Each change is compared with the stored config value, so dirtiness depends on the saved
    ''' option, not on the previous text.
    ''' </summary>
    Private Sub apAccount_ValueDataChanged(sender As Object, e As System.EventArgs) Handles apAccount.ValueDataChanged
        Dim dvc As DataRowView = CType(ey.Current, DataRowView)
        If apAccount.ValueData <> MIConfigManager.GetOptionXML(dvc, "QBAPAccount", Nothing) Then
            Call DoOptionsDirty(True)
        End If
    End Sub

    ''' <summary>
    ''' On cancel, or when no name is returned, the AP account field keeps its value.
    ''' </summary>
    Private Sub btnFindAccount_Click(sender As Object, e As EventArgs) Handles btnFindAccount.Click
        Dim finder As MIAccountingAccountFinder = New MISSAAccountFinder()
        If finder.ShowDialog() = DialogResult.OK Then
            If finder IsNot Nothing AndAlso finder.selectedAccountName IsNot Nothing Then
                Me.apAccount.ValueData = finder.selectedAccountName
            End If
        End If
    End Sub

    ''' <summary>
    ''' Selections made while the constructor sets bSetup are ignored.
    ''' </summary>
    Private Sub cmbSSAYear_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbSSAYear.ValueChanged
        If Not bSetup Then
            Call DoOptionsDirty(True)
        End If
    End Sub

    Private Sub TaxDistributionAccount_ValueDataChanged(sender As Object, e As EventArgs) Handles TaxDistributionAccount.ValueDataChanged
        Dim dvc As DataRowView = CType(ey.Current, DataRowView)
        If TaxDistributionAccount.ValueData <> MIConfigManager.GetOptionXML(dvc, "SSATaxExpenseAccount", Nothing) Then
            Call DoOptionsDirty(True)
        End If
    End Sub

    ''' <summary>
    ''' Runs when the checkbox is validated. Nothing happens when the box matches the stored "1".
    ''' Otherwise, whenever either the box is checked or the stored value is "1", all options are
    ''' saved at once through SaveSettings and then marked dirty.
    ''' </summary>
    Private Sub chkJobCode_Validated(sender As Object, e As EventArgs) Handles chkJobCode.Validated
        Dim dvc As DataRowView = CType(ey.Current, DataRowView)
        Dim ssaJobID As String = MIConfigManager.GetOptionXML(dvc, "SSAJobIdOnly", Nothing)
        If chkJobCode.Checked AndAlso ssaJobID = "1" Then
            Return
        End If
        If chkJobCode.Checked OrElse ssaJobID = "1" Then
            SaveSettings()
            Call DoOptionsDirty(True)
        End If
    End Sub

    ''' <summary>
    ''' Same flow as btnFindAccount_Click, but it fills the tax expense account.
    ''' </summary>
    Private Sub btnFindTaxAccount_Click(sender As Object, e As EventArgs) Handles btnFindTaxAccount.Click
        Dim finder As MIAccountingAccountFinder = New MISSAAccountFinder()
        If finder.ShowDialog() = DialogResult.OK Then
            If finder IsNot Nothing AndAlso finder.selectedAccountName IsNot Nothing Then
                Me.TaxDistributionAccount.ValueData = finder.selectedAccountName
            End If
        End If
    End Sub

End Class
