Imports IxviLor.Shared.Generic
Imports IxviLor.TblDefManager
Imports IxviLor.ClientGlobals

''' <summary>
''' Builds one labelled editor row for each custom field of a table and binds every row to that
''' table's column in the source component's data set. SetContext stores the source and the table
''' name, then calls CreateControls, which reads the field definitions, sizes one shared label
''' column and stacks a panel for each field down MainPanel. Every editor except the check box binds
''' through the dvm view manager, so EndCurrentEdit commits their pending edits to the current row.
''' Each button holds its editor in Tag, and the click handlers read or write that editor's text to
''' open a link, start mail, or pick and open a file.
''' </summary>
Public Class MICustomFieldsPanel
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Holds one "custFld" plus field id per definition row, in definition order; CreateControls
    ''' builds the panels in this order.
    ''' </summary>
    Dim custColNames As ArrayList = New ArrayList
    Dim mySource As IxviLor.Client.MISourceComponent.MISourceComponent
    ''' <summary>
    ''' Maps each column name to its field panel; Hashtable.Add throws if two definition rows yield
    ''' the same name.
    ''' </summary>
    Dim controlSets As Hashtable = New Hashtable
    ''' <summary>
    ''' Top of the next field panel inside MainPanel; reset to zero on each rebuild and moved down
    ''' by each panel's height.
    ''' </summary>
    Dim nextLocation As System.Drawing.Point
    ''' <summary>
    ''' Gap added between stacked panels; at zero the panels touch.
    ''' </summary>
    Dim verticalSpacing As Integer = 0
    Dim panel As Panel
    Dim myTable As String
    ''' <summary>
    ''' Created by each CreateControls call over mySource.DS; until then it is Nothing, which makes
    ''' EndCurrentEdit do nothing.
    ''' </summary>
    Dim dvm As DataViewManager
    Dim asm As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
    Dim resName As String = "Res"
    ''' <summary>
    ''' Joins "Res" with the upper-case three-letter language of the current culture, so English
    ''' gives "ResENG", the resource set in this assembly that supplies the button captions.
    ''' </summary>
    Dim sLang As String = System.Windows.Forms.Application.CurrentCulture.ThreeLetterISOLanguageName.ToUpper()
    Protected rmLocal As System.Resources.ResourceManager = New System.Resources.ResourceManager(resName & sLang, asm)

