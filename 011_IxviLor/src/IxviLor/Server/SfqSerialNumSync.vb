Imports IxviLor.Globals

Namespace IxviLor.Server

    ''' <summary>
    ''' Brings a company's query-licence serial numbers in step with the system database:
    ''' orgLicenses lists the company users whose MIUSER serial number no longer has a licence in
    ''' MISFQLICENSES (their serial number is cleared in the company database); userLicenses lists
    ''' the users that hold a licence in MISFQLICENSES but have no serial number in the company
    ''' (the licence is freed in the system database). The Add* methods build those statements.
    ''' </summary>
    Public Class SfqSerialNumSync

        Public orgId As String
        Public orgLicenses As List(Of String)
        Public userLicenses As List(Of String)
        Public statements As List(Of String)

        ''' <summary>
        ''' Adds the statement, run in the company database, that clears userId's serial number.
        ''' </summary>
        Public Sub AddOrgStatements(ByVal userId As String)
            statements.Add(String.Format("UPDATE MIUSER SET SFQSerialNum = NULL WHERE userId = {0}; ", MIGlobalUtils.SQLEncode(userId, Nothing)))
        End Sub

        ''' <summary>
        ''' Adds the statement, run in the system database, that frees the licence userId holds in
        ''' this company.
        ''' </summary>
        Public Sub AddUserStatements(ByVal userId As String)
            statements.Add(String.Format("UPDATE MISFQLICENSES SET userId = NULL WHERE orgId = {0} AND userId = {1}; ", MIGlobalUtils.SQLEncode(orgId, Nothing), MIGlobalUtils.SQLEncode(userId, Nothing)))
        End Sub

    End Class

End Namespace
