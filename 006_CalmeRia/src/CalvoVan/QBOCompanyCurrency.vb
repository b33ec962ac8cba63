Imports System.CodeDom.Compiler
Imports System.Runtime.Serialization

Namespace CalvoVan
    ''' <summary>
    ''' Represents a company currency as a data contract on the shared entity contract. It pairs a
    ''' code and a display name with an active flag and a nested exchange-rate contract. Setters
    ''' store a value and call the inherited RaisePropertyChanged only when it differs from what is
    ''' held.
    ''' </summary>
    <System.Serializable(), DebuggerStepThrough(), GeneratedCode("System.Runtime.Serialization", "4.0.0.0")>
    <DataContract(Name:="QBOCompanyCurrency", Namespace:="http://schemas.datacontract.org/2004/07/CalvoVan.Objects.IPPConversions")>
    Public Class QBOCompanyCurrency
        Inherits QBOIntuitEntity

        <OptionalField()>
        Private ActiveField As Boolean

        <OptionalField()>
        Private CodeField As String

        ''' <summary>
        ''' The exchange rate is held as a reference to a separate QBOExchangeRate object. Changing
        ''' that object's own Rate raises its notification, not one on this currency, because only
        ''' replacing the whole object reaches this setter.
        ''' </summary>
        <OptionalField()>
        Private ExchangeRateField As QBOExchangeRate

        <OptionalField()>
        Private NameField As String

        <DataMember()>
        Public Property Active As Boolean
            Get
                Return Me.ActiveField
            End Get
            Set(value As Boolean)
                If (Me.ActiveField.Equals(value) <> True) Then
                    Me.ActiveField = value
                    Me.RaisePropertyChanged("Active")
                End If
            End Set
        End Property

        <DataMember()>
        Public Property Code As String
            Get
                Return Me.CodeField
            End Get
            Set(value As String)
                ' The comparison is by reference. A code read again from the service arrives as a
                ' new string instance, so assigning it notifies even when the text is unchanged.
                If (Object.ReferenceEquals(Me.CodeField, value) <> True) Then
                    Me.CodeField = value
                    Me.RaisePropertyChanged("Code")
                End If
            End Set
        End Property

        <DataMember()>
        Public Property ExchangeRate As QBOExchangeRate
            Get
                Return Me.ExchangeRateField
            End Get
            Set(value As QBOExchangeRate)
                If (Object.ReferenceEquals(Me.ExchangeRateField, value) <> True) Then
                    Me.ExchangeRateField = value
                    Me.RaisePropertyChanged("ExchangeRate")
                End If
            End Set
        End Property

        <DataMember()>
        Public Property Name As String
            Get
                Return Me.NameField
            End Get
            Set(value As String)
                If (Object.ReferenceEquals(Me.NameField, value) <> True) Then
                    Me.NameField = value
                    Me.RaisePropertyChanged("Name")
                End If
            End Set
        End Property

    End Class
End Namespace
