Imports System.Xml.Linq

''' <summary>
''' Reads the items with the given item IDs, all fields (the 3.0 readByName function on ITEM).
''' </summary>
Public Class ReadItemsByName
    Inherits IntacctFunctionBase

    Private _names() As String

    Public Sub New(ByVal names() As String)
        _names = names
    End Sub

    Public Overrides ReadOnly Property Version() As DTDVersion
        Get
            Return DTDVersion.ThreeZero
        End Get
    End Property

    Public Overrides Function GetFunction() As XElement
        Return <readByName>
                   <object>ITEM</object>
                   <keys><%= String.Join(",", _names) %></keys>
                   <fields>*</fields>
               </readByName>
    End Function

    Protected Overrides Function canWriteLocationID() As Boolean
        Return False
    End Function
End Class
