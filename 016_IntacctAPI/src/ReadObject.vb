' Builds the read request for one object type. The constructors store the object name, the record
' keys and the fields, and GetFunction joins keys and fields with commas into the request element.
Imports System.Xml.Linq

''' <summary>
''' Reads objects of one type by their record keys (the 3.0 read function); with no fields given,
''' all fields are asked for.
''' </summary>
Public Class ReadObject
    Inherits IntacctFunctionBase

    Private _object As String
    Private _keys() As String = New String() {}
    Private _fields() As String

    Public Sub New(ByVal what As String, ByVal ParamArray fields() As String)
        _object = what
        _fields = fields
    End Sub

    Public Sub New(ByVal what As String, ByVal keys() As String, ByVal ParamArray fields() As String)
        Me.New(what, fields)
        ' String.Join throws on a Nothing array, so Nothing becomes an empty array, which gives an
        ' empty keys element in GetFunction.
        _keys = If(keys, New String() {})
    End Sub

    Public Overrides ReadOnly Property Version() As DTDVersion
        Get
            Return DTDVersion.ThreeZero
        End Get
    End Property

    Public Overrides Function GetFunction() As XElement
        Return <read>
                   <object><%= _object %></object>
                   <keys><%= String.Join(",", _keys) %></keys>
                   <fields><%= If(_fields Is Nothing OrElse _fields.Length = 0, "*", String.Join(",", _fields)) %></fields>
               </read>
    End Function

    Protected Overrides Function canWriteLocationID() As Boolean
        Return False
    End Function
End Class
