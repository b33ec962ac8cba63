Imports Microsoft.VisualBasic
Imports System

Public Class MIOS

#Region " Windows OS"

  Public Enum WindowsVersion
    Unknown
    Windows95
    Windows98SE
    Windows98
    WindowsMe
    WindowsNT351
    WindowsNT40
    Windows2000
    WindowsXP
    WindowsVista
    Windows7
    Windows8
    Windows81
    Windows10
  End Enum

  ''' <summary>
  ''' Maps Environment.OSVersion's platform and major/minor numbers onto WindowsVersion, returning
  ''' Unknown for any combination not listed.
  ''' </summary>
  Public Shared Function GetWindowsVersion() As WindowsVersion
    Dim result As WindowsVersion

    Dim OSInfo As OperatingSystem = Environment.OSVersion()
    Dim VerInfo As Version = OSInfo.Version()

    Dim major As Integer
    If OSInfo.Platform = PlatformID.Win32Windows Then
      ' The Windows 9x family is told apart by minor number alone: 0 is 95, 10 is 98, 90 is Me.
      Select Case VerInfo.Minor
        Case 0
          result = WindowsVersion.Windows95
        Case 10
          If VerInfo.Build = 2222 Then
            result = WindowsVersion.Windows98SE
          Else
            result = WindowsVersion.Windows98
          End If
        Case 90
          result = WindowsVersion.WindowsMe
        Case Else
          result = WindowsVersion.Unknown
      End Select

    ElseIf OSInfo.Platform = PlatformID.Win32NT Then
      major = VerInfo.Major
      ' NT versions are chosen by major number first; 5.0 is Windows2000, and any other 5.x, such
      ' as 5.1 or 5.2, is WindowsXP.
      Select Case major
        Case 3
          result = WindowsVersion.WindowsNT351
        Case 4
          result = WindowsVersion.WindowsNT40
        Case 5
          If VerInfo.Minor = 0 Then
            result = WindowsVersion.Windows2000
          Else
            result = WindowsVersion.WindowsXP
          End If
        Case 6
          ' Within 6.x, minor 0, 1 and 2 map to Vista, 7 and 8, and any higher minor, such as 6.3,
          ' maps to Windows81.
          If VerInfo.Minor = 0 Then
            result = WindowsVersion.WindowsVista
          ElseIf VerInfo.Minor = 1 Then
            result = WindowsVersion.Windows7
          ElseIf VerInfo.Minor = 2 Then
            result = WindowsVersion.Windows8
          Else
            result = WindowsVersion.Windows81
          End If
        ' Any minor number under major 10 maps to Windows10.
        Case 10
          result = WindowsVersion.Windows10
        Case Else
          result = WindowsVersion.Unknown
      End Select
    Else
      ' Platforms other than Win32Windows and Win32NT, such as Unix, also give Unknown.
      result = WindowsVersion.Unknown
    End If

    Return result
  End Function

#End Region

End Class
