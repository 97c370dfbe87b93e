' Runs a simulated basketball possession one step at a time, as a state machine keyed on the text
' in mPossession.PlayFlag. ExecutePossession first handles coach technical fouls, either already
' flagged or rolled for each on-court player through WorkRefPlayer, and then either diverts to
' TimeOut or calls the handler that PlayFlag names. Each handler updates the shared mWorking and
' mPossession state, the play-by-play text and the web UI, then stores the next step in PlayFlag
' so that the next call picks up from there. JumpBall opens play, and ContinuePossession clears
' per-play fields and routes to InboundBall, BringBallUp or DetermineAction. DeterminePlayStrategy
' picks sets and pace when a new possession begins, and BringBallUp moves the ball into the front
' court or falls into RunPress or a last-second heave.
#Region "Imports Statements"
Imports System.Drawing
Imports System.Math
Imports System.Threading
Imports ElectricUI
#End Region

Partial Public Class gamescreen
    Inherits BasePageHandler
    Implements ICustomPageBackground

#Region "Variable Declarations"
#Region "NEW STUFF/ANIMATE"
#End Region

#Region "PLAY BY PLAY"
#End Region

#Region "DETERMINE ACTION"
#End Region

#Region "Possession Variables"
#End Region

#Region "Shoot Technical Free Throws"
#End Region

#Region "GLOBAL DATA STRUCTURES"
#End Region

#End Region

