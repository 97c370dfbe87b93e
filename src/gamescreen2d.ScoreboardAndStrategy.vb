' Pushes the live game state of this screen into the web page: scoreboard, lineups, team stat
' totals, timeout buttons and the strategy and matchup panels. UpdateScoreboard is the main path.
' It reads mWorking, mTeam, mPlayers, mInGame, mInGameStats and mStats, writes HTML through
' g_webUI.html, and calls page JavaScript functions through executeJavaScript. It also writes back
' into shared state, by clamping the shot clock and recomputing each team's TeamOffense and
' TeamDefense from the five players on court. The three loadUpdateToStrategy handlers ignore their
' webui and jsonObj arguments and always return Nothing. Each one sends the current team and coach
' settings, or the defensive matchups, to the page.
Partial Public Class gamescreen2d
    Inherits ElectricUI.BasePageHandler

#Region "Scoreboard"

    ''' <summary>
    ''' Safe to call repeatedly: every element is overwritten from current state, and the team
    ''' ratings are rebuilt from player ratings before any scaling, so nothing accumulates between
    ''' calls.
    ''' </summary>
    Sub UpdateScoreboard()
        ' Concatenating with "" turns the numeric score into a string for the html call.
        g_webUI.html("#awayscore", mWorking.ScoreAway & "", False)
        g_webUI.html("#homescore", mWorking.ScoreHome & "", False)

        ' Seconds are zero-padded so that 5 minutes and 7 seconds shows as 5:07.
        g_webUI.html("#gameclock", mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), False)
        ' This writes the clamped value back into mWorking, so a negative shot clock is corrected
        ' in game state as well as on screen.
        If mWorking.ShotClock < 0 Then mWorking.ShotClock = 0
        g_webUI.html("#shotclock", mWorking.ShotClock & "", False)

        ' Any Half value other than 1 or 2 is shown as OVERTIME.
        If mWorking.Half = 1 Then
            g_webUI.html("#quarter", "1ST HALF", False)
        ElseIf mWorking.Half = 2 Then
            g_webUI.html("#quarter", "2ND HALF", False)
        Else
            g_webUI.html("#quarter", "OVERTIME", False)
        End If

        ' The away line shows away timeouts, but its bonus status comes from BonusHome with away
        ' team fouls. With BonusHome set, 10 or more away fouls shows BONUS+ and fewer shows
        ' BONUS. Otherwise it shows the raw away foul count.
        Dim sTO As String = "TO - " & mWorking.AwayFullTimeOuts & " (F) " & mWorking.Away30sTimeOuts & " (30) &nbsp;&nbsp;&nbsp"
        If mWorking.BonusHome = True Then
            If mWorking.TeamFoulsAway >= 10 Then
                sTO &= "<b>BONUS+</b>"
            Else
                sTO &= "<b>BONUS</b>"
            End If
        Else
            sTO &= "FOULS - " & mWorking.TeamFoulsAway
        End If

        g_webUI.html("#awayline", sTO, False)

        ' Mirror of the away line: home timeouts, with bonus status taken from BonusAway and the
        ' home foul count.
        sTO = "TO - " & mWorking.HomeFullTimeOuts & " (F) " & mWorking.Home30sTimeOuts & " (30) &nbsp;&nbsp;&nbsp"
        If mWorking.BonusAway = True Then
            If mWorking.TeamFoulsHome >= 10 Then
                sTO &= "<b>BONUS+</b>"
            Else
                sTO &= "<b>BONUS</b>"
            End If
        Else
            sTO &= "FOULS - " & mWorking.TeamFoulsHome
        End If
        g_webUI.html("#homeline", sTO, False)

        ' Only 0 puts the possession icon on the home side; any other value puts it on the away
        ' side. The other side is always cleared.
        If mWorking.PossessionArrow = 0 Then
            g_webUI.html("#homeposs", "<i class='parking icon'></i>", False)
            g_webUI.html("#awayposs", "", False)
        Else
            g_webUI.html("#awayposs", "<i class='parking icon'></i>", False)
            g_webUI.html("#homeposs", "", False)
        End If

        ' Display momentum.
        If mWorking.Momentum > 0 Then
            ' Momentum is scaled so that 20 fills the bar. For example, 7 gives Int(7 / 20 * 100)
            ' = 35, and 25 gives 125, which is capped to 100.
            Dim iMomentum As Integer = Int(mWorking.Momentum / 20 * 100)
            If iMomentum > 100 Then iMomentum = 100
            ' In fast-forward the momentum bar and label are not redrawn, but the rest of the
            ' scoreboard still is.
            If FastForward = False Then
                g_webUI.executeJavaScript("vbUpdateMomentum(" & iMomentum & ")")
                g_webUI.html("#momentumteam", "<font size='1' color='white'>Momentum : " & mTeam(0).SchoolName & "</font>", False)
            End If
        ElseIf mWorking.Momentum < 0 Then
            ' Negative momentum belongs to mTeam(1). Its magnitude is scaled the same way, so -10
            ' gives 50.
            Dim iMomentum As Integer = Int((mWorking.Momentum * -1) / 20 * 100)
            If iMomentum > 100 Then iMomentum = 100
            If FastForward = False Then
                g_webUI.executeJavaScript("vbUpdateMomentum(" & iMomentum & ")")
                g_webUI.html("#momentumteam", "<font size='1' color='white'>Momentum : " & mTeam(1).SchoolName & "</font>", False)
            End If
        Else
            If FastForward = False Then
                g_webUI.executeJavaScript("vbUpdateMomentum(0)")
                g_webUI.html("#momentumteam", "<font size='1' color='white'>Momentum : None</font>", False)
            End If
        End If

        UpdateGameScreenStats()

        With g_webUI

            ' Each rostered player is matched against the five court slots by PlayerID. A match
            ' fills the widgets numbered after the court slot j, not the roster index i, so slot 3
            ' always draws into imgHomeModel3, labHomeNumber3 and labHomeName3.
            For i = 1 To mTeam(0).NumPlayers
                For j = 1 To 5
                    If mPlayers(0, i).PlayerID = mInGame(0, j).PlayerID Then
                        ' sModelSource is not declared in this method, so its last assigned value
                        ' stays in place after the loop.
                        sModelSource = GetModelSource(mPlayers(0, i).ModelNumber)
                        Dim sPlayerName As String = mPlayers(0, i).LastName

                        ' Spaces in a last name become underscores, so a two-word surname shows as
                        ' one token in the name label.
                        sPlayerName = sPlayerName.Replace(" ", "_")

                        .html("#imgHomeModel" & j, "<image src='" & sModelSource & "' style='max-width:30px; max-height:69px';>", False)
                        .html("#labHomeNumber" & j, mPlayers(0, i).JerseyNumber & "", False)
                        .html("#labHomeName" & j, sPlayerName & "", False)
                    End If
                Next
            Next

            For i = 1 To mTeam(1).NumPlayers

                For j = 1 To 5
                    If mPlayers(1, i).PlayerID = mInGame(1, j).PlayerID Then
                        sModelSource = GetModelSource(mPlayers(1, i).ModelNumber)
                        Dim sPlayerName As String = mPlayers(1, i).LastName

                        sPlayerName = sPlayerName.Replace(" ", "_")

                        .html("#imgAwayModel" & j, "<image src='" & sModelSource & "' style='max-width:30px; max-height:69px';>", False)
                        .html("#labAwayNumber" & j, mPlayers(1, i).JerseyNumber & "", False)
                        .html("#labAwayName" & j, sPlayerName & "", False)
                    End If
                Next
            Next
        End With


        ' Each team rating is the truncated mean of the five court players' ratings. For example,
        ' defender ratings 60, 70, 80, 65 and 72 total 347, and Int(347 / 5) gives 69.
        Dim TotalValues As Integer

        ' The tournament branch stores the plain averages. The other branch computes the same
        ' averages and then scales mTeam(1) against mTeam(0).
        If Tournament = True Then
            TotalValues = 0
            For i = 1 To 5
                TotalValues += mInGame(0, i).Rating_Defender
            Next
            mTeam(0).TeamDefense = Int(TotalValues / 5)


            TotalValues = 0
            For i = 1 To 5
                TotalValues += mInGame(1, i).Rating_Defender
            Next
            mTeam(1).TeamDefense = Int(TotalValues / 5)

            TotalValues = 0
            For i = 1 To 5
                TotalValues += mInGame(0, i).Rating_Scoring
            Next
            mTeam(0).TeamOffense = Int(TotalValues / 5)

            TotalValues = 0
            For i = 1 To 5
                TotalValues += mInGame(1, i).Rating_Scoring
            Next
            mTeam(1).TeamOffense = Int(TotalValues / 5)
        Else
            TotalValues = 0
            For i = 1 To 5
                TotalValues += mInGame(0, i).Rating_Defender
            Next
            mTeam(0).TeamDefense = Int(TotalValues / 5)

            TotalValues = 0
            For i = 1 To 5
                TotalValues += mInGame(1, i).Rating_Defender
            Next
            mTeam(1).TeamDefense = Int(TotalValues / 5)

            TotalValues = 0
            For i = 1 To 5
                TotalValues += mInGame(0, i).Rating_Scoring
            Next
            mTeam(0).TeamOffense = Int(TotalValues / 5)

            TotalValues = 0
            For i = 1 To 5
                TotalValues += mInGame(1, i).Rating_Scoring
            Next
            mTeam(1).TeamOffense = Int(TotalValues / 5)

            ' Scaling depends on the ratio of mTeam(1) offense to mTeam(0) offense. For example,
            ' 80 against 60 gives 1.33, which is at least 1.25, so offense becomes Int(80 * 0.7) =
            ' 56 and defense is cut by 0.85. A ratio under 0.75 leaves both unchanged. Anything in
            ' between multiplies both by 0.9.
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


        Dim iPlayersTotal As Integer
        Dim bPlayerInGame As Boolean
        ' For each team, a stat total is built over roster slots 1 to 15 (a fixed count, not
        ' NumPlayers). An on-court player's figure is read from mInGameStats at that player's
        ' court slot. A player not on court is read from mStats at the roster index. Every stat
        ' block below repeats this pattern.
        For iTeam = 0 To 1
            iPlayersTotal = 0

            For iPlayer As Integer = 1 To 15

                bPlayerInGame = False

                For iInGamePlayer As Integer = 1 To 5
                    If mPlayers(iTeam, iPlayer).PlayerID = mInGame(iTeam, iInGamePlayer).PlayerID Then
                        bPlayerInGame = True
                        iPlayersTotal += mInGameStats(iTeam, iInGamePlayer).Assists
                    End If
                Next

                If bPlayerInGame = False Then
                    iPlayersTotal += mStats(iTeam, iPlayer).Assists
                End If

            Next

            ' Element ids end in the team index, so labassists0 is mTeam(0) and labassists1 is
            ' mTeam(1).
            g_webUI.html("#labassists" & iTeam, iPlayersTotal & "", False)
            '---------------------------------------------------------------------------
        Next

        'Offensive Rebounds
        '---------------------------------------------------------------------------
        For iTeam = 0 To 1
            iPlayersTotal = 0
            For iPlayer As Integer = 1 To 15

                bPlayerInGame = False

                For iInGamePlayer As Integer = 1 To 5
                    If mPlayers(iTeam, iPlayer).PlayerID = mInGame(iTeam, iInGamePlayer).PlayerID Then
                        bPlayerInGame = True
                        iPlayersTotal += mInGameStats(iTeam, iInGamePlayer).ORebs
                    End If
                Next

                If bPlayerInGame = False Then
                    iPlayersTotal += mStats(iTeam, iPlayer).ORebs
                End If

            Next

            g_webUI.html("#laboffrebs" & iTeam, iPlayersTotal & "", False)
            '---------------------------------------------------------------------------
        Next

        'Total Rebounds
        '---------------------------------------------------------------------------
        For iTeam = 0 To 1
            iPlayersTotal = 0
            For iPlayer As Integer = 1 To 15

                bPlayerInGame = False

                For iInGamePlayer As Integer = 1 To 5
                    If mPlayers(iTeam, iPlayer).PlayerID = mInGame(iTeam, iInGamePlayer).PlayerID Then
                        bPlayerInGame = True
                        ' Total rebounds are defensive plus offensive rebounds, from the same
                        ' source chosen for that player.
                        iPlayersTotal += mInGameStats(iTeam, iInGamePlayer).DRebs + mInGameStats(iTeam, iInGamePlayer).ORebs
                    End If
                Next

                If bPlayerInGame = False Then
                    iPlayersTotal += mStats(iTeam, iPlayer).DRebs + mStats(iTeam, iPlayer).ORebs
                End If

            Next

            g_webUI.html("#labrebs" & iTeam, iPlayersTotal & "", False)
            '---------------------------------------------------------------------------
        Next

        'Blocks
        '---------------------------------------------------------------------------
        For iTeam = 0 To 1
            iPlayersTotal = 0
            For iPlayer As Integer = 1 To 15

                bPlayerInGame = False

                For iInGamePlayer As Integer = 1 To 5
                    If mPlayers(iTeam, iPlayer).PlayerID = mInGame(iTeam, iInGamePlayer).PlayerID Then
                        bPlayerInGame = True
                        iPlayersTotal += mInGameStats(iTeam, iInGamePlayer).Blocks
                    End If
                Next

                If bPlayerInGame = False Then
                    iPlayersTotal += mStats(iTeam, iPlayer).Blocks
                End If

            Next

            g_webUI.html("#labblocks" & iTeam, iPlayersTotal & "", False)
            '---------------------------------------------------------------------------
        Next

        'Steals
        '---------------------------------------------------------------------------
        For iTeam = 0 To 1
            iPlayersTotal = 0
            For iPlayer As Integer = 1 To 15

                bPlayerInGame = False

                For iInGamePlayer As Integer = 1 To 5
                    If mPlayers(iTeam, iPlayer).PlayerID = mInGame(iTeam, iInGamePlayer).PlayerID Then
                        bPlayerInGame = True
                        iPlayersTotal += mInGameStats(iTeam, iInGamePlayer).Steals
                    End If
                Next

                If bPlayerInGame = False Then
                    iPlayersTotal += mStats(iTeam, iPlayer).Steals
                End If

            Next

            g_webUI.html("#labsteals" & iTeam, iPlayersTotal & "", False)
            '---------------------------------------------------------------------------
        Next

        'Turnovers
        '---------------------------------------------------------------------------
        For iTeam = 0 To 1
            iPlayersTotal = 0
            For iPlayer As Integer = 1 To 15

                bPlayerInGame = False

                For iInGamePlayer As Integer = 1 To 5
                    If mPlayers(iTeam, iPlayer).PlayerID = mInGame(iTeam, iInGamePlayer).PlayerID Then
                        bPlayerInGame = True
                        iPlayersTotal += mInGameStats(iTeam, iInGamePlayer).Turnovers
                    End If
                Next

                If bPlayerInGame = False Then
                    iPlayersTotal += mStats(iTeam, iPlayer).Turnovers
                End If

            Next

            g_webUI.html("#labturnovers" & iTeam, iPlayersTotal & "", False)
            '---------------------------------------------------------------------------
        Next

        'Field Goals
        '---------------------------------------------------------------------------
        For iTeam = 0 To 1
            iPlayersTotal = 0
            ' Declared inside the team loop, so the made count restarts at 0 for each team
            ' together with the attempt total.
            Dim iPlayerTotalMade As Integer = 0
            For iPlayer As Integer = 1 To 15

                bPlayerInGame = False

                For iInGamePlayer As Integer = 1 To 5
                    If mPlayers(iTeam, iPlayer).PlayerID = mInGame(iTeam, iInGamePlayer).PlayerID Then
                        bPlayerInGame = True
                        iPlayersTotal += mInGameStats(iTeam, iInGamePlayer).FGA
                        iPlayerTotalMade += mInGameStats(iTeam, iInGamePlayer).FGM
                    End If
                Next

                If bPlayerInGame = False Then
                    iPlayersTotal += mStats(iTeam, iPlayer).FGA
                    iPlayerTotalMade += mStats(iTeam, iPlayer).FGM
                End If

            Next

            ' Shown as made-attempted, for example 23-50.
            g_webUI.html("#labfg" & iTeam, iPlayerTotalMade & "-" & iPlayersTotal, False)

            ' Zero attempts shows .000 and skips the division. Otherwise 23 of 50 formats as .460
            ' with no leading zero.
            If iPlayersTotal > 0 Then
                g_webUI.html("#labfgpct" & iTeam, Format(iPlayerTotalMade / iPlayersTotal, ".000") & "", False)
            Else
                g_webUI.html("#labfgpct" & iTeam, ".000", False)
            End If
            '---------------------------------------------------------------------------
        Next

        'Free Throws
        '---------------------------------------------------------------------------
        For iTeam = 0 To 1
            iPlayersTotal = 0
            Dim iPlayerTotalMade As Integer = 0
            For iPlayer As Integer = 1 To 15

                bPlayerInGame = False

                For iInGamePlayer As Integer = 1 To 5
                    If mPlayers(iTeam, iPlayer).PlayerID = mInGame(iTeam, iInGamePlayer).PlayerID Then
                        bPlayerInGame = True
                        iPlayersTotal += mInGameStats(iTeam, iInGamePlayer).FTA
                        iPlayerTotalMade += mInGameStats(iTeam, iInGamePlayer).FTM

                    End If
                Next

                If bPlayerInGame = False Then
                    iPlayersTotal += mStats(iTeam, iPlayer).FTA
                    iPlayerTotalMade += mStats(iTeam, iPlayer).FTM
                End If

            Next

            g_webUI.html("#labft" & iTeam, iPlayerTotalMade & "-" & iPlayersTotal, False)

            ' Same made-attempted and .000 percentage handling as field goals, applied to free
            ' throws.
            If iPlayersTotal > 0 Then
                g_webUI.html("#labftpct" & iTeam, Format(iPlayerTotalMade / iPlayersTotal, ".000") & "", False)
            Else
                g_webUI.html("#labftpct" & iTeam, ".000", False)
            End If
            '---------------------------------------------------------------------------
        Next

        'Threes
        '---------------------------------------------------------------------------
        For iTeam = 0 To 1
            iPlayersTotal = 0
            Dim iPlayerTotalMade As Integer = 0
            For iPlayer As Integer = 1 To 15

                bPlayerInGame = False

                For iInGamePlayer As Integer = 1 To 5
                    If mPlayers(iTeam, iPlayer).PlayerID = mInGame(iTeam, iInGamePlayer).PlayerID Then
                        bPlayerInGame = True
                        iPlayersTotal += mInGameStats(iTeam, iInGamePlayer).FGA3
                        iPlayerTotalMade += mInGameStats(iTeam, iInGamePlayer).FGM3
                    End If
                Next

                If bPlayerInGame = False Then
                    iPlayersTotal += mStats(iTeam, iPlayer).FGA3
                    iPlayerTotalMade += mStats(iTeam, iPlayer).FGM3
                End If

            Next

            g_webUI.html("#lab3p" & iTeam, iPlayerTotalMade & "-" & iPlayersTotal, False)

            ' Same zero-attempt guard, applied to three-pointers.
            If iPlayersTotal > 0 Then
                g_webUI.html("#lab3ppct" & iTeam, Format(iPlayerTotalMade / iPlayersTotal, ".000") & "", False)
            Else
                g_webUI.html("#lab3ppct" & iTeam, ".000", False)
            End If
            '---------------------------------------------------------------------------
        Next

        ' Timeout button flags: sXX is home full, sZZ is home 30-second, sYY is away full, sQQ is
        ' away 30-second. Each stays "N" unless its team is user-controlled, has possession and
        ' still has that kind of timeout left.
        Dim sXX As String = "N"
        Dim sYY As String = "N"
        Dim sZZ As String = "N"
        Dim sQQ As String = "N"

        ' Home buttons are enabled only when HomeControl is 1 and Possession is 0. Away buttons
        ' below need VisitorControl 1 and Possession 1.
        If HomeControl = 1 Then
            If mWorking.Possession = 0 Then
                If mWorking.HomeFullTimeOuts > 0 Then
                    sXX = "Y"
                Else
                    sXX = "N"
                End If
                If mWorking.Home30sTimeOuts > 0 Then
                    sZZ = "Y"
                Else
                    sZZ = "N"
                End If
            Else
                sXX = "N"
                sZZ = "N"
            End If
        End If

        If VisitorControl = 1 Then
            If mWorking.Possession = 1 Then
                If mWorking.AwayFullTimeOuts > 0 Then
                    sYY = "Y"
                Else
                    sYY = "N"
                End If
                If mWorking.Away30sTimeOuts > 0 Then
                    sQQ = "Y"
                Else
                    sQQ = "N"
                End If
            Else
                sYY = "N"
                sQQ = "N"
            End If
        End If

        ' The argument order is home full, home 30, away full, away 30, which differs from the
        ' order the flags were declared in.
        g_webUI.executeJavaScript("vbUpdateTimeout('" & sXX & "', '" & sZZ & "', '" & sYY & "', '" & sQQ & "')")

    End Sub
#End Region

#Region "Update Strategy/Formation Pages"

    ''' <summary>
    ''' Sends ten offensive settings for mTeam(0), then the same ten for mTeam(1). CrashOffReb comes
    ''' from mCoach rather than mTeam. Each value is quoted as a string, so the page must expect
    ''' twenty string arguments in this order.
    ''' </summary>
    Public Function loadUpdateToStrategyOffPage(ByVal webui As ElectricUI.WebUI, ByVal jsonObj As Object)
        g_webUI.executeJavaScript("vbUpdateOffStrat('" & mTeam(0).OffSetInUse & "', '" & mTeam(0).OffFocus & "', '" & mTeam(0).OffPace & "', '" & mTeam(0).TransOff & "', '" & mCoach(0).CrashOffReb & "', '" & mTeam(0).ShootThrees & "', '" & mTeam(0).TwoForOne & "', " & "'" & mTeam(0).LastShot & "', '" & mTeam(0).TOFonScore & "', '" & mTeam(0).TO30onScore & "', " & "'" & mTeam(1).OffSetInUse & "', '" & mTeam(1).OffFocus & "', '" & mTeam(1).OffPace & "', '" & mTeam(1).TransOff & "', '" & mCoach(1).CrashOffReb & "', '" & mTeam(1).ShootThrees & "', '" & mTeam(1).TwoForOne & "', " & "'" & mTeam(1).LastShot & "', '" & mTeam(1).TOFonScore & "', '" & mTeam(1).TO30onScore & "')")
        Return Nothing
    End Function

    ''' <summary>
    ''' Sends six defensive settings per team, team 0 first. CrashDefReb and DefIntensity are taken
    ''' from the matching mCoach entry.
    ''' </summary>
    Public Function loadUpdateToStrategyDefPage(ByVal webui As ElectricUI.WebUI, ByVal jsonObj As Object)
        g_webUI.executeJavaScript("vbUpdateDefStrat('" & mTeam(0).DefSetInUse & "', '" & mTeam(0).PressSetInUse & "', '" & mCoach(0).CrashDefReb & "', '" & mTeam(0).PressOpt & "', '" & mCoach(0).DefIntensity & "', '" & mTeam(0).IntFoul & "', " & "'" & mTeam(1).DefSetInUse & "', '" & mTeam(1).PressSetInUse & "', '" & mCoach(1).CrashDefReb & "', '" & mTeam(1).PressOpt & "', '" & mCoach(1).DefIntensity & "', '" & mTeam(1).IntFoul & "')")
        Return Nothing
    End Function

    ''' <summary>
    ''' Only rebuilds the matchup boxes. Like the other handlers, it ignores both arguments and
    ''' returns Nothing.
    ''' </summary>
    Public Function loadUpdateToStrategyMatchupPage(ByVal webui As ElectricUI.WebUI, ByVal jsonObj As Object)
        loadUpdateMatchupBoxes()
        Return Nothing
    End Function
