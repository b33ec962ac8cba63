Imports IxviLor.ClientGlobals
Imports IxviLor.SharedGlobals
Imports IxviLor.SharedGlobals.MIQuery
Imports IxviLor.Client.MISourceComponent

Namespace GallaLio
Partial Public Class MIQueryBuilder
    Inherits MIFormEventsBase
    ''' <summary>
    ''' ValidateQuery reads neighbouring criteria from this list while it indexes the engine's list,
    ''' so the two are expected to hold the same items in the same order.
    ''' </summary>
#If False Then ' Other version: MIQueryBuilder.Setup.vb's criteriaList property (kept in step with queryEngine) is the one built.
    Private WithEvents criteriaList As ArrayList
#End If

    'notice that to support localization, we're hard coding everything 
    'here in English.  This is required for subsequent evaluation of queries
    'in a localized environment.

    ' ============================================================================================================
    ' SECTION: COMBO FILL CODE
    ' ============================================================================================================
#Region " Fill Combos - Table and  Fieldnames "
    ''' <summary>
    ''' Rebuilds the input area for the selected field. The field's column type and its definition
    ''' row (TYPE_NAME, ATTRIBUTES, MASK, PRESENTS_LIST, PRESENTS_VALUES) are combined with the
    ''' current compare mode to pick one layout. That layout decides which operator combo and which
    ''' value editor are visible and sets fieldType to match. Several controls are moved onto a
    ''' shared position so that only one occupies each slot.
    ''' </summary>
    Private Sub InitUIFromFieldName()
        Dim fieldChoices() As String
        Dim textChoices() As String
        Dim iloop As Integer
        ' With no field selected, for example while the combo is being cleared, the current layout
        ' is left untouched.
        If cmbFieldName.Value Is Nothing Then
            Return
        End If
        Dim fieldName As String = CStr(cmbFieldName.Value)
        ' The column comes from the loaded dataset when possible; otherwise the table definition
        ' manager is asked for it with an empty table name.
        Dim col As DataColumn = mySourceComponent.DS.Tables(myTableName).Columns(fieldName)
        If col Is Nothing Then
            col = IxviLor.TblDefManager.MITblDefManager.GetDataColumn("", fieldName)
        End If
        Dim fielddef As DataRow = IxviLor.TblDefManager.MITblDefManager.GetFieldDef(myTableName, fieldName, True)
        ' Any "D" in the field's ATTRIBUTES marks it as an ISO date field. Such a field is treated
        ' as a date even though its column type may be String, which is why the String branch
        ' below excludes it.
        Dim is_iso_date_field As Boolean = fielddef("ATTRIBUTES").IndexOf("D") > -1

        ' Both the second-field list and the report parameter list are refilled for the new field
        ' before any branch decides whether to show them.
        SetSecondColFieldNames(fieldName, True) 'reset this dropdown at all times
        SetReportParamNames(myTableName, fieldName)
        Dim currCompareTypeValue As String
        ' The date compare combo governs only date fields and only while shown; every other case
        ' reads the general compare combo. Both combos share the mode names used in the Select
        ' below.
        If cmbDateCompareType.Visible = True AndAlso _
            (fielddef("TYPE_NAME") = "datetime" OrElse is_iso_date_field) Then
            currCompareTypeValue = CStr(cmbDateCompareType.Value)
        Else
            currCompareTypeValue = CStr(cmbCompareType.Value)
        End If
        ' Modes: "Value" compares against typed input, "RelativeDate" against a relative date,
        ' "CurrentUser" against the current user, "ReportParam" against a report parameter, and
        ' anything else against a second field.
        Select Case currCompareTypeValue
            Case "Value" 'Numeric, String, Choice or Date field compared to manually entered data
                cmbFieldName2.Visible = False
                cmbReportParamNames.Visible = False
                cmbReportParamFromTo.Visible = False
                ' Boolean columns get the choice-style operator combo plus a yes/no combo; both
                ' text and numeric value editors are hidden.
                If col.DataType.Name.Equals("Boolean") Then
                    fieldType = "Boolean"
                    Me.ShowDateFields(currCompareTypeValue, False)
                    cmbNumOperator.Visible = False
                    cmbStringOperator.Visible = False
                    ' The operator combos share one screen slot, taken from cmbNumOperator's
                    ' position, so whichever one is shown appears in the same place.
                    cmbChoiceOperator.Location = cmbNumOperator.Location
                    cmbChoiceOperator.Visible = True
                    testValue.Visible = False
                    testNumValue.Visible = False
                    cmbTestChoice.Visible = False
                    'Make the bool combo box appear at testValue location
                    cmbBoolChoice.Location = testValue.Location
                    cmbBoolChoice.Visible = True
                    clearMathControls()
                ElseIf col.DataType.Name.Equals("String") AndAlso is_iso_date_field = False Then
                    ' Plain text fields use the string operator combo and the masked text editor.
                    ' The text branch is reached only when the column type is String and the ISO
                    ' date attribute is absent.
                    fieldType = "String"
                    Me.ShowDateFields(currCompareTypeValue, False)
                    cmbNumOperator.Visible = False
                    cmbStringOperator.Location = cmbNumOperator.Location
                    cmbStringOperator.Visible = True
                    For Each item As Infragistics.Win.ValueListItem In cmbStringOperator.Items
                        'KLUDGE - since the love boat has sailed, and the user's expectations formed, try to match
                        'what they just chose in the numeric combo when they switch over to the string combo
                        If item.DataValue = cmbNumOperator.Value Then
                            cmbStringOperator.Value = cmbNumOperator.Value 'they have the same value names...
                            Exit For
                        End If
                    Next
                    cmbChoiceOperator.Visible = False
                    ' The check reads the string combo's value after the carry-over loop above, so
                    ' a null test picked in the numeric combo also hides the value editor here.
                    If New String() {"IS NOT NULL", "IS NULL"}.Contains(cmbStringOperator.Value) Then
                        'These operators don't have a value so the element need to be removed.
                        testValue.Hide()
                        cmbCompareType.Hide()
                    Else
                        ' testValue is shown again for any operator that takes a value, after an
                        ' earlier null test may have hidden it.
                        testValue.Visible = True
                    End If
                    testNumValue.Visible = False
                    cmbTestChoice.Visible = False
                    cmbBoolChoice.Visible = False

                    'set a mask based on the mask property of the field
                    If IsDBNull(fielddef("MASK")) Then
                        'remove the mask
                        testValue.InputMask = ""
                    ElseIf New String() {"Contains", "DoesNotContain", "StartsWith"}.Contains(cmbStringOperator.Value) Then
                        'remove the mask
                        testValue.InputMask = ""
                    Else
                        'add the mask
                        testValue.InputMask = fielddef("MASK")
                    End If

                    clearMathControls()
                ElseIf fielddef("TYPE_NAME") = "datetime" OrElse is_iso_date_field = True Then
                    If is_iso_date_field = True Then
                        fieldType = "ISODate"
                    Else
                        fieldType = "Date"
                    End If
                    cmbNumOperator.Visible = True
                    cmbStringOperator.Visible = False
                    cmbChoiceOperator.Visible = False
                    testValue.Visible = False
                    testNumValue.Visible = False
                    cmbTestChoice.Visible = False
                    cmbBoolChoice.Visible = False
                    Me.ShowDateFields(currCompareTypeValue, True)
                    Me.clearMathControls()
                ElseIf fielddef.IsNull("PRESENTS_LIST") = True Or fielddef.IsNull("PRESENTS_VALUES") = True Then
                    'If the field is numeric(money, int, or double), set a mask and align to the right.
                    'To display the numbers with a comma and 2 decimal spaces with money data fields put
                    '@formatSpec... into the maskInput.  The '-' (minus) sign needs to be allowed in the
                    'MaskInput if you want to be able to enter in negative adjustments.
                    fieldType = "Numeric"
                    testNumValue.Visible = True
                    ' Only Int16 and Int32 columns get the integer editor; every other numeric
                    ' type, for example Decimal or Int64, falls through to the double mask.
                    If col.DataType.Name.Equals("Int16") OrElse col.DataType.Name.Equals("Int32") Then
                        ' The old mask is cleared before NumericType changes and set again
                        ' afterwards, so an integer mask never sits on a Double editor and a
                        ' double mask never sits on an Integer editor.
                        testNumValue.MaskInput = ""
                        testNumValue.NumericType = Infragistics.Win.UltraWinEditors.NumericType.Integer
                        ' Allows an optional minus sign and digits grouped with the locale's
                        ' thousands separator.
                        testNumValue.MaskInput = "{LOC}-nn,nnn,nnn"
                    Else
                        testNumValue.MaskInput = ""
                        testNumValue.NumericType = Infragistics.Win.UltraWinEditors.NumericType.Double
                        ' Allows a signed value with up to nine integer digits and four decimals.
                        testNumValue.MaskInput = "{double:-9.4}"
                    End If

                    Me.ShowDateFields(currCompareTypeValue, False)
                    cmbNumOperator.Visible = True
                    cmbStringOperator.Visible = False
                    cmbChoiceOperator.Visible = False
                    testValue.Visible = False
                    cmbTestChoice.Visible = False
                    cmbBoolChoice.Visible = False
                    ' The math panel is shown only in this numeric branch; every other "Value"
                    ' branch calls clearMathControls instead.
                    tlpAddRemoveExtraFieldsLeftSide.Visible = True
                Else

                    ' Choice fields present a fixed list. PRESENTS_LIST holds the labels the user
                    ' sees, and for integer fields PRESENTS_VALUES holds the stored codes in the
                    ' same order.
                    fieldType = "Choice"
                    Me.ShowDateFields(currCompareTypeValue, False)
                    cmbNumOperator.Visible = False
                    cmbStringOperator.Visible = False
                    cmbChoiceOperator.Location = cmbNumOperator.Location
                    cmbChoiceOperator.Visible = True
                    testValue.Visible = False
                    testNumValue.Visible = False
                    cmbBoolChoice.Visible = False
                    'Make the test choice combo box appear at testValue location
                    cmbTestChoice.Location = testValue.Location
                    cmbTestChoice.Visible = True
                    Me.clearMathControls()
                    'Fills the combo with the choices pertaining to current fieldname.
                    fieldChoices = CStr(fielddef("PRESENTS_LIST")).Split(","c)
                    For iloop = 0 To fieldChoices.Length - 1
                        fieldChoices(iloop) = fieldChoices(iloop).Trim
                        fieldChoices(iloop) = fieldChoices(iloop).Trim(ControlChars.Quote)
                    Next
                    'We clear the testChoice combo, then manually set the data value
                    'We default the combo box value to the 1st item. Afterwards we manually set the combo's "text" and "data value" to be the same as the selected item
                    cmbTestChoice.Items.Clear()
                    Dim defaulter As Boolean = True
                    ' Any TYPE_NAME containing "int" (int, smallint, bigint and similar) stores a
                    ' code rather than the label. Labels and codes are then paired by position.
                    If InStr(CStr(fielddef("TYPE_NAME")), "int") > 0 Then
                        'If the presents_values is null that means the database wasn't set up correctly.
                        Dim dataValue As String = CStr(fielddef("PRESENTS_VALUES"))
                        textChoices = dataValue.Split(","c)
                        ' Sizes the code array to the number of labels so that index i pairs code
                        ' i with label i.
                        ReDim Preserve textChoices(fieldChoices.Length - 1)
                        For iloop = 0 To textChoices.Length - 1
                            textChoices(iloop) = textChoices(iloop).Trim
                            textChoices(iloop) = textChoices(iloop).Trim(ControlChars.Quote)
                            ' Items.Add takes the stored value first and the display text second.
                            ' With PRESENTS_LIST "Open,Closed" and PRESENTS_VALUES "1,2", this
                            ' adds (1, Open) and (2, Closed).
                            cmbTestChoice.Items.Add(textChoices(iloop), fieldChoices(iloop))
                            'set the defaults
                            If defaulter = True Then
                                defaulter = False
                                'the first item is visible
                                cmbTestChoice.Text = fieldChoices(iloop)
                                cmbTestChoice.Value = textChoices(iloop)
                            End If
                        Next

                    Else 'the data value stored in the db is what the user sees at run time.
                        ' For non-integer choice fields the stored value is the label itself, so
                        ' the value array is a copy of the already trimmed labels.
                        textChoices = CType(fieldChoices.Clone(), String())
                        ReDim Preserve textChoices(fieldChoices.Length - 1)
                        For iloop = 0 To textChoices.Length - 1
                            textChoices(iloop) = textChoices(iloop).Trim
                            textChoices(iloop) = textChoices(iloop).Trim(ControlChars.Quote)
                            cmbTestChoice.Items.Add(textChoices(iloop), fieldChoices(iloop))
                            'set the defaults
                            If defaulter = True Then
                                defaulter = False
                                'the first item is visible
                                cmbTestChoice.Text = fieldChoices(iloop)
                                cmbTestChoice.Value = textChoices(iloop)
                            End If
                        Next
                    End If
                End If
            ' Relative date mode uses the date fields for input, with the numeric operator combo,
            ' and keeps the ISO and plain date distinction.
            Case "RelativeDate"
                cmbReportParamNames.Visible = False
                cmbReportParamFromTo.Visible = False
                If is_iso_date_field = True Then
                    fieldType = "ISODate"
                Else
                    fieldType = "Date"
                End If
                cmbNumOperator.Visible = True
                cmbStringOperator.Visible = False
                cmbChoiceOperator.Visible = False
                testValue.Visible = False
                testNumValue.Visible = False
                cmbTestChoice.Visible = False
                cmbBoolChoice.Visible = False
                Me.ShowDateFields(currCompareTypeValue, True)
                Me.clearMathControls()
            ' Comparing with the current user needs only an operator, so every value editor is
            ' hidden.
            Case "CurrentUser"
                'Date fields hidden - (timestamping is done automatically depending on which field is chosen)
                fieldType = "Compare"
                Me.ShowDateFields(currCompareTypeValue, False)
                cmbFieldName2.Visible = False
                cmbReportParamNames.Visible = False
                cmbReportParamFromTo.Visible = False
                cmbNumOperator.Visible = True
                cmbStringOperator.Visible = False
                cmbChoiceOperator.Visible = False
                testValue.Visible = False
                testNumValue.Visible = False
                cmbTestChoice.Visible = False
                cmbBoolChoice.Visible = False
                Me.clearMathControls()
            ' Report parameter mode shows the parameter-name list (filled earlier by
            ' SetReportParamNames) and hides the from/to combo and the second-field list.
            Case "ReportParam" 'set in MIChildFieldSink, and MIchildFieldSink is set to this value in DevMenuPatch
                'a grid column's property page.
                Me.ShowDateFields(currCompareTypeValue, False)
                cmbReportParamNames.Visible = True
                cmbReportParamFromTo.Visible = False
                cmbFieldName2.Visible = False
                cmbNumOperator.Visible = True
                'this is a bogus, heuristic hack, and really, the whole notion of numeric vs. string operator needs to be
                'revisited.
                For Each item As Infragistics.Win.ValueListItem In cmbNumOperator.Items
                    'KLUDGE - since the love boat has sailed, and the user's expectations formed, try to match
                    'what they just chose in the string combo when they switch over to the numeric combo
                    If item.DataValue = cmbStringOperator.Value Then
                        cmbNumOperator.Value = cmbStringOperator.Value  'they have the same value names...
                        Exit For
                    End If
                Next
                cmbStringOperator.Visible = False
                cmbChoiceOperator.Visible = False
                testValue.Visible = False
                testNumValue.Visible = False
                cmbTestChoice.Visible = False
                cmbBoolChoice.Visible = False
                Me.clearMathControls()
            Case Else 'Compare other fields with selected field
                ' Field-to-field comparison. Date fields show the date inputs and no math panel;
                ' the math panel appears only for "numeric" and "int" types that have no choice
                ' list.
                If fielddef("TYPE_NAME") = "datetime" OrElse is_iso_date_field = True Then
                    ShowDateFields(currCompareTypeValue, True)
                    Me.clearMathControls()
                Else
                    Me.ShowDateFields(currCompareTypeValue, False)
                    If fielddef.IsNull("PRESENTS_LIST") AndAlso New String() {"numeric", "int"}.Contains(CStr(fielddef("TYPE_NAME"))) Then
                        'only show math controls for int and numeric fields that are not key values.
                        tlpAddRemoveExtraFieldsLeftSide.Visible = True
                    Else
                        Me.clearMathControls()
                    End If
                End If
                ' The second-field list shown here was refilled for the current field at the top
                ' of this method.
                cmbFieldName2.Visible = True
                cmbReportParamNames.Visible = False
                cmbReportParamFromTo.Visible = False
                fieldType = "Compare"
                cmbNumOperator.Visible = True
                'this is a bogus, heuristic hack, and really, the whole notion of numeric vs. string operator needs to be
                'revisited.
                For Each item As Infragistics.Win.ValueListItem In cmbNumOperator.Items
                    'KLUDGE - since the love boat has sailed, and the user's expectations formed, try to match
                    'what they just chose in the string combo when they switch over to the numeric combo
                    If item.DataValue = cmbStringOperator.Value Then
                        cmbNumOperator.Value = cmbStringOperator.Value  'they have the same value names...
                        Exit For
                    End If
                Next
                cmbStringOperator.Visible = False
                cmbChoiceOperator.Visible = False
                testValue.Visible = False
                testNumValue.Visible = False
                cmbTestChoice.Visible = False
                cmbBoolChoice.Visible = False
        End Select
        ' Runs after every branch, once the visibility of all inputs has been settled.
        Me.ShowFinder(fieldName)
    End Sub

    ''' <summary>
    ''' Every change of the first field rebuilds the whole input area from scratch.
    ''' </summary>
    Private Sub cmbFieldName_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbFieldName.ValueChanged
        InitUIFromFieldName()
    End Sub
