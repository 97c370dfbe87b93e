' Rebuilds each side's on-court five between possessions and runs one possession step of a
' basketball game on the web page. RunPossession refreshes the scoreboard and handles the clock
' reaching zero, which can mean halftime, the end of regulation, the end of overtime or the final
' horn. It then records period scores and hands off through mPossession.PlayFlag to NewHalf,
' EndGame or ExecutePossession. CheckForSubs shares form-level state with the rest of the class:
' mInGame and mInGameStats hold the five on court, mPlayers and mStats hold the roster, intLineup
' holds the chosen five, and sGamePBP holds the play-by-play HTML. Team index 0 goes with
' ScoreHome and index 1 with ScoreAway.
Imports System.Data.SqlClient
Imports System.Threading
Imports ElectricUI

Partial Public Class gamescreen2d
    Inherits ElectricUI.BasePageHandler
    Implements ElectricUI.ICustomPageBackground

    Public Sub CheckForSubs()

        ' vPossible holds each team's depth chart by slot: slots 1–5 are the first-string PG, SG,
        ' SF, PF and C, and slots 6–15 are bench entries 1–10; column 0 is never used.
        Dim vPossible(1, 15) As Integer
        Dim ti As Integer
        Dim tj As Integer
        Dim tk As Integer
        Dim tCtr As Integer
        Dim tCtr2 As Integer

        Dim tBool As Boolean, tBool6 As Boolean
        Dim tBool2 As Boolean


        UpdateLineupStats()     'put in player stats into matchup in db first---------------------<==

        For tj = 0 To 1
            vPossible(tj, 1) = mTeam(tj).Depth_PG1
            vPossible(tj, 2) = mTeam(tj).Depth_SG1
            vPossible(tj, 3) = mTeam(tj).Depth_SF1
            vPossible(tj, 4) = mTeam(tj).Depth_PF1
            vPossible(tj, 5) = mTeam(tj).Depth_C1
            For ti = 1 To 10
                vPossible(tj, ti + 5) = mTeam(tj).Depth_Bench(ti)
            Next
        Next

        ' A zero in intLineup means the slot is still open, and every later pass fills only open
        ' slots, so earlier passes win.
        For tj = 0 To 1
            For ti = 1 To 5
                intLineup(tj, ti) = 0
            Next
        Next

        ' Matching on PlayerID brings the live on-court records back into the roster arrays, so
        ' the foul count read from mStats later and the final copy back into mInGame use current
        ' values.
        For tj = 0 To 1
            For ti = 1 To 15
                For tk = 1 To 5
                    If mPlayers(tj, ti).PlayerID = mInGame(tj, tk).PlayerID Then
                        mPlayers(tj, ti) = mInGame(tj, tk)  'Replace C2 array with current playing 5 so we can get new
                        mStats(tj, ti) = mInGameStats(tj, tk)
                    End If
                Next
            Next
        Next

        Dim iTimeBasedThreshold As Integer

        iTimeBasedThreshold = 1
        Dim bNeedBlowoutCheck As Boolean
        Dim iBlowoutDiffNeeded As Integer
        Dim iWhoIsHome As Integer

        bNeedBlowoutCheck = False
        iWhoIsHome = 100

        ' Buckets the minutes left in the period into 1–10, two minutes per bucket; for example,
        ' 18 or more gives 1, 7 minutes gives 7, and under 2 gives 10.
        If mWorking.Minutes >= 18 Then
            iTimeBasedThreshold = 1
        ElseIf mWorking.Minutes >= 16 Then
            iTimeBasedThreshold = 2    '1-halves
        ElseIf mWorking.Minutes >= 14 Then
            iTimeBasedThreshold = 3
        ElseIf mWorking.Minutes >= 12 Then
            iTimeBasedThreshold = 4
        ElseIf mWorking.Minutes >= 10 Then
            iTimeBasedThreshold = 5
        ElseIf mWorking.Minutes >= 8 Then
            iTimeBasedThreshold = 6
        ElseIf mWorking.Minutes >= 6 Then
            iTimeBasedThreshold = 7
        ElseIf mWorking.Minutes >= 4 Then
            iTimeBasedThreshold = 8
        ElseIf mWorking.Minutes >= 2 Then
            iTimeBasedThreshold = 9
        Else
            iTimeBasedThreshold = 10   'LAST MINUTE
        End If
        tCtr = 0
        ' tCtr picks the SubMatrix column: (Half-1)*10 plus the bucket, so the first half uses
        ' columns 1–10 and the second half 11–20; for example, the second half with 7 minutes left
        ' gives 10 + 7 = 17.
        tCtr = (mWorking.Half - 1) * 10 + iTimeBasedThreshold

        ' Overtime always uses column 21, and column 22 is the blowout column.
        If mWorking.Half > 2 Then
            tCtr = 21
        ElseIf mWorking.Half = 2 And mWorking.Minutes <= 4 Then
            If mWorking.Minutes <= 1 Then
                iBlowoutDiffNeeded = 20
            Else
                iBlowoutDiffNeeded = 30
            End If
            If bBlowoutOn = True Then
                tCtr = 22
                bNeedBlowoutCheck = False
            ElseIf mWorking.ScoreHome - mWorking.ScoreAway >= iBlowoutDiffNeeded Or mWorking.ScoreAway - mWorking.ScoreHome >= iBlowoutDiffNeeded Then
                tCtr = 22
                bNeedBlowoutCheck = False
                bBlowoutOn = True
            End If
        ElseIf mWorking.Half = 2 And mWorking.Minutes > 4 Then
            If mWorking.ScoreHome - mWorking.ScoreAway >= 40 Or mWorking.ScoreAway - mWorking.ScoreHome >= 40 Then
                bNeedBlowoutCheck = True
                If mWorking.ScoreHome > mWorking.ScoreAway Then
                    iWhoIsHome = 0
                Else
                    iWhoIsHome = 1
                End If
            End If
        ElseIf mWorking.Half = 1 Then
            If mWorking.ScoreHome - mWorking.ScoreAway >= 55 Or mWorking.ScoreAway - mWorking.ScoreHome >= 55 Then
                bNeedBlowoutCheck = True
                If mWorking.ScoreHome > mWorking.ScoreAway Then
                    iWhoIsHome = 0
                Else
                    iWhoIsHome = 1
                End If
            End If

        End If

        ' And binds tighter than Or here, so the shooter is handled when his team is
        ' computer-controlled (its control flag is 0) or AutoSub is on, and ShootingPlayer holds a
        ' slot from 1 to 5.
        If ShootingPlayer > 0 And (ShootingTeam = 0 And HomeControl = 0 Or ShootingTeam = 1 And VisitorControl = 0 Or modGlobals.AutoSub) Then

            tBool = False

            ' Uses the same per-team column choice as the fill passes below, so the shooter is
            ' checked against the column that will fill his teammates.
            If bNeedBlowoutCheck = True And iWhoIsHome = ShootingTeam Then
                tCtr = 22
            ElseIf bNeedBlowoutCheck = True And iWhoIsHome <> ShootingTeam Then
                tCtr = (mWorking.Half - 1) * 10 + iTimeBasedThreshold
            End If


            ' If the ball holder is listed at some slot of the chosen column, he takes that slot
            ' and ShootingPlayer and PlayerWithBall are renumbered to it, because the lineup is
            ' later copied into mInGame slot by slot. For example, a shooter in slot 3 listed at
            ' slot 1 makes PlayerWithBall 1.
            For tj = 1 To 5
                If mTeam(ShootingTeam).SubMatrix(tj, tCtr) = mInGame(ShootingTeam, ShootingPlayer).PlayerID Then
                    tBool = True
                    intLineup(ShootingTeam, tj) = mInGame(ShootingTeam, ShootingPlayer).PlayerID
                    ShootingPlayer = tj
                    mWorking.PlayerWithBall = ShootingPlayer
                    Exit For
                End If
            Next
            ' When the column doesn't list him, the ball holder keeps his current slot.
            If tBool = False Then
                intLineup(ShootingTeam, ShootingPlayer) = mInGame(ShootingTeam, ShootingPlayer).PlayerID
            End If
        End If

        ' Pass 1 gives each open slot the player that SubMatrix plans for it in this column,
        ' unless he is in foul trouble or tired.
        For tj = 0 To 1
            If tj = 0 And HomeControl = 0 Or tj = 1 And VisitorControl = 0 Or modGlobals.AutoSub Then
                If bNeedBlowoutCheck = True And iWhoIsHome = tj Then
                    tCtr = 22
                ElseIf bNeedBlowoutCheck = True And iWhoIsHome <> tj Then
                    tCtr = (mWorking.Half - 1) * 10 + iTimeBasedThreshold
                End If

                For ti = 1 To 5
                    If intLineup(tj, ti) = 0 Then

                        If IsInFoulTrouble(tj, mTeam(tj).SubMatrix(ti, tCtr)) = False Then
                            If IsPlayerTired(tj, mTeam(tj).SubMatrix(ti, tCtr)) = False Then
                                intLineup(tj, ti) = mTeam(tj).SubMatrix(ti, tCtr)
                            End If
                        End If
                    End If
                Next
            End If
        Next

        ' Pass 2 fills the remaining slots from the bench (vPossible 6 onward), taking the first
        ' player who can play the position with the strict check (False), isn't already in, isn't
        ' in foul trouble and isn't tired. Setting tk to NumPlayers ends the For, because Next
        ' then steps past the bound.
        For tj = 0 To 1
            If tj = 0 And HomeControl = 0 Or tj = 1 And VisitorControl = 0 Or modGlobals.AutoSub Then
                If bNeedBlowoutCheck = True And iWhoIsHome = tj Then
                    tCtr = 22
                ElseIf bNeedBlowoutCheck = True And iWhoIsHome <> tj Then
                    tCtr = (mWorking.Half - 1) * 10 + iTimeBasedThreshold
                End If

                For ti = 1 To 5
                    If intLineup(tj, ti) = 0 Then
                        For tk = 6 To mTeam(tj).NumPlayers
                            If CanPlayPosition(tj, vPossible(tj, tk), ti, False) = True Then
                                If IsInGameAlready(tj, vPossible(tj, tk)) = False Then
                                    If IsInFoulTrouble(tj, vPossible(tj, tk)) = False Then
                                        If IsPlayerTired(tj, vPossible(tj, tk)) = False Then
                                            intLineup(tj, ti) = vPossible(tj, tk)
                                            tk = mTeam(tj).NumPlayers   'get out of loop
                                        End If
                                    End If
                                End If
                            End If
                        Next
                    End If
                Next
            End If
        Next


        ' Pass 3 falls back to the first-string five for the position and drops the fatigue test,
        ' though foul trouble still excludes.
        For tj = 0 To 1
            If tj = 0 And HomeControl = 0 Or tj = 1 And VisitorControl = 0 Or modGlobals.AutoSub Then
                If bNeedBlowoutCheck = True And iWhoIsHome = tj Then
                    tCtr = 22
                ElseIf bNeedBlowoutCheck = True And iWhoIsHome <> tj Then
                    tCtr = (mWorking.Half - 1) * 10 + iTimeBasedThreshold
                End If
                For ti = 1 To 5
                    If intLineup(tj, ti) = 0 Then
                        For tk = 1 To 5
                            If CanPlayPosition(tj, vPossible(tj, tk), ti, False) = True Then
                                If IsInGameAlready(tj, vPossible(tj, tk)) = False Then
                                    If IsInFoulTrouble(tj, vPossible(tj, tk)) = False Then
                                        intLineup(tj, ti) = vPossible(tj, tk)
                                        tk = 5
                                    End If
                                End If
                            End If
                        Next
                    End If
                Next
            End If
        Next

        ' Pass 4 tries the bench again with CanPlayPosition's last argument True and no fatigue
        ' test.
        For tj = 0 To 1
            If tj = 0 And HomeControl = 0 Or tj = 1 And VisitorControl = 0 Or modGlobals.AutoSub Then
                If bNeedBlowoutCheck = True And iWhoIsHome = tj Then
                    tCtr = 22
                ElseIf bNeedBlowoutCheck = True And iWhoIsHome <> tj Then
                    tCtr = (mWorking.Half - 1) * 10 + iTimeBasedThreshold
                End If
                For ti = 1 To 5
                    If intLineup(tj, ti) = 0 Then
                        For tk = 6 To mTeam(tj).NumPlayers
                            If CanPlayPosition(tj, vPossible(tj, tk), ti, True) = True Then
                                If IsInGameAlready(tj, vPossible(tj, tk)) = False Then
                                    If IsInFoulTrouble(tj, vPossible(tj, tk)) = False Then
                                        intLineup(tj, ti) = vPossible(tj, tk)
                                        tk = mTeam(tj).NumPlayers   'get out of loop
                                    End If
                                End If
                            End If
                        Next
                    End If
                Next
            End If
        Next

        ' Pass 5, the last resort, takes any roster player not on court whose fouls are under 5;
        ' IsOutOfGame counts as 5 fouls. This pass reuses tCtr as a loop counter, which replaces
        ' the column index.
        For tj = 0 To 1
            If tj = 0 And HomeControl = 0 Or tj = 1 And VisitorControl = 0 Or modGlobals.AutoSub Then
                tBool6 = False
                For ti = 1 To 5
                    If intLineup(tj, ti) = 0 Then
                        For tk = 1 To mTeam(tj).NumPlayers
                            If IsInGameAlready(tj, vPossible(tj, tk)) = False Then
                                'GET LOWEST FOULS PLAYER
                                For tCtr = 1 To mTeam(tj).NumPlayers
                                    If mPlayers(tj, tCtr).PlayerID = vPossible(tj, tk) Then
                                        tCtr2 = mStats(tj, tCtr).Fouls
                                        If mPlayers(tj, tCtr).IsOutOfGame = True Then tCtr2 = 5
                                    End If
                                Next
                                If tCtr2 < 5 Then
                                    intLineup(tj, ti) = vPossible(tj, tk)
                                    tk = mTeam(tj).NumPlayers   'get out of loop
                                    tBool6 = True
                                End If
                            End If
                        Next
                    End If
                Next
                ' This pass ignores position, so five bubble-sort sweeps over the four adjacent
                ' pairs put the lineup in ascending PlayerList Position order.
                If tBool6 = True Then
                    tCtr = 0
                    For ti = 1 To 5
                        For tk = 1 To 4
                            If PlayerList(intLineup(tj, tk)).Position > PlayerList(intLineup(tj, tk + 1)).Position Then
                                tCtr = intLineup(tj, tk)
                                intLineup(tj, tk) = intLineup(tj, tk + 1)
                                intLineup(tj, tk + 1) = tCtr
                            End If
                        Next
                    Next
                End If
            End If
        Next

        ' A lineup ID that is nonzero and not among the current five is an incoming sub: the
        ' buzzer plays for each one, and the team's "Substitutions" header is written once before
        ' the jersey and name lines.
        For tj = 0 To 1
            If tj = 0 And HomeControl = 0 Or tj = 1 And VisitorControl = 0 Or modGlobals.AutoSub Then
                tBool2 = False
                For ti = 1 To 5
                    tBool = True
                    For tk = 1 To 5
                        If intLineup(tj, ti) = mInGame(tj, tk).PlayerID Or intLineup(tj, ti) = 0 Then tBool = False
                    Next
                    If tBool = True Then
                        PlayGameSound("buzzer")
                        If tBool2 = False Then
                            sGamePBP = sGamePBP & "<br><br>" & mTeam(tj).SchoolName & " Substitutions"
                            tBool2 = True
                        End If
                        sGamePBP = sGamePBP & "<br>#" & PlayerList(intLineup(tj, ti)).JerseyNum & " " _
                                   & PlayerList(intLineup(tj, ti)).GetFirstName & " " & PlayerList(intLineup(tj, ti)).GetLastName
                    End If
                Next
            End If
        Next
        ' sGamePBP keeps growing in fast-forward, but the page only receives it when not
        ' fast-forwarding.
        If modGlobals.FastForward = False Then
            g_webUI.html("#pbptxt", sGamePBP & "", False)
            g_webUI.executeJavaScript("vbUpdateScroll()")
        End If

        ' The chosen players are copied into mInGame slot by slot, while the slot's old DefendedBy
        ' is kept and copied to DefendedByOrig too, so defensive assignments stay with the court
        ' slot rather than the player.
        For tj = 0 To 1
            If tj = 0 And HomeControl = 0 Or tj = 1 And VisitorControl = 0 Or modGlobals.AutoSub Then
                For ti = 1 To 5
                    For tk = 1 To mTeam(tj).NumPlayers
                        If mPlayers(tj, tk).PlayerID = intLineup(tj, ti) Then
                            tCtr = mInGame(tj, ti).DefendedBy

                            mInGame(tj, ti) = mPlayers(tj, tk)
                            mInGameStats(tj, ti) = mStats(tj, tk)
                            mInGame(tj, ti).DefendedBy = tCtr
                            mInGame(tj, ti).DefendedByOrig = tCtr
                            tk = mTeam(tj).NumPlayers
                        End If
                    Next
                Next
            End If
        Next
        g_webUI.executeJavasCript("vbActivateMotivation()")
        ' The scoreboard and matchup panels are refreshed only once the game is under way; the
        ' timeout check runs on every call.
        If mWorking.IsStartOfGame = False Then
            UpdateScoreboard()
            g_webUI.executeJavasCript("vbUpdateFromMatchups()")
            g_webUI.executeJavasCript("vbUpdateMatchups()")
        End If
        CheckForTimeOut()

        g_webUI.executeJavasCript("vbFixText()")

    End Sub

    Public Sub RunPossession()
        If modGlobals.FastForward = True Then MessagePumpSet(50)
        g_webUI.html("#imgref", "<image src=''>", False)

        UpdateScoreboard()
        CoachStrategy()

        ' A jump ball opens the first half at 20 minutes, and an overtime period (Half > 2) opens
        ' with one at exactly 5:00.
        With mWorking
            Select Case .Minutes
                Case 20
                    If .Half = 1 Then
                        mPossession.PlayFlag = "JumpBall"
                    End If
                Case 5
                    If .Seconds = 0 And .Half > 2 Then
                        mPossession.PlayFlag = "JumpBall"
                    End If
                ' Case Is < 1 catches the last minute and clamps negative clock values to zero;
                ' the period ends only when seconds reach zero.
                Case Is < 1
                    If .Minutes <= 0 Then .Minutes = 0
                    If .Seconds <= 0 Then
                        .Seconds = 0
                        PlayGameSound("horn")

                        ' The game ends after the second half or any overtime only if the score
                        ' isn't tied; a tie goes to NewH and another period. For example, 70–70 at
                        ' the end of regulation prints "end of regulation" and sets NewH.
                        If .Half >= 2 And .ScoreAway <> .ScoreHome Then .IsEndOfGame = True

                        If .IsEndOfGame = False Then
                            If .Half = 1 Then
                                ' For the halftime report, PauseAtStops is forced True so play
                                ' stops, bAutoStop is set to the opposite of its earlier value,
                                ' and HalftimeTimer drives what comes next.
                                If modGlobals.ShowHalf = True Then
                                    If modGlobals.PauseAtStops = True Then
                                        bAutoStop = False
                                    Else
                                        bAutoStop = True
                                    End If
                                    modGlobals.PauseAtStops = True
                                    sGamePBP = sGamePBP & "<br>That's the end of the half.<br><br><< The halftime report is coming up >>"
                                    g_webUI.html("#labpbp", "<div class='ui black label'><i class='microphone alternate icon' style='color:white'></i> Halftime Report Coming Up!</div>", False)
                                    HalftimeTimer.Enabled = True
                                Else
                                    sGamePBP = sGamePBP & "<br>That's the end of the half."
                                End If

                                If modGlobals.FastForward = False Then
                                    g_webUI.html("#pbptxt", sGamePBP & "", False)
                                    g_webUI.executeJavaScript("vbUpdateScroll()")
                                End If
                            ElseIf .Half = 2 Then
                                sGamePBP = sGamePBP & "<br>That's the end of regulation."
                                If modGlobals.FastForward = False Then
                                    g_webUI.html("#pbptxt", sGamePBP & "", False)
                                    g_webUI.executeJavaScript("vbUpdateScroll()")
                                End If
                            Else
                                sGamePBP = sGamePBP & "<br>That's the end of the overtime period."
                                If modGlobals.FastForward = False Then
                                    g_webUI.html("#pbptxt", sGamePBP & "", False)
                                    g_webUI.executeJavaScript("vbUpdateScroll()")
                                End If
                            End If
                            ' NewH makes NewHalf run after the With block, and the flag then
                            ' becomes ContinuePossession.
                            mPossession.PlayFlag = "NewH"
                        Else
                            sGamePBP = sGamePBP & "<br>That's the end of the game.<br>The final score is " & mTeam(0).SchoolName & " " & mWorking.ScoreHome & " and " & mTeam(1).SchoolName & " " & mWorking.ScoreAway & "<br><br>< Press the play button to continue to post-game wrap-up >"
                            If modGlobals.FastForward = False Then
                                g_webUI.html("#pbptxt", sGamePBP & "", False)
                                g_webUI.executeJavaScript("vbUpdateScroll()")
                            End If
                            g_webUI.html("#labpbp", "<div class='ui black label'><i class='microphone alternate icon' style='color:white'></i> End Of Game - Press Play Button To Exit</div>", False)
                            g_webUI.executeJavaScript("vbUpdatePlay('Y')")
                            mPossession.PlayFlag = "EndGame"
                        End If
                        g_webUI.executeJavaScript("vbFixText()")
                    End If
            End Select

            ' t maps the clock to ten four-minute score snapshots: first half 1–5, second half
            ' 6–10; overtime leaves t at 0, so nothing is stored. Each call overwrites its slot,
            ' so it ends up holding the score from the last possession in that window; for
            ' example, 9 minutes into the second half's clock gives 8.
            Dim t As Integer
            t = 0
            If .Half = 1 Then
                If .Minutes >= 16 Then
                    t = 1
                ElseIf .Minutes >= 12 Then
                    t = 2
                ElseIf .Minutes >= 8 Then
                    t = 3
                ElseIf .Minutes >= 4 Then
                    t = 4
                Else
                    t = 5
                End If
            ElseIf .Half = 2 Then
                If .Minutes >= 16 Then
                    t = 6
                ElseIf .Minutes >= 12 Then
                    t = 7
                ElseIf .Minutes >= 8 Then
                    t = 8
                ElseIf .Minutes >= 4 Then
                    t = 9
                Else
                    t = 10
                End If
            End If
            If t > 0 Then
                .HomeScore(t) = .ScoreHome
                .VisitorScore(t) = .ScoreAway
            End If

        End With

        ' Each call runs one of NewHalf, EndGame or ExecutePossession; JumpBall and every other
        ' flag go to ExecutePossession.
        If mPossession.PlayFlag = "NewH" Then
            NewHalf()
            mPossession.PlayFlag = "ContinuePossession"
        ElseIf mPossession.PlayFlag = "EndGame" Then
            EndGame()
        Else
            ExecutePossession()
        End If
    End Sub

End Class
