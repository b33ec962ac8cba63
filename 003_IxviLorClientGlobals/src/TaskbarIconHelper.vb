Imports System.Reflection
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
'''<summary>
''' Documentation:
''' see http://social.msdn.microsoft.com/Forums/en/winforms/thread/4f1a3a10-055f-4596-a6c2-4301cd02980b
''' and http://social.msdn.microsoft.com/Forums/en/winforms/thread/2815917b-f14f-4d8c-a507-d3802a9cb68e
''' </summary>
<System.Security.SecuritySafeCritical> _
Public Class TaskbarIconHelper
    ''' <summary>
    ''' Cache for Form's non-public "ownerWindow" field, shared by all calls and looked up by
    ''' reflection on first use only.
    ''' </summary>
    Private Shared fi_ownerWindow As FieldInfo
    Private Shared Function ensureOwnerWindow(ByVal form As Form) As NativeWindow
        If fi_ownerWindow Is Nothing Then
            fi_ownerWindow = GetType(Form).GetField("ownerWindow", BindingFlags.Instance Or BindingFlags.NonPublic)
        End If
        ' If the lookup finds no such field, Nothing is returned and ResetTaskbarIcon sends
        ' nothing.
        If fi_ownerWindow Is Nothing Then
            Return Nothing
        End If

        ' TryCast gives Nothing when the field is unset or holds something other than a
        ' NativeWindow.
        Return TryCast(fi_ownerWindow.GetValue(form), NativeWindow)
    End Function

    Public Shared Sub ResetTaskbarIcon(ByVal form As Form)
        ' Only forms hidden from the taskbar are handled; a null form or one shown in the taskbar
        ' is left unchanged.
        If form IsNot Nothing AndAlso (Not form.ShowInTaskbar) Then
            Dim window As NativeWindow = TaskbarIconHelper.ensureOwnerWindow(form)
            ' A zero handle means the owner window has no native handle, so there is nothing to
            ' send to.
            If window IsNot Nothing AndAlso window.Handle <> IntPtr.Zero Then
                ' The message goes to the owner window's handle, not the form's own, with wParam 1
                ' and a zero lParam.
                TaskbarIconHelper.UnsafeNativeMethods.SendMessage(window.Handle, &H80, 1, IntPtr.Zero)
            End If
        End If
    End Sub
    Public Class UnsafeNativeMethods

        <DllImport("USER32.dll", EntryPoint:="SendMessage", CharSet:=CharSet.Auto)>
        Public Shared Function SendMessage(ByVal hWnd As IntPtr, ByVal Msg As Integer, ByVal wParam As Integer, ByVal lParam As IntPtr) As IntPtr
        End Function

    End Class
End Class
