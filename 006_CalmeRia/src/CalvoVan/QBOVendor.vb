Imports System.CodeDom.Compiler
Imports System.Runtime.Serialization

Namespace CalvoVan
    ''' <summary>
    ''' Extends the shared name contract with vendor details: a billing address, a contact name, a
    ''' currency reference and a terms reference. The base members serialize first and these follow
    ''' alphabetically. Each setter notifies through the inherited RaisePropertyChanged only on a
    ''' change.
    ''' </summary>
    <System.Serializable(), DebuggerStepThrough(), GeneratedCode("System.Runtime.Serialization", "4.0.0.0")>
    <DataContract(Name:="QBOVendor", Namespace:="http://schemas.datacontract.org/2004/07/CalvoVan.Objects.IPPConversions")>
    Public Class QBOVendor
        Inherits QBONameBase

        ''' <summary>
        ''' BillAddr and ContactName are declared here and again on QBOCustomer rather than on the
        ''' shared base. Code holding a QBONameBase cannot reach them without casting to the
        ''' concrete type.
        ''' </summary>
        <OptionalField()>
        Private BillAddrField As QBOPhysicalAddress

        <OptionalField()>
        Private ContactNameField As String

        <OptionalField()>
        Private CurrencyRefField As QBOReferenceType

        <OptionalField()>
        Private TermRefField As QBOReferenceType

        <DataMember()>
        Public Property BillAddr As QBOPhysicalAddress
            Get
                Return Me.BillAddrField
            End Get
            Set(value As QBOPhysicalAddress)
                If (Object.ReferenceEquals(Me.BillAddrField, value) <> True) Then
                    Me.BillAddrField = value
                    Me.RaisePropertyChanged("BillAddr")
                End If
            End Set
        End Property

        <DataMember()>
        Public Property ContactName As String
            Get
                Return Me.ContactNameField
            End Get
            Set(value As String)
                If (Object.ReferenceEquals(Me.ContactNameField, value) <> True) Then
                    Me.ContactNameField = value
                    Me.RaisePropertyChanged("ContactName")
                End If
            End Set
        End Property

        <DataMember()>
        Public Property CurrencyRef As QBOReferenceType
            Get
                Return Me.CurrencyRefField
            End Get
            Set(value As QBOReferenceType)
                ' Replacing the currency reference with another object notifies even when both
                ' refer to the same currency, because only instance identity is compared.
                If (Object.ReferenceEquals(Me.CurrencyRefField, value) <> True) Then
                    Me.CurrencyRefField = value
                    Me.RaisePropertyChanged("CurrencyRef")
                End If
            End Set
        End Property

        <DataMember()>
        Public Property TermRef As QBOReferenceType
            Get
                Return Me.TermRefField
            End Get
            Set(value As QBOReferenceType)
                If (Object.ReferenceEquals(Me.TermRefField, value) <> True) Then
                    Me.TermRefField = value
                    Me.RaisePropertyChanged("TermRef")
                End If
            End Set
        End Property

    End Class
End Namespace
