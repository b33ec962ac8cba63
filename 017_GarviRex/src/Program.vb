' Start of the updater: the form's Load reads the command line itself.
Module Program
    <STAThread>
    Sub Main()
        Application.Run(New GarviRex())
    End Sub
End Module
