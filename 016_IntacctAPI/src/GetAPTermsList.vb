Option Explicit On
Option Strict On
''' <summary>
''' Returns a collection of AP Terms. The default maximum number of items to return from the get is an Integer.MaxValue
''' </summary>
''' <remarks></remarks>
Public Class GetAPTermsList
    Inherits GetList

    ''' <summary>
    ''' Returns a collection of AP Terms. The default maximum number of items to return from the get is an Integer.MaxValue
    ''' </summary>
    ''' <param name="howMany"></param>
    ''' <remarks></remarks>
    Public Sub New(Optional ByVal howMany As Integer = Integer.MaxValue)
        ' Every overload sends the fixed object name apterm to GetList; only the limit and the
        ' field list vary, and no overload takes a start record.
        MyBase.New("apterm", howMany)
    End Sub

    ''' <summary>
    ''' Returns a collection of AP Terms. Fields to retrieve are provided. The default maximum number of items to return from the get is an Integer.MaxValue
    ''' </summary>
    ''' <param name="fields"></param>
    ''' <remarks></remarks>
    Public Sub New(ParamArray fields() As String)
        ' Field names are forwarded as given, with the limit fixed at Integer.MaxValue, the same
        ' limit the parameterless form uses.
        MyBase.New("apterm", Integer.MaxValue, fields)
    End Sub

    ''' <summary>
    ''' Returns a collection of AP Terms. Fields to retrieve are provided. The default maximum number of items to return from the get is defined.
    ''' </summary>
    ''' <param name="howMany"></param>
    ''' <param name="fields"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal howMany As Integer, ParamArray fields() As String)
        ' The caller supplies both the limit and the field names; howMany must come first because
        ' the fields are collected as a ParamArray.
        MyBase.New("apterm", howMany, fields)
    End Sub

End Class
