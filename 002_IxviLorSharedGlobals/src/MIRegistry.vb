Imports System.Collections.ObjectModel
Imports Microsoft.Win32
Imports System.Security

''' <summary>
''' All members are Shared and keep no state; each call opens its own registry key, and the set and
''' check methods close it before returning.
''' </summary>
Public Class MIRegistry

#Region "  Constants "

    ''' <summary>Values to be used by SetRegistryKey() to indicate results.</summary>
    Public Enum RegistryKeyModificationResult
        ''' <summary>Use by SetRegistryKey() to indicate no change was needed.</summary>
        NoChange
        ''' <summary>Use by SetRegistryKey() to indicate a non-existent key item was added.</summary>
        Added
        ''' <summary>Use by SetRegistryKey() to indicate an existing key item was updated.</summary>
        Updated
        ''' <summary>Use by SetRegistryKey() to indicate an error was encountered updating the registry.</summary>
        [Error]
    End Enum

    ''' <summary>MI standard forced TLS 1.2 registry keys to support Windows 7 SP1 or newer when .NET Framework version 4.x is used, which does not support TLS 1.2 in Windows 7 by default. Inclusive to TLS 1.2, the keys also provide support for TLS 1.0/1.1. </summary>
    Public Shared ReadOnly Property RequiredRegistryKeysToEnableTLS12InWindows7SP1 As ReadOnlyCollection(Of MIRegistryKey)
        Get
            ' Each entry is a new MIRegistryKey whose ValueKind stays at the constructor default
            ' of DWord, so SetRegistryKey writes these Integer values as 32-bit DWORDs.
            Dim WinHttpLocalMachine As New MIRegistryKey() With {
                .ParentHive = RegistryHive.LocalMachine,
                .SubKeyPath = "SOFTWARE\Microsoft\Windows\CurrentVersion\Internet Settings\WinHttp",
                .KeyName = "DefaultSecureProtocols",
                .KeyValue = &H00000A00
            }
            ' The same SecureProtocols value is set under both CurrentUser and LocalMachine; the
            ' CurrentUser entry lands in the hive of whichever account runs the process.
            Dim InternetSettingsCurrentUser As New MIRegistryKey() With {
                .ParentHive = RegistryHive.CurrentUser,
                .SubKeyPath = "Software\Microsoft\Windows\CurrentVersion\Internet Settings",
                .KeyName = "SecureProtocols",
                .KeyValue = &H00000A80
            }
            Dim InternetSettingsLocalMachine As New MIRegistryKey() With {
                .ParentHive = RegistryHive.LocalMachine,
                .SubKeyPath = "SOFTWARE\Microsoft\Windows\CurrentVersion\Internet Settings",
                .KeyName = "SecureProtocols",
                .KeyValue = &H00000A80
            }
            ' These Client keys need not exist beforehand, because SetRegistryKey creates any
            ' missing key path before writing DisabledByDefault as 0.
            Dim TLS11_DisabledByDefault As New MIRegistryKey() With {
                .ParentHive = RegistryHive.LocalMachine,
                .SubKeyPath = "SYSTEM\CurrentControlSet\Control\SecurityProviders\SCHANNEL\Protocols\TLS 1.1\Client",
                .KeyName = "DisabledByDefault",
                .KeyValue = 0
            }
            Dim TLS12_DisabledByDefault As New MIRegistryKey() With {
                .ParentHive = RegistryHive.LocalMachine,
                .SubKeyPath = "SYSTEM\CurrentControlSet\Control\SecurityProviders\SCHANNEL\Protocols\TLS 1.2\Client",
                .KeyName = "DisabledByDefault",
                .KeyValue = 0
            }

            ' The list is rebuilt on every Get, so each caller receives its own collection, and
            ' the order here is the order in which the result enumerates.
            Dim result As New List(Of MIRegistryKey) From {WinHttpLocalMachine, InternetSettingsCurrentUser, InternetSettingsLocalMachine, TLS11_DisabledByDefault, TLS12_DisabledByDefault}
            ' On a 64-bit OS the WinHttp value is also written under Wow6432Node, giving six
            ' entries instead of five. GetRegistrySubKey opens the 64-bit view explicitly, so this
            ' literal path reaches the 32-bit copy rather than being redirected.
            If Environment.Is64BitOperatingSystem Then
                result.Add(New MIRegistryKey() With {
                    .ParentHive = RegistryHive.LocalMachine,
                    .SubKeyPath = "SOFTWARE\Wow6432Node\Microsoft\Windows\CurrentVersion\Internet Settings\WinHttp",
                    .KeyName = "DefaultSecureProtocols",
                    .KeyValue = &H00000A00
                })
            End If

            ' AsReadOnly stops callers from adding or removing entries, though each MIRegistryKey
            ' inside stays mutable.
            Return result.AsReadOnly
        End Get
    End Property

