Option Strict Off
Option Explicit On

Imports MISAPC.ATSCode
Imports System.IO
Imports System.Text
Imports System.Xml

Partial Public Class MISPTInterface
    Inherits MIAccountingInterface

    ''' <summary>
    ''' Runs up to two exports of the accounts list to temporary XML files and returns the ID of a
    ''' matching account. The second, differently filtered export runs only when the first finds no
    ''' match. Every path that does not exit early returns "11000".
    ''' </summary>
    Private Function getARAccountIDfromSPT() As String

        ' Both file names are taken before the Try, so each export writes its own file and the
        ' second never reads the first one's output.
        Dim reportFilename As String = getTempFileName()
        Dim reportFilename2 As String = getTempFileName()

        Try

            Dim PTDoc As XmlDocument
            Dim accountsList As XmlNodeList
            Dim accountNode As XmlNode
            Dim arAccountFound As Boolean
            Dim AccountID As String

            ' Fields, filters, sort and output file must all be set on the exporter before Export
            ' is called, because Export writes the file that is loaded just after.
            Dim PTReportExporter As Object = PeachtreeInstance.CreateExporter(14)

            PTReportExporter.ClearExportFieldList()
            PTReportExporter.AddToExportFieldList(0)
            PTReportExporter.AddToExportFieldList(1)
            PTReportExporter.AddToExportFieldList(3)
            PTReportExporter.AddToExportFieldList(2)
            PTReportExporter.SetFilterValue(5, 1, "Yes", "Yes")
            PTReportExporter.SetFilterValue(1, 0, "Accounts Receivable", "Accounts Receivable")
            PTReportExporter.SetSortField(1)
            PTReportExporter.SetFileType(1)
            PTReportExporter.SetFilename(reportFilename)
            PTReportExporter.Export()

            PTReportExporter = Nothing
            PTDoc = New XmlDocument
            PTDoc.Load(reportFilename)
            accountsList = PTDoc.GetElementsByTagName("PAW_Account")
            arAccountFound = False
            AccountID = ""

            If accountsList.Count > 0 Then
                ' A child whose text equals "Accounts Receivable" sets the flag, and a child named
                ' ID records its text. After each element is scanned, a set flag returns the ID
                ' recorded so far. Both variables are declared outside the loop, so they carry
                ' over from one element to the next.
                For Each accountNode In accountsList
                    For i As Integer = 0 To accountNode.ChildNodes.Count - 1
                        If accountNode.ChildNodes(i).InnerText = "Accounts Receivable" Then arAccountFound = True
                        If accountNode.ChildNodes(i).Name = "ID" Then AccountID = accountNode.ChildNodes(i).InnerText
                    Next
                    If arAccountFound Then
                        getARAccountIDfromSPT = AccountID
                        Exit Function
                    End If
                Next
            End If

            ' This export adds one more filter and puts the text filter on a different field. No
            ' text check is made on the result, so the first ID child of the first PAW_Account
            ' element is returned.
            If Not arAccountFound Then
                PTReportExporter = PeachtreeInstance.CreateExporter(14)

                PTReportExporter.ClearExportFieldList()
                PTReportExporter.AddToExportFieldList(0)
                PTReportExporter.AddToExportFieldList(1)
                PTReportExporter.AddToExportFieldList(2)
                PTReportExporter.AddToExportFieldList(3)
                PTReportExporter.SetFilterValue(5, 1, "Yes", "Yes")
                PTReportExporter.SetFilterValue(4, 1, "Active", "Active")
                PTReportExporter.SetFilterValue(3, 0, "Accounts Receivable", "Accounts Receivable")
                PTReportExporter.SetFileType(1)
                PTReportExporter.SetFilename(reportFilename2)
                PTReportExporter.Export()

                PTReportExporter = Nothing
                PTDoc = New XmlDocument
                PTDoc.Load(reportFilename2)
                accountsList = PTDoc.GetElementsByTagName("PAW_Account")

                If accountsList.Count > 0 Then
                    For Each accountNode In accountsList
                        For i As Integer = 0 To accountNode.ChildNodes.Count - 1
                            If accountNode.ChildNodes(i).Name = "ID" Then
                                getARAccountIDfromSPT = accountNode.ChildNodes(i).InnerText
                                Exit Function
                            End If
                        Next
                    Next
                End If
            End If

        Catch ex As Exception
            ' The error is logged, not rethrown, so control falls through to the fallback value
            ' below.
            InsertErrRow(errTable, 0, "", rmLocal.GetString("sptErrPrefix") & ex.Message, 0, "", "", False)
        Finally
            deleteTempFile(reportFilename)
            deleteTempFile(reportFilename2)
        End Try

        ' Reached when neither export gives an ID or an exception occurred, so the caller always
        ' gets a non-empty string.
        getARAccountIDfromSPT = "11000"

    End Function
    ''' <summary>
    ''' Exports with an emptied field list and returns the text of the first Purchase child found in
    ''' any PAW_DefaultAccount element. It returns "" when there is none or when an error was
    ''' logged.
    ''' </summary>
    Private Function getVendorDefaultExpenseAccountfromSPT() As String

        Dim reportFilename As String = getTempFileName()

        Try

            Dim PTDoc As XmlDocument
            Dim accountsList As XmlNodeList
            Dim accountNode As XmlNode

            Dim PTReportExporter As Object = PeachtreeInstance.CreateExporter(12)

            PTReportExporter.ClearExportFieldList()

            PTReportExporter.SetFileType(1)
            PTReportExporter.SetFilename(reportFilename)
            PTReportExporter.Export()

            PTReportExporter = Nothing
            PTDoc = New XmlDocument
            PTDoc.Load(reportFilename)
            accountsList = PTDoc.GetElementsByTagName("PAW_DefaultAccount")

            If accountsList.Count > 0 Then
                For Each accountNode In accountsList
                    For i As Integer = 0 To accountNode.ChildNodes.Count - 1
                        If accountNode.ChildNodes(i).Name = "Purchase" Then
                            getVendorDefaultExpenseAccountfromSPT = accountNode.ChildNodes(i).InnerText
                            Exit Function
                        End If
                    Next
                Next
            End If

        Catch ex As Exception
            InsertErrRow(errTable, 0, "", rmLocal.GetString("sptErrPrefix") & ex.Message, 0, "", "", False)
        Finally
            deleteTempFile(reportFilename)
        End Try

        getVendorDefaultExpenseAccountfromSPT = ""

    End Function
    Private Sub deleteTempFile(ByVal fileName As String)
        Try
            If File.Exists(fileName) Then File.Delete(fileName)
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Turns a drive-letter path on a mapped network drive into the share path behind it. Any other
    ''' path comes back unchanged, including one with no drive letter, one on a local drive, or one
    ''' whose lookup fails.
    ''' </summary>
    Private Function GetUNCPath(ByVal originalPath As String) As String

        ' A colon as the second character marks a drive-letter path, so UNC and relative paths go
        ' straight to the end.
        If originalPath.Length >= 2 AndAlso originalPath.Chars(1) = ":" Then
            Dim networkShare As New StringBuilder(512)
            Dim capacity As Integer = networkShare.Capacity

            Dim DriveChar As Char = originalPath.Chars(0)
            If (DriveChar >= "a" And DriveChar <= "z") Or (DriveChar >= "A" And DriveChar <= "Z") Then
                Dim d As New IO.DriveInfo(originalPath.Substring(0, 2))
                If (d.DriveType = DriveType.Network) Then
                    ' WNetGetConnection returns 0 on success and fills networkShare with the
                    ' remote name of the drive, for example \\server\share for Z:.
                    If WNetGetConnection(originalPath.Substring(0, 2), networkShare, capacity) = 0 Then
                        ' GetFullPath resolves the path, and cutting off its root leaves the part
                        ' after the drive. Z:\data\a.txt gives data\a.txt, which Combine joins to
                        ' \\server\share\data\a.txt.
                        Dim relativePath As String = System.IO.Path.GetFullPath(originalPath).Substring( _
                         System.IO.Path.GetPathRoot(originalPath).Length)
                        Return System.IO.Path.Combine(networkShare.ToString().TrimEnd(), relativePath)
                    End If
                End If
            End If
        End If

        GetUNCPath = originalPath

    End Function

End Class

''' <summary>
''' Plain public fields for one item. The constructor sets every string to "" and every quantity to
''' 0, so readers never meet Nothing.
''' </summary>
Friend Class PeachtreeItem
    Public PTID As String : Public Description As String
    Public PTType As String : Public PTTypeCode As String : Public PTCostingType As String : Public InventoryAccountID, SalesAccountID, COGSAccountID As String
    Public QuantityOnSalesOrder, QuantityOnHand, MinimumStock, ReorderQuantity As Double
    Public TaxType As String

    Public Sub New()
        PTID = ""
        Description = ""
        PTType = "" : PTTypeCode = ""
        PTCostingType = ""
        InventoryAccountID = "" : COGSAccountID = "" : SalesAccountID = ""
        QuantityOnSalesOrder = 0 : QuantityOnHand = 0 : MinimumStock = 0 : ReorderQuantity = 0
        TaxType = ""
    End Sub
End Class
