' Resolves the fast break that follows a steal, then hands the game to the next possession.
' PassStealFastBreak picks the back defender (intBack), may move the ball ahead with a pass that
' records PotentialAssistBy, and swaps the players between the offense and defense location grids.
' FastBreakShot reads that shared state and resolves an offensive foul, a shooting foul, a block
' or a normal make or miss, updating stats, score and popups and setting PlayFlag for the next
' step. TurnoverBall credits turnover stats and must run before NewPossession, which swaps
' Possession and Defenders and clears the per-possession fields.
Option Explicit On

Partial Public Class gamescreen2d
    Inherits ElectricUI.BasePageHandler
    Implements ElectricUI.ICustomPageBackground


    ''' <summary>
    ''' Resolves the shot at the end of a fast break, relying on intBack and PotentialAssistBy as
    ''' PassStealFastBreak left them. Location 16 is the fast-break spot that PassStealFastBreak
    ''' also assigns to the ball.
    ''' </summary>
    Private Sub FastBreakShot()

        Dim I As Integer
        Dim J As Integer
        Dim intDefenseAdj As Integer
        Dim sResult As String
        Dim intTime As Integer
        Dim bChecked As Boolean
        Dim intNum As Integer
        Dim intRand As Integer
        Dim intExtraM As Integer

        ' Clock time is taken first, so it counts even when the play ends early on an offensive
        ' foul.
        intTime = GetTimeOffClock(4, 7)

        TakeTimeOff(intTime)

        ' The offensive-foul check runs when the 1–10 roll is 5 or more (6 of 10 values, 60%), or
        ' always when the back defender is not slot 1.
        If ModGlobals.RandomRange(1, 10) >= 5 Or intBack > 1 Then
            mWorking.FoulOnPlay = CheckForOffFoul()

        Else
            mWorking.FoulOnPlay = False

        End If

        intExtraM = 0

        ' TurnoverBall must come before NewPossession because it indexes stats by Possession and
        ' Defenders, which NewPossession swaps; its FoulOnPlay branch records the charge.
        ' NewPossession also resets FoulOnPlay.
        If mWorking.FoulOnPlay = True Then
            TurnoverBall()
            NewPossession()
            CheckForSubs()
            mPossession.PlayFlag = "ContinuePossession"
            Exit Sub

        End If

        ' A fresh 1–100 roll. For example, a draw-foul rating of 20 gives a 20% foul chance.
        intDefenseAdj = ModGlobals.RandomRange(1, 100)

        ' A shooting foul needs a roll within the shooter's draw-foul rating and a back defender
        ' with fewer than 5 fouls in mInGameStats, where the foul itself is also added.
        If intDefenseAdj <= mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_DrawFoul And mInGameStats(mWorking.Defenders, intBack).Fouls < 5 Then
            ' A shooting foul stops play: dead ball, no inbound, a new play flagged, and the shot
            ' clock is reset with False rather than the full reset that NewPossession uses.
            mWorking.FoulOnPlay = True
            ResetShotClock(False)
            mWorking.IsDeadball = True
            mWorking.IsInbounds = False
            mWorking.IsTimeout = False
            mWorking.IsNewPossession = True
            mPossession.NewPlayStarted = True
            mInGameStats(mWorking.Defenders, intBack).Fouls = mInGameStats(mWorking.Defenders, intBack).Fouls + 1

            ' Defenders = 0 means the home side fouled. Team fouls are capped at 10, and the
            ' opponent is in the bonus from the seventh foul on. For example, a count of 6 becomes
            ' 7 and sets BonusAway.
            If mWorking.Defenders = 0 Then
                mWorking.TeamFoulsHome = mWorking.TeamFoulsHome + 1

                If mWorking.TeamFoulsHome > 10 Then
                    mWorking.TeamFoulsHome = 10
                End If

                If mWorking.TeamFoulsHome >= 7 Then
                    mWorking.BonusAway = True
                    ShootingPlayer = mWorking.PlayerWithBall
                    ShootingTeam = mWorking.Possession
                End If

            Else
                mWorking.TeamFoulsAway = mWorking.TeamFoulsAway + 1

                If mWorking.TeamFoulsAway > 10 Then
                    mWorking.TeamFoulsAway = 10
                End If

                If mWorking.TeamFoulsAway >= 7 Then
                    mWorking.BonusHome = True
                    ShootingPlayer = mWorking.PlayerWithBall
                    ShootingTeam = mWorking.Possession
                End If

            End If

            ' A fouled shot goes in 25% of the time (rolls 1–25), which gives an and-one with a
            ' single free throw later.
            intRand = ModGlobals.RandomRange(1, 100)

            If intRand <= 25 Then ' Make
                mWorking.BasketScored = True
                mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGA = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGA + 1
                mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGM = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGM + 1
                ' Index 16 matches the ball position set for the fast break. An attempt and a make
                ' are both logged.
                mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGLocA(16) = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGLocA(16) + 1
                mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGLocM(16) = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGLocM(16) + 1
                mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points + 2

                If mWorking.Possession = 0 Then
                    mWorking.ScoreHome = mWorking.ScoreHome + 2
                Else
                    mWorking.ScoreAway = mWorking.ScoreAway + 2
                End If

                mTeam(mWorking.Possession).FastBreakPoints = mTeam(mWorking.Possession).FastBreakPoints + 2

                ' UpdateExtraTeamStats gets the same 2 points that were just added to the score.
                UpdateExtraTeamStats(2)

                sResult = "FBMake"

                ' intExtraM carries the points scored into the on-floor and off-floor adjustment
                ' after the play-by-play.
                intExtraM = 2

                ShowPopup("2 Points")

            Else ' Miss
                ' A fouled miss records no field-goal attempt and leaves IsInbounds False. Free
                ' throws follow instead of a rebound.
                mWorking.BasketScored = False
                mWorking.IsInbounds = False
                sResult = "FBMiss"

            End If
        Else ' Not Fouled
            mWorking.FoulOnPlay = False
            intDefenseAdj = ModGlobals.RandomRange(1, 100)
            ' The block chance is 30% of the amount by which the back defender's block rating
            ' exceeds 30. For example, a rating of 80 gives Int(50 * 0.3) = 15, so a 15% block
            ' chance. A rating of 30 or less gives zero or a negative value, which no roll can
            ' meet.
            intNum = CInt(Int((mInGame(mWorking.Defenders, intBack).Rating_Block - 30) * 0.3))

            If ModGlobals.RandomRange(1, 100) <= intNum Then
                ' 500 lies above every band below, which forces the block branch.
                intDefenseAdj = 500

            End If

            ' Without a block, rolls 1–95 score and 96–100 miss. For example, with a 15% block
            ' chance the make rate is 0.85 * 0.95, about 81%.
            If intDefenseAdj <= 95 Then ' Make
                mWorking.BasketScored = True
                mWorking.IsInbounds = False
                mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGA = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGA + 1
                mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGM = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGM + 1
                mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGLocA(16) = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGLocA(16) + 1
                mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGLocM(16) = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGLocM(16) + 1
                mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points + 2

                If mWorking.Possession = 0 Then
                    mWorking.ScoreHome = mWorking.ScoreHome + 2
                Else
                    mWorking.ScoreAway = mWorking.ScoreAway + 2
                End If

                mTeam(mWorking.Possession).FastBreakPoints = mTeam(mWorking.Possession).FastBreakPoints + 2

                UpdateExtraTeamStats(2)

                sResult = "FBMake"

                intExtraM = 2

                ShowPopup("2 Points")

            ElseIf intDefenseAdj <= 100 Then
                mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGA = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGA + 1
                mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGLocA(16) = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGLocA(16) + 1

                mWorking.BasketScored = False
                ' A normal miss or a block sets IsInbounds True, unlike the fouled miss above.
                mWorking.IsInbounds = True


                sResult = "FBMiss"
            Else ' Block

                mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGA = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGA + 1
                mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGLocA(16) = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGLocA(16) + 1
                mInGameStats(mWorking.Defenders, intBack).Blocks = mInGameStats(mWorking.Defenders, intBack).Blocks + 1
                mWorking.BasketScored = False
                mWorking.IsInbounds = True
                ' The back defender becomes intDefender, so later steps credit the same player who
                ' blocked the shot.
                intDefender = intBack

                sResult = "Blocked"

                ShowPopup("Block")

            End If

        End If

        ' A nonzero PotentialAssistBy means PassStealFastBreak moved the ball with a pass. The
        ' passer earns an assist only on a make, and the result text gains a "wPass" suffix for
        ' the play-by-play.
        If mWorking.PotentialAssistBy > 0 Then
            If mWorking.BasketScored = True Then
                mInGameStats(mWorking.Possession, mWorking.PotentialAssistBy).Assists = mInGameStats(mWorking.Possession, mWorking.PotentialAssistBy).Assists + 1

            End If

            If sResult = "FBMiss" Then
                sResult = "FBMisswPass"

            ElseIf sResult = "FBMake" Then
                sResult = "FBMakewPass"

            End If

        End If

        If mWorking.BasketScored = True Then
            ' Each milestone test accepts two values (10 or 11, 20 or 21, and so on) because the
            ' score can rise past the round number. A triple double is only checked when the
            ' scorer's points cross 10. Assist milestones are only checked when no points
            ' milestone fired, and they test exact counts because assists rise by one.
            If mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 10 Or mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 11 Then
                If mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points >= 10 And mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Assists >= 10 And (mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).DRebs + mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).ORebs) >= 10 Then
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
            ElseIf mWorking.PotentialAssistBy > 0 Then
                If mInGameStats(mWorking.Possession, mWorking.PotentialAssistBy).Assists = 10 Then
                    If mInGameStats(mWorking.Possession, mWorking.PotentialAssistBy).Points >= 10 And mInGameStats(mWorking.Possession, mWorking.PotentialAssistBy).Assists >= 10 And (mInGameStats(mWorking.Possession, mWorking.PotentialAssistBy).DRebs + mInGameStats(mWorking.Possession, mWorking.PotentialAssistBy).ORebs) >= 10 Then
                        SpecialPopup(mWorking.Possession, mInGame(mWorking.Possession, mWorking.PotentialAssistBy).PlayerID, "tripledouble")

                    End If
                ElseIf mInGameStats(mWorking.Possession, mWorking.PotentialAssistBy).Assists = 15 Then
                    SpecialPopup(mWorking.Possession, mInGame(mWorking.Possession, mWorking.PotentialAssistBy).PlayerID, "15assists")
                ElseIf mInGameStats(mWorking.Possession, mWorking.PotentialAssistBy).Assists = 20 Then
                    SpecialPopup(mWorking.Possession, mInGame(mWorking.Possession, mWorking.PotentialAssistBy).PlayerID, "20assists")

                End If
            End If
        End If

        DisplayPBP(sResult)

        ' Only a make sets intExtraM. For example, on a 2-point make each of the five scoring
        ' players on the floor gains 2 OnFloor and each defender on the floor loses 2.
        If intExtraM > 0 Then
            For I = 1 To 5
                mInGameStats(mWorking.Possession, I).OnFloor = mInGameStats(mWorking.Possession, I).OnFloor + intExtraM
                mInGameStats(mWorking.Defenders, I).OnFloor = mInGameStats(mWorking.Defenders, I).OnFloor - intExtraM

            Next

            ' Bench players on each 12-man roster are found by PlayerID not matching any of the
            ' five mInGame slots. Their OffFloor in mStats moves by the same amount, positive for
            ' the scoring side and negative for the defending side.
            For I = 1 To 12
                bChecked = False

                For J = 1 To 5

                    If mPlayers(mWorking.Possession, I).PlayerID = mInGame(mWorking.Possession, J).PlayerID Then
                        bChecked = True

                    End If
                Next

                If bChecked = False Then
                    mStats(mWorking.Possession, I).OffFloor = mStats(mWorking.Possession, I).OffFloor + intExtraM

                End If

                bChecked = False

                For J = 1 To 5

                    If mPlayers(mWorking.Defenders, I).PlayerID = mInGame(mWorking.Defenders, J).PlayerID Then
                        bChecked = True

                    End If
                Next

                If bChecked = False Then
                    mStats(mWorking.Defenders, I).OffFloor = mStats(mWorking.Defenders, I).OffFloor - intExtraM

                End If

            Next
        End If

        ' Three outcomes. A miss without a foul goes to the rebound step. A foul leads to free
        ' throws. A clean make goes through NewPossession. The animation is skipped in
        ' fast-forward.
        If mWorking.BasketScored = False And mWorking.FoulOnPlay = False Then
            mPossession.PlayFlag = "ReboundBall"

            If ModGlobals.FastForward = False Then
                sMoveType = "ShotMiss"
                AnimateMovement()
            End If

        ElseIf mWorking.FoulOnPlay = True Then
            ' The fouled shooter is recorded so the free-throw step knows who shoots.
            ' NewPossession is not called here, so these values survive until it runs.
            ShootingPlayer = mWorking.PlayerWithBall
            ShootingTeam = mWorking.Possession

            CheckForSubs()

            ' An and-one earns one free throw, and a fouled miss earns two.
            If mWorking.BasketScored = True Then
                mPossession.IsShootingFoul = True
                mPossession.FoulShotsLeft = 1

                mPossession.PlayFlag = "ShootFreeThrow"


                If ModGlobals.FastForward = False Then
                    sMoveType = "ShotMake2"
                    AnimateMovement()
                End If

            Else
                mPossession.IsShootingFoul = True
                mPossession.FoulShotsLeft = 2

                mPossession.PlayFlag = "ShootFreeThrow"

                If ModGlobals.FastForward = False Then
                    sMoveType = "ShotMiss"
                    AnimateMovement()
                End If

            End If

        Else
            mPossession.PlayResult = "2 Points"
            ' NewPossession swaps teams and, because BasketScored is still True, applies any
            ' timeout set to be called on a score.
            NewPossession()

            mPossession.PlayFlag = "ContinuePossession"

            If ModGlobals.FastForward = False Then
                sMoveType = "ShotMake"
                AnimateMovement()

            End If

        End If
    End Sub

    ''' <summary>
    ''' Sets up a fast break after a steal. It chooses the back defender, may pass the ball ahead,
    ''' and rebuilds both location grids so the old offense now defends. It then flags the
    ''' possession for FastBreakShot.
    ''' </summary>
    Private Sub PassStealFastBreak()

        Dim iTrend As Integer
        Dim I As Integer
        Dim J As Integer
        Dim K As Integer
        Dim iSpacing(4) As Integer
        Dim iIndex(4) As Integer
        Dim bChecked2(5) As Boolean

        ' Cleared first so FastBreakShot sees an assist only when this method makes the pass.
        mWorking.PotentialAssistBy = 0

        iOrigTopCoord = LocationBall_T + 30

        intBack = 0

        ' For defense sets up to 6, the back defender is the player in the lowest-numbered
        ' occupied OffenseLocation slot, with slot 1 as the fallback when none is occupied. Sets
        ' 7, 9 and 10 use 5. Set 8 uses 4 when the ball handler is 1, otherwise 5.
        If mPossession.DefenseSet <= 6 Then
            For I = 1 To 16
                If mWorking.OffenseLocation(I) > 0 AndAlso intBack = 0 Then
                    intBack = mWorking.OffenseLocation(I)
                End If

            Next

            If intBack = 0 Then
                intBack = 1
            End If

        ElseIf mPossession.DefenseSet = 7 Or mPossession.DefenseSet = 9 Or mPossession.DefenseSet = 10 Then
            intBack = 5

        ElseIf mPossession.DefenseSet = 8 Then
            If mWorking.PlayerWithBall = 1 Then
                intBack = 4
            Else
                intBack = 5
            End If
        End If

        ' Ball position 16 is the spot where FastBreakShot records its shot location.
        mWorking.BallPosition = 16

        mPossession.PlayFlag = "FastBreakShot"

        iTrend = ModGlobals.RandomRange(1, 100)

        ' Defense set 10 forces iTrend to 1, so that set always passes ahead. Otherwise a pass
        ' happens on rolls 1–84, 84% of the time.
        If mPossession.DefenseSet = 10 Then
            iTrend = 1

        End If

        If iTrend < 85 Then
            Dim bChecked As Boolean
            Dim iAssistor As Integer

            bChecked = False

            If mPossession.DefenseSet <= 6 Then
                ' Redraw until the pick differs from the ball handler. Four of the five values
                ' qualify, so the loop ends.
                While bChecked = False
                    iAssistor = ModGlobals.RandomRange(1, 5)

                    If iAssistor <> mWorking.PlayerWithBall Then
                        bChecked = True
                    End If
                End While
            ElseIf mPossession.DefenseSet <= 9 Then

                iAssistor = ModGlobals.RandomRange(4, 5)

                If iAssistor = mWorking.PlayerWithBall Then
                    ' 9 - x swaps 4 and 5. For example, a pick of 5 when 5 already has the ball
                    ' becomes 4.
                    iAssistor = 9 - iAssistor
                End If

            ElseIf mPossession.DefenseSet = 10 Then

                iAssistor = ModGlobals.RandomRange(1, 2)

                If iAssistor = 1 Then
                    iAssistor = 3

                Else
                    iAssistor = 5

                End If

                If iAssistor = mWorking.PlayerWithBall Then
                    ' 8 - x swaps 3 and 5. For example, a pick of 3 when 3 has the ball becomes 5.
                    iAssistor = 8 - iAssistor
                End If

            End If

            ' The original handler becomes the potential assister and the receiver becomes the
            ' shooter. FastBreakShot credits the assist only on a make.
            mWorking.PotentialAssistBy = mWorking.PlayerWithBall
            mWorking.PlayerWithBall = iAssistor

            mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches + 1
        End If

        For I = 1 To 4
            iSpacing(I) = 0
            iIndex(I) = 0

        Next

        ' Players read from OffenseLocation go into iIndex, which is later written to
        ' DefenseLocation, and players read from DefenseLocation go into iSpacing for
        ' OffenseLocation. This swaps the sides. Both passes of J run, and each takes one branch,
        ' so the swap happens whichever team defends. Slot 16 is not scanned.
        If mPossession.DefenseSet <= 6 Then
            For J = 0 To 1
                For I = 1 To 5
                    bChecked2(I) = False

                Next

                K = 0
                For I = 1 To 15
                    If mWorking.Defenders = J Then
                        If mWorking.OffenseLocation(I) > 0 Then
                            If mWorking.OffenseLocation(I) <> intBack Then
                                ' bChecked2 counts each player once, and one player is excluded
                                ' per side (the back defender or the ball handler), so K stays at
                                ' 4 or below. Entries left at 0 leave those spots empty.
                                If bChecked2(mWorking.OffenseLocation(I)) = False Then
                                    bChecked2(mWorking.OffenseLocation(I)) = True
                                    K = K + 1
                                    iIndex(K) = mWorking.OffenseLocation(I)
                                End If
                            End If
                        End If
                    Else
                        If mWorking.DefenseLocation(I) > 0 Then
                            If mWorking.DefenseLocation(I) <> mWorking.PlayerWithBall Then
                                If bChecked2(mWorking.DefenseLocation(I)) = False Then
                                    bChecked2(mWorking.DefenseLocation(I)) = True
                                    K = K + 1
                                    iSpacing(K) = mWorking.DefenseLocation(I)
                                End If
                            End If
                        End If
                    End If
                Next
            Next


        ElseIf mPossession.DefenseSet = 7 Then

            ' Fixed layouts for the zone-style sets: iSpacing lists the four offensive players
            ' other than the ball handler, and iIndex lists the defenders.
            If mWorking.PlayerWithBall = 1 Then
                iSpacing(1) = 5
                iSpacing(2) = 4
                iSpacing(3) = 2
                iSpacing(4) = 3
            ElseIf mWorking.PlayerWithBall = 2 Then
                iSpacing(1) = 5
                iSpacing(2) = 4
                iSpacing(3) = 1
                iSpacing(4) = 3
            ElseIf mWorking.PlayerWithBall = 4 Then
                iSpacing(1) = 5
                iSpacing(2) = 1
                iSpacing(3) = 2
                iSpacing(4) = 3
            ElseIf mWorking.PlayerWithBall = 5 Then
                iSpacing(1) = 4
                iSpacing(2) = 1
                iSpacing(3) = 2
                iSpacing(4) = 3
            End If

            iIndex(1) = 1
            iIndex(2) = 3
            iIndex(3) = 2
            iIndex(4) = 4

        ElseIf mPossession.DefenseSet <= 9 Then
            If mWorking.PlayerWithBall = 1 Then
                iSpacing(1) = 5
                iSpacing(2) = 4
                iSpacing(3) = 2
                iSpacing(4) = 3
            ElseIf mWorking.PlayerWithBall = 2 Then
                iSpacing(1) = 5
                iSpacing(2) = 4
                iSpacing(3) = 1
                iSpacing(4) = 3
            ElseIf mWorking.PlayerWithBall = 4 Then
                iSpacing(1) = 5
                iSpacing(2) = 1
                iSpacing(3) = 2
                iSpacing(4) = 3
            ElseIf mWorking.PlayerWithBall = 5 Then
                iSpacing(1) = 4
                iSpacing(2) = 1
                iSpacing(3) = 2
                iSpacing(4) = 3
            End If

            ' Whichever of 4 and 5 is not the back defender takes the first defensive spot.
            If intBack = 4 Then
                iIndex(1) = 5
            Else
                iIndex(1) = 4
            End If
            iIndex(2) = 2
            iIndex(3) = 3
            iIndex(4) = 1

        ElseIf mPossession.DefenseSet = 10 Then

            ' In set 10 the ball handler is 3 or 5 after the forced pass. The other of the two
            ' leads the spacing list, and the handler's number decides which of 3 and 4 leads the
            ' defensive list.
            If mWorking.PlayerWithBall = 3 Then
                iSpacing(1) = 5
                iSpacing(2) = 4
                iSpacing(3) = 2
                iSpacing(4) = 1

            ElseIf mWorking.PlayerWithBall = 5 Then
                iSpacing(1) = 3
                iSpacing(2) = 4
                iSpacing(3) = 2
                iSpacing(4) = 1

            End If

            If mWorking.PlayerWithBall = 3 Then
                iIndex(1) = 3
                iIndex(2) = 4

            Else
                iIndex(1) = 4
                iIndex(2) = 3

            End If

            iIndex(3) = 2
            iIndex(4) = 1

        End If

        ' All three grids are cleared before placement, so nobody stays in an old spot. The
        ' handler and back defender share spot 16, and the other four on each side fill spots 15,
        ' 6, 11 and 1 in list order.
        For I = 1 To 16
            mWorking.OffenseLocation(I) = 0
            mWorking.DefenseLocation(I) = 0
            mWorking.DefenseLocation2(I) = 0

        Next

        mWorking.OffenseLocation(16) = mWorking.PlayerWithBall
        mWorking.DefenseLocation(16) = intBack

        mWorking.OffenseLocation(15) = iSpacing(1)
        mWorking.OffenseLocation(6) = iSpacing(2)
        mWorking.OffenseLocation(11) = iSpacing(3)
        mWorking.OffenseLocation(1) = iSpacing(4)
        mWorking.DefenseLocation(15) = iIndex(1)
        mWorking.DefenseLocation(6) = iIndex(2)
        mWorking.DefenseLocation(11) = iIndex(3)
        mWorking.DefenseLocation(1) = iIndex(4)


        If ModGlobals.FastForward = False Then

            ' iTrend of 85 or more means no pass was made, which selects the "HCFB" animation
            ' instead of "HC".
            If iTrend >= 85 Then
                sMoveType = "HCFB"
            Else
                sMoveType = "HC"
            End If

            AnimateMovement()

        End If

    End Sub

    ''' <summary>
    ''' Credits a lost ball to one offensive player and the forcing defender, then marks a new
    ''' possession. It must run before NewPossession swaps Possession and Defenders.
    ''' </summary>
    Private Sub TurnoverBall()

        If mWorking.FoulOnPlay = False Then
            ' On a pass the turnover goes to the passer stored in PotentialAssistBy, not to the
            ' player now holding the ball.
            If mPossession.PlayerDecision = "Pass" Then
                mInGameStats(mWorking.Possession, mWorking.PotentialAssistBy).Turnovers = mInGameStats(mWorking.Possession, mWorking.PotentialAssistBy).Turnovers + 1
                mInGameStats(mWorking.Defenders, intDefender).TOForced = mInGameStats(mWorking.Defenders, intDefender).TOForced + 1
                mInGameStats(mWorking.Defenders, intDefender).Touches = mInGameStats(mWorking.Defenders, intDefender).Touches + 1

            Else
                mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Turnovers = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Turnovers + 1

                ' A steal is credited only when bHeldBall is set. Otherwise the defender still
                ' gets TOForced and a touch.
                If bHeldBall = True Then
                    mInGameStats(mWorking.Defenders, intDefender).Steals = mInGameStats(mWorking.Defenders, intDefender).Steals + 1
                End If

                mInGameStats(mWorking.Defenders, intDefender).TOForced = mInGameStats(mWorking.Defenders, intDefender).TOForced + 1
                mInGameStats(mWorking.Defenders, intDefender).Touches = mInGameStats(mWorking.Defenders, intDefender).Touches + 1

            End If

            mWorking.IsNewPossession = True

        Else
            ' FoulOnPlay means an offensive foul: the handler is charged with the turnover and the
            ' defender earns a charge, with no touch added.
            mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Turnovers = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Turnovers + 1
            mInGameStats(mWorking.Defenders, intDefender).TOForced = mInGameStats(mWorking.Defenders, intDefender).TOForced + 1
            mInGameStats(mWorking.Defenders, intDefender).Charges = mInGameStats(mWorking.Defenders, intDefender).Charges + 1

            mWorking.IsNewPossession = True

        End If
    End Sub

    ''' <summary>
    ''' Ends the current possession. It applies fatigue, refreshes the web UI, gives the ball to the
    ''' other team, calls any timeout set to be called on a score, and clears per-possession state
    ''' for the next play.
    ''' </summary>
    Private Sub NewPossession()
        Dim I As Integer
        Dim J As Integer
        Dim intOriginal As Integer

        FatiguePlayers()

        ' The offense and defense panels refresh only when at least one side is human-controlled.
        ' The matchups panel always refreshes.
        If HomeControl = 1 Or VisitorControl = 1 Then
            g_webUI.executeJavaScript("vbUpdateFromOff()")
            g_webUI.executeJavaScript("vbUpdateFromDef()")

        End If

        g_webUI.executeJavaScript("vbUpdateFromMatchups()")

        mWorking.BallPosition = 0
        mWorking.PotentialAssistBy = 0

        ' True asks ResetShotClock for the new-possession reset, unlike the False used for a
        ' shooting foul.
        ResetShotClock(True)

        intOriginal = mWorking.Possession

        ' Possession and Defenders swap through a temporary, so any stats recorded after this
        ' point belong to the new sides.
        mWorking.Possession = mWorking.Defenders
        mWorking.Defenders = intOriginal
        mWorking.IsNewPossession = True
        mWorking.TimeOffClock = 0

        ' BasketScored is read but not reset here. Only one timeout is called, checked in this
        ' order: home full, home 30-second, away full, away 30-second.
        If mWorking.BasketScored = True Then
            mWorking.IsInbounds = False

            If mTeam(0).TOFonScore = 1 Then
                TimeOutTeam = 0
                TimeOutLength = 60
                mWorking.IsTimeout = True
                TimeOut()
            ElseIf mTeam(0).TO30onScore = 1 Then
                TimeOutTeam = 0
                TimeOutLength = 30
                mWorking.IsTimeout = True
                TimeOut()

            ElseIf mTeam(1).TOFonScore = 1 Then
                TimeOutTeam = 1
                TimeOutLength = 60
                mWorking.IsTimeout = True
                TimeOut()
            ElseIf mTeam(1).TO30onScore = 1 Then
                TimeOutTeam = 1
                TimeOutLength = 30
                mWorking.IsTimeout = True
                TimeOut()
            End If
        End If

        ' All four on-score flags clear whether or not a timeout fired, so a request never carries
        ' past one score.
        mTeam(0).TOFonScore = 0
        mTeam(0).TO30onScore = 0

        mTeam(1).TOFonScore = 0
        mTeam(1).TO30onScore = 0

        g_webUI.executeJavaScript("vbClearOnScore()")

        With mPossession
            .PlayerDecision = ""
            .DesiredLocation = ""
            .PlayResult = ""
            .PassTarget = 0
            .IsShootingFoul = False
            .FoulShotsLeft = 0
            .PassesNeeded = 0
            .NewPlayStarted = True
            .PassedOffDrive = False
            .PassedOffDouble = False
            .SecondChance = False
            .MadeRightPass = False

        End With

        ' Clearing ShootingTeam and ShootingPlayer ends any pending free-throw context.
        ' TimeOutTeam -1 means no team.
        mWorking.FoulOnPlay = False
        ShootingTeam = 0
        ShootingPlayer = 0
        TimeOutFlag = False
        TimeOutTeam = -1
        bPutback = False

        Dim sHomeTO As String
        Dim sHomeLarge As String

        Dim sVisTO As String
        Dim sVisLarge As String

        ' "Y" is sent only for a human-controlled team that now has the ball and still has
        ' timeouts of that kind. Every other case sends "N".
        If HomeControl = 1 And mWorking.Possession = 0 Then
            If mWorking.HomeFullTimeOuts > 0 Then
                sHomeTO = "Y"

            Else
                sHomeTO = "N"

            End If

            If mWorking.Home30sTimeOuts > 0 Then
                sHomeLarge = "Y"

            Else
                sHomeLarge = "N"

            End If
        Else
            sHomeTO = "N"
            sHomeLarge = "N"

        End If

        If VisitorControl = 1 And mWorking.Possession = 1 Then
            If mWorking.AwayFullTimeOuts > 0 Then
                sVisTO = "Y"

            Else
                sVisTO = "N"

            End If

            If mWorking.Away30sTimeOuts > 0 Then
                sVisLarge = "Y"

            Else
                sVisLarge = "N"

            End If
        Else
            sVisTO = "N"
            sVisLarge = "N"

        End If

        g_webUI.executeJavaScript("vbUpdateTimeout('" & sHomeTO & "', '" & sHomeLarge & "', '" & sVisTO & "', '" & sVisLarge & "')")

        ' Both teams' matchups return to DefendedByOrig, undoing any reassignment made during the
        ' possession.
        For I = 0 To 1
            For J = 1 To 5
                mInGame(I, J).DefendedBy = mInGame(I, J).DefendedByOrig

            Next
        Next

    End Sub


End Class
