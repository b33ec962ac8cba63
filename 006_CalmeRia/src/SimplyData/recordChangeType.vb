Namespace SimplyData
    ''' <summary>
    ''' The members have implicit values 0 and 1, so reordering them swaps the stored numbers.
    ''' </summary>
    Public Enum recordChangeType
        addDeltaToDouble
        setValue
    End Enum
End Namespace
