Option Explicit On

Imports Infragistics.Win.Misc
Imports IxviLor.ClientGlobals
Imports IxviLor.ClientGlobals.MIShowErrors
''' <summary>
''' Paging state lives in lastVendor and moreVendors: readVendorInfo sets both on every query, and
''' btnGetMore_Click reads them to build the next request.
''' </summary>
Public Class MIQBVendorFinder
    Inherits MIAccountingVendorFinder

    Private lastVendor As String = ""
    Private moreVendors As Boolean = False
    Private multicurrency As Boolean = False
    ''' <summary>
    ''' The resource file and the multicurrency flag are fixed here, once per form instance, so the
    ''' Load handler can rely on multicurrency being set before it runs.
    ''' </summary>
    Public Sub New(Optional ByVal forFind As Boolean = False)
        MyBase.New(forFind)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim appName As Reflection.Assembly = Me.GetType().Assembly
        Dim cultureName As String = System.Windows.Forms.Application.CurrentCulture.ThreeLetterISOLanguageName.ToUpper
        ' The resource name is built from the assembly name, ".QBRes" and the upper-cased
        ' three-letter language code, for example "ENG" for an English culture.
        rmLocal = New System.Resources.ResourceManager(appName.GetName.Name & ".QBRes" & cultureName, appName)
        Me.acctXfc.LogOn(False, False)
        ' This is checked only once, so a company file that changes its multicurrency setting
        ' while the form is open is not picked up until a new form is made.
        If acctXfc.UsingMulticurrency Then
            multicurrency = True
        End If
    End Sub

    Private Sub MIQBVendorFinder_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        If btnImport.Visible Then
            ' The import topic is shown when the import button is visible, and the base topic
            ' otherwise.
            Help.ShowHelp(Me, HelpIndex.HelpFileName, HelpNavigator.TopicId, HelpIndex.MIQBVendorFinder_import)
        Else
            Help.ShowHelp(Me, HelpIndex.HelpFileName, HelpNavigator.TopicId, HelpIndex.MIQBVendorFinder_base)
        End If
        ' Marking the event handled stops it from going on to the parent control, so only one help
        ' topic opens.
        hlpevent.Handled = True
    End Sub

    Protected Overrides Sub GetFirst()
        ' Every query path logs on again if the session has dropped, and it does nothing at all if
        ' that log-on fails.
        If acctXfc.IsLoggedOn OrElse acctXfc.LogOn(False, False) Then
            acctXfc.ClearErrors()
            myTable.Clear()
            ' Clearing earlier requests first means the message set carries only this one vendor
            ' query, so resp.Detail holds a single vendor list.
            CType(acctXfc, MIQBInterface).ClearRequests()
            Dim augQuery As Interop.QBFC12.IVendorQuery = CType(acctXfc, MIQBInterface).msgSetRq.AppendVendorQueryRq
            ' asAll returns inactive vendors as well, which is why readVendorInfo fills an Active
            ' column.
            augQuery.ORVendorListQuery.VendorListFilter.ActiveStatus.SetValue(Interop.QBFC12.ENActiveStatus.asAll)
            augQuery.ORVendorListQuery.VendorListFilter.MaxReturned.SetValue(MAX_RETURNED)
            Dim resp As Interop.QBFC12.IResponse
            ' Only the fields in VendorFields are returned, so any other property on each vendor
            ' comes back as Nothing. readVendorInfo therefore checks each optional field for
            ' Nothing before reading it.
            For Each s As String In CType(acctXfc, MIQBInterface).VendorFields
                augQuery.IncludeRetElementList.Add(s)
            Next
            resp = CType(acctXfc, MIQBInterface).RequestResponse(True)
            ' CheckForErrors returns True when errors were recorded, and in that case the grid is
            ' left empty after the Clear above.
            If Not CheckForErrors(acctXfc.errTable, Me.Text, True, False, "") Then
                readVendorInfo(resp)
                btnGetMore.Visible = moreVendors
            End If
        End If
    End Sub

    ''' <summary>
    ''' Show the next page of the unfiltered list. It restarts from the last vendor name read into
    ''' lastVendor, instead of using a position stored in the session.
    ''' </summary>
    Private Sub btnGetMore_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGetMore.Click
        ' The grid is cleared before the checks run, so a failed log-on or a query error leaves it
        ' empty and returns without changing the button.
        myTable.Clear()
        If moreVendors Then
            If (acctXfc.IsLoggedOn OrElse acctXfc.LogOn(False, False)) Then
                acctXfc.ClearErrors()
                CType(acctXfc, MIQBInterface).ClearRequests()
                Dim augQuery As Interop.QBFC12.IVendorQuery = CType(acctXfc, MIQBInterface).msgSetRq.AppendVendorQueryRq
                augQuery.ORVendorListQuery.VendorListFilter.ActiveStatus.SetValue(Interop.QBFC12.ENActiveStatus.asAll)
                ' The range starts at the last name of the previous page, so each click moves
                ' forward through the list in name order.
                augQuery.ORVendorListQuery.VendorListFilter.ORNameFilter.NameRangeFilter.FromName.SetValue(lastVendor)
                Dim prevVendor As String = lastVendor
                augQuery.ORVendorListQuery.VendorListFilter.MaxReturned.SetValue(MAX_RETURNED)
                Dim resp As Interop.QBFC12.IResponse
                For Each s As String In CType(acctXfc, MIQBInterface).VendorFields
                    augQuery.IncludeRetElementList.Add(s)
                Next
                resp = CType(acctXfc, MIQBInterface).RequestResponse(True)
                If CheckForErrors(acctXfc.errTable, Me.Text, True, False, "") Then
                    Return
                Else
                    readVendorInfo(resp)
                    If myTable.Rows.Count > 0 AndAlso CStr(myTable.Rows(0)("Name")) = prevVendor Then
                        myTable.Rows.RemoveAt(0)
                    End If
                End If
            Else
                Return
            End If
        End If
        ' This is reached only when moreVendors was already False, or after readVendorInfo has
        ' reset it, so the button tracks whether the last page was full.
        btnGetMore.Visible = moreVendors
    End Sub

    ''' <summary>
    ''' A search by name. "All" goes to the paged GetFirst, and the other choices build one filtered
    ''' query.
    ''' </summary>
    Protected Overrides Sub DoFind()
        MyBase.DoFind()

        'Create the Request Set to contains all the Requests.
        If findType.Value = "All" Then
            GetFirst()
        ElseIf acctXfc.IsLoggedOn OrElse acctXfc.LogOn(False, False) Then
            acctXfc.ClearErrors()
            CType(acctXfc, MIQBInterface).ClearRequests()
            Dim augQuery As Interop.QBFC12.IVendorQuery = CType(acctXfc, MIQBInterface).msgSetRq.AppendVendorQueryRq
            augQuery.ORVendorListQuery.VendorListFilter.ActiveStatus.SetValue(Interop.QBFC12.ENActiveStatus.asAll)
            augQuery.ORVendorListQuery.VendorListFilter.MaxReturned.SetValue(MAX_RETURNED)
            ' The name filter is set for every choice other than "All". Any findType value not
            ' listed below leaves MatchCriterion unset.
            augQuery.ORVendorListQuery.VendorListFilter.ORNameFilter.NameFilter.Name.SetValue(findText.Text)
            Dim resp As Interop.QBFC12.IResponse
            Select Case findType.Value
                Case "StartsWith"
                    augQuery.ORVendorListQuery.VendorListFilter.ORNameFilter.NameFilter.MatchCriterion.SetValue(Interop.QBFC12.ENMatchCriterion.mcStartsWith)
                Case "Contains"
                    augQuery.ORVendorListQuery.VendorListFilter.ORNameFilter.NameFilter.MatchCriterion.SetValue(Interop.QBFC12.ENMatchCriterion.mcContains)
                Case "EndsWith"
                    augQuery.ORVendorListQuery.VendorListFilter.ORNameFilter.NameFilter.MatchCriterion.SetValue(Interop.QBFC12.ENMatchCriterion.mcEndsWith)
            End Select
            For Each s As String In CType(acctXfc, MIQBInterface).VendorFields
                augQuery.IncludeRetElementList.Add(s)
            Next
            resp = CType(acctXfc, MIQBInterface).RequestResponse(True)
            If Not CheckForErrors(acctXfc.errTable, Me.Text, True, False, "") Then
                ' readVendorInfo hides the Get More button and nothing here shows it again, so
                ' filtered results are always a single page, limited to MAX_RETURNED rows.
                readVendorInfo(resp)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Turns the first response detail into grid rows and updates the paging state. Paging is reset
    ''' first, so a response with no vendor list leaves an empty grid and no further page.
    ''' </summary>
    Private Sub readVendorInfo(ByRef resp As Interop.QBFC12.IResponse)
        Dim vendorList As Interop.QBFC12.IVendorRetList
        Dim row As DataRow
        moreVendors = False
        myTable.Clear()
        btnGetMore.Hide()
        vendorList = CType(resp.Detail, Interop.QBFC12.IVendorRetList)
        If vendorList IsNot Nothing Then
            Dim vend As Interop.QBFC12.IVendorRet
            Dim j As Integer
            For j = 0 To vendorList.Count - 1
                vend = vendorList.GetAt(j)

                row = myTable.NewRow
                'Infragisticos columns can get messed up.
                row("Name") = vend.Name.GetValue
                'Add Last Vendor for better MoveNext
                lastVendor = vend.Name.GetValue
                If vend.CompanyName IsNot Nothing AndAlso Not vend.CompanyName.IsEmpty Then
                    row("Company") = vend.CompanyName.GetValue
                End If
                If vend.VendorAddress IsNot Nothing Then
                    If vend.VendorAddress.Addr1 IsNot Nothing AndAlso Not vend.VendorAddress.Addr1.IsEmpty Then
                        row("Address1") = vend.VendorAddress.Addr1.GetValue
                    End If
                    If vend.VendorAddress.Addr2 IsNot Nothing AndAlso Not vend.VendorAddress.Addr2.IsEmpty Then
                        row("Address2") = vend.VendorAddress.Addr2.GetValue
                    End If
                    If vend.VendorAddress.Addr3 IsNot Nothing AndAlso Not vend.VendorAddress.Addr3.IsEmpty Then
                        row("Address3") = vend.VendorAddress.Addr3.GetValue
                    End If
                    If vend.VendorAddress.Addr4 IsNot Nothing AndAlso Not vend.VendorAddress.Addr4.IsEmpty Then
                        row("Address4") = vend.VendorAddress.Addr4.GetValue
                    End If
                    If vend.VendorAddress.City IsNot Nothing AndAlso Not vend.VendorAddress.City.IsEmpty Then
                        row("City") = vend.VendorAddress.City.GetValue
                    End If
                    If vend.VendorAddress.State IsNot Nothing AndAlso Not vend.VendorAddress.State.IsEmpty Then
                        row("State") = vend.VendorAddress.State.GetValue
                    End If
                    If vend.VendorAddress.PostalCode IsNot Nothing AndAlso Not vend.VendorAddress.PostalCode.IsEmpty Then
                        row("Zip") = vend.VendorAddress.PostalCode.GetValue
                    End If
                    If vend.VendorAddress.Country IsNot Nothing AndAlso Not vend.VendorAddress.Country.IsEmpty Then
                        row("Country") = vend.VendorAddress.Country.GetValue
                    End If
                End If

                If vend.Phone IsNot Nothing AndAlso Not vend.Phone.IsEmpty Then row("Phone") = vend.Phone.GetValue
                If vend.Fax IsNot Nothing AndAlso Not vend.Fax.IsEmpty Then row("Fax") = vend.Fax.GetValue

                If vend.Contact IsNot Nothing AndAlso Not vend.Contact.IsEmpty Then row("Contact") = vend.Contact.GetValue
                If vend.Email IsNot Nothing AndAlso Not vend.Email.IsEmpty Then row("Email") = vend.Email.GetValue

                ' The currency is read only when the interface reports supportsSDK80, and
                ' otherwise the Currency column stays blank.
                If CType(acctXfc, MIQBInterface).supportsSDK80 AndAlso vend.CurrencyRef IsNot Nothing AndAlso vend.CurrencyRef.FullName IsNot Nothing Then row("Currency") = vend.CurrencyRef.FullName.GetValue

                ' The Active flag is stored as the returned Boolean, and it is left blank when
                ' that value is empty.
                If vend.IsActive IsNot Nothing AndAlso Not vend.IsActive.IsEmpty Then row("Active") = vend.IsActive.GetValue()

                myTable.Rows.Add(row)
            Next j
            ' A full page is taken to mean more vendors may follow. For example, with a limit of
            ' 50, a page of 50 rows sets moreVendors True, while a page of 49 sets it False. A
            ' list holding exactly the limit still offers one more page.
            moreVendors = vendorList.Count = MAX_RETURNED
        End If
    End Sub

    Private Sub MIQBVendorFinder_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If multicurrency Then
            ' The Currency column is hidden unless the constructor found multicurrency in use, so
            ' the band's column must be named exactly "Currency" to match the rows.
            vendorsGrid.DisplayLayout.Bands(0).Columns("Currency").Hidden = False
        End If
    End Sub
End Class
