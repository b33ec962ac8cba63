Imports Infragistics.Win
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Shared
Imports IxviLor.Client.MISourceComponent
Imports IxviLor.ClientGlobals
Imports IxviLor.Client.MIUltraDataGrid
Imports IxviLor.NetControlLibrary.FindToolbar
Namespace IxviLor
''' <summary>
''' Modal lookup form. The constructors copy the caller's settings into InfoFinder and store the
''' initial key values. Load then builds or reuses a data set, pages to the initial key, sets up the
''' grid and find toolbar, sorts the rows and preselects one. Select, or a double-click, copies the
''' ReturnFields of the active row into FoundValue and closes with OK. Callers should read
''' FoundValue only after ShowDialog returns OK.
''' </summary>
Public Class Finder

#Region "variables and publics"

    ''' <summary>
    ''' Per-instance copy of the lookup settings. Load writes its defaults for DisplayFields,
    ''' SearchFields, ReturnFields and OrderFields here when they are Nothing, and addLookupField
    ''' appends to LookupFields here, so those defaults land on this object and not on the caller's
    ''' Info.
    ''' </summary>
    Dim InfoFinder As New ClassInfoFinder
    ''' <summary>
    ''' Replaced in Load by the DataView behind the grid's CurrencyManager, so the sort set on it is
    ''' the order the grid shows.
    ''' </summary>
    Dim DDV As New System.Data.DataView


    ''' <summary>
    ''' Created in Load only when myContextDS is Nothing; the context-data-set path never assigns
    ''' it.
    ''' </summary>
    Dim FinderSource As MISourceComponent
    ''' <summary>
    ''' Result read by the caller: one string per ReturnFields entry, in ReturnFields order, with
    ''' DBNull stored as "". Until a selection or a new record fills it, it holds a single empty
    ''' string.
    ''' </summary>
    Public FoundValue() As String = {""}
    ''' <summary>
    ''' Holds either one value (a key, or a filter expression containing "=" or "&lt;&gt;") or one
    ''' value per key column in key order. Load may replace element 0 with a looked-up key.
    ''' </summary>
    Public InitialSelectedValue() As Object = {""}

    Dim asm As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly
    Dim resName As String = "Res"
    ''' <summary>
    ''' Upper-cased three-letter language code of the current culture; an English culture gives
    ''' "ENG", so the resource base name becomes "ResENG".
    ''' </summary>
    Dim sLang As String = System.Windows.Forms.Application.CurrentCulture.ThreeLetterISOLanguageName.ToUpper
    ''' <summary>
    ''' Used only for the "select a row first" message in btnSelect_Click.
    ''' </summary>
    Protected rmLocal As System.Resources.ResourceManager = New System.Resources.ResourceManager(resName & sLang, asm)
#End Region

#Region "Fill Form"
    ''' <summary>
    ''' When set, the grid binds straight to this table of the caller's data set and no paging
    ''' queries are issued; when Nothing, Load builds its own source through FinderSource.
    ''' </summary>
    Dim myContextDS As DataSet = Nothing
#End Region


    ''' <summary>
    ''' Single-value constructor. Info is late-bound, so it must expose every property read below or
    ''' the call fails at run time with a missing-member error.
    ''' </summary>
    Public Sub New(ByVal initialValue As String, ByVal Info As Object)
        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        Me.StartPosition = FormStartPosition.CenterScreen
        ' Add any initialization after the InitializeComponent() call
        InitialSelectedValue(0) = initialValue

        InfoFinder.FinderDataTable = Info.FinderDataTable
        InfoFinder.DisplayFields = Info.DisplayFields
        InfoFinder.FinderFilter = Info.FinderFilter
        InfoFinder.OrderFields = Info.OrderFields
        InfoFinder.ReturnFields = Info.ReturnFields
        InfoFinder.SearchFields = Info.SearchFields
        InfoFinder.LookupFields = Info.LookupFields
        InfoFinder.FinderAllowNew = Info.FinderAllowNew
        InfoFinder.EnableTogglingClosedOrders = Info.EnableTogglingClosedOrders
        InfoFinder.AlwaysHideInactiveRecords = Info.AlwaysHideInactiveRecords
    End Sub

    ''' <summary>
    ''' Multi-value constructor. It copies the values element by element, so Load's later
    ''' replacement of element 0 never changes the caller's array.
    ''' </summary>
    Public Sub New(ByVal initialValues() As Object, ByVal Info As Object)
        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        Me.StartPosition = FormStartPosition.CenterScreen
        ' Add any initialization after the InitializeComponent() call
        ReDim InitialSelectedValue(initialValues.Length - 1)
        For i As Integer = 0 To initialValues.Length - 1
            InitialSelectedValue(i) = initialValues(i)
        Next

        InfoFinder.FinderDataTable = Info.FinderDataTable
        InfoFinder.DisplayFields = Info.DisplayFields
        InfoFinder.FinderFilter = Info.FinderFilter
        InfoFinder.OrderFields = Info.OrderFields
        InfoFinder.ReturnFields = Info.ReturnFields
        InfoFinder.SearchFields = Info.SearchFields
        InfoFinder.LookupFields = Info.LookupFields
        InfoFinder.FinderAllowNew = Info.FinderAllowNew
        InfoFinder.EnableTogglingClosedOrders = Info.EnableTogglingClosedOrders
        InfoFinder.AlwaysHideInactiveRecords = Info.AlwaysHideInactiveRecords
    End Sub

    ''' <summary>
    ''' Multi-value constructor that also keeps the caller's data set. Load reads that data set's
    ''' FinderDataTable table and its primary key, so the table must exist there with a primary key
    ''' set.
    ''' </summary>
    Public Sub New(ByVal initialValues() As Object, ByVal Info As Object, ByRef contextDS As DataSet)
        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        Me.StartPosition = FormStartPosition.CenterScreen
        ' Add any initialization after the InitializeComponent() call

        ReDim InitialSelectedValue(initialValues.Length - 1)
        For i As Integer = 0 To initialValues.Length - 1
            InitialSelectedValue(i) = initialValues(i)
        Next

        InfoFinder.FinderDataTable = Info.FinderDataTable
        InfoFinder.DisplayFields = Info.DisplayFields
        InfoFinder.FinderFilter = Info.FinderFilter
        InfoFinder.OrderFields = Info.OrderFields
        InfoFinder.ReturnFields = Info.ReturnFields
        InfoFinder.SearchFields = Info.SearchFields
        InfoFinder.LookupFields = Info.LookupFields
        InfoFinder.FinderAllowNew = Info.FinderAllowNew
        InfoFinder.EnableTogglingClosedOrders = Info.EnableTogglingClosedOrders
        InfoFinder.AlwaysHideInactiveRecords = Info.AlwaysHideInactiveRecords

        ' Only the reference is kept, so rows the caller changes later are what the grid shows.
        myContextDS = contextDS

    End Sub


    ''' <summary>
    ''' Single-value constructor that also binds to the caller's data set instead of fetching its
    ''' own data.
    ''' </summary>
    Public Sub New(ByVal initialValue As String, ByVal Info As Object, ByRef contextDS As DataSet)

        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        Me.StartPosition = FormStartPosition.CenterScreen
        ' Add any initialization after the InitializeComponent() call
        InitialSelectedValue(0) = initialValue

        InfoFinder.FinderDataTable = Info.FinderDataTable
        InfoFinder.DisplayFields = Info.DisplayFields
        InfoFinder.FinderFilter = Info.FinderFilter
        InfoFinder.OrderFields = Info.OrderFields
        InfoFinder.ReturnFields = Info.ReturnFields
        InfoFinder.SearchFields = Info.SearchFields
        InfoFinder.LookupFields = Info.LookupFields
        InfoFinder.FinderAllowNew = Info.FinderAllowNew
        InfoFinder.EnableTogglingClosedOrders = Info.EnableTogglingClosedOrders
        InfoFinder.AlwaysHideInactiveRecords = Info.AlwaysHideInactiveRecords

        myContextDS = contextDS

    End Sub


