Imports System.Resources
Imports IxviLor.ClientGlobals
Imports IxviLor.Client.MIEditControl
Imports Infragistics.Win.UltraWinGrid
Imports System.Data.SqlClient
Imports System.Data
''' -----------------------------------------------------------------------------
Public Class MIQBOAccountFinder
    Inherits MIAccountingAccountFinder

#Region " Constructors and Destructors "

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Public Sub New(Optional ByVal mode As Integer = 0)

        MyBase.New(mode)

        'This call is required by the Windows Form Designer.
        Me.InitializeComponent()

        ' Use our assembly resources.
        Dim myAssembly As System.Reflection.Assembly = Me.GetType().Assembly    ' This one!
        Dim langCode As String = Application.CurrentCulture.ThreeLetterISOLanguageName.ToUpper
        ' Reads from the ".QBORes" resource family rather than the desktop finders' ".QBRes".
        rmLocal = New ResourceManager(myAssembly.GetName.Name & ".QBORes" & langCode, myAssembly)

        ' acctXfc must already be an MIQBOInterface when the base constructor returns, or CType
        ' throws. A Nothing acctXfc leaves _qboXfc as Nothing.
        _qboXfc = CType(acctXfc, MIQBOInterface)

    End Sub

#End Region ' Constructor and Destructor

#Region " Class Data "

    ''' <summary>
    ''' Typed view of acctXfc, fixed in the constructor, so online-only calls need no casts.
    ''' </summary>
    Private ReadOnly _qboXfc As MIQBOInterface

#End Region ' Class Data

#Region " Methods "

    Protected Overrides Sub UpdateAccounts()

        ' Without a connection the form closes and no rows are loaded.
        If Not _qboXfc.IsQBOConnected(True, True) Then
            Me.Close()
        Else
            ' A Nothing result adds no rows. The table is not cleared first, so rows are appended
            ' to whatever it already holds.
            Dim listOfAccounts = _qboXfc.GetAccounts(Nothing, Nothing, True)
            If listOfAccounts IsNot Nothing Then

                ' Each account becomes one row holding its name, fully qualified name, number,
                ' type and active flag.
                For Each account As CalmeRia.CalvoVan.QBOAccount In listOfAccounts
                    Dim r As DataRow = table.NewRow()
                    r("Name") = account.Name
                    r("FullName") = account.FullyQualifiedName
                    r("acctNum") = account.AcctNum
                    r("Type") = account.AccountType
                    r("Active") = account.Active
                    table.Rows.Add(r)
                Next
            End If
        End If

    End Sub

    Private Sub MIQBOAccountFinder_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        Help.ShowHelp(Me, IxviLor.ClientGlobals.HelpIndex.HelpFileName, HelpNavigator.TopicId, IxviLor.ClientGlobals.HelpIndex.MIQBOAccountFinder_base)
        hlpevent.Handled = True
    End Sub

#End Region 'Methods

End Class
