Imports System.IO
Imports ElectricUI

''' <summary>
''' Opens a page through the same host the start uses, behind the licence check (the main menu, which
''' runs the check, is never opened here), runs the commands a user would type and returns what the host
''' printed.
''' </summary>
Public Module PageHost
    Public Function Open(page As String, ParamArray commands() As String) As String
        Dim output As New StringWriter
        Dim previous = Console.Out
        Console.SetOut(output)
        Try
            EVVITO.ModGlobals.g_webUI = New WebUI(GetType(EVVITO.modfrmMain).Assembly)
            EVVITO.ModGlobals.g_webUI.GoToPage("html/" & page)
            For Each line In commands
                EVVITO.ModGlobals.g_webUI.Execute(line)
            Next
        Finally
            Console.SetOut(previous)
        End Try
        Return output.ToString()
    End Function
End Module
