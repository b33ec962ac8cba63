Imports System.Resources
Imports System.Data
Imports System.Data.SqlClient
Imports Interop.QBFC12
Imports Infragistics.Shared
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinGrid
Imports IxviLor.ClientGlobals
''' -----------------------------------------------------------------------------
Public Class MIQBLocFinder
    Inherits MIAccountingLocFinder

#Region " Constructor and Destructor "

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Use our assembly resources.
        Dim myAssembly As System.Reflection.Assembly = Me.GetType().Assembly    ' This one!
        Dim langCode As String = Application.CurrentCulture.ThreeLetterISOLanguageName.ToUpper
        ' This uses the same naming scheme as the customer finder: the upper-cased culture code
        ' follows ".QBRes", for example "ENG" for English.
        rmLocal = New ResourceManager(myAssembly.GetName.Name & ".QBRes" & langCode, myAssembly)

    End Sub

#End Region ' Constructor and Destructor

#Region " Overrides "

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Handle the closed event on the form
    ''' </summary>
    ''' <param name="e"></param>
    ''' -----------------------------------------------------------------------------
    Protected Overrides Sub OnClosed(ByVal e As System.EventArgs)

        ' Any open session is logged off on close, including one that GetFirst found already open
        ' and left running.
        If acctXfc IsNot Nothing AndAlso acctXfc.IsLoggedOn Then
            acctXfc.LogOff(False)
        End If

        MyBase.OnClosed(e)

    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Get a few Locations from Quickbooks to get this started
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Protected Overrides Sub GetFirst()

        ' Without an interface there is nothing to query, so the form closes itself.
        If acctXfc Is Nothing Then
            Me.Close()
            Exit Sub
        End If

        ' The table is cleared first, so when multilocation inventory is off or the lookup is
        ' skipped, the grid shows no locations.
        salesLocTable.Clear()

        If CType(Me.acctXfc, CalmeRia.MIQBInterface).UsingMultilocationInventory(False) Then

            ' begin BC20010138 - If Using Quickbooks Multilocation Inventory then 
            ' load the grid with the root level locations from Quickbooks.
            If ContextManager.TempSettings Is Nothing Then
                ' The table is created on demand so the ContainsKey check below never runs against
                ' Nothing.
                ContextManager.TempSettings = New Hashtable
            End If
            ' If the "QBnotInstalled" key exists in the shared settings, the whole site query is
            ' skipped.
            If Not ContextManager.TempSettings.ContainsKey("QBnotInstalled") Then
                ' Tracks whether this method opened the session, so it closes only a session it
                ' started itself.
                Dim needsLogoff As Boolean = False
                If Not acctXfc.IsLoggedOn Then
                    If Not acctXfc.LogOn(False, False) Then
                        ' A failed logon exits with the cleared, empty table.
                        Exit Sub
                    End If
                    needsLogoff = True
                End If

                CType(Me.acctXfc, CalmeRia.MIQBInterface).ClearRequests()
                Dim invSiteQuery As IInventorySiteQuery
                invSiteQuery = CType(Me.acctXfc, CalmeRia.MIQBInterface).msgSetRq.AppendInventorySiteQueryRq()
                ' Only active sites are requested and no row limit is set, so one reply holds
                ' every active site.
                invSiteQuery.ORInventorySiteQuery.InventorySiteFilter.ActiveStatus.SetValue(ENActiveStatus.asActiveOnly)

                Dim response As IResponse = CType(Me.acctXfc, CalmeRia.MIQBInterface).RequestResponse(True)

                ' A True result means errors were shown. No rows are added, but the logoff below
                ' still runs.
                If Not MIShowErrors.CheckForErrors(CType(Me.acctXfc, CalmeRia.MIQBInterface).errTable, "", True, False, "") Then

                    Dim InvSiteRetList As IInventorySiteRetList
                    Dim InvSiteRet As IInventorySiteRet

                    InvSiteRetList = response.Detail

                    If Not InvSiteRetList Is Nothing Then

                        For i As Integer = 0 To InvSiteRetList.Count - 1

                            InvSiteRet = InvSiteRetList.GetAt(i)

                            ' Without SDK 12.0 support every site is listed; with it, only sites
                            ' that have no parent reference. For example, a parent site with one
                            ' child gives two rows in the first case and one in the second.
                            If Not CType(Me.acctXfc, CalmeRia.MIQBInterface).supportsSDK120 OrElse InvSiteRet.ParentSiteRef Is Nothing Then
                                Dim r As DataRow = salesLocTable.NewRow()
                                r("Location") = InvSiteRet.Name.GetValue
                                ' A missing or empty description leaves the Descr column at its
                                ' row default.
                                If Not (InvSiteRet.SiteDesc Is Nothing OrElse InvSiteRet.SiteDesc.IsEmpty) Then
                                    r("Descr") = InvSiteRet.SiteDesc.GetValue
                                End If
                                salesLocTable.Rows.Add(r)

                            End If
                        Next   ' we have the 1st request
                    End If
                End If
                ' Reached on both the success and the error path, but not when logon failed above.
                If needsLogoff Then
                    acctXfc.LogOff(False)
                End If

            End If
        End If
        ' end BC20010138 - If Using Quickbooks Multilocation Inventory then 

    End Sub

#End Region ' Overrides

    Private Sub MIQBLocFinder_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        Help.ShowHelp(Me, IxviLor.ClientGlobals.HelpIndex.HelpFileName, HelpNavigator.TopicId, IxviLor.ClientGlobals.HelpIndex.MIQBAccountFinder_base)
        hlpevent.Handled = True
    End Sub

    Private Sub MIQBLocFinder_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Only the location and description columns stay visible; the base grid's other columns
        ' are hidden.
        Me.locsGrid.DisplayLayout.Bands(0).Columns("Name").Hidden = True
        Me.locsGrid.DisplayLayout.Bands(0).Columns("Active").Hidden = True
        Me.locsGrid.DisplayLayout.Bands(0).Columns("Address1").Hidden = True
        Me.locsGrid.DisplayLayout.Bands(0).Columns("Address2").Hidden = True
        Me.locsGrid.DisplayLayout.Bands(0).Columns("Address3").Hidden = True
        Me.locsGrid.DisplayLayout.Bands(0).Columns("Address4").Hidden = True
        Me.locsGrid.DisplayLayout.Bands(0).Columns("City").Hidden = True
        Me.locsGrid.DisplayLayout.Bands(0).Columns("State").Hidden = True
        Me.locsGrid.DisplayLayout.Bands(0).Columns("Zip").Hidden = True
        Me.locsGrid.DisplayLayout.Bands(0).Columns("Country").Hidden = True

        ' No paging is offered because GetFirst loads every active site in one request.
        Me.btnGetMore.Visible = False
    End Sub

End Class
