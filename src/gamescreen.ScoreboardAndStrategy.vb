' Copies the live game state into the web page through g_webUI, either by setting element HTML or
' by calling page JavaScript functions. The state lives in the shared arrays mWorking, mTeam,
' mCoach, mPlayers, mInGame, mInGameStats and mStats, with team index 0 as home and 1 as away, and
' on-floor slots numbered 1 to 5. UpdateScoreboard redraws the clock, score, fouls, bonus,
' possession, momentum, jersey numbers, team totals and timeout buttons. It also writes back to
' state: it recomputes each team's TeamOffense and TeamDefense from the five players on the floor,
' and it clamps the shot clock. The three loadUpdateToStrategy functions fill the offense, defense
' and matchup strategy pages and return Nothing.
Imports System.Text
Partial Public Class gamescreen
    Inherits ElectricUI.BasePageHandler
    Implements ElectricUI.ICustomPageBackground

    ''' <summary>
    ''' Refreshes every scoreboard element on each call; the team ratings are rebuilt from raw
    ''' player ratings each time, so the away-team scaling below is applied to fresh averages and
    ''' does not compound across calls.
    ''' </summary>
    Public Sub UpdateScoreboard()
        g_webUI.html("#awayscore", mWorking.ScoreAway & "", False)
        g_webUI.html("#homescore", mWorking.ScoreHome & "", False)
        ' Minutes are not padded but seconds are, so 3 minutes 5 seconds shows as "3:05".
        g_webUI.html("#gameclock", mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), False)
        ' The clamp changes mWorking itself, not just the display, so a negative shot clock is
        ' stored as 0 from here on.
        If mWorking.ShotClock < 0 Then mWorking.ShotClock = 0
        g_webUI.html("#shotclock", mWorking.ShotClock & "", False)
        g_webUI.html("#awaytimeouts", "TO : " & mWorking.AwayFullTimeOuts & " (F) - " & mWorking.Away30sTimeOuts & " (30)", False)
        g_webUI.html("#hometimeouts", "TO : " & mWorking.HomeFullTimeOuts & " (F) - " & mWorking.Home30sTimeOuts & " (30)", False)

        ' Any Half value other than 1 or 2 shows OVERTIME, including 0 or values above 2.
        If mWorking.Half = 1 Then
            g_webUI.html("#quarter", "1ST HALF", False)
        ElseIf mWorking.Half = 2 Then
            g_webUI.html("#quarter", "2ND HALF", False)
        Else
            g_webUI.html("#quarter", "OVERTIME", False)
        End If

        g_webUI.html("#homefouls", "TF : " & mWorking.TeamFoulsHome, False)
        g_webUI.html("#awayfouls", "TF : " & mWorking.TeamFoulsAway, False)

        ' The team's own bonus flag decides whether any text appears; the opponent's team fouls
        ' only choose the label, with 10 or more giving BONUS+. The home label therefore reads
        ' TeamFoulsAway, and the away label reads TeamFoulsHome.
        If mWorking.BonusHome Then
            If mWorking.TeamFoulsAway >= 10 Then
                g_webUI.html("#homebonus", "BONUS+", False)
            Else
                g_webUI.html("#homebonus", "BONUS", False)
            End If
        Else
            g_webUI.html("#homebonus", "", False)
        End If
        If mWorking.BonusAway Then
            If mWorking.TeamFoulsHome >= 10 Then
                g_webUI.html("#awaybonus", "BONUS+", False)
            Else
                g_webUI.html("#awaybonus", "BONUS", False)
            End If
        Else
            g_webUI.html("#awaybonus", "", False)
        End If
        ' A PossessionArrow of 0 points the arrow to home; every other value points it to away.
        If mWorking.PossessionArrow = 0 Then
            g_webUI.executeJavaScript("vbHomePoss()")
        Else
            g_webUI.executeJavaScript("vbAwayPoss()")
        End If

        'update momentum graph
        Dim iMomentum As Integer

        ' Momentum is scaled so that 20 fills the graph: 7 gives Int(7/20*100) = 35, and 25 gives
        ' 125, which is capped at 100. A positive value names mTeam(0) and a negative value names
        ' mTeam(1), using its absolute size.
        If mWorking.Momentum > 0 Then
            iMomentum = Int(mWorking.Momentum / 20 * 100)
            If iMomentum > 100 Then iMomentum = 100
            g_webUI.executeJavaScript("vbUpdateMomentum(" & iMomentum & ")")
            g_webUI.html("#momentumteam", "<font size='1' color='white'>Momentum : " & mTeam(0).SchoolName & "</font>", False)
        ElseIf mWorking.Momentum < 0 Then
            iMomentum = Int((mWorking.Momentum * -1) / 20 * 100)
            If iMomentum > 100 Then iMomentum = 100
            g_webUI.executeJavaScript("vbUpdateMomentum(" & iMomentum & ")")
            g_webUI.html("#momentumteam", "<font size='1' color='white'>Momentum : " & mTeam(1).SchoolName & "</font>", False)
        Else
            g_webUI.executeJavaScript("vbUpdateMomentum(0)")
            g_webUI.html("#momentumteam", "<font size='1' color='white'>Momentum : None</font>", False)
        End If
        ' UpdateGameScreenStats runs before the jersey labels and team totals below are written.
        UpdateGameScreenStats()

        'display jersey numbers for pbp screen
        Dim t As Integer

        ' For each roster player, the five on-floor slots are scanned for a matching PlayerID, and
        ' the matching slot's label gets that player's jersey. A slot with no matching roster
        ' player keeps whatever label it showed before.
        For t = 1 To mTeam(0).NumPlayers
            For i = 1 To 5
                If mPlayers(0, t).PlayerID = mInGame(0, i).PlayerID Then
                    g_webUI.html("#labHomeNumber" & i, mPlayers(0, t).JerseyNumber & "", False)
                End If
            Next
        Next
        For t = 1 To mTeam(1).NumPlayers
            For i = 1 To 5
                If mPlayers(1, t).PlayerID = mInGame(1, i).PlayerID Then
                    g_webUI.html("#labAwayNumber" & i, mPlayers(1, t).JerseyNumber & "", False)
                End If
            Next
        Next

        ' info is reused as a running sum, first for the rating averages and then for each team
        ' total, so it is reset to 0 before every block.
        Dim info As Integer
        Dim found As Boolean
        Dim j As Integer

        'tournament mode
        If Tournament = True Then
            ' Both modes take the truncated average of the five on-floor players' ratings; for
            ' example, Defender ratings 60, 70, 80, 75 and 66 sum to 351, and Int(351/5) gives 70.
            ' Tournament mode stops there for both teams.
            info = 0
            For i = 1 To 5
                info = info + mInGame(0, i).Rating_Defender
            Next
            mTeam(0).TeamDefense = Int(info / 5)
            info = 0
            For i = 1 To 5
                info = info + mInGame(1, i).Rating_Defender
            Next
            mTeam(1).TeamDefense = Int(info / 5)
            info = 0
            For i = 1 To 5
                info = info + mInGame(0, i).Rating_Scoring
            Next
            mTeam(0).TeamOffense = Int(info / 5)
            info = 0
            For i = 1 To 5
                info = info + mInGame(1, i).Rating_Scoring
            Next
            mTeam(1).TeamOffense = Int(info / 5)
        Else
            'non-tournament mode
            info = 0
            For i = 1 To 5
                info = info + mInGame(0, i).Rating_Defender
            Next
            mTeam(0).TeamDefense = Int(info / 5)
            info = 0
            For i = 1 To 5
                info = info + mInGame(1, i).Rating_Defender
            Next
            mTeam(1).TeamDefense = Int(info / 5)
            info = 0
            For i = 1 To 5
                info = info + mInGame(0, i).Rating_Scoring
            Next
            mTeam(0).TeamOffense = Int(info / 5)
            info = 0
            For i = 1 To 5
                info = info + mInGame(1, i).Rating_Scoring
            Next
            mTeam(1).TeamOffense = Int(info / 5)
            ' Outside tournament mode only the away team is scaled, based on its offense relative
            ' to home. With away 80 and home 60 the ratio is 1.33, so away offense becomes Int(56)
            ' = 56 and defense is cut by 15%. A ratio under 0.75 multiplies by 1, leaving both
            ' values unchanged, and anything between scales both by 0.9.
            If mTeam(1).TeamOffense / mTeam(0).TeamOffense >= 1.25 Then
                mTeam(1).TeamOffense = Int(mTeam(1).TeamOffense * 0.7)
                mTeam(1).TeamDefense = Int(mTeam(1).TeamDefense * 0.85)
            ElseIf mTeam(1).TeamOffense / mTeam(0).TeamOffense < 0.75 Then
                mTeam(1).TeamOffense = Int(mTeam(1).TeamOffense * 1)
                mTeam(1).TeamDefense = Int(mTeam(1).TeamDefense * 1)
            Else
                mTeam(1).TeamOffense = Int(mTeam(1).TeamOffense * 0.9)
                mTeam(1).TeamDefense = Int(mTeam(1).TeamDefense * 0.9)
            End If
        End If

        ' Each team total walks roster slots 1 to 15, always 15 whatever NumPlayers is. A player
        ' found on the floor contributes the in-game stat line for the matching slot j, and any
        ' other player contributes mStats by roster index. With unique PlayerIDs, each player is
        ' counted from exactly one source.
        For t = 0 To 1
            info = 0
            For i = 1 To 15
                found = False
                For j = 1 To 5 'are they in the game?
                    If mPlayers(t, i).PlayerID = mInGame(t, j).PlayerID Then
                        found = True
                        info = info + mInGameStats(t, j).Assists
                    End If
                Next
                If found = False Then
                    info = info + mStats(t, i).Assists
                End If
            Next
            g_webUI.html("#labassists" & t, "Assists : " & info, False)
        Next

        ' Same two-source total as assists, using offensive rebounds.
        For t = 0 To 1
            info = 0
            For i = 1 To 15
                found = False
                For j = 1 To 5 'are they in the game?
                    If mPlayers(t, i).PlayerID = mInGame(t, j).PlayerID Then
                        found = True
                        info = info + mInGameStats(t, j).ORebs
                    End If
                Next
                If found = False Then
                    info = info + mStats(t, i).ORebs
                End If
            Next
            g_webUI.html("#laboffrebs" & t, "Off Rebounds : " & info, False)
        Next
        ' Total rebounds add DRebs and ORebs, both taken from the same source the player was
        ' counted from.
        For t = 0 To 1
            info = 0
            For i = 1 To 15
                found = False
                For j = 1 To 5 'are they in the game?
                    If mPlayers(t, i).PlayerID = mInGame(t, j).PlayerID Then
                        found = True
                        info = info + (mInGameStats(t, j).DRebs + mInGameStats(t, j).ORebs)
                    End If
                Next
                If found = False Then
                    info = info + (mStats(t, i).DRebs + mStats(t, i).ORebs)
                End If
            Next
            g_webUI.html("#labrebs" & t, "Total Rebounds : " & info, False)
        Next
        For t = 0 To 1
            info = 0
            For i = 1 To 15
                found = False
                For j = 1 To 5 'are they in the game?
                    If mPlayers(t, i).PlayerID = mInGame(t, j).PlayerID Then
                        found = True
                        info = info + mInGameStats(t, j).Blocks
                    End If
                Next
                If found = False Then
                    info = info + mStats(t, i).Blocks
                End If
            Next
            g_webUI.html("#labblocks" & t, "Blocks : " & info, False)
        Next
        For t = 0 To 1
            info = 0
            For i = 1 To 15
                found = False
                For j = 1 To 5 'are they in the game?
                    If mPlayers(t, i).PlayerID = mInGame(t, j).PlayerID Then
                        found = True
                        info = info + mInGameStats(t, j).Steals
                    End If
                Next
                If found = False Then
                    info = info + mStats(t, i).Steals
                End If
            Next
            g_webUI.html("#labsteals" & t, "Steals : " & info, False)
        Next
        For t = 0 To 1
            info = 0
            For i = 1 To 15
                found = False
                For j = 1 To 5 'are they in the game?
                    If mPlayers(t, i).PlayerID = mInGame(t, j).PlayerID Then
                        found = True
                        info = info + mInGameStats(t, j).Turnovers
                    End If
                Next
                If found = False Then
                    info = info + mStats(t, i).Turnovers
                End If
            Next
            g_webUI.html("#labturnovers" & t, "Turnovers : " & info, False)
        Next
        ' info collects attempts and infos collects makes, and the label reads made-attempted. For
        ' example, 12 makes on 30 attempts shows "12-30" and a percentage of Format(0.4, ".000") =
        ' ".400". Zero attempts skips the division and shows .000.
        For t = 0 To 1
            info = 0
            Dim infos As Integer = 0
            For i = 1 To 15
                found = False
                For j = 1 To 5 'are they in the game?
                    If mPlayers(t, i).PlayerID = mInGame(t, j).PlayerID Then
                        found = True
                        info = info + mInGameStats(t, j).FGA
                        infos = infos + mInGameStats(t, j).FGM
                    End If
                Next
                If found = False Then
                    info = info + mStats(t, i).FGA
                    infos = infos + mStats(t, i).FGM
                End If
            Next
            g_webUI.html("#labfg" & t, "Field Goals : " & infos & "-" & info, False)
            If info > 0 Then
                g_webUI.html("#labfgpct" & t, "Field Goal Pct : " & Format(infos / info, ".000"), False)
            Else
                g_webUI.html("#labfgpct" & t, "Field Goal Pct : .000", False)
            End If
        Next
        ' Free throws use the same made-attempted layout and the same zero-attempt guard as field
        ' goals.
        For t = 0 To 1
            info = 0
            Dim infos As Integer = 0
            For i = 1 To 15
                found = False
                For j = 1 To 5 'are they in the game?
                    If mPlayers(t, i).PlayerID = mInGame(t, j).PlayerID Then
                        found = True
                        info = info + mInGameStats(t, j).FTA
                        infos = infos + mInGameStats(t, j).FTM
                    End If
                Next
                If found = False Then
                    info = info + mStats(t, i).FTA
                    infos = infos + mStats(t, i).FTM
                End If
            Next
            g_webUI.html("#labft" & t, "Free Throws : " & infos & "-" & info, False)
            If info > 0 Then
                g_webUI.html("#labftpct" & t, "Free Throw Pct : " & Format(infos / info, ".000"), False)
            Else
                g_webUI.html("#labftpct" & t, "Free Throw Pct : .000", False)
            End If
        Next
        ' Three pointers use the same made-attempted layout and the same zero-attempt guard as
        ' field goals.
        For t = 0 To 1
            info = 0
            Dim infos As Integer = 0
            For i = 1 To 15
                found = False
                For j = 1 To 5 'are they in the game?
                    If mPlayers(t, i).PlayerID = mInGame(t, j).PlayerID Then
                        found = True
                        info = info + mInGameStats(t, j).FGA3
                        infos = infos + mInGameStats(t, j).FGM3
                    End If
                Next
                If found = False Then
                    info = info + mStats(t, i).FGA3
                    infos = infos + mStats(t, i).FGM3
                End If
            Next
            g_webUI.html("#lab3p" & t, "3 Pointers : " & infos & "-" & info, False)
            If info > 0 Then
                g_webUI.html("#lab3ppct" & t, "3 Point Pct : " & Format(infos / info, ".000"), False)
            Else
                g_webUI.html("#lab3ppct" & t, "3 Point Pct : .000", False)
            End If
        Next

        ' Each flag starts at "N" and becomes "Y" only for a side whose Control value is 1, that
        ' has the ball (Possession 0 is home, 1 is away) and that has that kind of timeout left. A
        ' side whose Control value is not 1 keeps both flags at "N".
        Dim FullH As String = "N"
        Dim FullA As String = "N"
        Dim ShortH As String = "N"
        Dim ShortA As String = "N"

        If HomeControl = 1 Then
            If mWorking.Possession = 0 Then 'home has the ball
                If mWorking.HomeFullTimeOuts > 0 Then FullH = "Y" Else FullH = "N"
                If mWorking.Home30sTimeOuts > 0 Then ShortH = "Y" Else ShortH = "N"
            Else
                FullH = "N"
                ShortH = "N"
            End If
        End If
        If VisitorControl = 1 Then
            If mWorking.Possession = 1 Then 'away has the ball
                If mWorking.AwayFullTimeOuts > 0 Then FullA = "Y" Else FullA = "N"
                If mWorking.Away30sTimeOuts > 0 Then ShortA = "Y" Else ShortA = "N"
            Else
                FullA = "N"
                ShortA = "N"
            End If
        End If

        ' The four flags are passed in the fixed order home full, home 30s, away full, away 30s.
        g_webUI.executeJavaScript("vbUpdateTimeout('" & FullH & "', '" & ShortH & "', '" & FullA & "', '" & ShortA & "')")
    End Sub
    ''' <summary>
    ''' Ignores its webui and jsonObj arguments and writes through g_webUI. It sends ten offense
    ''' settings for home, then the same ten for away, each quoted as a string. The order must match
    ''' the parameter list of vbUpdateOffStrat.
    ''' </summary>
    Public Function loadUpdateToStrategyOffPage(ByVal webui As ElectricUI.WebUI, ByVal jsonObj As Object) As Object

        ' Crash-the-offensive-boards comes from mCoach, while every other offense value comes from
        ' mTeam.
        g_webUI.executeJavaScript("vbUpdateOffStrat('" & mTeam(0).OffSetInUse & "', '" & mTeam(0).OffFocus & "', '" & mTeam(0).OffPace & "', '" & mTeam(0).TransOff & "', '" & mCoach(0).CrashOffReb & "', '" & mTeam(0).ShootThrees & "', '" & mTeam(0).TwoForOne & "', '" & mTeam(0).LastShot & "', '" & mTeam(0).TOFonScore & "', '" & mTeam(0).TO30onScore & "', '" & mTeam(1).OffSetInUse & "', '" & mTeam(1).OffFocus & "', '" & mTeam(1).OffPace & "', '" & mTeam(1).TransOff & "', '" & mCoach(1).CrashOffReb & "', '" & mTeam(1).ShootThrees & "', '" & mTeam(1).TwoForOne & "', '" & mTeam(1).LastShot & "', '" & mTeam(1).TOFonScore & "', '" & mTeam(1).TO30onScore & "')")
        Return Nothing
    End Function
    ''' <summary>
    ''' Sends six defense values per team, home first and then away, mixing mTeam set and press
    ''' fields with the mCoach rebounding and intensity fields. The positions must match
    ''' vbUpdateDefStrat, and neither argument is used.
    ''' </summary>
    Public Function loadUpdateToStrategyDefPage(ByVal webui As ElectricUI.WebUI, ByVal jsonObj As Object) As Object

        'update def strategy page
        g_webUI.executeJavaScript("vbUpdateDefStrat('" & mTeam(0).DefSetInUse & "', '" & mTeam(0).PressSetInUse & "', '" & mCoach(0).CrashDefReb & "', '" & mTeam(0).PressOpt & "', '" & mCoach(0).DefIntensity & "', '" & mTeam(0).IntFoul & "', '" & mTeam(1).DefSetInUse & "', '" & mTeam(1).PressSetInUse & "', '" & mCoach(1).CrashDefReb & "', '" & mTeam(1).PressOpt & "', '" & mCoach(1).DefIntensity & "', '" & mTeam(1).IntFoul & "')")

        Return Nothing
    End Function

    ''' <summary>
    ''' Fills the matchup page's defender combos and then calls vbUpdateMatchupStrat with twenty
    ''' values. The first ten are defender and doubled pairs for away slots 1 to 5, each guarded by
    ''' home, and the next ten are pairs for home slots 1 to 5, each guarded by away. Unlike the
    ''' other loaders, it writes combo and label HTML through the webui argument.
    ''' </summary>
    Public Function loadUpdateToStrategyMatchupPage(ByVal webui As ElectricUI.WebUI, ByVal jsonObj As Object) As Object

        'Load the combo boxes with available home players
        Dim szHomeString As New StringBuilder  'Cannot use & to append strings in a loop as it is too slow, alternative is a stringbuilder
        Dim szAwayString As New StringBuilder  'Cannot use & to append strings in a loop as it is too slow, alternative is a stringbuilder

        'Load slots with the players currently in the lineup - no point loading players not in the current lineup because they are auto matched
        Dim iDefMap(5) As Integer 'Need to convert the database defented by to numbers used in the matchup screen. Starts from 1
        Dim iDoubled(5) As Integer 'Need to convert the database defented by to numbers used in the matchup screen.
        Dim iDefAwayMap(5) As Integer
        Dim iDoubledAway(5) As Integer
        Dim xML As Integer

        Dim i As Integer


        'Empty old old stuff out of the index arrays
        HomeDefenders_Array.Clear()
        AwayDefenders_Array.Clear()

        For xML = 1 To 5
            HomeDefenders_Array.Add(New ValueDescriptionPair(mInGame(0, xML).PlayerID, mInGame(0, xML).PlayerName))
            AwayDefenders_Array.Add(New ValueDescriptionPair(mInGame(1, xML).PlayerID, mInGame(1, xML).PlayerName))
        Next

        ' One list of five items is built per side, with data-value holding the slot number 1 to
        ' 5, and the same HTML is reused for all five combos of that side.
        For xML = 1 To 5
            'THIS CODE LOADS COMBO BOXES AND LEAVES THEM ALL AT OPTION ONE
            szHomeString.Append("<div Class='item' data-value='" & xML & "'>" & mInGame(0, xML).PlayerName & "</div>")
            szAwayString.Append("<div Class='item' data-value='" & xML & "'>" & mInGame(1, xML).PlayerName & "</div>")
        Next

        For xML = 1 To 5
            'Add players to the home combo's
            webui.html("#ddselecthomedefender" & xML, szHomeString.ToString, False)
            'add players to the away combos
            webui.html("#ddselectawaydefender" & xML, szAwayString.ToString, False)
        Next

        ' Use ROW TO SELECT COLUMN IN COMBO BOX ACCORDINGLY
        For xML = 1 To 5
            'Add players to the home combo's
            For i = 1 To 5
                'SELECT PLAYER IN THE COMBO BOX THAT MATCHES THE PLAYER IN THE DATABASE
                If HomeDefenders_Array(i - 1).value = mInGame(0, mInGame(1, xML).DefendedByOrig).PlayerID Then
                    ' For away slot xML, DefendedByOrig names the home slot guarding it; that
                    ' player's ID is looked up in HomeDefenders_Array, and its 1-based position
                    ' becomes the combo choice. For example, an away player in slot 2 guarded by
                    ' home slot 4 gives iDefMap(2) = 4 and copies that away player's Doubled
                    ' value.
                    iDefMap(xML) = i
                    iDoubled(xML) = mInGame(1, xML).Doubled
                    ' Setting i to 5 makes Next step past the loop's end, so the first match wins.
                    i = 5
                End If
            Next
            'add players to the combos

            For i = 1 To 5
                'SELECT PLAYER IN THE COMBO BOX THAT MATCHES THE PLAYER IN THE DATABASE
                If AwayDefenders_Array(i - 1).value = mInGame(1, mInGame(0, xML).DefendedByOrig).PlayerID Then
                    ' This mirrors the home lookup: the away defender of home slot xML is mapped
                    ' to its combo position, and the home player's Doubled value is kept.
                    iDefAwayMap(xML) = i
                    iDoubledAway(xML) = mInGame(0, xML).Doubled
                    i = 5
                End If
            Next
        Next

        For xML = 1 To 5
            'UPDATE THE LABELS SO WE KNOW WHO IS THIS DIFFERENTIAL DISPLAY IS FOR
            webui.html("#laboppplayer" & xML, mInGame(1, xML).PlayerName & "", False)
            webui.html("#laboppplayer" & xML + 5, mInGame(0, xML).PlayerName & "", False)
        Next
        'UPDATE CHECK BOXES ON MATCHUP SCREEN
        g_webUI.executeJavaScript("vbUpdateMatchupStrat('" & iDefMap(1) & "', '" & iDoubled(1) & "', '" & iDefMap(2) & "', '" & iDoubled(2) & "', '" & iDefMap(3) & "', '" & iDoubled(3) & "', '" & iDefMap(4) & "', '" & iDoubled(4) & "', '" & iDefMap(5) & "', '" & iDoubled(5) & "', '" & iDefAwayMap(1) & "', '" & iDoubledAway(1) & "', '" & iDefAwayMap(2) & "', '" & iDoubledAway(2) & "', '" & iDefAwayMap(3) & "', '" & iDoubledAway(3) & "', '" & iDefAwayMap(4) & "', '" & iDoubledAway(4) & "', '" & iDefAwayMap(5) & "', '" & iDoubledAway(5) & "')")

        Return Nothing

    End Function
End Class
