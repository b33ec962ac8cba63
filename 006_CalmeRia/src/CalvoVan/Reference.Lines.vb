Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports System.Xml.Serialization

Namespace CalvoVan
    
    ''' <summary>
    ''' Line record sent to and from the service. The serializer matches on the DataContract name
    ''' and namespace, not on the class name. The namespace literal is split with &amp; _ across two
    ''' lines, and the halves join into one string, so both halves must stay intact for the
    ''' service's payloads to bind to this type.
    ''' </summary>
    <System.Serializable(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="QBOLine", [Namespace]:="http://schemas.datacontract.org/2004/07/CalvoVan.Objects.IPPConv"& _ 
        "ersions")>  _
    Public Class QBOLine
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' NonSerialized keeps this out of binary serialization. It is reached only through
        ''' ExtensionData, where DataContractSerializer stores elements it does not recognise on
        ''' read and writes them back on the next write, so a round trip keeps fields this type does
        ''' not declare.
        ''' </summary>
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' OptionalField lets binary deserialization accept payloads that lack this field, leaving
        ''' it Nothing. The data contract path ignores this attribute and follows the DataMember on
        ''' the property.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private AccountBasedExpenseLineDetailField As QBOAccountBasedExpenseLineDetail
        
        ''' <summary>
        ''' Decimal defaults to 0, so a line whose Amount never arrived reads the same as one with a
        ''' zero amount. EmitDefaultValue is left at its default, so a 0 is still written out.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private AmountField As Decimal
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private DescriptionField As String
        
        ''' <summary>
        ''' Until set, this holds whichever member of Enums.LineDetailTypeEnum has underlying value
        ''' 0.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private DetailTypeField As Enums.LineDetailTypeEnum
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private DiscountLineDetailField As QBODiscountLineDetail
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ItemBasedExpenseLineDetailField As QBOItemBasedExpenseLineDetail
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private JournalEntryLineDetailField As QBOJournalEntryLineDetail
        
        ''' <summary>
        ''' Kept as text, so any ordering by it is a string ordering: "10" sorts before "2".
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private LineNumField As String
        
        ''' <summary>
        ''' Nothing here creates the list; it stays Nothing until assigned or filled by the
        ''' serializer, so callers must check before adding items.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private LinkedTxnField As System.Collections.Generic.List(Of QBOLinkedTxn)
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private SalesItemLineDetailField As QBOSalesItemLineDetail
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private TaxLineDetailField As QBOTaxLineDetail
        
        ''' <summary>
        ''' Raised synchronously on the thread that runs a setter, after the new value is already
        ''' stored. An exception from a handler escapes the setter but does not roll the value back.
        ''' </summary>
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")>  _
        Public Event PropertyChanged As Global.System.ComponentModel.PropertyChangedEventHandler Implements Global.System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' The setter stores whatever it is given, Nothing included, with no comparison and no
        ''' PropertyChanged, so extension data never reaches listeners.
        ''' </summary>
        <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")>  _
        Public Property ExtensionData() As Global.System.Runtime.Serialization.ExtensionDataObject Implements Global.System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        ''' <summary>
        ''' DataMember with no Name or Order names the element after the property and writes members
        ''' in alphabetical order, which matches how these properties run. On a read, the serializer
        ''' fills a new object through these setters, so they run then too, but no handler is
        ''' attached yet.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property AccountBasedExpenseLineDetail() As QBOAccountBasedExpenseLineDetail
            Get
                Return Me.AccountBasedExpenseLineDetailField
            End Get
            Set
                ' Compares by reference: assigning the same detail object again is silent, while a
                ' different object with identical contents is stored and raises the event.
                If (Object.ReferenceEquals(Me.AccountBasedExpenseLineDetailField, value) <> true) Then
                    Me.AccountBasedExpenseLineDetailField = value
                    Me.RaisePropertyChanged("AccountBasedExpenseLineDetail")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Amount() As Decimal
            Get
                Return Me.AmountField
            End Get
            Set
                ' Decimal.Equals compares numeric value and ignores scale. With Amount at 1.0,
                ' setting 1.00 counts as no change, so the stored value keeps one decimal place
                ' and no event fires; setting 1.01 stores it and raises "Amount".
                If (Me.AmountField.Equals(value) <> true) Then
                    Me.AmountField = value
                    Me.RaisePropertyChanged("Amount")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Description() As String
            Get
                Return Me.DescriptionField
            End Get
            Set
                ' Strings are compared by reference, not content, so a new String instance with
                ' the same text as the current one still raises "Description". Setting Nothing
                ' over Nothing does not.
                If (Object.ReferenceEquals(Me.DescriptionField, value) <> true) Then
                    Me.DescriptionField = value
                    Me.RaisePropertyChanged("Description")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Nothing here ties DetailType to which detail property is filled. All the detail
        ''' properties below can be set at once, and every one is serialized, Nothing ones as nil
        ''' elements, so keeping them consistent is left to the caller.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property DetailType() As Enums.LineDetailTypeEnum
            Get
                Return Me.DetailTypeField
            End Get
            Set
                ' Enum Equals compares the underlying value, so only a different member raises
                ' "DetailType".
                If (Me.DetailTypeField.Equals(value) <> true) Then
                    Me.DetailTypeField = value
                    Me.RaisePropertyChanged("DetailType")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' QBODiscountLineDetail declares no members of its own, so what it carries is defined on
        ''' QBODiscountOverride.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property DiscountLineDetail() As QBODiscountLineDetail
            Get
                Return Me.DiscountLineDetailField
            End Get
            Set
                If (Object.ReferenceEquals(Me.DiscountLineDetailField, value) <> true) Then
                    Me.DiscountLineDetailField = value
                    Me.RaisePropertyChanged("DiscountLineDetail")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property ItemBasedExpenseLineDetail() As QBOItemBasedExpenseLineDetail
            Get
                Return Me.ItemBasedExpenseLineDetailField
            End Get
            Set
                If (Object.ReferenceEquals(Me.ItemBasedExpenseLineDetailField, value) <> true) Then
                    Me.ItemBasedExpenseLineDetailField = value
                    Me.RaisePropertyChanged("ItemBasedExpenseLineDetail")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property JournalEntryLineDetail() As QBOJournalEntryLineDetail
            Get
                Return Me.JournalEntryLineDetailField
            End Get
            Set
                If (Object.ReferenceEquals(Me.JournalEntryLineDetailField, value) <> true) Then
                    Me.JournalEntryLineDetailField = value
                    Me.RaisePropertyChanged("JournalEntryLineDetail")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Same reference rule as Description: any new String instance raises "LineNum", even one
        ''' holding the same digits.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property LineNum() As String
            Get
                Return Me.LineNumField
            End Get
            Set
                If (Object.ReferenceEquals(Me.LineNumField, value) <> true) Then
                    Me.LineNumField = value
                    Me.RaisePropertyChanged("LineNum")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Only replacing the list raises "LinkedTxn". Add, Remove or editing an item inside the
        ''' existing list leaves this field unchanged and raises nothing.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property LinkedTxn() As System.Collections.Generic.List(Of QBOLinkedTxn)
            Get
                Return Me.LinkedTxnField
            End Get
            Set
                If (Object.ReferenceEquals(Me.LinkedTxnField, value) <> true) Then
                    Me.LinkedTxnField = value
                    Me.RaisePropertyChanged("LinkedTxn")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property SalesItemLineDetail() As QBOSalesItemLineDetail
            Get
                Return Me.SalesItemLineDetailField
            End Get
            Set
                If (Object.ReferenceEquals(Me.SalesItemLineDetailField, value) <> true) Then
                    Me.SalesItemLineDetailField = value
                    Me.RaisePropertyChanged("SalesItemLineDetail")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Each object raises only its own event. A handler on a QBOLine hears nothing when a field
        ''' inside its QBOTaxLineDetail changes, only when this reference is replaced.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property TaxLineDetail() As QBOTaxLineDetail
            Get
                Return Me.TaxLineDetailField
            End Get
            Set
                If (Object.ReferenceEquals(Me.TaxLineDetailField, value) <> true) Then
                    Me.TaxLineDetailField = value
                    Me.RaisePropertyChanged("TaxLineDetail")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Every setter calls this after storing its value; it builds a fresh
        ''' PropertyChangedEventArgs per call. VB's RaiseEvent does nothing when no handler is
        ''' attached, so no null check is needed. Protected lets a derived class raise the event for
        ''' its own properties.
        ''' </summary>
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")>  _
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New Global.System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Points a line at another transaction by id, optional line id and type; QBOLine keeps a list
    ''' of these. DebuggerStepThrough makes the debugger step over these members, so breakpoints
    ''' inside them are skipped when stepping.
    ''' </summary>
    <System.Serializable(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="QBOLinkedTxn", [Namespace]:="http://schemas.datacontract.org/2004/07/CalvoVan.Objects.IPPConv"& _ 
        "ersions")>  _
    Public Class QBOLinkedTxn
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Same round-trip store as on QBOLine. It is excluded from binary serialization, so
        ''' unknown elements survive only through the data contract path.
        ''' </summary>
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' Ids stay strings and are never parsed or checked here; empty and Nothing are both
        ''' accepted.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private TxnIdField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private TxnLineIdField As String
        
        ''' <summary>
        ''' This is a value type that defaults to the zero-valued member of Enums.TxnTypeEnum. A
        ''' link that arrived with no type cannot be told apart from one that sent that member.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private TxnTypeField As Enums.TxnTypeEnum
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")>  _
        Public Event PropertyChanged As Global.System.ComponentModel.PropertyChangedEventHandler Implements Global.System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")>  _
        Public Property ExtensionData() As Global.System.Runtime.Serialization.ExtensionDataObject Implements Global.System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        ''' <summary>
        ''' The reference comparison means assigning an equal but separate string still raises
        ''' "TxnId".
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property TxnId() As String
            Get
                Return Me.TxnIdField
            End Get
            Set
                If (Object.ReferenceEquals(Me.TxnIdField, value) <> true) Then
                    Me.TxnIdField = value
                    Me.RaisePropertyChanged("TxnId")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Nothing ties TxnLineId to TxnId; either can be set without the other.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property TxnLineId() As String
            Get
                Return Me.TxnLineIdField
            End Get
            Set
                If (Object.ReferenceEquals(Me.TxnLineIdField, value) <> true) Then
                    Me.TxnLineIdField = value
                    Me.RaisePropertyChanged("TxnLineId")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property TxnType() As Enums.TxnTypeEnum
            Get
                Return Me.TxnTypeField
            End Get
            Set
                If (Me.TxnTypeField.Equals(value) <> true) Then
                    Me.TxnTypeField = value
                    Me.RaisePropertyChanged("TxnType")
                End If
            End Set
        End Property
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")>  _
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New Global.System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Expense detail that holds only an account reference and a class reference. The amount stays
    ''' on the QBOLine that points here.
    ''' </summary>
    <System.Serializable(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="QBOAccountBasedExpenseLineDetail", [Namespace]:="http://schemas.datacontract.org/2004/07/CalvoVan.Objects.IPPCo"& _ 
        "nversions")>  _
    Public Class QBOAccountBasedExpenseLineDetail
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' Both references start as Nothing. The setters accept Nothing, and it is written as a nil
        ''' element.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private AccountRefField As QBOReferenceType
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ClassRefField As QBOReferenceType
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")>  _
        Public Event PropertyChanged As Global.System.ComponentModel.PropertyChangedEventHandler Implements Global.System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")>  _
        Public Property ExtensionData() As Global.System.Runtime.Serialization.ExtensionDataObject Implements Global.System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property AccountRef() As QBOReferenceType
            Get
                Return Me.AccountRefField
            End Get
            Set
                ' Replacing the reference raises "AccountRef", but changing a field inside the
                ' existing QBOReferenceType raises nothing here.
                If (Object.ReferenceEquals(Me.AccountRefField, value) <> true) Then
                    Me.AccountRefField = value
                    Me.RaisePropertyChanged("AccountRef")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property ClassRef() As QBOReferenceType
            Get
                Return Me.ClassRefField
            End Get
            Set
                If (Object.ReferenceEquals(Me.ClassRefField, value) <> true) Then
                    Me.ClassRefField = value
                    Me.RaisePropertyChanged("ClassRef")
                End If
            End Set
        End Property
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")>  _
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New Global.System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Carries only its own contract name. Its data members come from QBODiscountOverride and are
    ''' written under that base type's contract, ahead of this class's members, of which it has
    ''' none.
    ''' </summary>
    <System.Serializable(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="QBODiscountLineDetail", [Namespace]:="http://schemas.datacontract.org/2004/07/CalvoVan.Objects.IPPCon"& _ 
        "versions")>  _
    Public Class QBODiscountLineDetail
        Inherits QBODiscountOverride
    End Class
    
    ''' <summary>
    ''' Adds nothing to QBOItemLineDetail. The separate type gives it a wire name distinct from
    ''' QBOSalesItemLineDetail, which shares the same base.
    ''' </summary>
    <System.Serializable(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="QBOItemBasedExpenseLineDetail", [Namespace]:="http://schemas.datacontract.org/2004/07/CalvoVan.Objects.IPPCon"& _ 
        "versions")>  _
    Public Class QBOItemBasedExpenseLineDetail
        Inherits QBOItemLineDetail
    End Class
    
    ''' <summary>
    ''' Journal entry detail with account, class and entity references plus a posting type. It
    ''' derives directly from Object and implements extension data and change notification itself.
    ''' </summary>
    <System.Serializable(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="QBOJournalEntryLineDetail", [Namespace]:="http://schemas.datacontract.org/2004/07/CalvoVan.Objects.IPPC"& _ 
        "onversions")>  _
    Public Class QBOJournalEntryLineDetail
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private AccountRefField As QBOReferenceType
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ClassRefField As QBOReferenceType
        
        ''' <summary>
        ''' Typed QBOEntityTypeRef, not QBOReferenceType like the other two references, so the two
        ''' are not interchangeable here.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private EntityField As QBOEntityTypeRef
        
        ''' <summary>
        ''' PostingType is a value type, so an unset detail reports and writes out the zero-valued
        ''' member of Enums.PostingTypeEnum.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private PostingTypeField As Enums.PostingTypeEnum
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")>  _
        Public Event PropertyChanged As Global.System.ComponentModel.PropertyChangedEventHandler Implements Global.System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")>  _
        Public Property ExtensionData() As Global.System.Runtime.Serialization.ExtensionDataObject Implements Global.System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property AccountRef() As QBOReferenceType
            Get
                Return Me.AccountRefField
            End Get
            Set
                If (Object.ReferenceEquals(Me.AccountRefField, value) <> true) Then
                    Me.AccountRefField = value
                    Me.RaisePropertyChanged("AccountRef")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property ClassRef() As QBOReferenceType
            Get
                Return Me.ClassRefField
            End Get
            Set
                If (Object.ReferenceEquals(Me.ClassRefField, value) <> true) Then
                    Me.ClassRefField = value
                    Me.RaisePropertyChanged("ClassRef")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Entity() As QBOEntityTypeRef
            Get
                Return Me.EntityField
            End Get
            Set
                If (Object.ReferenceEquals(Me.EntityField, value) <> true) Then
                    Me.EntityField = value
                    Me.RaisePropertyChanged("Entity")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property PostingType() As Enums.PostingTypeEnum
            Get
                Return Me.PostingTypeField
            End Get
            Set
                ' Boxed enum Equals: only a different member raises "PostingType".
                If (Me.PostingTypeField.Equals(value) <> true) Then
                    Me.PostingTypeField = value
                    Me.RaisePropertyChanged("PostingType")
                End If
            End Set
        End Property
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")>  _
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New Global.System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Adds a service date to the item line detail. Its setter calls the RaisePropertyChanged it
    ''' inherits through QBOItemLineDetail, so handlers on that inherited event also hear
    ''' "ServiceDate".
    ''' </summary>
    <System.Serializable(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="QBOSalesItemLineDetail", [Namespace]:="http://schemas.datacontract.org/2004/07/CalvoVan.Objects.IPPCon"& _ 
        "versions")>  _
    Public Class QBOSalesItemLineDetail
        Inherits QBOItemLineDetail
        
        ''' <summary>
        ''' Date defaults to Date.MinValue, which is written as-is when no date was set. Receivers
        ''' then see that minimum date rather than a missing element.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ServiceDateField As Date
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property ServiceDate() As Date
            Get
                Return Me.ServiceDateField
            End Get
            Set
                ' Date.Equals compares ticks only. Changing just the Kind, say from Local to Utc
                ' with the same clock reading, counts as no change: the old value and its Kind are
                ' kept and no event fires.
                If (Me.ServiceDateField.Equals(value) <> true) Then
                    Me.ServiceDateField = value
                    Me.RaisePropertyChanged("ServiceDate")
                End If
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Tax line detail holding the taxable base, whether the tax is a percentage, the percentage
    ''' and a tax rate reference. The values sit side by side; none is ever computed from another.
    ''' </summary>
    <System.Serializable(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="QBOTaxLineDetail", [Namespace]:="http://schemas.datacontract.org/2004/07/CalvoVan.Objects.IPPConve"& _ 
        "rsions")>  _
    Public Class QBOTaxLineDetail
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' A Decimal that defaults to 0, so a detail with no taxable base reads as zero.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private NetAmountTaxableField As Decimal
        
        ''' <summary>
        ''' Nothing links PercentBased to TaxPercent. A detail can have PercentBased False and a
        ''' non-zero TaxPercent, and both are sent as stored.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private PercentBasedField As Boolean
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private TaxPercentField As Decimal
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private TaxRateRefField As QBOReferenceType
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")>  _
        Public Event PropertyChanged As Global.System.ComponentModel.PropertyChangedEventHandler Implements Global.System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")>  _
        Public Property ExtensionData() As Global.System.Runtime.Serialization.ExtensionDataObject Implements Global.System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property NetAmountTaxable() As Decimal
            Get
                Return Me.NetAmountTaxableField
            End Get
            Set
                ' Same Decimal rule as Amount: setting 100.00 over 100 raises nothing and leaves
                ' the scale at 100.
                If (Me.NetAmountTaxableField.Equals(value) <> true) Then
                    Me.NetAmountTaxableField = value
                    Me.RaisePropertyChanged("NetAmountTaxable")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property PercentBased() As Boolean
            Get
                Return Me.PercentBasedField
            End Get
            Set
                ' Boolean defaults to False, so an explicit False and an unsent value look the
                ' same after a read.
                If (Me.PercentBasedField.Equals(value) <> true) Then
                    Me.PercentBasedField = value
                    Me.RaisePropertyChanged("PercentBased")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property TaxPercent() As Decimal
            Get
                Return Me.TaxPercentField
            End Get
            Set
                ' No range check: 8.25, 0 and negative values are all stored and sent unchanged.
                If (Me.TaxPercentField.Equals(value) <> true) Then
                    Me.TaxPercentField = value
                    Me.RaisePropertyChanged("TaxPercent")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property TaxRateRef() As QBOReferenceType
            Get
                Return Me.TaxRateRefField
            End Get
            Set
                ' Reference comparison again; the tax rate's own fields can change without this
                ' class raising anything.
                If (Object.ReferenceEquals(Me.TaxRateRefField, value) <> true) Then
                    Me.TaxRateRefField = value
                    Me.RaisePropertyChanged("TaxRateRef")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Same shape as the other classes: RaiseEvent is a no-op with no handlers, and each call
        ''' gets new event args naming the property.
        ''' </summary>
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")>  _
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New Global.System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
End Namespace
