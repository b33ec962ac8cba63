Imports System.CodeDom.Compiler
Imports System.Runtime.Serialization

Namespace CalvoVan
    ''' <summary>
    ''' Carries the company's name and country as a data contract on the shared entity contract.
    ''' Each property notifies through the inherited RaisePropertyChanged only when a new value is
    ''' assigned.
    ''' </summary>
    <System.Serializable(), DebuggerStepThrough(), GeneratedCode("System.Runtime.Serialization", "4.0.0.0")>
    <DataContract(Name:="QBOCompanyInfo", Namespace:="http://schemas.datacontract.org/2004/07/CalvoVan.Objects.IPPConversions")>
    Public Class QBOCompanyInfo
        Inherits QBOIntuitEntity

        <OptionalField()>
        Private CompanyNameField As String

        <OptionalField()>
        Private CountryField As String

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
        Public Property Country As String
            Get
                Return Me.CountryField
            End Get
            Set(value As String)
                ' Country is stored as free text and is not checked against any list. A new string
                ' instance with the same text still triggers a notification.
                If (Object.ReferenceEquals(Me.CountryField, value) <> True) Then
                    Me.CountryField = value
                    Me.RaisePropertyChanged("Country")
                End If
            End Set
        End Property

    End Class
End Namespace
