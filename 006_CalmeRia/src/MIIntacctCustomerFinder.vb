Imports System.Reflection
Imports System.Windows.Forms
Imports IxviLor.ClientGlobals
Imports IntacctAPI


Public Class MIIntacctCustomerFinder
    Inherits MIAccountingCustomerFinder

#Region "Constructor"

    ''' <summary>
    ''' Full customer list, fetched from Intacct once by GetFirst and filtered in memory by DoFind.
    ''' It stays Nothing until that fetch returns a list.
    ''' </summary>
    Private _customers As List(Of Customer)
    ''' <summary>
    ''' How many rows PopulateDataTable may show. It starts at MAX_RETURNED and grows by
    ''' MAX_RETURNED on each Get More click, so with MAX_RETURNED at 100 the cap goes 100, 200, 300.
    ''' </summary>
    Private _currentReturnable As Integer

    Public Sub New(Optional ByVal dialogTitle As String = Nothing)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        If Not MIUtils.RunningInDesignMode() Then

            ' Resource loading, the title and the logon run only outside design mode.
            Dim ass As Assembly = Me.GetType().Assembly
            Dim lang As String = Application.CurrentCulture.ThreeLetterISOLanguageName.ToUpper()
            rmLocal = New System.Resources.ResourceManager(ass.GetName().Name + ".IntacctRes" + lang, ass)

            If Not dialogTitle Is Nothing Then
                Me.Text = dialogTitle
            End If

            _currentReturnable = Me.MAX_RETURNED
            ' Load closes the dialog if this logon did not leave the interface logged on.
            acctXfc.LogOn()
        End If
    End Sub

#End Region

#Region "Methods"
    Protected Overrides Sub GetFirst()
        ' Customers are fetched only on the first call; later calls repaint from the cached list.
        If _customers Is Nothing Then
            Dim fields() As String = {"customerid", "name", "contactinfo"}

            _customers = CType(acctXfc, CalmeRia.MIIntacctInterface).GetCustomers(fields)

            ' Errors are shown and cleared here. _customers may then be Nothing, which the check
            ' below guards against.
            If MIShowErrors.CheckForErrors(acctXfc.errTable, "Error finding Customers.", True) Then
                acctXfc.ClearErrors()
            End If
        End If

        If _customers IsNot Nothing Then
            PopulateDataTable(_customers)
        End If
    End Sub


    Protected Overrides Sub DoFind()
        Dim resultCustomers As New List(Of IntacctAPI.Customer)
        ' The search text is trimmed and lower-cased, and each name is lower-cased before
        ' comparing, so matching ignores case. An empty search shows the whole list.
        Dim search As String = findText.Text.Trim().ToLower()

        If _customers Is Nothing Then
            Exit Sub
        End If

        If search.Length > 0 Then
            Select Case findType.Value
                Case "StartsWith"
                    For Each cust In _customers
                        Dim custName As String = cust.Name
                        ' With search "acme", "ACME Tools" matches StartsWith, while "Big Acme"
                        ' matches both Contains and EndsWith.
                        If custName.Length >= search.Length AndAlso custName.ToLower().StartsWith(search) Then
                            resultCustomers.Add(cust)
                        End If
                    Next
                Case "Contains"
                    For Each cust In _customers
                        Dim custName As String = cust.Name
                        If custName.Length >= search.Length AndAlso custName.ToLower().Contains(search) Then
                            resultCustomers.Add(cust)
                        End If
                    Next
                Case "EndsWith"
                    For Each cust In _customers
                        Dim custName As String = cust.Name
                        If custName.Length >= search.Length AndAlso custName.ToLower().EndsWith(search) Then
                            resultCustomers.Add(cust)
                        End If
                    Next
                Case Else
                    ' Any other findType value shows all customers unfiltered.
                    resultCustomers = _customers
            End Select
            PopulateDataTable(resultCustomers)
        Else
            PopulateDataTable(_customers)
        End If
    End Sub

    Private Sub PopulateDataTable(ByVal customers As List(Of IntacctAPI.Customer))
        Dim recordsReturned As Integer = 0

        ' Rebuilds the table from the start on every call and stops once the cap is reached; the
        ' button reappears only if customers remain beyond the cap. With 250 customers and a cap
        ' of 100, 100 rows show with the button. Once the cap reaches 300, all 250 rows show and
        ' the button stays hidden.
        btnGetMore.Hide()
        myTable.Clear()
        For Each cust In customers
            If recordsReturned = _currentReturnable Then
                If customers.Count > recordsReturned Then btnGetMore.Show()
                Exit For
            End If
            Dim dr As DataRow = myTable.NewRow
            dr.Item("Name") = cust.Name
            dr.Item("Company") = cust.Company
            dr.Item("Address1") = cust.Address1
            dr.Item("Address2") = cust.Address2
            dr.Item("City") = cust.City
            dr.Item("State") = cust.State
            dr.Item("Zip") = cust.Zip
            dr.Item("Country") = cust.Country
            dr.Item("Phone") = cust.Phone
            dr.Item("Fax") = cust.Fax
            dr.Item("Contact") = cust.Contact
            dr.Item("Email") = cust.Email
            myTable.Rows.Add(dr)
            recordsReturned += 1
        Next
    End Sub
#End Region


#Region "Event Handlers"
    Private Sub MIIntacctCustomerFinder_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        Help.ShowHelp(Me, HelpIndex.HelpFileName, HelpNavigator.TopicId, HelpIndex.MIIntacctCustomerFinder_base)
        hlpevent.Handled = True
    End Sub

    Private Sub btnGetMore_Click(sender As Object, e As EventArgs) Handles btnGetMore.Click
        ' Re-running DoFind keeps the current filter and rebuilds the larger page from the first
        ' customer.
        _currentReturnable += Me.MAX_RETURNED
        DoFind()
    End Sub

    Private Sub MIIntacctCustomerFinder_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' The Address3 and Address4 columns are hidden. If the constructor's logon failed, the
        ' dialog closes instead.
        If acctXfc.IsLoggedOn Then
            Me.customersGrid.DisplayLayout.Bands(0).Columns("Address3").Hidden = True
            Me.customersGrid.DisplayLayout.Bands(0).Columns("Address4").Hidden = True
        Else
            Me.Close()
        End If
    End Sub
#End Region


End Class
