Imports System.Data.SqlClient
Imports System.Diagnostics.CodeAnalysis
Imports IxviLor.DB
Imports IxviLor.SaaS
Imports IxviLor.SharedGlobals.AzureUtilities
Imports IxviLor.SystemDatabase
Imports IxviLor.Globals

Namespace IxviLor.Server
Partial Public Class MISrcDbManager

    ' Another version of CheckForceExpireResult, with reversed values:
    ' MISrcDbManager.AlertsRatesAndLicenses.vb holds the one its CheckForceExpire returns and
    ' RenewLicenses reads, so this one stays out of the build.
#If False Then
    ''' <summary>
    ''' Private, so only this class uses it; with no values given, expired is 0, aboutToExpire 1 and
    ''' notExpired 2.
    ''' </summary>
    Private Enum CheckForceExpireResult
        expired
        aboutToExpire
        notExpired
    End Enum
#End If

    ''' <summary>
    ''' Any Sub taking a message and a completion percentage can serve as this callback.
    ''' </summary>
    Public Delegate Sub progressUpdateEventHandler(ByVal msg As String, ByVal percentComplete As Integer)

End Class
End Namespace
