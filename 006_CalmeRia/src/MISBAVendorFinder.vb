Imports System.ComponentModel
Imports System.Windows.Forms
Imports Microsoft.BusinessSolutions.SmallBusinessAccounting
Imports IxviLor
Imports IxviLor.ClientGlobals
Imports IxviLor.ClientGlobals.gForms

''' <summary>
''' Lists accounting vendor accounts in myTable with address, phone, fax, email and primary contact.
''' The list is narrowed by vendorFilter, which DoFind builds before reloading through GetFirst.
''' </summary>
Public Class MISBAVendorFinder
    Inherits MIAccountingVendorFinder

    ''' <summary>
    ''' Row filter applied to the vendor list; an empty string applies no filter, so every vendor is
    ''' listed.
    ''' </summary>
    Public vendorFilter As String = ""

    Public Sub New(Optional ByVal forFind As Boolean = False)
        MyBase.New(forFind)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim callingAssembly As System.Reflection.Assembly = Me.GetType.Assembly
        ' Same culture-specific resource naming as the sales order finder, e.g. ".SBAResENG" for
        ' English.
        Dim threeLetterIsoLanguageName As String = Application.CurrentCulture.ThreeLetterISOLanguageName.ToUpper
        rmLocal = New System.Resources.ResourceManager(callingAssembly.GetName.Name & ".SBARes" & threeLetterIsoLanguageName, _
                                                  callingAssembly)
    End Sub

    Private Sub MIQBVendorFinder_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        Help.ShowHelp(Me, IxviLor.ClientGlobals.HelpIndex.HelpFileName, HelpNavigator.TopicId, HelpIndex.MISBAVendorFinder_base)
        hlpevent.Handled = True
    End Sub

    ''' <summary>
    ''' Clears myTable and refills it from every vendor account the current filter leaves.
    ''' </summary>
    Protected Overrides Sub GetFirst()
        Dim vr As Microsoft.BusinessSolutions.SmallBusinessAccounting.IVendorAccount
        acctXfc.ClearErrors()

        myTable.Clear()
        Dim accounts As DataView = CType(acctXfc, MISBAInterface).SbaInstance. _
                                    VendorAccounts.DataView
        accounts.RowFilter = vendorFilter
        For idx As Integer = 0 To accounts.Count - 1
            Dim row As DataRowView = accounts.Item(idx)
            Dim account As IBaseEntity = CType(acctXfc, MISBAInterface).SbaInstance. _
                            VendorAccounts.GetByDataRow(row.Row)
            ' Only entries that are vendor accounts produce a row.
            If (TypeOf account Is IVendorAccount) Then
                vr = CType(account, IVendorAccount)

                Dim r As DataRow = myTable.NewRow
                r("Name") = CStr(vr.Name)

                Dim addr As ICustomerVendorAddress = CType(vr.CustomerVendorAddresses.GetByType(CustomerVendorAddressType.Address), ICustomerVendorAddress)
                r("Address1") = CStr(addr.Address1)
                r("Address2") = CStr(addr.Address2)

                r("City") = CStr(addr.City)
                r("State") = CStr(addr.State)
                r("Zip") = CStr(addr.ZipCode)
                ' Country, phone, fax and email are each optional; when absent, that column is
                ' left empty.
                If (addr.Country IsNot Nothing) Then
                    r("Country") = addr.Country.Name
                End If

                Dim phone As ICustomerVendorPhone = CType(vr.CustomerVendorPhones.GetByType(Microsoft.BusinessSolutions.SmallBusinessAccounting.CustomerVendorPhoneType.Phone), ICustomerVendorPhone)
                If (phone IsNot Nothing) Then
                    r("Phone") = CStr(phone.PhoneNumber)
                End If

                Dim fax As ICustomerVendorFax = CType(vr.CustomerVendorFaxes.GetByType(Microsoft.BusinessSolutions.SmallBusinessAccounting.CustomerVendorFaxType.Fax), ICustomerVendorFax)
                If (fax IsNot Nothing) Then
                    r("Fax") = CStr(fax.FaxNumber)
                End If

                Dim email As ICustomerVendorEmail = CType(vr.CustomerVendorEmails.GetByType(Microsoft.BusinessSolutions.SmallBusinessAccounting.CustomerVendorEmailType.Email), ICustomerVendorEmail)
                If (email IsNot Nothing) Then
                    r("Email") = CStr(email.EmailAddress)
                End If

                ' Scans all contacts and keeps the name of a primary one. If several are primary,
                ' the last one read wins.
                Dim dv As DataView = vr.Contacts.DataView
                For i As Integer = 0 To (dv.Count - 1)

                    Dim drv As DataRowView = dv.Item(i)
                    Dim contact As Microsoft.BusinessSolutions.SmallBusinessAccounting.IContact = vr.Contacts.GetContact(CInt(drv.Item("ContactID")))
                    If (contact IsNot Nothing) AndAlso (contact.IsPrimary) Then
                        r("Contact") = contact.Name
                    End If
                Next

                myTable.Rows.Add(r)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Builds a Like filter on the vendor name from the trimmed, encoded find text, then reloads.
    ''' For text the encoder leaves unchanged, StartsWith with "Acme" gives Name Like 'Acme%'.
    ''' </summary>
    Protected Overrides Sub DoFind()
        MyBase.DoFind()

        Select Case findType.Value
            Case "StartsWith"
                vendorFilter = "Name Like '" & IxviLor.SharedGlobals.MIEncoding.DataSetFilterEncode(Trim(Me.findText.Text)) & "%'"
            Case "Contains"
                vendorFilter = "Name Like '%" & IxviLor.SharedGlobals.MIEncoding.DataSetFilterEncode(Trim(Me.findText.Text)) & "%'"
            Case "EndsWith"
                vendorFilter = "Name Like '%" & IxviLor.SharedGlobals.MIEncoding.DataSetFilterEncode(Trim(Me.findText.Text)) & "'"
            ' Any other find type clears the filter so all vendors are listed again.
            Case Else
                vendorFilter = ""
        End Select
        GetFirst()
    End Sub

    ''' <summary>
    ''' The "get more" button is hidden because GetFirst already loads every matching vendor at
    ''' once.
    ''' </summary>
    Private Sub MISBAImportVendors_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        btnGetMore.Hide()
        Me.vendorsGrid.DisplayLayout.Bands(0).Columns("Address3").Hidden = True
        Me.vendorsGrid.DisplayLayout.Bands(0).Columns("Address4").Hidden = True

        ' Outside find mode, the selection limit is set from the number of rows present when the
        ' form loads.
        If (Not useForFind) Then
            Me.vendorsGrid.DisplayLayout.Bands(0).Override.MaxSelectedRows = myTable.Rows.Count
        End If

    End Sub

End Class
