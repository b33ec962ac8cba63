''' <summary>
''' Application-wide events that a library raises and the hosting program listens to.
''' </summary>
Public Class EventPublisher

    Public Shared ReadOnly Property Publisher As New EventPublisher

    ''' <summary>The session timed out for lack of activity.</summary>
    Public Event AppTimeout As EventHandler

    ''' <summary>The accounting integration did not answer in time.</summary>
    Public Event AccountingIntegrationTimeout As EventHandler

    Public Sub RaiseAppTimeout()
        RaiseEvent AppTimeout(Me, EventArgs.Empty)
    End Sub

    Public Sub RaiseAccountingIntegrationTimeout()
        RaiseEvent AccountingIntegrationTimeout(Me, EventArgs.Empty)
    End Sub
End Class
