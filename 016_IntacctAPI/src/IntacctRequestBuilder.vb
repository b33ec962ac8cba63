Imports System.Xml.Linq
Imports Toolkit

Public Class IntacctRequestBuilder
	''' <summary>
	''' Sentinel transaction ID for functions added outside a BeginTransaction/EndTransaction pair.
	''' Real transaction IDs count up from 0, so they stay below this value.
	''' </summary>
	Const NON_TRANSACTIONAL = Int32.MaxValue
	''' <summary>
	''' Each function is paired with the transaction ID that was current when it was added. List
	''' order is the order of AddFunction calls.
	''' </summary>
	Private _functions As New List(Of Tuple(Of IIntacctFunction, Int32))
	Private _currentTransaction As Integer = NON_TRANSACTIONAL
	''' <summary>
	''' Starts at -1 so that the first BeginTransaction yields ID 0.
	''' </summary>
	Private _previousTransaction As Integer = -1


	Public ReadOnly Property FunctionCount
		Get
			Return _functions.Count
		End Get
	End Property

	Public ReadOnly Property TransactionCount
		Get
			Dim count = 0

			' All non-transactional functions fall into one sentinel group, which is excluded from
			' the count. A transaction begun with no functions added has no group and is not
			' counted. For example, Add, Begin, Add, Add, End, Begin, Add gives groups MaxValue, 0
			' and 1, so the count is 2.
			For Each transactionGroup In (From transFunc In _functions
										  Group By transaction = transFunc.Item2
										  Into Group
										  Select TransactionID = transaction, Functions = Group.Select(Function(transFunc) transFunc.Item1))
				If Not transactionGroup.TransactionID = NON_TRANSACTIONAL Then
					count += 1
				End If
			Next

			Return count
		End Get
	End Property


	Public Overridable Function CreateRequest(controlAuth As ControlAuthentication, clientAuth As ClientAuthentication, Optional apiSessionInfo As APISession = Nothing) As XDocument
		Dim payload = CreateRequestPayload(controlAuth, clientAuth, apiSessionInfo)

		Return payload
	End Function


	Public Sub AddFunction(func As IIntacctFunction)
		' The transaction ID is captured now, so later BeginTransaction or EndTransaction calls do
		' not move functions that were already added.
		Dim transFunc = New Tuple(Of IIntacctFunction, Int32)(func, _currentTransaction)

		_functions.Add(transFunc)
	End Sub

	Public Sub BeginTransaction()
		' Transactions do not nest: calling BeginTransaction again simply opens the next ID.
		' EndTransaction leaves _previousTransaction alone, so numbering continues and IDs stay
		' distinct until Clear.
		_currentTransaction = _previousTransaction + 1
		_previousTransaction = _currentTransaction
	End Sub

	Public Sub EndTransaction()
		_currentTransaction = NON_TRANSACTIONAL
	End Sub

	Public Sub Clear()
		_functions.Clear()
		_currentTransaction = NON_TRANSACTIONAL
		_previousTransaction = -1
	End Sub

	''' <summary>
	''' Creates the XML request payload.
	''' </summary>
	''' <param name="controlAuth">The control authentication.</param>
	''' <param name="clientAuth">The client authentication.</param>
	Protected Friend Function CreateRequestPayload(controlAuth As ControlAuthentication, clientAuth As ClientAuthentication, Optional apiSessionInfo As APISession = Nothing) As XDocument
		Dim payload As XDocument
		Dim xDTDVersion As DTDVersion
		Dim authXML As XElement
		Dim controlXML As XElement
		Dim inTransaction As Boolean
		Dim operationXML As XElement
		Dim contentXML As XElement

		payload = New XDocument(New XDeclaration("1.0", "iso-8859-1", Nothing))
		payload.Add(New XElement(XName.Get("request", "")))

		' Only the first function's DTD version is used for the whole request. With no functions
		' it falls back to TwoOne.
		xDTDVersion = If(_functions.Count > 0, _functions(0).Item1.Version, DTDVersion.TwoOne)
		' One authentication element is built and added to every operation. Adding an XElement
		' that already has a parent makes LINQ to XML clone it, so each operation gets its own
		' copy.
		authXML = CreateAuthElement(clientAuth, apiSessionInfo)
		controlXML = CreateControlElement(controlAuth, xDTDVersion)
		payload.<request>(0).Add(controlXML)

		' A session's location wins over the client's. An empty, non-Nothing session value still
		' wins, because If only falls back on Nothing.
		Dim locationID = If(apiSessionInfo?.LocationID, clientAuth.LocationID)

		' Groups come out in order of each key's first appearance. So A (outside), then B (in
		' transaction 0), then C (outside) emits operations for A and C before the transaction
		' holding B.
		For Each transactionGroup In (From transFunc In _functions
									  Group By transaction = transFunc.Item2
									  Into Group
									  Select TransactionID = transaction, Functions = Group.Select(Function(transFunc) transFunc.Item1))


			operationXML = New XElement(XName.Get("operation", ""))
			' This transaction="true" element is only appended for real transactions.
			' Non-transactional functions get plain operation elements instead.
			operationXML.Add(New XAttribute(XName.Get("transaction", ""), "true"))
			inTransaction = Not transactionGroup.TransactionID = NON_TRANSACTIONAL

			operationXML.Add(authXML)

			For Each func In transactionGroup.Functions
				Dim memberFunc As XElement = func.GetFunction

				' Nothing compares equal to "" in VB, so a missing location skips this step. Only
				' existing locationid elements at any depth are overwritten; none are added.
				If Not locationID = "" AndAlso func.SupportsLocationID Then
					Dim xLocationIDs = memberFunc...<locationid>

					For Each locationIDXml In xLocationIDs
						locationIDXml.SetValue(locationID)
					Next
				End If

				contentXML = CreateContentElement(func.GetControlID, memberFunc)

				If inTransaction Then
					operationXML.Add(contentXML)
				Else
					' Outside a transaction, every function gets its own operation element,
					' appended in order.
					Dim nonTransOp As XElement = New XElement(XName.Get("operation", ""))

					nonTransOp.Add(authXML)
					nonTransOp.Add(contentXML)
					payload.<request>(0).Add(nonTransOp)
				End If
			Next

			' A transaction's operation is appended only after all its functions are inside it.
			If inTransaction Then
				payload.<request>(0).Add(operationXML)
			End If
		Next

		Return payload
	End Function

	Friend Function CreateControlElement(controlAuth As ControlAuthentication, version As DTDVersion) As XElement
		Dim result As New XElement(XName.Get("control", ""))

		result.Add(<senderid><%= controlAuth.SenderID %></senderid>)
		result.Add(<password><%= controlAuth.Password %></password>)
		result.Add(<controlid><%= controlAuth.ControlID %></controlid>)
		' uniqueid is always sent as false.
		result.Add(<uniqueid>false</uniqueid>)
		result.Add(<dtdversion><%= version.GetStringValue %></dtdversion>)

		Return result
	End Function

	Friend Function CreateAuthElement(clientAuth As ClientAuthentication, Optional apiSessionInfo As APISession = Nothing) As XElement
		Dim result As XElement
		' A session ID from the APISession overrides the client's. Either one being Nothing or ""
		' selects the login branch, because VB string comparison treats Nothing as "".
		Dim sessionID = If(apiSessionInfo?.SessionID, clientAuth.SessionID)

		Select Case sessionID
			Case ""
				result = New XElement(XName.Get("authentication", ""))
				result.Add(<login>
							   <userid><%= clientAuth.UserID %></userid>
							   <companyid><%= clientAuth.CompanyID %></companyid>
							   <password><%= clientAuth.Password %></password>
						   </login>)

				Dim locationID = If(apiSessionInfo?.LocationID, clientAuth.LocationID)

				If Not locationID = "" Then
					Dim xLocationID = <locationid><%= locationID %></locationid>

					result.<login>(0).Add(xLocationID)
				End If

				If Not clientAuth.ClientID = "" Then
					Dim xClientId = <clientid><%= clientAuth.ClientID %></clientid>

					result.<login>(0).Add(xClientId)
				End If

				' This check runs after both elements are added. When both IDs are non-empty, the
				' exception escapes CreateRequestPayload and no document is returned.
				If Not clientAuth.ClientID = "" And Not locationID = "" Then
					Throw New Exception("Cannot specify both location ID and client ID for Intacct login.")
				End If

			Case Else
				result = New XElement(XName.Get("authentication", ""))
				' With a session, only the session ID is sent, and no user, company or location
				' appears in the authentication element.
				result.Add(<sessionid><%= sessionID %></sessionid>)
		End Select


		Return result
	End Function

	Friend Function CreateContentElement(controlid As String, functionXML As XElement) As XElement
		Dim result As XElement

		result = <content>
					 <function controlid=<%= controlid %>></function>
				 </content>

		' The template holds exactly one function element, so index 0 is always the one receiving
		' the function XML.
		result...<function>(0).Add(functionXML)
		Return result
	End Function
End Class
