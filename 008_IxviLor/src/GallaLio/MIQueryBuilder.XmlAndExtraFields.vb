Option Strict Off
Option Explicit On
Imports IxviLor.SharedGlobals.MIQuery
Imports Infragistics.Win.UltraWinEditors
Imports IxviLor.Client.MISourceComponent
Imports IxviLor.ClientGlobals
Imports IxviLor.SharedGlobals
Imports IxviLor.TblDefManager
Imports System.Collections.Generic
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Data
Imports System.Text
Imports IxviLor
Namespace GallaLio
Partial Public Class MIQueryBuilder
    Inherits MIFormEventsBase

#Region " Windows Form Designer generated code "

#End Region

    Public Delegate Sub FinderClickEventHandler(ByVal field As String)

    ''' <summary>
    ''' Rewrites the stored filter for one report parameter under
    ''' reportParamSettings/reports/report/parameters/parameter, creating each missing level (the
    ''' True argument), then saves the user config to disk.
    ''' </summary>
    Public Sub SaveReportFilterInfo(ByVal reportName As String, ByVal paramName As String)
        Dim reportParamSettings As Xml.XmlElement

        reportParamSettings = ClientGlobals.MIConfigManager.GetUserConfigSettingNode("reportParamSettings")
        reportParamSettings = ClientGlobals.MIConfigManager.GetUserConfigSubNode("reports", reportParamSettings, True)
        reportParamSettings = ClientGlobals.MIConfigManager.GetUserConfigNamedSubNode(reportName, "report", reportParamSettings, True)
        reportParamSettings = ClientGlobals.MIConfigManager.GetUserConfigSubNode("parameters", reportParamSettings, True)
        reportParamSettings = ClientGlobals.MIConfigManager.GetUserConfigNamedSubNode(paramName, "parameter", reportParamSettings, True)

        ' Clears the parameter node first so ToXml writes into an empty node and only the latest
        ' filter is kept, never a second copy.
        reportParamSettings.InnerXml = ""
        ToXml(ClientGlobals.MIConfigManager.UserConfig, reportParamSettings)
        ClientGlobals.MIConfigManager.SaveUserConfig()
    End Sub

    ''' <summary>
    ''' Read-only lookup of the same path SaveReportFilterInfo writes; returns Nothing as soon as a
    ''' level is missing instead of creating the report or parameter nodes.
    ''' </summary>
    Public Shared Function ReportFilterInfoNode(ByVal reportName As String, ByVal paramName As String) As Xml.XmlElement
        Dim reportParamSettings As Xml.XmlElement

        reportParamSettings = ClientGlobals.MIConfigManager.GetUserConfigSettingNode("reportParamSettings")
        reportParamSettings = ClientGlobals.MIConfigManager.GetUserConfigSubNode("reports", reportParamSettings, False)
        If reportParamSettings Is Nothing Then Return Nothing
        reportParamSettings = ClientGlobals.MIConfigManager.GetUserConfigNamedSubNode(reportName, "report", reportParamSettings, False)
        If reportParamSettings Is Nothing Then Return Nothing
        reportParamSettings = ClientGlobals.MIConfigManager.GetUserConfigSubNode("parameters", reportParamSettings, False)
        If reportParamSettings Is Nothing Then Return Nothing
        reportParamSettings = ClientGlobals.MIConfigManager.GetUserConfigNamedSubNode(paramName, "parameter", reportParamSettings, False)
        If reportParamSettings Is Nothing Then Return Nothing

        Return reportParamSettings
    End Function


    ''' <summary>
    ''' Restores a saved filter by reading the exportedQuery child of the parameter node; True makes
    ''' the saved table name replace the current one, and nothing happens if no filter was saved.
    ''' </summary>
    Public Sub GetReportFilterInfo(ByVal reportName As String, ByVal paramName As String)
        Dim reportParamSettings As Xml.XmlElement = ReportFilterInfoNode(reportName, paramName)
        If reportParamSettings IsNot Nothing Then
            reportParamSettings = ClientGlobals.MIConfigManager.GetUserConfigSubNode("exportedQuery", reportParamSettings, False)
            If reportParamSettings IsNot Nothing Then FromXml(reportParamSettings, True)
        End If
    End Sub

    ''' <summary>
    ''' Writes the current filter to a file the user picks; only Cancel is treated as abort.
    ''' </summary>
    Private Sub ExportQuery()
        SaveFileDialog1.Filter = "SBM filter files (*.sbmx)|*.sbmx|XML files (*.xml)|*.xml"
        Dim dlgResult As DialogResult = SaveFileDialog1.ShowDialog
        If dlgResult <> DialogResult.Cancel Then
            Dim sFileName As String = SaveFileDialog1.FileName
            Dim myDoc As New Xml.XmlDocument()
            ' A new XmlDocument has no root element yet, so DocumentElement is Nothing here;
            ' ImportQuery later requires the file's root to be named exportedQuery.
            ToXml(myDoc, myDoc.DocumentElement)
            Using writer As New Xml.XmlTextWriter(sFileName, Nothing)
                ' Indented output only affects layout; FromXml reads elements by name either way.
                writer.Formatting = Xml.Formatting.Indented    ' indent the XML
                myDoc.Save(writer)
            End Using

        End If
    End Sub

    ''' <summary>
    ''' Applies a serialized filter from the children of parent, handled in document order, then
    ''' rebuilds the filter with ConstructFilter; a version or table rejection returns before
    ''' ConstructFilter, but elements read before it stay applied.
    ''' </summary>
    Public Sub FromXml(ByVal parent As Xml.XmlElement, ByVal getTablefromXML As Boolean)
        Dim node As Xml.XmlNode
        Dim criteria As FilterCriteria

        For Each node In parent.ChildNodes
            Select Case node.Name
                Case "SBMversion"
                    ' Only the major.minor pair is checked, so any build suffix is accepted; see
                    ' IsValidXMLVersion.
                    If Not IsValidXMLVersion(node.InnerText) Then
                        MsgBox(rmLocal.GetString("InvalidQueryImportVersion"), MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation)
                        Exit Sub
                    End If

                Case "tableName"
                    ' True when loading from user settings (table taken from the XML); False on
                    ' file import, where the file must match the table already open.
                    If getTablefromXML Then
                        ' set table name and assign query table name
                        myTableName = node.InnerText
                        queryEngine.TableName = myTableName
                    Else
                        If myTableName <> node.InnerText Then
                            MsgBox(rmLocal.GetString("InvalidQueryImportTable"), MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation)
                            Exit Sub
                        End If
                    End If
                Case "filterParts"
                    ' Replaces the list and the list box together, so item i in criteriaItems
                    ' always shows criteriaList(i).
                    criteriaList = New ArrayList
                    criteriaItems.Items.Clear()
                    For Each node2 As Xml.XmlNode In node.ChildNodes()
                        If node2.Name = "filterPart" Then
                            criteria = New FilterCriteria
                            criteria.FromXml(node2)
                            criteriaList.Add(criteria)
                            criteriaItems.Items.Add(criteria.displayCriteria)
                        End If
                    Next
                Case "addedRelatedTableFields"
                    ' Replaces the added related-table fields rather than merging them, so an
                    ' import with an empty element leaves none.
                    AddedRelatedTableFieldsList = New List(Of RelatedTableField)
                    For Each n2 As Xml.XmlNode In node.ChildNodes
                        If n2.Name = "relatedTableField" Then
                            Dim field As New RelatedTableField
                            field.FromXml(n2)
                            AddedRelatedTableFieldsList.Add(field)
                        End If
                    Next
            End Select
        Next

        ConstructFilter()
    End Sub

    ''' <summary>
    ''' Accepts a version when its first two dot-separated parts form one of the listed pairs; for
    ''' example "6.2.15" is checked as "6.2" and accepted, while "6.5" is rejected.
    ''' </summary>
    Public Shared Function IsValidXMLVersion(ByVal testVersion As String) As Boolean
        'Validate the xml version number: the version number can be changed to return a different xml document.
        'parse the version number supplied into its major and minor numbers (using the format X.Y) and ignore
        Dim components() As String = testVersion.Split(".")
        Select Case components(0) + "." + components(1)
            Case "1.0", "1.5", "2.0", "2.5", "2.8", "3.0", "4.0", "4.2", "5.0", "6.0", "6.1", "6.2", "6.3", "6.4"
                Return True
            Case Else
                Return False
        End Select
    End Function

    ''' <summary>
    ''' Loads a filter file chosen by the user and applies it only when the root element is
    ''' exportedQuery and, through FromXml with False, when its table matches myTableName.
    ''' </summary>
    Private Sub ImportQuery()
        Dim sFileName As String

        OpenFileDialog1.Filter = "SBM filter files (*.sbmx)|*.sbmx|XML files (*.xml)|*.xml"
        If OpenFileDialog1.ShowDialog() <> DialogResult.Cancel Then
            sFileName = OpenFileDialog1.FileName
            Dim myDoc As New Xml.XmlDocument()
            myDoc.Load(sFileName)

            If myDoc.DocumentElement.Name <> "exportedQuery" Then
                MsgBox(rmLocal.GetString("InvalidQueryImportFile"), MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation)
                Exit Sub
            End If

            FromXml(myDoc.DocumentElement, False)
        End If

    End Sub

    Private Sub btnExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExport.Click
        ExportQuery()
    End Sub

    Private Sub btnImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImport.Click
        ImportQuery()
    End Sub

    ''' <summary>
    ''' Adjusts the value editor to the chosen string operator: null tests need no value, text
    ''' searches need free text, and the remaining operators use the field's own input mask.
    ''' </summary>
    Private Sub cmbStringOperator_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbStringOperator.ValueChanged
        ' IS NULL and IS NOT NULL compare against nothing, so the value box and the compare-type
        ' combo are hidden.
        If New String() {"IS NOT NULL", "IS NULL"}.Contains(CStr(cmbStringOperator.Value)) Then
            testValue.Hide()
            cmbCompareType.Hide()
        ElseIf New String() {"Contains", "DoesNotContain", "StartsWith"}.Contains(CStr(cmbStringOperator.Value)) Then
            testValue.Visible = True
            ' Contains, DoesNotContain and StartsWith take partial text, so any field mask is
            ' dropped to allow typing fragments.
            testValue.InputMask = ""
            cmbCompareType.Show()
        Else
            testValue.Visible = True
            cmbCompareType.Show()
            ' The mask is rebuilt only when empty, i.e. after a text-search operator cleared it or
            ' no mask was set yet.
            If testValue.InputMask = "" And Not mySourceComponent Is Nothing Then
                ' get the field's input mask
                Dim fieldName As String = cmbFieldName.Value
                Dim col As DataColumn = mySourceComponent.DS.Tables(myTableName).Columns(fieldName)
                If col Is Nothing Then
                    ' DS.Tables.Columns won't have the selected column for filtering on a related table
                    col = MITblDefManager.GetDataColumn("", fieldName)
                End If
                ' Field definition row that holds the MASK column; a mask is applied only to
                ' String columns whose MASK is not DBNull.
                Dim row As DataRow = MITblDefManager.GetFieldDef(myTableName, fieldName, True)
                If col.DataType.Name.Equals("String") AndAlso Not IsDBNull(row("MASK")) Then
                    testValue.InputMask = row("MASK")
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds "description: caption" for a field outside the data set. A reverse field such as
    ''' "K1,K2@RT&gt;F" splits at '&gt;' and '@' into key list "K1,K2" and table RT; with friendly
    ''' names "Cust No" and "Ship No" and RT described as "Orders" the result is "Cust No, Ship No
    ''' Orders: caption".
    ''' </summary>
    Private Function FieldDisplayName(ByVal field As String, ByVal caption As String) As String
        ' FIELD DISPLAY NAMES:
        ' A field is only passed here if it does not appear in the data set 
        ' (thus the server ran a separate query to return the field values.) This 
        ' means that the field is in a related table or in the reverse related table.  
        ' It may also be a reverse field name, flagged with a '@'. (This is what GetPromptFields returns in the list box)
        Dim tableName As String
        Dim ret As String

        Dim delim As Integer = field.IndexOf("@")
        Dim reverseKey As String = Nothing
        Dim rt As String = Nothing
        Dim fieldNames As String = Nothing
        ' Without '@' the field belongs to the main table, so the main table's description is used
        ' and cached under myTableName.
        If delim = -1 Then
            tableName = myTableName
        Else
            Dim pieces() As String
            pieces = field.Split(">")
            reverseKey = pieces(0)
            Dim pieces2() As String
            pieces2 = pieces(0).Split("@")
            rt = pieces2(1)             ' The reverse related tablename
            fieldNames = pieces2(0)     ' The list of keys of the main table for the related query.
            ' The whole text before '>' is the cache key, so the same reverse table reached
            ' through different keys gets separate descriptions.
            tableName = reverseKey
        End If
        ' Get the related table descriptions and the key fields if this is a reverse related table
        ' description ( eg. "Orders for Order Ship To", "Shipping Address for Ship To." ) etc.
        Dim desc As String = ""
        ' ContainsKey guards the later Add, which would throw on a duplicate Hashtable key.
        If tableDisplayNames.ContainsKey(tableName) Then
            desc = CStr(tableDisplayNames(tableName))
        Else
            ' reverse relationship
            If Not reverseKey Is Nothing Then
                ' build the key fields of the main table for the relationship in question
                Dim fieldNameList As String() = fieldNames.Split(",")
                For Each fld As String In fieldNameList
                    If desc.Length > 0 Then
                        desc &= ", "
                    End If
                    desc &= MITblDefManager.GetFieldFriendlyName(myTableName, fld)
                Next
                Dim reverseTableDesc As String = MITblDefManager.GetTableDesc(rt, True)
                ' Hence we get Orders for Order Ship To.
                desc = desc & " " & reverseTableDesc
            Else
                desc = MITblDefManager.GetTableDesc(myTableName, True)
                ' With no description the bare caption is returned and nothing is cached, so the
                ' lookup is repeated on the next call.
                If desc Is Nothing Then
                    Return caption
                End If
            End If
            tableDisplayNames.Add(tableName, desc)
        End If

        Return desc & ": " & caption
    End Function

    ''' <summary>
    ''' Overload for a data-set column: takes the caption from the IXVILOR_NAME column of the field
    ''' definition and formats it like the string overload.
    ''' </summary>
    Private Function FieldDisplayName(ByVal col As DataColumn) As String
        Dim colInfo As DataRow = MITblDefManager.GetFieldDef(myTableName, col.ColumnName, True)
        Dim field As String = col.ColumnName
        Dim caption As String = colInfo("IXVILOR_NAME")
        Return FieldDisplayName(field, caption)
    End Function

    ''' <summary>
    ''' Setting Handled keeps the help request from also reaching parent controls, so only this
    ''' topic opens.
    ''' </summary>
    Private Sub MIQueryBuilder_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        ' Invoke HTML Help.
        Help.ShowHelp(Me, HelpIndex.HelpFileName, HelpNavigator.TopicId, HelpIndex.MIQueryBuilder_base)
        ' Indicate that the help event was handled
        hlpevent.Handled = True
    End Sub


    Private Sub btnBack_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBack.Click
        back = True
        DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Runs on focus and on click: keeps the caret and selection within the characters actually
    ''' typed into the masked box, not the empty mask positions after them.
    ''' </summary>
    Private Sub testValue_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles testValue.GotFocus, testValue.Click
        Dim selStart As Integer = testValue.SelectionStart
        Dim selLength As Integer = testValue.SelectionLength

        testValue.SelectionLength = 0
        testValue.SelectionStart = 0

        'get the index for the last edited char in the text box
        Dim lastCharIndex As Integer
        ' Scans from the end for the last non-null display character; lastCharIndex is one past it
        ' and stays 0 when nothing is typed.
        For index As Integer = testValue.DisplayChars.Count - 1 To 0 Step -1
            If testValue.DisplayChars(index).Char <> Chars.NullChar Then
                lastCharIndex = index + 1
                Exit For
            End If
        Next index

        ' Example: 10 mask positions with 4 typed gives lastCharIndex 4; a click at 7 moves the
        ' caret to 4 with no selection, and a selection from 2 of length 5 is cut to length 2.
        If selStart > lastCharIndex Then
            selStart = lastCharIndex
            selLength = 0
        ElseIf selStart + selLength > lastCharIndex Then
            selLength = lastCharIndex - selStart
        End If

        testValue.SelectionStart = selStart
        testValue.SelectionLength = selLength
    End Sub

    ''' <summary>
    ''' Configures the value controls for the chosen report parameter: a fieldrange parameter shows
    ''' the from/to combo, and a multi-choice parameter forces the numeric operator to "=".
    ''' </summary>
    Private Sub cmbReportParamNames_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbReportParamNames.SelectionChanged
        If cmbReportParamNames.SelectedIndex >= 0 Then
            If Not reportParameters Is Nothing Then
                Dim selParam As String = cmbReportParamNames.Value
                Dim bFieldRange As Boolean = False
                For Each param As ReportParamInfo In reportParameters
                    If param.paramName = selParam AndAlso param.paramType = "fieldrange" Then
                        bFieldRange = True
                        Exit For
                    ElseIf param.paramName = selParam AndAlso param.isMultiChoice Then
                        ' multi choice params tend to apply to numerous records. Eg. report param 99 = 'Busy'
                        ' for inventory results shows all items that have enough inventory to cover current sales.
                        cmbNumOperator.Value = "="
                        Exit For
                    End If
                Next
                cmbReportParamFromTo.Visible = bFieldRange
                ' Reset on every selection, so the from/to choice returns to the first item even
                ' when the combo stays hidden.
                cmbReportParamFromTo.SelectedIndex = 0
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reports a custom-field query the engine rejected, using the stored message text.
    ''' </summary>
    Private Sub queryEngine_InvalidQuery() Handles queryEngine.InvalidQuery
        MessageBox.Show(invalidCustomFieldQueryError, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub

    ''' <summary>
    ''' Counterpart of the forced "=" on parameter selection: if the user later picks another
    ''' operator for a multi-choice parameter, the error is shown and e.Cancel keeps focus in the
    ''' operator combo.
    ''' </summary>
    Private Sub cmbNumOperator_Validating(ByVal sender As Object, ByVal e As CancelEventArgs) Handles cmbNumOperator.Validating
        'validate the filter - for mulit choice report params the only valid operator is '='
        If Me.cmbNumOperator.Value <> "=" AndAlso Me.cmbCompareType.Value = "ReportParam" _
               AndAlso Me.cmbReportParamNames.SelectedIndex >= 0 Then

            Dim selParam As String = Me.cmbReportParamNames.Value
            For Each param As ReportParamInfo In reportParameters
                If param.paramName = selParam AndAlso param.isMultiChoice = True Then
                    MessageBox.Show(rmLocal.GetString("invalidQueryOpForMultichoiceParam"), "", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    e.Cancel = True
                    Exit For
                End If
            Next
        End If
    End Sub


#Region "Edit Fields Button and related methods/properties"

    ''' <summary>
    ''' Opens the related-fields editor with the original fields and the currently added ones; on OK
    ''' the added list is replaced and both field dropdowns are rebuilt, the second from the value
    ''' now in the first.
    ''' </summary>
    Private Sub btnEditFields_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEditFields.Click
        Using editFields As New MIAddRemoveRelatedTableFields(myTableName, _originalFieldsList, AddedRelatedTableFieldsList.ToDictionary)
            Dim result As DialogResult = editFields.ShowDialog()
            If result = Windows.Forms.DialogResult.OK Then
                AddedRelatedTableFieldsList = editFields.SelectedFieldsList.ToRelatedTableFieldList
                SetFirstColFieldNames(True)
                SetSecondColFieldNames(cmbFieldName.Value, True)
            End If
        End Using
    End Sub

#End Region

#Region "Extra Comparison Fields"

    Private Sub btnAddExtraComparisonField_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddExtraComparisonField.Click

        ' The check runs before the add, so at most 5 rows ever exist; the same 5 is passed into
        ' the message text.
        If tlpExtraComparisonFieldsLeftSide.RowCount < 5 Then
            addMathCriteriaControlsRowLeftSide()
        Else
            MessageBox.Show(MIUtils.MessageReplace(rmLocal, "MIQueryBuilder.MaximumMathCriteriaRowsReached", {5}), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If
    End Sub

    ''' <summary>
    ''' Adds one extra-comparison row of remove button, operator combo and field combo; with
    ''' existingMathCriteria the saved operator and field are restored, otherwise the first entries
    ''' are picked.
    ''' </summary>
    Private Sub addMathCriteriaControlsRowLeftSide(Optional ByVal existingMathCriteria As MathCriteria = Nothing)
        'add a row with a remove button, math ops, and selector for the extra comparison field
        With Me.tlpExtraComparisonFieldsLeftSide
            ' RowCount is raised first, so RowCount - 1 is the new row's index used for every cell
            ' position below.
            .RowCount += 1
            Me.tlpExtraComparisonFieldsLeftSide.RowStyles.Add(New RowStyle(SizeType.Absolute, _extraFieldsPanelRowHeight))
            Me.tlpExtraComparisonFieldsLeftSide.Size = New Size(tlpExtraComparisonFieldsLeftSide.Width, _extraFieldsPanelRowHeight * tlpExtraComparisonFieldsLeftSide.RowCount)
            resizeMathControlsPanel()

            ' Remove button and operator combo are copies of hidden template controls; the copies
            ' are made visible, and the remove button is wired to the shared handler that finds
            ' its row by position.
            Dim removeButton = CType(ControlFactory.CopyCtrl(Me.btnRemoveExtraComparisonField), Button)
            removeButton.Visible = True
            Me.tlpExtraComparisonFieldsLeftSide.SetCellPosition(removeButton, New TableLayoutPanelCellPosition(0, Me.tlpExtraComparisonFieldsLeftSide.RowCount - 1))
            Me.tlpExtraComparisonFieldsLeftSide.Controls.Add(removeButton)
            AddHandler removeButton.Click, AddressOf btnRemoveExtraComparisonField_Click

            Dim mathOperator = CType(ControlFactory.CopyCtrl(Me.cmbExtraFieldsNumOperator), UltraComboEditor)
            mathOperator.Visible = True
            Me.tlpExtraComparisonFieldsLeftSide.SetCellPosition(mathOperator, New TableLayoutPanelCellPosition(1, Me.tlpExtraComparisonFieldsLeftSide.RowCount - 1))
            Me.tlpExtraComparisonFieldsLeftSide.Controls.Add(mathOperator)

            Dim comparisonField = New UltraComboEditor
            Me.tlpExtraComparisonFieldsLeftSide.SetCellPosition(comparisonField, New TableLayoutPanelCellPosition(2, Me.tlpExtraComparisonFieldsLeftSide.RowCount - 1))
            Me.tlpExtraComparisonFieldsLeftSide.Controls.Add(comparisonField)
            comparisonField.Visible = True
            comparisonField.Anchor = Me.cmbFieldName.Anchor
            comparisonField.Size = Me.cmbFieldName.Size
            comparisonField.DropDownStyle = Infragistics.Win.DropDownStyle.DropDown

            ' The field combo offers the same choices as the second-column field list.
            copySecondColumnFieldsToMathCriteria(comparisonField)
            If Not existingMathCriteria Is Nothing Then
                mathOperator.Value = existingMathCriteria.OperatorValue
                comparisonField.Value = existingMathCriteria.FieldValue
            Else
                mathOperator.SelectedIndex = 0
                comparisonField.SelectedIndex = 0
            End If

            ' Handlers are attached only after the initial values are set, because they index
            ' _extraMathCriteria by row and the entry for this row is added only on the next line.
            AddHandler mathOperator.ValueChanged, AddressOf cmbExtraComparisonNumOperator_ValueChanged
            AddHandler comparisonField.ValueChanged, AddressOf cmbExtraComparisonField_ValueChanged
            ' The new entry records the combos' final values, so it matches the row even when a
            ' restored value was not found in the list.
            _extraMathCriteria.Add(New MathCriteria() With {.OperatorText = mathOperator.Text, .OperatorValue = mathOperator.Value?.ToString, .FieldText = comparisonField.Text, .FieldValue = comparisonField.Value?.ToString})
        End With

    End Sub

    ''' <summary>
    ''' Deletes the clicked button's row, shrinks the table by one row height and removes the list
    ''' entry with the same index, keeping list and rows aligned.
    ''' </summary>
    Private Sub btnRemoveExtraComparisonField_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim removeButton = CType(sender, Button)
        Dim cell = tlpExtraComparisonFieldsLeftSide.GetPositionFromControl(removeButton)
        tlpExtraComparisonFieldsLeftSide.DeleteRow(cell.Row)
        tlpExtraComparisonFieldsLeftSide.Size = New Size(tlpExtraComparisonFieldsLeftSide.Width, tlpExtraComparisonFieldsLeftSide.Height - _extraFieldsPanelRowHeight)
        _extraMathCriteria.RemoveAt(cell.Row)
        resizeMathControlsPanel()
    End Sub

    ''' <summary>
    ''' Keeps the row's MathCriteria in step with its field combo; the row index found from the
    ''' control's position selects the entry.
    ''' </summary>
    Private Sub cmbExtraComparisonField_ValueChanged(ByVal sender As Object, ByVal e As EventArgs)
        'update the MathCriteria object corresponding to this row when value changes
        Dim combo As UltraComboEditor = CType(sender, UltraComboEditor)
        Dim cell = tlpExtraComparisonFieldsLeftSide.GetPositionFromControl(combo)
        _extraMathCriteria(cell.Row).FieldText = combo.Text 'Return only text of the field.
        _extraMathCriteria(cell.Row).FieldValue = combo.Value?.ToString
    End Sub

    ''' <summary>
    ''' Same as the field handler, for the row's operator combo.
    ''' </summary>
    Private Sub cmbExtraComparisonNumOperator_ValueChanged(ByVal sender As Object, ByVal e As EventArgs)
        'update the MathCriteria object corresponding to this row when value changes
        Dim combo As UltraComboEditor = CType(sender, UltraComboEditor)
        Dim cell = tlpExtraComparisonFieldsLeftSide.GetPositionFromControl(combo)
        _extraMathCriteria(cell.Row).OperatorText = combo.Text
        _extraMathCriteria(cell.Row).OperatorValue = combo.Value?.ToString
    End Sub

    ''' <summary>
    ''' Hides the whole extra-fields area and removes all rows; clearMathCriteria alone removes rows
    ''' but leaves the area visible.
    ''' </summary>
    Private Sub clearMathControls()
        Me.tlpAddRemoveExtraFieldsLeftSide.Visible = False
        clearMathCriteria()
    End Sub

    ''' <summary>
    ''' List and rows are cleared together so no stale entry outlives its row.
    ''' </summary>
    Private Sub clearMathCriteria()
        _extraMathCriteria.Clear()
        Me.tlpExtraComparisonFieldsLeftSide.DeleteAllRows()
        resizeMathControlsPanel()
    End Sub

    ''' <summary>
    ''' Outer height is 25 for the button strip plus, when rows exist, rows times row height plus 5;
    ''' with a 30-pixel row and 2 rows that is 90, with none 25, capped at the containing panel's
    ''' height.
    ''' </summary>
    Private Sub resizeMathControlsPanel()
        Dim pnlHeight As Integer = 25 + If(Me.tlpExtraComparisonFieldsLeftSide.RowCount > 0, Me.tlpExtraComparisonFieldsLeftSide.RowCount * _extraFieldsPanelRowHeight + 5, 0)
        Me.tlpAddRemoveExtraFieldsLeftSide.MaximumSize = New Size(2000, pnlHeight)
        Me.tlpAddRemoveExtraFieldsLeftSide.Size = New Size(Me.tlpAddRemoveExtraFieldsLeftSide.Width, Math.Min(pnlHeight, Me.pnlAddRemoveExtraFieldsLeftSide.Height))
    End Sub

    ''' <summary>
    ''' Refills a dropdown from cmbFieldName2's items, keeping the earlier selection if its value is
    ''' still listed and otherwise selecting the first item.
    ''' </summary>
    Private Sub copySecondColumnFieldsToMathCriteria(ByVal dropdown As UltraComboEditor)
        If dropdown IsNot Nothing Then
            ' Read before Items.Clear, which drops the current selection.
            Dim selValue As String = dropdown.Value?.ToString
            dropdown.Items.Clear()
            Dim enumerator = cmbFieldName2.Items.GetEnumerator
            While enumerator.MoveNext
                Dim item = enumerator.Current
                dropdown.Items.Add(item.DataValue, item.DisplayText)
            End While

            If selValue IsNot Nothing AndAlso dropdown.Items.Cast(Of Infragistics.Win.ValueListItem).Any(Function(item) item.DataValue?.ToString = selValue) Then
                dropdown.Value = selValue
            Else
                dropdown.SelectedIndex = 0
            End If
        End If
    End Sub


#End Region

    ''' <summary>
    ''' Whenever the value box is shown or hidden, for example by an operator change, ShowFinder is
    ''' run again for the selected field; it is skipped while no field is chosen.
    ''' </summary>
    Private Sub testValue_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles testValue.VisibleChanged
        ' When the value of the comparison field changes, the filter doesn't change until 
        ' focus is lost or going into another control. So if it changes, flush the filter.
        If cmbFieldName.Value IsNot Nothing Then
            ShowFinder(cmbFieldName.Value)
        End If
    End Sub

End Class
End Namespace
