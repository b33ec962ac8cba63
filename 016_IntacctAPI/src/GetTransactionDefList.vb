''' <summary>
''' The object name is not fixed here but taken from the chosen TransactionDef.Types value through
''' GetStringValue, so that value decides which definition list is requested.
''' </summary>
Public Class GetTransactionDefList
    Inherits GetList

    Public Sub New(ByVal type As TransactionDef.Types)
        MyBase.New(type.GetStringValue(), Integer.MaxValue)
    End Sub

    Public Sub New(ByVal type As TransactionDef.Types, ByVal howMany As Integer)
        MyBase.New(type.GetStringValue, howMany)
    End Sub

    Public Sub New(ByVal type As TransactionDef.Types, ByVal ParamArray fields() As String)
        MyBase.New(type.GetStringValue, Integer.MaxValue, fields)
    End Sub

    Public Sub New(ByVal type As TransactionDef.Types, ByVal howMany As Integer, ByVal ParamArray fields() As String)
        ' Passes the caller's limit and fields unchanged after the type-derived name.
        MyBase.New(type.GetStringValue, howMany, fields)
    End Sub


End Class
