''' <summary>
''' Declares no members, so instances carry no data or behaviour.
''' </summary>
Public Class GLAccount
End Class
