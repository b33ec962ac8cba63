Option Strict On
Option Explicit On

Imports System
Imports System.ServiceModel
Imports System.ComponentModel

Namespace CalvoVan
    
    ''' <summary>
    ''' Contract the client implements to receive calls pushed by the service over a duplex channel.
    ''' Every operation is one-way, so each is a Sub: the service does not wait for a handler to
    ''' finish, and an exception raised in a handler is not returned to it. Incoming messages are
    ''' matched to methods by their Action string and to parameters by their declared names, so
    ''' renaming either one stops delivery.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Interface IServiceCallback
        
        ''' <summary>
        ''' SendResult and SendHelloWorldResult each carry a single string, so the contract does not
        ''' check any structure inside result.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(IsOneWay:=true, Action:="http://tempuri.org/IService/SendResult")>  _
        Sub SendResult(ByVal result As String)
        
        <System.ServiceModel.OperationContractAttribute(IsOneWay:=true, Action:="http://tempuri.org/IService/SendHelloWorldResult")>  _
        Sub SendHelloWorldResult(ByVal result As String)
        
        ''' <summary>
        ''' Created and Updated alerts each deliver one complete record rather than a list, while
        ''' the matching Send operation delivers many records at once.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(IsOneWay:=true, Action:="http://tempuri.org/IService/AlertAccountCreated")>  _
        Sub AlertAccountCreated(ByVal account As QBOAccount)
        
        ''' <summary>
        ''' totalCount travels separately from the list, and nothing in the contract ties it to
        ''' accounts.Count, so a handler should not assume the two are equal. The other Send
        ''' operations that take a totalCount have the same shape.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(IsOneWay:=true, Action:="http://tempuri.org/IService/SendAccounts")>  _
        Sub SendAccounts(ByVal accounts As System.Collections.Generic.List(Of QBOAccount), ByVal totalCount As Integer)
        
        <System.ServiceModel.OperationContractAttribute(IsOneWay:=true, Action:="http://tempuri.org/IService/AlertAccountUpdated")>  _
        Sub AlertAccountUpdated(ByVal account As QBOAccount)
        
        <System.ServiceModel.OperationContractAttribute(IsOneWay:=true, Action:="http://tempuri.org/IService/AlertBillCreated")>  _
        Sub AlertBillCreated(ByVal bill As QBOBill)
        
        <System.ServiceModel.OperationContractAttribute(IsOneWay:=true, Action:="http://tempuri.org/IService/SendBills")>  _
        Sub SendBills(ByVal bills As System.Collections.Generic.List(Of QBOBill), ByVal totalCount As Integer)
        
        ''' <summary>
        ''' A deletion arrives as the full QBOBill object, not just a key. Only bills, bill
        ''' payments, journal entries, sales transactions and vendor credits have a Deleted alert
        ''' here.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(IsOneWay:=true, Action:="http://tempuri.org/IService/AlertBillDeleted")>  _
        Sub AlertBillDeleted(ByVal bill As QBOBill)
        
        ''' <summary>
        ''' Bill payments have Created and Deleted alerts but no Send operation, so this contract
        ''' has no way to deliver them as a list.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(IsOneWay:=true, Action:="http://tempuri.org/IService/AlertBillPaymentCreated")>  _
        Sub AlertBillPaymentCreated(ByVal billPayment As QBOBillPayment)
        
        <System.ServiceModel.OperationContractAttribute(IsOneWay:=true, Action:="http://tempuri.org/IService/AlertBillPaymentDeleted")>  _
        Sub AlertBillPaymentDeleted(ByVal billPayment As QBOBillPayment)
        
        ''' <summary>
        ''' The parameter is named qboClass because Class is a reserved word in Visual Basic. That
        ''' name is also the wire element name, so it cannot be changed on this side alone.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(IsOneWay:=true, Action:="http://tempuri.org/IService/AlertClassCreated")>  _
        Sub AlertClassCreated(ByVal qboClass As QBOClass)
        
        <System.ServiceModel.OperationContractAttribute(IsOneWay:=true, Action:="http://tempuri.org/IService/SendClasses")>  _
        Sub SendClasses(ByVal classes As System.Collections.Generic.List(Of QBOClass), ByVal totalCount As Integer)
        
        <System.ServiceModel.OperationContractAttribute(IsOneWay:=true, Action:="http://tempuri.org/IService/AlertClassUpdated")>  _
        Sub AlertClassUpdated(ByVal qboClass As QBOClass)
        
        <System.ServiceModel.OperationContractAttribute(IsOneWay:=true, Action:="http://tempuri.org/IService/AlertDepartmentCreated")>  _
        Sub AlertDepartmentCreated(ByVal department As QBODepartment)
        
        <System.ServiceModel.OperationContractAttribute(IsOneWay:=true, Action:="http://tempuri.org/IService/SendDepartments")>  _
        Sub SendDepartments(ByVal departments As System.Collections.Generic.List(Of QBODepartment), ByVal totalCount As Integer)
        
        <System.ServiceModel.OperationContractAttribute(IsOneWay:=true, Action:="http://tempuri.org/IService/AlertDepartmentUpdated")>  _
        Sub AlertDepartmentUpdated(ByVal department As QBODepartment)
        
        <System.ServiceModel.OperationContractAttribute(IsOneWay:=true, Action:="http://tempuri.org/IService/AlertItemCreated")>  _
        Sub AlertItemCreated(ByVal item As QBOItem)
        
        <System.ServiceModel.OperationContractAttribute(IsOneWay:=true, Action:="http://tempuri.org/IService/SendItems")>  _
        Sub SendItems(ByVal items As System.Collections.Generic.List(Of QBOItem), ByVal totalCount As Integer)
        
        <System.ServiceModel.OperationContractAttribute(IsOneWay:=true, Action:="http://tempuri.org/IService/AlertItemUpdated")>  _
        Sub AlertItemUpdated(ByVal item As QBOItem)
        
        <System.ServiceModel.OperationContractAttribute(IsOneWay:=true, Action:="http://tempuri.org/IService/AlertJournalEntryCreated")>  _
        Sub AlertJournalEntryCreated(ByVal journalEntry As QBOJournalEntry)
        
        <System.ServiceModel.OperationContractAttribute(IsOneWay:=true, Action:="http://tempuri.org/IService/SendJournalEntries")>  _
        Sub SendJournalEntries(ByVal journalEntries As System.Collections.Generic.List(Of QBOJournalEntry), ByVal totalCount As Integer)
        
        <System.ServiceModel.OperationContractAttribute(IsOneWay:=true, Action:="http://tempuri.org/IService/AlertJournalEntryDeleted")>  _
        Sub AlertJournalEntryDeleted(ByVal journalEntry As QBOJournalEntry)
        
        ''' <summary>
        ''' Sales transactions are the only record type with Created, Updated and Deleted alerts.
        ''' They are also delivered in bulk through SendSalesTransactions.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(IsOneWay:=true, Action:="http://tempuri.org/IService/AlertSalesTransactionCreated")>  _
        Sub AlertSalesTransactionCreated(ByVal salesTransaction As QBOSalesTransaction)
        
        <System.ServiceModel.OperationContractAttribute(IsOneWay:=true, Action:="http://tempuri.org/IService/AlertSalesTransactionUpdated")>  _
        Sub AlertSalesTransactionUpdated(ByVal salesTransaction As QBOSalesTransaction)
        
        <System.ServiceModel.OperationContractAttribute(IsOneWay:=true, Action:="http://tempuri.org/IService/AlertSalesTransactionDeleted")>  _
        Sub AlertSalesTransactionDeleted(ByVal salesTransaction As QBOSalesTransaction)
        
        <System.ServiceModel.OperationContractAttribute(IsOneWay:=true, Action:="http://tempuri.org/IService/AlertVendorCreated")>  _
        Sub AlertVendorCreated(ByVal vendor As QBOVendor)
        
        <System.ServiceModel.OperationContractAttribute(IsOneWay:=true, Action:="http://tempuri.org/IService/SendVendors")>  _
        Sub SendVendors(ByVal vendors As System.Collections.Generic.List(Of QBOVendor), ByVal totalCount As Integer)
        
        <System.ServiceModel.OperationContractAttribute(IsOneWay:=true, Action:="http://tempuri.org/IService/AlertVendorUpdated")>  _
        Sub AlertVendorUpdated(ByVal vendor As QBOVendor)
        
        <System.ServiceModel.OperationContractAttribute(IsOneWay:=true, Action:="http://tempuri.org/IService/AlertVendorCreditCreated")>  _
        Sub AlertVendorCreditCreated(ByVal vendorCredit As QBOVendorCredit)
        
        <System.ServiceModel.OperationContractAttribute(IsOneWay:=true, Action:="http://tempuri.org/IService/SendVendorCredits")>  _
        Sub SendVendorCredits(ByVal vendorCredits As System.Collections.Generic.List(Of QBOVendorCredit), ByVal totalCount As Integer)
        
        <System.ServiceModel.OperationContractAttribute(IsOneWay:=true, Action:="http://tempuri.org/IService/AlertVendorCreditDeleted")>  _
        Sub AlertVendorCreditDeleted(ByVal vendorCredit As QBOVendorCredit)
        
        ''' <summary>
        ''' Carries a single BatchItemExecutionResult. SendBatchExecutionResults carries a list of
        ''' the same type and, unlike most list operations here, has no totalCount.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(IsOneWay:=true, Action:="http://tempuri.org/IService/SendBatchItemExecutionResponse")>  _
        Sub SendBatchItemExecutionResponse(ByVal result As CalmeRia.CalvoVan.BatchItemExecutionResult)
        
        <System.ServiceModel.OperationContractAttribute(IsOneWay:=true, Action:="http://tempuri.org/IService/SendBatchExecutionResults")>  _
        Sub SendBatchExecutionResults(ByVal results As System.Collections.Generic.List(Of CalmeRia.CalvoVan.BatchItemExecutionResult))
        
        <System.ServiceModel.OperationContractAttribute(IsOneWay:=true, Action:="http://tempuri.org/IService/SendCompanyInfo")>  _
        Sub SendCompanyInfo(ByVal companyInfo As CalmeRia.CalvoVan.QBOCompanyInfo)
        
        ''' <summary>
        ''' Currencies, terms and tax codes arrive as plain lists with no totalCount, so the list
        ''' itself is the only size information for them.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(IsOneWay:=true, Action:="http://tempuri.org/IService/SendCurrencies")>  _
        Sub SendCurrencies(ByVal currencies As System.Collections.Generic.List(Of CalmeRia.CalvoVan.QBOCompanyCurrency))
        
        ''' <summary>
        ''' Customers arrive only through this bulk operation; the contract has no customer alerts.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(IsOneWay:=true, Action:="http://tempuri.org/IService/SendCustomers")>  _
        Sub SendCustomers(ByVal customers As System.Collections.Generic.List(Of QBOCustomer), ByVal totalCount As Integer)
        
        <System.ServiceModel.OperationContractAttribute(IsOneWay:=true, Action:="http://tempuri.org/IService/SendSalesTransactions")>  _
        Sub SendSalesTransactions(ByVal salesTransactions As System.Collections.Generic.List(Of QBOSalesTransaction), ByVal totalCount As Integer)
        
        ''' <summary>
        ''' Preferences and company info are single objects rather than lists, so each call delivers
        ''' the whole set at once.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(IsOneWay:=true, Action:="http://tempuri.org/IService/SendPreferences")>  _
        Sub SendPreferences(ByVal preferences As QBOPreferences)
        
        <System.ServiceModel.OperationContractAttribute(IsOneWay:=true, Action:="http://tempuri.org/IService/SendTerms")>  _
        Sub SendTerms(ByVal terms As System.Collections.Generic.List(Of QBOTerm))
        
        <System.ServiceModel.OperationContractAttribute(IsOneWay:=true, Action:="http://tempuri.org/IService/SendTaxCodes")>  _
        Sub SendTaxCodes(ByVal taxCodes As System.Collections.Generic.List(Of QBOTaxCode))
        
        ''' <summary>
        ''' tokenRefreshed is passed alongside the token as a separate flag. Because the call is
        ''' one-way, the service gets no confirmation that the client received or stored the token.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(IsOneWay:=true, Action:="http://tempuri.org/IService/SetQBOTokenInfo")>  _
        Sub SetQBOTokenInfo(ByVal accessToken As QBOAccessToken, ByVal tokenRefreshed As Boolean)
        
        ''' <summary>
        ''' Errors reach the client as an ordinary one-way message carrying ExceptionDetails, not as
        ''' a WCF fault. Nothing is thrown on the client unless the handler itself chooses to throw.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(IsOneWay:=true, Action:="http://tempuri.org/IService/ThrowException")>  _
        Sub ThrowException(ByVal exceptionDetails As ExceptionDetails)
    End Interface
    
    ''' <summary>
    ''' Name and Namespace match the data contract of the framework's
    ''' System.ComponentModel.ListSortDirection, so this enum reads and writes the same XML as that
    ''' type. Inside CalmeRia.CalvoVan the name resolves to this enum rather than to the imported
    ''' framework enum.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="ListSortDirection", [Namespace]:="http://schemas.datacontract.org/2004/07/System.ComponentModel")>  _
    Public Enum ListSortDirection
        
        ''' <summary>
        ''' With EnumMember, a member is serialized by its name rather than its number. Renaming
        ''' Ascending or Descending therefore changes the wire value, and a value that matches no
        ''' member cannot be serialized.
        ''' </summary>
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        Ascending = 0
        
        ''' <summary>
        ''' The explicit values 0 and 1 keep the numbers fixed even if the members are reordered.
        ''' </summary>
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        Descending = 1
    End Enum
End Namespace
