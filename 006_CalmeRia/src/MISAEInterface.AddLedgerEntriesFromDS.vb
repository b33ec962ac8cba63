' AddLedgerEntriesFromDS, which the base class declares MustOverride. Like this connector's
' AddLedgerEntry, it posts nothing and returns the error table.
Partial Public Class MISAEInterface
    Inherits MIAccountingInterface

    Public Overrides Function AddLedgerEntriesFromDS(ByVal subledgerDS As DataSet, ByVal consolidation As Integer) As DataTable
        Return errTable
    End Function

End Class
