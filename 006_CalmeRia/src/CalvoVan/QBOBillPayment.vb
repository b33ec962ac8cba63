Imports System.CodeDom.Compiler
Imports System.Runtime.Serialization

Namespace CalvoVan
    ''' <summary>
    ''' Carries a bill payment to and from the accounting service as a data contract that extends
    ''' the shared transaction contract. It adds an accounts-payable account reference, the paying
    ''' check, the payment type, the total and the vendor reference. Each property reads its private
    ''' backing field. Each setter stores a new value and calls the inherited RaisePropertyChanged
    ''' with the property's name, but only when the value differs, so assigning the current value
    ''' again raises nothing. The serializer writes inherited members first, then these members in
    ''' alphabetical order, under the contract name and namespace given here.
    ''' </summary>
    <System.Serializable(), DebuggerStepThrough(), GeneratedCode("System.Runtime.Serialization", "4.0.0.0")>
    <DataContract(Name:="QBOBillPayment", Namespace:="http://schemas.datacontract.org/2004/07/CalvoVan.Objects.IPPConversions")>
    Public Class QBOBillPayment
        Inherits QBOTransaction

        ''' <summary>
        ''' OptionalField lets a binary or SOAP formatter read a stream that lacks this field and
        ''' leave it Nothing. Every backing field in these contracts works the same way, each taking
        ''' its type's default.
        ''' </summary>
        <OptionalField()>
        Private APAccountRefField As QBOReferenceType

        <OptionalField()>
        Private BillPaymentCheckField As QBOBillPaymentCheck

        <OptionalField()>
        Private PayTypeField As Enums.BillPaymentTypeEnum

        <OptionalField()>
        Private TotalAmtField As Decimal

        <OptionalField()>
        Private VendorRefField As QBOReferenceType

        <DataMember()>
        Public Property APAccountRef As QBOReferenceType
            Get
                Return Me.APAccountRefField
            End Get
            Set(value As QBOReferenceType)
                ' The comparison is by reference. Assigning the instance already held raises no
                ' notification, but assigning a different QBOReferenceType object stores it and
                ' notifies, even when that object describes the same record.
                If (Object.ReferenceEquals(Me.APAccountRefField, value) <> True) Then
                    Me.APAccountRefField = value
                    Me.RaisePropertyChanged("APAccountRef")
                End If
            End Set
        End Property

        <DataMember()>
        Public Property BillPaymentCheck As QBOBillPaymentCheck
            Get
                Return Me.BillPaymentCheckField
            End Get
            Set(value As QBOBillPaymentCheck)
                If (Object.ReferenceEquals(Me.BillPaymentCheckField, value) <> True) Then
                    Me.BillPaymentCheckField = value
                    Me.RaisePropertyChanged("BillPaymentCheck")
                End If
            End Set
        End Property

        <DataMember()>
        Public Property PayType As Enums.BillPaymentTypeEnum
            Get
                Return Me.PayTypeField
            End Get
            Set(value As Enums.BillPaymentTypeEnum)
                If (Me.PayTypeField.Equals(value) <> True) Then
                    Me.PayTypeField = value
                    Me.RaisePropertyChanged("PayType")
                End If
            End Set
        End Property

        <DataMember()>
        Public Property TotalAmt As Decimal
            Get
                Return Me.TotalAmtField
            End Get
            Set(value As Decimal)
                ' Decimal.Equals compares numeric value, so changing 10.5 to 10.50 counts as no
                ' change: nothing is raised and the field keeps its old scale.
                If (Me.TotalAmtField.Equals(value) <> True) Then
                    Me.TotalAmtField = value
                    Me.RaisePropertyChanged("TotalAmt")
                End If
            End Set
        End Property

        <DataMember()>
        Public Property VendorRef As QBOReferenceType
            Get
                Return Me.VendorRefField
            End Get
            Set(value As QBOReferenceType)
                If (Object.ReferenceEquals(Me.VendorRefField, value) <> True) Then
                    Me.VendorRefField = value
                    Me.RaisePropertyChanged("VendorRef")
                End If
            End Set
        End Property

    End Class
End Namespace
