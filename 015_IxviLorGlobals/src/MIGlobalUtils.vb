Imports Toolkit
Public Class MIGlobalUtils

    Public Shared Function GetDatarowCopy(dataRowToCopy As DataRow) As DataRow
        Dim result As DataRow = Nothing
        If dataRowToCopy IsNot Nothing Then
            'Create a new row that has everything that we need
            result = dataRowToCopy.Table.NewRow()

            'Put all copied data into the result data
            result.ItemArray = dataRowToCopy.ItemArray.Clone()
        End If
        Return result
    End Function

    Public Shared Function SQLEncode(sqlValue As Object, Optional dateFormat As String = Nothing) As String
        If IsDBNull(sqlValue) OrElse sqlValue Is Nothing Then
            Return "NULL"
        ElseIf TypeOf sqlValue Is String Then
            Return $"'{sqlValue.ToString().Replace("'", "''")}'"
        ElseIf TypeOf sqlValue Is Date Then
            If dateFormat Is Nothing Then Return $"'{CDate(sqlValue).ToString("s", Globalization.CultureInfo.InvariantCulture)}'"
            Return $"'{CDate(sqlValue).ToString(dateFormat)}'"
        End If

        'This handles Byte, Short, Integer, Long, Single, Double, Decimal, and Boolean types.
        If TypeOf sqlValue Is Boolean Then Return If(CBool(sqlValue), "1", "0")
        Return Convert.ToString(sqlValue, Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Gets the maximum number of visible max chars for the provided mask.
    ''' A visible mask character is counted as 1 char regardless of the provided string's chars.
    ''' </summary>
    ''' <param name="mask">The mask to be checked.</param>
    ''' <returns>The max number of visible chars.</returns>
    Public Shared Function MaxMaskChars(mask As String) As Integer
        If mask Is Nothing Then Return 0
        Dim n As Integer = 0
        Dim chars As Char() = mask.ToCharArray()
        Dim index As Integer = 0
        Do While index < chars.Length
            Dim chr As String = chars(index).ToString()
            Select Case chr
                Case "\" 'Next char is part of the mask, not the mask structure.
                    index += 1
                Case "C", "A", "a", "?", "#", "9" 'Visible characterin mask.
                    n += 1
            End Select
            index += 1
        Loop
        Return n
    End Function

    ''' <summary>
    ''' Checks if the provided string value fits within the provided mask.
    ''' </summary>
    ''' <param name="stringVal">The string value to be checked.</param>
    ''' <param name="mask">The mask to be checked.</param>
    ''' <returns>True if fits, False otherwise.</returns>
    Public Shared Function FitsMask(stringVal As String, mask As String) As Boolean
        If mask Is Nothing OrElse stringVal Is Nothing Then Return False
        Return stringVal.Length <= MaxMaskChars(mask)
    End Function

    Public Shared Function WindowsMachineID() As String
        Const key As String = "SOFTWARE\\Microsoft\\Cryptography"
        Dim RegistryKey As Microsoft.Win32.RegistryKey
        Dim baseKey As Microsoft.Win32.RegistryKey = Nothing
        If Environment.Is64BitOperatingSystem Then
            baseKey = Microsoft.Win32.RegistryKey.OpenBaseKey(Microsoft.Win32.RegistryHive.LocalMachine,
                                                              Microsoft.Win32.RegistryView.Registry64)
            RegistryKey = baseKey.OpenSubKey(key)
        Else
            RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(key)
        End If
        Try
            Return CType(RegistryKey.GetValue("MachineGuid"), String)
        Finally
            RegistryKey?.Dispose()
            baseKey?.Dispose()
        End Try
        'HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Cryptography 
    End Function

    Public Shared Function ConvertFromISODateString(isodate As String) As Date
        Try
            'Checks if empty or null.
            If isodate.Trim.Length < 8 Then Return New Date(1900, 1, 1)

            'First checks if the string is in yyyy-MM-dd format and attempts to parse it.
            If isodate.Contains("-") Then Return Date.Parse(isodate)

            'Assuming the string is in yyyyMMdd format, attempts to convert it to the required yyyy-MM-dd format.
            Return New Date(CInt(isodate.Substring(0, 4)),
                            CInt(isodate.Substring(4, 2)),
                            CInt(isodate.Substring(6, 2)))
        Catch ex As Exception
            Return New Date(1900, 1, 1)
        End Try
    End Function
    Public Shared Function ConvertToISODateString(adate As Date, Optional useDBISOFormat As Boolean = True) As String
        If useDBISOFormat Then Return adate.ToString("yyyyMMdd")
        Return adate.ToString("yyyy-MM-dd")
    End Function

    ''' <summary>
    ''' Returns Local time object from ISO String
    ''' The .NET Date object does not contain any conversion info to specify whether it is UTC or Local 
    ''' Is just converts to Local without any prior translation
    ''' </summary>
    ''' <param name="isodate">Date string to be converted</param>
    ''' <returns>Local time Date Object</returns>
    Public Shared Function ConvertFromISODateTimeString(isodate As String) As Date
        If isodate.Length = 8 Then Return ConvertFromISODateString(isodate)
        Try
            Return Date.Parse(isodate)
        Catch ex As Exception
            Return New Date(1900, 1, 1, 0, 0, 0)
        End Try
    End Function

    ''' <summary>
    ''' Assumes that the date object is Local - does not do any trasformations.
    ''' </summary>
    ''' <param name="adate">Local Date Object with time to be converted to string</param>
    ''' <returns>ISO String</returns>
    Public Shared Function ConvertToISODateTimeString(adate As Date) As String
        Return adate.ToString("s")
    End Function

    Public Shared Function IsAzureServer(Optional serverUrl As String = Nothing) As Boolean
        If Not String.IsNullOrWhiteSpace(serverUrl) AndAlso serverUrl.Contains(".azurewebsites.net/", StringComparison.OrdinalIgnoreCase) Then Return True
        If Not String.IsNullOrEmpty(Environment.GetEnvironmentVariable("WEBSITE_SITE_NAME")) Then Return True
        Return False
    End Function

    Public Shared Function GetMacAddress(Optional macAddress As String = Nothing, Optional serNum As String = Nothing) As String
        If IsAzureServer() Then
            Dim azMac = ZenveNor.Client.ZenveNorClient.GetAzureSvcAddress(serNum)
            If Not String.IsNullOrWhiteSpace(azMac) Then Return azMac
        End If

        Dim macAddresses As String() = Net.NetworkInformation.NetworkInterface.GetAllNetworkInterfaces().
            Where(Function(n) n.OperationalStatus = System.Net.NetworkInformation.OperationalStatus.Up AndAlso
                  n.NetworkInterfaceType <> System.Net.NetworkInformation.NetworkInterfaceType.Loopback AndAlso
                  Not n.IsReceiveOnly AndAlso
                  Not String.IsNullOrEmpty(n.GetPhysicalAddress().ToString)).
            OrderByDescending(Function(n) n.NetworkInterfaceType = System.Net.NetworkInformation.NetworkInterfaceType.Ethernet).
            Select(Function(n) n.GetPhysicalAddress().ToString()).ToArray()

        If macAddresses.Length > 0 Then
            If Not macAddress Is Nothing And macAddresses.Contains(macAddress) Then
                GetMacAddress = macAddress
            Else
                Return macAddresses(0)
            End If
        Else
            Return String.Empty
        End If
    End Function


    Public Shared Function GetDecryptedConnectionString(connectionString As String) As String
        If String.IsNullOrWhiteSpace(connectionString) Then Return ""
        If connectionString.ToLower.StartsWith("server=") OrElse
            connectionString.ToLower.StartsWith("database=") Then Return connectionString
        Return EncDec.PWDecrypt(connectionString)
    End Function


    Public Shared Function RunningInDebugConfiguration() As Boolean
#If CONFIG = "Debug" Then
        Return True
#Else
        Return False
#End If
    End Function

    Public Shared Function RunningInDebugLicenseConfiguration() As Boolean
#If LICENSE_CONFIG = "Debug" Then
        Return True
#Else
        Return False
#End If
    End Function


    ''' <summary>
    ''' Determines if the provided string is a <see cref="IO.FileNotFoundException">valid file path</see> and if the file exists and is of provided extension
    ''' </summary>
    ''' <param name="filePath">The file path to check.</param>
    ''' <param name="ext">The file extension to restrict to (dots optional), may be null.</param>
    ''' <param name="checkFileExist"></param>
    ''' <returns>True or throws exception</returns>
    ''' <exception cref="ArgumentNullException">If filepath is empty</exception>
    ''' <exception cref="FormatException">If filepath is not a valid file path</exception>
    ''' <exception cref="IO.FileNotFoundException">If filepath does not exist or is not the provided file extension</exception>
    Public Shared Function IsValidFile(filePath As String, Optional ext As String = Nothing, Optional checkFileExist As Boolean = True) As Boolean
        filePath = filePath?.Replace("""", "")
        If String.IsNullOrWhiteSpace(filePath) Then Throw New ArgumentNullException(Nothing, "Please provide a valid file path.")
        If Not String.IsNullOrWhiteSpace(ext) Then
            ext = ext.Replace(".", "").Trim()
            If Not Text.RegularExpressions.Regex.IsMatch(filePath, "([A-Za-z]:\\[^/:\*\?<>\|]+\.\w{2,6})|(\\{2}[^/:\*\?<>\|]+\.\w{2,6})") OrElse Not Text.RegularExpressions.Regex.IsMatch(filePath, "\.(?:" + ext + ")$", Text.RegularExpressions.RegexOptions.IgnoreCase) Then Throw New FormatException()
        ElseIf Not Text.RegularExpressions.Regex.IsMatch(filePath, "([A-Za-z]:\\[^/:\*\?<>\|]+\.\w{2,6})|(\\{2}[^/:\*\?<>\|]+\.\w{2,6})") Then
            Throw New FormatException()
        End If
        If checkFileExist AndAlso Not IO.File.Exists(filePath) Then Throw New IO.FileNotFoundException()
        Return True
    End Function

    ''' <summary>
    ''' Determines if the provided string is a <see cref="IO.DirectoryNotFoundException">Valid Directory</see> and <code>CheckDirExist</code> is True then also checks if the directory exists on the system
    ''' </summary>
    ''' <param name="dirPath">The directory path to check.</param>
    ''' <param name="checkDirExist">If True, directory existance will be checked, Default is True</param>
    ''' <returns>True or throws exception</returns>
    ''' <exception cref="ArgumentNullException">If dirPath is empty</exception>
    ''' <exception cref="FormatException">If pathname is not a valid directory path</exception>
    ''' <exception cref="IO.DirectoryNotFoundException">If <paramref name="checkDirExist"/> is True and the directory does not exist.</exception>
    Public Shared Function IsValidDir(dirPath As String, Optional checkDirExist As Boolean = True) As Boolean
        If String.IsNullOrWhiteSpace(dirPath) Then Throw New ArgumentNullException(Nothing, "Please provide a valid directory path.")
        If Not Text.RegularExpressions.Regex.IsMatch(dirPath, "([A-Za-z]:\\[^/:\*;\/\:\?<>\|]+)|(\\{2}[^/:\*;\/\:\?<>\|]+)") Then Throw New FormatException()
        If checkDirExist AndAlso Not IO.Directory.Exists(dirPath) Then Throw New IO.DirectoryNotFoundException()
        Return True
    End Function

End Class
