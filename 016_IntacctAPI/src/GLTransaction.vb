''' <summary>
''' Declares no members, so instances hold no state.
''' </summary>
Public Class GLTransaction
End Class
