Imports IxviLor.Globals
Imports Xunit

''' <summary>
''' 018 tells these names apart in Select Case and rollback checks, so the names that 018 reads
''' must keep values distinct where its branches differ.
''' </summary>
Public Class EnumNamesTests

    <Fact>
    Public Sub NamesThat018BranchesOnKeepDistinctValues()
        ' A run held open across the accounting post: open, commit and rollback steps.
        Assert.Equal(3, {gMIXCHKDBMode.ProcessDT, gMIXCHKDBMode.FinalizeDatabaseTXN, gMIXCHKDBMode.AbortDatabaseTXN}.Distinct().Count())
        Assert.Equal(gMIXCHKDBMode.ProcessDT, gMIXCHKDBMode.gMIXCHKDBModeAwait)
        ' Serial/lot history: each new type turns into its remove partner on a negative quantity.
        Dim pairs = {({gSLTransTypes.kRcptNewCount, gSLTransTypes.kRcptRmvCount}), ({gSLTransTypes.kRcptNewReceipt, gSLTransTypes.kRcptRmvReceipt}),
                     ({gSLTransTypes.kTktNewProduced, gSLTransTypes.kTktRmvProduced}), ({gSLTransTypes.kTktNewCount, gSLTransTypes.kTktRmvCount}),
                     ({gSLTransTypes.kTktNewReceipt, gSLTransTypes.kTktRmvReceipt})}
        Dim kept = {gSLTransTypes.kRcptNewConsume, gSLTransTypes.kRcptExistConsume, gSLTransTypes.kRcptNewIssue, gSLTransTypes.kRcptExistIssue,
                    gSLTransTypes.kTktNewConsume, gSLTransTypes.kTktExistConsume, gSLTransTypes.kTktNewIssue, gSLTransTypes.kTktExistIssue}
        Dim all = pairs.SelectMany(Function(p) p).Concat(kept).ToArray()
        Assert.Equal(all.Length, all.Distinct().Count())
        Assert.All(pairs, Sub(p) Assert.Equal(32, Math.Abs(p(0) - p(1))))
        ' Work-order checks: the three completions and the two allocations post different types.
        Assert.Equal(5, {gTransTypes.kiWOAssyCompleteFromWIP, gTransTypes.kiWOAssyCompleteFromRsrv, gTransTypes.kiWOAssyCompleteFromStock,
                         gTransTypes.kiSHOPWorkOrderAllocate, gTransTypes.kiSHOPWorkOrderAllocateReserveComponentsToWIP}.Distinct().Count())
    End Sub

End Class
