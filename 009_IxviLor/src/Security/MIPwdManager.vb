Imports System.Security.Cryptography
Imports System.Text

Namespace Security

    ''' <summary>
    ''' The stored form of a user's password (MIUSER.userPwd): never the password itself, but a
    ''' SHA-256 hash of the user id (trimmed, upper case) and the password, in Base64.
    ''' </summary>
    Public NotInheritable Class MIPwdManager

        Private Sub New()
        End Sub

        Public Shared Function HashPwd(ByVal userId As String, ByVal pwd As String) As String
            Using sha As SHA256 = SHA256.Create()
                Dim bytes() As Byte = Encoding.UTF8.GetBytes(String.Format("{0}:{1}", If(userId, "").Trim.ToUpperInvariant, pwd))
                Return Convert.ToBase64String(sha.ComputeHash(bytes))
            End Using
        End Function

        ''' <summary>
        ''' The stored form of userPwd for userId, which the login compares with MIUSER.userPwd;
        ''' it is the same in every company.
        ''' </summary>
        Public Shared Function GetPwd(ByVal userId As String, ByVal userPwd As String, ByVal company As String, Optional ByVal useFriendlyExMsg As Boolean = False) As String
            Return HashPwd(userId, userPwd)
        End Function

    End Class

End Namespace
