Imports System.CodeDom.Compiler
Imports System.Runtime.Serialization

Namespace CalvoVan
    ''' <summary>
    ''' Holds one exchange rate as a data contract on the shared entity contract: a source currency
    ''' code, a target currency code, the rate and the date it applies from. The type does no
    ''' conversion and checks nothing. A rate of zero, identical source and target codes and an
    ''' unset AsOfDate of Date.MinValue are all stored as given. Setters notify through the
    ''' inherited RaisePropertyChanged only on a change.
    ''' </summary>
    <System.Serializable(), DebuggerStepThrough(), GeneratedCode("System.Runtime.Serialization", "4.0.0.0")>
    <DataContract(Name:="QBOExchangeRate", Namespace:="http://schemas.datacontract.org/2004/07/CalvoVan.Objects.IPPConversions")>
    Public Class QBOExchangeRate
        Inherits QBOIntuitEntity

        <OptionalField()>
        Private AsOfDateField As Date

        <OptionalField()>
        Private RateField As Decimal

        <OptionalField()>
        Private SourceCurrencyCodeField As String

        <OptionalField()>
        Private TargetCurrencyCodeField As String

        <DataMember()>
        Public Property AsOfDate As Date
            Get
                Return Me.AsOfDateField
            End Get
            Set(value As Date)
                ' The comparison ignores Kind. Replacing a Local date with a Utc date of equal
                ' ticks leaves the stored date and its Kind untouched and raises nothing.
                If (Me.AsOfDateField.Equals(value) <> True) Then
                    Me.AsOfDateField = value
                    Me.RaisePropertyChanged("AsOfDate")
                End If
            End Set
        End Property

        <DataMember()>
        Public Property Rate As Decimal
            Get
                Return Me.RateField
            End Get
            Set(value As Decimal)
                ' Decimal.Equals treats 1.25 and 1.2500 as equal, so that assignment is skipped
                ' and the stored value keeps its original scale.
                If (Me.RateField.Equals(value) <> True) Then
                    Me.RateField = value
                    Me.RaisePropertyChanged("Rate")
                End If
            End Set
        End Property

        <DataMember()>
        Public Property SourceCurrencyCode As String
            Get
                Return Me.SourceCurrencyCodeField
            End Get
            Set(value As String)
                If (Object.ReferenceEquals(Me.SourceCurrencyCodeField, value) <> True) Then
                    Me.SourceCurrencyCodeField = value
                    Me.RaisePropertyChanged("SourceCurrencyCode")
                End If
            End Set
        End Property

        <DataMember()>
        Public Property TargetCurrencyCode As String
            Get
                Return Me.TargetCurrencyCodeField
            End Get
            Set(value As String)
                If (Object.ReferenceEquals(Me.TargetCurrencyCodeField, value) <> True) Then
                    Me.TargetCurrencyCodeField = value
                    Me.RaisePropertyChanged("TargetCurrencyCode")
                End If
            End Set
        End Property

    End Class
End Namespace
