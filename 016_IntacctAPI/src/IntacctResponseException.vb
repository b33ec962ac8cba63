''' <summary>
''' Thrown by a caller when a response reports errors; Errors holds the response's error list and
''' Message joins their texts, one per line.
''' </summary>
Public Class IntacctResponseException
    Inherits Exception

    Private _errors As List(Of IntacctResponseBase.ErrorInfo)

    Public ReadOnly Property Errors() As List(Of IntacctResponseBase.ErrorInfo)
        Get
            Return _errors
        End Get
    End Property

    Public Overrides ReadOnly Property Message() As String
        Get
            Return String.Join(Environment.NewLine, _errors.Select(Function(e) e.GetErrorString()))
        End Get
    End Property

    Public Sub New(ByVal errors As List(Of IntacctResponseBase.ErrorInfo))
        _errors = If(errors, New List(Of IntacctResponseBase.ErrorInfo))
    End Sub
End Class