#Region "Control Properties"

    ''' <summary>
    ''' Must be called before the panel shows any fields; every call rebuilds all controls for the
    ''' given table.
    ''' </summary>
    Public Sub SetContext(ByRef source As IxviLor.Client.MISourceComponent.MISourceComponent, ByVal tableName As String)

        mySource = source
        myTable = tableName
        CreateControls()
    End Sub

    ''' <summary>
    ''' Gets the currency manager for the same view manager and table that the editors bind through,
    ''' and pushes the values now in the editors into the current row.
    ''' </summary>
    Public Sub EndCurrentEdit()
        If Not dvm Is Nothing Then
            CType(Me.BindingContext(dvm, myTable), CurrencyManager).EndCurrentEdit()
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds from scratch: clears MainPanel, the name list and controlSets, then adds one panel
    ''' per field, so calling it again replaces every earlier editor and binding.
    ''' </summary>
    Public Sub CreateControls()

        Dim cols() As DataRow = IxviLor.TblDefManager.MITblDefManager.GetFLDSRowsForTable(myTable, True)

        ' Editors bind to this view manager with "table.column" data members, so they share the
        ' one currency manager that EndCurrentEdit reaches.
        dvm = New DataViewManager(mySource.DS)
        Dim dv As Object = dvm
        nextLocation.Y = 0

        MainPanel.SuspendLayout()
        For Each oldPanel As Panel In controlSets.Values
            oldPanel.Dispose()
        Next
        MainPanel.Controls.Clear()
        MainPanel.BackColor = Color.Transparent
        custColNames.Clear()


        For Each Field As DataRow In cols
            custColNames.Add("custFld" & Field("fldId"))
        Next


        '*************** 
        'Determine header width based on the widths of the column names for this table.
        '***************

        Dim LabelWidth As Integer

        ' Measures every label in the standard label font and keeps the widest; a table with no
        ' definition rows leaves the width at zero.
        Using g As Graphics = Me.CreateGraphics
            If cols.Length > 0 Then
                LabelWidth = CInt(cols.Cast(Of DataRow).Max(Function(dr) g.MeasureString(dr("label").ToString(), standardLabel.Font).Width))
            End If
        End Using
        ' Example: a widest label of 120.4 px becomes 120, plus 14 gives 134, above the 88 px
        ' sample, so labels get 134 px; the text editor then gets 303 - (134 - 88 + 7) = 250 px,
        ' so wider labels shrink the editors and the row keeps its overall width.
        LabelWidth += 14
        LabelWidth = Math.Max(standardLabel.Width, LabelWidth) 'Ensure that this column has the required width.

        '***************
        'calculate the editor width.
        '***************
        Dim EditorSize As New Size(sampleTextInput.Size.Width - (LabelWidth - standardLabel.Width + 7), sampleTextInput.Size.Height)


        '**************
        'Build controls for fields with custom column names.
        '**************
        controlSets.Clear()

        ' These format values are shared by every numeric field in the loop and are overwritten on
        ' each call to GetNumericFormats.
        Dim inputMask As String = ""
        Dim formatString As String = ""
        Dim formatExpr As String = ""
        Dim decimalPlaces As Integer
        Dim groupEnabled As Boolean = False
        Dim ci As System.Globalization.CultureInfo = System.Globalization.CultureInfo.CurrentCulture

        ' Each field gets its own panel at nextLocation, holding a label at the standard label
        ' position and, from x = LabelWidth, the editor for its type; a type that matches no case
        ' gets only the label.
        For Each colName As String In custColNames

            'create a panel for this field.
            panel = New Panel
            panel.Location = nextLocation
            panel.Size = samplePanel.Size
            panel.BorderStyle = BorderStyle.None
            panel.BackColor = Color.Transparent
            ' The column name in Tag becomes the panel's key in controlSets.
            panel.Tag = colName

            Dim field As DataRow = IxviLor.TblDefManager.MITblDefManager.GetFLDSRow(myTable, colName)

            'Put in the label
            Dim label As Label = New Label
            With label
                .Location = standardLabel.Location
                .AutoSize = True
                .TextAlign = standardLabel.TextAlign 'Middle left
                ' With mnemonics off, an ampersand in a field label shows as itself instead of
                ' underlining the next character.
                .UseMnemonic = False
                .Text = field("label")
            End With
            panel.Controls.Add(label)
            ' A label taller than the 23 px sample grows the panel to the label's height plus a 6
            ' px margin.
            If label.Height > standardLabel.Height Then
                panel.Height = label.Height + 6
            End If
            Select Case field("type")

                Case gCustomFieldTypes.text 'Create a TextInput editor for TEXT fields.

                    ' A missing or blank mask gives a plain text editor capped at 2000 characters;
                    ' any other mask gives a masked editor.
                    If IsDBNull(field("mask")) OrElse field("mask") Is Nothing OrElse field("mask").Trim.Length = 0 Then
                        Dim editor As Infragistics.Win.UltraWinEditors.UltraTextEditor = New Infragistics.Win.UltraWinEditors.UltraTextEditor
                        With editor
                            .Location = New Point(LabelWidth, standardLabel.Location.Y)
                            .Size = EditorSize
                            .Anchor = sampleTextInput.Anchor
                            .MaxLength = 2000
                            .DataBindings.Add(New Binding("Text", dv, myTable & "." & colName))
                        End With
                        panel.Controls.Add(editor)

                    Else 'Create a masked editor for all other types.

                        Dim editor As Infragistics.Win.UltraWinMaskedEdit.UltraMaskedEdit = New Infragistics.Win.UltraWinMaskedEdit.UltraMaskedEdit
                        With editor
                            .Location = New Point(LabelWidth, standardLabel.Location.Y)
                            .Size = EditorSize
                            .Anchor = sampleTextInput.Anchor
                            .PromptChar = "_"c
                            .InputMask = field("mask")
                            ' Raw data mode writes the value without literals or prompt characters
                            ' to the column, while the display keeps the literals; binding Value
                            ' rather than Text carries that raw form.
                            .DataMode = Infragistics.Win.UltraWinMaskedEdit.MaskMode.Raw
                            .DisplayMode = Infragistics.Win.UltraWinMaskedEdit.MaskMode.IncludeLiterals
                            .DataBindings.Add(New Binding("Value", dv, myTable & "." & colName))
                        End With
                        panel.Controls.Add(editor)
                    End If

                Case gCustomFieldTypes.WebAddress 'create a text editor for WEB address fields.

                    Dim editor As Infragistics.Win.UltraWinEditors.UltraTextEditor = New Infragistics.Win.UltraWinEditors.UltraTextEditor
                    With editor
                        .Location = New Point(LabelWidth, standardLabel.Location.Y)
                        .Size = EditorSize
                        .Anchor = sampleTextInput.Anchor
                        .MaxLength = 2000
                        .DataBindings.Add(New Binding("Text", dv, myTable & "." & colName))
                    End With
                    panel.Controls.Add(editor)

                    Dim btn As New Infragistics.Win.Misc.UltraButton
                    With btn
                        ' Skips the empty browse-button slot so this open button lines up with the
                        ' open button on file rows.
                        .Location = New Point(editor.Location.X + editor.Width + sampleBtnBrowse.Width + 14, standardLabel.Location.Y)
                        .Size = sampleBtnOpen.Size
                        .Anchor = sampleBtnOpen.Anchor
                        ' Caption comes from the culture's resource set, read while the row is
                        ' built.
                        .Text = rmLocal.GetString("MICustomFieldsPanel.Open")
                        .Tag = editor
                        AddHandler .Click, AddressOf btnOpenUrl_Click
                    End With
                    panel.Controls.Add(btn)

                Case gCustomFieldTypes.File 'Create a TextInput editor and a push button for FILE fields.

                    Dim editor As Infragistics.Win.UltraWinEditors.UltraTextEditor = New Infragistics.Win.UltraWinEditors.UltraTextEditor
                    With editor
                        .Location = New Point(LabelWidth, standardLabel.Location.Y)
                        .Size = EditorSize
                        .Anchor = sampleTextInput.Anchor
                        ' File paths are capped at 259 characters, below the 2000 used for the
                        ' other text fields.
                        .MaxLength = 259
                        .DataBindings.Add(New Binding("Text", dv, myTable & "." & colName))
                    End With
                    panel.Controls.Add(editor)

                    Dim btn As New Infragistics.Win.Misc.UltraButton
                    With btn
                        ' Browse sits 7 px right of the editor and open a further 7 px past it: an
                        ' editor ending at 384 puts browse at 391 to 419 and open at 426.
                        .Location = New Point(editor.Location.X + editor.Width + 7, standardLabel.Location.Y)
                        .Size = sampleBtnBrowse.Size
                        .Anchor = sampleBtnBrowse.Anchor
                        .Text = sampleBtnBrowse.Text
                        .Tag = editor
                        AddHandler .Click, AddressOf btnBrowseFile_Click
                    End With
                    panel.Controls.Add(btn)

                    Dim btn2 As New Infragistics.Win.Misc.UltraButton
                    With btn2
                        .Location = New Point(editor.Location.X + editor.Width + sampleBtnBrowse.Width + 14, standardLabel.Location.Y)
                        .Size = sampleBtnOpen.Size
                        .Anchor = sampleBtnOpen.Anchor
                        .Text = rmLocal.GetString("MICustomFieldsPanel.Open")
                        .Tag = editor
                        AddHandler .Click, AddressOf btnOpenFile_Click
                    End With
                    panel.Controls.Add(btn2)


                Case gCustomFieldTypes.URI 'Create a texteditor a push button for URI fields.

                    Dim editor As Infragistics.Win.UltraWinEditors.UltraTextEditor = New Infragistics.Win.UltraWinEditors.UltraTextEditor
                    With editor
                        .Location = New Point(LabelWidth, standardLabel.Location.Y)
                        .Size = EditorSize
                        .Anchor = sampleTextInput.Anchor
                        .MaxLength = 2000
                        .DataBindings.Add(New Binding("Text", dv, myTable & "." & colName))
                    End With
                    panel.Controls.Add(editor)

                    Dim btn As New Infragistics.Win.Misc.UltraButton
                    With btn
                        .Location = New Point(editor.Location.X + editor.Width + sampleBtnBrowse.Width + 14, standardLabel.Location.Y)
                        .Size = sampleBtnOpen.Size
                        .Anchor = sampleBtnOpen.Anchor
                        ' Clicking sends mail to the address in this editor through btnSend_Click.
                        .Text = rmLocal.GetString("MICustomFieldsPanel.Send")
                        .Tag = editor
                        AddHandler .Click, AddressOf btnSend_Click
                    End With
                    panel.Controls.Add(btn)

                Case gCustomFieldTypes.Memo 'Create a TextInput editor for MEMO fields

                    Dim editor As Infragistics.Win.UltraWinEditors.UltraTextEditor = New Infragistics.Win.UltraWinEditors.UltraTextEditor
                    With editor
                        .Multiline = True
                        .Location = New Point(LabelWidth, standardLabel.Location.Y)
                        ' Memo width uses the multiline sample with the same label reduction, and
                        ' the panel height becomes 112 + 20 = 132 px instead of the usual 32.
                        .Size = New Size(sampleMultilineTextinput.Size.Width - (LabelWidth - standardLabel.Width + 7), sampleMultilineTextinput.Size.Height)
                        .MaxLength = 2000
                        .Anchor = sampleMultilineTextinput.Anchor
                        .AcceptsReturn = True
                        panel.Height = sampleMultilineTextinput.Height + 20
                        .DataBindings.Add(New Binding("Text", dv, myTable & "." & colName))
                    End With
                    panel.Controls.Add(editor)

                Case gCustomFieldTypes.Decimal 'Create a NumericEditor for DECIMAL fields

                    Dim editor As Infragistics.Win.UltraWinEditors.UltraNumericEditor = New Infragistics.Win.UltraWinEditors.UltraNumericEditor
                    With editor
                        .Location = New Point(LabelWidth, standardLabel.Location.Y)
                        .Size = sampleNumericEditor.Size
                        .Anchor = sampleNumericEditor.Anchor
                        .NumericType = Infragistics.Win.UltraWinEditors.NumericType.Double
                        ' Numbers are formatted and parsed with the current culture.
                        .FormatProvider = ci

                        ' The field's format expression is turned by GetNumericFormats into the
                        ' display format and input mask; decimalPlaces is reset first because it
                        ' is shared across loop iterations.
                        formatExpr = MITblDefManager.CustomFieldNumFormat(myTable, field("fldId"), field)
                        decimalPlaces = 0
                        MIUtils.GetNumericFormats(formatExpr, formatString, inputMask, groupEnabled, ci, decimalPlaces)
                        .FormatString = formatString
                        .MaskInput = inputMask
                        .DataBindings.Add(New Binding("Value", dv, myTable & "." & colName))
                    End With
                    panel.Controls.Add(editor)


                Case gCustomFieldTypes.Integer 'Create a NumericEditor for INTEGER fields

                    Dim editor As Infragistics.Win.UltraWinEditors.UltraNumericEditor = New Infragistics.Win.UltraWinEditors.UltraNumericEditor
                    With editor
                        .Location = New Point(LabelWidth, standardLabel.Location.Y)
                        .Size = sampleNumericEditor.Size
                        .Anchor = sampleNumericEditor.Anchor
                        .NumericType = Infragistics.Win.UltraWinEditors.NumericType.Integer
                        .FormatProvider = ci
                        formatExpr = MITblDefManager.CustomFieldNumFormat(myTable, field("fldId"), field)
                        decimalPlaces = 0
                        MIUtils.GetNumericFormats(formatExpr, formatString, inputMask, groupEnabled, ci, decimalPlaces)
                        .FormatString = formatString
                        .MaskInput = inputMask
                        .DataBindings.Add(New Binding("Value", dv, myTable & "." & colName))
                    End With
                    panel.Controls.Add(editor)

                Case gCustomFieldTypes.Logical 'Create a checkbox for LOGICAL fields

                    Dim editor As New CheckBox
                    With editor
                        .Location = New Point(LabelWidth, standardLabel.Location.Y)
                        .Size = sampleCheckBox.Size
                        ' The check box binds to the source component, not the view manager, and
                        ' OnPropertyChanged writes each click to the column at once.
                        .DataBindings.Add(New Binding("Checked", mySource, myTable & "." & colName, False, DataSourceUpdateMode.OnPropertyChanged))
                    End With
                    panel.Controls.Add(editor)

                Case gCustomFieldTypes.DateTime 'Create a DateTimeEditor for DATETIME fields
                    Dim editor As Infragistics.Win.UltraWinEditors.UltraDateTimeEditor = New Infragistics.Win.UltraWinEditors.UltraDateTimeEditor
                    With editor
                        .Location = New Point(LabelWidth, standardLabel.Location.Y)
                        .Size = sampleDateTimeEditor.Size
                        'An empty mask clears the editor's mask and narrows it to 89 pixels.
                        If field("mask").trim.length = 0 Then
                            .MaskInput = ""
                            .Width = 89
                        Else
                            .MaskInput = field("mask")
                        End If
                        .DataBindings.Add(New Binding("Value", dv, myTable & "." & colName))
                    End With
                    panel.Controls.Add(editor)

                Case gCustomFieldTypes.Select 'Create a combobox for select lists.
                    Dim editor As Infragistics.Win.UltraWinEditors.UltraComboEditor = New Infragistics.Win.UltraWinEditors.UltraComboEditor
                    With editor
                        .DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList
                        .Location = New Point(LabelWidth, standardLabel.Location.Y)
                        .Size = sampleCombo.Size

                        ' Splits on commas, trims spaces and surrounding quotes, and stores each
                        ' item's zero-based position as its value: "Red", "Green" gives (0, Red)
                        ' and (1, Green), so the column holds the index, not the text.
                        Dim pList() As String = field("pList").split(",")
                        Dim listIndex As Integer = 0
                        For Each pListItem As String In pList
                            .Items.Add(New Infragistics.Win.ValueListItem(listIndex, pListItem.Trim.Trim(""""c)))
                            listIndex += 1
                        Next

                        .DataBindings.Add(New Binding("Value", dv, myTable & "." & colName))

                    End With
                    panel.Controls.Add(editor)


            End Select
            ' Each panel spans MainPanel's width, and the next one starts below it: a text row of
            ' 32 px then a memo of 132 px sit at y = 0 and 32, and the next row at 164.
            panel.Anchor = samplePanel.Anchor
            panel.Width = MainPanel.Width
            nextLocation.Y += panel.Size.Height + verticalSpacing
            MainPanel.Controls.Add(panel)
            ' Adding a column name that is already present throws, stopping the rebuild partway.
            controlSets.Add(panel.Tag, panel)
        Next
        MainPanel.ResumeLayout()
    End Sub

#End Region


#Region "Event Handlers"

    ''' <summary>
    ''' Tag holds the row's editor, read late-bound for its current text.
    ''' </summary>
    Private Sub btnOpenUrl_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        MIUtils.OpenUrl(sender.Tag.Text)
    End Sub

    Private Sub btnOpenFile_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        MIUtils.OpenDoc(sender.Tag.Text)
    End Sub

    Private Sub btnSend_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Prefixes the mailto scheme to the editor's text, so that text has to be an address.
        MIUtils.OpenUrl("mailto:" & sender.Tag.Text)
    End Sub

    ''' <summary>
    ''' Starts the dialog from the path in the editor; on OK it writes the chosen path back and
    ''' commits it.
    ''' </summary>
    Private Sub btnBrowseFile_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim initialDir As String
        Dim dlog As OpenFileDialog

        Try
            ' GetDirectoryName throws for empty text or invalid path characters; the catch then
            ' leaves no initial directory.
            initialDir = System.IO.Path.GetDirectoryName(sender.Tag.Text)
        Catch ex As Exception
            initialDir = ""
        End Try

        dlog = New OpenFileDialog

        dlog.FileName = sender.Tag.Text

        ' A root path gives Nothing and a bare file name gives an empty string; both leave the
        ' dialog's default folder.
        If Not initialDir Is Nothing AndAlso initialDir.Length > 0 Then
            dlog.InitialDirectory = initialDir
        End If

        If dlog.ShowDialog() = DialogResult.OK Then
            sender.Tag.Text = dlog.FileName
            ' Commits at once so the new path reaches the row without waiting for focus to leave
            ' the editor.
            Me.EndCurrentEdit()
        End If
        dlog.Dispose()

    End Sub
#End Region


End Class
