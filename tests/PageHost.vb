Imports System.IO
Imports ElectricUI
Imports ElectricUI.Au.DataAccess
Imports EVVITO.ModGlobals

''' <summary>
''' Opens a page through the same host the start uses, behind the licence check: the start's and the
''' main menu's steps before the check run as they do there, but the main menu itself is never opened.
''' Then runs the commands a user would type (or a step a test takes itself, as an Action) and returns
''' what the host printed.
''' </summary>
Public Module PageHost
    Public Function Open(page As String, ParamArray commands() As Object) As String
        Return Run(Sub()
                       LoadLimits()
                       g_webUI = New WebUI(GetType(EVVITO.modfrmMain).Assembly)
                       g_defaultDB = New SQLite(My.Application.Info.DirectoryPath & "/app/data/default.db", True, False)
                       g_playercreationDB = New SQLite(My.Application.Info.DirectoryPath & "/app/data/playercreation.db", True, False)
                       GetUSDatabaseInfo()
                       g_webUI.GoToPage("html/" & page)
                   End Sub) & Run(commands)
    End Function

    ''' <summary>Runs the commands on the current host (a step a test takes itself as an Action) and returns what was printed.</summary>
    Public Function Run(ParamArray commands() As Object) As String
        Dim output As New StringWriter
        Dim previous = Console.Out
        Console.SetOut(output)
        Try
            For Each line In commands
                If TypeOf line Is Action Then CType(line, Action)() Else g_webUI.Execute(line)
            Next
        Finally
            Console.SetOut(previous)
        End Try
        Return output.ToString()
    End Function

    ''' <summary>Runs one step a test takes itself and returns what was printed.</summary>
    Public Function Run(act As Action) As String
        Return Run(New Object() {act})
    End Function
End Module
