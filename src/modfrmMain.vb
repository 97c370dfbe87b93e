Imports ElectricUI

''' <summary>
''' The start: counts the photo files (LoadLimits), creates the host, hands it to the program as
''' g_webUI and opens the main menu, whose load runs the licence check.
''' </summary>
Module modfrmMain
    Public Sub Main()
        LoadLimits()
        g_webUI = New WebUI(GetType(modfrmMain).Assembly)
        g_webUI.Run(Console.In, "html/mainmenu.html")
    End Sub
End Module
