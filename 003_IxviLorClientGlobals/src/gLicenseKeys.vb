''' <summary>
''' Licences named by key, for MIPermissions.CheckLicense(sLicenseKey): each is the gLicenseTypes
''' licence it stands for. 008's WebBrowserCtl checks both before it opens an EXT page in the
''' new browser control.
''' </summary>
Public Enum gLicenseKeys
    IC_EXTInfoCenter = gLicenseTypes.EXT
    AnyFiddler = gLicenseTypes.EXT ' WebBrowserCtl: the same EXT licence gates the new browser
End Enum
