' Checks the reads that merge a server reply into the component's DS, against a local HttpListener
' that answers queued DataSets in the order given. Serve and ReplyWith build the server and its
' replies; NewComponent, UnusedUrl and Answer belong to the other part of this partial class. One
' test expects merged rows to arrive unchanged. The other expects three reads whose merge fails to
' leave the old row in place, constraints on and binding resumed.
Imports System.Net
Imports System.Windows.Forms
Imports IxviLor.Client.MISourceComponent
Imports Xunit

''' <summary>Reads that merge the server's answer into the bound DS.</summary>
Partial Public Class MISourceComponentTests

    ''' <summary>Starts a server that answers one call per reply, in order.</summary>
    Private Shared Function Serve(ByVal url As String, ByVal ParamArray replies() As DataSet) As HttpListener
        Dim listener As New HttpListener()
        listener.Prefixes.Add(url)
        listener.Start()
        ' Replies are answered on a background task, one per incoming call; GetContext blocks
        ' until the next call arrives, so the nth request the test makes gets the nth DataSet.
        Task.Run(Sub()
                     For Each reply As DataSet In replies
                         Answer(listener.GetContext(), reply)
                     Next
                 End Sub)
        ' The caller owns the listener and disposes it in its Using block.
        Return listener
    End Function

    ''' <summary>A reply with an MIITEM row and the named tables, in the order given.</summary>
    Private Shared Function ReplyWith(ByVal ParamArray tables() As String) As DataSet
        Dim result As New DataSet()
        For Each name As String In tables
            ' Every table gets only the string column itemId; the names must include MIITEM, or
            ' the row add below finds no table.
            result.Tables.Add(name).Columns.Add("itemId", GetType(String))
        Next
        ' The row is added once all tables exist, so MIITEM holds it wherever that name comes in
        ' the list.
        result.Tables("MIITEM").Rows.Add("WIDGET-3")
        Return result
    End Function

    <Fact>
    Public Sub ResetTableBringsRowsInUnchanged()
        Dim url As String = UnusedUrl()
        Using listener As HttpListener = Serve(url, ReplyWith("MIITEM"))
            Dim component As MISourceComponent = NewComponent(url)
            ' The designer DS gives the component an MIITEM table to merge into before any read.
            component.CreateDesignerDS()

            component.ResetTable("MIITEM")

            Assert.Equal("WIDGET-3", component.DS.Tables("MIITEM").Rows(0)("itemId"))
            ' No pending changes: the merged row counts as unchanged, not as added.
            Assert.False(component.DS.HasChanges())
        End Using
    End Sub

    ''' <summary>Each reply holds a table that DS lacks, so the merge fails.</summary>
    <Fact>
    Public Sub FailedMergeTurnsConstraintsAndBindingBackOn()
        Dim url As String = UnusedUrl()
        ' Three replies for the three reads below, answered in that order; MIITEM and MIOTHER swap
        ' places, so the failure does not hang on where the unknown table sits.
        Using listener As HttpListener = Serve(url, ReplyWith("MIITEM", "MIOTHER"), ReplyWith("MIOTHER", "MIITEM"), ReplyWith("MIOTHER", "MIITEM")),
              form As New Form()
            Dim component As MISourceComponent = NewComponent(url)
            component.CreateDesignerDS()
            ' OLD-1 is the row that each failed merge must leave in place.
            component.DS.Tables("MIITEM").Rows.Add("OLD-1")
            component.parentForm = form
            ' Asking the form's BindingContext for the component's MIITEM list creates the binding
            ' manager whose suspended state is checked after each read; parentForm ties the
            ' component to that form.
            Dim binding As BindingManagerBase = form.BindingContext(component, "MIITEM")

            component.ReadOne("MIITEM", {"OLD-1"})
            Assert.Equal("OLD-1", component.DS.Tables("MIITEM").Rows(0)("itemId"))
            Assert.True(component.DS.EnforceConstraints)
            Assert.False(binding.IsBindingSuspended)

            component.GetFirst("MIITEM")
            Assert.True(component.DS.EnforceConstraints)
            Assert.False(binding.IsBindingSuspended)

            component.FindByRecSearch("MIITEM", "")
            Assert.True(component.DS.EnforceConstraints)
            Assert.False(binding.IsBindingSuspended)
        End Using
    End Sub

End Class
