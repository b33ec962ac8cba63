Namespace IxviLor.Client.MICheckBoxGrid

    Public Class MICheckBoxGrid
        Inherits System.Windows.Forms.DataGrid

#Region " INITIALIZE "

        Private myCM As CurrencyManager
        Private myTableName As String = "checkboxTable"
        Private fieldNames() As String
        Private columnHeaders() As String
        Private mySourceComponent As IxviLor.Client.MISourceComponent.MISourceComponent
        Private sourceTable As String
        Private tempDS As New DataSet
        Private gridCM As CurrencyManager

        Public Sub New()

            MyBase.New()
        End Sub

        Public Sub SetContext(ByRef source As IxviLor.Client.MISourceComponent.MISourceComponent, ByVal table As String, _
                            ByVal fields As Object, ByVal headers As Object)

            sourceTable = table
            mySourceComponent = source
            fieldNames = CType(fields, String())
            columnHeaders = CType(headers, String())
            Me.DataSource = source
            Me.DataMember = table
            myCM = CType(Me.BindingContext(mySourceComponent, sourceTable), CurrencyManager)
        End Sub

#End Region

#Region " SHOW "

        Public Sub ShowGrid()

            Dim x As String
            Dim myRow As DataRow

            Dim tableStyle As New DataGridTableStyle
            Dim column As DataColumn
            Dim localTable As DataTable
            Dim tempRow As DataRow
            Dim myGraphics As System.Drawing.Graphics = Me.CreateGraphics
            Dim mySize As System.Drawing.SizeF

            myRow = CType(myCM.Current, DataRowView).Row
            localTable = New DataTable(myTableName)
            localTable.Columns.Add(New DataColumn("name"))

            'boolean
            Dim trackToggleCol As New Data.DataColumn("setting")
            trackToggleCol.DataType = System.Type.GetType("System.Boolean")
            localTable.Columns.Add(trackToggleCol)
            localTable.Columns.Add(New DataColumn("field"))
            tempDS.Tables.Add(localTable)

            For Each x In fieldNames

                column = mySourceComponent.DS.Tables(sourceTable).Columns(x)
                If Not column Is Nothing Then

                    tempRow = localTable.NewRow()
                    tempRow.Item("name") = column.Caption
                    tempRow.Item("setting") = myRow.Item(x)
                    tempRow.Item("field") = x
                    localTable.Rows.Add(tempRow)

                End If

            Next

            localTable.AcceptChanges()

            AddHandler localTable.ColumnChanged, AddressOf UpdateFieldX

            gridCM = CType(Me.BindingContext(tempDS, myTableName), CurrencyManager)
            DirectCast(gridCM.List, DataView).AllowNew = False

            Me.DataSource = tempDS
            Me.DataMember = myTableName
            tableStyle.MappingName = myTableName
            tableStyle.AlternatingBackColor = Color.FromKnownColor(KnownColor.ControlLight)

            Dim nameColumn As New DataGridTextBoxColumn
            nameColumn.MappingName = "name"
            nameColumn.HeaderText = columnHeaders(0)
            nameColumn.ReadOnly = True
            nameColumn.Width = 200
            tableStyle.GridColumnStyles.Add(nameColumn)

            Dim trackToggleColumn As New DataGridBoolColumn
            With trackToggleColumn
                .MappingName = "setting"
                .HeaderText = columnHeaders(1)
                .ReadOnly = False
                mySize = myGraphics.MeasureString(columnHeaders(1), Font)

                If mySize.Width > 40 Then
                    .Width = CInt(mySize.Width)
                Else
                    .Width = 40
                End If

            End With

            myGraphics.Dispose()
            tableStyle.GridColumnStyles.Add(trackToggleColumn)
            Me.TableStyles.Add(tableStyle)

        End Sub

        Public Sub UpdateGrid()

            Dim col As DataColumn
            Dim fName As String

            If tempDS.Tables(myTableName) IsNot Nothing Then

                Dim myRow As DataRow = CType(myCM.Current, DataRowView).Row

                RemoveHandler tempDS.Tables(myTableName).ColumnChanged, AddressOf UpdateFieldX

                Dim counter As Integer = 0

                For Each fName In fieldNames

                    col = mySourceComponent.DS.Tables(sourceTable).Columns(fName)
                    If Not col Is Nothing Then

                        Dim tableRow As DataRow = tempDS.Tables(myTableName).Rows(counter)
                        counter = counter + 1

                        tableRow("name") = col.Caption
                        tableRow("setting") = myRow(fName)

                    End If

                Next

                tempDS.Tables(myTableName).AcceptChanges()

                AddHandler tempDS.Tables(myTableName).ColumnChanged, AddressOf UpdateFieldX

            End If

        End Sub

        Private Sub UpdateFieldX(ByVal sender As Object, ByVal e As DataColumnChangeEventArgs)

            Dim myFieldName As String
            Dim rowNum As Integer
            Dim colNum As Integer = Me.CurrentCell.ColumnNumber

            If colNum = 1 Then

                rowNum = Me.CurrentCell.RowNumber
                Dim myView As DataRowView = CType(myCM.Current, DataRowView)
                myFieldName = CStr(e.Row.Item("field"))
                Dim tempRow As DataRow = e.Row
                myView.Row(myFieldName) = tempRow.Item(colNum)

            End If

        End Sub

        Public Sub EndCurrentEdit()

            Dim col As DataGridColumnStyle = Me.TableStyles.Item(0).GridColumnStyles.Item(1)
            EndEdit(col, Me.CurrentCell.RowNumber, False)

        End Sub

        Public Sub SetAll(ByVal state As Boolean)

            Dim myRow As DataRow = CType(myCM.Current, DataRowView).Row
            RemoveHandler tempDS.Tables(myTableName).ColumnChanged, AddressOf UpdateFieldX

            Dim counter As Integer = 0
            Dim fName As String

            For Each fName In fieldNames
                If mySourceComponent.DS.Tables(sourceTable).Columns(fName) IsNot Nothing Then

                    Dim tableRow As DataRow = tempDS.Tables(myTableName).Rows(counter)
                    counter = counter + 1
                    tableRow("setting") = state
                    myRow(fName) = state

                End If
            Next

            tempDS.Tables(myTableName).AcceptChanges()
            AddHandler tempDS.Tables(myTableName).ColumnChanged, AddressOf UpdateFieldX

        End Sub

#End Region

    End Class

End Namespace
