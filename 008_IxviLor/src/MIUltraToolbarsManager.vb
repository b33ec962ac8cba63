Option Explicit On
Imports System.Collections.ObjectModel
Imports System.Windows.Forms
Imports Infragistics.Win.UltraWinToolbars
Imports IxviLor.ClientGlobals

''' <summary>
''' MIUltraToolbarsManager
''' </summary>
''' <remarks>
''' Keyboard shortcuts can be set up programmatically. The user's keyboard shortcuts can also be stored in the configuration file.
''' </remarks>
Public Class MIUltraToolbarsManager
    Inherits UltraToolbarsManager

    Private _idKey As String
    ''' <summary>
    ''' The user may not assign these shortcuts: they are never saved, and their key presses are
    ''' cancelled.
    ''' </summary>
    Private _reservedKeyboardShortcuts As ReadOnlyCollection(Of Shortcut)

    Public Sub New(ByVal container As System.ComponentModel.IContainer)
        MyBase.New(container)

        _reservedKeyboardShortcuts = New ReadOnlyCollection(Of Shortcut)(New Shortcut() {Shortcut.F1, Shortcut.CtrlI, Shortcut.CtrlD, Shortcut.Del})
    End Sub

    ''' <summary>
    ''' Stores idKey, which also turns on saving when the customize dialog closes, then applies the
    ''' saved shortcuts to each toolbar, looked up by the toolbar's key.
    ''' </summary>
    Public Sub LoadKeyboardShortcuts(idKey As String)
        _idKey = idKey

        For Each toolbar As UltraToolbar In MyBase.Toolbars
            Dim shortcutsDictionary As Dictionary(Of String, Integer) = MIConfigManager.GetToolbarKeyboardShortcuts(_idKey, toolbar.Key)
            readKeyboardShortcutsFromDictionary(toolbar.Tools, shortcutsDictionary)
        Next
    End Sub

    ''' <summary>
    ''' Recurses into popup menus so nested tools also get their shortcuts. Tools missing from the
    ''' dictionary keep their current shortcut.
    ''' </summary>
    Private Sub readKeyboardShortcutsFromDictionary(ByRef tools As ToolsCollection, shortcutsDictionary As Dictionary(Of String, Integer))
        For Each tool As ToolBase In tools
            If shortcutsDictionary.ContainsKey(tool.Key) Then
                ' The stored integer is converted back to a Shortcut through its numeric string,
                ' which Enum.Parse accepts.
                tool.SharedProps.Shortcut = CType([Enum].Parse(GetType(Shortcut), CStr(shortcutsDictionary(tool.Key))), Shortcut)
            End If

            If TypeOf tool Is PopupMenuTool Then
                readKeyboardShortcutsFromDictionary(DirectCast(tool, PopupMenuTool).Tools, shortcutsDictionary)
            End If
        Next
    End Sub

    Private Sub MIUltraToolbarsManager_AfterCustomizeDialogClosed(sender As Object, e As EventArgs) Handles MyBase.AfterCustomizeDialogClosed
        ' If LoadKeyboardShortcuts has not supplied an idKey, customizations are not saved.
        If Not String.IsNullOrEmpty(_idKey) Then
            For Each toolbar As UltraToolbar In MyBase.Toolbars
                ' A fresh dictionary per toolbar means each toolbar's saved shortcuts are replaced
                ' as a whole.
                Dim shortcutsDictionary As New Dictionary(Of String, Integer)
                addKeyboardShortcutsToDictionary(toolbar.Tools, shortcutsDictionary)

                MIConfigManager.SetToolbarKeyboardShortcuts(_idKey, toolbar.Key, shortcutsDictionary)
            Next
        End If
    End Sub

    Private Sub addKeyboardShortcutsToDictionary(tools As ToolsCollection, ByRef shortcutsDictionary As Dictionary(Of String, Integer))
        For Each tool As ToolBase In tools
            ' ShortcutResolved is the effective shortcut. Tools with none, or with a reserved one,
            ' are left out of the saved set.
            If tool.ShortcutResolved <> Shortcut.None AndAlso _
                    Not _reservedKeyboardShortcuts.Contains(tool.ShortcutResolved) Then
                ' A tool key reached twice within one toolbar's tree keeps a single entry.
                shortcutsDictionary(tool.Key) = CInt(tool.ShortcutResolved)
            End If

            If TypeOf tool Is PopupMenuTool Then
                addKeyboardShortcutsToDictionary(DirectCast(tool, PopupMenuTool).Tools, shortcutsDictionary)
            End If
        Next
    End Sub

    Private Sub MIUltraToolbarsManager_BeforeShortcutKeyProcessed(sender As Object, e As BeforeShortcutKeyProcessedEventArgs) Handles MyBase.BeforeShortcutKeyProcessed
        ' Cancels key presses for reserved shortcuts and for tools that are hidden.
        If _reservedKeyboardShortcuts.Contains(e.Tool.ShortcutResolved) OrElse Not e.Tool.SharedProps.Visible Then
            e.Cancel = True
        End If
    End Sub
End Class
