Imports Interop.PeachtreeAccounting
Imports System.Data.SqlClient
Imports MIStringUtil
Imports MIStringResources
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win
Imports System.Net.Mail
Imports System.Xml
Imports System.Text
Imports System.Security.Cryptography
Imports IxviLor.ClientGlobals.clsServerInfo
Imports System.ServiceModel


Partial Public Class MISPTInterface
	Inherits MIAccountingInterface

#Region " Reading from Accounting App"


#Region " Read SO List"
	''' <summary>
	''' Builds demand rows in soTable from a quote export. For each PAW_Invoice node it reads
	''' the header fields and sums the scaled line quantities per manufacturing item. It writes
	''' one row per item, and ReadSOInfo_processSIXML later matches those rows on salesId and on
	''' the soId prefix.
	''' </summary>
	Private Sub ReadSOInfo_processSQXML(ByVal filename As String, ByRef soTable As DataTable, ByRef frm As MIConnectStatus, ByVal qScale As Decimal, ByVal dateOffset As Integer, ByVal offsetUnits As String, ByVal fromDate As Date, ByVal toDate As Date, Optional ByVal includeClosed As Boolean = False, Optional ByVal itemFilter As String = Nothing, Optional ByVal locId As String = Nothing)
		Dim XDoc As XmlDocument = New XmlDocument
		Dim XNodeList As XmlNodeList
		Dim XNode As XmlNode
		Dim detailNodes As XmlNodeList
		Dim detailNode As XmlNode
		Dim hasDetails As Boolean
		Dim statusParams(0) As String
		Dim progress As Double
		Dim totalNodes As Integer
		Dim loopCounter As Integer
		Dim soHash As Hashtable
		Dim salesHash As Hashtable

		' Structure class to store the search values
		' Placing this here because the structure class is needed in the next using block
		Dim sc As IxviLor.Client.MISourceComponent.MyStructureClass

		' The source component looks up MIITEM records by sales code. It is created once and
		' reused for every quote line, and disposed when reading ends.
		Using sc2 As New IxviLor.Client.MISourceComponent.MISourceComponent
			' Structure class to store the search values
			sc = New IxviLor.Client.MISourceComponent.MyStructureClass
			With sc
				.TableName = "MIITEM"
				.IsReadOnly = True
				' Only Rows(0) of each search result is read below, so when a sales code
				' matches several items the first match supplies the itemId.
				.PageSize = 1
				.ImplicitList = ""
			End With
			sc2.ListCollection.Add(sc) ' Add the sc to the list
			sc2.CreateDataSet(False, False) ' Create the dataset

			Try

				' If the file fails to load or parse, one error row naming the file is logged
				' and the method returns without touching soTable.
				XDoc.Load(filename)
				' get the SaleOrder Node
				XNodeList = XDoc.GetElementsByTagName("PAW_Invoice")
			Catch ex As Exception
				Dim errStr As String
				errStr = rmLocal.GetString("sptErrPrefix") & ex.Message & ControlChars.NewLine & ControlChars.NewLine & _
						"Filename: " & filename
				InsertErrRow(errTable, 0, "", errStr)
				Return
			End Try

			' The node count is the denominator for the progress percentage, so an empty
			' export adds nothing and never divides by zero.
			totalNodes = XNodeList.Count
			loopCounter = 0

			Try
				For Each XNode In XNodeList
					hasDetails = False
					Dim soId As String = ""
					Dim orderId As String = ""
					Dim allClosed As Boolean = False
					Dim customer As String = ""
					Dim shipBy As String = ""
					Dim dateString2 As String = ""
					Dim ordDate As Date
					Dim goodThru As String = ""

					' Both tables are rebuilt for each quote, so totals never carry over from
					' one quote to the next. soHash maps itemId to summed quantity, and
					' salesHash keeps the sales code first seen for that item.
					soHash = New Hashtable
					salesHash = New Hashtable
					For ctr As Integer = 0 To XNode.ChildNodes.Count - 1
						Select Case XNode.ChildNodes(ctr).Name
							Case Is = "Date"
								dateString2 = XNode.ChildNodes(ctr).InnerText
							Case Is = "Quote_Good_Thru_Date"
								goodThru = XNode.ChildNodes(ctr).InnerText
							Case Is = "Transaction_Number"
								orderId = XNode.ChildNodes(ctr).InnerText
							Case Is = "Quote_Number"
								soId = XNode.ChildNodes(ctr).InnerText
							Case Is = "SalesLines"
								detailNodes = XNode.ChildNodes(ctr).ChildNodes
								hasDetails = True
							Case Is = "Closed"
								Try
									' A Closed value that CBool cannot convert counts as open,
									' so a malformed flag keeps the quote's lines eligible.
									allClosed = CBool(XNode.ChildNodes(ctr).InnerText)
								Catch ex As Exception
									allClosed = False
								End Try

							Case Is = "Ship_By"
								shipBy = XNode.ChildNodes(ctr).InnerText
							Case Is = "Customer_ID"
								customer = XNode.ChildNodes(ctr).InnerText
						End Select
					Next

					' Progress is computed before the counter is incremented, so the first
					' quote reports 0 percent. With 4 quotes the values are 0, 25, 50 and 75.
					progress = (loopCounter / totalNodes) * 100
					statusParams(0) = soId
					frm.UpdateStatus(IxviLor.ClientGlobals.MIUtils.MessageReplace(rmLocal, "readingSOsstatus", statusParams), CInt(progress))
					loopCounter += 1

					' The good-thru date is used when present, with the quote Date as
					' fallback. Quotes with neither date, or with a date ConvertPeachtreeDate
					' rejects, are skipped without logging.
					If goodThru Is Nothing OrElse IsDBNull(goodThru) OrElse goodThru = "" Then
						If dateString2 Is Nothing OrElse IsDBNull(dateString2) OrElse dateString2 = "" Then
							Continue For
						Else
							goodThru = dateString2
						End If
					End If

					Try
						ordDate = ConvertPeachtreeDate(goodThru)
					Catch ex As Exception
						Continue For
					End Try


					' Only quotes whose good-thru date has not yet passed produce demand.
					If ordDate >= Now Then
						If ordDate >= fromDate AndAlso ordDate <= toDate Then
							If hasDetails Then
								' get all the sales items
								For Each detailNode In detailNodes
									Dim itemId As String = ""
									Dim qOrd As Double = 0

									For ctr1 As Integer = 0 To detailNode.ChildNodes.Count - 1
										Select Case detailNode.ChildNodes(ctr1).Name
											Case Is = "Item_ID"
												itemId = detailNode.ChildNodes(ctr1).InnerText
											Case Is = "Quantity"
												' A non-numeric Quantity throws here. The outer
												' handler catches it, logs one error, and ends the
												' read, keeping the rows added so far.
												qOrd = CDbl(detailNode.ChildNodes(ctr1).InnerText)
										End Select
									Next
									' Lines with zero or negative quantity are ignored. Closed
									' quotes count only when includeClosed is set.
									If qOrd > 0 Then
										If includeClosed OrElse Not allClosed Then
											Dim salesString As String = itemId

											' Have to find the item in the item table using the sales item code
											Dim wc As String = "MIITEM.sales = '" & salesString.Replace("'", "''") & "'"
											If itemFilter IsNot Nothing Then
												wc &= " AND (" & itemFilter & ")"
											End If
											Call sc2.FindByRecSearch("MIITEM", wc, , , , , , True, False)
											If sc2.DS.Tables("MIITEM").Rows.Count > 0 Then
												Dim tmpItem As String = CStr(sc2.DS.Tables("MIITEM").Rows(0).Item("itemId"))
												' For example, quantities 3 and 2 for the same item
												' with qScale 1.5 give 4.5 and 3, which sum to 7.5
												' in soHash.
												Dim tmpqty As Double = qOrd * Convert.ToDouble(qScale)
												If soHash.ContainsKey(tmpItem) Then
													soHash(tmpItem) += tmpqty
												Else
													soHash.Add(tmpItem, tmpqty)
													salesHash.Add(tmpItem, sc2.DS.Tables("MIITEM").Rows(0).Item("sales"))
												End If
											End If
										End If
									End If
								Next
								' Enter the data into the SO table
								For Each tmpStr As String In soHash.Keys
									Dim outRow As DataRow
									outRow = soTable.NewRow

									' The key is quote number, a pipe, then transaction
									' number, for example "Q100|T55". The invoice reader
									' matches on "Q100|%".
									outRow("soId") = soId & "|" & orderId
									outRow("customer") = customer
									outRow("soLine") = 0
									outRow("itemId") = tmpStr
									outRow("salesId") = salesHash(tmpStr)
									outRow("qOrd") = soHash(tmpStr)
									' The demand date is Ship_By when given, otherwise the
									' good-thru date. Either is shifted by dateOffset in
									' offsetUnits through OffsetDate.
									If shipBy <> "" Then
										outRow("ordDate") = IxviLor.ClientGlobals.MIUtils.OffsetDate(ConvertPeachtreeDate(shipBy), dateOffset, offsetUnits)
									Else
										outRow("ordDate") = IxviLor.ClientGlobals.MIUtils.OffsetDate(ConvertPeachtreeDate(goodThru), dateOffset, offsetUnits)
									End If
									If dateString2 IsNot Nothing Then
										' extraData packs the offset quote date as yyyyMMdd,
										' the quote number and the transaction number as
										' pipe-separated name=value pairs.
										outRow("extraData") = "SODate=" & IxviLor.ClientGlobals.MIUtils.OffsetDate(ConvertPeachtreeDate(dateString2), dateOffset, offsetUnits).ToString("yyyyMMdd") & "|" & _
																			"SONo=" & soId & "|" & _
																			"TxnId=" & orderId
									End If
									If locId IsNot Nothing Then
										outRow("locId") = locId
									End If
									soTable.Rows.Add(outRow)
								Next
							End If
						End If
					End If

				Next
			Catch ex As Exception
				' Any failure after loading stops the remaining quotes. Rows already added
				' stay in soTable.
				InsertErrRow(errTable, 0, "", rmLocal.GetString("sptErrPrefix") & ex.Message)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Configures the exporter for the SI entity with the header and line fields the readers
	''' parse, then writes the XML to filename. Export failures are logged as error rows, not
	''' thrown.
	''' </summary>
	Private Sub ReadSOInfo_getSI(ByVal filename As String, Optional ByVal strFrom As String = "")
		Dim peachObject As Object
		peachObject = Me.CreateExporter(MISPTExportTypes.eExportSalesInvoice)
		Try
			With peachObject
				' The field list is cleared first so fields from an earlier export on the same
				' object are not carried into this file.
				.ClearExportFieldList()
				.AddToExportFieldList(NameValue.Customer)
				.AddToExportFieldList(NameValue.TransactionNumber)
				.AddToExportFieldList(NameValue.QuoteNumber)
				.AddToExportFieldList(NameValue.Closed)
				.AddToExportFieldList(NameValue.ShipBy)
				.AddToExportFieldList(NameValue.Date)
				.AddToExportFieldList(NameValue.QuoteGoodThruDate)
				.AddToExportFieldList(NameValue.SalesLines)

				.SetFileType(SDK.FileType.XML)
				.SetFilename(filename)

				If Not IsDBNull(strFrom) Then
					If strFrom = "" OrElse CDate(strFrom) = Nothing Then
						.SetDateFilterValue(1, "1/1/1900", Date.MaxValue)
					Else
						.SetDateFilterValue(1, strFrom, Date.MaxValue)
					End If

				End If

				' The export is sorted by the "Sale" field.
				.SetFilterValue(FilterFields.SortBy, 1, "Sale", "Sale")

				.Export()

			End With
		Catch ex As Exception
			Dim errStr As String
			errStr = rmLocal.GetString("sptErrPrefix") & ex.Message
			InsertErrRow(errTable, 0, "", errStr)
		End Try

	End Sub

	''' <summary>
	''' Lowers the demand rows built by ReadSOInfo_processSQXML by quantities already invoiced
	''' against them. It must run after that method on the same soTable, because it finds rows
	''' by salesId and by the quote-number prefix of soId.
	''' </summary>
	Private Sub ReadSOInfo_processSIXML(ByVal filename As String, ByRef soTable As DataTable, ByRef frm As MIConnectStatus)
		Dim XDoc As XmlDocument = New XmlDocument
		Dim XNodeList As XmlNodeList
		Dim XNode As XmlNode
		Dim detailNodes As XmlNodeList
		Dim detailNode As XmlNode
		Dim hasDetails As Boolean
		Dim statusParams(0) As String
		Dim progress As Double
		Dim totalNodes As Integer
		Dim loopCounter As Integer

		Try

			XDoc.Load(filename)
			' get the SaleOrder Node
			XNodeList = XDoc.GetElementsByTagName("PAW_Invoice")
		Catch ex As Exception
			Dim errStr As String
			errStr = rmLocal.GetString("sptErrPrefix") & ex.Message & ControlChars.NewLine & ControlChars.NewLine & _
					"Filename: " & filename
			InsertErrRow(errTable, 0, "", errStr)
			Return
		End Try

		totalNodes = XNodeList.Count
		loopCounter = 0

		Try
			For Each XNode In XNodeList

				hasDetails = False

				progress = (loopCounter / totalNodes) * 100
				statusParams(0) = If(XNode.Item("Transaction_Number") Is Nothing, "", XNode.Item("Transaction_Number").InnerText)
				frm.UpdateStatus(IxviLor.ClientGlobals.MIUtils.MessageReplace(rmLocal, "readingSOsstatus", statusParams), CInt(progress))
				loopCounter += 1


				For ctr As Integer = 0 To XNode.ChildNodes.Count - 1
					Select Case XNode.ChildNodes(ctr).Name
						Case Is = "SalesLines"
							detailNodes = XNode.ChildNodes(ctr).ChildNodes
							hasDetails = True
					End Select
				Next

				' Invoices without a SalesLines node change nothing.
				If hasDetails Then
					' get all the sales items
					For Each detailNode In detailNodes
						Dim applySO As Boolean = False
						Dim soNo As String = ""
						Dim itemId As String = ""
						Dim invQty As Decimal = 0D
						Dim invLine As Decimal = 0D

						For ctr1 As Integer = 0 To detailNode.ChildNodes.Count - 1
							Select Case detailNode.ChildNodes(ctr1).Name
								Case Is = "Apply_To_Sales_Order"
									applySO = CBool(detailNode.ChildNodes(ctr1).InnerText)
								Case Is = "Item_ID"
									itemId = detailNode.ChildNodes(ctr1).InnerText
								Case Is = "SalesOrderNumber"
									soNo = detailNode.ChildNodes(ctr1).InnerText
								Case Is = "Quantity"
									Try
										' A Quantity that cannot be converted leaves invQty at
										' 0, so that line is skipped by the check below.
										invQty = CDec(detailNode.ChildNodes(ctr1).InnerText)
									Catch
									End Try
								Case Is = "SalesOrderDistributionNumber"
									invLine = Convert.ToDecimal(detailNode.ChildNodes(ctr1).InnerText)
							End Select
						Next
						' Only lines applied to a sales order, with an item, an order number
						' and a non-zero quantity, reduce demand.
						If applySO AndAlso itemId <> "" And soNo <> "" And invQty <> 0 Then
							Dim outRows() As DataRow
							Dim soRow As DataRow
							Dim strSort As String = "qOrd DESC"
							' The invoice item code is compared with salesId, the sales code
							' stored from MIITEM, not with itemId. The order number is escaped
							' for LIKE and followed by "|%" so it matches only the quote part
							' of soId.
							Dim filterString As String = "salesId = '" & itemId.Replace("'", "''") & "' AND soId LIKE '" & EscapeLikeValue(soNo) & "|%'"
							Try
								' Sorting by largest quantity first means the invoice consumes
								' the biggest matching rows first.
								outRows = soTable.Select(filterString, strSort)
								For Each soRow In outRows
									If CDec(soRow.Item("soLine")) = invLine Then
										Dim qOrd As Decimal = CDec(soRow.Item("qOrd"))
										' For example, rows of 10 and 4 with an invoice of 12:
										' the row of 10 is deleted, leaving 2, and the row of
										' 4 drops to 2. Remaining demand is never set to zero
										' or below.
										If invQty < qOrd Then
											soRow.Item("qOrd") = qOrd - invQty
											Exit For
										Else
											' A fully consumed row is deleted, and the remainder
											' moves on to the next matching row.
											invQty = invQty - qOrd
											soRow.Delete()
										End If
									End If
								Next
							Catch ex As Exception
							End Try

						End If
					Next
				End If
			Next
		Catch ex As Exception
			InsertErrRow(errTable, 0, "", rmLocal.GetString("sptErrPrefix") & ex.Message)
		End Try

	End Sub

	''' <summary>
	''' Escapes text for a DataTable LIKE filter. Brackets, * and % are wrapped in brackets so
	''' they match literally, and apostrophes are doubled for the string literal. For example,
	''' A%1 becomes A[%]1.
	''' </summary>
	Private Shared Function EscapeLikeValue(ByVal value As String) As String
		Dim sb As New StringBuilder(value.Length)
		For Each ch As Char In value
			Select Case ch
				Case "["c, "]"c, "*"c, "%"c
					sb.Append("[").Append(ch).Append("]")
				Case "'"c
					sb.Append("''")
				Case Else
					sb.Append(ch)
			End Select
		Next
		Return sb.ToString()
	End Function
#End Region


#End Region


End Class
