Imports System.Collections.Generic
Imports System.ComponentModel

Namespace IxviLor.Client.MISourceComponent

    ''' <summary>
    ''' The tables of a MISourceComponent (its ListCollection), in the order they are read and
    ''' sent to the server.
    ''' </summary>
    Public Class MyColClass
        Inherits List(Of MyStructureClass)
    End Class

    ''' <summary>
    ''' One table of the ListCollection: how it is read (page size, key index and order, filter),
    ''' the implicit (foreign key) fields it pulls in, and its explicit detail tables, where
    ''' ExplicitList, ExplicitIsReadOnly and ExpImplicitList are paired by index. GetArray turns
    ''' each entry into the InfoTable the server gets.
    ''' </summary>
    <TypeConverter(GetType(ListConverter))> _
    Public Class MyStructureClass
        Public Property TableName As String
        Public Property IsReadOnly As Boolean
        ''' <summary>-100 stands for the configured page size, which EndInit fills in.</summary>
        <DefaultValue(-100)> _
        Public Property PageSize As Integer = -100
        Public Property KeyIndex As Integer
        ''' <summary>True reads the key ascending (ChangeSort's ascending).</summary>
        <DefaultValue(True)> _
        Public Property KeyOrder As Boolean = True
        ''' <summary>Implicit fields, ";"-separated "field@TABLE>keyField" entries.</summary>
        Public Property ImplicitList As String
        Public Property TableFilter As String
        Public Property PermissionOverrides As IxviLor.Globals.gPermissions()
        <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)> _
        Public ReadOnly Property ExplicitList As New List(Of MyNameClass)
        <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)> _
        Public ReadOnly Property ExplicitIsReadOnly As New List(Of MyReadOnlyClass)
        <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)> _
        Public ReadOnly Property ExpImplicitList As New List(Of MyNameClass)
    End Class

    ''' <summary>A name in a ListCollection entry's explicit or implicit list.</summary>
    <TypeConverter(GetType(NameConverter))> _
    Public Class MyNameClass
        Public Property MyName As String
    End Class

    ''' <summary>The read-only flag of an explicit detail table.</summary>
    <TypeConverter(GetType(ReadOnlyConverter))> _
    Public Class MyReadOnlyClass
        Public Property ReadOnlyList As Boolean
    End Class

    ''' <summary>
    ''' The sort settings of one table (an OrderKeyCol item, keyed by table name): its index
    ''' strings, the chosen one and its direction, the sort string applied, and a row filter.
    ''' </summary>
    Public Class SettingsClass
        Public Tablename As String
        Public Sort As String()
        Public SelIndex As Integer
        Public SelString As String
        Public SelAcs As Boolean
        Public RowFilter As String
    End Class

    ''' <summary>
    ''' A table as the server gets it (the client side of gInfoTable, with the same fields); an
    ''' array of them travels XML-serialized to the web service, or as is to a local Source.
    ''' </summary>
    Public Class InfoTable
        Public TableName As String
        Public IsReadOnly As Boolean
        Public PageSize As Integer
        Public KeyIndex As Integer
        Public KeyOrder As Boolean
        Public FKList As String
        Public TableFilter As String
        Public PermissionOverrides() As IxviLor.Globals.gPermissions
        'only for child tables
        Public ExplicitList() As String
        Public ExplicitIsReadOnly() As Boolean
        Public ExplicitFKList() As String
    End Class

End Namespace
