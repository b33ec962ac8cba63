Imports System.CodeDom.Compiler
Imports System.Runtime.Serialization

Namespace CalvoVan
    ''' <summary>
    ''' Carries a sales transaction to and from the accounting service. It adds a billing e-mail, a
    ''' customer reference, due and ship dates and a transaction type to the inherited transaction
    ''' contract. Every setter compares with the stored value first and calls the inherited
    ''' RaisePropertyChanged with the property's name only on a change. A date that was never set,
    ''' or was absent from the incoming data, holds Date.MinValue, the default for a Date field.
    ''' </summary>
    <System.Serializable(), DebuggerStepThrough(), GeneratedCode("System.Runtime.Serialization", "4.0.0.0")>
    <DataContract(Name:="QBOSalesTransaction", Namespace:="http://schemas.datacontract.org/2004/07/CalvoVan.Objects.IPPConversions")>
    Public Class QBOSalesTransaction
        Inherits QBOTransaction

        <OptionalField()>
        Private BillEmailField As String

        <OptionalField()>
        Private CustomerRefField As QBOReferenceType

        <OptionalField()>
        Private DueDateField As Date

        <OptionalField()>
        Private ShipDateField As Date

        <OptionalField()>
        Private TypeField As Enums.SalesTransactionTypeEnum

        <DataMember()>
        Public Property BillEmail As String
            Get
                Return Me.BillEmailField
            End Get
            Set(value As String)
                ' Strings are compared by reference, not by content. Setting BillEmail to a
                ' separately built string with the same text still stores it and raises a
                ' notification.
                If (Object.ReferenceEquals(Me.BillEmailField, value) <> True) Then
                    Me.BillEmailField = value
                    Me.RaisePropertyChanged("BillEmail")
                End If
            End Set
        End Property

        <DataMember()>
        Public Property CustomerRef As QBOReferenceType
            Get
                Return Me.CustomerRefField
            End Get
            Set(value As QBOReferenceType)
                If (Object.ReferenceEquals(Me.CustomerRefField, value) <> True) Then
                    Me.CustomerRefField = value
                    Me.RaisePropertyChanged("CustomerRef")
                End If
            End Set
        End Property

        <DataMember()>
        Public Property DueDate As Date
            Get
                Return Me.DueDateField
            End Get
            Set(value As Date)
                ' Date.Equals compares ticks only. A value with the same ticks but a different
                ' Kind, such as Utc instead of Local, counts as unchanged, so the field keeps its
                ' old Kind and no notification is raised.
                If (Me.DueDateField.Equals(value) <> True) Then
                    Me.DueDateField = value
                    Me.RaisePropertyChanged("DueDate")
                End If
            End Set
        End Property

        <DataMember()>
        Public Property ShipDate As Date
            Get
                Return Me.ShipDateField
            End Get
            Set(value As Date)
                If (Me.ShipDateField.Equals(value) <> True) Then
                    Me.ShipDateField = value
                    Me.RaisePropertyChanged("ShipDate")
                End If
            End Set
        End Property

        <DataMember()>
        Public Property Type As Enums.SalesTransactionTypeEnum
            Get
                Return Me.TypeField
            End Get
            Set(value As Enums.SalesTransactionTypeEnum)
                ' Enum Equals compares underlying values, so only a member with a different number
                ' triggers a notification.
                If (Me.TypeField.Equals(value) <> True) Then
                    Me.TypeField = value
                    Me.RaisePropertyChanged("Type")
                End If
            End Set
        End Property


        ''' <summary>
        ''' The quantity this transaction holds of one item: the sum of Qty over its sales item lines
        ''' whose ItemRef is itemId. MIQBOInterface sums it over the estimates for QtyOnSalesEstimate.
        ''' </summary>
        Public Function GetItemQtyFromSalesTxn(ByVal itemId As String) As Decimal
            If Me.Line Is Nothing Then Return 0
            Return Me.Line.Where(Function(l) l.SalesItemLineDetail IsNot Nothing AndAlso l.SalesItemLineDetail.ItemRef IsNot Nothing AndAlso
                                             l.SalesItemLineDetail.ItemRef.Value = itemId).Sum(Function(l) l.SalesItemLineDetail.Qty)
        End Function

    End Class
End Namespace
