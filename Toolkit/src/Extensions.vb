Imports System.Runtime.CompilerServices

''' <summary>
''' String helpers shared by the IxviLor libraries.
''' </summary>
Public Module Extensions

    ''' <summary>
    ''' The first length characters of the text; the whole text when length is negative or not shorter.
    ''' </summary>
    <Extension>
    Public Function Truncate(text As String, length As Integer) As String
        If text Is Nothing OrElse length < 0 OrElse text.Length <= length Then Return text
        Return text.Substring(0, length)
    End Function

    ''' <summary>
    ''' The index of the nth occurrence (1 is the first) of value in text, or -1.
    ''' </summary>
    <Extension>
    Public Function IndexOfNth(text As String, value As String, nth As Integer) As Integer
        Dim index As Integer = -1
        For count As Integer = 1 To nth
            index = text.IndexOf(value, index + 1, StringComparison.Ordinal)
            If index < 0 Then Return -1
        Next
        Return index
    End Function

    ''' <summary>
    ''' Whether value stands in text under the given comparison.
    ''' </summary>
    <Extension>
    Public Function Contains(text As String, value As String, comparison As StringComparison) As Boolean
        Return text.IndexOf(value, comparison) >= 0
    End Function

    ''' <summary>
    ''' The text with the entities of the five reserved characters (&amp;lt; &amp;gt; &amp;quot;
    ''' &amp;apos; &amp;amp;) turned back into the characters; &amp;amp; goes last, so "&amp;amp;lt;"
    ''' gives "&amp;lt;".
    ''' </summary>
    <Extension>
    Public Function RemoveReservedHTMLCharacterEntities(text As String) As String
        If text Is Nothing Then Return text
        Return text.Replace("&lt;", "<").Replace("&gt;", ">").Replace("&quot;", """").Replace("&apos;", "'").Replace("&amp;", "&")
    End Function
End Module
