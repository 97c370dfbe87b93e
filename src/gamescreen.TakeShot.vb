' Resolves one shot attempt in the game simulation and moves the possession to its next step. An
' offensive mistake ends the possession before anything else; otherwise time comes off the clock
' and GetShotResult decides the outcome as "2 Points", "3 Points", "Miss", "Block" or "Block2".
' That result drives the shooter, assister and defender stats, the score, milestone popups and
' on/off-floor point differentials. The method then advances the offense set's play stage and sets
' mPossession.PlayFlag to "ReboundBall", "ShootFreeThrow" or "ContinuePossession" for the caller's
' next step. Animation and the ball pulse are skipped when FastForward is on, but the sound calls
' are not gated by it.
Imports ElectricUI
Imports System.Media
Imports ElectricUI.CoreUtilities
Imports edtFTPnet
Imports System.Web.UI

Partial Public Class gamescreen
    Inherits ElectricUI.BasePageHandler
    Implements ElectricUI.ICustomPageBackground

#Region "Playing Game"
    ''' <summary>
    ''' The method returns nothing, so callers read the outcome from mPossession.PlayFlag and
    ''' mPossession.PlayResult. Working state comes from fields shared with the rest of the class,
    ''' including mWorking, intDefender, intDefender2, bDunkMade and bLayupMade.
    ''' </summary>
    Private Sub TakeShot()
        Dim iPlayer As Integer
        Dim sPlayResult As String
        Dim bFound As Boolean
        Dim iSearchPlayer As Integer
        Dim iPoints As Integer

        ' The foul flag is cleared first, so any foul seen below can only come from calls made
        ' during this shot. Every later branch reads it to decide whether the attempt counts and
        ' whether free throws follow.
        mWorking.FoulOnPlay = False

        ' On an offensive mistake the ball is turned over, taken out of play and reset to position
        ' 0. The method exits before any clock time is taken or shot stats are written.
        If CheckForOffenseMistake() = True Then
            TurnoverBall()
            NewPossession()
            mWorking.IsInbounds = False 'remove from play
            mWorking.BallPosition = 0
            CheckForSubs()
            mPossession.PlayFlag = "ContinuePossession"
            Exit Sub
        End If
        If FastForward = False Then g_webUI.executeJavaScript("vbPulseBall()") 'pulse ball

        MessagePumpSet(100)

        ' The range passed to GetTimeOffClock depends on ball position. For example, position 13
        ' gives (1,2), position 14 gives (1,3) and position 4 gives (2,3). The value returned into
        ' iPlayer is used only by TakeTimeOff, because iPlayer is later reused as a loop counter.
        If mWorking.BallPosition >= 12 And mWorking.BallPosition <> 14 Then
            iPlayer = GetTimeOffClock(1, 2)
        ElseIf mWorking.BallPosition < 6 Then
            iPlayer = GetTimeOffClock(2, 3)
        Else
            iPlayer = GetTimeOffClock(1, 3)
        End If

        TakeTimeOff(iPlayer) 'take time off clock

        'get result
        sPlayResult = GetShotResult()

        'stats
        'foul
        If mWorking.FoulOnPlay = False Or (mWorking.FoulOnPlay = True And (sPlayResult = "2 Points" Or sPlayResult = "3 Points")) Then

            ' An attempt is counted when there was no foul, or when the shooter was fouled but
            ' still scored. A fouled miss or block does not count as a field goal attempt.
            mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGA += 1

            mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGLocA(mWorking.BallPosition) += 1

            ' A value of 0 for intDefender means no defender is credited, so ShotsFaced and
            ' PointsAllowed are both skipped.
            If intDefender > 0 Then
                mInGameStats(mWorking.Defenders, intDefender).ShotsFaced += 1
            End If

        End If

        If sPlayResult = "2 Points" Then
            mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGM += 1
            mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points += 2

            ' Every made two credits an assist to the player in mWorking.PotentialAssistBy; no
            ' check on that index is made here.
            mInGameStats(mWorking.Possession, mWorking.PotentialAssistBy).Assists += 1

            ' Possession 0 scores for the home side and 1 for the away side.
            If mWorking.Possession = 0 Then
                mWorking.ScoreHome += 2
            ElseIf mWorking.Possession = 1 Then
                mWorking.ScoreAway += 2
            End If

            ' A made basket counts as fast-break points when SecondsOff is 29 or more.
            If mWorking.SecondsOff >= 29 Then
                mTeam(mWorking.Possession).FastBreakPoints += 2
            End If

            UpdateExtraTeamStats(2) 'extra team stats

            ShowPopup(sPlayResult)

            'check for achievements
            If mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 10 Or mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 11 Then
                ' Milestones are checked against exact totals, so each one fires once, on the
                ' basket that crosses it. A two can reach 10 from 8 or 9, which is why 10 and 11
                ' are tested. A player going from 9 to 11 triggers the check; a player going from
                ' 10 to 12 does not. At the 10-point crossing, a triple-double popup also needs at
                ' least 10 assists and at least 10 combined rebounds.
                If mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points >= 10 And mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Assists >= 10 And mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).DRebs + mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).ORebs >= 10 Then
                    SpecialPopup(mWorking.Possession, mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerID, "tripledouble")
                End If
            ElseIf mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 20 Or mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 21 Then
                SpecialPopup(mWorking.Possession, mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerID, "20pointcheck")
            ElseIf mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 30 Or mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 31 Then
                SpecialPopup(mWorking.Possession, mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerID, "30points")
            ElseIf mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 40 Or mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 41 Then
                SpecialPopup(mWorking.Possession, mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerID, "40points")
            ElseIf mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 50 Or mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 51 Then
                SpecialPopup(mWorking.Possession, mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerID, "50points")
            ElseIf mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 60 Or mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 61 Then
                SpecialPopup(mWorking.Possession, mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerID, "60points")
            ElseIf mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 70 Or mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 71 Then
                SpecialPopup(mWorking.Possession, mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerID, "70points")
            ElseIf mInGameStats(mWorking.Possession, mWorking.PotentialAssistBy).Assists = 10 Then
                If mInGameStats(mWorking.Possession, mWorking.PotentialAssistBy).Points >= 10 And mInGameStats(mWorking.Possession, mWorking.PotentialAssistBy).Assists >= 10 And mInGameStats(mWorking.Possession, mWorking.PotentialAssistBy).DRebs + mInGameStats(mWorking.Possession, mWorking.PotentialAssistBy).ORebs >= 10 Then
                    SpecialPopup(mWorking.Possession, mInGame(mWorking.Possession, mWorking.PotentialAssistBy).PlayerID, "tripledouble")
                End If
            ElseIf mInGameStats(mWorking.Possession, mWorking.PotentialAssistBy).Assists = 15 Then
                SpecialPopup(mWorking.Possession, mInGame(mWorking.Possession, mWorking.PotentialAssistBy).PlayerID, "15assists")
            ElseIf mInGameStats(mWorking.Possession, mWorking.PotentialAssistBy).Assists = 20 Then
                SpecialPopup(mWorking.Possession, mInGame(mWorking.Possession, mWorking.PotentialAssistBy).PlayerID, "20assists")
            End If
        ElseIf sPlayResult = "3 Points" Then
            mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGM += 1
            mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGA3 += 1
            mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGM3 += 1
            mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points += 3

            mInGameStats(mWorking.Possession, mWorking.PotentialAssistBy).Assists += 1

            If mWorking.Possession = 0 Then
                mWorking.ScoreHome += 3
            ElseIf mWorking.Possession = 1 Then
                mWorking.ScoreAway += 3
            End If

            If mWorking.SecondsOff >= 29 Then
                mTeam(mWorking.Possession).FastBreakPoints += 3
            End If

            UpdateExtraTeamStats(3) 'extra team stats

            ShowPopup(sPlayResult)

            'check for achievements
            If mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 10 Or mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 11 Or mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 12 Then
                ' A three can cross a milestone from three different previous totals, so each band
                ' is widened to three values. For example, 7, 8 or 9 points become 10, 11 or 12.
                If mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points >= 10 And mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Assists >= 10 And mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).DRebs + mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).ORebs >= 10 Then
                    SpecialPopup(mWorking.Possession, mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerID, "tripledouble")
                End If
            ElseIf mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 20 Or mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 21 Or mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 22 Then
                SpecialPopup(mWorking.Possession, mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerID, "20pointcheck")
            ElseIf mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 30 Or mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 31 Or mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 32 Then
                SpecialPopup(mWorking.Possession, mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerID, "30points")
            ElseIf mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 40 Or mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 41 Or mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 42 Then
                SpecialPopup(mWorking.Possession, mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerID, "40points")
            ElseIf mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 50 Or mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 51 Or mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 52 Then
                SpecialPopup(mWorking.Possession, mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerID, "50points")
            ElseIf mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 60 Or mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 61 Or mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 62 Then
                SpecialPopup(mWorking.Possession, mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerID, "60points")
            ElseIf mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 70 Or mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 71 Or mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 72 Then
                SpecialPopup(mWorking.Possession, mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerID, "70points")
            ElseIf mInGameStats(mWorking.Possession, mWorking.PotentialAssistBy).Assists = 10 Then
                If mInGameStats(mWorking.Possession, mWorking.PotentialAssistBy).Points >= 10 And mInGameStats(mWorking.Possession, mWorking.PotentialAssistBy).Assists >= 10 And mInGameStats(mWorking.Possession, mWorking.PotentialAssistBy).DRebs + mInGameStats(mWorking.Possession, mWorking.PotentialAssistBy).ORebs >= 10 Then
                    SpecialPopup(mWorking.Possession, mInGame(mWorking.Possession, mWorking.PotentialAssistBy).PlayerID, "tripledouble")
                End If
            ElseIf mInGameStats(mWorking.Possession, mWorking.PotentialAssistBy).Assists = 15 Then
                SpecialPopup(mWorking.Possession, mInGame(mWorking.Possession, mWorking.PotentialAssistBy).PlayerID, "15assists")
            ElseIf mInGameStats(mWorking.Possession, mWorking.PotentialAssistBy).Assists = 20 Then
                SpecialPopup(mWorking.Possession, mInGame(mWorking.Possession, mWorking.PotentialAssistBy).PlayerID, "20assists")
            End If
        ElseIf (sPlayResult = "Miss" Or sPlayResult = "Block" Or sPlayResult = "Block2") And mWorking.BallPosition <= 5 Then
            If mWorking.FoulOnPlay = False Then
                mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGA3 += 1
            End If
        End If

        ' iPoints stays 0 for any non-scoring result, which disables the differential update
        ' below.
        iPoints = 0

        'make
        If sPlayResult = "2 Points" Or sPlayResult = "3 Points" Then
            If sPlayResult = "2 Points" Then
                iPoints = 2
            Else
                iPoints = 3
            End If

            'fg loc
            mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGLocM(mWorking.BallPosition) += 1

            If intDefender > 0 Then
                ' The credited defender's PointsAllowed grows by the full value of the basket.
                mInGameStats(mWorking.Defenders, intDefender).PointsAllowed += iPoints
            End If

        End If


        ' On-court differentials: each of the five scoring players gains iPoints and each of the
        ' five defenders loses the same amount. These go into mInGameStats, while the bench totals
        ' below go into mStats.
        If iPoints > 0 Then
            'number players on court
            For iPlayer = 1 To 5
                mInGameStats(mWorking.Possession, iPlayer).OnFloor += iPoints
                mInGameStats(mWorking.Defenders, iPlayer).OnFloor -= iPoints
            Next

            ' Each of the 15 roster slots is matched by PlayerID against the five players in
            ' mInGame; players not found are on the bench. For example, after a made three, each
            ' bench player of the scoring team gains 3 OffFloor and each defending bench player
            ' loses 3.
            For iPlayer = 1 To 15
                'offense
                bFound = False
                For iSearchPlayer = 1 To 5
                    If mPlayers(mWorking.Possession, iPlayer).PlayerID = mInGame(mWorking.Possession, iSearchPlayer).PlayerID Then
                        bFound = True
                    End If
                Next

                If bFound = False Then
                    mStats(mWorking.Possession, iPlayer).OffFloor += iPoints
                End If

                'defense
                bFound = False
                For iSearchPlayer = 1 To 5
                    If mPlayers(mWorking.Defenders, iPlayer).PlayerID = mInGame(mWorking.Defenders, iSearchPlayer).PlayerID Then
                        bFound = True
                    End If
                Next

                If bFound = False Then
                    mStats(mWorking.Defenders, iPlayer).OffFloor -= iPoints
                End If
            Next
        End If

        If sPlayResult = "Block" And mWorking.FoulOnPlay = False Then
            mInGameStats(mWorking.Defenders, intDefender).Blocks += 1
            ShowPopup(sPlayResult)
        ElseIf sPlayResult = "Block2" And mWorking.FoulOnPlay = False Then
            mInGameStats(mWorking.Defenders, intDefender2).Blocks += 1
            ShowPopup(sPlayResult)
        End If

        ' PlayResult is stored for steps that run after this method returns.
        mPossession.PlayResult = sPlayResult

        ' Each shot result maps to a play-by-play key; no other value produces a play-by-play
        ' entry.
        If sPlayResult = "2 Points" Then
            DisplayPBP("Made2")
        ElseIf sPlayResult = "3 Points" Then
            DisplayPBP("Made3")
        ElseIf sPlayResult = "Miss" Then
            DisplayPBP("Missed")
        ElseIf sPlayResult = "Block" Then
            DisplayPBP("Blocked")
        ElseIf sPlayResult = "Block2" Then
            DisplayPBP("Blocked2")
        End If

        'update play stage
        mPossession.PlayStage += 1

        ' Each offense set has a stage limit, and passing it calls RestartOffense with that set.
        ' For some sets the limit depends on PlayVersion. For example, set 4 restarts at stage 6
        ' for versions 1 and 3, but at stage 7 for versions 2 and 4. Set 3 restarts at stage 6 for
        ' versions up to 2 and at stage 5 above that.
        If mPossession.OffenseSet = 1 Then
            If mPossession.PlayStage > 3 Then
                RestartOffense(1)
            End If
        ElseIf mPossession.OffenseSet = 2 Then
            If mPossession.PlayStage > 5 Then
                RestartOffense(2)
            End If
        ElseIf mPossession.OffenseSet = 3 Then
            If mPossession.PlayStage > 5 And mPossession.PlayVersion <= 2 Then
                RestartOffense(3)
            ElseIf mPossession.PlayStage > 4 And mPossession.PlayVersion > 2 Then
                RestartOffense(3)
            End If
        ElseIf mPossession.OffenseSet = 4 Then
            If mPossession.PlayStage > 5 And (mPossession.PlayVersion = 1 Or mPossession.PlayVersion = 3) Then
                RestartOffense(4)
            ElseIf mPossession.PlayStage > 6 And (mPossession.PlayVersion = 2 Or mPossession.PlayVersion = 4) Then
                RestartOffense(4)
            End If
        ElseIf mPossession.OffenseSet = 5 Then
            If mPossession.PlayStage > 6 And mPossession.PlayVersion <= 2 Then
                RestartOffense(5)
            ElseIf mPossession.PlayStage > 7 And mPossession.PlayVersion > 2 Then
                RestartOffense(5)
            End If
        ElseIf mPossession.OffenseSet = 6 Then
            If mPossession.PlayStage > 6 Then
                RestartOffense(6)
            End If
        ElseIf mPossession.OffenseSet = 7 Then
            If mPossession.PlayStage > 6 Then
                RestartOffense(7)
            End If
        End If

        ' An unfouled miss or block leads to a rebound. Only a plain miss plays the miss
        ' animation.
        If (sPlayResult = "Block" Or sPlayResult = "Block2" Or sPlayResult = "Miss") And mWorking.FoulOnPlay = False Then
            mPossession.PlayFlag = "ReboundBall"
            If sPlayResult = "Miss" Then
                If FastForward = False Then
                    sMoveType = "ShotMiss"
                    MoveLoop()
                End If
            End If

        ElseIf mWorking.FoulOnPlay = True Then
            ' Substitutions are checked before free throws. A fouled make uses the "ShotMake2"
            ' animation, a fouled miss uses "ShotMiss", and a fouled block gets no animation.
            CheckForSubs()

            mPossession.PlayFlag = "ShootFreeThrow"
            If sPlayResult = "Miss" Then
                If FastForward = False Then
                    sMoveType = "ShotMiss"
                    MoveLoop()
                End If
            ElseIf sPlayResult = "2 Points" Or sPlayResult = "3 Points" Then
                If FastForward = False Then
                    sMoveType = "ShotMake2"
                    MoveLoop()
                End If
            End If
        Else
            ' The only path left is an unfouled make: the basket is flagged and the other team
            ' gets the ball through NewPossession.
            mWorking.BasketScored = True

            NewPossession()

            mPossession.PlayFlag = "ContinuePossession"

            If FastForward = False Then
                sMoveType = "ShotMake"
                MoveLoop()
            End If
        End If

        ' For twos, the dunk flag takes priority over the layup flag, and plain makes use the
        ' generic sound. Blocks play no sound here.
        If sPlayResult = "2 Points" Then
            If bDunkMade = True Then
                PlayGameSound("dunk")
            ElseIf bLayupMade = True Then
                PlayGameSound("layup")
            Else
                PlayGameSound("make")
            End If
        ElseIf sPlayResult = "3 Points" Then
            PlayGameSound("make")
        ElseIf sPlayResult = "Miss" Then
            PlayGameSound("miss")
        End If

    End Sub


#End Region

End Class
