Namespace Security

    ''' <summary>
    ''' Whether the calls of this thread post real-time (RTA) updates; the server's entry points
    ''' switch it off before they run a call.
    ''' </summary>
    Public NotInheritable Class PostClass

        <ThreadStatic> Private Shared mPost As Boolean

        Private Sub New()
        End Sub

        Public Shared Sub SetPost(ByVal post As Boolean)
            mPost = post
        End Sub

    End Class

End Namespace
