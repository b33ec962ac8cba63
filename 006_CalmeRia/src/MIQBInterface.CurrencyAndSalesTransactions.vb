#Region " Imports "

Imports System
Imports System.Data
Imports System.IO
Imports System.IO.File
Imports System.Xml.XPath
Imports System.Xml.Serialization
Imports System.Collections.Generic
Imports System.Text
Imports System.Text.RegularExpressions
Imports CalmeRia.MICollections
Imports IxviLor
Imports IxviLor.ClientGlobals
Imports IxviLor.Client.MISourceComponent
Imports Intacct.SDK.Functions.Common
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinEditors
Imports System.ServiceProcess

#End Region

Partial Public Class MIQBInterface

	Inherits MIAccountingInterface


#Region "Class level variables "


#End Region

#Region " Methods "

#Region " Currency "

	''' <summary>
	''' Sends one CurrencyQuery filtered on the full name and returns the code of the first
	''' returned currency. It returns Nothing when there is no response or the status code is 1.
	''' GetHomeCurrency uses it to turn the preference's currency name into a code.
	''' </summary>
	Private Function GetCurrencyCode(ByVal currencyName As String) As String
		Me.msgSetRq.ClearRequests()
		' With roeContinue, an error in one request does not stop the processing of the others
		' in the set.
		Me.msgSetRq.Attributes.OnError = Interop.QBFC12.ENRqOnError.roeContinue
		' Set optional attribute

		' Append a CurrencyQueryRq to msgSetRq.
		Dim queryRq As Interop.QBFC12.ICurrencyQuery
		queryRq = msgSetRq.AppendCurrencyQueryRq()
		' Build the request
		queryRq.ORListQuery.FullNameList.Add(currencyName)

		Dim response As Interop.QBFC12.IResponse = RequestResponse(False)
		If response Is Nothing OrElse response.StatusCode = 1 Then Return Nothing

		Dim currencyRetList As Interop.QBFC12.ICurrencyRetList = response.Detail
		Dim currencyRet As Interop.QBFC12.ICurrencyRet = currencyRetList.GetAt(0)
		Return currencyRet.CurrencyCode.GetValue()
	End Function

	''' <summary>
	''' The reverse lookup cannot filter on a code, so it appends an unfiltered CurrencyQuery,
	''' walks every currency returned and gives back the name of the first whose code equals
	''' currencyCode. If none match, it returns Nothing.
	''' </summary>
	Private Function GetCurrencyNameForCode(ByVal currencyCode As String) As String
		Me.msgSetRq.ClearRequests()
		Me.msgSetRq.Attributes.OnError = Interop.QBFC12.ENRqOnError.roeContinue
		' Set optional attribute
		Me.msgSetRq.AppendCurrencyQueryRq()

		Dim response As Interop.QBFC12.IResponse = RequestResponse(False)
		If response Is Nothing OrElse response.StatusCode = 1 Then Return Nothing

		Dim currencyRetList As Interop.QBFC12.ICurrencyRetList = response.Detail
		For i As Integer = 0 To currencyRetList.Count - 1
			Dim currencyRet As Interop.QBFC12.ICurrencyRet = currencyRetList.GetAt(i)
			If currencyRet.CurrencyCode.GetValue() = currencyCode Then
				Return currencyRet.Name.GetValue()
			End If
		Next
		Return Nothing
	End Function

	' 90.426 now check if company is using QB multicurrency feature.

	''' <summary>
	''' Logs on only if no session is open and logs off only if it logged on itself, so a
	''' caller's session is left open. The pattern repeats in most methods below.
	''' </summary>
	Public Overrides Function UsingMulticurrency() As Boolean

		If checkedMulticurrency Then
			Return isUsingMulticurrency
		End If

		Dim islogged As Boolean = False
		If Not IsLoggedOn Then
			' Exit Function returns the default False without caching it, so the next call
			' tries to log on again.
			If Not LogOn(False, False) Then Exit Function
			islogged = True
		End If

		' The SDK check also skips caching, so a company without SDK 8.0 support is rechecked
		' on every call.
		If Not Me.supportsSDK80 Then
			If islogged Then
				LogOff(False)
			End If
			Return False
		End If

		Dim QBPrefs As Interop.QBFC12.IPreferencesRet = Me.GetQBPrefs()
		Dim usesMulticurrency As Boolean = QBPrefs.MultiCurrencyPreferences.IsMultiCurrencyOn.GetValue
		Me.isUsingMulticurrency = usesMulticurrency
		Me.checkedMulticurrency = True

		If islogged Then
			LogOff(False)
		End If

		Return usesMulticurrency

	End Function


