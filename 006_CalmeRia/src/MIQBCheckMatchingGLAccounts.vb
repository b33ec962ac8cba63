Imports System.Resources
Imports IxviLor.ClientGlobals
Imports IxviLor.ClientGlobals.MIAccountingGlobals
Imports MISourceComponent.MIMsgBox
Imports MIUIBase.IxviLor.UIBase
Imports IxviLor.ClientGlobals.MIUtils

''' <summary>
''' QuickBooks variant of the matching-accounts check: every constructor forwards its arguments
''' to MICheckMatchingGLAccounts unchanged, then runs the designer setup and points rmLocal at
''' the QBRes resources for the user's language.
''' </summary>
Public Class MIQBCheckMatchingGLAccounts

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        'Set the resource file for the base form to the one in this project
        Dim appAss As System.Reflection.Assembly = Me.GetType().Assembly
        Dim lang As String = System.Windows.Forms.Application.CurrentCulture.ThreeLetterISOLanguageName.ToUpper
        rmLocal = New ResourceManager(String.Concat(appAss.GetName.Name, ".", "QBRes" & lang), appAss)

    End Sub

    ''' <summary>
    ''' The DataSet and the optional interface are passed ByRef straight through to the base;
    ''' useXFC is Nothing when the caller omits it.
    ''' </summary>
    Public Sub New(ByRef subledgerDS As DataSet, Optional ByRef useXFC As MIAccountingInterface = Nothing)
        MyBase.New(subledgerDS, useXFC)

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        'Set the resource file for the base form to the one in this project
        Dim appAss As System.Reflection.Assembly = Me.GetType().Assembly
        Dim lang As String = System.Windows.Forms.Application.CurrentCulture.ThreeLetterISOLanguageName.ToUpper
        rmLocal = New ResourceManager(String.Concat(appAss.GetName.Name, ".", "QBRes" & lang), appAss)
    End Sub

    ''' <summary>
    ''' Same chain as the DataSet constructor, but the base receives a single DataTable.
    ''' </summary>
    Public Sub New(ByRef procTbl As DataTable, Optional ByRef useXFC As MIAccountingInterface = Nothing)
        MyBase.New(procTbl, useXFC)

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        'Set the resource file for the base form to the one in this project
        Dim appAss As System.Reflection.Assembly = Me.GetType().Assembly
        Dim lang As String = System.Windows.Forms.Application.CurrentCulture.ThreeLetterISOLanguageName.ToUpper
        rmLocal = New ResourceManager(String.Concat(appAss.GetName.Name, ".", "QBRes" & lang), appAss)
    End Sub

    'Value-linking constructor
    Public Sub New(ByVal acctId As String, ByVal acctName As String, Optional ByRef useXFC As MIAccountingInterface = Nothing)
        ' Account id and name go to the base as given; this class adds no handling of its own.
        MyBase.New(acctId, acctName, useXFC)

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        'Set the resource file for the base form to the one in this project
        Dim appAss As System.Reflection.Assembly = Me.GetType().Assembly
        Dim lang As String = System.Windows.Forms.Application.CurrentCulture.ThreeLetterISOLanguageName.ToUpper
        ' As in every constructor, rmLocal is set last, after the base constructor has already
        ' run.
        rmLocal = New ResourceManager(String.Concat(appAss.GetName.Name, ".", "QBRes" & lang), appAss)
    End Sub

    ''' <summary>
    ''' Load runs after construction, so the product name is appended to whatever caption the
    ''' create button holds by then.
    ''' </summary>
    Private Sub MIQBCheckMatchingGLAccounts_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' set correct button captions - it is more convenient than looking for credit card/purchase type
        Me.btnCreateInAccounting.Text &= "QuickBooks"
    End Sub

    Private Sub MIQBCheckMatchingGLAccounts_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested

        ' Shows the matching-accounts topic by topic ID and marks the event handled so it goes
        ' no further.
        Help.ShowHelp(Me, HelpIndex.HelpFileName, HelpNavigator.TopicId, HelpIndex.MIQBCheckMatchingAccounts_base)
        hlpevent.Handled = True

    End Sub

End Class
