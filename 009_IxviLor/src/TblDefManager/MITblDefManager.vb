Namespace TblDefManager

    ''' <summary>
    ''' The client's table definitions: one DataTable a table, named after it, with a row a field
    ''' (COLUMN_NAME, TYPE_NAME, LENGTH, SCALE, ATTRIBUTES, MASK, IXVILOR_NAME, PRESENTS_LIST,
    ''' PRESENTS_VALUES). A field with a pick list holds its labels in PRESENTS_LIST and the stored
    ''' values in PRESENTS_VALUES, both comma-separated and in the same order.
    ''' </summary>
    Public Class MITblDefManager

        ''' <summary>The definitions, filled when they are loaded (LoadFromXML).</summary>
        Private Shared ReadOnly mTableDefs As New DataSet("TableDefs")

        ''' <summary>
        ''' The definition row of a field, or Nothing when the table or the field has none;
        ''' ignoreCase matches the field name without regard to case.
        ''' </summary>
        Public Shared Function GetFieldDef(ByVal tableName As String, ByVal fieldName As String, Optional ByVal ignoreCase As Boolean = False) As DataRow
            If tableName Is Nothing OrElse Not mTableDefs.Tables.Contains(tableName) Then Return Nothing
            Dim comparison As StringComparison = If(ignoreCase, StringComparison.OrdinalIgnoreCase, StringComparison.Ordinal)
            For Each row As DataRow In mTableDefs.Tables(tableName).Rows
                If String.Equals(CStr(row("COLUMN_NAME")), fieldName, comparison) Then Return row
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' For a date column computed from a text column (its definition's CALCEXPR being
        ''' "convert(datetime, textCol)"), the name of that text column, which holds the stored
        ''' value; Nothing for any other column.
        ''' </summary>
        Public Shared Function GetRealDateCol(ByVal tableName As String, ByVal columnName As String) As String
            Dim def As DataRow = GetFieldDef(tableName, columnName)
            If def Is Nothing OrElse Not def.Table.Columns.Contains("CALCEXPR") OrElse def.IsNull("CALCEXPR") Then Return Nothing
            Dim calcExpr As String = CStr(def("CALCEXPR")).Trim
            If Not calcExpr.StartsWith("convert(datetime,", StringComparison.OrdinalIgnoreCase) Then Return Nothing
            Return calcExpr.Substring(17).TrimEnd(")"c).Trim
        End Function

        ''' <summary>
        ''' The label of a stored value in a field's pick list, e.g. "Lot" for 1 when PRESENTS_LIST is
        ''' "None,Lot,Serial" and PRESENTS_VALUES "0,1,2"; the value itself, as text, when the field
        ''' has no definition or list, or the list lacks the value.
        ''' </summary>
        Public Shared Function GetPresentsString(ByVal fieldDef As DataRow, ByVal value As Integer) As String
            If fieldDef Is Nothing OrElse fieldDef.IsNull("PRESENTS_LIST") OrElse fieldDef.IsNull("PRESENTS_VALUES") Then Return value.ToString()
            Dim labels() As String = CStr(fieldDef("PRESENTS_LIST")).Split(","c)
            Dim values() As String = CStr(fieldDef("PRESENTS_VALUES")).Split(","c)
            For i As Integer = 0 To Math.Min(labels.Length, values.Length) - 1
                If values(i).Trim().Trim(""""c) = value.ToString() Then Return labels(i).Trim().Trim(""""c)
            Next
            Return value.ToString()
        End Function

    End Class

End Namespace
