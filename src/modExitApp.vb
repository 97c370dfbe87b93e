''' <summary>
''' Closes the application with Application.Exit and ignores any error it raises.
''' </summary>
Module modExitApp

    Public Function ExitApp()
        On Error Resume Next

        Application.Exit()

    End Function

End Module
