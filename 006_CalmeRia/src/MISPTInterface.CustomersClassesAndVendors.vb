Imports IxviLor.Client.MISourceComponent
Imports IxviLor.Client
Imports System.Xml
Imports System.Text
Imports System.Windows.Forms

Partial Public Class MISPTInterface
    Inherits MIAccountingInterface

    ''' <summary>
    ''' void returns whether a given customer has already been 
    ''' saved in the client company as an accounting customer
    ''' </summary>
    ''' <param name="customerName">accounting customer name to check</param>
    ''' <returns>true when exists, false when not</returns>
    ''' <remarks>
    ''' The customer id must have already been set either
    ''' through a call to SetCustomerID, or by a saved customer 
    ''' association between the mi accounting company and an
    ''' accounting company in ApplyCustomerAssociations
    ''' </remarks>
    Public Overrides Function CheckCustomerExists(ByVal customerName As String) As Boolean
        ' Passed to VerifyLogonCompany, but only that method's Boolean return gates the export.
        ' When it returns False, control skips the whole block and falls through to the final
        ' Return False.
        Dim verified As Boolean = False
        If Me.VerifyLogonCompany(verified) Then
            Dim xmlFileName As String
            Dim exporter '  IPTExporter 
            ' Starts at zero and is handed to GetSafeTempFileName when the export file name is
            ' built.
            Dim i As Integer = 0

            'build the name of a built-in api temp file for the export
            xmlFileName = IxviLor.ClientGlobals.MIUtils.GetSafeTempFileName(i)

            'instantiate an exporter for customers
            exporter = Me.PeachtreeInstance.CreateExporter(4)

            ' One Try covers the export, the file load and the lookup, so a failure in any of them
            ' takes the error path and ends in False rather than throwing to the caller.
            Try
                ' The field list is cleared before the two fields are added, so only those fields
                ' are exported. The filters then restrict the rows to those passing both the
                ' Active filter and the customerName filter.
                With exporter
                    .ClearExportFieldList()
                    .AddToExportFieldList(1)
                    .AddToExportFieldList(0)
                    .SetFileType(1)
                    .SetFilename(xmlFileName)
                    .SetFilterValue(3, 1, "Active", "Active")
                    .SetFilterValue(0, 0, customerName, customerName)
                    .SetSortField(0)
                    .Export()
                End With

                'check to see if the customer id is present in the xml file
                Dim xmlDoc As New XmlDocument
                ' Reads back the file the exporter has just written. If Export produced no
                ' readable file, Load throws and the Catch below runs.
                xmlDoc.Load(xmlFileName)

                ' Any PAW_Customer element counts, whatever it holds. For example, one exported
                ' row gives a Count of 1 and True, and an export with no rows gives 0 and False.
                If (xmlDoc.GetElementsByTagName("PAW_Customer").Count > 0) Then
                    Return True
                Else
                    Return False
                End If

            Catch ex As Exception
                ' The message gets the localized sptErrPrefix prefix so its source is identifiable
                ' among other rows in errTable.
                InsertErrRow(Me.errTable, 0, "", rmLocal.GetString("sptErrPrefix") & ex.Message, 0, "", "", False)
                ' Unlike the create methods below, which only add an error row and return, this
                ' method also hands errTable to MIShowErrors.CheckForErrors straight away.
                IxviLor.ClientGlobals.MIShowErrors.CheckForErrors(Me.errTable, "", True, False, "")
                ' Leaving the Try through the label lets the error path share the same False
                ' return as a failed logon check.
                GoTo abortClass
            Finally
                System.IO.File.Delete(xmlFileName)
            End Try

        End If

