Imports System.Reflection

''' <summary>
''' Adds a QuickBooks Online connection check and an online account fetch in front of the inherited
''' account comparison, and loads its text from a QuickBooks Online resource set.
''' </summary>
Public Class MIQBOCheckMatchingGLAccounts

    ''' <summary>
    ''' The inherited acctXfc cast to MIQBOInterface. Each constructor sets it only after the base
    ''' constructor has run, because acctXfc is set there. CType throws if acctXfc holds some other
    ''' interface type.
    ''' </summary>
    Private _qboXfc As MIQBOInterface

#Region " Overloaded Constructors "

    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()

        ' The base constructor supplies acctXfc itself; no interface is passed in here.
        MyBase.New()

        Me._qboXfc = CType(Me.acctXfc, MIQBOInterface)

        'This call is required by the Windows Form Designer.
        initializeInterface()

    End Sub

    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' <param name="subledgerDS">[in/out] Typed Dataset containing accounts to check</param>
    ''' <param name="useXFC">[in] MIAccountingInterface Object.  Defaults to Nothing.  The only time a value is specified
    '''  is when called by another class that already has an instance of the appropriate class
    '''  to pass.</param>
    ''' <remarks></remarks>
    Public Sub New(ByRef subledgerDS As DataSet, Optional ByRef useXFC As MIAccountingInterface = Nothing)

        ' The caller's dataset and optional interface go to the base first, so acctXfc holds
        ' either the passed interface or the base's own before the cast below.
        MyBase.New(subledgerDS, useXFC)

        Me._qboXfc = CType(Me.acctXfc, MIQBOInterface)

        'This call is required by the Windows Form Designer.
        initializeInterface()

    End Sub    ' New

    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' <param name="procTbl">[in] DataTable containing accounts to check</param>
    ''' <param name="useXFC">[in] MIAccountingInterface Object.  Defaults to Nothing.  The only time a value is specified
    '''  is when called by another class that already has an instance of the appropriate class
    '''  to pass.</param>
    ''' <remarks></remarks>
    Public Sub New(ByRef procTbl As DataTable, Optional ByRef useXFC As MIAccountingInterface = Nothing)

        MyBase.New(procTbl, useXFC)

        Me._qboXfc = CType(Me.acctXfc, MIQBOInterface)

        'This call is required by the Windows Form Designer.
        initializeInterface()

    End Sub    ' New

    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' <param name="acctId">[in] Single account Id to pass</param>
    ''' <param name="acctName">[in] Single account name to pass</param>
    ''' <param name="useXFC">[in] MIAccountingInterface Object.  Defaults to Nothing.  The only time a value is specified
    '''  is when called by another class that already has an instance of the appropriate class
    '''  to pass.</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal acctId As String, ByVal acctName As String, Optional ByRef useXFC As MIAccountingInterface = Nothing)

        MyBase.New(acctId, acctName, useXFC)

        Me._qboXfc = CType(Me.acctXfc, MIQBOInterface)

        'This call is required by the Windows Form Designer.
        initializeInterface()

    End Sub     ' New

#End Region     'Overloaded constructors

#Region " Methods "

    ''' <summary>
    ''' Code common to all constructor calls.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub initializeInterface()

        ' A form already disposed by the time this runs gets no controls and no resource manager.
        If Me.IsDisposed Then Exit Sub

        Me.InitializeComponent()

        '-- Set the resource manager to use region neutral resource fileset ( resources_<2-Character language code>.resources )
        Dim a As Assembly = Me.GetType().Assembly
        ' For an English culture ThreeLetterISOLanguageName is "eng", so fiName is "ENG" and the
        ' base name becomes the assembly name plus ".QBOResENG".
        Dim fiName As String = System.Windows.Forms.Application.CurrentCulture.ThreeLetterISOLanguageName.ToUpper()
        ' Replaces the rmLocal set by the base, so lookups through rmLocal read the QuickBooks
        ' Online resource set.
        Me.rmLocal = New System.Resources.ResourceManager(a.GetName().Name + ".QBORes" & fiName, a)

    End Sub     ' initializeInterface

#End Region     'Methods

#Region " Event Handlers "

    Private Sub MIQBOCheckMatchingGLAccounts_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Appends the interface's display name to the button caption as the form loads.
        Me.btnCreateInAccounting.Text &= Me._qboXfc.InterfaceDisplayName()

    End Sub ' MIQBOCheckMatchingGLAccounts_Load

    Private Sub MIQBOCheckMatchingGLAccounts_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested

        ' Opens this screen's own help topic in place of any the base form offers.
        Help.ShowHelp(Me, IxviLor.ClientGlobals.HelpIndex.HelpFileName, HelpNavigator.TopicId, IxviLor.ClientGlobals.HelpIndex.MIQBOCheckMatchingAccounts_base)
        ' Marks the request handled so it does not pass on to a parent control.
        hlpevent.Handled = True

    End Sub     'HelpRequested for MIQBOCheckMatchingGLAccounts

    Private Sub MIQBOCheckMatchingGLAccounts_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing

        'Clear previously stored account data to ensure a fresh retrieve on next call to service
        Me._qboXfc.AccountList = Nothing

    End Sub     ' MIQBOCheckMatchingGLAccounts_Closing

#End Region     'Event Handlers

#Region " Overrides "

    ''' <summary>
    ''' Confirms the connection, then loads every QuickBooks Online account onto the interface, then
    ''' lets the base compare. The maxAccountNameLength argument is ignored: the configured
    ''' QBOMaximumAccountNameLength goes to the base instead.
    ''' </summary>
    Protected Overrides Sub CheckMatchingAccounts(ByVal maxAccountNameLength As UShort)

        '-- Check that user is connected to QBO
        If Me._qboXfc Is Nothing Then
            ' Re-derives the cast if the field is empty when the check runs.
            Me._qboXfc = CType(Me.acctXfc, MIQBOInterface)
        End If
        ' When the interface reports no connection, the form closes, so no accounts are fetched
        ' and the base comparison never runs.
        If Not Me._qboXfc.IsQBOConnected(True, True) Then
            Me.Close()
            Exit Sub
        End If

        '-- Get all QBO accounts
        Me._qboXfc.GetAccounts(Nothing, Nothing, False)

        '-- Call base class so let it do the rest.
        MyBase.CheckMatchingAccounts(CType(IxviLor.ClientGlobals.MIConfigManager.AppSettings.QBOMaximumAccountNameLength, UShort))

    End Sub ' CheckMatchingAccounts

#End Region ' Overrides 

End Class
