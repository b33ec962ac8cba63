Namespace MISampleData

    ''' <summary>
    ''' The sample company's data: for a table, a MISampleData/TABLE.txt file embedded in this
    ''' assembly as "MISampleData.TABLE.txt", one row a line with its values in the table's column
    ''' order separated by semicolons (COMPUTED_DATE for a date column that is not loaded).
    ''' </summary>
    Public NotInheritable Class Utils

        Private Sub New()
        End Sub

        ''' <summary>
        ''' The rows of table tbl, one string a row; Nothing when there is no sample data for it.
        ''' </summary>
        Public Shared Function GetInsertData(ByVal tbl As String) As ArrayList
            Dim text As String = DBScripts.Utils.ReadResource(String.Format("MISampleData.{0}.txt", tbl))
            If text Is Nothing Then Return Nothing
            Dim rows As New ArrayList
            For Each line As String In text.Split({vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries)
                rows.Add(line)
            Next
            Return rows
        End Function

    End Class

End Namespace
