Namespace Global.GallaLio

    ''' <summary>
    ''' The details-screen template's answer to "save the changes?", as MIAccountingOptions raises it
    ''' in SaveOptions and returns it from DoCheckSave. Only the result type is called here.
    ''' </summary>
    Partial Public Class MIDetailsTemplate

        Public Enum CheckSaveResult
            Save = 0
            DontSave = 1
            Cancel = 2
        End Enum

    End Class

End Namespace