#Region "Fill Control Events and functions"
    ''' <summary>
    ''' Copies each return field from the active row. Every ReturnFields name must be a grid column,
    ''' and values go through CType to String, so an Int32 key of 42 becomes "42". With no active
    ''' row, FoundValue is left unchanged and the dialog stays open.
    ''' </summary>
    Private Sub btnSelect_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSelect.Click
        If Not MiUltraDataGrid1.ActiveRow Is Nothing Then
            ReDim FoundValue(InfoFinder.ReturnFields.Length - 1)
            For i As Integer = 0 To InfoFinder.ReturnFields.Length - 1
                If Not IsDBNull(MiUltraDataGrid1.ActiveRow.Cells(InfoFinder.ReturnFields(i)).Value) Then
                    FoundValue(i) = CType(MiUltraDataGrid1.ActiveRow.Cells(InfoFinder.ReturnFields(i)).Value, String)
                Else
                    FoundValue(i) = ""
                End If
            Next i
        Else
            MessageBox.Show(rmLocal.GetString("Finder.selectRowFirst"), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        ' Setting DialogResult on a form shown with ShowDialog ends the modal loop; the caller
        ' tests this value before reading FoundValue.
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub


    ''' <summary>
    ''' FoundValue keeps whatever it held before, so callers must check DialogResult rather than
    ''' FoundValue.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Order matters here. Display and lookup fields are settled before the data set is created so
    ''' that lookup columns get fetched. Key names are taken after the data exists. The grid is
    ''' bound before sorting and preselection, because both work on the bound view and the grid
    ''' rows.
    ''' </summary>
    Private Sub Finder_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Dim i As Integer

        ' Shown only when FinderAllowNew is set and NewDetail knows a detail form for this table.
        btnNew.Visible = NewAllowed()

        ' One row per field; column 0 of each row is used as the field name when every field is
        ' displayed.
        Dim TableDef As DataTable = IxviLor.TblDefManager.MITblDefManager.GetTableDef(InfoFinder.FinderDataTable)
        Dim FieldCount As Integer = TableDef.Rows.Count

        If InfoFinder.DisplayFields Is Nothing Then
            ' if no DisplayFields passed, only use non-blob columns
            Dim disp() As String = MIUtils.FinderDispFields(InfoFinder.FinderDataTable, 0)
            ' With no display list from MIUtils, every field of the table definition is shown in
            ' definition order and no lookup columns are registered.
            If disp Is Nothing Then
                ReDim InfoFinder.DisplayFields(FieldCount - 1)
                For i = 0 To FieldCount - 1
                    InfoFinder.DisplayFields(i) = CType(TableDef.Rows.Item(i).Item(0), String)
                Next
            Else
                InfoFinder.DisplayFields = disp
                For Each dispField As String In disp
                    ' An "@" after the first character marks a lookup column, for example
                    ' "itemId@MIITEM>track". Registering it makes the data source fetch it and
                    ' leaves it out of the default SearchFields.
                    If dispField.IndexOf("@") > 0 Then
                        addLookupField(dispField)
                    End If
                Next
            End If
        End If
        'implement the zoom filter to limit the number of records to display on the finder
        Dim zoomCriteria As String = Nothing
        ' Passed to the find toolbar at the end. Only the single-key branch below sets it, so in
        ' every other case it stays Nothing.
        Dim zoomfilter As String = Nothing
        Dim KeyMembers() As DataColumn

        If myContextDS Is Nothing Then
            FinderSource = New MISourceComponent()

            'Sets up the Parent Table
            Dim FinderParentStruct As New MyStructureClass
            FinderParentStruct.TableName = InfoFinder.FinderDataTable
            FinderParentStruct.IsReadOnly = True

            ' A FinderFilter becomes zoomCriteria, used later by GetNext or FindByRecSearch, and
            ' the page size is set to 1. Without a filter, the configured page size is used.
            If Not String.IsNullOrEmpty(InfoFinder.FinderFilter) Then
                ' Update to support RecSearch
                FinderParentStruct.PageSize = 1
                zoomCriteria = InfoFinder.FinderFilter
            Else
                FinderParentStruct.PageSize = MIConfigManager.GetPageSize
            End If

            ' These two tables always get an extra lookup column. The MISLNH one is read by
            ' MiUltraDataGrid1_InitializeRow to choose the lot or serial mask.
            If InfoFinder.FinderDataTable = "MISLNH" Then
                addLookupField("itemId@MIITEM>track")
            ElseIf InfoFinder.FinderDataTable = "MIBOMH" Then
                addLookupField("bomItem@MIITEM>revId")
            End If
            ' ImplicitList takes the semicolon-joined string that addLookupField builds.
            FinderParentStruct.ImplicitList = InfoFinder.LookupFields

            Dim mFinderParentArray As New MyColClass
            mFinderParentArray.Add(FinderParentStruct)

            'Sets the main DataTable
            FinderSource.ListCollection = mFinderParentArray
            'Creates the DataSet
            FinderSource.CreateDataSet()
            ' Once the data set exists, the table's page size is set to the configured value,
            ' whatever PageSize the structure carried.
            FinderSource.SetPageSize(InfoFinder.FinderDataTable, MIConfigManager.GetPageSize)

            ' Now load the datagrid
            ' Load Key fields into the return array
            KeyMembers = FinderSource.DS.Tables(InfoFinder.FinderDataTable).PrimaryKey

            ' get initial values to show when first loaded.  This is needed because sometime comes
            ' back from user screen with an updated values, even though the system had different zoomfilter values

            If Not IsDBNull(InitialSelectedValue(0)) AndAlso InitialSelectedValue(0).Length > 0 Then
                ' Reached only when the first initial value is not DBNull and is non-empty; each
                ' fetch below asks for one configured page.
                Dim iMaxPageSize As Integer = MIConfigManager.GetPageSize
                ' Single-key table. CheckRecordExists reports whether the exact key is present,
                ' and that flag goes to GetNext and also picks the operator for zoomfilter.
                If KeyMembers.Length = 1 Then
                    ' Single Key files (like groups)

                    Dim bExact As Boolean = FinderSource.CheckRecordExists(InfoFinder.FinderDataTable, InitialSelectedValue)
                    FinderSource.GetNext(InfoFinder.FinderDataTable, InitialSelectedValue, iMaxPageSize, zoomCriteria, bExact)

                    'allows you to limit the Data view so that only returns records with GrpId = where you're working with
                    'this filter will not need to be changed.    '
                    If Not InitialSelectedValue(0).ToString.Contains("=") AndAlso _
                            Not InitialSelectedValue(0).ToString.Contains("<>") Then
                        ' With table MIITEM, key column itemId, value "A100", an exact match and a
                        ' page size of 20, this gives "MIITEM.itemId >= 'A100'". If the key is
                        ' absent or the page size is 1, the operator is ">". Filter-expression
                        ' values skip this step.
                        zoomfilter = String.Format("{0}.{1} {2} '{3}'", InfoFinder.FinderDataTable, KeyMembers(0).ColumnName, _
                                    If((iMaxPageSize = 1 OrElse Not bExact), ">", ">="), InitialSelectedValue(0).ToString.Replace("'", "''"))

                    End If
                ElseIf InitialSelectedValue.Length = KeyMembers.Length Then
                    'We have just as many intial values as key columns
                    ' i.e. in case of multiple keys, but each value is has a key
                    ' the values should be in the same sequence/format as the keys.
                    FinderSource.GetNext(InfoFinder.FinderDataTable, InitialSelectedValue, iMaxPageSize, zoomCriteria)
                Else
                    ' Multiple keys files
                    ' may be good sign to improve FinderSource.GetNext function to acept partial Array

                    ' probably this part of code (until FinderSource.GetNext) may go to GetNext function to accept partial Array of keys

                    ' may be (this part) can
                    ' INPUT: searchMode, initialValues(), KeyMembers(), return a calculated full array for GetNext

                    ' fill all keys with ""
                    Dim keys(KeyMembers.Length - 1) As Object
                    ' Reached when the number of initial values differs from the number of key
                    ' columns. Every key but the last starts as "", and the last key gets the last
                    ' initial value. A leading key whose column name appears in zoomCriteria takes
                    ' its value from the criteria text instead.
                    For k As Integer = 0 To KeyMembers.Length - 2 'skip last key, subject to last initialValue
                        keys(k) = ""
                        ' search for any specific values
                        If Not zoomCriteria Is Nothing AndAlso zoomCriteria.Contains(KeyMembers(k).ColumnName) Then
                            'if any criteria listed, give priority to it
                            Dim equalKeySign As Integer = zoomCriteria.IndexOf(KeyMembers(k).ColumnName)
                            ' Finds the first "=", ">" or "<" after the column name. Tracing
                            ' "locId = 'MAIN' AND x=1": the name is at 0 and "=" at 6; the space
                            ' loop moves to 7; the next space is at 14. Substring(8, 6) is
                            ' "'MAIN'", and trimming spaces and then quotes leaves MAIN.
                            equalKeySign = zoomCriteria.IndexOfAny("=><", equalKeySign + KeyMembers(k).ColumnName.Length)
                            ' skip a second operator character such as in ">="
                            If zoomCriteria.Chars(equalKeySign + 1) = "=" Or zoomCriteria.Chars(equalKeySign + 1) = ">" Then
                                equalKeySign += 1
                            End If
                            ' get past any spaces
                            While zoomCriteria.Chars(equalKeySign + 1) = " "
                                equalKeySign += 1
                            End While
                            Dim EndOfKey As Integer = zoomCriteria.IndexOf(" ", equalKeySign + 1)
                            ' When no space follows the value, the end index is the text
                            ' length, so the substring runs to the end of the text.
                            If EndOfKey < 0 Then
                                EndOfKey = zoomCriteria.Length
                            End If
                            If equalKeySign = -1 Then
                                equalKeySign = 0
                            End If
                            Dim keyValue As String = zoomCriteria.Substring(equalKeySign + 1, EndOfKey - equalKeySign - 1).Trim(" "c).Trim("'"c)
                            ' Converts the text to the key column's type. Boolean, Int32 and
                            ' Decimal are parsed, and Convert throws FormatException on text that
                            ' does not parse; any other type keeps the string.
                            Select Case KeyMembers(k).DataType
                                Case Type.GetType("System.Boolean")
                                    keys(k) = Convert.ToBoolean(keyValue)
                                Case Type.GetType("System.Int32")
                                    keys(k) = Convert.ToInt32(keyValue)
                                Case Type.GetType("System.Decimal")
                                    keys(k) = Convert.ToDecimal(keyValue)
                                Case Else
                                    keys(k) = keyValue
                            End Select
                        End If
                    Next
                    ' Put the last CORRESPONDING value on the last key
                    keys(KeyMembers.Length - 1) = InitialSelectedValue(InitialSelectedValue.Length - 1)

                    ' Get the record
                    FinderSource.GetNext(InfoFinder.FinderDataTable, keys, iMaxPageSize, zoomCriteria)
                End If
                ' Shows any errors the data source logged during the fetch, using the form caption
                ' as the title.
                IxviLor.ClientGlobals.MIShowErrors.CheckForErrors(FinderSource.ErrorTable, Me.Text)
            ElseIf Not zoomCriteria Is Nothing Then
                ' No initial value but a filter: the first page matching the filter is loaded
                ' instead of paging from a key.
                FinderSource.FindByRecSearch(InfoFinder.FinderDataTable, zoomCriteria, MIConfigManager.GetPageSize)
                IxviLor.ClientGlobals.MIShowErrors.CheckForErrors(FinderSource.ErrorTable, Me.Text)
            End If
        Else
            ' Caller's data set: only its key columns are read here, and the grid shows whatever
            ' rows that table already holds.
            KeyMembers = myContextDS.Tables(InfoFinder.FinderDataTable).PrimaryKey
        End If

        'Fill return fields array with defaults (for convenience
        Dim KeyNames(KeyMembers.Length - 1) As String
        ' Key column names in primary-key order; they become the default ReturnFields and
        ' OrderFields.
        For i = 0 To KeyMembers.Length - 1
            KeyNames(i) = KeyMembers(i).ColumnName
        Next

        ' By default, searching uses every display field except lookup columns. For example,
        ' {"itemId","descr","itemId@MIITEM>track"} gives {"itemId","descr"}. The first pass counts
        ' the fields and the second fills the array.
        If InfoFinder.SearchFields Is Nothing Then
            Dim iAllCounter As Integer = 0
            For n As Integer = 0 To InfoFinder.DisplayFields.Length - 1
                If InfoFinder.DisplayFields(n).IndexOf("@") < 0 Then
                    iAllCounter += 1
                End If
            Next
            ReDim InfoFinder.SearchFields(iAllCounter - 1)
            Dim iCounter As Integer = 0
            For n As Integer = 0 To InfoFinder.DisplayFields.Length - 1
                If InfoFinder.DisplayFields(n).IndexOf("@") < 0 Then
                    InfoFinder.SearchFields(iCounter) = InfoFinder.DisplayFields(n)
                    iCounter += 1
                End If
            Next
        End If
        ' Both defaults receive the same KeyNames array, so ReturnFields and OrderFields then
        ' share one array instance.
        If InfoFinder.ReturnFields Is Nothing Then
            ReDim InfoFinder.ReturnFields(KeyNames.Length - 1)
            InfoFinder.ReturnFields = KeyNames
        End If
        If InfoFinder.OrderFields Is Nothing Then
            ReDim InfoFinder.OrderFields(KeyNames.Length - 1)
            InfoFinder.OrderFields = KeyNames
        End If

        'build the SearchFieldNames array and replace the SearchFields array with field keys
        'in the end, SearchFieldNames and SearcFields have the same lenght, so we can use SearchField index to get desc.
        Dim SearchFieldNames(InfoFinder.SearchFields.Length - 1) As String
        Dim DC As DataColumn
        ' Each search field must be a column of the bound table; its display name comes from the
        ' field definition.
        For i = 0 To SearchFieldNames.Length - 1
            If myContextDS Is Nothing Then
                DC = FinderSource.DS.Tables(0).Columns(InfoFinder.SearchFields(i))
            Else
                DC = myContextDS.Tables(InfoFinder.FinderDataTable).Columns(InfoFinder.SearchFields(i))
            End If

            SearchFieldNames(i) = CStr(IxviLor.TblDefManager.MITblDefManager.GetFieldDef(InfoFinder.FinderDataTable, DC.ColumnName)("IXVILOR_NAME"))
        Next

        If InfoFinder.DisplayFields Is Nothing Then
            MessageBox.Show("Please, select Fields to display")
            Return
        Else

            ' One column definition per display field, captioned by FieldDispFormat. The two
            ' constructor calls differ only in the 20th argument, True for oeOrdNo.
            Dim gridColumns(InfoFinder.DisplayFields.Length - 1) As DataGridCtl
            For i = 0 To InfoFinder.DisplayFields.Length - 1
                Dim sFieldDisplay As String = MIUtils.FieldDispFormat(InfoFinder.FinderDataTable, InfoFinder.DisplayFields(i))
                If (InfoFinder.FinderDataTable = "MIMOH" OrElse InfoFinder.FinderDataTable = "MIWOH") AndAlso _
                        InfoFinder.DisplayFields(i) = "oeOrdNo" Then
                    'For OE Order Number Field, make it, read only.
                    gridColumns(i) = New IxviLor.ClientGlobals.DataGridCtl(InfoFinder.FinderDataTable, InfoFinder.DisplayFields(i), _
                    sFieldDisplay, False, Nothing, Nothing, Nothing, Nothing, _
                    Nothing, "", True, -1, False, "", Nothing, False, _
                    0, False, Nothing, True, False, False, False)
                Else
                    gridColumns(i) = New IxviLor.ClientGlobals.DataGridCtl(InfoFinder.FinderDataTable, InfoFinder.DisplayFields(i), _
                    sFieldDisplay, False, Nothing, Nothing, Nothing, Nothing, _
                    Nothing, "", True, -1, False, "", Nothing, False, _
                    0, False, Nothing, False, False, False, False)
                End If
            Next
            If myContextDS Is Nothing Then
                ' Both branches bind with the same options; only the data source differs.
                MiUltraDataGrid1.SetContext(FinderSource, InfoFinder.FinderDataTable, gridColumns, False, , , , , True, , , True)
            Else
                MiUltraDataGrid1.SetContext(myContextDS, InfoFinder.FinderDataTable, gridColumns, False, , , , , True, , , True)
            End If


            ' The toolbar gets the grid, the filter (an empty filter becomes Nothing), the
            ' closed-order and inactive-record options, and zoomfilter.
            FindToolbar1.SetContext(MiUltraDataGrid1, _
                If(String.IsNullOrEmpty(InfoFinder.FinderFilter), Nothing, InfoFinder.FinderFilter), _
                True, False, True, False, True, True, _
                InfoFinder.EnableTogglingClosedOrders, True, _
                InfoFinder.AlwaysHideInactiveRecords, _
                zoomfilter)
        End If
        'Put the name of the table to the caption
        Me.Text = Me.Text & " - " & IxviLor.TblDefManager.MITblDefManager.GetTableDesc(InfoFinder.FinderDataTable)

        ' sort Data View over which the combobox binds
        If Not InfoFinder.OrderFields Is Nothing Then
            ' OrderFields {"itemId","descr"} builds "itemId, descr, ". Trimming the space and then
            ' the comma leaves "itemId, descr". An empty array gives "", which clears the sort.
            Dim sortText As String = ""
            If InfoFinder.OrderFields.Length > 0 Then
                For i = 0 To InfoFinder.OrderFields.Length - 1
                    Dim fld As String = InfoFinder.OrderFields(i)
                    sortText = sortText & fld & ", "
                Next

                sortText = sortText.TrimEnd(" "c)
                sortText = sortText.TrimEnd(","c)
            End If
            Dim cMang As CurrencyManager
            If myContextDS Is Nothing Then
                ' The CurrencyManager for the same source and table name used in the grid's
                ' context. DirectCast throws InvalidCastException if its list is not a DataView.
                cMang = DirectCast(Me.BindingContext(FinderSource, InfoFinder.FinderDataTable), CurrencyManager)
            Else
                cMang = DirectCast(Me.BindingContext(myContextDS, InfoFinder.FinderDataTable), CurrencyManager)
            End If
            ' Assign and Sort
            DDV = DirectCast(cMang.List, System.Data.DataView)
            DDV.Sort = sortText
        End If

        ' Default record if initial value was passed
        If Not InfoFinder.ReturnFields Is Nothing Then
            ' With one initial value that is a filter expression, DataTable.Select runs it and the
            ' first match's first return field replaces the expression. For example, "itemId =
            ' 'A100'" becomes "A100", and the grid scan below then compares plain keys.
            If InitialSelectedValue.Length = 1 Then
                If InitialSelectedValue(0).ToString.Contains("=") OrElse _
                InitialSelectedValue(0).ToString.Contains("<>") Then
                    Dim rows() As DataRow
                    If myContextDS Is Nothing Then
                        rows = FinderSource.DS.Tables(InfoFinder.FinderDataTable).Select(CType(InitialSelectedValue(0), String))
                    Else
                        rows = myContextDS.Tables(InfoFinder.FinderDataTable).Select(CType(InitialSelectedValue(0), String))
                    End If
                    If rows.Length > 0 AndAlso Not IsDBNull(rows(0)(InfoFinder.ReturnFields(0))) Then
                        InitialSelectedValue(0) = rows(0)(InfoFinder.ReturnFields(0))
                    End If
                End If
                ' Compares the trimmed text of the first return field in each grid row with the
                ' trimmed initial value. The first match becomes the active and selected row; rows
                ' with DBNull are skipped.
                For Each row As UltraGridRow In MiUltraDataGrid1.Rows
                    If Not IsDBNull(row.Cells(InfoFinder.ReturnFields(0)).Value) Then
                        If Not IsDBNull(InitialSelectedValue(0)) Then
                            If CStr(row.Cells(InfoFinder.ReturnFields(0)).Value).Trim = CStr(InitialSelectedValue(0)).Trim Then
                                MiUltraDataGrid1.ActiveRow = row
                                ' activate the row if MiUltraGrid.RowSelectors = False
                                MiUltraDataGrid1.Selected.Rows.Add(row)
                                Exit For
                            End If
                        End If
                    End If
                Next
            Else
                ' multi key finding
                Dim Mang As CurrencyManager
                ' Several initial values: the row is located in the bound, sorted DataView rather
                ' than by scanning grid cells.
                If myContextDS Is Nothing Then
                    Mang = DirectCast(Me.BindingContext(FinderSource, InfoFinder.FinderDataTable), CurrencyManager)
                Else
                    Mang = DirectCast(Me.BindingContext(myContextDS, InfoFinder.FinderDataTable), CurrencyManager)
                End If

                Dim myDataView As DataView = DirectCast(Mang.List, DataView)
                Dim iFoundRow As Integer

                If InfoFinder.FinderDataTable = "MIMORD" Then
                    'MIBORD and MIMORD have special case.
                    'In this case the various keys are common to both 
                    'local and foreign keys.  Therefore they will have the same column
                    'name.   The findrecord will always result on the first record
                    'containing one of the values passed.  This will result in an incorrect
                    'find.
                    Dim bFound As Boolean = False
                    ' Linear scan matching mohId and opCode against the first two initial values.
                    ' iFoundRow stops at the match and is set to -1 when there is none.
                    For iFoundRow = 0 To myDataView.Count - 1

                        Dim Drv As DataRowView = myDataView.Item(iFoundRow)
                        If Drv.Item("mohId") = InitialSelectedValue(0) AndAlso Drv.Item("opCode") = InitialSelectedValue(1) Then
                            bFound = True
                            Exit For
                        End If
                    Next
                    If Not bFound Then
                        iFoundRow = -1
                    End If
                ElseIf InfoFinder.FinderDataTable = "MIBORD" Then
                    'MIBORD and MIMORD have special case.
                    'In this case the various keys are common to both 
                    'local and foreign keys.  Therefore they will have the same column
                    'name.   The findrecord will always result on the first record
                    'containing one of the values passed.  This will result in an incorrect
                    'find.
                    Dim bFound As Boolean = False
                    ' Linear scan using the three comparisons shown. iFoundRow is -1 when nothing
                    ' matches.
                    For iFoundRow = 0 To myDataView.Count - 1

                        Dim Drv As DataRowView = myDataView.Item(iFoundRow)
                        If Drv.Item("bomItem") = InitialSelectedValue(0) AndAlso Drv.Item("bomRev") = InitialSelectedValue(1) AndAlso Drv.Item("opCode") = InitialSelectedValue(2) Then
                            bFound = True
                            Exit For
                        End If
                    Next
                    If Not bFound Then
                        iFoundRow = -1
                    End If
                Else
                    ' DataView.Find searches the view's sort columns, so the initial values must
                    ' line up in order and count with the sort built from OrderFields, which
                    ' defaults to the key columns.
                    iFoundRow = myDataView.Find(InitialSelectedValue)
                End If

                If iFoundRow >= 0 Then
                    ' The DataView index is used as the grid row index, which relies on the grid
                    ' rows being in the same order as the sorted view.
                    Dim rowForSelect As UltraGridRow = MiUltraDataGrid1.Rows(iFoundRow)
                    MiUltraDataGrid1.ActiveRow = rowForSelect
                    ' activate the row if MiUltraGrid.RowSelectors = False
                    MiUltraDataGrid1.Selected.Rows.Add(rowForSelect)
                End If

            End If
            ' Fallback: if nothing was preselected but rows exist, the first row is activated so
            ' Select has a row to return.
            If MiUltraDataGrid1.Rows.Count > 0 AndAlso MiUltraDataGrid1.Selected.Rows.Count = 0 Then
                MiUltraDataGrid1.ActiveRow = MiUltraDataGrid1.Rows(0)
                ' activate the row if MiUltraGrid.RowSelectors = False
                MiUltraDataGrid1.Selected.Rows.Add(MiUltraDataGrid1.ActiveRow)
            End If

        End If
    End Sub

    ''' <summary>
    ''' Double-clicking a row behaves like the Select button, including the message when no row is
    ''' active.
    ''' </summary>
    Private Sub MiUltraDataGrid1_DblClick(ByVal sender As IxviLor.Client.MIUltraDataGrid.MIUltraDataGrid, ByVal e As System.EventArgs, ByRef row As Infragistics.Win.UltraWinGrid.UltraGridRow) Handles MiUltraDataGrid1.DoubleClickOnRow
        btnSelect_Click(sender, e) 'fire the selection button
    End Sub


