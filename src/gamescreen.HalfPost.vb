' Builds the box-score screen shown at halftime or at the end of a game, and returns the scoring
' breakdowns to the caller. Its one method reads the shared team, player, stats and score state
' and writes HTML fragments into named page elements in a fixed order: the top buttons, the score
' banner, the standout player panel, four box-score tables, and the footer. Team index 1 fills the
' left banner side, the #awaysboxgrid and #awaybboxgrid tables and the intV totals, while index 0
' fills the right side, the home tables and the intH totals. The method resets the class-level
' total counters before summing, so each call starts from zero.
Imports ElectricUI

Partial Public Class gamescreen
    Inherits ElectricUI.BasePageHandler
    Implements ElectricUI.ICustomPageBackground

    ''' <summary>
    ''' Writes every section of the screen and returns a dictionary of the two teams' abbreviations,
    ''' points in the paint, second-chance points, fast-break points and primary colors. The sType
    ''' value "H" switches to halftime mode, where the second half and overtime show "-" and a
    ''' return button appears. Any other value is treated as a finished game.
    ''' </summary>
    Public Function loadHalfPost(ByVal webui As WebUI, ByVal jsonObj As Object) As Object
        Dim htmlOut As String
        Dim jsMsg As New Dictionary(Of String, Object)
        Dim sType As String
        Dim i As Integer
        Dim tb As Integer
        Dim x As Integer
        ' Slots 0 and 1 hold the standout player index for teams 0 and 1, and slot 2 holds which
        ' team's player is shown.
        Dim hsi(2) As Integer
        Dim rswt As Integer
        Dim backColor1 As String
        Dim backColor2 As String
        Dim ftPct As String
        Dim vOT As String
        Dim hOT As String
        ' Slots 1 to 5 hold the starters in display order, and slots 6 to 15 hold bench players.
        ' That leaves room for at most ten non-starters per team. The matching secsp arrays hold
        ' bench seconds played for sorting, with -1 marking an empty slot.
        Dim startersh(15) As Integer
        Dim startersv(15) As Integer
        Dim secspv(15) As Integer
        Dim secsph(15) As Integer
        Dim pgb As String
        Dim topPlayer As Integer
        Dim jerseySrc As String

        ' sType decides halftime or full-game layout. The team total fields reset below are
        ' accumulated row by row further down, so without the reset they would carry over sums
        ' from the previous call.
        sType = HelperLib.getValueFromJSDataObject(jsonObj, "sType", Nothing)

        'reset
        intVFGM = 0
        intVFGA = 0
        intV3PM = 0
        intV3PA = 0
        intVFTM = 0
        intVFTA = 0
        intVORebs = 0
        intVDRebs = 0
        intVAssists = 0
        intVFouls = 0
        intVSteals = 0
        intVTurnovers = 0
        intVBlocks = 0
        intVPoints = 0
        intHFGM = 0
        intHFGA = 0
        intH3PM = 0
        intH3PA = 0
        intHFTM = 0
        intHFTA = 0
        intHORebs = 0
        intHDRebs = 0
        intHAssists = 0
        intHFouls = 0
        intHSteals = 0
        intHTurnovers = 0
        intHBlocks = 0
        intHPoints = 0

        'screen controls
        If sType = "H" Then
            ' Only the halftime screen offers a way back into play.
            htmlOut = "<button type='button' class='ui labeled icon fluid green button' id='btnReturnGame'>"
            htmlOut = htmlOut & "<i class='arrow left icon'></i>"
            htmlOut = htmlOut & "Return To Game"
            htmlOut = htmlOut & "</button>"
        Else
            htmlOut = ""
        End If
        ' The two top buttons go through g_webUI, while all the other sections go through the
        ' webui argument.
        g_webUI.html("#topbutton1", If(htmlOut, ""), False)

        ' The quit button is shown in both modes.
        htmlOut = "<button type='button' class='ui labeled icon fluid red button' id='btnExitGame'>"
        htmlOut = htmlOut & "<i class='trash alternate icon'></i>"
        htmlOut = htmlOut & "Quit Game"
        htmlOut = htmlOut & "</button>"
        g_webUI.html("#topbutton2", If(htmlOut, ""), False)

        'Box Score Banner
        backColor1 = System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(1).PrimeColor))
        ' FromOle turns the stored OLE color integer into a Color, and ToHtml turns that into an
        ' HTML color string used for CSS. backColor1 belongs to team 1 (left side) and backColor2
        ' to team 0 (right side).
        backColor2 = System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(0).PrimeColor))

        ' At halftime there is no overtime yet, so both OT cells show "-".
        If sType = "H" Then
            vOT = "-"
            hOT = "-"
        Else
            ' When the game ended in regulation (Half is 2), overtime shows "-". Otherwise it is
            ' taken from the overtime score slots.
            If mWorking.Half = 2 Then
                vOT = "-"
                hOT = "-"
            Else
                ' VisitorScore and HomeScore hold running totals, and slot 10 is the end of
                ' regulation. The loop keeps the last positive overtime slot, so the OT figure is
                ' overtime points only. For example, with slot 10 at 70 and slot 12 at 81 (later
                ' slots 0), the OT figure is 11. If no slot from 11 to 15 is positive, the string
                ' stays unset and the OT cell renders blank.
                For i = 11 To 15 'Overtime
                    If mWorking.VisitorScore(i) > 0 Then
                        vOT = mWorking.VisitorScore(i) - mWorking.VisitorScore(10)
                    End If
                    If mWorking.HomeScore(i) > 0 Then
                        hOT = mWorking.HomeScore(i) - mWorking.HomeScore(10)
                    End If
                Next
            End If
        End If

        ' The left side of the banner shows team 1's color, its logo cropped by the 132px-high box
        ' and shifted up 84px, its name, and ScoreAway.
        htmlOut = "<div class='ui column' style='width:300px; background-color:" & backColor1 & "; padding-left:0; padding-top:0; padding-right:0; padding-bottom:0'>"
        htmlOut = htmlOut & "<div style='overflow:hidden; position:relative; width:300px; height:132px'>"
        htmlOut = htmlOut & "<img style='position:absolute; left:0px; top:-84px' src=disk://graphics/logos/" & mTeam(1).LogoPath & ">"
        htmlOut = htmlOut & "</div>"
        htmlOut = htmlOut & "</div>"
        htmlOut = htmlOut & "<div class='ui column' style='width:380px; background-color:" & backColor1 & "'>"
        htmlOut = htmlOut & "<div align='right'><font size='5' color='white'>" & mTeam(1).SchoolName & " " & mTeam(1).MascotName & "</font><br><br><font size='10' color='white' face='League Spartan'>" & mWorking.ScoreAway & "</font></div>"
        htmlOut = htmlOut & "</div>"
        htmlOut = htmlOut & "<div class='ui column' style='width:560px'>"
        htmlOut = htmlOut & "<div class='ui column' style='color:white' align='center'>"
        htmlOut = htmlOut & "<label>Score By Half</label>"
        htmlOut = htmlOut & "</div>"
        htmlOut = htmlOut & "<div class='ui seven column grid' style='padding-top:20px; color:white'>"
        htmlOut = htmlOut & "<div class='ui column'>"

        htmlOut = htmlOut & "</div>"
        htmlOut = htmlOut & "<div class='ui column'>"
        ' The first grid cell is an empty spacer. This column labels the score rows with team 1
        ' over team 0, matching the left/right banner order.
        htmlOut = htmlOut & "<font size='2' face='League Spartan'> <br>" & UCase(mTeam(1).TeamAbbrev) & "<br>" & UCase(mTeam(0).TeamAbbrev) & "</font>"
        htmlOut = htmlOut & "</div>"
        htmlOut = htmlOut & "<div class='ui column' align='center'>"
        ' Slot 5 is the running score at the end of the first half, which is also the first-half
        ' score.
        htmlOut = htmlOut & "<font size='2' face='League Spartan'>" & "1<br>" & mWorking.VisitorScore(5) & "<br>" & mWorking.HomeScore(5) & "</font>"
        htmlOut = htmlOut & "</div>"
        If sType = "H" Then
            htmlOut = htmlOut & "<div class='ui column' align='center'>"
            htmlOut = htmlOut & "<font size='2' face='League Spartan'>" & "2<br>" & "-" & "<br>" & "-" & "</font>"
            htmlOut = htmlOut & "</div>"
        Else
            htmlOut = htmlOut & "<div class='ui column' align='center'>"
            ' Second-half points are the end-of-regulation total minus the first-half total, for
            ' example 70 - 34 = 36.
            htmlOut = htmlOut & "<font size='2' face='League Spartan'>" & "2<br>" & mWorking.VisitorScore(10) - mWorking.VisitorScore(5) & "<br>" & mWorking.HomeScore(10) - mWorking.HomeScore(5) & "</font>"
            htmlOut = htmlOut & "</div>"
        End If
        htmlOut = htmlOut & "<div class='ui column' align='center'>"
        ' The OT strings were set above, either to "-" or to the overtime point difference.
        htmlOut = htmlOut & "<font size='2' face='League Spartan'>" & "OT<br>" & vOT & "<br>" & hOT & "</font>"
        htmlOut = htmlOut & "</div>"

        htmlOut = htmlOut & "<div class='ui column' align='center'>"
        htmlOut = htmlOut & "<font size='2' face='League Spartan'>" & "F" & "<br>" & mWorking.ScoreAway & "<br>" & mWorking.ScoreHome & "</font>"
        htmlOut = htmlOut & "</div>"
        htmlOut = htmlOut & "<div class='ui column'>"
        htmlOut = htmlOut & "</div>"
        htmlOut = htmlOut & "</div>"
        htmlOut = htmlOut & "</div>"

        ' The right side of the banner mirrors the left for team 0, with ScoreHome and the logo
        ' placed after the name.
        htmlOut = htmlOut & "<div class='ui column' style='width:380px; background-color:" & backColor2 & "'>"
        htmlOut = htmlOut & "<div align='left'><font size='5' color='white'>" & mTeam(0).SchoolName & " " & mTeam(0).MascotName & "</font><br><br><font size='10' color='white' face='League Spartan'>" & mWorking.ScoreHome & "</font></div>"
        htmlOut = htmlOut & "</div>"
        htmlOut = htmlOut & "<div class='ui column' style='width:300px; background-color:" & backColor2 & ";  padding-left:0; padding-top:0; padding-right:0; padding-bottom:0'>"
        htmlOut = htmlOut & "<div style='overflow:hidden; position:relative; width:300px; height:132px'>"
        htmlOut = htmlOut & "<img style='position:absolute; left:0px; top:-84px' src=disk://graphics/logos/" & mTeam(0).LogoPath & ">"
        htmlOut = htmlOut & "</div>"
        htmlOut = htmlOut & "</div>"

        webui.html("#boxscorebanner", If(htmlOut, ""), False)

        'find Player of the Game - by half
        For i = 0 To 1
            ' tb holds the best rating so far for this team and starts at 0, so a player needs a
            ' positive rating to be picked.
            tb = 0
            For x = 1 To mTeam(i).NumPlayers
                rswt = 0
                ' The rating doubles points, steals and blocks and counts rebounds and assists
                ' once. For example, 10 pts, 3 OREB, 5 DREB, 4 AST, 2 STL and 1 BLK give
                ' 20+3+5+4+4+2 = 38.
                rswt = (mStats(i, x).Points * 2) + mStats(i, x).ORebs + mStats(i, x).DRebs + mStats(i, x).Assists + (mStats(i, x).Steals * 2) + (mStats(i, x).Blocks * 2)
                ' The strict comparison means a tie keeps the earlier-listed player.
                If rswt > tb Then
                    topPlayer = x
                    tb = rswt
                End If
            Next
            hsi(i) = topPlayer
        Next

        'winning team player of the game
        If mWorking.ScoreHome > mWorking.ScoreAway Then
            ' A home win picks team 0's player with team 0's color. A visitor win or a tie picks
            ' team 1 with team 1's color.
            hsi(2) = 0
            pgb = backColor2
        Else
            hsi(2) = 1
            pgb = backColor1
        End If

        ' From here on, i is the chosen team index, and hsi(i) is that team's standout player.
        i = hsi(2)

        ' Play types 0 and 100 build the jersey path from the team's own logo file, with FA.png as
        ' the fallback when that file is absent. Other play types take the path from TeamList
        ' without checking that the file exists.
        If GamePlayType = 0 Or GamePlayType = 100 Then
            ' A jersey overlay is only used for players whose photo is in the "fac/" folder or is
            ' default.png. Substring(0, 4) throws if Photo is shorter than four characters, and
            ' since Or evaluates both sides, the check runs even for default.png.
            If mPlayers(i, hsi(i)).Photo.Substring(0, 4) = "fac/" Or mPlayers(i, hsi(i)).Photo = "default.png" Then
                If fileExists(My.Application.Info.DirectoryPath & "/graphics/players/jerseys/" & mTeam(i).LogoPath) = True Then
                    jerseySrc = "disk://graphics/players/jerseys/" & mTeam(i).LogoPath
                Else
                    jerseySrc = "disk://graphics/players/jerseys/FA.png"
                End If
            Else
                jerseySrc = Nothing
            End If
        Else
            ' This branch looks up the logo through the team's TeamID in TeamList instead of
            ' mTeam's own LogoPath.
            If mPlayers(i, hsi(i)).Photo.Substring(0, 4) = "fac/" Or mPlayers(i, hsi(i)).Photo = "default.png" Then
                jerseySrc = "disk://graphics/players/jerseys/" & TeamList(mTeam(i).TeamID).GetLogoPath
            Else
                jerseySrc = Nothing
            End If
        End If

        ' The heading changes with the mode, while the stats shown below come from the same mStats
        ' data either way.
        If sType = "H" Then
            htmlOut = "<h2 style='color:#D5D6D7'>Player of the Half</h2>"
        Else
            htmlOut = "<h2 style='color:#D5D6D7'>Player of the Game</h2>"
        End If

        htmlOut = htmlOut & "<div class='ui two column grid'>"
        htmlOut = htmlOut & "<div class='ui column' style='width:155px'>"
        htmlOut = htmlOut & "<div class='image' style='max-width:185px; max-height:135px;'>"
        htmlOut = htmlOut & "<div class='parent'>"
        ' The photo and clothing images sit in sibling divs inside one parent, so the page can
        ' stack the jersey over the face.
        htmlOut = htmlOut & "<div class='imgPhoto'>"
        htmlOut = htmlOut & "<image src='disk://graphics/players/" & mPlayers(i, hsi(i)).Photo & "' style='max-width:185px; max-height:135px';>"
        htmlOut = htmlOut & "</div>"
        htmlOut = htmlOut & "<div class='imgClothes'>"
        ' When jerseySrc is Nothing, the concatenation produces an empty src attribute.
        htmlOut = htmlOut & "<image src='" & jerseySrc & "' style='max-width:185px; max-height:135px'>"
        htmlOut = htmlOut & "</div>"
        htmlOut = htmlOut & "</div>"
        htmlOut = htmlOut & "</div>"
        htmlOut = htmlOut & "</div>"

        htmlOut = htmlOut & "<div class='ui column' style='width:350px; color:#D5D6D7'>"
        htmlOut = htmlOut & "<font size='4'><b>" & mPlayers(i, hsi(i)).FirstName & " " & mPlayers(i, hsi(i)).LastName & "</b></font><br>"
        htmlOut = htmlOut & "<font size='3'>" & ConvertFullPosition(mPlayers(i, hsi(i)).Position) & "</font><br><br>"

        htmlOut = htmlOut & "<b class='item'><div class='ui horizontal label' style='background-color:" & pgb & "; color:white'>Points</div>" & mStats(i, hsi(i)).Points & "</b>" & "&nbsp;&nbsp;&nbsp;&nbsp;"
        htmlOut = htmlOut & "<b class='item'><div class='ui horizontal label' style='background-color:" & pgb & "; color:white'>Assists</div>" & mStats(i, hsi(i)).Assists & "</b>" & "&nbsp;&nbsp;&nbsp;&nbsp;"
        ' Rebounds are shown as defensive plus offensive combined.
        htmlOut = htmlOut & "<b class='item'><div class='ui horizontal label' style='background-color:" & pgb & "; color:white'>Rebounds</div>" & mStats(i, hsi(i)).DRebs + mStats(i, hsi(i)).ORebs & "</b><br><br>"

        htmlOut = htmlOut & "&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;<b class='item'><div class='ui horizontal label' style='background-color:" & pgb & "; color:white'>Blocks</div>" & mStats(i, hsi(i)).Blocks & "</b>" & "&nbsp;&nbsp;&nbsp;&nbsp;"
        htmlOut = htmlOut & "<b class='item'><div class='ui horizontal label' style='background-color:" & pgb & "; color:white'>Steals</div>" & mStats(i, hsi(i)).Steals & "</b>"
        htmlOut = htmlOut & "</div>"

        htmlOut = htmlOut & "</div>"

        ' A faded copy of the chosen team's logo is pinned at a fixed page position behind the
        ' panel.
        htmlOut = htmlOut & "<div style='overflow:hidden; position:fixed; top:836px; left:135px; width:300px; height:170px'>"
        htmlOut = htmlOut & "<img style='position:absolute; opacity:0.1; left:0px; top:-65px' src=disk://graphics/logos/" & mTeam(i).LogoPath & ">"
        htmlOut = htmlOut & "</div>"

        webui.html("#playerofgame", If(htmlOut, ""), False)

        'starters
        For i = 1 To 15
            ' Slot 0 is never used. Clearing slots 1 to 15 makes unused bench slots read as player
            ' 0, which the bench loops skip, and as -1 seconds, so they sort to the end.
            startersh(i) = 0
            startersv(i) = 0
            secspv(i) = -1
            secsph(i) = -1
        Next

        ' Bench players fill slots from 6 upward, one counter per team.
        Dim startcountv As Integer = 6
        Dim startcounth As Integer = 6

        For i = 1 To mTeam(0).NumPlayers
            ' Starting positions are placed out of numeric order: position 4 goes to slot 1, 3 to
            ' slot 2, 5 to slot 3, 1 to slot 4 and 2 to slot 5. The table therefore lists starters
            ' as positions 4, 3, 5, 1, 2. Any other StartingPosition value counts as bench.
            If mStats(0, i).StartingPosition = 1 Then
                startersv(4) = i
            ElseIf mStats(0, i).StartingPosition = 2 Then
                startersv(5) = i
            ElseIf mStats(0, i).StartingPosition = 3 Then
                startersv(2) = i
            ElseIf mStats(0, i).StartingPosition = 4 Then
                startersv(1) = i
            ElseIf mStats(0, i).StartingPosition = 5 Then
                startersv(3) = i
            Else
                ' More than ten non-starters would push the counter past slot 15 and overflow the
                ' arrays.
                startersv(startcountv) = i
                secspv(startcountv) = mStats(0, i).SecondsPlayed
                startcountv = startcountv + 1
            End If
        Next

        ' The same slotting is done for team index 1 into startersh.
        For i = 1 To mTeam(1).NumPlayers
            If mStats(1, i).StartingPosition = 1 Then
                startersh(4) = i
            ElseIf mStats(1, i).StartingPosition = 2 Then
                startersh(5) = i
            ElseIf mStats(1, i).StartingPosition = 3 Then
                startersh(2) = i
            ElseIf mStats(1, i).StartingPosition = 4 Then
                startersh(1) = i
            ElseIf mStats(1, i).StartingPosition = 5 Then
                startersh(3) = i
            Else
                startersh(startcounth) = i
                secsph(startcounth) = mStats(1, i).SecondsPlayed
                startcounth = startcounth + 1
            End If
        Next

        'sort visitors by minutes played
        For i = 6 To mTeam(0).NumPlayers
            ' This bubble sort orders the bench slots 6 to NumPlayers by seconds played, largest
            ' first. The outer loop gives NumPlayers-5 passes, and player indexes are swapped
            ' together with their seconds so each pair stays linked. For example, 300, 900, 0
            ' becomes 900, 300, 0.
            For x = 6 To (mTeam(0).NumPlayers - 1)
                ' Strict less-than leaves equal playing times in their original order.
                If secspv(x) < secspv(x + 1) Then
                    rswt = secspv(x)
                    secspv(x) = secspv(x + 1)
                    secspv(x + 1) = rswt
                    'swap array #s
                    rswt = startersv(x)
                    startersv(x) = startersv(x + 1)
                    startersv(x + 1) = rswt
                End If
            Next
        Next

        'sort home by minutes played
        For i = 6 To mTeam(1).NumPlayers
            ' This is the same descending sort for team index 1's bench.
            For x = 6 To (mTeam(1).NumPlayers - 1)
                If secsph(x) < secsph(x + 1) Then
                    rswt = secsph(x)
                    secsph(x) = secsph(x + 1)
                    secsph(x + 1) = rswt
                    'swap array #s
                    rswt = startersh(x)
                    startersh(x) = startersh(x + 1)
                    startersh(x + 1) = rswt
                End If
            Next
        Next


        ' This starters table is for team index 1 (startersh and mPlayers(1, ...)), and its sums
        ' go into the intV totals.
        htmlOut = "<thead><tr align='right'><th><div class='bsleft'>STARTERS</div></th><th>MIN</th><th>FG</th><th>3PT</th><th>FT</th><th>OREB</th><th>DREB</th><th>REB</th><th>AST</th><th>STL</th><th>BLK</th><th>TO</th><th>PF</th><th>PTS</th><th>+/-</th></tr></thead>"       'lineup here
        htmlOut = htmlOut & "<tbody>"

        For i = 1 To 5
            ' vOT and hOT no longer hold overtime values. They are reused here for the abbreviated
            ' name, such as "J. Smith", and the plus/minus text. FirstName must not be empty for
            ' Substring(0, 1).
            vOT = mPlayers(1, startersh(i)).FirstName.Substring(0, 1) & ". " & mPlayers(1, startersh(i)).LastName
            With mStats(1, startersh(i))
                ' Zero and positive values get an explicit sign, so 0 shows as "+0", while
                ' negative values already carry their minus sign.
                If .OnFloor >= 0 Then
                    hOT = "+" & CStr(.OnFloor)
                Else
                    hOT = CStr(.OnFloor)
                End If
                ' Minutes round up from seconds: Int((61+59)/60) = 2, Int((60+59)/60) = 1 and 0
                ' seconds gives 0.
                htmlOut = htmlOut & "<tr align='right'><td><div class='bsleft'>" & vOT & "</div></td><td>" & Int((.SecondsPlayed + 59) / 60) & "</td><td>" & .FGM & "-" & .FGA & "</td><td>" & .FGM3 & "-" & .FGA3 & "</td><td>" & .FTM & "-" & .FTA & "</td><td>" & .ORebs & "</td><td>" & .DRebs & "</td><td>" & .ORebs + .DRebs & "</td><td>" & .Assists & "</td><td>" & .Steals & "</td><td>" & .Blocks & "</td><td>" & .Turnovers & "</td><td>" & .Fouls & "</td><td>" & .Points & "</td><td>" & hOT & "</td>" & "</tr>"
                ' Each starter's line is added to the team totals whether or not the player took
                ' the floor.
                intVFGM = intVFGM + .FGM
                intVFGA = intVFGA + .FGA
                intV3PM = intV3PM + .FGM3
                intV3PA = intV3PA + .FGA3
                intVFTM = intVFTM + .FTM
                intVFTA = intVFTA + .FTA
                intVORebs = intVORebs + .ORebs
                intVDRebs = intVDRebs + .DRebs
                intVAssists = intVAssists + .Assists
                intVFouls = intVFouls + .Fouls
                intVSteals = intVSteals + .Steals
                intVTurnovers = intVTurnovers + .Turnovers
                intVBlocks = intVBlocks + .Blocks
                intVPoints = intVPoints + .Points
            End With
        Next

        htmlOut = htmlOut & "</tbody>"
        ' The starters table goes into #awaysboxgrid, and the bench table for the same team goes
        ' into #awaybboxgrid.
        webui.html("#awaysboxgrid", If(htmlOut, ""), False)

        'visitors bench
        htmlOut = "<thead><tr align='right'><th><div class='bsleft'>BENCH</div></th><th>MIN</th><th>FG</th><th>3PT</th><th>FT</th><th>OREB</th><th>DREB</th><th>REB</th><th>AST</th><th>STL</th><th>BLK</th><th>TO</th><th>PF</th><th>PTS</th><th>+/-</th></tr></thead>"       'lineup here
        ' The bench table runs through the same slots that were sorted above, so rows appear by
        ' playing time.
        htmlOut = htmlOut & "<tbody>"

        For i = 6 To mTeam(1).NumPlayers
            ' Slot value 0 marks an empty slot left from the reset.
            If startersh(i) > 0 Then
                vOT = mPlayers(1, startersh(i)).FirstName.Substring(0, 1) & ". " & mPlayers(1, startersh(i)).LastName

                With mStats(1, startersh(i))
                    ' Only bench players with playing time add to the totals. The rest get a
                    ' single "DNP - Coach's Decision" row spanning the other 14 columns.
                    If .SecondsPlayed > 0 Then
                        If .OnFloor >= 0 Then
                            hOT = "+" & CStr(.OnFloor)
                        Else
                            hOT = CStr(.OnFloor)
                        End If
                        htmlOut = htmlOut & "<tr align='right'><td><div class='bsleft'>" & vOT & "</div></td><td>" & Int((.SecondsPlayed + 59) / 60) & "</td><td>" & .FGM & "-" & .FGA & "</td><td>" & .FGM3 & "-" & .FGA3 & "</td><td>" & .FTM & "-" & .FTA & "</td><td>" & .ORebs & "</td><td>" & .DRebs & "</td><td>" & .ORebs + .DRebs & "</td><td>" & .Assists & "</td><td>" & .Steals & "</td><td>" & .Blocks & "</td><td>" & .Turnovers & "</td><td>" & .Fouls & "</td><td>" & .Points & "</td><td>" & hOT & "</td>" & "</tr>"
                        intVFGM = intVFGM + .FGM
                        intVFGA = intVFGA + .FGA
                        intV3PM = intV3PM + .FGM3
                        intV3PA = intV3PA + .FGA3
                        intVFTM = intVFTM + .FTM
                        intVFTA = intVFTA + .FTA
                        intVORebs = intVORebs + .ORebs
                        intVDRebs = intVDRebs + .DRebs
                        intVAssists = intVAssists + .Assists
                        intVFouls = intVFouls + .Fouls
                        intVSteals = intVSteals + .Steals
                        intVTurnovers = intVTurnovers + .Turnovers
                        intVBlocks = intVBlocks + .Blocks
                        intVPoints = intVPoints + .Points
                    Else
                        htmlOut = htmlOut & "<tr align='center'><td><div class='bsleft'>" & vOT & "</div></td><td colspan='14'>DNP - Coach's Decision</td></tr>"
                    End If
                End With
            End If
        Next

        ' The TEAM row combines starters and bench, since both loops added into the same intV
        ' fields. The minutes and plus/minus cells are left empty.
        htmlOut = htmlOut & "<tr style='font-weight:bold' align='right'><td><div class='bsleft'>TEAM</div></td><td>" & "</td><td>" & intVFGM & "-" & intVFGA & "</td><td>" & intV3PM & "-" & intV3PA & "</td><td>" & intVFTM & "-" & intVFTA & "</td><td>" & intVORebs & "</td><td>" & intVDRebs & "</td><td>" & intVORebs + intVDRebs & "</td><td>" & intVAssists & "</td><td>" & intVSteals & "</td><td>" & intVBlocks & "</td><td>" & intVTurnovers & "</td><td>" & intVFouls & "</td><td>" & intVPoints & "</td><td>" & "</td></tr>"

        ' With no attempts, the percentage shows "-" instead of dividing by zero. The same holds
        ' for 3PT and FT below.
        If intVFGA = 0 Then
            hOT = "-"
        Else
            ' The "00.0" format pads to two integer digits with one decimal: 27/60 gives "45.0%",
            ' 7/9 gives "77.8%" and 1/20 gives "05.0%".
            hOT = Format((intVFGM / intVFGA) * 100, "00.0") & "%"
        End If
        If intV3PA = 0 Then
            vOT = "-"
        Else
            vOT = Format((intV3PM / intV3PA) * 100, "00.0") & "%"
        End If
        If intVFTA = 0 Then
            ftPct = "-"
        Else
            ftPct = Format((intVFTM / intVFTA) * 100, "00.0") & "%"
        End If
        ' hOT, vOT and ftPct now hold the FG, 3PT and FT percentages, placed under their columns
        ' in a second bold row.
        htmlOut = htmlOut & "<tr style='font-weight:bold' align='right'><td>" & "</td><td>" & "</td><td>" & hOT & "</td><td>" & vOT & "</td><td>" & ftPct & "</td><td colspan='11'>" & "</td></tr>"

        htmlOut = htmlOut & "</tbody>"
        webui.html("#awaybboxgrid", If(htmlOut, ""), False)

        'home
        htmlOut = "<thead><tr align='right'><th><div class='bsleft'>STARTERS</div></th><th>MIN</th><th>FG</th><th>3PT</th><th>FT</th><th>OREB</th><th>DREB</th><th>REB</th><th>AST</th><th>STL</th><th>BLK</th><th>TO</th><th>PF</th><th>PTS</th><th>+/-</th></tr></thead>"       'lineup here
        ' This starters table is for team index 0 (startersv), and its sums go into the intH
        ' totals.
        htmlOut = htmlOut & "<tbody>"
        ' Players are listed in the same slot order as the other team, positions 4, 3, 5, 1, 2.
        For i = 1 To 5
            vOT = mPlayers(0, startersv(i)).FirstName.Substring(0, 1) & ". " & mPlayers(0, startersv(i)).LastName
            With mStats(0, startersv(i))
                If .OnFloor >= 0 Then
                    hOT = "+" & CStr(.OnFloor)
                Else
                    hOT = CStr(.OnFloor)
                End If
                htmlOut = htmlOut & "<tr align='right'><td><div class='bsleft'>" & vOT & "</div></td><td>" & Int((.SecondsPlayed + 59) / 60) & "</td><td>" & .FGM & "-" & .FGA & "</td><td>" & .FGM3 & "-" & .FGA3 & "</td><td>" & .FTM & "-" & .FTA & "</td><td>" & .ORebs & "</td><td>" & .DRebs & "</td><td>" & .ORebs + .DRebs & "</td><td>" & .Assists & "</td><td>" & .Steals & "</td><td>" & .Blocks & "</td><td>" & .Turnovers & "</td><td>" & .Fouls & "</td><td>" & .Points & "</td><td>" & hOT & "</td>" & "</tr>"
                intHFGM = intHFGM + .FGM
                intHFGA = intHFGA + .FGA
                intH3PM = intH3PM + .FGM3
                intH3PA = intH3PA + .FGA3
                intHFTM = intHFTM + .FTM
                intHFTA = intHFTA + .FTA
                intHORebs = intHORebs + .ORebs
                intHDRebs = intHDRebs + .DRebs
                intHAssists = intHAssists + .Assists
                intHFouls = intHFouls + .Fouls
                intHSteals = intHSteals + .Steals
                intHTurnovers = intHTurnovers + .Turnovers
                intHBlocks = intHBlocks + .Blocks
                intHPoints = intHPoints + .Points
            End With
        Next
        htmlOut = htmlOut & "</tbody>"
        ' Team 0's starters go into #homesboxgrid, and its bench goes into #homebboxgrid below.
        webui.html("#homesboxgrid", If(htmlOut, ""), False)

        'home bench
        htmlOut = "<thead><tr align='right'><th><div class='bsleft'>BENCH</div></th><th>MIN</th><th>FG</th><th>3PT</th><th>FT</th><th>OREB</th><th>DREB</th><th>REB</th><th>AST</th><th>STL</th><th>BLK</th><th>TO</th><th>PF</th><th>PTS</th><th>+/-</th></tr></thead>"       'lineup here
        htmlOut = htmlOut & "<tbody>"
        ' This is the same bench handling as above for team 0, including DNP rows for zero seconds
        ' and skipped empty slots.
        For i = 6 To mTeam(0).NumPlayers
            If startersv(i) > 0 Then
                vOT = mPlayers(0, startersv(i)).FirstName.Substring(0, 1) & ". " & mPlayers(0, startersv(i)).LastName

                With mStats(0, startersv(i))
                    If .SecondsPlayed > 0 Then
                        If .OnFloor >= 0 Then
                            hOT = "+" & CStr(.OnFloor)
                        Else
                            hOT = CStr(.OnFloor)
                        End If
                        htmlOut = htmlOut & "<tr align='right'><td><div class='bsleft'>" & vOT & "</div></td><td>" & Int((.SecondsPlayed + 59) / 60) & "</td><td>" & .FGM & "-" & .FGA & "</td><td>" & .FGM3 & "-" & .FGA3 & "</td><td>" & .FTM & "-" & .FTA & "</td><td>" & .ORebs & "</td><td>" & .DRebs & "</td><td>" & .ORebs + .DRebs & "</td><td>" & .Assists & "</td><td>" & .Steals & "</td><td>" & .Blocks & "</td><td>" & .Turnovers & "</td><td>" & .Fouls & "</td><td>" & .Points & "</td><td>" & hOT & "</td>" & "</tr>"
                        intHFGM = intHFGM + .FGM
                        intHFGA = intHFGA + .FGA
                        intH3PM = intH3PM + .FGM3
                        intH3PA = intH3PA + .FGA3
                        intHFTM = intHFTM + .FTM
                        intHFTA = intHFTA + .FTA
                        intHORebs = intHORebs + .ORebs
                        intHDRebs = intHDRebs + .DRebs
                        intHAssists = intHAssists + .Assists
                        intHFouls = intHFouls + .Fouls
                        intHSteals = intHSteals + .Steals
                        intHTurnovers = intHTurnovers + .Turnovers
                        intHBlocks = intHBlocks + .Blocks
                        intHPoints = intHPoints + .Points
                    Else
                        htmlOut = htmlOut & "<tr align='center'><td><div class='bsleft'>" & vOT & "</div></td><td colspan='14'>DNP - Coach's Decision</td></tr>"
                    End If
                End With
            End If
        Next
        htmlOut = htmlOut & "<tr style='font-weight:bold' align='right'><td><div class='bsleft'>TEAM</div></td><td>" & "</td><td>" & intHFGM & "-" & intHFGA & "</td><td>" & intH3PM & "-" & intH3PA & "</td><td>" & intHFTM & "-" & intHFTA & "</td><td>" & intHORebs & "</td><td>" & intHDRebs & "</td><td>" & intHORebs + intHDRebs & "</td><td>" & intHAssists & "</td><td>" & intHSteals & "</td><td>" & intHBlocks & "</td><td>" & intHTurnovers & "</td><td>" & intHFouls & "</td><td>" & intHPoints & "</td><td>" & "</td></tr>"

        ' The percentages are worked out the same way as for the other team, from the intH totals.
        If intHFGA = 0 Then
            hOT = "-"
        Else
            hOT = Format((intHFGM / intHFGA) * 100, "00.0") & "%"
        End If
        If intH3PA = 0 Then
            vOT = "-"
        Else
            vOT = Format((intH3PM / intH3PA) * 100, "00.0") & "%"
        End If
        If intHFTA = 0 Then
            ftPct = "-"
        Else
            ftPct = Format((intHFTM / intHFTA) * 100, "00.0") & "%"
        End If
        htmlOut = htmlOut & "<tr style='font-weight:bold' align='right'><td>" & "</td><td>" & "</td><td>" & hOT & "</td><td>" & vOT & "</td><td>" & ftPct & "</td><td colspan='11'>" & "</td></tr>"

        htmlOut = htmlOut & "</tbody>"
        ' After this, all four box-score tables are on the page.
        webui.html("#homebboxgrid", If(htmlOut, ""), False)

        'last footer
        htmlOut = "<b class='item'><div class='ui black horizontal label'>Lead Changes</div>" & mWorking.LeadChanges & "</b>" & "&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;"
        ' The footer shows lead changes, ties and each team's biggest lead, with team 1 listed
        ' first to match the banner.
        htmlOut = htmlOut & "<b class='item'><div class='ui black horizontal label'>Times Tied</div>" & mWorking.Ties & "</b>" & "&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;"
        ' Largest leads come from each team's BiggestLead field and are labeled by abbreviation.
        htmlOut = htmlOut & "<b class='item'><div class='ui black horizontal label'>Largest Leads</div>" & mTeam(1).TeamAbbrev & " : " & mTeam(1).BiggestLead & " / " & mTeam(0).TeamAbbrev & " : " & mTeam(0).BiggestLead & "</b>"
        webui.html("#bottomline", If(htmlOut, ""), False)

        'team point details
        jsMsg.Add("team1", mTeam(1).TeamAbbrev)
        ' In the returned dictionary, keys starting with "team1" describe mTeam(1) and keys
        ' starting with "team2" describe mTeam(0). Dictionary.Add would throw on a repeated key,
        ' and each key here is added once.
        jsMsg.Add("team2", mTeam(0).TeamAbbrev)
        jsMsg.Add("team1pip", mTeam(1).PointsInPaint)
        jsMsg.Add("team2pip", mTeam(0).PointsInPaint)
        jsMsg.Add("team1scp", mTeam(1).SecondChancePoints)
        jsMsg.Add("team2scp", mTeam(0).SecondChancePoints)
        jsMsg.Add("team1fbp", mTeam(1).FastBreakPoints)
        jsMsg.Add("team2fbp", mTeam(0).FastBreakPoints)



        ' The colors are converted the same way as the banner colors, so the returned values match
        ' the page.
        jsMsg.Add("team1color", System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(1).PrimeColor)))
        jsMsg.Add("team2color", System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(0).PrimeColor)))

        ' When bAutoStop is set, PauseAtStops is turned off before the method returns.
        If bAutoStop = True Then PauseAtStops = False

        ' The dictionary is the only result handed back, since the HTML was already pushed into
        ' the page above.
        Return jsMsg

    End Function

End Class