#End Region

    ''' <summary>
    ''' Fills the matchup dropdowns and preselects each one from the current DefendedByOrig and
    ''' Doubled values of the court players.
    ''' </summary>
    Private Sub loadUpdateMatchupBoxes()
        Dim html As Text.StringBuilder = New Text.StringBuilder()
        Dim htmlAway As Text.StringBuilder = New Text.StringBuilder()

        ' Sized 0 to 5, but only indexes 1 to 5 are filled. An entry left at 0 means no defender
        ' was matched for that slot.
        Dim iChkHome(5) As Integer
        Dim iChkHomeDBL(5) As Integer
        Dim iChkAway(5) As Integer
        Dim iChkAwayDBL(5) As Integer

        ' Both lists are cleared and refilled in court-slot order. List position i - 1 therefore
        ' always matches court slot i, and the lookups below rely on that.
        HomeDefenders_Array.Clear()
        AwayDefenders_Array.Clear()

        For j As Integer = 1 To 5
            HomeDefenders_Array.Add(New ValueDescriptionPair(mInGame(0, j).PlayerID, mInGame(0, j).PlayerName))

            AwayDefenders_Array.Add(New ValueDescriptionPair(mInGame(1, j).PlayerID, mInGame(1, j).PlayerName))
        Next

        For j As Integer = 1 To 5
            ' Each dropdown item's data-value is the court slot number, not the PlayerID.
            html.Append("<div Class='item' data-value='" & j & "'>" & mInGame(0, j).PlayerName & "</div>")
            htmlAway.Append("<div Class='item' data-value='" & j & "'>" & mInGame(1, j).PlayerName & "</div>")
        Next

        For j As Integer = 1 To 5
            ' The same five-item list is written into all five dropdowns for each side.
            g_webUI.html("#ddselecthomedefender" & j, html.ToString, False)

            g_webUI.html("#ddselectawaydefender" & j, htmlAway.ToString, False)
        Next

        For j As Integer = 1 To 5
            For i As Integer = 1 To 5
                ' For away player j, this finds which home defender list entry holds the PlayerID
                ' of the home court player in slot DefendedByOrig. Because the list follows slot
                ' order, a found index equals that slot number. For example, DefendedByOrig 3
                ' gives iChkHome(j) = 3.
                If HomeDefenders_Array(i - 1).value = mInGame(0, mInGame(1, j).DefendedByOrig).PlayerID Then
                    iChkHome(j) = i
                    iChkHomeDBL(j) = mInGame(1, j).Doubled
                    ' Setting i to 5 ends the loop after the first match, since Next then moves i
                    ' past the upper bound.
                    i = 5
                End If
            Next
            For i As Integer = 1 To 5
                ' Same lookup for home player j against the away defenders. iChkAway(j) is the
                ' away slot guarding that player, and iChkAwayDBL(j) is that player's Doubled
                ' value.
                If AwayDefenders_Array(i - 1).value = mInGame(1, mInGame(0, j).DefendedByOrig).PlayerID Then
                    iChkAway(j) = i
                    iChkAwayDBL(j) = mInGame(0, j).Doubled
                    i = 5
                End If
            Next
        Next

        For j As Integer = 1 To 5
            ' Labels 1 to 5 name the away court players, whom home chooses defenders for. Labels 6
            ' to 10 name the home court players.
            g_webUI.html("#laboppplayer" & j, mInGame(1, j).PlayerName & "", False)
            g_webUI.html("#laboppplayer" & j + 5, mInGame(0, j).PlayerName & "", False)
        Next

        ' Passes twenty quoted values: five slot-and-doubled pairs for the home selections in
        ' away-slot order, then five pairs for the away selections in home-slot order.
        g_webUI.executeJavaScript("vbUpdateMatchupStrat('" & iChkHome(1) & "', '" & iChkHomeDBL(1) & "', '" & iChkHome(2) & "', '" & iChkHomeDBL(2) & "', '" & iChkHome(3) & "', '" & iChkHomeDBL(3) & "', '" & iChkHome(4) & "', '" & iChkHomeDBL(4) & "', '" & iChkHome(5) & "', '" & iChkHomeDBL(5) & "', '" & iChkAway(1) & "', '" & iChkAwayDBL(1) & "', '" & iChkAway(2) & "', '" & iChkAwayDBL(2) & "', '" & iChkAway(3) & "', '" & iChkAwayDBL(3) & "', '" & iChkAway(4) & "', '" & iChkAwayDBL(4) & "', '" & iChkAway(5) & "', '" & iChkAwayDBL(5) & "')")

    End Sub


End Class
