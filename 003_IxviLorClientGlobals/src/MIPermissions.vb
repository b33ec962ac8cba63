Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.FileIO
Imports System
Imports System.IO
Imports System.Text
Imports System.Data
Imports System.Reflection
Imports System.Resources
Imports System.Windows.Forms
Imports IxviLor.ClientGlobals.MIConfigManager

''' <summary>
''' Checks user permissions for sub-procedures.
''' </summary>
''' <remarks>
''' Use rmlocal variable to translate error messages.
''' </remarks>
''' Folder:ClientGlobals
''' File Name:MIPermissions.vb
Public Class MIPermissions
    Dim assem As Assembly = Me.GetType.Assembly
    Dim sLang As String = Application.CurrentCulture.ThreeLetterISOLanguageName.ToUpper
    ''' <summary>
    ''' The resource base name is the uppercased three-letter ISO language code of the current
    ''' culture appended to "IxviLor.ClientGlobals.Res", so an English culture ("eng") reads
    ''' from IxviLor.ClientGlobals.ResENG. This is an instance field, so the Shared methods
    ''' below create a throwaway MIPermissions only to reach it.
    ''' </summary>
    Public rmlocal As System.Resources.ResourceManager = New ResourceManager("IxviLor.ClientGlobals.Res" & sLang, assem)

    ''' <summary>
    ''' The licences (for CheckLicense) and permissions (for the session's PermList) that the
    ''' client checks by name, at the numbers of gLicenseTypes and of the gPermissions enum.
    ''' </summary>
    Public Enum Permissions
        EXTLicense = gLicenseTypes.EXT
        WebServiceCalls = gLicenseTypes.APIuse
        LotTracking = gLicenseTypes.SLT
        VideoTraining = gLicenseTypes.VideoTraining
        StandardHelp = gLicenseTypes.StandardSupport
        PriorityHelp = gLicenseTypes.PrioritySupport
        PeerHelp = gLicenseTypes.PeerSupport
        AccessCosts = IxviLor.Globals.gPermissions.ShowCosts
    End Enum

    ''' <summary>The licence 008's MIUltraDataGrid.RestrictedFields checks before showing purchase-order fields.</summary>
    Public Const SOModule As Integer = gLicenseTypes.PurchaseOrders
    ''' <summary>The option (for CheckEnabledOption) that switches job tracking on; 008's MIUltraDataGrid.RestrictedFields reads it.</summary>
    Public Const SINGLE_JOB_TRACK_CONTROL As String = "jobTrackSw"

    ''' <summary>CheckLicense for a licence named by gLicenseKeys (008's WebBrowserCtl).</summary>
    Public Shared Function CheckLicense(ByVal sLicenseKey As gLicenseKeys, Optional ByVal showMessage As Boolean = True) As Boolean
        Return CheckLicense(CInt(sLicenseKey), showMessage)
    End Function

    ''' <summary>
    ''' Checks user permissions for sub-procedures.
    ''' </summary>
    ''' <param name="columnName">Required, the column name</param>
    ''' <remarks>Accepted values: lotTrackSw, binTrackSw, jobTrackSw</remarks>
    ''' <returns>Nothing if the options are switched ON or the error message if not.</returns>
    ''' <history>
    ''' Date: 08/20/2007
    ''' Reason: Invalid table name.
    ''' </history>
    Public Shared Function CheckEnabledOption(ByVal columnName As String) As String
        ' Builds its own manager with the same base name as the rmlocal field, because a
        ' Shared method cannot read an instance field. The executing assembly is the one that
        ' holds this class, so the lookup matches rmlocal.
        Dim assem As Assembly = Assembly.GetExecutingAssembly
        Dim sLang As String = Application.CurrentCulture.ThreeLetterISOLanguageName.ToUpper
        Dim rmlocal As ResourceManager = New ResourceManager("IxviLor.ClientGlobals.Res" & sLang, assem)

        ' Only the three listed option names are recognised. An option that is switched on
        ' leaves its Case without returning and reaches the final Return Nothing.
        Select Case columnName
            Case "binTrackSw"
                If Not MiConfigManager.Options(columnName) Then
                    Return rmlocal.GetString("MIPermissions.BinsDisabled")
                End If
            Case "jobTrackSw"
                If Not MiConfigManager.Options(columnName) Then
                    Return rmlocal.GetString("MIPermissions.JobsDisabled")
                End If
            Case "lotTrackSw"
                If Not MiConfigManager.Options(columnName) Then
                    Return rmlocal.GetString("MIPermissions.SLTDisabled")
                End If
            ' Any other name, including Nothing, gets this fixed text instead of a resource
            ' lookup. A caller that only checks for Nothing treats it the same as a disabled
            ' option.
            Case Else
                Return "Invalid columnName"
        End Select

        ' Nothing means the requested tracking option is enabled.
        Return Nothing
    End Function

    ''' <summary>
    ''' Check permission for a perm id.
    ''' </summary>
    ''' <param name="requiredPerm">Required, perm id</param>
    ''' <param name="showMessage">Optional, True(Default) if message box has to be shown. False to disable messagebox.</param>
    ''' <returns>True or False</returns>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' Date: 04/09/2007
    ''' Reason: Add showMessage option.
    ''' </history>
    Public Shared Function CheckPermission(ByVal requiredPerm As Integer, Optional ByVal showMessage As Boolean = True) As Boolean
        ' Delegates the lookup to CheckPermission2, so both methods agree on what counts as
        ' granted. This wrapper only adds the optional message box.
        Dim sMsg As String = CheckPermission2(requiredPerm)
        If sMsg Is Nothing Then
            Return True
        Else
            ' With showMessage False the denial is silent, and the caller gets only the False
            ' result.
            If showMessage Then
                MessageBox.Show(sMsg, "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
            Return False
        End If
    End Function

    ''' <summary>
    ''' Check permission for a perm id and returns the error message.
    ''' </summary>
    ''' <param name="requiredPerm">Required, perm id</param>
    ''' <returns>Nothing(NULL) if permission granted.</returns>
    ''' <remarks>
    ''' </remarks>
    Public Shared Function CheckPermission2(ByVal requiredPerm As Integer) As String
        ' Starts as False so that a failed lookup in the Try below counts as a denial rather
        ' than a grant.
        Dim permGranted As Boolean = False

        Try
            ' PermList is indexed by the permission id. If there is no current session or the
            ' id cannot be looked up, the exception is swallowed and the method goes on to the
            ' denial message.
            permGranted = CType(MISession.getCurrentSession(), MISession).PermList(requiredPerm)
            If permGranted Then
                Return Nothing
            End If
        Catch ex As Exception
        End Try
        If permGranted = False Then
            Try
                ' An instance is needed only for its rmlocal resource manager.
                Dim perm As New MIPermissions()
                Dim perms(0) As String
                ' The permission's display name comes from a resource key built as "perm" plus
                ' the id, e.g. id 12 reads "perm12". It becomes the single %1 argument of the
                ' RequiresPermission text.
                perms(0) = perm.rmlocal.GetString("perm" & requiredPerm.ToString())

                Return MessageReplace(perm.rmlocal, "MIPermissions.RequiresPermission", perms)
            Catch ex As Exception
                Return ex.Message
            End Try
        End If
        ' Not reached: every path above returns either Nothing or a message text.
        Return permGranted
    End Function

    ''' <summary>
    ''' Checks whether any permission from the list of permissions passed in the parameter.
    ''' </summary>
    ''' <param name="requiredPerms">Required, list of permissions</param>
    ''' <param name="showMessage">Optional,show the permission denied message if set to true. default to true.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' <history></history>
    Public Shared Function CheckAnyPermissions(ByVal requiredPerms() As Integer, Optional ByVal showMessage As Boolean = True) As Boolean
        ' Stays False for an empty list, so no ids means no permission.
        Dim hasPerm As Boolean = False
        ' Stops at the first id the session grants. Unlike CheckPermission2, there is no Try
        ' here, so a lookup failure propagates to the caller.
        For Each requiredPerm As Integer In requiredPerms

            hasPerm = CType(MISession.getCurrentSession(), MISession).PermList(requiredPerm)
            If hasPerm Then
                Exit For
            End If
        Next
        If (hasPerm = False) And showMessage Then
            Dim perm As New MIPermissions()
            Dim perms(0) As String
            ' The message always names the first id in the list, whichever ids were actually
            ' checked.
            perms(0) = perm.rmlocal.GetString("perm" & requiredPerms(0).ToString())
            MessageBox.Show(MessageReplace(perm.rmlocal, "MIPermissions.RequiresPermission", perms), "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If


        Return hasPerm
    End Function

    ''' <summary>
    ''' Checks whether all the permissions from the list of permissions passed in the parameter are present
    ''' </summary>
    ''' <param name="requiredPerms">Required, list of permissions</param>
    ''' <param name="showMessage">Optional,show the permission denied message if set to true. default to true.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' <history></history>
    Public Shared Function CheckAllPermissions(ByVal requiredPerms() As Integer, Optional ByVal showMessage As Boolean = True) As Boolean
        ' Starts True so that an empty list counts as having all permissions.
        Dim hasPerm As Boolean = True
        Dim missingPerm As Integer
        For Each requiredPerm As Integer In requiredPerms

            hasPerm = CType(MISession.getCurrentSession(), MISession).PermList(requiredPerm)
            If hasPerm Then
                Continue For
            Else
                hasPerm = False
                ' Remembers the first id that is missing so the message can name it. Later ids
                ' are not checked once one fails.
                missingPerm = requiredPerm
                Exit For
            End If

        Next

        ' missingPerm is set only when the loop left on a denial, which is exactly when
        ' hasPerm is False here.
        If (hasPerm = False) And showMessage Then
            Dim perm As New MIPermissions()
            Dim perms(0) As String
            perms(0) = perm.rmlocal.GetString("perm" & missingPerm.ToString())
            MessageBox.Show(MessageReplace(perm.rmlocal, "MIPermissions.RequiresPermission", perms), "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If

        Return hasPerm
    End Function

    ''' <summary>
    ''' Message replace for a resource string.
    ''' </summary>
    ''' <param name="rm">Required, the resource manager</param>
    ''' <param name="sMsg">Required, key in the resources file</param>
    ''' <param name="sFldArr">Required, array of parameters</param>
    ''' <returns>The actual message</returns>
    ''' <remarks></remarks>
    ''' <history>
    ''' Date: 04/09/2008
    ''' </history>
    Public Shared Function MessageReplace(ByVal rm As ResourceManager, ByVal sMsg As String, ByVal sFldArr() As String) As String
        ' Placeholders in the resource text are %1, %2 and so on, filled in array order. For
        ' example, with {"Bins"} every "%1" in the text becomes "Bins". An empty array returns
        ' the resource text unchanged.
        Dim sOutStr As String = rm.GetString(sMsg)
        Dim i As Integer = 1

        For Each sFld As String In sFldArr
            sOutStr = Replace(sOutStr, "%" & i, sFld) : i = i + 1
        Next
        Return sOutStr
    End Function

    ''' <summary>
    ''' Get the user permission name
    ''' </summary>
    ''' <param name="perm">Required, Permission id</param>
    ''' <returns>The permission name</returns>
    ''' <remarks></remarks>
    ''' <history>
    ''' Date: 04/09/2008
    ''' </history>
    Public Shared Function PermissionName(ByVal perm As Integer) As String
        ' The instance is needed only for its rmlocal resource manager. The name uses the same
        ' "perm" plus id key as the permission-denied messages.
        Dim per As New MIPermissions()

        Return per.rmlocal.GetString("perm" & perm.ToString())
    End Function

    ''' <summary>
    ''' Check license for a required license parameter.
    ''' </summary>
    ''' <param name="requiredLicense">Required, license id</param>
    ''' <param name="showMessage">Optional, True(Default) if show message box. False if no need to show message</param>
    ''' <param name="errorMsg">Optional, keep the error message(set to a default value(nothing)</param>
    ''' <returns>True or False</returns>
    ''' <remarks></remarks>
    ''' <history>
    ''' Date: 05/15/2008
    ''' Reason: Pass error message
    ''' </history>
    Public Shared Function CheckLicense(ByVal requiredLicense As Integer, Optional ByVal showMessage As Boolean = True, Optional ByRef errorMsg As String = Nothing) As Boolean
        ' Without a session there is nothing to check, so the license is refused with no
        ' message.
        If MiSession.getCurrentSession() Is Nothing Then
            Return False
        End If
        Dim msg As String
        'Implement license check for MISAMPCO
        'Remove ecommerce
        If CType(MISession.getCurrentSession(), MISession).sOrgId = "MISAMPCO" Then
            ' For the sample organisation the answer comes only from this table. No message is
            ' shown, errorMsg is ignored, and the session's license list is never read, so
            ' even ids 98 and 99 are refused here.
            Select Case requiredLicense
                Case 14, 15, 19
                    Return False
                Case 24
                    Return False
                Case 98, 99
                    Return False
                Case Else
                    Return True
            End Select
        End If

        ' License 26 is granted outright when the session reports hasAssignedSFQsn, before any
        ' expiry check.
        If requiredLicense = 26 AndAlso DirectCast(MiSession.getCurrentSession(), MiSession).hasAssignedSFQsn Then
            Return True
        End If
        ' The error text is built as "License error -<id>-<status>" and later split on "-" by
        ' GetLicenseError. Status 0 means expired and 1 means missing.
        msg = "License error -"

        ' Ids 98 and 99 are decided only by session flags and never by the OrgLicenses list. A
        ' refusal jumps straight to the missing-license message.
        If requiredLicense = 98 Then
            If DirectCast(MiSession.getCurrentSession(), MiSession).hasAssignedSFQsn = True Then
                Return True
            Else
                GoTo SFQLicense
            End If
        End If

        If requiredLicense = 99 Then
            If DirectCast(MiSession.getCurrentSession(), MiSession).orgHasSFQLicenses = True Then
                Return True
            Else
                GoTo SFQLicense
            End If
        End If


        ' The first OrgLicenses entry whose type matches decides the result, and any later
        ' entries of the same type are ignored.
        For Each lci As LicenseInfo In CType(MiSession.getCurrentSession(), MISession).OrgLicenses
            If (lci.type = requiredLicense) Then
                ' A license that expires today is still valid. With an expireDate of yesterday
                ' for id 21, msg becomes "License error -21-0", which is shown as the expired
                ' message.
                If lci.expireDate < Date.Today Then 'So if someone goes to a maint page, they will get the warning message right away
                    msg &= requiredLicense.ToString() & "-0"
                    If showMessage Then
                        ShowLicenseError(msg, requiredLicense.ToString())
                    End If
                    Return False
                Else
                    Return True
                End If
            End If
        Next
SFQLicense:
        ' Reached when no entry matched, or by GoTo for ids 98 and 99. For example, id 3 gives
        ' "License error -3-1", which GetLicenseError shows as the requires-license message.
        msg &= requiredLicense.ToString() & "-1"
        ' A caller-supplied errorMsg replaces the localized license text, but only when a
        ' message is to be shown.
        If (Not errorMsg Is Nothing) AndAlso showMessage = True Then
            MessageBox.Show(errorMsg, "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End If
        If showMessage Then
            ShowLicenseError(msg, requiredLicense.ToString())
        End If
        Return False
    End Function

    ''' <summary>
    ''' Check license for a required license parameter.
    ''' </summary>
    ''' <param name="requiredLicense">Required, license id</param>
    ''' <returns>Nothing if it has the license or a message indicating the cause(error message)</returns>
    ''' <remarks></remarks>
    ''' <history></history>
    Public Shared Function CheckLicense2(ByVal requiredLicense As Integer) As String
        Dim msg As String
        'Implement license check for MISAMPCO
        If CType(MISession.getCurrentSession(), MISession).sOrgId = "MISAMPCO" Then
            ' For the sample organisation only license 26 is refused, with the NoAPIWithSAMPCO
            ' text and the organisation id as %1. Every other id returns Nothing, meaning
            ' licensed.
            If requiredLicense = 26 Then
                Dim mip As New MIPermissions
                Dim pa(0) As String
                pa(0) = "MISAMPCO"
                Return MessageReplace(mip.rmlocal, "MIPermissions.NoAPIWithSAMPCO", pa)
            Else
                Return Nothing
            End If
        End If

        ' Same shortcut as CheckLicense. There is no special case here for ids 98 or 99, so
        ' they are looked up in OrgLicenses like any other id.
        If requiredLicense = 26 AndAlso DirectCast(MiSession.getCurrentSession(), MiSession).hasAssignedSFQsn Then
            Return True
        End If
        msg = "License error -"
        ' The same first-match and expiry rules as CheckLicense, but the localized error text
        ' is returned instead of shown.
        For Each lci As LicenseInfo In CType(MiSession.getCurrentSession(), MISession).OrgLicenses
            If (lci.type = requiredLicense) Then
                If lci.expireDate < Date.Today Then 'So if someone goes to a maint page, they will get the warning message right away
                    msg &= requiredLicense.ToString() & "-0"
                    Return GetLicenseError(msg, requiredLicense.ToString())
                Else
                    Return Nothing
                End If
            End If
        Next

        msg &= requiredLicense.ToString() & "-1"
        Return GetLicenseError(msg, requiredLicense.ToString())
    End Function

    ''' <summary>
    ''' Get license error message(with license parameters).
    ''' </summary>
    ''' <param name="msg">Required, current error message.</param>
    ''' <returns>License string</returns>
    ''' <remarks></remarks>
    ''' <history></history>
    Public Shared Function GetLicenseError(ByVal msg As String, Optional ByVal requiredLicense As String = Nothing) As String
        Dim mip As New MIPermissions
        ' "License error -21-0" splits into "License error ", "21" and "0". Any other number
        ' of dashes, such as a negative id, gives another part count and the unknown-error
        ' text.
        Dim sParts() As String = msg.Split(New Char() {"-"c})
        Dim licenseMsg As String = ""

        If sParts.Length = 3 Then
            Dim fldArr(0) As String
            Dim licenseType As Integer
            Dim dr As DataRow

            ' An explicit requiredLicense wins over the id embedded in msg. If parsing fails,
            ' licenseType stays 0 and falls to the table lookup.
            If requiredLicense Is Nothing Then
                Integer.TryParse(sParts(1), licenseType)
            Else
                Integer.TryParse(requiredLicense, licenseType)
            End If

            ' Ids 99 and 98 get their names from resources; every other id is named through
            ' the "type" field definition of the MILICENSE table.
            If licenseType = 99 Then
                fldArr(0) = mip.rmlocal.GetString("MIPermissions.orgSFQLicense")
            ElseIf licenseType = 98 Then
                fldArr(0) = mip.rmlocal.GetString("MIPermissions.userSFQLicense")
            Else
                dr = IxviLor.TblDefManager.MITblDefManager.GetFieldDef("MILICENSE", "type", True)
                fldArr(0) = IxviLor.TblDefManager.MITblDefManager.GetPresentsString(dr, licenseType)
            End If
            ' Statuses 2 and 3 are never produced by the checks in this class and can only
            ' arrive through the text passed in. Any status other than 0 to 3 returns the
            ' empty string.
            Select Case sParts(2)
                Case "0"
                    licenseMsg = MessageReplace(mip.rmlocal, "MIPermissions.LicenseExpired", fldArr)
                Case "1"
                    licenseMsg = MessageReplace(mip.rmlocal, "MIPermissions.RequiresLicense", fldArr)
                Case "2"
                    licenseMsg = MessageReplace(mip.rmlocal, "MIPermissions.InsufficientLicenseCount", fldArr)
                Case "3"
                    licenseMsg = MessageReplace(mip.rmlocal, "MIPermissions.InvalidLicense", fldArr)
            End Select
            Return licenseMsg
        Else
            Return mip.rmlocal.GetString("MIPermissions.UnknownLicenseError")
        End If
    End Function

    ''' <summary>
    ''' Show license error.
    ''' </summary>
    ''' <param name="msg">Required, Current error message.</param>
    ''' <remarks></remarks>
    ''' <history></history>
    Public Shared Sub ShowLicenseError(ByVal msg As String, Optional ByVal requiredLicense As String = Nothing)
        ' Always shows a box, even when GetLicenseError returns an empty string for an
        ' unrecognised status.
        MessageBox.Show(GetLicenseError(msg, requiredLicense), "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
    End Sub

    ''' <summary>
    ''' Show license error.
    ''' </summary>
    ''' <param name="ex">Required, exception - contains LicenseType and LicenseStatus</param>
    ''' <remarks></remarks>
    ''' <history></history>

    Public Shared Sub ShowLicenseError(ByVal ex As Exception, Optional ByVal requiredLicense As String = Nothing)
        ' The exception text must follow the same "text-id-status" format. Nothing is passed
        ' on, so the license id is taken from the message itself.
        ShowLicenseError(ex.Message, Nothing)
    End Sub

    ''' <summary>
    ''' check permissions for tables functions etc.
    ''' </summary>
    ''' <param name="table"></param>
    ''' <param name="showMessage">Optional, True(Default) if show message box. False if no need to show message</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    '''<history>
    '''</history>
    Public Shared Function CheckPermissionForTable(ByVal table As String, Optional ByVal showMessage As Boolean = False) As Boolean

        ' Each listed table needs the license id shown. For example, "MIPOD" or "MIPOH" calls
        ' CheckLicense(3). showMessage defaults to False here, unlike the other checks.
        Select Case table
            Case "MIBINQ"
                If Not CheckLicense(2, showMessage) Then
                    Return False
                End If
            Case "MIPOD", "MIPOH"
                If Not CheckLicense(3, showMessage) Then
                    Return False
                End If
            Case "MIMOMD", "MIMOH"
                If Not CheckLicense(17, showMessage) Then
                    Return False
                End If
            Case "MISLTH", "MISLTD", "MISLHIST", "MISLND", "MISLNH"
                If Not CheckLicense(21, showMessage) Then
                    Return False
                End If
            Case "MITOOL", "MIMOWC", "MIBORD", "MIMORD", "MIMOWR", "MIMOWS"
                If Not CheckLicense(23, showMessage) Then
                    Return False
                End If
            Case "MISCHID"
                If Not CheckLicense(18, showMessage) Then
                    Return False
                End If
        End Select

        ' Tables not listed need no license, and so does a listed table whose license check
        ' passed.
        Return True
    End Function

End Class
