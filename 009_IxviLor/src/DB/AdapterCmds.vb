Imports System.Data.SqlClient

Namespace DB

    ''' <summary>
    ''' The commands a table's changes are saved with: DBBaseClass.UpdateAdapter hands them to
    ''' IxviLorDBConn.CreateSQLAdapter2 (added and changed rows through the adapter) or, for
    ''' inserts only, maps the insert parameters' SourceColumns for a bulk copy.
    ''' </summary>
    Public Class AdapterCmds
        Public InsertCom As SqlCommand
        Public UpdateCom As SqlCommand
        Public DeleteCom As SqlCommand
    End Class

End Namespace
