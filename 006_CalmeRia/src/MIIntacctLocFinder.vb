Imports IntacctAPI
Imports IxviLor
Public Class MIIntacctLocFinder
    Inherits MIAccountingLocFinder
    ''' <summary>
    ''' Filled by a single service call on the first GetFirst and reused afterwards, so later pages
    ''' never fetch again.
    ''' </summary>
    Private _locations As List(Of IntacctAPI.Location)
    ''' <summary>
    ''' The row limit GetFirst stops at; it starts at one page and each Get More click adds another
    ''' page.
    ''' </summary>
    Private _currentReturnable As Integer
    Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _currentReturnable = MAX_RETURNED
    End Sub

    Protected Overrides Sub GetFirst()
        If _locations Is Nothing Then
            ' DirectCast needs the base acctXfc to be an MIIntacctInterface, or this throws.
            _locations = DirectCast(MyBase.acctXfc, MIIntacctInterface).GetLocations()
        End If
        If _locations Is Nothing Then Exit Sub

        'hide button
        btnGetMore.Hide()

        'Clear the table
        salesLocTable.Clear()
        Dim i As Integer = 0

        For Each loc As IntacctAPI.Location In _locations
            ' For example, with a page of 50 and 120 locations, rows 0 to 49 are added and the
            ' button is shown; one click rebuilds rows 0 to 99.
            If i = _currentReturnable Then
                If _locations.Count > i Then
                    btnGetMore.Show()
                End If
                Exit Sub

            End If

            'Add a row for each location returned by the API call
            Dim newLoc As DataRow = salesLocTable.NewRow()
            newLoc("Location") = loc.Id
            newLoc("Name") = loc.Name
            newLoc("Active") = loc.Active
            salesLocTable.Rows.Add(newLoc)
            i += 1
        Next
    End Sub

    Private Sub MIIntacctLocFinder_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles MyBase.HelpRequested
        System.Windows.Forms.Help.ShowHelp(Me, ClientGlobals.HelpIndex.HelpFileName, HelpNavigator.TopicId, ClientGlobals.HelpIndex.MIIntacctLocFinder_base)
        hlpevent.Handled = True
    End Sub

    Private Sub MIIntacctLocFinder_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The grid columns are hidden only when the user is signed in; otherwise the form closes
        ' before it is used.
        If acctXfc.IsLoggedOn Then
            'Only use the Name and id fields
            locsGrid.DisplayLayout.Bands(0).Columns("Descr").Hidden = True
            locsGrid.DisplayLayout.Bands(0).Columns("Address1").Hidden = True
            locsGrid.DisplayLayout.Bands(0).Columns("Address2").Hidden = True
            locsGrid.DisplayLayout.Bands(0).Columns("Address3").Hidden = True
            locsGrid.DisplayLayout.Bands(0).Columns("Address4").Hidden = True
            locsGrid.DisplayLayout.Bands(0).Columns("City").Hidden = True
            locsGrid.DisplayLayout.Bands(0).Columns("State").Hidden = True
            locsGrid.DisplayLayout.Bands(0).Columns("Zip").Hidden = True
            locsGrid.DisplayLayout.Bands(0).Columns("Country").Hidden = True
        Else
            Close()
        End If
    End Sub

    Private Sub btnGetMore_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnGetMore.Click
        ' The limit must grow before GetFirst runs so that the rebuilt table holds one more page.
        _currentReturnable += MAX_RETURNED
        GetFirst()
    End Sub

End Class
