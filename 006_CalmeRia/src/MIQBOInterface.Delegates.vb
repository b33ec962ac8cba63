Partial Public Class MIQBOInterface
    Inherits MIAccountingInterface

#Region " Events "
    ''' <summary>
    ''' Callback signature taking no arguments.
    ''' </summary>
    Public Delegate Sub ConnectionClosedHander()
    ''' <summary>
    ''' Callback signature carrying a status message and an integer progress value.
    ''' </summary>
    Public Delegate Sub UpdateConnectionStatusHandler(message As String, percentComplete As Integer)

#End Region 'Events

End Class
