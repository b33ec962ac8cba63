Imports System.CodeDom.Compiler
Imports System.Runtime.Serialization

Namespace CalvoVan
    ''' <summary>
    ''' Extends the shared name contract with a customer's billing address and contact name, which
    ''' serialize after the inherited members. Setters store a value and call the inherited
    ''' RaisePropertyChanged only when it differs from the current one.
    ''' </summary>
    <System.Serializable(), DebuggerStepThrough(), GeneratedCode("System.Runtime.Serialization", "4.0.0.0")>
    <DataContract(Name:="QBOCustomer", Namespace:="http://schemas.datacontract.org/2004/07/CalvoVan.Objects.IPPConversions")>
    Public Class QBOCustomer
        Inherits QBONameBase

        <OptionalField()>
        Private BillAddrField As QBOPhysicalAddress

        <OptionalField()>
        Private ContactNameField As String

        <DataMember()>
        Public Property BillAddr As QBOPhysicalAddress
            Get
                Return Me.BillAddrField
            End Get
            Set(value As QBOPhysicalAddress)
                ' Editing a field of the address object already held raises no notification here;
                ' only assigning a different QBOPhysicalAddress instance does.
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

    End Class
End Namespace
