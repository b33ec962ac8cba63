''' <summary>
''' Small value helpers the connectors call by class name.
''' </summary>
Public NotInheritable Class UtilityFunctions

    Private Sub New()
    End Sub

    ''' <summary>
    ''' The value, or valueIfNull ("" unless given) when it is Nothing or DBNull.
    ''' </summary>
    Public Shared Function NZ(ByVal value As Object, Optional ByVal valueIfNull As Object = "") As Object
        If value Is Nothing OrElse IsDBNull(value) Then Return valueIfNull
        Return value
    End Function

End Class
