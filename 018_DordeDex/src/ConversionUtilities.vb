Option Explicit On

Imports MI_IAPI
Imports CalmeRia
Imports CalmeRia.MIAccountingInterface
Imports IxviLor.ClientGlobals
Imports IxviLor.ClientGlobals.MISession
Imports IxviLor.ClientGlobals.MIConfigManager

''' <summary>
''' Thin casting wrappers that route loosely typed database, session and option values through one
''' place. Apart from the DBNull case in ConvertToString, a value that cannot be converted throws
''' the runtime's cast exception instead of producing a default.
''' </summary>
Module ConversionUtilities

#Region "Conversion functions"

#Region "Basic types"
    ''' <summary>
    ''' Conversion function between DBNull values in the database and Nothing, for use in serializing to JSON
    ''' </summary>
    Public Function ConvertToString(ByVal thing As Object) As String

        ' DBNull is checked first because casting DBNull to String throws. A plain Nothing passes
        ' through the cast and also comes back as Nothing.
        If IsDBNull(thing) Then
            Return Nothing
        End If

        ' Non-string values are converted with Visual Basic rules, so the number 42 becomes "42".
        Return CType(thing, String)

    End Function

    ''' <summary>
    ''' CInt rounds halves to even, so 2.5 gives 2 and 3.5 gives 4. DBNull throws instead of giving
    ''' 0, while Nothing gives 0.
    ''' </summary>
    Public Function ConvertToInteger(ByVal thing As Object) As Integer
        Return CInt(thing)
    End Function

    ''' <summary>
    ''' CBool turns any nonzero number into True and accepts the strings "True" and "False"; DBNull
    ''' throws.
    ''' </summary>
    Public Function ConvertToBoolean(ByVal thing As Object) As Boolean
        Return CBool(thing)
    End Function

    Public Function ConvertToDecimal(ByVal thing As Object) As Decimal
        Return CDec(thing)
    End Function

    ''' <summary>
    ''' String input is parsed with the current culture's date rules, so the same text can give
    ''' different dates under different cultures.
    ''' </summary>
    Public Function ConvertToDate(ByVal thing As Object) As Date
        Return CDate(thing)
    End Function

    Public Function ConvertToIEnumerable(ByVal thing As Object) As IEnumerable
        Return CType(thing, IEnumerable)
    End Function

#End Region

#Region "Enums"
    ''' <summary>
    ''' These enum casts do not check the value against the enum's members, so an integer with no
    ''' matching member comes back as that raw number.
    ''' </summary>
    Public Function ConvertToExternalItemTracking(ByVal thing As Object) As ItemTracking
        Return CType(thing, ItemTracking)
    End Function

    Public Function ConvertToInternalTrackingType(ByVal thing As Object) As IxviLor.Globals.gItemTrack
        Return CType(thing, IxviLor.Globals.gItemTrack)
    End Function

    Public Function ConvertToInternalTransactionType(ByVal thing As Object) As IxviLor.Globals.gTransTypes
        Return CType(thing, IxviLor.Globals.gTransTypes)
    End Function

    Public Function ConvertToInternalItemType(ByVal thing As Object) As IxviLor.Globals.gItemType
        Return CType(thing, IxviLor.Globals.gItemType)
    End Function

    Public Function ConvertToInternalTransactionDetailType(ByVal thing As Object) As IxviLor.Globals.gMILOGDTypes
        Return CType(thing, IxviLor.Globals.gMILOGDTypes)
    End Function

    Public Function ConvertToInternalSLTransactionType(ByVal thing As Object) As IxviLor.Globals.gSLTransTypes
        Return CType(thing, IxviLor.Globals.gSLTransTypes)
    End Function

    Public Function ConvertToInternalLicenseType(ByVal thing As Object) As IxviLor.Globals.gLicenseTypes
        Return CType(thing, IxviLor.Globals.gLicenseTypes)
    End Function

    ''' <summary>
    ''' Unlike the other enum converters, this one takes a typed Autobuild and maps it by underlying
    ''' number, so it relies on the two enums sharing numeric values.
    ''' </summary>
    Public Function ConvertToInternalAutobuild(ByVal autobuildOverride As Autobuild) As IxviLor.Globals.gAutoBuild
        Return CType(autobuildOverride, IxviLor.Globals.gAutoBuild)
    End Function

    Public Function ConvertToInternalCostMethod(ByVal thing As Object) As IxviLor.Globals.gCostMethod
        Return CType(thing, IxviLor.Globals.gCostMethod)
    End Function

    Public Function ConvertToInternalMIXCHKDBMode(ByVal thing As Object) As IxviLor.Globals.gMIXCHKDBMode
        Return CType(thing, IxviLor.Globals.gMIXCHKDBMode)
    End Function

    Public Function ConvertToInteralErrorLevel(ByVal thing As Object) As IxviLor.Globals.gErrLevels
        Return CType(thing, IxviLor.Globals.gErrLevels)
    End Function

#End Region

#Region "Reference types"
    ''' <summary>
    ''' Only casts the value and creates no new session; a value of another type throws
    ''' InvalidCastException.
    ''' </summary>
    Public Function ConvertToMISession(ByVal thing As Object) As MISession
        Return CType(thing, MISession)
    End Function

    Public Function ConvertToAccountingInterface(ByVal thing As Object) As MIAccountingInterface
        Return CType(thing, MIAccountingInterface)
    End Function

#End Region

#Region "License dependent options"
    ''' <summary>
    ''' Each call reads the named option afresh and caches nothing. If the option comes back as
    ''' Nothing, the result is False, 0, Nothing or the enum's zero value.
    ''' </summary>
    Public Function GetBooleanOption(ByVal optionName As String) As Boolean
        Return CBool(MIConfigManager.Options(optionName))
    End Function

    Public Function GetStringOption(ByVal optionName As String) As String
        Return CStr(MIConfigManager.Options(optionName))
    End Function

    Public Function GetIntegerOption(ByVal optionName As String) As Integer
        Return CInt(MIConfigManager.Options(optionName))
    End Function

    Public Function GetAccountingModuleOption(ByVal optionName As String) As IxviLor.Globals.gAcctModules
        Return CType(MIConfigManager.Options(optionName), IxviLor.Globals.gAcctModules)
    End Function

#End Region

#End Region

End Module
