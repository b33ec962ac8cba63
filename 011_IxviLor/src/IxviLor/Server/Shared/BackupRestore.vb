Imports System.Collections.Concurrent

Namespace IxviLor.Server.Shared

    ''' <summary>
    ''' State of the bacpac backups and restores that run on their own threads, shared by every
    ''' MISrcDbManager of the process: InProgress by database name, and the error table of the last
    ''' run by "sessionID|databaseName", which GetBackupRestoreStatus reports.
    ''' </summary>
    Public NotInheritable Class BackupRestore

        Public Shared ReadOnly Property Instance As New BackupRestore

        Public ReadOnly Property InProgress As New ConcurrentDictionary(Of String, Boolean)
        Public ReadOnly Property Errors As New ConcurrentDictionary(Of String, DataTable)

        Private Sub New()
        End Sub

    End Class

End Namespace