#End Region

#Region "  Functions/Subs "

    ''' <summary>Add or update registry value as needed, ensuring specified setting(s) applied as requested.</summary>
    ''' <param name="regKey">[Required] The <see cref="MIRegistryKey"/> object defining the required setting to be applied.</param>
    ''' <returns>One of the <see cref="MIRegistry.RegistryKeyModificationResult"/> constants, in the event the caller needs to know what actions were taken.</returns>
    Public Shared Function SetRegistryKey(ByVal regKey As MIRegistryKey) As RegistryKeyModificationResult
        ' Forwards the key's ValueKind, so a MIRegistryKey made with the default constructor
        ' writes a DWORD. Passing Nothing for regKey raises NullReferenceException here, before
        ' any registry access.
        Return SetRegistryKey(regKey.ParentHive, regKey.SubKeyPath, regKey.KeyName, regKey.KeyValue, regKey.ValueKind)
    End Function


    ''' <summary>Add or update registry value as needed, ensuring specified setting(s) applied as requested.
    ''' <para>This function has been tested and works as expected on Windows XP SP 3, Windows 7(32/64bit) and Windows 8.1 (32/64bit). </para></summary>
    ''' <param name="parentHive">[Required] The Registry hive containing, or that will contain, the requested value.</param>
    ''' <param name="subKeyPath">[Required] The path to the Registry key containing, or that will contain, the requested value.</param>
    ''' <param name="keyName">[Required] The name of the requested value.</param>
    ''' <param name="keyValue">[Required] The value to be applied.</param>
    ''' <param name="registryValueKind">[Optional] The <see cref="RegistryValueKind"/> of the registry key value. Default value: <b>RegistryValueKind.DWord</b> (32-bit unsigned integer).</param>
    ''' <returns>One of the <see cref="MIRegistry.RegistryKeyModificationResult"/> constants, in the event the caller needs to know what actions were taken.</returns>
    Public Shared Function SetRegistryKey(ByVal parentHive As RegistryHive, ByVal subKeyPath As String, ByVal keyName As String, ByVal keyValue As Object, Optional ByVal registryValueKind As RegistryValueKind = RegistryValueKind.DWord) As RegistryKeyModificationResult
        ' NoChange survives only when the key is reachable and already holds an equal value; every
        ' other path overwrites it.
        Dim result As RegistryKeyModificationResult = RegistryKeyModificationResult.NoChange
        ' This call sits outside the Try because GetRegistrySubKey catches its own exceptions. It
        ' returns Nothing both when the key is missing and when opening for write fails, so both
        ' cases lead into the create branch below.
        Dim rk As RegistryKey = GetRegistrySubKey(parentHive, subKeyPath, True)
        Try
            If rk Is Nothing Then
                'Registry key not found: we will need to create it.
                If Environment.Is64BitOperatingSystem Then
                    ' On a 64-bit OS the key is created in the 64-bit view for any hive, the same
                    ' view GetRegistrySubKey searched. CreateSubKey also creates missing parent
                    ' keys and returns the key opened for writing.
                    rk = RegistryKey _
                        .OpenBaseKey(parentHive, RegistryView.Registry64) _
                        .CreateSubKey(subKeyPath)
                Else
                    ' On a 32-bit OS only LocalMachine and CurrentUser are handled; any other hive
                    ' leaves rk as Nothing, which the check below reports as Error.
                    Select Case parentHive
                        Case RegistryHive.LocalMachine
                            rk = Registry.LocalMachine.CreateSubKey(subKeyPath)
                        Case RegistryHive.CurrentUser
                            rk = Registry.CurrentUser.CreateSubKey(subKeyPath)
                    End Select
                End If
                ' A CreateSubKey failure that throws, rather than returning Nothing, goes to the
                ' Catch instead and also ends as Error.
                If rk Is Nothing Then
                    'Possibly creating registry keys is not allowed because process was not started under admininistrative context
                    result = MIRegistry.RegistryKeyModificationResult.[Error]
                End If
            End If

            If rk IsNot Nothing Then
                ' GetValue returns Nothing when the value does not exist, which is how Added is
                ' told apart from Updated below.
                Dim currentKeyValue As Object = rk.GetValue(keyName)
                ' Object.Equals on boxed values needs both type and value to match. A DWORD reads
                ' back as Integer, so an Integer &H00000A00 equals it and the write is skipped.
                ' The same number boxed as Long would count as different and be rewritten as
                ' Updated on every call.
                If (currentKeyValue Is Nothing) OrElse (Not currentKeyValue.Equals(keyValue)) Then
                    ' SetValue throws if keyValue cannot be stored as registryValueKind or if
                    ' access is denied, and the Catch turns that into Error.
                    rk.SetValue(keyName, keyValue, registryValueKind)
                    If currentKeyValue Is Nothing Then
                        result = RegistryKeyModificationResult.Added
                    Else
                        result = RegistryKeyModificationResult.Updated
                    End If
                End If
            End If

        Catch ex As Exception
            ' Any exception from creating, reading or writing the value ends as Error rather than
            ' reaching the caller.
            result = RegistryKeyModificationResult.[Error]
        Finally
            ' Closes the key whether it was opened or newly created, including on the Error paths;
            ' rk is Nothing only when nothing was opened.
            If rk IsNot Nothing Then
                rk.Close()
            End If
        End Try
        Return result
    End Function


    ''' <summary>Get a requested registry key.</summary>
    ''' <param name="parentHive">[Required] The Registry hive containing the requested key.</param>
    ''' <param name="subKeyPath">[Required] The path to the Registry key.</param>
    ''' <param name="writeAccess">[Optional] Whether or not KeyValue(s) are permitted to be written to the Registry key.</param>
    ''' <returns>The matching/corresponding <see cref="RegistryKey"/> object if it exists, otherwise: <c>NOTHING</c>.</returns>
    Public Shared Function GetRegistrySubKey(ByVal parentHive As RegistryHive, ByVal subKeyPath As String, Optional ByVal writeAccess As Boolean = False) As RegistryKey
        ' Any exception, such as a security failure when write access is requested without rights,
        ' is swallowed and returned as Nothing, the same result as a missing key.
        Try
            Dim rk As RegistryKey = Nothing
            ' On a 64-bit OS the 64-bit view is opened explicitly, so a 32-bit process reaches the
            ' same keys as a 64-bit one instead of being redirected to Wow6432Node.
            If Environment.Is64BitOperatingSystem Then
                rk = RegistryKey.OpenBaseKey(parentHive, RegistryView.Registry64).OpenSubKey(subKeyPath, writeAccess)
            Else
                ' On a 32-bit OS only LocalMachine and CurrentUser are mapped; any other hive
                ' returns Nothing.
                Select Case parentHive
                    Case RegistryHive.LocalMachine
                        rk = Registry.LocalMachine.OpenSubKey(subKeyPath, writeAccess)
                    Case RegistryHive.CurrentUser
                        rk = Registry.CurrentUser.OpenSubKey(subKeyPath, writeAccess)
                End Select
            End If
            ' The caller owns the returned key and must close or dispose it.
            Return rk
        Catch ex As Exception
            Return Nothing
        End Try
    End Function


    ''' <summary>Check if a registry key is matched (or not).</summary>
    ''' <param name="regKey">[Required] The <see cref="MIRegistryKey"/> object defining the required setting to be checked.</param>
    ''' <returns>Boolean result: <c>TRUE</c> if the actual value matches the expected value, otherwise <c>FALSE</c>.</returns>
    Public Shared Function RegistryKeyValueMatches(ByVal regKey As MIRegistryKey) As Boolean
        ' ValueKind is not passed, so only the boxed value is compared, under the same
        ' type-sensitive Equals rule as SetRegistryKey.
        Return RegistryKeyValueMatches(regKey.ParentHive, regKey.SubKeyPath, regKey.KeyName, regKey.KeyValue)
    End Function

    ''' <summary>Check if a registry key is matched (or not).</summary>
    ''' <param name="parentHive">[Required] The Registry hive containing the requested key.</param>
    ''' <param name="subKeyPath">[Required] The path to the Registry key.</param>
    ''' <param name="keyName">[Required] The name of the requested value.</param>
    ''' <param name="keyValue">[Required] The expected setting to be checked.</param>
    ''' <returns>Boolean result: <c>TRUE</c> if the actual value matches the expected value, otherwise <c>FALSE</c>.</returns>
    Public Shared Function RegistryKeyValueMatches(ByVal parentHive As RegistryHive, ByVal subKeyPath As String, ByVal keyName As String, ByVal keyValue As Object) As Boolean
        ' The key is opened read-only. Using disposes it on every return path and does nothing
        ' when GetRegistrySubKey returned Nothing.
        Using regSubKey As RegistryKey = GetRegistrySubKey(parentHive, subKeyPath, False)
            If regSubKey IsNot Nothing Then
                Dim currentKeyValue As Object = regSubKey.GetValue(keyName)
                ' A missing value gives False, as does a missing key below, so False does not say
                ' which part is absent. For example, a stored DWORD 0 matches an Integer KeyValue
                ' of 0.
                Return currentKeyValue IsNot Nothing AndAlso currentKeyValue.Equals(keyValue)
            Else
                Return False
            End If
        End Using
    End Function


#End Region

End Class


''' <summary>Encapsulates a Registry key, for either the service account running a Windows Service or the local user running a program.</summary>
Public Class MIRegistryKey

