Imports System.Xml.Linq
Public Class QueryObject
    Inherits IntacctFunctionBase

    Private _what, _onWhat As String
    Private _fields() As String
    Private _filter As FilterExpression
    Private _pagesize As Integer = 100
    Private _offset As Integer = 0
    ''' <summary>
    ''' Returns the object name exactly as given; only GetFunction upper-cases it.
    ''' </summary>
    ReadOnly Property [Object] As String
        Get
            Return Me._what
        End Get
    End Property

    ''' <summary>
    ''' Overridden to always report DTDVersion.ThreeZero.
    ''' </summary>
    Public Overrides ReadOnly Property Version() As DTDVersion
        Get
            Return DTDVersion.ThreeZero
        End Get
    End Property

    ''' <summary>
    ''' The defaults here are 100 and 0, matching the field initializers, which this constructor
    ''' always overwrites.
    ''' </summary>
    Sub New(ByVal what As String, ByVal fields() As String, Optional ByVal filter As FilterExpression = Nothing, Optional pageSize As Integer = 100, Optional offset As Integer = 0)
        Me._what = what
        Me._fields = fields
        Me._filter = filter
        Me._pagesize = pageSize
        Me._offset = offset
    End Sub

    Public Overrides Function GetFunction() As XElement
        ' For example, an object of sodocument is sent as SODOCUMENT; pagesize and offset are
        ' written as given.
        Dim node As XElement =
<query>
    <object><%= _what.ToUpper() %></object>
    <select></select>
    <pagesize><%= Me._pagesize %></pagesize>
    <offset><%= Me._offset %></offset>
</query>

        ' Fields are written in array order; the array must not be Nothing, because For Each over
        ' Nothing throws.
        For Each p In Me._fields
            node.Element("select").Add(<field><%= p %></field>)
        Next

        ' Reading Xml runs the filter's checks, so an unbalanced or empty filter throws here; the
        ' filter element goes after offset.
        If Me._filter IsNot Nothing Then
            node.Add(Me._filter.Xml)
        End If

        Return node
    End Function

    Protected Overrides Function canWriteLocationID() As Boolean
        Return False
    End Function
End Class
