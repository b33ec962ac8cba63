Option Strict Off
Option Explicit On

Imports System.Reflection
Imports Miscellaneous
Imports IxviLor.ClientGlobals
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinToolbars
Imports Infragistics.Win.UltraWinGrid
Imports System.Collections.ObjectModel
Imports System.Collections.Generic
Imports System.Windows.Forms
Partial Public Class MISAEInterface
    Inherits MIAccountingInterface

    ' For applicability checks
    Private isUsingMulticurrency As Boolean = False
    Private checkedMulticurrency As Boolean = False
    ' Home Currency
    Private homeCurrency As String = Nothing


    ''' <summary>
    ''' LogOn passes this to the first accpacSession.Init call, and only its first two characters
    ''' are compared with the installed major and minor version numbers joined together.
    ''' </summary>
    Private Const SAE_VERSION As String = "53A"
    Private Const OLD_INTEGRATION_SBMVENDOR As String = "IxviLor SBM"
    Private Const ComplexPasswordVersionMajor As Integer = 7
    ''' <summary>
    ''' Set once in the constructor to 6.9.0.20. LogOn compares the installed ACCPACVersion with it,
    ''' and also with ComplexPasswordVersionMajor, to decide whether the password is sent in upper
    ''' case, as typed, or tried both ways.
    ''' </summary>
    Private ReadOnly _optionalComplexPasswordVersion As System.Version
#Region "Private Globals"

    ' Pathing to get the ACCPAC kit DLLs
    Private asmAdvantage As [Assembly]
    Private asmAdvantageTypes As [Assembly]
    Private sAccpacPath As String = Nothing

    ' Accpac config
    Private accpacSession As Object
    ''' <summary>
    ''' Company link opened from accpacSession in LogOn. Both links are disposed before the session
    ''' itself, both in LogOn's failure path and in LogOff.
    ''' </summary>
    Private dbCmpLnk As Object
    Private dbSysLnk As Object
    Private msAccpacICVersion As String = ""

    ''' <summary>
    ''' A VB Collection, so it is 1-based. CloseAnyTableViews disposes every item in it and then
    ''' empties it, so anything added here must expose Dispose.
    ''' </summary>
    Private mTblViewCol As New Collection
    ''' <summary>
    ''' These views are typed as Object, so under Option Strict Off every member call on them is
    ''' late bound. The Accpac view types are never named at compile time.
    ''' </summary>
    Private mGLAMF As Object       ' /* G/L account master file         */
    Private mGLABRX As Object       ' Account group matrix
    Private mGLAMFO As Object       ' /* G/L account master file         */
    Private mGLAMFTO As Object       ' /* G/L account master file         */
    Private mGLFISC As Object       ' /* GLAccount fiscal table values   */
    Private mGLAIS As Object       ' /* G/L accounts in use by subsidiary table   */
    Private mGLAVC As Object       ' Segment values for source segments
    Private mGLCAS As Object       ' Define segment names table
    Private mGPGLPO As Object
    Private mGLOPT As Object       ' /* G/L account master file         */
    Private mGLSRCE As Object       ' G/L sources
    Private mAPP01 As Object       ' /* A/P register, settings          */
    Private mAPVEN As Object       ' /* vendors/suppliers               */
    Private mAPIBC As Object       ' /* invoice classes                 */
    Private mAPIBD As Object       ' /* invoice detail lines            */
    Private mAPIBDO As Object       ' /* invoice detail lines            */
    Private mAPIBH As Object       ' /* invoice ID's and batches        */
    Private mAPIBHO As Object       ' /* invoice ID's and batches        */
    Private mAPIBS As Object       ' /* invoice accountant              */
    Private mAPIBT As Object       ' /* invoice tax detail's            */
    Private mAPIVPT As Object       ' /* vendor payments                 */
    Private mAPRTA As Object       ' Advanced remittance transaction for pmt and deposits
    Private mICITEM As Object       ' /* item master file                */
    Private mICREEH As Object       ' /* Receipts and issues entry (header) */
    Private mICREEHO As Object       ' /* Receipts and issues entry (header) */
    Private mICREED As Object       ' /* Receipts and issues entry (lines)  */
    Private mICREEDO As Object       ' /* Receipts and issues entry (lines)  */
    Private mICUNIT As Object       ' /* UofM table     */
    Private mICCATG As Object
    Private mICLOC As Object
    Private mICILOC As Object     ' /* Item locations                 */
    Private mICLOCQT As Object ' Item Location Quantities
    Private mICREORD As Object
    Private mICADED As Object       ' /* Adjustment lines */
    Private mICADEDO As Object       ' /* Adjustment lines */
    Private mICADEH As Object       ' /* Adjustment, count, cost update/history header */
    Private mICADEHO As Object       ' /* Adjustment, count, cost update/history header */
    Private mICCOST As Object       ' /* Cost update lines */
    Private mICACCT As Object       ' Integration accounts
    Private mICADEDS As Object ' Adjustment detail sales history
    Private mICADEDL As Object ' Adjustment detail lifo history
    Private mICREEDS As Object ' Ricept detail sales history
    Private mICREEDL As Object ' Receipt detail lifo history
    Private mICXLOT As Object ' Lot detail transaction table
    Private mICXLOTO As Object ' Lot detail transaction table
    Private mICXLHIS As Object ' Lot detail transaction table
    Private mICXSER As Object
    Private mICXSERO As Object
    Private mICXSHIS As Object
    Private mICADJH As Object       ' /* Adjustment, count, cost update/history header */
    Private mICRECPH As Object
    Private mICRCPH As Object
    Private mICRCPD As Object
    Private mICRCPDL As Object
    Private mICRCPDS As Object
    Private mOEORDH As Object
    Private mOEORDD As Object
    Private mOEINVD As Object
    Private mTXCLASS As Object       ' /* Tax class table                      */
    Private mLTHIST As Object       ' Lot history
    Private mSNHIST As Object       ' Serial # history
    Private mSNUMBER As Object       ' Serial #s
    Private mSNOPT As Object       ' Serial # options

#End Region

#Region "Public Constants"
    Public Const SBMVENDORID As String = "MISYSSBM"
#End Region

#Region "Private Constants"
    Private Const strMAPPED As String = "--MAPPED--"

    ' Generic GL source list
    Private Const GLSrcCodes As String = "AD,CO,IC,MO,PI,PO,ST,SU,WO"

    ' gl src array
    Private mGLSrcList() As String


    Private Const IMPORT_MAXROWS As Integer = 300

    ' Version numbers
    Private SMVersion As String = ""
    Private MIVersion As String = ""

    Private mCvtLineNo As Integer

    '*****************************************************************************************
    '   Conversion Control structures
    '*****************************************************************************************
    Private mMinDate As Date = New Date(1900, 1, 1)
    '
    ' Currency (Code) CS0030
    Private ReadOnly ccdCols() As colCtrl = { _
        New colCtrl("curId", "CURID", True, False, "", ""), _
        New colCtrl("curName", "CURNAME", False, False, "", ""), _
        New colCtrl("symbol", "SYMBOL", False, False, "", ""), _
        New colCtrl("decimals", "DECIMALS", False, False, "", ""), _
        New colCtrl("symPos", "SYMBOLPOS", False, False, "", ""), _
        New colCtrl("thousSep", "THOUSSEP", False, False, "", ""), _
        New colCtrl("decSep", "DECSEP", False, False, "", ""), _
        New colCtrl("negDisp", "NEGDISP", False, False, "", "")}
    '
    ' Currency rate CS0040
    Private ReadOnly crtCols() As colCtrl = { _
        New colCtrl("rateType", "RATETYPE", True, False, "", ""), _
        New colCtrl("rateDesc", "RATEDESC", False, False, "", "")}
    '
    Private ReadOnly curCtrl() As cvtCtrl = { _
        New cvtCtrl("MICCD", "CS0003", ccdCols, False, Nothing, Nothing), _
        New cvtCtrl("MICRT", "CS0004", crtCols, False, Nothing, Nothing)}

    ''' <summary>
    ''' Matches curCtrl entry for entry. The only difference is the fourth cvtCtrl argument, which
    ''' is True here for both currency tables instead of False.
    ''' </summary>
    Private ReadOnly curCtrl56() As cvtCtrl = { _
        New cvtCtrl("MICCD", "CS0003", ccdCols, True, Nothing, Nothing), _
        New cvtCtrl("MICRT", "CS0004", crtCols, True, Nothing, Nothing)}

    '
    Private ReadOnly txauthCols() As colCtrl = { _
        New colCtrl("auth", "AUTHORITY", True, False, "", ""), _
        New colCtrl("descr", "DESC", False, False, "", ""), _
        New colCtrl("srcCur", "SCURN", False, False, "CVT_FK", ""), _
        New colCtrl("maxTax", "MAXTAX", False, False, "", ""), _
        New colCtrl("minTax", "MINTAX", False, False, "", ""), _
        New colCtrl("txBase", "TXBASE", False, False, "", ""), _
        New colCtrl("includable", "INCLUDABLE", False, False, "", ""), _
        New colCtrl("liability", "LIABILITY", False, False, "", ""), _
        New colCtrl("auditLvl", "AUDITLEVEL", False, False, "", ""), _
        New colCtrl("recoverable", "RECOVERABL", False, False, "", ""), _
        New colCtrl("recovRate", "RATERECOV", False, False, "", ""), _
        New colCtrl("recovAcct", "ACCTRECOV", False, False, "", ""), _
        New colCtrl("expSep", "EXPSEPARTE", False, False, "", ""), _
        New colCtrl("expAcct", "ACCTEXP", False, False, "", ""), _
        New colCtrl("lstMaintDt", "LASTMAINT", False, False, "CVT_DATETIME", ""), _
        New colCtrl("taxType", "TAXTYPE", False, False, "MITXAUTH_TAXTYPE", "")} ' /*MISC*/
    ''' <summary>
    ''' The first four entries carry True in the third argument, the same position that is True for
    ''' curId and rateType in the currency arrays.
    ''' </summary>
    Private ReadOnly txclsCols() As colCtrl = { _
        New colCtrl("auth", "AUTHORITY", True, False, "", ""), _
        New colCtrl("transType", "CLASSTYPE", True, False, "", ""), _
        New colCtrl("classType", "CLASSAXIS", True, False, "", ""), _
        New colCtrl("class", "CLASS", True, False, "", ""), _
        New colCtrl("descr", "DESC", False, False, "", ""), _
        New colCtrl("exempt", "EXEMPT", False, False, "", "")}
    ''' <summary>
    ''' The source currency, the five authority columns and the five surtax-authority columns carry
    ''' CVT_FK. The taxable and surtax flag columns carry no conversion tag.
    ''' </summary>
    Private ReadOnly txgrpCols() As colCtrl = { _
        New colCtrl("groupId", "GROUPID", True, False, "", ""), _
        New colCtrl("transType", "TTYPE", True, False, "", ""), _
        New colCtrl("descr", "DESC", False, False, "", ""), _
        New colCtrl("srcCur", "SRCCURN", False, False, "CVT_FK", ""), _
        New colCtrl("auth1", "AUTHORITY1", False, False, "CVT_FK", ""), _
        New colCtrl("auth2", "AUTHORITY2", False, False, "CVT_FK", ""), _
        New colCtrl("auth3", "AUTHORITY3", False, False, "CVT_FK", ""), _
        New colCtrl("auth4", "AUTHORITY4", False, False, "CVT_FK", ""), _
        New colCtrl("auth5", "AUTHORITY5", False, False, "CVT_FK", ""), _
        New colCtrl("taxable1", "TAXABLE1", False, False, "", ""), _
        New colCtrl("taxable2", "TAXABLE2", False, False, "", ""), _
        New colCtrl("taxable3", "TAXABLE3", False, False, "", ""), _
        New colCtrl("taxable4", "TAXABLE4", False, False, "", ""), _
        New colCtrl("taxable5", "TAXABLE5", False, False, "", ""), _
        New colCtrl("calcMethod", "CALCMETHOD", False, False, "", ""), _
        New colCtrl("lstMaintDt", "LASTMAINT", False, False, "CVT_DATETIME", ""), _
        New colCtrl("surTax1", "SURTAX1", False, False, "", ""), _
        New colCtrl("surTax2", "SURTAX2", False, False, "", ""), _
        New colCtrl("surTax3", "SURTAX3", False, False, "", ""), _
        New colCtrl("surTax4", "SURTAX4", False, False, "", ""), _
        New colCtrl("surTax5", "SURTAX5", False, False, "", ""), _
        New colCtrl("surAuth1", "SURAUTH1", False, False, "CVT_FK", ""), _
        New colCtrl("surAuth2", "SURAUTH2", False, False, "CVT_FK", ""), _
        New colCtrl("surAuth3", "SURAUTH3", False, False, "CVT_FK", ""), _
        New colCtrl("surAuth4", "SURAUTH4", False, False, "CVT_FK", ""), _
        New colCtrl("surAuth5", "SURAUTH5", False, False, "CVT_FK", "")}

    ''' <summary>
    ''' ITEMRATE1 to ITEMRATE10 are mapped one to one. As in the authority and group arrays,
    ''' LASTMAINT is the only column tagged CVT_DATETIME.
    ''' </summary>
    Private ReadOnly txrateCols() As colCtrl = { _
        New colCtrl("authority", "AUTHORITY", True, False, "", ""), _
        New colCtrl("transType", "TTYPE", True, False, "", ""), _
        New colCtrl("buyerClass", "BUYERCLASS", True, False, "", ""), _
        New colCtrl("itmRate1", "ITEMRATE1", False, False, "", ""), _
        New colCtrl("itmRate2", "ITEMRATE2", False, False, "", ""), _
        New colCtrl("itmRate3", "ITEMRATE3", False, False, "", ""), _
        New colCtrl("itmRate4", "ITEMRATE4", False, False, "", ""), _
        New colCtrl("itmRate5", "ITEMRATE5", False, False, "", ""), _
        New colCtrl("itmRate6", "ITEMRATE6", False, False, "", ""), _
        New colCtrl("itmRate7", "ITEMRATE7", False, False, "", ""), _
        New colCtrl("itmRate8", "ITEMRATE8", False, False, "", ""), _
        New colCtrl("itmRate9", "ITEMRATE9", False, False, "", ""), _
        New colCtrl("itmRate10", "ITEMRATE10", False, False, "", ""), _
        New colCtrl("lstMaintDt", "LASTMAINT", False, False, "CVT_DATETIME", "")}
    '
    Private ReadOnly taxCtrl() As cvtCtrl = { _
        New cvtCtrl("MITXAUTH", "TX0002", txauthCols, True, Nothing, Nothing), _
        New cvtCtrl("MITXCLS", "TX0001", txclsCols, True, Nothing, Nothing), _
        New cvtCtrl("MITXGRP", "TX0003", txgrpCols, True, Nothing, Nothing), _
        New cvtCtrl("MITXRATE", "TX0004", txrateCols, True, Nothing, Nothing)}

    '
    Private mLTVersion As String = ""
    Private mSNVersion As String = ""
    Private mSNLotNumLen As Integer = 0
    Private mSNMask As String = ""
#End Region


    ''' <summary>
    ''' Construction fails unless the licence check passes. The resource manager and the password
    ''' threshold are set up before InitializeInterface runs.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        ' CheckLicense fills this ByRef string, and its text becomes the exception message when
        ' the licence is refused.
        Dim errMsg As String = ""
        ' Checkt the licensing for accounting integration functionality.
        If Not MIPermissions.CheckLicense(9, False, errMsg) Then
            ' Throwing here means no instance is ever returned to the caller, so no later method
            ' runs without the licence.
            Throw New Exception(errMsg)
        End If

        ' Current technology grid refers to error resources by name.  So we need this set up now
        ' the base for localize errors.
        Dim asm As [Assembly] = Me.GetType.Assembly()
        ' Uppercased three-letter language code of the current culture. For an English culture
        ' "eng" becomes "ENG", and the base name then reads "<assembly name>.SAEResENG".
        Dim curCulture As String = System.Windows.Forms.Application.CurrentCulture.ThreeLetterISOLanguageName.ToUpper
        ' This is built before anything else because error rows and messages are looked up by
        ' resource name through rmLocal.
        rmLocal = New System.Resources.ResourceManager(asm.GetName().Name + ".SAERes" + curCulture, asm)
        ' A ReadOnly field can only be assigned in the constructor, so the threshold is fixed here
        ' for the life of the object.
        _optionalComplexPasswordVersion = New System.Version(6, 9, 0, 20)
        ' Runs after rmLocal is set, so ClearErrors and the settings parsing already have the
        ' localized resources available.
        InitializeInterface()
    End Sub

    Public Overrides Sub InitializeInterface()
        ' Starts each initialization with an empty error table, so errors from an earlier attempt
        ' are not reported again.
        ClearErrors()
        ' Loads the saved company file setting. When companyFileName is still empty at log-on,
        ' LogOn writes the company's OrgID back to this same SAECompanyFile key.
        ParseCompanyFileAndCredentials(GetSBMAppSetting("SAECompanyFile"))
        useVendorId = True
        useInvoiceNoReference = True
        useInvoiceSalesLoc = True
        lookupDisplayedSalesLoc = True
    End Sub

    ''' <summary>
    ''' Detects the installation by trying to create an Accpac session object. Any exception during
    ''' creation is treated as "not installed" and is shown to the user as a message box.
    ''' </summary>
    Public Overrides Function IsAccountingSoftwareInstalled() As Boolean
        ' If the application doesn't exist, error out
        Dim probeSession As Object = Nothing
        Try
            probeSession = FetchAccpacClass("ACCPAC.Advantage.Session", Nothing)
        Catch ex As Exception
            ' The resource manager is rebuilt here the same way as in the constructor, with the
            ' same culture suffix, before the message is looked up.
            Dim asm As [Assembly] = [Assembly].GetExecutingAssembly()
            Dim curCulture As String = System.Windows.Forms.Application.CurrentCulture.ThreeLetterISOLanguageName.ToUpper
            rmLocal = New System.Resources.ResourceManager(asm.GetName().Name + ".SAERes" + curCulture, asm)
            MessageBox.Show(rmLocal.GetString("SAENotInstalled"), "" _
                                    , MessageBoxButtons.OK, MessageBoxIcon.Error)

            ' This path returns False without touching errTable. The only report is the message
            ' box.
            Return False
        End Try
        ' The probe object is disposed. LogOn creates its own session object when it connects.
        probeSession.Dispose()
        Return True
    End Function

    ''' <summary>
    ''' When the base class cannot complete the log-on, this opens an Accpac session and company
    ''' link. It then records the company ID, synchronises data and checks currency settings. It
    ''' returns False only when creating the session or opening the company fails.
    ''' </summary>
    Public Overrides Function LogOn(ByVal Optional multiUser As Boolean = False, Optional doingRelogin As Boolean = False) As Boolean
        Dim bChgdComp As Boolean

        ' Base routine handles the login for code written to a standard relational database
        ' This also handles the logic for when we do single vs multi-user and fills in the password from
        ' the registry if necessary.
        If MyBase.LogOn(multiUser, False) Then
            ' A True result from the base routine ends here, and no Accpac session is opened.
            Return True
        End If

        ' Created unconditionally so that the Dispose calls below always have an object, even in
        ' silent mode, where it is never shown.
        Dim connectStatus As New MIConnectStatus

        ' Show a message for the User while the Interface writer is attempting to connect
        If Not silent Then
            connectStatus.Dispose()
            connectStatus = New MIConnectStatus(InterfaceDisplayName)
            connectStatus.Show()
        End If
        ' DoEvents lets the status window paint, and the short sleep gives it time before the
        ' blocking Accpac calls start.
        Application.DoEvents()
        System.Threading.Thread.Sleep(100)

        ' Check if we are blank on the company file.
        bChgdComp = (companyFileName.Length = 0)

        ' Sits outside the main Try, so its Finally does not cover this block. That is why the
        ' status window is disposed explicitly in the Catch.
        Try
            accpacSession = FetchAccpacClass("ACCPAC.Advantage.Session", Nothing)
        Catch err As Exception
            ' Error rows go into errTable, and CheckForErrors then displays them. Here a missing
            ' installation is reported with the same resource text used by
            ' IsAccountingSoftwareInstalled.
            InsertErrRow(errTable, 1, "", rmLocal.GetString("SAENotInstalled"), 0, "", "", False)
            accpacSession = Nothing
            connectStatus.Dispose()

            MIShowErrors.CheckForErrors(errTable, "", True, False, "")
            Return False
        End Try

        Try
            ' Both links are cleared before the session is opened. The failure path then disposes
            ' only links created by this attempt, not leftovers from an earlier session.
            dbSysLnk = Nothing
            dbCmpLnk = Nothing

            ' This command seems redundant, but it works. This initializes the SAE session with 
            ' respect to the version installed on client's computer. When left out, it has the
            ' potential to have an error when running a neutral client on an installation with
            ' an SAE version lower than 33.
            ' !!! DON'T REMOVE IT !!!
            Dim SessionAppVersion As String = SAE_VERSION
            ' Init is called first with SAE_VERSION and called again only when the installed
            ' version differs.
            accpacSession.Init("", "AS", "AS1000", SessionAppVersion)
            ' The first two characters of SAE_VERSION are compared with the installed major and
            ' minor numbers joined as text. For example, a major of 6 and a minor of 3 give "63",
            ' which differs from the constant's prefix and triggers a second Init with "63A".
            If SessionAppVersion.Substring(0, 2) <> accpacSession.ACCPACVersionMajor & accpacSession.ACCPACVersionMinor Then
                SessionAppVersion = accpacSession.ACCPACVersionMajor & accpacSession.ACCPACVersionMinor & "A"
                accpacSession.Init("", "AS", "AS1000", SessionAppVersion)
            End If

            ' Records whichever version string the session was finally initialized with.
            SMVersion = SessionAppVersion

            'NOTE: companyfile may change in the Open so cannot use string variable.  
            '      Added this check so the SDK won't complain about trying to assign an index of a bylRef parameter to a variable that is passed byRef

            '-----------------------------------------------
            ' NEW logic to handle BOTH 2016 and 2015 SAE 
            ' Can be simplified to only elseif part when Accpac 2015 is not supported
            '-----------------------------------------------
            If DirectCast(accpacSession.ACCPACVersion, System.Version) < _optionalComplexPasswordVersion Then 'pre 2016 with old password
                accpacSession.Open(interfaceUserName.ToUpper, interfacePassword.ToUpper, companyFileName, Now(), 0)
                dbCmpLnk = accpacSession.OpenDBLink(DBLinkType.Company, DBLinkFlags.ReadWrite)
            ElseIf DirectCast(accpacSession.ACCPACVersion, System.Version) >= _optionalComplexPasswordVersion AndAlso _
                accpacSession.ACCPACVersionMajor < ComplexPasswordVersionMajor Then 'pre 2016
                'Try old password
                Try
                    ' First attempt, with both user name and password uppercased. Any exception it
                    ' raises is swallowed so that the password can be retried as typed.
                    accpacSession.Open(interfaceUserName.ToUpper, interfacePassword.ToUpper, companyFileName, Now(), 0)
                    dbCmpLnk = accpacSession.OpenDBLink(DBLinkType.Company, DBLinkFlags.ReadWrite)
                Catch
                    'Try new complex password
                    accpacSession.Open(interfaceUserName.ToUpper, interfacePassword, companyFileName, Now(), 0)
                    ' An exception from this second attempt is not caught locally, so it reaches
                    ' the outer Catch and the log-on fails.
                    dbCmpLnk = accpacSession.OpenDBLink(DBLinkType.Company, DBLinkFlags.ReadWrite)
                End Try
            ElseIf accpacSession.ACCPACVersionMajor >= ComplexPasswordVersionMajor Then
                'Accpac 2016: Try new complex password only
                accpacSession.Open(interfaceUserName.ToUpper, interfacePassword, companyFileName, Now(), 0)
                dbCmpLnk = accpacSession.OpenDBLink(DBLinkType.Company, DBLinkFlags.ReadWrite)
            End If

            ' The company ID reported by the open link replaces whatever name was entered.
            companyFileName = dbCmpLnk.Company.OrgID

            ' We're logged in....
            loggedIn = True

            'Destination software setting type "multiple accounts"
            ' => Going abreast and pulling data into SBM even if wrongly configured
            '    as "single account book".
            SynchData()

            'Perform the inconsistent multicurrency and home currency checks
            If MIConfigManager.Options("multiCurSw") <> UsingMulticurrency() Then
                ' A mismatch between the configured multicurrency switch and the company's setting
                ' is shown as an error. LogOn still returns True, and loggedIn stays set.
                InsertErrRow(errTable, 0, "", rmLocal.GetString("inconsistentMulticurrency"), 0, "", "", False)
                If Not silent Then
                    connectStatus.Hide()
                End If
                MIShowErrors.CheckForErrors(errTable, "", True, False, "")
            Else
                ' The home currency is compared only when multicurrency is in use. Because of
                ' AndAlso, GetHomeCurrency is called only when CheckForErrors returns False.
                If UsingMulticurrency() Then
                    ' Check the home currency versus what SBM has set in the config file (clientsettings.xml)
                    If Not MIShowErrors.CheckForErrors(errTable, "", True, False, "") AndAlso _
                        MIConfigManager.Options("homeCur") <> GetHomeCurrency() Then
                        ' This mismatch is reported the same way as the multicurrency one and does
                        ' not end the log-on either.
                        InsertErrRow(errTable, 0, "", rmLocal.GetString("inconsistentHomeCurrency"), 0, "", "", False)
                        If Not silent Then
                            connectStatus.Hide()
                        End If
                        MIShowErrors.CheckForErrors(errTable, "", True, False, "")
                    End If
                End If
            End If

        Catch err As Exception
            ' Any failure from Init, Open, OpenDBLink, SynchData or the currency checks ends up
            ' here.
            ReportSAEError(err)
            If Not silent Then
                connectStatus.Hide()
            End If

            ' In silent mode the errors stay in errTable and are not displayed.
            MIShowErrors.CheckForErrors(errTable, "", Not silent, False, "")

            ' Cached views, then the company and system links, are disposed before the session
            ' they came from, as in LogOff.
            If accpacSession IsNot Nothing Then
                CloseAnyTableViews()
                If dbCmpLnk IsNot Nothing Then
                    dbCmpLnk.Dispose()
                End If
                If dbSysLnk IsNot Nothing Then
                    dbSysLnk.Dispose()
                End If
                accpacSession.Dispose()
            End If
            accpacSession = Nothing
            loggedIn = False
            ' The Finally below still runs on this return and disposes the status window.
            Return False
        Finally
            ' Runs on every exit from the Try, including the Return False in the Catch.
            connectStatus.Dispose()
        End Try

        ' bChgdComp was computed before the log-on, so the company ID is saved only when no
        ' company file had been set beforehand.
        If bChgdComp Then
            companyFileName = dbCmpLnk.Company.OrgID
            ' Persists the company ID, so InitializeInterface loads it on the next run.
            MIConfigManager.AppSettings.SetAppsetting("SAECompanyFile", companyFileName)

        End If


        ' Reaching this line means the session and company link are open, even if currency
        ' warnings were shown.
        Return True
    End Function

    ''' <summary>
    ''' Releases table views, links and the session. The Finally always clears the session reference
    ''' and the logged-in flag, even when a Dispose call throws.
    ''' </summary>
    Public Overrides Sub LogOff(ByVal Optional forceClose As Boolean = False)
        Try
            ' Nothing is disposed unless a session exists and LogOn completed.
            If accpacSession IsNot Nothing AndAlso loggedIn Then

                'dispose any table view object which isn't released yet under some exceptions
                CloseAnyTableViews()

                ' Done using company - Quit
                If dbCmpLnk IsNot Nothing Then
                    ' Each link is disposed before the session that opened it.
                    dbCmpLnk.Dispose()
                End If

                ' Done using company - Quit
                If dbSysLnk IsNot Nothing Then
                    dbSysLnk.Dispose()
                End If

                ' Disposed last, after the links and table views that belong to it.
                accpacSession.Dispose()
            End If
        Catch err As Exception
            ' Errors while closing are reported through the same routine LogOn uses, and they are
            ' not rethrown.
            ReportSAEError(err)
        Finally
            ' Clearing these in Finally means a later LogOn starts from a fresh state even after a
            ' failed close.
            accpacSession = Nothing
            loggedIn = False
        End Try
    End Sub

    ''' <summary>
    ''' Disposes every table view still held in mTblViewCol, using 1-based indexing as Collection
    ''' requires, then empties it. With an empty collection the loop runs zero times, and a second
    ''' call does nothing.
    ''' </summary>
    Private Sub CloseAnyTableViews()
        'dispose any table view object which isn't released yet under some exceptions
        Dim iMax As Integer = mTblViewCol.Count
        For kNdx As Integer = 1 To iMax
            ' Under Option Strict Off this is a late-bound call, so each item only needs a Dispose
            ' member at run time.
            mTblViewCol.Item(kNdx).Dispose()
        Next kNdx
        ' Emptying the collection keeps a later call from disposing the same views twice.
        mTblViewCol.Clear()
    End Sub

End Class
