Imports System.CodeDom.Compiler
Imports System.Runtime.Serialization

Namespace CalvoVan
    ''' <summary>
    ''' Describes an accounting class as a data contract on the shared entity contract; a class can
    ''' point to another class through ParentRef. Properties expose private backing fields. Each
    ''' setter stores the value and calls the inherited RaisePropertyChanged with the property name
    ''' only when the value actually differs. Nothing in the code ties SubClass, ParentRef and
    ''' FullyQualifiedName together, so whoever fills the object must keep them consistent.
    ''' </summary>
    <System.Serializable(), DebuggerStepThrough(), GeneratedCode("System.Runtime.Serialization", "4.0.0.0")>
    <DataContract(Name:="QBOClass", Namespace:="http://schemas.datacontract.org/2004/07/CalvoVan.Objects.IPPConversions")>
    Public Class QBOClass
        Inherits QBOIntuitEntity

        ''' <summary>
        ''' Booleans default to False, so a class deserialized without Active reads as inactive.
        ''' </summary>
        <OptionalField()>
        Private ActiveField As Boolean

        <OptionalField()>
        Private FullyQualifiedNameField As String

        <OptionalField()>
        Private NameField As String

        <OptionalField()>
        Private ParentRefField As QBOReferenceType

        <OptionalField()>
        Private SubClassField As Boolean

        <DataMember()>
        Public Property Active As Boolean
            Get
                Return Me.ActiveField
            End Get
            Set(value As Boolean)
                If (Me.ActiveField.Equals(value) <> True) Then
                    Me.ActiveField = value
                    ' This string must match the property name exactly, because listeners identify
                    ' the changed property by this text. If the property is renamed and this
                    ' string is not, listeners watch a name that is never raised.
                    Me.RaisePropertyChanged("Active")
                End If
            End Set
        End Property

        <DataMember()>
        Public Property FullyQualifiedName As String
            Get
                Return Me.FullyQualifiedNameField
            End Get
            Set(value As String)
                If (Object.ReferenceEquals(Me.FullyQualifiedNameField, value) <> True) Then
                    Me.FullyQualifiedNameField = value
                    Me.RaisePropertyChanged("FullyQualifiedName")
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

        <DataMember()>
        Public Property ParentRef As QBOReferenceType
            Get
                Return Me.ParentRefField
            End Get
            Set(value As QBOReferenceType)
                ' Setting ParentRef to Nothing when it already holds Nothing raises nothing,
                ' because ReferenceEquals treats two Nothings as equal.
                If (Object.ReferenceEquals(Me.ParentRefField, value) <> True) Then
                    Me.ParentRefField = value
                    Me.RaisePropertyChanged("ParentRef")
                End If
            End Set
        End Property

        <DataMember()>
        Public Property SubClass As Boolean
            Get
                Return Me.SubClassField
            End Get
            Set(value As Boolean)
                If (Me.SubClassField.Equals(value) <> True) Then
                    Me.SubClassField = value
                    Me.RaisePropertyChanged("SubClass")
                End If
            End Set
        End Property

    End Class
End Namespace
