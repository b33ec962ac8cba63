Imports System.Windows.Forms
Imports Infragistics.Win.UltraWinEditors

''' <summary>
''' Grid rows are built in myTable from the vendor records that the accounting interface reads into
''' its dataDS. The currency of each vendor is looked up per row.
''' </summary>
Public Class MISSAVendorFinder
    Inherits MIAccountingVendorFinder

    Public Sub New(Optional ByVal forFind As Boolean = False)
        MyBase.New(forFind)
        'This call is required by the designer.
        InitializeComponent()
        'Add any initialization after the InitializeComponent() call.
        Dim asm As System.Reflection.Assembly
        asm = Me.GetType.Assembly
        Dim threeLetterLanguageName As String
        threeLetterLanguageName = System.Windows.Forms.Application.CurrentCulture.ThreeLetterISOLanguageName.ToUpper()
        ' Resources come from a set named after the assembly, then ".SSARes", then the upper-cased
        ' three-letter language code. For an assembly "X" under English, that gives "X.SSAResENG".
        rmLocal = New System.Resources.ResourceManager(asm.GetName.Name + ".SSARes" + threeLetterLanguageName, asm)
    End Sub

    Private Sub MISSAVendorFinder_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        'Display context sensitive help.
        Help.ShowHelp(Me, IxviLor.ClientGlobals.HelpIndex.HelpFileName, HelpNavigator.TopicId, IxviLor.ClientGlobals.HelpIndex.MISSAVendorFinder_base)
        ' Marking the event handled keeps it from bubbling to parent controls, so only this topic
        ' opens.
        hlpevent.Handled = True
    End Sub

    Private Sub MISSAVendorFinder_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        btnGetMore.Hide()
        vendorsGrid.DisplayLayout.Bands(0).Columns("Company").Hidden = True
        vendorsGrid.DisplayLayout.Bands(0).Columns("Address3").Hidden = True
        vendorsGrid.DisplayLayout.Bands(0).Columns("Address4").Hidden = True
        ' This copies the row count at load time, so rows added to myTable later do not raise the
        ' selection limit.
        If Not Me.useForFind Then vendorsGrid.DisplayLayout.Bands(0).Override.MaxSelectedRows = Me.myTable.Rows.Count
        ' The Currency column shows only when the multiCurSw option is on.
        vendorsGrid.DisplayLayout.Bands(0).Columns("Currency").Hidden = Not (IxviLor.ClientGlobals.MIConfigManager.Options("multiCurSw"))
    End Sub

    Protected Overrides Sub GetFirst()
        ' If logon fails, the form closes without reading anything.
        If Not Me.acctXfc.LogOn(False, False) Then
            Me.Close()
        Else
            Dim si As LorsaNix = Me.acctXfc
            ' All vendor records are read into the tVendor table of dataDS, which DoFind later
            ' filters without re-reading.
            Call si.ReadAllRecords("tVendor", True)
            ' Vendor rows are built only when CheckForErrors returns False.
            If IxviLor.ClientGlobals.MIShowErrors.CheckForErrors(si.errTable, Me.Text, True, False, "") Then
            Else
                Call Me.ReadAllVendorInfo()
            End If
            ' Logoff runs on both the error and success paths.
            Me.acctXfc.LogOff(False)
        End If
    End Sub

    Private Sub ReadAllVendorInfo()
        ' Clearing first keeps a repeated load from duplicating vendors.
        myTable.Clear()
        Dim si As LorsaNix = Me.acctXfc

        For Each dr As DataRow In si.dataDS.Tables("tVendor").Rows
            Call Me.ReadVendorInfo(dr)
        Next dr
    End Sub

    Private Sub ReadVendorInfo(ByVal dr As DataRow)
        Dim si As LorsaNix = Me.acctXfc
        Dim nr As DataRow
        Dim recIDs(0) As Integer
        Dim curDr As DataRow
        nr = myTable.NewRow
        nr("Name") = dr("sName")
        ' Company repeats the vendor name and is hidden on load.
        nr("Company") = dr("sName")
        nr("Address1") = dr("sStreet1") : nr("Address2") = dr("sStreet2")
        nr("City") = dr("sCity") : nr("State") = dr("sProvState") : nr("Zip") = dr("sPostalZip")
        nr("Country") = dr("sCountry")
        nr("Phone") = dr("sPhone1") : nr("Fax") = dr("sFax")
        nr("Contact") = dr("sCntcName")
        nr("Email") = dr("sEmail")
        ' Each vendor costs one extra currency read. If no currency record comes back, Currency is
        ' left unset.
        recIDs(0) = CInt(dr("lCurrncyId"))
        curDr = si.ReadRecord("tCurrncy", recIDs)
        If Not curDr Is Nothing Then
            nr("Currency") = curDr("sDesc")
        End If
        myTable.Rows.Add(nr)
    End Sub

    ''' <summary>
    ''' Only "All" reads from the accounting system again. The other modes match against the vendors
    ''' from the last read.
    ''' </summary>
    Protected Overrides Sub DoFind()
        MyBase.DoFind()
        Me.acctXfc.ClearErrors()
        If findType.Value = "All" Then
            Call Me.GetFirst()
        Else
            Dim si As LorsaNix = Me.acctXfc
            If Not IxviLor.ClientGlobals.MIShowErrors.CheckForErrors(si.errTable, Me.Text, True, False, "") Then
                ' Rows are cleared before refilling, so a findType with no matching Case leaves
                ' the grid empty.
                myTable.Clear()

                For Each dr As DataRow In si.dataDS.Tables("tVendor").Rows
                    Select Case findType.Value
                        Case "StartsWith"
                            ' Matching ignores case: "ac" with StartsWith keeps "Acme Supply", and
                            ' "ly" with EndsWith keeps it too.
                            If CStr(dr("sName")).ToLower.StartsWith(findText.Text.ToLower) Then
                                Call Me.ReadVendorInfo(dr)
                            End If
                        Case "Contains"
                            If CStr(dr("sName")).ToLower.Contains(findText.Text.ToLower) Then
                                Call Me.ReadVendorInfo(dr)
                            End If
                        Case "EndsWith"
                            If CStr(dr("sName")).ToLower.EndsWith(findText.Text.ToLower) Then
                                Call Me.ReadVendorInfo(dr)
                            End If
                    End Select
                Next dr
            End If
        End If
    End Sub

End Class
