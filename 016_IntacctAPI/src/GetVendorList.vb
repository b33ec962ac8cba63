''' <summary>
''' Lists vendors through GetList with no default fields, so without a field list no fields element
''' is sent.
''' </summary>
Public Class GetVendorList
    Inherits GetList

    Private Shared objectName = "vendor"

    Public Sub New()
        ' With an empty field array and EVERYTHING, both maxitems and fields
        ' are left out. The result is a bare get_list for vendor.
        MyBase.New(objectName, EVERYTHING, {})
    End Sub

    Public Sub New(howMany As Integer)
        MyBase.New(objectName, howMany, {})
    End Sub

    Public Sub New(start As Integer, howMany As Integer)
        MyBase.New(objectName, start, howMany, {})
    End Sub

    ''' <summary>
    ''' Each name given becomes one field element, in the order passed.
    ''' </summary>
    Public Sub New(ParamArray fields() As String)
        MyBase.New(objectName, EVERYTHING, fields)
    End Sub

    Public Sub New(howMany As Integer, ParamArray fields() As String)
        MyBase.New(objectName, howMany, fields)
    End Sub

    Public Sub New(start As Integer, howMany As Integer, ParamArray fields() As String)
        MyBase.New(objectName, start, howMany, fields)
    End Sub

End Class