#Region " Multilocation Inventory "

	''' <summary>
	''' Checks run in this order: the option and PC switch, the web-app short cut, the
	''' QBnotInstalled marker, the cached value, and only then a live read of the preferences.
	''' </summary>
	Public Function UsingMultilocationInventory(Optional ByVal isWebApp As Boolean = False) As Boolean

		' New for MCS-3624, now MI supports multiple inv sites in QB Enterprise if option QBAllowMultiloc = True
		If MIAccountingInterface.IsAcctXfcDisabledOnThisPC _
			OrElse MIConfigManager.GetOptionXML("QBAllowMultiloc") <> "1" Then
			' Returns False before any log-on when integration is off on this PC or
			' QBAllowMultiloc is anything but exactly "1".
			Return False
		End If

		' If web app... short-circuit
		If isWebApp Then Return True

		' TempSettings is created here when missing, so the ContainsKey tests below never run
		' on Nothing.
		If IxviLor.ClientGlobals.ContextManager.TempSettings Is Nothing Then ' MCS-7875
			IxviLor.ClientGlobals.ContextManager.TempSettings = New System.Collections.Hashtable()
		End If

		' 10.100 if QB not installed return false immediately and don't set the value in TempSettings to avoid another failed attempt to 
		'   log on to QB.
		If IxviLor.ClientGlobals.ContextManager.TempSettings.ContainsKey("QBnotInstalled") Then
			' The presence of the QBnotInstalled key alone returns False, whatever value it
			' holds, with no log-on attempt.
			Return False
		End If

		' The answer is cached in TempSettings rather than only in the field, so any instance
		' that shares ContextManager skips the log-on after the first check.
		If IxviLor.ClientGlobals.ContextManager.TempSettings.ContainsKey("QBisUsingMultilocationInventory") Then
			' just retrieve the stored value.
			isUsingMultilocationInventory = CBool(IxviLor.ClientGlobals.ContextManager.TempSettings("QBisUsingMultilocationInventory"))
			Return isUsingMultilocationInventory
		Else
			' must first check if we are logged on. If not, log on.
			Dim islogged As Boolean = False
			If Not IsLoggedOn Then
				' A failed log-on returns False without caching, so a later call will retry.
				If Not LogOn(False, False) Then Return False
				islogged = True
			End If


			' now, check if we are using multiLocation Inventory. This requires SDK 10 (you can't simply check a flag
			' in the file description).
			If Not (Me.supportsSDK100 OrElse Me.supportsSDK120) Then
				' not using SDK 10 therefore we are not using Multilocation Inventory feature.
				isUsingMultilocationInventory = False
				' Lacking SDK support, False is cached too, so this path runs once per
				' TempSettings.
				IxviLor.ClientGlobals.ContextManager.TempSettings("QBisUsingMultilocationInventory") = isUsingMultilocationInventory
				If islogged Then
					LogOff(False)
				End If
				Return False
			Else
				' Both flags must be true. For example, a file where the feature is available
				' but not enabled yields False, and that False is cached.
				Dim preferencesRet As Interop.QBFC12.IPreferencesRet = Me.GetQBPrefs()
				' now check the Advanced Inventory preferences node.
				isUsingMultilocationInventory = _
					preferencesRet.MultiLocationInventoryPreferences.IsMultiLocationInventoryAvailable.GetValue AndAlso _
						preferencesRet.MultiLocationInventoryPreferences.IsMultiLocationInventoryEnabled.GetValue
				IxviLor.ClientGlobals.ContextManager.TempSettings("QBisUsingMultilocationInventory") = isUsingMultilocationInventory

				If islogged Then LogOff(False)

				Return isUsingMultilocationInventory


			End If
		End If


	End Function