#End Region

    ''' <summary>
    ''' Builds constructor arguments for each detail form. The first element is always an array of
    ''' blank key values: {""} for most tables, {"", ""} for MIBOMH and {"", 0} for MIPOH. Argument
    ''' count and types must match a constructor of the target form, or CreateInstance throws
    ''' MissingMethodException.
    ''' </summary>
    Private Sub btnNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNew.Click
        'dispatch to a details form if allowed.
        If InfoFinder.FinderAllowNew Then
            Dim args(0) As Object
            Dim args3() As Object = {""}
            Select Case InfoFinder.FinderDataTable
                Case "MIGLACCT"
                    args(0) = args3
                    NewDetail("MIGLAccountDetails", args)
                Case "MIDLOC"
                    ReDim args(1)
                    args(0) = args3
                    args(1) = Nothing
                    NewDetail("MILocationDetails", args)
                Case "MIITEM"
                    ReDim args(2)
                    args(0) = args3
                    args(1) = Nothing
                    args(2) = Nothing
                    NewDetail("MIItemDetails", args)
                Case "MIBOMH"
                    ReDim args3(1)
                    args3(0) = ""
                    args3(1) = ""
                    ReDim args(2)
                    args(0) = args3
                    args(1) = Nothing
                    args(2) = -1
                    NewDetail("MIBOMDetails", args)
                Case "MIJOBH"
                    args(0) = args3
                    NewDetail("MIJobDetails", args)
                Case "MISUPL"
                    args(0) = args3
                    NewDetail("MISupplerDetails", args)
                Case "MIPOH"
                    ReDim args3(1)
                    args3(0) = ""
                    args3(1) = 0
                    ReDim args(2)
                    args(0) = args3
                    args(1) = Nothing
                    args(2) = -1
                    NewDetail("MIPOMain", args)
            End Select
        End If

    End Sub

    Private Sub NewDetail(ByVal formName As String, ByRef args As Object())
        ' Loads the assembly by name and looks up the form type by its full name. An unknown name
        ' makes GetType return Nothing, and CreateInstance then throws.
        Dim formType As Type = System.Reflection.Assembly.Load("mitablemaintenance").GetType("GallaLio." & formName)
        Dim detailForm As Form = DirectCast(System.Activator.CreateInstance(formType, args), Form)

        'get the new record and populate the current record's feilds
        detailForm.ShowDialog(Me.ParentForm)


        'retrieve the key from the detail form's current record
        Dim values() As Object = formType.InvokeMember("CurrentRecordKeys", System.Reflection.BindingFlags.GetProperty, Nothing, detailForm, Nothing)
        detailForm.Dispose()

        ' An empty first key means no record was saved: when the finder fetches its own data the
        ' first page is reloaded with the filter, and the dialog stays open. Otherwise the returned
        ' keys fill FoundValue, which needs at least as many keys as there are ReturnFields, and
        ' the dialog closes with OK.
        If values(0) = "" Then 'if the value didn't come out, then refresh.
            If myContextDS Is Nothing Then FinderSource.GetFirst(InfoFinder.FinderDataTable, MIConfigManager.GetPageSize, InfoFinder.FinderFilter)
        Else  ' if it's good, then return it to the calling form
            ReDim FoundValue(InfoFinder.ReturnFields.Length - 1)
            For idx As Integer = 0 To InfoFinder.ReturnFields.Length - 1
                FoundValue(idx) = CType(values(idx), String)
            Next
            Me.DialogResult = DialogResult.OK
            Me.Close()
        End If

    End Sub

    ''' <summary>
    ''' This table list must stay in step with the Select Case in btnNew_Click; a table added to
    ''' only one of them either shows a New button that does nothing or never shows the button.
    ''' </summary>
    Private Function NewAllowed() As Boolean

        If Not InfoFinder.FinderAllowNew Then Return False

        Select Case InfoFinder.FinderDataTable
            Case "MIGLACCT", "MIITEM", "MIBOMH", "MIDLOC", "MISUPL", "MIJOBH", "MIPOH"
                Return True
            Case Else
                Return False
        End Select
    End Function


    ''' <summary>
    ''' Keeps LookupFields as a ";"-joined list without repeats. Adding "a@B&gt;c" to "" gives
    ''' "a@B&gt;c", and then adding "x@Y&gt;z" gives "a@B&gt;c;x@Y&gt;z". The repeat check is a
    ''' substring test, so a field contained in an existing entry is also skipped.
    ''' </summary>
    Private Sub addLookupField(ByVal field As String)
        ' Nothing or whitespace-only is normalised to "" so that Contains and the append below
        ' work.
        If InfoFinder.LookupFields Is Nothing OrElse InfoFinder.LookupFields.Trim.Length = 0 Then
            InfoFinder.LookupFields = ""
        End If
        If Not InfoFinder.LookupFields.Contains(field) Then
            If InfoFinder.LookupFields.Length > 0 Then
                InfoFinder.LookupFields &= ";"
            End If
            InfoFinder.LookupFields &= field
        End If
    End Sub

    ''' <summary>
    ''' F1 opens the same help topic as the Help button; Handled stops the event from reaching
    ''' parent controls.
    ''' </summary>
    Private Sub Finder_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        System.Windows.Forms.Help.ShowHelp(Me, IxviLor.ClientGlobals.HelpIndex.HelpFileName, HelpNavigator.TopicId, HelpIndex.MIFinder_base)
        hlpevent.Handled = True
    End Sub

    Private Sub MiUltraDataGrid1_InitializeRow(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeRowEventArgs) Handles MiUltraDataGrid1.InitializeRow
        ' Serial/lot rows only: each row's lotId mask is chosen from the track lookup column that
        ' Load added for this table.
        If Me.InfoFinder.FinderDataTable = "MISLNH" Then
            ' Note that the where this field is retrieving does not appear in its
            ' normal position, rather it is the 7th field to appear
            Dim strMask As String

            ' Rows whose track value equals gItemTrack.lot use the "lotFmt" option; every other
            ' value uses "srlFmt".
            If e.Row.Cells("itemId@MIITEM>track").Value = gItemTrack.lot Then
                ' It's a lot number
                strMask = MIConfigManager.Options.Item("lotFmt")
            Else
                ' It's  a serial number
                strMask = MIConfigManager.Options.Item("srlFmt")
            End If

            ' The mask is set per row, so lot and serial rows in the same grid can show different
            ' formats.
            MiUltraDataGrid1.SetRowSpecificColumnMask(e.Row, "lotId", strMask)
        End If
    End Sub

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        System.Windows.Forms.Help.ShowHelp(Me, IxviLor.ClientGlobals.HelpIndex.HelpFileName, HelpNavigator.TopicId, HelpIndex.MIFinder_base)
    End Sub
#Region "Focus on Find Combo"
    ''' <summary>
    ''' Shown fires after Load has configured the toolbar, so the find combo exists by this point.
    ''' </summary>
    Private Sub Finder_Shown(sender As Object, e As System.EventArgs) Handles Me.Shown
        'After the form has been completely shown and has finished handling activation events, set focus to find box
        Call Me.setFocusOnFindCombo()
    End Sub

    ''' <summary>
    ''' Puts the find combo into edit mode so typing goes straight into the search; nothing happens
    ''' when the toolbar is hidden.
    ''' </summary>
    Private Sub setFocusOnFindCombo()
        'Put the focus on the find combo box.
        Dim _FindToolBar As Infragistics.Win.UltraWinToolbars.UltraToolbar = Me.FindToolbar1.UltraToolbarsManager1.Toolbars.Item("FindToolBar")
        If _FindToolBar.Visible Then
            DirectCast(_FindToolBar.Tools.Item("FindComboBox"), Infragistics.Win.UltraWinToolbars.ComboBoxTool).IsInEditMode = True
        End If
    End Sub
#End Region

End Class
End Namespace