#Region "Possession Subroutines"
    ''' <summary>
    ''' Runs one step of the possession, with technicals taking priority over the flagged step; the
    ''' next step is left in PlayFlag. A flag matching none of the listed names does nothing, so
    ''' PlayFlag keeps its value and the next call sees the same flag again.
    ''' </summary>
    Private Sub ExecutePossession()
        Dim iTeam As Integer
        Dim mPlayer As Integer
        Dim intRoll As Integer
        Dim sSound As String

        ' A technical on the home coach awards the visitors (Possession 1) a dead ball in the
        ' front court, and PlayFlag is forced to ShootTech.
        If mWorking.HomeTech = True Then 'technical foul on home team
            sSound = "whistle"
            PlayGameSound(sSound)

            g_webUI.html("#imgref", "<image src='app://html/images/gamescreen/tech.png'>", False)
            sGamePBP &= "<br>The ref has called a technical foul on " & mCoach(0).CoachName & "."
            g_webUI.html("#pbptxt", sGamePBP, False)
            g_webUI.html("#labpbp", "<div class='ui big label' style='background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(0).PrimeColor)) & "; color:white'><img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(0).LogoPath & "> Technical Foul - " & mCoach(0).CoachName & " </div>", False)

            ' The team that had the ball is saved in intTechPossession before Possession is
            ' overwritten with the shooting team.
            intTechPossession = mWorking.Possession
            mWorking.Possession = 1
            mWorking.Defenders = 0
            mWorking.IsDeadball = True
            mWorking.IsInbounds = False
            mWorking.IsTimeout = False
            mWorking.BallPosition = 1
            mRef.HomeTechs += 1
            ' The second home technical ejects the coach, who is replaced by the team's coach at
            ' GetCoachID(2), with name, skills, temper and photo copied in. HomeControl becomes 0,
            ' which takes this team out of the branch that JumpBall treats as human-controlled. A
            ' count above 2 matches neither branch, so HomeFavor is left as it was.
            If mRef.HomeTechs = 2 Then
                sGamePBP &= "<br>" & mRef.RefName & " has ejected " & mCoach(0).CoachName & " from the game."
                g_webUI.html("#pbptxt", sGamePBP, False)
                mCoach(0).CoachName = CoachList.Item(TeamList.Item(mTeam(0).TeamID).GetCoachID(2)).GetFirstName & " " & CoachList.Item(TeamList.Item(mTeam(0).TeamID).GetCoachID(2)).GetLastName
                mCoach(0).DefSkill = CoachList.Item(TeamList.Item(mTeam(0).TeamID).GetCoachID(2)).GetDefSkill(1)
                mCoach(0).OffSkill = CoachList.Item(TeamList.Item(mTeam(0).TeamID).GetCoachID(2)).GetOffSkill(1)
                mCoach(0).Temper = CoachList.Item(TeamList.Item(mTeam(0).TeamID).GetCoachID(2)).Temper
                mCoach(0).CoachPhoto = CoachList.Item(TeamList.Item(mTeam(0).TeamID).GetCoachID(2)).GetCoachPhoto()
                HomeControl = 0
                mRef.HomeFavor = -2
                g_webUI.executeJavaScript("vbEjectHome()")
            ElseIf mRef.HomeTechs < 2 Then
                mRef.HomeFavor = -2
            End If
            ' A technical that was already flagged gives one shot; a technical raised by the
            ' player rolls below gives two.
            iTechShots = 1
            mPossession.PlayFlag = "ShootTech"
        ElseIf mWorking.VisitorTech = True Then 'technical foul on visiting team
            sSound = "whistle"
            PlayGameSound(sSound)

            g_webUI.html("#imgref", "<image src='app://html/images/gamescreen/tech.png'>", False)
            sGamePBP &= "<br>The ref has called a technical foul on " & mCoach(1).CoachName & "."
            g_webUI.html("#pbptxt", sGamePBP, False)
            g_webUI.html("#labpbp", "<div class='ui big label' style='background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(1).PrimeColor)) & "; color:white'><img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(1).LogoPath & "> Technical Foul - " & mCoach(1).CoachName & " </div>", False)

            intTechPossession = mWorking.Possession
            mWorking.Possession = 0
            mWorking.Defenders = 1
            mWorking.IsDeadball = True
            mWorking.IsInbounds = False
            mWorking.IsTimeout = False
            mWorking.BallPosition = 1
            mRef.VisitorTechs += 1
            If mRef.VisitorTechs = 2 Then
                sGamePBP &= "<br>" & mRef.RefName & " has ejected " & mCoach(1).CoachName & " from the game."
                g_webUI.html("#pbptxt", sGamePBP, False)
                mCoach(1).CoachName = CoachList.Item(TeamList.Item(mTeam(1).TeamID).GetCoachID(2)).GetFirstName & " " & CoachList.Item(TeamList.Item(mTeam(1).TeamID).GetCoachID(2)).GetLastName
                mCoach(1).DefSkill = CoachList.Item(TeamList.Item(mTeam(1).TeamID).GetCoachID(2)).GetDefSkill(1)
                mCoach(1).OffSkill = CoachList.Item(TeamList.Item(mTeam(1).TeamID).GetCoachID(2)).GetOffSkill(1)
                mCoach(1).Temper = CoachList.Item(TeamList.Item(mTeam(1).TeamID).GetCoachID(2)).Temper
                mCoach(1).CoachPhoto = CoachList.Item(TeamList.Item(mTeam(1).TeamID).GetCoachID(2)).GetCoachPhoto()
                VisitorControl = 0
                mRef.VisitorFavor = -2
                g_webUI.executeJavaScript("vbEjectAway()")
            ElseIf mRef.VisitorTechs < 2 Then
                mRef.VisitorFavor = -2
            End If
            iTechShots = 1
            mPossession.PlayFlag = "ShootTech"
        End If

        ' Players are rolled only when neither technical was already flagged, so one call never
        ' stacks a flagged technical with a rolled one.
        If mWorking.HomeTech = False And mWorking.VisitorTech = False Then
            For iTeam = 0 To 1
                For mPlayer = 1 To 5
                    ' Each of the ten on-court players is first rolled 1 to 120, and only a roll
                    ' of exactly 1 goes on to the temperament check.
                    intRoll = RandomRange(1, 120)

                    ' If an earlier WorkRefPlayer call in this loop has set the team's technical
                    ' flag, later players on that team get roll 0 and cannot trigger the check
                    ' again.
                    If iTeam = 0 And mWorking.HomeTech = True Then
                        intRoll = 0
                    ElseIf iTeam = 1 And mWorking.VisitorTech = True Then
                        intRoll = 0
                    End If

                    ' The second roll (1 to 85) must reach Int(Attitude*0.55 + Personality*0.45).
                    ' For example, Attitude 60 and Personality 40 give Int(33 + 18) = 51, so 35 of
                    ' 85 rolls pass, about 1 in 291 per player per call.
                    If (intRoll = 1 AndAlso RandomRange(1, 85) >= Int((mInGame(iTeam, mPlayer).Attitude * 0.55) + (PlayerList.Item(mInGame(iTeam, mPlayer).PlayerID).Personality * 0.45))) Then WorkRefPlayer(iTeam, mPlayer)
                Next mPlayer
            Next iTeam
            ' A technical raised by WorkRefPlayer in the loop gets the same dead-ball setup as a
            ' flagged one, but with two shots and no change to the technical count or any ejection
            ' check here.
            If mWorking.HomeTech = True Then 'technical foul on home team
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
            ElseIf mWorking.VisitorTech = True Then 'technical foul on visiting team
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

        ' A timeout waits until technical shots are taken. During free throws it keeps the current
        ' PlayFlag, so shooting resumes after TimeOut. Any other flag is replaced by a new dead-ball
        ' possession that must be inbounded.
        If TimeOutFlag = True And mPossession.PlayFlag <> "ShootTech" Then
            If Not mPossession.PlayFlag = "ShootFreeThrow" Then
                mWorking.IsNewPossession = True
                mWorking.IsInbounds = False
                mWorking.IsDeadball = True
                mWorking.IsTimeout = True
                mPossession.PlayFlag = "ContinuePossession"
            Else
                mWorking.IsTimeout = True
            End If
            ' TimeOut runs instead of any play handler, so the flagged step waits for a later
            ' call.
            TimeOut()
        Else
            ' The Heave flag is sent to ContinuePossession, which only turns it into ShootHeave,
            ' so a heave takes two calls before Heave itself runs.
            With mPossession
                If .PlayFlag = "JumpBall" Then
                    JumpBall()
                ElseIf .PlayFlag = "ContinuePossession" Then
                    ContinuePossession()
                ElseIf .PlayFlag = "InboundBall" Then
                    InboundBall()
                ElseIf .PlayFlag = "RunPress" Then
                    RunPress()
                ElseIf .PlayFlag = "BringBallUp" Then
                    BringBallUp()
                ElseIf .PlayFlag = "DetermineAction" Then
                    DetermineAction()
                ElseIf .PlayFlag = "DetermineAction2" Then
                    DetermineAction2()
                ElseIf .PlayFlag = "CarryOutAction" Then
                    CarryOutAction()
                ElseIf .PlayFlag = "ReboundBall" Then
                    ReboundBall()
                ElseIf .PlayFlag = "ReboundBallFT" Then
                    ReboundBallFT()
                ElseIf .PlayFlag = "ShootFreeThrow" Then
                    ShootFreeThrow()
                ElseIf .PlayFlag = "ShootTech" Then
                    ShootTech()
                ElseIf .PlayFlag = "FastBreak" Then
                    FastBreak()
                ElseIf .PlayFlag = "FastBreakShot" Then
                    FastBreakShot()
                ElseIf .PlayFlag = "PassStealFastBreak" Then
                    PassStealFastBreak()
                ElseIf .PlayFlag = "Heave" Then
                    ContinuePossession()
                ElseIf .PlayFlag = "ShootHeave" Then
                    Heave()
                End If
            End With
        End If
    End Sub

    ''' <summary>
    ''' Starts play from a jump ball. The winner from GetJumpBall(0, 1) gets the ball and the other
    ''' team gets the possession arrow; the ball is placed in the front court with slot 1 holding
    ''' it.
    ''' </summary>
    Private Sub JumpBall()
        Dim intBall As Integer
        Dim mTeam As Integer
        Dim mPlayer As Integer

        mWorking.IsNewPossession = True

        mWorking.BasketScored = False
        mWorking.IsInbounds = True
        mWorking.IsDeadball = False
        mWorking.IsTimeout = False
        mWorking.IsStartOfGame = False
        intBall = GetJumpBall(0, 1)
        mWorking.Possession = intBall
        If intBall = 0 Then
            mWorking.PossessionArrow = 1
            mWorking.Defenders = 1
        Else
            mWorking.PossessionArrow = 0
            mWorking.Defenders = 0
        End If
        ' In the first half the five players in each team's slots are credited with a start, and
        ' the slot number is recorded as their starting position.
        If mWorking.Half = 1 Then
            For mTeam = 0 To 1
                For mPlayer = 1 To 5
                    mInGameStats(mTeam, mPlayer).GamesStarted = 1
                    mInGameStats(mTeam, mPlayer).StartingPosition = mPlayer
                Next mPlayer
            Next mTeam
        End If
        mWorking.PlayerWithBall = 1
        mWorking.BallPosition = 1
        TakeTimeOff(GetTimeOffClock(1, 2))

        ' After the tip the next call goes through ContinuePossession, which sees IsNewPossession
        ' and picks the play strategy.
        mPossession.PlayFlag = "ContinuePossession"

        If mWorking.Possession = 0 Then
            g_webUI.executeJavaScript("vbHomePoss()")
        Else
            g_webUI.executeJavaScript("vbAwayPoss()")
        End If

        Dim strHomeTimeOut As String
        Dim strAwayTimeOut As String
        Dim strHomeMediaTimeOut As String
        Dim strAwayMediaTimeOut As String

        ' Timeout buttons can be offered only to the team that won the tip, and only when that
        ' side is under human control (control value 1) with timeouts of that kind left. The four
        ' Y/N flags are passed in home-full, home-30s, away-full, away-30s order to
        ' vbUpdateTimeout.
        If intBall = 0 Then  'home ball
            If HomeControl = 1 Then 'if human team
                If mWorking.HomeFullTimeOuts > 0 Then
                    strHomeTimeOut = "Y"
                Else
                    strHomeTimeOut = "N"
                End If
                If mWorking.Home30sTimeOuts > 0 Then
                    strHomeMediaTimeOut = "Y"
                Else
                    strHomeMediaTimeOut = "N"
                End If
            Else
                strHomeTimeOut = "N"
                strHomeMediaTimeOut = "N"
            End If
            strAwayTimeOut = "N"
            strAwayMediaTimeOut = "N"
        Else
            If VisitorControl = 1 Then 'if human team
                If mWorking.AwayFullTimeOuts > 0 Then
                    strAwayTimeOut = "Y"
                Else
                    strAwayTimeOut = "N"
                End If
                If mWorking.Away30sTimeOuts > 0 Then
                    strAwayMediaTimeOut = "Y"
                Else
                    strAwayMediaTimeOut = "N"
                End If
            Else
                strAwayTimeOut = "N"
                strAwayMediaTimeOut = "N"
            End If
            strHomeTimeOut = "N"
            strHomeMediaTimeOut = "N"
        End If
        g_webUI.executeJavaScript("vbUpdateTimeout('" & strHomeTimeOut & "', '" & strHomeMediaTimeOut & "', '" & strAwayTimeOut & "', '" & strAwayMediaTimeOut & "')")

        DisplayPBP("JumpBall")
        ' Under FastForward the pulse and move animation are skipped, but the state changes above
        ' have already been made.
        If Not FastForward = True Then
            g_webUI.executeJavaScript("vbPulseBall()")
            MessagePumpSet(100)
            sMoveType = "JumpBall"
            MoveLoop()
        End If
    End Sub

    ''' <summary>
    ''' Clears per-play fields between plays and routes the ball. A pending Heave is the one
    ''' exception: it only becomes ShootHeave, and every other field keeps its value so the heave is
    ''' shot from the current state.
    ''' </summary>
    Private Sub ContinuePossession()
        With mPossession
            If .PlayFlag = "Heave" Then
                .PlayFlag = "ShootHeave"
            Else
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

                mWorking.FoulOnPlay = False
                ShootingTeam = 0
                ShootingPlayer = 0
                ' Any pending timeout request is cleared here, so a request has to be set again
                ' after this point for ExecutePossession to divert to TimeOut.
                TimeOutFlag = False
                TimeOutTeam = -1

                ' DeterminePlayStrategy runs before the routing below and clears IsDeadball, so
                ' the strategy is fixed before the first handler of the possession runs.
                If mWorking.IsNewPossession = True Then
                    DeterminePlayStrategy()
                End If

                ' Routing order: a ball not yet inbounded goes to InboundBall. An inbounded ball
                ' in the rear court (BallPosition 0) goes to BringBallUp, and otherwise the play
                ' goes straight to DetermineAction.
                If mWorking.IsInbounds = False Then
                    .PlayFlag = "InboundBall"
                Else
                    If mWorking.BallPosition = 0 Then
                        .PlayFlag = "BringBallUp"
                    Else
                        .PlayFlag = "DetermineAction"
                    End If
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' Sets the defense, pace and offense for a new possession and writes a score and clock header
    ''' to the play-by-play, labeled Overtime for any half above 2. It clears IsNewPossession so
    ''' that the strategy is picked once per possession.
    ''' </summary>
    Private Sub DeterminePlayStrategy()

        mPossession.NewPlayStarted = True
        mWorking.IsDeadball = False

        mPossession.DefenseSet = GetDefenseSet()

        If mWorking.Half = 1 Then
            sGamePBP &= "<br><br>" & mTeam(1).SchoolName & " " & mWorking.ScoreAway & ", " & mTeam(0).SchoolName & " " & mWorking.ScoreHome & " - " & mWorking.Minutes & ":" & Format(mWorking.Seconds, "00") & ", 1st Half"
        ElseIf mWorking.Half = 2 Then
            sGamePBP &= "<br><br>" & mTeam(1).SchoolName & " " & mWorking.ScoreAway & ", " & mTeam(0).SchoolName & " " & mWorking.ScoreHome & " - " & mWorking.Minutes & ":" & Format(mWorking.Seconds, "00") & ", 2nd Half"
        Else
            sGamePBP &= "<br><br>" & mTeam(1).SchoolName & " " & mWorking.ScoreAway & ", " & mTeam(0).SchoolName & " " & mWorking.ScoreHome & " - " & mWorking.Minutes & ":" & Format(mWorking.Seconds, "00") & ", Overtime"
        End If

        g_webUI.html("#pbptxt", sGamePBP, False)

        mPossession.DefensePressure = GetDefensePressure()
        mPossession.OffensePace = GetOffensePace()

        ' In the last 30 seconds of a period the pace is forced to 4 before GetOffenseSet is
        ' called.
        If mWorking.Minutes = 0 And mWorking.Seconds < 30 Then
            mPossession.OffensePace = 4
        End If
        mPossession.OffenseSet = GetOffenseSet()
        mWorking.IsNewPossession = False

        Dim iTime As Integer

        ' Clock is run off only with at least 20 on the shot clock and at least a minute left, for
        ' example pace 1 takes 3 to 6 seconds and pace 4 exactly 2. Because the forced pace above
        ' needs Minutes = 0, it never reaches this runoff, and any pace other than 1 to 4 takes 2
        ' to 3 seconds.
        If mWorking.ShotClock >= 20 And mWorking.Minutes >= 1 Then
            If mPossession.OffensePace = 1 Then
                iTime = RandomRange(3, 6)
            ElseIf mPossession.OffensePace = 2 Then
                iTime = RandomRange(3, 5)
            ElseIf mPossession.OffensePace = 3 Then
                iTime = RandomRange(2, 5)
            ElseIf mPossession.OffensePace = 4 Then
                iTime = RandomRange(2, 2)
            Else
                iTime = RandomRange(2, 3)
            End If
            TakeTimeOff(iTime)
        End If

        ' Fatigue is applied once per new possession, after any clock runoff.
        FatiguePlayers()
    End Sub

    ''' <summary>
    ''' Puts the ball in play from out of bounds. The receiver is the GetOutlet choice, overridden
    ''' by the on-court player matching PlayerCalled(1) when a specific play is set.
    ''' </summary>
    Private Sub InboundBall()

        Dim iPotProbs(2) As Integer
        Dim intBall As Integer

        mWorking.PlayerWithBall = GetOutlet()

        TakeTimeOff(GetTimeOffClock(1, 1))
        mWorking.IsInbounds = True
        mWorking.IsDeadball = False

        ' if a play was set
        If mPossession.SpecificPlay = True Then
            Dim mPlayer As Integer
            For mPlayer = 1 To 5
                If mInGame(mWorking.Possession, mPlayer).PlayerID = mTeam(mWorking.Possession).PlayerCalled(1) Then
                    mWorking.PlayerWithBall = mPlayer
                End If
            Next mPlayer
        End If

        ' The touch is credited before any press reselection below, so under a press it goes to
        ' the outlet or called player rather than the final ball handler.
        mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches += 1

        If mWorking.BallPosition = 0 Then 'rear court
            ' Against a press (DefenseSet 6 or more) the ball goes to slot 1 or slot 2, weighted
            ' by slot 1 handling counted double. For example, handling 60 and 40 gives 120/160 =
            ' 75, so rolls 1 to 75 pick slot 1. If both ratings are 0, the divisor is clamped to 1
            ' and slot 2 always gets the ball.
            If mPossession.DefenseSet >= 6 Then 'defense set to press
                ' Setting BasketScored here is what sends the following BringBallUp call into its
                ' press branch instead of the normal bring-up.
                mWorking.BasketScored = True  'enable defense to register turnover

                intBall = 0
                iPotProbs(1) = mInGame(mWorking.Possession, 1).Rating_Handling * 2
                iPotProbs(2) = mInGame(mWorking.Possession, 2).Rating_Handling

                intBall = iPotProbs(1) + iPotProbs(2)
                If intBall <= 0 Then intBall = 1
                iPotProbs(1) = CInt(Int(iPotProbs(1) / intBall * 100))
                iPotProbs(2) = 100 - iPotProbs(1)

                intBall = RandomRange(1, 100)
                If intBall <= iPotProbs(1) Then
                    mWorking.PlayerWithBall = 1
                Else
                    mWorking.PlayerWithBall = 2
                End If
            End If

            DisplayInboundFull()
            mPossession.PlayFlag = "BringBallUp"
        Else 'front court
            mWorking.BallPosition = 1
            DisplayInboundHalf()
            mPossession.PlayFlag = "DetermineAction"

            ' A press set cannot carry over to a half-court inbound, so it is replaced by a fresh
            ' GetDefenseSet result, which can itself be above 5.
            If mPossession.DefenseSet > 5 Then 'defense set to press
                mPossession.DefenseSet = GetDefenseSet()
            End If
        End If

        DisplayPBP("Inbound")
        If Not FastForward = True Then
            sMoveType = "Pass"
            MoveLoop()
        End If
    End Sub

    ''' <summary>
    ''' Advances the ball from the rear court. With BasketScored False it walks the ball up,
    ''' possibly after an outlet pass; with BasketScored True it either brings the ball up against a
    ''' normal defense or breaks a press through RunPress.
    ''' </summary>
    Private Sub BringBallUp()
        Dim intOutlet As Integer

        Dim locXStart As Integer
        Dim locYStart As Integer

        Dim bDefSetTested As Boolean = False

        ' Late-game urgency applies only with under 5 seconds in the final minute and the team
        ' with the ball tied or trailing.
        If mWorking.Minutes = 0 And mWorking.Seconds < 5 Then
            If mWorking.Possession = 0 Then
                If mWorking.ScoreHome <= mWorking.ScoreAway Then
                    bDefSetTested = True
                End If
            Else
                If mWorking.ScoreAway <= mWorking.ScoreHome Then
                    bDefSetTested = True
                End If
            End If
        End If


        If mWorking.BasketScored = False Then 'no shot started
            bDefReady = False

            mWorking.BallPosition = 1

            ' A desperation heave passes Seconds - 1 to TakeTimeOff, so 4 seconds left gives 3.
            ' Setting PlayFlag to Heave routes the next call through ContinuePossession to Heave.
            If bDefSetTested = True Then ' if time is less than 5 seconds
                TakeTimeOff(mWorking.Seconds - 1)
                DisplayPBP("BallUpH")
                mPossession.PlayFlag = "Heave"
                mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches + 1

                If Not FastForward = True Then
                    sMoveType = "Heave"
                    MoveLoop()
                End If

            Else  ' time is not a factor

                TakeTimeOff(GetTimeOffClock(2, 4))

                intOutlet = GetOutlet()

                ' When GetOutlet names a different player, the passer is stored in
                ' PotentialAssistBy only while the Outlet line is shown and is then cleared, so
                ' the outlet pass does not stay recorded as a possible assist. A new offense set
                ' is picked for the new handler.
                If mWorking.PlayerWithBall = intOutlet Then
                    DisplayPBP("BallUp")
                Else
                    mWorking.PotentialAssistBy = mWorking.PlayerWithBall
                    mWorking.PlayerWithBall = intOutlet

                    DisplayPBP("Outlet")
                    mWorking.PotentialAssistBy = 0

                    mPossession.OffenseSet = GetOffenseSet()

                    ' The ball is drawn at the receiver's marker, offset by 2 or 30 pixels across.
                    ' Which team gets which offset swaps between the first half and the later
                    ' halves, since the teams change ends.
                    If mWorking.Half = 1 Then
                        If mWorking.Possession = 1 Then 'away ball
                            locXStart = LocationAway_L(mWorking.PlayerWithBall) + 2
                            locYStart = LocationAway_T(mWorking.PlayerWithBall) + 8
                        Else
                            locXStart = LocationHome_L(mWorking.PlayerWithBall) + 30
                            locYStart = LocationHome_T(mWorking.PlayerWithBall) + 8
                        End If
                    Else
                        If mWorking.Possession = 0 Then 'home ball
                            locXStart = LocationHome_L(mWorking.PlayerWithBall) + 2
                            locYStart = LocationHome_T(mWorking.PlayerWithBall) + 8
                        Else
                            locXStart = LocationAway_L(mWorking.PlayerWithBall) + 30
                            locYStart = LocationAway_T(mWorking.PlayerWithBall) + 8
                        End If
                    End If

                    LocationBall_L = locXStart
                    LocationBall_T = locYStart

                    If Not FastForward = True Then
                        UpdateBallAnimation()
                    End If
                End If

                ' This path returns to ContinuePossession, which with the ball now inbounded in
                ' the front court routes to DetermineAction.
                mPossession.PlayFlag = "ContinuePossession"
                mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches + 1
            End If
        Else
            ' Clearing BasketScored makes this branch run once per inbound; bDefReady records that
            ' the defense is ready for a rebound.
            bDefReady = True 'flag defense to collect rebound if necessary
            mWorking.BasketScored = False

            If mWorking.BallPosition = 0 Then 'rear court

                ' Against a normal defense the ball is brought up directly to DetermineAction,
                ' skipping ContinuePossession, unless a late-game heave is due.
                If mPossession.DefenseSet < 6 Then
                    mWorking.BallPosition = 1

                    If bDefSetTested = True Then  ' if time is less than 5 seconds
                        TakeTimeOff(mWorking.Seconds - 1)
                        DisplayPBP("BallUpH")
                        mPossession.PlayFlag = "Heave"
                        mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches + 1

                        If Not FastForward = True Then
                            sMoveType = "Heave"
                            MoveLoop()
                        End If
                    Else  'time is not a factor
                        TakeTimeOff(GetTimeOffClock(2, 5))
                        DisplayPBP("BallUp")
                        mPossession.PlayFlag = "DetermineAction"

                        If Not FastForward = True Then
                            sMoveType = "BallUp"
                            MoveLoop()
                        End If
                    End If

                ElseIf bDefSetTested = True Then 'full court press, get ball over quickly
                    ' With the press on and time nearly out, rolls 1 to 49 of 100 get a heave, and
                    ' any other roll starts the press at stage 1.
                    If (RandomRange(1, 100) < 50) Then '50% chance out of backcourt before ref notices time too long on clock
                        TakeTimeOff(mWorking.Seconds - 1)
                        DisplayPBP("BallUpH")
                        mPossession.PlayFlag = "Heave"
                        mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches + 1

                        If Not FastForward = True Then
                            sMoveType = "Heave"
                            MoveLoop()
                        End If
                    Else
                        mPossession.PressStage = 1
                        RunPress()
                    End If

                Else 'Full Court has been set, you better get moving***
                    ' Without late-game urgency the press always starts at stage 1, and RunPress
                    ' runs within this same call rather than on the next one.
                    mPossession.PressStage = 1
                    RunPress()
                End If
            End If
        End If
    End Sub

#End Region

End Class
