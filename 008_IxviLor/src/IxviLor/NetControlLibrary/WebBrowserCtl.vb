' A user control that shows pages in two stacked browser panes, split by a splitter, with an error
' panel hidden over them. Pages meant for the top pane go through NavigateTop. EXT URLs go to a
' browser control created by reflection from MMNewUIControls.dll, but only when the .NET Framework
' is 4.6.2 or later and both licence checks pass. All other URLs go to WebBrowser1. When a page
' finishes loading, the DocumentCompleted handlers strip some elements and hook link clicks so
' links open outside the control. The bCancel flag passes a cancel request from a link click
' handler to the next bottom-pane Navigating event.
Imports System.ComponentModel
Imports System.Reflection
Imports System.Security.Permissions
Imports System.Web
Imports Infragistics.Win
Imports Microsoft.Win32
Imports IxviLor.ClientGlobals
Imports IxviLor.NetControlLibrary

Namespace IxviLor.NetControlLibrary
Public Class WebBrowserCtl
    ''' <summary>
    ''' Set in the constructor when the framework version is 4.6.2 or later. It decides which path
    ''' NavigateTop and StopNavigationTop take.
    ''' </summary>
    Private _usingNewUIControls As Boolean = False
    ''' <summary>
    ''' Created on first use by navigateTopGeckoFX and added to TopPanel under the name "GeckoFX",
    ''' which the reflective lookups depend on. It is disposed when NavigateTop takes the
    ''' WebBrowser1 path.
    ''' </summary>
    Private _fireFoxBrowserCtrl As Control = Nothing
    ''' <summary>
    ''' True when the session's server URL is not "[LOCAL]". NavigateTop then also accepts URLs that
    ''' start with _serverBaseURL, even when they are not existing files.
    ''' </summary>
    Private _isInMultiUserMode As Boolean = False
    ''' <summary>
    ''' Prefix used by the multi-user URL check and for the fallback logo in
    ''' centerImageInTopBrowser.
    ''' </summary>
    Private _serverBaseURL As String = ""

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' The error panel stays hidden until Window_Error shows it, and UltraButton1 hides it
        ' again.
        UltraPanel1.Hide()

        ' If Options is Nothing, IC_URL becomes Nothing and is treated the same as a blank
        ' setting.
        Dim IC_URL = MIConfigManager.Options?.Item("infoCenterURL")
        If String.IsNullOrWhiteSpace(IC_URL) Then
            IC_URL = "default_infocenter.htm"
        End If

        '//move 11000 key creation from browser into IXVILOR.exe
        'first time they use infocenter, supress WebBrowser's JS errors
        If IC_URL <> "default_infocenter.htm" Then
            ' Only runs when a non-default info center URL is configured and emulation is not yet
            ' set. The user sees an information message if setting it succeeds and a warning if it
            ' fails.
            If Not WebBrowserEmulator.IsBrowserEmulationSet() Then
                If (WebBrowserEmulator.SetBrowserEmulationVersion()) Then
                    MessageBox.Show(ResENG.IxviLorWebBrowserSuccessRestart, ResENG.IxviLorManufacturing, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    MessageBox.Show(ResENG.IxviLorWebbrowserKey, ResENG.IxviLorManufacturing, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If
            End If
        End If

        '//GeckoFX browser works only on .NET Framework 4.6.2 or above
        '//If machine's framework is less than 4.6.2, use the existing controls for displaying the data 
        '//If machine's framework is 4.6.2 or above, use the GeckoFX controls i.e the new UI controls for displaying the data
        Dim netFrameWorkVersion As Version = MIUtils.GetNETFrameworkVersion()
        ' At design time the session and server calls below are skipped, so the designer can host
        ' the control.
        Dim isDesignTime As Boolean = LicenseManager.UsageMode = LicenseUsageMode.Designtime
        ' Example: 4.7.2 >= 4.6.2 gives True; 4.6.1 leaves the flag False, so every page stays in
        ' WebBrowser1.
        If (netFrameWorkVersion >= New Version("4.6.2")) Then
            _usingNewUIControls = True
        End If

        If Not isDesignTime Then

            If MISession.getCurrentSession().serverURL <> "[LOCAL]" Then
                _isInMultiUserMode = True
            End If
            _serverBaseURL = MIUtils.GetServerBasePath()

            ' Both panes start on an empty page before any caller navigates them.
            Me.WebBrowser1.Navigate("about:blank")
            Me.WebBrowser2.Navigate("about:blank")
        End If
    End Sub

    ''' <summary>
    ''' Attached in WebBrowser1_DocumentCompleted. It marks the script error handled and shows the
    ''' panel. The text defaults to the key-cannot-be-written message and changes to the
    ''' unknown-error message only if the registry value for "IxviLor.SBM.exe" already reads
    ''' "11000". Any failure reading the registry keeps the default text.
    ''' </summary>
    Private Sub Window_Error(ByVal sender As Object, ByVal e As HtmlElementErrorEventArgs)
        ' Ignore the error and suppress the error dialog box.
        e.Handled = True
        _errorLabel.Text = ResENG.IxviLorWebBrowserKeyCannotBeWritten

        Try
            ' Opened read-only; the value is only read here.
            Dim key As RegistryKey = Global.My.Computer.Registry.CurrentUser.OpenSubKey("Software\Microsoft\Internet Explorer\Main\FeatureControl\FEATURE_BROWSER_EMULATION", False)
            If Not IsNothing(key) Then
                Dim Value As Object = key.GetValue("IxviLor.SBM.exe")
                If Not IsNothing(Value) AndAlso Value.ToString() = "11000" Then
                    _errorLabel.Text = ResENG.IxviLorWebBrowserUnknownError
                End If
            End If
        Catch ex As Exception
            ' Unable to read registry key.
        End Try

        UltraPanel1.Show()
    End Sub


    Public Sub NavigateTop(url As String, Optional forceRenavigation As Boolean = False)
        Try
            GC.Collect()

            ' EXT URLs are handed over only when both licence checks pass. If either fails, the
            ' call does nothing for that URL.
            If _usingNewUIControls AndAlso MIUtils.IsAnEXTURL(url) Then
                '//If the listcontrol type is EXT, then only have GeckoFX support
                '//so, we allow only EXT Pages to be launched in GeckoFX browser
                '//This is one time effort to disable Fiddler!!
                If MIPermissions.CheckLicense(sLicenseKey:=gLicenseKeys.AnyFiddler) Then
                    If MIPermissions.CheckLicense(sLicenseKey:=gLicenseKeys.IC_EXTInfoCenter) Then
                        ' WebBrowser1 is hidden and blanked so its old page does not remain behind
                        ' the new control.
                        WebBrowser1.Visible = False
                        WebBrowser1.Navigate("about:blank")

                        Dim uri As Uri = New Uri(url)
                        ' Set replaces any value already in the query instead of adding a second
                        ' one, so the session values always win.
                        Dim queryParams As System.Collections.Specialized.NameValueCollection = HttpUtility.ParseQueryString(uri.Query)
                        Dim ixvilor As MISession = MISession.getCurrentSession
                        queryParams.Set("userID", ixvilor.sUserId)
                        queryParams.Set("company", ixvilor.sOrgId)
                        queryParams.Set("password", ixvilor.sUserPwd)

                        Dim dashboardParam As String = queryParams("dashboardAlertID")
                        ' The "[All]" value is added only when the caller gave no dashboardAlertID
                        ' and the default EXT page is Home.
                        If (dashboardParam Is Nothing AndAlso MIConfigManager.GetDefaultInfoCenterEXTPage = gDefaultInfoCenterEXTPage.Home) Then
                            queryParams.Set("dashboardAlertID", "[All]")
                        End If

                        url = String.Format("{0}?{1}", uri.GetLeftPart(UriPartial.Path), queryParams.ToString())
                        navigateTopGeckoFX(url, forceRenavigation)
                    End If
                End If
            Else
                WebBrowser1.Visible = True
                WebBrowser1.BringToFront()

                ' Skips reloading a page that is already shown unless forceRenavigation is set.
                ' When no page is loaded, Url?. yields Nothing, which differs from url, so it
                ' navigates.
                If forceRenavigation OrElse Not WebBrowser1.Url?.ToString() = url Then
                    ' Only existing local files, or server URLs in multi-user mode, are loaded;
                    ' any other URL is ignored.
                    If IO.File.Exists(url) OrElse (_isInMultiUserMode AndAlso url.StartsWith(_serverBaseURL)) Then
                        If MIUtils.IsImageFile(url) Then
                            centerImageInTopBrowser(url)
                        Else
                            WebBrowser1.Navigate(url)
                        End If
                    End If
                End If

                ' The reflection control is released so the next EXT navigation builds a new one.
                If _fireFoxBrowserCtrl IsNot Nothing AndAlso _usingNewUIControls Then
                    _fireFoxBrowserCtrl.Dispose()
                    _fireFoxBrowserCtrl = Nothing
                    TopPanel.Controls.Remove(_fireFoxBrowserCtrl)
                End If
            End If

            GC.Collect()
        Catch ex As Exception

        End Try
    End Sub

    Public Sub StopNavigationTop()
        If _usingNewUIControls Then
            If _fireFoxBrowserCtrl IsNot Nothing Then
                ' Finds the control by the "GeckoFX" name and calls StopNavigation with no
                ' arguments. If the control was never created, nothing is stopped, and
                ' WebBrowser1.Stop is not called either.
                Dim method As MethodInfo = TopPanel.Controls("GeckoFX").GetType().GetMethod("StopNavigation")

                If Not IsNothing(method) Then
                    method.Invoke(TopPanel.Controls("GeckoFX"), New Object() {})
                End If
            End If
        Else
            WebBrowser1.Stop()
        End If
    End Sub

    ''' <summary>
    ''' Centres the image with the line-height trick. If the image fails to load, onerror switches
    ''' to misyslogo.png under the server base; clearing onerror first stops a missing logo from
    ''' looping.
    ''' </summary>
    Private Sub centerImageInTopBrowser(imagefilePath As String)
        navigateTopToString(
            $"<!DOCTYPE html>
            <html>
            <style>
            .content{{
                text-align: center; 
                height: 100vh; 
                line-height: 100vh; 
            }}
            .inner-content {{
                display: inline-block;
                vertical-align: middle;
                line-height: normal;      
            }}            
            </style>
            <body>
                <div class=""content"">
                    <div class=""inner-content"">
                        <img src=""{imagefilePath}"" onerror=""this.onerror=null;this.src='{_serverBaseURL}{"misyslogo.png"}';"" />
                    </div>
                </div>
            </body>
            </html>")
    End Sub

    ''' <summary>
    ''' Resets the pane to blank and empties the current document before assigning the new HTML.
    ''' </summary>
    Private Sub navigateTopToString(htmlString As String)
        WebBrowser1.Navigate("about:blank")
        WebBrowser1.Document.Write(String.Empty)
        WebBrowser1.DocumentText = htmlString
    End Sub

    Private Sub navigateTopGeckoFX(url As String, Optional forceRenavigation As Boolean = False)
        If _fireFoxBrowserCtrl Is Nothing Then
            ' The control type is resolved by name at run time, so this code holds no compile-time
            ' reference to it.
            Dim ass As Assembly = Assembly.LoadFrom("MMNewUIControls.dll")

            Dim ctrlT As Type = ass.GetType("MMNewUIControls.MMFireFoxBrowserCtrl")

            _fireFoxBrowserCtrl = Activator.CreateInstance(ctrlT)
            _fireFoxBrowserCtrl.Dock = DockStyle.Fill
            _fireFoxBrowserCtrl.Name = "GeckoFX"

            TopPanel.Controls.Add(_fireFoxBrowserCtrl)
        End If

        _fireFoxBrowserCtrl.Visible = True
        _fireFoxBrowserCtrl.BringToFront()

        ' Looks up the Navigate(String, Boolean) overload; if the loaded type lacks it, the call
        ' is skipped.
        Dim method As MethodInfo = TopPanel.Controls("GeckoFX").GetType().GetMethod("Navigate", New Type() {GetType(String), GetType(Boolean)})
        If Not IsNothing(method) Then
            method.Invoke(TopPanel.Controls("GeckoFX"), New Object() {url, forceRenavigation})
        End If
    End Sub

    ''' <summary>
    ''' Errors are swallowed here as well.
    ''' </summary>
    Public Sub NavigateBottom(url As String)
        Try
            Me.WebBrowser2.Navigate(url)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub WebBrowser2_DocumentCompleted(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs) Handles WebBrowser2.DocumentCompleted

        ' Comparing e.Url with the browser's Url limits this to the top-level document, not
        ' frames, so handlers are attached once per page.
        If e.Url = CType(sender, System.Windows.Forms.WebBrowser).Url Then
            For Each itm As System.Windows.Forms.HtmlElement In Me.WebBrowser2.Document.Links
                ' A click sets bCancel and opens the href through MIUtils.OpenUrl;
                ' WebBrowser2_Navigating then cancels the in-pane navigation.
                itm.AttachEventHandler("onclick", AddressOf LinkClicked)
            Next
        End If
    End Sub
    Private Sub WebBrowser1_DocumentCompleted(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs) Handles WebBrowser1.DocumentCompleted
        ' Runs on every DocumentCompleted, including frames. It removes iframe, object, media,
        ' source and script elements, and elements with id "ads" or "ad", by clearing their
        ' OuterHtml.
        Dim elements = WebBrowser1.Document.All
        For Each element As HtmlElement In elements
            If {"IFRAME", "OBJECT", "video", "audio", "embed", "source", "script"}.Contains(element.TagName, StringComparer.InvariantCultureIgnoreCase) OrElse
                    (element.Id IsNot Nothing AndAlso {"ads", "ad"}.Contains(element.Id, StringComparer.InvariantCultureIgnoreCase)) Then
                element.OuterHtml = ""
            End If
        Next


        If e.Url = CType(sender, System.Windows.Forms.WebBrowser).Url Then
            AddHandler WebBrowser1.Document.Window.Error,
                AddressOf Window_Error

            For Each elm As System.Windows.Forms.HtmlElement In Me.WebBrowser1.Document.Links
                ' Only anchors whose markup contains "_blank", such as target="_blank", get the
                ' handler; other links still navigate inside the pane.
                If elm.TagName = "A" AndAlso elm.OuterHtml.Contains("_blank") Then
                    elm.AttachEventHandler("onclick", AddressOf LinkClickedUpper)
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' A one-shot flag set by the click handlers. WebBrowser2_Navigating clears it after cancelling
    ''' one navigation, and the NewWindow handlers also clear it.
    ''' </summary>
    Private bCancel As Boolean = False
    Private Sub LinkClickedUpper(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.bCancel = True
        ' The href is read from the document's active element, not from sender.
        MIUtils.OpenUrl(Me.WebBrowser1.Document.ActiveElement.GetAttribute("href"))
    End Sub
    Private Sub LinkClicked(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.bCancel = True
        MIUtils.OpenUrl(Me.WebBrowser2.Document.ActiveElement.GetAttribute("href"))
    End Sub

    Private Sub WebBrowser2_Navigating(ByVal sender As System.Object, ByVal e As System.Windows.Forms.WebBrowserNavigatingEventArgs) Handles WebBrowser2.Navigating
        If Me.bCancel Then
            e.Cancel = True
            Me.bCancel = False
        End If
    End Sub

    Private Sub WebBrowser1_NewWindow(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles WebBrowser1.NewWindow
        ' Prevent window from opening
        e.Cancel = True
        ' New windows are always refused, and the flag is cleared so it cannot cancel a later
        ' navigation.
        Me.bCancel = False
    End Sub

    Private Sub WebBrowser2_NewWindow(ByVal sender As System.Object, ByVal e As CancelEventArgs) Handles WebBrowser2.NewWindow
        ' Prevent window from opening
        e.Cancel = True
        Me.bCancel = False
    End Sub

    Private Sub UltraButton1_Click(sender As System.Object, e As System.EventArgs) Handles UltraButton1.Click
        UltraPanel1.Hide()
    End Sub

    Private Sub resizeTopPanelToFitSplitterArea()
        ' TopPanel fills the area above the splitter. Example: a splitter 800 wide at Y=300 gives
        ' an 800×300 top panel.
        TopPanel.Size = New Drawing.Size(UltraSplitter1.Size.Width, UltraSplitter1.Location.Y)
    End Sub

    Private Sub UltraSplitter1_LocationChanged(sender As Object, e As EventArgs) Handles UltraSplitter1.LocationChanged
        resizeTopPanelToFitSplitterArea()
    End Sub

    Private Sub UltraSplitter1_SizeChanged(sender As Object, e As EventArgs) Handles UltraSplitter1.SizeChanged
        resizeTopPanelToFitSplitterArea()
    End Sub
End Class
End Namespace
