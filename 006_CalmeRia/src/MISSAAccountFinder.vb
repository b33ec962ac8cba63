Imports CalmeRia.MIAccountingAccountFinder
Imports IxviLor
Imports IxviLor.ClientGlobals
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinGrid.UltraGridRow
Imports System
Imports System.Resources
Imports System.Reflection


Public Class MISSAAccountFinder
    Inherits MIAccountingAccountFinder

#Region "Constructors"
    ''' <summary>
    ''' Uses mode 0 for the base form. Both constructors build the resource manager from the
    ''' assembly name, ".SSARes" and the upper-cased three-letter culture language code, such as
    ''' ENG.
    ''' </summary>
    Public Sub New()
        MyBase.New(0)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim ourAssembly As [Assembly] = Me.GetType.Assembly
        Dim localResource As String = System.Windows.Forms.Application.CurrentCulture.ThreeLetterISOLanguageName.ToUpper
        rmLocal = New System.Resources.ResourceManager(ourAssembly.GetName.Name & ".SSARes" & localResource, ourAssembly)
    End Sub

    Public Sub New(ByVal mode As Integer)
        MyBase.New(mode)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim ourAssembly As [Assembly] = Me.GetType.Assembly
        Dim localResource As String = System.Windows.Forms.Application.CurrentCulture.ThreeLetterISOLanguageName.ToUpper
        rmLocal = New System.Resources.ResourceManager(ourAssembly.GetName.Name & ".SSARes" & localResource, ourAssembly)

    End Sub

#End Region
    ''' <summary>
    ''' Fills the grid's table from the package's account records, and closes the form without
    ''' reading anything if logon fails. Only rows whose cFunc is G, R or L are copied. Name and
    ''' FullName both take sName, AcctNum and Type come from the interface's lookups on lId, and
    ''' Active is the inverse of binactive. No rows are added when CheckForErrors reports True, but
    ''' the session is still logged off.
    ''' </summary>
    Protected Overrides Sub UpdateAccounts()

        If Not acctXfc.LogOn Then
            Me.Close()
            Return
        End If
        Dim mySSATransfer As LorsaNix
        ' The assignment needs acctXfc to hold an LorsaNix; any other object raises an
        ' invalid-cast error.
        mySSATransfer = acctXfc
        Dim row As DataRow
        mySSATransfer.ReadAllRecords("tAccount", True)
        If Not IxviLor.ClientGlobals.MIShowErrors.CheckForErrors(mySSATransfer.errTable, Me.Text) Then


            For Each row In mySSATransfer.dataDS.Tables("tAccount").Rows
                If row.Item("cFunc") = "G" OrElse row.Item("cFunc") = "R" OrElse row.Item("cFunc") = "L" Then
                    Dim CurrentRow As DataRow
                    CurrentRow = table.NewRow
                    CurrentRow("Name") = row.Item("sName")
                    CurrentRow("FullName") = CurrentRow.Item("Name")
                    CurrentRow("AcctNum") = mySSATransfer.GetSBMAccountId(CInt(row.Item("lId")))
                    CurrentRow("Type") = mySSATransfer.GetAccountTypeDisplayName(CInt(row.Item("lId")), CChar(row.Item("cFunc")), CInt(row.Item("nAcctClass")))
                    CurrentRow("Active") = Not row.Item("binactive")
                    table.Rows.Add(CurrentRow)

                End If
            Next
        End If
        acctXfc.LogOff(False)
    End Sub


    ''' <summary>
    ''' Always opens the base account-finder topic and marks the event handled so it goes no
    ''' further.
    ''' </summary>
    Private Sub MISSAAccountFinder_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        Help.ShowHelp(Me, HelpIndex.HelpFileName, HelpNavigator.TopicId, HelpIndex.MISSAccountFinder_base)
        hlpevent.Handled = True
    End Sub

End Class
