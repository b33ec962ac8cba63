Imports System.Runtime.Serialization

Namespace CalvoVan
    
    ''' <summary>
    ''' The class is serialized under the fixed contract name and namespace given in the attribute,
    ''' not its .NET class name or namespace. It can therefore be renamed, but those two strings
    ''' must stay as they are for the service to match the XML both ways. RaisePropertyChanged,
    ''' called by every setter below, comes from the base type QBOIntuitEntity.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="QBOPreferences", [Namespace]:="http://schemas.datacontract.org/2004/07/CalvoVan.Objects.IPPConver"& _ 
        "sions")>  _
    Public Class QBOPreferences
        Inherits QBOIntuitEntity
        
        ''' <summary>
        ''' The OptionalField marks on these backing fields only affect formatters that serialize
        ''' fields, such as BinaryFormatter via the Serializable mark. They let a stream lacking the
        ''' field load without error, leaving the field Nothing or at its default.
        ''' DataContractSerializer works through the DataMember properties instead.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private AccountingInfoPrefsField As QBOCompanyAccountingPrefs
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private CurrencyPrefsField As QBOCurrencyPrefs
        
        ''' <summary>
        ''' Because this is a plain List, replacing it through OtherPrefs raises a change notice.
        ''' Adding, removing or editing QBONameValue entries inside the current list raises none,
        ''' since the setter compares only references.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private OtherPrefsField As System.Collections.Generic.List(Of QBONameValue)
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private SalesFormsPrefsField As QBOSalesFormsPrefs
        
        ''' <summary>
        ''' A Boolean has no unset state, so a new object holds False here. Because the DataMember
        ''' carries no EmitDefaultValue setting, that False is written to the wire unless the caller
        ''' sets True.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private WarnDuplicateJournalNumberField As Boolean
        
        ''' <summary>
        ''' With no Name in the DataMember, the wire element takes the property name, so renaming
        ''' this property changes the XML the service receives. DataContractSerializer orders
        ''' members that lack an Order value alphabetically, which matches the A to Z order of the
        ''' properties here.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property AccountingInfoPrefs() As QBOCompanyAccountingPrefs
            Get
                Return Me.AccountingInfoPrefsField
            End Get
            Set
                ' Reference comparison decides whether anything happens. Assigning the same
                ' instance, or Nothing when the field is already Nothing, is silent. Assigning a
                ' different instance raises the notice even if its contents are identical. The
                ' field is stored before the notice, so a listener reading the property sees the
                ' new value.
                If (Object.ReferenceEquals(Me.AccountingInfoPrefsField, value) <> true) Then
                    Me.AccountingInfoPrefsField = value
                    Me.RaisePropertyChanged("AccountingInfoPrefs")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' When DataContractSerializer reads a message it assigns these properties through their
        ''' setters. So each incoming non-null member passes this same check, starting from a
        ''' Nothing field.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property CurrencyPrefs() As QBOCurrencyPrefs
            Get
                Return Me.CurrencyPrefsField
            End Get
            Set
                If (Object.ReferenceEquals(Me.CurrencyPrefsField, value) <> true) Then
                    Me.CurrencyPrefsField = value
                    Me.RaisePropertyChanged("CurrencyPrefs")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Like AccountingInfoPrefs, only a new list instance counts as a change; the entries'
        ''' order and content are never examined.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property OtherPrefs() As System.Collections.Generic.List(Of QBONameValue)
            Get
                Return Me.OtherPrefsField
            End Get
            Set
                If (Object.ReferenceEquals(Me.OtherPrefsField, value) <> true) Then
                    Me.OtherPrefsField = value
                    Me.RaisePropertyChanged("OtherPrefs")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property SalesFormsPrefs() As QBOSalesFormsPrefs
            Get
                Return Me.SalesFormsPrefsField
            End Get
            Set
                If (Object.ReferenceEquals(Me.SalesFormsPrefsField, value) <> true) Then
                    Me.SalesFormsPrefsField = value
                    Me.RaisePropertyChanged("SalesFormsPrefs")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Value-type properties compare with Equals rather than by reference.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property WarnDuplicateJournalNumber() As Boolean
            Get
                Return Me.WarnDuplicateJournalNumberField
            End Get
            Set
                ' Setting True twice in a row raises at most one notice: on the first call, and
                ' only if the field was False. The second call finds the values equal and returns
                ' without storing or notifying.
                If (Me.WarnDuplicateJournalNumberField.Equals(value) <> true) Then
                    Me.WarnDuplicateJournalNumberField = value
                    Me.RaisePropertyChanged("WarnDuplicateJournalNumber")
                End If
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' A payment-term record that follows the same contract naming and setter pattern as
    ''' QBOPreferences. It holds a name, a type, an active flag, several day counts and a discount
    ''' percent. Every numeric member is written out even when left at zero, so an untouched term
    ''' sends zeros rather than omitting them.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="QBOTerm", [Namespace]:="http://schemas.datacontract.org/2004/07/CalvoVan.Objects.IPPConver"& _ 
        "sions")>  _
    Public Class QBOTerm
        Inherits QBOIntuitEntity
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ActiveField As Boolean
        
        ''' <summary>
        ''' A UInteger, so the setter accepts any value from 0 upward. No range is checked here, and
        ''' whatever is assigned is stored and serialized as is.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private DayOfMonthDueField As UInteger
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private DiscountDayOfMonthField As UInteger
        
        ''' <summary>
        ''' DiscountDays and DueDays are signed Integer, while the day-of-month and next-month
        ''' counts are UInteger. So only these two fields can hold negative values.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private DiscountDaysField As Integer
        
        ''' <summary>
        ''' A Decimal keeps its scale, so 2.5 and 2.50 are stored as different representations of
        ''' the same number.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private DiscountPercentField As Decimal
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private DueDaysField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private DueNextMonthDaysField As UInteger
        
        ''' <summary>
        ''' A List of Enums.ItemsChoiceType values, compared by reference in its setter like the
        ''' other lists. Changing entries in place raises no notice.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ItemsElementNameField As System.Collections.Generic.List(Of Enums.ItemsChoiceType)
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private NameField As String
        
        ''' <summary>
        ''' Until set, this holds the enum value whose underlying number is 0, and that value is
        ''' what gets serialized.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private TypeField As Enums.SalesTermTypeEnum
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Active() As Boolean
            Get
                Return Me.ActiveField
            End Get
            Set
                If (Me.ActiveField.Equals(value) <> true) Then
                    Me.ActiveField = value
                    Me.RaisePropertyChanged("Active")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property DayOfMonthDue() As UInteger
            Get
                Return Me.DayOfMonthDueField
            End Get
            Set
                If (Me.DayOfMonthDueField.Equals(value) <> true) Then
                    Me.DayOfMonthDueField = value
                    Me.RaisePropertyChanged("DayOfMonthDue")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property DiscountDayOfMonth() As UInteger
            Get
                Return Me.DiscountDayOfMonthField
            End Get
            Set
                If (Me.DiscountDayOfMonthField.Equals(value) <> true) Then
                    Me.DiscountDayOfMonthField = value
                    Me.RaisePropertyChanged("DiscountDayOfMonth")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property DiscountDays() As Integer
            Get
                Return Me.DiscountDaysField
            End Get
            Set
                If (Me.DiscountDaysField.Equals(value) <> true) Then
                    Me.DiscountDaysField = value
                    Me.RaisePropertyChanged("DiscountDays")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property DiscountPercent() As Decimal
            Get
                Return Me.DiscountPercentField
            End Get
            Set
                ' Decimal.Equals ignores scale. With 2.5 stored, setting 2.50 raises no notice and
                ' the field keeps 2.5. Setting 2.51 stores the new value and raises
                ' "DiscountPercent".
                If (Me.DiscountPercentField.Equals(value) <> true) Then
                    Me.DiscountPercentField = value
                    Me.RaisePropertyChanged("DiscountPercent")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property DueDays() As Integer
            Get
                Return Me.DueDaysField
            End Get
            Set
                If (Me.DueDaysField.Equals(value) <> true) Then
                    Me.DueDaysField = value
                    Me.RaisePropertyChanged("DueDays")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property DueNextMonthDays() As UInteger
            Get
                Return Me.DueNextMonthDaysField
            End Get
            Set
                ' Same Equals test as the other unsigned counts. Assigning 0 to a fresh object is
                ' silent because 0 is already the default.
                If (Me.DueNextMonthDaysField.Equals(value) <> true) Then
                    Me.DueNextMonthDaysField = value
                    Me.RaisePropertyChanged("DueNextMonthDays")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property ItemsElementName() As System.Collections.Generic.List(Of Enums.ItemsChoiceType)
            Get
                Return Me.ItemsElementNameField
            End Get
            Set
                If (Object.ReferenceEquals(Me.ItemsElementNameField, value) <> true) Then
                    Me.ItemsElementNameField = value
                    Me.RaisePropertyChanged("ItemsElementName")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Name() As String
            Get
                Return Me.NameField
            End Get
            Set
                ' Strings are compared by reference, not by text. If "Net 30" is stored and the
                ' caller assigns String.Concat("Net ", days.ToString()) with days = 30, that
                ' builds a new instance. The setter then stores it and raises "Name" although the
                ' text is unchanged. Assigning the very same instance stays silent.
                If (Object.ReferenceEquals(Me.NameField, value) <> true) Then
                    Me.NameField = value
                    Me.RaisePropertyChanged("Name")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Type() As Enums.SalesTermTypeEnum
            Get
                Return Me.TypeField
            End Get
            Set
                ' Enum values box and compare by their underlying number, so only a different
                ' member triggers the notice.
                If (Me.TypeField.Equals(value) <> true) Then
                    Me.TypeField = value
                    Me.RaisePropertyChanged("Type")
                End If
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' The smallest record here, holding an active flag, a description and a name. It uses the same
    ''' contract namespace and the same change-only notice pattern as the other classes.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="QBOTaxCode", [Namespace]:="http://schemas.datacontract.org/2004/07/CalvoVan.Objects.IPPConver"& _ 
        "sions")>  _
    Public Class QBOTaxCode
        Inherits QBOIntuitEntity
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ActiveField As Boolean
        
        ''' <summary>
        ''' Nothing here limits the length or content of Description; any string, including Nothing,
        ''' is stored and serialized.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private DescriptionField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private NameField As String
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Active() As Boolean
            Get
                Return Me.ActiveField
            End Get
            Set
                ' A fresh tax code reads False here and is sent as inactive until the caller sets
                ' True.
                If (Me.ActiveField.Equals(value) <> true) Then
                    Me.ActiveField = value
                    Me.RaisePropertyChanged("Active")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Description() As String
            Get
                Return Me.DescriptionField
            End Get
            Set
                ' Reference check as elsewhere: an equal string from a different source still
                ' counts as a change.
                If (Object.ReferenceEquals(Me.DescriptionField, value) <> true) Then
                    Me.DescriptionField = value
                    Me.RaisePropertyChanged("Description")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Name() As String
            Get
                Return Me.NameField
            End Get
            Set
                If (Object.ReferenceEquals(Me.NameField, value) <> true) Then
                    Me.NameField = value
                    Me.RaisePropertyChanged("Name")
                End If
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' A ledger account record holding type and subtype enums, an account number, names, and
    ''' references to a currency and a parent account. It uses the same contract naming and
    ''' change-only notices as the classes above.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="QBOAccount", [Namespace]:="http://schemas.datacontract.org/2004/07/CalvoVan.Objects.IPPConver"& _ 
        "sions")>  _
    Public Class QBOAccount
        Inherits QBOIntuitEntity
        
        ''' <summary>
        ''' AccountSubType and AccountType are separate fields. The setters never check that a
        ''' subtype belongs to the chosen type, so any pairing is stored and sent.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private AccountSubTypeField As Enums.AccountSubTypeEnum
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private AccountTypeField As Enums.AccountTypeEnum
        
        ''' <summary>
        ''' Held as text, so "0100" and "100" are distinct values and leading zeros survive. The
        ''' setter compares by reference, not by numeric value.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private AcctNumField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ActiveField As Boolean
        
        ''' <summary>
        ''' Holds a QBOReferenceType object. Changing a member inside the referenced object never
        ''' reaches this setter and raises no notice here; only assigning another instance does.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private CurrencyRefField As QBOReferenceType
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private DescriptionField As String
        
        ''' <summary>
        ''' Stored independently. Nothing here derives it from Name or ParentRef, so changing either
        ''' leaves this value as it was.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private FullyQualifiedNameField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private NameField As String
        
        ''' <summary>
        ''' Like CurrencyRef, only replacing the QBOReferenceType instance raises "ParentRef".
        ''' Nothing here prevents an account from referring to itself.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ParentRefField As QBOReferenceType
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property AccountSubType() As Enums.AccountSubTypeEnum
            Get
                Return Me.AccountSubTypeField
            End Get
            Set
                ' Compared with Equals on the enum, so reassigning the current subtype is silent
                ' and the field and notice stay untouched.
                If (Me.AccountSubTypeField.Equals(value) <> true) Then
                    Me.AccountSubTypeField = value
                    Me.RaisePropertyChanged("AccountSubType")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property AccountType() As Enums.AccountTypeEnum
            Get
                Return Me.AccountTypeField
            End Get
            Set
                If (Me.AccountTypeField.Equals(value) <> true) Then
                    Me.AccountTypeField = value
                    Me.RaisePropertyChanged("AccountType")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property AcctNum() As String
            Get
                Return Me.AcctNumField
            End Get
            Set
                If (Object.ReferenceEquals(Me.AcctNumField, value) <> true) Then
                    Me.AcctNumField = value
                    Me.RaisePropertyChanged("AcctNum")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Active() As Boolean
            Get
                Return Me.ActiveField
            End Get
            Set
                ' The same Boolean pattern as QBOTerm and QBOTaxCode: the notice fires only when
                ' the flag actually flips.
                If (Me.ActiveField.Equals(value) <> true) Then
                    Me.ActiveField = value
                    Me.RaisePropertyChanged("Active")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property CurrencyRef() As QBOReferenceType
            Get
                Return Me.CurrencyRefField
            End Get
            Set
                If (Object.ReferenceEquals(Me.CurrencyRefField, value) <> true) Then
                    Me.CurrencyRefField = value
                    Me.RaisePropertyChanged("CurrencyRef")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Description() As String
            Get
                Return Me.DescriptionField
            End Get
            Set
                If (Object.ReferenceEquals(Me.DescriptionField, value) <> true) Then
                    Me.DescriptionField = value
                    Me.RaisePropertyChanged("Description")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property FullyQualifiedName() As String
            Get
                Return Me.FullyQualifiedNameField
            End Get
            Set
                If (Object.ReferenceEquals(Me.FullyQualifiedNameField, value) <> true) Then
                    Me.FullyQualifiedNameField = value
                    Me.RaisePropertyChanged("FullyQualifiedName")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Name() As String
            Get
                Return Me.NameField
            End Get
            Set
                ' Name and FullyQualifiedName raise separate notices. Setting one never raises the
                ' other's, so a listener watching both sees only the property actually assigned.
                If (Object.ReferenceEquals(Me.NameField, value) <> true) Then
                    Me.NameField = value
                    Me.RaisePropertyChanged("Name")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property ParentRef() As QBOReferenceType
            Get
                Return Me.ParentRefField
            End Get
            Set
                ' The field is updated before the notice, so handlers see the new reference.
                ' Assigning Nothing over a set reference also counts as a change.
                If (Object.ReferenceEquals(Me.ParentRefField, value) <> true) Then
                    Me.ParentRefField = value
                    Me.RaisePropertyChanged("ParentRef")
                End If
            End Set
        End Property
    End Class
    
End Namespace
