' The Accpac item reference helpers the connector calls: a sales item is kept as
' "unformatted|formatted" (ITEMNO and FMTITEMNO), as MISAEInterface.SalesOrderDisplayAndStock reads it.
Partial Public Class MISAEInterface
    Inherits MIAccountingInterface

    ''' <summary>
    ''' Part 0 is the unformatted item number, part 1 the formatted one; a reference without a bar
    ''' gives itself for either part.
    ''' </summary>
    Friend Shared Function SplitItemRef(ByVal itemRef As String, Optional ByVal part As Integer = 0) As String
        Dim parts() As String = If(itemRef, "").Split("|"c)
        Return If(part < parts.Length, parts(part), parts(0))
    End Function

    ''' <summary>
    ''' Joins the unformatted number (the first part of itemRef) and the formatted one.
    ''' </summary>
    Friend Shared Function JoinItemRef(ByVal itemRef As String, ByVal formatted As String) As String
        Return SplitItemRef(itemRef, 0) & "|" & formatted
    End Function

End Class