' Reached both when VerifyLogonCompany returns False and after an exception has been reported.
abortClass:
        Return False

    End Function


    ''' <summary>
    ''' Builds a class name from a job. A Nothing or DBNull id gives "". The id alone is returned
    ''' when the SPTJobIdOnly option is "1" or the job name is blank. Otherwise "id name" is
    ''' cleaned, stripped of characters and cut to 20. The id-only returns skip both the stripping
    ''' and the truncation.
    ''' </summary>
    Public Overrides Function ClassNameFromJob(ByVal jobId As Object, ByVal jobName As Object) As String
        Dim tempName As String = ""

        If jobId Is Nothing OrElse IsDBNull(jobId) Then
            Return tempName
        Else
            ' CStr also turns a numeric id such as 1001 into "1001".
            tempName = CStr(jobId)
        End If

        ' Only the exact string "1" selects id-only names; any other option value, including
        ' empty, goes on to append the job name.
        If IxviLor.ClientGlobals.MIConfigManager.GetOptionXML("SPTJobIdOnly") = "1" Then
            Return tempName
        End If

        ' A name of only spaces counts as blank, so "1001" with "   " returns just "1001" with no
        ' trailing space.
        If jobName Is Nothing OrElse IsDBNull(jobName) OrElse CStr(jobName).Trim.Length = 0 Then
            Return tempName
        End If

        'append the job name
        tempName = IxviLor.ClientGlobals.MIUtils.CleanPKString(CStr(jobId & " " & jobName), True, False, True)
        'strip unwanted characters in class
        'remove commas. also remove asterisks...for Sage CRE, 
        'because it thinks that's a filter wildcard!
        tempName = tempName.Replace(",", "")
        ' Asterisks and, on the next line, plus signs are removed after cleaning. For example, if
        ' cleaning yields "1001 Pump, A+" the replacements give "1001 Pump A".
        tempName = tempName.Replace("*", "")
        tempName = tempName.Replace("+", "")

        ' Truncation comes after stripping, so removed characters don't use up the limit. The 20
        ' also matches the ID limit in CreateClass, so a name built here passes through that
        ' truncation unchanged.
        Return Me.Truncate(tempName, 20)

    End Function

    ''' <summary>
    ''' Writes a one-job XML file and then imports it. Only an importer exception yields False. An
    ''' exception while writing the file is not caught here and reaches the caller.
    ''' </summary>
    Protected Overrides Function CreateClass(ByVal className As String) As Boolean

        Dim tmpFileName As String

        ' A fresh temp file per call keeps one import from reading another's data.
        tmpFileName = Me.getTempFileName()

        'Write to an XML file in readiness for the SPT Importer

        Using writer As New XmlTextWriter(tmpFileName, Encoding.UTF8)
            ' The namespace declarations are written as ordinary attributes so that the paw and
            ' xsi prefixes used in the xsi:type attributes below are declared in the file.
            writer.WriteStartElement("PAW_Jobs")
            writer.WriteAttributeString("xmlns:paw", "urn:schemas-peachtree-com/paw8.02-datatypes")
            writer.WriteAttributeString("xmlns:xsi", "http://www.w3.org/2000/10/XMLSchema-instance")
            writer.WriteAttributeString("xmlns:xsd", "http://www.w3.org/2000/10/XMLSchema-datatypes")
            writer.WriteStartElement("PAW_Job")
            writer.WriteAttributeString("xsi:type", "paw:job")
            writer.WriteStartElement("ID")
            writer.WriteAttributeString("xsi:type", "paw:ID")
            ' The ID and the Description use different limits. A 25-character className gives a
            ' 20-character ID but keeps all 25 characters in Description.
            writer.WriteString(Me.Truncate(className, 20))
            writer.WriteEndElement()
            writer.WriteElementString("Description", Me.Truncate(className, 30))
            ' Every job created here is written as active.
            writer.WriteElementString("isInactive", "FALSE")
            writer.WriteEndElement()
            ' Closing the root ends the document. End Using then closes the file, which must
            ' happen before the importer reads it below.
            writer.WriteEndElement()
        End Using

        ' Late-bound like PeachtreeInstance, so its methods are resolved only at run time.
        Dim importer '  IPTImporter 
        Try
            'create an importer for the jobs
            importer = Me.PeachtreeInstance.CreateImporter(22)
            ' The field list is reset and rebuilt, and the file type and name are set before
            ' Import, which reads the file written above.
            With importer
                .ClearImportFieldList()
                .AddToImportFieldList(0)
                .AddToImportFieldList(1)
                .SetFileType(1)
                .SetFilename(tmpFileName)
                .Import()
            End With
        Catch ex As Exception
            ' The error is only added to errTable, not displayed. The caller sees False and
            ' decides how to report it.
            InsertErrRow(Me.errTable, 0, "", rmLocal.GetString("sptErrPrefix") & ex.Message, 0, "", "", False)
            Return False
        Finally
            System.IO.File.Delete(tmpFileName)
        End Try
        Return True

    End Function
    ''' <summary>
    ''' Returns True both when the vendor already exists, in which case nothing is imported, and
    ''' when the import succeeds. Only an importer exception gives False.
    ''' </summary>
    Protected Overrides Function CreateVendor(ByVal vendorName As String) As Boolean
        Dim tmpFileName As String

        'quick check to make sure the vendor doesn't yet exist in accounting...
        If Not Me.CheckVendorExists(vendorName) Then

            ' The file is written only after the existence check, so an existing vendor never
            ' produces a temp file.
            tmpFileName = Me.getTempFileName()

            'Write to an XML file in readiness for the SPT Importer

            Using writer As New XmlTextWriter(tmpFileName, Encoding.UTF8)
                writer.WriteStartElement("PAW_Vendors")
                writer.WriteAttributeString("xmlns:paw", "urn:schemas-peachtree-com/paw8.02-datatypes")
                writer.WriteAttributeString("xmlns:xsi", "http://www.w3.org/2000/10/XMLSchema-instance")
                writer.WriteAttributeString("xmlns:xsd", "http://www.w3.org/2000/10/XMLSchema-datatypes")
                writer.WriteStartElement("PAW_Vendor")
                writer.WriteAttributeString("xsi:type", "paw:vendor")
                writer.WriteStartElement("ID")
                writer.WriteAttributeString("xsi:type", "paw:ID")
                writer.WriteString(Me.Truncate(vendorName, 20))
                writer.WriteEndElement()
                ' The Name keeps up to 39 characters but the ID only 20. Two names that share
                ' their first 20 characters therefore produce the same ID.
                writer.WriteElementString("Name", Me.Truncate(vendorName, 39))
                writer.WriteEndElement()
                writer.WriteEndElement()
            End Using

            Dim importer '  IPTImporter 
            Try
                'create an importer for the vendors
                importer = Me.PeachtreeInstance.CreateImporter(0)
                ' Same import sequence as CreateClass, but using the importer created just above.
                With importer
                    .ClearImportFieldList()
                    .AddToImportFieldList(0)
                    .AddToImportFieldList(1)
                    .SetFileType(1)
                    .SetFilename(tmpFileName)
                    .Import()
                End With
            Catch ex As Exception
                InsertErrRow(Me.errTable, 0, "", rmLocal.GetString("sptErrPrefix") & ex.Message, 0, "", "", False)
                Return False
            Finally
                System.IO.File.Delete(tmpFileName)
            End Try
            Return True
        Else
            ' An existing vendor is treated as success, so callers can call this repeatedly for
            ' the same name.
            Return True
        End If

    End Function

    ''' <summary>
    ''' Creates a vendor from one supplier row, with its ID, name, contact, remit-to address, phone,
    ''' fax and e-mail. As a Sub it reports nothing back. A missing supplier returns silently, and
    ''' an import failure is only logged to errTable.
    ''' </summary>
    Public Overrides Sub CreateVendorFromSupplier(ByVal suplId As String)

        ' The check uses the suplId as passed in, before the distId rule below may replace it with
        ' the supplier name.
        If CheckVendorExists(suplId) = True Then Return

        ' An empty default expense account only shows a message. Creation still goes ahead
        ' afterwards.
        If getVendorDefaultExpenseAccountfromSPT() = "" Then
            MessageBox.Show(IxviLor.ClientGlobals.MIUtils.MessageReplace(rmLocal, "SBMVendorExpenseAccountMissing", New String() {suplId}), "", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If

        'pick up the supplier Name
        Dim suplRow As DataRow
        ' The row is read inside the Using but used after End Using, once the component has been
        ' disposed.
        Using suplComp As New MISourceComponent()
            Dim suplStruct As New MyStructureClass
            With suplStruct
                .TableName = "MISUPL"
                .IsReadOnly = True
                ' At most one supplier row is needed, so one row per page is enough.
                .PageSize = 1
                .ImplicitList = ""
                ' Single quotes are doubled and Nothing becomes "". For example, O'Neil becomes
                ' suplId = 'O''Neil'.
                .TableFilter = String.Format("suplId = '{0}'", If(suplId, "").Replace("'", "''"))
            End With
            suplComp.ListCollection.Add(suplStruct)
            suplComp.CreateDataSet(False, False)
            ' With no matching supplier the method ends before any file is written or any import
            ' is attempted.
            If suplComp.DS.Tables("MISUPL").Rows.Count = 0 Then
                Return
            End If
            suplRow = suplComp.DS.Tables("MISUPL").Rows(0)
        End Using

        ' Only a distId equal to "1" makes the supplier name the vendor ID. A DBNull or any other
        ' value keeps suplId.
        If Not IsDBNull(suplRow("distId")) Then
            If suplRow("distId") = "1" Then
                suplId = CStr(suplRow("name"))
                If CheckVendorExists(suplId) = True Then Return
            End If
        End If

        ' The name is taken from the row whichever ID was chosen above.
        Dim vendorName As String = CStr(suplRow("name"))

        Dim tmpFileName As String = Me.getTempFileName()

        Using writer As New XmlTextWriter(tmpFileName, Encoding.UTF8)
            With writer
                .WriteStartElement("PAW_Vendors")
                .WriteAttributeString("xmlns:paw", "urn:schemas-peachtree-com/paw8.02-datatypes")
                .WriteAttributeString("xmlns:xsi", "http://www.w3.org/2000/10/XMLSchema-instance")
                .WriteAttributeString("xmlns:xsd", "http://www.w3.org/2000/10/XMLSchema-datatypes")
                .WriteStartElement("PAW_Vendor")
                .WriteAttributeString("xsi:type", "paw:vendor")
                .WriteStartElement("ID")
                .WriteAttributeString("xsi:type", "paw:ID")
                .WriteString(Me.Truncate(suplId, 20))
                .WriteEndElement() 'ID

                'For SPT vendor Name and supplier company Name are the same...

                .WriteElementString("Name", Me.Truncate(vendorName, 39))

                'Put all address values in an SPT RemitToAddress element
                If suplRow("contact").ToString.Length > 0 Then .WriteElementString("ContactName", Me.Truncate(CStr(suplRow("contact")), 20))

                ' The six tested fields leave out adr3 and adr4. A supplier whose only address
                ' data is in adr3 or adr4 gets no RemitToAddress element.
                If suplRow("adr1").ToString.Length > 0 OrElse _
                    suplRow("adr2").ToString.Length > 0 OrElse _
                    suplRow("city").ToString.Length > 0 OrElse _
                    suplRow("state").ToString.Length > 0 OrElse _
                    suplRow("zip").ToString.Length > 0 OrElse _
                    suplRow("country").ToString.Length > 0 Then

                    .WriteStartElement("RemitToAddress")
                    ' The first non-empty line of adr1 to adr4 becomes Line1. With adr1 present,
                    ' adr4 is never written, and adr3 is written only when it can join adr2.
                    If suplRow("adr1").ToString.Length > 0 Then
                        .WriteElementString("Line1", Me.Truncate(CStr(suplRow("adr1")), 30))
                        If suplRow("adr2").ToString.Length > 0 Then
                            ' Joining with a space, a 28-character adr2 gives 29 characters, so at
                            ' least one character of adr3 survives the 30-character cut. For
                            ' example, "Suite 5" and "Bldg B" give "Suite 5 Bldg B".
                            If suplRow("adr2").ToString.Length < 29 AndAlso _
                                suplRow("adr3").ToString.Length > 0 Then
                                .WriteElementString("Line2", Me.Truncate(CStr(suplRow("adr2") & " " & suplRow("adr3")), 30))
                            Else
                                .WriteElementString("Line2", Me.Truncate(CStr(suplRow("adr2")), 30))
                            End If
                        End If
                    ElseIf suplRow("adr2").ToString.Length > 0 Then
                        .WriteElementString("Line1", Me.Truncate(CStr(suplRow("adr2")), 30))
                        If suplRow("adr3").ToString.Length > 0 Then
                            .WriteElementString("Line2", Me.Truncate(CStr(suplRow("adr3")), 30))
                        ElseIf suplRow("adr4").ToString.Length > 0 Then
                            .WriteElementString("Line2", Me.Truncate(CStr(suplRow("adr4")), 30))
                        End If
                    ElseIf suplRow("adr3").ToString.Length > 0 Then
                        .WriteElementString("Line1", Me.Truncate(CStr(suplRow("adr3")), 30))
                    ElseIf suplRow("adr4").ToString.Length > 0 Then
                        .WriteElementString("Line1", Me.Truncate(CStr(suplRow("adr4")), 30))
                    End If

                    ' The state is converted even when it is empty, but it is written only when
                    ' non-empty. Unlike the other fields, the result is not truncated here.
                    Dim sptStateAbbrev As String = Me.getStateAbbrev(suplRow("state").ToString)

                    ' City, Zip and Country keep at most 20, 10 and 15 characters.
                    If suplRow("city").ToString.Length > 0 Then .WriteElementString("City", Me.Truncate(CStr(suplRow("city")), 20))
                    If suplRow("state").ToString.Length > 0 Then .WriteElementString("State", sptStateAbbrev)
                    If suplRow("zip").ToString.Length > 0 Then .WriteElementString("Zip", Me.Truncate(CStr(suplRow("zip")), 10))
                    If suplRow("country").ToString.Length > 0 Then .WriteElementString("Country", Me.Truncate(CStr(suplRow("country")), 15))
                    ' Closes RemitToAddress, which was opened only when some address data exists.
                    .WriteEndElement()
                End If

                ' The single number is wrapped in a PhoneNumbers element, as the PhoneNumber
                ' element is written inside it.
                If suplRow("phone").ToString.Length > 0 Then
                    .WriteStartElement("PhoneNumbers")
                    'MI considers this the primary number -- SPT calls it business
                    .WriteStartElement("PhoneNumber")
                    .WriteAttributeString("Key", "1")
                    .WriteString(Me.Truncate(CStr(suplRow("phone")), 20))
                    .WriteEndElement()
                    .WriteEndElement()
                End If

                If suplRow("fax").ToString.Length > 0 Then
                    ' Fax is cut to 20 characters and e-mail below to 50.
                    .WriteElementString("FaxNumber", Me.Truncate(CStr(suplRow("fax")), 20))
                End If

                If suplRow("email1").ToString.Length > 0 Then
                    .WriteElementString("EMail_Address", Me.Truncate(CStr(suplRow("email1")), 50))
                End If


                'end of this vendor
                .WriteEndElement()

                'end of file
                .WriteEndElement()
            End With
        End Using

        ' Twelve import fields are listed here, against two in CreateVendor, because this file
        ' carries address, phone, fax and e-mail elements as well.
        Dim importer '  IPTImporter 
        Try
            'create an importer for the vendors
            importer = Me.PeachtreeInstance.CreateImporter(0)
            With importer
                .ClearImportFieldList()
                .AddToImportFieldList(0)
                .AddToImportFieldList(1)
                .AddToImportFieldList(4)
                .AddToImportFieldList(5)
                .AddToImportFieldList(6)
                .AddToImportFieldList(7)
                .AddToImportFieldList(8)
                .AddToImportFieldList(9)
                .AddToImportFieldList(3)
                .AddToImportFieldList(12)
                .AddToImportFieldList(14)
                .AddToImportFieldList(123)
                .SetFileType(1)
                .SetFilename(tmpFileName)
                .Import()
            End With
        Catch ex As Exception
            ' Only logged. The Sub still returns normally, so the caller can't tell a failed
            ' import from a successful one.
            InsertErrRow(Me.errTable, 0, "", rmLocal.GetString("sptErrPrefix") & ex.Message, 0, "", "", False)
        End Try
        System.IO.File.Delete(tmpFileName)

    End Sub


    ''' <summary>
    ''' Kept as an override so callers go through this class.
    ''' </summary>
    Public Overrides Function GetInvoiceDueDate(ByVal vendorName As String _
                                                , ByVal txnDate As Date _
                                                , ByRef termsDesc As String) As Date
        ' Passes all three arguments straight to ComputeInvoiceDueDate and returns its date
        ' unchanged.
        Return ComputeInvoiceDueDate(vendorName, txnDate, termsDesc)
    End Function

End Class
