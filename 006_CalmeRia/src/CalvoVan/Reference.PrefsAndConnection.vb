Option Strict On
Option Explicit On


Namespace CalvoVan
    
    ''' <summary>
    ''' Carries the currency preferences as one data contract. The serializer matches against the
    ''' service's messages by the Name and Namespace in the contract attribute, not by the class
    ''' name. Renaming the class leaves the wire format alone, but changing either string stops
    ''' incoming data from binding. The Serializable attribute also lets the runtime formatters
    ''' write the fields. The step-through attribute makes the debugger skip over these accessors.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="QBOCurrencyPrefs", [Namespace]:="http://schemas.datacontract.org/2004/07/CalvoVan.Objects.IPPConversions"),  _
     System.SerializableAttribute()>  _
    Public Class QBOCurrencyPrefs
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Holds members of an incoming message that this contract does not declare, so writing the
        ''' object back out can return them unchanged. It is left out of formatter serialization and
        ''' only travels through the ExtensionData property.
        ''' </summary>
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' Optional for formatter deserialization: data that lacks this field still loads and
        ''' leaves it as Nothing, the same as a fresh instance.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private HomeCurrencyField As QBOReferenceType
        
        ''' <summary>
        ''' A missing value loads as False, which cannot be told apart from an explicit False.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private MultiCurrencyEnabledField As Boolean
        
        ''' <summary>
        ''' Hidden from property grids. Unlike the data members below, its setter stores whatever it
        ''' is given and raises no change notice.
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
        ''' The QBOReferenceType value is compared by reference. Assigning a new instance with equal
        ''' content still raises the notice, while assigning the same instance again raises nothing.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property HomeCurrency() As QBOReferenceType
            Get
                Return Me.HomeCurrencyField
            End Get
            Set
                If (Object.ReferenceEquals(Me.HomeCurrencyField, value) <> true) Then
                    Me.HomeCurrencyField = value
                    ' Raised only after the field is updated, so a handler that reads the property
                    ' sees the new value.
                    Me.RaisePropertyChanged("HomeCurrency")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property MultiCurrencyEnabled() As Boolean
            Get
                Return Me.MultiCurrencyEnabledField
            End Get
            Set
                ' Boolean Equals compares values. Setting True twice on a fresh object raises
                ' "MultiCurrencyEnabled" once, on the first change from the default False.
                If (Me.MultiCurrencyEnabledField.Equals(value) <> true) Then
                    Me.MultiCurrencyEnabledField = value
                    Me.RaisePropertyChanged("MultiCurrencyEnabled")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Handlers attach per instance. Bound user interfaces find the changed property through
        ''' the name strings passed to RaisePropertyChanged, so each string must match its property
        ''' name exactly.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' When no handler is attached, RaiseEvent does nothing, so no null check is needed. Being
        ''' Protected, it lets a derived type raise the same event.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Sales-form preferences contract with two Boolean members, sharing the namespace used by
    ''' QBOCurrencyPrefs and QBONameValue.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="QBOSalesFormsPrefs", [Namespace]:="http://schemas.datacontract.org/2004/07/CalvoVan.Objects.IPPConversions"),  _
     System.SerializableAttribute()>  _
    Public Class QBOSalesFormsPrefs
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' Defaults to False when absent from formatter data.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private CustomTxnNumbersField As Boolean
        
        ''' <summary>
        ''' Stored and serialized apart from CustomTxnNumbersField. Setting either one never changes
        ''' the other, so a caller that needs both must set both.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private CustomTxnNumbersSpecifiedField As Boolean
        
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
        Public Property CustomTxnNumbers() As Boolean
            Get
                Return Me.CustomTxnNumbersField
            End Get
            Set
                ' Assigning False over False raises nothing; only a real change of value notifies.
                If (Me.CustomTxnNumbersField.Equals(value) <> true) Then
                    Me.CustomTxnNumbersField = value
                    Me.RaisePropertyChanged("CustomTxnNumbers")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property CustomTxnNumbersSpecified() As Boolean
            Get
                Return Me.CustomTxnNumbersSpecifiedField
            End Get
            Set
                ' Same value rule as CustomTxnNumbers, and it notifies under its own name only.
                If (Me.CustomTxnNumbersSpecifiedField.Equals(value) <> true) Then
                    Me.CustomTxnNumbersSpecifiedField = value
                    Me.RaisePropertyChanged("CustomTxnNumbersSpecified")
                End If
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Each class has its own copy of this raiser, so a handler on one record never hears about
        ''' changes in another.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' One name and value pair held as two strings. Either may be Nothing, and nothing here keeps
    ''' names unique across a set of pairs.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="QBONameValue", [Namespace]:="http://schemas.datacontract.org/2004/07/CalvoVan.Objects.IPPConversions"),  _
     System.SerializableAttribute()>  _
    Public Class QBONameValue
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' Nothing until assigned or read from a message that carries it.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private NameField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ValueField As String
        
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
        Public Property Name() As String
            Get
                Return Me.NameField
            End Get
            Set
                ' Strings are compared by reference. A runtime-built "abc" assigned over a
                ' different "abc" instance still raises "Name" because the two are separate
                ' objects, while Nothing over Nothing raises nothing.
                If (Object.ReferenceEquals(Me.NameField, value) <> true) Then
                    Me.NameField = value
                    Me.RaisePropertyChanged("Name")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Value() As String
            Get
                Return Me.ValueField
            End Get
            Set
                ' Value follows the same reference rule as Name and notifies independently of it.
                If (Object.ReferenceEquals(Me.ValueField, value) <> true) Then
                    Me.ValueField = value
                    Me.RaisePropertyChanged("Value")
                End If
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
End Namespace

