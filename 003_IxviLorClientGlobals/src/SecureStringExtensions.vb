Option Strict On
Option Explicit On
Imports System.Security
Imports System.Runtime.InteropServices

Public Module SecureStringExtensions
    ''' <summary>
    ''' Creates a SecureString from a normal string.
    ''' </summary>
    ''' <param name="param">String to be converted.</param>
    ''' <returns>Returns the string as a SecureString.</returns>
    Public Function ToSecureString(ByVal param As String) As SecureString
        ' Stays Nothing for null input, so null maps to Nothing while an empty string maps to an
        ' empty SecureString.
        Dim str As SecureString = Nothing

        If param Is Nothing Then
            Return str
        End If

        ' Any exception while building disposes the partial SecureString and is rethrown to the
        ' caller.
        Try
            str = New SecureString()
            Dim chars() As Char = param.ToCharArray()

            For Each c As Char In chars
                str.AppendChar(c)
            Next
        Catch
            If str IsNot Nothing Then str.Dispose()
            Throw
        End Try

        Return str
    End Function

    ''' <summary>
    ''' Converts a SecureString into a normal string.
    ''' </summary>
    ''' <param name="param">SecureString to be converted.</param>
    ''' <returns>Returns the SecureString as a string.</returns>
    Public Function ToUnSecureString(ByVal param As SecureString) As String
        If param Is Nothing Then
            Return Nothing
        Else
            Dim ptr As IntPtr = IntPtr.Zero

            Try

                ' Copies the protected text into unmanaged memory as UTF-16; ptr stays Zero if
                ' this call throws.
                ptr = Marshal.SecureStringToGlobalAllocUnicode(param)

                Return Marshal.PtrToStringUni(ptr)
            Finally
                ' Runs after PtrToStringUni has made its managed copy, zeroing the unmanaged
                ' buffer before freeing it.
                Marshal.ZeroFreeGlobalAllocUnicode(ptr)
            End Try
        End If
    End Function

End Module
