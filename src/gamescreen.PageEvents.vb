' Builds the whole game screen once the page has loaded. From the two selected teams it renders
' the visitor and home side panels, score areas, team-stat boxes and headers. It then picks a
' court image, writes the opening play-by-play text, and places five jersey markers per team plus
' a ball and a referee on the court. All of this is driven by shared state in ModGlobals (team,
' jersey and tournament choices, plus the league, team, player and conference lists), and each
' block of HTML is built as a string and pushed into a page element with webui.html. The marker
' coordinates written into the markup are also stored in the Location arrays, after which the
' halftime timer, the game options and the game-log arrays are reset and InitializeGame runs last.
Imports ElectricUI
Partial Public Class gamescreen
    Inherits BasePageHandler
    Implements ICustomPageBackground



    ''' <summary>
    ''' Runs after the page's HTML has loaded, so the element ids it fills (#visitorside, #court,
    ''' #pbptxt and the rest) already exist. The query-string parameters are not read. The visitor
    ''' is rendered first and then the home team, whose record stays in curTeam for the court choice
    ''' further down.
    ''' </summary>
    Public Overrides Sub OnLoadEnd(webui As WebUI, queryStringParams As System.Collections.Specialized.NameValueCollection)


        Dim j As Integer
        Dim sb As String
        Dim sScoreboard As String
        Dim jerseycolor As String
        Dim numbercolor As String
        Dim homenumbercolor As String
        Dim HomeJerseyPath As String
        Dim VisitorJerseyPath As String
        Dim visitorcolor As Color
        Dim homecolor As Color
        ' Declared 0 to 5, but only indexes 1 through 5 are filled. These match depth-chart slots
        ' 1 to 5 and the marker ids numbered 1 to 5.
        Dim HomeJerseyNumber(5) As Integer
        Dim AwayJerseyNumber(5) As Integer
        Dim players As New List(Of Dictionary(Of String, Object))
        Dim TournConfPath As String

        webui.setCenterWindowRegion(" ")

        ' Cleared first so the play-by-play text for this game never carries over text from an
        ' earlier load.
        sGamePBP = ""

        Dim curTeam As clsTeam
        ' AwayTeamTemp is the key into TeamList. PrimeColor and the number colors are OLE color
        ' integers: each is converted to an HTML color string for solid fills, and to a Color so
        ' its R, G and B parts can be written into rgba().
        curTeam = ModGlobals.TeamList.Item(ModGlobals.AwayTeamTemp)
        jerseycolor = ColorTranslator.ToHtml(ColorTranslator.FromOle(curTeam.PrimeColor))
        visitorcolor = ColorTranslator.FromOle(curTeam.PrimeColor)

        ' The jersey choice sets both the image and its matching number color. 0 uses the team's
        ' home set, 1 its away set and 2 its alternate set, so the visitor can still wear its home
        ' jersey.
        If ModGlobals.AwayJerseyTemp = 0 Then
            VisitorJerseyPath = "disk://graphics/jerseys/" & curTeam.GetHomeJerseyPath
            numbercolor = ColorTranslator.ToHtml(ColorTranslator.FromOle(curTeam.NumberColorHome))
        ElseIf ModGlobals.AwayJerseyTemp = 1 Then
            VisitorJerseyPath = "disk://graphics/jerseys/" & curTeam.GetAwayJerseyPath
            numbercolor = ColorTranslator.ToHtml(ColorTranslator.FromOle(curTeam.NumberColorAway))
        ElseIf ModGlobals.AwayJerseyTemp = 2 Then
            VisitorJerseyPath = "disk://graphics/jerseys/" & curTeam.GetAlternateJerseyPath
            numbercolor = ColorTranslator.ToHtml(ColorTranslator.FromOle(curTeam.NumberColorAlternate))
        End If

        sScoreboard = ""
        ' The 0.5 alpha tints the full-height side panel with the team color at half strength. The
        ' team logo is laid over it at 0.2 opacity as a faint watermark.
        sScoreboard = sScoreboard & "<div style='background-color: rgba(" & visitorcolor.R & ", " & visitorcolor.G & ", " & visitorcolor.B & ", 0.5); width:451px; height:1080px'>"
        sScoreboard = sScoreboard & "<img style='position:fixed; left:0px; top:315px; width:450px; height:450px; opacity:0.2' src=disk://graphics/logos/" & curTeam.GetLogoPath & ">"
        sScoreboard = sScoreboard & "</div>"

        ' Each webui.html call takes a CSS id selector plus the full markup for that element; the
        ' appended empty string adds nothing to the markup.
        webui.html("#visitorside", sScoreboard & "")

        sScoreboard = ""
        sScoreboard = sScoreboard & "<div style='background-color:" & jerseycolor & "; width:411px; height:61px'>"
        ' A ranked team (Rank above 0) gets a superscript "#rank" before its abbreviation, and the
        ' label starts 12 px further left (459 instead of 471) to make room. An unranked team
        ' shows only its abbreviation.
        If curTeam.Rank > 0 Then
            sScoreboard = sScoreboard & "<label style='font-family:Oswald; font-size:50px; color:white; position:fixed; left:459px; top:640px; margin-top:-10px'><sup style='font-size:20px; position: relative; top:-.10px;'>#" & (curTeam.Rank) & "</sup>" & UCase(curTeam.GetTeamAbbrev) & "</label>"
        Else
            sScoreboard = sScoreboard & "<label style='font-family:Oswald; font-size:50px; color:white; position:fixed; left:471px; top:640px; margin-top:-10px'>" & UCase(curTeam.GetTeamAbbrev) & "</label>"
        End If
        ' The ids awayscore, awaytimeouts, awaybonus and awayfouls are what score updates must
        ' target, so they have to stay unique and unchanged. The texts written here (0, TO : 1/3,
        ' empty bonus, TF : 0) are only starting values.
        sScoreboard = sScoreboard & "<label style='font-family:Oswald; font-size:50px; color:white; position:fixed; left:756px; top:640px; margin-top:-10px' id='awayscore'>0</label>"

        sScoreboard = sScoreboard & "<label style='font-family:Oswald; font-size:20px; color:white; position:fixed; left:455px; top:705px; margin-top:-2px' id='awaytimeouts'>TO : 1/3</label>"

        sScoreboard = sScoreboard & "<label style='font-family:Oswald; font-size:20px; color:white; position:fixed; left:719px; top:705px; margin-top:-2px' id='awaybonus'></label>"
        sScoreboard = sScoreboard & "<label style='font-family:Oswald; font-size:20px; color:white; position:fixed; left:800px; top:705px; margin-top:-2px' id='awayfouls'>TF : 0</label>"
        sScoreboard = sScoreboard & "</div>"

        sScoreboard = sScoreboard & "<img style='position:fixed; left:575px; top:589px; width:150px; height:150px' src=disk://graphics/logos/" & curTeam.GetLogoPath & ">"

        webui.html("#visitorscorearea", sScoreboard & "")

        sScoreboard = ""
        ' Every visitor stat label id ends in 1, while the home box below uses the same names
        ' ending in 0. Any code updating team stats must therefore address the visitor as 1 and
        ' the home team as 0.
        sScoreboard = sScoreboard & "<div style='background-color: rgba(" & visitorcolor.R & ", " & visitorcolor.G & ", " & visitorcolor.B & ", 0.5); width:299px; height:260px'>"
        sScoreboard = sScoreboard & "<label style='font-size:18px; font-family:League Spartan; color:white; position:fixed; left:453px; top:823px'>&nbsp;&nbsp;<i class='chart bar icon'></i>TEAM STATS</label>"
        sScoreboard = sScoreboard & "<div style='position:fixed; left:518px; top:842px'>"
        sScoreboard = sScoreboard & "<label style='color:white' id='labassists1'>Assists : 0</label><br />"
        sScoreboard = sScoreboard & "<label style='color:white' id='laboffrebs1'>Off Rebounds : 0</label><br />"
        sScoreboard = sScoreboard & "<label style='color:white' id='labrebs1'>Total Rebounds : 0</label><br />"
        sScoreboard = sScoreboard & "<label style='color:white' id='labblocks1'>Blocks : 0</label><br />"
        sScoreboard = sScoreboard & "<label style='color:white' id='labsteals1'>Steals : 0</label><br />"
        sScoreboard = sScoreboard & "<label style='color:white' id='labturnovers1'>Turnovers : 0</label><br />"
        sScoreboard = sScoreboard & "<label style='color:white' id='labfg1'>Field Goals : 0</label><br />"
        sScoreboard = sScoreboard & "<label style='color:white' id='labfgpct1'>Field Goal Pct : 0</label><br />"
        sScoreboard = sScoreboard & "<label style='color:white' id='labft1'>Free Throws : 0</label><br />"
        sScoreboard = sScoreboard & "<label style='color:white' id='labftpct1'>Free Throw Pct : 0</label><br />"
        sScoreboard = sScoreboard & "<label style='color:white' id='lab3p1'>3 Pointers : 0</label><br />"
        sScoreboard = sScoreboard & "<label style='color:white' id='lab3ppct1'>3 Point Pct : 0</label><br />"
        sScoreboard = sScoreboard & "</div>"
        sScoreboard = sScoreboard & "</div>"

        webui.html("#visitorteamstats", sScoreboard & "")

        ' The header shows the school and mascot names joined by a space and uppercased as a
        ' whole.
        sScoreboard = "<label style='font-size:12px; font-family:League Spartan; color:white'>&nbsp;&nbsp;" & UCase(curTeam.GetSchoolName & " " & curTeam.GetMascotName) & "</label>"

        webui.html("#visitorheader", sScoreboard & "")

        ' Cleared so the same variable can be reloaded with the home team. From here on curTeam is
        ' the home team, and the court selection below depends on that.
        curTeam = Nothing


        curTeam = ModGlobals.TeamList.Item(ModGlobals.HomeTeamTemp)
        jerseycolor = ColorTranslator.ToHtml(ColorTranslator.FromOle(curTeam.PrimeColor))
        homecolor = ColorTranslator.FromOle(curTeam.PrimeColor)

        ' The same jersey-to-number-color pairing as for the visitor, stored separately in
        ' HomeJerseyPath and homenumbercolor so the two teams can wear different sets.
        If ModGlobals.HomeJerseyTemp = 0 Then
            HomeJerseyPath = "disk://graphics/jerseys/" & curTeam.GetHomeJerseyPath
            homenumbercolor = ColorTranslator.ToHtml(ColorTranslator.FromOle(curTeam.NumberColorHome))
        ElseIf ModGlobals.HomeJerseyTemp = 1 Then
            HomeJerseyPath = "disk://graphics/jerseys/" & curTeam.GetAwayJerseyPath
            homenumbercolor = ColorTranslator.ToHtml(ColorTranslator.FromOle(curTeam.NumberColorAway))
        ElseIf ModGlobals.HomeJerseyTemp = 2 Then
            HomeJerseyPath = "disk://graphics/jerseys/" & curTeam.GetAlternateJerseyPath
            homenumbercolor = ColorTranslator.ToHtml(ColorTranslator.FromOle(curTeam.NumberColorAlternate))
        End If

        ' Mirrors the visitor markup. The watermark moves to left 1470, and every score-area
        ' element shifts right by exactly 411 px (for example 459 to 870, 756 to 1167, 575 to 986
        ' for the logo).
        sScoreboard = ""
        sScoreboard = sScoreboard & "<div style='background-color: rgba(" & homecolor.R & ", " & homecolor.G & ", " & homecolor.B & ", 0.5); width:451px; height:1080px'>"
        sScoreboard = sScoreboard & "<img style='position:fixed; left:1470px; top:315px; width:450px; height:450px; opacity:0.2' src=disk://graphics/logos/" & curTeam.GetLogoPath & ">"
        sScoreboard = sScoreboard & "</div>"


        webui.html("#homeside", sScoreboard & "")

        sScoreboard = ""
        sScoreboard = sScoreboard & "<div style='background-color:" & jerseycolor & "; width:410px; height:61px'>"
        If curTeam.Rank > 0 Then
            sScoreboard = sScoreboard & "<label style='font-family:Oswald; font-size:50px; color:white; position:fixed; left:870px; top:640px; margin-top:-10px'><sup style='font-size:20px; position: relative; top:-.10px;'>#" & (curTeam.Rank) & "</sup>" & UCase(curTeam.GetTeamAbbrev) & "</label>"
        Else
            sScoreboard = sScoreboard & "<label style='font-family:Oswald; font-size:50px; color:white; position:fixed; left:882px; top:640px; margin-top:-10px'>" & UCase(curTeam.GetTeamAbbrev) & "</label>"
        End If
        ' The home ids mirror the away ones with a home prefix, and they start from the same
        ' values.
        sScoreboard = sScoreboard & "<label style='font-family:Oswald; font-size:50px; color:white; position:fixed; left:1167px; top:640px; margin-top:-10px' id='homescore'>0</label>"
        sScoreboard = sScoreboard & "<label style='font-family:Oswald; font-size:20px; color:white; position:fixed; left:866px; top:705px; margin-top:-2px' id='hometimeouts'>TO : 1/3</label>"
        sScoreboard = sScoreboard & "<label style='font-family:Oswald; font-size:20px; color:white; position:fixed; left:1130px; top:705px; margin-top:-2px' id='homebonus'></label>"
        sScoreboard = sScoreboard & "<label style='font-family:Oswald; font-size:20px; color:white; position:fixed; left:1210px; top:705px; margin-top:-2px' id='homefouls'>TF : 0</label>"
        sScoreboard = sScoreboard & "</div>"

        sScoreboard = sScoreboard & "<img style='position:fixed; left:986px; top:589px; width:150px; height:150px' src=disk://graphics/logos/" & curTeam.GetLogoPath & ">"

        webui.html("#homescorearea", sScoreboard & "")

        sScoreboard = ""
        ' The home stats box sits 720 px to the right of the visitor one (453 to 1173, 518 to
        ' 1238) and uses the 0-suffixed ids.
        sScoreboard = sScoreboard & "<div style='background-color: rgba(" & homecolor.R & ", " & homecolor.G & ", " & homecolor.B & ", 0.5); width:299px; height:260px'>"
        sScoreboard = sScoreboard & "<label style='font-size:18px; font-family:League Spartan; color:white; position:fixed; left:1173px; top:823px'>&nbsp;&nbsp;<i class='chart bar icon'></i>TEAM STATS</label>"
        sScoreboard = sScoreboard & "<div style='position:fixed; left:1238px; top:842px'>"
        sScoreboard = sScoreboard & "<label style='color:white' id='labassists0'>Assists : 0</label><br />"
        sScoreboard = sScoreboard & "<label style='color:white' id='laboffrebs0'>Off Rebounds : 0</label><br />"
        sScoreboard = sScoreboard & "<label style='color:white' id='labrebs0'>Total Rebounds : 0</label><br />"
        sScoreboard = sScoreboard & "<label style='color:white' id='labblocks0'>Blocks : 0</label><br />"
        sScoreboard = sScoreboard & "<label style='color:white' id='labsteals0'>Steals : 0</label><br />"
        sScoreboard = sScoreboard & "<label style='color:white' id='labturnovers0'>Turnovers : 0</label><br />"
        sScoreboard = sScoreboard & "<label style='color:white' id='labfg0'>Field Goals : 0</label><br />"
        sScoreboard = sScoreboard & "<label style='color:white' id='labfgpct0'>Field Goal Pct : 0</label><br />"
        sScoreboard = sScoreboard & "<label style='color:white' id='labft0'>Free Throws : 0</label><br />"
        sScoreboard = sScoreboard & "<label style='color:white' id='labftpct0'>Free Throw Pct : 0</label><br />"
        sScoreboard = sScoreboard & "<label style='color:white' id='lab3p0'>3 Pointers : 0</label><br />"
        sScoreboard = sScoreboard & "<label style='color:white' id='lab3ppct0'>3 Point Pct : 0</label><br />"
        sScoreboard = sScoreboard & "</div>"
        sScoreboard = sScoreboard & "</div>"

        webui.html("#hometeamstats", sScoreboard & "")

        sScoreboard = "<label style='font-size:12px; font-family:League Spartan; color:white'>&nbsp;&nbsp;" & UCase(curTeam.GetSchoolName & " " & curTeam.GetMascotName) & "</label>"

        webui.html("#homeheader", sScoreboard & "")

        'Figure out court to load
        If ModGlobals.TournamentTemp = False Then
            ' Outside tournaments, a GamePlayType of 100 always gets ddscb.jpg. Any other type
            ' uses the home team's own court if that file exists under League.GetCourtPath, and
            ' otherwise falls back to ddscb.jpg. The existence check joins the league court path
            ' to the same relative name the image URL uses.
            If ModGlobals.GamePlayType = 100 Then
                sb = "<img src=disk://graphics/courts/assn/ddscb.jpg>"
            Else
                If fileExists(ModGlobals.League.GetCourtPath & curTeam.GetCourtPath) = True Then
                    sb = "<img src=disk://graphics/courts/" & curTeam.GetCourtPath & ">"
                Else
                    sb = "<img src=disk://graphics/courts/assn/ddscb.jpg>"
                End If
            End If

        Else
            ' Tournament numbers are tested in this order. 0 gives the default court. Numbers up
            ' to 14 use a court named after the league tournament logo. 90 to 93 each have their
            ' own images. The rest of the numbers below 100 (15–89, 94–99) use a conference court,
            ' and 100 and above use the home team's court inside the assn folder.
            If ModGlobals.TournamentNumberTemp = 0 Then
                sb = "<img src=disk://graphics/courts/assn/ddscb.jpg>"
            ElseIf ModGlobals.TournamentNumberTemp <= 14 Then
                ' The court file name comes from the logo file name: the last three characters are
                ' dropped and "jpg" is appended. For example, "/assn/abc.png" becomes "/assn/abc."
                ' and then "/assn/abc.jpg". This relies on the logo having a three-letter
                ' extension.
                TournConfPath = "/assn/" & ModGlobals.League.GetTournLogo(ModGlobals.TournamentNumberTemp)
                TournConfPath = TournConfPath.Substring(0, TournConfPath.Length - 3)
                TournConfPath = TournConfPath & "jpg"
                If fileExists(ModGlobals.League.GetCourtPath & TournConfPath) = True Then
                    sb = "<img src=disk://graphics/courts/" & TournConfPath & ">"
                Else
                    sb = "<img src=disk://graphics/courts/assn/ddscb.jpg>"
                End If
            ElseIf ModGlobals.TournamentNumberTemp = 90 Then
                ' For 90 the image depends on League.GameDate. Below 336 it is main.jpg, except at
                ' exactly 318, when main4.jpg is used if that file exists. From 336 on it is
                ' main2.jpg, and only main4.jpg is checked on disk.
                If ModGlobals.League.GameDate < 336 Then
                    If ModGlobals.League.GameDate = 318 Then
                        If fileExists(ModGlobals.League.GetCourtPath & "/assn/main4.jpg") = True Then
                            sb = "<img src=disk://graphics/courts/assn/main4.jpg>"
                        Else
                            sb = "<img src=disk://graphics/courts/assn/main.jpg>"
                        End If
                    Else
                        sb = "<img src=disk://graphics/courts/assn/main.jpg>"
                    End If
                Else
                    sb = "<img src=disk://graphics/courts/assn/main2.jpg>"
                End If
            ElseIf ModGlobals.TournamentNumberTemp = 91 Then
                ' For 91, 92 and 93, the home team's court is used while GameDate is below the
                ' cutoff (332, 331 and 332 respectively) and the file exists. Otherwise the
                ' event's own image is used (second.jpg, third.jpg, fourth.jpg).
                If ModGlobals.League.GameDate < 332 Then
                    If fileExists(ModGlobals.League.GetCourtPath & curTeam.GetCourtPath) = True Then
                        sb = "<img src=disk://graphics/courts/" & curTeam.GetCourtPath & ">"
                    Else
                        sb = "<img src=disk://graphics/courts/assn/second.jpg>"
                    End If
                Else
                    sb = "<img src=disk://graphics/courts/assn/second.jpg>"
                End If
            ElseIf ModGlobals.TournamentNumberTemp = 92 Then
                If ModGlobals.League.GameDate < 331 Then
                    If fileExists(ModGlobals.League.GetCourtPath & curTeam.GetCourtPath) = True Then
                        sb = "<img src=disk://graphics/courts/" & curTeam.GetCourtPath & ">"
                    Else
                        sb = "<img src=disk://graphics/courts/assn/third.jpg>"
                    End If
                Else
                    sb = "<img src=disk://graphics/courts/assn/third.jpg>"
                End If
            ElseIf ModGlobals.TournamentNumberTemp = 93 Then
                If ModGlobals.League.GameDate < 332 Then
                    If fileExists(ModGlobals.League.GetCourtPath & curTeam.GetCourtPath) = True Then
                        sb = "<img src=disk://graphics/courts/" & curTeam.GetCourtPath & ">"
                    Else
                        sb = "<img src=disk://graphics/courts/assn/fourth.jpg>"
                    End If
                Else
                    sb = "<img src=disk://graphics/courts/assn/fourth.jpg>"
                End If
            ElseIf ModGlobals.TournamentNumberTemp < 100 Then
                ' Conference entries are found by subtracting 14, so tournament number 20 reads
                ' ConferenceList item 6. The court file name is derived from the conference logo
                ' by the same extension swap as above.
                TournConfPath = "/assn/" & ModGlobals.ConferenceList.Item(ModGlobals.TournamentNumberTemp - 14).GetLogoPath()
                TournConfPath = TournConfPath.Substring(0, TournConfPath.Length - 3)
                TournConfPath = TournConfPath & "jpg"
                If fileExists(ModGlobals.League.GetCourtPath & TournConfPath) = True Then
                    sb = "<img src=disk://graphics/courts/" & TournConfPath & ">"
                Else
                    sb = "<img src=disk://graphics/courts/assn/ddscb.jpg>"
                End If
            Else
                ' Here the team court path is prefixed with "/assn/" both in the existence check
                ' and in the image URL, unlike the non-tournament case.
                If fileExists(ModGlobals.League.GetCourtPath & "/assn/" & curTeam.GetCourtPath) = True Then
                    sb = "<img src=disk://graphics/courts/assn/" & curTeam.GetCourtPath & ">"
                Else
                    sb = "<img src=disk://graphics/courts/assn/ddscb.jpg>"
                End If
            End If
        End If

        ' The home record is no longer needed: the court markup is already held in sb, and later
        ' lookups go through TeamList directly.
        curTeam = Nothing

        sScoreboard = ""
        ' The clock, shot clock and period labels start at 20:00, 30 and 1ST HALF. Their ids are
        ' what later updates target.
        sScoreboard = sScoreboard & "<label style='font-family:Oswald; font-size:30px; color:black; position:fixed; left:1310px; top:639px; margin-top:-5px' id='gameclock'>20:00</label>"
        sScoreboard = sScoreboard & "<label style='font-family:Oswald; font-size:20px; color:white; position:fixed; left:1435px; top:644px; margin-top:-2px' id='shotclock'>30</label>"
        sScoreboard = sScoreboard & "<label style='font-family:Oswald; font-size:20px; color:white; position:fixed; left:1324px; top:674px; margin-top:-2px' id='quarter'>1ST HALF</label>"

        webui.html("#timearea", sScoreboard & "")

        ' GamePlayType 0 or 100 gets only the tip-off line. Any other type opens with a welcome,
        ' followed by the matchup and then the tip-off line, with <br> tags splitting it over
        ' several lines in #pbptxt. The welcome names the tournament, using the same number ranges
        ' as the court choice, or else names the home arena (outside tournaments and for numbers
        ' 100 and above).
        If ModGlobals.GamePlayType = 0 Or ModGlobals.GamePlayType = 100 Then
            sGamePBP = "It's time for the opening tip"
        Else
            If ModGlobals.TournamentTemp = True Then
                If ModGlobals.TournamentNumberTemp <= 14 Then
                    sGamePBP = "Welcome to the " & ModGlobals.League.GetTournName(ModGlobals.TournamentNumberTemp) & " Tournament"
                ElseIf ModGlobals.TournamentNumberTemp = 90 Then
                    sGamePBP = "Welcome to the " & ModGlobals.League.GetMainTourn & " Tournament"
                ElseIf ModGlobals.TournamentNumberTemp = 91 Then
                    sGamePBP = "Welcome to the " & ModGlobals.League.GetSecondTourn & " Tournament"
                ElseIf ModGlobals.TournamentNumberTemp = 92 Then
                    sGamePBP = "Welcome to the " & ModGlobals.League.GetThirdTourn & " Tournament"
                ElseIf ModGlobals.TournamentNumberTemp = 93 Then
                    sGamePBP = "Welcome To the " & ModGlobals.League.GetFourthTourn & " Tournament"
                ElseIf ModGlobals.TournamentNumberTemp < 100 Then
                    sGamePBP = "Welcome To the " & ModGlobals.ConferenceList.Item(ModGlobals.TournamentNumberTemp - 14).GetConfName & " Tournament"
                Else
                    sGamePBP = "Welcome To " & ModGlobals.TeamList(ModGlobals.HomeTeamTemp).GetArena
                End If
            Else
                sGamePBP = "Welcome To " & ModGlobals.TeamList(ModGlobals.HomeTeamTemp).GetArena
            End If


            sGamePBP = sGamePBP & "<br>Tonights game features <br>" & ModGlobals.TeamList(ModGlobals.AwayTeamTemp).GetSchoolName() & "<br> against <br>" & ModGlobals.TeamList(ModGlobals.HomeTeamTemp).GetSchoolName()
            sGamePBP = sGamePBP & "<br>It's time for the opening tip"
        End If

        webui.html("#pbptxt", sGamePBP & "")

        ' Each depth-chart slot 1 to 5 returns a key into PlayerList, and that player's jersey
        ' number fills the same slot. Marker n therefore always shows the player in depth-chart
        ' slot n.
        For j = 1 To 5
            AwayJerseyNumber(j) = ModGlobals.PlayerList(ModGlobals.TeamList.Item(ModGlobals.AwayTeamTemp).GetDepthChart(j)).JerseyNum
            HomeJerseyNumber(j) = ModGlobals.PlayerList(ModGlobals.TeamList.Item(ModGlobals.HomeTeamTemp).GetDepthChart(j)).JerseyNum
        Next j

        ' The court image comes first in the markup, and the absolutely positioned markers that
        ' follow are laid over it.
        sScoreboard = sb
        ' Each marker's left and top in its style are copied into LocationAway_L/T or
        ' LocationHome_L/T under the same slot number. To change a start position, change the
        ' style and the stored pair together, or the stored positions will no longer match what is
        ' drawn. Away markers are written from slot 5 down to 1.
        sScoreboard = sScoreboard & "<div class='jerseypic' style='position:absolute; top:303px; left:455px; padding-left:0; padding-top:0; max-width:50px; max-height:50px;' id='imgAway5'>"
        sScoreboard = sScoreboard & "<image src='" & VisitorJerseyPath & "' style='max-width:50px; max-height:50px;'>"
        sScoreboard = sScoreboard & "<div class='centerednumber'>"
        sScoreboard = sScoreboard & "<label style='font-family:League Spartan; font-size:15px; color:" & numbercolor & "' id='labAwayNumber5'>" & AwayJerseyNumber(5) & "</label>"
        sScoreboard = sScoreboard & "</div>"
        sScoreboard = sScoreboard & "</div>"

        LocationAway_L(5) = 455
        LocationAway_T(5) = 303

        sScoreboard = sScoreboard & "<div class='jerseypic' style='position:absolute; top:225px; left:455px; padding-left:0; padding-top:0; max-width:50px; max-height:50px;' id='imgAway4'>"
        sScoreboard = sScoreboard & "<image src='" & VisitorJerseyPath & "' style='max-width:50px; max-height:50px;'>"
        sScoreboard = sScoreboard & "<div class='centerednumber'>"
        sScoreboard = sScoreboard & "<label style='font-family:League Spartan; font-size:15px; color:" & numbercolor & "' id='labAwayNumber4'>" & AwayJerseyNumber(4) & "</label>"
        sScoreboard = sScoreboard & "</div>"
        sScoreboard = sScoreboard & "</div>"

        LocationAway_L(4) = 455
        LocationAway_T(4) = 225

        sScoreboard = sScoreboard & "<div class='jerseypic' style='position:absolute; top:380px; left:456px; padding-left:0; padding-top:0; max-width:50px; max-height:50px;' id='imgAway3'>"
        sScoreboard = sScoreboard & "<image src='" & VisitorJerseyPath & "' style='max-width:50px; max-height:50px;'>"
        sScoreboard = sScoreboard & "<div class='centerednumber'>"
        sScoreboard = sScoreboard & "<label style='font-family:League Spartan; font-size:15px; color:" & numbercolor & "' id='labAwayNumber3'>" & AwayJerseyNumber(3) & "</label>"
        sScoreboard = sScoreboard & "</div>"
        sScoreboard = sScoreboard & "</div>"

        LocationAway_L(3) = 456
        LocationAway_T(3) = 380

        sScoreboard = sScoreboard & "<div class='jerseypic' style='position:absolute; top:286px; left:243px; padding-left:0; padding-top:0; max-width:50px; max-height:50px;' id='imgAway2'>"
        sScoreboard = sScoreboard & "<image src='" & VisitorJerseyPath & "' style='max-width:50px; max-height:50px;'>"
        sScoreboard = sScoreboard & "<div class='centerednumber'>"
        sScoreboard = sScoreboard & "<label style='font-family:League Spartan; font-size:15px; color:" & numbercolor & "' id='labAwayNumber2'>" & AwayJerseyNumber(2) & "</label>"
        sScoreboard = sScoreboard & "</div>"
        sScoreboard = sScoreboard & "</div>"

        LocationAway_L(2) = 243
        LocationAway_T(2) = 286

        sScoreboard = sScoreboard & "<div class='jerseypic' style='position:absolute; top:297px; left:330px; padding-left:0; padding-top:0; max-width:50px; max-height:50px;' id='imgAway1'>"
        sScoreboard = sScoreboard & "<image src='" & VisitorJerseyPath & "' style='max-width:50px; max-height:50px;'>"
        sScoreboard = sScoreboard & "<div class='centerednumber'>"
        sScoreboard = sScoreboard & "<label style='font-family:League Spartan; font-size:15px; color:" & numbercolor & "' id='labAwayNumber1'>" & AwayJerseyNumber(1) & "</label>"
        sScoreboard = sScoreboard & "</div>"
        sScoreboard = sScoreboard & "</div>"

        LocationAway_L(1) = 330
        LocationAway_T(1) = 297

        ' Home markers use HomeJerseyPath and homenumbercolor and start to the right of the away
        ' ones. For example, both slot 5 markers sit at top 303, the away one at left 455 and the
        ' home one at 525.
        sScoreboard = sScoreboard & "<div class='jerseypic' style='position:absolute; top:303px; left:525px; padding-left:0; padding-top:0; max-width:50px; max-height:50px;' id='imgHome5'>"
        sScoreboard = sScoreboard & "<image src='" & HomeJerseyPath & "' style='max-width:50px; max-height:50px;'>"
        sScoreboard = sScoreboard & "<div class='centerednumber'>"
        sScoreboard = sScoreboard & "<label style='font-family:League Spartan; font-size:15px; color:" & homenumbercolor & "' id='labHomeNumber5'>" & HomeJerseyNumber(5) & "</label>"
        sScoreboard = sScoreboard & "</div>"
        sScoreboard = sScoreboard & "</div>"

        LocationHome_L(5) = 525
        LocationHome_T(5) = 303

        sScoreboard = sScoreboard & "<div class='jerseypic' style='position:absolute; top:380px; left:526px; padding-left:0; padding-top:0; max-width:50px; max-height:50px;' id='imgHome4'>"
        sScoreboard = sScoreboard & "<image src='" & HomeJerseyPath & "' style='max-width:50px; max-height:50px;'>"
        sScoreboard = sScoreboard & "<div class='centerednumber'>"
        sScoreboard = sScoreboard & "<label style='font-family:League Spartan; font-size:15px; color:" & homenumbercolor & "' id='labHomeNumber4'>" & HomeJerseyNumber(4) & "</label>"
        sScoreboard = sScoreboard & "</div>"
        sScoreboard = sScoreboard & "</div>"

        LocationHome_L(4) = 526
        LocationHome_T(4) = 380

        sScoreboard = sScoreboard & "<div class='jerseypic' style='position:absolute; top:225px; left:525px; padding-left:0; padding-top:0; max-width:50px; max-height:50px;' id='imgHome3'>"
        sScoreboard = sScoreboard & "<image src='" & HomeJerseyPath & "' style='max-width:50px; max-height:50px;'>"
        sScoreboard = sScoreboard & "<div class='centerednumber'>"
        sScoreboard = sScoreboard & "<label style='font-family:League Spartan; font-size:15px; color:" & homenumbercolor & "' id='labHomeNumber3'>" & HomeJerseyNumber(3) & "</label>"
        sScoreboard = sScoreboard & "</div>"
        sScoreboard = sScoreboard & "</div>"

        LocationHome_L(3) = 525
        LocationHome_T(3) = 225

        sScoreboard = sScoreboard & "<div class='jerseypic' style='position:absolute; top:303px; left:744px; padding-left:0; padding-top:0; max-width:50px; max-height:50px;' id='imgHome2'>"
        sScoreboard = sScoreboard & "<image src='" & HomeJerseyPath & "' style='max-width:50px; max-height:50px;'>"
        sScoreboard = sScoreboard & "<div class='centerednumber'>"
        sScoreboard = sScoreboard & "<label style='font-family:League Spartan; font-size:15px; color:" & homenumbercolor & "' id='labHomeNumber2'>" & HomeJerseyNumber(2) & "</label>"
        sScoreboard = sScoreboard & "</div>"
        sScoreboard = sScoreboard & "</div>"

        LocationHome_L(2) = 744
        LocationHome_T(2) = 303

        sScoreboard = sScoreboard & "<div class='jerseypic' style='position:absolute; top:303px; left:639px; padding-left:0; padding-top:0; max-width:50px; max-height:50px;' id='imgHome1'>"
        sScoreboard = sScoreboard & "<image src='" & HomeJerseyPath & "' style='max-width:50px; max-height:50px;'>"
        sScoreboard = sScoreboard & "<div class='centerednumber'>"
        sScoreboard = sScoreboard & "<label style='font-family:League Spartan; font-size:15px; color:" & homenumbercolor & "' id='labHomeNumber1'>" & HomeJerseyNumber(1) & "</label>"
        sScoreboard = sScoreboard & "</div>"
        sScoreboard = sScoreboard & "</div>"

        LocationHome_L(1) = 639
        LocationHome_T(1) = 303

        ' The ball starts at left 502, top 314, between the two slot 5 markers (455 and 525). Its
        ' start is recorded in LocationBall_L/T in the same way as the players.
        sScoreboard = sScoreboard & "<div class='ballpic' style='position:absolute; top:314px; left:502px; padding-left:0; padding-top:0; max-width:18px; max-height:18px;' id='imgball'>"
        sScoreboard = sScoreboard & "<image src='app://html/images/gamescreen/ball.png'>"
        sScoreboard = sScoreboard & "</div>"

        LocationBall_L = 502
        LocationBall_T = 314

        ' The referee marker starts with an empty image source, so no picture shows until a source
        ' is set.
        sScoreboard = sScoreboard & "<div class='refpic' style='position:absolute; top:70px; left:440px; padding-left:0; padding-top:0; max-width:90px; max-height:90px;' id='imgref'>"
        sScoreboard = sScoreboard & "<image src=''>"
        sScoreboard = sScoreboard & "</div>"

        ' A single write fills #court with the court image, all ten player markers, the ball and
        ' the referee.
        webui.html("#court", sScoreboard & "")

        ' A new System.Timers.Timer is made on every load, and it raises Elapsed on a thread-pool
        ' thread every 1000 ms, repeating because AutoReset is set. It is not started here, so it
        ' stays idle until Start is called or Enabled is set.
        HalftimeTimer = New Timers.Timer
        AddHandler HalftimeTimer.Elapsed, AddressOf onHalftimeTimerEvent
        HalftimeTimer.AutoReset = True
        HalftimeTimer.Interval = 1000

        ' These shared ModGlobals options are reset on every load so nothing from an earlier game
        ' carries over: sim speed 5, fast forward off, game not over, auto-substitution off, pause
        ' at stops on, halftime shown and sounds on.
        intCount = 0  'gamestate
        ModGlobals.GameSimSpeed = 5
        ModGlobals.FastForward = False
        ModGlobals.sGameOver = "No"

        ModGlobals.AutoSub = False
        ModGlobals.PauseAtStops = True
        ModGlobals.ShowHalf = True
        ModGlobals.GameSounds = True

        ' GCcount and the four GC arrays are reset together. Entries 1 to 20 are blanked, while
        ' index 0 is left untouched.
        GCcount = 0

        For j = 1 To 20
            GCtime(j) = ""
            GCteam(j) = ""
            GCplay(j) = ""
            GCscore(j) = ""
        Next j

        ' Called last, after every page element is written and the counters and options above are
        ' reset, so it always works from a fresh game state.
        InitializeGame()


    End Sub

    ''' <summary>
    ''' Nothing is done when the page closes.
    ''' </summary>
    Public Overrides Sub CloseDown(webui As WebUI)

    End Sub

    ''' <summary>
    ''' The empty body leaves cancel as it came in, so this page itself never holds back its unload.
    ''' </summary>
    Public Overrides Sub QueryUnload(webui As WebUI, ByRef cancel As Boolean)

    End Sub

    ''' <summary>
    ''' Supplies one fixed background image for the page through ICustomPageBackground, the same
    ''' regardless of teams or tournament.
    ''' </summary>
    Public Overrides Function GetBackgroundURL() As String Implements ICustomPageBackground.GetBackgroundURL
        Return "app://html/images/gamescreen/gamescreenbg.png"
    End Function

End Class
