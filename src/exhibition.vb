' Drives the exhibition-game setup page. On load it resets the pending team choices. JavaScript
' callbacks then fill both team dropdowns and record each side's team, jersey and control picks in
' shared temporary values. Picking a team rebuilds that side's jersey dropdown and logo, and
' returns an ok flag that is true only when both sides hold different nonzero teams. Advancing
' flags an exhibition and opens the 2D game screen, while cancelling drops the loaded league data,
' deletes the working save and .coa files, and returns to the main menu.
Imports System.Text
Imports ElectricUI

Public Class exhibition
    Inherits BasePageHandler
    Implements ICustomPageBackground

    Dim bChangeOK As Boolean

    Public Overrides Sub OnLoadStart(ByVal webui As ElectricUI.WebUI, ByVal queryStringParams As System.Collections.Specialized.NameValueCollection)
        ' Zeroing both team picks keeps the ok flag from loadShowTeam false until each side is
        ' chosen again on this visit.
        GamePlayType = 0 'set Game Play Mode to Exhibition
        HomeTeamTemp = 0
        AwayTeamTemp = 0
    End Sub

    Public Overrides Sub JavaScriptContextCreated(ByVal webui As ElectricUI.WebUI)

    End Sub

    Public Overrides Sub OnLoadEnd(ByVal webui As ElectricUI.WebUI, ByVal queryStringParams As System.Collections.Specialized.NameValueCollection)

        '---- set CSS for center area covering top area but leaving info area ----
        webui.setCenterWindowRegion("")

    End Sub

    Public Overrides Sub CloseDown(ByVal webui As ElectricUI.WebUI) ' called on app shutdown

    End Sub

    Public Overrides Sub QueryUnload(ByVal webui As ElectricUI.WebUI, ByRef cancel As Boolean) ' called to verify shutdown

    End Sub

    Public Overrides Function GetBackgroundURL() As String Implements ElectricUI.ICustomPageBackground.GetBackgroundURL

        ' A fixed image is always shown behind this page.
        Return "app://backgrounds/bg.png"
    End Function

