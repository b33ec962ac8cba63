Imports System.Data

Namespace IxviLor.Client.MISourceComponent
    Partial Public Class MISourceComponent

        ''' <summary>AdminService operations, by the server's numbers (gAdminOps).</summary>
        Public Enum MICommandEnum
            miAdminSvc_GetSystemID = IxviLor.Globals.gAdminOps.GetSysInfo ' 006 MIIntacctOptions reads the base licence from it
        End Enum

        ''' <summary>A local background process (Source.SrcLocalProcess), started by ProcessTable.</summary>
        Public Delegate Function ProcDelegate(ByVal ds As DataSet, ByVal tblname As String, ByVal op As Integer, ByVal rowKey() As Object, ByVal strInfo As String) As DataSet
        ''' <summary>A local background admin operation (MISrcDbManager.SrcLocalDbAdminService), started by AdminService.</summary>
        Public Delegate Function AdminServDelegate(ByVal param As String, ByVal opType As Integer, ByVal pwd As String, ByVal strInfo As String) As DataSet

        Public Delegate Sub KeySourceChangedEventHandler(ByVal sender As Object, ByVal args As DataColumnChangeEventArgs)
        Public Delegate Sub KeySourceChangingEventHandler(ByVal sender As Object, ByVal args As DataColumnChangeEventArgs)
        Public Delegate Sub ColumnChangedEventHandler(ByVal sender As Object, ByVal args As DataColumnChangeEventArgs)
        Public Delegate Sub ColumnChangingEventHandler(ByVal sender As Object, ByVal args As DataColumnChangeEventArgs)
        Public Delegate Sub RowChangedEventHandler(ByVal sender As Object, ByVal args As DataRowChangeEventArgs)
        Public Delegate Sub RowChangingEventHandler(ByVal sender As Object, ByVal args As DataRowChangeEventArgs)
        Public Delegate Sub ProcessFinalizedEventHandler()

        ''' <summary>
        ''' Local mode: runs an operation of the server's user manager (MIUSERMANAGER) or resource
        ''' manager (MIRESOURCEMANAGER) in process.
        ''' </summary>
        Private Function SrcProcessUserResource(ByVal tblName As String, ByVal op As Integer, ByVal param() As Object) As Object
            Return New IxviLor.Server.Source().SrcProcessUserResource(tblName, op, param)
        End Function

        ''' <summary>
        ''' Local mode's check, before each call, that the session's user is still logged on (as
        ''' the web service checks the token of each call): "" when the call may go on, else the
        ''' error code text. The user manager's operation is the one the login uses: 0 for the
        ''' system database, 8 for a company. When Source cannot answer, its error rows go to ErrorTable.
        ''' </summary>
        Private Function CheckActiveUser() As String
            Dim session As IxviLor.Globals.MISession = IxviLor.Globals.MISession.getCurrentSession()
            If session Is Nothing Then Return "MISYSer" & CStr(IxviLor.Globals.gSrcCompErrors.unauthorizedUser)
            Dim orgId As String = session.sOrgId.Trim
            Dim argMac() As Object = {orgId & "|" & session.sUserId.Trim, If(session.ClientMAC, "")}
            Dim active As Object = SrcProcessUserResource("MIUSERMANAGER", If(orgId = "MISBMM64", 0, 8), argMac)
            If active Is Nothing Then ErrorTable.Merge(IxviLor.Server.MIError.getmError().errTable)
            If CBool(active) Then Return ""
            Return "MISYSer" & CStr(IxviLor.Globals.gSrcCompErrors.inactiveUser)
        End Function

    End Class
End Namespace
