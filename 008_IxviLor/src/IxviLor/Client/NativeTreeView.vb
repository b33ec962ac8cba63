Namespace IxviLor.Client

    ''' <summary>
    ''' This class is derived from TreeView to support setting the style of the tree control on creation.
    ''' Otherwise, you get unwanted style elements in the tree-view.
    ''' </summary>
    Public Class NativeTreeView
        Inherits System.Windows.Forms.TreeView

        ''' <summary>
        ''' A Win32 call in uxtheme.dll that applies a visual theme to one window. Passing
        ''' "EXPLORER" as the sub-app name and Nothing as the id list gives the tree the Explorer
        ''' look.
        ''' </summary>
        Private Declare Unicode Function SetWindowTheme Lib "uxtheme.dll" Alias "SetWindowTheme" (ByVal hWnd As IntPtr, ByVal pszSubAppName As String, ByVal pszSubIdList As String) As Integer

        ''' <summary>
        ''' The theme is applied right after the native handle is created, so a recreated handle
        ''' gets the theme again.
        ''' </summary>
        Protected Overrides Sub CreateHandle()
            MyBase.CreateHandle()
            SetWindowTheme(MyBase.Handle, "EXPLORER", Nothing)
        End Sub

        ''' <summary>
        ''' Reapplies the same theme to the current handle on demand.
        ''' </summary>
        Public Sub SetWindowTheme()
            SetWindowTheme(MyBase.Handle, "EXPLORER", Nothing)
        End Sub

        Protected Overrides Sub OnNodeMouseClick(e As TreeNodeMouseClickEventArgs)
            MyBase.OnNodeMouseClick(e)

            ' A right click does not select a node by itself. Selecting it here makes the clicked
            ' node the SelectedNode before any context-menu code runs.
            If e.Button = System.Windows.Forms.MouseButtons.Right Then
                MyBase.SelectedNode = e.Node
            End If
        End Sub

    End Class

End Namespace
