Imports Microsoft.Win32

Namespace IxviLor.NetControlLibrary
''' <summary>
''' The WebBrowser control's emulation setting for this program (the registry value named after
''' the executable under FEATURE_BROWSER_EMULATION), which WebBrowserCtl sets to 11000 on first use
''' (written from its callers).
''' </summary>
Public Class WebBrowserEmulator
    Private Const FeatureKey As String = "Software\Microsoft\Internet Explorer\Main\FeatureControl\FEATURE_BROWSER_EMULATION"
    Private Const EmulationVersion As Integer = 11000

    Private Shared ReadOnly Property ProgramName As String
        Get
            Return IO.Path.GetFileName(Application.ExecutablePath)
        End Get
    End Property

    Public Shared Function IsBrowserEmulationSet() As Boolean
        Using key As RegistryKey = Registry.CurrentUser.OpenSubKey(FeatureKey, False)
            Return key IsNot Nothing AndAlso CStr(key.GetValue(ProgramName, "")) = EmulationVersion.ToString()
        End Using
    End Function

    ''' <summary>Writes the setting; False when the registry refuses it.</summary>
    Public Shared Function SetBrowserEmulationVersion() As Boolean
        Try
            Using key As RegistryKey = Registry.CurrentUser.CreateSubKey(FeatureKey)
                key.SetValue(ProgramName, EmulationVersion, RegistryValueKind.DWord)
            End Using
            Return True
        Catch ex As Exception When TypeOf ex Is UnauthorizedAccessException OrElse TypeOf ex Is System.Security.SecurityException OrElse TypeOf ex Is IO.IOException
            Return False
        End Try
    End Function
End Class
End Namespace