#Region "javascript callbacks"

    Public Function loadPageItems(ByVal webui As WebUI, ByVal jsonObj As Object) As Object
        Dim em As New StringBuilder

        ' Both dropdowns get identical sorted markup; the caller gets Nothing back because it
        ' needs no value.
        webui.html("#ddawayteamselect", getTeams, False)
        webui.html("#ddhometeamselect", getTeams, False)
        Return Nothing
    End Function

    ''' <summary>
    ''' Builds one div per team, sorted by its "school mascot" display name, with the team ID in
    ''' data-value so the client can send it back as "team".
    ''' </summary>
    Private Function getTeams()
        Dim em As New StringBuilder
        ' Only slots 1 through 363 are used and slot 0 stays empty, so TeamList.Count must not
        ' exceed 363.
        Dim sNames(363) As String
        Dim iNumbers(363) As Integer
        For i = 1 To TeamList.Count
            sNames(i) = TeamList.Item(i).GetSchoolName & " " & TeamList.Item(i).GetMascotName
            iNumbers(i) = TeamList.Item(i).TeamID
        Next
        'sort list by name
        Dim sDum As String
        Dim iDum As String
        ' Repeated adjacent swaps: each outer pass pushes the largest remaining name to the end,
        ' e.g. C,A,B becomes A,C,B and then A,B,C in the first pass. The ID array is swapped in
        ' step so each name keeps its team ID.
        For k = 1 To TeamList.Count
            For kk = 1 To TeamList.Count - 1
                ' String comparison follows Visual Basic's Option Compare setting, binary by
                ' default, so uppercase letters sort before lowercase.
                If sNames(kk) > sNames(kk + 1) Then
                    'swap
                    sDum = sNames(kk)
                    sNames(kk) = sNames(kk + 1)
                    sNames(kk + 1) = sDum
                    'swap numbers
                    iDum = iNumbers(kk)
                    iNumbers(kk) = iNumbers(kk + 1)
                    iNumbers(kk + 1) = iDum
                End If
            Next
        Next
        'output list
        For j = 1 To TeamList.Count
            ' The logo is looked up with the team ID as the TeamList index, so this relies on IDs
            ' matching list positions.
            em.Append("<div Class='item' data-value='" &
                              iNumbers(j) &
                              "'><image src='disk://graphics/logos/" & TeamList.Item(iNumbers(j)).GetLogoPath & "'>" & sNames(j) &
                              "</div>")
        Next
        Return em.ToString
    End Function

    ''' <summary>
    ''' Called when a team is picked; "side" 0 means home and any other value means away.
    ''' </summary>
    Public Function loadShowTeam(ByVal webui As WebUI, ByVal jsonObj As Object) As Object
        Dim em As New StringBuilder
        Dim iTemp As Integer
        Dim sPath1, sPath2, sPath3 As String
        Dim htmlvalues As New Dictionary(Of String, Object)

        'team num
        iTemp = HelperLib.getValueFromJSDataObject(jsonObj, "team", Nothing)
        'order: 0= home select, 1=away select 
        If CInt(HelperLib.getValueFromJSDataObject(jsonObj, "side", Nothing)) = 0 Then 'home
            HomeTeamTemp = iTemp
            ' Default jerseys match the item codes built below: the home side starts at 0 (home
            ' jersey) and the away side at 1 (away jersey), until loadJersey overrides them.
            HomeJerseyTemp = 0
            sPath1 = "disk://graphics/jerseys/" & TeamList.Item(iTemp).GetHomeJerseyPath
            sPath2 = "disk://graphics/jerseys/" & TeamList.Item(iTemp).GetAwayJerseyPath
            sPath3 = "disk://graphics/jerseys/" & TeamList.Item(iTemp).GetAlternateJerseyPath
            ' The data-value codes 0, 1 and 2 are what the client later sends back to loadJersey.
            em.Append("<div Class='item' data-value='0'><image src='" & sPath1 & "'> Home Jersey</div>")
            em.Append("<div Class='item' data-value='1'><image src='" & sPath2 & "'> Away Jersey</div>")
            em.Append("<div Class='item' data-value='2'><image src='" & sPath3 & "'> Alternate Jersey</div>")
            webui.html("#ddhomejerseyselect", em.ToString, False)
            Dim htmlTop As String
            '---- load team logo in top area ----
            htmlTop = "<center>"
            htmlTop &= "<img src='disk://graphics/logos/" & TeamList.Item(iTemp).GetLogoPath & "' style='height:300px; width:300px'>"
            htmlTop &= "</center>"
            webui.html("#hometop", htmlTop, False)
        Else
            AwayTeamTemp = iTemp
            AwayJerseyTemp = 1
            sPath1 = "disk://graphics/jerseys/" & TeamList.Item(iTemp).GetHomeJerseyPath
            sPath2 = "disk://graphics/jerseys/" & TeamList.Item(iTemp).GetAwayJerseyPath
            sPath3 = "disk://graphics/jerseys/" & TeamList.Item(iTemp).GetAlternateJerseyPath
            em.Append("<div Class='item' data-value='0'><image src='" & sPath1 & "'> Home Jersey</div>")
            em.Append("<div Class='item' data-value='1'><image src='" & sPath2 & "'> Away Jersey</div>")
            em.Append("<div Class='item' data-value='2'><image src='" & sPath3 & "'> Alternate Jersey</div>")
            webui.html("#ddawayjerseyselect", em.ToString, False)
            Dim htmlTop As String
            '---- load team logo in top area ----
            htmlTop = "<center>"
            htmlTop &= "<img src='disk://graphics/logos/" & TeamList.Item(iTemp).GetLogoPath & "' style='height:300px; width:300px'>"
            htmlTop &= "</center>"
            webui.html("#awaytop", htmlTop, False)
        End If

        'enable ready if both sides filled in
        If HomeTeamTemp = 0 Or AwayTeamTemp = 0 Then
            htmlvalues.Add("ok", False)
        ElseIf HomeTeamTemp = AwayTeamTemp Then
            htmlvalues.Add("ok", False)
        Else
            htmlvalues.Add("ok", True)
        End If
        ' Only ok goes back to the JavaScript caller; the chosen team stays in the shared Temp
        ' fields.
        Return htmlvalues
    End Function
    Public Function loadJersey(ByVal webui As WebUI, ByVal jsonObj As Object) As Object
        Dim jersey As Integer
        ' Stores the jersey code for the side, using the same side convention as loadShowTeam: 0
        ' home, 1 away, 2 alternate, per the items built there.
        jersey = HelperLib.getValueFromJSDataObject(jsonObj, "jersey", Nothing)

        If CInt(HelperLib.getValueFromJSDataObject(jsonObj, "side", Nothing)) = 0 Then 'home
            HomeJerseyTemp = jersey
        Else
            AwayJerseyTemp = jersey
        End If
        Return Nothing
    End Function

    Public Function loadControl(ByVal webui As WebUI, ByVal jsonObj As Object) As Object
        Dim teamcon As Integer
        ' The control value is stored as sent, with no range check here.
        teamcon = HelperLib.getValueFromJSDataObject(jsonObj, "teamcontrol", Nothing)

        If CInt(HelperLib.getValueFromJSDataObject(jsonObj, "side", Nothing)) = 0 Then 'home
            HomeControlTemp = teamcon
        Else
            AwayControlTemp = teamcon
        End If
        Return Nothing
    End Function
    Public Function loadAdvanceExhib(ByVal webui As WebUI, ByVal jsonObj As Object) As Object

        ' Both shared values are set before navigating so they are in place when the game screen
        ' loads.
        ExhibGame = True
        PlayType = "2D"
        webui.GoToPage("html/gamescreen2d.html", True)
        Return Nothing
    End Function

    Public Function loadCancelExhib(ByVal webui As WebUI, ByVal jsonObj As Object) As Object

        'drop object references
        Config = Nothing
        ' Clearing these shared references releases the loaded league data before the main menu
        ' opens.
        PlayerList = Nothing
        CoachList = Nothing
        TeamList = Nothing
        ConferenceList = Nothing
        CurrentStatsList = Nothing
        TourneyStatsList = Nothing
        InjuryList = Nothing
        ' ScheduleList entries 1 through 142 are cleared one by one; the array itself is kept.
        For i As Integer = 1 To 142
            ScheduleList(i) = Nothing
        Next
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

        UserLoaded = 0

        'kill working save file
        If fileExists(My.Application.Info.DirectoryPath & "/app/disk/saves/working.cbb") Then
            Kill(My.Application.Info.DirectoryPath & "/app/disk/saves/working.cbb")
        End If

        'kill coach of year file
        If fileExists(My.Application.Info.DirectoryPath & "/app/disk/saves/*.coa") Then
            Kill(My.Application.Info.DirectoryPath & "/app/disk/saves/*.coa")
        End If

        ' Navigation comes last, after all cleanup has run.
        webui.GoToPage("html/mainmenu.html", True)
        Return Nothing
    End Function

#End Region 'javascript callbacks

End Class
