Imports System.Windows.Forms
Imports System.Data
Imports System.Math
Imports System.Collections.Generic
Imports IxviLor.TblDefManager
Imports IxviLor.Client.MIUltraDataGrid
Imports IxviLor.Client.MISourceComponent
Imports IxviLor.ClientGlobals
Imports Infragistics.Win.UltraWinGrid
Imports IxviLor.SharedGlobals

Namespace GallaLio
Partial Public Class MIQueryBuilder
    Inherits MIFormEventsBase

    ''' <summary>
    ''' Reads and writes pass straight through to queryEngine with no local copy. Unlike
    ''' SetCriteriaList, setting it leaves criteriaItems and the constructed filter untouched.
    ''' </summary>
    Private Property criteriaList As ArrayList
        Get
            Return queryEngine.GetCriteriaList
        End Get
        Set(ByVal value As ArrayList)
            queryEngine.SetCriteriaList(value)
        End Set
    End Property

    ''' <summary>
    ''' The setter keeps the engine in step but does not rebuild the field lists; SetContext does
    ''' that.
    ''' </summary>
    Public Property TableName() As String
        Get
            Return myTableName
        End Get
        Set(ByVal Value As String)
            myTableName = Value
            queryEngine.TableName = Value
        End Set
    End Property

    ''' <summary>
    ''' The steps run in a set order. The buttons are configured first, the finder is shown for the
    ''' field SetContext already selected, and the Report Parameter choice is added. Math criteria
    ''' are cleared before any saved filter is loaded, so the saved filter is applied to an empty
    ''' state.
    ''' </summary>
    Private Sub MIQueryBuilder_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ContextManager.ManagedForms.Add(Me)

        ' Hide the query filter if this is not a debug client
        If Not MIGlobalUtils.RunningInDebugConfiguration() Then
            queryFilter.Hide()
        End If

        If alertQueryMode Then
            btnDone.Text = rmLocal.GetString("caption.Save")
            btnEditFields.Show()
        Else
            btnBack.Hide()
            btnEditFields.Hide()
        End If

        ' cmbFieldName is only filled by SetContext, so SetContext must run before the form loads
        ' or this passes an empty value.
        ShowFinder(CStr(cmbFieldName.Value))

        ' The item value "ReportParam" is what GetFieldType treats the same way as "Value" when it
        ' picks a field type.
        If Not reportParameters Is Nothing Then
            If reportParameters.Count > 0 Then
                cmbCompareType.Items.Add(New Infragistics.Win.ValueListItem("ReportParam", "Report Parameter"))
                cmbDateCompareType.Items.Add(New Infragistics.Win.ValueListItem("ReportParam", "Report Parameter"))
            End If
        End If

        clearMathCriteria()

        ' A saved filter can only be found with an owner form, because the layout node is keyed by
        ' the owner's name, the grid's name, the table and the grid's Tag.
        If Not Owner Is Nothing Then
            Dim gridTag As String = ""
            If Not associatedGrid Is Nothing Then
                ' A grid with no Tag is looked up with an empty tag string rather than Nothing.
                If Not associatedGrid.Tag Is Nothing Then gridTag = CStr(associatedGrid.Tag)
                Dim node As System.Xml.XmlElement = MIConfigManager.LayoutInfo.FindGridNode(Owner.Name, CStr(associatedGrid.Name), myTableName, gridTag, False)
                If Not node Is Nothing Then
                    ' XmlElement.GetAttribute returns an empty string when the attribute is
                    ' absent, so a grid with no saved filter skips loading entirely.
                    Dim filterXml As String = node.GetAttribute("advancedFilterCriteria")
                    If Not String.IsNullOrEmpty(filterXml) Then
                        Dim doc As New System.Xml.XmlDocument
                        ' Malformed XML in the attribute raises an XmlException from LoadXml, and
                        ' nothing in this handler catches it.
                        doc.LoadXml(filterXml)
                        ' Load the filter data into the builder
                        FromXml(doc.DocumentElement, False)
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the engine's own list rather than a copy, as the criteriaList property also does.
    ''' </summary>
    Public Function GetCriteriaList() As ArrayList
        Return queryEngine.GetCriteriaList
    End Function

    ''' <summary>
    ''' The engine is updated first, then the list box is rebuilt from the engine's list, so row i
    ''' of criteriaItems shows criterion i. ConstructFilter runs last so the filter text reflects
    ''' the new list.
    ''' </summary>
    Public Sub SetCriteriaList(ByVal list As ArrayList)
        queryEngine.SetCriteriaList(list)

        criteriaItems.Items.Clear()
        For i As Integer = 0 To queryEngine.GetCriteriaList.Count - 1
            ' Every entry must be a FilterCriteria; any other object makes this CType throw
            ' InvalidCastException.
            Dim criteria As IxviLor.SharedGlobals.MIQuery.FilterCriteria = CType(queryEngine.GetCriteriaList(i), IxviLor.SharedGlobals.MIQuery.FilterCriteria)
            criteriaItems.Items.Add(criteria.displayCriteria)
        Next
        ConstructFilter()
    End Sub

    ' Same as above, but uses the list directly with a loop instead of an index
    Public Sub SetCriteriaList(ByVal theList As List(Of IxviLor.SharedGlobals.MIQuery.FilterCriteria))

        ' Unlike the ArrayList overload, the list box is filled from theList itself rather than
        ' read back from the engine.
        queryEngine.SetCriteriaList(theList)

        criteriaItems.Items.Clear()
        For Each crit As IxviLor.SharedGlobals.MIQuery.FilterCriteria In theList
            criteriaItems.Items.Add(crit.displayCriteria)
        Next
        ConstructFilter()
    End Sub


    ''' <summary>
    ''' Must run before the form loads. It fixes the source, table and grid that every field list
    ''' depends on. The table name is stored before SetFirstColFieldNames, which reads it, and the
    ''' first combo is filled before SetSecondColFieldNames, which reads cmbFieldName.Value.
    ''' </summary>
    Public Sub SetContext(ByVal source As MISourceComponent _
                , ByVal table As String _
                , ByVal grid As Object _
                , Optional ByVal title As String = "" _
                , Optional ByVal calcImmediate As Boolean = True _
                , Optional ByVal tableFinderFields As Array = Nothing _
                , Optional ByVal forDataSetExpression As Boolean = False _
                , Optional ByVal addedRelatedTableFields As List(Of RelatedTableField) = Nothing)

        ' Only when both source and grid are Nothing does the builder make its own source
        ' component for the table. In every other case the supplied source is used as given.
        If source Is Nothing AndAlso grid Is Nothing Then

            mySourceComponent = New MISourceComponent
            Dim c As New MyStructureClass
            c.TableName = table
            c.IsReadOnly = True
            c.PageSize = 1
            c.ImplicitList = ""
            mySourceComponent.ListCollection.Add(c)
            ' Building the dataset here is what gives DS.Tables(table) the columns the field lists
            ' enumerate.
            mySourceComponent.CreateDataSet(False, False)
        Else
            mySourceComponent = source
        End If
        myTableName = table
        queryEngine.TableName = table
        associatedGrid = grid
        calculateImmediate = calcImmediate
        queryEngine.calculateImmediate = calcImmediate
        myTableFinderFields = tableFinderFields
        queryEngine.forDSExpression = forDataSetExpression
        ' Passing Nothing keeps whatever AddedRelatedTableFieldsList already holds instead of
        ' clearing it.
        If Not addedRelatedTableFields Is Nothing Then
            Me.AddedRelatedTableFieldsList = addedRelatedTableFields
        End If
        ' With setDefault True, the first valid field becomes the selection, and the second list
        ' is then built from that field's type.
        SetFirstColFieldNames(True)
        SetSecondColFieldNames(CStr(cmbFieldName.Value), True)

        ' An empty title keeps the current Text. The table description is appended to whatever
        ' Text holds, so each call adds another suffix unless a title resets it first.
        If title.Length > 0 Then
            Text = title
        End If

        ' Add the table description to the form title
        Text &= " - " & MITblDefManager.GetTableDesc(table, False)

        ConstructFilter()
    End Sub

    ''' <summary>
    ''' Joins each criterion's displayCriteria with CRLF between entries and none after the last.
    ''' For example, three criteria A, B, C give "A" CRLF "B" CRLF "C", and an empty list gives "".
    ''' </summary>
    Public Function GetQueryForDisplay() As String
        Dim result As String = ""
        Dim firstCriteria As Boolean = True
        For i As Integer = 0 To queryEngine.GetCriteriaList.Count - 1
            Dim criteria As IxviLor.SharedGlobals.MIQuery.FilterCriteria = CType(queryEngine.GetCriteriaList(i), IxviLor.SharedGlobals.MIQuery.FilterCriteria)
            If firstCriteria Then
                firstCriteria = False
            Else
                result &= vbCrLf
            End If
            result &= criteria.displayCriteria
        Next
        Return result
    End Function

    ''' <summary>
    ''' Decides whether a column may be offered in a field list. The column must resolve in the
    ''' dataset table or through the related-field lookup, must have a field definition, must lack
    ''' the "H" attribute and must not be one of the three reserved names. When firstFieldColName is
    ''' given, it must also share its TYPE_NAME. For example, a candidate of TYPE_NAME "datetime" is
    ''' rejected when the first field has any other TYPE_NAME.
    ''' </summary>
    Private Function ValidColumn(ByVal colName As String, ByVal firstFieldColName As String) As Boolean
        Dim dCol As DataColumn
        ' Native data columns get this far.
        ' Have to do some extra checks to make sure related table field columns are okay.
        dCol = mySourceComponent.DS.Tables(myTableName).Columns(colName)
        If dCol Is Nothing Then
            dCol = MITblDefManager.GetDataColumn("", colName)
        End If
        If dCol Is Nothing Then Return False
        Dim namesRow As DataRow = MITblDefManager.GetFieldDef(myTableName, dCol.ColumnName, True)
        If namesRow Is Nothing Then Return False
        ' If field should be hidden, no need to perform normal validation.
        If CStr(namesRow.Item("ATTRIBUTES")).LastIndexOf("H") > -1 Then Return False
        ' Hide the rowVer, rCheck, and fldXml fields
        If dCol.ColumnName = "rowVer" Then Return False
        If dCol.ColumnName = "rCheck" Then Return False
        If dCol.ColumnName = "fldXml" Then Return False
        ' The first field list passes Nothing here; the second list passes the first combo's value
        ' so only same-typed fields qualify.
        If Not firstFieldColName Is Nothing Then
            Dim namesRow2 As DataRow = MITblDefManager.GetFieldDef(myTableName, firstFieldColName, True)
            If namesRow2 Is Nothing Then Return False
            If namesRow.Item("TYPE_NAME") <> namesRow2.Item("TYPE_NAME") Then Return False
        End If
        Return True
    End Function


    ''' <summary>
    ''' Fills cmbFieldName in three passes. The first pass follows the grid's column order, or the
    ''' table's when there is no grid. The second appends any remaining valid table columns. The
    ''' third appends related table fields. With setDefault, the first entry added becomes the
    ''' selection, and a related field can never become the default.
    ''' </summary>
    Private Sub SetFirstColFieldNames(ByVal setDefault As Boolean)
        Dim defaultFlag As Boolean = True
        cmbFieldName.Items.Clear()

        ' Cleared on every call so repeated calls don't hit duplicate keys on Add.
        _originalFieldsList.Clear()

        If associatedGrid Is Nothing Then
            For Each dCol As DataColumn In mySourceComponent.DS.Tables(myTableName).Columns
                If ValidColumn(dCol.ColumnName, Nothing) Then
                    Dim displayName As String = FieldDisplayName(dCol)
                    cmbFieldName.Items.Add(dCol.ColumnName, displayName)

                    ' The lists of available fields shouldn't be changed - just disabled if already selected.
                    _originalFieldsList.Add(dCol.ColumnName, displayName)

                    If defaultFlag And setDefault Then
                        cmbFieldName.Value = dCol.ColumnName
                        cmbFieldName.Text = displayName
                        defaultFlag = False
                    End If
                End If
            Next
        Else
            ' This is an exact type comparison, so an instance of a class derived from either grid
            ' type matches neither branch. For such a grid only the dataset pass below fills the
            ' list.
            If associatedGrid.GetType Is GetType(MIUltraDataGrid) Then
                For Each col As UltraGridColumn In CType(associatedGrid, MIUltraDataGrid).DisplayLayout.Bands(0).Columns
                    ' A column hidden in the grid is skipped here and not recorded, so the dataset
                    ' pass below still adds it if it is a valid table column.
                    If ValidColumn(col.Key, Nothing) And Not col.Hidden Then
                        Dim displayName As String = FieldDisplayName(col.Key, col.Header.Caption)
                        cmbFieldName.Items.Add(col.Key, displayName)

                        ' Add a copy of the field names we actually added to the dropdown so logic can be performed later
                        ' on which fields need to be re-added, once any were fields were selected for comparison.
                        ' The lists of available fields shouldn't be changed - just disabled if already selected.
                        _originalFieldsList.Add(col.Key, displayName)

                        If defaultFlag And setDefault Then
                            cmbFieldName.Value = col.Key
                            cmbFieldName.Text = displayName
                            defaultFlag = False
                        End If
                    End If
                Next
            ElseIf associatedGrid.GetType Is GetType(System.Windows.Forms.DataGrid) Then
                ' The DataGrid must have a table style whose mapping name equals myTableName for
                ' this lookup to return column styles.
                For Each col As DataGridColumnStyle In CType(associatedGrid, DataGrid).TableStyles(myTableName).GridColumnStyles
                    If ValidColumn(col.MappingName, Nothing) Then
                        Dim displayName As String = FieldDisplayName(col.MappingName, col.HeaderText)
                        cmbFieldName.Items.Add(col.MappingName, displayName)

                        ' Add a copy of the field names we actually added to the dropdown so logic can be performed later
                        ' on which fields need to be re-added, once any were fields were selected for comparison.
                        ' The lists of available fields shouldn't be changed - just disabled if already selected.
                        _originalFieldsList.Add(col.MappingName, displayName)

                        If defaultFlag And setDefault Then
                            cmbFieldName.Value = col.MappingName
                            cmbFieldName.Text = displayName
                            defaultFlag = False
                        End If
                    End If
                Next
            End If
        End If

        ' for any other data columns that don't have a corresponding field name in displayedColumnsList,
        ' use the column Name property as both the data value and the display text
        For Each dCol As DataColumn In mySourceComponent.DS.Tables(myTableName).Columns
            ' Skipping names already recorded keeps each column in the combo once and keeps the
            ' dictionary's Add from throwing.
            If Not _originalFieldsList.ContainsKey(dCol.ColumnName) Then
                If ValidColumn(dCol.ColumnName, Nothing) Then
                    Dim displayName As String = FieldDisplayName(dCol)
                    cmbFieldName.Items.Add(dCol.ColumnName, displayName)

                    ' The lists of available fields shouldn't be changed - just disabled if already selected.
                    _originalFieldsList.Add(dCol.ColumnName, displayName)

                    If defaultFlag And setDefault Then
                        cmbFieldName.Value = dCol.ColumnName
                        cmbFieldName.Text = displayName
                        defaultFlag = False
                    End If
                End If
            End If
        Next

        ' Now add the extra related table fields if the user has added any.
        ' Have to use a field name that the source component knows how to link to in these cases.
        ' See new RelatedTableFields type.
        For Each relatedTableField As RelatedTableField In Me.AddedRelatedTableFieldsList
            ' Related fields go into the combo only, not into _originalFieldsList, and always come
            ' after every table column.
            cmbFieldName.Items.Add(relatedTableField.Name, FieldDisplayName(relatedTableField.Name, relatedTableField.Value))
        Next

    End Sub

    ''' <summary>
    ''' Fills cmbReportParamNames with the report parameters that are comparable to the given field.
    ''' A field may name its own table in the form "a@T2&gt;F": splitting on '&gt;' gives field F,
    ''' and splitting the left part on '@' gives table T2. A left part with no '@' makes parts(1)
    ''' out of range.
    ''' </summary>
    Private Sub SetReportParamNames(ByVal fieldTable As String, ByVal fieldName As String)

        cmbReportParamNames.Items.Clear()

        ' Look for a "parent" table on the field name
        Dim parts As String() = fieldName.Split(">"c)
        If parts.Length > 1 Then
            fieldName = parts(1)
            parts = parts(0).Split("@"c)
            fieldTable = parts(1)
        End If

        Dim namesRow As DataRow = MITblDefManager.GetFieldDef(fieldTable, fieldName, False)

        If Not namesRow Is Nothing Then
            ' First check the type of the current field
            Dim fieldTypeName As String = CStr(namesRow.Item("TYPE_NAME"))
            ' Normalizes a plain mask to "@" & fieldTable & "," & fieldName. For example, a mask
            ' "X" on field F of table T becomes "@T,F". Blank masks, Nothing, and masks starting
            ' with "|" or "@" are left as they are. Parameters get the same treatment with their
            ' own table, so two masks compare equal below only when they normalize to the same
            ' text.
            Dim fieldMasks As String = MITblDefManager.GetFieldMask(fieldTable, fieldName, False)

            ' Turn technique id into a proper field mask
            If Not fieldMasks Is Nothing Then
                If Not fieldMasks.Trim.Length = 0 Then
                    If Not fieldMasks.StartsWith("|") Then
                        If Not fieldMasks.StartsWith("@") Then
                            fieldMasks = "@" & fieldTable & "," & fieldName
                        End If
                    End If
                End If
            End If

            ' Next check it the current field has a presents list
            Dim presentsList As String = Nothing
            ' A DBNull or whitespace-only presents list stays Nothing, so the comparison below
            ' treats both cases alike.
            If Not IsDBNull(namesRow.Item("PRESENTS_LIST")) Then
                If namesRow.Item("PRESENTS_LIST").trim.length > 0 Then
                    presentsList = CStr(namesRow.Item("PRESENTS_LIST"))
                End If
            End If

            ' Add the report parameters if they are the same type as the field
            If reportParameters Is Nothing Then Exit Sub

            For Each paramInfo As IxviLor.SharedGlobals.MIQuery.ReportParamInfo In reportParameters

                ' namesRow is reused for the parameter's field, so the current field's row is no
                ' longer available after this point. This line assumes every parameter field has a
                ' definition.
                namesRow = MITblDefManager.GetFieldDef(paramInfo.tableName, paramInfo.paramField, False)
                Dim paramFieldTypeName As String = CStr(namesRow.Item("TYPE_NAME"))
                Dim paramFieldMasks As String = MITblDefManager.GetFieldMask(paramInfo.tableName, paramInfo.paramField, False)

                ' Turn technique id into a proper field mask
                If Not paramFieldMasks Is Nothing Then
                    If Not paramFieldMasks.Trim.Length = 0 Then
                        If Not paramFieldMasks.StartsWith("|") Then
                            If Not paramFieldMasks.StartsWith("@") Then
                                paramFieldMasks = "@" & paramInfo.tableName & "," & paramInfo.paramField
                            End If
                        End If
                    End If
                End If

                ' Finally check if the report param has a presents list
                Dim paramPresentsList As String = Nothing
                If Not IsDBNull(namesRow.Item("PRESENTS_LIST")) Then
                    If namesRow.Item("PRESENTS_LIST").trim.length > 0 Then
                        paramPresentsList = CStr(namesRow.Item("PRESENTS_LIST"))
                    End If
                End If

                ' The tests run in order and the first match decides. Two datetime fields always
                ' match. The same field name matches regardless of table. Two non-blank masks must
                ' be equal. Otherwise both masks must be Nothing, with the same TYPE_NAME and the
                ' same presents list.
                If fieldTypeName = "datetime" AndAlso paramFieldTypeName = "datetime" Then
                    cmbReportParamNames.Items.Add(New Infragistics.Win.ValueListItem(paramInfo.paramName, paramInfo.paramName & " (" & paramInfo.caption & ")"))
                ElseIf fieldName = paramInfo.paramField Then
                    cmbReportParamNames.Items.Add(New Infragistics.Win.ValueListItem(paramInfo.paramName, paramInfo.paramName & " (" & paramInfo.caption & ")"))
                ElseIf Not fieldMasks Is Nothing AndAlso fieldMasks.Trim.Length > 0 AndAlso Not paramFieldMasks Is Nothing AndAlso paramFieldMasks.Trim.Length > 0 Then
                    If fieldMasks = paramFieldMasks Then
                        cmbReportParamNames.Items.Add(New Infragistics.Win.ValueListItem(paramInfo.paramName, paramInfo.paramName & " (" & paramInfo.caption & ")"))
                    End If
                Else
                    ' A whitespace-only mask on one side and Nothing on the other reaches this
                    ' Else but fails this test, so that parameter is not offered.
                    If fieldMasks Is Nothing AndAlso paramFieldMasks Is Nothing Then
                        If fieldTypeName = paramFieldTypeName Then
                            ' Only add the report parameter if it has the same presentslist as the current field (can be null)
                            If presentsList Is Nothing AndAlso paramPresentsList Is Nothing _
                                            OrElse presentsList IsNot Nothing AndAlso paramPresentsList IsNot Nothing AndAlso _
                                                    presentsList = paramPresentsList Then
                                cmbReportParamNames.Items.Add(New Infragistics.Win.ValueListItem(paramInfo.paramName, paramInfo.paramName & " (" & paramInfo.caption & ")"))
                            End If
                        End If
                    End If
                End If

            Next
        End If

    End Sub


    ''' <summary>
    ''' Set up the second combo box to contain fields that can be compared to the main comparison
    ''' field.
    ''' </summary>
    ''' <param name="fieldName">Main combo box field name</param>
    Private Sub SetSecondColFieldNames(ByVal fieldName As String, ByVal setDefault As Boolean)
        ' dCol2 is the first field's column. The grid branches and the last pass compare candidate
        ' DataTypes against it, and it falls back to the related-field lookup when the table lacks
        ' it.
        Dim dCol2 As DataColumn = mySourceComponent.DS.Tables(myTableName).Columns(fieldName)
        ' Records names added by the first pass so the dataset pass below doesn't add them again.
        Dim fieldAdded As New Hashtable
        Dim defaultFlag As Boolean = True
        Dim dCol As DataColumn

        If dCol2 Is Nothing Then
            dCol2 = MITblDefManager.GetDataColumn("", fieldName)
        End If

        cmbFieldName2.Items.Clear()
        ' Without a grid, candidates are filtered only by ValidColumn's TYPE_NAME match, so the
        ' selected first field itself appears here too. The grid branches and the last pass also
        ' require the same DataType and a different name.
        If associatedGrid Is Nothing Then
            For Each dCol In mySourceComponent.DS.Tables(myTableName).Columns
                If ValidColumn(dCol.ColumnName, CStr(cmbFieldName.Value)) Then
                    Dim displayName As String = FieldDisplayName(dCol)
                    cmbFieldName2.Items.Add(dCol.ColumnName, displayName)
                    fieldAdded.Add(dCol.ColumnName, displayName)
                    If defaultFlag And setDefault Then
                        cmbFieldName2.Value = dCol.ColumnName
                        cmbFieldName2.Text = displayName
                        defaultFlag = False
                    End If
                End If
            Next
        Else
            If associatedGrid.GetType Is GetType(MIUltraDataGrid) Then
                For Each col As UltraGridColumn In CType(associatedGrid, MIUltraDataGrid).DisplayLayout.Bands(0).Columns
                    If ValidColumn(col.Key, CStr(cmbFieldName.Value)) And Not col.Hidden Then
                        ' Is compares the Type objects, so the grid column's runtime type must be
                        ' exactly the first field's type.
                        If col.DataType Is dCol2.DataType Then
                            If col.Key <> fieldName Then
                                Dim displayName As String = FieldDisplayName(col.Key, col.Header.Caption)
                                cmbFieldName2.Items.Add(col.Key, displayName)
                                fieldAdded.Add(col.Key, displayName)
                                If defaultFlag And setDefault Then
                                    cmbFieldName2.Value = col.Key
                                    cmbFieldName2.Text = displayName
                                    defaultFlag = False
                                End If
                            End If
                        End If
                    End If
                Next
            ElseIf associatedGrid.GetType Is GetType(System.Windows.Forms.DataGrid) Then
                For Each col As DataGridColumnStyle In CType(associatedGrid, DataGrid).TableStyles(myTableName).GridColumnStyles
                    If ValidColumn(col.MappingName, CStr(cmbFieldName.Value)) Then
                        ' If() with two arguments takes the dataset column and falls back to the
                        ' related-field lookup when it is Nothing, mirroring how dCol2 was
                        ' resolved.
                        If If(mySourceComponent.DS.Tables(myTableName).Columns(col.MappingName), MITblDefManager.GetDataColumn("", col.MappingName)).DataType Is dCol2.DataType Then
                            If col.MappingName <> fieldName Then
                                Dim displayName As String = FieldDisplayName(col.MappingName, col.HeaderText)
                                cmbFieldName2.Items.Add(col.MappingName, displayName)
                                fieldAdded.Add(col.MappingName, displayName)
                                If defaultFlag And setDefault Then
                                    cmbFieldName2.Value = col.MappingName
                                    cmbFieldName2.Text = displayName
                                    defaultFlag = False
                                End If
                            End If
                        End If
                    End If
                Next
            End If
        End If

        ' for any other data columns that don't have a corresponding field name in displayedColumnsList,
        ' use the column Name property as both the data value and the display text
        For Each dCol In mySourceComponent.DS.Tables(myTableName).Columns
            ' A table column is skipped if it was already added, fails ValidColumn, is the first
            ' field itself, or has a different DataType than dCol2. Columns added in this pass are
            ' not put into fieldAdded, which is no longer read afterwards.
            Dim skipThisColumn As Boolean = fieldAdded.ContainsKey(dCol.ColumnName)
            If Not ValidColumn(dCol.ColumnName, CStr(cmbFieldName.Value)) Then
                skipThisColumn = True
            End If
            If dCol.ColumnName = fieldName Then
                skipThisColumn = True
            End If
            If dCol.DataType IsNot dCol2.DataType Then
                skipThisColumn = True
            End If
            If Not skipThisColumn Then
                Dim displayName As String = FieldDisplayName(dCol)
                cmbFieldName2.Items.Add(dCol.ColumnName, displayName)
                If defaultFlag And setDefault Then
                    cmbFieldName2.Value = dCol.ColumnName
                    cmbFieldName2.Text = displayName
                    defaultFlag = False
                End If
            End If
        Next

        'Now add any related table fields that have been selected
        For Each relatedTableField In From field As RelatedTableField In Me.AddedRelatedTableFieldsList Where field.Name <> fieldName
            cmbFieldName2.Items.Add(relatedTableField.Name, FieldDisplayName(relatedTableField.Name, relatedTableField.Value))
        Next

        ' This runs after the second list is rebuilt, so each extra comparison row sees the
        ' current entries. Each row's control in column 2 is passed to
        ' copySecondColumnFieldsToMathCriteria.
        If Me.tlpAddRemoveExtraFieldsLeftSide.Visible Then
            'Re-set the values of all of the extra comparison rows values
            For index As Integer = 0 To Me.tlpExtraComparisonFieldsLeftSide.RowCount - 1
                copySecondColumnFieldsToMathCriteria(Me.tlpExtraComparisonFieldsLeftSide.GetControlFromPosition(2, index))
            Next
        End If

    End Sub

    ''' <summary>
    ''' With state False, the normal compare combo is restored and the date controls are hidden,
    ''' whatever type says. With state True, the date compare combo takes the normal combo's place,
    ''' and type picks what goes on the value row: "RelativeDate" shows the today label, the number
    ''' and the span, "Value" shows the date picker, and anything else shows the second field combo.
    ''' </summary>
    Public Sub ShowDateFields(ByVal type As String, ByVal state As Boolean)
        ' If state is false, change visible fields back to original
        If Not state Then
            cmbCompareType.Visible = True
            cmbDateCompareType.Visible = False

            todayLabel.Visible = False
            datePicker.Visible = False
            relativeDateValue.Visible = False
            cmbRelativeDateSpan.Visible = False

            ' Move cmbFieldName2 to original spot
            cmbFieldName2.Location = testValue.Location
            Exit Sub
        End If

        'Hide the normal comparison combo box and display the cmdDateCompareType
        ' which only allows "=" and "<>" compare types
        cmbCompareType.Visible = False
        cmbDateCompareType.Location = cmbCompareType.Location
        cmbDateCompareType.Visible = True


        If type = "RelativeDate" Then
            'If the field type is relative date, adjust the controls to show cmbDateCompareType, 
            '                               relativeDateValue and cmbRelativeDateSpan
            todayLabel.Location = New System.Drawing.Point(todayLabel.Location.X, testValue.Location.Y)
            todayLabel.Visible = True

            datePicker.Visible = False

            relativeDateValue.Location = New System.Drawing.Point(relativeDateValue.Location.X, testValue.Location.Y)
            relativeDateValue.Visible = True

            cmbRelativeDateSpan.Location = New System.Drawing.Point(cmbRelativeDateSpan.Location.X, testValue.Location.Y)
            cmbRelativeDateSpan.Visible = True

            cmbFieldName2.Visible = False

        ElseIf type = "Value" Then
            'If the field type is date, adjust the controls to show cmbDateCompareType, 
            '                               datePicker
            todayLabel.Visible = False

            ' The hidden today label's X is reused, so the date picker starts where the
            ' relative-date controls would.
            datePicker.Location = New System.Drawing.Point(todayLabel.Location.X, testValue.Location.Y)
            datePicker.Visible = True

            relativeDateValue.Visible = False
            cmbRelativeDateSpan.Visible = False
            cmbFieldName2.Visible = False

        Else 'Current User or Current User and ReportParam, only show cmbDateCompareType
            todayLabel.Visible = False
            datePicker.Visible = False
            relativeDateValue.Visible = False
            cmbRelativeDateSpan.Visible = False

            ' Move cmbFieldName2 to cmbDateCompareType's location
            cmbFieldName2.Location = New System.Drawing.Point(todayLabel.Location.X, testValue.Location.Y)
            cmbFieldName2.Visible = True

            Exit Sub
        End If
    End Sub


    ''' <summary>
    ''' Works out which kind of value the first field needs for the chosen comparison. "Value" and
    ''' "ReportParam" yield Boolean, ISODate, String, Date, Numeric or Choice. "RelativeDate" yields
    ''' ISODate or Date, and everything else yields "Compare". The result is stored in fieldType and
    ''' returned.
    ''' </summary>
    Private Function GetFieldType() As String
        ' Determine the field type as a string, to drive allowed compare types
        Dim fieldName As String = CStr(cmbFieldName.Value)
        Dim dCol As DataColumn = mySourceComponent.DS.Tables(myTableName).Columns(fieldName)
        If dCol Is Nothing Then
            dCol = MITblDefManager.GetDataColumn("", fieldName)
        End If
        ' dCol and namesRow are used without checks here, so cmbFieldName.Value must name a column
        ' that resolves and has a field definition, as ValidColumn ensures for listed fields.
        Dim namesRow As DataRow = MITblDefManager.GetFieldDef(myTableName, dCol.ColumnName, True)

        Dim isDate As Boolean
        isDate = namesRow.Item("ATTRIBUTES").IndexOf("D") > -1

        Dim compareType As String
        ' The date compare combo is read only while visible, which is while ShowDateFields has it
        ' in place of the normal compare combo.
        If cmbDateCompareType.Visible Then
            compareType = CStr(cmbDateCompareType.Value)
        Else
            compareType = CStr(cmbCompareType.Value)
        End If
        If compareType = "Value" OrElse compareType = "ReportParam" Then
            ' The .NET type is tested before TYPE_NAME. For example, a String column whose
            ' ATTRIBUTES contain "D" yields "ISODate" even though it holds a date.
            If dCol.DataType.Name.Equals("Boolean") Then
                fieldType = "Boolean"
            ElseIf dCol.DataType.Name.Equals("String") Then
                If isDate Then
                    fieldType = "ISODate"
                Else
                    fieldType = "String"
                End If
            ElseIf namesRow.Item("TYPE_NAME") = "datetime" Then
                fieldType = "Date"
            ElseIf namesRow.IsNull("PRESENTS_LIST") Or namesRow.IsNull("PRESENTS_VALUES") Then
                fieldType = "Numeric"
            Else
                fieldType = "Choice"
            End If
        ElseIf compareType = "RelativeDate" Then
            ' A relative date on a String column marked "D" is compared as ISODate text; any other
            ' column is treated as a real date.
            If isDate Then
                fieldType = "ISODate"
            Else
                fieldType = "Date"
            End If
        ElseIf compareType = "CurrentUser" Then
            fieldType = "Compare"
        Else
            fieldType = "Compare"
        End If

        Return fieldType
    End Function

End Class
End Namespace
