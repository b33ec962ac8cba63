Imports System.Collections.Generic
Imports System.Linq

''' <summary>
'''     Represents a read by query operation got projects
''' </summary>
''' <remarks>
'''  Please see Intacct XML API Developer Guide for more details.
''' </remarks>
Public Class ProjectListResponse
    Inherits ListResponse

    ''' <summary>
    ''' Starts empty, and ParseResult only appends to it, so a second parse adds to the projects
    ''' already held.
    ''' </summary>
    Private _projects As New List(Of Project)

    Public ReadOnly Property Projects As List(Of Project)
        Get
            Return _projects
        End Get
    End Property

    Public Overrides ReadOnly Property Operation As String
        Get
            Return "Get Project List"
        End Get
    End Property

    Protected Friend Overrides Sub ParseResult(xml As XDocument, controlID As String)
        ' Builds one Project per project element found anywhere under the result, passing key,
        ' name and category to the constructor in that order. A project with no
        ' projectcategory child gets Contract; otherwise the element text goes through
        ' GetEnumValue. A missing name or key reaches the constructor as Nothing.
        For Each newProject In From p In GetResultElement(xml, controlID).Descendants("project")
                               Let n As String = p.Elements("name").Value
                               Let k As String = p.Elements("key").Value
                               Let c = If(p.Elements("projectcategory").ElementAtOrDefault(0) Is Nothing,
                                   Project.ProjectCategories.Contract,
                                   p.Elements("projectcategory").Value.GetEnumValue(Of Project.ProjectCategories))
                               Select New Project(k, n, c)
            _projects.Add(newProject)
        Next
    End Sub

    ''' <summary>
    ''' Reports how many projects the list holds after parsing.
    ''' </summary>
    Public Overrides ReadOnly Property Count() As Integer
        Get
            Return _projects.Count
        End Get
    End Property
End Class
