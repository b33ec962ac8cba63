Imports IxviLor.ClientGlobals
Public Class MIConnectStatus
    Inherits System.Windows.Forms.Form
    Dim interfaceName As String
    Dim assem As System.Reflection.Assembly = Me.GetType().Assembly
    Dim sLang As String = Application.CurrentCulture.ThreeLetterISOLanguageName.ToUpper()
    ''' <summary>
    ''' The resource base name joins the assembly name, ".Res" and the upper-cased three-letter
    ''' culture language, so an assembly named X running under English looks up "X.ResENG".
    ''' </summary>
    Dim rmCommon As System.Resources.ResourceManager = New System.Resources.ResourceManager(assem.GetName().Name & ".Res" & sLang, assem)

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        pbPercents.Hide()
        Me.StartPosition = FormStartPosition.CenterScreen
    End Sub

    Public Sub New(ByVal interfaceDisplayName As String)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        interfaceName = interfaceDisplayName
        Dim a As String() = New String() {interfaceName}
        ' Both the title and the label use the display name as the replacement argument, which
        ' overrides the designer's default texts.
        Me.Text = MIUtils.MessageReplace(rmCommon, "MIConnectStatus.title", a)
        Me.Label1.Text = MIUtils.MessageReplace(rmCommon, "MIConnectStatus.defaultStatusText", a)
        pbPercents.Hide()
        Me.StartPosition = FormStartPosition.CenterScreen
    End Sub

    Private Sub MIConnectStatus_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The wait cursor is set on load and is never restored here.
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
    End Sub

    Public Sub UpdateStatus(ByVal text As String, Optional ByVal percentComplete As Integer = 0)
        MIUtils.ResetTimeoutTimer(Nothing)
        MIUtils.ResetAccountingIntegrationInactivityTimer()
        Label1.Text = text
        ' Values outside the bar's range (0 to 100 by default) make the ProgressBar throw.
        pbPercents.Value = percentComplete
        ' Once shown, the bar stays visible; zero never hides it again.
        If pbPercents.Value > 0 Then pbPercents.Show()
        ' Pending messages are pumped so the new text repaints while the caller keeps the UI
        ' thread busy.
        Application.DoEvents()
    End Sub
End Class
