' Starts the example form; the tag service must already be running on this machine.
Module ModuleMain
    Sub Main()
        Application.EnableVisualStyles()
        Application.Run(New FormExample)
    End Sub
End Module
