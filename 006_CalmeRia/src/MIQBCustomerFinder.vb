Imports System.Resources
Imports Interop.QBFC12
Imports Infragistics.Shared
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinGrid
Imports IxviLor.ClientGlobals
Imports System.Data
Imports Infragistics.Win.UltraWinEditors
Imports Infragistics.Win.Misc
Imports System.Data.SqlClient
Imports System.Windows.Forms

''' -----------------------------------------------------------------------------
Public Class MIQBCustomerFinder
    Inherits MIAccountingCustomerFinder

#Region " Class Data "

#End Region ' Class Data

#Region " Constructor and Destructor "

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' <param name="dialogTitle"></param>
    ''' -----------------------------------------------------------------------------
    Public Sub New(Optional ByVal dialogTitle As String = Nothing)
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Setup is skipped in the designer so the form can open without a live bookkeeping
        ' connection. acctXfc is dereferenced below, so it must already be set once MyBase.New
        ' returns.
        If Not MIUtils.RunningInDesignMode() Then
            ' Use our assembly resources.
            Dim myAssembly As System.Reflection.Assembly = Me.GetType().Assembly    ' This one!
            Dim langCode As String = Application.CurrentCulture.ThreeLetterISOLanguageName.ToUpper
            ' The resource base name joins the assembly name, ".QBRes" and the upper-cased
            ' three-letter language code. Under an English culture "eng" becomes "ENG", giving
            ' "<assembly>.QBResENG".
            rmLocal = New ResourceManager(myAssembly.GetName.Name & ".QBRes" & langCode, myAssembly)

            ' A Nothing title keeps the designer caption; an empty string would still replace it
            ' with a blank title.
            If dialogTitle IsNot Nothing Then
                Me.Text = dialogTitle
            End If

            ' The logon result is ignored here. GetFirst, DoFind and the Get More handler each
            ' call LogOn again whenever IsLoggedOn is false.
            acctXfc.LogOn(False, False)
        End If

    End Sub

#End Region ' Constructor and Destructor

#Region " Events "


#End Region ' Events

