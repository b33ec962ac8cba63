Option Strict Off
Option Explicit On

Imports System.Windows.Forms
Imports Infragistics.Win.UltraWinEditors
Imports Infragistics.Win

Imports IxviLor.SharedGlobals
Imports IxviLor.ClientGlobals

Namespace GallaLio
Partial Public Class MIQueryBuilder
    Inherits MIFormEventsBase

    ''' <summary>
    ''' Builds a filter from the editor controls and keeps two lists in step: criteriaItems holds
    ''' the display strings and criteriaList holds the matching FilterCriteria objects, so row i of
    ''' one always describes item i of the other. SetCriteria turns the current control values into
    ''' a criteria and passes it to queryEngine for acceptance. AND, OR, NOT and bracket rows are
    ''' marker criteria identified by fieldType. Every change to the list ends in ConstructFilter,
    ''' which refreshes the filter text and re-serialises the whole list to XML in QueryCriteria.
    ''' Clicking a row runs the reverse path: SetUIFromCriteria loads the editor controls from the
    ''' stored criteria.
    ''' </summary>
    Private Function SetCriteria(ByRef criteria As MIQuery.FilterCriteria) As Boolean

        With criteria
            .fieldName = cmbFieldName.Text
            .fieldValue = cmbFieldName.Value
            .fieldType = Me.GetFieldType

            ' The date compare combo is only visible for date fields, so visibility decides which
            ' combo supplies the compare type.
            If cmbDateCompareType.Visible Then
                .opCompareType = cmbDateCompareType.Value
                .opCompareTypeText = cmbDateCompareType.Text
            Else
                .opCompareType = cmbCompareType.Value
                .opCompareTypeText = cmbCompareType.Text
            End If
        End With

        ' "Value" means the field is compared with a literal typed into the editor; the other
        ' compare types are handled by the ElseIf chain below.
        If criteria.opCompareType = "Value" Then

            ' Branches on the form-level fieldType, which SetUIFromCriteria also assigns when a
            ' row is loaded.
            Select Case fieldType

                Case "Date", "ISODate"
                    With criteria
                        .opText = cmbNumOperator.Text
                        .opValue = CStr(cmbNumOperator.Value)
                        .testText = datePicker.Text
                    End With
                    criteria.displayCriteria = cmbFieldName.Text & " " & cmbNumOperator.Text & " " & datePicker.Text

                Case "String"
                    With criteria
                        .opText = cmbStringOperator.Text
                        .opValue = CStr(cmbStringOperator.Value)
                        .testText = testValue.Text
                    End With
                    criteria.displayCriteria = String.Format("{0} {1}", cmbFieldName.Text, cmbStringOperator.Text)
                    ' Only Contains, DoesNotContain and StartsWith show the trimmed test text. For
                    ' example, " ab " is shown as 'ab'. The null tests show no value, and any
                    ' other operator shows the text untrimmed.
                    If {"Contains", "DoesNotContain", "StartsWith"}.Contains(CStr(cmbStringOperator.Value)) Then
                        criteria.displayCriteria &= String.Format(" '{0}'", Trim(testValue.Text))
                    ElseIf {"IS NOT NULL", "IS NULL"}.Contains(CStr(cmbStringOperator.Value)) Then
                        'don't want to add anything to the criteria
                    Else
                        criteria.displayCriteria &= String.Format(" '{0}'", testValue.Text)
                    End If

                Case "Numeric"
                    With criteria
                        .opText = cmbNumOperator.Text
                        .opValue = CStr(cmbNumOperator.Value)
                        .testText = testNumValue.Value.ToString
                        ' ToList makes a new list, so later Clear or Add calls on
                        ' _extraMathCriteria do not change the list stored in this criteria.
                        .extraLeftSideMathCriteria = _extraMathCriteria.ToList
                    End With
                    ' The left side includes any extra math rows. For example, field Qty with an
                    ' extra row "+ Price", operator ">" and value 10 gives "Qty + Price > 10".
                    criteria.displayCriteria = String.Format("{0} {1} {2}", buildLeftSideDisplayCriteria, cmbNumOperator.Text, testNumValue.Value)

                Case "Choice"
                    With criteria
                        .opText = cmbChoiceOperator.Text
                        .opValue = CStr(cmbChoiceOperator.Value)
                        .testValue = CStr(cmbTestChoice.Value)
                        .testText = cmbTestChoice.Text
                    End With
                    criteria.displayCriteria = cmbFieldName.Text & " " & cmbChoiceOperator.Text & " " & cmbTestChoice.Text

                Case "Boolean"
                    With criteria
                        .opText = cmbChoiceOperator.Text
                        .opValue = CStr(cmbChoiceOperator.Value)
                        .testValue = CStr(cmbBoolChoice.Value)
                        .testText = cmbBoolChoice.Text
                    End With
                    criteria.displayCriteria = cmbFieldName.Text & " " & _
                        cmbChoiceOperator.Text & " " & cmbBoolChoice.Text

            End Select
        ElseIf criteria.opCompareType = "RelativeDate" Then
            With criteria
                .opText = cmbNumOperator.Text
                .opValue = CStr(cmbNumOperator.Value)
                ' A leading "+" is dropped before storing, so "+3" and "3" are both saved as "3".
                ' SetUIFromCriteria strips it again when loading.
                If relativeDateValue.Text.StartsWith("+") Then
                    .testValue = relativeDateValue.Text.Substring(1)
                Else
                    .testValue = relativeDateValue.Text
                End If
                .dateSpanText = cmbRelativeDateSpan.Text
                .dateSpanValue = CStr(cmbRelativeDateSpan.Value)

            End With
            criteria.displayCriteria = cmbFieldName.Text & " " & cmbNumOperator.Text & " " & todayLabel.Text
            ' The text must convert with CDbl, or an exception is thrown. The sign becomes a
            ' spaced operator and the number is shown unsigned, so "-7" with span Days displays as
            ' "<today> - 7 Days".
            If CDbl(relativeDateValue.Text) < 0 Then
                criteria.displayCriteria &= " - "
            Else
                criteria.displayCriteria &= " + "
            End If
            criteria.displayCriteria &= Math.Abs(CDbl(relativeDateValue.Text)).ToString
            criteria.displayCriteria &= " " & cmbRelativeDateSpan.Text

        ElseIf criteria.opCompareType = "CurrentUser" Then
            With criteria
                .opText = cmbNumOperator.Text
                .opValue = CStr(cmbNumOperator.Value)
                ' Only the display text differs. With calculateImmediate set, the session user id
                ' is shown in quotes; otherwise the placeholder CURRENTUSER is shown.
                If calculateImmediate Then
                    Dim userName As String = CType(MISession.getCurrentSession(), MISession).sUserId
                    criteria.displayCriteria = cmbFieldName.Text & " " & _
                        cmbNumOperator.Text & " '" & userName & "'"
                Else
                    criteria.displayCriteria = cmbFieldName.Text & " " & _
                        cmbNumOperator.Text & " " & "CURRENTUSER"
                End If
            End With
        ElseIf criteria.opCompareType = "ReportParam" Then
            With criteria

                .opText = cmbNumOperator.Text
                .opValue = CStr(cmbNumOperator.Value)

                .fieldName2 = cmbReportParamNames.Text
                .fieldValue2 = CStr(cmbReportParamNames.Value)

                If cmbReportParamFromTo.Visible Then
                    ' The from/to choice is packed after a "|" separator, so fieldValue2 becomes
                    ' "name|choice". SetUIFromCriteria splits on the same character to restore
                    ' both combos.
                    .fieldValue2 &= "|" & cmbReportParamFromTo.Value
                End If
            End With
            criteria.displayCriteria = cmbFieldName.Text & " " & _
                cmbNumOperator.Text & " Parameter " & cmbReportParamNames.Text
            If cmbReportParamFromTo.Visible Then
                criteria.displayCriteria &= " " & cmbReportParamFromTo.Text
            End If

        Else
            ' Every other compare type compares the field, plus any extra math rows, against a
            ' second field chosen in cmbFieldName2.
            With criteria
                .opText = cmbNumOperator.Text
                .opValue = CStr(cmbNumOperator.Value)
                .fieldName2 = cmbFieldName2.Text
                .fieldValue2 = CStr(cmbFieldName2.Value)
                .extraLeftSideMathCriteria = _extraMathCriteria.ToList
            End With
            criteria.displayCriteria = String.Format("{0} {1} {2}", buildLeftSideDisplayCriteria, cmbNumOperator.Text, cmbFieldName2.Text)

        End If

        ' The criteria is fully filled in even when queryEngine rejects it. Callers add or refresh
        ' the list only on a True result.
        SetCriteria = queryEngine.SetQueryFilter(criteria)

    End Function

    ''' <summary>
    ''' Concatenates the left side field name with any extra math criteria for display in the criteria display list
    ''' </summary>
    Private Function buildLeftSideDisplayCriteria() As String
        ' Starts from the field name and appends each extra math row as " operator field", so
        ' field A with rows (+, B) and (*, C) gives "A + B * C".
        Dim lsDisplayCriteria As String = cmbFieldName.Text

        For Each mCriteria As MIQuery.MathCriteria In _extraMathCriteria
            lsDisplayCriteria &= String.Format(" {0} {1}", mCriteria.OperatorText, mCriteria.FieldText)
        Next


        Return lsDisplayCriteria
    End Function

    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click

        Dim criteria As New MIQuery.FilterCriteria

        ' The display string and the criteria are appended together so that list box indexes and
        ' criteriaList indexes stay aligned.
        If SetCriteria(criteria) Then
            criteriaItems.Items.Add(criteria.displayCriteria)
            criteriaList.Add(criteria)
            ConstructFilter()
        End If

    End Sub

    Private Sub btnModify_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnModify.Click

        ' Modify works only with exactly one selected row; any other selection does nothing.
        If criteriaItems.SelectedIndices.Count = 0 Or _
            criteriaItems.SelectedIndices.Count > 1 Then
            Exit Sub
        End If

        Dim i As Integer = criteriaItems.SelectedIndices.Item(0)
        ' The stored criteria object is passed to SetCriteria, so it is overwritten in place and
        ' only its display row needs replacing.
        Dim criteria As MIQuery.FilterCriteria = criteriaList.Item(i)

        If SetCriteria(criteria) Then
            criteriaItems.Items.Item(i) = criteria.displayCriteria
            ConstructFilter()
        End If

    End Sub

    Private Sub btnAND_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAND.Click

        Dim criteria As New MIQuery.FilterCriteria

        ' Connector rows carry fieldType "LOGIC" and their literal text in queryCriteria.
        ' SetUIFromCriteria skips them because they have no editor.
        criteria.displayCriteria = "AND"
        criteria.queryCriteria = "AND"
        criteria.fieldType = "LOGIC"
        criteriaItems.Items.Add(criteria.displayCriteria)
        criteriaList.Add(criteria)
        ConstructFilter()

    End Sub

    Private Sub btnOR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOR.Click

        Dim criteria As New MIQuery.FilterCriteria

        criteria.displayCriteria = "OR"
        criteria.queryCriteria = "OR"
        criteria.fieldType = "LOGIC"
        criteriaItems.Items.Add(criteria.displayCriteria)
        criteriaList.Add(criteria)
        ConstructFilter()

    End Sub

    Private Sub btnNOT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNOT.Click

        Dim criteria As New MIQuery.FilterCriteria

        criteria.displayCriteria = "NOT"
        criteria.queryCriteria = "NOT"
        ' NOT gets its own fieldType rather than "LOGIC", although SetUIFromCriteria treats both
        ' the same way.
        criteria.fieldType = "NOT"
        criteriaItems.Items.Add(criteria.displayCriteria)
        criteriaList.Add(criteria)
        ConstructFilter()

    End Sub

    Private Sub btnRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemove.Click

        Dim i As Integer
        Dim j As Integer

        ' Removing from the highest selected index down keeps the lower selected indexes valid
        ' while rows are deleted.
        For i = criteriaItems.SelectedIndices.Count - 1 To 0 Step -1
            j = criteriaItems.SelectedIndices.Item(i)
            criteriaItems.Items.RemoveAt(j)
            criteriaList.RemoveAt(j)
        Next
        ConstructFilter()

    End Sub

    Private Sub btnIndentIn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnIndentIn.Click

        Dim c As Integer
        Dim insertString As String
        Dim insertCriteria As MIQuery.FilterCriteria
        Dim firstIndex As Integer
        Dim lastIndex As Integer

        If criteriaItems.SelectedIndices.Count = 0 Then Exit Sub

        ' The bracket spans from the first to the last selected row, including any unselected rows
        ' between them.
        firstIndex = criteriaItems.SelectedIndices.Item(0)
        lastIndex = criteriaItems.SelectedIndices.Item(criteriaItems.SelectedIndices.Count - 1)

        Dim sCrit As String = CType(criteriaList.Item(firstIndex), MIQuery.FilterCriteria).displayCriteria
        ' The first row's current indentation sets where the new brackets line up, so they sit one
        ' level outside the rows they wrap.
        Dim beginningSpaces As Integer = sCrit.Length - sCrit.TrimStart(" ").Length

        ' Each wrapped row is pushed right by one level of five spaces, in both the criteria and
        ' the list box.
        For c = firstIndex To lastIndex
            CType(criteriaList.Item(c), MIQuery.FilterCriteria).displayCriteria = _
                "     " & CType(criteriaList.Item(c), MIQuery.FilterCriteria).displayCriteria
            criteriaItems.Items.Item(c) = CType(criteriaList.Item(c), MIQuery.FilterCriteria).displayCriteria
        Next

        insertString = ")"
        ' For example, if the first row already had 5 leading spaces, the bracket becomes ")"
        ' padded to 6 characters.
        insertString = insertString.PadLeft(beginningSpaces + 1)
        ' The closing bracket is inserted before the opening one, so lastIndex + 1 still points
        ' just past the range.
        If lastIndex = criteriaItems.Items.Count - 1 Then
            criteriaItems.Items.Add(insertString)
            insertCriteria = New MIQuery.FilterCriteria()
            insertCriteria.displayCriteria = insertString
            insertCriteria.queryCriteria = ")"
            insertCriteria.fieldType = "CLOSEPAREN"
            criteriaList.Add(insertCriteria)
        Else
            criteriaItems.Items.Insert(lastIndex + 1, insertString)
            insertCriteria = New MIQuery.FilterCriteria()
            insertCriteria.displayCriteria = insertString
            insertCriteria.queryCriteria = ")"
            insertCriteria.fieldType = "CLOSEPAREN"
            criteriaList.Insert(lastIndex + 1, insertCriteria)
        End If

        insertString = "("
        insertString = insertString.PadLeft(beginningSpaces + 1)
        ' Inserting "(" at firstIndex shifts the range and its ")" down by one row, which is why
        ' it is added last.
        criteriaItems.Items.Insert(firstIndex, insertString)
        insertCriteria = New MIQuery.FilterCriteria()
        insertCriteria.displayCriteria = insertString
        insertCriteria.queryCriteria = "("
        insertCriteria.fieldType = "OPENPAREN"
        criteriaList.Insert(firstIndex, insertCriteria)

        ConstructFilter()

    End Sub

    Private Sub criteriaItems_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles criteriaItems.Click

        If criteriaItems.SelectedIndices.Count = 0 Then Exit Sub

        Dim i As Integer = criteriaItems.SelectedIndices.Item(0)
        Dim criteria As MIQuery.FilterCriteria = criteriaList.Item(i)

        SetUIFromCriteria(criteria)

    End Sub


    Private Sub SetUIFromCriteria(ByVal criteria As MIQuery.FilterCriteria)

        ' The form-level fieldType is updated here, and SetCriteria later branches on it.
        fieldType = criteria.fieldType

        Select Case fieldType
            ' Marker rows have no editor state to restore, so the controls keep their previous
            ' values.
            Case "OPENPAREN", "CLOSEPAREN", "NOT", "LOGIC"
                'no UI to be set
                Exit Sub
        End Select


        ' Both compare-type handlers forward to cmbFieldName_ValueChanged. They are detached so
        ' that setting the values below does not rebuild the editor partway through loading.
        With criteria
            'Set the compare type and field name
            RemoveHandler cmbCompareType.ValueChanged, AddressOf cmbCompareType_ValueChanged
            RemoveHandler cmbDateCompareType.ValueChanged, AddressOf cmbDateCompareType_ValueChanged
            ' Only fieldTypes "Date" and "ISODate" restore into the date compare combo; every
            ' other type uses the general one.
            If fieldType = "Date" OrElse fieldType = "ISODate" Then
                cmbDateCompareType.Value = criteria.opCompareType
                cmbDateCompareType.Text = criteria.opCompareTypeText
            Else
                cmbCompareType.Value = criteria.opCompareType
                cmbCompareType.Text = criteria.opCompareTypeText
            End If

            cmbFieldName.Value = criteria.fieldValue

            'Set the fieldname combo box to the correct value and validate
            'the field.  This will set the compare type combo box to the 
            'correct value and show the compare type options on the UI.
            InitUIFromFieldName()

            'Now set the comparison part UI
            If criteria.opCompareType = "Value" Then
                Select Case criteria.fieldType
                    Case "String"
                        cmbStringOperator.Value = criteria.opValue
                        testValue.Text = criteria.testText
                    Case "Numeric"
                        cmbNumOperator.Value = criteria.opValue
                        Dim tempIntValue As Integer
                        ' An integer is tried first so that whole numbers go back into the control
                        ' as Integer.
                        If Int32.TryParse(criteria.testText, tempIntValue) Then
                            'be sure to set the test num value back to an int or the progressBar control will blowup
                            testNumValue.Value = tempIntValue
                        Else
                            ' Double.Parse throws if the stored test text is not numeric.
                            testNumValue.Value = Double.Parse(criteria.testText)
                        End If
                        ' Math rows from the previously shown criteria are removed before this
                        ' criteria's rows are added back.
                        clearMathCriteria()
                        'set the extra math criteria used for the left side of the expression
                        For Each mathCrit As MIQuery.MathCriteria In criteria.extraLeftSideMathCriteria
                            addMathCriteriaControlsRowLeftSide(mathCrit)
                        Next
                    Case "Choice"
                        cmbChoiceOperator.Value = criteria.opValue
                        cmbTestChoice.Value = criteria.testValue
                    Case "Boolean"
                        cmbChoiceOperator.Value = criteria.opValue
                        cmbBoolChoice.Value = criteria.testValue
                    Case "Date", "ISODate"
                        cmbNumOperator.Value = criteria.opValue
                        ' The stored text came from datePicker.Text, so it is parsed back to a
                        ' Date with the current culture.
                        datePicker.Value = Date.Parse(criteria.testText)
                End Select
            ElseIf criteria.opCompareType = "RelativeDate" Then
                cmbNumOperator.Value = criteria.opValue
                If criteria.testValue.StartsWith("+") Then
                    relativeDateValue.Text = criteria.testValue.Substring(1)
                Else
                    relativeDateValue.Text = criteria.testValue
                End If

                cmbRelativeDateSpan.Value = criteria.dateSpanValue
            ElseIf criteria.opCompareType = "CurrentUser" Then
                cmbNumOperator.Value = criteria.opValue
            ElseIf criteria.opCompareType = "ReportParam" Then
                cmbNumOperator.Value = criteria.opValue

                ' Starting with an empty array lets the Length test below hide the from/to combo
                ' when fieldValue2 is Nothing.
                Dim paramParts() As String = New String() {}

                If criteria.fieldValue2 IsNot Nothing Then
                    paramParts = criteria.fieldValue2.Split("|")
                    cmbReportParamNames.Value = paramParts(0)
                End If

                ' A second part exists only when SetCriteria appended a "|choice"; "name|choice"
                ' restores both combos, while "name" alone hides the from/to combo.
                If paramParts.Length > 1 Then
                    cmbReportParamFromTo.Visible = True
                    cmbReportParamFromTo.Value = paramParts(1)
                Else
                    cmbReportParamFromTo.Visible = False
                End If

            Else
                cmbNumOperator.Value = criteria.opValue
                cmbFieldName2.Value = criteria.fieldValue2
                clearMathCriteria()
                'set the extra math criteria used for the left side of the expression
                For Each mathCrit As MIQuery.MathCriteria In criteria.extraLeftSideMathCriteria
                    addMathCriteriaControlsRowLeftSide(mathCrit)
                Next
            End If
            'reassociate the event handler
            AddHandler cmbDateCompareType.ValueChanged, AddressOf cmbDateCompareType_ValueChanged
            ' The handlers are reattached so that later user changes to the compare type rebuild
            ' the editor again.
            AddHandler cmbCompareType.ValueChanged, AddressOf cmbCompareType_ValueChanged

        End With

    End Sub

    Private Sub btnIndentOut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnIndentOut.Click

        Dim c As Integer
        Dim firstIndex As Integer
        Dim lastIndex As Integer

        If criteriaItems.SelectedIndices.Count = 0 Then Exit Sub

        firstIndex = criteriaItems.SelectedIndices.Item(0)
        lastIndex = criteriaItems.SelectedIndices.Item(criteriaItems.SelectedIndices.Count - 1)

        ' Outdenting requires the selection to start exactly on an opening bracket row and end
        ' exactly on a closing bracket row.
        If CType(criteriaList.Item(lastIndex), MIQuery.FilterCriteria).fieldType <> "CLOSEPAREN" _
            Or CType(criteriaList.Item(firstIndex), MIQuery.FilterCriteria).fieldType <> "OPENPAREN" Then
            MessageBox.Show(rmLocal.GetString("MIQueryBuilder.IndentOutParenError"), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If
        For c = firstIndex To lastIndex
            Dim sCrit As String = CType(criteriaList.Item(c) _
                , MIQuery.FilterCriteria).displayCriteria
            Dim beginningSpaces As Integer = sCrit.Length - sCrit.TrimStart(" ").Length
            ' At most one five-space level is removed, so a row with 12 leading spaces keeps 7,
            ' and a row with 3 loses all of them.
            If beginningSpaces > 5 Then beginningSpaces = 5
            CType(criteriaList.Item(c), MIQuery.FilterCriteria).displayCriteria = _
                CType(criteriaList.Item(c), MIQuery.FilterCriteria).displayCriteria.Substring(beginningSpaces)
            criteriaItems.Items.Item(c) = CType(criteriaList.Item(c), MIQuery.FilterCriteria).displayCriteria
        Next

        ' The closing bracket is removed first so that firstIndex still points at the opening
        ' bracket.
        criteriaItems.Items.RemoveAt(lastIndex)
        criteriaList.RemoveAt(lastIndex)
        criteriaItems.Items.RemoveAt(firstIndex)
        criteriaList.RemoveAt(firstIndex)
        ConstructFilter()

    End Sub

    Private Sub btnMoveUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMoveUp.Click

        If criteriaItems.SelectedIndices.Count = 0 Then Exit Sub

        ' The indexes are copied first because removing and inserting rows changes the live
        ' SelectedIndices collection.
        Dim selectedIndices(criteriaItems.SelectedIndices.Count - 1) As Integer
        Dim c As Integer

        For c = 0 To criteriaItems.SelectedIndices.Count - 1
            selectedIndices(c) = criteriaItems.SelectedIndices.Item(c)
        Next

        ' Rows move in ascending order, so each one moves into the slot just above it. If the top
        ' row is selected, the loop stops and none of the selected rows move.
        For c = 0 To selectedIndices.Length - 1
            Dim i As Integer = selectedIndices(c)
            If i = 0 Then
                Exit For
            End If
            Dim bufferComp As MIQuery.FilterCriteria = criteriaList.Item(i)
            Dim bufferVB As String = CStr(criteriaItems.Items.Item(i))
            criteriaItems.Items.RemoveAt(i)
            criteriaList.RemoveAt(i)
            criteriaList.Insert(i - 1, bufferComp)
            criteriaItems.Items.Insert(i - 1, bufferVB)
            ' The moved row is selected again at its new position after the remove and insert.
            criteriaItems.SetSelected(i - 1, True)
        Next

        ConstructFilter()

    End Sub

    Private Sub btnMoveDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMoveDown.Click

        If criteriaItems.SelectedIndices.Count = 0 Then Exit Sub

        Dim selectedIndices(criteriaItems.SelectedIndices.Count - 1) As Integer
        Dim c As Integer

        For c = 0 To criteriaItems.SelectedIndices.Count - 1
            selectedIndices(c) = criteriaItems.SelectedIndices.Item(c)
        Next

        ' Rows move in descending order, so the lowest row moves first and does not collide with
        ' the others. If the last row is selected, the loop stops and none of the selected rows
        ' move.
        For c = selectedIndices.Length - 1 To 0 Step -1
            Dim i As Integer = selectedIndices(c)
            If i = criteriaList.Count - 1 Then
                Exit For
            End If
            Dim bufferComp As MIQuery.FilterCriteria = criteriaList.Item(i)
            Dim bufferVB As String = CStr(criteriaItems.Items.Item(i))
            criteriaItems.Items.RemoveAt(i)
            criteriaList.RemoveAt(i)
            ' Count has already dropped by one, so a row that was second from last is appended.
            ' For example, with 5 rows, index 3 is moved to index 4 by Add.
            If i = criteriaList.Count - 1 Then
                criteriaList.Add(bufferComp)
                criteriaItems.Items.Add(bufferVB)
            Else
                criteriaList.Insert(i + 1, bufferComp)
                criteriaItems.Items.Insert(i + 1, bufferVB)
            End If

            criteriaItems.SetSelected(i + 1, True)

        Next

        ConstructFilter()

    End Sub

    Private Sub ConstructFilter()

        Dim q As String

        ' queryEngine supplies the filter text, which goes both to the visible text box and to
        ' queryString.
        q = queryEngine.ConstructFilter()

        queryFilter.Text = q
        queryString = q

        Dim funcXDoc As New Xml.XmlDocument
        ' The new document has no DocumentElement, so ToXml receives Nothing and makes
        ' exportedQuery the document root.
        ToXml(funcXDoc, funcXDoc.DocumentElement)
        QueryCriteria = funcXDoc.OuterXml

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click

        ' DialogResult is set before Close so that the caller sees Cancel.
        DialogResult = DialogResult.Cancel
        Me.Close()

    End Sub

    Private Sub cmbCompareType_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbCompareType.ValueChanged

        ' A change of compare type goes through the same path as a field-name change, so the
        ' editor controls are rebuilt for the new comparison.
        cmbFieldName_ValueChanged(sender, e)

    End Sub

    Private Sub cmbDateCompareType_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbDateCompareType.ValueChanged
        cmbFieldName_ValueChanged(sender, e)
    End Sub

    Private Sub btnFinder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFinder.Click
        ' The current field value is passed so that handlers know which field the finder was
        ' opened for.
        RaiseEvent FinderClick(CStr(cmbFieldName.Value))
    End Sub

    Private Sub ShowFinder(ByVal field As String)

        ' The finder button shows only when a finder field list exists, the text editor is
        ' visible, and the field is in that list.
        If myTableFinderFields Is Nothing Then
            btnFinder.Visible = False
            Exit Sub
        End If

        If testValue.Visible Then
            btnFinder.Visible = (Array.IndexOf(myTableFinderFields, field) >= 0)
        Else
            btnFinder.Visible = False
        End If


    End Sub

    ''' <summary>
    ''' Sets the value of the fieldname's value controls.
    ''' </summary>
    Public Sub SetFieldValueControl(ByVal value As String)
        testValue.Text = value
        Dim intValue As Integer
        ' The text editor always receives the value. The numeric editor gets an Integer when
        ' possible, otherwise a Double, and is left unchanged for non-numeric text.
        If Int32.TryParse(value, intValue) Then
            testNumValue.Value = intValue
            Exit Sub
        End If
        Dim dblValue As Double
        If Double.TryParse(value, dblValue) Then
            testNumValue.Value = dblValue
        End If
    End Sub

    Public Sub ToXml(ByVal doc As Xml.XmlDocument, ByVal parent As Xml.XmlElement)

        Dim Element As System.Xml.XmlElement
        Dim parentElement As System.Xml.XmlElement

        ' The output has one exportedQuery element holding a fixed SBMversion, the table name,
        ' every criteria in list order (including markers and brackets), and the added
        ' related-table fields.
        parentElement = doc.CreateElement("exportedQuery")

        Element = doc.CreateElement("SBMversion")
        Element.InnerText = "6.4"
        parentElement.AppendChild(Element)

        Element = doc.CreateElement("tableName")
        Element.InnerText = myTableName
        parentElement.AppendChild(Element)

        Element = doc.CreateElement("filterParts")
        For Each filterPart As MIQuery.FilterCriteria In criteriaList
            filterPart.ToXml(doc, Element)
        Next
        parentElement.AppendChild(Element)

        Element = doc.CreateElement("addedRelatedTableFields")
        For Each rTF As RelatedTableField In AddedRelatedTableFieldsList
            rTF.ToXml(doc, Element)
        Next rTF
        parentElement.AppendChild(Element)

        ' With no parent, the element becomes the document root, so the document passed in must
        ' not already have one.
        If parent Is Nothing Then
            doc.AppendChild(parentElement)
        Else
            parent.AppendChild(parentElement)
        End If

    End Sub


End Class
End Namespace
