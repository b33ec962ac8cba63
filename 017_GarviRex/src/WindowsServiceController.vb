Imports System.ServiceProcess

''' <summary>
''' Stops one Windows service, picked by the enum value, and later restarts it, but only if this
''' same instance stopped it. Call StopService before RestoreService on the same object.
''' </summary>
Public Class WindowsServiceController

 Public Enum WindowsServiceType
  IIS
  PushAlertService
  QBOService
 End Enum

 Private serviceType As WindowsServiceType

 ''' <summary>
 ''' Set only after a running service has been stopped, so RestoreService leaves alone any service
 ''' that was already stopped beforehand.
 ''' </summary>
 Private needsRestart As Boolean = False

 Public Sub New(ByVal serviceType As WindowsServiceType)
  Me.serviceType = serviceType
 End Sub

 Public Overloads Sub StopService()

  Select serviceType
   Case WindowsServiceType.IIS
    StopService("IISADMIN")
   Case WindowsServiceType.PushAlertService
    StopService("MIPushAlertService")
   Case WindowsServiceType.QBOService
    StopService("IxviLor Manufacturing QBO Service")
  End Select

 End Sub

 Public Overloads Sub RestoreService()

  Select serviceType
   Case WindowsServiceType.IIS
    RestoreService("W3SVC")
   Case WindowsServiceType.PushAlertService
    RestoreService("MIPushAlertService")
   Case WindowsServiceType.QBOService
    RestoreService("IxviLor Manufacturing QBO Service")
  End Select

 End Sub

 ''' <summary>
 ''' Scans every installed service and compares names after upper-casing both sides, so the match
 ''' ignores case. Returns Nothing when no service matches, and both private helpers then do
 ''' nothing.
 ''' </summary>
 Public Overloads Shared Function GetService(ByVal serviceName As String) As ServiceController

  Dim services As ServiceController()
  Try
   services = ServiceController.GetServices()
  Catch ex As NotImplementedException
   ' Mono has no Windows service manager: the service is taken as not installed.
   Return Nothing
  End Try

  For Each svcInstance As ServiceController In services

   If svcInstance.ServiceName.ToUpper = serviceName.ToUpper Then

    Return svcInstance

   End If

  Next

  Return Nothing

 End Function

 Private Overloads Sub StopService(ByVal serviceName As String)

  Dim svcInstance As ServiceController = GetService(serviceName)

  If svcInstance Is Nothing Then Exit Sub

  Using handle As System.Runtime.InteropServices.SafeHandle = svcInstance.ServiceHandle

  If svcInstance.Status = ServiceControllerStatus.Running Then

   svcInstance.Stop()
   ' Blocks with no timeout until the service reports Stopped, so the update goes on only once
   ' the service has fully stopped.
   svcInstance.WaitForStatus(ServiceControllerStatus.Stopped)

   needsRestart = True

  End If
  End Using

 End Sub

 Private Overloads Sub RestoreService(ByVal serviceName As String)

  If needsRestart Then

   Dim svcInstance As ServiceController = GetService(serviceName)

   If svcInstance Is Nothing Then Exit Sub

   If svcInstance.Status = ServiceControllerStatus.Stopped Then

    svcInstance.Start()
    svcInstance.WaitForStatus(ServiceControllerStatus.Running)

   End If

  End If

 End Sub

End Class
