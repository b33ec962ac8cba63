' Start of the extension updater: the form's Load reads the command line itself.
Module Program
    <STAThread>
    Sub Main()
        Application.Run(New EvveDor())
    End Sub
End Module
