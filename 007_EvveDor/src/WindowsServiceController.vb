Imports System.ServiceProcess
Public Class WindowsServiceController

    ''' <summary>
    ''' Chosen once in the constructor, this decides which service names the public StopService and
    ''' RestoreService calls act on.
    ''' </summary>
    Private serviceType As WindowsServiceType

    ''' <summary>
    ''' Set only when StopService actually stopped a running service, so RestoreService starts only
    ''' what this instance stopped.
    ''' </summary>
    Private needsRestart As Boolean = False

    Public Sub New(ByVal serviceType As WindowsServiceType)
        Me.serviceType = serviceType
    End Sub

    Public Enum WindowsServiceType
        IIS
        PushAlertService
    End Enum

    ''' <summary>
    ''' Call this before RestoreService; if the service is missing or not running, nothing is
    ''' stopped and the later restore does nothing.
    ''' </summary>
    Public Sub StopService()
        Select Case serviceType
            Case WindowsServiceType.IIS
                StopService("IISADMIN")
            Case WindowsServiceType.PushAlertService
                StopService("MIPushAlertService")
        End Select
    End Sub

    Public Sub RestoreService()
        Select Case serviceType
            Case WindowsServiceType.IIS
                RestoreService("W3SVC")
            Case WindowsServiceType.PushAlertService
                RestoreService("MIPushAlertService")
        End Select
    End Sub

    ''' <summary>
    ''' The names are compared case-insensitively against every service on the local machine; the
    ''' first match is returned, or Nothing if no service has that name.
    ''' </summary>
    Public Shared Function GetService(ByVal serviceName As String) As ServiceController
        Dim services As ServiceController()
        Try
            services = ServiceController.GetServices
        Catch ex As NotImplementedException
            ' Mono has no Windows service manager: the service is taken as not installed.
            Return Nothing
        End Try
        For Each service As ServiceController In services
            If service.ServiceName.ToUpper = serviceName.ToUpper Then
                Return service
            End If
        Next
        Return Nothing
    End Function

    Private Sub StopService(ByVal serviceName As String)
        Dim service As ServiceController = GetService(serviceName)

        If service IsNot Nothing Then

            ' Get a handle for our this service
            Using handle As System.Runtime.InteropServices.SafeHandle = service.ServiceHandle

            ' If the service is running, then stop it
            If service.Status = ServiceControllerStatus.Running Then
                ' Issue a stop command to the service using the 
                ' service class's Stop method, then wait until 
                ' its status has changed to "stopped" 
                service.Stop()
                ' There is no timeout here, so this blocks until the service reports Stopped.
                service.WaitForStatus(ServiceControllerStatus.Stopped)
                ' The flag is only raised after the stop has been confirmed.
                needsRestart = True
            End If
            End Using
        End If

    End Sub

    ''' <summary>
    ''' When the flag is False, as for a service that was already stopped before the update, the
    ''' service is left as it is.
    ''' </summary>
    Private Sub RestoreService(ByVal serviceName As String)
        If needsRestart Then
            Dim service As ServiceController = GetService(serviceName)
            If service IsNot Nothing Then
                ' Check to confirm that the service was really stopped before 
                ' attempting to start it again
                If service.Status = ServiceControllerStatus.Stopped Then
                    ' Now start the service after considering its opearting state 
                    ' upgrade is changing
                    service.Start()
                    ' Wait again until the service has finished starting
                    service.WaitForStatus(ServiceControllerStatus.Running)
                End If
            End If
        End If
    End Sub

End Class
