Imports System.ComponentModel
Imports IxviLor.Client
Imports IxviLor.Client.MISourceComponent

Namespace IxviLor.Client.MIEditControl

    ''' <summary>
    ''' TypeDescriptor and design-time tools find InfoFinderConverter through this attribute
    ''' whenever they need to convert a ClassInfoFinder value.
    ''' </summary>
    <TypeConverterAttribute(GetType(InfoFinderConverter))>
    Public Class ClassInfoFinder
        ''' <summary>
        ''' The name of the lookup's table. The constructor sets it to an empty string rather than
        ''' Nothing, so it is Nothing only if a caller assigns Nothing.
        ''' </summary>
        Private mFinderDataTable As String
        Private mFinderFilter As String
        ''' <summary>
        ''' The four field-list arrays start as Nothing, not as empty arrays. Code that reads them
        ''' must check for Nothing before looping over them or taking Length.
        ''' </summary>
        Private mDisplayFields() As String
        Private mReturnFields() As String
        Private mSearchFields() As String
        Private mOrderFields() As String
        ''' <summary>
        ''' Unlike the arrays, the lookup field list is one string. Like the table and filter, it
        ''' starts empty rather than Nothing.
        ''' </summary>
        Private mLookupFields As String
        ''' <summary>
        ''' The backing field for FinderAllowNew. It starts as False.
        ''' </summary>
        Private bFinderAllowNew As Boolean

        Public Property FinderDataTable() As String
            Get
                Return Me.mFinderDataTable
            End Get
            Set(ByVal Value As String)
                Me.mFinderDataTable = Value
            End Set
        End Property

        Public Property FinderFilter() As String
            Get
                Return Me.mFinderFilter
            End Get
            Set(ByVal Value As String)
                Me.mFinderFilter = Value
            End Set
        End Property

        ''' <summary>
        ''' The setter keeps the caller's array reference itself, so later changes to that array's
        ''' elements show through this property. The same holds for ReturnFields, SearchFields and
        ''' OrderFields.
        ''' </summary>
        Public Property DisplayFields() As String()
            Get
                Return Me.mDisplayFields
            End Get
            Set(ByVal Value As String())
                Me.mDisplayFields = Value
            End Set
        End Property

        Public Property ReturnFields() As String()
            Get
                Return Me.mReturnFields
            End Get
            Set(ByVal Value As String())
                Me.mReturnFields = Value
            End Set
        End Property

        Public Property SearchFields() As String()
            Get
                Return Me.mSearchFields
            End Get
            Set(ByVal Value As String())
                Me.mSearchFields = Value
            End Set
        End Property

        Public Property OrderFields() As String()
            Get
                Return Me.mOrderFields
            End Get
            Set(ByVal Value As String())
                Me.mOrderFields = Value
            End Set
        End Property

        Public Property LookupFields() As String
            Get
                Return Me.mLookupFields
            End Get
            Set(ByVal Value As String)
                Me.mLookupFields = Value
            End Set
        End Property

        Public Property FinderAllowNew() As Boolean
            Get
                Return Me.bFinderAllowNew
            End Get
            Set(ByVal Value As Boolean)
                Me.bFinderAllowNew = Value
            End Set
        End Property

        ''' <summary>
        ''' These auto-properties get their defaults from their initializers when the object is
        ''' built. The constructor below does not touch them.
        ''' </summary>
        Public Property EnableTogglingClosedOrders As Boolean = True

        Public Property AlwaysHideInactiveRecords As Boolean = False

        ''' <summary>
        ''' Puts every finder setting into a known default: empty strings for the table, filter and
        ''' lookup list, Nothing for the four field arrays, and FinderAllowNew set to False.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Me.mFinderDataTable = ""
            Me.mFinderFilter = ""
            Me.mDisplayFields = Nothing
            Me.mReturnFields = Nothing
            Me.mSearchFields = Nothing
            Me.mOrderFields = Nothing
            Me.mLookupFields = ""
            Me.bFinderAllowNew = False
        End Sub

    End Class


    ''' <summary>
    ''' InfoConverter is attached the same way as for ClassInfoFinder, so design-time tools convert
    ''' ClassInfo values through it.
    ''' </summary>
    <TypeConverterAttribute(GetType(InfoConverter))>
    Public Class ClassInfo

        ''' <summary>
        ''' Which kind of edit control these settings describe. The constructor starts it at
        ''' ControlType.TextBox.
        ''' </summary>
        Private mControlType As ControlType
        Private mDataSource As String
        Private mTableName As String
        Private mFieldName As String
        ''' <summary>
        ''' The constructor starts the label length at 0.
        ''' </summary>
        Private mLabelLength As Integer
        Private mShowNav As Boolean
        ''' <summary>
        ''' The finder and navigation flags start True and the new-record flag starts False.
        ''' </summary>
        Private mShowFinder As Boolean
        Private mShowNew As Boolean
        ''' <summary>
        ''' The child width and height have no fixed default. They come only from the constructor
        ''' arguments or from later assignment.
        ''' </summary>
        Private mChildW As Integer
        Private mChildH As Integer

        Public Property controlType() As ControlType
            Get
                Return Me.mControlType
            End Get
            Set(ByVal Value As ControlType)
                Me.mControlType = Value
            End Set
        End Property

        Public Property DataSource() As String
            Get
                Return Me.mDataSource
            End Get
            Set(ByVal Value As String)
                Me.mDataSource = Value
            End Set
        End Property

        Public Property FieldName() As String
            Get
                Return Me.mFieldName
            End Get
            Set(ByVal Value As String)
                Me.mFieldName = Value
            End Set
        End Property

        Public Property TableName() As String
            Get
                Return Me.mTableName
            End Get
            Set(ByVal Value As String)
                Me.mTableName = Value
            End Set
        End Property

        Public Property LabelLength() As Integer
            Get
                Return Me.mLabelLength
            End Get
            Set(ByVal Value As Integer)
                Me.mLabelLength = Value
            End Set
        End Property

        Public Property ShowFinder() As Boolean
            Get
                Return Me.mShowFinder
            End Get
            Set(ByVal Value As Boolean)
                Me.mShowFinder = Value
            End Set
        End Property

        Public Property ShowNav() As Boolean
            Get
                Return Me.mShowNav
            End Get
            Set(ByVal Value As Boolean)
                Me.mShowNav = Value
            End Set
        End Property

        Public Property ShowNew() As Boolean
            Get
                Return Me.mShowNew
            End Get
            Set(ByVal Value As Boolean)
                Me.mShowNew = Value
            End Set
        End Property

        Public Property ChildW() As Integer
            Get
                Return Me.mChildW
            End Get
            Set(ByVal Value As Integer)
                Me.mChildW = Value
            End Set
        End Property

        Public Property ChildH() As Integer
            Get
                Return Me.mChildH
            End Get
            Set(ByVal Value As Integer)
                Me.mChildH = Value
            End Set
        End Property

        ''' <summary>
        ''' There is no parameterless constructor, so every ClassInfo needs a child width and
        ''' height. All other settings start as a text box with empty source, table and field names
        ''' and a label length of 0, with finder and navigation shown and the new-record option
        ''' hidden.
        ''' </summary>
        Public Sub New(
            ByVal WVal As Integer,
            ByVal HVal As Integer)

            MyBase.New()
            Me.mControlType = ControlType.TextBox
            Me.mDataSource = ""
            Me.mFieldName = ""
            Me.mTableName = ""
            Me.mLabelLength = 0
            Me.mShowFinder = True
            Me.mShowNav = True
            Me.mShowNew = False
            Me.mChildW = WVal
            Me.mChildH = HVal
        End Sub

    End Class


    ''' <summary>
    ''' Pairs an integer index with a string value. Both are set at construction and can be changed
    ''' later through the properties.
    ''' </summary>
    Public Class ValueHolder

        Private mValIndex As Integer
        Private mValValue As String

        Public Sub New(ByVal Ind As Integer, ByVal Val As String)
            mValIndex = Ind
            mValValue = Val
        End Sub

        Public Property ValIndex() As Integer
            Get
                Return Me.mValIndex
            End Get
            Set(ByVal Value As Integer)
                Me.mValIndex = Value
            End Set
        End Property

        Public Property ValValue() As String
            Get
                Return Me.mValValue
            End Get
            Set(ByVal Value As String)
                Me.mValValue = Value
            End Set
        End Property

    End Class


    ''' <summary>
    ''' Has the same member names as ValueHolder, ValIndex and ValValue. Only the index type
    ''' differs: here it is a string instead of an integer.
    ''' </summary>
    Public Class StringHolder

        Private mStrInd As String
        Private mStrVal As String

        Public Sub New(ByVal Ind As String, ByVal Val As String)
            mStrInd = Ind
            mStrVal = Val
        End Sub

        Public Property ValIndex() As String
            Get
                Return Me.mStrInd
            End Get
            Set(ByVal Value As String)
                Me.mStrInd = Value
            End Set
        End Property

        Public Property ValValue() As String
            Get
                Return Me.mStrVal
            End Get
            Set(ByVal Value As String)
                Me.mStrVal = Value
            End Set
        End Property

    End Class

End Namespace