#Region "  Internal Storage Members "

    ''' <summary>
    ''' KeyValue is typed Object so it can hold whatever SetValue accepts for the chosen ValueKind.
    ''' </summary>
    Private _ParentHive As RegistryHive
    Private _SubKeyPath As String
    Private _KeyName As String
    Private _KeyValue As Object
    Private _ValueKind As RegistryValueKind

#End Region

#Region "  Constructors "

    ''' <summary>
    ''' Defaults ValueKind to DWord, matching the Optional default of SetRegistryKey, so object
    ''' initializers that set only hive, path, name and value produce DWORD settings.
    ''' </summary>
    Public Sub New()
        ValueKind = RegistryValueKind.DWord
    End Sub

#End Region

#Region "  Properties "

    ''' <summary>The Registry hive containing the key to read or set.</summary>
    Public Property ParentHive() As RegistryHive
        Get
            Return _ParentHive
        End Get
        Set(ByVal value As RegistryHive)
            _ParentHive = value
        End Set
    End Property

    ''' <summary>The path to the registry key within the hive.</summary>
    Public Property SubKeyPath() As String
        Get
            Return _SubKeyPath
        End Get
        Set(ByVal value As String)
            _SubKeyPath = value
        End Set
    End Property

    ''' <summary>The name of the registry value to check or set.</summary>
    Public Property KeyName() As String
        Get
            Return _KeyName
        End Get
        Set(ByVal value As String)
            _KeyName = value
        End Set
    End Property

    ''' <summary>The required value for the key.</summary>
    Public Property KeyValue() As Object
        Get
            ' Compared by Object.Equals against what GetValue returns, so its boxed type must
            ' match the registry type, for example Integer for a DWord.
            Return _KeyValue
        End Get
        Set(ByVal value As Object)
            _KeyValue = value
        End Set
    End Property

    ''' <summary><see cref="RegistryValueKind"/> of the registry value to read or set.</summary>
    Public Property ValueKind() As RegistryValueKind
        Get
            Return _ValueKind
        End Get
        Set(ByVal value As RegistryValueKind)
            _ValueKind = value
        End Set
    End Property


#End Region

End Class