#End Region


	' 90.426 implement new intrface method.
	Public Overrides Function GetHomeCurrency() As String

		' 90.600 if QBXML version is less than 8.0 return "USD"
		If Me.supportsSDK80 = False Then Return "USD"

		' A cached code is returned at once. Nothing is not cached, so a company with
		' multicurrency off logs on again on every call.
		If Me.homeCurrency IsNot Nothing Then Return Me.homeCurrency
		Dim logged As Boolean = False
		If Not Me.IsLoggedOn Then
			' If log-on fails, the method returns Nothing and leaves the cache empty.
			If Not Me.LogOn(False, False) Then Return Nothing
			logged = True
		End If

		' must obtain home currency on the fly set on MultiCurrency Preferences.
		Dim QBPrefs As Interop.QBFC12.IPreferencesRet = Me.GetQBPrefs()

		' When multicurrency is off, homeCurrency stays Nothing, and that is what is returned.
		If QBPrefs.MultiCurrencyPreferences.IsMultiCurrencyOn.GetValue() Then
			Dim homeCurrencyName As String = QBPrefs.MultiCurrencyPreferences.HomeCurrencyRef.FullName.GetValue()
			Me.homeCurrency = Me.GetCurrencyCode(homeCurrencyName)
		End If

		If logged Then Me.LogOff(False)

		Return Me.homeCurrency

	End Function

	' 80.600 MCS-4053 We now support QB 2008 R2 so we need to check the current system date against the closing date.
	Public Overloads Overrides Function CheckValidSessionDate(ByVal transDate As DateTime) As Boolean

		' Compares only the date parts of the transaction and the closing date, so the time of
		' day never affects the result.
		Dim islogged As Boolean = False
		If Not Me.IsLoggedOn Then
			' If no session can be opened, the date is reported valid, so posting is not
			' blocked by this check.
			If Not Me.LogOn(False, False) Then Return True
			islogged = True
		End If

		Dim valid As Boolean = True
		Dim accountingPrefs As Interop.QBFC12.IAccountingPreferences = Me.GetQBPrefs().AccountingPreferences
		' With no closing date set in the preferences, every date is valid.
		If accountingPrefs.ClosingDate IsNot Nothing Then
			Dim closingDate As Date = accountingPrefs.ClosingDate.GetValue
			' A transaction dated on the closing day itself is rejected; one dated the next
			' day passes.
			If transDate.Date <= closingDate.Date Then
				' trans date is less than or equal to closing date, trx is invalid (can't be posted).
				valid = False
			End If
		End If

		If islogged Then
			Me.LogOff(False)
		End If

		Return valid

	End Function

	' 90.426 implements new prop.
	Public Overrides Function AutoSynchCurrency() As Boolean
		' Always True, so currency sync is treated as automatic for this interface.
		Return True
	End Function

	' 90.426 implement new interface method.
	Public Overrides Sub SynchCurrency()
		Dim islogged As Boolean = False
		' The session is opened here first, so UsingMulticurrency and the currency query below
		' both run on it and neither logs off in between.
		If Not Me.IsLoggedOn Then
			If Not Me.LogOn(False, False) Then Exit Sub
			islogged = True
		End If

		' first check company is using multi currency.
		If Not UsingMulticurrency() Then
			If islogged Then Me.LogOff(False)
			Exit Sub
		End If

		' Using disposes the status window and the data source on every exit, including the
		' Exit Sub taken when the query fails.
		Using connectStatus As New MIConnectStatus(Me.InterfaceDisplayName)
			connectStatus.Show()
			Using source As New IxviLor.Client.MISourceComponent.MISourceComponent
				' add dataset.
				Dim struct As New MyStructureClass
				' The MICCD table is registered editable before CreateDataSet, so that the
				' dataset contains it when rows are looked up and added below.
				struct.TableName = "MICCD"
				struct.IsReadOnly = False
				struct.PageSize = -1
				struct.ImplicitList = ""
				source.ListCollection.Add(struct) 'MCS-5703
				source.CreateDataSet(False, False)

				' QBFC messages.
				Me.msgSetRq.ClearRequests()
				Me.msgSetRq.Attributes.OnError = Interop.QBFC12.ENRqOnError.roeContinue
				Dim currencyQueryRq As Interop.QBFC12.ICurrencyQuery = Me.msgSetRq.AppendCurrencyQueryRq()
				' At most 100 currencies are returned; any beyond that are not synced.
				currencyQueryRq.ORListQuery.ListFilter.MaxReturned.SetValue(100)
				' Only these five elements are requested, and they are the only ones read in
				' the loop.
				currencyQueryRq.IncludeRetElementList.Add("Name")
				currencyQueryRq.IncludeRetElementList.Add("IsActive")
				currencyQueryRq.IncludeRetElementList.Add("CurrencyCode")
				currencyQueryRq.IncludeRetElementList.Add("CurrencyFormat")
				currencyQueryRq.IncludeRetElementList.Add("ExchangeRate")

				Dim response As Interop.QBFC12.IResponse = RequestResponse(False)
				' On a failed query, it logs off if it logged on and leaves without touching
				' the table.
				If response Is Nothing OrElse response.StatusCode = 1 Then
					If islogged Then Me.LogOff(False)
					Exit Sub
				End If

				' ok flag the currencies as active in MICCD table.
				Dim currencyRetList As Interop.QBFC12.ICurrencyRetList = response.Detail
				Dim percentDone As Integer
				Dim count As Integer = 0
				For i As Integer = 0 To currencyRetList.Count - 1
					' The percentage is taken before count is incremented. With 4 currencies,
					' the window shows 0, 25, 50 and 75, never 100.
					percentDone = CInt(count / currencyRetList.Count * 100)
					count += 1
					connectStatus.UpdateStatus(rmLocal.GetString("updatingCurrencyData"), percentDone)
					Dim currencyRet As Interop.QBFC12.ICurrencyRet = currencyRetList.GetAt(i)
					' Inactive currencies are skipped: rows already in MICCD for them are
					' neither changed nor removed, and no new row is added.
					If Not currencyRet.IsActive.GetValue() Then
						Continue For
					End If
					' Find searches the table's primary key with the currency code. A miss
					' adds a new row with curId set to that code, so repeated syncs update
					' rows in place instead of duplicating them.
					Dim dr As DataRow = source.DS.Tables("MICCD").Rows.Find(currencyRet.CurrencyCode.GetValue())
					If dr Is Nothing Then
						dr = source.DS.Tables("MICCD").NewRow
						dr("curId") = currencyRet.CurrencyCode.GetValue()
						source.DS.Tables("MICCD").Rows.Add(dr)

					End If
					If currencyRet.Name IsNot Nothing Then
						dr("curName") = currencyRet.Name.GetValue()

					End If
					If currencyRet.CurrencyFormat IsNot Nothing Then

						If currencyRet.CurrencyFormat.DecimalPlaces IsNot Nothing Then
							' Only the two-decimal format maps to 2; every other DecimalPlaces
							' value is stored as 0.
							If currencyRet.CurrencyFormat.DecimalPlaces.GetValue = Interop.QBFC12.ENDecimalPlaces.dp2 Then
								dr("decimals") = 2
							Else
								dr("decimals") = 0
							End If
						End If
						If currencyRet.CurrencyFormat.ThousandSeparator IsNot Nothing Then

							' Only the period thousand separator maps to "."; any other value
							' is stored as ",".
							If currencyRet.CurrencyFormat.ThousandSeparator.GetValue() = Interop.QBFC12.ENThousandSeparator.tsPeriod Then

								dr("thousSep") = "."
							Else

								dr("thousSep") = ","
							End If

						End If

						If currencyRet.CurrencyFormat.DecimalSeparator IsNot Nothing Then

							' Only the comma decimal separator maps to ","; any other value is
							' stored as ".".
							If currencyRet.CurrencyFormat.DecimalSeparator.GetValue() = Interop.QBFC12.ENDecimalSeparator.dsComma Then

								dr("decSep") = ","
							Else

								dr("decSep") = "."
							End If

						End If


					End If
					' When no exchange rate is returned, the row keeps whatever rate it
					' already had.
					If currencyRet.ExchangeRate IsNot Nothing Then
						dr("rate") = currencyRet.ExchangeRate.GetValue()

					End If
				Next

				' update DS.
				source.Update()
				' Update saves all changed rows at once, and any row errors collected in
				' ErrorTable are reported afterwards.
				MIShowErrors.CheckForErrors(source.ErrorTable, "", True, False, "")
			End Using
		End Using


		If islogged Then Me.LogOff(False)

	End Sub
