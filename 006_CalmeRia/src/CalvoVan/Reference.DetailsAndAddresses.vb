Namespace CalvoVan

    ''' <summary>
    ''' Data contract for a discount setting that the service exchanges by the contract name and
    ''' namespace given here, so renaming the class leaves the wire format unchanged but editing
    ''' either string stops it matching the service schema. The KnownType entry registers
    ''' QBODiscountLineDetail with the serializer, so an instance of that type can travel, tagged
    ''' with its type name, in data read or written through this contract. DebuggerStepThrough makes
    ''' the debugger step over these members.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.Runtime.Serialization.DataContractAttribute(Name:="QBODiscountOverride", [Namespace]:="http://schemas.datacontract.org/2004/07/CalvoVan.Objects.IPPConversions"), _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(QBODiscountLineDetail)), _
     System.SerializableAttribute()> _
    Public Class QBODiscountOverride
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged

        ''' <summary>
        ''' Holds members that the DataContractSerializer reads but does not map to any property
        ''' here, and writes them back on the next serialization, so data from a newer schema
        ''' survives a read-modify-write round trip. NonSerialized keeps it out of formatter-based
        ''' serialization allowed by the Serializable attribute.
        ''' </summary>
        <System.NonSerializedAttribute()> _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject

        ''' <summary>
        ''' OptionalField lets formatter-based deserialization accept a stream that lacks this
        ''' field; the field then keeps its default, which is Nothing for the reference fields in
        ''' this class.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()> _
        Private DiscountAccountRefField As QBOReferenceType

        ''' <summary>
        ''' Defaults to 0 when absent from the stream. Nothing in this class ties it to
        ''' PercentBased; the two are set independently.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()> _
        Private DiscountPercentField As Decimal

        <System.Runtime.Serialization.OptionalFieldAttribute()> _
        Private DiscountRefField As QBOReferenceType

        ''' <summary>
        ''' Defaults to False when absent. Setting DiscountPercent does not change it, so callers
        ''' must set both to describe a percentage discount.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()> _
        Private PercentBasedField As Boolean

        ''' <summary>
        ''' Raised synchronously by RaisePropertyChanged from each data member setter, after the
        ''' backing field has already been assigned.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Part of IExtensibleDataObject and used by the serializer during reads and writes. Unlike
        ''' the data members, its setter compares nothing and raises no PropertyChanged event.
        ''' </summary>
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property

        ''' <summary>
        ''' DataMember without Name, IsRequired or Order: the property name is the element name, a
        ''' missing element leaves the default, and members serialize in alphabetical order, which
        ''' matches the declaration order here.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()> _
        Public Property DiscountAccountRef() As QBOReferenceType
            Get
                Return Me.DiscountAccountRefField
            End Get
            Set
                ' Compares identity, not content: assigning a new QBOReferenceType instance with
                ' the same values still replaces the field and raises the event, while reassigning
                ' the same instance after mutating it raises nothing.
                If (Object.ReferenceEquals(Me.DiscountAccountRefField, value) <> True) Then
                    Me.DiscountAccountRefField = value
                    Me.RaisePropertyChanged("DiscountAccountRef")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()> _
        Public Property DiscountPercent() As Decimal
            Get
                Return Me.DiscountPercentField
            End Get
            Set
                ' Decimal.Equals compares numeric value and ignores scale, so changing 5 to 5.00
                ' counts as no change: no event is raised and the stored value keeps its original
                ' scale.
                If (Me.DiscountPercentField.Equals(value) <> True) Then
                    Me.DiscountPercentField = value
                    Me.RaisePropertyChanged("DiscountPercent")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()> _
        Public Property DiscountRef() As QBOReferenceType
            Get
                Return Me.DiscountRefField
            End Get
            Set
                If (Object.ReferenceEquals(Me.DiscountRefField, value) <> True) Then
                    Me.DiscountRefField = value
                    Me.RaisePropertyChanged("DiscountRef")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()> _
        Public Property PercentBased() As Boolean
            Get
                Return Me.PercentBasedField
            End Get
            Set
                ' Boxes the new value and compares by value, so only a true flip between True and
                ' False raises the event.
                If (Me.PercentBasedField.Equals(value) <> True) Then
                    Me.PercentBasedField = value
                    Me.RaisePropertyChanged("PercentBased")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Shared by every setter in this class. RaiseEvent does nothing when no handler is
        ''' attached, so no null check is needed. An exception thrown by a handler propagates out of
        ''' the setter even though the field has already been updated.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

    ''' <summary>
    ''' Item-based line detail exchanged under the QBOItemLineDetail contract name. The two
    ''' KnownType entries register the sales and item-based expense detail types with the serializer
    ''' so either can be carried, tagged with its type name, in data read or written through this
    ''' contract. The class carries quantity, unit price and references to the item, class, tax code
    ''' and inventory site.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.Runtime.Serialization.DataContractAttribute(Name:="QBOItemLineDetail", [Namespace]:="http://schemas.datacontract.org/2004/07/CalvoVan.Objects.IPPConversions"), _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(QBOSalesItemLineDetail)), _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(QBOItemBasedExpenseLineDetail)), _
     System.SerializableAttribute()> _
    Public Class QBOItemLineDetail
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged

        <System.NonSerializedAttribute()> _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject

        <System.Runtime.Serialization.OptionalFieldAttribute()> _
        Private ClassRefField As QBOReferenceType

        <System.Runtime.Serialization.OptionalFieldAttribute()> _
        Private InventorySiteRefField As QBOReferenceType

        ''' <summary>
        ''' Enum field that defaults to the enum member whose underlying value is 0 when absent.
        ''' Setting ItemRef does not update it, and nothing here keeps the two consistent.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()> _
        Private ItemElementNameField As Enums.ItemChoiceType

        <System.Runtime.Serialization.OptionalFieldAttribute()> _
        Private ItemRefField As QBOReferenceType

        ''' <summary>
        ''' Qty and UnitPrice are stored independently; no total is computed or kept here. Both
        ''' default to 0 when the stream omits them.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()> _
        Private QtyField As Decimal

        <System.Runtime.Serialization.OptionalFieldAttribute()> _
        Private TaxCodeRefField As QBOReferenceType

        <System.Runtime.Serialization.OptionalFieldAttribute()> _
        Private UnitPriceField As Decimal

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()> _
        Public Property ClassRef() As QBOReferenceType
            Get
                Return Me.ClassRefField
            End Get
            Set
                ' Reference check, as in the other reference-typed setters; a fresh but equal
                ' reference object always counts as a change.
                If (Object.ReferenceEquals(Me.ClassRefField, value) <> True) Then
                    Me.ClassRefField = value
                    Me.RaisePropertyChanged("ClassRef")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()> _
        Public Property InventorySiteRef() As QBOReferenceType
            Get
                Return Me.InventorySiteRefField
            End Get
            Set
                If (Object.ReferenceEquals(Me.InventorySiteRefField, value) <> True) Then
                    Me.InventorySiteRefField = value
                    Me.RaisePropertyChanged("InventorySiteRef")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()> _
        Public Property ItemElementName() As Enums.ItemChoiceType
            Get
                Return Me.ItemElementNameField
            End Get
            Set
                ' Enum Equals compares underlying values, so assigning the value already held
                ' raises nothing.
                If (Me.ItemElementNameField.Equals(value) <> True) Then
                    Me.ItemElementNameField = value
                    Me.RaisePropertyChanged("ItemElementName")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()> _
        Public Property ItemRef() As QBOReferenceType
            Get
                Return Me.ItemRefField
            End Get
            Set
                If (Object.ReferenceEquals(Me.ItemRefField, value) <> True) Then
                    Me.ItemRefField = value
                    Me.RaisePropertyChanged("ItemRef")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()> _
        Public Property Qty() As Decimal
            Get
                Return Me.QtyField
            End Get
            Set
                ' For example, with Qty at 3, assigning 3.0 raises nothing and the field stays 3,
                ' while assigning 3.5 stores 3.5 and raises PropertyChanged with "Qty".
                If (Me.QtyField.Equals(value) <> True) Then
                    Me.QtyField = value
                    Me.RaisePropertyChanged("Qty")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()> _
        Public Property TaxCodeRef() As QBOReferenceType
            Get
                Return Me.TaxCodeRefField
            End Get
            Set
                If (Object.ReferenceEquals(Me.TaxCodeRefField, value) <> True) Then
                    Me.TaxCodeRefField = value
                    Me.RaisePropertyChanged("TaxCodeRef")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()> _
        Public Property UnitPrice() As Decimal
            Get
                Return Me.UnitPriceField
            End Get
            Set
                ' Same value comparison as Qty: 10.50 replacing 10.5 raises no event, and the
                ' field keeps 10.5.
                If (Me.UnitPriceField.Equals(value) <> True) Then
                    Me.UnitPriceField = value
                    Me.RaisePropertyChanged("UnitPrice")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Raises the event for the named property. Callers pass the literal property name, so
        ''' renaming a property requires renaming its string here too, or listeners will see the old
        ''' name.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

    ''' <summary>
    ''' Pairs an entity reference with an entity type under the QBOEntityTypeRef contract. The two
    ''' values are independent fields; the class does not check that the reference points to an
    ''' entity of the stated type.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.Runtime.Serialization.DataContractAttribute(Name:="QBOEntityTypeRef", [Namespace]:="http://schemas.datacontract.org/2004/07/CalvoVan.Objects.IPPConversions"), _
     System.SerializableAttribute()> _
    Public Class QBOEntityTypeRef
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged

        <System.NonSerializedAttribute()> _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject

        <System.Runtime.Serialization.OptionalFieldAttribute()> _
        Private EntityRefField As QBOReferenceType

        ''' <summary>
        ''' Defaults to the enum member with underlying value 0 when absent. That value is
        ''' serialized like any other, so an untouched Type is still written out.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()> _
        Private TypeField As Enums.EntityTypeEnum

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()> _
        Public Property EntityRef() As QBOReferenceType
            Get
                Return Me.EntityRefField
            End Get
            Set
                If (Object.ReferenceEquals(Me.EntityRefField, value) <> True) Then
                    Me.EntityRefField = value
                    Me.RaisePropertyChanged("EntityRef")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()> _
        Public Property Type() As Enums.EntityTypeEnum
            Get
                Return Me.TypeField
            End Get
            Set
                ' A value comparison on the enum; only a different member raises the event.
                If (Me.TypeField.Equals(value) <> True) Then
                    Me.TypeField = value
                    Me.RaisePropertyChanged("Type")
                End If
            End Set
        End Property

        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

    ''' <summary>
    ''' Check details for a bill payment under the QBOBillPaymentCheck contract: the bank account
    ''' the check draws on and its print status. Both values are independent; neither setter touches
    ''' the other.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.Runtime.Serialization.DataContractAttribute(Name:="QBOBillPaymentCheck", [Namespace]:="http://schemas.datacontract.org/2004/07/CalvoVan.Objects.IPPConversions"), _
     System.SerializableAttribute()> _
    Public Class QBOBillPaymentCheck
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged

        <System.NonSerializedAttribute()> _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject

        <System.Runtime.Serialization.OptionalFieldAttribute()> _
        Private BankAccountRefField As QBOReferenceType

        ''' <summary>
        ''' Being a value type, this is always present when serialized; an unset status is written
        ''' as the enum member with underlying value 0.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()> _
        Private PrintStatusField As Enums.PrintStatusEnum

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()> _
        Public Property BankAccountRef() As QBOReferenceType
            Get
                Return Me.BankAccountRefField
            End Get
            Set
                ' Setting Nothing over a non-null reference counts as a change and raises the
                ' event; Nothing over Nothing does not.
                If (Object.ReferenceEquals(Me.BankAccountRefField, value) <> True) Then
                    Me.BankAccountRefField = value
                    Me.RaisePropertyChanged("BankAccountRef")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()> _
        Public Property PrintStatus() As Enums.PrintStatusEnum
            Get
                Return Me.PrintStatusField
            End Get
            Set
                ' Value comparison on the enum, so reassigning the current status is silent.
                If (Me.PrintStatusField.Equals(value) <> True) Then
                    Me.PrintStatusField = value
                    Me.RaisePropertyChanged("PrintStatus")
                End If
            End Set
        End Property

        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

    ''' <summary>
    ''' Postal address under the QBOPhysicalAddress contract, held as eight independent strings with
    ''' no validation, trimming or formatting. Every string setter uses the same identity
    ''' comparison, described below.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.Runtime.Serialization.DataContractAttribute(Name:="QBOPhysicalAddress", [Namespace]:="http://schemas.datacontract.org/2004/07/CalvoVan.Objects.IPPConversions"), _
     System.SerializableAttribute()> _
    Public Class QBOPhysicalAddress
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged

        <System.NonSerializedAttribute()> _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject

        ''' <summary>
        ''' All address fields default to Nothing when absent, not to an empty string, so readers
        ''' must handle Nothing as well as empty text.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()> _
        Private CityField As String

        <System.Runtime.Serialization.OptionalFieldAttribute()> _
        Private CountryField As String

        <System.Runtime.Serialization.OptionalFieldAttribute()> _
        Private CountrySubDivisionCodeField As String

        <System.Runtime.Serialization.OptionalFieldAttribute()> _
        Private Line1Field As String

        <System.Runtime.Serialization.OptionalFieldAttribute()> _
        Private Line2Field As String

        <System.Runtime.Serialization.OptionalFieldAttribute()> _
        Private Line3Field As String

        <System.Runtime.Serialization.OptionalFieldAttribute()> _
        Private Line4Field As String

        <System.Runtime.Serialization.OptionalFieldAttribute()> _
        Private PostalCodeField As String

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()> _
        Public Property City() As String
            Get
                Return Me.CityField
            End Get
            Set
                ' Strings are compared by reference, not by content. Assigning a different string
                ' instance with the same text, for example one built at run time, raises
                ' PropertyChanged even though the text is unchanged. Reassigning the same instance
                ' raises nothing.
                If (Object.ReferenceEquals(Me.CityField, value) <> True) Then
                    Me.CityField = value
                    Me.RaisePropertyChanged("City")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()> _
        Public Property Country() As String
            Get
                Return Me.CountryField
            End Get
            Set
                If (Object.ReferenceEquals(Me.CountryField, value) <> True) Then
                    Me.CountryField = value
                    Me.RaisePropertyChanged("Country")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()> _
        Public Property CountrySubDivisionCode() As String
            Get
                Return Me.CountrySubDivisionCodeField
            End Get
            Set
                If (Object.ReferenceEquals(Me.CountrySubDivisionCodeField, value) <> True) Then
                    Me.CountrySubDivisionCodeField = value
                    Me.RaisePropertyChanged("CountrySubDivisionCode")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()> _
        Public Property Line1() As String
            Get
                Return Me.Line1Field
            End Get
            Set
                ' Line1 to Line4 are separate members; nothing here shifts lines up when an
                ' earlier one is Nothing or empty.
                If (Object.ReferenceEquals(Me.Line1Field, value) <> True) Then
                    Me.Line1Field = value
                    Me.RaisePropertyChanged("Line1")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()> _
        Public Property Line2() As String
            Get
                Return Me.Line2Field
            End Get
            Set
                If (Object.ReferenceEquals(Me.Line2Field, value) <> True) Then
                    Me.Line2Field = value
                    Me.RaisePropertyChanged("Line2")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()> _
        Public Property Line3() As String
            Get
                Return Me.Line3Field
            End Get
            Set
                If (Object.ReferenceEquals(Me.Line3Field, value) <> True) Then
                    Me.Line3Field = value
                    Me.RaisePropertyChanged("Line3")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()> _
        Public Property Line4() As String
            Get
                Return Me.Line4Field
            End Get
            Set
                If (Object.ReferenceEquals(Me.Line4Field, value) <> True) Then
                    Me.Line4Field = value
                    Me.RaisePropertyChanged("Line4")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()> _
        Public Property PostalCode() As String
            Get
                Return Me.PostalCodeField
            End Get
            Set
                If (Object.ReferenceEquals(Me.PostalCodeField, value) <> True) Then
                    Me.PostalCodeField = value
                    Me.RaisePropertyChanged("PostalCode")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Same notification helper as in the other contracts. Handlers run on the thread that
        ''' called the setter.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

    ''' <summary>
    ''' Company accounting preference carrying a book close date and a companion Boolean, under the
    ''' QBOCompanyAccountingPrefs contract. The class only stores and announces them; it applies no
    ''' date rules.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.Runtime.Serialization.DataContractAttribute(Name:="QBOCompanyAccountingPrefs", [Namespace]:="http://schemas.datacontract.org/2004/07/CalvoVan.Objects.IPPConversions"), _
     System.SerializableAttribute()> _
    Public Class QBOCompanyAccountingPrefs
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged

        <System.NonSerializedAttribute()> _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject

        ''' <summary>
        ''' Date is a value type and cannot be Nothing, so an unset value is the Date default,
        ''' midnight on 1 January of year 1, and that value is still serialized.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()> _
        Private BookCloseDateField As Date

        ''' <summary>
        ''' A separate data member serialized alongside BookCloseDate. Setting BookCloseDate does
        ''' not set this flag, and setting the flag does not clear the date, so callers must keep
        ''' the two in step themselves.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()> _
        Private BookCloseDateSpecifiedField As Boolean

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()> _
        Public Property BookCloseDate() As Date
            Get
                Return Me.BookCloseDateField
            End Get
            Set
                ' Date.Equals compares ticks only and ignores Kind, so replacing a local time with
                ' a UTC value that has the same ticks raises no event and keeps the old Kind.
                If (Me.BookCloseDateField.Equals(value) <> True) Then
                    Me.BookCloseDateField = value
                    Me.RaisePropertyChanged("BookCloseDate")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()> _
        Public Property BookCloseDateSpecified() As Boolean
            Get
                Return Me.BookCloseDateSpecifiedField
            End Get
            Set
                ' Only a real change between True and False raises the event, so setting the flag
                ' to its current value notifies no one.
                If (Me.BookCloseDateSpecifiedField.Equals(value) <> True) Then
                    Me.BookCloseDateSpecifiedField = value
                    Me.RaisePropertyChanged("BookCloseDateSpecified")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Raises the event for the given property name. The setters call it only after storing the
        ''' new value, so handlers reading the property see that value.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
End Namespace
