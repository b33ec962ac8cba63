Option Explicit On
Option Strict On
''' <summary>
''' Adds no members of its own; it only fixes the object name and forwards constructor arguments.
''' </summary>
Public Class GetCustomerList
    Inherits GetList

    ''' <summary>
    ''' Returns a collection of customers. The default maximum number of items to return from the get is an Integer.MaxValue
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New(Optional ByVal howMany As Integer = Integer.MaxValue)
        ' Every overload sends the fixed object name customer to GetList; they differ only in
        ' which of start, limit and field list are supplied.
        MyBase.New("customer", howMany)
    End Sub

    ''' <summary>
    ''' Returns a collection of customers. The start from record must be defined.
    ''' </summary>
    ''' <param name="start">Returns information starting with this customer.</param>
    ''' <param name="howMany"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal start As Integer, ByVal howMany As Integer)
        ' Forwards start and howMany to GetList's three-argument form without a field list.
        MyBase.New("customer", start, howMany)
    End Sub

    ''' <summary>
    ''' Returns a collection of customers. Fields to retrieve are provided. The default maximum number of items to return is an Integer.MaxValue
    ''' </summary>
    ''' <param name="fields"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal ParamArray fields() As String)
        ' Field names pass through unchanged, with the limit fixed at Integer.MaxValue.
        MyBase.New("customer", Integer.MaxValue, fields)
    End Sub

    ''' <summary>
    ''' Returns a collection of customers. Fields to retrieve are provided. The default maximum number of items to return is defined.
    ''' </summary>
    ''' <param name="howMany"></param>
    ''' <param name="fields"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal howMany As Integer, ByVal ParamArray fields() As String)
        ' howMany must come before the fields because the fields are collected as a ParamArray.
        MyBase.New("customer", howMany, fields)
    End Sub

    ''' <summary>
    ''' Returns a collection of customers. Fields to retrieve are provided. The start from record is defined and the default maximum number of items to return is defined.
    ''' </summary>
    ''' <param name="start">Returns information starting with this customer.</param>
    ''' <param name="howMany"></param>
    ''' <param name="fields"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal start As Integer, ByVal howMany As Integer, ByVal ParamArray fields() As String)
        ' The only overload that forwards start, limit and fields together.
        MyBase.New("customer", start, howMany, fields)
    End Sub

End Class