#End Region

	' Returns true if s1 = s2, false if s1 <> s2
	Friend Function MICompareEqual(ByVal s1 As Object, ByVal s2 As Object) As Boolean
		' Equality goes through MICompare, so two DBNull values count as equal.
		Return Me.MICompare(s1, s2) = 0
	End Function

	' Replicates VB's object compare, sorts DBNull first
	Friend Function MICompare(ByVal o1 As Object, ByVal o2 As Object) As Integer

		' DBNull sorts before any value. Comparing DBNull with 5 gives -1, and 5 with DBNull
		' gives 1. Non-null values fall to VB's late-bound < and = on Object.
		If IsDBNull(o1) And IsDBNull(o2) Then Return 0
		If IsDBNull(o1) Then Return -1
		If IsDBNull(o2) Then Return 1
		If o1 < o2 Then Return -1
		If o1 = o2 Then Return 0
		Return 1

	End Function

	' Returns the accounts payable account in the vendor's currency when it differs from the home currency.
	Private Function GetForeignVendorAPAccount(ByRef vendorName As String) As String
		Dim apAccount As String = Nothing
		Dim islogged As Boolean = False
		If Not Me.IsLoggedOn Then
			If Not Me.LogOn(False, False) Then Return Nothing
			islogged = True
		End If

		Try
			Me.msgSetRq.ClearRequests()
			Me.msgSetRq.Attributes.OnError = Interop.QBFC12.ENRqOnError.roeContinue
			Dim vendorQueryRq As Interop.QBFC12.IVendorQuery = Me.msgSetRq.AppendVendorQueryRq()
			' Before it becomes the full-name filter, the vendor name is passed through
			' Truncate with a limit of 41.
			vendorQueryRq.ORVendorListQuery.FullNameList.Add(MIAccountingInterface.Truncate(vendorName, 41))
			vendorQueryRq.IncludeRetElementList.Add("CurrencyRef")

			Dim response As Interop.QBFC12.IResponse = RequestResponse(False)
			Dim vendorRetList As Interop.QBFC12.IVendorRetList = response.Detail
			If response.StatusCode <> 1 AndAlso vendorRetList IsNot Nothing Then
				Dim vendorRet As Interop.QBFC12.IVendorRet = vendorRetList.GetAt(0)
				If vendorRet.CurrencyRef IsNot Nothing AndAlso vendorRet.CurrencyRef.FullName IsNot Nothing Then
					Dim QBPrefs As Interop.QBFC12.IPreferencesRet = Me.GetQBPrefs()
					' Vendor and home currencies are compared by full name, not by code.
					If vendorRet.CurrencyRef.FullName.GetValue() <> QBPrefs.MultiCurrencyPreferences.HomeCurrencyRef.FullName.GetValue() Then
						' look up the vendor's currency.
						Me.msgSetRq.ClearRequests()
						Me.msgSetRq.Attributes.OnError = Interop.QBFC12.ENRqOnError.roeContinue
						Dim currencyQueryRq As Interop.QBFC12.ICurrencyQuery = Me.msgSetRq.AppendCurrencyQueryRq()
						currencyQueryRq.IncludeRetElementList.Add("Name")
						currencyQueryRq.IncludeRetElementList.Add("CurrencyCode")
						' The vendor currency's full name is the filter; the Name returned is
						' then used as the currency filter on the account query.
						currencyQueryRq.ORListQuery.FullNameList.Add(vendorRet.CurrencyRef.FullName.GetValue())

						response = RequestResponse(False)
						If response Is Nothing OrElse response.StatusCode = 1 Then Exit Try

						Dim currencyRetList As Interop.QBFC12.ICurrencyRetList = response.Detail
						If currencyRetList IsNot Nothing Then
							Dim currencyName As String = currencyRetList.GetAt(0).Name.GetValue()

							' find the AP account in that currency.
							Me.msgSetRq.ClearRequests()
							Me.msgSetRq.Attributes.OnError = Interop.QBFC12.ENRqOnError.roeContinue
							Dim accountQueryRq As Interop.QBFC12.IAccountQuery = Me.msgSetRq.AppendAccountQueryRq()
							' Two filters apply: account type accounts payable and the
							' vendor's currency. If several accounts match, the first one
							' returned is used.
							accountQueryRq.ORAccountListQuery.AccountListFilter.AccountTypeList.Add(Interop.QBFC12.ENAccountType.atAccountsPayable)
							accountQueryRq.ORAccountListQuery.AccountListFilter.CurrencyFilter.ORCurrencyFilter.FullNameList.Add(currencyName)

							response = RequestResponse(False)
							If response Is Nothing OrElse response.StatusCode = 1 Then Exit Try

							Dim accountRetList As Interop.QBFC12.IAccountRetList = response.Detail
							If accountRetList IsNot Nothing Then
								apAccount = accountRetList.GetAt(0).FullName.GetValue()
							End If
						End If
					End If
				End If
			End If
		Catch ex As Exception
			' An exception is logged to errTable with the qbErrPrefix text. The method still
			' logs off and returns apAccount, which stays Nothing unless the last step
			' finished.
			Dim errMsg As String = rmLocal.GetString("qbErrPrefix") & ex.Message
			MIAccountingInterface.InsertErrRow(errTable, 0, "", errMsg, 0, "", "", False)
		End Try

		If islogged Then Me.LogOff(False)

		Return apAccount
	End Function

	''' <summary>
	''' Flattened copy of a sales order or sales receipt: header fields plus a single list of
	''' lines, where the lines of a group are lifted out and tagged with their group.
	''' </summary>
	Public Class SalesTransaction

		Public Enum SalesTransactionType As Byte
			SalesOrder
			SalesReceipt
		End Enum

		Public TxnType As SalesTransactionType

		Public TxnDate As Date
		Public RefNumber As String ' invoice #
		Public TxnID As String
		''' <summary>
		''' For orders, this is True when fully invoiced or manually closed; for receipts it is
		''' always False.
		''' </summary>
		Public IsClosed As Boolean
		Public ShipDate As System.Nullable(Of Date)
		Public CustomerName As String
		Public Memo As String
		Public EditSequence As String
		''' <summary>
		''' Stays Nothing when the source has no line list at all.
		''' </summary>
		Public Lines As List(Of SalesTransactionLine)

		' constructors
		Public Sub New()
		End Sub

		''' <summary>
		''' Optional elements are read through ?. and become Nothing when absent. TxnDate,
		''' TxnID, EditSequence and the two closed flags are read directly.
		''' </summary>
		Public Sub New(ByVal soRet As Interop.QBFC12.ISalesOrderRet)
			If soRet Is Nothing Then Exit Sub

			Me.TxnType = SalesTransactionType.SalesOrder
			Me.TxnDate = soRet.TxnDate.GetValue()
			Me.RefNumber = soRet.RefNumber?.GetValue
			Me.TxnID = soRet.TxnID.GetValue
			Me.IsClosed = soRet.IsFullyInvoiced.GetValue OrElse soRet.IsManuallyClosed.GetValue
			Me.ShipDate = soRet.ShipDate?.GetValue
			Me.CustomerName = soRet.CustomerRef?.FullName.GetValue
			Me.Memo = soRet.Memo?.GetValue
			Me.EditSequence = soRet.EditSequence.GetValue()

			If soRet.ORSalesOrderLineRetList Is Nothing Then Exit Sub
			Me.Lines = New List(Of SalesTransactionLine)
			For i As Integer = 0 To soRet.ORSalesOrderLineRetList.Count - 1
				Dim orSalesOrderLineRet As Interop.QBFC12.IORSalesOrderLineRet = soRet.ORSalesOrderLineRetList.GetAt(i)
				' A group contributes only its child lines, each marked IsGrouped with the
				' group's TxnLineID; the group entry itself is not added. For example, a group
				' of 3 plus one plain line gives 4 lines.
				If orSalesOrderLineRet?.SalesOrderLineGroupRet IsNot Nothing Then
					Dim groupTxnLineId As String = orSalesOrderLineRet.SalesOrderLineGroupRet.TxnLineID.GetValue()
					If orSalesOrderLineRet.SalesOrderLineGroupRet.SalesOrderLineRetList IsNot Nothing Then
						For j As Integer = 0 To orSalesOrderLineRet.SalesOrderLineGroupRet.SalesOrderLineRetList.Count - 1
							Dim salesOrderLineRet As Interop.QBFC12.ISalesOrderLineRet = orSalesOrderLineRet.SalesOrderLineGroupRet.SalesOrderLineRetList.GetAt(j)
							Me.Lines.Add(New SalesTransactionLine(salesOrderLineRet, True, groupTxnLineId))
						Next
					End If
				Else
					' If the plain line is Nothing, the line constructor leaves all defaults,
					' and that empty line is still added.
					Me.Lines.Add(New SalesTransactionLine(orSalesOrderLineRet.SalesOrderLineRet, False))
				End If
			Next
		End Sub

		''' <summary>
		''' Same flattening as the order constructor, but for receipt lines; a receipt has no
		''' closed flag, so IsClosed is set False.
		''' </summary>
		Public Sub New(ByVal srRet As Interop.QBFC12.ISalesReceiptRet)
			If srRet Is Nothing Then Exit Sub

			Me.TxnType = SalesTransactionType.SalesReceipt
			Me.TxnDate = srRet.TxnDate.GetValue()
			Me.RefNumber = srRet.RefNumber?.GetValue
			Me.TxnID = srRet.TxnID.GetValue
			Me.IsClosed = False
			Me.ShipDate = srRet.ShipDate?.GetValue
			Me.CustomerName = srRet.CustomerRef?.FullName.GetValue
			Me.Memo = srRet.Memo?.GetValue()
			Me.EditSequence = srRet.EditSequence.GetValue()

			If srRet.ORSalesReceiptLineRetList Is Nothing Then Exit Sub
			Me.Lines = New List(Of SalesTransactionLine)
			For i As Integer = 0 To srRet.ORSalesReceiptLineRetList.Count - 1
				Dim orSalesReceiptLineRet As Interop.QBFC12.IORSalesReceiptLineRet = srRet.ORSalesReceiptLineRetList.GetAt(i)
				If orSalesReceiptLineRet?.SalesReceiptLineGroupRet IsNot Nothing Then
					Dim groupTxnLineId As String = orSalesReceiptLineRet.SalesReceiptLineGroupRet.TxnLineID.GetValue()
					If orSalesReceiptLineRet.SalesReceiptLineGroupRet.SalesReceiptLineRetList IsNot Nothing Then
						For j As Integer = 0 To orSalesReceiptLineRet.SalesReceiptLineGroupRet.SalesReceiptLineRetList.Count - 1
							Dim salesReceiptLineRet As Interop.QBFC12.ISalesReceiptLineRet = orSalesReceiptLineRet.SalesReceiptLineGroupRet.SalesReceiptLineRetList.GetAt(j)
							Me.Lines.Add(New SalesTransactionLine(salesReceiptLineRet, True, groupTxnLineId))
						Next
					End If
				Else
					Me.Lines.Add(New SalesTransactionLine(orSalesReceiptLineRet.SalesReceiptLineRet, False))
				End If
			Next
		End Sub

		''' <summary>
		''' A Nothing list gives Nothing rather than an empty list; otherwise each order is
		''' wrapped in the order returned.
		''' </summary>
		Public Shared Function GetSalesOrderTransactionList(ByVal salesOrderRetList As Interop.QBFC12.ISalesOrderRetList) As List(Of SalesTransaction)
			If salesOrderRetList Is Nothing Then Return Nothing

			Dim txnList As New List(Of SalesTransaction)

			For i As Integer = 0 To salesOrderRetList.Count - 1
				Dim salesOrderRet As Interop.QBFC12.ISalesOrderRet = salesOrderRetList.GetAt(i)
				txnList.Add(New SalesTransaction(salesOrderRet))
			Next

			Return txnList
		End Function

		''' <summary>
		''' Same as the order version, but for sales receipts.
		''' </summary>
		Public Shared Function GetSalesReceiptTransactionList(ByVal salesReceiptRetList As Interop.QBFC12.ISalesReceiptRetList) As List(Of SalesTransaction)
			If salesReceiptRetList Is Nothing Then Return Nothing

			Dim txnList As New List(Of SalesTransaction)

			For i As Integer = 0 To salesReceiptRetList.Count - 1
				Dim salesReceiptRet As Interop.QBFC12.ISalesReceiptRet = salesReceiptRetList.GetAt(i)
				txnList.Add(New SalesTransaction(salesReceiptRet))
			Next

			Return txnList
		End Function
	End Class

	Public Class SalesTransactionLine

		Public IsManuallyClosed As Boolean
		Public IsGrouped As Boolean ' indicates whether this line is part of a group
		Public Quantity As System.Nullable(Of Double)
		''' <summary>
		''' Filled from Invoiced on order lines and always Nothing on receipt lines.
		''' </summary>
		Public InvoicedQuantity As System.Nullable(Of Double)
		Public InventorySiteName As String
		Public ItemName As String
		Public ItemDescription As String
		Public TxnLineID As String
		''' <summary>
		''' Set only for lines lifted out of a group; plain lines leave it Nothing.
		''' </summary>
		Public GroupTxnLineID As String

		' constructors
		Public Sub New()
		End Sub

		''' <summary>
		''' Copies one order line; IsManuallyClosed and TxnLineID are read directly, and the
		''' other elements through ?., so absent ones stay Nothing.
		''' </summary>
		Public Sub New(ByVal orderLine As Interop.QBFC12.ISalesOrderLineRet, ByVal isGrouped As Boolean, Optional ByVal groupTxnLineID As String = Nothing)
			If orderLine Is Nothing Then Exit Sub

			Me.IsGrouped = isGrouped
			Me.GroupTxnLineID = groupTxnLineID
			Me.IsManuallyClosed = orderLine.IsManuallyClosed.GetValue
			Me.Quantity = orderLine.Quantity?.GetValue()
			Me.InvoicedQuantity = orderLine.Invoiced?.GetValue()
			Me.InventorySiteName = orderLine.InventorySiteRef?.FullName.GetValue
			Me.ItemName = orderLine.ItemRef?.FullName.GetValue
			Me.ItemDescription = orderLine.Desc?.GetValue
			Me.TxnLineID = orderLine.TxnLineID.GetValue
		End Sub

		''' <summary>
		''' Receipt lines have no closed or invoiced data, so those fields are fixed at False
		''' and Nothing.
		''' </summary>
		Public Sub New(ByVal receiptLine As Interop.QBFC12.ISalesReceiptLineRet, ByVal isGrouped As Boolean, Optional ByVal groupTxnLineID As String = Nothing)
			If receiptLine Is Nothing Then Exit Sub

			Me.IsGrouped = isGrouped
			Me.GroupTxnLineID = groupTxnLineID
			Me.IsManuallyClosed = False
			Me.Quantity = receiptLine.Quantity?.GetValue()
			Me.InvoicedQuantity = Nothing
			Me.InventorySiteName = receiptLine.InventorySiteRef?.FullName.GetValue
			Me.ItemName = receiptLine.ItemRef?.FullName.GetValue
			Me.ItemDescription = receiptLine.Desc?.GetValue
			Me.TxnLineID = receiptLine.TxnLineID.GetValue
		End Sub

	End Class

