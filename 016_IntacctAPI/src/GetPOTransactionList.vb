''' <summary>
''' Every overload sends the object name potransaction to GetList; the parameterless one spells out
''' the Integer.MaxValue limit that the other lists supply as an optional default.
''' </summary>
Public Class GetPOTransactionList
    Inherits GetList

    Public Sub New()
        MyBase.New("potransaction", Integer.MaxValue)
    End Sub

    Public Sub New(ByVal howMany As Integer)
        MyBase.New("potransaction", howMany)
    End Sub

    Public Sub New(ByVal ParamArray fields() As String)
        MyBase.New("potransaction", Integer.MaxValue, fields)
    End Sub

    Public Sub New(ByVal howMany As Integer, ByVal ParamArray fields() As String)
        MyBase.New("potransaction", howMany, fields)
    End Sub

End Class
