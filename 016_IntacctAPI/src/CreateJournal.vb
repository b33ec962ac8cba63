Imports System.Xml.Linq
Imports Toolkit

Public Class CreateJournal
    Inherits IntacctFunctionBase
    Private _journal As Journal

    Public Sub New(j As Journal)
        _journal = j
    End Sub

    Public Overrides Function GetFunction() As XElement
        Dim _create As XElement = New XElement("create_journal")
        ' Duplicates are never ignored, because the attribute is fixed to "false".
        _create.Add(New XAttribute("ignoreduplicates", "false"))

        _create.Add(New XElement("symbol", _journal.Symbol))
        _create.Add(New XElement("title", _journal.Title))
        ' Status is always "active"; nothing on the Journal is read for it.
        _create.Add(New XElement("status", "active"))

        Return _create
    End Function

    Protected Overrides Function canWriteLocationID() As Boolean
        Return False
    End Function
End Class
