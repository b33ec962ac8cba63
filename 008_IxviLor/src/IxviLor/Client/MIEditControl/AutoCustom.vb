Imports IxviLor.TblDefManager.MITblDefManager
Namespace IxviLor.Client.MIEditControl
''' <summary>
''' Dialog that edits two settings objects, InfoCreate for the control and InfoFinderCreate for its
''' lookup finder, along with four option flags. Load copies them into the controls, and the combo
''' handlers cascade from source to table to field. On the ViewFinder tab one pair of list boxes is
''' reused for the Display, Return, Search and Order by column lists, so each list is written back
''' to InfoFinderCreate whenever the Select choice changes and once more in btnOK_Click.
''' </summary>
Public Class AutoCustom

    ''' <summary>
    ''' Items for cmbSelect. These strings are also the Case labels in every Select Case on
    ''' CurSelect, so a label changed here must be changed there too, including the space in "Order
    ''' by".
    ''' </summary>
    Dim ArSelect() As String = New String() {"Display", "Return", "Search", "Order by"}
    ''' <summary>
    ''' Column names of the current finder table, rebuilt by InitControls and by
    ''' cmbVTable_SelectedIndexChanged. Every list refill reads AllFields.Length, so a finder table
    ''' must have been loaded before Display, Return, Search or Order by is shown.
    ''' </summary>
    Dim AllFields() As String
    Dim AllFieldsL As ArrayList
    ''' <summary>
    ''' Data source components, read by 1-based index in InitControls and by name key in
    ''' cmbSource_SelectedIndexChanged. The caller must therefore add each source under its own Name
    ''' as the key.
    ''' </summary>
    Dim ColControls As New Collection
    ''' <summary>
    ''' The selected data source, called late-bound through DefinedTables and
    ''' DefinedColumnsForTable, so whatever is stored here must expose those members.
    ''' </summary>
    Dim CurSource As Object = New Object
    Dim DefDT As DataTable
    ''' <summary>
    ''' Which finder list lbSel currently shows. cmbSelect_SelectedIndexChanged and btnOK_Click
    ''' write lbSel back into the array named here.
    ''' </summary>
    Dim CurSelect As String = "Display"
    ''' <summary>
    ''' Public results read by the caller after the dialog closes. Both objects are edited in place
    ''' while the dialog is open, not only when OK is pressed.
    ''' </summary>
    Public InfoCreate As New ClassInfo(20, 20)
    Public InfoFinderCreate As New ClassInfoFinder
    Public InfoReadOnly As Boolean
    Public AutoEndEdit As Boolean
    Public AutoLateBinding As Boolean
    Public UseLabelText As Boolean

    ''' <summary>
    ''' Constructor for a new control. It fills default settings and leaves every finder list
    ''' Nothing, meaning no columns chosen.
    ''' </summary>
    Public Sub New(ByVal Col As Collection)
        MyBase.New()
        InitializeComponent()

        With InfoCreate
            .controlType = ControlType.EditControl
            .DataSource = ""
            .FieldName = ""
            .TableName = ""
            .LabelLength = 0
            .ShowFinder = True
            .ShowNav = True
            .ShowNew = True
        End With

        With InfoFinderCreate
            .FinderDataTable = ""
            .FinderFilter = ""
            .DisplayFields = Nothing
            .ReturnFields = Nothing
            .SearchFields = Nothing
            .OrderFields = Nothing
        End With
        ColControls = Col
        InfoReadOnly = False
        AutoEndEdit = True

    End Sub

    ''' <summary>
    ''' Constructor for editing an existing control. The given settings objects are assigned
    ''' straight to the public fields, so changes made in the dialog are made on the objects passed
    ''' in.
    ''' </summary>
    Public Sub New(ByVal Value As ClassInfo, ByVal Value1 As ClassInfoFinder, ByVal ClassReadOnly As Boolean, ByVal ClassAutoEndEdit As Boolean, ByVal ClassLateBinding As Boolean, ByVal ClassUseLabelText As Boolean, ByVal Col As Collection)
        'Parameters: Value- classinfo, Value1- classInfofinder
        MyBase.New()
        InitializeComponent()
        InfoCreate = Value
        InfoFinderCreate = Value1
        InfoReadOnly = ClassReadOnly
        AutoEndEdit = ClassAutoEndEdit
        AutoLateBinding = ClassLateBinding
        UseLabelText = ClassUseLabelText
        ColControls = Col

    End Sub

    ''' <summary>
    ''' Copies the stored settings into the controls. Called from Load, so the designer controls
    ''' already exist.
    ''' </summary>
    Private Sub InitControls()
        Dim i As Integer
        Dim TmpStr As String
        Dim Str As String

        ' Binding to the enum names makes every cmbType item a name string.
        ' cmbType_SelectedIndexChanged compares against these names and btnOK_Click parses them
        ' back with Enum.Parse.
        cmbType.DataSource = System.Enum.GetNames(GetType(ControlType))
        cmbSource.Text = ""
        cmbTable.Text = ""
        cmbField.Text = ""
        cmbSource.SelectedItem = ""
        cmbTable.SelectedItem = ""
        cmbField.SelectedItem = ""

        ' View  Finder controls
        cmbVSource.Text = ""
        cmbVTable.Text = ""
        cmbVSource.SelectedItem = ""
        cmbVSource.Enabled = False
        cmbVTable.SelectedItem = ""
        btnUp.Enabled = False
        btnUp.Visible = False
        btnDown.Enabled = False
        btnDown.Visible = False

        CurSelect = "Display"

        ' The view tables offered are the names of the gTables enum, not tables read from a data
        ' source.
        Dim gTableStrings() As String = System.Enum.GetNames(GetType(IxviLor.Globals.gTables))
        For Each TmpStr In gTableStrings
            cmbVTable.Items.Add(TmpStr)
        Next TmpStr

        ' fill in Source combo
        For i = 1 To ColControls.Count
            ' Every source name is listed. Only the one matching InfoCreate.DataSource becomes
            ' CurSource and restores the table and field text.
            cmbSource.Items.Add(ColControls(i).Name)
            If (InfoCreate.DataSource = ColControls(i).Name) Then
                CurSource = ColControls(i)
                cmbSource.Text = InfoCreate.DataSource
                cmbTable.Text = InfoCreate.TableName
                cmbField.Text = InfoCreate.FieldName
            End If
        Next i

        ' Fill in All Fields based on FinderTable - used when change the Finder Table
        ' Get all fields in Table

        If InfoFinderCreate.FinderDataTable <> "" Then
            ' AllFields is built here, before cmbVTable text and cmbSelect's data source are set,
            ' because their change handlers read it. It stays Nothing when no finder table is
            ' stored yet.
            DefDT = GetTableDef(InfoFinderCreate.FinderDataTable, True)
            AllFieldsL = New ArrayList
            For i = 0 To DefDT.Rows.Count - 1
                ' A column is kept only when the ATTRIBUTES text contains no "C" at any position;
                ' for example "P" is kept while "C" or "PC" is dropped.
                If DefDT.Rows(i)("ATTRIBUTES").ToString.LastIndexOf("C") < 0 Then
                    Str = DefDT.Rows(i)("COLUMN_NAME").ToString
                    AllFieldsL.Add(Str)
                End If
            Next i

            ' ArrayList.Remove drops only the first exact, case-sensitive match of the rowVer
            ' column name.
            If AllFieldsL.Contains("rowVer") Then
                AllFieldsL.Remove("rowVer")
            End If
            ' Converts the untyped ArrayList into the String() that the list-refill loops index.
            AllFields = CType(AllFieldsL.ToArray(GetType(System.String)), String())
        End If

        ' Fill in the Control Tables combo on the view Finder tab
        cmbVTable.Text = InfoFinderCreate.FinderDataTable

        cmbType.Text = System.Enum.GetName(GetType(ControlType), InfoCreate.controlType)
        ' The designer gives this control a range of 0 to 400, so a stored LabelLength outside
        ' that range makes this assignment throw.
        NumericUpDown1.Value = InfoCreate.LabelLength
        Check1.Checked = InfoCreate.ShowNav
        Check1.Enabled = False
        Check2.Checked = InfoCreate.ShowFinder
        Check3.Checked = InfoCreate.ShowNew
        Check3.Enabled = False
        Check5.Checked = InfoReadOnly
        Check4.Checked = AutoEndEdit
        chkBind.Checked = AutoLateBinding
        chkLabel.Checked = UseLabelText

        cmbSelect.DataSource = ArSelect

        ' GroupBox1 holds Check1 to Check3, the navigation, finder and new-button options. It is
        ' enabled only for the edit, numeric and text box types. cmbType_SelectedIndexChanged
        ' repeats this table for later changes and adds the Check2 rule.
        Select Case InfoCreate.controlType
            Case ControlType.NumericControl
                NumericUpDown1.Enabled = True
                GroupBox1.Enabled = True
                Label2.Enabled = True
            Case ControlType.EditControl
                NumericUpDown1.Enabled = True
                GroupBox1.Enabled = True
                Label2.Enabled = True
            Case ControlType.TextBox
                NumericUpDown1.Enabled = True
                GroupBox1.Enabled = True
                Label2.Enabled = True
            Case ControlType.ComboBox
                NumericUpDown1.Enabled = True
                GroupBox1.Enabled = False
                Label2.Enabled = False
            Case ControlType.DataTimePicker
                NumericUpDown1.Enabled = True
                GroupBox1.Enabled = False
                Label2.Enabled = False
            Case ControlType.CheckBox
                NumericUpDown1.Enabled = True
                GroupBox1.Enabled = False
                Label2.Enabled = False
        End Select

    End Sub

    Private Sub AutoCustom_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        InitControls()
    End Sub

    ''' <summary>
    ''' Choosing a source empties the table and field combos, because their names belong to the
    ''' previous source, then lists the tables the new source defines.
    ''' </summary>
    Private Sub cmbSource_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbSource.SelectedIndexChanged
        Dim i As Integer
        Dim Value As String

        If Not cmbSource.SelectedItem Is Nothing Then
            Value = cmbSource.SelectedItem.ToString()
            cmbTable.Items.Clear()
            cmbTable.Text = ""
            cmbField.Items.Clear()
            cmbField.Text = ""
            ' String key lookup into the Collection; a name that was not used as a key is not
            ' found.
            CurSource = ColControls(Value)
            Dim strTmpArray() As String
            strTmpArray = CurSource.DefinedTables()
            For i = 0 To strTmpArray.Length - 1
                cmbTable.Items.Add(CType(strTmpArray(i), Object))
            Next
        End If
    End Sub

    ''' <summary>
    ''' Lists the columns of the chosen table. CurSource must already hold a source, set either by
    ''' InitControls or by cmbSource_SelectedIndexChanged.
    ''' </summary>
    Private Sub cmbTable_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbTable.SelectedIndexChanged
        Dim i As Integer
        Dim Value As String

        If Not cmbTable.SelectedItem Is Nothing Then
            Value = cmbTable.SelectedItem.ToString()
            cmbField.Items.Clear()
            cmbField.Text = ""
            Dim strTmpArray() As String
            strTmpArray = CType(CurSource.DefinedColumnsForTable(Value), String())
            For i = 0 To strTmpArray.Length - 1
                cmbField.Items.Add(CType(strTmpArray(i), Object))
            Next
            ' The rowVer column is never offered as a bound field.
            If cmbField.Items.Contains("rowVer") Then
                cmbField.Items.Remove("rowVer")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Handles two cases. Reselecting the stored finder table reloads the list pair for CurSelect.
    ''' Any other table rebuilds AllFields and discards all four stored lists, because their column
    ''' names came from the old table.
    ''' </summary>
    Private Sub cmbVTable_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbVTable.SelectedIndexChanged
        Dim i As Integer
        Dim Value As String
        Dim Str As String

        If cmbVTable.SelectedIndex <> -1 Then
            Value = Me.cmbVTable.SelectedItem.ToString
            Me.cmbVTable.Text = Value

            ' determine if value is another Table else populate it
            If Value = InfoFinderCreate.FinderDataTable Then
                Select Case CurSelect
                    Case "Display"
                        ' set up Display fields
                        CurSelect = "Display"
                        ' Put in the unselected fields.  The Selected field are in the classInfoFinder
                        ' display fields list
                        lbUnSel.Items.Clear()
                        ' Refill pattern: put every column in lbUnSel, then move each stored name
                        ' into lbSel. lbUnSel.Items.Remove ignores a name that is not present, so
                        ' a stored column missing from the table only shows up in lbSel.
                        For i = 0 To AllFields.Length - 1
                            lbUnSel.Items.Add(AllFields(i))
                        Next

                        '  Now the selected foe Display
                        lbSel.Items.Clear()
                        If Not InfoFinderCreate.DisplayFields Is Nothing Then
                            If InfoFinderCreate.DisplayFields.Length > 0 Then
                                For i = 0 To InfoFinderCreate.DisplayFields.Length - 1
                                    lbSel.Items.Add(InfoFinderCreate.DisplayFields(i))
                                    lbUnSel.Items.Remove(InfoFinderCreate.DisplayFields(i))
                                Next
                            End If
                        End If

                    Case "Return"
                        ' set up  Return fields
                        CurSelect = "Return"
                        ' Put in the unselected fields.  The Selected field are in the classInfoFinder
                        ' Return fields list
                        lbUnSel.Items.Clear()
                        For i = 0 To AllFields.Length - 1
                            lbUnSel.Items.Add(AllFields(i))
                        Next

                        '  Now the selected for Return
                        lbSel.Items.Clear()
                        If Not InfoFinderCreate.ReturnFields Is Nothing Then
                            If InfoFinderCreate.ReturnFields.Length > 0 Then
                                For i = 0 To InfoFinderCreate.ReturnFields.Length - 1
                                    lbSel.Items.Add(InfoFinderCreate.ReturnFields(i))
                                    lbUnSel.Items.Remove(InfoFinderCreate.ReturnFields(i))
                                Next
                            End If
                        End If
                    Case "Search"
                        ' set up  Search fields
                        CurSelect = "Search"

                    Case "Order by"
                        ' set up  Order fields
                        CurSelect = "Order by"
                End Select
            Else
                ' build up all fields from new table
                lbUnSel.Items.Clear()
                lbSel.Items.Clear()

                ' Example: with table A stored, picking B resets all four lists to Nothing and
                ' sets FinderDataTable to B. Picking A again then also takes this branch, so A's
                ' earlier lists are not restored.
                DefDT = GetTableDef(Value, True)
                AllFieldsL = New ArrayList
                For i = 0 To DefDT.Rows.Count - 1
                    If DefDT.Rows(i)("ATTRIBUTES").ToString.LastIndexOf("C") < 0 Then
                        Str = DefDT.Rows(i)("COLUMN_NAME").ToString
                        AllFieldsL.Add(Str)
                    End If
                Next i
                If AllFieldsL.Contains("rowVer") Then
                    AllFieldsL.Remove("rowVer")
                End If
                AllFields = CType(AllFieldsL.ToArray(GetType(System.String)), String())

                For i = 0 To AllFields.Length - 1
                    lbUnSel.Items.Add(AllFields(i))
                Next

                ' rebuild fields
                InfoFinderCreate.FinderDataTable = Me.cmbVTable.SelectedItem
                InfoFinderCreate.DisplayFields = Nothing
                InfoFinderCreate.ReturnFields = Nothing
                InfoFinderCreate.SearchFields = Nothing
                InfoFinderCreate.OrderFields = Nothing

            End If

        End If
    End Sub

    ''' <summary>
    ''' lbUnSel is sorted, so names moved back land alphabetically. lbSel is unsorted and keeps
    ''' insertion order, which becomes the order of the saved field array.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        ' Single >
        Dim Value As String
        If Not lbUnSel.SelectedItem Is Nothing Then
            Value = CType(lbUnSel.SelectedItem, String)
            lbUnSel.Items.Remove(Value)
            lbSel.Items.Add(Value)
        End If
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        ' Single <
        Dim Value As String
        If Not lbSel.SelectedItem Is Nothing Then
            Value = CType(lbSel.SelectedItem, String)
            lbSel.Items.Remove(Value)
            lbUnSel.Items.Add(Value)
        End If
    End Sub

    ''' <summary>
    ''' The loop only reads lbUnSel while adding to lbSel, and lbUnSel is cleared afterwards, so the
    ''' collection being enumerated is never changed mid-loop.
    ''' </summary>
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        ' double >
        Dim Value As String
        If lbUnSel.Items.Count >= 1 Then
            For Each Value In lbUnSel.Items
                lbSel.Items.Add(Value)
            Next
            lbUnSel.Items.Clear()
        End If
    End Sub

    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        ' double <
        Dim Value As String
        If lbSel.Items.Count >= 1 Then
            For Each Value In lbSel.Items
                lbUnSel.Items.Add(Value)
            Next
            lbSel.Items.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Runs in two phases: first save lbSel into the array for the old CurSelect, then load the
    ''' list pair for the newly chosen mode. The order matters, because loading clears lbSel. With
    ''' no view table text, nothing is saved or loaded.
    ''' </summary>
    Private Sub cmbSelect_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbSelect.SelectedIndexChanged
        ' have to save the lb0Sel items in the Infofindercreate fields
        Dim value As String
        Dim i As Integer
        ' Up and Down are hidden for every mode and shown again only for Order by, the one list
        ' whose order is edited.
        btnUp.Enabled = False
        btnUp.Visible = False
        btnDown.Enabled = False
        btnDown.Visible = False

        If Not Me.cmbVTable.Text = "" Then
            If Not Me.CurSelect Is Nothing Then
                ' Store the sel in the Infofindercreate for the current select
                Select Case CurSelect
                    Case "Display"
                        With InfoFinderCreate
                            ' An empty selection is stored as Nothing, not as a zero-length array.
                            ' Example: three items in lbSel give ReDim DisplayFields(2), filled at
                            ' indexes 0 to 2.
                            If lbSel.Items.Count > 0 Then
                                ReDim .DisplayFields(lbSel.Items.Count - 1)
                                For i = 0 To .DisplayFields.Length - 1
                                    .DisplayFields(i) = CType(lbSel.Items(i), String)
                                Next
                            Else
                                .DisplayFields = Nothing
                            End If
                        End With
                    Case "Return"
                        With InfoFinderCreate
                            If lbSel.Items.Count > 0 Then
                                ReDim .ReturnFields(lbSel.Items.Count - 1)
                                For i = 0 To .ReturnFields.Length - 1
                                    .ReturnFields(i) = CType(lbSel.Items(i), String)
                                Next
                            Else
                                .ReturnFields = Nothing
                            End If
                        End With
                    Case "Search"
                        With InfoFinderCreate
                            If lbSel.Items.Count > 0 Then
                                ReDim .SearchFields(lbSel.Items.Count - 1)
                                For i = 0 To .SearchFields.Length - 1
                                    .SearchFields(i) = CType(lbSel.Items(i), String)
                                Next
                            Else
                                .SearchFields = Nothing
                            End If
                        End With
                    Case "Order by"
                        With InfoFinderCreate
                            If lbSel.Items.Count > 0 Then
                                ReDim .OrderFields(lbSel.Items.Count - 1)
                                For i = 0 To .OrderFields.Length - 1
                                    .OrderFields(i) = CType(lbSel.Items(i), String)
                                Next
                            Else
                                .OrderFields = Nothing
                            End If
                        End With
                End Select

            End If

            If Not Me.cmbSelect.SelectedItem Is Nothing Then
                value = Me.cmbSelect.SelectedItem.ToString
                Select Case value
                    Case "Display"
                        ' set up Display fields
                        CurSelect = "Display"
                        ' Put in the unselected fields.  The Selected field are in the classInfoFinder
                        ' display fields list
                        lbUnSel.Items.Clear()
                        For i = 0 To AllFields.Length - 1
                            lbUnSel.Items.Add(AllFields(i))
                        Next

                        '  Now the selected fields for Display
                        lbSel.Items.Clear()
                        If Not InfoFinderCreate.DisplayFields Is Nothing Then
                            If InfoFinderCreate.DisplayFields.Length > 0 Then
                                For i = 0 To InfoFinderCreate.DisplayFields.Length - 1
                                    lbSel.Items.Add(InfoFinderCreate.DisplayFields(i))
                                    lbUnSel.Items.Remove(InfoFinderCreate.DisplayFields(i))
                                Next
                            End If
                        End If

                    Case "Return"
                        ' set up  Return fields
                        CurSelect = "Return"
                        ' Put in the unselected fields.  The Selected field are in the classInfoFinder
                        ' Return fields list
                        lbUnSel.Items.Clear()
                        For i = 0 To AllFields.Length - 1
                            lbUnSel.Items.Add(AllFields(i))
                        Next

                        '  Now the selected foe Return
                        lbSel.Items.Clear()
                        If Not InfoFinderCreate.ReturnFields Is Nothing Then
                            If InfoFinderCreate.ReturnFields.Length > 0 Then
                                For i = 0 To InfoFinderCreate.ReturnFields.Length - 1
                                    lbSel.Items.Add(InfoFinderCreate.ReturnFields(i))
                                    lbUnSel.Items.Remove(InfoFinderCreate.ReturnFields(i))
                                Next
                            End If
                        End If
                    Case "Search"
                        ' set up  Search fields
                        CurSelect = "Search"
                        ' Put in the unselected fields.  The Selected field are in the classInfoFinder
                        ' Search fields list
                        lbUnSel.Items.Clear()
                        For i = 0 To AllFields.Length - 1
                            lbUnSel.Items.Add(AllFields(i))
                        Next

                        '  Now the selected for Search
                        lbSel.Items.Clear()
                        If Not InfoFinderCreate.SearchFields Is Nothing Then
                            If InfoFinderCreate.SearchFields.Length > 0 Then
                                For i = 0 To InfoFinderCreate.SearchFields.Length - 1
                                    lbSel.Items.Add(InfoFinderCreate.SearchFields(i))
                                    lbUnSel.Items.Remove(InfoFinderCreate.SearchFields(i))
                                Next
                            End If
                        End If

                    ' For Order by the position in lbSel is the sort order saved into OrderFields,
                    ' which is why the reorder buttons appear only here.
                    Case "Order by"
                        ' set up  Order fields
                        CurSelect = "Order by"

                        '  enable the hidden up/down buttons
                        btnUp.Enabled = True
                        btnUp.Visible = True
                        btnDown.Enabled = True
                        btnDown.Visible = True
                        ' Put in the unselected fields.  The Selected field are in the classInfoFinder
                        ' Order fields list
                        lbUnSel.Items.Clear()
                        For i = 0 To AllFields.Length - 1
                            lbUnSel.Items.Add(AllFields(i))
                        Next

                        '  Now the selected for Order
                        lbSel.Items.Clear()
                        If Not InfoFinderCreate.OrderFields Is Nothing Then
                            If InfoFinderCreate.OrderFields.Length > 0 Then
                                For i = 0 To InfoFinderCreate.OrderFields.Length - 1
                                    lbSel.Items.Add(InfoFinderCreate.OrderFields(i))
                                    lbUnSel.Items.Remove(InfoFinderCreate.OrderFields(i))
                                Next
                            End If
                        End If
                End Select
            End If

        End If
    End Sub

    ''' <summary>
    ''' Mirrors the type table in InitControls. The finder option Check2 can be used only for the
    ''' numeric, edit and text box types; all other types lock the whole option group and its label.
    ''' </summary>
    Private Sub cmbType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbType.SelectedIndexChanged
        ' change the selections in the advanced & others tab 
        Dim value As String
        If Not cmbType.SelectedItem Is Nothing Then
            value = cmbType.SelectedItem.ToString
            If value = ControlType.NumericControl.ToString Then
                NumericUpDown1.Enabled = True
                GroupBox1.Enabled = True
                Check1.Enabled = False
                Check2.Enabled = True
                Check3.Enabled = False
                Label2.Enabled = True
            ElseIf value = ControlType.EditControl.ToString Then
                NumericUpDown1.Enabled = True
                GroupBox1.Enabled = True
                Check1.Enabled = False
                Check2.Enabled = True
                Check3.Enabled = False
                Label2.Enabled = True
            ElseIf value = ControlType.TextBox.ToString Then
                NumericUpDown1.Enabled = True
                GroupBox1.Enabled = True
                Check1.Enabled = False
                Check2.Enabled = True
                Check3.Enabled = False
                Label2.Enabled = True
            ElseIf value = ControlType.ComboBox.ToString Then
                NumericUpDown1.Enabled = True
                GroupBox1.Enabled = False
                Check1.Enabled = False
                Check2.Enabled = False
                Check3.Enabled = False
                Label2.Enabled = False
            ElseIf value = ControlType.DataTimePicker.ToString Then
                NumericUpDown1.Enabled = True
                GroupBox1.Enabled = False
                Check1.Enabled = False
                Check2.Enabled = False
                Check3.Enabled = False
                Label2.Enabled = False
            ElseIf value = ControlType.CheckBox.ToString Then
                NumericUpDown1.Enabled = True
                GroupBox1.Enabled = False
                Check1.Enabled = False
                Check2.Enabled = False
                Check3.Enabled = False
                Label2.Enabled = False
            End If
            If Check5.Checked Then
                Check2.Enabled = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' btnOK has DialogResult OK, so the form closes after this handler writes the controls back
    ''' into InfoCreate and InfoFinderCreate.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' store changes back to  the InfocreateOBject
        Dim i As Integer
        With InfoCreate
            ' Store the Detail Edit here
            .controlType = System.Enum.Parse(GetType(ControlType), cmbType.SelectedItem)
            If Not cmbSource.SelectedItem Is Nothing Then
                .DataSource = cmbSource.SelectedItem.ToString()
            Else
                .DataSource = ""
            End If
            If Not cmbTable.SelectedItem Is Nothing Then
                .TableName = cmbTable.SelectedItem.ToString()
            Else
                .TableName = ""
            End If
            If Not cmbField.SelectedItem Is Nothing Then
                .FieldName = cmbField.SelectedItem.ToString()
            Else
                .FieldName = ""
            End If
            .LabelLength = CInt(NumericUpDown1.Value)
            .ShowFinder = Check2.Checked
            .ShowNav = Check1.Checked
            .ShowNew = Check3.Checked
            ' Validate that a comb0Box, DTP or CheckBox has no ViewFinder button
            If .controlType = ControlType.ComboBox Or .controlType = ControlType.DataTimePicker Or .controlType = ControlType.CheckBox Then

                .ShowFinder = False
            End If


        End With

        ' Store the ViewFinderCreate info here
        With InfoFinderCreate
            ' store the Datatable here
            If Not Me.cmbVTable.SelectedItem Is Nothing Then
                ' The table is taken from the combo text, but only when a combo item is selected;
                ' otherwise no finder table is stored.
                .FinderDataTable = cmbVTable.Text
            Else
                .FinderDataTable = ""
            End If
        End With

        ' store the sel info based on current select
        If Not Me.CurSelect Is Nothing Then
            Select Case CurSelect
                Case "Display"
                    With InfoFinderCreate
                        If lbSel.Items.Count > 0 Then
                            ReDim .DisplayFields(lbSel.Items.Count - 1)
                            For i = 0 To .DisplayFields.Length - 1
                                .DisplayFields(i) = CType(lbSel.Items(i), String)
                            Next
                        Else
                            .DisplayFields = Nothing
                        End If
                    End With
                Case "Return"
                    With InfoFinderCreate
                        If lbSel.Items.Count > 0 Then
                            ReDim .ReturnFields(lbSel.Items.Count - 1)
                            For i = 0 To .ReturnFields.Length - 1
                                .ReturnFields(i) = CType(lbSel.Items(i), String)
                            Next
                        Else
                            .ReturnFields = Nothing
                        End If
                    End With
                Case "Search"
                    With InfoFinderCreate
                        If lbSel.Items.Count > 0 Then
                            ReDim .SearchFields(lbSel.Items.Count - 1)
                            For i = 0 To .SearchFields.Length - 1
                                .SearchFields(i) = CType(lbSel.Items(i), String)
                            Next
                        Else
                            .SearchFields = Nothing
                        End If
                    End With
                Case "Order by"
                    With InfoFinderCreate
                        If lbSel.Items.Count > 0 Then
                            ReDim .OrderFields(lbSel.Items.Count - 1)
                            For i = 0 To .OrderFields.Length - 1
                                .OrderFields(i) = CType(lbSel.Items(i), String)
                            Next
                        Else
                            .OrderFields = Nothing
                        End If
                    End With
            End Select
        End If

    End Sub

    ''' <summary>
    ''' Swaps the selected item with the one above and keeps it selected. Example: with a, b, c and
    ''' c selected (i = 2), removing at 2 and then at 1 leaves a; inserting c at 1 and b at 2 gives
    ''' a, c, b, with index 1 selected. The higher index is removed first so the lower index still
    ''' points at the right item.
    ''' </summary>
    Private Sub btnUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUp.Click
        ' move up the selected
        Dim tmpStr As Object
        Dim tmpStr2 As Object
        Dim i As Integer = Me.lbSel.SelectedIndex
        ' Index 0 or no selection (-1) does nothing.
        If i > 0 Then
            tmpStr = Me.lbSel.Items(i - 1)
            tmpStr2 = Me.lbSel.Items(i)
            lbSel.Items.RemoveAt(i)
            lbSel.Items.RemoveAt(i - 1)
            lbSel.Items.Insert(i - 1, tmpStr2)
            lbSel.Items.Insert(i, tmpStr)
            Me.lbSel.SetSelected(i - 1, True)
        End If

    End Sub

    ''' <summary>
    ''' Mirror of btnUp_Click. Example: with a, b, c and a selected (i = 0), removing at 1 and then
    ''' at 0 empties out to c; inserting b at 0 and a at 1 gives b, a, c, with index 1 selected.
    ''' </summary>
    Private Sub btnDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDown.Click
        ' move down the selectedIndex
        Dim tmpStr As Object
        Dim tmpStr2 As Object
        Dim i As Integer = Me.lbSel.SelectedIndex
        ' Needs a selection that is not already last.
        If i >= 0 AndAlso i < Me.lbSel.Items.Count - 1 Then
            tmpStr = Me.lbSel.Items(i + 1)
            tmpStr2 = Me.lbSel.Items(i)
            lbSel.Items.RemoveAt(i + 1)
            lbSel.Items.RemoveAt(i)
            lbSel.Items.Insert(i, tmpStr)
            lbSel.Items.Insert(i + 1, tmpStr2)
            lbSel.SetSelected(i + 1, True)
        End If

    End Sub

    ''' <summary>
    ''' Read-only clears and locks the finder option. Unchecking read-only only unlocks Check2 and
    ''' does not tick it again.
    ''' </summary>
    Private Sub Check5_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Check5.CheckedChanged
        ' Disable Viewfinder button if readonly is checked
        InfoReadOnly = Check5.Checked
        If Check5.Checked = True Then
            Check2.Checked = False
            Check2.Enabled = False
        Else
            Check2.Enabled = True
        End If

    End Sub

    Private Sub Check4_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Check4.CheckedChanged
        ' These flag handlers update the public fields as soon as the box changes, not in
        ' btnOK_Click, so the fields follow the boxes even if the dialog is cancelled.
        AutoEndEdit = Check4.Checked
    End Sub

    Private Sub chkBind_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkBind.CheckedChanged
        AutoLateBinding = chkBind.Checked
    End Sub

    Private Sub chkLabel_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkLabel.CheckedChanged
        UseLabelText = chkLabel.Checked
    End Sub
End Class
End Namespace