#Region " Methods "

    ''' <summary>
    ''' Paging state that ReadCustomerInfo sets and btnGetMore_Click reads. It describes only the
    ''' most recent reply that was read.
    ''' </summary>
    Private moreCustomers As Boolean = False
    ''' <summary>
    ''' Holds the full name of the last customer in the last non-empty reply, and the Get More query
    ''' starts its name range here. An empty reply does not reset it.
    ''' </summary>
    Private lastCustomer As String = ""

    ''' <summary>
    ''' Loads the first page of customers with no name filter, capped at MAX_RETURNED. If logon
    ''' fails, the grid is left as it was.
    ''' </summary>
    Protected Overrides Sub GetFirst()

        If acctXfc.IsLoggedOn OrElse acctXfc.LogOn(False, False) Then

            acctXfc.ClearErrors()
            myTable.Clear()

            ' Old requests are cleared before appending, so the message set carries only this one
            ' customer query.
            CType(acctXfc, MIQBInterface).ClearRequests()

            Dim customerQ As ICustomerQuery

            customerQ = CType(acctXfc, MIQBInterface).msgSetRq.AppendCustomerQueryRq()
            customerQ.ORCustomerListQuery.CustomerListFilter.MaxReturned.SetValue(MAX_RETURNED)

            Dim response As IResponse
            response = CType(acctXfc, MIQBInterface).RequestResponse(True)
            ' A True result means errTable holds errors, which are shown. The grid then stays
            ' empty because it was cleared above.
            If Not MIShowErrors.CheckForErrors(acctXfc.errTable, Me.Text, True, False, "") Then
                ReadCustomerInfo(response)
                ' ReadCustomerInfo has just hidden the button; it comes back only when the reply
                ' filled a whole page.
                Me.btnGetMore.Visible = moreCustomers
            End If
        End If

    End Sub

    ''' <summary>
    ''' Fetches the next page by asking for names from lastCustomer onward. The new page replaces
    ''' the grid rather than adding to it.
    ''' </summary>
    Private Sub btnGetMore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetMore.Click

        ' The grid is cleared before any check, so a failed logon or an error reply leaves it
        ' empty.
        myTable.Clear()
        If moreCustomers Then
            If Not (acctXfc.IsLoggedOn OrElse acctXfc.LogOn(False, False)) Then
                Exit Sub
            End If
            acctXfc.ClearErrors()
            CType(acctXfc, MIQBInterface).ClearRequests()
            Dim customerQ As ICustomerQuery = CType(acctXfc, MIQBInterface).msgSetRq.AppendCustomerQueryRq()
            ' For example, if a full page ended with a customer named "Miller", the next query
            ' starts its name range at "Miller".
            customerQ.ORCustomerListQuery.CustomerListFilter.ORNameFilter.NameRangeFilter.FromName.SetValue(lastCustomer)
            Dim prevCustomer As String = lastCustomer
            customerQ.ORCustomerListQuery.CustomerListFilter.MaxReturned.SetValue(MAX_RETURNED)
            Dim response As IResponse = CType(acctXfc, MIQBInterface).RequestResponse(True)
            ' On error the method exits before the visibility line at the end, so the button keeps
            ' its current state.
            If MIShowErrors.CheckForErrors(acctXfc.errTable, Me.Text, True, False, "") Then
                Exit Sub
            End If

            ReadCustomerInfo(response)
            If myTable.Rows.Count > 0 AndAlso CStr(myTable.Rows(0)("Name")) = prevCustomer Then
                myTable.Rows.RemoveAt(0)
            End If
        Else
            Exit Sub ' never should happen
        End If

        Me.btnGetMore.Visible = moreCustomers

    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' DoFind
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Protected Overrides Sub DoFind()

        MyBase.DoFind()

        ' "All" goes through GetFirst, which is the only path that shows the Get More button.
        ' Because ReadCustomerInfo hides that button, a filtered search returns a single page.
        If Me.findType.Value = "All" Then
            GetFirst()
            Exit Sub
        End If

        If acctXfc.IsLoggedOn OrElse acctXfc.LogOn(False, False) Then

            acctXfc.ClearErrors()
            CType(acctXfc, MIQBInterface).ClearRequests()

            Dim customerQ As ICustomerQuery
            customerQ = CType(acctXfc, MIQBInterface).msgSetRq.AppendCustomerQueryRq()
            customerQ.ORCustomerListQuery.CustomerListFilter.MaxReturned.SetValue(MAX_RETURNED)
            ' The typed text goes into the name filter, and findType picks the match criterion. A
            ' findType value outside the three cases below leaves the criterion unset.
            customerQ.ORCustomerListQuery.CustomerListFilter.ORNameFilter.NameFilter.Name.SetValue(Me.findText.Text)
            Select Case Me.findType.Value
                Case "StartsWith"
                    customerQ.ORCustomerListQuery.CustomerListFilter.ORNameFilter.NameFilter.MatchCriterion.SetValue(ENMatchCriterion.mcStartsWith)
                Case "Contains"
                    customerQ.ORCustomerListQuery.CustomerListFilter.ORNameFilter.NameFilter.MatchCriterion.SetValue(ENMatchCriterion.mcContains)
                Case "EndsWith"
                    customerQ.ORCustomerListQuery.CustomerListFilter.ORNameFilter.NameFilter.MatchCriterion.SetValue(ENMatchCriterion.mcEndsWith)
            End Select

            Dim response As IResponse
            response = CType(acctXfc, MIQBInterface).RequestResponse(True)
            If Not MIShowErrors.CheckForErrors(acctXfc.errTable, Me.Text, True, False, "") Then
                ReadCustomerInfo(response)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Fills myTable from a customer-query reply and sets the paging state. Each caller decides
    ''' whether to show the Get More button.
    ''' </summary>
    Private Sub ReadCustomerInfo(ByRef resp As IResponse)

        moreCustomers = False
        Dim custRetList As ICustomerRetList
        myTable.Clear()
        ' The button is hidden and moreCustomers set False up front, so an empty or missing reply
        ' leaves no stale offer of more rows.
        Me.btnGetMore.Hide()

        ' Detail is Nothing when the reply carries no customer list. The loop is then skipped and
        ' moreCustomers stays False.
        custRetList = resp.Detail
        Dim customerRet As ICustomerRet

        If Not custRetList Is Nothing Then

            For i As Integer = 0 To custRetList.Count - 1
                customerRet = custRetList.GetAt(i)

                Dim r As DataRow = myTable.NewRow()
                r("Name") = customerRet.FullName.GetValue()
                ' This is overwritten on every row, so after the loop it holds the last customer
                ' in reply order.
                lastCustomer = customerRet.FullName.GetValue()
                ' Each optional field is copied only when present and not empty; otherwise its
                ' column keeps the NewRow default.
                If customerRet.CompanyName IsNot Nothing AndAlso Not customerRet.CompanyName.IsEmpty Then
                    r("Company") = customerRet.CompanyName.GetValue
                End If

                ' With no billing address, all address columns are skipped.
                If customerRet.BillAddress IsNot Nothing Then

                    If customerRet.BillAddress.Addr1 IsNot Nothing AndAlso Not customerRet.BillAddress.Addr1.IsEmpty Then
                        r("Address1") = customerRet.BillAddress.Addr1.GetValue
                    End If
                    If customerRet.BillAddress.Addr2 IsNot Nothing AndAlso Not customerRet.BillAddress.Addr2.IsEmpty Then
                        r("Address2") = customerRet.BillAddress.Addr2.GetValue
                    End If
                    If customerRet.BillAddress.Addr3 IsNot Nothing AndAlso Not customerRet.BillAddress.Addr3.IsEmpty Then
                        r("Address3") = customerRet.BillAddress.Addr3.GetValue
                    End If
                    If customerRet.BillAddress.Addr4 IsNot Nothing AndAlso Not customerRet.BillAddress.Addr4.IsEmpty Then
                        r("Address4") = customerRet.BillAddress.Addr4.GetValue
                    End If
                    If customerRet.BillAddress.City IsNot Nothing AndAlso Not customerRet.BillAddress.City.IsEmpty Then
                        r("City") = customerRet.BillAddress.City.GetValue
                    End If
                    If customerRet.BillAddress.State IsNot Nothing AndAlso Not customerRet.BillAddress.State.IsEmpty Then
                        r("State") = customerRet.BillAddress.State.GetValue
                    End If
                    If customerRet.BillAddress.PostalCode IsNot Nothing AndAlso Not customerRet.BillAddress.PostalCode.IsEmpty Then
                        r("Zip") = customerRet.BillAddress.PostalCode.GetValue
                    End If
                    If customerRet.BillAddress.Country IsNot Nothing AndAlso Not customerRet.BillAddress.Country.IsEmpty Then
                        r("Country") = customerRet.BillAddress.Country.GetValue
                    End If
                End If

                If customerRet.Phone IsNot Nothing AndAlso Not customerRet.Phone.IsEmpty Then
                    r("Phone") = customerRet.Phone.GetValue
                End If
                If customerRet.Fax IsNot Nothing AndAlso Not customerRet.Fax.IsEmpty Then
                    r("Fax") = customerRet.Fax.GetValue
                End If
                If customerRet.Contact IsNot Nothing AndAlso Not customerRet.Contact.IsEmpty Then
                    r("Contact") = customerRet.Contact.GetValue
                End If
                If customerRet.Email IsNot Nothing AndAlso Not customerRet.Email.IsEmpty Then
                    r("Email") = customerRet.Email.GetValue
                End If
                myTable.Rows.Add(r)

            Next

            ' A reply that exactly fills MAX_RETURNED is taken to mean more customers may follow,
            ' while a shorter reply ends paging.
            moreCustomers = custRetList.Count = MAX_RETURNED

        End If

    End Sub

#End Region ' Methods

End Class
