Option Explicit On
Imports System
Imports System.Data.SqlClient
Imports System.ComponentModel
Imports IxviLor.SharedGlobals.GlobalConstants
Imports IxviLor.SharedGlobals.Common

Namespace Security

    ''' <summary>
    ''' Holds a list of license types together with one flag and has no behaviour of its own, so
    ''' whatever the pair means is decided by the code that builds and reads it.
    ''' </summary>
    Friend Class LicenseTestInfo
        ''' <summary>
        ''' Untyped ArrayList, so any kind of element can be stored, and readers must cast each
        ''' entry to the type the writer put there.
        ''' </summary>
        Public typeList As ArrayList
        ''' <summary>
        ''' Public and writable, like typeList, so the value given to the constructor can be changed
        ''' afterwards by any holder.
        ''' </summary>
        Public typeFlag As Boolean


        ''' <summary>
        ''' Keeps the caller's list reference rather than a copy, so later changes to that ArrayList
        ''' show through typeList; a Nothing list is stored as Nothing.
        ''' </summary>
        Public Sub New(ByVal tlist As ArrayList, ByVal flag As Boolean)
            typeList = tlist
            typeFlag = flag
        End Sub

    End Class


    ''' <summary>
    ''' LicenseManager.Validate reads this attribute from the type it is given to find the provider,
    ''' so every class below that carries it sends its check to MIServerLicenseProvider.
    ''' </summary>
    <System.ComponentModel.LicenseProviderAttribute(GetType(MIServerLicenseProvider))> _
    Public Class AssignUserLicenses
        ''' <summary>
        ''' The granted license, kept for the object's lifetime; no other member reads it, so
        ''' holding the instance is what keeps the license held.
        ''' </summary>
        Private license As License


        ''' <summary>
        ''' Validation runs during construction, so a refused license comes out of New as a
        ''' LicenseException and the caller never receives an instance.
        ''' </summary>
        Public Sub New()
            ' Besides the feature's type, Me is passed as the instance being licensed, so the
            ' provider sees both.
            license = LicenseManager.Validate(GetType(AssignUserLicenses), Me)
        End Sub


        ''' <summary>
        ''' Releases only when disposing is True. Clearing the field afterwards means a second call
        ''' finds Nothing and returns, so the license is never disposed twice.
        ''' </summary>
        Protected Sub dispose(ByVal disposing As Boolean)
            If disposing AndAlso license IsNot Nothing Then
                license.Dispose()
                license = Nothing
            End If
        End Sub

      End Class

  <System.ComponentModel.LicenseProviderAttribute(GetType(MIServerLicenseProvider))> _
  Public Class POLicenseValidate
    Private license As License
    Public Sub New()
      ' GetType(POLicenseValidate) is fixed at compile time, unlike Me.GetType(), so a subclass
      ' would still be checked as this feature.
      license = LicenseManager.Validate(GetType(POLicenseValidate), Me)
    End Sub
    Protected Sub dispose(ByVal disposing As Boolean)
      If disposing AndAlso license IsNot Nothing Then
        license.Dispose()
        license = Nothing
      End If
    End Sub
  End Class
  <System.ComponentModel.LicenseProviderAttribute(GetType(MIServerLicenseProvider))> _
  Public Class BinsLicenseValidate
    Private license As License
    Public Sub New()
      ' Each New validates again; nothing here caches an earlier grant, so two instances make two
      ' requests to the provider.
      license = LicenseManager.Validate(GetType(BinsLicenseValidate), Me)
    End Sub
    ''' <summary>
    ''' Being Protected, this can be called only from this class or a subclass.
    ''' </summary>
    Protected Sub dispose(ByVal disposing As Boolean)
      If disposing AndAlso license IsNot Nothing Then
        license.Dispose()
        license = Nothing
      End If
    End Sub
  End Class
  <System.ComponentModel.LicenseProviderAttribute(GetType(MIServerLicenseProvider))> _
  Public Class SBALicenseValidate
    Private license As License
    Public Sub New()
      ' Where a missing feature should only be switched off, construct this inside a Try that
      ' catches LicenseException.
      license = LicenseManager.Validate(GetType(SBALicenseValidate), Me)
    End Sub
    Protected Sub dispose(ByVal disposing As Boolean)
      If disposing AndAlso license IsNot Nothing Then
        license.Dispose()
        license = Nothing
      End If
    End Sub
  End Class
  <System.ComponentModel.LicenseProviderAttribute(GetType(MIServerLicenseProvider))> _
  Public Class QBLicenseValidate
    Private license As License
    Public Sub New()
      ' The provider is also given LicenseManager.CurrentContext, which tells it whether the check
      ' runs at design time or at runtime.
      license = LicenseManager.Validate(GetType(QBLicenseValidate), Me)
    End Sub
    Protected Sub dispose(ByVal disposing As Boolean)
      If disposing AndAlso license IsNot Nothing Then
        license.Dispose()
        license = Nothing
      End If
    End Sub
  End Class
  <System.ComponentModel.LicenseProviderAttribute(GetType(MIServerLicenseProvider))> _
  Public Class IntacctLicenseValidate
    Private license As License
    Public Sub New()
      ' An exception from the provider propagates out of this constructor unchanged, so license is
      ' never left half-assigned.
      license = LicenseManager.Validate(GetType(IntacctLicenseValidate), Me)
    End Sub
    Protected Sub dispose(ByVal disposing As Boolean)
      If disposing AndAlso license IsNot Nothing Then
        license.Dispose()
        license = Nothing
      End If
    End Sub
  End Class
  <System.ComponentModel.LicenseProviderAttribute(GetType(MIServerLicenseProvider))> _
  Public Class AccpacLicenseValidate
    Private license As License
    Public Sub New()
      license = LicenseManager.Validate(GetType(AccpacLicenseValidate), Me)
    End Sub
    Protected Sub dispose(ByVal disposing As Boolean)
      ' With disposing False the license field is left as it is.
      If disposing AndAlso license IsNot Nothing Then
        license.Dispose()
        license = Nothing
      End If
    End Sub
  End Class
  <System.ComponentModel.LicenseProviderAttribute(GetType(MIServerLicenseProvider))> _
  Public Class SimplyLicenseValidate
    Private license As License
    Public Sub New()
      ' The type passed here must be the one carrying the attribute; that attribute is what routes
      ' the check to the shared provider.
      license = LicenseManager.Validate(GetType(SimplyLicenseValidate), Me)
    End Sub
    Protected Sub dispose(ByVal disposing As Boolean)
      If disposing AndAlso license IsNot Nothing Then
        license.Dispose()
        license = Nothing
      End If
    End Sub
  End Class
  <System.ComponentModel.LicenseProviderAttribute(GetType(MIServerLicenseProvider))> _
  Public Class PeachtreeLicenseValidate
    Private license As License
    Public Sub New()
      ' A successful return from Validate means the check passed, so after New completes license
      ' holds the grant.
      license = LicenseManager.Validate(GetType(PeachtreeLicenseValidate), Me)
    End Sub
    Protected Sub dispose(ByVal disposing As Boolean)
      If disposing AndAlso license IsNot Nothing Then
        license.Dispose()
        license = Nothing
      End If
    End Sub
  End Class
  <System.ComponentModel.LicenseProviderAttribute(GetType(MIServerLicenseProvider))> _
  Public Class ManAcctLicenseValidate
    Private license As License
    Public Sub New()
      ' Validated the same way as every other class in this namespace, through the one shared
      ' provider.
      license = LicenseManager.Validate(GetType(ManAcctLicenseValidate), Me)
    End Sub
    Protected Sub dispose(ByVal disposing As Boolean)
      If disposing AndAlso license IsNot Nothing Then
        license.Dispose()
        license = Nothing
      End If
    End Sub
  End Class
  <System.ComponentModel.LicenseProviderAttribute(GetType(MIServerLicenseProvider))> _
  Public Class AdagioLicenseValidate
    Private license As License
    Public Sub New()
      ' Throws at New rather than at first use, so code running after construction can assume the
      ' feature was granted.
      license = LicenseManager.Validate(GetType(AdagioLicenseValidate), Me)
    End Sub
    Protected Sub dispose(ByVal disposing As Boolean)
      If disposing AndAlso license IsNot Nothing Then
        license.Dispose()
        license = Nothing
      End If
    End Sub
  End Class
  <System.ComponentModel.LicenseProviderAttribute(GetType(MIServerLicenseProvider))> _
  Public Class MSSBFLicenseValidate
    Private license As License
    Public Sub New()
      ' The instance and the type reach the provider together, as in AssignUserLicenses.
      license = LicenseManager.Validate(GetType(MSSBFLicenseValidate), Me)
    End Sub
    Protected Sub dispose(ByVal disposing As Boolean)
      If disposing AndAlso license IsNot Nothing Then
        license.Dispose()
        license = Nothing
      End If
    End Sub
  End Class
  <System.ComponentModel.LicenseProviderAttribute(GetType(MIServerLicenseProvider))> _
  Public Class ServerLicenseValidate
    Private license As License
    Public Sub New()
      ' An object of this class exists only if the check it stands for passed.
      license = LicenseManager.Validate(GetType(ServerLicenseValidate), Me)
    End Sub
    Protected Sub dispose(ByVal disposing As Boolean)
      If disposing AndAlso license IsNot Nothing Then
        license.Dispose()
        license = Nothing
      End If
    End Sub
  End Class
  <System.ComponentModel.LicenseProviderAttribute(GetType(MIServerLicenseProvider))> _
  Public Class SAPLicenseValidate
    Private license As License
    Public Sub New()
      ' The check is keyed by this class's own type, like the others.
      license = LicenseManager.Validate(GetType(SAPLicenseValidate), Me)
    End Sub
    Protected Sub dispose(ByVal disposing As Boolean)
      If disposing AndAlso license IsNot Nothing Then
        license.Dispose()
        license = Nothing
      End If
    End Sub
  End Class
  <System.ComponentModel.LicenseProviderAttribute(GetType(MIServerLicenseProvider))> _
  Public Class LocalUserValidate
    Private license As License
    Public Sub New()
      ' Validation is tied to object creation, so the lifetime of the returned object is the span
      ' the license is held.
      license = LicenseManager.Validate(GetType(LocalUserValidate), Me)
    End Sub
    Protected Sub dispose(ByVal disposing As Boolean)
      If disposing AndAlso license IsNot Nothing Then
        license.Dispose()
        license = Nothing
      End If
    End Sub
  End Class
  <System.ComponentModel.LicenseProviderAttribute(GetType(MIServerLicenseProvider))> _
  Public Class BarCodingValidate
    Private license As License
    Public Sub New()
      ' Nothing is shared between instances; each keeps its own license field.
      license = LicenseManager.Validate(GetType(BarCodingValidate), Me)
    End Sub
    Protected Sub dispose(ByVal disposing As Boolean)
      If disposing AndAlso license IsNot Nothing Then
        license.Dispose()
        license = Nothing
      End If
    End Sub
  End Class
  <System.ComponentModel.LicenseProviderAttribute(GetType(MIServerLicenseProvider))> _
  Public Class LaborTrackingValidate
    Private license As License
    Public Sub New()
      ' A failure here leaves no partly built object for dispose to clean up.
      license = LicenseManager.Validate(GetType(LaborTrackingValidate), Me)
    End Sub
    Protected Sub dispose(ByVal disposing As Boolean)
      If disposing AndAlso license IsNot Nothing Then
        license.Dispose()
        license = Nothing
      End If
    End Sub
  End Class
  <System.ComponentModel.LicenseProviderAttribute(GetType(MIServerLicenseProvider))> _
  Public Class ShopFloorValidate
    Private license As License
    Public Sub New()
      ' Same compile-time type rule as POLicenseValidate applies here.
      license = LicenseManager.Validate(GetType(ShopFloorValidate), Me)
    End Sub
    Protected Sub dispose(ByVal disposing As Boolean)
      If disposing AndAlso license IsNot Nothing Then
        license.Dispose()
        license = Nothing
      End If
    End Sub
  End Class
  <System.ComponentModel.LicenseProviderAttribute(GetType(MIServerLicenseProvider))> _
  Public Class CustomReportsValidate
    Private license As License
    Public Sub New()
      ' The grant is released only through the disposing path of dispose below.
      license = LicenseManager.Validate(GetType(CustomReportsValidate), Me)
    End Sub
    Protected Sub dispose(ByVal disposing As Boolean)
      If disposing AndAlso license IsNot Nothing Then
        license.Dispose()
        license = Nothing
      End If
    End Sub
  End Class
  <System.ComponentModel.LicenseProviderAttribute(GetType(MIServerLicenseProvider))> _
  Public Class MobileDevicesValidate
    Private license As License
    Public Sub New()
      ' Catch LicenseException around this New if the caller should carry on without the feature.
      license = LicenseManager.Validate(GetType(MobileDevicesValidate), Me)
    End Sub
    Protected Sub dispose(ByVal disposing As Boolean)
      If disposing AndAlso license IsNot Nothing Then
        license.Dispose()
        license = Nothing
      End If
    End Sub
  End Class
  <System.ComponentModel.LicenseProviderAttribute(GetType(MIServerLicenseProvider))> _
  Public Class APIUseValidate
    Private license As License
    Public Sub New()
      ' Validates under whatever licensing context is current when New runs.
      license = LicenseManager.Validate(GetType(APIUseValidate), Me)
    End Sub
    Protected Sub dispose(ByVal disposing As Boolean)
      If disposing AndAlso license IsNot Nothing Then
        license.Dispose()
        license = Nothing
      End If
    End Sub
  End Class
  <System.ComponentModel.LicenseProviderAttribute(GetType(MIServerLicenseProvider))> _
  Public Class QBOLicenseValidate
    Private license As License
    Public Sub New()
      ' Last of the per-feature checks; to add a feature, copy this class, keep the attribute, and
      ' pass the new class's own type to Validate.
      license = LicenseManager.Validate(GetType(QBOLicenseValidate), Me)
    End Sub
    Protected Sub dispose(ByVal disposing As Boolean)
      ' Setting the field to Nothing after Dispose makes a repeated call harmless, as in the
      ' classes above.
      If disposing AndAlso license IsNot Nothing Then
        license.Dispose()
        license = Nothing
      End If
    End Sub
  End Class
End Namespace
