' Simulates the ball handler's drive within one possession, reading and rewriting the shared court
' state in mWorking (offensive and defensive slot arrays, BallPosition, FoulOnPlay, team fouls)
' and the decision fields in mPossession. Drive first rolls for a stolen dribble, then for an
' offensive mistake, and only when both fail does it run the drive itself. The drive moves the
' handler into slot 16 or to another open slot, and may pull a help defender off his own slot. The
' outcome is handed back through PlayerDecision, PassTarget and PlayFlag, so the caller's loop
' knows whether to shoot, pass, fast break, shoot free throws or simply continue. The order
' matters: each check's result decides whether the next one runs at all.
Partial Public Class CSimEngine

    ''' <summary>
    ''' Takes no parameters and returns nothing. Every input comes from mWorking, mPossession,
    ''' mInGame and mInGameStats, and every result is written back into them, with PlayFlag naming
    ''' the step the caller should carry out next.
    ''' </summary>
    Private Sub Drive()

        'Drive to the basket

        'EXECUTION ORDER:
        'Roll for single defender
        'Roll for stolen dribble
        'Roll for offense mistake
        'One on One check
        'Roll for foul on drive
        'Check for shot or pass by player

        'Declarations and Constants
        Dim blnStolenDribble As Boolean
        ' Left at its default False when the steal or foul checks skip the mistake roll, so the
        ' branches below read a skipped roll as no mistake.
        Dim blnOffenseMistake As Boolean
        ' Holds the slot a help defender vacated when he was moved toward the ball. It stays 0
        ' when no helper moves, and later picks the teammate who can take a pass out of the drive.
        Dim intPassOnDef As Integer
        Dim lngExperience As Long
        ' Reused for every random roll below; each test reads the roll made just before it.
        Dim intRoll As Integer

        ' Set only when a help defender is moved off his slot. It gates both the offensive-foul
        ' check on a won drive and any chance to pass out of the drive.
        Dim blnDefCorrection As Boolean

        lngExperience = mInGame(mWorking.Possession, mWorking.PlayerWithBall).Experience
        intRoll = RandomRange(1, 100)

        'Check for Steal
        blnStolenDribble = CheckForStolenDribble()

        'Next roll for offense mistake
        If blnStolenDribble = False Then
            ' The mistake roll runs only when no steal was made and no foul is on the play yet, so
            ' a play never carries both a new mistake and an earlier foul from this step.
            If mWorking.FoulOnPlay = False Then
                blnOffenseMistake = CheckForOffenseMistake()
            End If
        End If
        'Else do nothing - any shooting foul on the drive must be after the stolen dribble attempt or careless handle is called

        If mWorking.FoulOnPlay = False And blnOffenseMistake = False Then
            ' Inside the no-foul, no-mistake branch, the steal result chooses between running the
            ' drive and handing the ball over.
            If blnStolenDribble = False Then
                ' Slots below 12, and slot 14, allow a full drive with a one-on-one roll. Any
                ' other slot goes to the outer Else, which walks the handler into slot 16 without
                ' that roll.
                If mWorking.BallPosition < 12 Or mWorking.BallPosition = 14 Then 'cannot drive off of a re-locate
                    ' The one-on-one matchup is rolled only when DefenseSet equals 1. Any other
                    ' value takes the Else branch, which only relocates the handler and leaves
                    ' every defensive slot untouched.
                    If mPossession.DefenseSet = 1 Then
                        Dim strDriveOutcome As String
                        ' CheckOneonOne returns the winning side as a string. Only the exact value
                        ' Offense counts as a won drive; any other value is handled as a stopped
                        ' drive.
                        strDriveOutcome = CheckOneonOne()

                        ' intDefender is read after CheckOneonOne has run, and a value of 0
                        ' records no faced drive.
                        If intDefender > 0 Then
                            mInGameStats(mWorking.Defenders, intDefender).DrivesFaced += 1
                        End If

                        If strDriveOutcome = "Offense" Then
                            ' The handler leaves his old slot and takes slot 16. DefenseLocation
                            ' at the old slot is not changed here, so the on-ball defender stays
                            ' where the drive began.
                            mWorking.OffenseLocation(mWorking.BallPosition) = 0
                            mWorking.OffenseLocation(16) = mWorking.PlayerWithBall
                            mWorking.BallPosition = 16

                            'Defender Block Chance
                            If mPossession.PassedOffDrive = False Then
                                ' Looks for one help defender, checking slots 15, 12 and 13 in
                                ' that order, and takes the first whose Block rating is at least
                                ' 35 or whose Defender rating is at least 25. VB And and Or
                                ' evaluate both sides, so mInGame is indexed with the slot's value
                                ' even when it is 0, and index 0 must be valid there.
                                If mWorking.DefenseLocation(15) > 0 And (mInGame(mWorking.Defenders, mWorking.DefenseLocation(15)).Rating_Block >= 35 Or mInGame(mWorking.Defenders, mWorking.DefenseLocation(15)).Rating_Defender >= 25) Then 'use defender BLOCK rating and chance parameter
                                    ' The helper moves into 16 and his old slot is emptied.
                                    ' intPassOnDef keeps that slot so the pass check can look for
                                    ' a teammate left open there.
                                    mWorking.DefenseLocation(16) = mWorking.DefenseLocation(15)
                                    mWorking.DefenseLocation(15) = 0
                                    blnDefCorrection = True
                                    intPassOnDef = 15
                                ElseIf mWorking.DefenseLocation(12) > 0 And (mInGame(mWorking.Defenders, mWorking.DefenseLocation(12)).Rating_Block >= 35 Or mInGame(mWorking.Defenders, mWorking.DefenseLocation(12)).Rating_Defender >= 25) Then
                                    mWorking.DefenseLocation(16) = mWorking.DefenseLocation(12)
                                    mWorking.DefenseLocation(12) = 0
                                    blnDefCorrection = True
                                    intPassOnDef = 12
                                ElseIf mWorking.DefenseLocation(13) > 0 And (mInGame(mWorking.Defenders, mWorking.DefenseLocation(13)).Rating_Block >= 35 Or mInGame(mWorking.Defenders, mWorking.DefenseLocation(13)).Rating_Defender >= 25) Then
                                    mWorking.DefenseLocation(16) = mWorking.DefenseLocation(13)
                                    mWorking.DefenseLocation(13) = 0
                                    blnDefCorrection = True
                                    intPassOnDef = 13
                                End If

                                ' On a won drive, the offensive foul is rolled only when a helper
                                ' stepped in. The result is stored in FoulOnPlay now, so the
                                ' FoulOnPlay test further down turns it into a turnover.
                                If blnDefCorrection = True Then
                                    'get possible foul earlier
                                    mWorking.FoulOnPlay = CheckForOffFoul()
                                End If
                            End If
                        Else
                            'Update stat for defense
                            mInGameStats(mWorking.Defenders, intDefender).DrivesStopped += 1

                            'Get possible foul earlier
                            mWorking.FoulOnPlay = CheckForOffFoul()
                            ' A stopped drive always rolls for an offensive foul first, then
                            ' bounces the handler out to a new slot.
                            Dim blnBounce As Boolean
                            blnBounce = False

                            ' Odd and even slots bounce to separate target sets: odd slots try 7,
                            ' 11, 9, 13 or 15, and even slots try 6, 10, 8, 12 or 15. For example,
                            ' a drive stopped at slot 3 with a roll of 2 lands at 11 if that slot
                            ' is empty.
                            If mWorking.BallPosition Mod 2 = 1 Then
                                ' The handler and his defender both leave the old slot. At the new
                                ' slot the defender is filled in from the handler's DefendedBy, so
                                ' the matchup moves as a pair.
                                mWorking.OffenseLocation(mWorking.BallPosition) = 0
                                mWorking.DefenseLocation(mWorking.BallPosition) = 0
                                ' Rolls 1 to 5 pick a target, and the loop repeats until it hits
                                ' an empty offensive slot. At least one of the five targets must
                                ' therefore be free for the loop to end.
                                Do While blnBounce = False
                                    ' Each pass through the loop makes a fresh roll. An occupied
                                    ' target simply leaves blnBounce False for another try.
                                    intRoll = RandomRange(1, 5)
                                    If intRoll = 1 Then
                                        If mWorking.OffenseLocation(7) = 0 Then
                                            mWorking.OffenseLocation(7) = mWorking.PlayerWithBall
                                            mWorking.DefenseLocation(7) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                                            mWorking.BallPosition = 7
                                            blnBounce = True
                                        End If
                                    ElseIf intRoll = 2 Then
                                        If mWorking.OffenseLocation(11) = 0 Then
                                            mWorking.OffenseLocation(11) = mWorking.PlayerWithBall
                                            mWorking.DefenseLocation(11) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                                            mWorking.BallPosition = 11
                                            blnBounce = True
                                        End If
                                    ElseIf intRoll = 3 Then
                                        If mWorking.OffenseLocation(9) = 0 Then
                                            mWorking.OffenseLocation(9) = mWorking.PlayerWithBall
                                            mWorking.DefenseLocation(9) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                                            mWorking.BallPosition = 9
                                            blnBounce = True
                                        End If
                                    ElseIf intRoll = 4 Then
                                        If mWorking.OffenseLocation(13) = 0 Then
                                            mWorking.OffenseLocation(13) = mWorking.PlayerWithBall
                                            mWorking.DefenseLocation(13) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                                            mWorking.BallPosition = 13
                                            blnBounce = True
                                        End If
                                    ElseIf intRoll = 5 Then
                                        If mWorking.OffenseLocation(15) = 0 Then
                                            mWorking.OffenseLocation(15) = mWorking.PlayerWithBall
                                            mWorking.DefenseLocation(15) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                                            mWorking.BallPosition = 15
                                            blnBounce = True
                                        End If
                                    End If
                                Loop
                            Else
                                ' Even-slot bounce, with the same retry rule, drawn from 6, 10, 8,
                                ' 12 or 15.
                                mWorking.OffenseLocation(mWorking.BallPosition) = 0
                                mWorking.DefenseLocation(mWorking.BallPosition) = 0
                                Do While blnBounce = False
                                    intRoll = RandomRange(1, 5)
                                    If intRoll = 1 Then
                                        If mWorking.OffenseLocation(6) = 0 Then
                                            mWorking.OffenseLocation(6) = mWorking.PlayerWithBall
                                            mWorking.DefenseLocation(6) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                                            mWorking.BallPosition = 6
                                            blnBounce = True
                                        End If
                                    ElseIf intRoll = 2 Then
                                        If mWorking.OffenseLocation(10) = 0 Then
                                            mWorking.OffenseLocation(10) = mWorking.PlayerWithBall
                                            mWorking.DefenseLocation(10) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                                            mWorking.BallPosition = 10
                                            blnBounce = True
                                        End If
                                    ElseIf intRoll = 3 Then
                                        If mWorking.OffenseLocation(8) = 0 Then
                                            mWorking.OffenseLocation(8) = mWorking.PlayerWithBall
                                            mWorking.DefenseLocation(8) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                                            mWorking.BallPosition = 8
                                            blnBounce = True
                                        End If
                                    ElseIf intRoll = 4 Then
                                        If mWorking.OffenseLocation(12) = 0 Then
                                            mWorking.OffenseLocation(12) = mWorking.PlayerWithBall
                                            mWorking.DefenseLocation(12) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                                            mWorking.BallPosition = 12
                                            blnBounce = True
                                        End If
                                    ElseIf intRoll = 5 Then
                                        If mWorking.OffenseLocation(15) = 0 Then
                                            mWorking.OffenseLocation(15) = mWorking.PlayerWithBall
                                            mWorking.DefenseLocation(15) = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
                                            mWorking.BallPosition = 15
                                            blnBounce = True
                                        End If
                                    End If
                                Loop

                                ' After an even-slot bounce, a help defender may be pulled toward
                                ' the ball's new slot. He is recorded in DefenseLocation2 at that
                                ' slot rather than in DefenseLocation, so the on-ball defender
                                ' placed by the bounce is not overwritten, and the helper's own
                                ' slot is emptied.
                                If mPossession.PassedOffDrive = False Then
                                    ' Each new ball slot has its own helper priority list: 16
                                    ' checks 15, 12, 13; 15 checks 16, 12, 13; 12 checks 15, 8,
                                    ' 13; 13 checks 15, 9, 12. The first match wins, and the
                                    ' Defender threshold is 30 here rather than the 25 used on a
                                    ' won drive.
                                    If mWorking.BallPosition = 16 Then
                                        If mWorking.DefenseLocation(15) > 0 And (mInGame(mWorking.Defenders, mWorking.DefenseLocation(15)).Rating_Block >= 35 Or mInGame(mWorking.Defenders, mWorking.DefenseLocation(15)).Rating_Defender >= 30) Then 'use defender BLOCK rating and chance parameter
                                            mWorking.DefenseLocation2(16) = mWorking.DefenseLocation(15)
                                            mWorking.DefenseLocation(15) = 0
                                            blnDefCorrection = True
                                            intPassOnDef = 15
                                        ElseIf mWorking.DefenseLocation(12) > 0 And (mInGame(mWorking.Defenders, mWorking.DefenseLocation(12)).Rating_Block >= 35 Or mInGame(mWorking.Defenders, mWorking.DefenseLocation(12)).Rating_Defender >= 30) Then
                                            mWorking.DefenseLocation2(16) = mWorking.DefenseLocation(12)
                                            mWorking.DefenseLocation(12) = 0
                                            blnDefCorrection = True
                                            intPassOnDef = 12
                                        ElseIf mWorking.DefenseLocation(13) > 0 And (mInGame(mWorking.Defenders, mWorking.DefenseLocation(13)).Rating_Block >= 35 Or mInGame(mWorking.Defenders, mWorking.DefenseLocation(13)).Rating_Defender >= 30) Then
                                            mWorking.DefenseLocation2(16) = mWorking.DefenseLocation(13)
                                            mWorking.DefenseLocation(13) = 0
                                            blnDefCorrection = True
                                            intPassOnDef = 13
                                        End If
                                    ElseIf mWorking.BallPosition = 15 Then
                                        ' The ball is already at 15, so slot 16 is the first place
                                        ' a helper is taken from.
                                        If mWorking.DefenseLocation(16) > 0 And (mInGame(mWorking.Defenders, mWorking.DefenseLocation(16)).Rating_Block >= 35 Or mInGame(mWorking.Defenders, mWorking.DefenseLocation(16)).Rating_Defender >= 30) Then 'use defender BLOCK rating and chance parameter
                                            mWorking.DefenseLocation2(15) = mWorking.DefenseLocation(16)
                                            mWorking.DefenseLocation(16) = 0
                                            blnDefCorrection = True
                                            intPassOnDef = 16
                                        ElseIf mWorking.DefenseLocation(12) > 0 And (mInGame(mWorking.Defenders, mWorking.DefenseLocation(12)).Rating_Block >= 35 Or mInGame(mWorking.Defenders, mWorking.DefenseLocation(12)).Rating_Defender >= 30) Then
                                            mWorking.DefenseLocation2(15) = mWorking.DefenseLocation(12)
                                            mWorking.DefenseLocation(12) = 0
                                            blnDefCorrection = True
                                            intPassOnDef = 12
                                        ElseIf mWorking.DefenseLocation(13) > 0 And (mInGame(mWorking.Defenders, mWorking.DefenseLocation(13)).Rating_Block >= 35 Or mInGame(mWorking.Defenders, mWorking.DefenseLocation(13)).Rating_Defender >= 30) Then
                                            mWorking.DefenseLocation2(15) = mWorking.DefenseLocation(13)
                                            mWorking.DefenseLocation(13) = 0
                                            blnDefCorrection = True
                                            intPassOnDef = 13
                                        End If
                                    ElseIf mWorking.BallPosition = 12 Then
                                        ' From slot 12 the candidates are 15, then 8, then 13.
                                        If mWorking.DefenseLocation(15) > 0 And (mInGame(mWorking.Defenders, mWorking.DefenseLocation(15)).Rating_Block >= 35 Or mInGame(mWorking.Defenders, mWorking.DefenseLocation(15)).Rating_Defender >= 30) Then 'use defender BLOCK rating and chance parameter
                                            mWorking.DefenseLocation2(12) = mWorking.DefenseLocation(15)
                                            mWorking.DefenseLocation(15) = 0
                                            blnDefCorrection = True
                                            intPassOnDef = 15
                                        ElseIf mWorking.DefenseLocation(8) > 0 And (mInGame(mWorking.Defenders, mWorking.DefenseLocation(8)).Rating_Block >= 35 Or mInGame(mWorking.Defenders, mWorking.DefenseLocation(8)).Rating_Defender >= 30) Then
                                            mWorking.DefenseLocation2(12) = mWorking.DefenseLocation(8)
                                            mWorking.DefenseLocation(8) = 0
                                            blnDefCorrection = True
                                            intPassOnDef = 8
                                        ElseIf mWorking.DefenseLocation(13) > 0 And (mInGame(mWorking.Defenders, mWorking.DefenseLocation(13)).Rating_Block >= 35 Or mInGame(mWorking.Defenders, mWorking.DefenseLocation(13)).Rating_Defender >= 30) Then
                                            mWorking.DefenseLocation2(12) = mWorking.DefenseLocation(13)
                                            mWorking.DefenseLocation(13) = 0
                                            blnDefCorrection = True
                                            intPassOnDef = 13
                                        End If
                                    ElseIf mWorking.BallPosition = 13 Then
                                        ' From slot 13 the candidates are 15, then 9, then 12.
                                        If mWorking.DefenseLocation(15) > 0 And (mInGame(mWorking.Defenders, mWorking.DefenseLocation(15)).Rating_Block >= 35 Or mInGame(mWorking.Defenders, mWorking.DefenseLocation(15)).Rating_Defender >= 30) Then 'use defender BLOCK rating and chance parameter
                                            mWorking.DefenseLocation2(13) = mWorking.DefenseLocation(15)
                                            mWorking.DefenseLocation(15) = 0
                                            blnDefCorrection = True
                                            intPassOnDef = 15
                                        ElseIf mWorking.DefenseLocation(9) > 0 And (mInGame(mWorking.Defenders, mWorking.DefenseLocation(9)).Rating_Block >= 35 Or mInGame(mWorking.Defenders, mWorking.DefenseLocation(9)).Rating_Defender >= 30) Then
                                            mWorking.DefenseLocation2(13) = mWorking.DefenseLocation(9)
                                            mWorking.DefenseLocation(9) = 0
                                            blnDefCorrection = True
                                            intPassOnDef = 9
                                        ElseIf mWorking.DefenseLocation(12) > 0 And (mInGame(mWorking.Defenders, mWorking.DefenseLocation(12)).Rating_Block >= 35 Or mInGame(mWorking.Defenders, mWorking.DefenseLocation(12)).Rating_Defender >= 30) Then
                                            mWorking.DefenseLocation2(13) = mWorking.DefenseLocation(12)
                                            mWorking.DefenseLocation(12) = 0
                                            blnDefCorrection = True
                                            intPassOnDef = 12
                                        End If
                                    End If
                                End If

                            End If
                        End If
                    Else
                        'No dribble out of fastbreak
                        Dim blnBounce As Boolean
                        ' Only the handler's offensive slot and BallPosition change in this
                        ' branch. No defender is placed beside him at his new slot.
                        blnBounce = False
                        ' Slot 1 is tested before the parity check because it is odd and would
                        ' otherwise use the odd-slot targets. From 1 the handler goes to 10, 11,
                        ' 6, 7 or 14.
                        If mWorking.BallPosition = 1 Then
                            mWorking.OffenseLocation(mWorking.BallPosition) = 0
                            ' Retries until an empty target is drawn, as in the bounces above.
                            Do While blnBounce = False
                                intRoll = RandomRange(1, 5)
                                If intRoll = 1 Then
                                    If mWorking.OffenseLocation(10) = 0 Then
                                        mWorking.OffenseLocation(10) = mWorking.PlayerWithBall
                                        mWorking.BallPosition = 10
                                        blnBounce = True
                                    End If
                                ElseIf intRoll = 2 Then
                                    If mWorking.OffenseLocation(11) = 0 Then
                                        mWorking.OffenseLocation(11) = mWorking.PlayerWithBall
                                        mWorking.BallPosition = 11
                                        blnBounce = True
                                    End If
                                ElseIf intRoll = 3 Then
                                    If mWorking.OffenseLocation(6) = 0 Then
                                        mWorking.OffenseLocation(6) = mWorking.PlayerWithBall
                                        mWorking.BallPosition = 6
                                        blnBounce = True
                                    End If
                                ElseIf intRoll = 4 Then
                                    If mWorking.OffenseLocation(7) = 0 Then
                                        mWorking.OffenseLocation(7) = mWorking.PlayerWithBall
                                        mWorking.BallPosition = 7
                                        blnBounce = True
                                    End If
                                ElseIf intRoll = 5 Then
                                    If mWorking.OffenseLocation(14) = 0 Then
                                        mWorking.OffenseLocation(14) = mWorking.PlayerWithBall
                                        mWorking.BallPosition = 14
                                        blnBounce = True
                                    End If
                                End If
                            Loop
                        ElseIf mWorking.BallPosition Mod 2 = 1 Then
                            ' Other odd slots move to 7, 11, 9, 14 or 13. Slot 14 can be drawn
                            ' from either parity on this path but is never a bounce target on a
                            ' stopped drive.
                            mWorking.OffenseLocation(mWorking.BallPosition) = 0
                            Do While blnBounce = False
                                intRoll = RandomRange(1, 5)
                                If intRoll = 1 Then
                                    If mWorking.OffenseLocation(7) = 0 Then
                                        mWorking.OffenseLocation(7) = mWorking.PlayerWithBall
                                        mWorking.BallPosition = 7
                                        blnBounce = True
                                    End If
                                ElseIf intRoll = 2 Then
                                    If mWorking.OffenseLocation(11) = 0 Then
                                        mWorking.OffenseLocation(11) = mWorking.PlayerWithBall
                                        mWorking.BallPosition = 11
                                        blnBounce = True
                                    End If
                                ElseIf intRoll = 3 Then
                                    If mWorking.OffenseLocation(9) = 0 Then
                                        mWorking.OffenseLocation(9) = mWorking.PlayerWithBall
                                        mWorking.BallPosition = 9
                                        blnBounce = True
                                    End If
                                ElseIf intRoll = 4 Then
                                    If mWorking.OffenseLocation(14) = 0 Then
                                        mWorking.OffenseLocation(14) = mWorking.PlayerWithBall
                                        mWorking.BallPosition = 14
                                        blnBounce = True
                                    End If
                                ElseIf intRoll = 5 Then
                                    If mWorking.OffenseLocation(13) = 0 Then
                                        mWorking.OffenseLocation(13) = mWorking.PlayerWithBall
                                        mWorking.BallPosition = 13
                                        blnBounce = True
                                    End If
                                End If
                            Loop
                        Else
                            ' Even slots move to 6, 10, 8, 14 or 12.
                            mWorking.OffenseLocation(mWorking.BallPosition) = 0
                            Do While blnBounce = False
                                intRoll = RandomRange(1, 5)
                                If intRoll = 1 Then
                                    If mWorking.OffenseLocation(6) = 0 Then
                                        mWorking.OffenseLocation(6) = mWorking.PlayerWithBall
                                        mWorking.BallPosition = 6
                                        blnBounce = True
                                    End If
                                ElseIf intRoll = 2 Then
                                    If mWorking.OffenseLocation(10) = 0 Then
                                        mWorking.OffenseLocation(10) = mWorking.PlayerWithBall
                                        mWorking.BallPosition = 10
                                        blnBounce = True
                                    End If
                                ElseIf intRoll = 3 Then
                                    If mWorking.OffenseLocation(8) = 0 Then
                                        mWorking.OffenseLocation(8) = mWorking.PlayerWithBall
                                        mWorking.BallPosition = 8
                                        blnBounce = True
                                    End If
                                ElseIf intRoll = 4 Then
                                    If mWorking.OffenseLocation(14) = 0 Then
                                        mWorking.OffenseLocation(14) = mWorking.PlayerWithBall
                                        mWorking.BallPosition = 14
                                        blnBounce = True
                                    End If
                                ElseIf intRoll = 5 Then
                                    If mWorking.OffenseLocation(12) = 0 Then
                                        mWorking.OffenseLocation(12) = mWorking.PlayerWithBall
                                        mWorking.BallPosition = 12
                                        blnBounce = True
                                    End If
                                End If
                            Loop
                        End If
                    End If
                Else 'if ball position is in position > 11
                    ' A handler at 12, 13, 15 or above gets no one-on-one roll. When DefenseSet
                    ' equals 1 and intDefender is set, his defender gets one chance to follow him
                    ' into 16.
                    If mPossession.DefenseSet = 1 Then
                        If intDefender > 0 Then
                            intRoll = RandomRange(1, 100)
                            ' The follow chance is the Defender rating minus 10, against a roll of
                            ' 1 to 100. A rating of 70 follows on any roll up to 60; a rating of
                            ' 10 or less never follows.
                            If intRoll <= mInGame(mWorking.Defenders, intDefender).Rating_Defender - 10 Then
                                ' The on-ball defender shifts from the ball's slot into 16. Any
                                ' helper found next goes to DefenseLocation2(16), so the two do
                                ' not overwrite each other.
                                mWorking.DefenseLocation(mWorking.BallPosition) = 0
                                mWorking.DefenseLocation(16) = intDefender

                                If mPossession.PassedOffDrive = False Then
                                    ' Same 15, 12, 13 priority with thresholds of 35 Block or 30
                                    ' Defender. The chosen helper's own slot is emptied.
                                    If mWorking.DefenseLocation(15) > 0 And (mInGame(mWorking.Defenders, mWorking.DefenseLocation(15)).Rating_Block >= 35 Or mInGame(mWorking.Defenders, mWorking.DefenseLocation(15)).Rating_Defender >= 30) Then 'use defender BLOCK rating and chance parameter
                                        mWorking.DefenseLocation2(16) = mWorking.DefenseLocation(15)
                                        mWorking.DefenseLocation(15) = 0
                                        blnDefCorrection = True
                                        intPassOnDef = 15
                                    ElseIf mWorking.DefenseLocation(12) > 0 And (mInGame(mWorking.Defenders, mWorking.DefenseLocation(12)).Rating_Block >= 35 Or mInGame(mWorking.Defenders, mWorking.DefenseLocation(12)).Rating_Defender >= 30) Then
                                        mWorking.DefenseLocation2(16) = mWorking.DefenseLocation(12)
                                        mWorking.DefenseLocation(12) = 0
                                        blnDefCorrection = True
                                        intPassOnDef = 12
                                    ElseIf mWorking.DefenseLocation(13) > 0 And (mInGame(mWorking.Defenders, mWorking.DefenseLocation(13)).Rating_Block >= 35 Or mInGame(mWorking.Defenders, mWorking.DefenseLocation(13)).Rating_Defender >= 30) Then
                                        mWorking.DefenseLocation2(16) = mWorking.DefenseLocation(13)
                                        mWorking.DefenseLocation(13) = 0
                                        blnDefCorrection = True
                                        intPassOnDef = 13
                                    End If
                                End If
                            Else
                                ' If the on-ball defender does not follow, a helper takes slot 16
                                ' in DefenseLocation itself. Each candidate is skipped when his
                                ' slot is the ball's own slot, whose defender stayed put.
                                If mPossession.PassedOffDrive = False Then
                                    If mWorking.DefenseLocation(15) > 0 And (mInGame(mWorking.Defenders, mWorking.DefenseLocation(15)).Rating_Block >= 35 Or mInGame(mWorking.Defenders, mWorking.DefenseLocation(15)).Rating_Defender >= 30) And mWorking.BallPosition <> 15 Then 'use defender BLOCK rating and chance parameter
                                        mWorking.DefenseLocation(16) = mWorking.DefenseLocation(15)
                                        mWorking.DefenseLocation(15) = 0
                                        blnDefCorrection = True
                                        intPassOnDef = 15
                                    ElseIf mWorking.DefenseLocation(12) > 0 And (mInGame(mWorking.Defenders, mWorking.DefenseLocation(12)).Rating_Block >= 35 Or mInGame(mWorking.Defenders, mWorking.DefenseLocation(12)).Rating_Defender >= 30) And mWorking.BallPosition <> 12 Then
                                        mWorking.DefenseLocation(16) = mWorking.DefenseLocation(12)
                                        mWorking.DefenseLocation(12) = 0
                                        blnDefCorrection = True
                                        intPassOnDef = 12
                                    ElseIf mWorking.DefenseLocation(13) > 0 And (mInGame(mWorking.Defenders, mWorking.DefenseLocation(13)).Rating_Block >= 35 Or mInGame(mWorking.Defenders, mWorking.DefenseLocation(13)).Rating_Defender >= 30) And mWorking.BallPosition <> 13 Then
                                        mWorking.DefenseLocation(16) = mWorking.DefenseLocation(13)
                                        mWorking.DefenseLocation(13) = 0
                                        blnDefCorrection = True
                                        intPassOnDef = 13
                                    End If
                                End If
                            End If
                        End If
                    End If

                    ' Whatever the defence did, the handler always ends in slot 16 on this path.
                    mWorking.OffenseLocation(mWorking.BallPosition) = 0
                    mWorking.OffenseLocation(16) = mWorking.PlayerWithBall
                    mWorking.BallPosition = 16
                End If

                ' FoulOnPlay may have been set by the offensive-foul checks above. In that case
                ' the possession ends as a turnover instead of a shot or pass.
                If mWorking.FoulOnPlay = False Then
                    'One on One conditionals
                    If blnDefCorrection = False Or mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Passing < 30 Or mWorking.OffenseLocation(intPassOnDef) = 0 Or mWorking.ShotClock < 5 Then
                        ' CheckAssistTakeaway is called with 1 before each shot decision in this
                        ' routine, on both shot paths.
                        CheckAssistTakeaway(1)
                        mPossession.PlayerDecision = "Shot"
                        mPossession.PlayFlag = "CarryOutAction"
                    Else
                        Dim blnSuccessfulPass As Boolean

                        ' The pass chance is Passing divided by Passing plus Scoring, scaled to
                        ' 100 and truncated by Int. With Passing 50 and Scoring 70, 50 / 120 * 100
                        ' = 41.67, which truncates to 41, so a roll of 41 or less is a pass.
                        intRoll = RandomRange(1, 100)
                        If intRoll <= Int(mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Passing / (mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Passing + mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Scoring) * 100) Then
                            blnSuccessfulPass = True
                        End If

                        If blnSuccessfulPass = True Then
                            ' PassedOffDrive is set, so a later Drive call skips every
                            ' help-defender move while the flag stays True. PassTarget names the
                            ' teammate at the slot the helper vacated.
                            mPossession.PassedOffDrive = True
                            mPossession.PassTarget = mWorking.OffenseLocation(intPassOnDef)

                            ' The pass itself is not resolved here; the caller acts on
                            ' PlayerDecision once PlayFlag asks it to carry out the action.
                            mPossession.PlayerDecision = "Pass"
                            mPossession.PlayFlag = "CarryOutAction"
                        Else
                            ' A failed pass roll falls back to a shot, the same outcome as the
                            ' first branch.
                            CheckAssistTakeaway(1)
                            mPossession.PlayerDecision = "Shot"
                            mPossession.PlayFlag = "CarryOutAction"
                        End If
                    End If
                Else
                    ' An offensive foul from the drive hands the ball over, starts the next
                    ' possession and checks substitutions before play resumes.
                    TurnoverBall()
                    NewPossession()
                    CheckForSubs()
                    mPossession.PlayFlag = "ContinuePossession"
                End If
            Else
                'Stolen dribble
                TurnoverBall()
                ' A stolen dribble switches possession at once. BallPosition, still where the
                ' steal happened, is then read to decide on a fast break.
                NewPossession()

                'Conditionally fastbreak
                If RandomRange(1, 100) >= 20 And (mWorking.BallPosition <= 3 Or mWorking.BallPosition = 6 Or mWorking.BallPosition = 7) Then
                    mPossession.PlayFlag = "FastBreak"  'possibly activate fast break
                Else
                    'set to passing situation because no fastbreak
                    mWorking.BallPosition = 1
                    mPossession.PlayFlag = "ContinuePossession"
                End If
            End If
        ElseIf mWorking.FoulOnPlay = False And blnOffenseMistake = True Then
            ' An offensive mistake gives the ball to the other side from an inbound. IsInbounds is
            ' cleared and BallPosition is reset to 0 before substitutions are checked.
            TurnoverBall()
            NewPossession()

            mWorking.IsInbounds = False
            mWorking.BallPosition = 0
            CheckForSubs()
            mPossession.PlayFlag = "ContinuePossession"
        ElseIf mWorking.FoulOnPlay = True And blnOffenseMistake = False Then
            ' Reached when FoulOnPlay was already True after the steal and mistake checks and no
            ' mistake was rolled. Play is stopped as a dead ball, and substitutions are allowed
            ' before any free throws.
            mWorking.IsDeadball = True
            CheckForSubs()

            ' Defenders equal to 0 reads TeamFoulsHome. Fewer than 7 fouls simply resume the
            ' possession; 7 to 9 set FoulShotsLeft to 11; 10 or more set it to 2. The last two
            ' cases are marked as shooting fouls, so with 8 home fouls FoulShotsLeft becomes 11.
            If mWorking.Defenders = 0 And mWorking.TeamFoulsHome >= 7 Then
                mPossession.IsShootingFoul = True

                If mWorking.TeamFoulsHome < 10 Then
                    mPossession.FoulShotsLeft = 11
                Else
                    mPossession.FoulShotsLeft = 2
                End If

                mPossession.PlayFlag = "ShootFreeThrow"
            ElseIf mWorking.Defenders = 0 And mWorking.TeamFoulsHome < 7 Then
                mPossession.PlayFlag = "ContinuePossession"
            End If

            ' Same rule for the away side when Defenders equals 1. Defenders cannot equal both 0
            ' and 1, so at most one of the two blocks runs.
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
