Imports System.CodeDom.Compiler
Imports System.ComponentModel
Imports System.Runtime.Serialization

Namespace CalvoVan
    ''' <summary>
    ''' Describes an item as a data contract on the shared entity contract. It bundles names, a
    ''' description, a type, account and tax-code references, parent and unit-of-measure references,
    ''' quantities, costs and an inventory start date. Each property is a thin wrapper around a
    ''' private field: the setter compares old and new values, assigns, then calls the inherited
    ''' RaisePropertyChanged with the property name. No property reads another, so related values
    ''' such as TrackQtyOnHand and QtyOnHand, or SubItem and ParentRef, are never reconciled here.
    ''' Whoever fills the object must keep them consistent.
    ''' </summary>
    <System.Serializable(), DebuggerStepThrough(), GeneratedCode("System.Runtime.Serialization", "4.0.0.0")>
    <DataContract(Name:="QBOItem", Namespace:="http://schemas.datacontract.org/2004/07/CalvoVan.Objects.IPPConversions")>
    Public Class QBOItem
        Inherits QBOIntuitEntity

        <OptionalField()>
        Private ActiveField As Boolean

        ''' <summary>
        ''' The asset, expense and income account references are independent fields. Any of them may
        ''' be Nothing, which is also what incoming data lacking the member leaves behind.
        ''' </summary>
        <OptionalField()>
        Private AssetAccountRefField As QBOReferenceType

        ''' <summary>
        ''' Decimal fields default to 0 when absent from the incoming data, so a zero cannot be told
        ''' apart from a value the service never sent.
        ''' </summary>
        <OptionalField()>
        Private BuildPointField As Decimal

        <OptionalField()>
        Private DescriptionField As String

        <OptionalField()>
        Private ExpenseAccountRefField As QBOReferenceType

        <OptionalField()>
        Private FullyQualifiedNameField As String

        <OptionalField()>
        Private IncomeAccountRefField As QBOReferenceType

        ''' <summary>
        ''' Defaults to Date.MinValue when not supplied; code that checks for an unset start date
        ''' has to compare against that value.
        ''' </summary>
        <OptionalField()>
        Private InvStartDateField As Date

        <OptionalField()>
        Private NameField As String

        <OptionalField()>
        Private ParentRefField As QBOReferenceType

        <OptionalField()>
        Private PurchaseCostField As Decimal

        <OptionalField()>
        Private QtyOnHandField As Decimal

        <OptionalField()>
        Private QtyOnSalesEstimateField As Decimal

        <OptionalField()>
        Private ReorderPointField As Decimal

        <OptionalField()>
        Private SalesTaxCodeRefField As QBOReferenceType

        <OptionalField()>
        Private SubItemField As Boolean

        ''' <summary>
        ''' Stored independently of QtyOnHand; setting this flag does not clear or recompute any
        ''' quantity.
        ''' </summary>
        <OptionalField()>
        Private TrackQtyOnHandField As Boolean

        ''' <summary>
        ''' Defaults to the enum member whose underlying value is zero when absent from the data.
        ''' </summary>
        <OptionalField()>
        Private TypeField As Enums.ItemTypeEnum

        <OptionalField()>
        Private UOMSetRefField As QBOReferenceType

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
        Public Property AssetAccountRef As QBOReferenceType
            Get
                Return Me.AssetAccountRefField
            End Get
            Set(value As QBOReferenceType)
                ' Only a different object instance counts as a change. Mutating the referenced
                ' QBOReferenceType in place raises no notification on the item.
                If (Object.ReferenceEquals(Me.AssetAccountRefField, value) <> True) Then
                    Me.AssetAccountRefField = value
                    Me.RaisePropertyChanged("AssetAccountRef")
                End If
            End Set
        End Property

        <DataMember()>
        Public Property BuildPoint As Decimal
            Get
                Return Me.BuildPointField
            End Get
            Set(value As Decimal)
                ' The comparison is by numeric value. Going from 5 to 5.0 is no change, while
                ' going from 5 to 5.01 stores the new value and notifies.
                If (Me.BuildPointField.Equals(value) <> True) Then
                    Me.BuildPointField = value
                    Me.RaisePropertyChanged("BuildPoint")
                End If
            End Set
        End Property

        <DataMember()>
        Public Property Description As String
            Get
                Return Me.DescriptionField
            End Get
            Set(value As String)
                ' Description text is compared by reference, so assigning an equal string built
                ' elsewhere still raises a notification.
                If (Object.ReferenceEquals(Me.DescriptionField, value) <> True) Then
                    Me.DescriptionField = value
                    Me.RaisePropertyChanged("Description")
                End If
            End Set
        End Property

        <DataMember()>
        Public Property ExpenseAccountRef As QBOReferenceType
            Get
                Return Me.ExpenseAccountRefField
            End Get
            Set(value As QBOReferenceType)
                If (Object.ReferenceEquals(Me.ExpenseAccountRefField, value) <> True) Then
                    Me.ExpenseAccountRefField = value
                    Me.RaisePropertyChanged("ExpenseAccountRef")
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
        Public Property IncomeAccountRef As QBOReferenceType
            Get
                Return Me.IncomeAccountRefField
            End Get
            Set(value As QBOReferenceType)
                If (Object.ReferenceEquals(Me.IncomeAccountRefField, value) <> True) Then
                    Me.IncomeAccountRefField = value
                    Me.RaisePropertyChanged("IncomeAccountRef")
                End If
            End Set
        End Property

        <DataMember()>
        Public Property InvStartDate As Date
            Get
                Return Me.InvStartDateField
            End Get
            Set(value As Date)
                ' Equality is by ticks alone. A new date that differs only in Kind is ignored, and
                ' the old Kind is kept.
                If (Me.InvStartDateField.Equals(value) <> True) Then
                    Me.InvStartDateField = value
                    Me.RaisePropertyChanged("InvStartDate")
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
        Public Property PurchaseCost As Decimal
            Get
                Return Me.PurchaseCostField
            End Get
            Set(value As Decimal)
                If (Me.PurchaseCostField.Equals(value) <> True) Then
                    Me.PurchaseCostField = value
                    Me.RaisePropertyChanged("PurchaseCost")
                End If
            End Set
        End Property

        <DataMember()>
        Public Property QtyOnHand As Decimal
            Get
                Return Me.QtyOnHandField
            End Get
            Set(value As Decimal)
                ' QtyOnHand accepts any Decimal, including negatives. Nothing here checks it
                ' against ReorderPoint or TrackQtyOnHand.
                If (Me.QtyOnHandField.Equals(value) <> True) Then
                    Me.QtyOnHandField = value
                    Me.RaisePropertyChanged("QtyOnHand")
                End If
            End Set
        End Property

        <DataMember()>
        Public Property QtyOnSalesEstimate As Decimal
            Get
                Return Me.QtyOnSalesEstimateField
            End Get
            Set(value As Decimal)
                If (Me.QtyOnSalesEstimateField.Equals(value) <> True) Then
                    Me.QtyOnSalesEstimateField = value
                    Me.RaisePropertyChanged("QtyOnSalesEstimate")
                End If
            End Set
        End Property

        <DataMember()>
        Public Property ReorderPoint As Decimal
            Get
                Return Me.ReorderPointField
            End Get
            Set(value As Decimal)
                ' A notification fires only when the numeric value changes, so rewriting the same
                ' reorder point during a refresh leaves listeners undisturbed.
                If (Me.ReorderPointField.Equals(value) <> True) Then
                    Me.ReorderPointField = value
                    Me.RaisePropertyChanged("ReorderPoint")
                End If
            End Set
        End Property

        <DataMember()>
        Public Property SalesTaxCodeRef As QBOReferenceType
            Get
                Return Me.SalesTaxCodeRefField
            End Get
            Set(value As QBOReferenceType)
                If (Object.ReferenceEquals(Me.SalesTaxCodeRefField, value) <> True) Then
                    Me.SalesTaxCodeRefField = value
                    Me.RaisePropertyChanged("SalesTaxCodeRef")
                End If
            End Set
        End Property

        <DataMember()>
        Public Property SubItem As Boolean
            Get
                Return Me.SubItemField
            End Get
            Set(value As Boolean)
                If (Me.SubItemField.Equals(value) <> True) Then
                    Me.SubItemField = value
                    Me.RaisePropertyChanged("SubItem")
                End If
            End Set
        End Property

        <DataMember()>
        Public Property TrackQtyOnHand As Boolean
            Get
                Return Me.TrackQtyOnHandField
            End Get
            Set(value As Boolean)
                If (Me.TrackQtyOnHandField.Equals(value) <> True) Then
                    ' Setting True when TrackQtyOnHand is already True does nothing, because
                    ' Boolean.Equals compares values.
                    Me.TrackQtyOnHandField = value
                    Me.RaisePropertyChanged("TrackQtyOnHand")
                End If
            End Set
        End Property

        <DataMember()>
        Public Property Type As Enums.ItemTypeEnum
            Get
                Return Me.TypeField
            End Get
            Set(value As Enums.ItemTypeEnum)
                ' Enums compare by underlying number, so assigning a member that shares its value
                ' with the current one raises nothing.
                If (Me.TypeField.Equals(value) <> True) Then
                    Me.TypeField = value
                    Me.RaisePropertyChanged("Type")
                End If
            End Set
        End Property

        <DataMember()>
        Public Property UOMSetRef As QBOReferenceType
            Get
                Return Me.UOMSetRefField
            End Get
            Set(value As QBOReferenceType)
                ' Stored as given, including Nothing. Listeners are told only when a different
                ' instance is assigned.
                If (Object.ReferenceEquals(Me.UOMSetRefField, value) <> True) Then
                    Me.UOMSetRefField = value
                    Me.RaisePropertyChanged("UOMSetRef")
                End If
            End Set
        End Property

    End Class
End Namespace
