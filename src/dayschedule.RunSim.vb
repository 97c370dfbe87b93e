' Simulates each game on the current schedule day, ScheduleList(intDay4Sim), that is not flagged
' PlayWatch, one at a time, and shows every result in the page through webui: a scoreboard, three
' rows of paired player leader boxes and, for a human-owned team, a win or loss toast. A first
' pass runs the engine for each unplayed, unwatched game whose rosters pass CheckForValidRosters.
' A second pass then looks for a watched game. State is shared through module-level values:
' g_iStartSim, iProgress2 and iIncrements2 carry the progress bar across calls, g_iProgress
' signals the end of each engine run, and g_AwayScore, g_HomeScore, g_TopPlayers and g_TopLines
' supply what is drawn. The end-of-day calls run only when no valid watched game is found; finding
' one sets bKillSim instead.
Imports System.Drawing.Color
Imports vb = Microsoft.VisualBasic

Partial Public Class dayschedule
    Inherits ElectricUI.BasePageHandler

    ''' <summary>
    ''' Apart from the demo cut-off, a call ends in one of three ways: CheckEndSimDay runs, bKillSim
    ''' is set, or both happen when a roster failure occurred but no watched game exists.
    ''' </summary>
    Private Sub RunSim(ByVal webui As ElectricUI.WebUI)
        Dim thissch As clsSchedule
        Dim nums As Integer
        Dim strAwayBG As String
        Dim strHomeBG As String
        Dim nTempProgress As Integer
        Dim i As Integer
        Dim intTempProgress As Integer
        Dim tgames As Integer
        Dim strOut As String
        Dim strImage As String
        Dim strdate As String
        Dim strtitle As String
        Dim strHomeTeam As String
        Dim strAwayTeam As String

        'doesnt need to be called over and over, just once when vbsetup day now
        strdate = GetToday()
        ' The date from GetToday goes to the right window before anything else, so it is shown
        ' even when the demo cut-off below returns early.
        webui.setRightWindowRegion(strdate)
        webui.executeJavaScript("updateBlockChange()")
        ' Reset on every call. Only the second pass sets it, when it finds a watched game with
        ' valid rosters, and it decides between the end-of-day calls and bKillSim at the bottom.
        bArePlayingGame = False

        ' In a demo league the sim stops once League.GameDate reaches 318: DaysToSim is cleared
        ' and bKillSim set, with no game simmed and no progress shown.
        If g_IsDemo AndAlso League.GameDate >= 318 Then
            DaysToSim = 0
            bKillSim = True
            Exit Sub
        End If

        ' Progress setup runs once per sim run. g_iStartSim is 0 only before the first call, and
        ' setting it to 1 below makes later calls keep adding to iIncrements2 instead of
        ' restarting the bar. Nothing here sets it back to 0.
        If g_iStartSim = 0 Then
            iProgress2 = 0
            strtitle = "Simulating Games - " & ConvertFullDate(League.GameDate, False)
            webui.executeJavaScript("updateProgress(0, '" & strtitle & "')")
            iIncrements2 = 0

            'get current progress value
            tgames = DaysToSim
            intTempProgress = 0

            ' The total counts every scheduled game over the DaysToSim days starting at
            ' intDay4Sim, watched and finished ones included, and skips days with no list. For
            ' example, DaysToSim 3 with days holding 5 games, 4 games and no list gives 9.
            For i = intDay4Sim To (intDay4Sim + tgames - 1)
                If Not ScheduleList(i) Is Nothing Then
                    intTempProgress += ScheduleList(i).Count
                End If
            Next i
            ' A total of 0 or 1 is replaced by 2. The division for nTempProgress then never
            ' divides by zero, and a single game still moves the bar partway (1 / 2 gives 50).
            If intTempProgress > 1 Then
                'we are not at the beginning of the sim, get the number of games to sim
                iProgress2 = intTempProgress
            Else
                'weird but plug in some stuff to fill time between gaming
                iProgress2 = 2
            End If

            g_iStartSim = 1

        End If
        PSDoevents()
        ' isOK holds either the position of a game to sim (1 or more) or a status: -1 for a roster
        ' failure, -2 for a watched game, -3 for a game already played.
        Dim isOK As Integer
        Dim gameitem As Integer
        ' Items are read by position from 1 to Count, so the day's collection is 1-based. nums is
        ' taken once, before any game on the day is played.
        nums = ScheduleList(intDay4Sim).Count()
        gameitem = 1
        While gameitem <= nums
            ' Only games not flagged PlayWatch and with VisitorScore 0 are simmed here, so a
            ' VisitorScore of 0 is the test for a game not yet played. Both conditions are always
            ' evaluated, because And does not short-circuit.
            If Not ScheduleList(intDay4Sim).Item(gameitem).PlayWatch And ScheduleList(intDay4Sim).Item(gameitem).VisitorScore = 0 Then

                ' On success, isOK holds the game's position, which the sim block uses to read the
                ' game back. On failure, a franchise league (GameType 2) gets one more
                ' CheckForValidRosters call on the same game before giving up; other league types
                ' fail at once.
                If CheckForValidRosters(gameitem) Then
                    isOK = gameitem
                Else
                    'fix the rosters using the AI for this game
                    If League.GameType = 2 Then
                        'we have invalid rosters and it is a franchise
                        'we need to fix one or more of the rosters (or fire someone)
                        If CheckForValidRosters(gameitem) Then
                            'rosters have been fixed
                            isOK = gameitem
                        Else
                            'there are still invalid rosters
                            'we need to alert the user - they need to fix this before we can continue
                            'all by hand (for now - till we get better)
                            isOK = -1
                            sMessage = "There are invalid roster(s) the AI cannot fix and must be done by hand"
                            g_webUI.executeJavaScript("_e.include.msgboxToast('" & sMessage & "')")
                            Call MessagePumpSet(1000)
                            ' Moving gameitem to Count ends the loop after the increment at the
                            ' bottom. Together with isOK -1, it also makes the ElseIf after the
                            ' sim block clear DaysToSim and call vbSetupDay. Later games on the
                            ' day are not simmed.
                            gameitem = ScheduleList(intDay4Sim).Count
                            bKillSim = True
                        End If
                    Else
                        isOK = -1
                        ' sMessage is shown with whatever text it holds at this point. Backslashes
                        ' are doubled before quotes are escaped so the text stays a valid
                        ' single-quoted JavaScript string. Escaping quotes first would let the
                        ' second Replace double the backslash just inserted, leaving the quote
                        ' bare.
                        g_webUI.executeJavaScript("_e.include.msgboxToast('" & sMessage.Replace("\", "\\").Replace("'", "\'") & "')")
                        Call MessagePumpSet(1000)
                        gameitem = ScheduleList(intDay4Sim).Count
                        bKillSim = True
                    End If
                End If
            Else
                ' -2 marks a watched game, which is left for the second pass, and -3 marks a game
                ' already played. Neither value sims anything or stops the day.
                If ScheduleList(intDay4Sim).Item(gameitem).PlayWatch Then
                    isOK = -2
                Else
                    isOK = -3
                End If

            End If

            ' Every visited item advances the bar, skipped ones included, which matches the total
            ' above since that total counted every game. With iProgress2 at 9, the third item
            ' gives Int(3 / 9 * 100) = 33. From the ninth item on, the bar is held at 99 rather
            ' than 100.
            iIncrements2 += 1

            strtitle = "Simulating Games - " & ConvertFullDate(League.GameDate, False)
            If iIncrements2 >= iProgress2 Then
                webui.executeJavaScript("updateProgress(99, '" & strtitle & "')")
            Else
                nTempProgress = Int((iIncrements2 / iProgress2) * 100)
                webui.executeJavaScript("updateProgress('" & nTempProgress & "', '" & strtitle & "')")
            End If

            ' Runs the engine for the game at position isOK, then redraws #simarea, #simleader,
            ' #simleader2 and #simleader3 from its results, and pauses according to
            ' League.SimStyle.
            If isOK >= 0 Then
                'simulate this game and move on to the next right now
                g_iProgress = 0
                SimGame = New CSimEngine
                GamePosition = isOK
                GamePlayedID = ScheduleList(intDay4Sim).Item(isOK).GameNo
                HomeBonus = 0
                AwayBonus = 0
                SimGame.HomeID = ScheduleList(intDay4Sim).Item(isOK).Home
                SimGame.VisitorID = ScheduleList(intDay4Sim).Item(isOK).Visitor
                SimGame.Tournament = ScheduleList(intDay4Sim).Item(isOK).Tournament
                SimGame.TournamentNumber = ScheduleList(intDay4Sim).Item(isOK).TournamentNumber
                SimGame.TournamentRegion = ScheduleList(intDay4Sim).Item(isOK).Region
                ' GameType is fixed before Initialize. Any GameDate up to 302 (302 - 196 = 106)
                ' gives type 4 whatever the tournament. Only later dates look at TournamentNumber:
                ' 90 gives 5, the NCAA, WNIT and NIT entries of TournamentTypes give 61, 62 and
                ' 63, and anything else falls back to 4. For example, GameDate 290 gives 4 even
                ' for an NIT game.
                If League.GameDate - 196 <= 106 Then 'make a date contant once we know the game start date
                    SimGame.GameType = 4
                ElseIf ScheduleList(intDay4Sim).Item(isOK).TournamentNumber = 90 Then
                    SimGame.GameType = 5 'CCCAA
                ElseIf ScheduleList(intDay4Sim).Item(isOK).TournamentNumber = TournamentTypes.NCAA Then
                    SimGame.GameType = 61 'Naia Mens
                ElseIf ScheduleList(intDay4Sim).Item(isOK).TournamentNumber = TournamentTypes.WNIT Then
                    SimGame.GameType = 62 'Naia Mens
                ElseIf ScheduleList(intDay4Sim).Item(isOK).TournamentNumber = TournamentTypes.NIT Then
                    SimGame.GameType = 63 'Naia Mens
                Else
                    SimGame.GameType = 4
                End If
                SimGame.Initialize()

                ' Waits, calling PSDoevents, until g_iProgress turns nonzero. Nothing in this
                ' method sets it, so the engine run must change it or the loop does not end.
                Do While g_iProgress = 0
                    'doing nothing just waiting
                    PSDoevents()
                Loop
                ' Everything drawn below is read only after this wait: g_AwayScore, g_HomeScore,
                ' g_TopPlayers, g_TopLines and the schedule item's high-stat fields. These must be
                ' filled by the time g_iProgress changes.
                SimGame = Nothing

                ' PrimeColor is an OLE color value. FromOle followed by ToHtml turns it into a CSS
                ' color string, used for both the panel backgrounds and the gradients.
                strAwayBG = ColorTranslator.ToHtml(ColorTranslator.FromOle(TeamList.Item(ScheduleList(intDay4Sim).Item(isOK).Visitor).PrimeColor))
                strHomeBG = ColorTranslator.ToHtml(ColorTranslator.FromOle(TeamList.Item(ScheduleList(intDay4Sim).Item(isOK).Home).PrimeColor))

                strout = ""
                ' The scoreboard is one row of columns, 1508px wide in all: a 1px spacer, the
                ' visitor logo (320px, darker at the left edge), the visitor panel (400px), the
                ' home panel (400px), the home logo (320px, darker at the right edge) and a 67px
                ' spacer. Each panel shows the name, a divider, the score and the win-loss record.
                strout = "<div class='column' style='width:1px'>"
                strout = strout & "</div>"
                strout = strout & "<div class='column' style='width:320px; background-color:" & strAwayBG & "; background-image: linear-gradient(to right, rgba(0,0,0,0.5), " & strAwayBG & ");'>"
                strout = strout & "<img src=disk://graphics/logos/" & TeamList.Item(ScheduleList(intDay4Sim).Item(isOK).Visitor).GetLogoPath & " height='300px' width='300px'>"
                strout = strout & "</div>"

                strout = strout & "<div class='column' style='width:400px; background-color:" & strAwayBG & "; padding-left:0'>"
                'if top 25 - show rank
                If TeamList.Item(ScheduleList(intDay4Sim).Item(isOK).Visitor).Rank > 0 Then
                    ' A Rank above 0 puts "#" and the rank in front of the upper-cased school
                    ' name, so a team ranked 7 shows as "#7 " followed by its name.
                    strAwayTeam = "#" & TeamList.Item(ScheduleList(intDay4Sim).Item(isOK).Visitor).Rank & " " & UCase(TeamList.Item(ScheduleList(intDay4Sim).Item(isOK).Visitor).GetSchoolName())
                Else
                    strAwayTeam = UCase(TeamList.Item(ScheduleList(intDay4Sim).Item(isOK).Visitor).GetSchoolName())
                End If
                ' The length test includes the rank prefix. Names of 22 characters or more get
                ' 22px type instead of 26px, so "#12 " plus an 18-character name (22 in all) is
                ' drawn smaller than the same name unranked.
                If strAwayTeam.Length >= 22 Then
                    strout = strout & "<label style='font-family:League Spartan; font-size:22px; color:white'><center>" & strAwayTeam & "</center></label>"
                Else
                    strout = strout & "<label style='font-family:League Spartan; font-size:26px; color:white'><center>" & strAwayTeam & "</center></label>"
                End If

                strout = strout & "<center><img src='exe://dayschedule/divider.png' style='padding-left:0'></center>"
                strout = strout & "<label style='font-family:League Spartan; font-size:160px; color:white'><center>" & g_AwayScore & "</center></label>"
                strout = strout & "<label style='font-family:League Spartan; font-size:20px; color:white'><center>(" & TeamList.Item(ScheduleList(intDay4Sim).Item(isOK).Visitor).Wins & "-" & TeamList.Item(ScheduleList(intDay4Sim).Item(isOK).Visitor).Losses & ")</center>"
                strout = strout & "</div>"

                strout = strout & "<div class='column' style='width:400px; background-color:" & strHomeBG & "; padding-left:0'>"
                'if top 25 - show rank
                If TeamList.Item(ScheduleList(intDay4Sim).Item(isOK).Home).Rank > 0 Then
                    strHomeTeam = "#" & TeamList.Item(ScheduleList(intDay4Sim).Item(isOK).Home).Rank & " " & UCase(TeamList.Item(ScheduleList(intDay4Sim).Item(isOK).Home).GetSchoolName())
                Else
                    strHomeTeam = UCase(TeamList.Item(ScheduleList(intDay4Sim).Item(isOK).Home).GetSchoolName())
                End If

                ' Same 22-character rule as the visitor name, applied to the home name including
                ' its rank prefix.
                If strHomeTeam.Length >= 22 Then
                    strout = strout & "<label style='font-family:League Spartan; font-size:22px; color:white'><center>" & strHomeTeam & "</center></label>"
                Else
                    strout = strout & "<label style='font-family:League Spartan; font-size:26px; color:white'><center>" & strHomeTeam & "</center></label>"
                End If

                strout = strout & "<center><img src='exe://dayschedule/divider.png' style='padding-left:0'></center>"
                strout = strout & "<label style='font-family:League Spartan; font-size:160px; color:white'><center>" & g_HomeScore & "</center></label>"
                strout = strout & "<label style='font-family:League Spartan; font-size:20px; color:white'><center>(" & TeamList.Item(ScheduleList(intDay4Sim).Item(isOK).Home).Wins & "-" & TeamList.Item(ScheduleList(intDay4Sim).Item(isOK).Home).Losses & ")</center>"
                strout = strout & "</div>"

                strout = strout & "<div class='column' style='width:320px; background-color: " & strHomeBG & "; background-image: linear-gradient(to right, " & strHomeBG & ", rgba(0,0,0,0.5));'>"
                strout = strout & "<img src = disk://graphics/logos/" & TeamList.Item(ScheduleList(intDay4Sim).Item(isOK).Home).GetLogoPath & " height='300px' width='300px'>"
                strout = strout & "</div>"

                strout = strout & "<div class='column' style='width:67px'>"
                strout = strout & "</div>"

                webui.html("#simarea", strout & "", False)

                'now get the individual player leader boxes
                strout = ""
                ' The three leader rows pair g_TopPlayers and g_TopLines by index: 1 with 4 in
                ' #simleader, 2 with 5 in #simleader2, and 3 with 6 in #simleader3. Entries 1 to 3
                ' are drawn with the visitor color and visitor jersey, and entries 4 to 6 with the
                ' home ones.
                strout = "<div class='column' style='width:1px'>"
                strout = strout & "</div>"
                strout = strout & "<div class='column' style='width:720px'>"
                strout = strout & "<div class='ui two column celled grid' style='box-shadow:none; background-image:url(app://html/images/dayschedule/boxbg.png)'>"
                strout = strout & "<div class='ui column' style='padding-left:0px; padding-right:0px; padding-top:0px; padding-bottom:0px; width:135px'>"

                ' Each box holds two images inside .parent: the player photo in .imgPhoto and a
                ' jersey image in .imgJersey, both capped at 130 by 95 pixels.
                strout = strout & "<div class='image' style='max-width:130px; max-height:95px;'>"
                strout = strout & "<div class='parent'>"

                strout = strout & "<div class='imgPhoto'>"
                strout = strout & "<image src='disk://graphics/players/" & PlayerList.Item(g_TopPlayers(1)).GetPhoto & "' style='max-width:130px; max-height:95px;'>"
                strout = strout & "</div>"
                strout = strout & "<div class='imgJersey'>"
                ' The jersey layer is filled only for photos under "fac/" or the photo
                ' "default.png", using the team's logo path under the jerseys folder. For any
                ' other photo strImage is Nothing, which concatenates as an empty string and
                ' leaves src empty. GetPhoto must return at least four characters, since Or
                ' evaluates both sides and Substring(0, 4) always runs.
                If PlayerList.Item(g_TopPlayers(1)).GetPhoto.Substring(0, 4) = "fac/" Or PlayerList.Item(g_TopPlayers(1)).GetPhoto = "default.png" Then
                    strImage = "disk://graphics/players/jerseys/" & TeamList.Item(ScheduleList(intDay4Sim).Item(isOK).Visitor).GetLogoPath
                Else
                    strImage = Nothing
                End If

                strout = strout & "<image src='" & strImage & "' style='max-width:130px; max-height:95px;'>"
                strout = strout & "</div>"

                strout = strout & "</div>"

                strout = strout & "</div>"
                strout = strout & "</div>"

                strout = strout & "<div class='ui column' style='width:554px; box-shadow:none'>"
                strout = strout & "<label style='font-family:League Spartan; font-size:32px; color:#F3F4F4'>" & UCase(PlayerList.Item(g_TopPlayers(1)).GetFirstName & " " & PlayerList.Item(g_TopPlayers(1)).GetLastName) & "</label><br />"
                ' The stat line sits on a bar in the visitor's color, matching that side of the
                ' scoreboard above.
                strout = strout & "<div style='background-color:" & strAwayBG & "; width:100%; height:26px'><label style='font-size:20px; color:white'><b>" & g_TopLines(1) & "</b></label></div>"
                strout = strout & "</div>"

                strout = strout & "</div>"
                strout = strout & "</div>"
                strout = strout & "<div class='column' style='width:720px'>"
                strout = strout & "<div class='ui two column celled grid' style='box-shadow:none; background-image:url(app://html/images/dayschedule/boxbg.png)'>"
                strout = strout & "<div class='ui column' style='padding-left:0px; padding-right:0px; padding-top:0px; padding-bottom:0px; width:135px'>"

                strout = strout & "<div class='image' style='max-width:130px; max-height:95px;'>"
                strout = strout & "<div class='parent'>"

                strout = strout & "<div class='imgPhoto'>"
                strout = strout & "<image src='disk://graphics/players/" & PlayerList.Item(g_TopPlayers(4)).GetPhoto & "' style='max-width:130px; max-height:95px;'>"
                strout = strout & "</div>"
                strout = strout & "<div class='imgJersey'>"
                ' Same jersey rule as the first box, but with the home team's logo path because
                ' this is entry 4.
                If PlayerList.Item(g_TopPlayers(4)).GetPhoto.Substring(0, 4) = "fac/" Or PlayerList.Item(g_TopPlayers(4)).GetPhoto = "default.png" Then
                    strImage = "disk://graphics/players/jerseys/" & TeamList.Item(ScheduleList(intDay4Sim).Item(isOK).Home).GetLogoPath
                Else
                    strImage = Nothing
                End If

                strout = strout & "<image src='" & strImage & "' style='max-width:130px; max-height:95px;'>"
                strout = strout & "</div>"

                strout = strout & "</div>"

                strout = strout & "</div>"
                strout = strout & "</div>"

                strout = strout & "<div class='ui column' style='width:554px; box-shadow:none'>"
                strout = strout & "<label style='font-family:League Spartan; font-size:32px; color:#F3F4F4'>" & UCase(PlayerList.Item(g_TopPlayers(4)).GetFirstName & " " & PlayerList.Item(g_TopPlayers(4)).GetLastName) & "</label><br />"
                strout = strout & "<div style='background-color:" & strHomeBG & "; width:100%; height:26px'><label style='font-size:20px; color:white'><b>" & g_TopLines(4) & "</b></label></div>"
                strout = strout & "</div>"

                strout = strout & "</div>"
                strout = strout & "</div>"

                strout = strout & "<div class='column' style='width:67px'>"
                strout = strout & "</div>"

                webui.html("#simleader", strout & "", False)

                strout = ""
                ' Second row: visitor entry 2 beside home entry 5, with the same box layout and
                ' jersey rule as the first row.
                strout = "<div class='column' style='width:1px'>"
                strout = strout & "</div>"
                strout = strout & "<div class='column' style='width:720px'>"
                strout = strout & "<div class='ui two column celled grid' style='box-shadow:none; background-image:url(app://html/images/dayschedule/boxbg.png)'>"
                strout = strout & "<div class='ui column' style='padding-left:0px; padding-right:0px; padding-top:0px; padding-bottom:0px; width:135px'>"

                strout = strout & "<div class='image' style='max-width:130px; max-height:95px;'>"
                strout = strout & "<div class='parent'>"
                strout = strout & "<div class='imgPhoto'>"
                strout = strout & "<image src='disk://graphics/players/" & PlayerList.Item(g_TopPlayers(2)).GetPhoto & "' style='max-width:130px; max-height:95px;'>"
                strout = strout & "</div>"
                strout = strout & "<div class='imgJersey'>"
                If PlayerList.Item(g_TopPlayers(2)).GetPhoto.Substring(0, 4) = "fac/" Or PlayerList.Item(g_TopPlayers(2)).GetPhoto = "default.png" Then
                    strImage = "disk://graphics/players/jerseys/" & TeamList.Item(ScheduleList(intDay4Sim).Item(isOK).Visitor).GetLogoPath
                Else
                    strImage = Nothing
                End If

                strout = strout & "<image src='" & strImage & "' style='max-width:130px; max-height:95px;'>"
                strout = strout & "</div>"

                strout = strout & "</div>"

                strout = strout & "</div>"
                strout = strout & "</div>"

                strout = strout & "<div class='ui column' style='width:554px; box-shadow:none'>"
                strout = strout & "<label style='font-family:League Spartan; font-size:32px; color:#F3F4F4'>" & UCase(PlayerList.Item(g_TopPlayers(2)).GetFirstName & " " & PlayerList.Item(g_TopPlayers(2)).GetLastName) & "</label><br />"
                strout = strout & "<div style='background-color:" & strAwayBG & "; width:100%; height:26px'><label style='font-size:20px; color:white'><b>" & g_TopLines(2) & "</b></label></div>"
                strout = strout & "</div>"

                strout = strout & "</div>"
                strout = strout & "</div>"
                strout = strout & "<div class='column' style='width:720px'>"
                strout = strout & "<div class='ui two column celled grid' style='box-shadow:none; background-image:url(app://html/images/dayschedule/boxbg.png)'>"
                strout = strout & "<div class='ui column' style='padding-left:0px; padding-right:0px; padding-top:0px; padding-bottom:0px; width:135px'>"

                strout = strout & "<div class='image' style='max-width:130px; max-height:95px;'>"
                strout = strout & "<div class='parent'>"
                strout = strout & "<div class='imgPhoto'>"
                strout = strout & "<image src='disk://graphics/players/" & PlayerList.Item(g_TopPlayers(5)).GetPhoto & "' style='max-width:130px; max-height:95px;'>"
                strout = strout & "</div>"
                strout = strout & "<div class='imgJersey'>"
                If PlayerList.Item(g_TopPlayers(5)).GetPhoto.Substring(0, 4) = "fac/" Or PlayerList.Item(g_TopPlayers(5)).GetPhoto = "default.png" Then
                    strImage = "disk://graphics/players/jerseys/" & TeamList.Item(ScheduleList(intDay4Sim).Item(isOK).Home).GetLogoPath
                Else
                    strImage = Nothing
                End If

                strout = strout & "<image src='" & strImage & "' style='max-width:130px; max-height:95px;'>"
                strout = strout & "</div>"

                strout = strout & "</div>"

                strout = strout & "</div>"
                strout = strout & "</div>"

                strout = strout & "<div class='ui column' style='width:554px; box-shadow:none'>"
                strout = strout & "<label style='font-family:League Spartan; font-size:32px; color:#F3F4F4'>" & UCase(PlayerList.Item(g_TopPlayers(5)).GetFirstName & " " & PlayerList.Item(g_TopPlayers(5)).GetLastName) & "</label><br />"
                strout = strout & "<div style='background-color:" & strHomeBG & "; width:100%; height:26px'><label style='font-size:20px; color:white'><b>" & g_TopLines(5) & "</b></label></div>"
                strout = strout & "</div>"

                strout = strout & "</div>"
                strout = strout & "</div>"

                strout = strout & "<div class='column' style='width:67px'>"
                strout = strout & "</div>"

                webui.html("#simleader2", strout & "", False)

                strout = ""
                ' Third row: visitor entry 3 beside home entry 6, written to #simleader3.
                strout = "<div class='column' style='width:1px'>"
                strout = strout & "</div>"
                strout = strout & "<div class='column' style='width:720px'>"
                strout = strout & "<div class='ui two column celled grid' style='box-shadow:none; background-image:url(app://html/images/dayschedule/boxbg.png)'>"
                strout = strout & "<div class='ui column' style='padding-left:0px; padding-right:0px; padding-top:0px; padding-bottom:0px; width:135px'>"

                strout = strout & "<div class='image' style='max-width:130px; max-height:95px;'>"
                strout = strout & "<div class='parent'>"
                strout = strout & "<div class='imgPhoto'>"
                strout = strout & "<image src='disk://graphics/players/" & PlayerList.Item(g_TopPlayers(3)).GetPhoto & "' style='max-width:130px; max-height:95px;'>"
                strout = strout & "</div>"
                strout = strout & "<div class='imgJersey'>"
                If PlayerList.Item(g_TopPlayers(3)).GetPhoto.Substring(0, 4) = "fac/" Or PlayerList.Item(g_TopPlayers(3)).GetPhoto = "default.png" Then
                    strImage = "disk://graphics/players/jerseys/" & TeamList.Item(ScheduleList(intDay4Sim).Item(isOK).Visitor).GetLogoPath
                Else
                    strImage = Nothing
                End If

                strout = strout & "<image src='" & strImage & "' style='max-width:130px; max-height:95px;'>"
                strout = strout & "</div>"

                strout = strout & "</div>"

                strout = strout & "</div>"
                strout = strout & "</div>"

                strout = strout & "<div class='ui column' style='width:554px; box-shadow:none'>"
                strout = strout & "<label style='font-family:League Spartan; font-size:32px; color:#F3F4F4'>" & UCase(PlayerList.Item(g_TopPlayers(3)).GetFirstName & " " & PlayerList.Item(g_TopPlayers(3)).GetLastName) & "</label><br />"
                strout = strout & "<div style='background-color:" & strAwayBG & "; width:100%; height:26px'><label style='font-size:20px; color:white'><b>" & g_TopLines(3) & "</b></label></div>"
                strout = strout & "</div>"

                strout = strout & "</div>"
                strout = strout & "</div>"
                strout = strout & "<div class='column' style='width:720px'>"
                strout = strout & "<div class='ui two column celled grid' style='box-shadow:none; background-image:url(app://html/images/dayschedule/boxbg.png)'>"
                strout = strout & "<div class='ui column' style='padding-left:0px; padding-right:0px; padding-top:0px; padding-bottom:0px; width:135px'>"

                strout = strout & "<div class='image' style='max-width:130px; max-height:95px;'>"
                strout = strout & "<div class='parent'>"
                strout = strout & "<div class='imgPhoto'>"
                strout = strout & "<image src='disk://graphics/players/" & PlayerList.Item(g_TopPlayers(6)).GetPhoto & "' style='max-width:130px; max-height:95px;'>"
                strout = strout & "</div>"
                strout = strout & "<div class='imgJersey'>"
                If PlayerList.Item(g_TopPlayers(6)).GetPhoto.Substring(0, 4) = "fac/" Or PlayerList.Item(g_TopPlayers(6)).GetPhoto = "default.png" Then
                    strImage = "disk://graphics/players/jerseys/" & TeamList.Item(ScheduleList(intDay4Sim).Item(isOK).Home).GetLogoPath
                Else
                    strImage = Nothing
                End If

                strout = strout & "<image src='" & strImage & "' style='max-width:130px; max-height:95px;'>"
                strout = strout & "</div>"

                strout = strout & "</div>"

                strout = strout & "</div>"
                strout = strout & "</div>"

                strout = strout & "<div class='ui column' style='width:554px; box-shadow:none'>"
                strout = strout & "<label style='font-family:League Spartan; font-size:32px; color:#F3F4F4'>" & UCase(PlayerList.Item(g_TopPlayers(6)).GetFirstName & " " & PlayerList.Item(g_TopPlayers(6)).GetLastName) & "</label><br />"
                strout = strout & "<div style='background-color:" & strHomeBG & "; width:100%; height:26px'><label style='font-size:20px; color:white'><b>" & g_TopLines(6) & "</b></label></div>"
                strout = strout & "</div>"

                strout = strout & "</div>"
                strout = strout & "</div>"

                strout = strout & "<div class='column' style='width:67px'>"
                strout = strout & "</div>"

                webui.html("#simleader3", strout & "", False)

                Dim strMsg As String

                ' Result toasts are skipped in MP leagues. Home ownership is tested first, so when
                ' both teams are human-owned only the home side's toast is shown.
                If Not League.IsMPLeague Then

                    thissch = ScheduleList(intDay4Sim).Item(isOK)
                    Dim sLeaderLine As String

                    ' A tie counts as a loss for a human home team, since a win needs HomeScore
                    ' strictly greater. For example, a 78-70 home win gives "78-70 WIN vs. " plus
                    ' the visitor's name and "[Record : 12 -4, 5 -2]", built from the home team's
                    ' overall and conference wins and losses.
                    If TeamList.Item(thissch.Home).HumanOwned Then
                        If thissch.HomeScore > thissch.VisitorScore Then
                            'the game was won
                            strMsg = thissch.HomeScore & "-" & thissch.VisitorScore & " WIN vs. " & TeamList.Item(thissch.Visitor).GetSchoolName & " [Record : " & TeamList.Item(thissch.Home).Wins & " -" & TeamList.Item(thissch.Home).Losses & ", " & TeamList.Item(thissch.Home).ConfWins & " -" & TeamList.Item(thissch.Home).ConfLosses & "]"
                            ' The leader line gives the last names and totals of the home team's
                            ' top scorer, assist leader and rebound leader, separated by
                            ' non-breaking spaces. Both strings are escaped the same way as the
                            ' roster message before going into the toast call.
                            sLeaderLine = PlayerList.Item(thissch.HomeHighPointsPlayer).GetLastName() & " " & thissch.HomeHighPoints & " pts &nbsp;&nbsp;-&nbsp;&nbsp; " & PlayerList.Item(thissch.HomeHighAssistsPlayer).GetLastName() & " " & thissch.HomeHighAssists & " ast &nbsp;&nbsp;-&nbsp;&nbsp; " & PlayerList.Item(thissch.HomeHighReboundsPlayer).GetLastName() & " " & thissch.HomeHighRebounds & " reb"
                            g_webUI.executeJavaScript("gamewonToast('" & strMsg.Replace("\", "\\").Replace("'", "\'") & "', '" & sLeaderLine.Replace("\", "\\").Replace("'", "\'") & "')")
                        Else
                            'we lost
                            strMsg = thissch.HomeScore & "-" & thissch.VisitorScore & " LOSS vs. " & TeamList.Item(thissch.Visitor).GetSchoolName & " [Record : " & TeamList.Item(thissch.Home).Wins & " -" & TeamList.Item(thissch.Home).Losses & ", " & TeamList.Item(thissch.Home).ConfWins & " -" & TeamList.Item(thissch.Home).ConfLosses & "]"
                            sLeaderLine = PlayerList.Item(thissch.HomeHighPointsPlayer).GetLastName() & " " & thissch.HomeHighPoints & " pts &nbsp;&nbsp;-&nbsp;&nbsp; " & PlayerList.Item(thissch.HomeHighAssistsPlayer).GetLastName() & " " & thissch.HomeHighAssists & " ast &nbsp;&nbsp;-&nbsp;&nbsp; " & PlayerList.Item(thissch.HomeHighReboundsPlayer).GetLastName() & " " & thissch.HomeHighRebounds & " reb"
                            g_webUI.executeJavaScript("gamelostToast('" & strMsg.Replace("\", "\\").Replace("'", "\'") & "', '" & sLeaderLine.Replace("\", "\\").Replace("'", "\'") & "')")
                        End If

                    ElseIf TeamList.Item(thissch.Visitor).HumanOwned Then
                        ' For a human visitor, the score is written visitor-first with "@" and the
                        ' home school. Only HomeScore greater than VisitorScore counts as a loss
                        ' here, so a tie is reported as a visitor win.
                        If thissch.HomeScore > thissch.VisitorScore Then
                            'the game was lost - homewon
                            strMsg = thissch.VisitorScore & "-" & thissch.HomeScore & " LOSS @ " & TeamList.Item(thissch.Home).GetSchoolName & " [Record : " & TeamList.Item(thissch.Visitor).Wins & " -" & TeamList.Item(thissch.Visitor).Losses & ", " & TeamList.Item(thissch.Visitor).ConfWins & " -" & TeamList.Item(thissch.Visitor).ConfLosses & "]"
                            sLeaderLine = PlayerList.Item(thissch.VisitorHighPointsPlayer).GetLastName() & " " & thissch.VisitorHighPoints & " pts &nbsp;&nbsp;-&nbsp;&nbsp; " & PlayerList.Item(thissch.VisitorHighAssistsPlayer).GetLastName() & " " & thissch.VisitorHighAssists & " ast &nbsp;&nbsp;-&nbsp;&nbsp; " & PlayerList.Item(thissch.VisitorHighReboundsPlayer).GetLastName() & " " & thissch.VisitorHighRebounds & " reb"
                            g_webUI.executeJavaScript("gamelostToast('" & strMsg.Replace("\", "\\").Replace("'", "\'") & "', '" & sLeaderLine.Replace("\", "\\").Replace("'", "\'") & "')")

                        Else
                            'we won
                            strMsg = thissch.VisitorScore & "-" & thissch.HomeScore & " WIN @ " & TeamList.Item(thissch.Home).GetSchoolName & " [Record : " & TeamList.Item(thissch.Visitor).Wins & " -" & TeamList.Item(thissch.Visitor).Losses & ", " & TeamList.Item(thissch.Visitor).ConfWins & " -" & TeamList.Item(thissch.Visitor).ConfLosses & "]"
                            sLeaderLine = PlayerList.Item(thissch.VisitorHighPointsPlayer).GetLastName() & " " & thissch.VisitorHighPoints & " pts &nbsp;&nbsp;-&nbsp;&nbsp; " & PlayerList.Item(thissch.VisitorHighAssistsPlayer).GetLastName() & " " & thissch.VisitorHighAssists & " ast &nbsp;&nbsp;-&nbsp;&nbsp; " & PlayerList.Item(thissch.VisitorHighReboundsPlayer).GetLastName() & " " & thissch.VisitorHighRebounds & " reb"
                            g_webUI.executeJavaScript("gamewonToast('" & strMsg.Replace("\", "\\").Replace("'", "\'") & "', '" & sLeaderLine.Replace("\", "\\").Replace("'", "\'") & "')")
                        End If
                    End If

                    thissch = Nothing
                End If
                ' SimProceed is cleared, then each SimStyle branch below sets it back to True, in
                ' some cases after a MessagePumpSet pause, before the wait loop checks it.
                SimProceed = False

                ' Style 2 pauses after every game. Style 3 pauses with 4000 only when a
                ' human-owned team played. Style 4 pauses with 2500 only for an important game.
                ' Any other style never pauses.
                If League.SimStyle = 2 Then
                    Call MessagePumpSet(2500)
                    SimProceed = True    'sleep two and a half seconds per game - about right
                ElseIf League.SimStyle = 3 Then
                    If TeamList.Item(ScheduleList(intDay4Sim).Item(isOK).Home).HumanOwned Or TeamList.Item(ScheduleList(intDay4Sim).Item(isOK).Visitor).HumanOwned Then
                        'we have a user game in here, found one, everything should behave and be shiny
                        Call MessagePumpSet(4000)
                        SimProceed = True

                    Else
                        SimProceed = True

                    End If

                ElseIf League.SimStyle = 4 Then
                    ' A game is important when either team is human-owned or ranked. It is also
                    ' important when a coach is loaded whose TeamID is above 0 and either team
                    ' shares that team's ConferenceID. The UserLoaded and TeamID checks keep the
                    ' lookups away from entry 0.
                    Dim bIsAnImportantGame As Boolean
                    bIsAnImportantGame = False
                    If TeamList.Item(ScheduleList(intDay4Sim).Item(isOK).Home).HumanOwned Or TeamList.Item(ScheduleList(intDay4Sim).Item(isOK).Visitor).HumanOwned Then
                        'we have a user game in here, found one, everything should behave and be shiny
                        bIsAnImportantGame = True
                    Else
                        If TeamList.Item(ScheduleList(intDay4Sim).Item(isOK).Home).Rank > 0 Or TeamList.Item(ScheduleList(intDay4Sim).Item(isOK).Visitor).Rank > 0 Then
                            bIsAnImportantGame = True
                        Else
                            If UserLoaded > 0 Then
                                If CoachList.Item(UserLoaded).TeamID > 0 Then
                                    If TeamList.Item(ScheduleList(intDay4Sim).Item(isOK).Home).ConferenceID = TeamList.Item(CoachList.Item(UserLoaded).TeamID).ConferenceID Or TeamList.Item(ScheduleList(intDay4Sim).Item(isOK).Visitor).ConferenceID = TeamList.Item(CoachList.Item(UserLoaded).TeamID).ConferenceID Then
                                        bIsAnImportantGame = True
                                    End If
                                End If
                            End If
                        End If
                    End If

                    If bIsAnImportantGame Then
                        Call MessagePumpSet(2500)
                        SimProceed = True    'sleep two and a half seconds per game - about right
                    Else
                        SimProceed = True
                    End If
                Else    'not watching any games, full sim speed
                    SimProceed = True
                End If

                While SimProceed = False
                    PSDoevents()
                End While

            ElseIf isOK = -1 And gameitem = ScheduleList(intDay4Sim).Count Then
                'we are not able to sim games in the database
                DaysToSim = 0
                ' Reached only after a roster failure has moved gameitem to Count. DaysToSim is
                ' cleared and vbSetupDay is called on the page.
                webui.executeJavaScript("vbSetupDay()")
            End If
            gameitem += 1
        End While

        'quick loop to see if there is a user game today
        nums = ScheduleList(intDay4Sim).Count()
        ' The second pass looks only at games flagged PlayWatch with VisitorScore 0. It stops at
        ' the first such game, since gameitem is moved to Count whether or not that game's rosters
        ' are valid. It never sims the game; a valid one only sets bArePlayingGame.
        gameitem = 1
        While gameitem <= nums
            If ScheduleList(intDay4Sim).Item(gameitem).PlayWatch And ScheduleList(intDay4Sim).Item(gameitem).VisitorScore = 0 Then

                If CheckForValidRosters(gameitem) Then
                    isOK = gameitem
                    bArePlayingGame = True
                Else
                    isOK = -1
                    ' sMessage is shown with whatever text it holds here, escaped for a
                    ' single-quoted JavaScript string as in the first pass.
                    g_webUI.executeJavaScript("_e.include.msgboxToast('" & sMessage.Replace("\", "\\").Replace("'", "\'") & "')")
                    Call MessagePumpSet(2000)
                    bKillSim = True
                End If
                gameitem = ScheduleList(intDay4Sim).Count
            Else
                ' isOK is set to -2 for each non-watched item, so a -1 left from the first pass
                ' cannot trigger the stop below.
                isOK = -2
            End If
            ' Only a watched game with invalid rosters reaches this point with isOK at -1, because
            ' that branch also moves gameitem to Count.
            If isOK = -1 And gameitem = ScheduleList(intDay4Sim).Count Then
                ''we are not able to sim games in the database
                DaysToSim = 0
                webui.executeJavaScript("vbSetupDay()")
            End If
            gameitem += 1
        End While

        ' With no valid watched game on the day, it finishes through CheckEndSimDay, followed by
        ' CheckForNextGames when a coach is loaded. With one, bKillSim is set and neither call is
        ' made.
        If Not bArePlayingGame Then
            Call CheckEndSimDay()

            If UserLoaded > 0 Then
                Call CheckForNextGames()
            End If

            Exit Sub
        Else
            bKillSim = True
            Exit Sub
        End If

    End Sub


End Class
