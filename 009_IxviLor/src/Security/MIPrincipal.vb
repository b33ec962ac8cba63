Imports System.Security.Principal
Imports IxviLor.Globals

Namespace Security

    ''' <summary>
    ''' The user a server call runs for, its name the user id.
    ''' </summary>
    Public Class MIIdentity
        Implements IIdentity

        Private ReadOnly mName As String

        Public Sub New(ByVal userId As String)
            mName = userId
        End Sub

        Public ReadOnly Property Name As String Implements IIdentity.Name
            Get
                Return mName
            End Get
        End Property

        Public ReadOnly Property AuthenticationType As String Implements IIdentity.AuthenticationType
            Get
                Return "IxviLor"
            End Get
        End Property

        Public ReadOnly Property IsAuthenticated As Boolean Implements IIdentity.IsAuthenticated
            Get
                Return Not String.IsNullOrEmpty(mName)
            End Get
        End Property

    End Class

    ''' <summary>
    ''' The caller of a server call made in process ("[LOCAL]"): set as the thread's principal, it
    ''' also makes the caller's session the thread's current MISession. info is the caller's
    ''' session in the client's token form, "userId|orgId|lang|dllPrefix|clientMAC", then, as the
    ''' caller has them, "|acctXfcCapabilities", "|y,m,d,h,m,s" (session start) and "|requestTime",
    ''' and last "|sessionID".
    ''' </summary>
    Public Class MIPrincipal
        Implements IPrincipal

        Private ReadOnly mIdentity As IIdentity

        Public Sub New(ByVal identity As IIdentity, ByVal pwd As String, ByVal info As String, ByVal serverURL As String)
            mIdentity = identity
            Dim p() As String = info.Split("|"c)
            Dim last As Integer = p.Length - 1
            Dim session As New MISession(p(1), p(0), pwd, p(2), p(3), Nothing, serverURL, Nothing, False,
                                         If(last >= 7, p(6), Nothing), If(last >= 8, p(7), Nothing), id:=p(last))
            session.ClientMAC = p(4)
            If last >= 6 Then session.sAcctXfcCapabilities = p(5)
            MISession.setCurrentSession(session)
        End Sub

        Public ReadOnly Property Identity As IIdentity Implements IPrincipal.Identity
            Get
                Return mIdentity
            End Get
        End Property

        ''' <summary>
        ''' The server gives its callers no roles: permissions come from the user's group.
        ''' </summary>
        Public Function IsInRole(ByVal role As String) As Boolean Implements IPrincipal.IsInRole
            Return False
        End Function

    End Class

End Namespace
