Imports CalmeRia.SimplyInterface.MISPTXFC
Imports IxviLor.ClientGlobals
Imports System.Reflection
Imports System.Xml
Imports Simply.SDK

Public Class MISPTCustomerFinder
    Inherits MIAccountingCustomerFinder

    ''' <summary>
    ''' The constructor loads resources, logs on and trims the search options, but all of it is
    ''' skipped in design mode so the designer can open the form without an accounting connection.
    ''' </summary>
    Public Sub New(Optional ByVal dialogTitle As String = Nothing)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        If Not MIUtils.RunningInDesignMode() Then
            Dim asm As Assembly = Me.GetType.Assembly
            Dim suffix As String = Application.CurrentCulture.ThreeLetterISOLanguageName.ToUpper
            ' The resource name is the assembly name plus ".SPTRes" plus the upper-cased
            ' three-letter language code, so an English culture ("eng") looks up
            ' "<assembly>.SPTResENG".
            rmLocal = New System.Resources.ResourceManager(asm.GetName.Name & ".SPTRes" & suffix, asm)
            If Not IsNothing(dialogTitle) Then
                Me.Text = dialogTitle
            End If
            ' The logon happens once here, and GetFirst and DoFind only verify the logon company
            ' before each export.
            acctXfc.LogOn(False, False)

            btnGetMore.Hide()
            ' Each RemoveAt(1) shifts the later items down, so these three calls drop the items
            ' first at positions 1, 2 and 3, and item 0 stays.
            findType.Items.RemoveAt(1)
            findType.Items.RemoveAt(1)
            findType.Items.RemoveAt(1)
            ' Any option other than "All", this one included, sends DoFind down the filtered path,
            ' and that path filters customer IDs with Equals.
            findType.Items.Add("Equals", "Equals")
        End If
    End Sub
    ''' <summary>
    ''' Loads every active customer: it clears old errors and rows, then exports to a new temp file
    ''' and parses it back into myTable.
    ''' </summary>
    Protected Overrides Sub GetFirst()
        acctXfc.ClearErrors()
        Me.myTable.Clear()

        If DirectCast(acctXfc, MISPTInterface).VerifyLogonCompany(False) Then
            Dim filename As String = IxviLor.ClientGlobals.MIUtils.GetSafeTempFileName(0)
            GetCustomersXml(filename)
            ParseCustomersXML(filename)
            System.IO.File.Delete(filename)
        End If
    End Sub
    ''' <summary>
    ''' With the default searchType of "ALL", only the active-customer filter is applied.
    ''' </summary>
    Private Sub GetCustomersXml(ByVal filename As String, Optional ByVal searchType As String = "ALL", Optional ByVal strSearch As String = "")
        ' The exporter is held as Object, so every call in the With block below is late-bound.
        Dim exp As Object = DirectCast(acctXfc, MISPTInterface).CreateExporter(SDK.DataType.Customer)

        Try
            With exp
                .ClearExportFieldList()
                .AddToExportFieldList(SDK.CustomerField.Identifier)
                .AddToExportFieldList(SDK.CustomerField.CustomerId)
                .AddToExportFieldList(SDK.CustomerField.CompanyName)
                .AddToExportFieldList(SDK.CustomerField.Contact)
                .AddToExportFieldList(SDK.CustomerField.Phone)
                .AddToExportFieldList(SDK.CustomerField.Email)
                .AddToExportFieldList(SDK.CustomerField.Fax)

                .AddToExportFieldList(SDK.CustomerField.BillAddressLine1)
                .AddToExportFieldList(SDK.CustomerField.BillAddressLine2)
                .AddToExportFieldList(SDK.CustomerField.BillCity)
                .AddToExportFieldList(SDK.CustomerField.BillState)
                .AddToExportFieldList(SDK.CustomerField.BillPostalCode)

                .SetFileType(SDK.FileType.XML)
                .SetFilename(filename)
                ' Only customers whose Active field equals "Active" are exported, in both the full
                ' load and a search.
                .SetFilterValue(SDK.CustomerField.Active, SDK.FilterMethod.Equals, "Active", "Active")
                If searchType <> "ALL" _
                    AndAlso findText.Text.Trim.Length > 0 Then
                    .SetFilterValue(SDK.CustomerField.CustomerId, SDK.FilterMethod.Equals, strSearch, strSearch)
                End If
                ' The export is sorted by customer ID, so rows are added to myTable in that order.
                .SetSortField(SDK.CustomerField.CustomerId)
                .Export()

            End With
        Catch ex As Exception
            ' An export failure is recorded in the error table and shown at once instead of being
            ' thrown, so the caller still goes on to parse the file.
            MIAccountingInterface.InsertErrRow(acctXfc.errTable, 0, "", rmLocal.GetString("sptErrPrefix") & ex.Message, 0, "", "", False)
            MIShowErrors.CheckForErrors(acctXfc.errTable, "", True, False, "")
        End Try
    End Sub
    Private Sub ParseCustomersXML(ByVal filename As String)
        Dim subTree As XmlNode
        Dim NewRow As DataRow
        Dim customersDoc As XmlDocument = New XmlDocument
        Dim entries As XmlNodeList

        Try
            customersDoc.Load(filename)
            ' Each PAW_Customer element becomes one row in myTable.
            entries = customersDoc.GetElementsByTagName("PAW_Customer")

        Catch ex As Exception
            Dim msg As String = rmLocal.GetString("sptErrPrefix") & ex.Message & _
                vbCrLf & vbCrLf & "Filename: " & filename
            MIAccountingInterface.InsertErrRow(acctXfc.errTable, 0, "", msg, 0, "", "", False)
            MIShowErrors.CheckForErrors(acctXfc.errTable, "", True, False, "")
            ' When the file can't be loaded, no rows are added, and since the callers cleared
            ' myTable first, the grid ends up empty.
            Exit Sub 'parsing error
        End Try


        Dim cust As XmlNode
        For Each cust In entries
            NewRow = myTable.NewRow()
            Dim i As Integer
            For i = 0 To cust.ChildNodes.Count - 1
                With cust.ChildNodes(i)
                    Select Case .Name
                        Case "ID"
                            ' The exported ID is stored in the "Name" column, and the exported
                            ' Name goes into "Company".
                            NewRow("Name") = .InnerText
                        Case "Name"
                            NewRow("Company") = .InnerText
                        Case "ContactName"
                            NewRow("Contact") = .InnerText
                        Case "FaxNumber"
                            NewRow("Fax") = .InnerText
                        Case "EMail_Address"
                            NewRow("Email") = .InnerText
                        Case "PhoneNumbers"
                            If (.HasChildNodes) Then
                                ' Only the first child of PhoneNumbers is kept, and any further
                                ' numbers are ignored.
                                NewRow("Phone") = .ChildNodes.Item(0).InnerText
                            End If
                        Case "BillToAddress"
                            If (.HasChildNodes) Then
                                subTree = cust.ChildNodes(i)
                                Dim j As Integer
                                For j = 0 To subTree.ChildNodes.Count - 1
                                    With subTree.ChildNodes(j)
                                        Select Case .Name
                                            Case "Line1"
                                                NewRow("Address1") = .InnerText
                                            Case "Line2"
                                                NewRow("Address2") = .InnerText
                                            Case "City"
                                                NewRow("City") = .InnerText
                                            Case "State"
                                                NewRow("State") = .InnerText
                                            Case "Zip"
                                                NewRow("Zip") = .InnerText
                                            ' Country is not in the export field list, so this
                                            ' column is filled only when the export writes the
                                            ' element anyway.
                                            Case "Country"
                                                NewRow("Country") = .InnerText
                                        End Select
                                    End With
                                Next
                            End If
                    End Select
                End With
            Next
            ' A row is added even when no child element matched, which leaves its columns at their
            ' defaults.
            myTable.Rows.Add(NewRow)
        Next

    End Sub
    ''' <summary>
    ''' DoFind calls the base search after clearing the table. "All" then reloads everything through
    ''' GetFirst, and any other option exports again with the typed text as a customer ID filter.
    ''' </summary>
    Protected Overrides Sub DoFind()
        acctXfc.ClearErrors()
        Me.myTable.Clear()
        MyBase.DoFind()
        If Me.findType.Value = "All" Then
            GetFirst()
        Else
            acctXfc.ClearErrors()
            If DirectCast(acctXfc, MISPTInterface).VerifyLogonCompany(False) Then
                Dim filename As String = IxviLor.ClientGlobals.MIUtils.GetSafeTempFileName(0)
                GetCustomersXml(filename, findType.Value, findText.Text)
                ParseCustomersXML(filename)
                System.IO.File.Delete(filename)
            End If
        End If
    End Sub

End Class
