' Drives the tournament bracket page: it lays out region buttons for the bracket size, finds the
' next unplayed game, draws one region's bracket, and starts that game either as a hand-played 2D
' game or as a simulation. loadNextGame is the hub. It scans the Scores table for the first
' unscored game with both teams set, writes the matchup to the shared iTM* globals and copies
' names, logos and jersey paths into this page's private fields. loadShowRegion compares against
' iHome and iAway to highlight that matchup in gold, and loadPlayTM and loadSimTM build their
' screens from the same fields, so loadNextGame must have run on this instance first. Setup
' choices flow back through loadJersey and loadControl into the shared *Temp globals, and
' loadKillTM or loadCancelTM leave for the main menu, the first also releasing all loaded data.
Imports System.Text
Imports ElectricUI

Public Class tournamentmaker
    Inherits BasePageHandler
    Implements ICustomPageBackground

    Private iSeeds(4, 16) As Integer
    Private sSeedTeam(4, 16) As String
    Private Team_Array As New ArrayList

    ''' <summary>
    ''' Jersey image paths for the home team of the current matchup, filled by loadNextGame; slots
    ''' 1, 2 and 3 hold the home, away and alternate jerseys, and slot 0 is never written.
    ''' </summary>
    Private Hjerseys(3) As String
    ''' <summary>
    ''' Same layout as Hjerseys but for the away team; loadPlayTM and loadSimTM turn slots 1 to 3
    ''' into dropdown items 0 to 2.
    ''' </summary>
    Private Ajerseys(3) As String

    ''' <summary>
    ''' Logo file names and school names of the current matchup, set only when loadNextGame finds a
    ''' game; otherwise they keep whatever an earlier call stored in this instance.
    ''' </summary>
    Private sHomeLogo As String
    Private sAwayLogo As String
    Private sHome As String
    Private sAway As String
    ''' <summary>
    ''' Team IDs of the current matchup. loadShowRegion compares each bracket row against them to
    ''' pick the gold highlight, and loadPlayTM and loadSimTM pass them on as the home and visiting
    ''' teams.
    ''' </summary>
    Private iHome As Integer
    Private iAway As Integer

    ''' <summary>
    ''' Clears the shared team selections on every load, so a team chosen for an earlier game is not
    ''' carried into the next setup; loadPlayTM sets them again.
    ''' </summary>
    Public Overrides Sub OnLoadStart(ByVal webui As WebUI, ByVal queryStringParams As System.Collections.Specialized.NameValueCollection)
        HomeTeamTemp = 0
        AwayTeamTemp = 0

    End Sub

    Public Overrides Sub JavaScriptContextCreated(ByVal webui As WebUI)

    End Sub

    ''' <summary>
    ''' Fills the five region button slots according to iTMTeamsUsed. A 64-team field gets four
    ''' region buttons plus Finals. A 32-team field gets East and West plus Finals, with slots 3 and
    ''' 4 emptied. Any other count is laid out as a single Bracket button.
    ''' </summary>
    Public Overrides Sub OnLoadEnd(ByVal webui As WebUI, ByVal queryStringParams As System.Collections.Specialized.NameValueCollection)

        Dim html As String

        ' This will clear the window if it is still open
        webui.setCenterWindowRegion("")

        ' Only the values 64 and 32 are tested; every other count, not just 16, falls into the
        ' final branch.
        If iTMTeamsUsed = 64 Then   '64 Team Tournament
            html = "<button type='button' class='ui labeled icon fluid ddscb-blue button' id='btnRegion1'>"
            html = html & "<i class='stream icon'></i>"
            html = html & "Midwest"
            html = html & "</button>"
            webui.html("#regbutton1", html & "", False)

            html = "<button type='button' class='ui labeled icon fluid ddscb-blue button' id='btnRegion2'>"
            html = html & "<i class='stream icon'></i>"
            html = html & "East"
            html = html & "</button>"
            webui.html("#regbutton2", html & "", False)

            html = "<button type='button' class='ui labeled icon fluid ddscb-blue button' id='btnRegion3'>"
            html = html & "<i class='stream icon'></i>"
            html = html & "South"
            html = html & "</button>"
            webui.html("#regbutton3", html & "", False)

            html = "<button type='button' class='ui labeled icon fluid ddscb-blue button' id='btnRegion4'>"
            html = html & "<i class='stream icon'></i>"
            html = html & "West"
            html = html & "</button>"
            webui.html("#regbutton4", html & "", False)

            html = "<button type='button' class='ui labeled icon fluid ddscb-blue button' id='btnRegion5'>"
            html = html & "<i class='stream icon'></i>"
            html = html & "Finals"
            html = html & "</button>"
            webui.html("#regbutton5", html & "", False)
        ElseIf iTMTeamsUsed = 32 Then   '32 Team Tournament
            html = "<button type='button' class='ui labeled icon fluid ddscb-blue button' id='btnRegion1'>"
            html = html & "<i class='stream icon'></i>"
            html = html & "East"
            html = html & "</button>"
            webui.html("#regbutton1", html & "", False)

            html = "<button type='button' class='ui labeled icon fluid ddscb-blue button' id='btnRegion2'>"
            html = html & "<i class='stream icon'></i>"
            html = html & "West"
            html = html & "</button>"
            webui.html("#regbutton2", html & "", False)

            ' Writing empty HTML removes any button a larger layout may have left in slots 3 and
            ' 4.
            html = ""
            webui.html("#regbutton3", html & "", False)

            html = ""
            webui.html("#regbutton4", html & "", False)

            ' The Finals button keeps id btnRegion5 in both the 64- and 32-team layouts, so the
            ' fifth slot is the finals entry whichever size is used.
            html = "<button type='button' class='ui labeled icon fluid ddscb-blue button' id='btnRegion5'>"
            html = html & "<i class='stream icon'></i>"
            html = html & "Finals"
            html = html & "</button>"
            webui.html("#regbutton5", html & "", False)
        Else                            '16 Team Tournament
            html = "<button type='button' class='ui labeled icon fluid ddscb-blue button' id='btnRegion1'>"
            html = html & "<i class='stream icon'></i>"
            html = html & "Bracket"
            html = html & "</button>"
            webui.html("#regbutton1", html & "", False)

            ' A 16-team field has only the one bracket, so slots 2 to 5 are all emptied.
            html = ""
            webui.html("#regbutton2", html & "", False)

            html = ""
            webui.html("#regbutton3", html & "", False)

            html = ""
            webui.html("#regbutton4", html & "", False)

            html = ""
            webui.html("#regbutton5", html & "", False)
        End If

    End Sub

    Public Overrides Sub CloseDown(ByVal webui As WebUI)

    End Sub

    Public Overrides Sub QueryUnload(ByVal webui As WebUI, ByRef cancel As Boolean)
    End Sub

    Public Overrides Function GetBackgroundURL() As String Implements ICustomPageBackground.GetBackgroundURL
        ' The background image is resolved relative to LibPageURLBase.
        Return LibPageURLBase + "bg.png"
    End Function

    ''' <summary>
    ''' Ignores its arguments and asks the page script to run vbLoadNextTGame through the global
    ''' g_webUI rather than the webui passed in.
    ''' </summary>
    Function loadPageItems(ByVal webui As WebUI, ByVal jsonObj As Object)
        g_webUI.executeJavaScript("vbLoadNextTGame()")
        Return Nothing
    End Function

    ''' <summary>
    ''' Finds the next game to play and publishes it. It returns a dictionary with region, the
    ''' region of the chosen game, and ok, true when a game was found; it also rewrites the
    ''' Simulate, Play and Exit buttons in the top bar.
    ''' </summary>
    Function loadNextGame(ByVal webui As WebUI, ByVal jsonObj As Object)
        Dim returnObj As New Dictionary(Of String, Object)
        Dim ResultSet As New List(Of Dictionary(Of String, Object))
        Dim sHTML As String

        ' These are reset first so that, when no row qualifies, the iTM team globals read 0
        ' instead of the last matchup; iTMRegion and iTMGameNumber are not reset and keep their
        ' earlier values in that case.
        iTMHome = 0
        iTMAway = 0
        Dim bGame As Boolean = False

        'Move to next game and load matchups

        ResultSet = g_miscDB.loadDataListSQL("SELECT * FROM Scores")
        ' Rows are taken in the order the query returns them, with no ORDER BY. The first
        ' qualifying row wins because the loop exits on the next pass once bGame is set. Example:
        ' a played row at 70-65, then an unscored row with teams 3 and 9, then an unscored row
        ' with team 0 selects teams 3 and 9.
        For Each item As Dictionary(Of String, Object) In ResultSet
            If bGame Then Exit For
            ' Both scores must be 0 and both team IDs positive; an unscored row whose two teams
            ' are not yet both filled in is skipped.
            If item.Item("HomeScore") = 0 And item.Item("AwayScore") = 0 And item.Item("Home") > 0 And item.Item("Away") > 0 Then
                iTMHome = CInt(item.Item("Home"))
                iTMAway = CInt(item.Item("Away"))
                iTMRegion = CInt(item.Item("Region"))
                iTMGameNumber = CInt(item.Item("GameNumber"))
                bGame = True
            End If
        Next

        ' When no game was found this is the iTMRegion left from before.
        returnObj.Add("region", iTMRegion)

        ' This is true exactly when a row was selected, since both IDs were reset to 0 above and
        ' only a qualifying row, whose IDs are positive, sets them.
        If iTMHome > 0 And iTMAway > 0 Then
            iHome = iTMHome
            iAway = iTMAway

            ' TeamList is indexed by team ID, so both IDs of the chosen row must be present there.
            Dim oHomeTeam As clsTeam = TeamList.Item(iHome)
            sHome = oHomeTeam.GetSchoolName
            sHomeLogo = oHomeTeam.GetLogoPath
            Hjerseys(1) = oHomeTeam.GetHomeJerseyPath
            Hjerseys(2) = oHomeTeam.GetAwayJerseyPath
            Hjerseys(3) = oHomeTeam.GetAlternateJerseyPath
            oHomeTeam = Nothing

            Dim oAwayTeam As clsTeam = TeamList.Item(iAway)
            sAway = oAwayTeam.GetSchoolName
            sAwayLogo = oAwayTeam.GetLogoPath
            Ajerseys(1) = oAwayTeam.GetHomeJerseyPath
            Ajerseys(2) = oAwayTeam.GetAwayJerseyPath
            Ajerseys(3) = oAwayTeam.GetAlternateJerseyPath
            oAwayTeam = Nothing
        End If

        ' Both the Simulate and Play buttons carry the disabled class in either branch; only the
        ' label changes between the matchup names and No Games.
        If bGame Then
            returnObj.Add("ok", True)
            sHTML = "<button type='button' class='ui labeled icon fluid green disabled button' id='btnSimTournament'>"
            sHTML = sHTML + "<i class='laptop right icon'></i>"
            sHTML = sHTML + "Simulate " & sHome & " vs. " & sAway
            sHTML = sHTML + "</button>"
        Else
            returnObj.Add("ok", False)
            sHTML = "<button type='button' class='ui labeled icon fluid green disabled button' id='btnSimTournament'>"
            sHTML = sHTML + "<i class='laptop right icon'></i>"
            sHTML = sHTML + "No Games"
            sHTML = sHTML + "</button>"
        End If

        g_webUI.html("#topbutton1a", sHTML & "", False)

        If bGame Then
            sHTML = "<button type='button' class='ui labeled icon fluid green disabled button' id='btnPlayTournament'>"
            sHTML = sHTML + "<i class='basketball ball right icon'></i>"
            sHTML = sHTML + "Play " & sHome & " vs. " & sAway
            sHTML = sHTML + "</button>"
        Else
            sHTML = "<button type='button' class='ui labeled icon fluid green disabled button' id='btnPlayTournament'>"
            sHTML = sHTML + "<i class='basketball ball right icon'></i>"
            sHTML = sHTML + "No Games"
            sHTML = sHTML + "</button>"
        End If

        g_webUI.html("#topbutton1b", sHTML & "", False)

        ' The Exit button is written unconditionally and without the disabled class.
        sHTML = "<button type='button' class='ui labeled icon fluid red button' id='btnCancelTournament'>"
        sHTML = sHTML + "<i class='times right icon'></i>"
        sHTML = sHTML + "Exit"
        sHTML = sHTML + "</button>"
        g_webUI.html("#topbutton2", sHTML & "", False)

        Return returnObj
    End Function

    ''' <summary>
    ''' Draws the bracket for the region given in jsonObj's iRegion. It sets the finals header,
    ''' blanks all 15 bracket slots so slots with no row stay empty, then fills slots either from
    ''' that region's Scores rows (regions below 5) or from the Region 5 rows.
    ''' </summary>
    Function loadShowRegion(ByVal webui As WebUI, ByVal jsonObj As Object)
        Dim sHTML As String
        Dim ResultSet As New List(Of Dictionary(Of String, Object))
        Dim TeamSet As New List(Of Dictionary(Of String, Object))
        Dim sSeed As String
        Dim sTeam As String
        Dim iTeamID As Integer

        Dim sScore As String
        Dim sSeedb As String
        Dim sTeamb As String
        Dim iTeamIDb As Integer
        Dim sLogoa As String
        Dim sLogob As String

        Dim sScorea As String

        Dim iRegion As Integer = CInt(HelperLib.getValueFromJSDataObject(jsonObj, "iRegion", Nothing))

        ' Regions 1 to 4 of a field larger than 16 end in a regional final; a 16-team field, or
        ' region 5 and above, ends in the Championship.
        If iRegion < 5 And iTMTeamsUsed > 16 Then
            sHTML = "<i class='fa fa-stream'></i>"
            sHTML = sHTML + "<div class='round-details' style='color:#D5D6D7'>Regional Finals</div>" ' Final Round
            sHTML = sHTML + "<ul class='matchup championship' id='Finals'>"
            sHTML = sHTML + "<li class='team team-top'>&nbsp;<span class='vote-count'>&nbsp;</span></li>"
            sHTML = sHTML + "<li class='team team-bottom'>&nbsp;<span class='vote-count'>&nbsp;</span></li>"
            sHTML = sHTML + "</ul>"
            webui.html("#finalbracket", sHTML & "", False)
        Else
            sHTML = "<i class='fa fa-trophy'></i>"
            sHTML = sHTML + "<div class='round-details' style='color:#D5D6D7'>Championship</div>" ' Championship
            sHTML = sHTML + "<ul class='matchup championship' id='Finals'>"
            sHTML = sHTML + "<li class='team team-top'>&nbsp;<span class='vote-count'>&nbsp;</span></li>"
            sHTML = sHTML + "<li class='team team-bottom'>&nbsp;<span class='vote-count'>&nbsp;</span></li>"
            sHTML = sHTML + "</ul>"
            webui.html("#finalbracket", sHTML & "", False)
        End If
        sHTML = ""

        ' One empty pair of team lines, reused to clear every slot before filling.
        sHTML = "<li class='team team-top'>&nbsp;<span class='score'>&nbsp;</span></li>"
        sHTML = sHTML + "<li class='team team-bottom'>&nbsp;<span class='score'>&nbsp;</span></li>"
        g_webUI.html("#EastR1_1", sHTML & "", False)
        g_webUI.html("#EastR1_2", sHTML & "", False)
        g_webUI.html("#EastR1_3", sHTML & "", False)
        g_webUI.html("#EastR1_4", sHTML & "", False)

        g_webUI.html("#WestR1_1", sHTML & "", False)
        g_webUI.html("#WestR1_2", sHTML & "", False)
        g_webUI.html("#WestR1_3", sHTML & "", False)
        g_webUI.html("#WestR1_4", sHTML & "", False)

        g_webUI.html("#EastR2_1", sHTML & "", False)
        g_webUI.html("#EastR2_2", sHTML & "", False)
        g_webUI.html("#WestR2_1", sHTML & "", False)
        g_webUI.html("#WestR2_2", sHTML & "", False)

        g_webUI.html("#EastR3", sHTML & "", False)
        g_webUI.html("#WestR3", sHTML & "", False)

        g_webUI.html("#Finals", sHTML & "", False)

        ' Region rows are placed by their position j in the result set, not by GameNumber, so the
        ' query order decides the layout.
        If iRegion < 5 Then
            Dim i As Integer = 0
            Dim j As Integer = 0
            ResultSet = g_miscDB.loadDataListSQL("SELECT * FROM Scores WHERE Region = " & iRegion)
            For Each item As Dictionary(Of String, Object) In ResultSet
                i = i + 1
                If item.Item("Home") > 0 Then
                    TeamSet = g_miscDB.loadDataListSQL("SELECT * FROM Seeds WHERE TeamID = " & CLng(item.Item("Home")))
                    sTeam = TeamList.Item(item.Item("Home")).GetSchoolName
                    ' TeamSet(0) needs at least one Seeds row for the team; the seed is shown in
                    ' parentheses, for example (4).
                    sSeed = "(" & TeamSet(0).Item("Seed") & ")"
                    ' A score appears only when HomeScore is positive, so an unplayed 0-0 game
                    ' shows blank scores.
                    If item.Item("HomeScore") > 0 Then
                        sScore = item.Item("HomeScore")
                    Else
                        sScore = ""
                    End If
                    iTeamID = item.Item("Home")
                    sLogoa = "disk://graphics/logos/" & TeamList.Item(item.Item("Home")).GetLogoPath
                Else
                    sTeam = ""
                    sSeed = ""
                    sScore = ""
                    sLogoa = ""
                End If
                i = i + 1
                If item.Item("Away") > 0 Then
                    TeamSet = g_miscDB.loadDataListSQL("SELECT * FROM Seeds WHERE TeamID = " & CLng(item.Item("Away")))
                    sTeamb = TeamList.Item(item.Item("Away")).GetSchoolName
                    sSeedb = "(" & TeamSet(0).Item("Seed") & ")"
                    ' The away score is also gated on HomeScore, so both scores show or hide
                    ' together.
                    If item.Item("HomeScore") > 0 Then
                        sScorea = item.Item("AwayScore")
                    Else
                        sScorea = ""
                    End If
                    iTeamIDb = item.Item("Away")
                    sLogob = "disk://graphics/logos/" & TeamList.Item(item.Item("Away")).GetLogoPath
                Else
                    sTeamb = ""
                    sSeedb = ""
                    sScorea = ""
                    sLogob = ""
                End If
                j = j + 1
                ' For the 11th and 12th rows the away team is drawn on the top line and the home
                ' team on the bottom; every other row puts home on top.
                If j = 11 Or j = 12 Then
                    ' Gold marks the row whose home and away IDs match the matchup last chosen by
                    ' loadNextGame in this instance; with no matchup loaded iHome and iAway are 0,
                    ' and the positive-ID check stops any highlight.
                    If iTeamID = iHome And iTeamIDb = iAway And iHome > 0 And iAway > 0 Then
                        sHTML = ""
                        sHTML = sHTML & "<li class='team team-top' style='background-color:gold'><image src='" & sLogob & "' style='max-width:46px; max-height:46px; opacity: 0.3'></image><span class='team2' style='color:#333333'>" & sSeedb & " " & sTeamb & "</span><span class='score'>" & sScorea & "</span></li>"
                        sHTML = sHTML & "<li class='team team-bottom' style='background-color:gold'><image src='" & sLogoa & "' style='max-width:46px; max-height:46px; opacity: 0.3'></image><span class='team2' style='color:#333333'>" & sSeed & " " & sTeam & "</span><span class='score'>" & sScore & "</span></li>"
                    Else
                        sHTML = ""
                        sHTML = sHTML & "<li class='team team-top'><image src='" & sLogob & "' style='max-width:46px; max-height:46px; opacity: 0.3'></image><span class='team2'>" & sSeedb & " " & sTeamb & "</span><span class='score'>" & sScorea & "</span></li>"
                        sHTML = sHTML & "<li class='team team-bottom'><image src='" & sLogoa & "' style='max-width:46px; max-height:46px; opacity: 0.3'></image><span class='team2'>" & sSeed & " " & sTeam & "</span><span class='score'>" & sScore & "</span></li>"

                    End If
                Else
                    If iTeamID = iHome And iTeamIDb = iAway And iHome > 0 And iAway > 0 Then
                        sHTML = ""
                        sHTML = sHTML & "<li class='team team-top' style='background-color:gold'><image src='" & sLogoa & "' style='max-width:46px; max-height:46px; opacity: 0.3'></image><span class='team2' style='color:#333333'>" & sSeed & " " & sTeam & "</span><span class='score'>" & sScore & "</span></li>"
                        sHTML = sHTML & "<li class='team team-bottom' style='background-color:gold'><image src='" & sLogob & "' style='max-width:46px; max-height:46px; opacity: 0.3'></image><span class='team2' style='color:#333333'>" & sSeedb & " " & sTeamb & "</span><span class='score'>" & sScorea & "</span></li>"
                    Else
                        sHTML = ""
                        sHTML = sHTML & "<li class='team team-top'><image src='" & sLogoa & "' style='max-width:46px; max-height:46px; opacity: 0.3'></image><span class='team2'>" & sSeed & " " & sTeam & "</span><span class='score'>" & sScore & "</span></li>"
                        sHTML = sHTML & "<li class='team team-bottom'><image src='" & sLogob & "' style='max-width:46px; max-height:46px; opacity: 0.3'></image><span class='team2'>" & sSeedb & " " & sTeamb & "</span><span class='score'>" & sScorea & "</span></li>"

                    End If
                End If

                ' Rows 1 to 8 are first-round games laid out in the order West 1, East 1, East 4,
                ' West 4, West 3, East 3, East 2, West 2. Rows 9 to 12 fill the second round, 13
                ' and 14 the third round and 15 the final. Any further rows are not drawn.
                If j = 1 Then
                    g_webUI.html("#WestR1_1", sHTML & "", False)
                ElseIf j = 2 Then
                    g_webUI.html("#EastR1_1", sHTML & "", False)
                ElseIf j = 3 Then
                    g_webUI.html("#EastR1_4", sHTML & "", False)
                ElseIf j = 4 Then
                    g_webUI.html("#WestR1_4", sHTML & "", False)
                ElseIf j = 5 Then
                    g_webUI.html("#WestR1_3", sHTML & "", False)
                ElseIf j = 6 Then
                    g_webUI.html("#EastR1_3", sHTML & "", False)
                ElseIf j = 7 Then
                    g_webUI.html("#EastR1_2", sHTML & "", False)
                ElseIf j = 8 Then
                    g_webUI.html("#WestR1_2", sHTML & "", False)
                ElseIf j = 9 Then
                    g_webUI.html("#WestR2_1", sHTML & "", False)
                ElseIf j = 10 Then
                    g_webUI.html("#EastR2_1", sHTML & "", False)
                ElseIf j = 11 Then
                    g_webUI.html("#EastR2_2", sHTML & "", False)
                ElseIf j = 12 Then
                    g_webUI.html("#WestR2_2", sHTML & "", False)
                ElseIf j = 13 Then
                    g_webUI.html("#WestR3", sHTML & "", False)
                ElseIf j = 14 Then
                    g_webUI.html("#EastR3", sHTML & "", False)
                ElseIf j = 15 Then
                    g_webUI.html("#Finals", sHTML & "", False)
                End If
            Next
        Else
            ' The finals view reads only Region 5 rows and places them by GameNumber instead of by
            ' position.
            ResultSet = g_miscDB.loadDataListSQL("SELECT * FROM Scores WHERE Region = 5")
            Dim iCount As Integer
            For Each item As Dictionary(Of String, Object) In ResultSet
                If item.Item("Home") > 0 Then
                    TeamSet = g_miscDB.loadDataListSQL("SELECT * FROM Seeds WHERE TeamID = " & CLng(item.Item("Home")))
                    sTeam = TeamList.Item(item.Item("Home")).GetSchoolName
                    sSeed = "(" & TeamSet(0).Item("Seed") & ")"
                    If item.Item("HomeScore") > 0 Then
                        sScore = item.Item("HomeScore")
                    Else
                        sScore = ""
                    End If
                    iTeamID = item.Item("Home")
                    sLogoa = "disk://graphics/logos/" & TeamList.Item(item.Item("Home")).GetLogoPath
                Else
                    sTeam = ""
                    sSeed = ""
                    sScore = ""
                    sLogoa = ""
                End If
                If item.Item("Away") > 0 Then
                    TeamSet = g_miscDB.loadDataListSQL("SELECT * FROM Seeds WHERE TeamID = " & CLng(item.Item("Away")))
                    sTeamb = TeamList.Item(item.Item("Away")).GetSchoolName
                    sSeedb = "(" & TeamSet(0).Item("Seed") & ")"
                    If item.Item("HomeScore") > 0 Then
                        sScorea = item.Item("AwayScore")
                    Else
                        sScorea = ""
                    End If
                    iTeamIDb = item.Item("Away")
                    sLogob = "disk://graphics/logos/" & TeamList.Item(item.Item("Away")).GetLogoPath
                Else
                    sTeamb = ""
                    sSeedb = ""
                    sScorea = ""
                    sLogob = ""
                End If

                ' Offsetting GameNumber by 12 reuses the slot numbers of the regional view: game 1
                ' gives 13 (WestR3), game 2 gives 14 (EastR3), game 3 gives 15 (Finals). Any other
                ' GameNumber is drawn nowhere.
                iCount = item.Item("GameNumber") + 12

                ' Unlike the regional view, home is always on the top line here.
                If iTeamID = iHome And iTeamIDb = iAway And iHome > 0 And iAway > 0 Then
                    sHTML = ""
                    sHTML = sHTML & "<li class='team team-top' style='background-color:gold'><image src='" & sLogoa & "' style='max-width:46px; max-height:46px; opacity: 0.3'></image><span class='team2' style='color:#333333'>" & sSeed & " " & sTeam & "</span><span class='score'>" & sScore & "</span></li>"
                    sHTML = sHTML & "<li class='team team-bottom' style='background-color:gold'><image src='" & sLogob & "' style='max-width:46px; max-height:46px; opacity: 0.3'></image><span class='team2' style='color:#333333'>" & sSeedb & " " & sTeamb & "</span><span class='score'>" & sScorea & "</span></li>"
                Else
                    sHTML = ""
                    sHTML = sHTML & "<li class='team team-top'><image src='" & sLogoa & "' style='max-width:46px; max-height:46px; opacity: 0.3'></image><span class='team2'>" & sSeed & " " & sTeam & "</span><span class='score'>" & sScore & "</span></li>"
                    sHTML = sHTML & "<li class='team team-bottom'><image src='" & sLogob & "' style='max-width:46px; max-height:46px; opacity: 0.3'></image><span class='team2'>" & sSeedb & " " & sTeamb & "</span><span class='score'>" & sScorea & "</span></li>"
                End If

                If iCount = 13 Then
                    g_webUI.html("#WestR3", sHTML & "", False)
                ElseIf iCount = 14 Then
                    g_webUI.html("#EastR3", sHTML & "", False)
                ElseIf iCount = 15 Then
                    g_webUI.html("#Finals", sHTML & "", False)
                End If
            Next
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Prepares the pre-game screen for playing the current matchup by hand. It refuses later
    ''' rounds in demo mode, swaps the top buttons for a Begin Game button, shows both logos and
    ''' names, sets the shared team and jersey defaults and fills both jersey dropdowns.
    ''' </summary>
    Function loadPlayTM(ByVal webui As WebUI, ByVal jsonObj As Object)
        Dim returnObj As New Dictionary(Of String, Object)
        Dim sHTML As String

        Dim thejerseys As New StringBuilder
        Dim sjerseya As String
        Dim sjerseyb As String
        Dim sjerseyc As String

        ' This is the same value 100 that loadSimTM gives the simulator as its GameType.
        GamePlayType = 100

        ' In demo mode only games numbered 1 to 8 may be played. For example, iTMGameNumber 9
        ' shows a toast and returns ok false, with the screen left unchanged.
        If iTMGameNumber > 8 And g_IsDemo Then
            returnObj.Add("ok", False)
            g_webUI.executeJavaScript("_e.include.msgboxToast('Only first round games are playable while in demo mode - please purchase a license key to continue this tournament')")
            Return returnObj
        Else
            returnObj.Add("ok", True)
        End If

        sHTML = "<button type='button' class='ui labeled icon fluid green button' id='btnGoTM'>"
        sHTML = sHTML + "<i class='basketball ball right icon'></i>"
        sHTML = sHTML + "Begin Game"
        sHTML = sHTML + "</button>"

        g_webUI.html("#topbutton1b", sHTML & "", False)

        ' Emptying topbutton1a removes the Simulate button once play is chosen.
        sHTML = ""

        g_webUI.html("#topbutton1a", sHTML & "", False)

        sHTML = "<center>"
        ' The away team goes into #awaytop and the home team into #hometop, each with a 300-pixel
        ' logo and the school name in capitals.
        sHTML = sHTML & "<img src='disk://graphics/logos/" & sAwayLogo & "' style='height:300px; width:300px'>"
        sHTML = sHTML & "<h2 style='color:#D5D6D7'>" & UCase(sAway) & "</h2>"
        sHTML = sHTML & "</center>"
        webui.html("#awaytop", sHTML & "", False)

        sHTML = "<center>"
        sHTML = sHTML & "<img src='disk://graphics/logos/" & sHomeLogo & "' style='height:300px; width:300px'>"
        sHTML = sHTML & "<h2 style='color:#D5D6D7'>" & UCase(sHome) & "</h2>"
        sHTML = sHTML & "</center>"
        webui.html("#hometop", sHTML & "", False)


        ' Setup jerseys
        AwayTeamTemp = iAway
        ' Defaults: the away team starts in jersey 1 and the home team in jersey 0, matching the
        ' data-value of the Away and Home items below; loadJersey overwrites them when another is
        ' picked.
        AwayJerseyTemp = 1
        HomeTeamTemp = iHome
        HomeJerseyTemp = 0

        ' Dropdown data-values 0, 1 and 2 correspond to array slots 1, 2 and 3, the home, away and
        ' alternate jerseys.
        sjerseya = "disk://graphics/jerseys/" & Ajerseys(1)
        sjerseyb = "disk://graphics/jerseys/" & Ajerseys(2)
        sjerseyc = "disk://graphics/jerseys/" & Ajerseys(3)

        'Away jersey select
        thejerseys.Append("<div Class='item' data-value='0'><image src='" & sjerseya & "'> Home Jersey</div>")
        thejerseys.Append("<div Class='item' data-value='1'><image src='" & sjerseyb & "'> Away Jersey</div>")
        thejerseys.Append("<div Class='item' data-value='2'><image src='" & sjerseyc & "'> Alternate Jersey</div>")
        webui.html("#ddawayjerseyselect", thejerseys.ToString, False)

        sjerseya = "disk://graphics/jerseys/" & Hjerseys(1)
        sjerseyb = "disk://graphics/jerseys/" & Hjerseys(2)
        sjerseyc = "disk://graphics/jerseys/" & Hjerseys(3)

        'Home jerseys
        thejerseys.Clear()
        ' The builder is cleared just before this, so the home list does not repeat the away
        ' items.
        thejerseys.Append("<div Class='item' data-value='0'><image src='" & sjerseya & "'> Home Jersey</div>")
        thejerseys.Append("<div Class='item' data-value='1'><image src='" & sjerseyb & "'> Away Jersey</div>")
        thejerseys.Append("<div Class='item' data-value='2'><image src='" & sjerseyc & "'> Alternate Jersey</div>")
        webui.html("#ddhomejerseyselect", thejerseys.ToString, False)


        Return returnObj

    End Function

    ''' <summary>
    ''' Simulates the current matchup instead of playing it. It applies the same demo limit, builds
    ''' a CSimEngine for iHome and iAway, starts it, waits until the simulator reports progress and
    ''' then reloads this page.
    ''' </summary>
    Function loadSimTM(ByVal webui As WebUI, ByVal jsonObj As Object)

        Dim thejerseys As New StringBuilder
        Dim sjerseya As String
        Dim sjerseyb As String
        Dim sjerseyc As String

        ' Unlike loadPlayTM, this returns Nothing rather than an ok flag when refusing.
        If iTMGameNumber > 8 And g_IsDemo Then
            g_webUI.executeJavaScript("_e.include.msgboxToast('Only first round games are playable while in demo mode - please purchase a license key to continue this tournament')")
            Return Nothing
        End If

        ' g_iProgress must be 0 before Initialize; otherwise a value left from an earlier run
        ' would end the wait below at once.
        g_iProgress = 0

        SimGame = New CSimEngine() 'Initializes the game
        SimGame.HomeID = iHome
        SimGame.VisitorID = iAway
        SimGame.Tournament = True
        SimGame.TournamentNumber = 0        '0 = No Tournament
        SimGame.TournamentRegion = 0     '0 = No Tournament
        SimGame.GameType = 100 ' tournamentmaker.html

        sjerseya = "disk://graphics/jerseys/" & Ajerseys(1)
        sjerseyb = "disk://graphics/jerseys/" & Ajerseys(2)
        sjerseyc = "disk://graphics/jerseys/" & Ajerseys(3)

        thejerseys.Append("<div Class='item' data-value='0'><image src='" & sjerseya & "'> Home Jersey</div>")
        thejerseys.Append("<div Class='item' data-value='1'><image src='" & sjerseyb & "'> Away Jersey</div>")
        thejerseys.Append("<div Class='item' data-value='2'><image src='" & sjerseyc & "'> Alternate Jersey</div>")

        ' Only the away dropdown is filled on this path.
        webui.html("#ddawayjerseyselect", thejerseys.ToString, False)

        SimGame.Initialize()

        'Delay screen until simulator is ready to pass back data
        Do While (g_iProgress = 0)
            ' Runs repeatedly until g_iProgress turns non-zero; if it never does, this call does
            ' not return.
            PSDoevents()
        Loop

        ' The engine is released before leaving for the reloaded tournament page.
        SimGame = Nothing

        'Go back to tournament screen
        webui.GoToPage("tournamentmaker.html", True)

        Return Nothing
    End Function

    ''' <summary>
    ''' Records a jersey choice. Side 0 sets the home jersey and any other side value sets the away
    ''' jersey. The value is stored as given; the dropdowns built here use 0, 1 and 2.
    ''' </summary>
    Function loadJersey(ByVal webui As WebUI, ByVal jsonObj As Object)
        Dim iJersey As Integer = CInt(HelperLib.getValueFromJSDataObject(jsonObj, "jersey", Nothing))
        If CInt(HelperLib.getValueFromJSDataObject(jsonObj, "side", Nothing)) = 0 Then
            HomeJerseyTemp = iJersey
        Else
            AwayJerseyTemp = iJersey
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Records who controls a team, using the same side rule as loadJersey: 0 for home, anything
    ''' else for away.
    ''' </summary>
    Function loadControl(ByVal webui As WebUI, ByVal jsonObj As Object)
        Dim iTeamControl As Integer = CInt(HelperLib.getValueFromJSDataObject(jsonObj, "teamcontrol", Nothing))
        If CInt(HelperLib.getValueFromJSDataObject(jsonObj, "side", Nothing)) = 0 Then
            HomeControlTemp = iTeamControl
        Else
            AwayControlTemp = iTeamControl
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Marks the game as an exhibition with 2D play and opens the game screen. The team, jersey and
    ''' control choices already stored in the shared *Temp globals are left as they are.
    ''' </summary>
    Function loadAdvanceTM(ByVal webui As WebUI, ByVal jsonObj As Object)
        ExhibGame = True

        PlayType = "2D"
        webui.GoToPage("gamescreen2d.html", True)

        Return Nothing
    End Function

    ''' <summary>
    ''' Releases all shared league data and database handles, then returns to the main menu.
    ''' Afterwards each of these globals is Nothing, so this page's own methods, which read TeamList
    ''' and g_miscDB, cannot be used until those globals are loaded again.
    ''' </summary>
    Function loadKillTM(ByVal webui As WebUI, ByVal jsonObj As Object)
        Dim i As Integer

        Config = Nothing
        PlayerList = Nothing
        CoachList = Nothing
        TeamList = Nothing
        ConferenceList = Nothing
        CurrentStatsList = Nothing
        TourneyStatsList = Nothing
        InjuryList = Nothing

        ' Slots 1 to 142 are cleared; slot 0 of ScheduleList is not touched.
        For i = 1 To 142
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

        g_gameDB = Nothing
        g_commishDB = Nothing
        g_miscDB = Nothing
        g_ownerDB = Nothing

        webui.GoToPage("html/mainmenu.html", True)
        Return Nothing
    End Function

    ''' <summary>
    ''' Leaves for the main menu without releasing anything, unlike loadKillTM.
    ''' </summary>
    Function loadCancelTM(ByVal webui As WebUI, ByVal jsonObj As Object)
        webui.GoToPage("html/mainmenu.html", True)
        Return Nothing
    End Function

    ''' <summary>
    ''' Builds the thead and tbody markup of the tournament stats table and returns it as a string
    ''' for the caller to insert. Each Stats row becomes one player line. When games played is
    ''' positive, totals are turned into per-game averages and shooting percentages.
    ''' </summary>
    Function loadTMStats(ByVal webui As WebUI, ByVal jsonObj As Object) As Object
        Dim FG As Double
        Dim FT As Double
        Dim FG3 As Double
        Dim SB As New StringBuilder
        Dim sTemp As String
        Dim Stats As New List(Of Dictionary(Of String, Object))

        SB.Append("<thead><tr><th>Player</th><th>Team</th><th>GP</th><th>GS</th><th>MPG</th><th>FGM</th><th>FGA</th><th>FG%</th><th>3PM</th><th>3PA</th><th>3P%</th><th>FTM</th><th>FTA</th><th>FT%</th><th>ORPG</th><th>DRPG</th><th>RPG</th><th>APG</th><th>SPG</th><th>BPG</th><th>TOPG</th><th>PPG</th></tr></thead>")
        SB.Append("<tbody>")

        Stats = g_miscDB.loadDataListSQL("SELECT * FROM Stats")

        For Each item As Dictionary(Of String, Object) In Stats
            ' The player's position and year come from PlayerList by PlayerID, so each Stats row
            ' needs a matching player there.
            sTemp = item.Item("PlayerName") & " (" & ConvertPosition(PlayerList.Item(item.Item("PlayerID")).Position) & " - " & ConvertToYear(PlayerList.Item(item.Item("PlayerID")).Experience) & ")"
            ' With G positive, averages are totals divided by G, and each percentage is made over
            ' attempted, or 0 when nothing was attempted. Example: FGM 12 and FGA 30 give 0.400,
            ' and 45 points over 3 games give 15.0.
            If item.Item("G") > 0 Then
                If item.Item("FGA") > 0 Then
                    FG = item.Item("FGM") / item.Item("FGA")

                Else
                    FG = 0
                End If
                If item.Item("FTA") > 0 Then
                    FT = item.Item("FTM") / item.Item("FTA")
                Else
                    FT = 0
                End If
                If item.Item("FG3PA") > 0 Then
                    FG3 = item.Item("FG3PM") / item.Item("FG3PA")
                Else
                    FG3 = 0
                End If

                SB.Append("<tr><td>" & sTemp & "</td><td>" & item.Item("Team") & "</td><td>" & item.Item("G") & "</td><td>" & item.Item("GS") & "</td><td>" & Format(item.Item("Minutes") / item.Item("G"), "0.0") & "</td><td>" & item.Item("FGM") & "</td><td>" & item.Item("FGA") & "</td><td>" & Format(FG, "0.000") & "</td><td>" & item.Item("FG3PM") & "</td><td>" & item.Item("FG3PA") & "</td><td>" & Format(FG3, "0.000") & "</td><td>" & item.Item("FTM") & "</td><td>" & item.Item("FTA") & "</td><td>" & Format(FT, "0.000") & "</td><td>" & Format(item.Item("ORebs") / item.Item("G"), "0.0") & "</td><td>" & Format(item.Item("DRebs") / item.Item("G"), "0.0") & "</td><td>" & Format((item.Item("ORebs") + item.Item("DRebs")) / item.Item("G"), "0.0") & "</td><td>" & Format(item.Item("Assists") / item.Item("G"), "0.0") & "</td><td>" & Format(item.Item("Steals") / item.Item("G"), "0.0") & "</td><td>" & Format(item.Item("Blocks") / item.Item("G"), "0.0") & "</td><td>" & Format(item.Item("Turnovers") / item.Item("G"), "0.0") & "</td><td>" & Format(item.Item("Points") / item.Item("G"), "0.0") & "</td></tr>")
            Else
                ' With G at 0 nothing is divided; the stored per-game and percentage columns such
                ' as MPG and FGPct are shown instead.
                SB.Append("<tr><td>" & sTemp & "</td><td>" & item.Item("Team") & "</td><td>" & item.Item("G") & "</td><td>" & item.Item("GS") & "</td><td>" & Format(item.Item("MPG"), "0.0") & "</td><td>" & item.Item("FGM") & "</td><td>" & item.Item("FGA") & "</td><td>" & Format(item.Item("FGPct"), "0.000") & "</td><td>" & item.Item("FG3PM") & "</td><td>" & item.Item("FG3PA") & "</td><td>" & Format(item.Item("FG3PPct"), "0.000") & "</td><td>" & item.Item("FTM") & "</td><td>" & item.Item("FTA") & "</td><td>" & Format(item.Item("FTPct"), "0.000") & "</td><td>" & Format(item.Item("ORPG"), "0.0") & "</td><td>" & Format(item.Item("DRPG"), "0.0") & "</td><td>" & Format(item.Item("RPG"), "0.0") & "</td><td>" & Format(item.Item("APG"), "0.0") & "</td><td>" & Format(item.Item("SPG"), "0.0") & "</td><td>" & Format(item.Item("BPG"), "0.0") & "</td><td>" & Format(item.Item("TOPG"), "0.0") & "</td><td>" & Format(item.Item("PPG"), "0.0") & "</td></tr>")
            End If
        Next

        SB.Append("</tbody>")

        Return SB.ToString
    End Function

End Class
