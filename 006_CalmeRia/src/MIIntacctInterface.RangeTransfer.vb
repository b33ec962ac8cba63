Imports System.Text
Imports System.Collections.Generic
Imports System.Linq
Imports IntacctAPI
Imports IxviLor.ClientGlobals

Partial Public Class MIIntacctInterface
    Inherits MIAccountingInterface

    ''' <summary>
    ''' Handler type for the ConnectionClosed event, which TransferRangeToSales raises once its Try
    ''' block ends.
    ''' </summary>
    Public Delegate Sub ConnectionClosedHander()

    Private Enum Tracking
        Serial
        Lot
        Bin
        None
    End Enum

    ''' <summary>
    ''' Listeners get a status message and a percentage; TransferRangeToSales sends a percentage of
    ''' 0 just before it commits.
    ''' </summary>
    Public Delegate Sub UpdateConnectionStatusHandler(ByVal message As String, ByVal percentComplete As Integer)

    ''' <summary>
    ''' Tells findMissingObjects which kind of object to look up; TransferRangeToSales uses JOBS to
    ''' decide whether the job must be created first.
    ''' </summary>
    Private Enum WrittenAsDimensions
        ITEMS
        JOBS
        SUPPLIERS
    End Enum

    ''' <summary>
    ''' Builds one inventory transaction from procTable and sends it to Intacct in a single batch,
    ''' with any job creation and warehouse cost updates placed ahead of it. Every problem is added
    ''' to errTable, which is returned. procTable is changed in place because each qty becomes its
    ''' absolute value.
    ''' </summary>
    Public Overrides Function TransferRangeToSales(ByRef procTable As DataTable, ByVal transDate As Date,
                                                   ByVal refId As String, ByVal reverse As Boolean,
                                                   ByRef accountingTxnIds As Hashtable) As DataTable
        ' If the transaction definitions are missing, nothing is sent and one error row is
        ' recorded instead.
        If Me.CheckICTransactionDefs Then
            ' When every qty is zero, the whole transfer is skipped, so neither ConnectionClosed
            ' nor any error is raised.
            If procTable.Rows.Cast(Of DataRow).Any(Function(row) row.Item("qty") <> 0D) Then

                Try
                    Dim updateWarehouseFlag = MIConfigManager.GetOptionXML("UpdateItemWarehouseOnSalesTransfer")
                    ' Warehouse updates are on only when the option text equals True.ToString,
                    ' which is "True". Any other value, including a missing one, turns them off.
                    Dim updateWarehouse = If(updateWarehouseFlag = True.ToString, True, False)
                    Dim updateWarehouseCosts As List(Of IntacctAPI.UpdateItem)

                    Dim createSalesTransaction As CreateICTransaction
                    Dim trxType As IntacctAPI.ICTransactionType

                    ' Direction is chosen before quantities lose their sign. For example,
                    ' quantities 5 and -2 with reverse False give Credit, and then become 5 and 2.
                    If reverse = False Then
                        If procTable.Rows.Cast(Of DataRow).Any(Function(r) r.Item("qty") < 0) Then
                            trxType = ICTransactionType.Credit
                        Else
                            trxType = ICTransactionType.Debit
                        End If
                    Else
                        trxType = ICTransactionType.Credit
                    End If

                    ' Runs after the direction is chosen, because the sign is no longer available
                    ' afterwards.
                    For Each r As DataRow In procTable.Rows
                        r.Item("qty") = Math.Abs(r.Item("qty"))
                    Next

                    createSalesTransaction = New CreateICTransaction(trxType, transDate)

                    ' Create the function to add a job if needed
                    Dim jobFunctionAdded As Boolean = False
                    Dim createJobFunction As IIntacctFunction = Nothing
                    Dim jobList As New List(Of String)
                    ' Select with no filter returns a copy of all rows in an array.
                    Dim transTable() As DataRow = procTable.Select()

                    '' we need the updated cost in order to update the costs table so go ahead and
                    updateWarehouseCosts = New List(Of UpdateItem)
                    ' Clears any earlier functions so that only those added below go into this
                    ' batch.
                    Service.Clear()
                    Service.BeginTransaction()

                    ' Fetches every sales item in one lookup instead of one lookup per row.
                    Dim salesItems As List(Of ExtendedItemInfo) = GetSalesItems(transTable.AsEnumerable.Select(Function(row) row.Item("sales").ToString).ToArray)

                    For Each row In transTable
                        ' Only the first row is checked for a job. jobFunctionAdded becomes True
                        ' after that row whether or not it has a jobId, so jobList holds at most
                        ' one entry.
                        If jobFunctionAdded = False Then
                            If Not IsDBNull(row.Item("jobId")) Then
                                jobList.Add(CStr(row.Item("jobId")))
                                createJobFunction = getCreateJobFunction(CStr(row.Item("jobId")), CStr(row.Item("jobName")))
                            End If
                            jobFunctionAdded = True
                        End If

                        Dim writeAs As String = CStr(row.Item("salesLoc"))

                        Dim effectiveCostPer As Decimal = Math.Abs(row.Item("cost"))


                        Dim tryAgain As Boolean = False
                        ' SingleOrDefault throws if two fetched items share an ID. The general
                        ' Catch below would record that.
                        Dim salesItem As Item = salesItems.SingleOrDefault(Function(ii) ii.ID = row.Item("sales").ToString)
                        ' A missing item adds an error row, and the loop goes on so that every
                        ' missing item is reported before the early return below.
                        If salesItem Is Nothing Then
                            Dim p(0) As String
                            p(0) = CStr(row("sales"))
                            Dim errString As String = IxviLor.ClientGlobals.MIUtils.MessageReplace(rmLocal, "IntacctItemNotFound2", p)

                            InsertErrRow(Me.errTable, 2, "", errString, 5000, "", "", True)
                        Else
                            ' For a standard-cost item where
                            ' SalesItemWarehouseEffectiveStandardCost returns -1 for the row's
                            ' salesLoc, a cost update using this row's absolute cost is queued.
                            If updateWarehouse AndAlso salesItem.CostMethod = Item.CostMethods.Standard AndAlso SalesItemWarehouseEffectiveStandardCost(salesItem, writeAs) = -1 Then
                                updateWarehouseCosts.Add(GetUpdateWarehouseCostFunction(salesItem, writeAs, effectiveCostPer))

                                tryAgain = True
                            End If

                            If updateWarehouse OrElse tryAgain = False Then
                                ' The quantity and cost are both absolute here. A DBNull jobId is
                                ' passed as an empty string.
                                AddSalesItemToIntacctTransaction(createSalesTransaction, salesItem, Math.Abs(row.Item("qty")), effectiveCostPer, If(IsDBNull(row.Item("jobId")), "", row.Item("jobId")), writeAs, Nothing)
                            End If
                        End If
                    Next

                    ' Any row in errTable stops the commit, including rows that were there before
                    ' this call. ConnectionClosed is still raised by Finally.
                    If errTable.Rows.Count > 0 Then
                        Return errTable
                    ElseIf Not Me.HasErrors Then


                        'If no errors then commit the transaction

                        If createSalesTransaction.Items.Count > 0 Then
                            ' check each job to make sure that we don't need to create it first
                            jobList = findMissingObjects(jobList, WrittenAsDimensions.JOBS)
                            ' new create the object if needed
                            If jobList.Count > 0 Then
                                ' The job function is added only when findMissingObjects still
                                ' reports the job as missing.
                                Me.Service.AddFunction(createJobFunction)
                            End If

                            If updateWarehouse Then

                                For Each uwc As UpdateItem In updateWarehouseCosts
                                    Service.AddFunction(uwc)
                                Next
                            End If
                            ' Functions are added in this order: job, then warehouse costs, then
                            ' the transaction. The objects the transaction refers to are therefore
                            ' ahead of it in the batch.
                            Service.AddFunction(createSalesTransaction)

                            Service.EndTransaction()

                            RaiseEvent ConnectionStatusChange(rmLocal.GetString("transferItemsToSales"), 0)
                            ' Commits the whole batch. Each function's result is then read back
                            ' from this one response.
                            Dim response As APITransactionResponse = TryServiceCommit(0) '<-- try to commit the transaction


                            If createJobFunction IsNot Nothing Then
                                ' The job result is looked up whenever a job function was built,
                                ' even when it was not added because the job already existed.
                                Dim jobResponse = CType(Service.GetResult(Of CreateObjectResponse)(response, createJobFunction), CreateObjectResponse)

                                If jobResponse.HasError Then
                                    logErrors(IxviLor.ClientGlobals.MIUtils.MessageReplace(rmLocal, "createIntacctObjectError", {"job"}), jobResponse.Errors)
                                End If
                            End If

                            If updateWarehouse Then
                                For Each uwc As IIntacctFunction In updateWarehouseCosts

                                    Dim warehouseResponse = CType(Service.GetResult(Of CreateObjectResponse)(response, uwc), CreateObjectResponse)
                                    If warehouseResponse.HasError Then
                                        logErrors(IxviLor.ClientGlobals.MIUtils.MessageReplace(rmLocal, "updateIntacctObjectError", {"inventory item"}), warehouseResponse.Errors)
                                    End If
                                Next
                            End If

                            ' Errors from the transaction itself are logged on their own. Job or
                            ' cost errors do not stop this check.
                            Dim transResponse = CType(Service.GetResult(Of CreateObjectResponse)(response, createSalesTransaction), CreateObjectResponse)
                            If transResponse.HasError Then
                                logErrors(rmLocal.GetString("errorTransferToSalesUnexpected"), transResponse.Errors)
                            End If


                        End If
                    End If
                Catch ex As IntacctResponseException
                    ' Intacct errors in the response are logged through logErrors. Any other
                    ' exception below is recorded with its message.
                    logErrors(rmLocal.GetString("errorTransferToSalesUnexpected"), ex.Errors)
                Catch ex As Exception
                    InsertErrRow(Me.errTable, 0, "", rmLocal.GetString("errorTransferToSalesUnexpected"), 0, ex.Message, "", False)
                Finally
                    ' Runs on every path once the Try starts, including the early Return above.
                    RaiseEvent ConnectionClosed()
                End Try
            End If
        Else
            InsertErrRow(Me.errTable, 0, "", rmLocal.GetString("errorMissingIxviLorDefs"), 0, "", "", False)
        End If

        Return errTable
    End Function

    ''' <summary>
    ''' True when the service has a non-empty LocationID.
    ''' </summary>
    Private Function IsMultiEntity() As Boolean
        Return Not String.IsNullOrEmpty(Service.LocationID)
    End Function
End Class
