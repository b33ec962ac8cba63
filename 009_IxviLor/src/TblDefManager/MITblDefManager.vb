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

        ''' <summary>The company's options row (MIOPTN) of this thread's session, as set at logon.</summary>
        <ThreadStatic()> Public Shared Options As DataRow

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
        ''' Loads the definitions from a DataSet XML file with its schema, one table a table
        ''' definition; a table's own lists are its extended properties INDEXES (its index strings,
        ''' each a comma-separated column list, separated by "|"), HEADER_LIST and EXPLICIT_LIST
        ''' (comma-separated tables) and FK_LIST (";"-separated implicit fields). Without a path
        ''' the file is TableDefs.xml beside the program; when that file is not there the client
        ''' has no definitions.
        ''' </summary>
        Public Shared Sub LoadFromXML(Optional ByVal path As String = Nothing)
            If path Is Nothing Then
                path = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, mTableDefs.DataSetName & ".xml")
                If Not IO.File.Exists(path) Then Return
            End If
            SyncLock mTableDefs
                mTableDefs.Clear()
                mTableDefs.Tables.Clear()
                mTableDefs.ReadXml(path, XmlReadMode.ReadSchema)
            End SyncLock
        End Sub

        ''' <summary>The definition of a table (a row a field), or Nothing; asCopy gives a copy to change.</summary>
        Public Shared Function GetTableDef(ByVal tableName As String, Optional ByVal asCopy As Boolean = False) As DataTable
            If tableName Is Nothing OrElse Not mTableDefs.Tables.Contains(tableName) Then Return Nothing
            Return If(asCopy, mTableDefs.Tables(tableName).Copy(), mTableDefs.Tables(tableName))
        End Function

        ''' <summary>
        ''' The fields of a table, in definition order, leaving out those whose ATTRIBUTES hold one
        ''' of excludeAttributes and, when includeAttributes is given, those holding none of it
        ''' (e.g. "K" for the key fields); Nothing when the table has no definition.
        ''' </summary>
        Public Shared Function GetTableColumnNames(ByVal tableName As String, Optional ByVal excludeAttributes As String = Nothing, Optional ByVal includeAttributes As String = Nothing) As String()
            Dim def As DataTable = GetTableDef(tableName)
            If def Is Nothing Then Return Nothing
            Dim names As New List(Of String)
            For Each row As DataRow In def.Rows
                Dim attributes As String = If(row.Table.Columns.Contains("ATTRIBUTES") AndAlso Not row.IsNull("ATTRIBUTES"), CStr(row("ATTRIBUTES")), "")
                If excludeAttributes IsNot Nothing AndAlso attributes.IndexOfAny(excludeAttributes.ToCharArray()) >= 0 Then Continue For
                If includeAttributes IsNot Nothing AndAlso attributes.IndexOfAny(includeAttributes.ToCharArray()) < 0 Then Continue For
                names.Add(CStr(row("COLUMN_NAME")))
            Next
            Return names.ToArray()
        End Function

        ''' <summary>The table's index strings (e.g. "CODE" and "CODE,DATE"), or Nothing.</summary>
        Public Shared Function GetTableIndexes(ByVal tableName As String) As String()
            Dim indexes As String = GetTableList(tableName, "INDEXES")
            Return If(indexes Is Nothing, Nothing, indexes.Split("|"c))
        End Function

        Public Shared Function GetTableHeaderList(ByVal tableName As String) As String
            Return GetTableList(tableName, "HEADER_LIST")
        End Function

        Public Shared Function GetTableExplicitList(ByVal tableName As String) As String
            Return GetTableList(tableName, "EXPLICIT_LIST")
        End Function

        Public Shared Function GetTableFKList(ByVal tableName As String) As String
            Return GetTableList(tableName, "FK_LIST")
        End Function

        ''' <summary>A list of the table's definition (an extended property), "" when it has none.</summary>
        Private Shared Function GetTableList(ByVal tableName As String, ByVal listName As String) As String
            Dim def As DataTable = GetTableDef(tableName)
            If def Is Nothing Then Return Nothing
            Return If(CStr(def.ExtendedProperties(listName)), "")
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

        ''' <summary>
        ''' The stored value of a label in a field's pick list (the reverse of GetPresentsString),
        ''' matched without regard to case, e.g. 1 for "lot"; a number given as text is its own
        ''' value, and any other text gives Nothing.
        ''' </summary>
        Public Shared Function GetPresentsValue(ByVal tableName As String, ByVal fieldName As String, ByVal label As String) As Object
            Dim fieldDef As DataRow = GetFieldDef(tableName, fieldName, True)
            If label Is Nothing Then Return Nothing
            If fieldDef IsNot Nothing AndAlso Not fieldDef.IsNull("PRESENTS_LIST") AndAlso Not fieldDef.IsNull("PRESENTS_VALUES") Then
                Dim labels() As String = CStr(fieldDef("PRESENTS_LIST")).Split(","c)
                Dim values() As String = CStr(fieldDef("PRESENTS_VALUES")).Split(","c)
                For i As Integer = 0 To Math.Min(labels.Length, values.Length) - 1
                    If String.Equals(labels(i).Trim().Trim(""""c), label.Trim(), StringComparison.OrdinalIgnoreCase) Then Return CInt(values(i).Trim().Trim(""""c))
                Next
            End If
            Dim number As Integer
            If Integer.TryParse(label.Trim(), number) Then Return number
            Return Nothing
        End Function

        ''' <summary>
        ''' The stored text of a value laid out by the field's mask (the reverse of
        ''' GetFormattedStringFromFieldMask): the characters at the mask's placeholders (C A a ? # 9)
        ''' are kept and its literals ("\" makes the next one literal) dropped where the text holds
        ''' them; trailing blanks are trimmed. A field without a mask gives the text.
        ''' </summary>
        Public Shared Function GetUnmaskedStringFromFieldMask(ByVal tableName As String, ByVal fieldName As String, ByVal text As String) As String
            Dim mask As String = GetFieldMask(tableName, fieldName, True)
            If String.IsNullOrEmpty(mask) OrElse text Is Nothing Then Return text
            Dim result As New System.Text.StringBuilder
            Dim pos As Integer = 0
            Dim index As Integer = 0
            Do While index < mask.Length AndAlso pos < text.Length
                Dim c As Char = mask(index)
                If c = "\"c AndAlso index + 1 < mask.Length Then
                    index += 1
                    If text(pos) = mask(index) Then pos += 1
                ElseIf "CAa?#9".IndexOf(c) >= 0 Then
                    result.Append(text(pos))
                    pos += 1
                ElseIf text(pos) = c Then
                    pos += 1
                End If
                index += 1
            Loop
            Return result.ToString().TrimEnd()
        End Function

        ''' <summary>
        ''' The table's description (its extended property DESCRIPTION, e.g. "Items"); sansS asks for
        ''' the singular one (DESCRIPTION_SANSS, e.g. "Item") and falls back to the plural. Nothing
        ''' when the table has none.
        ''' </summary>
        Public Shared Function GetTableDesc(ByVal tableName As String, Optional ByVal sansS As Boolean = False) As String
            Dim desc As String = If(sansS, GetTableList(tableName, "DESCRIPTION_SANSS"), Nothing)
            If String.IsNullOrEmpty(desc) Then desc = GetTableList(tableName, "DESCRIPTION")
            Return If(String.IsNullOrEmpty(desc), Nothing, desc)
        End Function

        ''' <summary>The field's display name (IXVILOR_NAME), or the field name when it has none.</summary>
        Public Shared Function GetFieldFriendlyName(ByVal tableName As String, ByVal fieldName As String) As String
            Dim def As DataRow = GetFieldDef(tableName, fieldName, True)
            If def Is Nothing OrElse def.IsNull("IXVILOR_NAME") Then Return fieldName
            Return CStr(def("IXVILOR_NAME"))
        End Function

        ''' <summary>The field's MASK, or Nothing.</summary>
        Public Shared Function GetFieldMask(ByVal tableName As String, ByVal fieldName As String, Optional ByVal ignoreCase As Boolean = False) As String
            Dim def As DataRow = GetFieldDef(tableName, fieldName, ignoreCase)
            If def Is Nothing OrElse Not def.Table.Columns.Contains("MASK") OrElse def.IsNull("MASK") Then Return Nothing
            Return CStr(def("MASK"))
        End Function

        ''' <summary>True when the field's ATTRIBUTES hold attribute (e.g. "D" for a date kept as text).</summary>
        Public Shared Function HasAttribute(ByVal tableName As String, ByVal fieldName As String, ByVal attribute As String) As Boolean
            Dim def As DataRow = GetFieldDef(tableName, fieldName, True)
            If def Is Nothing OrElse def.IsNull("ATTRIBUTES") Then Return False
            Return CStr(def("ATTRIBUTES")).Contains(attribute)
        End Function

        ''' <summary>
        ''' A column typed by the field's TYPE_NAME. A related field "keys@TABLE&gt;FIELD" is looked up in
        ''' TABLE and keeps its whole name; Nothing when the field has no definition.
        ''' </summary>
        Public Shared Function GetDataColumn(ByVal tableName As String, ByVal fieldName As String) As DataColumn
            Dim table As String = tableName, field As String = fieldName
            Dim at As Integer = fieldName.IndexOf("@"c), gt As Integer = fieldName.IndexOf(">"c)
            If at >= 0 AndAlso gt > at Then
                table = fieldName.Substring(at + 1, gt - at - 1)
                field = fieldName.Substring(gt + 1)
            End If
            Dim def As DataRow = GetFieldDef(table, field, True)
            If def Is Nothing Then Return Nothing
            Dim type As Type
            Select Case CStr(def("TYPE_NAME")).ToLowerInvariant()
                Case "int" : type = GetType(Integer)
                Case "smallint" : type = GetType(Short)
                Case "tinyint" : type = GetType(Byte)
                Case "bigint" : type = GetType(Long)
                Case "bit" : type = GetType(Boolean)
                Case "numeric", "decimal", "money" : type = GetType(Decimal)
                Case "float", "real" : type = GetType(Double)
                Case "datetime", "date", "smalldatetime", "datetime2" : type = GetType(Date)
                Case Else : type = GetType(String)
            End Select
            Return New DataColumn(fieldName, type)
        End Function

        ''' <summary>The custom field definitions (the MIFLDS table), as set by SetCustomFieldDefs.</summary>
        Private Shared mCustomFieldDefs As DataTable

        Public Shared Sub SetCustomFieldDefs(ByVal fieldDefs As DataTable)
            mCustomFieldDefs = fieldDefs
        End Sub

        ''' <summary>The custom field definitions in a data set of their own (a copy); Nothing when none were set.</summary>
        Public Shared Function GetCustomFieldDefsDS() As DataSet
            If mCustomFieldDefs Is Nothing Then Return Nothing
            Dim ds As New DataSet("CustomFieldDefs")
            ds.Tables.Add(mCustomFieldDefs.Copy())
            Return ds
        End Function

        ''' <summary>
        ''' The custom field definitions of a table: the MIFLDS rows whose tblLoc is the table's
        ''' number in gCustFldTables, in display order (dispOrd) when sorted is set; Nothing when no
        ''' definitions were set.
        ''' </summary>
        Public Shared Function GetFLDSRowsForTable(ByVal tableName As String, Optional ByVal sorted As Boolean = False) As DataRow()
            If mCustomFieldDefs Is Nothing Then Return Nothing
            Dim tableNumber As IxviLor.Globals.gCustFldTables
            If Not [Enum].TryParse(tableName, True, tableNumber) Then Return New DataRow() {}
            Return mCustomFieldDefs.Select("tblLoc = " & CInt(tableNumber).ToString(Globalization.CultureInfo.InvariantCulture), If(sorted AndAlso mCustomFieldDefs.Columns.Contains("dispOrd"), "dispOrd", ""))
        End Function

        ''' <summary>One custom field of a table, by id ("7") or column key ("custFld7"); Nothing when none.</summary>
        Public Shared Function GetFLDSRow(ByVal tableName As String, ByVal fieldKey As String) As DataRow
            Dim rows As DataRow() = GetFLDSRowsForTable(tableName)
            If rows Is Nothing Then Return Nothing
            Dim id As String = If(fieldKey.StartsWith("custFld", StringComparison.OrdinalIgnoreCase), fieldKey.Substring(7), fieldKey)
            Return rows.FirstOrDefault(Function(r) CStr(r("fldId")) = id)
        End Function

        ''' <summary>The decimal precision of a numeric custom field (its "decimal" column), "" when it has none.</summary>
        Public Shared Function CustomFieldNumFormat(ByVal tableName As String, ByVal fieldKey As String, ByVal fieldDef As DataRow) As String
            If fieldDef Is Nothing OrElse Not fieldDef.Table.Columns.Contains("decimal") OrElse fieldDef.IsNull("decimal") Then Return ""
            Return CStr(fieldDef("decimal"))
        End Function

    End Class

End Namespace
