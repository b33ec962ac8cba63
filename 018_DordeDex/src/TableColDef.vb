''' <summary>
''' Class defines each column in grid screens.
''' </summary>
''' <remarks>
''' The purpose of this class is simply to map a meaningful column name to a database column name. In the 
''' database layer, both underlying physical columns and SQL synonyms can be mapped to database column names. So by convention, 
''' we use meaningful name for synonyms, and outer-case names for physical columns. But there can be confusion.
''' This class bears the name "DBName", which spuriously suggests that DB names are case-sensitive. They're not. A column defined
''' with a name, like "part" (in lower case) can be successfully referenced in SQL as "PART" (in upper case).
''' </remarks>
<CLSCompliant(True)> _
Public Class TableColDef

    ''' <summary>
    ''' Column name in database. This value is case insensitive. But it must be the actual column name, or the name
    ''' of SQL synonym that points to the column. Names are not masked, e.g. "part" not "ITEMLOC_PARTNO". 
    ''' </summary>
    Public DBName As String

    ''' <summary>
    ''' ReadOnlyColumn is ReadOnly, so it is fixed once a constructor runs; IsKey and KeySeq are
    ''' also set through isKeyCol and KeyOrder. KeySeq is 0 unless a sequence is passed.
    ''' </summary>
    Public IsKey As Boolean

    Public KeySeq As Integer

    Public ReadOnly ReadOnlyColumn As Boolean

    ''' <summary>
    ''' IsHidden and ColumnPosition are not ReadOnly, so they can change after construction.
    ''' </summary>
    Public IsHidden As Boolean
    Public ColumnPosition As Integer 'This holds the actual position in the grid where this column is placed.

    ' Can be used to reset custom changes back to their standard appearance
    Public StandardColumnDef As IxviLor.ClientGlobals.DataGridCtl

    ''' <summary>
    ''' Code at server might set this to true vs. FormatColumnDef so that this column doesn't
    ''' get fed to data grid and gets populated at the MI Grid directly
    ''' </summary>
    Public IsUnbound As Boolean

    ' Flags 004's Mappings.cs sets by initializer
    Public isBool As Boolean
    Public isKeyReturnExprCol As Boolean
    Public isAdvancedSecurity As Boolean

    ' The names 004's Mappings.cs sets by initializer (New TableColDef With {.dbCol = ..., .isKeyCol = ..., .KeyOrder = ...})
    Public Property dbCol As String
        Get
            Return DBName
        End Get
        Set(value As String)
            DBName = value
        End Set
    End Property

    Public Property isKeyCol As Boolean
        Get
            Return IsKey
        End Get
        Set(value As Boolean)
            IsKey = value
        End Set
    End Property

    Public Property KeyOrder As Integer
        Get
            Return KeySeq
        End Get
        Set(value As Integer)
            KeySeq = value
        End Set
    End Property

    ''' <summary>
    ''' For initializers: a visible, editable, bound, non-key column at ColumnPosition -1.
    ''' </summary>
    Public Sub New()
        Me.New(DirectCast(Nothing, String))
    End Sub

    ''' <summary>
    ''' Only dbCol is required, so by default a column is a visible, editable, bound, non-key column
    ''' with KeySeq 0 and ColumnPosition -1. StandardColumnDef is not set here and stays Nothing
    ''' until assigned separately.
    ''' </summary>
    Public Sub New(ByVal dbCol As String, _
                   Optional ByVal key As Boolean = False, _
                   Optional ByVal seq As Integer = 0, _
                   Optional ByVal readOnlyCol As Boolean = False, _
                   Optional ByVal hiddenCol As Boolean = False, _
                   Optional ByVal position As Integer = -1, _
                   Optional ByVal unboundCol As Boolean = False)
        DBName = dbCol
        IsKey = key
        KeySeq = seq
        ReadOnlyColumn = readOnlyCol
        IsHidden = hiddenCol
        ColumnPosition = position
        IsUnbound = unboundCol

    End Sub

    ''' <summary>
    ''' Copy constructor that takes every field from the source, including the current values of the
    ''' writable IsHidden and ColumnPosition. Passing Nothing throws when the first field is read.
    ''' </summary>
    Public Sub New(ByVal tblColDef As TableColDef)
        DBName = tblColDef.DBName
        IsKey = tblColDef.IsKey
        KeySeq = tblColDef.KeySeq
        ReadOnlyColumn = tblColDef.ReadOnlyColumn
        IsHidden = tblColDef.IsHidden
        ColumnPosition = tblColDef.ColumnPosition
        StandardColumnDef = tblColDef.StandardColumnDef
        IsUnbound = tblColDef.IsUnbound
    End Sub


End Class

'''<summary>
'''Client-side definition of process table column
'''</summary>
<CLSCompliant(True)> _
Public Class ProcessTableColDef
    ''' <summary>
    ''' Every field is ReadOnly and assigned only in the constructor, so a process column definition
    ''' cannot change once built.
    ''' </summary>
    Public ReadOnly DBName As String
    Public ReadOnly [Required] As Boolean
    Public ReadOnly IsKey As Boolean
    Public ReadOnly KeySeq As Integer
    Public ReadOnly WriteableUpdate As Boolean

    ''' <summary>
    ''' Note the parameter order: required, updateable, key, seq. The defaults make a column
    ''' optional, writable on update and not a key.
    ''' </summary>
    Public Sub New(ByVal dbCol As String, Optional ByVal [required] As Boolean = False, _
                   Optional ByVal updateable As Boolean = True, Optional ByVal key As Boolean = False, _
                   Optional ByVal seq As Integer = 0)
        Me.DBName = dbCol
        Me.Required = [required]
        Me.IsKey = key
        Me.KeySeq = seq
        Me.WriteableUpdate = updateable
    End Sub
End Class

'''<summary>
'''Client-side definition of table column
'''</summary>
<CLSCompliant(True)> _
Public Class GenericTableColDef
    Public ReadOnly ColumnDescription As String
    ''' <summary>
    ''' ConstraintColumns stays Nothing unless the caller passes an array, so readers must allow for
    ''' Nothing.
    ''' </summary>
    Public ReadOnly ConstraintColumns As String()
    Public ReadOnly IsKey As Boolean
    Public ReadOnly KeySeq As Integer
    Public ReadOnly WriteableInsert As Boolean
    Public ReadOnly WriteableUpdate As Boolean

    ''' <summary>
    ''' Unlike the other definitions, insert and update writability are required arguments. The
    ''' column is identified by colDesc, stored as ColumnDescription, rather than by a DBName.
    ''' </summary>
    Public Sub New(ByVal colDesc As String, _
                   ByVal insertable As Boolean, _
                   ByVal updateable As Boolean, _
                   Optional ByVal key As Boolean = False, _
                   Optional ByVal seq As Integer = 0, _
                   Optional constraintColumns As String() = Nothing)
        Me.ColumnDescription = colDesc
        Me.ConstraintColumns = constraintColumns
        Me.IsKey = key
        Me.KeySeq = seq
        Me.WriteableInsert = insertable
        Me.WriteableUpdate = updateable
    End Sub
End Class