#End Region
    ''' <summary>
    ''' Highlights the offending criterion before the message appears. ClearSelected comes first so
    ''' that, in a multi-select list box, only the failing row stays selected.
    ''' </summary>
    Private Sub ShowQueryError(ByVal errorText As String, ByVal index As Integer)
        criteriaItems.ClearSelected()
        criteriaItems.SelectedIndex = index
        Dim titleText As String = rmLocal.GetString("QueryErrorTitle")
        MessageBox.Show(errorText, titleText, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
    End Sub

    ''' <summary>
    ''' Walks the criteria as a token sequence and accepts only alternating condition/connective
    ''' patterns. LOGIC may not start or end the list, may not follow LOGIC, an opening parenthesis
    ''' or NOT, and may not precede LOGIC or a closing parenthesis. NOT may not end the list,
    ''' repeat, or precede a closing parenthesis. Two conditions may not be adjacent. The first
    ''' violation is reported and stops the walk.
    ''' </summary>
    Private Function ValidateQuery() As Boolean
        Dim InvalidQueryLogicErrorText As String = rmLocal.GetString("InvalidQueryLogic")
        ' An empty query is rejected with its own message and no row selection.
        If queryEngine.GetCriteriaList.Count = 0 Then
            MessageBox.Show(rmLocal.GetString("EmptyQuery"), rmLocal.GetString("QueryErrorTitle"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End If
        For i As Integer = 0 To queryEngine.GetCriteriaList.Count - 1
            Select Case CType(queryEngine.GetCriteriaList(i), FilterCriteria).fieldType
                Case "LOGIC"
                    ' The endpoints are handled first, so the neighbour reads below always have an
                    ' item at i - 1 and at i + 1. For example, "A AND" fails here at i = 1.
                    If i = 0 Or i = criteriaList.Count - 1 Then
                        'disallow an and at beginning/end of 'collection of conditions'
                        ShowQueryError(InvalidQueryLogicErrorText, i)
                        Return False

                    ElseIf ((CType(criteriaList.Item(i - 1), FilterCriteria).fieldType = "LOGIC") Or (CType(criteriaList.Item(i - 1), FilterCriteria).fieldType = "OPENPAREN") Or (CType(criteriaList.Item(i - 1), FilterCriteria).fieldType = "NOT")) Then
                        ShowQueryError(InvalidQueryLogicErrorText, i)
                        Return False
                    ElseIf ((CType(criteriaList.Item(i + 1), FilterCriteria).fieldType = "LOGIC") Or (CType(criteriaList.Item(i + 1), FilterCriteria).fieldType = "CLOSEPAREN")) Then
                        '   - not an issue to have a NOT () or NOT LOGIC condition though.
                        ShowQueryError(InvalidQueryLogicErrorText, i)
                        Return False
                    End If

                Case "NOT"
                    'disallow a not at end of 'collection of conditions'
                    If i = criteriaList.Count - 1 Then
                        ShowQueryError(InvalidQueryLogicErrorText, i)
                        Return False
                    ElseIf ((i > 0) AndAlso CType(criteriaList.Item(i - 1), FilterCriteria).fieldType = "NOT") Then
                        'disallow user from entering NOT twice.
                        ShowQueryError(InvalidQueryLogicErrorText, i)
                        Return False
                    ElseIf ((CType(criteriaList.Item(i + 1), FilterCriteria).fieldType = "NOT") Or (CType(criteriaList.Item(i + 1), FilterCriteria).fieldType = "CLOSEPAREN")) Then
                        'Stops Errors: not ) || not NOT
                        ShowQueryError(InvalidQueryLogicErrorText, i)
                        Return False
                    End If
                ' Any two conditions in a row need a connective between them. For example, "A B"
                ' fails at A (i = 0).
                Case "Compare", "String", "Numeric", "Date", "ISODate", "Choice", "Boolean"
                    ' The last condition has no successor to check.
                    If i < criteriaList.Count - 1 Then
                        '2 field conditions side by side not allowed. 
                        Select Case CType(criteriaList.Item(i + 1), FilterCriteria).fieldType
                            Case "Compare", "String", "Numeric", "Date", "ISODate", "Choice", "Boolean"

                                ShowQueryError(InvalidQueryLogicErrorText, i)
                                Return False
                        End Select
                    End If
            End Select
        Next
        Return True
    End Function
    ''' <summary>
    ''' Builds the filter from the current inputs first, so that validation sees the latest
    ''' criteria. The dialog closes with OK only when validation passes; otherwise it stays open
    ''' with the failing criterion selected.
    ''' </summary>
    Private Sub btnDone_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDone.Click
        ConstructFilter()
        If ValidateQuery() Then
            Me.DialogResult = DialogResult.OK
            Me.Close()
        End If
    End Sub

End Class
End Namespace
