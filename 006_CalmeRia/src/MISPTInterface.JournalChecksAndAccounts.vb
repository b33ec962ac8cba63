#Region " Imports "

Imports Microsoft.VisualBasic
Imports System
Imports System.Reflection
Imports System.ComponentModel


#End Region

Partial Public Class MISPTInterface
    Inherits MIAccountingInterface

    ''' <summary>
    ''' Validates the late-bound entry first and only then saves it, trying the save up to ten
    ''' times. Every failure path writes a row to errTable and returns False, so callers need only
    ''' the Boolean plus errTable.
    ''' </summary>
    Private Function SavePTGeneralJournalEntry(ByRef entry As Object) As Boolean
        Dim success As Boolean = False
        Try
            ' The problem list is created by reflection from the SDK assembly and handed to
            ' Validate, which fills it when validation fails.
            Dim validationProb As Object = FetchSPTClass(asmSPTNET, "Sage.Peachtree.API.ValidationProblemList", Nothing)
            If entry.Validate(validationProb) Then
                Dim attempts As Integer = 0
                Do
                    Try
                        attempts += 1
                        entry.Save()
                        success = True
                    Catch ex As Exception
                        ' Attempts one to nine fail quietly and pause. The tenth failure is
                        ' rethrown to the outer Catch, which logs its message, so success stays
                        ' False. Nine pauses of 100 ms give roughly a second of waiting before
                        ' giving up.
                        If attempts >= 10 Then
                            Throw ex
                        End If
                        ' DoEvents processes pending window messages between attempts, so the form
                        ' is not frozen for the whole retry run.
                        System.Windows.Forms.Application.DoEvents()
                        System.Threading.Thread.Sleep(100)
                    End Try
                Loop While success = False
            Else
                ' Reached only when Validate returned False. Each problem becomes its own error
                ' row with the localized prefix, and nothing is saved.
                For Each problem In validationProb
                    InsertErrRow(errTable, 0, "", rmLocal.GetString("sptErrPrefix") & problem.Message, 0, "", "", False)
                Next
            End If

        Catch ex As Exception
            InsertErrRow(errTable, 0, "", rmLocal.GetString("sptErrPrefix") & ex.Message, 0, "", "", False)
        End Try
        Return success
    End Function

    ''' <summary>
    ''' Builds an SDK filter by calling FilterExpression members through reflection. Constant wraps
    ''' sVal, Property names the field, and the member named by sOp combines them, property first. A
    ''' name in sOp that matches no two-argument member makes InvokeMember throw, and this method
    ''' does not catch it.
    ''' </summary>
    Private Function CreateSPTFilterExpression(ByVal sVal As String, ByVal sProperty As String, ByVal sOp As String) As Object
        Dim pAssembly As Type = asmSPTNET.GetType("Sage.Peachtree.API.Collections.Generic.FilterExpression")

        Dim params1(0) As Object
        params1(0) = sVal
        ' The target argument is Nothing, so only static members can be invoked here.
        Dim fConst As Object = pAssembly.InvokeMember("Constant", Reflection.BindingFlags.InvokeMethod, Nothing, Nothing, params1)

        Dim params2(0) As Object
        params2(0) = sProperty
        Dim fProp As Object = pAssembly.InvokeMember("Property", Reflection.BindingFlags.InvokeMethod, Nothing, Nothing, params2)

        Dim params3(1) As Object
        params3(0) = fProp
        params3(1) = fConst

        Return pAssembly.InvokeMember(sOp, Reflection.BindingFlags.InvokeMethod, Nothing, Nothing, params3)
    End Function

    ''' <summary>
    ''' Appends one PAW_GLJournal_Entry header under topNode. Through the ByRef parameters it hands
    ''' back the distribution-count element and the empty Transactions element, so the caller can
    ''' append distribution lines and rewrite the count later.
    ''' </summary>
    Private Sub GLsetHeaderNodes(ByRef doc As Xml.XmlDocument, ByRef topNode As Xml.XmlElement, ByRef disNumNode As Xml.XmlElement, _
                    ByRef allTransNode As Xml.XmlElement, ByVal txnDate As String, ByVal consol As Boolean, ByVal refnum As String, ByVal numberofLines As Integer)
        Dim fNode As Xml.XmlNode, gNode As Xml.XmlElement
        ' The second string is the namespace URI, not a prefix, so the element is serialized with
        ' that URI as its default namespace.
        fNode = doc.CreateNode(Xml.XmlNodeType.Element, "PAW_GLJournal_Entry", "paw:gljournal_entry")
        topNode.AppendChild(fNode)
        gNode = doc.CreateElement("Date", "paw:date")
        gNode.InnerText = txnDate
        fNode.AppendChild(gNode)
        gNode = doc.CreateElement("Consolidation_Entry")
        ' The Boolean converts implicitly to the text True or False.
        gNode.InnerText = consol
        fNode.AppendChild(gNode)
        gNode = doc.CreateElement("Reference")
        ' Reference is cut to 20 characters, and longer values lose their tail silently.
        gNode.InnerText = Truncate(refnum, 20)
        fNode.AppendChild(gNode)
        disNumNode = doc.CreateElement("Number_of_Distributions")
        ' Starts as numberofLines as passed; the caller keeps this element through disNumNode to
        ' correct it.
        disNumNode.InnerText = numberofLines
        fNode.AppendChild(disNumNode)
        ' The four-argument overload with an empty prefix and namespace, so Transactions carries
        ' no namespace, unlike Date.
        allTransNode = doc.CreateNode(Xml.XmlNodeType.Element, "", "Transactions", "")
        fNode.AppendChild(allTransNode)

    End Sub

    ''' <summary>
    ''' Imports the given XML file through importer 15 with fields 4, 3, 6 and 0 selected in that
    ''' order. A failure is logged to errTable and not rethrown, so callers get no result back.
    ''' </summary>
    Private Sub exportALEFDSxml(ByVal filename As String)
        Dim expImporter As Object
        expImporter = CreateImporter(15)
        Try
            With expImporter
                .ClearImportFieldList()
                .AddToImportFieldList(4)
                .AddToImportFieldList(3)
                .AddToImportFieldList(6)
                .AddToImportFieldList(0)
                .SetFileType(1)
                .SetFilename(filename)
                .Import()
            End With
        Catch ex As Exception
            InsertErrRow(errTable, 0, "", rmLocal.GetString("sptErrPrefix") & ex.Message, 0, "", "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Reports whether salesItem exists in the company; sbmItem only appears in the not-found
    ''' message.
    ''' </summary>
    Friend Overrides Function CheckItemExists(ByVal sbmItem As String, ByVal salesItem As String) As Boolean
        Dim bRetVal As Boolean
        Dim bFirstLogon As Boolean = False
        'Is there a valid logon?
        If Not VerifyLogonCompany(bFirstLogon) Then
            bRetVal = False 'If not return False
        Else
            Dim pItem As PeachtreeItem = GetSalesItem(salesItem)
            ' VerifyLogonCompany sets bFirstLogon when it had to log on itself, so that session is
            ' closed again right after the lookup, before the results are judged.
            If bFirstLogon = True Then
                LogOff()
            End If
            ' Any error already in errTable, including one from the lookup, makes the answer False
            ' even if an item came back.
            If MIShowErrors.CheckForErrors(errTable) Then
                bRetVal = False
            Else
                If Not pItem Is Nothing Then
                    bRetVal = True
                Else
                    ' Fills the sptItemNotFound message with salesItem then sbmItem, logs it and
                    ' shows it at once.
                    Dim sMsg As String = IxviLor.ClientGlobals.MIUtils.MessageReplace(rmLocal, "sptItemNotFound", New String() {salesItem, sbmItem})
                    InsertErrRow(errTable, 3, "", sMsg)
                    MIShowErrors.CheckForErrors(errTable)
                    bRetVal = False
                End If
            End If
        End If
        Return bRetVal
    End Function
    ''' <summary>
    ''' Exports vendors with a filter whose range start and end are both the name, loads the XML
    ''' file and treats any PAW_Vendor element as a match. A name longer than 20 characters is cut
    ''' first, so only its first 20 characters are compared. Any exception logs an error and returns
    ''' False, which callers cannot tell from a missing vendor without checking errTable.
    ''' </summary>
    Public Overrides Function CheckVendorExists(ByVal vendorName As String) As Boolean
        Dim xmlfile As String = getTempFileName()
        Try
            Dim expExporter As Object = CreateExporter(0)
            vendorName = Truncate(vendorName, 20)
            With expExporter
                .ClearExportFieldList()
                .AddToExportFieldList(0)
                .AddToExportFieldList(1)
                .SetFilterValue(0, 0, vendorName, vendorName)
                .SetFileType(1)
                .SetFilename(xmlfile)
                .Export()
            End With
            Dim doc As New System.Xml.XmlDocument()
            doc.Load(xmlfile)
            If doc.GetElementsByTagName("PAW_Vendor").Count > 0 Then
                CheckVendorExists = True
            Else
                CheckVendorExists = False
            End If
        Catch ex As Exception
            InsertErrRow(errTable, 0, "", rmLocal.GetString("sptErrPrefix") & ex.Message, 0, "", "", False)
            CheckVendorExists = False
        Finally
            System.IO.File.Delete(xmlfile)
        End Try
    End Function
    ''' <summary>
    ''' Uses the same export-and-count approach as CheckVendorExists, through PeachtreeInstance.
    ''' Surrounding spaces are trimmed before the 20-character cut, so " J100 " is looked up as
    ''' "J100".
    ''' </summary>
    Friend Overrides Function CheckJobExists(ByVal jobId As String) As Boolean
        jobId = Truncate(Trim(jobId), 20)
        Dim xmlfile As String = getTempFileName()
        Try
            Dim expExporter As Object = PeachtreeInstance.CreateExporter(22)
            With expExporter
                .ClearExportFieldList()
                .AddToExportFieldList(0)
                .SetFilterValue(0, 0, jobId, jobId)
                .SetFileType(1)
                .SetFilename(xmlfile)
                .Export()
            End With
            Dim doc As New System.Xml.XmlDocument
            doc.Load(xmlfile)
            If doc.GetElementsByTagName("PAW_Job").Count > 0 Then
                CheckJobExists = True
            Else
                CheckJobExists = False
            End If
        Catch ex As Exception
            InsertErrRow(errTable, 0, "", rmLocal.GetString("sptErrPrefix") & ex.Message, 0, "", "", False)
            CheckJobExists = False
        Finally
            System.IO.File.Delete(xmlfile)
        End Try
    End Function

    ''' <summary>
    ''' Looks up the account number as a range with equal start and end, and adds a second filter
    ''' requiring field 5 to be Yes, so an account that fails that filter is reported as missing.
    ''' The number is trimmed and cut to 20 characters, and a failure logs an error and returns
    ''' False.
    ''' </summary>
    Friend Overrides Function CheckAccountExists(ByVal accountNum As String, ByVal accountName As String) As Boolean
        accountNum = Truncate(Trim(accountNum), 20)
        Dim xmlfile As String = getTempFileName()
        Try
            Dim expExporter As Object = PeachtreeInstance.CreateExporter(14)
            With expExporter
                .ClearExportFieldList()
                .AddToExportFieldList(0)
                .AddToExportFieldList(1)
                .AddToExportFieldList(2)
                .AddToExportFieldList(3)

                .SetFilterValue(0, 0, accountNum, accountNum)
                .SetFilterValue(5, 1, "Yes", "Yes")
                .SetFileType(1)
                .SetFilename(xmlfile)
                .Export()
            End With
            Dim doc As New System.Xml.XmlDocument
            doc.Load(xmlfile)
            If doc.GetElementsByTagName("PAW_Account").Count > 0 Then
                CheckAccountExists = True
            Else
                CheckAccountExists = False
            End If
        Catch ex As Exception
            InsertErrRow(errTable, 0, "", rmLocal.GetString("sptErrPrefix") & ex.Message, 0, "", "", False)
            CheckAccountExists = False
        Finally
            System.IO.File.Delete(xmlfile)
        End Try
    End Function
    ''' <summary>
    ''' Creates a single ledger account only when CheckAccountExists returns False. That also
    ''' happens when the lookup itself failed, so an export error leads to an import attempt.
    ''' </summary>
    Protected Overrides Sub CreateAccount(ByVal acctNum As String, ByVal acctName As String, ByVal sbmAcctType As IxviLor.Globals.gGLAcctTypes)
        If CheckAccountExists(acctNum, acctName) = False Then
            Dim filename As String = getTempFileName()
            Dim impImporter As Object

            Dim bFirstLogon As Boolean = False
            If VerifyLogonCompany(bFirstLogon) = True Then
                ' The Using block closes the writer, which flushes the file, before the importer
                ' reads it.
                Using pawwriter As New Xml.XmlTextWriter(filename, Text.Encoding.UTF8)
                    With pawwriter
                        .WriteStartElement("PAW_Accounts")
                        .WriteAttributeString("xmlns:paw", "urn:schemas-peachtree-com/paw8.02-datatypes")
                        .WriteAttributeString("xmlns:xsi", "http://www.w3.org/2000/10/xmlschema-instance")
                        .WriteAttributeString("xmlns:xsd", "http://www.w3.org/2000/10/xmlschema-datatypes")
                        .WriteStartElement("PAW_Account")
                        .WriteAttributeString("xsi:type", "paw:account")
                        .WriteStartElement("ID")
                        .WriteAttributeString("xsi:type", "paw:id")
                        .WriteString(acctNum)
                        .WriteEndElement() 'ID
                        .WriteElementString("Description", acctName)
                        ' Type is filled from getPTAcctTypeWordsfromSBMID here, while
                        ' CreateAccounts fills the same element from getPTAcctTypeIDfromSBMID.
                        .WriteElementString("Type", (getPTAcctTypeWordsfromSBMID(sbmAcctType)).ToString)
                        .WriteElementString("isInactive", False)
                        .WriteEndElement() 'PAW_Account
                        .WriteEndElement() 'PAW_Accounts
                    End With
                End Using
                impImporter = CreateImporter(14)
                Try
                    With impImporter
                        .ClearImportFieldList()
                        .AddToImportFieldList(0)
                        .AddToImportFieldList(1)
                        .AddToImportFieldList(2)
                        .AddToImportFieldList(3)
                        .SetFileType(1)
                        .SetFilename(filename)
                        .Import()
                    End With
                Catch ex As Exception
                    ' Import failures are logged with a generic localized message, and the
                    ' exception text itself is not recorded.
                    InsertErrRow(errTable, 2, "", rmLocal.GetString("sptAnErrorOccurredCreatingGLAccount"), 5000, "", "", True)
                End Try
                If bFirstLogon = True Then
                    LogOff()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Creates, in one import file, every account the user selected in the grid whose issue is the
    ''' localized missing-account text, and returns the error table of the interface used. When
    ''' useXFC is given it replaces Me for logon and error state, and it must be an MISPTInterface
    ''' because the implicit conversion fails otherwise.
    ''' </summary>
    Public Overrides Function CreateAccounts(ByVal acctGrid As Infragistics.Win.UltraWinGrid.UltraGrid, ByRef useXFC As MIAccountingInterface) As DataTable
        Dim bMustLogOff As Boolean = False
        Dim pInterface As MISPTInterface
        If useXFC Is Nothing Then
            pInterface = Me
        Else
            pInterface = useXFC
        End If
        If Not pInterface.IsLoggedOn Then
            If Not pInterface.LogOn(False, False) Then
                Return pInterface.errTable
            End If
            ' Logs off at the end only when this call made the logon, leaving an existing session
            ' open.
            bMustLogOff = True
        End If
        If Not VerifyCompany(True) Then
            If bMustLogOff Then
                pInterface.LogOff(False)
            End If
            Return pInterface.errTable
        End If
        Dim impImporter As Object
        pInterface.ClearErrors()
        Dim sRowCount As Integer = 0
        Dim filename As String = getTempFileName()
        Using pawwriter As New Xml.XmlTextWriter(filename, Text.Encoding.UTF8)
            With pawwriter
                .WriteStartElement("PAW_Accounts")
                .WriteAttributeString("xmlns:paw", "urn:schemas-peachtree-com/paw8.02-datatypes")
                .WriteAttributeString("xmlns:xsi", "http://www.w3.org/2000/10/xmlschema-instance")
                .WriteAttributeString("xmlns:xsd", "http://www.w3.org/2000/10/xmlschema-datatypes")
                For Each selRow As Infragistics.Win.UltraWinGrid.UltraGridRow In acctGrid.Selected.Rows
                    ' Rows with any other issue are skipped and add nothing to the file.
                    If selRow.Cells("issue").Value = pInterface.rmLocal.GetString("accountMissing") Then
                        Dim sName As String = selRow.Cells("name").Value
                        ' For a colon path such as Assets:Cash:Petty, only the last part, Petty,
                        ' becomes the Description.
                        Dim sacct() As String = sName.Split(CChar(":"))
                        If sacct.Length > 1 Then
                            Dim parent(sacct.Length - 2) As String
                            For pathIdx As Integer = 0 To sacct.Length - 2
                                parent(pathIdx) = sacct(pathIdx)
                            Next
                            sName = sacct(sacct.Length - 1)
                        End If
                        Dim sAcctId As String = selRow.Cells("acctId").Value
                        .WriteStartElement("PAW_Account")
                        .WriteAttributeString("xsi:type", "paw:account")
                        .WriteStartElement("ID")
                        .WriteAttributeString("xsi:type", "paw:id")
                        .WriteString(sAcctId)
                        .WriteEndElement() 'ID
                        .WriteElementString("Description", sName)
                        .WriteElementString("Type", (getPTAcctTypeIDfromSBMID(selRow.Cells("type").Value)).ToString)
                        .WriteElementString("isInactive", False)
                        .WriteEndElement() 'PAW_Account
                        ' Counts the written accounts so the import below is skipped when no row
                        ' qualified.
                        sRowCount += 1
                    End If
                Next
                .WriteEndElement() 'PAW_Accounts
            End With
        End Using


        Try
            ' With zero accounts the file holds only an empty PAW_Accounts element, and no import
            ' runs.
            If sRowCount > 0 Then
                impImporter = CreateImporter(14)
                With impImporter
                    .ClearImportFieldList()
                    .AddToImportFieldList(0)
                    .AddToImportFieldList(1)
                    .AddToImportFieldList(2)
                    .AddToImportFieldList(3)
                    .SetFileType(1)
                    .SetFilename(filename)
                    .Import()
                End With
            End If
        Catch ex As Exception
            InsertErrRow(pInterface.errTable, 2, "", rmLocal.GetString("sptAnErrorOccurredCreatingGLAccount"), 5000, "", "", True)
        End Try
        If bMustLogOff Then
            pInterface.LogOff(False)
        End If
        Return pInterface.errTable
    End Function


End Class
