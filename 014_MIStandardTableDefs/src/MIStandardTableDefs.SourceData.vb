Imports IxviLor.Client.MISourceComponent

Partial Public Class MIStandardTableDefs

    ''' <summary>
    ''' Any table without an entry in treeImage gets image index 0.
    ''' </summary>
    Public Function GetTreeImage(ByVal table As String) As Integer
        If treeImage.Contains(table) Then
            Return CType(treeImage(table), Integer)
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' The read-only options table is always added first, so every source built here holds
    ''' "MIOPTN" and then the one requested table.
    ''' </summary>
    Public Function ConstructSource(ByVal table As String) As MISourceComponent
        source = New MISourceComponent
        Dim options_struct As New MyStructureClass
        options_struct.TableName = "MIOPTN"
        options_struct.IsReadOnly = True
        options_struct.PageSize = 1
        options_struct.ImplicitList = ""
        source.ListCollection.Add(options_struct)

        ' The table name must be in tablesInOrder, because LastIndexOf gives -1 for a missing
        ' name and indexing the ArrayList with -1 throws; for a duplicated name the last entry
        ' wins.
        Dim struct As MyStructureClass = Me.structureClasses(Me.tablesInOrder.LastIndexOf(table))
        source.ListCollection.Add(struct)
        ' CreateDataSet runs only after every structure is in ListCollection.
        source.CreateDataSet(False, False)
        Return source
    End Function

    ''' <summary>
    ''' Like the single-table overload, but it adds every structure in structureClasses order
    ''' after the options table.
    ''' </summary>
    Public Function ConstructSource() As MISourceComponent
        source = New MISourceComponent
        Dim options_struct As New MyStructureClass
        options_struct.TableName = "MIOPTN"
        options_struct.IsReadOnly = True
        options_struct.PageSize = 1
        options_struct.ImplicitList = ""
        source.ListCollection.Add(options_struct)
        For Each struct As MyStructureClass In Me.structureClasses
            source.ListCollection.Add(struct)
        Next
        source.CreateDataSet(False, False)
        Return source
    End Function

    ''' <summary>
    ''' First adds all unbound columns, then fills them row by row; Columns.Add throws on a name
    ''' already present, so a table must not be passed through this twice.
    ''' </summary>
    Public Sub AddUnboundColumnData(ByRef dt As DataTable)

        ' The default indexer gives Nothing for tables without unbound columns, and then the
        ' table is left unchanged.
        Dim ucArray As IxviLor.Client.MIUltraDataGrid.UnboundColumn() = Me(dt.TableName)

        If ucArray IsNot Nothing Then

            For Each uc As IxviLor.Client.MIUltraDataGrid.UnboundColumn In ucArray
                Dim col As New DataColumn(uc.columnName, uc.dataType)
                col.Caption = uc.columnCaption
                dt.Columns.Add(col)
            Next

            For Each dr As DataRow In dt.Rows
                Select Case dt.TableName

                    Case "MIPOD"
                        ' Each calculation runs only when all of its listed columns exist; for
                        ' example cInvoiced 4 and rate 1.5 give uInvoicedAmt 6.
                        If Not { _
                                 "uInvoicedAmt", _
                                 "cInvoiced", _
                                 "rate" _
                               }.Any(Function(colKey) Not dr.Table.Columns.Contains(colKey)) Then
                            dr("uInvoicedAmt") = dr("cInvoiced") * dr("rate")
                        End If

                        If Not { _
                                 "uPOUnitPrice", _
                                 "poXStk", _
                                 "dStatus", _
                                 "cost", _
                                 "price", _
                                 "rate" _
                               }.Any(Function(colKey) Not dr.Table.Columns.Contains(colKey)) Then
                            Dim poXStk As Double = dr("poXStk")
                            ' A zero conversion factor is treated as 1, so the price is not
                            ' zeroed and the later divisions never divide by zero.
                            If poXStk = 0 Then poXStk = 1
                            Dim poUnitPrice As Double
                            ' Received lines use cost when it is positive and fall back to
                            ' price otherwise; all other statuses use price.
                            If dr("dStatus") = IxviLor.Globals.gMIPODStatus.ReceivedCosted Then
                                If dr("cost") > 0 Then
                                    poUnitPrice = dr("cost") * poXStk
                                Else
                                    poUnitPrice = dr("price") * poXStk
                                End If
                            Else
                                poUnitPrice = dr("price") * poXStk
                            End If
                            ' Example: price 2.5, poXStk 12 and rate 1.1 give 2.5 × 12 × 1.1 =
                            ' 33.
                            dr("uPOUnitPrice") = poUnitPrice * dr("rate")
                        End If

                        If Not { _
                                 "uBalance", _
                                 "poXStk", _
                                 "ordered", _
                                 "received" _
                               }.Any(Function(colKey) Not dr.Table.Columns.Contains(colKey)) Then
                            Dim poXStk As Double = dr("poXStk")
                            If poXStk = 0 Then poXStk = 1
                            ' Example: ordered 120, received 48 and poXStk 12 give 10 − 4 = 6
                            ' open in purchase units.
                            Dim orderedInPOUM As Double = dr("ordered") / poXStk
                            Dim receivedInPOUM As Double = dr("received") / poXStk
                            dr("uBalance") = orderedInPOUM - receivedInPOUM
                        End If

                End Select
            Next
        End If

    End Sub

    Public Sub AddUnboundColumnData(ByRef src As MISourceComponent, ByVal tableName As String)

        Dim dt As DataTable = src.DS.Tables(tableName)
        ' The table is taken out of src.DS while its columns are added and its rows filled,
        ' then added back, so it ends up last in src.DS.Tables.
        src.DS.Tables.Remove(tableName)
        Me.AddUnboundColumnData(dt)
        src.DS.Tables.Add(dt)

    End Sub
End Class
