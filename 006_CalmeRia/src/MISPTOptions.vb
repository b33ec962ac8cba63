Imports Infragistics.Win.UltraWinEditors
Imports IxviLor.ClientGlobals
Imports IxviLor.NetControlLibrary
Imports Microsoft.VisualBasic.DateAndTime
Imports Microsoft.Win32

''' <summary>
''' Options panel that adds Sage 50 US version choice, decimal precision and the job-number-only
''' switch to the shared accounting options. Its values are read from and written to the option XML
''' of the current row of the CurrencyManager passed in.
''' </summary>
Public Class MISPTOptions
    Inherits MIAccountingOptions
    ''' <summary>
    ''' Version number stored before the user changes anything. It is compared with the versions
    ''' found in the registry to decide whether the picker is locked and whether the options start
    ''' out dirty.
    ''' </summary>
    Public origSPTVersion = ""
    Public Sub New(ByRef xfc As MIAccountingInterface, ByRef cm As CurrencyManager)
        MyBase.New(xfc, cm)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        acctCompanyLabel.Text = "Company Folder"
        ' Refresh redraws the check box so the new label text shows at once.
        chkCheckSessionDate.LabelText = "Warn if outside period"
        chkCheckSessionDate.Refresh()
        ' This call also sets thisCM, which SaveSettings and chkJobCode_Validated read, so it must
        ' run before either can be used.
        checkInstalledSPTVersions(cm)
        LoadPrecisionComboBoxes()
        Dim accountingDR As DataRowView = cm.Current
        Dim strOption As String = MIConfigManager.GetOptionXML(accountingDR, "SPTJobIdOnly", Nothing)
        ' Only an exact "1" checks the box. Any other stored value, empty included, leaves it
        ' unchecked.
        If strOption = "1" Then
            chkJobCode.Checked = True
        End If
    End Sub
    Private Sub LoadPrecisionComboBoxes()
        ' Items 0 to 5 sit at indexes 0 to 5, so a stored digit can be used directly as
        ' SelectedIndex.
        glQtyDec.Items.Clear()
        glQtyDec.Items.Add(0)
        glQtyDec.Items.Add(1)
        glQtyDec.Items.Add(2)
        glQtyDec.Items.Add(3)
        glQtyDec.Items.Add(4)
        glQtyDec.Items.Add(5)

        glUnitDec.Items.Clear()
        glUnitDec.Items.Add(0)
        glUnitDec.Items.Add(1)
        glUnitDec.Items.Add(2)
        glUnitDec.Items.Add(3)
        glUnitDec.Items.Add(4)
        glUnitDec.Items.Add(5)

        glTotalDec.Items.Clear()
        glTotalDec.Items.Add(0)
        glTotalDec.Items.Add(1)
        glTotalDec.Items.Add(2)
        glTotalDec.Items.Add(3)
        glTotalDec.Items.Add(4)
        glTotalDec.Items.Add(5)
        ' These lookups are passed the current row.
        Dim incomingXML As DataRowView = thisCM.Current


        If MIConfigManager.GetOptionXML(incomingXML, "glTotalDec", Nothing) = "" Then
            ' An empty result falls back to index 2, two decimals. A stored "3" converts to 3 and
            ' selects item 3. A stored value must be 0 to 5, because it is used directly as the
            ' index.
            glTotalDec.SelectedIndex = 2
        Else
            glTotalDec.SelectedIndex = MIConfigManager.GetOptionXML(incomingXML, "glTotalDec", Nothing)
        End If
        incomingXML = thisCM.Current
        If MIConfigManager.GetOptionXML(incomingXML, "glQtyDec", Nothing) = "" Then
            glQtyDec.SelectedIndex = 2
        Else
            glQtyDec.SelectedIndex = MIConfigManager.GetOptionXML(incomingXML, "glQtyDec", Nothing)
        End If
        incomingXML = thisCM.Current
        If MIConfigManager.GetOptionXML(incomingXML, "glUnitDec", Nothing) = "" Then
            glUnitDec.SelectedIndex = 2
        Else
            glUnitDec.SelectedIndex = MIConfigManager.GetOptionXML(incomingXML, "glUnitDec", Nothing)
        End If
    End Sub
    Private Sub checkInstalledSPTVersions(ByRef cm As CurrencyManager)
        Dim accountingDR As DataRowView = cm.Current
        origSPTVersion = MIConfigManager.GetOptionXML(accountingDR, "SPTVersionNumber", Nothing)
        ' App names come from one setting as a list separated by ", ".
        Dim appnames As String() = Split(MIConfigManager.AppSettings.GetAppSetting("SPTAppNameString", Nothing), ", ")
        ' Each entry is "number,year", newest first. The picker therefore lists the newest
        ' installed version first.
        Dim versionSet() As String = {"31,2024", "30,2023", "29,2022", "28,2021", "27,2020", "26,2019", "25,2018", "24,2017", "23,2016", "22,2015", "21,2014", "20,2013", "19,2012", "18,2011", "17,2010", "16,2009"}
        Dim versionCounter As Integer = 0
        cmbSPTYear.Items.Clear()
        For idx = 0 To versionSet.Length - 1
            Dim buff() As String = Split(versionSet(idx), ",")
            Dim verNumber = buff(0)
            Dim verYear = buff(1)
            ' A registry error skips only the current version; the loop goes on to the next one.
            Try
                For Each appname In appnames
                    ' A version counts as installed when HKLM has a key named app name, a space,
                    ' then the number. For example, app name A and number 28 give
                    ' "SOFTWARE\Peachtree\Applications\A 28". Exit For adds each version at most
                    ' once, even if several app names match.
                    Dim sptRegKey As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\Peachtree\Applications\" + appname + " " + verNumber)
                    If sptRegKey IsNot Nothing Then
                        versionCounter = versionCounter + 1
                        ' The version number becomes the item's data value and the year its
                        ' display text.
                        cmbSPTYear.Items.Add(verNumber, verYear)
                        sptRegKey.Close()
                        Exit For
                    End If
                Next
            Catch
            End Try
        Next

        ' With no versions found, the picker is disabled and nothing is selected, so SaveSettings
        ' writes no version.
        If versionCounter = 0 Then
            cmbSPTYear.Enabled = False
            lblSPTYear.Enabled = False
        ElseIf versionCounter = 1 Then
            ' With one version that is already stored, the picker is locked. If it differs, the
            ' panel is marked dirty so the new number gets saved.
            If cmbSPTYear.Items(0).DataValue = origSPTVersion Then
                cmbSPTYear.Enabled = False
                lblSPTYear.Enabled = False
            Else
                cmbSPTYear.Enabled = True
                lblSPTYear.Enabled = True
                Me.DoOptionsDirty(True)
            End If
            cmbSPTYear.SelectedIndex = 0
        ElseIf versionCounter > 1 Then
            cmbSPTYear.Enabled = True
            lblSPTYear.Enabled = True
            ' If the stored number is not among the installed versions, nothing is selected.
            If Not origSPTVersion = "" Then
                For idx = 0 To cmbSPTYear.Items.Count() - 1
                    If cmbSPTYear.Items(idx).DataValue = origSPTVersion Then
                        cmbSPTYear.SelectedIndex = idx
                        Exit For
                    End If
                Next
            Else
                cmbSPTYear.SelectedIndex = 0

            End If
        End If
        thisCM = cm
    End Sub
    Public Overrides Function SaveSettings() As Boolean


        Dim xmlDR As DataRowView
        ' If the base save fails, nothing from this panel is written.
        If Not MyBase.SaveSettings() Then Return False
        xmlDR = thisCM.Current

        Dim sstr As String

        If cmbSPTYear.Visible Then
            If Not IsDBNull(cmbSPTYear.SelectedIndex) Then
                ' An index of -1 means no selection, so the stored value is left as it is.
                If cmbSPTYear.SelectedIndex >= 0 Then
                    sstr = cmbSPTYear.SelectedItem.DataValue
                    MIConfigManager.SetOptionXml(xmlDR, "SPTVersionNumber", sstr)
                End If
            End If
        End If

        If Not IsDBNull(glQtyDec.SelectedIndex) Then
            If glQtyDec.SelectedIndex >= 0 Then
                ' The Integer item is written as "0" to "5", which LoadPrecisionComboBoxes reads
                ' back as the index.
                sstr = glQtyDec.SelectedItem.ToString
                MIConfigManager.SetOptionXml(xmlDR, "glQtyDec", sstr)
            End If
        End If
        If Not IsDBNull(glTotalDec.SelectedIndex) Then
            If glTotalDec.SelectedIndex >= 0 Then
                sstr = glTotalDec.SelectedItem.ToString
                MIConfigManager.SetOptionXml(xmlDR, "glTotalDec", sstr)
            End If
        End If
        If Not IsDBNull(glUnitDec.SelectedIndex) Then
            If glUnitDec.SelectedIndex >= 0 Then
                sstr = glUnitDec.SelectedItem.ToString
                MIConfigManager.SetOptionXml(xmlDR, "glUnitDec", sstr)
            End If
        End If
        ' The flag is always written, as "1" or "0".
        Dim jobCode = "0"
        If chkJobCode.Checked Then
            jobCode = "1"
        End If
        MIConfigManager.SetOptionXml(xmlDR, "SPTJobIdOnly", jobCode)
        Return True
    End Function

    Private Sub cmbSPTYear_ValueChanged(sender As Object, e As EventArgs) Handles cmbSPTYear.ValueChanged
        Me.DoOptionsDirty(True)
        ' Version numbers above 16 (17, the 2010 entry, and later) need the auto-login fields.
        ' Version 16 hides them and tells the interface that no credentials are needed.
        If cmbSPTYear.SelectedItem.DataValue > 16 Then
            'show auto login area
            CType(acctXfc, MISPTInterface).SetNeedsCredentials(True)
            lblUserName.Show()
            lblPassword.Show()
            acctUserName.Show()
            acctPassword.Show()
            lblPeachtreeLogin.Show()
            ' The fields are refilled from the interface's stored credentials each time they are
            ' shown.
            acctUserName.Text = acctXfc.interfaceUserName
            acctPassword.Text = acctXfc.interfacePassword

        Else
            'hide auto login area
            CType(acctXfc, MISPTInterface).SetNeedsCredentials(False)
            lblUserName.Hide()
            lblPassword.Hide()
            acctUserName.Hide()
            acctPassword.Hide()
            lblPeachtreeLogin.Hide()
        End If

    End Sub

    ''' <summary>
    ''' One handler serves all three precision combos.
    ''' </summary>
    Private Sub glQtyDec_SelectedIndexChanged(sender As Object, e As EventArgs) Handles glQtyDec.SelectedIndexChanged, glUnitDec.SelectedIndexChanged, glTotalDec.SelectedIndexChanged
        Me.DoOptionsDirty(True)
    End Sub

    ''' <summary>
    ''' The whole panel is saved at once, but only when the box differs from the stored flag. For
    ''' example, checking it while "0" is stored saves "1"; a second validation then finds "1" and
    ''' does nothing.
    ''' </summary>
    Private Sub chkJobCode_Validated(sender As Object, e As EventArgs) Handles chkJobCode.Validated
        Dim accountingDR As DataRowView = thisCM.Current
        Dim strOption As String = MIConfigManager.GetOptionXML(accountingDR, "SPTJobIdOnly", Nothing)
        If chkJobCode.Checked AndAlso Not strOption = "1" Then
            SaveSettings()
            Me.DoOptionsDirty(True)
        ElseIf Not chkJobCode.Checked AndAlso strOption = "1" Then
            SaveSettings()
            Me.DoOptionsDirty(True)
        End If
    End Sub

End Class
