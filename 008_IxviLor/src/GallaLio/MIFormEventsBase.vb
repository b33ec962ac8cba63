Imports System.ComponentModel

Namespace GallaLio
Public Class MIFormEventsBase


    Private Sub MIFormEventsBase_Shown(ByVal sender As System.Object, _
                                       ByVal e As System.EventArgs) Handles MyBase.Shown

        ' Site is Nothing at run time, so the focus handlers are attached; only a form sited in
        ' designer mode skips this.
        If Me.Site Is Nothing OrElse Not Me.Site.DesignMode Then
            captureGotFocus(Me)
        End If


    End Sub

    ''' <summary>
    ''' Recurses depth-first through the control tree, so controls nested in containers also reset
    ''' the timeout; controls added after Shown get no handler.
    ''' </summary>
    Private Sub captureGotFocus(ByVal ctrl As Control)

        AddHandler ctrl.GotFocus, AddressOf control_GotFocus

        For Each c As Control In ctrl.Controls
            captureGotFocus(c)
        Next

    End Sub

    Private Sub control_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs)

        If Me.Site Is Nothing OrElse Not Me.Site.DesignMode Then
            ' Every hooked control shares this one handler, so any focus change restarts the
            ' timeout.
            IxviLor.ClientGlobals.MIUtils.ResetTimeoutTimer(Nothing)
        End If
    End Sub

    Private Sub removeGotFocus(ByVal ctrl As Control)

        ' Mirrors captureGotFocus over the same tree; removing a handler that was never added does
        ' nothing.
        RemoveHandler ctrl.GotFocus, AddressOf control_GotFocus

        For Each c As Control In ctrl.Controls
            removeGotFocus(c)
        Next

    End Sub

    Private Sub MIFormEventsBase_Closing(ByVal sender As Object, _
                                         ByVal e As System.ComponentModel.CancelEventArgs) _
                                         Handles MyBase.Closing

        removeGotFocus(Me)

    End Sub
End Class
End Namespace
