Imports ILoader.CommonFunctions
Imports System.Xml

Imports System.ServiceModel
Imports System.Text
Imports System.ServiceProcess

Imports NetConstants = IxviLor.NetSuite.Constants
Imports IxviLor.NetControls.clsGlobals
Imports System.Math
Imports Intacct.ia.au.utils.simpl
Imports System.Xml.Serialization
Imports System.Data.SqlClient

Partial Public Class MISPTInterface
    Inherits MIAccountingInterface

#Region "AP Bill Methods"
    ''' <summary>
    ''' Builds one purchase document from procTable in a temporary XML file and imports it only if
    ''' at least one line was written. credititems is ByRef and is only ever added to, so the caller
    ''' sees leftover credit lines added to whatever count it passed in.
    ''' </summary>
    Private Sub createPObillDetails(ByVal isCredit As Boolean, ByRef procTable As DataTable, ByVal vendorName As String, ByVal memo As String, _
                                    ByVal txnDate As Date, ByVal DueDate As Date, ByVal APacct As String, ByVal billRefId As String, ByVal terms As String, ByRef credititems As Integer, ByVal PONumber As String)
        Dim i As Integer = 0
        Dim debitTotal As Double = 0
        Dim debitRows As New ArrayList()
        Dim importer As Object
        Dim dr As DataRow
        Dim xmlFilename As String

        ' Splits rows by sign. A bill takes rows with a positive quantity or a positive rounded
        ' amount, and a credit takes the rest. Rows whose amount rounds to zero are dropped from
        ' both, even when they have a quantity.
        For Each dr In procTable.Rows
            If Math.Round(dr("amount"), glTotalDec) <> 0D Then
                If dr("qtyPOUnits") > 0 OrElse Math.Round(dr("amount"), glTotalDec) > 0 Then
                    ' A credit skips positive rows entirely, so they are neither written nor
                    ' counted.
                    If isCredit Then Continue For
                    debitRows.Add(dr)

                    ' Tax is included in the total, so the early-payment discount is worked on
                    ' tax-inclusive amounts.
                    debitTotal += dr("amount") + dr("taxAmount")
                Else
                    If isCredit Then
                        debitRows.Add(dr)
                        debitTotal += dr("amount") + dr("taxAmount")
                    Else
                        ' On a bill, a negative row is not written here but is counted for the
                        ' caller to post as a separate credit.
                        credititems += 1
                    End If
                End If
            End If
        Next
        'Creates the Xml filename.
        xmlFilename = getTempFileName()


        Dim writer As XmlTextWriter = New XmlTextWriter(xmlFilename, System.Text.Encoding.UTF8)

        ' Disposing the writer at End Using closes the file, so it is complete on disk before the
        ' importer reads it below.
        Using (writer)
            'Starts the document.
            writer.WriteStartElement("PAW_Purchases")
            writer.WriteAttributeString("xmlns:paw", "urn:schemas-peachtree-com/paw8.02-datatypes")
            writer.WriteAttributeString("xmlns:xsi", "http://www.w3.org/2000/10/XMLSchema-instance")
            writer.WriteAttributeString("xmlns:xsd", "http://www.w3.org/2000/10/XMLSchema-datatypes")

            writer.WriteStartElement("PAW_Purchase")
            writer.WriteAttributeString("xsi:type", "paw:purchase")
            writer.WriteStartElement("VendorID")
            writer.WriteAttributeString("xsi:type", "paw:ID")
            writer.WriteString(vendorName)
            writer.WriteEndElement()

            ' The invoice number is cut to 20 characters; longer reference ids lose their tail.
            writer.WriteElementString("Invoice_Number", Truncate(billRefId, 20))

            writer.WriteStartElement("Date")
            writer.WriteAttributeString("xsi:type", "paw:date")
            writer.WriteString(PeachtreeExportDate(txnDate))
            writer.WriteEndElement()

            ' The Boolean is converted to its text form, so the element reads False.
            writer.WriteElementString("WaitingOnBill", False)

            writer.WriteStartElement("Date_Due")
            writer.WriteAttributeString("xsi:type", "paw:date")
            writer.WriteString(PeachtreeExportDate(DueDate))
            writer.WriteEndElement()

            writer.WriteStartElement("AP_Account")
            writer.WriteAttributeString("xsi:type", "paw:id")
            writer.WriteString(APacct)
            writer.WriteEndElement()

            writer.WriteStartElement("Discount_Date")
            writer.WriteAttributeString("xsi:type", "paw:date")
            writer.WriteString(PeachtreeExportDate(DiscountDate))
            writer.WriteEndElement()

            ' For example, lines totalling 500 with DiscountRate 2 give a Discount_Amount of 10.
            ' For a credit the total is negative, so the discount is negative too.
            Dim discountAmount As Double = debitTotal * CDbl(DiscountRate) / 100
            writer.WriteElementString("Discount_Amount", discountAmount)

            writer.WriteElementString("DisplayedTerms", terms)
            writer.WriteElementString("Note", memo)
            writer.WriteElementString("CreditMemoType", isCredit)

            ' The count comes from the rows kept in the first pass, so it matches the number of
            ' PurchaseLine elements written below.
            writer.WriteElementString("Number_of_Distributions", debitRows.Count)

            writer.WriteStartElement("PurchaseLines")

            Dim qty As Double
            Dim amt As Double
            Dim txt As String
            Dim creditTxt As String
            Dim creditAmt As Double
            For Each dr In debitRows
                qty = Math.Round(dr("qtyPOUnits"), glQtyDec)
                ' A quantity that rounds to zero, such as a charge-only line, is written as 1 on a
                ' bill and -1 on a credit, so its sign follows the document type.
                If qty = 0 Then
                    If Not isCredit Then qty = 1 Else qty = -1
                End If

                If Not isCredit Then
                    If qty > 0 OrElse Math.Round(dr("amount"), glTotalDec) > 0 Then
                        ' Distribution numbers start at 1 and rise only for lines actually
                        ' written.
                        i += 1

                        txt = "PO No. " & PONumber & " Line " & dr("poLine") & " for " & dr("qtyPOUnits") & " " & dr("uOfM") & " " & dr("itemId") & " (" & dr("descr") & ")"
                        If Not IsDBNull(dr("comment")) AndAlso dr("comment").Trim.Length > 0 Then
                            txt &= " " & dr("comment")
                        End If
                        writer.WriteStartElement("PurchaseLine")
                        writer.WriteElementString("DistributionNumber", i.ToString())

                        writer.WriteElementString("Quantity", qty)

                        writer.WriteStartElement("GL_Account")
                        writer.WriteAttributeString("xsi:type", "paw:id")
                        writer.WriteString(CStr(dr("acctID")))
                        writer.WriteEndElement()


                        ' Each line amount adds tax in the same way as debitTotal, so the lines
                        ' add up to the total the discount was worked from.
                        amt = dr("amount") + dr("taxAmount")
                        writer.WriteElementString("Amount", amt)

                        ' Descriptions are cut to 140 characters after the comment has been
                        ' appended, so a long comment is the first part lost.
                        txt = MIAccountingInterface.Truncate(txt, 140)
                        writer.WriteElementString("Description", txt)

                        writer.WriteEndElement()
                    ElseIf dr("qtyPOUnits") < 0 OrElse Math.Round(dr("amount"), glTotalDec) < 0 Then
                        credititems += 1
                    End If
                Else
                    'Qty sign logic for credit bills in Peachtree
                    If qty < 0 OrElse Math.Round(dr("amount"), glTotalDec) < 0 Then
                        i += 1
                        writer.WriteStartElement("PurchaseLine")
                        writer.WriteElementString("DistributionNumber", i.ToString())

                        writer.WriteElementString("Quantity", qty)

                        ' The quantity in the description is made positive so the text reads the
                        ' same as on a bill, while the Quantity element stays negative.
                        creditTxt = "PO No. " & PONumber & " Line " & dr("poLine") & " for " & Math.Abs(dr("qtyPOUnits")) & " " & dr("uOfM") & " " & dr("itemId") & " (" & dr("descr") & ")"
                        If Not IsDBNull(dr("comment")) AndAlso dr("comment").Trim.Length > 0 Then
                            creditTxt &= " " & dr("comment")
                        End If
                        creditTxt = MIAccountingInterface.Truncate(creditTxt, 140)

                        writer.WriteStartElement("GL_Account")
                        writer.WriteAttributeString("xsi:type", "paw:id")
                        writer.WriteString(CStr(dr("acctID")))
                        writer.WriteEndElement()

                        creditAmt = dr("amount") + dr("taxAmount")
                        writer.WriteElementString("Amount", creditAmt)
                        writer.WriteElementString("Description", creditTxt)

                        writer.WriteEndElement()
                    End If
                End If
            Next
            ' These three closes end PurchaseLines, PAW_Purchase and PAW_Purchases, in that order.
            writer.WriteEndElement()

            writer.WriteEndElement()
            writer.WriteEndElement()
        End Using
        ' When no line was written, the file is created but nothing is imported.
        If i > 0 Then
            Try
                ' Late-bound call: a missing or failed instance is caught below rather than
                ' raising a compile-time error.
                importer = PeachtreeInstance.CreateImporter(1)
                importer.ClearImportFieldList()
                With importer
                    .AddToImportFieldList(3)  'pawPurchases_BillsPurchases Vendor ID
                    .AddToImportFieldList(15) 'Invoice Number
                    .AddToImportFieldList(16) 'Date 
                    .AddToImportFieldList(17)  'Waiting on Bill
                    .AddToImportFieldList(40) ' due date
                    .AddToImportFieldList(25) ' AP account
                    .AddToImportFieldList(21) 'Discount date
                    .AddToImportFieldList(2) 'Discount account
                    .AddToImportFieldList(0) 'Amount
                    .AddToImportFieldList(34) 'tbx_1099 box
                    .AddToImportFieldList(32)  'vbx_1099_Form
                    .AddToImportFieldList(31) 'Terms
                    .AddToImportFieldList(29)  'note
                    .SetFileType(1)
                    .SetFilename(xmlFilename)
                    .Import()
                End With

            Catch ex As Exception
                ' An import failure is recorded in errTable with a localized prefix and is not
                ' rethrown, so the caller carries on with its other work.
                InsertErrRow(errTable, 0, "", rmLocal.GetString("sptErrPrefix") + ex.Message, 0, "", "", False)
            End Try
        End If
        System.IO.File.Delete(xmlFilename)

    End Sub
#End Region

End Class
