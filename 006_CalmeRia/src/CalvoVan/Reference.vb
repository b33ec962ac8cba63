Option Strict On
Option Explicit On


Namespace CalvoVan
    
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="QBOIntuitEntity", [Namespace]:="http://schemas.datacontract.org/2004/07/CalvoVan.Objects.IPPConversi"& _ 
        "ons"),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(CalmeRia.CalvoVan.QBOTransaction)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(CalmeRia.CalvoVan.QBOPurchaseByVendor)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(CalmeRia.CalvoVan.QBOBill)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(CalmeRia.CalvoVan.QBOVendorCredit)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(CalmeRia.CalvoVan.QBOBillPayment)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(CalmeRia.CalvoVan.QBOJournalEntry)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(CalmeRia.CalvoVan.QBOSalesTransaction)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(CalmeRia.CalvoVan.QBOClass)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(CalmeRia.CalvoVan.QBODepartment)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(CalmeRia.CalvoVan.QBOItem)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(CalmeRia.CalvoVan.QBONameBase)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(CalmeRia.CalvoVan.QBOVendor)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(CalmeRia.CalvoVan.QBOCustomer)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(CalmeRia.CalvoVan.QBOCompanyInfo)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(CalmeRia.CalvoVan.QBOCompanyCurrency)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(CalmeRia.CalvoVan.QBOExchangeRate)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(CalmeRia.CalvoVan.QBOPreferences)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(CalmeRia.CalvoVan.QBOTerm)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(CalmeRia.CalvoVan.QBOTaxCode)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(CalmeRia.CalvoVan.QBOAccount))>  _
    Partial Public Class QBOIntuitEntity
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' The classic Serializable formatters skip this field. The data contract serializer fills
        ''' it through IExtensibleDataObject with any incoming elements this class has no member
        ''' for, and writes them back out on the next serialization, so unknown fields survive a
        ''' round trip.
        ''' </summary>
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' OptionalField lets a classic formatter read a stream that lacks this field, leaving it
        ''' at its default; the data contract serializer looks only at the DataMember attributes on
        ''' the properties.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private IdField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private MetaDataField As CalmeRia.CalvoVan.QBOModificationMetaData
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private SyncTokenField As String
        
        ''' <summary>
        ''' An enum value type, so it reads as the enum's zero value until a message or a caller
        ''' sets it.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private statusField As CalmeRia.CalvoVan.Enums.EntityStatusEnum
        
        ''' <summary>
        ''' Serialized as its own element, and nothing here links it to status: setting status
        ''' leaves this flag unchanged, so the two must be set separately.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private statusSpecifiedField As Boolean
        
        ''' <summary>
        ''' Browsable(false) hides this from property grids, and unlike the data members its setter
        ''' raises no PropertyChanged event.
        ''' </summary>
        <Global.System.ComponentModel.BrowsableAttribute(false)>  _
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        ''' <summary>
        ''' A DataMember with no Name uses the property name as the element name, casing included,
        ''' so the lower-case status and statusSpecified travel in lower case.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Id() As String
            Get
                Return Me.IdField
            End Get
            Set
                ' This is a reference comparison, not string equality. Assigning an equal string
                ' held in another instance still stores it and raises the event, while assigning
                ' the same instance, or Nothing over Nothing, does neither.
                If (Object.ReferenceEquals(Me.IdField, value) <> true) Then
                    Me.IdField = value
                    Me.RaisePropertyChanged("Id")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property MetaData() As CalmeRia.CalvoVan.QBOModificationMetaData
            Get
                Return Me.MetaDataField
            End Get
            Set
                ' Compared by reference, so editing CreateTime on the existing metadata object
                ' raises only that object's own event; listeners here hear of MetaData only when a
                ' different object is assigned.
                If (Object.ReferenceEquals(Me.MetaDataField, value) <> true) Then
                    Me.MetaDataField = value
                    Me.RaisePropertyChanged("MetaData")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property SyncToken() As String
            Get
                Return Me.SyncTokenField
            End Get
            Set
                If (Object.ReferenceEquals(Me.SyncTokenField, value) <> true) Then
                    Me.SyncTokenField = value
                    Me.RaisePropertyChanged("SyncToken")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property status() As CalmeRia.CalvoVan.Enums.EntityStatusEnum
            Get
                Return Me.statusField
            End Get
            Set
                ' Value types are compared with Equals, so setting the status already held is a
                ' no-op that raises no event.
                If (Me.statusField.Equals(value) <> true) Then
                    Me.statusField = value
                    Me.RaisePropertyChanged("status")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property statusSpecified() As Boolean
            Get
                Return Me.statusSpecifiedField
            End Get
            Set
                If (Me.statusSpecifiedField.Equals(value) <> true) Then
                    Me.statusSpecifiedField = value
                    Me.RaisePropertyChanged("statusSpecified")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' VB backs this event with a hidden PropertyChangedEvent field, which RaisePropertyChanged
        ''' reads directly. Every setter in this class, and in the transaction classes that inherit
        ''' from it, fires through this one event.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Protected so that derived contract classes such as QBOTransaction reuse this helper and
        ''' this event for their own properties rather than declaring their own.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' Copies the delegate into a local first, so a handler removed by another thread
            ' between the Nothing test and the call cannot leave a null delegate to invoke.
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="QBOModificationMetaData", [Namespace]:="http://schemas.datacontract.org/2004/07/CalvoVan.Objects.IPPConversi"& _ 
        "ons")>  _
    Partial Public Class QBOModificationMetaData
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Same round-trip store as in QBOIntuitEntity. This class derives straight from Object, so
        ''' it declares its own store, its own event and its own RaisePropertyChanged.
        ''' </summary>
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' Date is a value type, so a timestamp absent from the message reads as Date.MinValue
        ''' rather than Nothing.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private CreateTimeField As Date
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private LastUpdatedTimeField As Date
        
        <Global.System.ComponentModel.BrowsableAttribute(false)>  _
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property CreateTime() As Date
            Get
                Return Me.CreateTimeField
            End Get
            Set
                ' DateTime.Equals compares ticks only. Assigning the same instant with a different
                ' Kind, such as Utc over Local with equal ticks, therefore keeps the old value and
                ' its Kind and raises no event.
                If (Me.CreateTimeField.Equals(value) <> true) Then
                    Me.CreateTimeField = value
                    Me.RaisePropertyChanged("CreateTime")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Set on its own; nothing here compares it with CreateTime or requires it to be the later
        ''' of the two.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property LastUpdatedTime() As Date
            Get
                Return Me.LastUpdatedTimeField
            End Get
            Set
                If (Me.LastUpdatedTimeField.Equals(value) <> true) Then
                    Me.LastUpdatedTimeField = value
                    Me.RaisePropertyChanged("LastUpdatedTime")
                End If
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="QBOTransaction", [Namespace]:="http://schemas.datacontract.org/2004/07/CalvoVan.Objects.IPPConversi"& _ 
        "ons"),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(CalmeRia.CalvoVan.QBOPurchaseByVendor)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(CalmeRia.CalvoVan.QBOBill)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(CalmeRia.CalvoVan.QBOVendorCredit)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(CalmeRia.CalvoVan.QBOBillPayment)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(CalmeRia.CalvoVan.QBOJournalEntry)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(CalmeRia.CalvoVan.QBOSalesTransaction))>  _
    Partial Public Class QBOTransaction
        Inherits CalmeRia.CalvoVan.QBOIntuitEntity
        
        ''' <summary>
        ''' QBOTransaction adds transaction fields to the inherited Id, MetaData, SyncToken and
        ''' status members. Under data contract ordering, base-class members are written before
        ''' these.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private CurrencyRefField As CalmeRia.CalvoVan.QBOReferenceType
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private DepartmentRefField As CalmeRia.CalvoVan.QBOReferenceType
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private DocNumberField As String
        
        ''' <summary>
        ''' Decimal defaults to 0, so a message without an exchange rate reads as 0 here, the same
        ''' as an explicit zero.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ExchangeRateField As Decimal
        
        ''' <summary>
        ''' Starts as Nothing, not an empty list, when the message carries no Line element or the
        ''' object is built in code, so test for Nothing before iterating.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private LineField As System.Collections.Generic.List(Of CalmeRia.CalvoVan.QBOLine)
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private LinkedTxnField As System.Collections.Generic.List(Of CalmeRia.CalvoVan.QBOLinkedTxn)
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private PrivateNoteField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private TxnDateField As Date
        
        ''' <summary>
        ''' Kept as free text rather than an enum, so any status string in the message is accepted
        ''' as is.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private TxnStatusField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private TxnTaxDetailField As CalmeRia.CalvoVan.QBOTxnTaxDetail
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property CurrencyRef() As CalmeRia.CalvoVan.QBOReferenceType
            Get
                Return Me.CurrencyRefField
            End Get
            Set
                ' Reference-typed members are replaced whole. CurrencyRef and DepartmentRef notify
                ' only when a different QBOReferenceType object is assigned, never when the
                ' existing one is edited.
                If (Object.ReferenceEquals(Me.CurrencyRefField, value) <> true) Then
                    Me.CurrencyRefField = value
                    Me.RaisePropertyChanged("CurrencyRef")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property DepartmentRef() As CalmeRia.CalvoVan.QBOReferenceType
            Get
                Return Me.DepartmentRefField
            End Get
            Set
                If (Object.ReferenceEquals(Me.DepartmentRefField, value) <> true) Then
                    Me.DepartmentRefField = value
                    Me.RaisePropertyChanged("DepartmentRef")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Stored exactly as given; this setter checks no length or format.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property DocNumber() As String
            Get
                Return Me.DocNumberField
            End Get
            Set
                If (Object.ReferenceEquals(Me.DocNumberField, value) <> true) Then
                    Me.DocNumberField = value
                    Me.RaisePropertyChanged("DocNumber")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property ExchangeRate() As Decimal
            Get
                Return Me.ExchangeRateField
            End Get
            Set
                ' Decimal.Equals compares numeric value only. Assigning 1.00 while 1.0 is held
                ' counts as no change: the event is skipped and the stored value keeps its old
                ' scale, printing as 1.0.
                If (Me.ExchangeRateField.Equals(value) <> true) Then
                    Me.ExchangeRateField = value
                    Me.RaisePropertyChanged("ExchangeRate")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Line() As System.Collections.Generic.List(Of CalmeRia.CalvoVan.QBOLine)
            Get
                Return Me.LineField
            End Get
            Set
                ' Holds the list object itself. Adding or removing lines changes its contents
                ' without passing through this setter, so those edits raise no PropertyChanged.
                If (Object.ReferenceEquals(Me.LineField, value) <> true) Then
                    Me.LineField = value
                    Me.RaisePropertyChanged("Line")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property LinkedTxn() As System.Collections.Generic.List(Of CalmeRia.CalvoVan.QBOLinkedTxn)
            Get
                Return Me.LinkedTxnField
            End Get
            Set
                ' Same whole-list rule as Line: edits to the items of the current list raise
                ' nothing, and only a new list object notifies.
                If (Object.ReferenceEquals(Me.LinkedTxnField, value) <> true) Then
                    Me.LinkedTxnField = value
                    Me.RaisePropertyChanged("LinkedTxn")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property PrivateNote() As String
            Get
                Return Me.PrivateNoteField
            End Get
            Set
                If (Object.ReferenceEquals(Me.PrivateNoteField, value) <> true) Then
                    Me.PrivateNoteField = value
                    Me.RaisePropertyChanged("PrivateNote")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Carries the time part as well. Assigning midnight over noon of the same day changes the
        ''' ticks, so it counts as a change and raises the event.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property TxnDate() As Date
            Get
                Return Me.TxnDateField
            End Get
            Set
                If (Me.TxnDateField.Equals(value) <> true) Then
                    Me.TxnDateField = value
                    Me.RaisePropertyChanged("TxnDate")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property TxnStatus() As String
            Get
                Return Me.TxnStatusField
            End Get
            Set
                If (Object.ReferenceEquals(Me.TxnStatusField, value) <> true) Then
                    Me.TxnStatusField = value
                    Me.RaisePropertyChanged("TxnStatus")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property TxnTaxDetail() As CalmeRia.CalvoVan.QBOTxnTaxDetail
            Get
                Return Me.TxnTaxDetailField
            End Get
            Set
                If (Object.ReferenceEquals(Me.TxnTaxDetailField, value) <> true) Then
                    Me.TxnTaxDetailField = value
                    Me.RaisePropertyChanged("TxnTaxDetail")
                End If
            End Set
        End Property
    End Class
    
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="QBOPurchaseByVendor", [Namespace]:="http://schemas.datacontract.org/2004/07/CalvoVan.Objects.IPPConversi"& _ 
        "ons"),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(CalmeRia.CalvoVan.QBOBill)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(CalmeRia.CalvoVan.QBOVendorCredit))>  _
    Partial Public Class QBOPurchaseByVendor
        Inherits CalmeRia.CalvoVan.QBOTransaction
        
        ''' <summary>
        ''' These members are serialized after all QBOTransaction and QBOIntuitEntity members.
        ''' QBOBill and QBOVendorCredit are listed as known types, so a member typed as this class
        ''' can carry either, and QBOVendorCredit adds no members of its own.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private APAccountRefField As CalmeRia.CalvoVan.QBOReferenceType
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private MemoField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private VendorRefField As CalmeRia.CalvoVan.QBOReferenceType
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property APAccountRef() As CalmeRia.CalvoVan.QBOReferenceType
            Get
                Return Me.APAccountRefField
            End Get
            Set
                If (Object.ReferenceEquals(Me.APAccountRefField, value) <> true) Then
                    Me.APAccountRefField = value
                    Me.RaisePropertyChanged("APAccountRef")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' A separate member from the inherited PrivateNote; both are serialized, and neither
        ''' setter copies its value to the other.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Memo() As String
            Get
                Return Me.MemoField
            End Get
            Set
                If (Object.ReferenceEquals(Me.MemoField, value) <> true) Then
                    Me.MemoField = value
                    Me.RaisePropertyChanged("Memo")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Compared by reference like APAccountRef, so changing the Id inside the current VendorRef
        ''' object raises nothing on this class.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property VendorRef() As CalmeRia.CalvoVan.QBOReferenceType
            Get
                Return Me.VendorRefField
            End Get
            Set
                If (Object.ReferenceEquals(Me.VendorRefField, value) <> true) Then
                    Me.VendorRefField = value
                    Me.RaisePropertyChanged("VendorRef")
                End If
            End Set
        End Property
    End Class
    
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="QBOBill", [Namespace]:="http://schemas.datacontract.org/2004/07/CalvoVan.Objects.IPPConversi"& _ 
        "ons")>  _
    Partial Public Class QBOBill
        Inherits CalmeRia.CalvoVan.QBOPurchaseByVendor
        
        ''' <summary>
        ''' Like TxnDate, a missing due date reads as Date.MinValue, so through this property an
        ''' absent date looks the same as that value.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private DueDateField As Date
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property DueDate() As Date
            Get
                Return Me.DueDateField
            End Get
            Set
                ' DateTime.Equals compares ticks, so reassigning the same due date raises no
                ' event, even when its Kind differs.
                If (Me.DueDateField.Equals(value) <> true) Then
                    Me.DueDateField = value
                    Me.RaisePropertyChanged("DueDate")
                End If
            End Set
        End Property
    End Class
    
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="QBOVendorCredit", [Namespace]:="http://schemas.datacontract.org/2004/07/CalvoVan.Objects.IPPConversi"& _ 
        "ons")>  _
    Partial Public Class QBOVendorCredit
        Inherits CalmeRia.CalvoVan.QBOPurchaseByVendor
    End Class
End Namespace
