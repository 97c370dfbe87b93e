' Handles the exit prompt: one function confirms the exit and shuts the program down, and the
' other cancels it. Both reset ExitLoop to 0. The four IPageIncludeHandler callbacks are empty.
Imports ElectricUI
Imports System.Collections.Specialized


Public Class inc_common
    Implements ElectricUI.IPageIncludeHandler

    Public Sub OnLoadStart(ByVal webui As ElectricUI.WebUI, ByVal queryStringParams As System.Collections.Specialized.NameValueCollection) Implements ElectricUI.IPageIncludeHandler.OnLoadStart
    End Sub

    Public Sub OnLoadEnd(ByVal webui As ElectricUI.WebUI, ByVal queryStringParams As System.Collections.Specialized.NameValueCollection) Implements ElectricUI.IPageIncludeHandler.OnLoadEnd
    End Sub

    Public Sub JavaScriptContextCreated(ByVal webui As WebUI) Implements IPageIncludeHandler.JavaScriptContextCreated
    End Sub

    Public Sub CloseDown(ByVal webui As WebUI) Implements IPageIncludeHandler.CloseDown
    End Sub

    ''' <summary>
    ''' Marks the game as exiting, releases the league data and ends the program (ExitApp).
    ''' Unlike leaving a league, it keeps the database handles and UserLoaded and does not
    ''' change the page.
    ''' </summary>
    Public Function loadExitGame(webui As WebUI, jsonObj As Object)
        StopAllSounds()
        ' ExitState and FormsAreClosing are raised before anything is released, so both are
        ' already set while the league data is cleared and ExitApp runs.
        ExitState = True
        FormsAreClosing = True
        Config = Nothing
        PlayerList = Nothing
        CoachList = Nothing
        TeamList = Nothing
        ConferenceList = Nothing
        CurrentStatsList = Nothing
        TourneyStatsList = Nothing
        InjuryList = Nothing
        ' As when leaving a league, only ScheduleList indices 1 through 142 are cleared.
        For i As Integer = 1 To 142
            ScheduleList(i) = Nothing
        Next i
        League = Nothing
        TeamStatsList = Nothing
        AwardList = Nothing
        RecruitList = Nothing
        TeamGameRecordList = Nothing
        TeamSeasonRecordList = Nothing
        TeamCareerRecordList = Nothing
        ConfGameRecordList = Nothing
        ConfSeasonRecordList = Nothing
        ConfCareerRecordList = Nothing
        LeagueGameRecord = Nothing
        LeagueSeasonRecord = Nothing
        LeagueCareerRecord = Nothing
        PlayList = Nothing
        SuggestionList = Nothing
        RecruitReportList = Nothing
        TransferList = Nothing
        ExitLoop = 0
        ExitApp()
        Return Nothing
    End Function

    ''' <summary>
    ''' Cancels a pending exit by setting ExitState back to False and ExitLoop to 0. All league data
    ''' stays in place, and the function returns Nothing.
    ''' </summary>
    Public Function loadNoExitGame(webui As WebUI, jsonObj As Object)
        ExitState = False
        ExitLoop = 0
        Return Nothing
    End Function
End Class
