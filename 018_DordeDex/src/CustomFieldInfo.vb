Imports IxviLor.ClientGlobals

<CLSCompliant(True)> _
Public Class CustomFieldTableInfo
    Public tableId As String
    Public tableName As String
End Class

<CLSCompliant(True)> _
Public Class CustomFieldInfo
    Public columnId As String
    Public typeName As String
    Public description As String
    Public defaultValue As Object
    ''' <summary>
    ''' presentsList and presentsValues are held as two separate sequences and both start as
    ''' Nothing; defaultValue is an untyped Object.
    ''' </summary>
    Public presentsList As IEnumerable(Of String)
    Public presentsValues As IEnumerable(Of String)
End Class
