Imports ElectricUI


''' <summary>
''' Key Dates page: the header shows the league name and logo, and the right region shows the
''' current in-game date.
''' </summary>
Public Class dates

    Inherits BasePageHandler
    Implements ICustomPageBackground

    'This event is fired when the page starts loading, before the page layout has been loaded.
    'It is too early to set the value of any controls here; do that in OnLoadEnd below.
    Overrides Sub OnLoadStart(ByVal webui As ElectricUI.WebUI, ByVal queryStringParams As System.Collections.Specialized.NameValueCollection)
        ' Save the outgoing screen before overwriting the active one; swapping these two lines
        ' would leave sLastForm set to "KeyDates".
        sLastForm = sActiveForm
        sActiveForm = "KeyDates"
    End Sub

    'Quite probably you will never need to use this event
    Overrides Sub JavaScriptContextCreated(ByVal webui As ElectricUI.WebUI)
    End Sub

    'This event is fired when the page has finished loading.
    Overrides Sub OnLoadEnd(ByVal webui As ElectricUI.WebUI, ByVal queryStringParams As System.Collections.Specialized.NameValueCollection)
        Dim sText As String
        Dim sLeagueHeader As String = League.GetLeagueName
        ' Embed the league logo only when its file is found; otherwise the header shows just the
        ' league name, so no broken image appears.
        If fileExists(League.GetLogoPath() & "assn/" & League.GetLeagueLogoPath()) Then
            webui.setCenterWindowRegion("<img style=vertical-align:middle height=27 src=disk://graphics/logos/assn/" & League.GetLeagueLogoPath() & "> " & sLeagueHeader)
        Else
            webui.setCenterWindowRegion(sLeagueHeader)
        End If

        sText = GetToday()

        webui.setRightWindowRegion(sText)
        ShowUserBanner("Key Dates")
    End Sub

    'This event is fired when the page is closed down.
    Overrides Sub CloseDown(webui As WebUI)
    End Sub

    'This event is fired when the page is about to be unloaded.
    Overrides Sub QueryUnload(webui As WebUI, ByRef cancel As Boolean)
    End Sub

    'Set a custom background for a page
    'The function returns an application relative URL where the background image can be found.
    Public Overrides Function GetBackgroundURL() As String Implements ICustomPageBackground.GetBackgroundURL
        Return "app://backgrounds/bg.png"
    End Function

End Class
