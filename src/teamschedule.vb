' Builds the team schedule page for the ElectricUI host: it records the form switch, fills the
' header regions with the league name and today's date, and turns the shared schedule data into
' table HTML. The page's colour comes from returnItems, which looks up the primary colour of
' League.TeamLoaded once and then keeps it in sColor. loadShowSchedule walks ScheduleList by day
' and keeps only the games that involve League.TeamLoaded. It looks up team and player details in
' TeamList and PlayerList by the IDs stored on each game, so those lists must hold an entry for
' every ID a matching game refers to.
Imports ElectricUI

Public Class teamschedule
    Inherits BasePageHandler
    Implements ICustomPageBackground

    ''' <summary>
    ''' Caches the HTML colour string from returnItems. Once it holds a value that is not blank, it
    ''' is reused for the life of this handler, so a later change to League.TeamLoaded does not
    ''' change the colour.
    ''' </summary>
    Dim sColor As String
    Public Overrides Sub OnLoadStart(ByVal webui As ElectricUI.WebUI, ByVal queryStringParams As System.Collections.Specialized.NameValueCollection)
        ' The old sActiveForm is copied into sLastForm before it is overwritten. Swapping these
        ' two lines would make both hold "TeamSchedule" and lose the previous form.
        sLastForm = sActiveForm
        sActiveForm = "TeamSchedule"
    End Sub

    Public Overrides Sub JavaScriptContextCreated(ByVal webui As ElectricUI.WebUI)
    End Sub

    ''' <summary>
    ''' Fills the centre region with the league name, with the league logo in front of it when the
    ''' file exists, and fills the right region with the string from GetToday.
    ''' </summary>
    Public Overrides Sub OnLoadEnd(ByVal webui As ElectricUI.WebUI, ByVal queryStringParams As System.Collections.Specialized.NameValueCollection)
        Dim ligas As String = League.GetLeagueName
        If fileExists(League.GetLogoPath() & "assn/" & League.GetLeagueLogoPath()) Then
            webui.setCenterWindowRegion("<img style=vertical-align:middle height=27 src=disk://graphics/logos/assn/" & League.GetLeagueLogoPath() & "> " & ligas)
        Else
            webui.setCenterWindowRegion(ligas)
        End If
        Dim today As String = GetToday()
        webui.setRightWindowRegion(today)

    End Sub

    Public Overrides Sub CloseDown(ByVal webui As ElectricUI.WebUI)
    End Sub

    ''' <summary>
    ''' Leaves cancel as it was passed in, so this page never blocks its own unloading.
    ''' </summary>
    Public Overrides Sub QueryUnload(ByVal webui As ElectricUI.WebUI, ByRef cancel As Boolean)
    End Sub
    Public Overrides Function GetBackgroundURL() As String Implements ICustomPageBackground.GetBackgroundURL
        Return "app://backgrounds/bg.png"
    End Function

    ''' <summary>
    ''' Returns a dictionary with a single "color" key holding the loaded team's primary colour as
    ''' an HTML string. Black is used when no team is loaded.
    ''' </summary>
    Public Function returnItems(ByVal webui As WebUI, ByVal jsonObj As Object) As Object
        Dim conf As New Dictionary(Of String, Object)()
        ' In VB, comparing a String to Nothing is also true for "", so the first and last tests
        ' match the same values. A single space is treated as unset as well and triggers the
        ' lookup.
        If sColor = "" Or sColor = " " Or sColor = Nothing Then
            ' If League.TeamLoaded is zero or negative, nothing is looked up in TeamList and the
            ' colour falls back to black.
            If League.TeamLoaded > 0 Then
                ' PrimeColor is stored as an OLE colour integer. FromOle turns it into a Color,
                ' and ToHtml turns that into a string the page can use in CSS.
                sColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(TeamList.Item(League.TeamLoaded).PrimeColor))
            Else
                sColor = "#000000"
            End If
        End If
        conf.Add("color", sColor)
        Return conf
    End Function


    ''' <summary>
    ''' Returns only a thead and a tbody, with no table element, so the caller must place the string
    ''' inside one. Each matching game becomes one row with seven columns: date, opponent, result,
    ''' running W-L and the three stat leaders.
    ''' </summary>
    Function loadShowSchedule(ByVal webui As WebUI, jsonObj As Object) As Object
        Dim ScheduleHTML As New System.Text.StringBuilder()

        Dim score As String
        Dim oppDisplay As String
        Dim tourneyPhase As String

        ' oppID keeps its value between games. Each branch sets it before the row is written, and
        ' the logo lookup and conference test depend on that.
        Dim oppID As Integer
        Dim seasonStart As Integer = 1
        ' Days 1 to 142 of ScheduleList are scanned, and each day's games are read with 1-based
        ' indexes up to Count.
        Dim seasonEnd As Integer = 142


        ' wins and losses add up over the whole scan in day order, so the W-L column shows the
        ' record after each game. For example, W, L, W gives 1-0, 1-1, 2-1.
        Dim wins As Integer = 0
        Dim losses As Integer = 0
        Dim record As String
        Dim oppRecord As String
        Dim highScorer As String
        Dim highAssist As String
        Dim highRebounds As String

        ScheduleHTML.Append("<thead><tr><th>Date</th><th>Opponent</th><th>Result</th><th>W-L</th><th>High Pts</th><th>High Ast</th><th>High Reb</th></tr></thead>")
        ScheduleHTML.Append("<tbody>")
        For X = seasonStart To seasonEnd
            ' These are reset once per day, so a row for an unplayed game shows empty W-L and
            ' leader cells instead of values from an earlier day.
            highScorer = ""
            highAssist = ""
            highRebounds = ""
            record = ""
            For Y As Integer = 1 To ScheduleList(X).Count
                ' In VB, And binds tighter than Or, so this reads as (Home is the team And Visitor
                ' > 0) Or (Visitor is the team And Home > 0): the team is playing a known
                ' opponent. Games where the other side is 0 fall through to the TBD branches
                ' below.
                If (ScheduleList(X).Item(Y).Home = League.TeamLoaded And ScheduleList(X).Item(Y).Visitor > 0 Or ScheduleList(X).Item(Y).Visitor = League.TeamLoaded And ScheduleList(X).Item(Y).Home > 0) Then

                    ' A game counts as played only when HomeScore is above zero. Otherwise the
                    ' preview branch shows the opponent's current records instead of a result.
                    If ScheduleList(X).Item(Y).HomeScore > 0 Then

                        ' Home opponents are shown in upper case. Away opponents get an "@ "
                        ' prefix and keep their original case. The rank shown is the one stored on
                        ' the game record, not the team's current rank.
                        If ScheduleList(X).Item(Y).Home = League.TeamLoaded Then

                            If ScheduleList(X).Item(Y).VisitorRank > 0 Then
                                oppDisplay = "<a teamID = " & ScheduleList(X).Item(Y).Visitor & " class ='team-link'>" & "#" & ScheduleList(X).Item(Y).VisitorRank & " " & UCase(TeamList.Item(ScheduleList(X).Item(Y).Visitor).GetSchoolName() & " " & TeamList.Item(ScheduleList(X).Item(Y).Visitor).GetMascotName()) & "</a>"
                            Else
                                oppDisplay = "<a teamID = " & ScheduleList(X).Item(Y).Visitor & " class ='team-link'>" & UCase(TeamList.Item(ScheduleList(X).Item(Y).Visitor).GetSchoolName() & " " & TeamList.Item(ScheduleList(X).Item(Y).Visitor).GetMascotName()) & "</a>"
                            End If


                            oppID = ScheduleList(X).Item(Y).Visitor
                        Else

                            If ScheduleList(X).Item(Y).HomeRank > 0 Then
                                oppDisplay = "@ " & "<a teamID = " & ScheduleList(X).Item(Y).Home & " class ='team-link'>" & "#" & ScheduleList(X).Item(Y).HomeRank & " " & TeamList.Item(ScheduleList(X).Item(Y).Home).GetSchoolName() & " " & TeamList.Item(ScheduleList(X).Item(Y).Home).GetMascotName & "</a>"
                            Else
                                oppDisplay = "@ " & "<a teamID = " & ScheduleList(X).Item(Y).Home & " class ='team-link'>" & TeamList.Item(ScheduleList(X).Item(Y).Home).GetSchoolName() & " " & TeamList.Item(ScheduleList(X).Item(Y).Home).GetMascotName & "</a>"
                            End If

                            oppID = ScheduleList(X).Item(Y).Home
                        End If
                        If ScheduleList(X).Item(Y).Home = League.TeamLoaded Then

                            ' Only a strictly higher home score counts as a win, so equal scores
                            ' go to the loss branch and add to losses.
                            If ScheduleList(X).Item(Y).HomeScore > ScheduleList(X).Item(Y).VisitorScore Then
                                ' The "(OT)" tag is added when either side's OT field is above
                                ' zero.
                                If ScheduleList(X).Item(Y).HomeOT > 0 Or ScheduleList(X).Item(Y).VisitorOT > 0 Then
                                    score = "<div Class='ui small label' style='color: white; background-color: #24B456'>W " & ScheduleList(X).Item(Y).HomeScore & "-" & ScheduleList(X).Item(Y).VisitorScore & " (OT)</div>"
                                Else
                                    score = "<div class='ui small label' style='color: white; background-color: #24B456'>W " & ScheduleList(X).Item(Y).HomeScore & "-" & ScheduleList(X).Item(Y).VisitorScore & "</div>"
                                End If
                                wins = wins + 1
                            Else
                                If ScheduleList(X).Item(Y).HomeOT > 0 Or ScheduleList(X).Item(Y).VisitorOT > 0 Then
                                    score = "<div class='ui small label' style='color: white; background-color: #CE2427'>L " & ScheduleList(X).Item(Y).HomeScore & "-" & ScheduleList(X).Item(Y).VisitorScore & " (OT)</div>"
                                Else
                                    score = "<div class='ui small label' style='color: white; background-color: #CE2427'>L " & ScheduleList(X).Item(Y).HomeScore & "-" & ScheduleList(X).Item(Y).VisitorScore & "</div>"
                                End If
                                losses = losses + 1
                            End If
                            ' The stat leaders come from the loaded team's side of the box score:
                            ' Home fields here, Visitor fields in the away branch. Each leader
                            ' shows as first initial, last name and value, for example "J. Smith
                            ' 24".
                            Dim tempPlayer1 As clsPlayer
                            tempPlayer1 = PlayerList.Item(ScheduleList(X).Item(Y).HomeHighPointsPlayer)
                            highScorer = "<a playerID=" & tempPlayer1.PlayerID & " class='player-link'>" & Trim(Mid(tempPlayer1.GetFirstName, 1, 1)) & ". " & tempPlayer1.GetLastName & "</a> " & ScheduleList(X).Item(Y).HomeHighPoints
                            tempPlayer1 = Nothing
                            Dim tempPlayer2 As clsPlayer
                            tempPlayer2 = PlayerList.Item(ScheduleList(X).Item(Y).HomeHighAssistsPlayer)
                            highAssist = "<a playerID=" & tempPlayer2.PlayerID & " class='player-link'>" & Trim(Mid(tempPlayer2.GetFirstName, 1, 1)) & ". " & tempPlayer2.GetLastName & "</a> " & ScheduleList(X).Item(Y).HomeHighAssists
                            tempPlayer2 = Nothing
                            Dim tempPlayer3 As clsPlayer
                            tempPlayer3 = PlayerList.Item(ScheduleList(X).Item(Y).HomeHighReboundsPlayer)
                            highRebounds = "<a playerID=" & tempPlayer3.PlayerID & " class='player-link'>" & Trim(Mid(tempPlayer3.GetFirstName, 1, 1)) & ". " & tempPlayer3.GetLastName & "</a> " & ScheduleList(X).Item(Y).HomeHighRebounds
                            tempPlayer3 = Nothing
                        Else
                            If ScheduleList(X).Item(Y).VisitorScore > ScheduleList(X).Item(Y).HomeScore Then
                                If ScheduleList(X).Item(Y).HomeOT > 0 Or ScheduleList(X).Item(Y).VisitorOT > 0 Then
                                    score = "<div class='ui small label' style='color: white; background-color: #24B456'>W " & ScheduleList(X).Item(Y).VisitorScore & "-" & ScheduleList(X).Item(Y).HomeScore & " (OT)</div>"
                                Else
                                    score = "<div class='ui small label' style='color: white; background-color: #24B456'>W " & ScheduleList(X).Item(Y).VisitorScore & "-" & ScheduleList(X).Item(Y).HomeScore & "</div>"
                                End If
                                wins = wins + 1
                            Else
                                If ScheduleList(X).Item(Y).HomeOT > 0 Or ScheduleList(X).Item(Y).VisitorOT > 0 Then
                                    score = "<div class='ui small label' style='color: white; background-color: #CE2427'>L " & ScheduleList(X).Item(Y).VisitorScore & "-" & ScheduleList(X).Item(Y).HomeScore & " (OT)</div>"
                                Else
                                    score = "<div class='ui small label' style='color: white; background-color: #CE2427'>L " & ScheduleList(X).Item(Y).VisitorScore & "-" & ScheduleList(X).Item(Y).HomeScore & "</div>"
                                End If
                                losses = losses + 1
                            End If
                            Dim tempPlayer1 As clsPlayer
                            tempPlayer1 = PlayerList.Item(ScheduleList(X).Item(Y).VisitorHighPointsPlayer)
                            highScorer = "<a playerID=" & tempPlayer1.PlayerID & " class='player-link'>" & Trim(Mid(tempPlayer1.GetFirstName, 1, 1)) & ". " & tempPlayer1.GetLastName & "</a> " & ScheduleList(X).Item(Y).VisitorHighPoints
                            tempPlayer1 = Nothing
                            Dim tempPlayer2 As clsPlayer
                            tempPlayer2 = PlayerList.Item(ScheduleList(X).Item(Y).VisitorHighAssistsPlayer)
                            highAssist = "<a playerID=" & tempPlayer2.PlayerID & " class='player-link'>" & Trim(Mid(tempPlayer2.GetFirstName, 1, 1)) & ". " & tempPlayer2.GetLastName & "</a> " & ScheduleList(X).Item(Y).VisitorHighAssists
                            tempPlayer2 = Nothing
                            Dim tempPlayer3 As clsPlayer
                            tempPlayer3 = PlayerList.Item(ScheduleList(X).Item(Y).VisitorHighReboundsPlayer)
                            highRebounds = "<a playerID=" & tempPlayer3.PlayerID & " class='player-link'>" & Trim(Mid(tempPlayer3.GetFirstName, 1, 1)) & ". " & tempPlayer3.GetLastName & "</a> " & ScheduleList(X).Item(Y).VisitorHighRebounds
                            tempPlayer3 = Nothing
                        End If
                        ' record is set only for played games. After a home win at 1-0, a loss
                        ' makes it "1-1".
                        record = wins & "-" & losses
                        ' The result label is wrapped in a link that carries the game's GameNo, so
                        ' the page can open that game's box score.
                        score = "<a boxscoreID = " & ScheduleList(X).Item(Y).GameNo & " class='boxscore-link'>" & score & "</a>"
                    Else
                        ' In the preview branch, the opponent's record comes from the live
                        ' TeamList entry, and so does its rank, unlike the stored game ranks used
                        ' for played games.
                        score = " - "
                        If ScheduleList(X).Item(Y).Home = League.TeamLoaded Then
                            Dim tempTeam As clsTeam
                            tempTeam = TeamList.Item(ScheduleList(X).Item(Y).Visitor)
                            oppID = ScheduleList(X).Item(Y).Visitor
                            ' The opponent's record string starts with its overall record. The
                            ' conference record is added only for non-tournament games between
                            ' teams of the same ConferenceID. It ends with the opponent's away
                            ' record, since it is the visitor. For example, overall 10-4,
                            ' conference 3-1 and away 2-3 give "10-4, 3-1, 2-3 Away".
                            If ScheduleList(X).Item(Y).Tournament = True Then
                                oppRecord = tempTeam.Wins & "-" & tempTeam.Losses & ", " & tempTeam.AwayWins & "-" & tempTeam.AwayLosses & " Away"
                            ElseIf TeamList.Item(League.TeamLoaded).ConferenceID = TeamList.Item(oppID).ConferenceID Then
                                oppRecord = tempTeam.Wins & "-" & tempTeam.Losses & ", " & tempTeam.ConfWins & "-" & tempTeam.ConfLosses & ", " & tempTeam.AwayWins & "-" & tempTeam.AwayLosses & " Away"
                            Else
                                oppRecord = tempTeam.Wins & "-" & tempTeam.Losses & ", " & tempTeam.AwayWins & "-" & tempTeam.AwayLosses & " Away"
                            End If
                            If tempTeam.Rank > 0 Then
                                oppDisplay = "<a teamID = " & ScheduleList(X).Item(Y).Visitor & " class ='team-link'>" & "#" & tempTeam.Rank & " " & UCase(tempTeam.GetSchoolName() & " " & tempTeam.GetMascotName()) & "</a> (" & oppRecord & ")"
                            Else
                                oppDisplay = "<a teamID = " & ScheduleList(X).Item(Y).Visitor & " class ='team-link'>" & UCase(tempTeam.GetSchoolName() & " " & tempTeam.GetMascotName()) & "</a> (" & oppRecord & ")"
                            End If
                            tempTeam = Nothing
                        Else
                            Dim tempTeam As clsTeam
                            tempTeam = TeamList.Item(ScheduleList(X).Item(Y).Home)
                            oppID = ScheduleList(X).Item(Y).Home
                            ' This mirrors the visitor case, but because the opponent is the host,
                            ' its home record is shown instead of its away record.
                            If ScheduleList(X).Item(Y).Tournament = True Then
                                oppRecord = tempTeam.Wins & "-" & tempTeam.Losses & ", " & tempTeam.HomeWins & "-" & tempTeam.HomeLosses & " Home"
                            ElseIf TeamList.Item(League.TeamLoaded).ConferenceID = TeamList.Item(oppID).ConferenceID Then
                                oppRecord = tempTeam.Wins & "-" & tempTeam.Losses & ", " & tempTeam.ConfWins & "-" & tempTeam.ConfLosses & ", " & tempTeam.HomeWins & "-" & tempTeam.HomeLosses & " Home"
                            Else
                                oppRecord = tempTeam.Wins & "-" & tempTeam.Losses & ", " & tempTeam.HomeWins & "-" & tempTeam.HomeLosses & " Home"
                            End If
                            If tempTeam.Rank > 0 Then
                                oppDisplay = "@ " & "<a teamID = " & ScheduleList(X).Item(Y).Home & " class ='team-link'>" & "#" & tempTeam.Rank & " " & tempTeam.GetSchoolName() & " " & tempTeam.GetMascotName & "</a> (" & oppRecord & ")"
                            Else
                                oppDisplay = "@ " & "<a teamID = " & ScheduleList(X).Item(Y).Home & " class ='team-link'>" & tempTeam.GetSchoolName() & " " & tempTeam.GetMascotName & "</a> (" & oppRecord & ")"
                            End If
                            tempTeam = Nothing
                            oppID = ScheduleList(X).Item(Y).Home
                        End If
                    End If
                    ' A tournament game gets the tournament's small logo and name. Only
                    ' non-tournament games between teams of the same conference get the "*" mark,
                    ' so a tournament game never has one.
                    If ScheduleList(X).Item(Y).Tournament = True Then
                        tourneyPhase = GetTournamentTinyLogo(ScheduleList(X).Item(Y).TournamentNumber)
                        oppDisplay = oppDisplay & "&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;" & tourneyPhase & " " & ShowTournamentName(ScheduleList(X).Item(Y).TournamentNumber)
                    ElseIf TeamList.Item(League.TeamLoaded).ConferenceID = TeamList.Item(oppID).ConferenceID Then
                        oppDisplay = oppDisplay & "*"
                    End If
                    ' The game date is offset by 196 before ConvertFullDate in all three kinds of
                    ' row, so any change to the offset must be made in all three places. The
                    ' opponent's logo is found through oppID, which is why oppID must be set in
                    ' every branch above.
                    ScheduleHTML.Append("<tr>" & "<td data-label='Date'>" & ConvertFullDate(ScheduleList(X).Item(Y).GameDate + 196, False) & "</td>" & "<td data-label='Opponent'>" & "<image src='disk://graphics/logos/" & TeamList.Item(oppID).GetLogoPath & "' height='20px' width='20px'>" & " " & oppDisplay & "</td>" & "<td data-label='Result'>" & score & "</td>" & "<td>" & record & "</td>" & "<td>" & highScorer & "</td>" & "<td>" & highAssist & "</td>" & "<td>" & highRebounds & "</td>" & "</tr>")
                ElseIf (ScheduleList(X).Item(Y).Home = League.TeamLoaded And ScheduleList(X).Item(Y).Visitor = 0) Then
                    score = "-"
                    oppDisplay = "TBD"
                    oppID = 0
                    If ScheduleList(X).Item(Y).Tournament = True Then
                        tourneyPhase = GetTournamentTinyLogo(ScheduleList(X).Item(Y).TournamentNumber)
                        oppDisplay = oppDisplay & "&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;" & tourneyPhase & " " & ShowTournamentName(ScheduleList(X).Item(Y).TournamentNumber)
                    End If
                    ScheduleHTML.Append("<tr>" & "<td data-label='Date'>" & ConvertFullDate(ScheduleList(X).Item(Y).GameDate + 196, False) & "</td>" & "<td data-label='Opponent'>" & oppDisplay & "</td>" & "<td data-label='Result'>" & score & "</td>" & "<td>" & record & "</td>" & "<td>" & highScorer & "</td>" & "<td>" & highAssist & "</td>" & "<td>" & highRebounds & "</td>" & "</tr>")
                ElseIf (ScheduleList(X).Item(Y).Visitor = League.TeamLoaded And ScheduleList(X).Item(Y).Home = 0) Then
                    score = "-"
                    oppDisplay = "TBD"
                    oppID = 0
                    If ScheduleList(X).Item(Y).Tournament = True Then
                        tourneyPhase = GetTournamentTinyLogo(ScheduleList(X).Item(Y).TournamentNumber)
                        oppDisplay = oppDisplay & "&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;" & tourneyPhase & " " & ShowTournamentName(ScheduleList(X).Item(Y).TournamentNumber)
                    End If
                    ScheduleHTML.Append("<tr>" & "<td data-label='Date'>" & ConvertFullDate(ScheduleList(X).Item(Y).GameDate + 196, False) & "</td>" & "<td data-label='Opponent'>" & oppDisplay & "</td>" & "<td data-label='Result'>" & score & "</td>" & "<td>" & record & "</td>" & "<td>" & highScorer & "</td>" & "<td>" & highAssist & "</td>" & "<td>" & highRebounds & "</td>" & "</tr>")
                End If
            Next
        Next
        ' Closes the body only. The caller supplies the surrounding table element.
        ScheduleHTML.Append("</tbody>")

        Return ScheduleHTML.ToString()

    End Function

End Class
