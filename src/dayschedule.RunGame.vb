' Advances the league simulation a day at a time, then looks through the current day's schedule
' (ScheduleList at intDay4Sim) for a game the user wants to play. When one is found, its teams,
' tournament data and default control and jersey choices are staged in ModGlobals, a matchup panel
' is written into #matchuparea, and the page script vbPrepGame takes over. If that game's rosters
' fail CheckForValidRosters, a toast is shown, bKillSim is raised, DaysToSim is zeroed and
' vbSetupDay is run. cancelProcess raises the same bKillSim flag that the day loop tests. RunGame
' repeats the scan-and-render steps without simulating any days.
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.ToolBar
Imports DDSCSharedAssembly2024
Imports EVVITO.ModGlobals
Imports ElectricUI

Partial Public Class dayschedule
    Inherits ElectricUI.BasePageHandler
    Implements ElectricUI.ICustomPageBackground

    ''' <summary>
    ''' Sims the chosen span day by day, then finds the first watched, unscored game on day
    ''' intDay4Sim. With valid rosters it stages the
    ''' game in the globals, draws the matchup and calls vbPrepGame. With invalid rosters it shows a
    ''' toast, raises bKillSim and resets the day.
    ''' </summary>
    Public Sub PlaySimClick(webui As WebUI)
        ' All of the work, including the day loop, the ModGlobals writes and the DOM updates, is
        ' queued as one lambda through runOnUIThread.
        ModGlobals.g_webUI.runOnUIThread(
            Sub()
                ' The sim loop: one day per pass until the span ends, a user game stops it or the
                ' sim is cancelled (cancelProcess); every stop raises bKillSim.
                ModGlobals.bKillSim = False
                ' The loop ends only when DaysToSim drops to zero or bKillSim is raised, so
                ' RunHumanCheck or RunSim must change one of them or this never returns. VB's And
                ' evaluates both operands, which is harmless here because both are plain reads.
                Do While ModGlobals.DaysToSim > 0 And Not ModGlobals.bKillSim
                    ' RunHumanCheck runs before RunSim on every pass, so each simulated day is
                    ' preceded by its check.
                    RunHumanCheck()
                    RunSim(webui)
                Loop

                Dim sMatchup As String
                ' Schedule items are indexed from 1 to Count. A day with no games runs no passes,
                ' so nothing is rendered and vbSetupDay is not called.
                For i As Integer = 1 To ModGlobals.ScheduleList(ModGlobals.intDay4Sim).Count()
                    ' This is set on every pass and acts as a code: a value of 1 or more is the
                    ' index of the game to play, -1 means its rosters failed validation, and -2
                    ' means this game is not a candidate.
                    Dim iThisGameToPlay As Integer
                    ' A game is a candidate only when it is marked PlayWatch and its visitor score
                    ' is still 0, which the code treats as not yet played. The first such game in
                    ' index order is the one that is used.
                    If ModGlobals.ScheduleList(ModGlobals.intDay4Sim).Item(i).PlayWatch = True And ModGlobals.ScheduleList(ModGlobals.intDay4Sim).Item(i).VisitorScore = 0 Then
                        If CheckForValidRosters(i) = True Then
                            iThisGameToPlay = i
                        Else
                            iThisGameToPlay = -1
                            ' The message is escaped for a single-quoted JavaScript string.
                            ' Backslashes must be doubled before quotes are escaped; otherwise the
                            ' backslash added before each quote would itself be doubled, and the
                            ' quote would end the string. For example, It's becomes It\'s. The
                            ' toast shows whatever sMessage holds after CheckForValidRosters
                            ' returns False.
                            ModGlobals.g_webUI.executeJavaScript("_e.include.msgboxToast('" & sMessage.Replace("\", "\\").Replace("'", "\'") & "')")
                            ModGlobals.MessagePumpSet(2000)
                            ' Raising the flag here means the next PlaySimClick starts by clearing
                            ' it again at the top of the lambda.
                            ModGlobals.bKillSim = True
                        End If
                        ' Setting the loop variable to Count makes this the last pass, because
                        ' Next then moves i past the bound. iThisGameToPlay already holds the real
                        ' index. On the failure path this also satisfies the i = Count test below.
                        ' For example, with Count 6 and a failed game at 3, i becomes 6, the
                        ' done-simming branch runs, and Next exits at 7.
                        i = ModGlobals.ScheduleList(ModGlobals.intDay4Sim).Count
                    Else
                        iThisGameToPlay = -2
                    End If

                    ' Only a valid index reaches here. Indices start at 1, so the >= 0 test
                    ' excludes exactly the -1 and -2 codes.
                    If iThisGameToPlay >= 0 Then
                        ' These are the default jerseys: the home team wears jersey 0 (home) and
                        ' the visitor wears jersey 1 (away). They match the data-value codes in
                        ' the jersey dropdowns built below.
                        ModGlobals.HomeJerseyTemp = 0
                        ModGlobals.AwayJerseyTemp = 1
                        ModGlobals.HomeTeamTemp = ModGlobals.ScheduleList(ModGlobals.intDay4Sim).Item(iThisGameToPlay).Home
                        ModGlobals.AwayTeamTemp = ModGlobals.ScheduleList(ModGlobals.intDay4Sim).Item(iThisGameToPlay).Visitor
                        ModGlobals.TournamentTemp = ModGlobals.ScheduleList(ModGlobals.intDay4Sim).Item(iThisGameToPlay).Tournament
                        ModGlobals.TournamentNumberTemp = ModGlobals.ScheduleList(ModGlobals.intDay4Sim).Item(iThisGameToPlay).TournamentNumber
                        ModGlobals.TournamentRegionTemp = ModGlobals.ScheduleList(ModGlobals.intDay4Sim).Item(iThisGameToPlay).Region
                        ' Progress and both bonuses are reset so that nothing carries over from a
                        ' previous game. GamePosition records the 1-based slot within the day,
                        ' while GamePlayedID takes the game's own GameNo.
                        ModGlobals.g_iProgress = 0
                        ModGlobals.GamePosition = iThisGameToPlay
                        ModGlobals.GamePlayedID = ModGlobals.ScheduleList(ModGlobals.intDay4Sim).Item(iThisGameToPlay).GameNo
                        ModGlobals.HomeBonus = 0
                        ModGlobals.AwayBonus = 0

                        Dim iTeamHome As Integer
                        Dim iTeamAway As Integer
                        Dim sAwayTeamName As String
                        Dim sHomeTeamName As String
                        Dim sAwayTeamMascot As String
                        Dim sHomeTeamMascot As String
                        Dim sAwayTeamRecord As String
                        Dim sHomeTeamRecord As String
                        Dim sAwayTeamLogo As String
                        Dim sHomeTeamLogo As String
                        Dim sHomeArena As String
                        Dim bAwayHUC As Boolean
                        Dim bHomeHUC As Boolean
                        Dim bAwayAlt As Boolean
                        Dim bHomeAlt As Boolean
                        Dim sAwayJersey As String
                        Dim sHomeJersey As String
                        Dim sAwayHomeJersey As String
                        Dim sHomeAwayJersey As String
                        Dim sAwayAltJersey As String
                        Dim sHomeAltJersey As String
                        Dim iThisTeam As Integer

                        ' Pass 0 fills the visitor's display fields and pass 1 fills the home
                        ' team's. Only the home pass reads the arena.
                        For iThisTeam = 0 To 1
                            Dim clsTemp As clsTeam
                            Dim iHomeReset As Integer
                            Dim sTemp As String
                            Dim sJerseyFile As String
                            Dim sJerseyTemp As String

                            Select Case iThisTeam
                                Case 0
                                    clsTemp = ModGlobals.TeamList.Item(ModGlobals.AwayTeamTemp)
                                    ' In tournament 90 the name is prefixed with the schedule
                                    ' seed, e.g. seed 4 gives "(4) School". Otherwise a positive
                                    ' Rank gives "#12 School", and an unranked team (Rank 0 or
                                    ' less) shows the bare school name.
                                    If ModGlobals.TournamentNumberTemp = 90 Then
                                        sAwayTeamName = "(" + ModGlobals.ScheduleList(ModGlobals.intDay4Sim).Item(iThisGameToPlay).VisitorSeed.ToString + ") " + clsTemp.GetSchoolName
                                    Else
                                        If clsTemp.Rank > 0 Then
                                            sAwayTeamName = "#" + clsTemp.Rank.ToString + " " + clsTemp.GetSchoolName
                                        Else
                                            sAwayTeamName = clsTemp.GetSchoolName
                                        End If
                                    End If

                                    sAwayTeamMascot = clsTemp.GetMascotName
                                    ' This produces text such as "(20-5)" from the team's wins and
                                    ' losses.
                                    sAwayTeamRecord = "(" + clsTemp.Wins.ToString + "-" + clsTemp.Losses.ToString + ")"
                                    sAwayTeamLogo = "disk://graphics/logos/" + clsTemp.GetLogoPath
                                    ' Human control is offered only when the team is HumanOwned
                                    ' and the coach returned by GetCoachID(1) is human. Because
                                    ' And evaluates both sides, the CoachList lookup runs even for
                                    ' AI-owned teams, so that coach ID must resolve for every
                                    ' team.
                                    If clsTemp.HumanOwned = True And ModGlobals.CoachList.Item(clsTemp.GetCoachID(1)).IsHuman = True Then
                                        ModGlobals.AwayControlTemp = 1
                                        bAwayHUC = True
                                    Else
                                        ModGlobals.AwayControlTemp = 0
                                        bAwayHUC = False
                                    End If
                                    sAwayHomeJersey = "disk://graphics/jerseys/" + clsTemp.GetHomeJerseyPath
                                    sAwayJersey = "disk://graphics/jerseys/" + clsTemp.GetAwayJerseyPath
                                    sJerseyTemp = clsTemp.GetAlternateJerseyPath
                                    ' "n_a.gif" marks a team with no alternate jersey. In that
                                    ' case the Alternate option is left out of the dropdown and
                                    ' its path stays empty.
                                    If sJerseyTemp <> "n_a.gif" Then
                                        sAwayAltJersey = "disk://graphics/jerseys/" + clsTemp.GetAlternateJerseyPath
                                        bAwayAlt = True
                                    Else
                                        bAwayAlt = False
                                        sAwayAltJersey = ""
                                    End If
                                    ' Clearing clsTemp at the end of each case stops the next pass
                                    ' from reading the previous team by accident.
                                    clsTemp = Nothing
                                Case 1
                                    clsTemp = ModGlobals.TeamList.Item(ModGlobals.HomeTeamTemp)
                                    If ModGlobals.TournamentNumberTemp = 90 Then
                                        sHomeTeamName = "(" + ModGlobals.ScheduleList(ModGlobals.intDay4Sim).Item(iThisGameToPlay).HomeSeed.ToString + ") " + clsTemp.GetSchoolName
                                    Else
                                        If clsTemp.Rank > 0 Then
                                            sHomeTeamName = "#" + clsTemp.Rank.ToString + " " + clsTemp.GetSchoolName
                                        Else
                                            sHomeTeamName = clsTemp.GetSchoolName
                                        End If
                                    End If

                                    sHomeTeamMascot = clsTemp.GetMascotName
                                    sHomeTeamRecord = "(" + clsTemp.Wins.ToString + "-" + clsTemp.Losses.ToString + ")"
                                    sHomeTeamLogo = "disk://graphics/logos/" + clsTemp.GetLogoPath
                                    If clsTemp.HumanOwned = True And ModGlobals.CoachList.Item(clsTemp.GetCoachID(1)).IsHuman = True Then
                                        ModGlobals.HomeControlTemp = 1
                                        bHomeHUC = True
                                    Else
                                        ModGlobals.HomeControlTemp = 0
                                        bHomeHUC = False
                                    End If
                                    sHomeJersey = "disk://graphics/jerseys/" + clsTemp.GetHomeJerseyPath
                                    sHomeAwayJersey = "disk://graphics/jerseys/" + clsTemp.GetAwayJerseyPath
                                    sJerseyTemp = clsTemp.GetAlternateJerseyPath
                                    If sJerseyTemp <> "n_a.gif" Then
                                        sHomeAltJersey = "disk://graphics/jerseys/" + clsTemp.GetAlternateJerseyPath
                                        bHomeAlt = True
                                    Else
                                        bHomeAlt = False
                                        sHomeAltJersey = ""
                                    End If
                                    ' The arena name is upper-cased and shown as a heading under
                                    ' the home row.
                                    sHomeArena = UCase(clsTemp.GetArena)
                                    clsTemp = Nothing
                            End Select
                        Next
                        ' GameDate values past 302 (196 + 106) force type 1 whatever the
                        ' tournament; for example, 310 - 196 = 114 > 106. Otherwise the tournament
                        ' number decides: 90 gives 2, NCAA 31, WNIT 32, NIT 33, and anything else
                        ' gives 1.
                        If ModGlobals.League.GameDate - 196 > 106 Then
                            ModGlobals.GamePlayType = 1
                        ElseIf ModGlobals.ScheduleList(ModGlobals.intDay4Sim).Item(iThisGameToPlay).TournamentNumber = 90 Then
                            ModGlobals.GamePlayType = 2
                        ElseIf ModGlobals.ScheduleList(ModGlobals.intDay4Sim).Item(iThisGameToPlay).TournamentNumber = TournamentTypes.NCAA Then
                            ModGlobals.GamePlayType = 31
                        ElseIf ModGlobals.ScheduleList(ModGlobals.intDay4Sim).Item(iThisGameToPlay).TournamentNumber = TournamentTypes.WNIT Then
                            ModGlobals.GamePlayType = 32
                        ElseIf ModGlobals.ScheduleList(ModGlobals.intDay4Sim).Item(iThisGameToPlay).TournamentNumber = TournamentTypes.NIT Then
                            ModGlobals.GamePlayType = 33
                        Else
                            ModGlobals.GamePlayType = 1
                        End If
                        ' The panel is built as an HTML string: a visitor row, a divider, then a
                        ' home row. Each row has columns 160, 526 and 250 px wide, holding the
                        ' logo, the name, mascot and record, and the two dropdowns. Values are
                        ' concatenated in without any encoding.
                        sMatchup = "<div class='ui three column grid'>"
                        sMatchup += "<div class='ui column' style='width:160px'>"
                        sMatchup += "<img style = 'width:150px; height:150px' src='" + sAwayTeamLogo + "'>"
                        sMatchup += "</div>"
                        sMatchup += "<div class='ui column' style='width:526px'>"
                        sMatchup += "<font size='6'>" + sAwayTeamName + "</font><br />"
                        sMatchup += "<font size='7'><b>" + sAwayTeamMascot + "</b></font><br />"
                        sMatchup += "<font size='5'>" + sAwayTeamRecord + "</font>"
                        sMatchup += "</div>"
                        sMatchup += "<div class='ui column' style='width:250px'>"
                        sMatchup += "<br />"
                        sMatchup += "<div class='ui selection fluid inverted dropdown' id='awaycontrolselect'>"
                        sMatchup += "<input type='hidden' name='selectedawaycontrol'>"
                        sMatchup += "<i class='dropdown icon'></i>"
                        sMatchup += "<div class='default text'>Select Control</div>"
                        sMatchup += "<div id='ddselectawaycontrol' class='menu'>"
                        ' Control dropdown values match the ControlTemp codes: 0 for AI, and 1 for
                        ' Human, which is only listed when bAwayHUC is set.
                        sMatchup += "<div class='item' data-value='0'><i class='laptop icon'></i>AI Control</div>"
                        If bAwayHUC = True Then
                            sMatchup += "<div class='item' data-value='1'><i class='user icon'></i>Human Control</div>"
                        End If
                        sMatchup += "</div>" 'end ddselect
                        sMatchup += "</div>" 'end id select
                        sMatchup += "<br /><br />"
                        sMatchup += "<div class='ui selection fluid inverted dropdown' id='awayjerseyselect'>"
                        sMatchup += "<input type='hidden' name='selectedawayjersey'>"
                        sMatchup += "<i class='dropdown icon'></i>"
                        sMatchup += "<div class='default text'>Select Jersey</div>"
                        sMatchup += "<div id='ddselectawayjersey' class='menu'>"
                        ' Jersey values 0, 1 and 2 mean home, away and alternate, matching the
                        ' JerseyTemp defaults set above. Value 2 appears only when an alternate
                        ' jersey exists.
                        sMatchup += "<div class='item' data-value='0'><image src='" + sAwayHomeJersey + "'> Home Jersey </div>"
                        sMatchup += "<div class='item' data-value='1'><image src='" + sAwayJersey + "'> Away Jersey </div>"
                        If bAwayAlt = True Then
                            sMatchup += "<div class='item' data-value='2'><image src='" + sAwayAltJersey + "'> Alternate Jersey </div>"
                        End If
                        sMatchup += "</div>" 'end ddselect
                        sMatchup += "</div>" 'end id="jerseyselect"
                        sMatchup += "</div>" 'end column
                        sMatchup += "</div>" 'end grid
                        sMatchup += "<div class='ui divider'></div>"
                        sMatchup += "<div class='ui three column grid'>"
                        sMatchup += "<div class='ui column' style='width:160px'>"
                        sMatchup += "<img style = 'width:150px; height:150px' src='" + sHomeTeamLogo + "'>"
                        sMatchup += "</div>"
                        sMatchup += "<div class='ui column' style='width:526px'>"
                        sMatchup += "<font size='6'>" + sHomeTeamName + "</font><br />"
                        sMatchup += "<font size='7'><b>" + sHomeTeamMascot + "</b></font><br />"
                        sMatchup += "<font size='5'>" + sHomeTeamRecord + "</font>"
                        sMatchup += "</div>"
                        sMatchup += "<div class='ui column' style='width:250px'>"
                        sMatchup += "<br />"
                        sMatchup += "<div class='ui selection fluid inverted dropdown' id='homecontrolselect'>"
                        sMatchup += "<input type='hidden' name='selectedhomecontrol'>"
                        sMatchup += "<i class='dropdown icon'></i>"
                        sMatchup += "<div class='default text'>Select Control</div>"
                        sMatchup += "<div id='ddselecthomecontrol' class='menu'>"
                        ' The home control dropdown follows the same 0/1 rule, driven by bHomeHUC.
                        sMatchup += "<div class='item' data-value='0'><i class='laptop icon'></i>AI Control</div>"
                        If bHomeHUC = True Then
                            sMatchup += "<div class='item' data-value='1'><i class='user icon'></i>Human Control</div>"
                        End If
                        sMatchup += "</div>" 'end ddselect
                        sMatchup += "</div>" 'end id select
                        sMatchup += "<br /><br />"
                        sMatchup += "<div class='ui selection fluid inverted dropdown' id='homejerseyselect'>"
                        sMatchup += "<input type='hidden' name='selectedhomejersey'>"
                        sMatchup += "<i class='dropdown icon'></i>"
                        sMatchup += "<div class='default text'>Select Jersey</div>"
                        sMatchup += "<div id='ddselecthomejersey' class='menu'>"
                        ' The home team's jersey list uses the same 0/1/2 codes as the visitor's
                        ' list.
                        sMatchup += "<div class='item' data-value='0'><image src='" + sHomeJersey + "'> Home Jersey </div>"
                        sMatchup += "<div class='item' data-value='1'><image src='" + sHomeAwayJersey + "'> Away Jersey </div>"
                        If bHomeAlt = True Then
                            sMatchup += "<div class='item' data-value='2'><image src='" + sHomeAltJersey + "'> Alternate Jersey </div>"
                        End If
                        sMatchup += "</div>" 'end ddselect
                        sMatchup += "</div>" 'end id="jerseyselect"
                        sMatchup += "</div>" 'end column
                        sMatchup += "</div>" 'end grid
                        sMatchup += "<br />"
                        sMatchup += "<h3>" + sHomeArena + "</h3>"
                        sMatchup += "</div>" 'end grid

                        ' This replaces the contents of #matchuparea with the finished panel.
                        ModGlobals.g_webUI.html("#matchuparea", sMatchup, False)
                        ' The staged control codes are passed as quoted strings. For example, an
                        ' AI visitor and a human home team produce vbPrepGame('0', '1').
                        webui.executeJavaScript("vbPrepGame('" & ModGlobals.AwayControlTemp & "', '" & ModGlobals.HomeControlTemp & "')")

                        ' The flag is raised once a game is staged. Exit For leaves any later
                        ' games on the day unscanned.
                        bStopForPlay = True
                        Exit For
                    ElseIf iThisGameToPlay = -1 And i = ModGlobals.ScheduleList(ModGlobals.intDay4Sim).Count Then
                        'done simming
                        ModGlobals.DaysToSim = 0
                        ' This branch is reached only after a roster failure, because that path
                        ' forced i to Count. Zeroing DaysToSim ends the span, and vbSetupDay is
                        ' asked to redraw the day.
                        webui.executeJavaScript("vbSetupDay()")
                    End If

                Next
            End Sub)
    End Sub

    ''' <summary>
    ''' The day loop in PlaySimClick tests this flag before each simulated day. PlaySimClick clears
    ''' it at its own start, so a cancel affects only a sim that is already running.
    ''' </summary>
    Public Sub cancelProcess()
        ModGlobals.bKillSim = True
    End Sub

    ''' <summary>
    ''' This runs the same scan, staging and rendering as PlaySimClick, but simulates no days and
    ''' does not clear bKillSim first. It writes to the same ModGlobals fields and #matchuparea.
    ''' </summary>
    Private Sub RunGame(webui As WebUI)
        'this was a feeble attempt at recapturing a human game - probably worthless
        Dim i As Integer
        Dim iThisGameToPlay As Integer
        Dim sMatchup As String
        Dim sAwayTeamName As String
        Dim sAwayTeamMascot As String
        Dim sAwayTeamRecord As String
        Dim sAwayTeamLogo As String
        Dim sHomeTeamName As String
        Dim sHomeTeamMascot As String
        Dim sHomeTeamRecord As String
        Dim sHomeTeamLogo As String
        Dim bAwayHUC As Boolean
        Dim bHomeHUC As Boolean
        Dim bAwayAlt As Boolean
        Dim bHomeAlt As Boolean
        Dim sAwayHomeJersey As String
        Dim sAwayAwayJersey As String
        Dim sAwayAltJersey As String
        Dim sHomeHomeJersey As String
        Dim sHomeAwayJersey As String
        Dim sHomeAltJersey As String
        Dim sHomeArena As String

        ' The loop variable is declared at method level here. Iteration still runs from 1 to
        ' Count, and an empty day does nothing.
        For i = 1 To ModGlobals.ScheduleList(ModGlobals.intDay4Sim).Count()
            ' The candidate rule is the same: the first game marked PlayWatch with a visitor score
            ' of 0.
            If ModGlobals.ScheduleList(ModGlobals.intDay4Sim).Item(i).PlayWatch = True And ModGlobals.ScheduleList(ModGlobals.intDay4Sim).Item(i).VisitorScore = 0 Then
                If CheckForValidRosters(i) = True Then
                    iThisGameToPlay = i
                Else
                    iThisGameToPlay = -1
                    ' The escape order matters for the same reason as in PlaySimClick: backslashes
                    ' first, then quotes.
                    ModGlobals.g_webUI.executeJavaScript("_e.include.msgboxToast('" & sMessage.Replace("\", "\\").Replace("'", "\'") & "')")
                    ModGlobals.MessagePumpSet(2000)
                    ModGlobals.bKillSim = True
                End If
                ' Forcing i to Count ends the scan after this pass, and it triggers the
                ' done-simming branch when the rosters failed.
                i = ModGlobals.ScheduleList(ModGlobals.intDay4Sim).Count()
            Else
                iThisGameToPlay = -2
            End If

            If iThisGameToPlay >= 0 Then
                ModGlobals.HomeJerseyTemp = 0
                ModGlobals.AwayJerseyTemp = 1
                ModGlobals.HomeTeamTemp = ModGlobals.ScheduleList(ModGlobals.intDay4Sim).Item(iThisGameToPlay).Home
                ModGlobals.AwayTeamTemp = ModGlobals.ScheduleList(ModGlobals.intDay4Sim).Item(iThisGameToPlay).Visitor
                ModGlobals.TournamentTemp = ModGlobals.ScheduleList(ModGlobals.intDay4Sim).Item(iThisGameToPlay).Tournament
                ModGlobals.TournamentNumberTemp = ModGlobals.ScheduleList(ModGlobals.intDay4Sim).Item(iThisGameToPlay).TournamentNumber
                ModGlobals.TournamentRegionTemp = ModGlobals.ScheduleList(ModGlobals.intDay4Sim).Item(iThisGameToPlay).Region
                ModGlobals.g_iProgress = 0
                ModGlobals.GamePosition = iThisGameToPlay
                ModGlobals.GamePlayedID = ModGlobals.ScheduleList(ModGlobals.intDay4Sim).Item(iThisGameToPlay).GameNo
                ModGlobals.HomeBonus = 0
                ModGlobals.AwayBonus = 0

                ' The visitor is handled directly rather than through a two-pass Select. The &
                ' operator converts the seed, rank and record numbers to text.
                Dim clsAway As clsTeam = ModGlobals.TeamList.Item(ModGlobals.AwayTeamTemp)
                If ModGlobals.TournamentNumberTemp = 90 Then
                    ' The name rules match PlaySimClick: a seed prefix in tournament 90, "#rank"
                    ' when Rank is positive, otherwise the bare name.
                    sAwayTeamName = "(" & ModGlobals.ScheduleList(ModGlobals.intDay4Sim).Item(iThisGameToPlay).VisitorSeed & ") " & clsAway.GetSchoolName
                ElseIf clsAway.Rank > 0 Then
                    sAwayTeamName = "#" & clsAway.Rank & " " & clsAway.GetSchoolName
                Else
                    sAwayTeamName = clsAway.GetSchoolName
                End If
                sAwayTeamMascot = clsAway.GetMascotName
                sAwayTeamRecord = "(" & clsAway.Wins & "-" & clsAway.Losses & ")"
                sAwayTeamLogo = "disk://graphics/logos/" + clsAway.GetLogoPath
                ' Both operands of And are evaluated, so the CoachList lookup happens for AI-owned
                ' teams too.
                If clsAway.HumanOwned = True And ModGlobals.CoachList.Item(clsAway.GetCoachID(1)).IsHuman = True Then
                    ModGlobals.AwayControlTemp = 1
                    bAwayHUC = True
                Else
                    ModGlobals.AwayControlTemp = 0
                    bAwayHUC = False
                End If
                sAwayHomeJersey = "disk://graphics/jerseys/" + clsAway.GetHomeJerseyPath
                sAwayAwayJersey = "disk://graphics/jerseys/" + clsAway.GetAwayJerseyPath
                ' "n_a.gif" again means no alternate jersey, which hides option 2.
                If clsAway.GetAlternateJerseyPath <> "n_a.gif" Then
                    bAwayAlt = True
                    sAwayAltJersey = "disk://graphics/jerseys/" + clsAway.GetAlternateJerseyPath
                Else
                    bAwayAlt = False
                    sAwayAltJersey = ""
                End If
                clsAway = Nothing

                ' The home side repeats the visitor steps and also reads the arena.
                Dim clsHome As clsTeam = ModGlobals.TeamList.Item(ModGlobals.HomeTeamTemp)
                If ModGlobals.TournamentNumberTemp = 90 Then
                    sHomeTeamName = "(" & ModGlobals.ScheduleList(ModGlobals.intDay4Sim).Item(iThisGameToPlay).HomeSeed & ") " & clsHome.GetSchoolName
                ElseIf clsHome.Rank > 0 Then
                    sHomeTeamName = "#" & clsHome.Rank & " " & clsHome.GetSchoolName
                Else
                    sHomeTeamName = clsHome.GetSchoolName
                End If
                sHomeTeamMascot = clsHome.GetMascotName
                sHomeTeamRecord = "(" & clsHome.Wins & "-" & clsHome.Losses & ")"
                sHomeTeamLogo = "disk://graphics/logos/" + clsHome.GetLogoPath
                ' HomeControlTemp becomes 1 only under the same HumanOwned and human-coach test.
                If clsHome.HumanOwned = True And ModGlobals.CoachList.Item(clsHome.GetCoachID(1)).IsHuman = True Then
                    ModGlobals.HomeControlTemp = 1
                    bHomeHUC = True
                Else
                    ModGlobals.HomeControlTemp = 0
                    bHomeHUC = False
                End If
                sHomeHomeJersey = "disk://graphics/jerseys/" + clsHome.GetHomeJerseyPath
                sHomeAwayJersey = "disk://graphics/jerseys/" + clsHome.GetAwayJerseyPath
                If clsHome.GetAlternateJerseyPath <> "n_a.gif" Then
                    bHomeAlt = True
                    sHomeAltJersey = "disk://graphics/jerseys/" + clsHome.GetAlternateJerseyPath
                Else
                    bHomeAlt = False
                    sHomeAltJersey = ""
                End If
                sHomeArena = UCase(clsHome.GetArena)
                clsHome = Nothing

                ' Here a GameDate of 302 or less gives type 1; for example, 250 - 196 = 54 ≤ 106.
                ' Only later dates let the tournament number choose 2, 31, 32 or 33, with any
                ' other tournament falling back to 1.
                If ModGlobals.League.GameDate - 196 <= 106 Then
                    ModGlobals.GamePlayType = 1
                ElseIf ModGlobals.ScheduleList(ModGlobals.intDay4Sim).Item(iThisGameToPlay).TournamentNumber = 90 Then
                    ModGlobals.GamePlayType = 2
                ElseIf ModGlobals.ScheduleList(ModGlobals.intDay4Sim).Item(iThisGameToPlay).TournamentNumber = TournamentTypes.NCAA Then
                    ModGlobals.GamePlayType = 31
                ElseIf ModGlobals.ScheduleList(ModGlobals.intDay4Sim).Item(iThisGameToPlay).TournamentNumber = TournamentTypes.WNIT Then
                    ModGlobals.GamePlayType = 32
                ElseIf ModGlobals.ScheduleList(ModGlobals.intDay4Sim).Item(iThisGameToPlay).TournamentNumber = TournamentTypes.NIT Then
                    ModGlobals.GamePlayType = 33
                Else
                    ModGlobals.GamePlayType = 1
                End If
                ' The panel layout and dropdown codes are the same as in PlaySimClick.
                sMatchup = "<div class='ui three column grid'>"
                sMatchup += "<div class='ui column' style='width:160px'>"
                sMatchup += "<img style = 'width:150px; height:150px' src='" + sAwayTeamLogo + "'>"
                sMatchup += "</div>"
                sMatchup += "<div class='ui column' style='width:526px'>"
                sMatchup += "<font size='6'>" + sAwayTeamName + "</font><br />"
                sMatchup += "<font size='7'><b>" + sAwayTeamMascot + "</b></font><br />"
                sMatchup += "<font size='5'>" + sAwayTeamRecord + "</font>"
                sMatchup += "</div>"
                sMatchup += "<div class='ui column' style='width:250px'>"
                sMatchup += "<br />"
                sMatchup += "<div class='ui selection fluid inverted dropdown' id='awaycontrolselect'>"
                sMatchup += "<input type='hidden' name='selectedawaycontrol'>"
                sMatchup += "<i class='dropdown icon'></i>"
                sMatchup += "<div class='default text'>Select Control</div>"
                sMatchup += "<div id='ddselectawaycontrol' class='menu'>"
                sMatchup += "<div class='item' data-value='0'><i class='laptop icon'></i>AI Control</div>"
                If bAwayHUC = True Then
                    sMatchup += "<div class='item' data-value='1'><i class='user icon'></i>Human Control</div>"
                End If
                sMatchup += "</div>" 'end ddselect
                sMatchup += "</div>" 'end id select
                sMatchup += "<br /><br />"
                sMatchup += "<div class='ui selection fluid inverted dropdown' id='awayjerseyselect'>"
                sMatchup += "<input type='hidden' name='selectedawayjersey'>"
                sMatchup += "<i class='dropdown icon'></i>"
                sMatchup += "<div class='default text'>Select Jersey</div>"
                sMatchup += "<div id='ddselectawayjersey' class='menu'>"
                sMatchup += "<div class='item' data-value='0'><image src='" + sAwayHomeJersey + "'> Home Jersey </div>"
                sMatchup += "<div class='item' data-value='1'><image src='" + sAwayAwayJersey + "'> Away Jersey </div>"
                If bAwayAlt = True Then
                    sMatchup += "<div class='item' data-value='2'><image src='" + sAwayAltJersey + "'> Alternate Jersey </div>"
                End If
                sMatchup += "</div>" 'end ddselect
                sMatchup += "</div>" 'end id="jerseyselect"
                sMatchup += "</div>" 'end column
                sMatchup += "</div>" 'end grid
                sMatchup += "<div class='ui divider'></div>"
                sMatchup += "<div class='ui three column grid'>"
                sMatchup += "<div class='ui column' style='width:160px'>"
                sMatchup += "<img style = 'width:150px; height:150px' src='" + sHomeTeamLogo + "'>"
                sMatchup += "</div>"
                sMatchup += "<div class='ui column' style='width:526px'>"
                sMatchup += "<font size='6'>" + sHomeTeamName + "</font><br />"
                sMatchup += "<font size='7'><b>" + sHomeTeamMascot + "</b></font><br />"
                sMatchup += "<font size='5'>" + sHomeTeamRecord + "</font>"
                sMatchup += "</div>"
                sMatchup += "<div class='ui column' style='width:250px'>"
                sMatchup += "<br />"
                sMatchup += "<div class='ui selection fluid inverted dropdown' id='homecontrolselect'>"
                sMatchup += "<input type='hidden' name='selectedhomecontrol'>"
                sMatchup += "<i class='dropdown icon'></i>"
                sMatchup += "<div class='default text'>Select Control</div>"
                sMatchup += "<div id='ddselecthomecontrol' class='menu'>"
                sMatchup += "<div class='item' data-value='0'><i class='laptop icon'></i>AI Control</div>"
                If bHomeHUC = True Then
                    sMatchup += "<div class='item' data-value='1'><i class='user icon'></i>Human Control</div>"
                End If
                sMatchup += "</div>" 'end ddselect
                sMatchup += "</div>" 'end id select
                sMatchup += "<br /><br />"
                sMatchup += "<div class='ui selection fluid inverted dropdown' id='homejerseyselect'>"
                sMatchup += "<input type='hidden' name='selectedhomejersey'>"
                sMatchup += "<i class='dropdown icon'></i>"
                sMatchup += "<div class='default text'>Select Jersey</div>"
                sMatchup += "<div id='ddselecthomejersey' class='menu'>"
                ' The home jersey list uses codes 0, 1 and 2, with 2 present only when bHomeHUC's
                ' sibling flag bHomeAlt is set.
                sMatchup += "<div class='item' data-value='0'><image src='" + sHomeHomeJersey + "'> Home Jersey </div>"
                sMatchup += "<div class='item' data-value='1'><image src='" + sHomeAwayJersey + "'> Away Jersey </div>"
                If bHomeAlt = True Then
                    sMatchup += "<div class='item' data-value='2'><image src='" + sHomeAltJersey + "'> Alternate Jersey </div>"
                End If
                sMatchup += "</div>" 'end ddselect
                sMatchup += "</div>" 'end id="jerseyselect"
                sMatchup += "</div>" 'end column
                ' The arena heading is added before the home grid's closing div, so it sits inside
                ' that grid.
                sMatchup += "<br />"
                sMatchup += "<h3>" + sHomeArena + "</h3>"
                sMatchup += "</div>" 'end grid

                ModGlobals.g_webUI.html("#matchuparea", sMatchup, False)
                ' Control codes are sent as quoted strings, e.g. vbPrepGame('1', '0') for a human
                ' visitor.
                webui.executeJavaScript("vbPrepGame('" & ModGlobals.AwayControlTemp & "', '" & ModGlobals.HomeControlTemp & "')")

                ' The flag is raised once a game is staged, and the scan stops at this game.
                bStopForPlay = True
                Exit For
            ElseIf iThisGameToPlay = -1 And i = ModGlobals.ScheduleList(ModGlobals.intDay4Sim).Count() Then
                'done simming
                ModGlobals.DaysToSim = 0
                ' This is reached only after a roster failure: the span is zeroed and vbSetupDay
                ' is run.
                webui.executeJavaScript("vbSetupDay()")
            End If
        Next
    End Sub

End Class
