Imports System.ComponentModel.DataAnnotations
Imports IxviLor.ClientGlobals
Imports IxviLor.ClientGlobals.MISession
Imports IxviLor.ClientGlobals.MIConfigManager
Imports IxviLor.ClientGlobals.MIGlobalUtils

<CLSCompliant(True)> _
Public Class OptionInfo

    Public licenseType As gLicenseTypes
    Public description As String
    Public numberAllowed As Integer
    Public expiration As String
    ''' <summary>
    ''' enabled starts False, so an option is off until set. expiration is kept as text rather than
    ''' a date, and numberAllowed defaults to 0.
    ''' </summary>
    Public enabled As Boolean = False

End Class