#End Region

#Region " Credentials "

	''' <summary>
	''' Stops the inactivity timer first, then acts only when a session or manager exists. Any
	''' exception while closing is swallowed.
	''' </summary>
	Private Sub CloseSession()
		MIUtils.StopAccountingIntegrationInactivityTimer()
		If Me.IsLoggedOn OrElse Me.sessManager IsNot Nothing Then
			Try
				If Me.loggedInWhileQBClosed Then
					' This kills every process named QBW32 or QBW on the machine, not only one
					' started by this session.
					For Each qbProcess As Process In Process.GetProcessesByName("QBW32")
						qbProcess.Kill()
					Next
					For Each qbProcess As Process In Process.GetProcessesByName("QBW")
						qbProcess.Kill()
					Next
				Else
					Me.sessManager?.EndSession()
					Me.sessManager?.CloseConnection()
				End If
			Catch ex As Exception
			Finally
				' Finally runs even after a swallowed exception, so the object always reads as
				' logged off afterwards.
				Me.sessManager = Nothing
				loggedIn = False
			End Try
		End If
	End Sub

#End Region

#Region "New Code for Chinook"

	' Returns true when Advanced Inventory was previously enabled in QuickBooks.
	Private Function AdvancedInventoryWasEnabledInQB() As Boolean

		' True only when the QBAIPrevEnabled option is exactly "1"; any other value, including
		' a missing one, gives False.
		Return MIConfigManager.GetOptionXML("QBAIPrevEnabled") = "1"

	End Function

	' Returns true when inventory was previously enabled.
	Private Function InventoryPreviouslyEnabled() As Boolean

		Return MIConfigManager.GetOptionXML("QBAIPrevEnabled") = "1"

	End Function

#End Region
End Class
