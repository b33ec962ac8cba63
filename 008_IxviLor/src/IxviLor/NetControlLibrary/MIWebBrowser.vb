Imports IxviLor.Client

Namespace IxviLor.NetControlLibrary
Public Class MIWebBrowser
    ''' <summary>
    ''' The top pane always navigates to topWebURL. If no bottom URL is given, the splitter is
    ''' collapsed and disabled, so only the top page shows and the user cannot reopen the bottom
    ''' pane.
    ''' </summary>
    Public Sub New(ByVal titleText As String,
                   ByVal topWebURL As String,
                   Optional ByVal bottomWebURL As String = Nothing)

        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        Me.Text = titleText
        Me.WebBrowserCtl1.NavigateTop(topWebURL, True)

        If bottomWebURL IsNot Nothing Then
            Me.WebBrowserCtl1.NavigateBottom(bottomWebURL)
        Else
            Me.WebBrowserCtl1.UltraSplitter1.Collapsed = True
            Me.WebBrowserCtl1.UltraSplitter1.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' F1 opens this window's topic in the application help file. Setting Handled stops the request
    ''' from passing on to parent controls.
    ''' </summary>
    Private Sub MIWebBrowser_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        System.Windows.Forms.Help.ShowHelp(Me,
                                           ClientGlobals.HelpIndex.HelpFileName,
                                           System.Windows.Forms.HelpNavigator.TopicId,
                                           ClientGlobals.HelpIndex.MIWebBrowser_base)
        hlpevent.Handled = True
    End Sub

    ''' <summary>
    ''' The form joins ManagedForms on load, and Dispose removes it, so the list holds the form only
    ''' while it exists.
    ''' </summary>
    Private Sub MIWebBrowser_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ClientGlobals.ContextManager.ManagedForms.Add(Me)
    End Sub
End Class
End Namespace
