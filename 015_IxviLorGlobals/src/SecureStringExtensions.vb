Imports System.Runtime.InteropServices
Imports System.Security

Public Module SecureStringExtensions

    ''' <summary>
    ''' Converts a string to a SecureString
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function ToSecureString(ByVal param As String) As SecureString
        ' A null input gives Nothing rather than an empty SecureString; an empty string gives an
        ' empty SecureString.
        If param Is Nothing Then
            Return Nothing
        End If

        Dim result As SecureString = Nothing

        Try
            result = New SecureString()
            For Each item As Char In param.ToCharArray
                result.AppendChar(item)
            Next
        Catch
            If result IsNot Nothing Then result.Dispose()
            Throw
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Converts a SecureString back to a string
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function ToUnSecureString(ByVal param As SecureString) As String
        If param Is Nothing Then
            Return Nothing
        End If

        Dim valuePtr As IntPtr = IntPtr.Zero

        Try
            ' The text is copied into an unmanaged Unicode buffer and from there into a managed
            ' string. The Finally block zeroes and frees that buffer on every exit path, so only
            ' the returned string still holds the characters.
            valuePtr = Marshal.SecureStringToGlobalAllocUnicode(param)
            Return Marshal.PtrToStringUni(valuePtr)
        Finally
            Marshal.ZeroFreeGlobalAllocUnicode(valuePtr)
        End Try
    End Function

End Module
