Imports System.Runtime.CompilerServices

''' <summary>
''' The string and row helpers the connectors and finders call as extensions.
''' </summary>
Public Module MIStringUtilities

    ''' <summary>
    ''' The strings joined with the separator ({"a", "b"} with ", " gives "a, b").
    ''' </summary>
    <Extension>
    Public Function ConcatWith(ByVal values() As String, ByVal separator As String) As String
        Return String.Join(separator, values)
    End Function

    ''' <summary>
    ''' True when the column holds DBNull or an empty (or blank) text.
    ''' </summary>
    <Extension>
    Public Function IsDBNullOrEmpty(ByVal row As DataRow, ByVal columnName As String) As Boolean
        Return IsDBNull(row(columnName)) OrElse String.IsNullOrWhiteSpace(CStr(row(columnName)))
    End Function

    ''' <summary>
    ''' Only the digits of the text ("(555) 123-4567" gives "5551234567"); Nothing gives "".
    ''' </summary>
    <Extension>
    Public Function GetNumericCharacters(ByVal text As String) As String
        Return New String(If(text, "").Where(Function(c) Char.IsDigit(c)).ToArray())
    End Function

    ''' <summary>
    ''' A name written in PascalCase as words ("OtherCurrentAsset" gives "Other Current Asset").
    ''' </summary>
    <Extension>
    Public Function ParseByCase(ByVal text As String) As String
        Return System.Text.RegularExpressions.Regex.Replace(If(text, ""), "(?<=[a-z0-9])(?=[A-Z])", " ")
    End Function

    ''' <summary>
    ''' True for an absolute http or https address; "www.example.com" counts, read as http.
    ''' </summary>
    <Extension>
    Public Function IsValidWebsiteURL(ByVal text As String) As Boolean
        If String.IsNullOrWhiteSpace(text) Then Return False
        Dim address As String = text.Trim()
        If Not address.Contains("://") Then address = "http://" & address
        Dim uri As Uri = Nothing
        Return Uri.TryCreate(address, UriKind.Absolute, uri) AndAlso
            (uri.Scheme = Uri.UriSchemeHttp OrElse uri.Scheme = Uri.UriSchemeHttps) AndAlso uri.Host.Contains(".")
    End Function

    ''' <summary>
    ''' The value laid out by the field's mask (MITblDefManager.GetFieldMask): each visible mask
    ''' character (C A a ? # 9) takes the next character of the value, "\" makes the next mask
    ''' character literal, and other characters are copied. A field without a mask gives the value.
    ''' With trimResult the unused placeholders at the end are left off.
    ''' </summary>
    Public Function GetFormattedStringFromFieldMask(ByVal tableName As String, ByVal fieldName As String, ByVal value As String, Optional ByVal trimResult As Boolean = False) As String
        Dim mask As String = IxviLor.TblDefManager.MITblDefManager.GetFieldMask(tableName, fieldName, True)
        If String.IsNullOrEmpty(mask) OrElse value Is Nothing Then Return value
        Dim result As New System.Text.StringBuilder
        Dim valueIndex As Integer = 0
        Dim index As Integer = 0
        Do While index < mask.Length
            Dim c As Char = mask(index)
            Select Case c
                Case "\"c
                    index += 1
                    If index < mask.Length Then result.Append(mask(index))
                Case "C"c, "A"c, "a"c, "?"c, "#"c, "9"c
                    If valueIndex < value.Length Then
                        result.Append(value(valueIndex))
                        valueIndex += 1
                    ElseIf trimResult Then
                        Exit Do
                    Else
                        result.Append(" "c)
                    End If
                Case Else
                    result.Append(c)
            End Select
            index += 1
        Loop
        Return result.ToString()
    End Function

End Module