Namespace CalvoVan
    
    ''' <summary>
    ''' Query request passed to the service: a table name, a list of filter strings, a page number
    ''' with a page size, and a list of sort entries. None of the values is checked here, so rules
    ''' such as a positive page size are left to the receiver.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="SQLQueryParams", [Namespace]:="http://schemas.datacontract.org/2004/07/CalvoVan.Objects"),  _
     System.SerializableAttribute()>  _
    Public Class SQLQueryParams
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' Starts as Nothing, not as an empty list, so a caller must create the list before adding
        ''' filters.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private AndFiltersField As System.Collections.Generic.List(Of String)
        
        ''' <summary>
        ''' An unset page stays 0 and is serialized as 0, so it cannot be told apart from a page
        ''' deliberately set to 0.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private PageField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private PerPageField As Integer
        
        ''' <summary>
        ''' Also Nothing until assigned. Its entries are SortInfo contracts.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private SortInfoValueField As System.Collections.Generic.List(Of SortInfo)
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private TableField As String
        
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
        Public Property AndFilters() As System.Collections.Generic.List(Of String)
            Get
                Return Me.AndFiltersField
            End Get
            Set
                ' Only replacing the whole list raises "AndFilters". Add, Remove or Clear on the
                ' list returned by the getter change its content without any notice.
                If (Object.ReferenceEquals(Me.AndFiltersField, value) <> true) Then
                    Me.AndFiltersField = value
                    Me.RaisePropertyChanged("AndFilters")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Page() As Integer
            Get
                Return Me.PageField
            End Get
            Set
                ' Integer Equals compares values: Page 2 set to 2 raises nothing, and set to 3
                ' raises "Page" once.
                If (Me.PageField.Equals(value) <> true) Then
                    Me.PageField = value
                    Me.RaisePropertyChanged("Page")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property PerPage() As Integer
            Get
                Return Me.PerPageField
            End Get
            Set
                ' Example: with PerPage at 50, setting 50 raises nothing and setting 100 raises
                ' "PerPage" once. Zero or negative values are stored just the same.
                If (Me.PerPageField.Equals(value) <> true) Then
                    Me.PerPageField = value
                    Me.RaisePropertyChanged("PerPage")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property SortInfoValue() As System.Collections.Generic.List(Of SortInfo)
            Get
                Return Me.SortInfoValueField
            End Get
            Set
                ' As with AndFilters, changing the list in place goes unreported, so a bound view
                ' refreshes only when a new list is assigned.
                If (Object.ReferenceEquals(Me.SortInfoValueField, value) <> true) Then
                    Me.SortInfoValueField = value
                    Me.RaisePropertyChanged("SortInfoValue")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Table() As String
            Get
                Return Me.TableField
            End Get
            Set
                ' The table name is kept as given; no case or format check is made here.
                If (Object.ReferenceEquals(Me.TableField, value) <> true) Then
                    Me.TableField = value
                    Me.RaisePropertyChanged("Table")
                End If
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' One sort entry made of a property name and a direction. SQLQueryParams collects these in its
    ''' SortInfoValue list.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="SortInfo", [Namespace]:="http://schemas.datacontract.org/2004/07/CalvoVan.Objects"),  _
     System.SerializableAttribute()>  _
    Public Class SortInfo
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' When unset, this keeps the zero value of the ListSortDirection type, and that value is
        ''' what gets serialized.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private DirectionField As ListSortDirection
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private PropertyNameField As String
        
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
        Public Property Direction() As ListSortDirection
            Get
                Return Me.DirectionField
            End Get
            Set
                ' Enum Equals compares the underlying values, so only a different direction raises
                ' "Direction".
                If (Me.DirectionField.Equals(value) <> true) Then
                    Me.DirectionField = value
                    Me.RaisePropertyChanged("Direction")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property PropertyName() As String
            Get
                Return Me.PropertyNameField
            End Get
            Set
                ' Stored as free text. Nothing here checks that it names a real column of the
                ' queried table.
                If (Object.ReferenceEquals(Me.PropertyNameField, value) <> true) Then
                    Me.PropertyNameField = value
                    Me.RaisePropertyChanged("PropertyName")
                End If
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
End Namespace

