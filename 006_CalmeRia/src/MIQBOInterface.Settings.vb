' The option XML names and cache keys SaveTokenAndCheckAccess uses, as the rest of the QBO
' connector spells them ("optXml", the AcctQBO* elements, the "QBOSites" and "QBOTaxCodes" keys).
Partial Public Class MIQBOInterface
    Inherits MIAccountingInterface

    ''' <summary>
    ''' The option XML elements that hold the connection; each is written by its name.
    ''' </summary>
    Private Enum QBOOptionSetting
        AcctQBOIsConnected
        AcctQBOAccessToken
        AcctQBORefreshToken
        AcctQBORealmID
        AcctQBOTokenIssueDate
    End Enum

    Private Const OPTIONXMLFIELD As String = "optXml"
    Private Const QBOSites As String = "QBOSites"
    Private Const QBOTaxCodes As String = "QBOTaxCodes"

End Class
