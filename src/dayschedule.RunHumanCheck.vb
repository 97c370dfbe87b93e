' Prepares one schedule day for simulation and renders the day-schedule page's side panels as HTML
' strings that are pushed into fixed element ids through g_webUI. Before a day is simulated,
' unplayed games are flagged for PlayWatch when a human-owned team takes part, unless the league
' auto-simulates. Helper routines turn the difference of two values into a non-negative half-point
' spread, and write a team's points, assists and rebounds leaders into the shared iPPGleader,
' iAPGleader and iRPGleader fields. The panel builder maps league dates to ScheduleList indexes by
' subtracting 196. It shows either the loaded coach's next games, team summary and conference
' standings, or a Top 25 table when no coach team is loaded.
Imports Steamworks
Imports Steamworks.Data
Imports ElectricUI
Imports ElectricUI.GlobalExtensions
Imports QlmLicenseLib
Imports System.Data.SQLite
Imports edtFTPnet
Imports System.IO
Imports System.Globalization
Imports System.Windows.Forms.VisualStyles.VisualStyleElement

Partial Public Class dayschedule
    Inherits BasePageHandler
    Implements ICustomPageBackground



    ''' <summary>
    ''' Walks the 1-based game list of day intDay4Sim in ScheduleList and decides, game by game,
    ''' whether PlayWatch should be set, editing the schedule entries in place.
    ''' </summary>
    Private Sub RunHumanCheck()
        'make sure that one of the teams is flagged to PlayWatch
        Dim i, iCount As Integer
        With ScheduleList(intDay4Sim)
            iCount = .Count
            For i = 1 To iCount
                With .Item(i)
                    ' VB And/Or do not short-circuit, and all terms are evaluated. The test passes
                    ' when both slots hold a team and at least one score is still zero, so a
                    ' finished game with a zero score is treated like an unplayed one.
                    If .Home > 0 And .Visitor > 0 And (.HomeScore = 0 Or .VisitorScore = 0) Then 'both teams are active
                        ' Under AutoSim both branches write back the value PlayWatch already had,
                        ' so the flag is left unchanged.
                        If League.AutoSim = True Then
                            If .PlayWatch = True Then
                                .PlayWatch = True
                            Else
                                .PlayWatch = False
                            End If
                        Else
                            ' Outside AutoSim the flag is only ever raised here and never cleared,
                            ' so a game already marked PlayWatch stays marked even when neither
                            ' team is human-owned.
                            If .Home > 0 Then
                                If TeamList.Item(.Home).HumanOwned = True Then 'Home is human
                                    .PlayWatch = True
                                End If
                            End If
                            If .Visitor > 0 Then
                                If TeamList.Item(.Visitor).HumanOwned = True Then 'away is human
                                    .PlayWatch = True
                                End If
                            End If
                        End If
                    End If
                End With
            Next i
        End With
    End Sub

    ''' <summary>
    ''' Returns the absolute difference rounded up to the next half point. A fraction above .5 goes
    ''' to the next whole number, a zero fraction stays, and anything else, including exactly .5,
    ''' becomes .5. Examples: 3.7 vs 10 gives 6.3, then 6.5; 8.8 vs 2.1 gives 6.7, then 7. The
    ''' result never carries a sign, so it does not show which argument was larger.
    ''' </summary>
    Private Function GetSpread(dTeam1 As Double, dTeam2 As Double) As Double
        Dim dResult As Double = dTeam1 - dTeam2
        Dim dFinite As Double = Math.Abs(dResult)
        ' Floor of a non-negative value, converted with CLng; a difference beyond the Int64 range
        ' would raise an OverflowException here.
        Dim lFinite As Int64 = CLng(Math.Floor(dFinite))
        Dim dRem As Double = dFinite - lFinite
        Dim lSign As Int64 = Math.Sign(dResult)
        Dim lFinalResult As Double
        If dRem > 0.5 Then
            lFinalResult = lFinite + 1
        ElseIf dRem = 0 Then
            lFinalResult = dFinite
        Else
            lFinalResult = lFinite + 0.5
        End If
        GetSpread = lFinalResult
    End Function

    ''' <summary>
    ''' For PPG, then APG, then RPG, loads the team's current roster into slots 1..NumPlayers with
    ''' that stat from CurrentStatsList and sorts the slots in descending order. It then stores the
    ''' top player's id in the matching leader field, or 0 when the team has no players. iTeam is
    ''' passed ByRef but only read.
    ''' </summary>
    Private Sub GetLeaders(ByRef iTeam As Short)
        'create leader array
        Dim intplayers(20) As Integer
        Dim stats(20) As Double
        Dim i, k As Integer
        For i = 1 To 20
            intplayers(i) = 0
            ' A stat of -1 marks an empty slot; it sorts below any stat of zero or more, so empty
            ' slots sink to the end and a zero id reaches slot 1 only when the roster is empty.
            stats(i) = -1
        Next
        Dim iHolder As Integer
        Dim stat As Double

        With TeamList.Item(iTeam)
            For i = 1 To .NumPlayers
                intplayers(i) = .GetCurrentPlayers(i)
                stats(i) = CurrentStatsList.Item(.GetCurrentPlayers(i)).PPG
            Next
        End With
        ' Bubble sort with 20 passes over the 19 adjacent pairs, enough to fully order 20 slots.
        ' Each player id is swapped alongside its stat so pairs stay matched. The strict < keeps
        ' tied players in roster order, so the earlier-listed player wins a tie.
        For i = 1 To 20
            For k = 1 To 19
                If stats(k) < stats(k + 1) Then
                    stat = stats(k)
                    stats(k) = stats(k + 1)
                    stats(k + 1) = stat
                    iHolder = intplayers(k)
                    intplayers(k) = intplayers(k + 1)
                    intplayers(k + 1) = iHolder
                End If
            Next
        Next
        ' After sorting, slot 1 holds the highest PPG; an id of 0 there means there was nobody to
        ' rank.
        If intplayers(1) > 0 Then iPPGleader = intplayers(1) Else iPPGleader = 0

        'assists
        For i = 1 To 20
            intplayers(i) = 0
            stats(i) = -1
        Next
        With TeamList.Item(iTeam)
            For i = 1 To .NumPlayers
                intplayers(i) = .GetCurrentPlayers(i)
                stats(i) = CurrentStatsList.Item(.GetCurrentPlayers(i)).APG
            Next
        End With
        For i = 1 To 20
            For k = 1 To 19
                If stats(k) < stats(k + 1) Then
                    stat = stats(k)
                    stats(k) = stats(k + 1)
                    stats(k + 1) = stat
                    iHolder = intplayers(k)
                    intplayers(k) = intplayers(k + 1)
                    intplayers(k + 1) = iHolder
                End If
            Next
        Next
        If intplayers(1) > 0 Then iAPGleader = intplayers(1) Else iAPGleader = 0

        'reb leader
        For i = 1 To 20
            intplayers(i) = 0
            stats(i) = -1
        Next
        With TeamList.Item(iTeam)
            For i = 1 To .NumPlayers
                intplayers(i) = .GetCurrentPlayers(i)
                stats(i) = CurrentStatsList.Item(.GetCurrentPlayers(i)).RPG
            Next
        End With
        For i = 1 To 20
            For k = 1 To 19
                If stats(k) < stats(k + 1) Then
                    stat = stats(k)
                    stats(k) = stats(k + 1)
                    stats(k + 1) = stat
                    iHolder = intplayers(k)
                    intplayers(k) = intplayers(k + 1)
                    intplayers(k + 1) = iHolder
                End If
            Next
        Next
        If intplayers(1) > 0 Then iRPGleader = intplayers(1) Else iRPGleader = 0
    End Sub

    ''' <summary>
    ''' Builds three page regions in order: the upcoming-games strip in #nextgames, then the
    ''' sim-area headers, then either the coach's team panel with conference standings or a Top 25
    ''' table. It is used for its effect on the page, and no return value is assigned.
    ''' </summary>
    Private Function CheckForNextGames()

        Dim sHTML As String
        ' Slot 0 is unused. Slots 1..3 hold the opponent's team id (0 shows as TBD), the schedule
        ' day index and whether the user's team is at home.
        Dim GameNdx(3) As Integer
        Dim GameDate(3) As Integer
        Dim isAtHome(3) As Boolean
        GameNdx(1) = 0
        GameNdx(2) = 0
        GameNdx(3) = 0
        GameDate(1) = 0
        GameDate(2) = 0
        GameDate(3) = 0

        Dim ndx2 As Integer
        ndx2 = 0
        If UserLoaded > 0 Then
            If CoachList.Item(UserLoaded).TeamID > 0 Then

                'search for games
                Dim i2, k2, m2 As Integer
                ' ScheduleList is indexed by league date minus 196, and day 142 is the last index
                ' scanned. Example: a GameDate of 200 starts the scan at index 4, so games on the
                ' current day are included.
                i2 = League.GameDate - 196
                Do While i2 <= 142
                    m2 = ScheduleList(i2).Count
                    For k2 = 1 To m2
                        ' When the user's team is home, the visitor is recorded as the opponent,
                        ' and the reverse for away games. Each matching game adds one entry.
                        If ScheduleList(i2).Item(k2).Home = CoachList.Item(UserLoaded).TeamID Then
                            ndx2 += 1
                            GameNdx(ndx2) = ScheduleList(i2).Item(k2).Visitor
                            GameDate(ndx2) = i2
                            isAtHome(ndx2) = True
                        ElseIf ScheduleList(i2).Item(k2).Visitor = CoachList.Item(UserLoaded).TeamID Then
                            ndx2 += 1
                            GameNdx(ndx2) = ScheduleList(i2).Item(k2).Home 'team
                            GameDate(ndx2) = i2
                            isAtHome(ndx2) = False
                        End If
                    Next
                    ' The count is checked only after a whole day has been scanned. Setting i2 to
                    ' 142 lets the increment below push it past the loop bound, so the search ends
                    ' once three games are gathered or day 142 has been passed.
                    If ndx2 >= 3 Then i2 = 142
                    i2 += 1
                Loop

                sHTML = "<h5 style='color:#F3F4F4'>Upcoming Games</h5>"
                sHTML &= "<div style='margin-top:-10px'>"
                If ndx2 > 0 Then
                    For i2 = 1 To ndx2
                        sHTML &= "<div class='ui mini label' style='background-color:#222222; color:white'>"
                        ' Adding 196 turns the stored day index back into a league date for
                        ' ConvertShortDate.
                        sHTML &= ConvertShortDate(GameDate(i2) + 196)

                        ' An opponent id of 0 gets spacing instead of a logo, and the text below
                        ' shows TBD in place of a name and record.
                        If GameNdx(i2) > 0 Then sHTML &= "&nbsp;&nbsp;<img class='ui right spaced avatar image' src='disk://graphics/logos/" & TeamList.Item(GameNdx(i2)).GetLogoPath & "'>" Else sHTML &= "&nbsp;&nbsp;"
                        If GameNdx(i2) > 0 Then
                            If isAtHome(i2) = True Then
                                ' Home games read "vs.", away games "@". The "#rank" prefix
                                ' appears only when Rank is above 0, so unranked opponents show
                                ' just the school name and W-L record.
                                If TeamList.Item(GameNdx(i2)).Rank > 0 Then sHTML &= "vs. #" & TeamList.Item(GameNdx(i2)).Rank & " " & TeamList.Item(GameNdx(i2)).GetSchoolName & " (" & TeamList.Item(GameNdx(i2)).Wins & "-" & TeamList.Item(GameNdx(i2)).Losses & ")" Else sHTML &= "vs. " & TeamList.Item(GameNdx(i2)).GetSchoolName & " (" & TeamList.Item(GameNdx(i2)).Wins & "-" & TeamList.Item(GameNdx(i2)).Losses & ")"
                            Else
                                If TeamList.Item(GameNdx(i2)).Rank > 0 Then sHTML &= "@ #" & TeamList.Item(GameNdx(i2)).Rank & " " & TeamList.Item(GameNdx(i2)).GetSchoolName & " (" & TeamList.Item(GameNdx(i2)).Wins & "-" & TeamList.Item(GameNdx(i2)).Losses & ")" Else sHTML &= "@ " & TeamList.Item(GameNdx(i2)).GetSchoolName & " (" & TeamList.Item(GameNdx(i2)).Wins & "-" & TeamList.Item(GameNdx(i2)).Losses & ")"

                            End If
                        Else
                            If isAtHome(i2) = True Then sHTML &= "vs. TBD" Else sHTML &= "@ TBD"

                        End If
                        sHTML &= "</div>"
                    Next
                Else
                    sHTML &= "<div class='ui mini label' style='background-color:#222222; color:white'>No Games Scheduled</div>"

                End If
                With TeamList.Item(CoachList.Item(UserLoaded).TeamID)
                    ' PrimeColor is stored as an OLE color value; it is converted to an HTML color
                    ' string for the inline CSS.
                    Dim teamcolor As String = ColorTranslator.ToHtml(ColorTranslator.FromOle(.PrimeColor))
                    Dim iInjuries As Integer = 0
                    For iPlayer As Integer = 1 To .NumPlayers
                        ' Only InjuryID values from 1 to 55 are counted; 0 and values of 56 or
                        ' more are left out of the injury total.
                        If PlayerList.Item(.GetCurrentPlayers(iPlayer)).InjuryID > 0 And PlayerList.Item(.GetCurrentPlayers(iPlayer)).InjuryID < 56 Then
                            iInjuries += 1
                        End If
                    Next
                    ' This team label div stays open around the injury text and navigation icons.
                    ' It is closed by the first of the two closing tags at the end, and the second
                    ' closes the margin-top wrapper opened after the heading.
                    sHTML &= "&nbsp;&nbsp;&nbsp;&nbsp;<div class='ui mini label' style='background-color:" & teamcolor & "; color:white'>"
                    sHTML &= "<img class='ui right spaced avatar image' src='disk://graphics/logos/" & .GetLogoPath & "'>"
                    If .Rank > 0 Then sHTML &= "Your Team : #" & .Rank & " (" & .Wins & "-" & .Losses & ", " & .ConfWins & "-" & .ConfLosses & ")" Else sHTML &= "Your Team : (" & .Wins & "-" & .Losses & ", " & .ConfWins & "-" & .ConfLosses & ")"
                    If iInjuries = 0 Then
                        sHTML &= "&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;<i class='user injured icon' style='color:white'></i>No Injured Players&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;"
                    Else
                        sHTML &= "&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;<i class='user injured icon' style='color:white'></i>" & iInjuries & " Injured Players&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;"
                    End If
                End With

                ' Each icon link names its target page in a pagename attribute and shares the
                ' yourteam-link class.
                sHTML &= "&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;<a pagename='dashboard' class='yourteam-link'><i class='tachometer alternate icon' style='color:white'></i></a>"
                sHTML &= "&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;<a pagename='staff' class='yourteam-link'><i class='clipboard icon' style='color:white'></i></a>"
                sHTML &= "&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;<a pagename='roster' class='yourteam-link'><i class='users icon' style='color:white'></i></a>"
                sHTML &= "&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;<a pagename='stats' class='yourteam-link'><i class='chart bar icon' style='color:white'></i></a>"
                sHTML &= "&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;<a pagename='incomingrecruits' class='yourteam-link''><i class='user graduate icon' style='color:white'></i></a>"
                sHTML &= "&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;<a pagename='depth' class='yourteam-link'><i class='sitemap icon' style='color:white'></i></a>"
                sHTML &= "&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;<a pagename='strategy' class='yourteam-link'><i class='chess icon' style='color:white'></i></a>"
                sHTML &= "&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;<a pagename='insights' class='yourteam-link'><i class='lightbulb icon' style='color:white'></i></a>"
                sHTML &= "&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;<a pagename='teamschedule' class='yourteam-link'><i class='calendar icon' style='color:white'></i></a>"
                sHTML &= "&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;<a pagename='teaminfo' class='yourteam-link'><i class='info circle icon' style='color:white'></i></a>"
                sHTML &= "&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;<a pagename='teamhistory' class='yourteam-link'><i class='archive icon' style='color:white'></i></a>"


                sHTML &= "</div>"
                sHTML &= "</div>"
            Else
                ' An empty string is still written below, so #nextgames is cleared when the coach
                ' has no team.
                sHTML = ""
            End If
        Else
            sHTML = ""
        End If

        ' The second section repeats the UserLoaded and TeamID checks, because the first block
        ' decides only the contents of #nextgames.
        g_webUI.html("#nextgames", sHTML, False)
        If UserLoaded > 0 Then
            If CoachList.Item(UserLoaded).TeamID > 0 Then
                sHTML = "<i class='basketball ball icon'></i>"
                sHTML &= "<div class='content'>"
                sHTML &= "YOUR TEAM"
                sHTML &= "</div>"
                g_webUI.html("#simheader1", sHTML, False)
                sHTML = "<i class='signal icon'></i>"
                sHTML &= "<div class='content' id='simareastandingsheader'>"
                sHTML &= "CONF STANDINGS"
                sHTML &= "</div>"
                g_webUI.html("#simheader2", sHTML, False)
                sHTML = "<div class='ui column'>"
                ' The same team summary in a larger full-width label for the sim area, without the
                ' injury count or links.
                With TeamList.Item(CoachList.Item(UserLoaded).TeamID)
                    Dim teamcolor As String = ColorTranslator.ToHtml(ColorTranslator.FromOle(.PrimeColor))
                    sHTML &= "<div class='ui fluid label' style='background-color:" & teamcolor & "; color:white; font-size:12pt'>"

                    sHTML &= "<img class='ui right spaced avatar image' src='disk://graphics/logos/" & .GetLogoPath & "'>"
                    If .Rank > 0 Then sHTML &= "#" & .Rank & " (" & .Wins & "-" & .Losses & ", " & .ConfWins & "-" & .ConfLosses & ")" Else sHTML &= "(" & .Wins & "-" & .Losses & ", " & .ConfWins & "-" & .ConfLosses & ")"
                    sHTML &= "</div>"
                End With
                g_webUI.html("#simareayourteam", sHTML, False)

                ' Conference standings are rendered separately by SetupConfStandings, under the
                ' CONF STANDINGS header written above.
                If CoachList.Item(UserLoaded).TeamID > 0 Then
                    'standings
                    SetupConfStandings()
                End If
            Else
                ' A coach with no team gets the Top 25 table instead of a team panel.
                sHTML = "<i class='file powerpoint icon'></i>"
                sHTML &= "<div class='content'>"
                sHTML &= "TOP 25"
                sHTML &= "</div>"
                g_webUI.html("#simheader1", sHTML, False)
                sHTML = "<div class='ui three column grid'>"
                sHTML &= "<div class='ui column' style='width:165px'><h5 style='color:white'>TEAM</h5></div>"
                sHTML &= "<div class='ui column' style='width:30px; margin-left:-5px'><h5 style='color:white'>W</h5></div>"
                sHTML &= "<div class='ui column' style='width:30px'><h5 style='color:white'>L</h5></div>"
                Dim i, k As Integer
                ' For each rank from 1 to 25, teams are searched in list order; a rank that no
                ' team holds produces no row, so the table can be shorter than 25.
                For i = 1 To 25
                    For k = 1 To TeamList.Count
                        If TeamList.Item(k).Rank = i Then
                            With TeamList.Item(k)
                                Dim color As String = ColorTranslator.ToHtml(ColorTranslator.FromOle(.PrimeColor))
                                ' Pure black is swapped for #333333 before LightenColor. The test
                                ' covers both the named and hex forms ColorTranslator.ToHtml can
                                ' return.
                                If color = "Black" Or color = "black" Or color = "#000000" Then
                                    color = "#333333"
                                End If
                                sHTML &= "<div class='ui column' style='width:165px; margin-top:-23px'>"
                                sHTML &= "<div class='ui tiny fluid label' style='color:white; background-color:" & LightenColor(color, 0.15) & "'><b>#" & .Rank & " " & .GetSchoolName & "</b></div>"
                                sHTML &= "</div>"
                                sHTML &= "<div class='ui column' style='width:30px; margin-top:-23px; margin-left:-10px'>"
                                sHTML &= "<div class='ui tiny fluid label' style='color:white; background-color:transparent'><b>" & .Wins & "</b></div>"
                                sHTML &= "</div>"
                                sHTML &= "<div class='ui column' style='width:30px; margin-top:-23px'>"
                                sHTML &= "<div class='ui tiny fluid label' style='color:white; background-color:transparent'><b>" & .Losses & "</b></div>"
                                sHTML &= "</div>"
                            End With
                            ' Setting k to TeamList.Count ends the inner loop after this pass, so
                            ' only the first team found with a given rank is listed.
                            k = TeamList.Count
                        End If
                    Next
                Next
                sHTML &= "</div>"
                g_webUI.html("#simareayourteam", sHTML, False)
                ' Clearing the second header and the standings area keeps content from an earlier
                ' team view from showing next to the Top 25.
                g_webUI.html("#simheader2", "", False)
                g_webUI.html("#simareastandings", "", False)
            End If
        Else
            ' With no coach loaded, the same Top 25 layout is built as in the team-less branch
            ' above; a change to the table has to be made in both places.
            sHTML = "<i class='file powerpoint icon'></i>"
            sHTML &= "<div class='content'>"
            sHTML &= "TOP 25"
            sHTML &= "</div>"
            g_webUI.html("#simheader1", sHTML, False)
            sHTML = "<div class='ui three column grid'>"
            sHTML &= "<div class='ui column' style='width:165px'><h5 style='color:white'>TEAM</h5></div>"
            sHTML &= "<div class='ui column' style='width:30px; margin-left:-5px'><h5 style='color:white'>W</h5></div>"
            sHTML &= "<div class='ui column' style='width:30px'><h5 style='color:white'>L</h5></div>"
            Dim i, k As Integer
            For i = 1 To 25
                For k = 1 To TeamList.Count
                    If TeamList.Item(k).Rank = i Then
                        With TeamList.Item(k)
                            Dim color As String = ColorTranslator.ToHtml(ColorTranslator.FromOle(.PrimeColor))
                            If color = "Black" Or color = "black" Or color = "#000000" Then
                                color = "#333333"
                            End If
                            sHTML &= "<div class='ui column' style='width:165px; margin-top:-23px'>"
                            sHTML &= "<div class='ui tiny fluid label' style='color:white; background-color:" & LightenColor(color, 0.15) & "'><b>#" & .Rank & " " & .GetSchoolName & "</b></div>"
                            sHTML &= "</div>"
                            sHTML &= "<div class='ui column' style='width:30px; margin-top:-23px; margin-left:-10px'>"
                            sHTML &= "<div class='ui tiny fluid label' style='color:white; background-color:transparent'><b>" & .Wins & "</b></div>"
                            sHTML &= "</div>"
                            sHTML &= "<div class='ui column' style='width:30px; margin-top:-23px'>"
                            sHTML &= "<div class='ui tiny fluid label' style='color:white; background-color:transparent'><b>" & .Losses & "</b></div>"
                            sHTML &= "</div>"
                        End With
                        k = TeamList.Count
                    End If
                Next
            Next
            sHTML &= "</div>"
            g_webUI.html("#simareayourteam", sHTML, False)
            g_webUI.html("#simheader2", "", False)
            g_webUI.html("#simareastandings", "", False)
        End If

    End Function


End Class
