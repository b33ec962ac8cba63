' The service side of the CalvoVan reference: the duplex contract IService, its client
' ServiceClient and the two data contracts the callback receives (BatchItemExecutionResult,
' ExceptionDetails), written as a service reference generates them. Every operation is one-way;
' the service answers through IServiceCallback (Reference.Callback.vb). The endpoint comes from the
' client configuration (system.serviceModel/client, contract CalvoVan.IService).
Option Strict On
Option Explicit On

Imports System.Collections.Generic

Namespace CalvoVan

    ''' <summary>
    ''' A client endpoint's contract attribute must carry ConfigurationName for the endpoint to be
    ''' found. CallbackContract means every proxy needs an InstanceContext wrapping an
    ''' IServiceCallback implementation, or the duplex channel cannot be built.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),
     System.ServiceModel.ServiceContractAttribute(ConfigurationName:="CalvoVan.IService", CallbackContract:=GetType(CalmeRia.CalvoVan.IServiceCallback))>
    Public Interface IService

        ''' <summary>
        ''' Each Action must equal the action the service dispatches on, so renaming a method must
        ''' keep its Action. A one-way call returns once the message is handed to the channel and
        ''' reports no service-side outcome.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(IsOneWay:=True, Action:="http://tempuri.org/IService/SetAccessToken")>
        Sub SetAccessToken(ByVal accessToken As QBOAccessToken)

        ''' <summary>
        ''' Takes one data object, which both sides must be able to serialize with the data contract
        ''' serializer.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(IsOneWay:=True, Action:="http://tempuri.org/IService/SetConnectionData")>
        Sub SetConnectionData(ByVal connectionData As QBOConnectionData)

        ''' <summary>
        ''' RevokeAccess, GetCompanyInfo and GetPreferences take no arguments, so their messages
        ''' carry nothing beyond the Action.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(IsOneWay:=True, Action:="http://tempuri.org/IService/RevokeAccess")>
        Sub RevokeAccess()

        <System.ServiceModel.OperationContractAttribute(IsOneWay:=True, Action:="http://tempuri.org/IService/GetCompanyInfo")>
        Sub GetCompanyInfo()

        <System.ServiceModel.OperationContractAttribute(IsOneWay:=True, Action:="http://tempuri.org/IService/GetPreferences")>
        Sub GetPreferences()

        ''' <summary>
        ''' GetCurrencies, GetTaxCodes and GetTerms take only a SQLQueryParams. Every Get operation
        ''' after them also sends a getTotalCount flag.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(IsOneWay:=True, Action:="http://tempuri.org/IService/GetCurrencies")>
        Sub GetCurrencies(ByVal queryParams As SQLQueryParams)

        <System.ServiceModel.OperationContractAttribute(IsOneWay:=True, Action:="http://tempuri.org/IService/GetTaxCodes")>
        Sub GetTaxCodes(ByVal queryParams As SQLQueryParams)

        <System.ServiceModel.OperationContractAttribute(IsOneWay:=True, Action:="http://tempuri.org/IService/GetTerms")>
        Sub GetTerms(ByVal queryParams As SQLQueryParams)

        ''' <summary>
        ''' Parameters are serialized by name in declared order, so renaming or reordering one
        ''' changes the message body. Client and service have to change together.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(IsOneWay:=True, Action:="http://tempuri.org/IService/GetAccounts")>
        Sub GetAccounts(ByVal queryParams As SQLQueryParams, ByVal getTotalCount As Boolean)

        ''' <summary>
        ''' Create operations send one object each and get no reply through this call. Any result
        ''' must come later on the callback channel.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(IsOneWay:=True, Action:="http://tempuri.org/IService/CreateAccount")>
        Sub CreateAccount(ByVal account As QBOAccount)

        <System.ServiceModel.OperationContractAttribute(IsOneWay:=True, Action:="http://tempuri.org/IService/GetBills")>
        Sub GetBills(ByVal queryParams As SQLQueryParams, ByVal getTotalCount As Boolean)

        <System.ServiceModel.OperationContractAttribute(IsOneWay:=True, Action:="http://tempuri.org/IService/CreateBill")>
        Sub CreateBill(ByVal bill As QBOBill)

        <System.ServiceModel.OperationContractAttribute(IsOneWay:=True, Action:="http://tempuri.org/IService/CreateBillPayment")>
        Sub CreateBillPayment(ByVal billPayment As QBOBillPayment)

        <System.ServiceModel.OperationContractAttribute(IsOneWay:=True, Action:="http://tempuri.org/IService/GetClasses")>
        Sub GetClasses(ByVal queryParams As SQLQueryParams, ByVal getTotalCount As Boolean)

        ''' <summary>
        ''' The parameter is named qboClass because Class is a reserved word in Visual Basic.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(IsOneWay:=True, Action:="http://tempuri.org/IService/CreateClass")>
        Sub CreateClass(ByVal qboClass As QBOClass)

        <System.ServiceModel.OperationContractAttribute(IsOneWay:=True, Action:="http://tempuri.org/IService/GetCustomers")>
        Sub GetCustomers(ByVal queryParams As SQLQueryParams, ByVal getTotalCount As Boolean)

        <System.ServiceModel.OperationContractAttribute(IsOneWay:=True, Action:="http://tempuri.org/IService/GetDepartments")>
        Sub GetDepartments(ByVal queryParams As SQLQueryParams, ByVal getTotalCount As Boolean)

        <System.ServiceModel.OperationContractAttribute(IsOneWay:=True, Action:="http://tempuri.org/IService/GetItems")>
        Sub GetItems(ByVal queryParams As SQLQueryParams, ByVal getTotalCount As Boolean)

        <System.ServiceModel.OperationContractAttribute(IsOneWay:=True, Action:="http://tempuri.org/IService/CreateItem")>
        Sub CreateItem(ByVal item As QBOItem)

        ''' <summary>
        ''' UpdateItem has the same signature as CreateItem, so only the Action string tells the
        ''' service to update rather than create.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(IsOneWay:=True, Action:="http://tempuri.org/IService/UpdateItem")>
        Sub UpdateItem(ByVal item As QBOItem)

        <System.ServiceModel.OperationContractAttribute(IsOneWay:=True, Action:="http://tempuri.org/IService/CreateJournalEntry")>
        Sub CreateJournalEntry(ByVal journalEntry As QBOJournalEntry)

        ''' <summary>
        ''' The whole list travels in one message, so it is bounded by the receiving binding's
        ''' message size limits. CreateJournalEntry sends a single entry.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(IsOneWay:=True, Action:="http://tempuri.org/IService/CreateJournalEntries")>
        Sub CreateJournalEntries(ByVal journalEntries As List(Of QBOJournalEntry))

        ''' <summary>
        ''' onlyIncludeAcceptedSalesEstimates is sent with every transaction type, not only
        ''' estimates.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(IsOneWay:=True, Action:="http://tempuri.org/IService/GetSalesTransactions")>
        Sub GetSalesTransactions(ByVal transactionType As Enums.SalesTransactionTypeEnum, ByVal queryParams As SQLQueryParams, ByVal getTotalCount As Boolean, ByVal onlyIncludeAcceptedSalesEstimates As Boolean)

        ''' <summary>
        ''' CreateSalesTransaction and UpdateSalesTransaction take the object first and its type
        ''' second. GetSalesTransactions takes the type first.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(IsOneWay:=True, Action:="http://tempuri.org/IService/CreateSalesTransaction")>
        Sub CreateSalesTransaction(ByVal salesTransaction As QBOSalesTransaction, ByVal transactionType As Enums.SalesTransactionTypeEnum)

        <System.ServiceModel.OperationContractAttribute(IsOneWay:=True, Action:="http://tempuri.org/IService/UpdateSalesTransaction")>
        Sub UpdateSalesTransaction(ByVal salesTransaction As QBOSalesTransaction, ByVal transactionType As Enums.SalesTransactionTypeEnum)

        <System.ServiceModel.OperationContractAttribute(IsOneWay:=True, Action:="http://tempuri.org/IService/GetVendors")>
        Sub GetVendors(ByVal queryParams As SQLQueryParams, ByVal getTotalCount As Boolean)

        <System.ServiceModel.OperationContractAttribute(IsOneWay:=True, Action:="http://tempuri.org/IService/CreateVendor")>
        Sub CreateVendor(ByVal vendor As QBOVendor)

        <System.ServiceModel.OperationContractAttribute(IsOneWay:=True, Action:="http://tempuri.org/IService/GetVendorCredits")>
        Sub GetVendorCredits(ByVal queryParams As SQLQueryParams, ByVal getTotalCount As Boolean)

        <System.ServiceModel.OperationContractAttribute(IsOneWay:=True, Action:="http://tempuri.org/IService/CreateVendorCredit")>
        Sub CreateVendorCredit(ByVal vendorCredit As QBOVendorCredit)
    End Interface

    ''' <summary>
    ''' Combines the contract with IClientChannel, so one channel reference can call the operations
    ''' and also open, close and abort the channel.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>
    Public Interface IServiceChannel
        Inherits CalmeRia.CalvoVan.IService, System.ServiceModel.IClientChannel
    End Interface

    <System.Diagnostics.DebuggerStepThroughAttribute(),
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>
    Partial Public Class ServiceClient
        Inherits System.ServiceModel.DuplexClientBase(Of CalmeRia.CalvoVan.IService)
        Implements CalmeRia.CalvoVan.IService

        ''' <summary>
        ''' Uses the single client endpoint configured for the contract. If the configuration holds
        ''' more than one such endpoint, construction throws and the named overload must be used.
        ''' </summary>
        Public Sub New(ByVal callbackInstance As System.ServiceModel.InstanceContext)
            MyBase.New(callbackInstance)
        End Sub

        ''' <summary>
        ''' Selects the client endpoint whose name attribute equals endpointConfigurationName.
        ''' </summary>
        Public Sub New(ByVal callbackInstance As System.ServiceModel.InstanceContext, ByVal endpointConfigurationName As String)
            MyBase.New(callbackInstance, endpointConfigurationName)
        End Sub

        ''' <summary>
        ''' Reads no endpoint configuration. The binding passed in must support duplex communication
        ''' for callbacks to arrive.
        ''' </summary>
        Public Sub New(ByVal callbackInstance As System.ServiceModel.InstanceContext, ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(callbackInstance, binding, remoteAddress)
        End Sub

        ''' <summary>
        ''' Each method forwards to MyBase.Channel, which is opened on first use if not opened
        ''' already. Once the channel faults, later calls throw CommunicationObjectFaultedException,
        ''' and the client must be aborted and rebuilt.
        ''' </summary>
        Public Sub SetAccessToken(ByVal accessToken As QBOAccessToken) Implements IService.SetAccessToken
            MyBase.Channel.SetAccessToken(accessToken)
        End Sub

        Public Sub SetConnectionData(ByVal connectionData As QBOConnectionData) Implements IService.SetConnectionData
            MyBase.Channel.SetConnectionData(connectionData)
        End Sub

        Public Sub RevokeAccess() Implements IService.RevokeAccess
            MyBase.Channel.RevokeAccess()
        End Sub

        Public Sub GetCompanyInfo() Implements IService.GetCompanyInfo
            MyBase.Channel.GetCompanyInfo()
        End Sub

        Public Sub GetPreferences() Implements IService.GetPreferences
            MyBase.Channel.GetPreferences()
        End Sub

        ''' <summary>
        ''' Sends only the query parameters, matching the contract; the forwarding must mirror each
        ''' IService signature exactly.
        ''' </summary>
        Public Sub GetCurrencies(ByVal queryParams As SQLQueryParams) Implements IService.GetCurrencies
            MyBase.Channel.GetCurrencies(queryParams)
        End Sub

        Public Sub GetTaxCodes(ByVal queryParams As SQLQueryParams) Implements IService.GetTaxCodes
            MyBase.Channel.GetTaxCodes(queryParams)
        End Sub

        Public Sub GetTerms(ByVal queryParams As SQLQueryParams) Implements IService.GetTerms
            MyBase.Channel.GetTerms(queryParams)
        End Sub

        ''' <summary>
        ''' getTotalCount is passed through unchanged, with no local logic, so any paging rules live
        ''' in the service.
        ''' </summary>
        Public Sub GetAccounts(ByVal queryParams As SQLQueryParams, ByVal getTotalCount As Boolean) Implements IService.GetAccounts
            MyBase.Channel.GetAccounts(queryParams, getTotalCount)
        End Sub

        Public Sub CreateAccount(ByVal account As QBOAccount) Implements IService.CreateAccount
            MyBase.Channel.CreateAccount(account)
        End Sub

        Public Sub GetBills(ByVal queryParams As SQLQueryParams, ByVal getTotalCount As Boolean) Implements IService.GetBills
            MyBase.Channel.GetBills(queryParams, getTotalCount)
        End Sub

        Public Sub CreateBill(ByVal bill As QBOBill) Implements IService.CreateBill
            MyBase.Channel.CreateBill(bill)
        End Sub

        Public Sub CreateBillPayment(ByVal billPayment As QBOBillPayment) Implements IService.CreateBillPayment
            MyBase.Channel.CreateBillPayment(billPayment)
        End Sub

        Public Sub GetClasses(ByVal queryParams As SQLQueryParams, ByVal getTotalCount As Boolean) Implements IService.GetClasses
            MyBase.Channel.GetClasses(queryParams, getTotalCount)
        End Sub

        Public Sub CreateClass(ByVal qboClass As QBOClass) Implements IService.CreateClass
            MyBase.Channel.CreateClass(qboClass)
        End Sub

        Public Sub GetCustomers(ByVal queryParams As SQLQueryParams, ByVal getTotalCount As Boolean) Implements IService.GetCustomers
            MyBase.Channel.GetCustomers(queryParams, getTotalCount)
        End Sub

        Public Sub GetDepartments(ByVal queryParams As SQLQueryParams, ByVal getTotalCount As Boolean) Implements IService.GetDepartments
            MyBase.Channel.GetDepartments(queryParams, getTotalCount)
        End Sub

        Public Sub GetItems(ByVal queryParams As SQLQueryParams, ByVal getTotalCount As Boolean) Implements IService.GetItems
            MyBase.Channel.GetItems(queryParams, getTotalCount)
        End Sub

        Public Sub CreateItem(ByVal item As QBOItem) Implements IService.CreateItem
            MyBase.Channel.CreateItem(item)
        End Sub

        Public Sub UpdateItem(ByVal item As QBOItem) Implements IService.UpdateItem
            MyBase.Channel.UpdateItem(item)
        End Sub

        Public Sub CreateJournalEntry(ByVal journalEntry As QBOJournalEntry) Implements IService.CreateJournalEntry
            MyBase.Channel.CreateJournalEntry(journalEntry)
        End Sub

        Public Sub CreateJournalEntries(ByVal journalEntries As List(Of QBOJournalEntry)) Implements IService.CreateJournalEntries
            MyBase.Channel.CreateJournalEntries(journalEntries)
        End Sub

        ''' <summary>
        ''' The arguments are forwarded in declared order, so the contract and this method must be
        ''' edited together.
        ''' </summary>
        Public Sub GetSalesTransactions(ByVal transactionType As Enums.SalesTransactionTypeEnum, ByVal queryParams As SQLQueryParams, ByVal getTotalCount As Boolean, ByVal onlyIncludeAcceptedSalesEstimates As Boolean) Implements IService.GetSalesTransactions
            MyBase.Channel.GetSalesTransactions(transactionType, queryParams, getTotalCount, onlyIncludeAcceptedSalesEstimates)
        End Sub

        Public Sub CreateSalesTransaction(ByVal salesTransaction As QBOSalesTransaction, ByVal transactionType As Enums.SalesTransactionTypeEnum) Implements IService.CreateSalesTransaction
            MyBase.Channel.CreateSalesTransaction(salesTransaction, transactionType)
        End Sub

        ''' <summary>
        ''' Shares its parameter order with CreateSalesTransaction and is told apart only by the
        ''' Action on the contract.
        ''' </summary>
        Public Sub UpdateSalesTransaction(ByVal salesTransaction As QBOSalesTransaction, ByVal transactionType As Enums.SalesTransactionTypeEnum) Implements IService.UpdateSalesTransaction
            MyBase.Channel.UpdateSalesTransaction(salesTransaction, transactionType)
        End Sub

        Public Sub GetVendors(ByVal queryParams As SQLQueryParams, ByVal getTotalCount As Boolean) Implements IService.GetVendors
            MyBase.Channel.GetVendors(queryParams, getTotalCount)
        End Sub

        Public Sub CreateVendor(ByVal vendor As QBOVendor) Implements IService.CreateVendor
            MyBase.Channel.CreateVendor(vendor)
        End Sub

        Public Sub GetVendorCredits(ByVal queryParams As SQLQueryParams, ByVal getTotalCount As Boolean) Implements IService.GetVendorCredits
            MyBase.Channel.GetVendorCredits(queryParams, getTotalCount)
        End Sub

        ''' <summary>
        ''' A new operation needs an entry in IService with its own Action and a forwarding method
        ''' here, since ServiceClient implements the interface.
        ''' </summary>
        Public Sub CreateVendorCredit(ByVal vendorCredit As QBOVendorCredit) Implements IService.CreateVendorCredit
            MyBase.Channel.CreateVendorCredit(vendorCredit)
        End Sub
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),
     System.Runtime.Serialization.DataContractAttribute(Name:="BatchItemExecutionResult", [Namespace]:="http://schemas.datacontract.org/2004/07/CalvoVan.Objects"),
     System.SerializableAttribute()>
    Partial Public Class BatchItemExecutionResult
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject

        ''' <summary>
        ''' NonSerialized keeps the extension data out of the serialization enabled by the
        ''' Serializable attribute. The data contract serializer reaches it through ExtensionData
        ''' instead.
        ''' </summary>
        <System.NonSerializedAttribute()>
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject

        ''' <summary>
        ''' Holds members received from the service that this class does not declare, so they
        ''' survive if the object is sent back. It is Nothing for an object built locally.
        ''' </summary>
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = Value
            End Set
        End Property

        ''' <summary>
        ''' Data members go on the wire under their property names in the contract's namespace. A
        ''' renamed property would no longer be read from the service's messages and would keep its
        ''' default.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property EntityTypeName As String

        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property Message As String

        ''' <summary>
        ''' If the service omits Success, it stays False after deserialization.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property Success As Boolean
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),
     System.Runtime.Serialization.DataContractAttribute(Name:="ExceptionDetails", [Namespace]:="http://schemas.datacontract.org/2004/07/CalvoVan.Objects"),
     System.SerializableAttribute()>
    Partial Public Class ExceptionDetails
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject

        <System.NonSerializedAttribute()>
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject

        ''' <summary>
        ''' Uses the same extension-data round-trip as BatchItemExecutionResult, keeping members
        ''' this class does not declare.
        ''' </summary>
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = Value
            End Set
        End Property

        ''' <summary>
        ''' ActionAttempted, Message and TypeName are plain strings, and each is Nothing when the
        ''' service omits it.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property ActionAttempted As String

        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property Message As String

        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property TypeName As String
    End Class
End Namespace
