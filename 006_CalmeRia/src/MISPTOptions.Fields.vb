Partial Class MISPTOptions

    ''' <summary>
    ''' The option row's currency manager, kept by checkInstalledSPTVersions for SaveSettings and
    ''' chkJobCode_Validated.
    ''' </summary>
    Private thisCM As CurrencyManager

End Class
