Imports IxviLor.ClientGlobals

<CLSCompliant(True)>
Public Class AlertColumnSort
    Public columnId As String
    Public direction As SortDirection
End Class

''' <summary>
''' Inherits List, so entries are added through the list's own members, and their order is kept in
''' every serialized string.
''' </summary>
<CLSCompliant(True)>
Public Class AlertSort
    Inherits List(Of AlertColumnSort)

    'Serialization for the db & db queries (AlertListSortString where condition param & group query)
    Public Function Serialize(Optional directionLabels As Dictionary(Of SortDirection, String) = Nothing) As String
        ' An empty sort gives an empty string, not Nothing. Deserialize returns Nothing for empty
        ' input, so serializing an empty sort and reading it back gives Nothing.
        If Not Me.Any() Then
            Return ""
        End If

        If directionLabels Is Nothing Then
            directionLabels = New Dictionary(Of SortDirection, String) From {
                {SortDirection.Ascending, "ASC"},
                {SortDirection.Descending, "DESC"}
            }
        End If

        ' Entries are joined as "column LABEL" separated by commas, so part ASC then qty DESC
        ' gives "part ASC,qty DESC". A direction missing from custom labels throws
        ' KeyNotFoundException.
        Return String.Join(",", Me.Select(Function(item)
                                              Dim directionLabel As String = directionLabels(item.direction)
                                              Return String.Format("{0} {1}", item.columnId, directionLabel)
                                          End Function))
    End Function

    Public Function SerializeForGrouping(Optional directionLabels As Dictionary(Of SortDirection, String) = Nothing) As String
        If Not Me.Any() Then
            Return ""
        End If

        If directionLabels Is Nothing Then
            directionLabels = New Dictionary(Of SortDirection, String) From {
                {SortDirection.Ascending, "Ascending"},
                {SortDirection.Descending, "Descending"}
            }
        End If

        ' Each entry becomes column:Label:False, joined by "|", as in
        ' "part:Ascending:False|qty:Descending:False". The third field is always the literal
        ' False.
        Return String.Join("|", Me.Select(Function(item)
                                              Dim directionLabel As String = directionLabels(item.direction)
                                              Return String.Format("{0}:{1}:False", item.columnId, directionLabel)
                                          End Function))
    End Function

    ''' <summary>
    ''' Reads the Serialize format with its default labels and delimiters; any custom labels or
    ''' delimiters must match the ones used when the string was written.
    ''' </summary>
    Public Shared Function Deserialize(sort As String,
                                       Optional directionLabels As Dictionary(Of String, SortDirection) = Nothing,
                                       Optional sortDelimiter As String = ",",
                                       Optional sortOptionsDelimiter As String = " ") As AlertSort
        If String.IsNullOrEmpty(sort) Then
            Return Nothing
        End If

        If directionLabels Is Nothing Then
            directionLabels = New Dictionary(Of String, SortDirection) From {
                {"ASC", SortDirection.Ascending},
                {"DESC", SortDirection.Descending}
            }
        End If

        Dim res As New AlertSort
        res.AddRange(sort.Split(sortDelimiter).Select(Function(item)
                                                          Dim parsedItem As String() = item.Split(sortOptionsDelimiter)
                                                          ' Each part needs a column and a label split by the
                                                          ' options delimiter, so "part ASC" parses. "part"
                                                          ' alone throws IndexOutOfRangeException, and "asc"
                                                          ' throws KeyNotFoundException because the default
                                                          ' label lookup is case-sensitive.
                                                          Return New AlertColumnSort With {.columnId = parsedItem(0), .direction = directionLabels(parsedItem(1))}
                                                      End Function
        ))
        Return res
    End Function
End Class
