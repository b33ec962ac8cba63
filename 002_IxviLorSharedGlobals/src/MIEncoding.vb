Imports System.Data.SqlClient

Public Class MIEncoding

    ''' <summary>
    ''' Always doubles each single quote. With forLikeClause, [, %, _ and the escape character
    ''' itself also get escapeChar in front, so "50%_x" becomes "50\%\_x" and "O'Ne\" becomes
    ''' "O''Ne\\". A LIKE using the result must name the same character in an ESCAPE clause.
    ''' </summary>
    Public Shared Function SQLEncode(ByVal inStr As String, Optional ByVal forLikeClause As Boolean = False, Optional ByVal escapeChar As Char = "\"c) As String
        Dim ReturnStr As String = ""
        Dim idx1, idx2 As Integer
        Dim sQLCommonCharsToEncode As String = "'"
        If forLikeClause Then
            sQLCommonCharsToEncode = "'[%_" & escapeChar
        End If

        idx1 = 0
        Do
            ' Each pass copies the text before the next special character, then that character's
            ' encoded form. The loop stops when none remains or when the last character was
            ' special, so an empty input returns an empty string.
            idx2 = inStr.IndexOfAny(sQLCommonCharsToEncode.ToCharArray, idx1)
            If idx2 >= 0 Then
                If idx2 > idx1 Then ReturnStr &= inStr.Substring(idx1, idx2 - idx1)
                Select Case inStr.Chars(idx2)
                    Case "'"
                        ReturnStr &= "''"
                    Case Else
                        ReturnStr &= escapeChar & inStr.Chars(idx2)
                End Select
                idx1 = idx2 + 1
            Else
                ReturnStr &= inStr.Substring(idx1)
            End If
        Loop While idx2 >= 0 And idx1 < inStr.Length

        Return ReturnStr
    End Function

    ''' <summary>
    ''' Setting InnerText and reading InnerXml makes the XML writer escape markup characters, so
    ''' "a&lt;b&amp;c" becomes "a&amp;lt;b&amp;amp;c".
    ''' </summary>
    Public Shared Function XMLEncode(ByVal instr As String) As String
        Dim xmlDoc As New Xml.XmlDocument
        Dim xmlElm As Xml.XmlElement
        xmlElm = xmlDoc.CreateElement("convert")
        xmlElm.InnerText = instr
        Return xmlElm.InnerXml
    End Function

    Public Shared Function XMLDecode(ByVal instr As String) As String
        Dim xmlDoc As New Xml.XmlDocument
        Dim xmlElm As Xml.XmlElement
        xmlElm = xmlDoc.CreateElement("convert")
        ' The input is parsed as an XML fragment, so malformed text such as a bare & throws
        ' XmlException.
        xmlElm.InnerXml = instr
        Return xmlElm.InnerText
    End Function

    Public Shared Function DataSetFilterEncode(ByVal inStr As String) As String
        Dim ReturnStr As String = ""
        Dim idx1, idx2 As Integer
        Dim sQLCommonCharsToEncode As String = "'[]*%_"

        idx1 = 0
        Do
            idx2 = inStr.IndexOfAny(sQLCommonCharsToEncode.ToCharArray, idx1)
            If idx2 >= 0 Then
                If idx2 > idx1 Then ReturnStr &= inStr.Substring(idx1, idx2 - idx1)
                ' Each of [ ] * % _ is wrapped in brackets, so "50%" becomes "50[%]"; a ' is doubled.
                If inStr.Chars(idx2) = "'"c Then
                    ReturnStr &= "''"
                Else
                    ReturnStr &= "[" & inStr.Chars(idx2) & "]"
                End If
                idx1 = idx2 + 1
            Else
                ReturnStr &= inStr.Substring(idx1)
            End If
        Loop While idx2 >= 0 And idx1 < inStr.Length

        Return ReturnStr
    End Function

End Class
