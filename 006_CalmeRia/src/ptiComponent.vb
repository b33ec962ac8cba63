Class ptiComponent

    ''' <summary>
    ''' Every field, even date and quantity, is text that starts empty, not Nothing.
    ''' </summary>
    Public RevisionNum As String = ""
    Public EffectiveDate As String = ""
    Public Quantity As String = ""
    Public ComponentItemID As String = ""

End Class
