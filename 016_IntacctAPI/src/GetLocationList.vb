Option Explicit On
Option Strict On
''' <summary>
''' Although named for locations, every overload requests the warehouse object from GetList; the
''' class adds nothing beyond forwarding constructor arguments.
''' </summary>
Public Class GetLocationList
    Inherits GetList

    ''' <summary>
    ''' Returns a collection of locations. The default maximum number of items to return is an Integer.MaxValue
    ''' </summary>
    ''' <remarks></remarks>
    Sub New(Optional ByVal howMany As Integer = Integer.MaxValue)
        ' Only the limit is forwarded; no start or field list is passed.
        MyBase.New("warehouse", howMany)
    End Sub

    ''' <summary>
    ''' Returns a collection of locations. The start from record must be defined.
    ''' </summary>
    ''' <param name="start">Returns information starting with this warehouse.</param>
    ''' <param name="howMany"></param>
    ''' <remarks></remarks>
    Sub New(ByVal start As Integer, ByVal howMany As Integer)
        ' Forwards start and howMany to GetList's start form without a field list.
        MyBase.New("warehouse", start, howMany)
    End Sub

    ''' <summary>
    ''' Returns a collection of locations. Fields to retrieve are provided. The default maximum number of items to return is an Integer.MaxValue
    ''' </summary>
    ''' <param name="fields"></param>
    ''' <remarks></remarks>
    Sub New(ByVal ParamArray fields() As String)
        ' Field names pass through unchanged, paired with the Integer.MaxValue limit.
        MyBase.New("warehouse", Integer.MaxValue, fields)
    End Sub

    ''' <summary>
    ''' Returns a collection of locations. Fields to retrieve are provided. The default maximum number of items to return is defined.
    ''' </summary>
    ''' <param name="howMany"></param>
    ''' <param name="fields"></param>
    ''' <remarks></remarks>
    Sub New(ByVal howMany As Integer, ByVal ParamArray fields() As String)
        ' The limit comes first because the fields are collected as a ParamArray.
        MyBase.New("warehouse", howMany, fields)
    End Sub

    ''' <summary>
    ''' Returns a collection of locations. Fields to retrieve are provided. The start from record is defined and the default maximum number of items to return is defined.
    ''' </summary>
    ''' <param name="start">Returns information starting with this warehouse.</param>
    ''' <param name="howMany"></param>
    ''' <param name="fields"></param>
    ''' <remarks></remarks>
    Sub New(ByVal start As Integer, ByVal howMany As Integer, ByVal ParamArray fields() As String)
        ' The only overload that passes start, limit and fields together to GetList.
        MyBase.New("warehouse", start, howMany, fields)
    End Sub

End Class
