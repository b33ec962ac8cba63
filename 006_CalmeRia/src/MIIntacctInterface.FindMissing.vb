' findMissing, which findMissingObjects calls for items, jobs and suppliers.
Partial Public Class MIIntacctInterface
    Inherits MIAccountingInterface

    ''' <summary>
    ''' The ids that Intacct does not hold: each distinct id is looked up with a list request of type
    ''' TList filtered on keyField, and is missing when the response counts no record.
    ''' </summary>
    Private Function findMissing(Of TList As {IntacctAPI.GetList, New}, TResponse As {IntacctAPI.ListResponse, New})(ByVal ids As List(Of String), ByVal keyField As String) As List(Of String)
        Dim missing As New List(Of String)
        For Each id In ids.Distinct()
            Dim request As New TList()
            request.Filter = New IntacctAPI.ListFilter().AddExpression(keyField, IntacctAPI.ListFilter.ExpressionOperators.EQ, id)
            If GetIntacctResponse(Of TResponse)(request).Count = 0 Then missing.Add(id)
        Next
        Return missing
    End Function

End Class
