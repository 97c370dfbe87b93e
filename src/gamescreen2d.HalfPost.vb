' Builds the halftime or end-of-game summary screen for a basketball game. It reads the requested
' mode from the JSON argument, then writes HTML fragments into fixed page elements in order: the
' top buttons, the score banner, the featured player, four box-score tables and a bottom stat
' line. All figures come from the class's team, player, stat and working-game state. The
' team-total fields are zeroed first and filled while the starter and bench rows are written, so
' each team's starter table must be built before its bench table, which prints the totals. It
' returns a dictionary of per-team extra scoring figures and colors, and clears the pause-at-stops
' setting when auto stop is on.
Option Strict Off
Option Explicit On
Imports System.Math
Imports ElectricUI
Imports System.IO.File
Imports System.Data.OleDb


Partial Public Class gamescreen2d
    Inherits BasePageHandler
    Implements ICustomPageBackground

    ''' <summary>
    ''' Only "H" in sType is tested: it gives the halftime layout, and any other value gives the
    ''' end-of-game layout, with overtime handled as well. Every fragment except the two top buttons
    ''' is written through the webui argument.
    ''' </summary>
    Public Function loadHalfPost(ByVal webui As WebUI, ByVal jsonObj As Object) As Object
        Dim strHTML As String
        Dim msg As New Dictionary(Of String, Object)
        Dim strTeamColor As String
        Dim i As Integer
        Dim sHalf As String
        Dim j As Integer
        Dim s As Integer
        Dim k As Integer
        Dim bestguy As Integer
        Dim guyRating As Integer
        Dim best As Integer
        ' winguy(0) and winguy(1) hold the best player's roster index for team 0 and team 1.
        ' winguy(2) holds the index of the team whose player is featured.
        Dim winguy(2) As Integer
        Dim strPhoto As String
        ' xm and xh map a display slot (1 to 15) to a roster index for team 0 and team 1. Slots 1
        ' to 5 are starters in a fixed position order and slots 6 and up are the bench. vsec and
        ' hsec hold bench seconds for sorting. Index 0 of each array is never used.
        Dim xm(15) As Integer
        Dim xh(15) As Integer
        Dim vsec(15) As Integer
        Dim hsec(15) As Integer
        Dim strName As String
        Dim strPM As String
        ' vs and hs are the next free bench slot for each team, starting just after the five
        ' starter slots.
        Dim vs As Integer = 6
        Dim hs As Integer = 6
        Dim strFGP As String
        Dim str3PP As String
        Dim strFTP As String
        Dim strGrid As String

        ' Only the value "H" changes behavior below, so any other value gets the end-of-game
        ' layout.
        sHalf = HelperLib.getValueFromJSDataObject(jsonObj, "sType")
        ' These totals are class fields rather than locals, so they are zeroed here; without it, a
        ' second call would add this screen's stats on top of the previous ones. The intV set ends
        ' up holding team 1's totals and the intH set holds team 0's.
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

        'normally this button is there
        'but I did this so adjusting the layout is easier with an if 0 around this area
        If sHalf = "H" Then
            ' Only the halftime screen offers a way back into play. Otherwise the slot is set to
            ' empty so that no earlier button stays on the page.
            strHTML = "<button type='button' class='ui labeled icon fluid green button' id='btnReturnGame'>"
            strHTML = strHTML & "<i class='arrow left icon'></i>"
            strHTML = strHTML & "Return To Game"
            strHTML = strHTML & "</button>"
        Else
            strHTML = ""
        End If
        ' The two top buttons go through g_webUI, while everything after them goes through the
        ' webui argument.
        g_webUI.html("#topbutton1", strHTML)


        'and a button to exit
        strHTML = "<button type='button' class='ui labeled icon fluid red button' id='btnExitGame'>"
        strHTML = strHTML & "<i class='trash alternate icon'></i>"
        strHTML = strHTML & "Quit Game"
        strHTML = strHTML & "</button>"
        g_webUI.html("#topbutton2", strHTML)


        'convert the team colors to hex
        Dim t1Color, t0Color As String
        ' PrimeColor is held as an OLE color integer. FromOle followed by ToHtml turns it into a
        ' string usable in CSS style attributes. Team 1 is drawn as the away side and team 0 as
        ' the home side throughout.
        t1Color = ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(1).PrimeColor))
        t0Color = ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(0).PrimeColor))

        'grab the end of regulation ot scores ... these shoudl be blank if regulation
        Dim OTScoreAway As String
        Dim OTScoreHome As String

        ' The score arrays are read as running totals. Index 5 holds the total at the end of the
        ' first half, index 10 the total at the end of regulation, and 11 to 15 the totals after
        ' each overtime.
        If sHalf = "H" Then
            'half time is halftime - no OT yet
            OTScoreAway = "-"
            OTScoreHome = "-"
        Else
            ' When the working half is 2, the OT column shows dashes; any other half value is
            ' treated as an overtime game.
            If mWorking.Half = 2 Then
                'where are we half
                OTScoreAway = "-"
                OTScoreHome = "-"
            Else
                'where are we in ot?
                For x As Integer = 11 To 15
                    ' The last overtime index with a positive total wins, and the cell shows
                    ' points scored after regulation. For example, with VisitorScore(10)=70,
                    ' (11)=75 and (12)=82, the away OT cell shows 12. Option Strict Off lets the
                    ' integer difference go straight into the string.
                    If mWorking.VisitorScore(x) > 0 Then OTScoreAway = mWorking.VisitorScore(x) - mWorking.VisitorScore(10)
                    If mWorking.HomeScore(x) > 0 Then OTScoreHome = mWorking.HomeScore(x) - mWorking.HomeScore(10)
                Next x
            End If
        End If


        'use div and width for division rather than floats
        'away logo and score
        strHTML = "<div class='ui column' style='width:300px; background-color:" & t1Color & "; padding-left:0; padding-top:0; padding-right:0; padding-bottom:0'>"
        ' A 300x132 box with hidden overflow crops the logo. The image is shifted up 84px so only
        ' a middle band shows.
        strHTML &= "<div style='overflow:hidden; position:relative; width:300px; height:132px'>"
        strHTML &= "<img style='position:absolute; left:0px; top:-84px' src=disk://graphics/logos/" & mTeam(1).LogoPath & ">"  'CB2023 change  <- from mascot graphic to logo
        strHTML &= "</div>"
        strHTML &= "</div>"


        strHTML &= "<div class='ui column' style='width:380px; background-color:" & t1Color & "'>"
        ' Team 1's name and current score sit on the left, right-aligned toward the center table.
        strHTML &= "<div align='right'><font size='5' color='white'>" & mTeam(1).SchoolName & " " & mTeam(1).MascotName & "</font><br><br><font size='10' color='white' face='League Spartan'>" & mWorking.ScoreAway & "</font></div>"
        strHTML &= "</div>"

        'score by half
        strHTML &= "<div class='ui column' style='width:560px'>"

        strHTML &= "<div class='ui column' style='color:white' align='center'>"
        strHTML &= "<label>Score By Half</label>"
        strHTML &= "</div>"

        ' Seven columns: a blank spacer, team abbreviations, half 1, half 2, OT, final and a blank
        ' spacer. Each column stacks its header, the away value and the home value using br tags.
        strHTML &= "<div class='ui seven column grid' style='padding-top:20px; color:white'>"

        strHTML &= "<div class='ui column'>"
        strHTML &= "</div>"

        strHTML &= "<div class='ui column'>"
        strHTML &= "<font size='2' face='League Spartan'> <br>" & UCase(mTeam(1).TeamAbbrev) & "<br>" & UCase(mTeam(0).TeamAbbrev) & "</font>"

        strHTML &= "</div>"

        strHTML &= "<div class='ui column' align='center'>"
        ' The first-half figure is the running total at index 5 as it stands.
        strHTML &= "<font size='2' face='League Spartan'>1<br>" & mWorking.VisitorScore(5) & "<br>" & mWorking.HomeScore(5) & "</font>"
        strHTML &= "</div>"
        ' At halftime the second half has not been played, so dashes are shown.
        If sHalf = "H" Then
            strHTML &= "<div class='ui column' align='center'>"
            strHTML &= "<font size='2' face='League Spartan'>2<br>-<br>-</font>"
            strHTML &= "</div>"
        Else
            strHTML &= "<div class='ui column' align='center'>"
            ' Second-half points are the regulation total minus the first-half total: 70 at index
            ' 10 and 34 at index 5 gives 36.
            strHTML &= "<font size='2' face='League Spartan'>2<br>" & mWorking.VisitorScore(10) - mWorking.VisitorScore(5) & "<br>" & mWorking.HomeScore(10) - mWorking.HomeScore(5) & "</font>"
            strHTML &= "</div>"
        End If

        'OT

        strHTML &= "<div class='ui column' align='center'>"
        strHTML &= "<font size='2' face='League Spartan'>OT<br>" & OTScoreAway & "<br>" & OTScoreHome & "</font>"
        strHTML &= "</div>"

        'Final
        strHTML &= "<div class='ui column' align='center'>"
        ' The final column uses the current scores, so it includes any overtime points.
        strHTML &= "<font size='2' face='League Spartan'>F<br>" & mWorking.ScoreAway & "<br>" & mWorking.ScoreHome & "</font>"
        strHTML &= "</div>"

        strHTML &= "<div class='ui column'>"

        strHTML &= "</div>"
        strHTML &= "</div>"
        strHTML &= "</div>"

        'home score and logo
        strHTML &= "<div class='ui column' style='width:380px; background-color:" & t0Color & "'>"
        ' The home side mirrors the away block, with the text left-aligned and the logo on the far
        ' right.
        strHTML &= "<div align='left'><font size='5' color='white'>" & mTeam(0).SchoolName & " " & mTeam(0).MascotName & "</font><br><br><font size='10' color='white' face='League Spartan'>" & mWorking.ScoreHome & "</font></div>"
        strHTML &= "</div>"
        strHTML &= "<div class='ui column' style='width:300px; background-color:" & t0Color & ";  padding-left:0; padding-top:0; padding-right:0; padding-bottom:0'>"
        strHTML &= "<div style='overflow:hidden; position:relative; width:300px; height:132px'>"
        strHTML &= "<img style='position:absolute; left:0px; top:-84px' src=disk://graphics/logos/" & mTeam(0).LogoPath & ">"  'CB2023 change     <- from mascot graphic to logo
        strHTML &= "</div>"
        strHTML &= "</div>"

        webui.html("#boxscorebanner", strHTML)

        'find player of the half or game depending on which half
        For i = 0 To 1
            ' For each team the rating is 2*points + offensive rebounds + defensive rebounds +
            ' assists + 2*steals + 2*blocks. For example, 10 points, 4 rebounds, 3 assists, 1
            ' steal and 0 blocks gives 20+4+3+2 = 29.
            best = 0
            For j = 1 To mTeam(i).NumPlayers
                guyRating = 0
                guyRating = (mStats(i, j).Points * 2) + mStats(i, j).ORebs + mStats(i, j).DRebs + mStats(i, j).Assists + (mStats(i, j).Steals * 2) + (mStats(i, j).Blocks * 2)
                ' The comparison is strictly greater, so on equal ratings the earlier roster index
                ' is kept. Because best starts at 0, a player rated 0 is never selected here.
                If guyRating > best Then
                    bestguy = j
                    best = guyRating
                End If

            Next j
            'winguy index i is the team, value is at the player index in that team
            winguy(i) = bestguy
        Next i

        'student winguy(team) can be working with a tie in the game score
        'we will say it is the home (cardinals are home, bears are visitor)
        If mWorking.ScoreHome > mWorking.ScoreAway Then
            ' Team 0 is featured only when strictly ahead; a tied score features team 1.
            winguy(2) = 0
            strTeamColor = t0Color
        Else
            winguy(2) = 1
            strTeamColor = t1Color
        End If

        'new logic (V9) to handle a/f/cm
        i = winguy(2)
        ' GamePlayType 0 or 100 takes the jersey from a file named by the team's LogoPath, checked
        ' on disk. Other values take the jersey name from the team list entry for the team's
        ' TeamID.
        If GamePlayType = 0 Or GamePlayType = 100 Then

            'couch manager or ai working and we need to get a jersey - a/f and cm versions
            If mPlayers(i, winguy(i)).Photo.Substring(0, 4) = "fac/" Or mPlayers(i, winguy(i)).Photo = "default.png" Then

                'this version working
                If fileExists(My.Application.Info.DirectoryPath & "/graphics/players/jerseys/" & mTeam(i).LogoPath) Then
                    ' Only photos under fac/ or the default image get a jersey overlay. The
                    ' team-specific jersey is used when that file exists under the application
                    ' folder; otherwise FA.png is used.
                    strPhoto = "disk://graphics/players/jerseys/" & mTeam(i).LogoPath
                Else

                    'this is the new version for fa
                    strPhoto = "disk://graphics/players/jerseys/FA.png"
                End If
            Else
                'this player is not using a face/fa photo so set to null that next code will not use a jersey
                strPhoto = Nothing
            End If
        Else
            'human manager - if this player's photo has a face/freeagent photo
            If mPlayers(i, winguy(i)).Photo.Substring(0, 4) = "fac/" Or mPlayers(i, winguy(i)).Photo = "default.png" Then

                'we need to link them to which jersey to show
                strPhoto = "disk://graphics/players/jerseys/" & TeamList(mTeam(i).TeamID).GetLogoPath()

            Else
                'this player is not using a face/fa photo so set to null that next code will not use a jersey
                strPhoto = Nothing
            End If
        End If
        ' Only the heading wording depends on the mode. The numbers shown are whatever mStats
        ' holds at the time of the call.
        If sHalf = "H" Then strHTML = "<h2 style='color:#D5D6D7'>Player of the Half</h2>" Else strHTML = "<h2 style='color:#D5D6D7'>Player of the Game</h2>"
        strHTML &= "<div class='ui two column grid'>"

        'alter namespace for new photo size but use xl logos at full size of 300
        strHTML &= "<div class='ui column' style='width:155px'>"
        strHTML &= "<div class='image' style='max-width:185px; max-height:135px;'>"
        ' parent stacks two layers, the player photo in imgPhoto and the jersey in imgClothes.
        ' When strPhoto is Nothing it concatenates as an empty string, so the clothes image gets
        ' an empty src.
        strHTML &= "<div class='parent'>"
        strHTML &= "<div class='imgPhoto'>"
        strHTML &= "<image src='disk://graphics/players/" & mPlayers(i, winguy(i)).Photo & "' style='max-width:185px; max-height:135px';>"
        strHTML &= "</div>"
        strHTML &= "<div class='imgClothes'>"
        strHTML &= "<image src='" & strPhoto & "' style='max-width:185px; max-height:135px'>"
        strHTML &= "</div>"
        strHTML &= "</div>"
        strHTML &= "</div>"
        strHTML &= "</div>"
        strHTML &= "<div class='ui column' style='width:350px; color:#D5D6D7'>"
        strHTML &= "<font size='4'><b>" & mPlayers(i, winguy(i)).FirstName & " " & mPlayers(i, winguy(i)).LastName & "</b></font><br>"
        strHTML &= "<font size='3'>" & ConvertFullPosition(mPlayers(i, winguy(i)).Position) & "</font><br><br>"
        strHTML &= "<b class='item'><div class='ui horizontal label' style='background-color:" & strTeamColor & "; color:white'>Points</div>" & mStats(i, winguy(i)).Points & "</b>&nbsp;&nbsp;&nbsp;&nbsp;"
        strHTML &= "<b class='item'><div class='ui horizontal label' style='background-color:" & strTeamColor & "; color:white'>Assists</div>" & mStats(i, winguy(i)).Assists & "</b>&nbsp;&nbsp;&nbsp;&nbsp;"
        ' Plus binds tighter than the ampersand, so the two rebound counts are added as numbers
        ' before joining the string.
        strHTML &= "<b class='item'><div class='ui horizontal label' style='background-color:" & strTeamColor & "; color:white'>Rebounds</div>" & mStats(i, winguy(i)).DRebs + mStats(i, winguy(i)).ORebs & "</b><br><br>"
        strHTML &= "&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;<b class='item'><div class='ui horizontal label' style='background-color:" & strTeamColor & "; color:white'>Blocks</div>" & mStats(i, winguy(i)).Blocks & "</b>&nbsp;&nbsp;&nbsp;&nbsp;"
        strHTML &= "<b class='item'><div class='ui horizontal label' style='background-color:" & strTeamColor & "; color:white'>Steals</div>" & mStats(i, winguy(i)).Steals & "</b>"
        strHTML &= "</div>"
        strHTML &= "</div>"

        ' A copy of the featured team's logo at opacity 0.1, pinned to a fixed screen position and
        ' cropped to 300x170.
        strHTML &= "<div style='overflow:hidden; position:fixed; top:836px; left:335px; width:300px; height:170px'>"
        strHTML &= "<img style='position:absolute; opacity:0.1; left:0px; top:-65px' src=disk://graphics/logos/" & mTeam(i).LogoPath & ">"  'CB2023 change  <- from mascot graphic to logo
        strHTML &= "</div>"

        webui.html("#playerofgame", strHTML)

        'player data movement to arrays starts here

        For s = 1 To 15
            ' A 0 in xm or xh marks an empty slot. Seconds of -1 make empty bench slots sort below
            ' any real player, even one with 0 seconds.
            xm(s) = 0
            xh(s) = 0
            vsec(s) = -1
            hsec(s) = -1
        Next s

        'move starting visitors to top of arrays
        For j = 1 To mTeam(0).NumPlayers
            ' Starters are placed by StartingPosition so the table lists positions in the order 4,
            ' 3, 5, 1, 2: slot 1 holds position 4, slot 2 holds position 3, and so on. Every other
            ' player fills slots 6 and up in roster order, with their seconds copied for sorting.
            If mStats(0, j).StartingPosition = 1 Then
                xm(4) = j
            ElseIf mStats(0, j).StartingPosition = 2 Then
                xm(5) = j
            ElseIf mStats(0, j).StartingPosition = 3 Then
                xm(2) = j
            ElseIf mStats(0, j).StartingPosition = 4 Then
                xm(1) = j
            ElseIf mStats(0, j).StartingPosition = 5 Then
                xm(3) = j
            Else
                xm(vs) = j
                vsec(vs) = mStats(0, j).SecondsPlayed
                vs = vs + 1
            End If
        Next j
        'move starting hometors to top of arrays
        For j = 1 To mTeam(1).NumPlayers
            ' Team 1 uses the same placement, filling xh and hsec.
            If mStats(1, j).StartingPosition = 1 Then
                xh(4) = j
            ElseIf mStats(1, j).StartingPosition = 2 Then
                xh(5) = j
            ElseIf mStats(1, j).StartingPosition = 3 Then
                xh(2) = j
            ElseIf mStats(1, j).StartingPosition = 4 Then
                xh(1) = j
            ElseIf mStats(1, j).StartingPosition = 5 Then
                xh(3) = j
            Else
                xh(hs) = j
                hsec(hs) = mStats(1, j).SecondsPlayed
                hs = hs + 1
            End If
        Next j


        'this part will now sort the array by seconds played in descending order
        For j = 6 To mTeam(0).NumPlayers
            For k = 6 To mTeam(0).NumPlayers - 1
                If vsec(k) < vsec(k + 1) Then
                    'we have two to swap
                    s = vsec(k)
                    vsec(k) = vsec(k + 1)
                    vsec(k + 1) = s
                    'double swap the players
                    s = xm(k)
                    xm(k) = xm(k + 1)
                    xm(k + 1) = s
                End If
            Next k
        Next j

        ' Team 1's bench is sorted the same way on hsec and xh.
        For j = 6 To mTeam(1).NumPlayers
            For k = 6 To mTeam(1).NumPlayers - 1
                If hsec(k) < hsec(k + 1) Then
                    'we have two to swap
                    s = hsec(k)
                    hsec(k) = hsec(k + 1)
                    hsec(k + 1) = s
                    'double swap the players
                    s = xh(k)
                    xh(k) = xh(k + 1)
                    xh(k + 1) = s
                End If
            Next k
        Next j

        ' The header has 15 columns, the name plus 14 stats, which the DNP row's colspan of 14
        ' matches.
        strHTML = "<thead><tr align='right'><th><div class='bsleft'>STARTERS</div></th><th>MIN</th><th>FG</th><th>3PT</th><th>FT</th><th>OREB</th><th>DREB</th><th>REB</th><th>AST</th><th>STL</th><th>BLK</th><th>TO</th><th>PF</th><th>PTS</th><th>+/-</th></tr></thead>"
        strHTML &= "<tbody>"

        ' Team 1's starters are written to the away starters table. Their stats go into the intV
        ' totals here, before the away bench table prints the TEAM row.
        For i = 1 To 5
            ' The name is the first letter of the first name, a period and a space, then the last
            ' name.
            strName = mPlayers(1, xh(i)).FirstName.Substring(0, 1) & ". " & mPlayers(1, xh(i)).LastName
            With mStats(1, xh(i))
                'norm pm
                If .OnFloor >= 0 Then
                    ' Zero and positive plus/minus values get an explicit plus sign, so 0 shows as
                    ' "+0". Negative values already carry their minus sign through the implicit
                    ' conversion.
                    strPM = "+" & .OnFloor
                Else
                    strPM = .OnFloor
                End If
                ' Minutes round up: Int((s + 59) / 60) gives 1 for 1 to 60 seconds, 2 for 61
                ' seconds, and 0 only for 0 seconds.
                strHTML &= "<tr align='right'><td><div class='bsleft'>" & strName & "</div></td><td>" & Int((.SecondsPlayed + 59) / 60) & "</td><td>" & .FGM & "-" & .FGA & "</td><td>" & .FGM3 & "-" & .FGA3 & "</td><td>" & .FTM & "-" & .FTA & "</td><td>" & .ORebs & "</td><td>" & .DRebs & "</td><td>" & .ORebs + .DRebs & "</td><td>" & .Assists & "</td><td>" & .Steals & "</td><td>" & .Blocks & "</td><td>" & .Turnovers & "</td><td>" & .Fouls & "</td><td>" & .Points & "</td><td>" & strPM & "</td></tr>"
                'update totals 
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
        Next i

        strHTML &= "</tbody>"

        ' Starters and bench go to separate elements. The away TEAM and percentage rows appear
        ' only in the bench element, but they include the starters added above.
        webui.html("#awaysboxgrid", strHTML)


        strHTML = "<thead><tr align='right'><th><div class='bsleft'>BENCH</div></th><th>MIN</th><th>FG</th><th>3PT</th><th>FT</th><th>OREB</th><th>DREB</th><th>REB</th><th>AST</th><th>STL</th><th>BLK</th><th>TO</th><th>PF</th><th>PTS</th><th>+/-</th></tr></thead>"
        strHTML &= "<tbody>"

        For i = 6 To mTeam(1).NumPlayers
            ' A 0 in a bench slot means no player was placed there, so the slot is skipped.
            If xh(i) > 0 Then
                strName = mPlayers(1, xh(i)).FirstName.Substring(0, 1) & ". " & mPlayers(1, xh(i)).LastName
                With mStats(1, xh(i))
                    ' A bench player with no seconds gets a DNP row and adds nothing to the
                    ' totals.
                    If .SecondsPlayed > 0 Then

                        'norm pm
                        If .OnFloor >= 0 Then
                            strPM = "+" & .OnFloor
                        Else
                            strPM = .OnFloor
                        End If
                        strHTML &= "<tr align='right'><td><div class='bsleft'>" & strName & "</div></td><td>" & Int((.SecondsPlayed + 59) / 60) & "</td><td>" & .FGM & "-" & .FGA & "</td><td>" & .FGM3 & "-" & .FGA3 & "</td><td>" & .FTM & "-" & .FTA & "</td><td>" & .ORebs & "</td><td>" & .DRebs & "</td><td>" & .ORebs + .DRebs & "</td><td>" & .Assists & "</td><td>" & .Steals & "</td><td>" & .Blocks & "</td><td>" & .Turnovers & "</td><td>" & .Fouls & "</td><td>" & .Points & "</td><td>" & strPM & "</td></tr>"

                        'update totals 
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
                        strHTML &= "<tr align='center'><td><div class='bsleft'>" & strName & "</div></td><td colspan='14'>DNP - Coach's Decision</td></tr>"
                    End If
                End With
            End If
        Next i

        'write in team totals
        strHTML &= "<tr style='font-weight:bold' align='right'><td><div class='bsleft'>TEAM</div></td><td></td><td>" & intVFGM & "-" & intVFGA & "</td><td>" & intV3PM & "-" & intV3PA & "</td><td>" & intVFTM & "-" & intVFTA & "</td><td>" & intVORebs & "</td><td>" & intVDRebs & "</td><td>" & intVORebs + intVDRebs & "</td><td>" & intVAssists & "</td><td>" & intVSteals & "</td><td>" & intVBlocks & "</td><td>" & intVTurnovers & "</td><td>" & intVFouls & "</td><td>" & intVPoints & "</td><td></td></tr>"

        'write in percentate row
        If intVFGA = 0 Then
            strFGP = "-"
        Else
            ' Format "00.0" pads the whole part to at least two digits: 27 of 60 gives "45.0%", 1
            ' of 20 gives "05.0%" and 5 of 9 gives "55.6%". Zero attempts print a dash instead of
            ' dividing by zero.
            strFGP = Format(((intVFGM / intVFGA) * 100), "00.0") & "%"
        End If
        If intV3PA = 0 Then
            str3PP = "-"
        Else
            str3PP = Format(((intV3PM / intV3PA) * 100), "00.0") & "%"
        End If
        If intVFTA = 0 Then
            strFTP = "-"
        Else
            strFTP = Format(((intVFTM / intVFTA) * 100), "00.0") & "%"
        End If
        ' The percentages sit under the FG, 3PT and FT columns, with the first two cells left
        ' blank.
        strHTML &= "<tr style='font-weight:bold' align='right'><td></td><td></td><td>" & strFGP & "</td><td>" & str3PP & "</td><td>" & strFTP & "</td><td colspan='11'></td></tr>"


        strHTML &= "</tbody>"
        webui.html("#awaybboxgrid", strHTML)


        strHTML = "<thead><tr align='right'><th><div class='bsleft'>STARTERS</div></th><th>MIN</th><th>FG</th><th>3PT</th><th>FT</th><th>OREB</th><th>DREB</th><th>REB</th><th>AST</th><th>STL</th><th>BLK</th><th>TO</th><th>PF</th><th>PTS</th><th>+/-</th></tr></thead>"
        strHTML &= "<tbody>"

        ' Team 0's tables mirror the away ones, using xm and the intH totals, and are written to
        ' the home elements.
        For i = 1 To 5
            strName = mPlayers(0, xm(i)).FirstName.Substring(0, 1) & ". " & mPlayers(0, xm(i)).LastName
            With mStats(0, xm(i))
                'norm pm
                If .OnFloor >= 0 Then
                    strPM = "+" & .OnFloor
                Else
                    strPM = .OnFloor
                End If
                strHTML &= "<tr align='right'><td><div class='bsleft'>" & strName & "</div></td><td>" & Int((.SecondsPlayed + 59) / 60) & "</td><td>" & .FGM & "-" & .FGA & "</td><td>" & .FGM3 & "-" & .FGA3 & "</td><td>" & .FTM & "-" & .FTA & "</td><td>" & .ORebs & "</td><td>" & .DRebs & "</td><td>" & .ORebs + .DRebs & "</td><td>" & .Assists & "</td><td>" & .Steals & "</td><td>" & .Blocks & "</td><td>" & .Turnovers & "</td><td>" & .Fouls & "</td><td>" & .Points & "</td><td>" & strPM & "</td></tr>"


                'update totals 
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
        Next i

        strHTML &= "</tbody>"
        webui.html("#homesboxgrid", strHTML)

        strHTML = "<thead><tr align='right'><th><div class='bsleft'>BENCH</div></th><th>MIN</th><th>FG</th><th>3PT</th><th>FT</th><th>OREB</th><th>DREB</th><th>REB</th><th>AST</th><th>STL</th><th>BLK</th><th>TO</th><th>PF</th><th>PTS</th><th>+/-</th></tr></thead>"
        strHTML &= "<tbody>"

        ' The same slot skip and DNP handling apply to team 0's bench.
        For i = 6 To mTeam(0).NumPlayers
            If xm(i) > 0 Then
                strName = mPlayers(0, xm(i)).FirstName.Substring(0, 1) & ". " & mPlayers(0, xm(i)).LastName
                With mStats(0, xm(i))
                    If .SecondsPlayed > 0 Then

                        'norm pm
                        If .OnFloor >= 0 Then
                            strPM = "+" & .OnFloor
                        Else
                            strPM = .OnFloor
                        End If
                        strHTML &= "<tr align='right'><td><div class='bsleft'>" & strName & "</div></td><td>" & Int((.SecondsPlayed + 59) / 60) & "</td><td>" & .FGM & "-" & .FGA & "</td><td>" & .FGM3 & "-" & .FGA3 & "</td><td>" & .FTM & "-" & .FTA & "</td><td>" & .ORebs & "</td><td>" & .DRebs & "</td><td>" & .ORebs + .DRebs & "</td><td>" & .Assists & "</td><td>" & .Steals & "</td><td>" & .Blocks & "</td><td>" & .Turnovers & "</td><td>" & .Fouls & "</td><td>" & .Points & "</td><td>" & strPM & "</td></tr>"

                        'update totals 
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
                        strHTML &= "<tr align='center'><td><div class='bsleft'>" & strName & "</div></td><td colspan='14'>DNP - Coach's Decision</td></tr>"
                    End If
                End With
            End If
        Next i

        'write in team totals
        strHTML &= "<tr style='font-weight:bold' align='right'><td><div class='bsleft'>TEAM</div></td><td></td><td>" & intHFGM & "-" & intHFGA & "</td><td>" & intH3PM & "-" & intH3PA & "</td><td>" & intHFTM & "-" & intHFTA & "</td><td>" & intHORebs & "</td><td>" & intHDRebs & "</td><td>" & intHORebs + intHDRebs & "</td><td>" & intHAssists & "</td><td>" & intHSteals & "</td><td>" & intHBlocks & "</td><td>" & intHTurnovers & "</td><td>" & intHFouls & "</td><td>" & intHPoints & "</td><td></td></tr>"

        'write in percentate row
        If intHFGA = 0 Then
            strFGP = "-"
        Else
            ' The home percentages use the same padding and dash rule as the away ones.
            strFGP = Format(((intHFGM / intHFGA) * 100), "00.0") & "%"
        End If
        If intH3PA = 0 Then
            str3PP = "-"
        Else
            str3PP = Format(((intH3PM / intH3PA) * 100), "00.0") & "%"
        End If
        If intHFTA = 0 Then
            strFTP = "-"
        Else
            strFTP = Format(((intHFTM / intHFTA) * 100), "00.0") & "%"
        End If
        strHTML &= "<tr style='font-weight:bold' align='right'><td></td><td></td><td>" & strFGP & "</td><td>" & str3PP & "</td><td>" & strFTP & "</td><td colspan='11'></td></tr>"

        strHTML &= "</tbody>"
        webui.html("#homebboxgrid", strHTML)

        'build bottom line before ot and 2HL here
        strGrid = "<b class='item'><div class='ui black horizontal label'>Lead Changes</div>" & mWorking.LeadChanges & "</b>" 'CB2022 change - Added the Lead Change and Times Tied box score
        strGrid &= "&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;"
        strGrid &= "<b class='item'><div class='ui black horizontal label'>Times Tied</div>" & mWorking.Ties & "</b>"
        strGrid &= "&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;"
        strGrid &= "<b class='item'><div class='ui black horizontal label'>Largest Leads</div>" & mTeam(1).TeamAbbrev & " : " & mTeam(1).BiggestLead & " / " & mTeam(0).TeamAbbrev & " : " & mTeam(0).BiggestLead & "</b>"
        webui.html("#bottomline", strGrid)


        ' team1 is mTeam(1), the away side, and team2 is mTeam(0). The entries pair points in the
        ' paint, second-chance points and fast-break points with each team's HTML color.
        msg.Add("team1", mTeam(1).TeamAbbrev)
        msg.Add("team2", mTeam(0).TeamAbbrev)
        msg.Add("team1pip", mTeam(1).PointsInPaint)
        msg.Add("team2pip", mTeam(0).PointsInPaint)
        msg.Add("team1scp", mTeam(1).SecondChancePoints)
        msg.Add("team2scp", mTeam(0).SecondChancePoints)
        msg.Add("team1fbp", mTeam(1).FastBreakPoints)
        msg.Add("team2fbp", mTeam(0).FastBreakPoints)
        msg.Add("team1color", ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(1).PrimeColor)))
        msg.Add("team2color", ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(0).PrimeColor)))

        'If auto pause is on, then you really just saw another stop
        'same for autosim - clicking the return button from halftime may result in sim to end
        If bAutoStop Then PauseAtStops = False

        ' The dictionary is the only value returned; every other result has already been written
        ' into the page.
        Return msg

    End Function


End Class
