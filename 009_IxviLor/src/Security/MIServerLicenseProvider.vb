Imports System.ComponentModel
Imports System.Data.SqlClient
Imports IxviLor.Globals

Namespace Security
Public Class MIServerLicenseProvider
    Inherits LicenseProvider

    Private TypeList As New Hashtable
    Private strMsg As String = "License error -"

    Private TheKey(7) As Byte       'key to protect data. Not really a secure key
    Private TheVector(7) As Byte    'vector to protect data from manipulation

    Public Overrides Function GetLicense(ByVal context As System.ComponentModel.LicenseContext, _
            ByVal type As System.Type, ByVal instance As Object, ByVal allowExceptions As Boolean) As System.ComponentModel.License

        If context.UsageMode = LicenseUsageMode.Designtime Then
            Return Nothing 'no desiogn time license
        End If

        Dim str As String
        If MISession.getCurrentSession().sOrgId.Trim = "MISAMPCO" Then
            str = "MISAMPCO"
            Dim i As Integer = GetUserNumber("MISAMPCO")
            If i > 1 Or i < 0 Then
                strMsg = "License error -1-2"
                str = Nothing
            End If
        Else
            ConstructTypeList() 'this only needs to be done once for the licenses. When this is replaced with a web service, then it would be called on each request
            str = ValidateKey(type)
        End If
        If str Is Nothing Then
            If MISession.getCurrentSession.sOrgId.Trim = "MISBMM64" Then    'If this organization then what follows is legacy - being replaced
                str = "MISBMM64"
                Return New MIServerLicense(str)

            ElseIf allowExceptions Then
                Throw New LicenseException(type, instance, "9777" & strMsg & "7779") ' throw a licensing error exception
            End If
        Else
            Return New MIServerLicense(str)
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Validates that a key for the given type is present
    ''' </summary>
    ''' <param name="MIType"></param>
    ''' <returns>A valid key or nothing if none is present</returns>
    ''' <remarks>ASSUMES ONLY ONE KEY PER TYPE</remarks>
    Private Function ValidateKey(ByVal MIType As Type) As String

        Dim strCmd As String = "SELECT * from MILICENSE"
        Dim type As Integer
        Dim LType As String = MIType.Name
        Dim cnt As Integer
        Dim theInfo As LicenseTestInfo

        If TypeList.ContainsKey(MIType.Name) Then
            theInfo = CType(TypeList(LType), LicenseTestInfo)
        Else
            strMsg = "License error - -3"
            Return Nothing
        End If

        Dim ldr As New DB.DBBaseClass(Nothing, True, Nothing, "")   'This is coming from a server - use a base class
        Dim ds As DataSet
        Try
            ds = ldr.ExecuteQuery(gReturnType.DataSet, strCmd, CommandType.Text, "MILICENSE", Nothing, True, 2, 360, Nothing, Nothing, Nothing)
            ' A failed query is logged by ExecuteQuery and gives Nothing, as GetUserNumber expects.
            If ds Is Nothing Then Throw New DataException("MILICENSE could not be read.")
        Catch ex As Exception
            strMsg = "License error - -3"    'SQL Server error
            Return Nothing
        End Try

        Dim retStr As String = Nothing
        ds.Tables(0).TableName = "MILICENSE"

        Dim row As DataRow
        Dim type1 As Integer
        Dim count As Integer
        Dim expires As Date
        Dim orgid As String
        Dim assignA As Boolean
        Dim issued As Date

        If Not CreateKeyVector() Then Return Nothing

        If MIType.Name = "AssignUserLicenses" Then       'This allows a person to assign a PEUSER license to some users since he only has one user
            retStr = DoAssign(ds)
            Return retStr
        End If
        'prep any licenses for this user (decrypt)
        For Each row In ds.Tables("MILICENSE").Rows
            If Not PrepLic(row, type1, count, expires, orgid, issued, assignA) Then
                strMsg = "License error -" & type1 & "-3"
                Return Nothing
                'does not have enough info to continue
            End If
        Next

        Try
            If ds.Tables("MILICENSE").GetChanges IsNot Nothing Then
                Dim commands As New List(Of String)
                ' 1/9/2016 - TTP#1147. Update expire date in SQL table.
                For Each row In ds.Tables("MILICENSE").GetChanges.Rows
                    commands.Add(String.Format("UPDATE MILICENSE SET type = {0}, orgId = {1}, expireDate = {2}, 
                            [count] = {3}, assignable = '{4}' WHERE entry = {5} AND [key] = {6}; ",
                             row("type"), MIGlobalUtils.SQLEncode(row("orgId"), Nothing), MIGlobalUtils.SQLEncode(row("expireDate"), "yyyyMMdd"), row("count"), row("assignable"), row("entry"), MIGlobalUtils.SQLEncode(row("key"), Nothing)))
                Next
                ldr = New DB.DBBaseClass(Nothing, True, Nothing, "")
                If ldr.ExecuteNonQuery(commands, False, Nothing, 360, True, True, True) <= 0 Then   'the changes need to be stored on the server
                    strMsg = String.Format("License error -{0}-3", type1)
                    Return Nothing
                End If
            End If
        Catch ex As Exception
            strMsg = "License error -" & type1 & "-3"
            Return Nothing
        End Try
        'If BaseLicense is valid then ignore all other licenses
        If theInfo.typeFlag Then
            For Each type In theInfo.typeList
                retStr = Nothing
                For Each row In ds.Tables("MILICENSE").Rows
                    type1 = row("type")
                    orgid = row("orgId")
                    expires = row("expireDate")
                    count = row("count")
                    Dim isExpired As Boolean = Date.Today > expires
                    If orgid.Trim = MISession.getCurrentSession.sOrgId.Trim AndAlso type = type1 Then  'the key is not for another organization
                        retStr = row("key")
                        If isExpired Then
                            strMsg = "License error -" & type1 & "-0"
                            Return Nothing 'expired
                        End If

                        If type1 = 1 Then   'need to test for correct number of users, while baselicense is invalid
                            cnt = GetUserNumber(orgid)
                            If cnt > count Or cnt < 0 Then
                                strMsg = "License error -" & type1 & "-2"
                                Return Nothing
                            End If
                        End If
                    End If
                Next

                If retStr Is Nothing Then
                    strMsg = "License error -" & type & "-1"
                    Return Nothing
                End If
            Next
        Else        'one of these licenses must be valid. First found will be used all others ignored

            For Each type In theInfo.typeList
                retStr = Nothing
                strMsg = "License error -" & type & "-1"   'just licenses of this type are present (no valid license)
                For Each row In ds.Tables("MILICENSE").Rows
                    type1 = row("type")
                    orgid = row("orgId")
                    expires = row("expireDate")
                    count = row("count")

                    Dim isExpired As Boolean = Date.Today > expires
                    If orgid.Trim = MISession.getCurrentSession.sOrgId.Trim AndAlso type = type1 Then  'the key is not for another organization
                        retStr = row("key")
                        If isExpired Then
                            strMsg = "License error -" & type1 & "-0" 'expired
                            retStr = Nothing
                        End If

                        If type1 = 1 Then  'need to test for correct number of users
                            cnt = GetUserNumber(orgid)
                            If cnt > count Or cnt < 0 Then
                                strMsg = "License error -" & type1 & "-2"
                                retStr = Nothing
                            End If
                        End If
                        If retStr IsNot Nothing Then Return retStr
                    End If
                Next
            Next

        End If

        Return retStr
    End Function

    Private Function GetUserNumber(orgId As String) As Integer
        Try
            Dim ldr As New DB.DBBaseClass("MISBMM64", True, Nothing, "")
            Dim p1 As New SqlParameter("@orgId", SqlDbType.NVarChar, 12)
            p1.Value = orgId
            Dim lObj As Object = ldr.ExecuteQuery(gReturnType.Variant, "SELECT cnt = COUNT(*) FROM dbo.MIUSERMANAGER WHERE orgId = @orgId;", _
                                 CommandType.Text, "MISBMM64", New IDbDataParameter() {p1}, True, 5, 360, Nothing, Nothing, Nothing)

            If lObj IsNot Nothing Then Return CInt(lObj)
            Return -1   'Then count is zero
        Catch ex As Exception
            Return -1   'error in db
        End Try

    End Function

    Private Function PrepLic(ByRef row As DataRow, ByRef type As Integer, ByRef count As Integer, _
                             ByRef expires As Date, ByRef orgId As String, ByRef issued As Date, ByRef assignA As Boolean) As Boolean
        Try
            Dim prepStr As String = FromPrepString(row("key").trim)
            If prepStr Is Nothing Then Return False

            Dim arr() As String = prepStr.Split("-"c)
            If arr.Length <> 7 Then
                strMsg = "License error - -3"
                Return False 'invalid structure
            End If 'check for just in case a key was stored in the table

            Dim cI As New Globalization.CultureInfo("en-US", False)
            type = Integer.Parse(arr(1))
            expires = Convert.ToDateTime(arr(2), cI).Date
            count = Integer.Parse(arr(3))
            orgId = arr(4).Trim
            ' 10/27/2020 - License for this organization changed in the key.
            If orgId = "MISBMM" Then orgId = "MISBMM64"
            issued = Convert.ToDateTime(arr(5), cI).Date
            assignA = CBool(Convert.ToInt32(arr(6)))
            'in case a user hacks the database and changes any of the fields, the decrypted values are replaced from the key and not the 
            'value in the table. This value is encrypted in the key when a change is allowed

            If row("assignable") <> assignA Then row("assignable") = assignA
            If row("type") <> type Then row("type") = type
            If IsDBNull(row("orgId")) Then 'for backward compatablity
                row("orgId") = orgId
            ElseIf row("orgId") <> orgId Then
                row("orgId") = orgId
            End If

            If IsDBNull(row("expireDate")) Then 'for backward compatablity
                row("expireDate") = expires
            ElseIf row("expireDate") <> expires Then
                row("expireDate") = expires
            End If

            If row("count") <> count Then row("count") = count
        Catch ex As Exception
            strMsg = "License error - -3" 'Key is bad
            Return False
        End Try

        Return True
    End Function

    Private Function DoAssign(ByRef ds As DataSet) As String
        Dim str As String = Nothing
        Dim prepStr As String
        Dim userLCount As Integer
        Dim totalCount As Integer = 0
        Try
            Dim row As DataRow

            Dim count As Integer
            Dim type As Integer
            Dim expires As Date
            Dim orgId As String
            Dim assignA As Boolean

            For Each row In ds.Tables("MILICENSE").Rows     'do any decryption here for convenience and establish types
                prepStr = FromPrepString(row("key").trim)
                If prepStr Is Nothing Then
                    strMsg = "License error -1-3"
                    Return Nothing
                End If
                Dim arr() As String = prepStr.Split("-"c)
                If arr.Length <> 7 Then
                    strMsg = "License error -1-3"
                    Return Nothing
                End If

                If CDbl(arr(1)) = 1 Then        'Only do this for PEUSER
                    'assign new number (ASSUMES NO CONCURRENCY ISSUES IN THIS. Single user - but a few bat and this should be redone to assure
                    'that the proper offset number is used) We are just incrementing the last number to the new one assigned to this person
                    ' 1/9/2016 - TTP#1147. Change date to a date type instead of a string type.
                    Dim cI As New Globalization.CultureInfo("en-US", False)
                    type = Integer.Parse(arr(1))
                    expires = Convert.ToDateTime(arr(2), cI).Date
                    count = Integer.Parse(arr(3))
                    orgId = arr(4).Trim
                    ' 10/27/2020 - License for this organization changed in the key caused code failure.
                    If orgId = "MISBMM" Then orgId = "MISBMM64"
                    assignA = CBool(Convert.ToInt32(arr(6)))

                    If orgId = "MISBMM64" Then  'If this is that organization (and only it) then user assigned the entire MISBMM64 license
                        If Date.Today > expires Then    'The dates on all licenses are the same except this type licenses (which are per user)
                            strMsg = "License error -1-0"
                            Return Nothing
                        End If
                        userLCount = count
                        If count = 0 Then
                            strMsg = "License error -1-2"
                            Return Nothing
                        End If
                        str = row("key").trim
                        If row("count") <> count Then row("count") = count
                    Else    'for now we increment if possible DOES NOT TEST FOR EXISTING ID no concurrency controll here
                        totalCount += row("count")
                        If row("count") <> count Then
                            If assignA Then
                                arr(3) = row("count")   'only increment if it is allowed
                            Else
                                row("count") = count
                            End If
                            prepStr = arr(0) & "-" & arr(1) & "-" & arr(2) & "-" & arr(3) & "-" & arr(4) & "-" & arr(5) & "-" & arr(6)
                            row("key") = ToPrepString(prepStr)
                            If row("key") Is Nothing Then
                                strMsg = "License error -1 -3"
                                Return Nothing
                            End If
                        End If
                    End If

                    If IsDBNull(row("orgId")) Then 'for backward compatablity
                        row("orgId") = orgId
                    ElseIf row("orgId") <> orgId Then
                        row("orgId") = orgId
                    End If

                    If IsDBNull(row("expireDate")) Then 'for backward compatablity
                        row("expireDate") = expires
                    ElseIf row("expireDate") <> expires Then
                        row("expireDate") = expires
                    End If

                    If row("type") <> type Then row("type") = type
                    If row("assignable") <> assignA Then row("assignable") = assignA
                End If
            Next

            If userLCount = 0 Or totalCount > userLCount Then
                strMsg = "License error -1-2"
                Return Nothing
            End If

            If ds.Tables("MILICENSE").GetChanges IsNot Nothing Then
                Dim commands As New List(Of String)
                For Each row In ds.Tables("MILICENSE").GetChanges.Rows
                    commands.Add(String.Format("UPDATE MILICENSE SET type = {0}, orgId = {1}, expireDate = {2}, 
                            [count] = {3}, [key] = {4}, assignable = '{5}' WHERE entry = {6}; ",
                         row("type"), MIGlobalUtils.SQLEncode(row("orgId"), Nothing), MIGlobalUtils.SQLEncode(row("expireDate"), "yyyyMMdd"), row("count"), MIGlobalUtils.SQLEncode(row("key"), Nothing), row("assignable"), row("entry")))
                Next
                Dim ldr As New DB.DBBaseClass(Nothing, True, Nothing, "")   ' the server MUST be used in case the user is deleted
                If ldr.ExecuteNonQuery(commands, False, Nothing, 360, True, True, True) <= 0 Then   'the changes need to be stored on the server
                    strMsg = "License error -1-3"
                    Return Nothing
                End If
            End If

        Catch ex As Exception
            strMsg = "License error -1-3"
            Return Nothing
        End Try

        Return str
    End Function

    Private Function Get_BaseL() As String
        Try
            Dim ldr As New DB.DBBaseClass("MISBMM64", True, Nothing, "")
            Dim sCmd = "SELECT baseLicense FROM MISYSTEM"
            Dim obj As Object = ldr.ExecuteQuery(gReturnType.Variant, sCmd, CommandType.Text, "MISYSTEM", Nothing, True, 5, 360, Nothing, Nothing, Nothing)

            If obj IsNot Nothing Then Return obj.ToString.Trim
            strMsg = "License error - -4"       'must select this table for base license
            Return Nothing

        Catch ex As Exception            'SQL error in code, DB corrupted or incorrect table selection
            strMsg = "License error - -4"    'SQL Server error
            Return Nothing
        End Try

    End Function

    Private Function CreateKeyVector() As Boolean
        'The key and vector is what allows encrypted data in a key saved in the MILICENSE table to be only .used or changed
        'if it has been validated. The BaseLicense key is the only key that generates the correct key. If the hacker changes anything
        'in the base license key then a different vector and/or key will be generated and not match the ones generated by the key. 
        'All of the encrypted values have been encrypted with the key and returning to the correct human readable format is 
        'impossible without a valid vector and key.

        Dim Secret As String
        Dim BasL As String = Get_BaseL()
        Secret = Get_Addr(BasL)         'If the mac address can be changed in BIOS then does not matter because this value is used to test the baseLicense key
        'this key is encrypted and stored on the server within the base license key.
        If Secret Is Nothing Or BasL Is Nothing Then Return False

        Secret = Secret.Trim
        BasL = BasL.Trim
        Dim localKey() As Byte = New Byte(Secret.Length - 1) {}
        Dim localVector() As Byte = New Byte(BasL.Length - 1) {}

        Dim eEncoder As New System.Text.ASCIIEncoding
        Dim byteOffset As Integer = 0
        eEncoder.GetBytes(Secret, byteOffset, Secret.Length, localKey, byteOffset)
        eEncoder.GetBytes(BasL, byteOffset, BasL.Length, localVector, byteOffset)

        Dim SHA1Provider As New System.Security.Cryptography.SHA1CryptoServiceProvider
        Dim byteKey() As Byte = SHA1Provider.ComputeHash(localKey)
        Dim byteVector() As Byte = SHA1Provider.ComputeHash(localVector)

        For byteOffset = 0 To 7
            TheKey(byteOffset) = byteKey(byteOffset)
            TheVector(byteOffset) = byteVector(byteOffset)
        Next

        Return True
    End Function

    Private Function FromPrepString(ByVal strT As String) As String

        Try
            Dim Messageb() As Byte = Convert.FromBase64String(strT)
            Using des As System.Security.Cryptography.DESCryptoServiceProvider = New System.Security.Cryptography.DESCryptoServiceProvider()
                Using dedecrypt As System.Security.Cryptography.ICryptoTransform = des.CreateDecryptor(TheKey, TheVector)
                    Using msDec As IO.MemoryStream = New IO.MemoryStream()
                        Using csDec As System.Security.Cryptography.CryptoStream = New System.Security.Cryptography.CryptoStream(msDec, dedecrypt, System.Security.Cryptography.CryptoStreamMode.Write)
                            csDec.Write(Messageb, 0, Messageb.Length)
                            csDec.FlushFinalBlock()
                            strT = System.Text.Encoding.UTF8.GetString(msDec.ToArray)
                        End Using
                    End Using
                End Using
            End Using
        Catch ex As Exception
            strMsg = "License error - -3"
            Return Nothing      'can't reproduce key. May have been fiddled with
        End Try

        Return strT
    End Function

    Private Function ToPrepString(ByVal strT As String) As String    'Encrypt the string and comvert it to a string to save

        Try
            Dim MessageB() As Byte = System.Text.Encoding.UTF8.GetBytes(strT)

            Using des As System.Security.Cryptography.DESCryptoServiceProvider = New System.Security.Cryptography.DESCryptoServiceProvider()
                Using enencrypt As System.Security.Cryptography.ICryptoTransform = des.CreateEncryptor(TheKey, TheVector)
                    Using msEnc As IO.MemoryStream = New IO.MemoryStream()
                        Using csEnc As System.Security.Cryptography.CryptoStream = New System.Security.Cryptography.CryptoStream(msEnc, enencrypt, System.Security.Cryptography.CryptoStreamMode.Write)
                            csEnc.Write(MessageB, 0, MessageB.Length)
                            csEnc.FlushFinalBlock()
                            strT = Convert.ToBase64String(msEnc.ToArray)
                        End Using
                    End Using
                End Using
            End Using
        Catch ex As Exception
            strMsg = "License error - -3"
            Return Nothing      'can't reproduce key. May have been fiddled with
        End Try

        Return strT
    End Function

    Private Function Get_Addr(Optional serNum As String = Nothing) As String
        Dim Secret As String
        Try     'this key had to be used in Windows 7 to be consistent. A switch to only use BIOS key was disabled.

            Secret = MIGlobalUtils.GetMacAddress(MISettings.GetValue(MISettings.SettingName.ConstSecretKey, Nothing), serNum)
            If Secret IsNot Nothing Then
                If String.IsNullOrWhiteSpace(MISettings.GetValue(MISettings.SettingName.ConstSecretKey, Nothing)) OrElse Secret = MISettings.GetValue(MISettings.SettingName.ConstSecretKey, Nothing) Then Return Secret
            End If

        Catch ex As Exception
        Finally
            strMsg = "License error - -3"
            Secret = Nothing
        End Try
        Return Secret
    End Function

    Private Sub ConstructTypeList()
        TypeList.Clear()
        Dim ty As New ArrayList
        'MIPOH
        ty.Add(gLicenseTypes.FacilityCode)
        TypeList.Add("MIPOH", New LicenseTestInfo(ty, False))
        'MIWebService
        ty = New ArrayList
        ty.Add(gLicenseTypes.serverlicense)
        ty.Add(gLicenseTypes.ProcessingUser)
        TypeList.Add("MIWebService", New LicenseTestInfo(ty, True))
        'Local user validate
        ty = New ArrayList
        ty.Add(gLicenseTypes.serverlicense)
        ty.Add(gLicenseTypes.ProcessingUser)
        TypeList.Add("LocalUserValidate", New LicenseTestInfo(ty, True))

        'MIBINQ
        ty = New ArrayList
        ty.Add(gLicenseTypes.ConsumptionReports)
        TypeList.Add("MIBINQ", New LicenseTestInfo(ty, False))

        'MIXPEND
        ty = New ArrayList
        ty.Add(gLicenseTypes.AXBase)
        ty.Add(gLicenseTypes.MEBase)
        ty.Add(gLicenseTypes.XEBase)
        ty.Add(gLicenseTypes.ABBase)
        ty.Add(gLicenseTypes.PTBase)
        ty.Add(gLicenseTypes.QBBase)
        ty.Add(gLicenseTypes.WVBase)
        ty.Add(gLicenseTypes.SAPBase)
        ty.Add(gLicenseTypes.IntacctBase)
        ty.Add(gLicenseTypes.QBOBase)
        TypeList.Add("MIXPEND", New LicenseTestInfo(ty, False))

        'TestforUser
        ty = New ArrayList
        ty.Add(gLicenseTypes.ProcessingUser)
        TypeList.Add("AssignUserLicenses", New LicenseTestInfo(ty, False))

        'POLicenseValidate
        ty = New ArrayList
        ty.Add(gLicenseTypes.FacilityCode)
        TypeList.Add("POLicenseValidate", New LicenseTestInfo(ty, False))

        'BinsLicenseValidate
        ty = New ArrayList
        ty.Add(gLicenseTypes.ConsumptionReports)
        TypeList.Add("BinsLicenseValidate", New LicenseTestInfo(ty, False))

        'SBALicenseValidate Sage BA
        ty = New ArrayList
        ty.Add(gLicenseTypes.ABBase)
        TypeList.Add("SBALicenseValidate", New LicenseTestInfo(ty, False))

        'QBLicenseValidate
        ty = New ArrayList
        ty.Add(gLicenseTypes.QBBase)
        TypeList.Add("QBLicenseValidate", New LicenseTestInfo(ty, False))

        'IntacctLicenseValidate
        ty = New ArrayList
        ty.Add(gLicenseTypes.IntacctBase)
        TypeList.Add("IntacctLicenseValidate", New LicenseTestInfo(ty, False))
        ' 10/21/2020 - new license for QBO
        'QBOLicenseValidate
        ty = New ArrayList
        ty.Add(gLicenseTypes.QBOBase)
        TypeList.Add("QBOLicenseValidate", New LicenseTestInfo(ty, False))

        'SimplyLicenseValidate
        ty = New ArrayList
        ty.Add(gLicenseTypes.WVBase)
        TypeList.Add("SimplyLicenseValidate", New LicenseTestInfo(ty, False))

        'AdagioLicenseValidate
        ty = New ArrayList
        ty.Add(gLicenseTypes.MEBase)
        TypeList.Add("AdagioLicenseValidate", New LicenseTestInfo(ty, False))

        'ManAcctLicenseValidate
        ty = New ArrayList
        ty.Add(gLicenseTypes.XEBase)
        TypeList.Add("ManAcctLicenseValidate", New LicenseTestInfo(ty, False))
        'ServerLicenseValidate
        ty = New ArrayList
        ty.Add(gLicenseTypes.serverlicense)
        TypeList.Add("ServerLicenseValidate", New LicenseTestInfo(ty, False))

        ' SAP
        ty = New ArrayList
        ty.Add(gLicenseTypes.SAPBase)
        TypeList.Add("SAPLicenseValidate", New LicenseTestInfo(ty, False))

        'PeachtreeLicenseValidate
        ty = New ArrayList
        ty.Add(gLicenseTypes.PTBase)
        TypeList.Add("PeachtreeLicenseValidate", New LicenseTestInfo(ty, False))

        'MSSBF
        ty = New ArrayList
        ty.Add(gLicenseTypes.MSSBFBase)
        TypeList.Add("MSSBFLicenseValidate", New LicenseTestInfo(ty, False))

        'AccpacLicenseValidate
        ty = New ArrayList
        ty.Add(gLicenseTypes.AXBase)
        TypeList.Add("AccpacLicenseValidate", New LicenseTestInfo(ty, False))
        ' Bar Coding
        ty = New ArrayList
        ty.Add(gLicenseTypes.BarCoding)
        TypeList.Add("BarCodingValidate", New LicenseTestInfo(ty, False))

        ' Labor Tracking
        ty = New ArrayList
        ty.Add(gLicenseTypes.LaborTracking)
        TypeList.Add("LaborTrackingValidate", New LicenseTestInfo(ty, False))
        ' Shop Floor
        ty = New ArrayList
        ty.Add(gLicenseTypes.ShopFloor)
        TypeList.Add("ShopFloorValidate", New LicenseTestInfo(ty, False))
        ' Custom Reports
        ty = New ArrayList
        ty.Add(gLicenseTypes.CustomReports)
        TypeList.Add("CustomReportsValidate", New LicenseTestInfo(ty, False))
        ' Mobile Devices
        ty = New ArrayList
        ty.Add(gLicenseTypes.MobileDevices)
        TypeList.Add("MobileDevicesValidate", New LicenseTestInfo(ty, False))
        ' API Use
        ty = New ArrayList
        ty.Add(gLicenseTypes.APIUse)
        TypeList.Add("APIUseValidate", New LicenseTestInfo(ty, False))

    End Sub

End Class
End Namespace
