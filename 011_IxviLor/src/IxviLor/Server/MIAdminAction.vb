Namespace IxviLor.Server

    ''' <summary>
    ''' The admin operations of MISrcDbManager.DoAdminService, numbered as gAdminOps: the client
    ''' sends the gAdminOps number and the server matches it here by the same order.
    ''' </summary>
    Public Enum MIAdminAction
        AdminCreateDB                '0
        AdminInitSystem              '1
        AdminInitCompany             '2
        AdminDeleteDB                '3
        AdminBackupDB                '4
        AdminRestoreBackup           '5
        AdminGetDBList               '6
        AdminGetLoggedInUsers        '7
        AdminLoadSampleData          '8
        AdminGetBackups              '9
        AdminResetWebServices        '10
        AdminSetLicenses             '11
        AdminRawReadTable            '12
        AdminUpdateUserLicenses      '13
        AdminExecuteSQLScript        '14
        AdminSetNewExpDates          '15
        AdminUpdateCompanyInfo       '16
        AdminActivateServer          '17
        AdminInitTable               '18
        MigrateDB                    '19
        AdminDropTable               '20
        AdminGetSysInfo              '21
        AdminGetDefaultBackupFolder  '22
        AdminResetUserLogin          '23
        AdminGetIxviLorAlerts        '24
        AdminGetFedCurrencyRates     '25
        AdminEmptyCompany            '26
        AdminPushAlertServiceStatus  '27
        AdminGetSHAZAMLicenses       '28
        AdminUpdateSHAZAMLicense     '29
        Downgrade                    '30
        AzureGetBackups              '31
        DBExists                     '32
        GetRestoreStatus             '33
        GetOptionRecord              '34
        SaveOptionRecord             '35
    End Enum

    ''' <summary>
    ''' Admin operation numbers that name the process of a running operation ("AdminService" and
    ''' the number); gAdminOps gives the values.
    ''' </summary>
    Public Enum AdminService
        asLoadSampleData = IxviLor.Globals.gAdminOps.LoadSampleData ' MISrcDbManager.LoadSampleData
    End Enum

End Namespace
