Namespace IxviLor.Client.MISourceComponent
''' <summary>
''' Builds, for every table in a column-settings collection, two views of lookup-table fields:
''' fields already pulled in, parsed from each ImplicitList and ExpImplicitList string, and fields
''' still available, read from the foreign-key list and the table definitions. The constructor fills
''' all the nested hashtables once. After that, ListBox1 and ListBox5 choose the current header or
''' detail table, and ListBox2 and ListBox6 choose a lookup table. The arrow buttons move single
''' fields between the available and selected hashtables and update the lists to match, so each move
''' takes a field out of one side and puts it on the other. OK joins the selected entries back into
''' the ImplicitList and ExpImplicitList strings of the same collection.
''' </summary>
Public Class AutoImplicit

    Public RetInfoTable As New MyStructureClass
    ''' <summary>
    ''' The column settings being edited. The constructor replaces this with its argument when the
    ''' argument passes the checks, and Button5_Click rewrites its strings in place.
    ''' </summary>
    Public RetColInfo As New MyColClass

    ''' <summary>
    ''' Holds the selected fields per header table as table name -&gt; lookup key (the part before
    ''' "&gt;") -&gt; Hashtable mapping the full "key&gt;field" entry to the bare field name.
    ''' ShowExpImp has the same shape but is keyed by detail table name.
    ''' </summary>
    Public ShowImp As New Hashtable
    Public ShowExpImp As New Hashtable

    ''' <summary>
    ''' Holds the available fields, in the same three-level shape as ShowImp. It is built from the
    ''' table definitions and then pruned of anything already in ShowImp, so a field sits on one
    ''' side only.
    ''' </summary>
    Public SelectImp As New Hashtable
    Public SelectExpImp As New Hashtable

    ''' <summary>
    ''' VB Collections keyed by table name, whose items are the raw foreign-key entry arrays, or
    ''' Nothing when a table has none. They feed ListBox2 and ListBox6, and adding the same table
    ''' name twice raises an error because Collection keys must be unique.
    ''' </summary>
    Public ImplicitForHeader As New Collection
    Public ImplicitForExplicit As New Collection

    ''' <summary>
    ''' Current selection state shared by the handlers: the header table (ListBox1), its lookup
    ''' table (ListBox2), the detail table (ListBox5) and the detail's lookup table (ListBox6). The
    ''' button handlers read these, so a list selection must set them before any move.
    ''' </summary>
    Dim strCurTable As String
    Dim strCurImpTable As String
    Dim strCurExpTable As String
    Dim strCurExpImpTable As String


    ''' <summary>
    ''' Without a collection whose first item names a table, the user is told to choose one and the
    ''' field keeps its default MyColClass. Otherwise every hashtable is built here, before Load
    ''' runs.
    ''' </summary>
    Public Sub New(ByVal ColInfo As MyColClass)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        'Add any initialization after the InitializeComponent() call

        If ColInfo Is Nothing Then
            MessageBox.Show("Select ListCollection first")
            Exit Sub
        ElseIf ColInfo(0).TableName = "" Then
            MessageBox.Show("Select ListCollection first")
            Exit Sub
        Else
            RetColInfo = ColInfo
            ConstructInfo()

        End If

    End Sub

    ''' <summary>
    ''' Runs in three phases. First it fills ShowImp and ShowExpImp from the saved strings. Next it
    ''' fills ImplicitForHeader, ImplicitForExplicit, SelectImp and SelectExpImp from the table
    ''' definitions. Last it removes from the Select tables every entry already present in the Show
    ''' tables.
    ''' </summary>
    Private Sub ConstructInfo()
        Dim i, j, k, L, n, T, c As Integer
        Dim arr() As String
        Dim arrImp() As String
        Dim BropTabHash, tmpShowHash As Hashtable
        Dim tmpSelectHash As Hashtable
        Dim primaryKey, key, key2, exptablename, expKey As String


        c = RetColInfo.Count - 1

        j = 0

        Do While j <= c 'this loop will for implicit lists

            exptablename = RetColInfo(j).TableName

            ' Example: "K@T>Name; K@T>City" trims to two entries, and both split on ">" to the key
            ' "K@T". The result is ShowImp(table)("K@T") = {"K@T>Name": "Name", "K@T>City":
            ' "City"}.
            If RetColInfo(j).ImplicitList <> "" Then
                arr = RetColInfo(j).ImplicitList.Split(";")
                BropTabHash = New Hashtable
                tmpShowHash = New Hashtable

                For k = 0 To arr.Length - 1
                    arr(k) = arr(k).Trim
                Next

                ' The first entry always starts a new inner hashtable, and later entries join the
                ' existing one for the same key or start another. Hashtable.Add throws on a
                ' repeated entry or on a table name met twice.
                arrImp = arr(0).Split(">")
                primaryKey = arrImp(0)
                tmpShowHash.Add(arr(0), arrImp(1))
                BropTabHash.Add(primaryKey, tmpShowHash)
                ShowImp.Add(exptablename, BropTabHash)

                If arr.Length > 1 Then
                    For k = 1 To arr.Length - 1

                        tmpSelectHash = New Hashtable

                        arrImp = arr(k).Split(">")
                        ' ShowImp items are typed Object, so these nested ContainsKey and add
                        ' calls are resolved late-bound at run time.
                        If ShowImp(exptablename).ContainsKey(arrImp(0)) Then
                            ShowImp(exptablename).Item(arrImp(0)).add(arr(k), arrImp(1))
                        Else
                            tmpSelectHash.Add(arr(k), arrImp(1))
                            ShowImp(exptablename).Add(arrImp(0), tmpSelectHash)

                        End If

                    Next

                End If

            End If

            'section for ExpImplicit--

            If RetColInfo(j).ExpImplicitList IsNot Nothing Then

                ' ExpImplicitList is paired with ExplicitList by index: item L of one holds the
                ' saved string for the detail table named by item L of the other.
                For L = 0 To RetColInfo(j).ExpImplicitList.Count - 1

                    Dim tmpSelectHash2 As New Hashtable
                    Dim tmpShowHash2 As New Hashtable

                    exptablename = RetColInfo(j).ExplicitList(L).MyName
                    expKey = RetColInfo(j).ExpImplicitList(L).MyName

                    ' Uses the same parsing as the header section, but the result goes into
                    ' ShowExpImp under the detail table name.
                    If expKey <> "" Then

                        arr = expKey.Split(";")

                        For k = 0 To arr.Length - 1
                            arr(k) = arr(k).Trim
                        Next

                        arrImp = arr(0).Split(">")

                        expKey = arrImp(0)
                        tmpShowHash2.Add(arr(0), arrImp(1))
                        ' Despite its name, tmpSelectHash2 here becomes the ShowExpImp level for
                        ' this detail table.
                        tmpSelectHash2.Add(expKey, tmpShowHash2)
                        ShowExpImp.Add(exptablename, tmpSelectHash2)

                        For k = 1 To arr.Length - 1
                            tmpSelectHash = New Hashtable
                            arrImp = arr(k).Split(">")
                            If ShowExpImp(exptablename).ContainsKey(arrImp(0)) Then
                                ShowExpImp(exptablename).Item(arrImp(0)).add(arr(k), arrImp(1))
                            Else
                                tmpSelectHash.Add(arr(k), arrImp(1))
                                ShowExpImp(exptablename).Add(arrImp(0), tmpSelectHash)

                            End If

                        Next
                    End If

                Next

            End If

            j = j + 1

        Loop

        'this is for ImplicitForHeader part ---
        c = RetColInfo.Count - 1
        j = 0
        Dim strHeaderImplicitTables() As String
        Dim strTmp As String
        Dim strTmpImplicitsForHeader As String
        Dim tmpImplicitForHeaderHash As Hashtable
        Dim dtTableDef As DataTable
        ' Scratch array, resized for each lookup table. Only the strings copied from it into the
        ' hashtables outlive the loop.
        Dim _strImplicitTables() As String


        Do While j <= c

            ' GetTableFKList returns a ";"-separated list of lookup entries for the table. A null
            ' or blank result stores Nothing, so ListBox2 stays empty for that table.
            strTmp = IxviLor.TblDefManager.MITblDefManager.GetTableFKList(RetColInfo(j).TableName)

            If strTmp Is Nothing OrElse strTmp.Trim.Length = 0 Then
                strHeaderImplicitTables = Nothing
            Else
                strHeaderImplicitTables = strTmp.Split(";")
            End If

            ' Stored even when the array is Nothing, so the Item lookup in
            ' ListBox1_SelectedIndexChanged always finds the table's key.
            ImplicitForHeader.Add(strHeaderImplicitTables, RetColInfo(j).TableName)

            If strHeaderImplicitTables IsNot Nothing Then

                tmpImplicitForHeaderHash = New Hashtable

                For i = 0 To strHeaderImplicitTables.Length - 1

                    Dim tmpSelectHash2 As New Hashtable

                    ' The part after "@" in each entry names the table whose definition is read.
                    ' The whole entry stays as the hashtable key.
                    dtTableDef = IxviLor.TblDefManager.MITblDefManager.GetTableDef(strHeaderImplicitTables(i).Split("@")(1), True)

                    If dtTableDef IsNot Nothing Then

                        ' The first pass counts columns whose ATTRIBUTES lacks "C" in order to
                        ' size the array. For example, 5 definition rows with 2 marked "C" give T
                        ' = 3 and indices 0 to 2.
                        T = 0
                        For k = 0 To dtTableDef.Rows.Count - 1
                            If dtTableDef.Rows(k)("ATTRIBUTES").ToString.LastIndexOf("C"c) < 0 Then T = T + 1

                        Next

                        ReDim _strImplicitTables(T - 1)

                    L = 0

                    ' The second pass stores each counted column as "entry>COLUMN" -> COLUMN. This
                    ' is the same shape ShowImp uses, so keys from both sides compare directly
                    ' during pruning.
                    For k = 0 To dtTableDef.Rows.Count - 1

                        If dtTableDef.Rows(k)("ATTRIBUTES").ToString.LastIndexOf("C"c) < 0 Then

                            _strImplicitTables(L) = CStr(dtTableDef.Rows(k)("COLUMN_NAME"))

                            strTmpImplicitsForHeader = strHeaderImplicitTables(i) & ">" & _strImplicitTables(L)

                            tmpSelectHash2.Add(strTmpImplicitsForHeader, _strImplicitTables(L))

                            L = L + 1

                        End If

                    Next
                    End If

                    ' The rowVer column is dropped from every lookup table, so it is never offered
                    ' for selection.
                    strTmpImplicitsForHeader = strHeaderImplicitTables(i) & ">rowVer"

                    If tmpSelectHash2.ContainsKey(strTmpImplicitsForHeader) Then
                        tmpSelectHash2.Remove(strTmpImplicitsForHeader)
                    End If

                    ' The inner key is the full FK entry, which matches the arrImp(0) keys parsed
                    ' into ShowImp.
                    tmpImplicitForHeaderHash.Add(strHeaderImplicitTables(i), tmpSelectHash2)

                Next

                SelectImp.Add(RetColInfo(j).TableName, tmpImplicitForHeaderHash)

            End If

            'this part if for collecting Implicit for Explicit list

            If RetColInfo(j).ExplicitList IsNot Nothing Then 'Checking ExplicitList

                ' Builds the same structures as for the header, once per detail table, with
                ' SelectExpImp and ImplicitForExplicit keyed by the detail table name.
                For L = 0 To RetColInfo(j).ExplicitList.Count - 1

                    Dim tmpSelectHash2 As New Hashtable

                    exptablename = RetColInfo(j).ExplicitList(L).MyName

                    strTmp = IxviLor.TblDefManager.MITblDefManager.GetTableFKList(exptablename)

                    If strTmp Is Nothing OrElse strTmp.Trim.Length = 0 Then
                        strHeaderImplicitTables = Nothing
                    Else
                        strHeaderImplicitTables = strTmp.Split(";")
                    End If

                    ImplicitForExplicit.Add(strHeaderImplicitTables, exptablename)

                    If strHeaderImplicitTables IsNot Nothing Then

                        For i = 0 To strHeaderImplicitTables.Length - 1

                            Dim tmpImplicitForExpHash As New Hashtable

                            dtTableDef = IxviLor.TblDefManager.MITblDefManager.GetTableDef(strHeaderImplicitTables(i).Split("@")(1), True)

                            If dtTableDef IsNot Nothing Then

                                T = 0
                                For k = 0 To dtTableDef.Rows.Count - 1
                                    If dtTableDef.Rows(k)("ATTRIBUTES").ToString.LastIndexOf("C") < 0 Then T = T + 1

                                Next

                                ReDim _strImplicitTables(T - 1)

                            n = 0
                            For k = 0 To dtTableDef.Rows.Count - 1
                                If dtTableDef.Rows(k)("ATTRIBUTES").ToString.LastIndexOf("C"c) < 0 Then
                                    _strImplicitTables(n) = CStr(dtTableDef.Rows(k)("COLUMN_NAME"))
                                    strTmpImplicitsForHeader = strHeaderImplicitTables(i) & ">" & _strImplicitTables(n)
                                    tmpImplicitForExpHash.Add(strTmpImplicitsForHeader, _strImplicitTables(n))
                                    n = n + 1
                                End If
                            Next
                            End If

                            strTmpImplicitsForHeader = strHeaderImplicitTables(i) & ">rowVer"
                            If tmpImplicitForExpHash.ContainsKey(strTmpImplicitsForHeader) = True Then
                                tmpImplicitForExpHash.Remove(strTmpImplicitsForHeader)
                            End If


                            tmpSelectHash2.Add(strHeaderImplicitTables(i), tmpImplicitForExpHash) ' as key for tmpSelectHash2 the name of implicit tabe was chosen intentional

                        Next
                        SelectExpImp.Add(exptablename, tmpSelectHash2)
                    End If
                Next
            End If

            j = j + 1

        Loop

        ' For every table and lookup key present in both Show and Select, entries already selected
        ' are removed from the available side. For example, if ShowImp holds "K@T>Name", then
        ' SelectImp(table)("K@T") loses that key and ListBox3 will not offer Name. Only SelectImp
        ' changes while ShowImp is enumerated, so the enumeration stays valid.
        For Each key In ShowImp.Keys

            If SelectImp.ContainsKey(key) Then
                For Each key2 In CType(ShowImp(key), Hashtable).keys()
                    If CType(SelectImp(key), Hashtable).containsKey(key2) Then 'If in SelectImp the primary key is present, remove the fields already in ShowImp from SelectImp
                        For Each expKey In CType(ShowImp(key), Hashtable).Item(key2).keys
                            If CType(SelectImp(key), Hashtable).item(key2).containsKey(expKey) Then
                                CType(SelectImp(key), Hashtable).item(key2).remove(expKey)
                            End If

                        Next
                    End If

                Next

            End If

        Next

        ' Applies the same pruning to the detail tables, using ShowExpImp and SelectExpImp.
        For Each key In ShowExpImp.Keys
            If SelectExpImp.ContainsKey(key) Then
                For Each key2 In CType(ShowExpImp(key), Hashtable).keys()
                    If CType(SelectExpImp(key), Hashtable).containsKey(key2) Then 'If in SelectExpImp the primary key is present, remove the fields already in ShowExpImp from SelectExpImp

                        For Each expKey In CType(ShowExpImp(key), Hashtable).Item(key2).keys
                            If CType(SelectExpImp(key), Hashtable).item(key2).containsKey(expKey) Then
                                CType(SelectExpImp(key), Hashtable).item(key2).remove(expKey)
                            End If

                        Next
                    End If

                Next

            End If

        Next

    End Sub

    ''' <summary>
    ''' Fills ListBox1 with the header tables. The list is Sorted, so names appear alphabetically
    ''' rather than in collection order.
    ''' </summary>
    Private Sub AutoImplicit_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim i As Integer
        Dim tabName As String
        Dim number As Integer = RetColInfo.Count - 1

        For i = 0 To number 'it will fill the first listbox with all tables from ListCollection
            tabName = RetColInfo(i).TableName
            ListBox1.Items.Add(tabName)
        Next

    End Sub


    ''' <summary>
    ''' Switching the header table clears all seven lists, including the detail side.
    ''' strCurExpTable, strCurImpTable and strCurExpImpTable are not reset here; only later list
    ''' selections change them.
    ''' </summary>
    Private Sub ListBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox1.SelectedIndexChanged
        Dim exTable As String

        If ListBox1.SelectedItem IsNot Nothing Then

            exTable = ListBox1.SelectedItem.ToString

            strCurTable = exTable

            ListBox5.Items.Clear()
            ListBox6.Items.Clear()
            ListBox7.Items.Clear()
            ListBox8.Items.Clear()

            ListBox2.Items.Clear()
            ListBox3.Items.Clear()
            ListBox4.Items.Clear()


            Dim number As Integer = RetColInfo.Count - 1
            Dim i, j As Integer

            For i = 0 To number

                ' Every item carrying this table name adds its detail tables to ListBox5.
                If RetColInfo(i).TableName = exTable Then
                    If RetColInfo(i).ExplicitList IsNot Nothing Then

                        For j = 0 To RetColInfo(i).ExplicitList.Count - 1

                            ListBox5.Items.Add(RetColInfo(i).ExplicitList(j).MyName)

                        Next
                    End If
                End If

            Next

            'here - imp.list for header

            Dim arr() As String
            ' ImplicitForHeader has a key for every table in RetColInfo. The array is Nothing when
            ' the table has no foreign keys, which leaves ListBox2 empty.
            arr = CType(ImplicitForHeader.Item(exTable), String())

            If arr IsNot Nothing Then

                For i = 0 To arr.Length - 1
                    ListBox2.Items.Add(arr(i))
                Next

            End If

            Dim key1, key2 As String

            ' ListBox4 shows the full "key>field" entries, which Button2_Click later splits apart
            ' again.
            If ShowImp.ContainsKey(strCurTable) Then
                For Each key1 In CType(ShowImp(strCurTable), Hashtable).keys()
                    For Each key2 In CType(ShowImp(strCurTable), Hashtable).Item(key1).keys
                        ListBox4.Items.Add(key2)
                    Next
                Next
            End If


        End If
    End Sub

    ''' <summary>
    ''' Detail-table counterpart of the ListBox1 handler. It sets strCurExpTable, fills ListBox6
    ''' with lookup entries and ListBox8 with the selected entries, and clears ListBox7.
    ''' </summary>
    Private Sub ListBox5_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBox5.SelectedIndexChanged
        Dim exTable As String

        If ListBox5.SelectedItem IsNot Nothing Then

            exTable = ListBox5.SelectedItem.ToString
            strCurExpTable = exTable

            ListBox6.Items.Clear()
            ListBox7.Items.Clear()
            ListBox8.Items.Clear()

            Dim i As Integer
            Dim arr() As String
            arr = CType(ImplicitForExplicit.Item(exTable), String())

            If arr IsNot Nothing Then
                For i = 0 To arr.Length - 1
                    ListBox6.Items.Add(arr(i))
                Next
            End If

            Dim key1, key2 As String

            If ShowExpImp.ContainsKey(strCurExpTable) Then
                For Each key1 In CType(ShowExpImp(strCurExpTable), Hashtable).keys()
                    For Each key2 In CType(ShowExpImp(strCurExpTable), Hashtable).item(key1).keys
                        ListBox8.Items.Add(key2)
                    Next
                Next
            End If

        End If
    End Sub

    ''' <summary>
    ''' Lists the bare field names (the hashtable values) still available in the chosen lookup table
    ''' of the current header table. Button1_Click rebuilds the full entry from strCurImpTable and
    ''' the field name.
    ''' </summary>
    Private Sub ListBox2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox2.SelectedIndexChanged
        Dim inTable As String
        If ListBox2.SelectedItem IsNot Nothing Then
            inTable = ListBox2.SelectedItem.ToString
            strCurImpTable = inTable ' it maybe PK or simple implicit table, or both

            ListBox3.Items.Clear() 'imp fields
            Dim key2 As String
            If SelectImp.ContainsKey(strCurTable) = True Then
                If CType(SelectImp(strCurTable), Hashtable).ContainsKey(inTable) Then
                    For Each key2 In CType(SelectImp(strCurTable), Hashtable).item(inTable).keys
                        ListBox3.Items.Add(CType(SelectImp(strCurTable), Hashtable).item(inTable).item(key2))
                    Next
                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' Detail counterpart of the ListBox2 handler: it fills ListBox7 from SelectExpImp for the
    ''' current detail table and lookup table.
    ''' </summary>
    Private Sub ListBox6_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBox6.SelectedIndexChanged
        Dim inTable As String
        If ListBox6.SelectedItem IsNot Nothing Then
            inTable = ListBox6.SelectedItem.ToString
            strCurExpImpTable = inTable ' it maybe PK or simple implicit table, or both

            ListBox7.Items.Clear() 'imp fields
            Dim key2 As String
            If SelectExpImp.ContainsKey(strCurExpTable) = True Then
                If CType(SelectExpImp(strCurExpTable), Hashtable).ContainsKey(inTable) Then
                    For Each key2 In CType(SelectExpImp(strCurExpTable), Hashtable).item(inTable).keys
                        ListBox7.Items.Add(CType(SelectExpImp(strCurExpTable), Hashtable).item(inTable).item(key2))
                    Next
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Moves one field to the selected side. For example, "K@T" and "Name" become "K@T&gt;Name",
    ''' which is added to ListBox4 and to ShowImp, creating the table or key level when missing, and
    ''' removed from SelectImp.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Both variables get new instances; they are stored only when ShowImp lacks the table or
        ' key level.
        Dim tmph2, tmpH As New Hashtable
        Dim fromlistbox3, fromlistbox1 As String
        If ListBox3.SelectedItem IsNot Nothing Then

            fromlistbox3 = ListBox3.SelectedItem.ToString
            ListBox3.Items.Remove(fromlistbox3)
            fromlistbox1 = strCurImpTable & ">" & fromlistbox3

            ListBox4.Items.Add(fromlistbox1) ' inserts the primary key and data field in listbox4

            'Fill up hastables ---
            If ShowImp.ContainsKey(strCurTable) Then
                If CType(ShowImp(strCurTable), Hashtable).ContainsKey(strCurImpTable) Then
                    CType(ShowImp(strCurTable), Hashtable).Item(strCurImpTable).add(fromlistbox1, fromlistbox3)
                Else
                    tmph2.Add(fromlistbox1, fromlistbox3)
                    ShowImp(strCurTable).add(strCurImpTable, tmph2)

                End If
            Else
                tmph2.Add(fromlistbox1, fromlistbox3)
                tmpH.Add(strCurImpTable, tmph2)
                ShowImp.Add(strCurTable, tmpH)

            End If

            ' Relies on SelectImp holding strCurTable and strCurImpTable, which is the case when
            ' ListBox3 was just filled from them.
            CType(SelectImp(strCurTable), Hashtable).item(strCurImpTable).remove(fromlistbox1) 'remove the implicit tabele data in CC for avoiding of double data in tmp file

        End If

    End Sub

    ''' <summary>
    ''' Detail counterpart of Button1_Click, using ListBox7 and ListBox8, ShowExpImp and
    ''' SelectExpImp.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim tmph2, tmpH As New Hashtable
        Dim fromlistbox3, fromlistbox1 As String
        If ListBox7.SelectedItem IsNot Nothing Then

            fromlistbox3 = ListBox7.SelectedItem.ToString
            ListBox7.Items.Remove(fromlistbox3)
            fromlistbox1 = strCurExpImpTable & ">" & fromlistbox3

            ListBox8.Items.Add(fromlistbox1) ' inserts the primary key and data field in listbox8

            'Fill up hastables ---
            If ShowExpImp.ContainsKey(strCurExpTable) Then
                If CType(ShowExpImp(strCurExpTable), Hashtable).ContainsKey(strCurExpImpTable) Then
                    CType(ShowExpImp(strCurExpTable), Hashtable).Item(strCurExpImpTable).add(fromlistbox1, fromlistbox3)
                Else
                    tmph2.Add(fromlistbox1, fromlistbox3)
                    ShowExpImp(strCurExpTable).add(strCurExpImpTable, tmph2)

                End If
            Else
                tmph2.Add(fromlistbox1, fromlistbox3)
                tmpH.Add(strCurExpImpTable, tmph2)
                ShowExpImp.Add(strCurExpTable, tmpH)

            End If

            CType(SelectExpImp(strCurExpTable), Hashtable).item(strCurExpImpTable).remove(fromlistbox1) 'remove the implicit tabele data in CC for avoiding of double data in tmp file
        End If
    End Sub

    ''' <summary>
    ''' Moves a selected entry back: "K@T&gt;Name" splits into the key "K@T" and the field "Name".
    ''' The field returns to ListBox3 only if that lookup table is the one open. Otherwise it
    ''' appears the next time the table is chosen, since SelectImp is updated either way.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim fromlistbox3, fromlistbox1 As String
        Dim arr() As String

        If ListBox4.SelectedItem Is Nothing Then
        Else
            fromlistbox3 = ListBox4.SelectedItem.ToString
            ListBox4.Items.Remove(fromlistbox3)

            arr = fromlistbox3.Split(">")
            fromlistbox1 = arr(1)

            If strCurImpTable = arr(0) Then
                ListBox3.Items.Add(fromlistbox1) 'If the key tabel is the same as the tabel in the opened tree, to put the returned value in listbox3
            End If

            ShowImp(strCurTable).Item(arr(0)).remove(fromlistbox3)

            ' Assumes SelectImp still has the lookup key, which holds for entries that came from
            ' the table definitions.
            CType(SelectImp(strCurTable), Hashtable).item(arr(0)).add(fromlistbox3, fromlistbox1)


        End If

    End Sub

    ''' <summary>
    ''' Detail counterpart of Button2_Click, moving an entry from ListBox8 back to ListBox7 and
    ''' SelectExpImp.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Dim fromlistbox3, fromlistbox1 As String
        Dim arr() As String

        If ListBox8.SelectedItem Is Nothing Then
        Else
            fromlistbox3 = ListBox8.SelectedItem.ToString
            ListBox8.Items.Remove(fromlistbox3)

            arr = fromlistbox3.Split(">")
            fromlistbox1 = arr(1)

            If strCurExpImpTable = arr(0) Then
                ListBox7.Items.Add(fromlistbox1) 'If the key tabel is the same as the tabel in the opened tree, to put the returned value in listbox7
            End If

            ShowExpImp(strCurExpTable).Item(arr(0)).remove(fromlistbox3)

            CType(SelectExpImp(strCurExpTable), Hashtable).item(arr(0)).add(fromlistbox3, fromlistbox1)

        End If
    End Sub

    ''' <summary>
    ''' The OK button carries DialogResult.OK, so the dialog closes after this handler. Each
    ''' ImplicitList is rebuilt by joining every ShowImp entry, for example {"K@T&gt;Name",
    ''' "K@T&gt;City"} -&gt; "K@T&gt;Name;K@T&gt;City", in Hashtable enumeration order rather than
    ''' the order picked.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button5.Click
        Dim k, j As Integer
        Dim CurTableName, str1, str2, str4 As String
        Dim L As Integer
        L = RetColInfo.Count - 1
        For j = 0 To L

            CurTableName = RetColInfo(j).TableName
            str1 = ""

            If ShowImp.ContainsKey(CurTableName) = True Then

                For Each str2 In CType(ShowImp(CurTableName), Hashtable).keys
                    For Each str4 In CType(ShowImp(CurTableName), Hashtable).item(str2).keys
                        str1 = str1 + str4 + ";"
                    Next

                Next
            End If


            ' TrimEnd removes the separator added after the last entry. A table with nothing
            ' selected ends up with "".
            str1 = str1.TrimEnd(";")

            RetColInfo(j).ImplicitList = str1

            'here and below we are going to fill explicitMyName with implicit data

            If RetColInfo(j).ExplicitList IsNot Nothing Then
                ' Writes back by index into ExpImplicitList, the same pairing the constructor
                ' read, so ExpImplicitList needs an item for every ExplicitList item.
                For k = 0 To RetColInfo(j).ExplicitList.Count - 1

                    CurTableName = RetColInfo(j).ExplicitList(k).MyName

                    str1 = ""

                    If ShowExpImp.ContainsKey(CurTableName) = True Then

                        For Each str2 In CType(ShowExpImp(CurTableName), Hashtable).keys
                            For Each str4 In CType(ShowExpImp(CurTableName), Hashtable).item(str2).keys

                                str1 = str1 + str4 + ";"
                            Next
                        Next
                    End If

                    str1 = str1.TrimEnd(";")

                    RetColInfo(j).ExpImplicitList(k).MyName = str1

                Next

            End If

        Next

    End Sub

End Class

End Namespace
