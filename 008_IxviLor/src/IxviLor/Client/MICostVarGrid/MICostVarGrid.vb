Imports System.Windows.Forms

Namespace IxviLor.Client.MICostVarGrid

    Partial Public Class MICostVarGrid

        ''' <summary>
        ''' Tracks the current record of the source table. ShowGrid and UpdateGrid read its Current
        ''' row to get the cStd, cAvg and cLast costs.
        ''' </summary>
        Private WithEvents myCM As CurrencyManager

        ''' <summary>
        ''' The name of the in-memory table that the grid actually shows. The table lives in tempDS.
        ''' </summary>
        Private myTableName As String = "ItemValTable"
        Private mySourceComponent As IxviLor.Client.MISourceComponent.MISourceComponent
        Private sourceTable As String
        Private tempDS As New DataSet
        Private gridCM As CurrencyManager
        ''' <summary>
        ''' Set from the header count in SetContext. It must be at least 5, because every row writes
        ''' column index 4. It must be at most 6, the count of names in myColNames.
        ''' </summary>
        Private numColumns As Integer

        Private myRowNames() As String
        Private myColCaptions() As String
        ''' <summary>
        ''' Index 0 holds the row label. Indexes 1 to 4 hold the variance against standard, average,
        ''' last and assembled cost, in that order. Index 5 becomes a column only when six headers
        ''' are given, and it is never filled.
        ''' </summary>
        Private myColNames() As String = {"CostBasis", "UnitCost", "Standard", "Average", "Last", "Assembled"}
        ''' <summary>
        ''' Percent format: the value is multiplied by 100 and shown with two decimals and no forced
        ''' leading digit. So 0.2 shows as 20.00% and 0.001 as .10%.
        ''' </summary>
        Private pcFormat As String

        ''' <summary>
        ''' This cost is not read from the source row; it comes only through assembledCost. Zero
        ''' leaves the assembled row blank, and the other rows then show 100.00% against it, for
        ''' example (10 - 0) / 10 = 1.
        ''' </summary>
        Private cAssembled As Double = 0.00

#Region " MULTI-SELECT COPY OPERATIONS "

        ''' <summary>
        ''' AddCopyContextMenu places this item in the grid's context menu. Its click copies the
        ''' selected cells.
        ''' </summary>
        Friend WithEvents mnuItemCopy As New MenuItem
        Friend WithEvents baseContextMenu As ContextMenu

#End Region

#Region " NEW() "

        Public Sub New()

            MyBase.New()
            InitializeComponent()

        End Sub

#End Region

#Region " SET AND SHOW GRID "

        ''' <summary>
        ''' Set this before ShowGrid or UpdateGrid for it to affect the figures. Assigning it alone
        ''' does not refresh the grid.
        ''' </summary>
        Property assembledCost() As Double
            Get
                Return cAssembled
            End Get
            Set(ByVal Value As Double)
                cAssembled = Value
            End Set
        End Property

        ''' <summary>
        ''' Must run before ShowGrid. It binds the grid to the source table to get that table's
        ''' CurrencyManager from this control's BindingContext. It also stores the headers and row
        ''' labels; rowNames needs at least four entries.
        ''' </summary>
        Public Sub SetContext(ByRef source As IxviLor.Client.MISourceComponent.MISourceComponent, _
                              ByVal table As String, _
                              ByVal colHeaders() As String, _
                              ByVal rowNames() As String)

            ' Turns on multi-cell copy, which the Copy menu item's PerformAction call uses.
            Me.DisplayLayout.Override.AllowMultiCellOperations = Infragistics.Win.UltraWinGrid.AllowMultiCellOperation.Copy

            sourceTable = table
            mySourceComponent = source
            MyBase.DataSource = source
            MyBase.DataMember = table
            ' The manager comes from the BindingContext for this same source and table, so its
            ' position follows record navigation done through that context.
            myCM = CType(Me.BindingContext(mySourceComponent, sourceTable), CurrencyManager)

            numColumns = colHeaders.Length
            myRowNames = rowNames
            myColCaptions = colHeaders
            pcFormat = "###.00%"

        End Sub

        ''' <summary>
        ''' Called from ShowGrid. If the grid already has a context menu, Copy is appended only when
        ''' no item with the same text exists, so repeated calls add no duplicate. If there is no
        ''' menu, a new one is built holding just Copy.
        ''' </summary>
        Private Sub AddCopyContextMenu()
            mnuItemCopy.Text = ResENG.contextMenuItem_copy
            Dim item As MenuItem
            If Me.ContextMenu IsNot Nothing Then
                For Each item In Me.ContextMenu.MenuItems
                    If item.Text = mnuItemCopy.Text Then Exit Sub
                Next item
                Me.ContextMenu().MenuItems.AddRange(New System.Windows.Forms.MenuItem() {mnuItemCopy})
            Else
                baseContextMenu = New System.Windows.Forms.ContextMenu
                baseContextMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {mnuItemCopy})
                Me.ContextMenu = baseContextMenu
            End If

        End Sub

        ''' <summary>
        ''' The two False arguments are the Shift and Ctrl key states passed to PerformAction.
        ''' </summary>
        Private Sub mnuCopyLine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuItemCopy.Click
            PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.Copy, False, False)
        End Sub

        ''' <summary>
        ''' Only data errors raised by a fill-down multi-cell operation are cancelled; all other
        ''' errors go on to the grid's default handling. If e or its MultiCellOperationErrorInfo is
        ''' Nothing, the null-conditional comparison yields Nothing, which If treats as False.
        ''' </summary>
        Private Sub UltraGrid_Error(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.ErrorEventArgs) Handles Me.Error
            ' Handle undoing the first cell of a multi-cell update.
            If e?.ErrorType = Infragistics.Win.UltraWinGrid.ErrorType.Data Then
                If e?.MultiCellOperationErrorInfo?.Operation = Infragistics.Win.UltraWinGrid.MultiCellOperation.FillDown Then
                    e.Cancel = True
                End If
            End If

        End Sub

        Protected Overrides Sub OnMouseWheel(e As MouseEventArgs)
            'Check if shift is pressed down
            'and if so, scroll sideways
            If (ModifierKeys And Keys.Shift) <> 0 Then
                ' A negative Delta means the wheel turned toward the user. Each wheel event moves
                ' exactly one column, whatever the size of Delta.
                If e.Delta < 0 Then
                    'scroll down
                    ActiveColScrollRegion.Scroll(Infragistics.Win.UltraWinGrid.ColScrollAction.LineRight)
                Else
                    ActiveColScrollRegion.Scroll(Infragistics.Win.UltraWinGrid.ColScrollAction.LineLeft)
                End If
            Else
                ' Without Shift the wheel keeps the grid's usual vertical scrolling.
                MyBase.OnMouseWheel(e)
            End If
        End Sub

        ''' <summary>
        ''' Builds the four-row variance table from the current source record and binds the grid to
        ''' it. Call it once, after SetContext, because a DataSet cannot hold two tables named
        ''' myTableName. Later records are shown through UpdateGrid.
        ''' </summary>
        Public Sub ShowGrid()

            Dim col As Integer
            Dim myRow As DataRow = CType(myCM.Current, DataRowView).Row
            Dim localTable As DataTable
            Dim tempRow As DataRow

            Dim stdUnitCost As Double
            Dim lastUnitCost As Double
            Dim avgUnitCost As Double

            ' Columns are created without a type, which makes them string columns, so the
            ' formatted percentages and the blanks are stored as text.
            localTable = New DataTable(myTableName)
            For col = 0 To numColumns - 1
                localTable.Columns.Add(New DataColumn(myColNames(col)))
            Next
            tempDS.Tables.Add(localTable)

            'First row: std
            tempRow = localTable.NewRow()
            ' CType to Double needs a numeric value in each of cStd, cLast and cAvg. A DBNull in
            ' any of them throws InvalidCastException.
            stdUnitCost = CType(myRow.Item("cStd"), Double)
            lastUnitCost = CType(myRow.Item("cLast"), Double)
            avgUnitCost = CType(myRow.Item("cAvg"), Double)

            tempRow.Item(myColNames(0)) = myRowNames(0)
            ' Each row leaves blank the cell that compares its cost with itself. The standard row
            ' blanks index 1, and the average, last and assembled rows blank indexes 2, 3 and 4.
            tempRow.Item(myColNames(1)) = ""
            ' Each variance is (row cost - column cost) / row cost, so the row's own cost is the
            ' base and the table is not symmetric. With standard 10 and average 8, this cell is
            ' (10 - 8) / 10 = 20.00%, while the average row's standard cell is (8 - 10) / 8 =
            ' -25.00%.
            tempRow.Item(myColNames(2)) = Format((stdUnitCost - avgUnitCost) / stdUnitCost, pcFormat)
            tempRow.Item(myColNames(3)) = Format((stdUnitCost - lastUnitCost) / stdUnitCost, pcFormat)
            tempRow.Item(myColNames(4)) = Format((stdUnitCost - cAssembled) / stdUnitCost, pcFormat)
            localTable.Rows.Add(tempRow)

            'second row: avg
            tempRow = localTable.NewRow()
            tempRow.Item(myColNames(0)) = myRowNames(1)
            tempRow.Item(myColNames(1)) = Format((avgUnitCost - stdUnitCost) / avgUnitCost, pcFormat)
            tempRow.Item(myColNames(2)) = ""
            tempRow.Item(myColNames(3)) = Format((avgUnitCost - lastUnitCost) / avgUnitCost, pcFormat)
            tempRow.Item(myColNames(4)) = Format((avgUnitCost - cAssembled) / avgUnitCost, pcFormat)
            localTable.Rows.Add(tempRow)

            'third row: last
            tempRow = localTable.NewRow()
            tempRow.Item(myColNames(0)) = myRowNames(2)
            tempRow.Item(myColNames(1)) = Format((lastUnitCost - stdUnitCost) / lastUnitCost, pcFormat)
            tempRow.Item(myColNames(2)) = Format((lastUnitCost - avgUnitCost) / lastUnitCost, pcFormat)
            tempRow.Item(myColNames(3)) = ""
            tempRow.Item(myColNames(4)) = Format((lastUnitCost - cAssembled) / lastUnitCost, pcFormat)
            localTable.Rows.Add(tempRow)

            'fourth row: assembled
            tempRow = localTable.NewRow()
            tempRow.Item(myColNames(0)) = myRowNames(3)
            ' When the assembled cost is zero, its comparison cells are left blank rather than
            ' dividing by zero.
            If cAssembled = 0.00 Then
                tempRow.Item(myColNames(1)) = ""
                tempRow.Item(myColNames(2)) = ""
                tempRow.Item(myColNames(3)) = ""
            Else
                tempRow.Item(myColNames(1)) = Format((cAssembled - stdUnitCost) / cAssembled, pcFormat)
                tempRow.Item(myColNames(2)) = Format((cAssembled - avgUnitCost) / cAssembled, pcFormat)
                tempRow.Item(myColNames(3)) = Format((cAssembled - lastUnitCost) / cAssembled, pcFormat)
            End If
            tempRow.Item(myColNames(4)) = ""
            localTable.Rows.Add(tempRow)

            ' Marks the built rows as unchanged, so the local table holds no pending edits.
            localTable.AcceptChanges()

            ' Clears the binding to the source table made in SetContext before the grid is pointed
            ' at the local table.
            Me.DataSource = Nothing
            Me.DataMember = Nothing

            Me.DataSource = tempDS
            Me.DataMember = myTableName
            gridCM = CType(Me.BindingContext(tempDS, myTableName), CurrencyManager)
            ' No rows can be added through the view, so the table keeps its four rows. UpdateGrid
            ' addresses those rows by position.
            DirectCast(gridCM.List, DataView).AllowNew = False
            Me.DisplayLayout.Bands(0).Override.RowAlternateAppearance.BackColor = Color.FromKnownColor(KnownColor.ControlLight)

            ' Styling runs after binding because it edits the band's columns, which exist only
            ' once the grid is bound to the table.
            For col = 0 To numColumns - 1
                SetDatagridColumnStyle(myColCaptions(col), col)
            Next


            AddCopyContextMenu()

        End Sub

        ''' <summary>
        ''' Cells can be activated for selection and copy but not edited. Every column after the
        ''' label column is right-aligned for the percentages.
        ''' </summary>
        Private Sub SetDatagridColumnStyle(ByVal headerText As String, ByVal col As Integer)

            Dim myGraphics As System.Drawing.Graphics = Me.CreateGraphics
            Dim mySize As System.Drawing.SizeF

            Dim colData As Infragistics.Win.UltraWinGrid.UltraGridColumn = Me.DisplayLayout.Bands(0).Columns.Item(col)
            colData.CellActivation = Infragistics.Win.UltraWinGrid.Activation.ActivateOnly
            colData.Hidden = False
            colData.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Default
            colData.PromptChar = " "c
            If col > 0 Then colData.CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right
            colData.Header.Caption = headerText
            mySize = myGraphics.MeasureString(headerText, Me.Font)
            myGraphics.Dispose()
            ' The width is the measured header width, rounded, plus 6, with a floor of 70. A
            ' header measuring 100.6 gives 101 + 6 = 107; one measuring 40 gives 46, which is
            ' raised to 70.
            colData.Width = CInt(Math.Round(mySize.Width, 0) + 6)
            If colData.Width < 70 Then colData.Width = 70
            colData.CellMultiLine = Infragistics.Win.DefaultableBoolean.Default

        End Sub

        ''' <summary>
        ''' Rewrites the four existing rows in place for the record now current in the source, using
        ''' the same formulas and blanks as ShowGrid. It does nothing until ShowGrid has built the
        ''' table.
        ''' </summary>
        Public Sub UpdateGrid()

            Dim tableRow As DataRow

            Dim stdUnitCost As Double
            Dim lastUnitCost As Double
            Dim avgUnitCost As Double

            If tempDS.Tables(myTableName) IsNot Nothing Then

                Dim myRow As DataRow = CType(myCM.Current, DataRowView).Row
                ' Rows are addressed by position 0 to 3, matching the order in which ShowGrid
                ' added them: standard, average, last, assembled.
                tableRow = tempDS.Tables(myTableName).Rows(0)
                stdUnitCost = CType(myRow.Item("cStd"), Double)
                lastUnitCost = CType(myRow.Item("cLast"), Double)
                avgUnitCost = CType(myRow.Item("cAvg"), Double)
                tableRow.Item(myColNames(0)) = myRowNames(0)
                tableRow.Item(myColNames(1)) = ""
                tableRow.Item(myColNames(2)) = Format((stdUnitCost - avgUnitCost) / stdUnitCost, pcFormat)
                tableRow.Item(myColNames(3)) = Format((stdUnitCost - lastUnitCost) / stdUnitCost, pcFormat)
                tableRow.Item(myColNames(4)) = Format((stdUnitCost - cAssembled) / stdUnitCost, pcFormat)

                tableRow = tempDS.Tables(myTableName).Rows(1)
                tableRow.Item(myColNames(0)) = myRowNames(1)
                tableRow.Item(myColNames(1)) = Format((avgUnitCost - stdUnitCost) / avgUnitCost, pcFormat)
                tableRow.Item(myColNames(2)) = ""
                tableRow.Item(myColNames(3)) = Format((avgUnitCost - lastUnitCost) / avgUnitCost, pcFormat)
                tableRow.Item(myColNames(4)) = Format((avgUnitCost - cAssembled) / avgUnitCost, pcFormat)

                tableRow = tempDS.Tables(myTableName).Rows(2)
                tableRow.Item(myColNames(0)) = myRowNames(2)
                tableRow.Item(myColNames(1)) = Format((lastUnitCost - stdUnitCost) / lastUnitCost, pcFormat)
                tableRow.Item(myColNames(2)) = Format((lastUnitCost - avgUnitCost) / lastUnitCost, pcFormat)
                tableRow.Item(myColNames(3)) = ""
                tableRow.Item(myColNames(4)) = Format((lastUnitCost - cAssembled) / lastUnitCost, pcFormat)
                tableRow = tempDS.Tables(myTableName).Rows(3)
                tableRow.Item(myColNames(0)) = myRowNames(3)
                ' The same zero rule for the assembled cost as in ShowGrid.
                If cAssembled = 0.00 Then
                    tableRow.Item(myColNames(1)) = ""
                    tableRow.Item(myColNames(2)) = ""
                    tableRow.Item(myColNames(3)) = ""
                Else
                    tableRow.Item(myColNames(1)) = Format((cAssembled - stdUnitCost) / cAssembled, pcFormat)
                    tableRow.Item(myColNames(2)) = Format((cAssembled - avgUnitCost) / cAssembled, pcFormat)
                    tableRow.Item(myColNames(3)) = Format((cAssembled - lastUnitCost) / cAssembled, pcFormat)
                End If
                tableRow.Item(myColNames(4)) = ""
                ' Leaves the refreshed rows with no pending edits.
                tempDS.Tables(myTableName).AcceptChanges()

            End If

        End Sub

#End Region

    End Class

End Namespace
