Imports System.Xml.Linq

''' <summary>
''' Builds a general get_list request from an object name, a start offset, an item cap, chosen
''' fields and an optional ListFilter. The Get*List subclasses supply fixed object names and default
''' fields.
''' </summary>
Public Class GetList
    Inherits IntacctFunctionBase

    ''' <summary>
    ''' Marks "no cap": when _howMany equals this value, maxitems is left out of the request.
    ''' </summary>
    Public Const EVERYTHING As Integer = 2147483647

    Private _what As String = ""
    Private _start As Integer = 0
    Private _howMany As Integer = EVERYTHING
    Private _fields() As String = New String() {}
    Private _filter As ListFilter

    Public Sub New(what As String, howMany As Integer, ParamArray fields() As String)
        _what = what
        _howMany = howMany
        _fields = fields
    End Sub

    Public Sub New(what As String, start As Integer, howMany As Integer, ParamArray fields() As String)
        _what = what
        _start = start
        _howMany = howMany
        _fields = fields
    End Sub

    ''' <summary>
    ''' The filter is only read when GetFunction runs, so it must be set before then.
    ''' </summary>
    Public WriteOnly Property Filter As ListFilter
        Set(value As ListFilter)
            _filter = value
        End Set
    End Property

    Public Overrides Function GetFunction() As XElement
        Dim e = <get_list object=<%= _what %>>
                </get_list>

        With e
            ' Start 0 is the default and is not written, so an offset of 0 looks the same as no
            ' paging.
            If _start <> 0 Then .Add(New XAttribute("start", _start))
            If _howMany <> EVERYTHING Then .Add(New XAttribute("maxitems", _howMany))

            ' ListFilter.Xml throws if a logical group is still open or no expression was added,
            ' so a bad filter fails here.
            If _filter IsNot Nothing Then .Add(_filter.Xml)

            ' Child order is filter, then fields. For example, ("vendor", 10, 50, "name") gives
            ' start="10" and maxitems="50" plus one field element.
            If _fields.Length > 0 Then
                Dim fields = <fields></fields>
                For Each f In _fields
                    fields.Add(<field><%= f %></field>)
                Next

                .Add(fields)
            End If
        End With

        Return e
    End Function

    Protected Overrides Function canWriteLocationID() As Boolean
        Return False
    End Function
End Class
