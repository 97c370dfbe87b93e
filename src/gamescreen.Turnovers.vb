' Handles the ball changing hands in the game engine: setting up a fast break after a stolen pass,
' charging turnover statistics, and resetting state when possession flips. PassStealFastBreak
' rewrites the shared court slot arrays in mWorking so that slot 16 holds the ball, then drives
' MoveLoop unless FastForward is set. TurnoverBall only updates mInGameStats and sets
' IsNewPossession, indexing by mWorking.Possession and mWorking.Defenders as they stand, so it
' must run before NewPossession swaps those two. NewPossession swaps the teams, clears
' per-possession fields, runs any queued on-score timeout and pushes timeout button state to the
' web UI.
Imports System.Data.SQLite
Imports ElectricUI
Partial Public Class gamescreen
    Inherits BasePageHandler
    Implements ICustomPageBackground

#Region "Declarations"
#End Region

    ''' <summary>
    ''' Builds a fast break after a pass is stolen. It picks a backcourt player (intBack), maybe
    ''' passes the ball on, gathers the four remaining players of each side into intOnOffense and
    ''' intOnDefense, and writes them into fixed court slots 15, 6, 11 and 1, with slot 16 for the
    ''' ball handler and intBack.
    ''' </summary>
    Private Sub PassStealFastBreak()
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim intOnOffense(4) As Integer
        Dim intOnDefense(4) As Integer
        Dim bChosen(5) As Boolean
        Dim intDefenders As Integer
        mWorking.PotentialAssistBy = 0
        ' intBack is a class-level field rather than a local, so the value chosen below stays
        ' visible to other members after this method returns.
        intBack = 0

        If mPossession.DefenseSet <= 6 Then
            'if passed from 2-1-2, then backcourt player is anyone but the passer
            For i = 1 To 16
                ' Takes the player in the lowest-numbered occupied OffenseLocation slot, checking
                ' slots 1 to 16; later matches are ignored because intBack is no longer 0.
                If mWorking.OffenseLocation(i) > 0 AndAlso intBack = 0 Then intBack = mWorking.OffenseLocation(i)
            Next 'i
            ' Falls back to player 1 when every offense slot is empty.
            If intBack = 0 Then intBack = 1
        ElseIf mPossession.DefenseSet = 7 Or mPossession.DefenseSet = 9 Or mPossession.DefenseSet = 10 Then
            'if passed from 2-2-1, then backcourt player is player 1
            intBack = 5
        ElseIf mPossession.DefenseSet = 8 Then
            'if passed form 3-1-1, then backcourt player is the other guard
            'if passer has the ball, then player 1 has it, so 4 is backcourt
            If mWorking.PlayerWithBall = 1 Then
                ' In set 8 the backcourt player is 4 when player 1 holds the ball, and 5 in every
                ' other case.
                intBack = 4
            Else
                intBack = 5
            End If
        End If

        'set the new positions for Fast Break
        mWorking.BallPosition = 16
        ' Ball position 16 is the slot that OffenseLocation(16) and DefenseLocation(16) fill at
        ' the end of this method.
        mPossession.PlayFlag = "FastBreakShot"

        'Pass or Keep it?
        Dim intKeep As Integer
        ' The roll is checked against 85 below, and the same intKeep later chooses between the
        ' HCFB and HC move types.
        intKeep = ModGlobals.RandomRange(1, 100)
        If mPossession.DefenseSet = 10 Then intKeep = 1 'full court press force defender to keep ball if he gets it
        ' Values below 85 take the pass branch. Set 10 always lands here, because the line above
        ' forces intKeep to 1.
        If intKeep < 85 Then
            'pass it
            'new player with the ball
            Dim bFound As Boolean = False
            Dim i2 As Integer
            If mPossession.DefenseSet <= 6 Then
                ' Redraws from 1 to 5 until the result differs from the current holder, so the
                ' ball always moves to a new player.
                While bFound = False
                    i2 = ModGlobals.RandomRange(1, 5)
                    If i2 <> mWorking.PlayerWithBall Then bFound = True
                End While
            ElseIf mPossession.DefenseSet <= 9 Then
                'is 7, 8, 9
                i2 = ModGlobals.RandomRange(4, 5)
                ' 9 - i2 swaps 4 and 5. For example, if player 4 holds the ball and 4 is drawn,
                ' the pass goes to 5.
                If i2 = mWorking.PlayerWithBall Then i2 = 9 - i2
            ElseIf mPossession.DefenseSet = 10 Then
                i2 = ModGlobals.RandomRange(1, 2)
                If i2 = 1 Then
                    i2 = 3
                Else
                    i2 = 5
                End If
                ' 8 - i2 swaps 3 and 5 in the same way. If player 5 holds the ball and 5 is drawn,
                ' the pass goes to 3.
                If i2 = mWorking.PlayerWithBall Then i2 = 8 - i2
            End If
            ' The previous holder is recorded as the possible assist man before the ball changes
            ' hands.
            mWorking.PotentialAssistBy = mWorking.PlayerWithBall
            mWorking.PlayerWithBall = i2
            'add a touch
            mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches + 1
        End If

        ' Index 0 of both arrays is never used; positions 1 to 4 map onto court slots 15, 6, 11
        ' and 1 below.
        For i = 1 To 4
            intOnOffense(i) = 0
            intOnDefense(i) = 0
        Next i

        ' For sets up to 6, each side is built from the current slot arrays, once for team 0 and
        ' once for team 1. Players found in OffenseLocation, except intBack, fill intOnDefense.
        ' Players found in DefenseLocation, except the new ball holder, fill intOnOffense. bChosen
        ' keeps a player who sits in several slots from being added twice.
        If mPossession.DefenseSet <= 6 Then
            'defender perspective
            For j = 0 To 1
                'offense on defense
                'defense on offense
                For k = 1 To 5
                    bChosen(k) = False
                Next k
                intDefenders = 0
                'defender perspective
                For i = 1 To 15
                    ' Only the pass where j equals the defending team reads OffenseLocation; the
                    ' other pass reads DefenseLocation.
                    If mWorking.Defenders = j Then
                        If (mWorking.OffenseLocation(i) > 0) And (mWorking.OffenseLocation(i) <> intBack) Then
                            If bChosen(mWorking.OffenseLocation(i)) = False Then
                                bChosen(mWorking.OffenseLocation(i)) = True
                                intDefenders = intDefenders + 1
                                intOnDefense(intDefenders) = mWorking.OffenseLocation(i)
                            End If
                        End If
                    Else
                        If (mWorking.DefenseLocation(i) > 0) And (mWorking.DefenseLocation(i) <> mWorking.PlayerWithBall) Then
                            If bChosen(mWorking.DefenseLocation(i)) = False Then
                                bChosen(mWorking.DefenseLocation(i)) = True
                                intDefenders = intDefenders + 1
                                intOnOffense(intDefenders) = mWorking.DefenseLocation(i)
                            End If
                        End If
                    End If
                Next i
            Next j
        ElseIf mPossession.DefenseSet = 7 Then
            ' Fixed tables list the four teammates of the holder in slot order. A holder not
            ' listed (such as 3) leaves intOnOffense at zero.
            If mWorking.PlayerWithBall = 1 Then
                intOnOffense(1) = 5
                intOnOffense(2) = 4
                intOnOffense(3) = 2
                intOnOffense(4) = 3
            ElseIf mWorking.PlayerWithBall = 2 Then
                intOnOffense(1) = 5
                intOnOffense(2) = 4
                intOnOffense(3) = 1
                intOnOffense(4) = 3
            ElseIf mWorking.PlayerWithBall = 4 Then
                intOnOffense(1) = 5
                intOnOffense(2) = 1
                intOnOffense(3) = 2
                intOnOffense(4) = 3
            ElseIf mWorking.PlayerWithBall = 5 Then
                intOnOffense(1) = 4
                intOnOffense(2) = 1
                intOnOffense(3) = 2
                intOnOffense(4) = 3
            End If

            intOnDefense(1) = 1
            intOnDefense(2) = 3
            intOnDefense(3) = 2
            intOnDefense(4) = 4
        ElseIf mPossession.DefenseSet <= 9 Then
            If mWorking.PlayerWithBall = 1 Then
                intOnOffense(1) = 5
                intOnOffense(2) = 4
                intOnOffense(3) = 2
                intOnOffense(4) = 3
            ElseIf mWorking.PlayerWithBall = 2 Then
                intOnOffense(1) = 5
                intOnOffense(2) = 4
                intOnOffense(3) = 1
                intOnOffense(4) = 3
            ElseIf mWorking.PlayerWithBall = 4 Then
                intOnOffense(1) = 5
                intOnOffense(2) = 1
                intOnOffense(3) = 2
                intOnOffense(4) = 3
            ElseIf mWorking.PlayerWithBall = 5 Then
                intOnOffense(1) = 4
                intOnOffense(2) = 1
                intOnOffense(3) = 2
                intOnOffense(4) = 3
            End If

            'return to 2-1-2
            If intBack = 4 Then intOnDefense(1) = 5 Else intOnDefense(1) = 4
            ' For example, with intBack = 5 the defense fills slots 15, 6, 11 and 1 with players
            ' 4, 2, 3 and 1.
            intOnDefense(2) = 2
            intOnDefense(3) = 3
            intOnDefense(4) = 1
        ElseIf mPossession.DefenseSet = 10 Then
            ' Set 10 only lists holders 3 and 5, matching the only players the pass branch above
            ' can pick for that set.
            If mWorking.PlayerWithBall = 3 Then
                intOnOffense(1) = 5
                intOnOffense(2) = 4
                intOnOffense(3) = 2
                intOnOffense(4) = 1
            ElseIf mWorking.PlayerWithBall = 5 Then
                intOnOffense(1) = 3
                intOnOffense(2) = 4
                intOnOffense(3) = 2
                intOnOffense(4) = 1
            End If
            ' The defender order swaps 3 and 4 at the front depending on whether 3 has the ball.
            If mWorking.PlayerWithBall = 3 Then
                intOnDefense(1) = 3
                intOnDefense(2) = 4
            Else
                intOnDefense(1) = 4
                intOnDefense(2) = 3
            End If
            intOnDefense(3) = 2
            intOnDefense(4) = 1
        End If

        'setup match-ups in semi random way
        For i = 1 To 16
            ' All 16 slots of all three location arrays are cleared before the fast-break layout
            ' is written, so no player from the half-court layout stays in a slot.
            mWorking.OffenseLocation(i) = 0
            mWorking.DefenseLocation(i) = 0
            mWorking.DefenseLocation2(i) = 0
        Next i

        'adjust the defense in case there was a switch of direcion
        mWorking.OffenseLocation(16) = mWorking.PlayerWithBall
        ' intBack is placed with the ball in slot 16 as the lone defender back.
        mWorking.DefenseLocation(16) = intBack

        ' Example, set 7 with player 2 holding: offense slots 15, 6, 11 and 1 get players 5, 4, 1
        ' and 3, and defense slots get 1, 3, 2 and 4.
        mWorking.OffenseLocation(15) = intOnOffense(1)
        mWorking.OffenseLocation(6) = intOnOffense(2)
        mWorking.OffenseLocation(11) = intOnOffense(3)
        mWorking.OffenseLocation(1) = intOnOffense(4)

        mWorking.DefenseLocation(15) = intOnDefense(1)
        mWorking.DefenseLocation(6) = intOnDefense(2)
        mWorking.DefenseLocation(11) = intOnDefense(3)
        mWorking.DefenseLocation(1) = intOnDefense(4)

        'execute this move
        If Not FastForward Then
            ' A kept ball (roll 85 or higher) uses move type HCFB; a passed ball uses HC.
            If intKeep >= 85 Then sMoveType = "HCFB" Else sMoveType = "HC"
            MoveLoop()
        End If
    End Sub

    ''' <summary>
    ''' Charges a turnover and credits the defender held in intDefender. It does not swap
    ''' possession; that is left to NewPossession.
    ''' </summary>
    Private Sub TurnoverBall()
        'if this is a new possession but defender must leave ball for a foul, then give ball to correct team
        If mWorking.FoulOnPlay = False Then
            ' On a stolen pass the passer, held in PotentialAssistBy, is charged rather than the
            ' current PlayerWithBall.
            If mPossession.PlayerDecision = "Pass" Then
                mInGameStats(mWorking.Possession, mWorking.PotentialAssistBy).Turnovers = mInGameStats(mWorking.Possession, mWorking.PotentialAssistBy).Turnovers + 1
                mInGameStats(mWorking.Defenders, intDefender).TOForced = mInGameStats(mWorking.Defenders, intDefender).TOForced + 1
                mInGameStats(mWorking.Defenders, intDefender).Touches = mInGameStats(mWorking.Defenders, intDefender).Touches + 1
            Else
                mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Turnovers = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Turnovers + 1
                ' A steal is credited only when bHeldBall is set; TOForced and Touches are
                ' credited either way.
                If bHeldBall Then mInGameStats(mWorking.Defenders, intDefender).Steals = mInGameStats(mWorking.Defenders, intDefender).Steals + 1
                mInGameStats(mWorking.Defenders, intDefender).TOForced = mInGameStats(mWorking.Defenders, intDefender).TOForced + 1
                mInGameStats(mWorking.Defenders, intDefender).Touches = mInGameStats(mWorking.Defenders, intDefender).Touches + 1
            End If
            'set variables for the new possession
            mWorking.IsNewPossession = True
        Else
            ' When a foul is on the play, the turnover is charged as an offensive foul: the
            ' defender gets a charge and a forced turnover, but no touch.
            mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Turnovers = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Turnovers + 1
            mInGameStats(mWorking.Defenders, intDefender).TOForced = mInGameStats(mWorking.Defenders, intDefender).TOForced + 1
            mInGameStats(mWorking.Defenders, intDefender).Charges = mInGameStats(mWorking.Defenders, intDefender).Charges + 1
            'set variables for the new possession
            mWorking.IsNewPossession = True
        End If
    End Sub

    ''' <summary>
    ''' Flips possession and resets all per-possession state. The timeout check uses BasketScored,
    ''' and the button flags are computed after the swap, so they reflect the team that now has the
    ''' ball.
    ''' </summary>
    Private Sub NewPossession()
        Dim i As Integer
        Dim j As Integer

        ' Fatigue and the three UI refreshes run before the swap, so they see the possession that
        ' just ended.
        FatiguePlayers()
        g_webUI.executeJavaScript("vbUpdateFromOff()")
        g_webUI.executeJavaScript("vbUpdateFromDef()")
        g_webUI.executeJavaScript("vbUpdateFromMatchups()")

        mWorking.BallPosition = 0
        mWorking.PotentialAssistBy = 0

        ' The shot clock is reset for the new possession.
        ResetShotClock(True)

        j = mWorking.Possession
        ' Swaps offense and defense through the temporary j.
        mWorking.Possession = mWorking.Defenders
        mWorking.Defenders = j
        mWorking.IsNewPossession = True

        mWorking.TimeOffClock = 0

        'run a timeout if necessary
        If mWorking.BasketScored Then
            mWorking.IsInbounds = False
            ' Only the first queued on-score timeout runs, in the order team 0 full (60), team 0
            ' short (30), team 1 full, team 1 short. All four flags are cleared below whether or
            ' not one ran.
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

        mTeam(0).TOFonScore = 0
        mTeam(0).TO30onScore = 0
        mTeam(1).TOFonScore = 0
        mTeam(1).TO30onScore = 0
        ' The UI is told to clear its on-score timeout requests to match the flags just reset.
        g_webUI.executeJavaScript("vbClearOnScore()")
        ' Clears the play decision, pass and foul-shot state so the next play starts from scratch,
        ' with NewPlayStarted set.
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
        mWorking.FoulOnPlay = False
        ShootingTeam = 0
        ShootingPlayer = 0
        TimeOutFlag = False
        ' TimeOutTeam is set to -1 here, after any TimeOut call above has already used it.
        TimeOutTeam = -1
        bPutback = False

        Dim sHomeFullFlag As String
        Dim s30FlagTeamHome, sFullFlagTeamVis As String
        Dim s30FlagTeamVis As String
        ' A team's timeout buttons read Y only when that side is under control (flag = 1), now has
        ' the ball, and still has timeouts of that kind left; otherwise they read N.
        If HomeControl = 1 And mWorking.Possession = 0 Then
            If mWorking.HomeFullTimeOuts > 0 Then
                sHomeFullFlag = "Y"
            Else
                sHomeFullFlag = "N"
            End If

            If mWorking.Home30sTimeOuts > 0 Then
                s30FlagTeamHome = "Y"
            Else
                s30FlagTeamHome = "N"
            End If
        Else
            sHomeFullFlag = "N"
            s30FlagTeamHome = "N"
        End If
        If VisitorControl = 1 And mWorking.Possession = 1 Then
            If mWorking.AwayFullTimeOuts > 0 Then
                sFullFlagTeamVis = "Y"
            Else
                sFullFlagTeamVis = "N"
            End If
            If mWorking.Away30sTimeOuts > 0 Then
                s30FlagTeamVis = "Y"
            Else
                s30FlagTeamVis = "N"
            End If
        Else
            sFullFlagTeamVis = "N"
            s30FlagTeamVis = "N"
        End If
        ' The four flags are passed in the order home full, home 30, visitor full, visitor 30,
        ' each wrapped in single quotes as JavaScript string arguments.
        g_webUI.executeJavaScript("vbUpdateTimeout('" & sHomeFullFlag & "', '" & s30FlagTeamHome & "', '" & sFullFlagTeamVis & "', '" & s30FlagTeamVis & "')")


        'reset status
        For i = 0 To 1
            For j = 1 To 5
                ' Each player's defensive assignment is restored from DefendedByOrig for both
                ' teams, undoing any switches made during the last possession.
                mInGame(i, j).DefendedBy = mInGame(i, j).DefendedByOrig
            Next j
        Next i

    End Sub

End Class
