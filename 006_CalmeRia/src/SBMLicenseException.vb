''' <summary>
''' This Exception type is used when there is any attempt to use Simply Business features without a valid license.
''' </summary>
Public Class SBMLicenseException
    Inherits Exception

    ''' <summary>
    ''' Generates an exception that would be raised by a Simply Business component if the user does not have a valid license to use the requested feature.
    ''' </summary>
    Public Sub New(ByVal errorMessage)
        ' The message is passed straight to the base Exception constructor, so it becomes the
        ' Message text callers see, and no inner exception is attached.
        MyBase.New(errorMessage)
    End Sub

End Class
