Partial Public Class CSimEngine

    Private Sub ExecutePossession()
        ''Select the correct play function based on playflag
        Dim i As Integer
        Dim iTeam As Integer
        Dim iPlayer As Integer

        ''if home team called for a technical then execute 1
        If mWorking.HomeTech = True Then
            ' Home is checked before visitor, so when both flags are set only the home technical
            ' is set up on this step.
            sGamePBP = sGamePBP & "<br>The ref has called a technical foul on " & mCoach(0).CoachName & "."

            ' Keeps the team that had the ball before the technical, because Possession is about
            ' to be handed to the shooting side.
            intTechPossession = mWorking.Possession

            ' A home technical gives the visitors (1) a dead-ball trip at the frontcourt, with
            ' home (0) defending.
            mWorking.Possession = 1
            mWorking.Defenders = 0
            mWorking.IsDeadball = True
            mWorking.IsInbounds = False
            mWorking.IsTimeout = False
            mWorking.BallPosition = 1

            ' This counts coach technicals only. Player technicals from WorkRefPlayer are not
            ' added here.
            mRef.HomeTechs = mRef.HomeTechs + 1

            'check for ejection
            If mRef.HomeTechs = 2 Then
                ' Ejection happens only when the count lands exactly on 2. The ejected coach's
                ' slot is refilled from the team's GetCoachID(2) coach, so name, skills, temper
                ' and photo all switch.
                sGamePBP = sGamePBP & "<br>" & mRef.RefName & " has ejected " & mCoach(0).CoachName & " from the game."
                'add assistant as head coach
                mCoach(0).CoachName = CoachList.Item(TeamList.Item(mTeam(0).TeamID).GetCoachID(2)).GetFirstName & " " & CoachList.Item(TeamList.Item(mTeam(0).TeamID).GetCoachID(2)).GetLastName
                mCoach(0).DefSkill = CoachList.Item(TeamList.Item(mTeam(0).TeamID).GetCoachID(2)).GetDefSkill(1)
                mCoach(0).OffSkill = CoachList.Item(TeamList.Item(mTeam(0).TeamID).GetCoachID(2)).GetOffSkill(1)
                mCoach(0).Temper = CoachList.Item(TeamList.Item(mTeam(0).TeamID).GetCoachID(2)).Temper
                mCoach(0).CoachPhoto = CoachList.Item(TeamList.Item(mTeam(0).TeamID).GetCoachID(2)).GetCoachPhoto

                ' 0 means no coach control, so the user loses control of the home side for the
                ' rest of the game.
                HomeControl = 0
                ' Favor goes back to -2 whether or not there was an ejection. This puts it well
                ' above the -8 trigger in WorkRef, so another technical needs several more bad
                ' calls.
                mRef.HomeFavor = -2
            ElseIf mRef.HomeTechs < 2 Then
                mRef.HomeFavor = -2
            End If

            ' Technicals are always two shots, and ShootTech takes over on the next step.
            iTechShots = 2
            mPossession.PlayFlag = "ShootTech"
        ElseIf mWorking.VisitorTech = True Then
            ''if visiting team called for a technical then execute 1
            sGamePBP = sGamePBP & "<br>The ref has called a technical foul on " & mCoach(1).CoachName & "."

            ' This mirrors the home block: the home side (0) shoots and the visitors defend.
            intTechPossession = mWorking.Possession

            mWorking.Possession = 0
            mWorking.Defenders = 1
            mWorking.IsDeadball = True
            mWorking.IsInbounds = False
            mWorking.IsTimeout = False
            mWorking.BallPosition = 1

            mRef.VisitorTechs = mRef.VisitorTechs + 1

            'check for ejection
            If mRef.VisitorTechs = 2 Then
                sGamePBP = sGamePBP & "<br>" & mRef.RefName & " has ejected " & mCoach(1).CoachName & " from the game."
                'add assistant as head coach
                mCoach(1).CoachName = CoachList.Item(TeamList.Item(mTeam(1).TeamID).GetCoachID(2)).GetFirstName & " " & CoachList.Item(TeamList.Item(mTeam(1).TeamID).GetCoachID(2)).GetLastName
                mCoach(1).DefSkill = CoachList.Item(TeamList.Item(mTeam(1).TeamID).GetCoachID(2)).GetDefSkill(1)
                mCoach(1).OffSkill = CoachList.Item(TeamList.Item(mTeam(1).TeamID).GetCoachID(2)).GetOffSkill(1)
                mCoach(1).Temper = CoachList.Item(TeamList.Item(mTeam(1).TeamID).GetCoachID(2)).Temper
                mCoach(1).CoachPhoto = CoachList.Item(TeamList.Item(mTeam(1).TeamID).GetCoachID(2)).GetCoachPhoto

                VisitorControl = 0
                mRef.VisitorFavor = -2
            ElseIf mRef.VisitorTechs < 2 Then
                mRef.VisitorFavor = -2
            End If

            iTechShots = 2
            mPossession.PlayFlag = "ShootTech"
        End If

        ' Player technicals are rolled only on a possession with no coach technical pending.
        If mWorking.HomeTech = False And mWorking.VisitorTech = False Then
            For iTeam = 0 To 1
                For iPlayer = 1 To 5
                    ' Each on-court player has a 1-in-120 chance per possession of being checked.
                    i = RandomRange(1, 120)
                    ' Once a teammate has drawn a technical, the rest of that team is skipped, so
                    ' each team gets at most one player technical per possession.
                    If (iTeam = 0 And mWorking.HomeTech = True) Or (iTeam = 1 And mWorking.VisitorTech = True) Then
                        i = 0
                    End If
                    If i = 1 Then
                        ' The threshold blends Attitude 55% and Personality 45%. For example,
                        ' Attitude 60 and Personality 40 give 33 + 18 = 51, so the roll must be 51
                        ' or more. Higher values therefore mean fewer technicals.
                        If RandomRange(1, 85) >= Int(mInGame(iTeam, iPlayer).Attitude * 0.55 + PlayerList.Item(mInGame(iTeam, iPlayer).PlayerID).Personality * 0.45) Then
                            WorkRefPlayer(iTeam, iPlayer)
                        End If
                    End If
                Next iPlayer
            Next iTeam

            ' The flag here comes from WorkRefPlayer. Personal and team fouls are already charged
            ' there, so this block only sets up the shots and resets favor.
            If mWorking.HomeTech = True Then
                intTechPossession = mWorking.Possession

                mWorking.Possession = 1
                mWorking.Defenders = 0
                mWorking.IsDeadball = True
                mWorking.IsInbounds = False
                mWorking.IsTimeout = False
                mWorking.BallPosition = 1

                mRef.HomeFavor = -2

                iTechShots = 2
                mPossession.PlayFlag = "ShootTech"
            ElseIf mWorking.VisitorTech = True Then
                intTechPossession = mWorking.Possession

                mWorking.Possession = 0
                mWorking.Defenders = 1
                mWorking.IsDeadball = True
                mWorking.IsInbounds = False
                mWorking.IsTimeout = False
                mWorking.BallPosition = 1

                mRef.VisitorFavor = -2

                iTechShots = 2
                mPossession.PlayFlag = "ShootTech"
            End If

        End If

        ''if timeout
        If TimeOutFlag = True And mPossession.PlayFlag <> "ShootTech" Then
            ' With free throws pending, PlayFlag is left alone so the shots resume after the
            ' timeout. Otherwise the trip restarts as a new dead-ball possession.
            If mPossession.PlayFlag = "ShootFreeThrow" Then
                mWorking.IsTimeout = True
            Else
                mWorking.IsNewPossession = True
                mWorking.IsInbounds = False
                mWorking.IsDeadball = True
                mWorking.IsTimeout = True
                mPossession.PlayFlag = "ContinuePossession"
            End If

            TimeOut()

            ' The timeout uses up this step, and no play runs.
            Exit Sub
        End If

        With mPossession
            ' An unrecognised flag falls through and does nothing, so the same flag comes back on
            ' the next step.
            Select Case .PlayFlag
                Case "JumpBall"
                    JumpBall()
                Case "ContinuePossession"
                    ContinuePossession()
                Case "InboundBall"
                    InboundBall()
                Case "RunPress"
                    RunPress()
                Case "BringBallUp"
                    BringBallUp()
                Case "DetermineAction"
                    DetermineAction()
                Case "DetermineAction2"
                    DetermineAction2()
                Case "CarryOutAction"
                    CarryOutAction()
                Case "ReboundBall"
                    ReboundBall()
                Case "ReboundBallFT"
                    ReboundBallFT()
                Case "ShootFreeThrow"
                    ShootFreeThrow()
                Case "ShootTech"
                    ShootTech()
                Case "FastBreak"
                    FastBreak()
                Case "FastBreakShot"
                    FastBreakShot()
                Case "PassStealFastBreak"
                    PassStealFastBreak()
                ' A heave takes two steps. ContinuePossession turns "Heave" into "ShootHeave", and
                ' only then does Heave() run.
                Case "Heave"
                    ContinuePossession()
                Case "ShootHeave"
                    Heave()
            End Select
        End With

    End Sub

    Public Sub WorkRef(intTeam As Integer)
        Dim i As Integer

        ' Game type 7 skips this entirely. A team that leads by 20 or more can't work the ref,
        ' while the trailing side still can.
        If GameType = 7 Then Exit Sub 'no foul calling for one-on-one

        ''if HomeTools for the game are exhausted then no foul calling
        ''unless one team is up by 20
        If intTeam = 0 And mWorking.ScoreHome - mWorking.ScoreAway >= 20 Then
            Exit Sub
        End If

        If intTeam = 1 And mWorking.ScoreAway - mWorking.ScoreHome >= 20 Then
            Exit Sub
        End If
        ''first find out if this situation will require a check on foul tendencies
        If intTeam = 0 Then
            ''Home Team
            mRef.HomeTimesWorked = mRef.HomeTimesWorked + 1
            ' HomeTimesWorked is shared with YellRef (+10) and WorkRefPlayer (checks 25). The
            ' 5-point drop fires once the total reaches 20 or more, since a mix of +1 and +10
            ' can step past it.
            If mRef.HomeTimesWorked >= 20 Then
                ''she's getting worn out and will start to blow the whistle eairly
                mRef.Tolerance = mRef.Tolerance - 5
                mRef.HomeTimesWorked = 0
            End If

            i = RandomRange(1, 100)
            ' For example, at Tolerance 70, rolls 71-100 are bad calls and rolls below 10 are
            ' lucky breaks. A Tolerance of 100 or more means no bad calls for home.
            If i > mRef.Tolerance Then
                ''bad call
                mRef.HomeFavor = mRef.HomeFavor - 1
            ElseIf i < Int(mRef.Tolerance / 7) Then
                ''lucky break
                mRef.HomeFavor = mRef.HomeFavor + 1
            End If

            ''see if she should call a technical
            If mRef.HomeFavor <= -8 And mRef.HomeTechs <= 2 Then
                ''take care of tech later
                mWorking.HomeTech = True
            End If

        Else
            ''Visitor called foul
            mRef.VisitorTimesWorked = mRef.VisitorTimesWorked + 1
            If mRef.VisitorTimesWorked >= 20 Then
                ''she's getting worn out and will start to blow the whistle eairly
                mRef.Tolerance = mRef.Tolerance - 5
                mRef.VisitorTimesWorked = 0
            End If

            ' The visitor roll runs to 130, so bad calls are likelier. At Tolerance 70 they cover
            ' 71-130, which is 60 of 130 outcomes.
            i = RandomRange(1, 130)
            If i > mRef.Tolerance Then
                ''bad call
                mRef.VisitorFavor = mRef.VisitorFavor - 1
            ElseIf i < Int(mRef.Tolerance / 7) Then
                ''lucky break
                mRef.VisitorFavor = mRef.VisitorFavor + 1
            End If

            ''see if she should call a technical
            If mRef.VisitorFavor <= -8 And mRef.VisitorTechs <= 2 Then
                ''take care of tech later
                mWorking.VisitorTech = True
            End If

        End If

    End Sub
    Public Sub YellRef(intTeam As Integer)
        Dim i As Integer
        Dim bViolation As Boolean

        ' Game type 100 is skipped here as well as 7. WorkRef checks only 7.
        If GameType = 7 Or GameType = 100 Then Exit Sub 'no foul calling for one-on-one/live PBP mode

        ''if HomeTools for the game are exhausted then no foul calling
        ''unless one team is up by 20
        If intTeam = 0 And mWorking.ScoreHome - mWorking.ScoreAway >= 20 Then
            Exit Sub
        End If

        If intTeam = 1 And mWorking.ScoreAway - mWorking.ScoreHome >= 20 Then
            Exit Sub
        End If

        ''first find out if this situation will require a check on foul tendencies
        If intTeam = 0 Then
            ''Home Team
            mRef.HomeTimesWorked = mRef.HomeTimesWorked + 10
            ' Each yell adds 10, so two yells from a count of 0 reach 20 and lower Tolerance.
            If mRef.HomeTimesWorked >= 20 Then
                ''she's getting worn out and will start to blow the whistle eairly
                mRef.Tolerance = mRef.Tolerance - 5
                mRef.HomeTimesWorked = 0
            End If

            i = RandomRange(1, 100)
            ' Yelling mostly ends in a technical. At Tolerance 70, rolls 1-34 are a bad call (-2
            ' favor, no technical), 35-98 flag a technical with favor shifted by -3 to +3, and 99
            ' or above does nothing.
            If i < Int(mRef.Tolerance / 2) Then
                ''bad call
                mRef.HomeFavor = mRef.HomeFavor - 2
                bViolation = False
            ElseIf i < 99 Then
                ''lucky break
                mRef.HomeFavor = mRef.HomeFavor + RandomRange(0, 6) - 3
                bViolation = True
            Else
                bViolation = False
            End If

            ''see if she should call a technical
            If bViolation = True And mRef.HomeTechs <= 2 Then
                ''take care of tech later
                mWorking.HomeTech = True
            End If
        Else
            ''visitor team
            mRef.VisitorTimesWorked = mRef.VisitorTimesWorked + 10
            If mRef.VisitorTimesWorked >= 20 Then
                ''she's getting worn out and will start to blow the whistle eairly
                mRef.Tolerance = mRef.Tolerance - 5
                mRef.VisitorTimesWorked = 0
            End If

            ' For visitors, rolls 99-130 do nothing, so a technical from yelling is less likely
            ' than for home.
            i = RandomRange(1, 130)
            If i < Int(mRef.Tolerance / 2) Then
                ''bad call
                mRef.VisitorFavor = mRef.VisitorFavor - 2
                bViolation = False
            ElseIf i < 99 Then
                ''lucky break
                mRef.VisitorFavor = mRef.VisitorFavor + RandomRange(0, 6) - 3
                bViolation = True
            Else
                bViolation = False
            End If

            ''see if she should call a technical
            If bViolation = True And mRef.VisitorTechs <= 2 Then
                ''take care of tech later
                mWorking.VisitorTech = True
            End If
        End If


    End Sub


    ''Player-specific
    Private Sub WorkRefPlayer(ByRef intTeam As Integer, ByRef intPlayer As Integer)
        Dim i As Integer

        ' WorkRefPlayer is skipped for the same game types as YellRef. The 20-point rule applies
        ' to the player's own team.
        If GameType = 7 Or GameType = 100 Then Exit Sub 'no player tech for one-on-one/live PBP mode

        ''if HomeTools for the game are exhausted then no foul calling
        ''unless one team is up by 20
        If intTeam = 0 And mWorking.ScoreHome - mWorking.ScoreAway >= 20 Then
            Exit Sub
        End If

        If intTeam = 1 And mWorking.ScoreAway - mWorking.ScoreHome >= 20 Then
            Exit Sub
        End If

        ' One technical or exactly four fouls makes the player immune from here on.
        If mInGameStats(intTeam, intPlayer).Techs = 1 Or mInGameStats(intTeam, intPlayer).Fouls = 4 Then
            'if already has four fouls they cannot get another one
            'if already has a technical foul they cannot get another

            Exit Sub
        End If

        ''first find out if this situation will require a check on foul tendencies
        If intTeam = 0 Then
            ''Home Team
            mRef.HomeTimesWorked = mRef.HomeTimesWorked + 1
            ' Players wear the ref down on the same shared counter, but the drop is checked at 25
            ' instead of 20.
            If mRef.HomeTimesWorked = 25 Then
                ''she's getting worn out and will start to blow the whistle eairly
                mRef.Tolerance = mRef.Tolerance - 5
                mRef.HomeTimesWorked = 0
            End If

            ' Lucky breaks need a roll below Tolerance / 10. For example, at Tolerance 70 that is
            ' rolls below 7, rarer than in WorkRef.
            i = RandomRange(1, 100)
            If i > mRef.Tolerance Then
                ''bad call
                mRef.HomeFavor = mRef.HomeFavor - 1
            ElseIf i < Int(mRef.Tolerance / 10) Then
                ''lucky break
                mRef.HomeFavor = mRef.HomeFavor + 1
            End If

            ''see if she should call a technical
            If mRef.HomeFavor <= -10 Then
                ''take care of tech later
                mWorking.HomeTech = True
                ' A player technical counts as a team foul and a personal foul, unlike a coach
                ' technical.
                mWorking.TeamFoulsHome = mWorking.TeamFoulsHome + 1
                ' Team fouls are capped at 10. Reaching 7 puts the opponent in the bonus.
                If mWorking.TeamFoulsHome > 10 Then mWorking.TeamFoulsHome = 10
                If mWorking.TeamFoulsHome >= 7 Then
                    mWorking.BonusAway = True
                End If
                ' Setting Techs to 1 here is what the check above uses to block a second technical
                ' on this player.
                mInGameStats(intTeam, intPlayer).Techs = mInGameStats(intTeam, intPlayer).Techs + 1
                mInGameStats(intTeam, intPlayer).Fouls = mInGameStats(intTeam, intPlayer).Fouls + 1

                sGamePBP = sGamePBP & "<br>The ref has called a technical foul on " & mInGame(intTeam, intPlayer).PlayerName & "!"
            End If
        Else
            ''visitor team
            mRef.VisitorTimesWorked = mRef.VisitorTimesWorked + 1
            If mRef.VisitorTimesWorked = 25 Then
                ''she's getting worn out and will start to blow the whistle eairly
                mRef.Tolerance = mRef.Tolerance - 5
                mRef.VisitorTimesWorked = 0
            End If

            i = RandomRange(1, 100)
            If i > mRef.Tolerance Then
                ''bad call
                mRef.VisitorFavor = mRef.VisitorFavor - 1
            ElseIf i < Int(mRef.Tolerance / 10) Then
                ''lucky break
                mRef.VisitorFavor = mRef.VisitorFavor + 1
            End If

            ''see if she should call a technical
            If mRef.VisitorFavor <= -10 Then
                ''take care of tech later
                mWorking.VisitorTech = True
                mWorking.TeamFoulsAway = mWorking.TeamFoulsAway + 1
                If mWorking.TeamFoulsAway > 10 Then mWorking.TeamFoulsAway = 10
                If mWorking.TeamFoulsAway >= 7 Then
                    mWorking.BonusHome = True
                End If
                mInGameStats(intTeam, intPlayer).Techs = mInGameStats(intTeam, intPlayer).Techs + 1
                mInGameStats(intTeam, intPlayer).Fouls = mInGameStats(intTeam, intPlayer).Fouls + 1

                sGamePBP = sGamePBP & "<br>The ref has called a technical foul on " & mInGame(intTeam, intPlayer).PlayerName & "!"
            End If
        End If


    End Sub


    Private Sub JumpBall()
        ''takes care of all basketball not direclty add to the final score ""SHOOT""
        '' Shoot() takes care of those that do add to the scoreborad
        Dim iTemp As Integer

        Dim iID As Integer
        Dim i As Integer

        With mWorking
            ' The ball is live and already inbounded after the tip, so ContinuePossession skips
            ' InboundBall.
            .IsNewPossession = True
            .BasketScored = False
            .IsInbounds = True
            .IsDeadball = False
            .IsTimeout = False

            .IsStartOfGame = False

            ' The arrow and defenders are set opposite to whichever side wins the tip.
            iTemp = GetJumpBall(0, 1)
            .Possession = iTemp

            ''set opposite of possession's defense
            If iTemp = 0 Then
                .PossessionArrow = 1
                .Defenders = 1
            Else
                .PossessionArrow = 0
                .Defenders = 0
            End If
        End With

        ' Starters are recorded only in the first half, so a second-half or overtime jump ball
        ' does not overwrite them.
        If mWorking.Half = 1 Then
            ''record the starters at the start of the first half
            For iID = 0 To 1
                For i = 1 To 5
                    mInGameStats(iID, i).GamesStarted = 1
                    mInGameStats(iID, i).StartingPosition = i
                Next i
            Next iID
        End If

        ''base jump ball is taken care of at his point its now down to the tap
        mWorking.PlayerWithBall = 1
        ' The player with the ball is fixed at slot 1 in the frontcourt after the tip.
        mWorking.BallPosition = 1

        ''time off for the jump, after that all plays will determine time off
        iTemp = GetTimeOffClock(1, 2)
        ' This is the only time charge for the tip. After it, each play takes its own time.
        TakeTimeOff(iTemp)

        mPossession.PlayFlag = "ContinuePossession"

        DisplayPBP("JumpBall")
    End Sub
    Private Sub ContinuePossession()
        ''if not finishing off a possession then clear out variables before starting a new one

        With mPossession
            ' This converts a pending heave without clearing play state, so the heave keeps its
            ' shooter.
            If mPossession.PlayFlag = "Heave" Then
                mPossession.PlayFlag = "ShootHeave"
                Exit Sub
            End If

            ' Per-play state is cleared before each play of a possession, not only on new
            ' possessions.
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
            .MadeRightPass = False
        End With

        mWorking.FoulOnPlay = False
        ShootingTeam = 0
        ShootingPlayer = 0
        ' A pending timeout request is dropped here, so one must be raised again before the next
        ' ExecutePossession.
        TimeOutFlag = False
        TimeOutTeam = -1

        ' Sets are chosen once per possession, and DeterminePlayStrategy clears IsNewPossession.
        If mWorking.IsNewPossession = True Then
            ''determine defense strategy for new possession
            DeterminePlayStrategy()
        End If

        ' An inbound takes priority over the backcourt check, because InboundBall decides where
        ' the ball ends up.
        If mWorking.IsInbounds = False Then
            mPossession.PlayFlag = "InboundBall"
            Exit Sub
        End If

        If mWorking.BallPosition = 0 Then
            mPossession.PlayFlag = "BringBallUp"
            Exit Sub
        End If

        ''start the new possession
        mPossession.PlayFlag = "DetermineAction"
    End Sub

    Private Sub DeterminePlayStrategy()
        ''possession strategy for the new possession
        Dim i As Integer

        ' Calling this also clears the dead ball, so the possession starts live.
        mPossession.NewPlayStarted = True

        mWorking.IsDeadball = False

        ''always select a new defense set
        mPossession.DefenseSet = GetDefenseSet()

        'set the play-by-play
        If mWorking.Half = 1 Then
            sGamePBP = sGamePBP & "<br><br>" & mTeam(1).SchoolName & " " & mWorking.ScoreAway & ", " & mTeam(0).SchoolName & " " & mWorking.ScoreHome _
                 & " - " & mWorking.Minutes & ":" & Format(mWorking.Seconds, "00") & ", " & "1st Half"
        ElseIf mWorking.Half = 2 Then
            sGamePBP = sGamePBP & "<br><br>" & mTeam(1).SchoolName & " " & mWorking.ScoreAway & ", " & mTeam(0).SchoolName & " " & mWorking.ScoreHome _
                & " - " & mWorking.Minutes & ":" & Format(mWorking.Seconds, "00") & ", " & "2nd Half"
        Else
            sGamePBP = sGamePBP & "<br><br>" & mTeam(1).SchoolName & " " & mWorking.ScoreAway & ", " & mTeam(0).SchoolName & " " & mWorking.ScoreHome _
                & " - " & mWorking.Minutes & ":" & Format(mWorking.Seconds, "00") & ", " & "Overtime"
        End If

        mPossession.DefensePressure = GetDefensePressure()
        mPossession.OffensePace = GetOffensePace()
        ' Under 30 seconds in the final minute, pace is forced to 4. That pace takes only 2
        ' seconds for setup below.
        If mWorking.Minutes = 0 And mWorking.Seconds < 30 Then
            mPossession.OffensePace = 4
        End If
        ' Defense sets 6-10 are presses, which InboundBall and BringBallUp treat as ">= 6" or ">
        ' 5".
        mPossession.OffenseSet = GetOffenseSet()

        'now no more new possessions
        mWorking.IsNewPossession = False

        'if offense sets are left these will set the play-by-play
        If mPossession.DefenseSet = 1 Then
            sGamePBP = sGamePBP & "<br><br>Defense : Man-to-Man"
        ElseIf mPossession.DefenseSet = 2 Then
            sGamePBP = sGamePBP & "<br><br>Defense : 2-3 Zone"
        ElseIf mPossession.DefenseSet = 3 Then
            sGamePBP = sGamePBP & "<br><br>Defense : 1-3-1 Zone"
        ElseIf mPossession.DefenseSet = 4 Then
            sGamePBP = sGamePBP & "<br><br>Defense : 1-2-2 Zone"
        ElseIf mPossession.DefenseSet = 5 Then
            sGamePBP = sGamePBP & "<br><br>Defense : 3-2 Zone"
        ElseIf mPossession.DefenseSet = 6 Then
            sGamePBP = sGamePBP & "<br><br>Defense : Man Press"
        ElseIf mPossession.DefenseSet = 7 Then
            sGamePBP = sGamePBP & "<br><br>Defense : 1-2-1-1 Press"
        ElseIf mPossession.DefenseSet = 8 Then
            sGamePBP = sGamePBP & "<br><br>Defense : -2-2 Press"
        ElseIf mPossession.DefenseSet = 9 Then
            sGamePBP = sGamePBP & "<br><br>Defense : 2-2-1 Press"
        ElseIf mPossession.DefenseSet = 10 Then
            sGamePBP = sGamePBP & "<br><br>Defense : Half Ct Trap"
        End If

        If mPossession.OffenseSet = 0 Then
            sGamePBP = sGamePBP & "<br>Offense : none<br>"
        ElseIf mPossession.OffenseSet = 1 Then
            sGamePBP = sGamePBP & "<br>Offense : Motion<br>"
        ElseIf mPossession.OffenseSet = 2 Then
            sGamePBP = sGamePBP & "<br>Offense : Flex<br>"
        ElseIf mPossession.OffenseSet = 3 Then
            sGamePBP = sGamePBP & "<br>Offense : High Post<br>"
        ElseIf mPossession.OffenseSet = 4 Then
            sGamePBP = sGamePBP & "<br>Offense : Shuffle<br>"
        ElseIf mPossession.OffenseSet = 5 Then
            sGamePBP = sGamePBP & "<br>Offense : Princeton<br>"
        ElseIf mPossession.OffenseSet = 6 Then
            sGamePBP = sGamePBP & "<br>Offense : Triangle<br>"
        ElseIf mPossession.OffenseSet = 7 Then
            sGamePBP = sGamePBP & "<br>Offense : 5 Out<br>"
        ElseIf mPossession.OffenseSet = 8 Then
            sGamePBP = sGamePBP & "<br>Offense : 1-3-1 Zone Off<br>"
        ElseIf mPossession.OffenseSet = 9 Then
            sGamePBP = sGamePBP & "<br>Offense : 2-3 Zone Off<br>"
        ElseIf mPossession.OffenseSet = 10 Then
            sGamePBP = sGamePBP & "<br>Offense : 1-2-2 Zone Off<br>"
        Else
            sGamePBP = sGamePBP & "<br>Offense : none<br>"
        End If


        ' Setup time is taken only with 20 or more on the shot clock and at least a minute left,
        ' so late possessions lose no extra time.
        If mWorking.ShotClock >= 20 And mWorking.Minutes >= 1 Then
            ''always require some time off
            If mPossession.OffensePace = 1 Then
                i = RandomRange(3, 6)
            ElseIf mPossession.OffensePace = 2 Then
                i = RandomRange(3, 5)
            ElseIf mPossession.OffensePace = 3 Then
                i = RandomRange(2, 5)
            ElseIf mPossession.OffensePace = 4 Then
                i = RandomRange(2, 2)
            Else
                i = RandomRange(2, 3)
            End If

            TakeTimeOff(i)
        End If

        FatiguePlayers()
    End Sub

    Private Sub InboundBall()
        Dim iTime As Integer
        Dim i As Integer

        Dim iHandling(2) As Integer
        Dim iRan As Integer
        Dim iCh As Integer

        ' The outlet is the default receiver, and a called play can override it below.
        mWorking.PlayerWithBall = GetOutlet()

        ''by now the ball is past half court and cannot be reset
        iTime = GetTimeOffClock(1, 1)
        TakeTimeOff(iTime)

        mWorking.IsInbounds = True
        mWorking.IsDeadball = False

        ''set player with ball--->if there is a special play
        If mPossession.SpecificPlay = True Then
            ' If the called player is not on the floor, the outlet keeps the ball.
            For i = 1 To 5
                If mInGame(mWorking.Possession, i).PlayerID = mTeam(mWorking.Possession).PlayerCalled(1) Then
                    mWorking.PlayerWithBall = i
                End If
            Next i
        End If

        ' The touch is counted after any override, so it goes to the final receiver.
        mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches + 1

        If mWorking.BallPosition = 0 Then ''the ball should be brought up
            ''after press defense
            If mPossession.DefenseSet >= 6 Then
                ''brought in by ball 1 or 2
                mWorking.BasketScored = True

                ' Against a press, slot 1's handling counts double. For example, 60 and 50 give
                ' 120 / 170 → 70, so slot 1 gets the ball on rolls up to 70.
                iCh = 0
                iHandling(1) = mInGame(mWorking.Possession, 1).Rating_Handling * 2
                iHandling(2) = mInGame(mWorking.Possession, 2).Rating_Handling
                iCh = iHandling(1) + iHandling(2)
                ' This guards against division by zero when both handling ratings are 0.
                If iCh <= 0 Then iCh = 1
                iHandling(1) = CInt(Int(iHandling(1) / iCh * 100))
                iHandling(2) = 100 - iHandling(1)

                iRan = RandomRange(1, 100)
                If iRan <= iHandling(1) Then
                    mWorking.PlayerWithBall = 1
                Else
                    mWorking.PlayerWithBall = 2
                End If
            End If

            mPossession.PlayFlag = "BringBallUp"
        Else
            mWorking.BallPosition = 1
            mPossession.PlayFlag = "DetermineAction"

            ' A press can't be run on a frontcourt inbound, so any press set is replaced with a
            ' newly drawn set.
            If mPossession.DefenseSet > 5 Then
                ''playflag should have already been set to inbound ball
                mPossession.DefenseSet = GetDefenseSet()
            End If
        End If

        DisplayPBP("Inbound")
    End Sub
    Private Sub BringBallUp()
        Dim i As Integer
        Dim iTime As Integer

        Dim bHeave As Boolean

        bHeave = False

        If mWorking.Minutes = 0 And mWorking.Seconds < 5 Then
            ''if position is in the guards position then go for the heave
            '' always got for heave
            If mWorking.Possession = 0 Then
                ' A heave is taken only in the last 5 seconds of a period, and only by a team that
                ' is tied or behind.
                If mWorking.ScoreHome <= mWorking.ScoreAway Then
                    bHeave = True
                End If
            Else
                If mWorking.ScoreAway <= mWorking.ScoreHome Then
                    bHeave = True
                End If
            End If
        End If

        If mWorking.BasketScored = False Then
            ''No basket was scored
            bDefReady = False

            ' With no basket scored, the ball is brought up unpressed.
            mWorking.BallPosition = 1

            If bHeave = True Then
                ''positioned in the backcourt
                iTime = mWorking.Seconds - 1
                ' The clock is run down to one second before the heave.
                TakeTimeOff(iTime)
                DisplayPBP("BallUpH")
                mPossession.PlayFlag = "Heave"

                ''keep track of touches
                mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches + 1

                Exit Sub
            Else
                ''Determine if outlet is the one with the ball
                iTime = GetTimeOffClock(2, 4)
                TakeTimeOff(iTime)

                i = GetOutlet()

                If mWorking.PlayerWithBall = i Then
                    DisplayPBP("BallUp")
                Else
                    ' PotentialAssistBy is set only for the outlet text and cleared right after,
                    ' so it can't credit a later basket.
                    mWorking.PotentialAssistBy = mWorking.PlayerWithBall
                    mWorking.PlayerWithBall = i
                    DisplayPBP("Outlet")
                    mWorking.PotentialAssistBy = 0

                    ''guard with ball on new possession ready to set an offense play
                    mPossession.OffenseSet = GetOffenseSet()
                End If
            End If

            mPossession.PlayFlag = "ContinuePossession"

            ''keep track of touches
            mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches + 1

        Else ''this possession had already been scored
            ' After a score, the defense is set and may press.
            bDefReady = True
            mWorking.BasketScored = False
            ''Check Defense for possible press

            If mWorking.BallPosition = 0 Then ''Bring Ball Up
                ' Defense sets below 6 are not presses, so the ball walks up.
                If mPossession.DefenseSet < 6 Then
                    ''Then defense is not ready to press
                    mWorking.BallPosition = 1
                    ''Check for heave
                    If bHeave = True Then
                        iTime = mWorking.Seconds - 1
                        TakeTimeOff(iTime)
                        DisplayPBP("BallUpH")
                        mPossession.PlayFlag = "Heave"

                        ''keep track of touches
                        mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches + 1

                        Exit Sub
                    End If
                    iTime = GetTimeOffClock(2, 5)
                    TakeTimeOff(iTime)

                    DisplayPBP("BallUp")
                    mPossession.PlayFlag = "DetermineAction"
                    Exit Sub
                Else ''Defense is in a press
                    ''check for bring ball up
                    If bHeave = True Then
                        ' Against a press, the heave is reached only about half the time.
                        ' Otherwise the press is run.
                        If RandomRange(1, 100) < 50 Then
                            'if defense is pressing then much easier to bring ball up
                            iTime = mWorking.Seconds - 1
                            TakeTimeOff(iTime)
                            DisplayPBP("BallUpH")
                            mPossession.PlayFlag = "Heave"

                            ''keep track of touches
                            mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches + 1

                            Exit Sub
                        Else
                            mPossession.PressStage = 1
                            RunPress()
                            Exit Sub
                        End If

                    End If

                    mPossession.PressStage = 1
                    RunPress()
                End If
            End If
            Exit Sub


        End If

    End Sub

End Class
