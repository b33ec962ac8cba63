Option Explicit On
Option Strict On

Imports System.Windows.Forms
Imports System.Data
Imports System.ComponentModel

Imports Infragistics.Win
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.Misc
Imports Infragistics.Win.UltraWinEditors
Imports Infragistics.Win.UltraWinMaskedEdit
Imports Infragistics.Win.UltraWinToolbars

Imports IxviLor.Client.MISourceComponent
Imports IxviLor.ClientGlobals


Namespace IxviLor.Client.MIUltraDataGrid
''' <summary>
''' Data Grid Renders
''' </summary>
Partial Public Class MIUltraDataGrid
    Inherits Infragistics.Win.UltraWinGrid.UltraGrid

#Region "Internal Control Object Declarations"
    ''' <summary>
    ''' Declared WithEvents, so methods of this class can handle the currency manager's events
    ''' through Handles clauses, and they follow whichever manager is assigned here.
    ''' </summary>
    Private WithEvents myCM As CurrencyManager
    Private mySource As IxviLor.Client.MISourceComponent.MISourceComponent
    ''' <summary>
    ''' ColDefs returns this array itself, not a copy, so callers that change its elements change
    ''' the grid's column definitions.
    ''' </summary>
    Private table_col() As DataGridCtl
    Private defaultTable_col() As DataGridCtl
    Private hasLineNumCol As Boolean = False
    Private lineNumColCaption As String
    Private preferredColIndex As Integer
    Private _defaultParent As String = ""
    Private Const prefColName As String = "-Preferred-"
#End Region

#Region " External Events "

#Region "Custom Events"
    Public Event DrillDown As DrillDownEventHandler
    Public Event BeforeFind As BeforeFindEventHandler
    Public Event DoubleClickOnRow As DoubleClickOnRowEventHandler
    Public Event PreferredChanged As PreferredChangedEventHandler
    Public Event AddNewLine As AddNewLineEventHandler
    Public Event BeforeDeleteLine As BeforeDeleteLineEventHandler
    Public Event AfterDeleteLine As AfterDeleteLineEventHandler
    Public Event CountChanged As CountChangedEventHandler
    Friend WithEvents mnuItemCopy As New MenuItem
    Friend WithEvents baseContextMenu As System.Windows.Forms.ContextMenu
    Public Event MIAfterSelectChange As MIAfterSelectChangeEventHandler
#End Region

#End Region

#Region " Globals "

    Protected ThisSession As MISession
    Protected myTable As DataTable
    Private addedUnboundColumns As ArrayList
    Public mouseUpUIElement As UIElement

    Private myAllowNewRow As Boolean = False
    Private myKeepFocusOnCurrentRow As Boolean = False

    ''' <summary>
    ''' Field initializers run in the order they are written, so asm, resName and sLang must stay
    ''' above rmLocal, which reads all three.
    ''' </summary>
    Private asm As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
    Private resName As String = "Res"
    ''' <summary>
    ''' This is the current culture's uppercased three-letter language code, for example ENG for
    ''' English, which gives the resource base name ResENG.
    ''' </summary>
    Private sLang As String = Application.CurrentCulture.ThreeLetterISOLanguageName.ToUpper
    ''' <summary>
    ''' Creating the ResourceManager does not load resources; a missing resource set for the
    ''' language only fails when a string is first requested.
    ''' </summary>
    Protected rmLocal As System.Resources.ResourceManager = New System.Resources.ResourceManager(resName & sLang, asm)

    Private savedContextMenu As ContextMenu
    Private cellEditContextMenu As ContextMenu


    Private WithEvents mnuCopy As MenuItem
    Private WithEvents mnuCut As MenuItem
    Private WithEvents mnuPaste As MenuItem

    Private lastTabNewRow As Integer = 0

    Private curIdField As String = Nothing
    Private initializingLayout As Boolean = False
    Private canEditCustCols As Boolean
    Private showCustCols As Boolean
    Private defaultLayoutInfo As ArrayList
    Private myAllowDeleteByKey As Boolean = False
    Private calcDates As New ArrayList
    Private ISODateUnboundPostfix As String = "_dateunbound"
    Protected addedComponents As New ArrayList
    Private _rendering As Boolean = False
    ''' <summary>
    ''' The tuple is stored as Object, so with Option Strict On its items can only be read after
    ''' converting it back to a tuple type.
    ''' </summary>
    Private colSort As Object = (Nothing, 0, False)
#End Region

    ''' <summary>
    ''' The constructor body is empty, but the field initializers above still run before it.
    ''' </summary>
    Public Sub New()
    End Sub

#Region " Properties "

    Public Property AllowDeleteByKey() As Boolean
        Get
            Return myAllowDeleteByKey
        End Get
        Set(ByVal value As Boolean)
            myAllowDeleteByKey = value
        End Set
    End Property

    Public Property AllowNewRow() As Boolean
        Get
            Return myAllowNewRow
        End Get
        Set(ByVal value As Boolean)
            ' The getter returns only this flag, so a later direct change to
            ' DisplayLayout.TabNavigation is not reflected in AllowNewRow.
            myAllowNewRow = value
            ' When new rows are allowed, Tab keeps moving from cell to cell inside the grid.
            ' Otherwise focus leaves the grid after the last cell.
            If value Then
                MyBase.DisplayLayout.TabNavigation = TabNavigation.NextCell
            Else
                MyBase.DisplayLayout.TabNavigation = TabNavigation.NextControlOnLastCell
            End If
        End Set
    End Property

    Public Property KeepFocusOnCurrentRow() As Boolean
        Get
            Return myKeepFocusOnCurrentRow
        End Get
        Set(ByVal value As Boolean)
            myKeepFocusOnCurrentRow = value
        End Set
    End Property

    Public ReadOnly Property ColDefs() As DataGridCtl()
        Get
            Return table_col
        End Get
    End Property

    ''' <summary>
    ''' The name is chosen in this order: the top-level control, then _defaultParent, then the
    ''' grid's own Name. For example, a grid not yet placed on a form with _defaultParent "Orders"
    ''' returns "Orders".
    ''' </summary>
    Private ReadOnly Property _topControlName() As String
        Get
            Dim controlName As String
            If Me.TopLevelControl IsNot Nothing Then
                controlName = Me.TopLevelControl.Name
            ElseIf Not String.IsNullOrEmpty(_defaultParent) Then
                controlName = _defaultParent
            Else
                controlName = Me.Name
            End If
            Return controlName
        End Get
    End Property

    Private ReadOnly Property _canReadSalesOrders() As Boolean
        Get
            Dim canRead As Boolean
            ' Any exception from the desktop context lookup is turned into False, so reading this
            ' property never throws.
            Try
                canRead = ContextManager.DesktopContext.AccountingXfcCanDo(gAcctXfcCapability.ReadSalesOrders)
            Catch ex As Exception
                canRead = False
            End Try
            Return canRead
        End Get
    End Property

#End Region

    Protected Overrides Function ProcessKeyPreview(ByRef m As System.Windows.Forms.Message) As Boolean
        Dim result As Boolean
        ' The virtual key code is in the low 16 bits of WParam, and the mask removes the rest. For
        ' example, a WParam of 9 gives Keys.Tab.
        Dim keyCode As Keys = CType(m.WParam.ToInt32() And Keys.KeyCode, Keys)
        ' Both branches pass the message to the base class in the same way, so the result is the
        ' base class's answer for every key.
        If keyCode = Keys.Tab Then
            result = MyBase.ProcessKeyPreview(m)
        Else
            result = MyBase.ProcessKeyPreview(m)
        End If
        Return result
    End Function

End Class
End Namespace
