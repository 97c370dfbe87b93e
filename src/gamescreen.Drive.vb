' Resolves one drive by the current ball handler and sets mPossession.PlayFlag to tell the caller
' what happens next. It first checks for a stolen dribble and then, unless that or a foul is
' already pending, for an offensive mistake, and branches on the outcome. On a clean drive it
' moves the handler between numbered spots in mWorking.OffenseLocation and may pull a help
' defender off his spot in mWorking.DefenseLocation, remembering that vacated spot as a pass
' target. The handler then shoots or passes. A steal or turnover hands the ball over, and a
' pending foul either continues the possession or awards free throws based on team fouls.
Imports ElectricUI
Imports System.Math
Imports System.Runtime.InteropServices

Partial Public Class gamescreen
    Inherits BasePageHandler
    Implements ICustomPageBackground

    ''' <summary>
    ''' Every path ends by assigning mPossession.PlayFlag, so the caller can read it once Drive
    ''' returns. Shared game state in mWorking, mPossession, mInGame and mInGameStats is updated in
    ''' place, and the class member intDefender is read but never assigned here.
    ''' </summary>
    Private Sub Drive()

        Dim intRand As Integer
        Dim bDone As Boolean
        ' bPass becomes True only when a help defender leaves his spot to contest the drive, and
        ' that is the only case where passing is considered later.
        Dim bPass As Boolean = False
        ' intMask holds the spot number the help defender vacated. The offensive player standing
        ' there is the pass target. It is only assigned together with bPass = True.
        Dim intMask As Integer
        Dim bStolenDribble As Boolean
        Dim bOffenseMistake As Boolean = False

        Dim tBallHandler As typPlayer = mInGame(mWorking.Possession, mWorking.PlayerWithBall)
        ' This first draw is overwritten before any use. Each random decision below makes its own
        ' RandomRange call.
        intRand = RandomRange(1, 100)

        ' The steal check runs first, ahead of the offensive-mistake check, so a stolen dribble
        ' skips the mistake check entirely.
        bStolenDribble = CheckForStolenDribble()

        ' A foul already pending on the play also skips the mistake check, so bOffenseMistake
        ' stays False and control reaches the foul branch at the bottom.
        If bStolenDribble = False And mWorking.FoulOnPlay = False Then

            bOffenseMistake = CheckForOffenseMistake()

        End If

        ' This is the normal path: no pending foul and no mistake. It covers both a clean drive
        ' and a stolen dribble, which is handled in the Else further down.
        If mWorking.FoulOnPlay = False And bOffenseMistake = False Then

            If bStolenDribble = False Then

                ' Spots below 12, plus spot 14, count as starting points for a drive. Any other
                ' spot (for example 12, 13 or 15) goes to the Else branch, which sends the handler
                ' straight to spot 16.
                If mWorking.BallPosition < 12 Or mWorking.BallPosition = 14 Then

                    'DRIVE
                    If mPossession.DefenseSet = 1 Then

                        ' With the defense set, a one-on-one contest decides the drive. Any result
                        ' other than the exact string "Offense" is treated as the defense winning.
                        Dim a_Result As String = CheckOneonOne()

                        ' The drive is credited to the defender only when intDefender is positive,
                        ' so a zero there leaves DrivesFaced untouched.
                        If intDefender > 0 Then

                            mInGameStats(mWorking.Defenders, intDefender).DrivesFaced += 1

                        End If

                        If a_Result = "Offense" Then 'Automatic

                            'BEAT DEFENDER
                            mWorking.OffenseLocation(mWorking.BallPosition) = 0
                            ' Spot 16 is where the handler ends up after beating his man. His old
                            ' spot is cleared first so he occupies only one location.
                            mWorking.OffenseLocation(16) = mWorking.PlayerWithBall

                            mWorking.BallPosition = 16

                            ' Help defense is only considered when the possession has not already
                            ' passed off a drive. A second drive in the same possession cannot
                            ' draw help.
                            If mPossession.PassedOffDrive = False Then

                                ' Candidate help defenders are tried in the order spot 15, then
                                ' 12, then 13, and only the first qualifier moves to 16. A
                                ' defender qualifies with Rating_Block of at least 35 or
                                ' Rating_Defender of at least 25. For example, block 20 with
                                ' defender 26 qualifies, while block 34 with defender 24 does not.
                                If mWorking.DefenseLocation(15) > 0 And (mInGame(mWorking.Defenders, mWorking.DefenseLocation(15)).Rating_Block >= 35 Or mInGame(mWorking.Defenders, mWorking.DefenseLocation(15)).Rating_Defender >= 25) Then

                                    mWorking.DefenseLocation(16) = mWorking.DefenseLocation(15)
                                    mWorking.DefenseLocation(15) = 0

                                    bPass = True
                                    intMask = 15

                                ElseIf mWorking.DefenseLocation(12) > 0 And (mInGame(mWorking.Defenders, mWorking.DefenseLocation(12)).Rating_Block >= 35 Or mInGame(mWorking.Defenders, mWorking.DefenseLocation(12)).Rating_Defender >= 25) Then

                                    mWorking.DefenseLocation(16) = mWorking.DefenseLocation(12)
                                    mWorking.DefenseLocation(12) = 0

                                    bPass = True
                                    intMask = 12

                                ElseIf mWorking.DefenseLocation(13) > 0 And (mInGame(mWorking.Defenders, mWorking.DefenseLocation(13)).Rating_Block >= 35 Or mInGame(mWorking.Defenders, mWorking.DefenseLocation(13)).Rating_Defender >= 25) Then

                                    mWorking.DefenseLocation(16) = mWorking.DefenseLocation(13)
                                    mWorking.DefenseLocation(13) = 0

                                    bPass = True
                                    intMask = 13

                                End If

                                If bPass = True Then

                                    ' CheckForOffFoul runs only when help came over. Its result
                                    ' can turn this drive into an offensive foul, which then goes
                                    ' to the turnover branch below instead of the shot/pass
                                    ' decision.
                                    mWorking.FoulOnPlay = CheckForOffFoul()

                                End If

                            End If

                        Else 'Defense

                            ' This path is reached whenever the one-on-one result is not
                            ' "Offense", and it uses intDefender without the positive check made
                            ' above.
                            mInGameStats(mWorking.Defenders, intDefender).DrivesStopped += 1

                            'CHECK FOR FOUL ON PLAY
                            mWorking.FoulOnPlay = CheckForOffFoul()

                            ' bDone controls the retry loops below. A loop keeps drawing candidate
                            ' spots until it finds one with no offensive player on it.
                            bDone = False

                            ' The handler is pushed back to a new spot. Odd spots draw from 7, 11,
                            ' 9, 13 and 15, even spots from 6, 10, 8, 12 and 15. Both the offense
                            ' and defense entries at the old spot are cleared before the move.
                            If mWorking.BallPosition Mod 2 = 1 Then

                                mWorking.OffenseLocation(mWorking.BallPosition) = 0
                                mWorking.DefenseLocation(mWorking.BallPosition) = 0

                                ' The loop only ends once it draws an empty offensive spot, so at
                                ' least one of the five candidates must be free. An occupied draw
                                ' simply repeats the loop.
                                Do While bDone = False

                                    intRand = RandomRange(1, 5)

                                    If intRand = 1 Then

                                        If mWorking.OffenseLocation(7) = 0 Then

                                            mWorking.OffenseLocation(7) = mWorking.PlayerWithBall
                                            ' The defender assigned to the handler (his DefendedBy
                                            ' value) follows him to the new spot, keeping the
                                            ' matchup paired at the same location.
                                            mWorking.DefenseLocation(7) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                                            mWorking.BallPosition = 7

                                            bDone = True

                                        End If

                                    ElseIf intRand = 2 Then

                                        If mWorking.OffenseLocation(11) = 0 Then

                                            mWorking.OffenseLocation(11) = mWorking.PlayerWithBall
                                            mWorking.DefenseLocation(11) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                                            mWorking.BallPosition = 11

                                            bDone = True

                                        End If

                                    ElseIf intRand = 3 Then

                                        If mWorking.OffenseLocation(9) = 0 Then

                                            mWorking.OffenseLocation(9) = mWorking.PlayerWithBall
                                            mWorking.DefenseLocation(9) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                                            mWorking.BallPosition = 9

                                            bDone = True

                                        End If

                                    ElseIf intRand = 4 Then

                                        If mWorking.OffenseLocation(13) = 0 Then

                                            mWorking.OffenseLocation(13) = mWorking.PlayerWithBall
                                            mWorking.DefenseLocation(13) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                                            mWorking.BallPosition = 13

                                            bDone = True

                                        End If

                                    ElseIf intRand = 5 Then

                                        If mWorking.OffenseLocation(15) = 0 Then

                                            mWorking.OffenseLocation(15) = mWorking.PlayerWithBall
                                            mWorking.DefenseLocation(15) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                                            mWorking.BallPosition = 15

                                            bDone = True

                                        End If

                                    End If

                                Loop

                            Else

                                mWorking.OffenseLocation(mWorking.BallPosition) = 0
                                mWorking.DefenseLocation(mWorking.BallPosition) = 0

                                ' This is the same retry rule as the odd case. The first free spot
                                ' drawn from 6, 10, 8, 12 or 15 wins, so with 6 and 10 taken a
                                ' draw of 1 or 2 repeats and a draw of 3 lands on 8.
                                Do While bDone = False

                                    intRand = RandomRange(1, 5)

                                    If intRand = 1 Then

                                        If mWorking.OffenseLocation(6) = 0 Then

                                            mWorking.OffenseLocation(6) = mWorking.PlayerWithBall
                                            mWorking.DefenseLocation(6) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                                            mWorking.BallPosition = 6

                                            bDone = True

                                        End If

                                    ElseIf intRand = 2 Then

                                        If mWorking.OffenseLocation(10) = 0 Then

                                            mWorking.OffenseLocation(10) = mWorking.PlayerWithBall
                                            mWorking.DefenseLocation(10) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                                            mWorking.BallPosition = 10

                                            bDone = True

                                        End If

                                    ElseIf intRand = 3 Then

                                        If mWorking.OffenseLocation(8) = 0 Then

                                            mWorking.OffenseLocation(8) = mWorking.PlayerWithBall
                                            mWorking.DefenseLocation(8) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                                            mWorking.BallPosition = 8

                                            bDone = True

                                        End If

                                    ElseIf intRand = 4 Then

                                        If mWorking.OffenseLocation(12) = 0 Then

                                            mWorking.OffenseLocation(12) = mWorking.PlayerWithBall
                                            mWorking.DefenseLocation(12) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                                            mWorking.BallPosition = 12

                                            bDone = True

                                        End If

                                    ElseIf intRand = 5 Then

                                        If mWorking.OffenseLocation(15) = 0 Then

                                            mWorking.OffenseLocation(15) = mWorking.PlayerWithBall
                                            mWorking.DefenseLocation(15) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                                            mWorking.BallPosition = 15

                                            bDone = True

                                        End If

                                    End If

                                Loop

                                ' Only after this even-side push-back is a block helper looked
                                ' for. Each possible landing spot has its own list of neighbouring
                                ' spots to pull from. The threshold here is Rating_Defender of at
                                ' least 30, stricter than the 25 used after a beaten defender.
                                If mPossession.PassedOffDrive = False Then

                                    'CHECK FOR BLOCK
                                    If mWorking.BallPosition = 16 Then

                                        ' Blocking helpers are recorded in DefenseLocation2 at the
                                        ' handler's spot, not in DefenseLocation, so the regular
                                        ' defender already placed there by DefendedBy stays in
                                        ' place.
                                        If mWorking.DefenseLocation(15) > 0 And (mInGame(mWorking.Defenders, mWorking.DefenseLocation(15)).Rating_Block >= 35 Or mInGame(mWorking.Defenders, mWorking.DefenseLocation(15)).Rating_Defender >= 30) Then

                                            mWorking.DefenseLocation2(16) = mWorking.DefenseLocation(15)
                                            mWorking.DefenseLocation(15) = 0

                                            bPass = True
                                            intMask = 15

                                        ElseIf mWorking.DefenseLocation(12) > 0 And (mInGame(mWorking.Defenders, mWorking.DefenseLocation(12)).Rating_Block >= 35 Or mInGame(mWorking.Defenders, mWorking.DefenseLocation(12)).Rating_Defender >= 30) Then

                                            mWorking.DefenseLocation2(16) = mWorking.DefenseLocation(12)
                                            mWorking.DefenseLocation(12) = 0

                                            bPass = True
                                            intMask = 12

                                        ElseIf mWorking.DefenseLocation(13) > 0 And (mInGame(mWorking.Defenders, mWorking.DefenseLocation(13)).Rating_Block >= 35 Or mInGame(mWorking.Defenders, mWorking.DefenseLocation(13)).Rating_Defender >= 30) Then

                                            mWorking.DefenseLocation2(16) = mWorking.DefenseLocation(13)
                                            mWorking.DefenseLocation(13) = 0

                                            bPass = True
                                            intMask = 13

                                        End If

                                    ElseIf mWorking.BallPosition = 15 Then

                                        ' When the handler lands on 15, helpers are tried from 16,
                                        ' then 12, then 13. The first qualifier's old spot becomes
                                        ' intMask.
                                        If mWorking.DefenseLocation(16) > 0 And (mInGame(mWorking.Defenders, mWorking.DefenseLocation(16)).Rating_Block >= 35 Or mInGame(mWorking.Defenders, mWorking.DefenseLocation(16)).Rating_Defender >= 30) Then

                                            mWorking.DefenseLocation2(15) = mWorking.DefenseLocation(16)
                                            mWorking.DefenseLocation(16) = 0

                                            bPass = True
                                            intMask = 16

                                        ElseIf mWorking.DefenseLocation(12) > 0 And (mInGame(mWorking.Defenders, mWorking.DefenseLocation(12)).Rating_Block >= 35 Or mInGame(mWorking.Defenders, mWorking.DefenseLocation(12)).Rating_Defender >= 30) Then

                                            mWorking.DefenseLocation2(15) = mWorking.DefenseLocation(12)
                                            mWorking.DefenseLocation(12) = 0

                                            bPass = True
                                            intMask = 12

                                        ElseIf mWorking.DefenseLocation(13) > 0 And (mInGame(mWorking.Defenders, mWorking.DefenseLocation(13)).Rating_Block >= 35 Or mInGame(mWorking.Defenders, mWorking.DefenseLocation(13)).Rating_Defender >= 30) Then

                                            mWorking.DefenseLocation2(15) = mWorking.DefenseLocation(13)
                                            mWorking.DefenseLocation(13) = 0

                                            bPass = True
                                            intMask = 13

                                        End If

                                    ElseIf mWorking.BallPosition = 12 Then

                                        ' When the handler lands on 12, helpers are tried from 15,
                                        ' then 8, then 13.
                                        If mWorking.DefenseLocation(15) > 0 And (mInGame(mWorking.Defenders, mWorking.DefenseLocation(15)).Rating_Block >= 35 Or mInGame(mWorking.Defenders, mWorking.DefenseLocation(15)).Rating_Defender >= 30) Then

                                            mWorking.DefenseLocation2(12) = mWorking.DefenseLocation(15)
                                            mWorking.DefenseLocation(15) = 0

                                            bPass = True
                                            intMask = 15

                                        ElseIf mWorking.DefenseLocation(8) > 0 And (mInGame(mWorking.Defenders, mWorking.DefenseLocation(8)).Rating_Block >= 35 Or mInGame(mWorking.Defenders, mWorking.DefenseLocation(8)).Rating_Defender >= 30) Then

                                            mWorking.DefenseLocation2(12) = mWorking.DefenseLocation(8)
                                            mWorking.DefenseLocation(8) = 0

                                            bPass = True
                                            intMask = 8

                                        ElseIf mWorking.DefenseLocation(13) > 0 And (mInGame(mWorking.Defenders, mWorking.DefenseLocation(13)).Rating_Block >= 35 Or mInGame(mWorking.Defenders, mWorking.DefenseLocation(13)).Rating_Defender >= 30) Then

                                            mWorking.DefenseLocation2(12) = mWorking.DefenseLocation(13)
                                            mWorking.DefenseLocation(13) = 0

                                            bPass = True
                                            intMask = 13

                                        End If

                                    ElseIf mWorking.BallPosition = 13 Then

                                        ' When the handler lands on 13, helpers are tried from 15,
                                        ' then 9, then 12.
                                        If mWorking.DefenseLocation(15) > 0 And (mInGame(mWorking.Defenders, mWorking.DefenseLocation(15)).Rating_Block >= 35 Or mInGame(mWorking.Defenders, mWorking.DefenseLocation(15)).Rating_Defender >= 30) Then

                                            mWorking.DefenseLocation2(13) = mWorking.DefenseLocation(15)
                                            mWorking.DefenseLocation(15) = 0

                                            bPass = True
                                            intMask = 15

                                        ElseIf mWorking.DefenseLocation(9) > 0 And (mInGame(mWorking.Defenders, mWorking.DefenseLocation(9)).Rating_Block >= 35 Or mInGame(mWorking.Defenders, mWorking.DefenseLocation(9)).Rating_Defender >= 30) Then

                                            mWorking.DefenseLocation2(13) = mWorking.DefenseLocation(9)
                                            mWorking.DefenseLocation(9) = 0

                                            bPass = True
                                            intMask = 9

                                        ElseIf mWorking.DefenseLocation(12) > 0 And (mInGame(mWorking.Defenders, mWorking.DefenseLocation(12)).Rating_Block >= 35 Or mInGame(mWorking.Defenders, mWorking.DefenseLocation(12)).Rating_Defender >= 30) Then

                                            mWorking.DefenseLocation2(13) = mWorking.DefenseLocation(12)
                                            mWorking.DefenseLocation(12) = 0

                                            bPass = True
                                            intMask = 12

                                        End If

                                    End If

                                End If

                            End If

                        End If

                    Else

                        ' Without a set defense there is no contest. The handler simply relocates
                        ' to a free spot, and no defense entries or help logic are touched, so
                        ' bPass stays False and a shot follows.
                        bDone = False

                        ' Spot 1 draws from 10, 11, 6, 7 and 14 and retries until it finds one
                        ' that is free.
                        If mWorking.BallPosition = 1 Then

                            'MOVE PLAYER W/BALL UP RIGHT SIDE
                            mWorking.OffenseLocation(mWorking.BallPosition) = 0

                            Do While bDone = False

                                intRand = RandomRange(1, 5)

                                If intRand = 1 Then

                                    If mWorking.OffenseLocation(10) = 0 Then

                                        mWorking.OffenseLocation(10) = mWorking.PlayerWithBall
                                        mWorking.BallPosition = 10

                                        bDone = True

                                    End If

                                ElseIf intRand = 2 Then

                                    If mWorking.OffenseLocation(11) = 0 Then

                                        mWorking.OffenseLocation(11) = mWorking.PlayerWithBall
                                        mWorking.BallPosition = 11

                                        bDone = True

                                    End If

                                ElseIf intRand = 3 Then

                                    If mWorking.OffenseLocation(6) = 0 Then

                                        mWorking.OffenseLocation(6) = mWorking.PlayerWithBall
                                        mWorking.BallPosition = 6

                                        bDone = True

                                    End If

                                ElseIf intRand = 4 Then

                                    If mWorking.OffenseLocation(7) = 0 Then

                                        mWorking.OffenseLocation(7) = mWorking.PlayerWithBall
                                        mWorking.BallPosition = 7

                                        bDone = True

                                    End If

                                ElseIf intRand = 5 Then

                                    If mWorking.OffenseLocation(14) = 0 Then

                                        mWorking.OffenseLocation(14) = mWorking.PlayerWithBall
                                        mWorking.BallPosition = 14

                                        bDone = True

                                    End If

                                End If

                            Loop

                        Else

                            ' Other odd spots draw from 7, 11, 9, 14 and 13. Even spots draw from
                            ' 6, 10, 8, 14 and 12. Spot 14 appears in every list.
                            If mWorking.BallPosition Mod 2 = 1 Then

                                mWorking.OffenseLocation(mWorking.BallPosition) = 0

                                Do While bDone = False

                                    intRand = RandomRange(1, 5)

                                    If intRand = 1 Then

                                        If mWorking.OffenseLocation(7) = 0 Then

                                            mWorking.OffenseLocation(7) = mWorking.PlayerWithBall
                                            mWorking.BallPosition = 7

                                            bDone = True

                                        End If

                                    ElseIf intRand = 2 Then

                                        If mWorking.OffenseLocation(11) = 0 Then

                                            mWorking.OffenseLocation(11) = mWorking.PlayerWithBall
                                            mWorking.BallPosition = 11

                                            bDone = True

                                        End If

                                    ElseIf intRand = 3 Then

                                        If mWorking.OffenseLocation(9) = 0 Then

                                            mWorking.OffenseLocation(9) = mWorking.PlayerWithBall
                                            mWorking.BallPosition = 9

                                            bDone = True

                                        End If

                                    ElseIf intRand = 4 Then

                                        If mWorking.OffenseLocation(14) = 0 Then

                                            mWorking.OffenseLocation(14) = mWorking.PlayerWithBall
                                            mWorking.BallPosition = 14

                                            bDone = True

                                        End If

                                    ElseIf intRand = 5 Then

                                        If mWorking.OffenseLocation(13) = 0 Then

                                            mWorking.OffenseLocation(13) = mWorking.PlayerWithBall
                                            mWorking.BallPosition = 13

                                            bDone = True

                                        End If

                                    End If

                                Loop

                            Else

                                ' This loop also never ends unless one of the five candidates is
                                ' empty.
                                mWorking.OffenseLocation(mWorking.BallPosition) = 0

                                Do While bDone = False

                                    intRand = RandomRange(1, 5)

                                    If intRand = 1 Then

                                        If mWorking.OffenseLocation(6) = 0 Then

                                            mWorking.OffenseLocation(6) = mWorking.PlayerWithBall
                                            mWorking.BallPosition = 6

                                            bDone = True

                                        End If

                                    ElseIf intRand = 2 Then

                                        If mWorking.OffenseLocation(10) = 0 Then

                                            mWorking.OffenseLocation(10) = mWorking.PlayerWithBall
                                            mWorking.BallPosition = 10

                                            bDone = True

                                        End If

                                    ElseIf intRand = 3 Then

                                        If mWorking.OffenseLocation(8) = 0 Then

                                            mWorking.OffenseLocation(8) = mWorking.PlayerWithBall
                                            mWorking.BallPosition = 8

                                            bDone = True

                                        End If

                                    ElseIf intRand = 4 Then

                                        If mWorking.OffenseLocation(14) = 0 Then

                                            mWorking.OffenseLocation(14) = mWorking.PlayerWithBall
                                            mWorking.BallPosition = 14

                                            bDone = True

                                        End If

                                    ElseIf intRand = 5 Then

                                        If mWorking.OffenseLocation(12) = 0 Then

                                            mWorking.OffenseLocation(12) = mWorking.PlayerWithBall
                                            mWorking.BallPosition = 12

                                            bDone = True

                                        End If

                                    End If

                                Loop

                            End If

                        End If

                    End If

                Else

                    ' Drives from spot 12 or beyond (except 14) go straight to the basket at 16.
                    ' With a set defense, the on-ball defender may stay with the handler or the
                    ' help defense may react.
                    If mPossession.DefenseSet = 1 Then

                        If intDefender > 0 Then

                            ' The on-ball defender stays with the handler when the draw is at most
                            ' Rating_Defender minus 10. For example, a rating of 45 succeeds on
                            ' draws 1 to 35, and a rating of 10 or lower never succeeds.
                            intRand = RandomRange(1, 100)

                            If intRand <= (mInGame(mWorking.Defenders, intDefender).Rating_Defender - 10) Then 'Steal/Deflection

                                mWorking.DefenseLocation(mWorking.BallPosition) = 0
                                ' The on-ball defender moves with the handler to 16, and his old
                                ' spot is cleared.
                                mWorking.DefenseLocation(16) = intDefender

                                ' A helper joining this guarded drive is recorded in
                                ' DefenseLocation2(16), beside the defender already at 16, with
                                ' the same 15, 12, 13 priority and the rating test of at least 35
                                ' block or 30 defender.
                                If mPossession.PassedOffDrive = False Then

                                    'CHECK FOR BLOCK
                                    If mWorking.DefenseLocation(15) > 0 And (mInGame(mWorking.Defenders, mWorking.DefenseLocation(15)).Rating_Block >= 35 Or mInGame(mWorking.Defenders, mWorking.DefenseLocation(15)).Rating_Defender >= 30) Then

                                        mWorking.DefenseLocation2(16) = mWorking.DefenseLocation(15)
                                        mWorking.DefenseLocation(15) = 0

                                        bPass = True
                                        intMask = 15

                                    ElseIf mWorking.DefenseLocation(12) > 0 And (mInGame(mWorking.Defenders, mWorking.DefenseLocation(12)).Rating_Block >= 35 Or mInGame(mWorking.Defenders, mWorking.DefenseLocation(12)).Rating_Defender >= 30) Then

                                        mWorking.DefenseLocation2(16) = mWorking.DefenseLocation(12)
                                        mWorking.DefenseLocation(12) = 0

                                        bPass = True
                                        intMask = 12

                                    ElseIf mWorking.DefenseLocation(13) > 0 And (mInGame(mWorking.Defenders, mWorking.DefenseLocation(13)).Rating_Block >= 35 Or mInGame(mWorking.Defenders, mWorking.DefenseLocation(13)).Rating_Defender >= 30) Then

                                        mWorking.DefenseLocation2(16) = mWorking.DefenseLocation(13)
                                        mWorking.DefenseLocation(13) = 0

                                        bPass = True
                                        intMask = 13

                                    End If

                                End If

                            Else

                                ' When the on-ball defender loses, a helper moves into
                                ' DefenseLocation(16) itself. A helper standing on the handler's
                                ' own starting spot is skipped, so a drive from 15 can draw help
                                ' only from 12 or 13.
                                If mPossession.PassedOffDrive = False Then

                                    'CHECK FOR BLOCK
                                    If mWorking.DefenseLocation(15) > 0 And (mInGame(mWorking.Defenders, mWorking.DefenseLocation(15)).Rating_Block >= 35 Or mInGame(mWorking.Defenders, mWorking.DefenseLocation(15)).Rating_Defender >= 30) And mWorking.BallPosition <> 15 Then

                                        mWorking.DefenseLocation(16) = mWorking.DefenseLocation(15)
                                        mWorking.DefenseLocation(15) = 0

                                        bPass = True
                                        intMask = 15

                                    ElseIf mWorking.DefenseLocation(12) > 0 And (mInGame(mWorking.Defenders, mWorking.DefenseLocation(12)).Rating_Block >= 35 Or mInGame(mWorking.Defenders, mWorking.DefenseLocation(12)).Rating_Defender >= 30) And mWorking.BallPosition <> 12 Then

                                        mWorking.DefenseLocation(16) = mWorking.DefenseLocation(12)
                                        mWorking.DefenseLocation(12) = 0

                                        bPass = True
                                        intMask = 12

                                    ElseIf mWorking.DefenseLocation(13) > 0 And (mInGame(mWorking.Defenders, mWorking.DefenseLocation(13)).Rating_Block >= 35 Or mInGame(mWorking.Defenders, mWorking.DefenseLocation(13)).Rating_Defender >= 30) And mWorking.BallPosition <> 13 Then

                                        mWorking.DefenseLocation(16) = mWorking.DefenseLocation(13)
                                        mWorking.DefenseLocation(13) = 0

                                        bPass = True
                                        intMask = 13

                                    End If

                                End If

                            End If

                        End If

                    End If

                    'DRIVE
                    mWorking.OffenseLocation(mWorking.BallPosition) = 0
                    ' This relocation to 16 runs for every spot in this branch, whether or not the
                    ' defense was set.
                    mWorking.OffenseLocation(16) = mWorking.PlayerWithBall

                    mWorking.BallPosition = 16

                End If

                ' FoulOnPlay can only be True here if CheckForOffFoul set it during this drive, so
                ' the Else below treats it as a turnover rather than a defensive foul.
                If mWorking.FoulOnPlay = False Then

                    'THINK ABOUT SHOOTING/PASSING
                    If bPass = False Or _
                        mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Passing < 30 Or _
                        mWorking.OffenseLocation(intMask) = 0 Or _
                        mWorking.ShotClock < 5 Then

                        ' The shot is chosen when no helper left a spot, the passer's
                        ' Rating_Passing is under 30, the vacated spot has no offensive player, or
                        ' fewer than 5 remain on the shot clock. Any one of these forces the shot.
                        CheckAssistTakeaway(1)

                        mPossession.PlayerDecision = "Shot"
                        mPossession.PlayFlag = "CarryOutAction"

                        ' In fast-forward the action is only flagged. Otherwise MoveLoop runs with
                        ' move type "HC" before the caller continues.
                        If FastForward = False Then

                            sMoveType = "HC"
                            MoveLoop()

                        End If

                    Else

                        intRand = RandomRange(1, 100)

                        ' The chance to pass is Rating_Passing as a share of passing plus scoring,
                        ' truncated to a whole percent. For example, passing 60 and scoring 40
                        ' gives 60, so draws 1 to 60 pass and 61 to 100 shoot.
                        If intRand <= Int(CDbl(mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Passing / CDbl(mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Passing + mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Scoring) * 100)) Then 'PASS BALL

                            ' Setting PassedOffDrive stops later drives in this possession from
                            ' drawing help again, because every help check above tests this flag.
                            mPossession.PassedOffDrive = True
                            ' The pass goes to the offensive player standing on the spot the help
                            ' defender left.
                            mPossession.PassTarget = mWorking.OffenseLocation(intMask)

                            mPossession.PlayerDecision = "Pass"
                            mPossession.PlayFlag = "CarryOutAction"

                            If FastForward = False Then

                                sMoveType = "HC"
                                MoveLoop()

                            End If

                        Else 'TAKE SHOT

                            CheckAssistTakeaway(1)

                            mPossession.PlayerDecision = "Shot"
                            mPossession.PlayFlag = "CarryOutAction"

                            If FastForward = False Then

                                sMoveType = "HC"
                                MoveLoop()

                            End If

                        End If

                    End If

                Else 'TURNOVER!

                    ' An offensive foul called on the drive gives the ball away. Substitutions are
                    ' checked after the new possession is set up.
                    TurnoverBall()

                    NewPossession()
                    CheckForSubs()

                    mPossession.PlayFlag = "ContinuePossession"

                End If

            Else

                ' A stolen dribble turns the ball over where it was lost. The ball graphic is
                ' placed near the handler's screen position before the possession changes.
                TurnoverBall()

                Dim intL As Integer
                Dim intT As Integer

                ' The horizontal offset depends on the half and on which side had the ball: +2 or
                ' +30 in the first half, −18 or +30 in the second. The vertical offset is always
                ' +8.
                If mWorking.Half = 1 Then

                    If mWorking.Possession = 0 Then

                        intL = LocationHome_L(mWorking.PlayerWithBall) + 2
                        intT = LocationHome_T(mWorking.PlayerWithBall) + 8

                    Else

                        intL = LocationAway_L(mWorking.PlayerWithBall) + 30
                        intT = LocationAway_T(mWorking.PlayerWithBall) + 8

                    End If

                Else

                    If mWorking.Possession = 1 Then

                        intL = LocationAway_L(mWorking.PlayerWithBall) - 18
                        intT = LocationAway_T(mWorking.PlayerWithBall) + 8

                    Else

                        intL = LocationHome_L(mWorking.PlayerWithBall) + 30
                        intT = LocationHome_T(mWorking.PlayerWithBall) + 8

                    End If

                End If

                ' The ball coordinates are always stored, but the animation only refreshes outside
                ' fast-forward.
                LocationBall_L = intL
                LocationBall_T = intT

                If FastForward = False Then

                    UpdateBallAnimation()

                End If

                NewPossession()

                ' A fast break needs a draw of 20 or more plus a BallPosition (as it stands after
                ' NewPossession) of 3 or lower, or of 6 or 7. Any other case resets the ball to
                ' spot 1 and plays a normal possession.
                intRand = RandomRange(1, 100)

                If intRand >= 20 And (mWorking.BallPosition <= 3 Or mWorking.BallPosition = 6 _
                                      Or mWorking.BallPosition = 7) Then

                    mPossession.PlayFlag = "FastBreak"

                Else

                    mWorking.BallPosition = 1

                    mPossession.PlayFlag = "ContinuePossession"

                End If

            End If

        ElseIf mWorking.FoulOnPlay = False And bOffenseMistake = True Then 'Turnover

            ' bHeldBall is a class member read here after CheckForOffenseMistake. A held ball is
            ' settled by the possession arrow instead of always changing possession.
            If bHeldBall = True Then

                ' If the arrow favours the team with the ball, that team keeps it and inbounds
                ' from spot 1. Otherwise the ball turns over and the new team inbounds from spot
                ' 0.
                If mWorking.Possession = mWorking.PossessionArrow Then

                    mWorking.IsInbounds = False
                    mWorking.BallPosition = 1

                    CheckForSubs()
                    mPossession.PlayFlag = "ContinuePossession"

                Else

                    TurnoverBall()
                    NewPossession()

                    mWorking.IsInbounds = False
                    mWorking.BallPosition = 0

                    CheckForSubs()
                    mPossession.PlayFlag = "ContinuePossession"

                End If

                ' The arrow flips after every held ball, whichever team received the ball.
                ChangeArrow()

            Else

                ' Any other offensive mistake is a plain turnover, with the other team inbounding
                ' from spot 0.
                TurnoverBall()
                NewPossession()

                mWorking.IsInbounds = False
                mWorking.BallPosition = 0

                CheckForSubs()
                mPossession.PlayFlag = "ContinuePossession"

            End If

        ElseIf mWorking.FoulOnPlay = True And bOffenseMistake = False Then 'Foul

            ' This branch handles a foul that was already pending when the opening checks
            ' finished. The ball goes dead and substitutions are checked before the penalty is
            ' decided.
            mWorking.IsDeadball = True

            CheckForSubs()

            ' The fouling team is the defense. When Defenders is 0, the home team's foul count
            ' decides the outcome, and fewer than 7 fouls just continues the possession without
            ' free throws.
            If mWorking.Defenders = 0 And mWorking.TeamFoulsHome >= 7 Then

                mPossession.IsShootingFoul = True

                ' From 7 to 9 team fouls FoulShotsLeft is set to 11, and from 10 on it is set to
                ' 2. Both cases mark the foul as shooting and flag free throws.
                If mWorking.TeamFoulsHome < 10 Then

                    mPossession.FoulShotsLeft = 11

                Else

                    mPossession.FoulShotsLeft = 2

                End If

                mPossession.PlayFlag = "ShootFreeThrow"

            ElseIf mWorking.Defenders = 0 And mWorking.TeamFoulsHome < 7 Then

                mPossession.PlayFlag = "ContinuePossession"

            End If

            ' This mirrors the home check for when Defenders is 1, using TeamFoulsAway with the
            ' same thresholds of 7 and 10.
            If mWorking.Defenders = 1 And mWorking.TeamFoulsAway >= 7 Then

                mPossession.IsShootingFoul = True

                If mWorking.TeamFoulsAway < 10 Then

                    mPossession.FoulShotsLeft = 11

                Else

                    mPossession.FoulShotsLeft = 2

                End If

                mPossession.PlayFlag = "ShootFreeThrow"

            ElseIf mWorking.Defenders = 1 And mWorking.TeamFoulsAway < 7 Then

                mPossession.PlayFlag = "ContinuePossession"

            End If

        End If

    End Sub

End Class
