Imports System.Net
Imports System.IO
Imports System.Text

Public Module UtilityModule

#Region "Public Constants"
    'The content type for request
    Public Const INTACCT_REQUEST_CONTENT_TYPE As String = "x-intacct-xml-request"
#End Region

#Region "Public Functions"
    ''' <summary>
    ''' Returns the whole reply body as text; an error status makes GetResponse throw rather than
    ''' return.
    ''' </summary>
    Public Function PostHTTPRequest(ByVal url As String, ByVal payload As String, ByVal contentType As String) As String
        ' This setting is process-wide, so every later request in the application also uses only
        ' TLS 1.2.
        ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12

        Dim myRequest As HttpWebRequest = CType(WebRequest.Create(url), HttpWebRequest)

        myRequest.Method = "POST"
        myRequest.ContentType = contentType

        'Conver the string to byte array
        Dim bytes As Byte()
        ' UTF-8 encoding keeps non-ASCII characters, so the byte count may exceed the
        ' character count.
        bytes = (New UTF8Encoding(False)).GetBytes(payload)

        'Set the Content Length
        myRequest.ContentLength = bytes.Length

        'Follow redirects
        myRequest.AllowAutoRedirect = True

        'Write data to the request stream
        Using requestStream = myRequest.GetRequestStream()
            ' The bytes written must match the ContentLength set above, or the request fails.
            requestStream.Write(bytes, 0, bytes.Length)
        End Using

        'Post the request and return the response stream
        Using myResponse = myRequest.GetResponse()
            Using reader As New StreamReader(myResponse.GetResponseStream())
                Return reader.ReadToEnd()
            End Using
        End Using
    End Function

#End Region

End Module
