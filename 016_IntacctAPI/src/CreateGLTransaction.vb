Imports System.Xml.Linq
Imports System.Collections.Generic

''' <summary>
''' Builds create_gltransaction with the journal, the date split into parts, the description and the
''' reference, then one glentry child per item in GLEntries, in list order.
''' </summary>
Public Class CreateGLTransaction
    Inherits IntacctFunctionBase

    Public Property JournalID As String = ""
    ''' <summary>
    ''' Defaults to the time the instance was created, but only the year, month and day are written,
    ''' so the time of day is dropped.
    ''' </summary>
    Public Property CreationDate As DateTime = Now
    Public Property Description As String = ""
    Public Property ReferenceNumber As String = ""
    Public Property GLEntries As New List(Of GLEntry)
    
    Public Overrides Function GetFunction() As XElement
        Dim _create As XElement = New XElement("create_gltransaction")

        _create.Add(New XElement("journalid", JournalID))

        _create.Add(New XElement("datecreated", _
                                            New XElement("year", CreationDate.Year.ToString), _
                                            New XElement("month", CreationDate.Month.ToString), _
                                            New XElement("day", CreationDate.Day.ToString)))
        _create.Add(New XElement("description", Description))
        _create.Add(New XElement("referenceno", ReferenceNumber))
        ' The container is added empty and then filled; an empty GLEntries list sends an empty
        ' gltransactionentries element.
        _create.Add(New XElement("gltransactionentries"))

        With _create.Elements("gltransactionentries")(0)
            For Each _entry As GLEntry In GLEntries
                ' Each entry's GetFunction also sets that entry's TransactionType from the sign
                ' of its amount.
                .Add(_entry.GetFunction)
            Next
        End With

        Return _create
    End Function

    Protected Overrides Function canWriteLocationID() As Boolean
        Return True
    End Function
End Class
