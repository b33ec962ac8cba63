Imports IxviLor.Client.MISourceComponent

Imports IxviLor.ClientGlobals
Imports IxviLor.Auth
Imports IxviLor.NetControlLibrary
Imports NetControlLib
Imports System.ComponentModel.DataAnnotations
Imports CalmeRia

Imports IxviLor.TblDefManager
Imports System.Threading
Imports IxviLor.ClientGlobals.ClientGlobalsClass

<CLSCompliant(True)>
Partial Public Class MI_IAPI

    Private Const noTransferToSalesMessage As String = "Cannot Transfer to Sales - either the accounting interface is not configured, or Inventory Control is switched off!"
    ''' <summary>
    ''' Holds the sign-on to the company database. The constructor always creates it, and loggedOn,
    ''' CompanyName, EncryptedPassword and ResetLogin all read or call through it.
    ''' </summary>
    Private connection As IxviLorConnection = Nothing
    Private useAccountingInterface As Boolean
    ''' <summary>
    ''' One collector is shared with the connection, which receives it in the constructor. Public
    ''' methods clear it on entry, so Errors and AnyErrors describe only the most recent call.
    ''' </summary>
    Private errorCollector As ErrorCollection = New ErrorCollection
    Private physicalPath As String = ""
    Private serverURL As String
    ''' <summary>
    ''' Shared by every instance in the process. It starts signaled and is AutoReset, so each
    ''' successful WaitOne lets exactly one waiter through and leaves the event unsignaled until
    ''' something calls Set.
    ''' </summary>
    Private Shared accountingInterfaceWaitHandle As EventWaitHandle = New EventWaitHandle(True, System.Threading.EventResetMode.AutoReset)

    Private srcXCHK As IxviLor.Client.MISourceComponent.MISourceComponent
    Private srcXMOPC As IxviLor.Client.MISourceComponent.MISourceComponent
    Private srcItemInfo As IxviLor.Client.MISourceComponent.MISourceComponent
    ''' <summary>
    ''' Built on first use through srcStdTbls and then kept. ReadTable reads every table through
    ''' this one source, so its dataset and cached tables persist between calls on the same
    ''' instance.
    ''' </summary>
    Private _srcStdTbls As IxviLor.Client.MISourceComponent.MISourceComponent
    Private _standardTableDefs As MIStandardTableDefs.MIStandardTableDefs
    Private srcPIB As IxviLor.Client.MISourceComponent.MISourceComponent

    ''' <summary>
    ''' This flag and the option fields below are filled only by Logon, from company options,
    ''' license checks and permission checks. They are exposed read-only, and until a successful
    ''' Logon they hold the defaults set here.
    ''' </summary>
    Private bBinTracking As Boolean = False
    Private bBinRequired As Boolean = False
    Private bJobTracking As Boolean = False
    Private bJobEntryRequired As Boolean = False
    Private bAllowAutoBuildOverride As Boolean = False
    Private bSerialLotTracking As Boolean = False
    Private bSerialLotTrackingWIP As Boolean = False
    Private bMultiCurrency As Boolean = False
    Private sHomeCurrency As String = Nothing
    Private sCurrencySymbol As String = ""
    Private bManufacturingOrders As Boolean = False
    Private bWorkOrders As Boolean = False
    Private bPurchaseOrders As Boolean = False
    Private bShopFloor As Boolean = False
    Private bBOMRevisions As Boolean = False
    Private iQuantityPrecision As Integer = 0
    Private iMonetaryPrecision As Integer = 0
    Private iMonetaryTotalPrecision As Integer = 0
    ''' <summary>
    ''' Assigning Nothing to an enum field gives it the enum's zero value. The same holds for
    ''' eAccountingInterface, which stays at zero unless Logon runs with the accounting interface
    ''' enabled.
    ''' </summary>
    Private eCostMethod As gCostMethod = Nothing
    Private eAccountingInterface As gAcctModules = Nothing
    Private bCanTransferToSales As Boolean = False
    Private bSalesMultiLocation As Boolean = False
    Private bCanUpdateSalesOrders As Boolean = False
    Private itSerialIdInc As IncrementType = IncrementType.None
    Private itLotIdInc As IncrementType = IncrementType.None
    Private sItemMask As String = Nothing
    Private sReferenceMask As String = Nothing
    Private sPickMask As String = Nothing
    Private sSalesMask As String = Nothing
    Private sLotMask As String = Nothing
    Private sSerialMask As String = Nothing
    Private sBinMask As String = Nothing
    ''' <summary>
    ''' Stays 25 until Logon replaces it with MIConfigManager.GetPageSize(True).
    ''' </summary>
    Private dPageSize As Integer = 25
    Public LastTransLogInfo As LastTransInfo = New LastTransInfo

    ''' <summary>
    ''' Creates the table definitions on first access and returns the same object afterwards, so
    ''' grid column definitions are built once per instance.
    ''' </summary>
    Private ReadOnly Property standardTableDefs As MIStandardTableDefs.MIStandardTableDefs
        Get
            If _standardTableDefs Is Nothing Then
                _standardTableDefs = New MIStandardTableDefs.MIStandardTableDefs()
            End If
            Return _standardTableDefs
        End Get
    End Property

    ''' <summary>
    ''' Builds the source from the cached definitions on first access. Every later ReadTable call
    ''' reuses the source and the dataset it fills.
    ''' </summary>
    Private ReadOnly Property srcStdTbls As IxviLor.Client.MISourceComponent.MISourceComponent
        Get
            If _srcStdTbls Is Nothing Then
                _srcStdTbls = standardTableDefs.ConstructSource()
            End If
            Return _srcStdTbls
        End Get
    End Property

    ''' <summary>
    ''' Reports the connection's own state, not anything cached in this class. After a logoff, the
    ''' option properties still return their last loaded values while this returns the connection's
    ''' current answer.
    ''' </summary>
    Public ReadOnly Property loggedOn as Boolean
        Get
            Return connection.loggedOn
        End Get
    End Property

    Public ReadOnly Property CompanyName as String
        Get
            Return connection.CompanyID
        End Get
    End Property

    Public ReadOnly Property EncryptedPassword As String
        Get
            Return connection.EncryptedPassword
        End Get
    End Property


    ''' <summary>
    ''' Evaluated at the time it is read. Because each public method clears errors first, it
    ''' reflects only the last call made.
    ''' </summary>
    Public ReadOnly Property AnyErrors() As Boolean
        Get
            Return CheckForErrors()
        End Get
    End Property

    Public ReadOnly Property Errors() As List(Of ErrorInfo)
        Get
            Return errorCollector.GetList
        End Get
    End Property

    Private Sub ClearErrors()
        errorCollector.Clear()
    End Sub


    Private Sub AddError(ByVal message As String)
        errorCollector.Add(message)
    End Sub

    ''' <summary>
    ''' The error table is only read here; its contents are handed to the shared collector, so
    ''' source-component errors appear alongside this class's own messages.
    ''' </summary>
    Private Sub ConvertErrors(ByRef errorTable As DataTable)
        errorCollector.Add(errorTable)
    End Sub

    Private Function CheckForErrors() As Boolean
        Return errorCollector.CheckForErrors()
    End Function

    ''' <summary>
    ''' Only builds the connection object and stores settings; no database work happens until Logon.
    ''' Passing errorCollector to the connection lets its failures surface through Errors. A handler
    ''' for MIConfigManager.SaveUserConfigTrigger is also registered so saveUserConfig runs when
    ''' that event fires.
    ''' </summary>
    Public Sub New(serverURL As String, companyName As String, userName As String, userPwd As String, useAccountingInterface As Boolean, compatabilityVersion As String, macAddress As String, physicalPath As String)
        connection = New IxviLorConnection(serverURL, companyName, userName, userPwd, errorCollector, compatabilityVersion, macAddress)
        Me.useAccountingInterface = useAccountingInterface
        Me.physicalPath = physicalPath
        Me.serverURL = serverURL

        ' add handler so we can save the user config on the app
        AddHandler MIConfigManager.SaveUserConfigTrigger, AddressOf saveUserConfig
    End Sub

    ''' <summary>
    ''' Returns True without connecting when no connection object exists. Otherwise the order is:
    ''' connect, reject a mismatched database version, then load every cached option. The options
    ''' are read only after the version check passes.
    ''' </summary>
    Public Function Logon(Optional isWebApp as Boolean = False) as Boolean
        ClearErrors()
        If connection Is Nothing Then
            Return True
        End If
        Try
            If Not connection.Connect(isWebApp) Then
                Return False
            End If

            ' add check for version mismatch here
            Dim dbVersion = ConvertToString(MIConfigManager.Options("versVer"))
            ' The stored "versVer" option is parsed with System.Version. A malformed value throws
            ' inside the Try, which records the message and logs off.
            If Not VERSIONS.SameAsCurrentMigrationDBVersion(New System.Version(dbVersion)) Then
                ' Only the label differs by caller: "EXT" for web apps, "SBM" otherwise. Both
                ' report the stored database version against the current migration version.
                Dim errMsg = $"Database version is {dbVersion} and Current {If(isWebApp, "EXT", "SBM")} version is {VERSIONS.GetCurrentMigrationDBVersion()}.  Cannot login!"
                AddError(errMsg)
                ' A web caller stays connected after a mismatch, while any other caller is logged
                ' off before False is returned. Either way, no option fields are loaded.
                If Not isWebApp Then
                    ' if copy DB from incompatible release and force login from SBM
                    DoLogoff()
                End If
                Return False
            End If


            ' Licensed features need both the company switch and the license. For example,
            ' binTrackSw on but no BinTracking license leaves BinTracking False.
            bBinTracking = GetBooleanOption("binTrackSw") AndAlso MIPermissions.CheckLicense(gLicenseTypes.BinTracking, False, Nothing)
            bJobTracking = GetBooleanOption("jobTrackSw")
            Dim jobReq As Boolean = GetBooleanOption("jobReqSw")
            ' Entry is required only when job tracking itself is on, so jobReqSw alone has no
            ' effect.
            bJobEntryRequired = bJobTracking AndAlso jobReq
            Dim allowOverride As Boolean = GetBooleanOption("stAutoBldSw")
            ' The company switch must allow override and the signed-on user must also hold
            ' ALLOW_OVERRIDE_AUTOBUILD.
            bAllowAutoBuildOverride = (allowOverride AndAlso MIPermissions.CheckPermission(IxviLor.Globals.gPermissions.StockTransAutoBuild, False))
            Dim tempBool As Boolean = GetBooleanOption("lotTrackSw")
            bSerialLotTracking = tempBool AndAlso MIPermissions.CheckLicense(gLicenseTypes.SLT, False, Nothing)
            Dim tempBool2 As Boolean = GetBooleanOption("lotTrackWipSw")
            ' WIP tracking is gated by the same SerialLotTracking license as ordinary serial/lot
            ' tracking, but uses its own switch.
            bSerialLotTrackingWIP = tempBool2 AndAlso MIPermissions.CheckLicense(gLicenseTypes.SLT, False, Nothing)
            bMultiCurrency = GetBooleanOption("multiCurSw")
            sHomeCurrency = GetStringOption("homeCur")
            sCurrencySymbol = GetCurrencySymbol()
            bManufacturingOrders = MIPermissions.CheckLicense(gLicenseTypes.ManufacturingOrders, False, Nothing)
            bPurchaseOrders = MIPermissions.CheckLicense(gLicenseTypes.PurchaseOrders, False, Nothing)
            bShopFloor = MIPermissions.CheckLicense(gLicenseTypes.ShopFloor, False, Nothing)
            ' Work orders are gated by a numeric permission checked directly, not by a license.
            bWorkOrders = MIPermissions.CheckPermission(53, False)
            bBOMRevisions = GetBooleanOption("bomRevSw")
            iQuantityPrecision = GetIntegerOption("qdec")
            iMonetaryPrecision = GetIntegerOption("mdec")
            iMonetaryTotalPrecision = GetIntegerOption("tdec")
            eCostMethod = ConvertToInternalCostMethod(MIConfigManager.Options("costMethod"))
            ' CType does not validate enum values, so a stored number with no matching
            ' IncrementType member is kept as that raw number.
            itSerialIdInc = CType(GetIntegerOption("srlIdInc"), IncrementType)
            itLotIdInc = CType(GetIntegerOption("lotIdInc"), IncrementType)
            ' Found by plain substring match in the optXML text, so only that exact element text
            ' counts; any other spacing or value reads as False. This flag does not depend on
            ' BinTracking or its license.
            bBinRequired = (GetStringOption("optXML").Contains("<binReqSw>1</binReqSw>"))
            sItemMask = GetStringOption("itemFmt")
            sReferenceMask = GetStringOption("refFmt")
            sPickMask = GetStringOption("pickFmt")
            sSalesMask = GetStringOption("salesFmt")
            sLotMask = GetStringOption("lotFmt")
            sSerialMask = GetStringOption("srlFmt")
            sBinMask = GetStringOption("binFmt")
            dPageSize = MIConfigManager.GetPageSize(True)
            ' The three sales flags are set only on this path. Without the accounting interface
            ' they stay False from construction.
            If useAccountingInterface Then
                ' All accounting-module work in Logon runs between WaitForOtherThreads and
                ' ReleaseOtherThreads.
                WaitForOtherThreads()
                Try
                eAccountingInterface = GetAccountingModuleOption("acctModule")
                ' When the interface cannot be loaded, or loads as Nothing, the sales flags keep
                ' whatever values they already held.
                If CanLoadAccountingInterface() Then
                    ' The interface is disposed as soon as its capabilities are read; only the
                    ' three Boolean answers are kept.
                    Using acctInterface = LoadAccountingInterface()
                        If acctInterface IsNot Nothing Then
                            ' Needs both the icFeedSw switch and the interface's support. This
                            ' flag later decides whether the transfer-to-sales types appear in
                            ' AllowedTransactions.
                            bCanTransferToSales = GetBooleanOption("icFeedSw") AndAlso acctInterface.CanTransferToSales
                            bSalesMultiLocation = acctInterface.CanSpecifySalesLocation(isWebApp)
                            bCanUpdateSalesOrders = MIAccountingInterface.CanDo(gAcctXfcCapability.updateSalesOrders, acctInterface)
                        End If
                    End Using
                End If
                Finally
                ReleaseOtherThreads()
                End Try
            End If
            Return True
        Catch ex As Exception
            ' Any exception while connecting or loading options is recorded, and the session is
            ' logged off. Fields assigned before the failure keep their new values.
            AddError(ex.Message)
            DoLogoff()
            Logon = False
        End Try
    End Function

    ''' <summary>
    ''' Without useForce, it acts only when logged on. Only a forced logoff with the accounting
    ''' interface enabled also logs off the accounting module, and that happens before the
    ''' connection itself is logged off.
    ''' </summary>
    Public Sub Logoff(Optional useForce as Boolean = false)
        ClearErrors()
        If connection IsNot Nothing AndAlso (loggedOn Or useForce) Then
            If useAccountingInterface AndAlso useForce Then
                WaitForOtherThreads()
                Try
                If CanLoadAccountingInterface() Then
                    Using acctInterface = LoadAccountingInterface()
                        If acctInterface IsNot Nothing Then acctInterface.LogOff(True)
                    End Using
                End If
                Finally
                ReleaseOtherThreads()
                End Try
            End If
            DoLogoff()
        End If
    End Sub

    Public Sub ResetLogin()
        connection.ResetLogin()
    End Sub

    ''' <summary>
    ''' A fixed string for this API, separate from the database version that Logon compares.
    ''' </summary>
    Public Function APIVersion() As String
        Return "6.4.7.5"
    End Function

    Private Function GetCurrencySymbol() as String
        ' Returns an empty symbol when MIConfigManager.HomeCCD is Nothing; otherwise it uses that
        ' record's "symbol" value.
        if MIConfigManager.HomeCCD isnot nothing Then
            Return CStr(MIConfigManager.HomeCCD("symbol"))
        Else
            Return ""
        End If
    End Function

    Public Function InstalledOptions() as List(Of OptionInfo)
        ClearErrors()
        Dim flagLoggedOn As Boolean = False
        If Not loggedOn Then
            ' Signs on just for this call when needed and remembers that it did, so it signs off
            ' at the end. An existing session is left open. A failed sign-on returns Nothing, with
            ' the reason in Errors.
            If Not Logon() Then Return Nothing
            flagLoggedOn = True
        End If
        Dim srcLicenses As IxviLor.Client.MISourceComponent.MISourceComponent
        ' A one-off source reading the whole MILICENSE table read-only, separate from the cached
        ' standard-table source.
        srcLicenses = New IxviLor.Client.MISourceComponent.MISourceComponent
        Dim literal As New IxviLor.Client.MISourceComponent.MyStructureClass
        literal.TableName = "MILICENSE"
        literal.IsReadOnly = True
        literal.PageSize = -1
        srcLicenses.ListCollection.Add(literal)
        srcLicenses.CreateDataSet(False, False)
        Dim optionslist as New List(Of OptionInfo)
        ' Produces one OptionInfo per license row in table order, with no merging of repeated
        ' types.
        For Each licenseRow As DataRow In srcLicenses.DS.Tables("MILICENSE").Rows
            Dim option1 = New OptionInfo()
            option1.licenseType = ConversionUtilities.ConvertToInternalLicenseType(licenseRow("type"))
            option1.description = MITblDefManager.GetPresentsString(MITblDefManager.GetFieldDef("MILICENSE", "type", True), ConversionUtilities.ConvertToInteger(licenseRow("type")))
            option1.numberAllowed = ConversionUtilities.ConvertToInteger(licenseRow("count"))
            ' ToShortDateString formats with the current culture, so the expiration text varies by
            ' machine settings.
            option1.expiration = ConversionUtilities.ConvertToDate(licenseRow("expireDate")).ToShortDateString
            Dim acctModule As gAcctModules = GetAccountingModuleOption("acctModule")
            ' Integration licenses count as enabled only when the configured accounting module
            ' matches; for example, a QB license row with acctModule set to Sage gives enabled
            ' False. Bin and serial/lot licenses follow their company switch, and every other type
            ' is True.
            Select Case ConvertToInternalLicenseType(licenseRow("type"))
                Case gLicenseTypes.ICCIntegration
                    option1.enabled = (CInt(acctModule) = CInt(gAcctModules.SO_Cloud))
                Case gLicenseTypes.AcctQuickBooks
                    option1.enabled = (CInt(acctModule) = CInt(gAcctModules.QuickBooks))
                Case gLicenseTypes.AcctAccpac
                    option1.enabled = (CInt(acctModule) = CInt(gAcctModules.Accpac))
                Case gLicenseTypes.AcctSAP
                    option1.enabled = (CInt(acctModule) = CInt(gAcctModules.SAP))
                Case gLicenseTypes.BinTracking
                    option1.enabled = GetBooleanOption("binTrackSw")
                Case gLicenseTypes.SLT
                    option1.enabled = GetBooleanOption("lotTrackSw")
                Case Else
                    option1.enabled = True
            End Select
            optionslist.Add(option1)
        Next
        ' Logs off only when this call did the sign-on.
        If flagLoggedOn Then
            DoLogoff()
        End If
        Return optionslist

    End Function

    Public ReadOnly Property BinTracking() As Boolean
        Get
            Return bBinTracking
        End Get
    End Property

    ''' <summary>
    ''' Comes from the optXML text alone and can be True even when BinTracking is False.
    ''' </summary>
    Public ReadOnly Property BinRequired() As Boolean
        Get
            Return bBinRequired
        End Get
    End Property

    Public ReadOnly Property JobTracking() As Boolean
        Get
            Return bJobTracking
        End Get
    End Property

    Public ReadOnly Property JobEntryRequired() As Boolean
        Get
            Return bJobEntryRequired
        End Get
    End Property

    Public ReadOnly Property SerialIdInc() As IncrementType
        Get
            Return itSerialIdInc
        End Get
    End Property

    Public ReadOnly Property LotIdInc() As IncrementType
        Get
            Return itLotIdInc
        End Get
    End Property

    Public ReadOnly Property ItemMask() As String
        Get
            Return sItemMask
        End Get
    End Property
    Public ReadOnly Property ReferenceMask() As String
        Get
            Return sReferenceMask
        End Get
    End Property
    Public ReadOnly Property PickMask() As String
        Get
            Return sPickMask
        End Get
    End Property
    Public ReadOnly Property SalesMask() As String
        Get
            Return sSalesMask
        End Get
    End Property
    Public ReadOnly Property LotMask() As String
        Get
            Return sLotMask
        End Get
    End Property
    Public ReadOnly Property SerialMask() As String
        Get
            Return sSerialMask
        End Get
    End Property
    Public ReadOnly Property BinMask() As String
        Get
            Return sBinMask
        End Get
    End Property

    Public ReadOnly Property AutoBuildAllowed() As Boolean
        Get
            Return bAllowAutoBuildOverride
        End Get
    End Property

    Public ReadOnly Property SerialLotTracking() As Boolean
        Get
            Return bSerialLotTracking
        End Get
    End Property

    ''' <summary>
    ''' False unless the instance was built with the accounting interface enabled and Logon loaded
    ''' that interface successfully.
    ''' </summary>
    Public ReadOnly Property TransferToSalesEnabled() As Boolean
        Get
            Return bCanTransferToSales
        End Get
    End Property

    Public ReadOnly Property MultipleSalesLocations As Boolean
        Get
            Return bSalesMultiLocation
        End Get
    End Property

    Public ReadOnly Property ManufacturingOrders() As Boolean
        Get
            Return bManufacturingOrders
        End Get
    End Property

    Public ReadOnly Property PurchaseOrders() As Boolean
        Get
            Return bPurchaseOrders
        End Get
    End Property

    ''' <summary>
    ''' Reflects a permission of the signed-on user, unlike the license-based ManufacturingOrders
    ''' and PurchaseOrders.
    ''' </summary>
    Public ReadOnly Property WorkOrders() As Boolean
        Get
            Return bWorkOrders
        End Get
    End Property

    Public ReadOnly Property ShopFloor() As Boolean
        Get
            Return bShopFloor
        End Get
    End Property

    Public ReadOnly Property BOMRevisions() As Boolean
        Get
            Return bBOMRevisions
        End Get
    End Property

    Public ReadOnly Property QuantityPrecision() As Integer
        Get
            Return iQuantityPrecision
        End Get
    End Property

    Public ReadOnly Property MonetaryPrecision() As Integer
        Get
            Return iMonetaryPrecision
        End Get
    End Property

    Public ReadOnly Property MonetaryTotalPrecision() As Integer
        Get
            Return iMonetaryTotalPrecision
        End Get
    End Property

    Public ReadOnly Property CostMethod() As gCostMethod
        Get
            Return eCostMethod
        End Get
    End Property

    Public ReadOnly Property DefaultPageSize() As Integer
        Get
            Return dPageSize
        End Get
    End Property

    Public ReadOnly Property CurrencySymbol() as String
        get
            return sCurrencySymbol
        end get
    End Property

    ''' <summary>
    ''' Holds the module read at the last Logon that used the accounting interface, and the enum's
    ''' zero value otherwise.
    ''' </summary>
    Public Function AccountingInterface() As gAcctModules
        Return eAccountingInterface
    End Function

    ''' <summary>
    ''' Licenses and permissions are checked again at call time, but the transfer-to-sales types
    ''' depend on bCanTransferToSales cached at the last Logon. List order follows the order of the
    ''' checks, and each type is added in only one place.
    ''' </summary>
    Public Function AllowedTransactions() As List(Of TransactionType)
        Dim result As New List(Of TransactionType)
        Dim sLicMess As String
        ClearErrors()
        Dim flagLoggedOn As Boolean = False
        If Not loggedOn Then
            If Not Logon() Then Return Nothing
            flagLoggedOn = True
        End If
        ' ISSUE_RECEIPT alone unlocks the basic item, assembly and WIP transactions, including
        ' ReceiveItemFromSupplier.
        If MIPermissions.CheckPermission(IxviLor.Globals.gPermissions.StockTransDirect, False) Then
            result.Add(TransactionType.DispenseItem)
            ' issue WO and Special Orders from special obligations
            result.Add(TransactionType.ScrapItem)
            result.Add(TransactionType.AllocateBulkItem)

            result.Add(TransactionType.ReserveItem)
            result.Add(TransactionType.MoveItem)

            ' assembly build
            result.Add(TransactionType.BuildAssembly)

            ' work-in-process
            ' the MO flavor of these methods are defined separately
            result.Add(TransactionType.AllocateAssemblyComponents)
            result.Add(TransactionType.ReserveAssemblyComponents)
            result.Add(TransactionType.DispenseAssemblyComponents)
            result.Add(TransactionType.ScrapWIPComponent)
            result.Add(TransactionType.ReceiveItemFromSupplier)

            ' purchase order receipts
            ' work order returns
            If MIPermissions.CheckLicense(gLicenseTypes.PurchaseOrders, False, sLicMess) Then
                ' PO receipts need ISSUE_RECEIPT, the PurchaseOrders license and RECEIVE_ITEMS
                ' together.
                If MIPermissions.CheckPermission(IxviLor.Globals.gPermissions.POReceive, False) Then
                    result.Add(TransactionType.ReceiveItemOnPO)
                End If
            End If

            ' for external accounting interface only ...
            If bCanTransferToSales Then result.Add(TransactionType.TransferItemToSales)
        End If
        ' Physical inventory is checked independently of ISSUE_RECEIPT.
        If MIPermissions.CheckPermission(IxviLor.Globals.gPermissions.PhysicalInv, False) Then
            result.Add(TransactionType.RecordPhysicalInventory)
        End If
        ' Work-order transactions are gated by a numeric permission, which differs from the one
        ' behind the WorkOrders property.
        If MIPermissions.CheckPermission(57, False) Then
            result.Add(TransactionType.ReserveWorkOrder)
            result.Add(TransactionType.AllocateWorkOrder)
            result.Add(TransactionType.CompleteWorkOrder)
            ' for external accounting interface only ...
            If bCanTransferToSales Then result.Add(TransactionType.TransferWorkOrderToSales)
        End If
        ' MANUFACTURING ORDERS (Unsupported in SBM FEB 2010)
        If MIPermissions.CheckLicense(gLicenseTypes.ManufacturingOrders, False, sLicMess) Then
            ' Start and reserve MO types need MANUFACTURING_ORDERS, while the completion block
            ' below needs LBR_MATCOMPLETE_MO. A user can therefore get CompleteMO without StartMO,
            ' or the reverse.
            If MIPermissions.CheckPermission(IxviLor.Globals.gPermissions.MOStart, False) Then
                result.Add(TransactionType.StartMO)
                result.Add(TransactionType.StartMODetail)
                result.Add(TransactionType.ReserveMO)
                result.Add(TransactionType.ReserveMODetail)
                result.Add(TransactionType.ScrapMODetail)
            End If
        End If
        If MIPermissions.CheckLicense(gLicenseTypes.ManufacturingOrders, False, sLicMess) Then
            If MIPermissions.CheckPermission(IxviLor.Globals.gPermissions.MOComplete, False) Then
                result.Add(TransactionType.CompleteMO)

                ' for external accounting interface only ...
                If bCanTransferToSales Then result.Add(TransactionType.TransferMOToSales)
            End If ' LBR_MATCOMPLETE_MO permission
        End If
        ' Operation types for both work orders and MOs require the ShopFloor and
        ' ManufacturingOrders licenses plus both the COMPLETE_OPERATION and MANUFACTURING_ORDERS
        ' permissions.
        If MIPermissions.CheckLicense(gLicenseTypes.ShopFloor, False, sLicMess) Then
            If MIPermissions.CheckLicense(gLicenseTypes.ManufacturingOrders, False, sLicMess) Then
                If MIPermissions.CheckPermission(IxviLor.Globals.gPermissions.PostShopFloorOps, False) Then
                    If MIPermissions.CheckPermission(IxviLor.Globals.gPermissions.MOStart, False) Then
                        result.Add(TransactionType.StartWorkOrderOperation)
                        result.Add(TransactionType.LogWorkOrderOperationTime)
                        result.Add(TransactionType.LogWorkOrderOperationLabor)
                        result.Add(TransactionType.ScrapWorkOrderOperationComponent)
                        result.Add(TransactionType.ScrapWorkOrderOperationAssembly)
                        result.Add(TransactionType.CompleteWorkOrderOperation)

                        result.Add(TransactionType.StartMOOperation)
                        result.Add(TransactionType.LogMOOperationTime)
                        result.Add(TransactionType.LogMOOperationLabor)
                        result.Add(TransactionType.ScrapMOOperationComponent)
                        result.Add(TransactionType.ScrapMOOperationAssembly)
                        result.Add(TransactionType.CompleteMOOperation)
                    End If
                End If
            End If
        End If
        ' Check for shop floor license - Tools only available with SF
        If MIPermissions.CheckLicense(gLicenseTypes.ShopFloor, False, sLicMess) Then
            ' DispenseTool needs only the ShopFloor license and COMPLETE_OPERATION, with no MO
            ' license or permission.
            If MIPermissions.CheckPermission(IxviLor.Globals.gPermissions.PostShopFloorOps, False) Then
                result.Add(TransactionType.DispenseTool)
            End If
        End If

        If flagLoggedOn Then
            DoLogoff()
        End If
        Return result
    End Function

    ''' <summary>
    ''' Returns a trimmed copy of the table after searching it through the shared standard-table
    ''' source. Column filtering depends on whether groupByFields is given. It returns Nothing on
    ''' any error, with the reason in Errors.
    ''' </summary>
    Public Function ReadTable(tableName As String,whereClause As String,
                              maxToReturn As Integer,
                              Optional formatting As DataTableFormatting = Nothing,
                              Optional groupByFields As String = "") As DataTable

        ClearErrors()
        Dim flagLoggedOn As Boolean = False
        If Not loggedOn Then
            If Not Logon() Then Return Nothing
            flagLoggedOn = True
        End If

        ' The Finally block below undoes a sign-on made by this call on every exit path, including
        ' the early returns and Exit Function.
        Try
            ' Only tables present in the standard definitions' dataset can be read; any other name
            ' is an error.
            If Not srcStdTbls.DS.Tables.Contains(tableName) Then
                AddError(String.Format("Cannot read table {0}!", tableName))
                Return Nothing
            End If

            ' MIOPTN returns the cached table itself, not a copy. whereClause, maxToReturn,
            ' groupByFields and formatting are all ignored, and caller changes land in the shared
            ' dataset.
            If tableName = "MIOPTN" Then
                ' cannot search on opt table for some reason ...
                ReadTable = srcStdTbls.DS.Tables("MIOPTN")
                Exit Function
            End If

            ' Results are loaded into the source's table of the same name. Errors from the source
            ' are then copied into the collector, and any error makes the call return Nothing.
            srcStdTbls.FindByRecSearch(tableName, whereClause, maxToReturn, Nothing, groupByFields, False, 5, True, False)
            ConvertErrors(srcStdTbls.ErrorTable)
            If CheckForErrors() Then Return Nothing
            ' workaround for not allowing nulls
            ' unfortunately needed because sometime each row may use a different
            ' groupbyfield
            Dim useGroupBy As Boolean = Not String.IsNullOrWhiteSpace(groupByFields)
            ' The key is removed before copying, so the returned table never has a primary key. It
            ' is then restored on the cached table.
            Dim pk As DataColumn() = srcStdTbls.DS.Tables(tableName).PrimaryKey
            srcStdTbls.DS.Tables(tableName).PrimaryKey = Nothing
            If useGroupBy Then
                ' In group-by mode every column of the cached table is set to allow nulls, and
                ' that change stays on the cached table. Custom field definitions are refreshed
                ' when groupByFields mentions custFld.
                srcStdTbls.DS.Tables(tableName).Columns.Cast(Of DataColumn)().ToList().ForEach(
                    Sub(col)
                        col.AllowDBNull = True
                    End Sub)
                'GlobalColumns are added to the table as simple strings 
                'tableName(Dataset) and fieldname(columnName)
                if Me.connection IsNot Nothing AndAlso groupByFields.Contains("custFld") then Me.connection.RefreshCustomFieldDefs()
            End If

            ' Working on a copy keeps column removal and caption changes out of the cached table.
            Dim dt As DataTable = srcStdTbls.DS.Tables(tableName).Copy
            srcStdTbls.DS.Tables(tableName).PrimaryKey = pk
            ' Splits on semicolons and drops empty entries, and a Nothing value is treated as
            ' empty. For example, "itemId;;locId" gives two names.
            Dim groupingFields As String() = If(groupByFields, String.Empty).Split(New Char() {";"c}, StringSplitOptions.RemoveEmptyEntries)
            ' Walks backwards because RemoveAt shifts the indexes of later columns.
            For i = dt.Columns.Count - 1 To 0 Step -1
                Dim dataColumn As String = dt.Columns(i).ColumnName
                ' In group-by mode only "Total" and the listed grouping columns survive, matched
                ' exactly and case-sensitively. For example, with groupByFields "itemId", only
                ' "itemId" and "Total" remain.
                If useGroupBy AndAlso Not dataColumn = "Total" AndAlso Not groupingFields.Contains(dataColumn) Then
                    dt.Columns.RemoveAt(i)
                Else
                    Dim flagFound As Boolean = False
                    ' Square brackets are stripped before matching against the grid column
                    ' definitions.
                    Dim colName = dataColumn.Replace("[", "").Replace("]", "")
                    For Each dgc As DataGridCtl In ConvertToIEnumerable(standardTableDefs.tableGridColDefs(tableName))
                        If colName = dgc.ColumnName Then
                            flagFound = True
                            ' The caption changes only when the override header is non-blank;
                            ' otherwise it stays the column name.
                            If dgc.OverrideColHeaderName.Trim.Length() > 0 Then dt.Columns(i).Caption = dgc.OverrideColHeaderName
                            Exit For
                        End If
                    Next
                    ' Without group-by, only columns that have a grid definition are returned.
                    ' With group-by, kept columns without a definition stay in place with their
                    ' default caption.
                    If Not flagFound AndAlso Not useGroupBy Then
                        ' when using a tablename that does not have a gridcoldef
                        dt.Columns.RemoveAt(i)
                    End If
                End If
            Next

            ' Formatting is optional; when given, the trimmed copy is passed on for formatting
            ' together with the table name.
            If formatting IsNot Nothing Then
                Return formattedDataTable(dt, tableName, formatting)
            Else
                Return dt
            End If

        Catch ex As Exception
            ' Any exception is recorded and produces Nothing, and the Finally block still signs
            ' off when this call signed on.
            AddError(ex.Message)
            Return Nothing
        Finally
            If flagLoggedOn Then DoLogoff()
        End Try

    End Function

End Class
