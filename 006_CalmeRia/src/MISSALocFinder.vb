Imports System.ComponentModel
Imports Infragistics.Win.UltraWinGrid
Imports IxviLor.Client.Common
Imports IxviLor.Client

''' <summary>
''' Lists the package's inventory locations in salesLocTable. GetFirst reads every "tInvLoc" record
''' and adds one row for each, putting the id in Location, the group code in Name and the group
''' description in Descr.
''' </summary>
Public Class MISSALocFinder

    Public Sub New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.

    End Sub
    Private Sub MISSALocFinder_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        System.Windows.Forms.Help.ShowHelp(Me, IxviLor.ClientGlobals.HelpIndex.HelpFileName, Windows.Forms.HelpNavigator.TopicId, IxviLor.ClientGlobals.HelpIndex.MISSALocFinder_base)
        hlpevent.Handled = True
    End Sub
    ''' <summary>
    ''' GetFirst never fills Active or the address columns, so they are hidden from the grid.
    ''' </summary>
    Private Sub MISSALocFinder_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        MyBase.locsGrid.DisplayLayout.Bands(0).Columns("Active").Hidden = True
        MyBase.locsGrid.DisplayLayout.Bands(0).Columns("Address1").Hidden = True
        MyBase.locsGrid.DisplayLayout.Bands(0).Columns("Address2").Hidden = True
        MyBase.locsGrid.DisplayLayout.Bands(0).Columns("Address3").Hidden = True
        MyBase.locsGrid.DisplayLayout.Bands(0).Columns("Address4").Hidden = True
        MyBase.locsGrid.DisplayLayout.Bands(0).Columns("City").Hidden = True
        MyBase.locsGrid.DisplayLayout.Bands(0).Columns("State").Hidden = True
        MyBase.locsGrid.DisplayLayout.Bands(0).Columns("Zip").Hidden = True
        MyBase.locsGrid.DisplayLayout.Bands(0).Columns("Country").Hidden = True
    End Sub
    ''' <summary>
    ''' LogOn is called every time, without first checking IsLoggedOn. A failed logon closes the
    ''' form before anything is read.
    ''' </summary>
    Protected Overrides Sub GetFirst()
        MyBase.GetFirst()

        If Not acctXfc.LogOn(False, False) Then
            Me.Close()
            Exit Sub
        End If
        Dim interfaceSA As LorsaNix = acctXfc
        interfaceSA.ReadAllRecords("tInvLoc", True)

        ' An error from the bulk read skips building rows but still logs off at errxit.
        If IxviLor.ClientGlobals.MIShowErrors.CheckForErrors(interfaceSA.errTable, Me.Text, True, False, "") Then
            GoTo errxit
        End If

        Dim myRow As DataRow
        Dim locationfromSA As DataRow

        For Each locationfromSA In interfaceSA.dataDS.Tables("tInvLoc").Rows
            myRow = salesLocTable.NewRow
            myRow("Location") = locationfromSA("lId")
            myRow("Name") = locationfromSA("sGrpCode")
            myRow("Descr") = locationfromSA("sGrpDesc")

            salesLocTable.Rows.Add(myRow)
        Next
errxit:
        acctXfc.LogOff(False)

    End Sub


End Class
