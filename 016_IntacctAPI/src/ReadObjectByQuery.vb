Imports System.Xml.Linq

''' <summary>
''' Reads the objects of one type that match a query (the 3.0 readByQuery function); an empty
''' query matches every object, and with no fields given all fields are asked for.
''' </summary>
Public Class ReadObjectByQuery
    Inherits IntacctFunctionBase

    Private _object As String
    Private _query As String = ""
    Private _fields() As String

    Public Sub New(ByVal what As String, ByVal ParamArray fields() As String)
        _object = what
        _fields = fields
    End Sub

    Public Sub New(ByVal what As String, ByVal query As String, ByVal ParamArray fields() As String)
        Me.New(what, fields)
        _query = query
    End Sub

    Public Overrides ReadOnly Property Version() As DTDVersion
        Get
            Return DTDVersion.ThreeZero
        End Get
    End Property

    Public Overrides Function GetFunction() As XElement
        Return <readByQuery>
                   <object><%= _object %></object>
                   <fields><%= If(_fields Is Nothing OrElse _fields.Length = 0, "*", String.Join(",", _fields)) %></fields>
                   <query><%= _query %></query>
               </readByQuery>
    End Function

    Protected Overrides Function canWriteLocationID() As Boolean
        Return False
    End Function
End Class