Namespace CalvoVan
    
    ''' <summary>
    ''' Token record for one connection: two token strings, a connected flag, an issue time and two
    ''' identifier strings. Until set, fields hold Nothing, False or the default Date.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="QBOAccessToken", [Namespace]:="http://schemas.datacontract.org/2004/07/CalvoVan.Objects"),  _
     System.SerializableAttribute()>  _
    Public Class QBOAccessToken
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private AccessTokenField As String
        
        ''' <summary>
        ''' Kept as a separate flag. Setting the token strings never changes it, so the two can
        ''' disagree unless a caller updates both.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private IsConnectedField As Boolean
        
        ''' <summary>
        ''' A record never given an issue time carries the default Date value rather than Nothing,
        ''' because Date is a value type.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private IssueDateField As Date
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private MMCompanyIDField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private RealmField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private RefreshTokenField As String
        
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
        Public Property AccessToken() As String
            Get
                Return Me.AccessTokenField
            End Get
            Set
                ' AccessToken and RefreshToken are separate members. Replacing one raises only its
                ' own notice and leaves the other untouched.
                If (Object.ReferenceEquals(Me.AccessTokenField, value) <> true) Then
                    Me.AccessTokenField = value
                    Me.RaisePropertyChanged("AccessToken")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property IsConnected() As Boolean
            Get
                Return Me.IsConnectedField
            End Get
            Set
                If (Me.IsConnectedField.Equals(value) <> true) Then
                    Me.IsConnectedField = value
                    Me.RaisePropertyChanged("IsConnected")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property IssueDate() As Date
            Get
                Return Me.IssueDateField
            End Get
            Set
                ' Date Equals compares ticks only and ignores Kind. A value with the same ticks
                ' but a different Kind counts as unchanged, so it is neither stored nor reported.
                If (Me.IssueDateField.Equals(value) <> true) Then
                    Me.IssueDateField = value
                    Me.RaisePropertyChanged("IssueDate")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property MMCompanyID() As String
            Get
                Return Me.MMCompanyIDField
            End Get
            Set
                ' MMCompanyID uses the same reference comparison as the other strings, so an equal
                ' string from a different source still notifies.
                If (Object.ReferenceEquals(Me.MMCompanyIDField, value) <> true) Then
                    Me.MMCompanyIDField = value
                    Me.RaisePropertyChanged("MMCompanyID")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Realm() As String
            Get
                Return Me.RealmField
            End Get
            Set
                ' Realm follows the same rule and is independent of MMCompanyID; setting one never
                ' fills in the other.
                If (Object.ReferenceEquals(Me.RealmField, value) <> true) Then
                    Me.RealmField = value
                    Me.RaisePropertyChanged("Realm")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property RefreshToken() As String
            Get
                Return Me.RefreshTokenField
            End Get
            Set
                ' RefreshToken is compared by reference like AccessToken.
                If (Object.ReferenceEquals(Me.RefreshTokenField, value) <> true) Then
                    Me.RefreshTokenField = value
                    Me.RaisePropertyChanged("RefreshToken")
                End If
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
End Namespace

Namespace CalvoVan
    
    ''' <summary>
    ''' Connection settings: a client identifier and secret plus three address strings. Every member
    ''' is an optional string that stays Nothing until set, and no address here is parsed or
    ''' validated.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="QBOConnectionData", [Namespace]:="http://schemas.datacontract.org/2004/07/CalvoVan.Objects"),  _
     System.SerializableAttribute()>  _
    Public Class QBOConnectionData
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ClientIdField As String
        
        ''' <summary>
        ''' Held as a plain String field like the other members, so it is written whenever the
        ''' record is serialized.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ClientSecretField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private DataBaseUrlField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private RevokeEndpointField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private TokenEndpointField As String
        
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
        Public Property ClientId() As String
            Get
                Return Me.ClientIdField
            End Get
            Set
                If (Object.ReferenceEquals(Me.ClientIdField, value) <> true) Then
                    Me.ClientIdField = value
                    Me.RaisePropertyChanged("ClientId")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property ClientSecret() As String
            Get
                Return Me.ClientSecretField
            End Get
            Set
                If (Object.ReferenceEquals(Me.ClientSecretField, value) <> true) Then
                    Me.ClientSecretField = value
                    Me.RaisePropertyChanged("ClientSecret")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property DataBaseUrl() As String
            Get
                Return Me.DataBaseUrlField
            End Get
            Set
                ' DataBaseUrl is kept exactly as assigned; nothing here normalizes slashes or
                ' checks the scheme.
                If (Object.ReferenceEquals(Me.DataBaseUrlField, value) <> true) Then
                    Me.DataBaseUrlField = value
                    Me.RaisePropertyChanged("DataBaseUrl")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property RevokeEndpoint() As String
            Get
                Return Me.RevokeEndpointField
            End Get
            Set
                ' RevokeEndpoint and TokenEndpoint are separate members, and setting one never
                ' derives the other.
                If (Object.ReferenceEquals(Me.RevokeEndpointField, value) <> true) Then
                    Me.RevokeEndpointField = value
                    Me.RaisePropertyChanged("RevokeEndpoint")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property TokenEndpoint() As String
            Get
                Return Me.TokenEndpointField
            End Get
            Set
                ' Same reference comparison as the other strings: a different but equal address
                ' string still raises "TokenEndpoint".
                If (Object.ReferenceEquals(Me.TokenEndpointField, value) <> true) Then
                    Me.TokenEndpointField = value
                    Me.RaisePropertyChanged("TokenEndpoint")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' The event is declared per class rather than inherited, so each contract can be bound
        ''' independently.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' The PropertyChangedEventArgs carries only the name, and handlers must read the new value
        ''' from the property itself.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
End Namespace
