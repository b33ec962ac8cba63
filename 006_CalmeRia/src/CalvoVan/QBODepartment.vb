Imports System.CodeDom.Compiler
Imports System.Runtime.Serialization

Namespace CalvoVan
    ''' <summary>
    ''' Describes a department as a data contract on the shared entity contract, with the same shape
    ''' as the class contract. It holds an active flag, plain and fully qualified names, a parent
    ''' reference and a flag marking it as a sub-department. Every setter guards its assignment with
    ''' an equality test and then calls the inherited RaisePropertyChanged, so a notification fires
    ''' once per real change. The five properties are independent: setting ParentRef does not update
    ''' SubDepartment or FullyQualifiedName.
    ''' </summary>
    <System.Serializable(), DebuggerStepThrough(), GeneratedCode("System.Runtime.Serialization", "4.0.0.0")>
    <DataContract(Name:="QBODepartment", Namespace:="http://schemas.datacontract.org/2004/07/CalvoVan.Objects.IPPConversions")>
    Public Class QBODepartment
        Inherits QBOIntuitEntity

        <OptionalField()>
        Private ActiveField As Boolean

        <OptionalField()>
        Private FullyQualifiedNameField As String

        <OptionalField()>
        Private NameField As String

        <OptionalField()>
        Private ParentRefField As QBOReferenceType

        <OptionalField()>
        Private SubDepartmentField As Boolean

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
        Public Property FullyQualifiedName As String
            Get
                Return Me.FullyQualifiedNameField
            End Get
            Set(value As String)
                ' Because of ReferenceEquals, two separate strings with the same text count as
                ' different. The new instance is stored and listeners are notified although the
                ' visible value is the same.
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
                If (Object.ReferenceEquals(Me.ParentRefField, value) <> True) Then
                    Me.ParentRefField = value
                    Me.RaisePropertyChanged("ParentRef")
                End If
            End Set
        End Property

        <DataMember()>
        Public Property SubDepartment As Boolean
            Get
                Return Me.SubDepartmentField
            End Get
            Set(value As Boolean)
                ' Writing False to a freshly created or deserialized department raises no
                ' notification, because the field already defaults to False.
                If (Me.SubDepartmentField.Equals(value) <> True) Then
                    Me.SubDepartmentField = value
                    Me.RaisePropertyChanged("SubDepartment")
                End If
            End Set
        End Property

    End Class
End Namespace
