Namespace IxviLor.NetControlLibrary
''' <summary>
''' Pairs a string key with an untyped value in public, reassignable fields.
''' </summary>
Public Class KeyValuePair
    Public key As String

    Public value As Object

    Public Sub New(ByVal aKey As String, ByVal aValue As Object)

        key = aKey

        value = aValue

    End Sub

End Class
End Namespace
