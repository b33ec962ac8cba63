Imports CalmeRia.MIAccountingVendorFinder
Imports IxviLor
Imports IxviLor.ClientGlobals

Imports System
Imports System.Resources
Imports System.Reflection

Imports System.Text

Imports Infragistics.Win
Imports Infragistics.Win.UltraWinGrid

Public Class MISPTVendorFinder
    Inherits MIAccountingVendorFinder
    ''' <summary>
    ''' forFind goes straight to the base form. The resource manager is named from the assembly
    ''' name, ".SPTRes" and the upper-cased three-letter language code of the current culture, so an
    ''' English culture looks up "&lt;assembly&gt;.SPTResENG". DoFind and ProcessVendorXML read
    ''' their error prefix from rmLocal, so it must be set here.
    ''' </summary>
    Public Sub New(Optional ByVal forFind As Boolean = False)
        MyBase.New(forFind)

        InitializeComponent()
        Dim ourAssembly As [Assembly] = Me.GetType.Assembly
        Dim localResource As String = System.Windows.Forms.Application.CurrentCulture.ThreeLetterISOLanguageName.ToUpper
        rmLocal = New System.Resources.ResourceManager(ourAssembly.GetName.Name & ".SPTRes" & localResource, ourAssembly)

    End Sub

    ''' <summary>
    ''' The help topic follows the form's mode: a visible import button opens the import topic,
    ''' otherwise the base topic. Setting Handled keeps the event from being passed on.
    ''' </summary>
    Private Sub MIQBVendorFinder_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        If btnImport.Visible Then
            Help.ShowHelp(Me, HelpIndex.HelpFileName, HelpNavigator.TopicId, HelpIndex.MISPTVendorFinder_import)
        Else
            Help.ShowHelp(Me, HelpIndex.HelpFileName, HelpNavigator.TopicId, HelpIndex.MISPTVendorFinder_base)
        End If
        hlpevent.Handled = True
    End Sub

    ''' <summary>
    ''' Clears the error table, then runs the same search as DoFind, which clears it again after the
    ''' base search.
    ''' </summary>
    Protected Overrides Sub GetFirst()
        acctXfc.ClearErrors()
        DoFind()
    End Sub

    ''' <summary>
    ''' Runs the base search first, then empties the error table and the result table so each search
    ''' starts fresh. It logs on only when no session exists. If logon fails, nothing is exported
    ''' and the table stays empty. Any exception from company verification or export becomes one
    ''' error row with the localized prefix, and is shown at once.
    ''' </summary>
    Protected Overrides Sub DoFind()
        MyBase.DoFind()
        acctXfc.ClearErrors()
        myTable.Clear()
        Dim sptXfc As MISPTInterface
        Dim liveCon As Boolean
        If acctXfc.IsLoggedOn Then
            liveCon = acctXfc.IsLoggedOn
        Else
            liveCon = acctXfc.LogOn()
        End If
        If liveCon Then
            Try
                sptXfc = acctXfc
                sptXfc.VerifyCompany()
                GetVendorInfo(Me.findText.Text)
            Catch ex As Exception
                MIAccountingInterface.InsertErrRow(acctXfc.errTable, 0, "", rmLocal.GetString("sptErrPrefix") & ex.Message, 0, "", "", False)
                IxviLor.ClientGlobals.MIShowErrors.CheckForErrors(acctXfc.errTable)
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Exports vendors to an XML temp file and loads them through ProcessVendorXML. The first pass
    ''' filters one field on the full name. When CheckForErrors reports False and no row was kept, a
    ''' second pass filters another field on the name cut to 20 characters, overwriting the same
    ''' file. ProcessVendorXML then compares against the cut name, so for a 25-character entry only
    ''' vendors whose ID or Name equals its first 20 characters are listed.
    ''' </summary>
    Private Sub GetVendorInfo(ByVal vendorName As String)

        Dim filename As String
        Dim dummy As Integer = 0
        filename = IxviLor.ClientGlobals.MIUtils.GetSafeTempFileName(dummy)
        Try
        Dim xpt As Object = CType(acctXfc, MISPTInterface).CreateExporter(0)
        xpt.ClearExportFieldList()
        xpt.AddToExportFieldList(0)
        xpt.AddToExportFieldList(1)
        xpt.AddToExportFieldList(2)
        xpt.AddToExportFieldList(12)
        xpt.AddToExportFieldList(14)
        xpt.AddToExportFieldList(3)
        xpt.AddToExportFieldList(123)
        xpt.AddToExportFieldList(4)
        xpt.AddToExportFieldList(5)
        xpt.AddToExportFieldList(6)
        xpt.AddToExportFieldList(7)
        xpt.AddToExportFieldList(8)
        xpt.AddToExportFieldList(9)
        ' With an empty name no filter or sort is set, so the export holds every vendor and
        ' ProcessVendorXML keeps them all.
        If vendorName <> "" Then
            xpt.SetFilterValue(1, 0, vendorName, vendorName)
            xpt.SetSortField(1)
        End If

        xpt.SetFileType(1) 'xml
        xpt.SetFilename(filename)
        xpt.Export()
        xpt = Nothing
        ProcessVendorXML(filename, vendorName)
        If Not IxviLor.ClientGlobals.MIShowErrors.CheckForErrors(acctXfc.errTable) AndAlso myTable.Rows.Count = 0 Then
            Dim xpt2 As Object = CType(acctXfc, MISPTInterface).CreateExporter(0)
            'if a vendor name was specified, look for partial match 
            vendorName = Truncate(vendorName, 20)
            With xpt2
                .ClearExportFieldList()
                .AddToExportFieldList(0)
                .AddToExportFieldList(1)
                .AddToExportFieldList(2)
                .AddToExportFieldList(12)
                .AddToExportFieldList(14)
                .AddToExportFieldList(3)
                .AddToExportFieldList(123)
                .AddToExportFieldList(4)
                .AddToExportFieldList(5)
                .AddToExportFieldList(6)
                .AddToExportFieldList(7)
                .AddToExportFieldList(8)
                .AddToExportFieldList(9)
                If vendorName <> "" Then
                    .SetFilterValue(0, 0, vendorName, vendorName)
                    .SetSortField(1)
                End If
                .SetFileType(1) 'xml
                .SetFilename(filename)
                .Export()
            End With
            xpt2 = Nothing
            ProcessVendorXML(filename, vendorName)
            IxviLor.ClientGlobals.MIShowErrors.CheckForErrors(acctXfc.errTable)
        End If
        Finally
            If System.IO.File.Exists(filename) Then System.IO.File.Delete(filename)
        End Try

    End Sub

    ''' <summary>
    ''' Each PAW_Vendor element becomes one row of myTable. Rows are appended, so callers clear the
    ''' table first. Clearing XmlResolver stops the load from fetching external DTDs or entities. A
    ''' load failure adds an error row naming the file and leaves the table as it was.
    ''' </summary>
    Private Sub ProcessVendorXML(ByVal filename As String, ByVal vendorName As String)
        btnGetMore.Hide()
        Dim xmlDoc As New System.Xml.XmlDocument
        xmlDoc.XmlResolver = Nothing
        Dim vendorList As System.Xml.XmlNodeList
        Dim contNode As System.Xml.XmlNode
        Try
            xmlDoc.Load(filename)
            vendorList = xmlDoc.GetElementsByTagName("PAW_Vendor")
        Catch ex As Exception
            Dim errstr As String = rmLocal.GetString("sptErrPrefix") & ex.Message & vbCrLf & vbCrLf & "Filename: " & filename
            MIAccountingInterface.InsertErrRow(acctXfc.errTable, 0, "", errstr)
            Exit Sub
        End Try
        For Each cust As System.Xml.XmlNode In vendorList
            Dim newrow As DataRow = myTable.NewRow
            Dim matchesName As Boolean = False
            newrow.Item("MapNameToSales") = True
            For nodecnt As Integer = 0 To cust.ChildNodes.Count - 1
                Select Case cust.ChildNodes(nodecnt).Name
                    ' The ID fills both the Name and Company columns. A vendor matches when either
                    ' its ID or its Name equals the search text exactly.
                    Case "ID"
                        newrow.Item("Name") = cust.ChildNodes(nodecnt).InnerText
                        newrow.Item("Company") = cust.ChildNodes(nodecnt).InnerText
                        If cust.ChildNodes(nodecnt).InnerText = vendorName Then matchesName = True
                    Case "Name"
                        If cust.ChildNodes(nodecnt).InnerText = vendorName Then matchesName = True
                    Case "ContactName"
                        newrow.Item("Contact") = cust.ChildNodes(nodecnt).InnerText
                    Case "FaxNumber"
                        newrow.Item("Fax") = cust.ChildNodes(nodecnt).InnerText
                    Case "EMail_Address"
                        newrow.Item("Email") = cust.ChildNodes(nodecnt).InnerText
                    Case "PhoneNumbers"
                        ' Only the first child of PhoneNumbers is kept as the phone.
                        If cust.ChildNodes(nodecnt).HasChildNodes Then newrow.Item("Phone") = cust.ChildNodes(nodecnt).ChildNodes(0).InnerText
                    Case "RemitToAddress"
                        If cust.ChildNodes(nodecnt).HasChildNodes Then
                            contNode = cust.ChildNodes(nodecnt)
                            For cont As Integer = 0 To contNode.ChildNodes.Count - 1
                                Select Case contNode.ChildNodes(cont).Name
                                    Case "Line1"
                                        newrow.Item("Address1") = contNode.ChildNodes(cont).InnerText
                                    Case "Line2"
                                        newrow.Item("Address2") = contNode.ChildNodes(cont).InnerText
                                    Case "City"
                                        newrow.Item("City") = contNode.ChildNodes(cont).InnerText
                                    Case "State"
                                        newrow.Item("State") = contNode.ChildNodes(cont).InnerText
                                    Case "Zip"
                                        newrow.Item("Zip") = contNode.ChildNodes(cont).InnerText
                                    Case "Country"
                                        newrow.Item("Country") = contNode.ChildNodes(cont).InnerText
                                End Select
                            Next
                        End If
                    Case "isInactive"
                        ' Only the exact text TRUE marks a vendor inactive; any other value leaves
                        ' Active at the column's default.
                        If cust.ChildNodes(nodecnt).InnerText = "TRUE" Then newrow.Item("Active") = False
                End Select
            Next
            ' With no search text every vendor is kept; otherwise only exact matches are added and
            ' the rest are dropped.
            If vendorName = "" Or matchesName Then
                myTable.Rows.Add(newrow)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Returns the string unchanged when it fits, else its first maxLen characters; a 25-character
    ''' name with maxLen 20 keeps characters 0 to 19.
    ''' </summary>
    Private Shared Function Truncate(ByVal inStr As String, ByVal maxLen As Integer) As String
        If inStr.Length <= maxLen Then
            Return inStr
        Else
            Return inStr.Substring(0, maxLen)
        End If


    End Function

    Private Sub MISPTVendorFinder_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            ' Each RemoveAt(1) shifts the later entries down, so these three calls remove the
            ' second, third and fourth search types and keep the first and any after the fourth.
            findType.Items.RemoveAt(1)
            findType.Items.RemoveAt(1)
            findType.Items.RemoveAt(1)

            btnGetMore.Visible = False
            ' ProcessVendorXML never fills these two address columns from the remit-to address.
            Me.vendorsGrid.DisplayLayout.Bands(0).Columns.Item("Address3").Hidden = True
            Me.vendorsGrid.DisplayLayout.Bands(0).Columns.Item("Address4").Hidden = True
        Catch ex As Exception

        End Try
    End Sub

End Class
