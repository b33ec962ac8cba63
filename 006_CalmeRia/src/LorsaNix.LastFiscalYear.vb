Imports System.Data.SqlClient
Imports IntacctAPI
Imports System.Math

Partial Public Class LorsaNix
    Inherits MIAccountingInterface

#Region " Helper Functions "


    ''' <summary>
    ''' Returns True only when bHaveLYFis is set, dtFDateLY is earlier than now, and txnDate falls
    ''' on or before dtFDateLY.
    ''' </summary>
    Private Function isPostedAfterLastFYEnd(ByVal txnDate As Date) As Boolean
        Dim recordKey() As Integer = {1}
        Dim lastFY As Date = ReadRecord("tCompany", recordKey)("dtFDateLY")
        ' AndAlso skips both date comparisons once bHaveLYFis converts to False.
        Return CBool(ReadRecord("tCompOth", recordKey)("bHaveLYFis")) AndAlso lastFY < Date.Now AndAlso txnDate <= lastFY
    End Function

#End Region

End Class
