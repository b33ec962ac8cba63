Option Explicit On
Option Strict On
''' <summary>
''' Every overload sends the fixed object name bill to GetList; unlike the customer and location
''' lists, none takes a start record.
''' </summary>
Public Class GetPOBillList
    Inherits GetList

    ''' <summary>
    ''' Returns a collection of bills. The default maximum number of items to return is an Integer.MaxValue
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New(Optional ByVal howMany As Integer = Integer.MaxValue)
        MyBase.New("bill", howMany)
    End Sub

    ''' <summary>
    ''' Returns a collection of bills. Fields to retrieve are provided. The default maximum number of items to return is an Integer.MaxValue
    ''' </summary>
    ''' <param name="fields"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal ParamArray fields() As String)
        ' Field names pass through unchanged, with the limit fixed at Integer.MaxValue.
        MyBase.New("bill", Integer.MaxValue, fields)
    End Sub

    ''' <summary>
    ''' Returns a collection of bills. Fields to retrieve are provided. The default maximum number of items to return is defined.
    ''' </summary>
    ''' <param name="howMany"></param>
    ''' <param name="fields"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal howMany As Integer, ByVal ParamArray fields() As String)
        ' The caller sets the limit, which must precede the ParamArray of fields.
        MyBase.New("bill", howMany, fields)
    End Sub

End Class
