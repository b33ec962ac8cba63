Public Class QuerySODocument
    Inherits QueryObject

    ''' <summary>
    ''' The default select list, shared by all instances and passed on whenever the caller gives no
    ''' fields.
    ''' </summary>
    Private Shared _fields() As String = {
        "RECORDNO", "DOCNO", "DOCID", "PONUMBER", "DOCPARID", "STATE", "CUSTVENDID", "WHENCREATED", "WHENDUE"
    }
    Private Shared _objectName As Object = "SODOCUMENT"

    Public Sub New(Optional filter As FilterExpression = Nothing, Optional pageSize As Integer = 100,
                   Optional offset As Integer = 0, Optional fields As String() = Nothing)
        ' If(fields, _fields) swaps in the default only for Nothing; an empty array is passed on
        ' as is and selects no fields.
        MyBase.New(CStr(_objectName), If(fields, _fields), filter, pageSize, offset)
    End Sub

End Class
