Imports System.Xml.Linq

''' <summary>
''' A readByQuery that asks for pageSize rows at a time; ReadMore fetches the next page.
''' </summary>
Public MustInherit Class ReadObjectByQueryPaged
    Inherits ReadObjectByQuery

    Private _pageSize As Integer

    Protected Sub New(ByVal objectName As String, ByVal query As String, ByVal pageSize As Integer)
        MyBase.New(objectName, query)
        _pageSize = pageSize
    End Sub

    Public Overrides Function GetFunction() As XElement
        Dim request = MyBase.GetFunction()
        request.Add(<pagesize><%= _pageSize %></pagesize>)
        Return request
    End Function
End Class

''' <summary>
''' The item warehouse rows that match a query, pageSize at a time; ReadMore("ITEMWAREHOUSEINFO")
''' fetches the next page.
''' </summary>
Public Class ReadItemWarehouseInfoByQuery
    Inherits ReadObjectByQueryPaged

    Public Sub New(ByVal query As String, ByVal pageSize As Integer)
        MyBase.New("ITEMWAREHOUSEINFO", query, pageSize)
    End Sub
End Class

''' <summary>
''' The order entry document lines that match a query, pageSize at a time;
''' ReadMore("SODOCUMENTENTRY") fetches the next page.
''' </summary>
Public Class ReadOrderEntryTransactionLinesByQuery
    Inherits ReadObjectByQueryPaged

    Public Sub New(ByVal query As String, ByVal pageSize As Integer)
        MyBase.New("SODOCUMENTENTRY", query, pageSize)
    End Sub
End Class

''' <summary>
''' The items that match a query, with the fields asked for (all fields when none are given).
''' </summary>
Public Class ReadItemsByQuery
    Inherits ReadObjectByQuery

    Public Sub New(ByVal query As String, ByVal ParamArray fields As String())
        MyBase.New("ITEM", query, fields)
    End Sub
End Class

''' <summary>
''' Every entity of the company (LOCATIONENTITY), with the fields ReadEntitiesByQueryResponse reads.
''' </summary>
Public Class ReadEntitiesByQuery
    Inherits ReadObjectByQuery

    Public Sub New()
        MyBase.New("LOCATIONENTITY", "", "LOCATIONID", "NAME", "RECORDNO")
    End Sub
End Class
