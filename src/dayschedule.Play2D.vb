' Handlers for the day-schedule page: one halts a pending simulation and reloads the page, the
' other copies a 2D game's control and jersey choices from the page's data into shared temp fields
' before changing pages.
Imports Microsoft.VisualBasic.ApplicationServices
Imports System.Net.Mail
Imports Steamworks
Imports ElectricUI

Partial Public Class dayschedule
    Inherits BasePageHandler
    Implements ICustomPageBackground

    Public Sub cancelGame()
        ' Zeroing DaysToSim and clearing bStopForPlay ends the run before navigation is
        ' re-enabled.
        DaysToSim = 0
        bStopForPlay = False
        g_webUI.enableNAV()
        g_webUI.setVisible("#btncancelsim", False)
        MessagePumpSet(2000)
        g_webUI.GoToPage("dayschedule.html", True)

    End Sub

    Public Function loadPlay2D(ByVal webui As WebUI, ByVal jsonObj As Object) As Object
        ' If a lookup yields Nothing, CInt turns it into 0.
        AwayControlTemp = CInt(HelperLib.getValueFromJSDataObject(jsonObj, "iActrl", Nothing))
        HomeControlTemp = CInt(HelperLib.getValueFromJSDataObject(jsonObj, "iHctrl", Nothing))
        AwayJerseyTemp = CInt(HelperLib.getValueFromJSDataObject(jsonObj, "iAjer", Nothing))
        HomeJerseyTemp = CInt(HelperLib.getValueFromJSDataObject(jsonObj, "iHjer", Nothing))
        PlayType = "2D"
        ' Only tournament 90 with g_iSound equal to 1 goes through the cutscene page; every other
        ' case opens starting lineups directly.
        If TournamentNumberTemp = 90 Then
            If g_iSound = 1 Then
                webui.GoToPage("html/cutscenes/cs_tournament.html", True)
            Else
                webui.GoToPage("startinglineups.html", True)
            End If
        Else
            webui.GoToPage("startinglineups.html", True)
        End If
        Return Nothing
    End Function

End Class
