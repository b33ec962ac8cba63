Imports System.Xml.Linq

''' <summary>
''' Reads the next page of the last readByQuery on an object (the 3.0 readMore function).
''' </summary>
Public Class ReadMore
    Inherits IntacctFunctionBase

    Private _object As String

    Public Sub New(ByVal what As String)
        _object = what
    End Sub

    Public Overrides ReadOnly Property Version() As DTDVersion
        Get
            Return DTDVersion.ThreeZero
        End Get
    End Property

    Public Overrides Function GetFunction() As XElement
        Return <readMore>
                   <object><%= _object %></object>
               </readMore>
    End Function

    Protected Overrides Function canWriteLocationID() As Boolean
        Return False
    End Function
End Class
