Imports System.CodeDom.Compiler
Imports System.ComponentModel
Imports System.Runtime.Serialization

Namespace CalvoVan
    ''' <summary>
    ''' Holds the naming and contact details shared by vendors and customers, as a data contract on
    ''' the shared entity contract that the vendor and customer contracts extend. The KnownType
    ''' entries let the DataContractSerializer accept a QBOVendor or QBOCustomer wherever a
    ''' QBONameBase is declared, reading the concrete type from the xsi:type attribute. Without
    ''' them, a derived instance in such a slot fails to serialize. Each setter updates its field
    ''' and calls the inherited RaisePropertyChanged only on a change.
    ''' </summary>
    <System.Serializable(), DebuggerStepThrough(), GeneratedCode("System.Runtime.Serialization", "4.0.0.0")>
    <DataContract(Name:="QBONameBase", Namespace:="http://schemas.datacontract.org/2004/07/CalvoVan.Objects.IPPConversions"), KnownType(GetType(QBOVendor)), KnownType(GetType(QBOCustomer))>
    Public Class QBONameBase
        Inherits QBOIntuitEntity

        ''' <summary>
        ''' Inherited unchanged by both derived contracts, so a vendor or customer received without
        ''' Active reads as False.
        ''' </summary>
        <OptionalField()>
        Private ActiveField As Boolean

        <OptionalField()>
        Private CompanyNameField As String

        <OptionalField()>
        Private DefaultTaxCodeRefField As QBOReferenceType

        ''' <summary>
        ''' DisplayName, FullName and CompanyName are separate fields; setting one never fills in or
        ''' alters the others.
        ''' </summary>
        <OptionalField()>
        Private DisplayNameField As String

        <OptionalField()>
        Private FaxField As String

        <OptionalField()>
        Private FullNameField As String

        ''' <summary>
        ''' The e-mail address, phone, fax and web address are single strings stored as given, with
        ''' no validation or normalisation here.
        ''' </summary>
        <OptionalField()>
        Private PrimaryEmailAddrField As String

        <OptionalField()>
        Private PrimaryPhoneField As String

        <OptionalField()>
        Private WebAddrField As String

        <DataMember()>
        Public Property Active As Boolean
            Get
                Return Me.ActiveField
            End Get
            Set(value As Boolean)
                If (Me.ActiveField.Equals(value) <> True) Then
                    ' Both derived contracts use this setter, so a vendor or customer raises the
                    ' same "Active" notification name.
                    Me.ActiveField = value
                    Me.RaisePropertyChanged("Active")
                End If
            End Set
        End Property

        <DataMember()>
        Public Property CompanyName As String
            Get
                Return Me.CompanyNameField
            End Get
            Set(value As String)
                If (Object.ReferenceEquals(Me.CompanyNameField, value) <> True) Then
                    Me.CompanyNameField = value
                    Me.RaisePropertyChanged("CompanyName")
                End If
            End Set
        End Property

        <DataMember()>
        Public Property DefaultTaxCodeRef As QBOReferenceType
            Get
                Return Me.DefaultTaxCodeRefField
            End Get
            Set(value As QBOReferenceType)
                If (Object.ReferenceEquals(Me.DefaultTaxCodeRefField, value) <> True) Then
                    Me.DefaultTaxCodeRefField = value
                    Me.RaisePropertyChanged("DefaultTaxCodeRef")
                End If
            End Set
        End Property

        <DataMember()>
        Public Property DisplayName As String
            Get
                Return Me.DisplayNameField
            End Get
            Set(value As String)
                ' Because the comparison is by reference, a DisplayName rebuilt by concatenation
                ' is treated as a change and notified, even with the same text.
                If (Object.ReferenceEquals(Me.DisplayNameField, value) <> True) Then
                    Me.DisplayNameField = value
                    Me.RaisePropertyChanged("DisplayName")
                End If
            End Set
        End Property

        <DataMember()>
        Public Property Fax As String
            Get
                Return Me.FaxField
            End Get
            Set(value As String)
                If (Object.ReferenceEquals(Me.FaxField, value) <> True) Then
                    Me.FaxField = value
                    Me.RaisePropertyChanged("Fax")
                End If
            End Set
        End Property

        <DataMember()>
        Public Property FullName As String
            Get
                Return Me.FullNameField
            End Get
            Set(value As String)
                If (Object.ReferenceEquals(Me.FullNameField, value) <> True) Then
                    Me.FullNameField = value
                    Me.RaisePropertyChanged("FullName")
                End If
            End Set
        End Property

        <DataMember()>
        Public Property PrimaryEmailAddr As String
            Get
                Return Me.PrimaryEmailAddrField
            End Get
            Set(value As String)
                If (Object.ReferenceEquals(Me.PrimaryEmailAddrField, value) <> True) Then
                    Me.PrimaryEmailAddrField = value
                    Me.RaisePropertyChanged("PrimaryEmailAddr")
                End If
            End Set
        End Property

        <DataMember()>
        Public Property PrimaryPhone As String
            Get
                Return Me.PrimaryPhoneField
            End Get
            Set(value As String)
                If (Object.ReferenceEquals(Me.PrimaryPhoneField, value) <> True) Then
                    Me.PrimaryPhoneField = value
                    Me.RaisePropertyChanged("PrimaryPhone")
                End If
            End Set
        End Property

        <DataMember()>
        Public Property WebAddr As String
            Get
                Return Me.WebAddrField
            End Get
            Set(value As String)
                ' Assigning Nothing over a stored address counts as a change and raises a
                ' notification; assigning Nothing again afterwards does not.
                If (Object.ReferenceEquals(Me.WebAddrField, value) <> True) Then
                    Me.WebAddrField = value
                    Me.RaisePropertyChanged("WebAddr")
                End If
            End Set
        End Property

    End Class
End Namespace
