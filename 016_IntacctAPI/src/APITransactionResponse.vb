Imports System.Xml.Linq

''' <summary>
''' The whole reply to a committed request. It keeps the reply's XML so that IntacctService.GetResult
''' can parse each queued function's own result from it.
''' </summary>
Public Class APITransactionResponse
    Inherits IntacctResponseBase

    Private _xml As XDocument

    Public ReadOnly Property XML As XDocument
        Get
            Return _xml
        End Get
    End Property

    ''' <summary>
    ''' True when the committed request came back without errors.
    ''' </summary>
    Public ReadOnly Property Success As Boolean
        Get
            Return Not HasError
        End Get
    End Property

    Public Overrides ReadOnly Property Operation As String
        Get
            Return "API Transaction"
        End Get
    End Property

    Public Overrides Sub Parse(ByVal xml As XDocument, ByVal controlID As String)
        _xml = xml
        MyBase.Parse(xml, controlID)
    End Sub

    Protected Friend Overrides Sub ParseResult(ByVal xml As XDocument, ByVal controlID As String)
    End Sub
End Class
