Option Explicit On
Imports System.Xml

Namespace GallaLio
''' <summary>
''' Holds one name/value pair of a related table and writes it to, or reads it from, a
''' relatedTableField XML element.
''' </summary>
Public Class RelatedTableField
    Public Property Name As String = ""
    Public Property Value As String = ""

    Public Sub New()
    End Sub

    Public Sub New(fieldName As String, fieldValue As String)
        Name = fieldName
        Value = fieldValue
    End Sub

    ''' <summary>
    ''' Null, empty or whitespace-only values produce no child element, so a later FromXml leaves
    ''' that property at its default empty string.
    ''' </summary>
    Private Sub createFilterSubelement(ByRef doc As XmlDocument, ByRef parent As XmlElement, elementName As String, value As String)
        If Not String.IsNullOrWhiteSpace(value) Then
            Dim e As XmlElement = doc.CreateElement(elementName)
            e.InnerText = value
            parent.AppendChild(e)
        End If
    End Sub

    ''' <summary>
    ''' For example, Name "Id" with an empty Value yields a relatedTableField element that has only
    ''' a fieldName child.
    ''' </summary>
    Public Sub ToXml(doc As XmlDocument, parentElement As XmlElement)
        Dim rtfElement As XmlElement = doc.CreateElement("relatedTableField")
        createFilterSubelement(doc, rtfElement, "fieldName", Name)
        createFilterSubelement(doc, rtfElement, "fieldValue", Value)
        parentElement.AppendChild(rtfElement)
    End Sub

    ''' <summary>
    ''' Only direct children are read and unknown element names are ignored; if a name repeats, the
    ''' last one wins.
    ''' </summary>
    Public Sub FromXml(parent As XmlNode)
        For Each node As XmlNode In parent.ChildNodes
            Select Case node.Name
                Case "fieldName"
                    Name = node.InnerText
                Case "fieldValue"
                    Value = node.InnerText
            End Select
        Next
    End Sub

End Class
End Namespace
