Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win
Imports IxviLor.Client.MISourceComponent
Imports IxviLor.ClientGlobals


Namespace IxviLor.Client.MIItemValGrid

''' <summary>
''' Read-only grid that copies the current item's totals into its own five-row table of strings.
''' SetContext must run first, ShowGrid builds and binds that table once, and UpdateGrid rewrites
''' the same rows in place whenever the current item changes.
''' </summary>
Public Class MIItemValGrid
    Inherits Infragistics.Win.UltraWinGrid.UltraGrid

#Region " Windows Form Designer generated code "
    ''' <summary>
    ''' A single copy item, reused by AddCopyContextMenu, which finds it again by its caption text.
    ''' </summary>
    Friend WithEvents mnuItemCopy As System.Windows.Forms.MenuItem = New System.Windows.Forms.MenuItem
    Friend WithEvents baseContextMenu As System.Windows.Forms.ContextMenu

#End Region

    ''' <summary>
    ''' Positioned on the caller's table; its Current row is the item whose quantities and costs
    ''' ShowGrid and UpdateGrid read.
    ''' </summary>
    Private WithEvents myCM As CurrencyManager
    ''' <summary>
    ''' Name of the table ShowGrid adds to tempDS and binds; UpdateGrid uses the same name to find
    ''' that table again.
    ''' </summary>
    Private myTableName As String = "ItemValTable" 'datatable name.
    '"source" controls
    Private mySourceComponent As MISourceComponent.MISourceComponent
    Private sourceTable As String
    'local table used for initial setup of grid
    Private tempDS As DataSet = New DataSet
    ''' <summary>
    ''' Only used to turn off new-row entry on the bound view.
    ''' </summary>
    Private gridCM As CurrencyManager 'used to find current broker
    ''' <summary>
    ''' Set from the caption count in SetContext; ShowGrid creates this many columns, taking their
    ''' names from myColNames, so it can be at most six.
    ''' </summary>
    Private numColumns As Integer 'number of columns (info headers)
    ''' <summary>
    ''' Labels for the first cell of the quantity, standard, average, last and landed rows, in that
    ''' order, so at least five are needed.
    ''' </summary>
    Private myRowNames() As String
    Private myColCaptions() As String
    ''' <summary>
    ''' Fixed column order: the row label, then the unit cost, then one column per quantity kind.
    ''' Both ShowGrid and UpdateGrid write cells by these indexes.
    ''' </summary>
    Private myColNames() As String = {"ValType", "UnitCost", "Stock", "WIP", "Reserve", _
       "OnOrder"}
    'numeric formats
    Private qFormat As String
    Private tcFormat As String
    Private ucFormat As String

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Stores the binding source and display text and reads the number formats. It must run before
    ''' ShowGrid or UpdateGrid, which depend on myCM and on the captions saved here.
    ''' </summary>
    Public Sub SetContext( _
       ByRef source As MISourceComponent.MISourceComponent, _
       ByVal table As String, _
       ByVal colHeaders() As String, _
       ByVal rowNames() As String)

        'save vars
        sourceTable = table
        mySourceComponent = source

        'set up source for bound control, data member will be a 
        MyBase.DataSource = source
        MyBase.DataMember = table
        'set CM
        myCM = CType(Me.BindingContext(mySourceComponent, sourceTable), CurrencyManager)

        numColumns = colHeaders.Length
        myRowNames = rowNames
        myColCaptions = colHeaders

        'set clipboard functions:
        Me.DisplayLayout.Override.AllowMultiCellOperations = AllowMultiCellOperation.All

        'set formats
        Call MIUtils.GetNumericFormats("qdec", qFormat, Nothing, False)
        ' The format named mdec is used for unit costs and tdec for the extended totals, while
        ' qdec above formats the quantities.
        Call MIUtils.GetNumericFormats("mdec", ucFormat, Nothing, False)
        Call MIUtils.GetNumericFormats("tdec", tcFormat, Nothing, False)


    End Sub
    ''' <summary>
    ''' Called on every ShowGrid, so it must cope with running more than once. An existing menu gets
    ''' the copy item appended only if no item with the same text is present; if there is no menu, a
    ''' new one holding just the copy item is created.
    ''' </summary>
    Private Sub AddCopyContextMenu()

        Me.mnuItemCopy.Text = ResENG.contextMenuItem_copy

        'if the contextMenu is already in the datagrid's contextMenu then exit.
        If Me.ContextMenu IsNot Nothing Then
            Dim m As MenuItem
            For Each m In Me.ContextMenu.MenuItems
                ' The match is by caption text, so any other item that already carries the copy
                ' caption also stops the add.
                If m.Text = Me.mnuItemCopy.Text Then
                    Return  'if the menu item is already added, exit.
                End If
            Next
            ' Appending keeps whatever items were already on the grid's menu.
            Me.ContextMenu.MenuItems.AddRange(New MenuItem() {Me.mnuItemCopy})
        Else

            Me.baseContextMenu = New System.Windows.Forms.ContextMenu
            Me.baseContextMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuItemCopy})
            ' The new menu becomes the grid's context menu, so later calls find it and take the
            ' branch above.
            Me.ContextMenu = Me.baseContextMenu

        End If


    End Sub
    ''' <summary>
    ''' Copies the selected cells to the clipboard; multi-cell operations are enabled in SetContext.
    ''' </summary>
    Private Sub mnuCopyLine_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuItemCopy.Click

        Me.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.Copy, False, False)


    End Sub

    ''' <summary>
    ''' Data errors raised by a multi-cell delete are cancelled so the grid's own error handling
    ''' does not run for them; all other errors pass through unchanged.
    ''' </summary>
    Private Sub UltraGrid_Error(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.ErrorEventArgs) Handles Me.Error

        ' Cancel the Error if it is a DataError AND if the multi-cell operation is a Delete
        If e?.ErrorType = ErrorType.Data Then
            If e.MultiCellOperationErrorInfo?.Operation = MultiCellOperation.Delete Then
                e.Cancel = True
            End If

        End If
    End Sub


    ''' <summary>
    ''' With Shift held, the wheel scrolls the active column region by one line per event, whatever
    ''' the size of the delta; without Shift the base class handles it normally.
    ''' </summary>
    Protected Overrides Sub OnMouseWheel(ByVal e As System.Windows.Forms.MouseEventArgs)
        ' If the mouse wheel event takes place while the shift key is
        ' being held down, then scroll left/right instead of up/down
        If (System.Windows.Forms.Control.ModifierKeys And System.Windows.Forms.Keys.Shift) <> 0 Then
            ' A negative delta, from turning the wheel toward the user, moves right; a zero or
            ' positive delta moves left.
            If e.Delta < 0 Then
                Me.ActiveColScrollRegion.Scroll(ColScrollAction.LineRight)
            Else
                Me.ActiveColScrollRegion.Scroll(ColScrollAction.LineLeft)
            End If
        Else
            MyBase.OnMouseWheel(e)
        End If
    End Sub

    'method to display values in the grid when it is invoked
    Public Sub ShowGrid()
        Dim parentRow As DataRow
        Dim rowString As DataRow
        Dim qOnH As Double
        Dim qWIP As Double
        Dim qRes As Double
        Dim qOrd As Double
        Dim varCost As Double
        Dim avgCost As Double
        Dim lastCost As Double
        Dim landCost As Double
        Dim indx As Integer

        ' Requires a current row in the caller's table and non-null numeric values in the total
        ' quantity and cost columns, since CDbl is applied to each of them.
        parentRow = CType(myCM.Current, DataRowView).Row

        'create table to put the values into
        Dim mt As New DataTable(myTableName)
        'create the columns to put into the table
        For indx = 0 To numColumns - 1
            ' Every column holds strings: numbers are formatted before they are stored, so the
            ' grid shows text rather than numeric values.
            mt.Columns.Add(New DataColumn(myColNames(indx)))
        Next indx

        'now add the table to the dataset
        tempDS.Tables.Add(mt)

        'Initialize values
        qOnH = CDbl(parentRow("totQStk"))
        qWIP = CDbl(parentRow("totQWip"))
        qRes = CDbl(parentRow("totQRes"))
        qOrd = CDbl(parentRow("totQOrd"))

        'Qty row
        rowString = mt.NewRow
        rowString(myColNames(0)) = myRowNames(0)
        ' Quantities have no unit cost, so this cell is left blank.
        rowString(myColNames(1)) = ""
        rowString(myColNames(2)) = Format(qOnH, qFormat)
        rowString(myColNames(3)) = Format(qWIP, qFormat)
        rowString(myColNames(4)) = Format(qRes, qFormat)
        rowString(myColNames(5)) = Format(qOrd, qFormat)
        mt.Rows.Add(rowString)

        'Standard cost row
        rowString = mt.NewRow
        varCost = CDbl(parentRow("cStd"))
        rowString(myColNames(0)) = myRowNames(1)
        rowString(myColNames(1)) = Format(varCost, ucFormat)
        ' Each total is the unit cost times the matching quantity. For example, a standard cost of
        ' 2.5 and a stock quantity of 40 give 100, shown with the total format.
        rowString(myColNames(2)) = Format(varCost * qOnH, tcFormat)
        rowString(myColNames(3)) = Format(varCost * qWIP, tcFormat)
        rowString(myColNames(4)) = Format(varCost * qRes, tcFormat)
        rowString(myColNames(5)) = Format(varCost * qOrd, tcFormat)
        mt.Rows.Add(rowString)

        'Average cost row
        rowString = mt.NewRow
        avgCost = CDbl(parentRow("cAvg"))
        rowString(myColNames(0)) = myRowNames(2)
        rowString(myColNames(1)) = Format(avgCost, ucFormat)
        rowString(myColNames(2)) = Format(avgCost * qOnH, tcFormat)
        rowString(myColNames(3)) = Format(avgCost * qWIP, tcFormat)
        rowString(myColNames(4)) = Format(avgCost * qRes, tcFormat)
        rowString(myColNames(5)) = Format(avgCost * qOrd, tcFormat)
        mt.Rows.Add(rowString)

        'Last cost row
        rowString = mt.NewRow
        lastCost = CDbl(parentRow("cLast"))
        rowString(myColNames(0)) = myRowNames(3)
        rowString(myColNames(1)) = Format(lastCost, ucFormat)
        rowString(myColNames(2)) = Format(lastCost * qOnH, tcFormat)
        rowString(myColNames(3)) = Format(lastCost * qWIP, tcFormat)
        rowString(myColNames(4)) = Format(lastCost * qRes, tcFormat)
        rowString(myColNames(5)) = Format(lastCost * qOrd, tcFormat)
        mt.Rows.Add(rowString)

        'landed cost row
        rowString = mt.NewRow
        landCost = CDbl(parentRow("cLand"))
        rowString(myColNames(0)) = myRowNames(4)
        rowString(myColNames(1)) = Format(landCost, ucFormat)
        rowString(myColNames(2)) = Format(landCost * qOnH, tcFormat)
        rowString(myColNames(3)) = Format(landCost * qWIP, tcFormat)
        rowString(myColNames(4)) = Format(landCost * qRes, tcFormat)
        rowString(myColNames(5)) = Format(landCost * qOrd, tcFormat)
        mt.Rows.Add(rowString)

        'accept changes
        mt.AcceptChanges()

        'now set this datatable as the data source of the grid
        MyBase.DataSource = Nothing
        ' Clearing the source and member before rebinding to tempDS drops the binding to the
        ' caller's table set in SetContext, so from here the grid shows only this computed table.
        MyBase.DataMember = Nothing
        MyBase.DataSource = tempDS
        MyBase.DataMember = myTableName
        'creat the currency mgr here
        gridCM = CType(Me.BindingContext(tempDS, myTableName), CurrencyManager)

        'disallow row addition
        CType(gridCM.List, DataView).AllowNew() = False

        'make alternate rows gray
        Me.DisplayLayout.Bands(0).Override.RowAlternateAppearance.BackColor = _
         System.Drawing.Color.FromKnownColor(System.Drawing.KnownColor.ControlLight)

        'create the columnheaders
        For indx = 0 To numColumns - 1
            ' Captions are applied by position, so myColCaptions must follow the order of
            ' myColNames.
            SetDatagridColumnStyle(myColCaptions(indx), indx)
        Next
        'add copy context menu
        AddCopyContextMenu()

    End Sub
    'sets the header text for the column and sets the column padding
    'currently, no tables are being used, but extending to other datagrids
    'would be handled here...
    Private Sub SetDatagridColumnStyle(ByVal headerText As String, ByVal col As Integer)
        ' The Graphics object is only used to measure the caption width.
        Dim g As System.Drawing.Graphics = Me.CreateGraphics
        Dim newcolumn As UltraGridColumn
        newcolumn = Me.DisplayLayout.Bands(0).Columns(col)
        ' Cells can be selected and copied but not edited.
        newcolumn.CellActivation = Activation.NoEdit
        newcolumn.Hidden = False
        newcolumn.Style = ColumnStyle.Default

        newcolumn.PromptChar = " "c
        ' Column 0 holds the row labels and stays left aligned; all number columns align right.
        If col > 0 Then
            newcolumn.CellAppearance.TextHAlign = HAlign.Right
        End If
        newcolumn.Header.Caption = headerText
        'increase initial width of columns
        Dim columnWidth As SizeF = g.MeasureString(headerText, Me.Font)
        g.Dispose()
        ' Width is the measured caption plus six pixels, but never less than 100. A caption
        ' measuring 80.4 gives 86 and is raised to 100, while one measuring 120.6 gives 127.
        newcolumn.Width = CInt(Math.Round(columnWidth.Width) + 6)
        If newcolumn.Width < 100 Then
            newcolumn.Width = 100
        End If

        newcolumn.CellMultiLine = DefaultableBoolean.Default

    End Sub

    ''' <summary>
    ''' Refreshes the five rows built by ShowGrid from the item now current in myCM, using the same
    ''' formats and products. Rows are matched by position 0 to 4, so their order must stay in step
    ''' with ShowGrid.
    ''' </summary>
    Public Sub UpdateGrid()
        'update datagrid so it shows the values for the current record
        Dim currDocRow As DataRow
        Dim parentRow As DataRow

        ' The DataTableCollection indexer returns Nothing for an unknown name, so this method does
        ' nothing until ShowGrid has run.
        If tempDS.Tables(myTableName) IsNot Nothing Then

            Dim qOnH As Double
            Dim qWIP As Double
            Dim qRes As Double
            Dim qOrd As Double
            Dim varCost As Double
            Dim avgCost As Double
            Dim lastCost As Double
            Dim landCost As Double

            parentRow = CType(myCM.Current, DataRowView).Row

            'initialize values
            qOnH = CDbl(parentRow("totQStk"))
            qWIP = CDbl(parentRow("totQWip"))
            qRes = CDbl(parentRow("totQRes"))
            qOrd = CDbl(parentRow("totQOrd"))

            'update Qty row data
            currDocRow = tempDS.Tables(myTableName).Rows(0) 'Qty Row
            currDocRow(myColNames(0)) = myRowNames(0)
            currDocRow(myColNames(1)) = ""
            currDocRow(myColNames(2)) = Format(qOnH, qFormat)
            currDocRow(myColNames(3)) = Format(qWIP, qFormat)
            currDocRow(myColNames(4)) = Format(qRes, qFormat)
            currDocRow(myColNames(5)) = Format(qOrd, qFormat)

            'update Standard cost row data
            currDocRow = tempDS.Tables(myTableName).Rows(1) 'Std Cost Row
            varCost = CDbl(parentRow("cStd"))
            currDocRow(myColNames(0)) = myRowNames(1)
            currDocRow(myColNames(1)) = Format(varCost, ucFormat)
            currDocRow(myColNames(2)) = Format(varCost * qOnH, tcFormat)
            currDocRow(myColNames(3)) = Format(varCost * qWIP, tcFormat)
            currDocRow(myColNames(4)) = Format(varCost * qRes, tcFormat)
            currDocRow(myColNames(5)) = Format(varCost * qOrd, tcFormat)

            'update Avg cost row data
            currDocRow = tempDS.Tables(myTableName).Rows(2)
            avgCost = CDbl(parentRow("cAvg"))
            currDocRow(myColNames(0)) = myRowNames(2)
            currDocRow(myColNames(1)) = Format(avgCost, ucFormat)
            currDocRow(myColNames(2)) = Format(avgCost * qOnH, tcFormat)
            currDocRow(myColNames(3)) = Format(avgCost * qWIP, tcFormat)
            currDocRow(myColNames(4)) = Format(avgCost * qRes, tcFormat)
            currDocRow(myColNames(5)) = Format(avgCost * qOrd, tcFormat)

            'update Last cost row data
            currDocRow = tempDS.Tables(myTableName).Rows(3)
            lastCost = CDbl(parentRow("cLast"))
            currDocRow(myColNames(0)) = myRowNames(3)
            currDocRow(myColNames(1)) = Format(lastCost, ucFormat)
            currDocRow(myColNames(2)) = Format(lastCost * qOnH, tcFormat)
            currDocRow(myColNames(3)) = Format(lastCost * qWIP, tcFormat)
            currDocRow(myColNames(4)) = Format(lastCost * qRes, tcFormat)
            currDocRow(myColNames(5)) = Format(lastCost * qOrd, tcFormat)

            'update Landed cost row data
            currDocRow = tempDS.Tables(myTableName).Rows(4)
            landCost = CDbl(parentRow("cLand"))
            currDocRow(myColNames(0)) = myRowNames(4)
            currDocRow(myColNames(1)) = Format(landCost, ucFormat)
            currDocRow(myColNames(2)) = Format(landCost * qOnH, tcFormat)
            currDocRow(myColNames(3)) = Format(landCost * qWIP, tcFormat)
            currDocRow(myColNames(4)) = Format(landCost * qRes, tcFormat)
            currDocRow(myColNames(5)) = Format(landCost * qOrd, tcFormat)

            ' Accepting the edits marks every row unchanged, so the table never holds rows in the
            ' Modified state after a refresh.
            tempDS.Tables.Item(myTableName).AcceptChanges()
        End If


    End Sub


    ''' <summary>
    ''' The Delete key is swallowed here and never reaches the grid; every other key goes to the
    ''' base handler.
    ''' </summary>
    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)

        Select Case e.KeyCode
            Case Windows.Forms.Keys.Delete
            Case Else
                'always call base class
                MyBase.OnKeyDown(e)
        End Select

    End Sub

End Class

End Namespace
