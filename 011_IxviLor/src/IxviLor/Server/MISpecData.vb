Namespace IxviLor.Server

    ''' <summary>
    ''' Names and defaults the database admin operations share.
    ''' </summary>
    Public Module MISpecData

        ''' <summary>The system database, which lists the companies and holds the licences.</summary>
        Public Const gs_SB_DBNAME As String = "MISBMM64"
        ''' <summary>Command timeout, in seconds, of the admin statements.</summary>
        Public Const gnDefaultTimeOut As Integer = 360
        ''' <summary>Name of the table a query result comes back in.</summary>
        Public Const gsOUTTBLNAME As String = "ReturnData"

        ''' <summary>
        ''' Script operations, numbered as gAdminOps, that name the process of a running one.
        ''' </summary>
        Public Enum ScriptTypes
            DBDOWNGRADE = IxviLor.Globals.gAdminOps.DowngradeDB ' MISrcDbManager.DowngradeDB
        End Enum

    End Module

End Namespace
