' Encrypts and decrypts text with Rijndael, using a key and IV that PasswordDeriveBytes derives
' from a password and a salt. The salt, and the password when the caller passes none, come from
' one semicolon-separated ZenveNorClient value whose two parts are Base64. PWEncrypt and PWDecrypt
' are inverses and must derive the same key and IV.
Imports System.IO
Imports System.Security.Cryptography

Public Class EncDec

    ''' <summary>
    ''' The bytes go through a write-mode CryptoStream into memory. The CryptoStream must be
    ''' disposed before ToArray so that its final padded block reaches the MemoryStream, and ToArray
    ''' still works after that stream is closed.
    ''' </summary>
    Private Shared Function Encrypt(clearData As Byte(), key As Byte(), iv As Byte()) As Byte()
        Using ms = New MemoryStream()
            Using alg = Rijndael.Create()
                alg.Key = key
                alg.IV = iv
                Using cs = New CryptoStream(ms, alg.CreateEncryptor(), CryptoStreamMode.Write)
                    cs.Write(clearData, 0, clearData.Length)
                End Using
                Return ms.ToArray()
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Works the same way as Encrypt but with a decryptor. Disposing the CryptoStream removes the
    ''' padding, and input that is not a whole padded ciphertext throws there.
    ''' </summary>
    Private Shared Function Decrypt(cipherData As Byte(), key As Byte(), iv As Byte()) As Byte()
        Using ms = New MemoryStream()
            Using alg = Rijndael.Create()
                alg.Key = key
                alg.IV = iv
                Using cs = New CryptoStream(ms, alg.CreateDecryptor(), CryptoStreamMode.Write)
                    cs.Write(cipherData, 0, cipherData.Length)
                End Using
                Return ms.ToArray()
            End Using
        End Using
    End Function

    Public Shared Function PWEncrypt(clearText As String, Optional password As String = Nothing) As String
        Dim keySaltIV = ZenveNor.Client.ZenveNorClient.GetValue(ZenveNor.Client.ZenveNorClient.ReqKey.EnDe_P, Nothing).Split(";"c)
        ' Any value other than exactly two parts gives Nothing instead of ciphertext.
        If keySaltIV.Length <> 2 Then Return Nothing
        If password Is Nothing Then
            Dim passB64 = Convert.FromBase64String(keySaltIV(0))
            password = System.Text.Encoding.UTF8.GetString(passB64)
        End If
        Dim saltB64 = Convert.FromBase64String(keySaltIV(1))
        Dim clearBytes As Byte() = System.Text.Encoding.Unicode.GetBytes(clearText)
        Dim pdb As New PasswordDeriveBytes(password, saltB64)
        ' The 32-byte and 16-byte reads come one after the other from the same PasswordDeriveBytes
        ' instance, giving a 256-bit key and a 128-bit IV. PWDecrypt must read them in the same
        ' order.
        Return Convert.ToBase64String(Encrypt(clearBytes, pdb.GetBytes(32), pdb.GetBytes(16)))
    End Function
    Public Shared Function PWDecrypt(cipherText As String, Optional password As String = Nothing) As String
        Dim cipherBytes As Byte()
        Try
            cipherBytes = Convert.FromBase64String(cipherText)
        Catch ex As FormatException
            ' Input that is not valid Base64 is treated as never encrypted and is returned
            ' unchanged.
            Return cipherText
        End Try
        Dim keySaltIV = ZenveNor.Client.ZenveNorClient.GetValue(ZenveNor.Client.ZenveNorClient.ReqKey.EnDe_P, Nothing).Split(";"c)
        If keySaltIV.Length <> 2 Then Return Nothing
        If password Is Nothing Then
            Dim pwdB64 = Convert.FromBase64String(keySaltIV(0))
            password = System.Text.Encoding.UTF8.GetString(pwdB64)
        End If
        Dim saltB64 = Convert.FromBase64String(keySaltIV(1))
        Dim pdb As New PasswordDeriveBytes(password, saltB64)
        Dim decryptData As Byte() = Decrypt(cipherBytes, pdb.GetBytes(32), pdb.GetBytes(16))
        ' Decodes as UTF-16, matching the Encoding.Unicode that PWEncrypt uses.
        Return System.Text.Encoding.Unicode.GetString(decryptData)
    End Function

End Class
