' Shows a fixed-size dialog whose message may contain anchor tags. The constructor reduces each
' anchor to its text and records where that text falls in the displayed string, along with its
' url. Those ranges become the LinkLabel's links, and clicking one passes its url to
' MIUtils.OpenUrl.
Imports System.Text.RegularExpressions

''' <summary>
''' A message box whose text may hold HTML anchors (&lt;a href="url"&gt;text&lt;/a&gt;): each anchor is
''' shown as its text, as a link that opens its url; OK closes the box.
''' </summary>
Public Class MessageBoxWithLink
    Inherits Form

    Private WithEvents messageLabel As New LinkLabel
    Private WithEvents btnOK As New Button

    Public Sub New(ByVal caption As String, ByVal message As String)
        Text = caption
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterScreen
        ClientSize = New Size(420, 150)

        Dim shown As New System.Text.StringBuilder
        Dim links As New List(Of Tuple(Of Integer, Integer, String))
        Dim last As Integer = 0
        ' Only double-quoted href values match, so any other anchor stays as literal text. The
        ' lazy .*? ends each anchor at its own closing tag.
        For Each m As Match In Regex.Matches(If(message, ""), "<a\s+href\s*=\s*""([^""]*)""\s*>(.*?)</a>", RegexOptions.IgnoreCase)
            shown.Append(message, last, m.Index - last)
            ' The start is taken from shown.Length before the text is appended, so offsets count
            ' in the displayed text. For See <a href="u">here</a> the link starts at 4 with length
            ' 4.
            links.Add(Tuple.Create(shown.Length, m.Groups(2).Length, m.Groups(1).Value))
            shown.Append(m.Groups(2).Value)
            last = m.Index + m.Length
        Next
        If message IsNot Nothing Then shown.Append(message.Substring(last))

        messageLabel.SetBounds(12, 12, 396, 90)
        messageLabel.Text = shown.ToString()
        ' Clearing first means only the recorded anchor texts are clickable, not the whole label.
        messageLabel.Links.Clear()
        For Each l In links
            messageLabel.Links.Add(l.Item1, l.Item2, l.Item3)
        Next
        btnOK.Text = "OK"
        btnOK.SetBounds(172, 112, 75, 23)
        btnOK.DialogResult = DialogResult.OK
        AcceptButton = btnOK
        Controls.Add(messageLabel)
        Controls.Add(btnOK)
    End Sub

    Private Sub messageLabel_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs) Handles messageLabel.LinkClicked
        MIUtils.OpenUrl(CStr(e.Link.LinkData))
    End Sub

End Class
