' Runs one step of a basketball game simulation. Repeated calls move each possession through its
' phases. ExecutePossession first handles a coach technical flagged on mWorking, then rolls for
' players arguing with the ref. After that it either takes a timeout or dispatches on
' mPossession.PlayFlag to the handler for the current phase. Each handler updates mWorking (clock,
' score, possession, ball position, dead-ball flags) and mPossession, then writes the next
' PlayFlag, which the following call reads. Play-by-play text builds up in sGamePBP and is pushed
' to the web UI only when FastForward is False.
Imports ElectricUI
Imports Microsoft.VisualBasic.Devices
Imports System.Threading
Imports Steamworks


Partial Public Class gamescreen2d
    Inherits ElectricUI.BasePageHandler
    Implements ElectricUI.ICustomPageBackground


    'Movement Variables

    Private Sub ExecutePossession()

        ' t walks the five on-court slots (1 to 5), and i walks the two team indexes (0 and 1)
        ' used throughout mInGame, mCoach and mTeam.
        Dim t As Integer
        Dim i As Integer
        Dim ArgueRoll As Integer

        ' A technical on mCoach(0) gives the ball to side 1 for the tech shots. intTechPossession
        ' keeps the possession in force before the call, because Possession is overwritten here.
        If mWorking.HomeTech = True Then

            PlayGameSound("whistle")
            g_webUI.html("#imgref", "<image src='app://html/images/gamescreen/tech.png'>")
            sGamePBP = sGamePBP & "<br>The ref has called a technical foul on " & mCoach(0).CoachName & "."
            If FastForward = False Then
                g_webUI.html("#pbptxt", sGamePBP & "")
                g_webUI.executeJavaScript("vbUpdateScroll()")
            End If
            ' PrimeColor is stored as an OLE color, so it goes through FromOle and ToHtml to
            ' become a CSS color string for the label background.
            g_webUI.html("#labpbp", "<div class='ui label' style='background-color:" & Drawing.ColorTranslator.ToHtml(Drawing.ColorTranslator.FromOle(mTeam(0).PrimeColor)) & "; color:white'><img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(0).LogoPath & "> Technical Foul - " & mCoach(0).CoachName & " </div>")
            intTechPossession = mWorking.Possession
            mWorking.Possession = 1
            mWorking.Defenders = 0
            mWorking.IsDeadball = True
            mWorking.IsInbounds = False
            mWorking.IsTimeout = False
            mWorking.BallPosition = 1

            ' Technicals are counted in mRef. Ejection happens only when the count reaches exactly
            ' 2. A count above 2 matches neither branch, so HomeFavor is left unchanged.
            mRef.HomeTechs = mRef.HomeTechs + 1
            If mRef.HomeTechs = 2 Then
                sGamePBP = sGamePBP & "<br>" & mRef.RefName & " has ejected " & mCoach(0).CoachName & " from the game."
                If FastForward = False Then
                    g_webUI.html("#pbptxt", sGamePBP & "")
                    g_webUI.executeJavaScript("vbUpdateScroll()")
                End If
                ' Get new coach in place
                mCoach(0).CoachName = CoachList(TeamList(mTeam(0).TeamID).GetCoachID(2)).GetFirstName & " " & CoachList(TeamList(mTeam(0).TeamID).GetCoachID(2)).GetLastName
                ' The replacement coach's name, skills, temper and photo are all read from the
                ' coach at GetCoachID(2) of the same team. The lookup is repeated for each field.
                mCoach(0).DefSkill = CoachList(TeamList(mTeam(0).TeamID).GetCoachID(2)).GetDefSkill(1)
                mCoach(0).OffSkill = CoachList(TeamList(mTeam(0).TeamID).GetCoachID(2)).GetOffSkill(1)
                mCoach(0).Temper = CoachList(TeamList(mTeam(0).TeamID).GetCoachID(2)).Temper
                mCoach(0).CoachPhoto = CoachList(TeamList(mTeam(0).TeamID).GetCoachID(2)).GetCoachPhoto
                ' JumpBall enables timeout buttons for this side only while HomeControl is 1, so
                ' clearing it removes user timeout control after the ejection.
                HomeControl = 0
                mRef.HomeFavor = -2
                g_webUI.executeJavaScript("vbEjectHome()")

            ElseIf mRef.HomeTechs < 2 Then
                mRef.HomeFavor = -2
            End If

            ' Setting PlayFlag to ShootTech makes the dispatch below run ShootTech this same call.
            ' It also skips the timeout branch, whose test excludes ShootTech.
            iTechShots = 2

            mPossession.PlayFlag = "ShootTech"

        ElseIf mWorking.VisitorTech = True Then

            ' Mirror of the home branch for mCoach(1): the ball goes to side 0, with side 1
            ' defending.
            PlayGameSound("whistle")
            g_webUI.html("#imgref", "<image src='app://html/images/gamescreen/tech.png'>")
            sGamePBP = sGamePBP & "<br>The ref has called a technical foul on " & mCoach(1).CoachName & "."
            If FastForward = False Then
                g_webUI.html("#pbptxt", sGamePBP & "")
                g_webUI.executeJavaScript("vbUpdateScroll()")
            End If
            g_webUI.html("#labpbp", "<div class='ui label' style='background-color:" & Drawing.ColorTranslator.ToHtml(Drawing.ColorTranslator.FromOle(mTeam(1).PrimeColor)) & "; color:white'><img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(1).LogoPath & "> Technical Foul - " & mCoach(1).CoachName & " </div>")
            intTechPossession = mWorking.Possession
            mWorking.Possession = 0

            mWorking.Defenders = 1
            mWorking.IsDeadball = True
            mWorking.IsInbounds = False
            mWorking.IsTimeout = False
            mWorking.BallPosition = 1

            ' Same exact-2 ejection rule as the home side, using the visitor count and
            ' VisitorControl.
            mRef.VisitorTechs = mRef.VisitorTechs + 1
            If mRef.VisitorTechs = 2 Then
                sGamePBP = sGamePBP & "<br>" & mRef.RefName & " has ejected " & mCoach(1).CoachName & " from the game."
                If FastForward = False Then
                    g_webUI.html("#pbptxt", sGamePBP & "")
                    g_webUI.executeJavaScript("vbUpdateScroll()")
                End If
                ' Get new coach in place
                mCoach(1).CoachName = CoachList(TeamList(mTeam(1).TeamID).GetCoachID(2)).GetFirstName & " " & CoachList(TeamList(mTeam(1).TeamID).GetCoachID(2)).GetLastName
                mCoach(1).DefSkill = CoachList(TeamList(mTeam(1).TeamID).GetCoachID(2)).GetDefSkill(1)
                mCoach(1).OffSkill = CoachList(TeamList(mTeam(1).TeamID).GetCoachID(2)).GetOffSkill(1)
                mCoach(1).Temper = CoachList(TeamList(mTeam(1).TeamID).GetCoachID(2)).Temper
                mCoach(1).CoachPhoto = CoachList(TeamList(mTeam(1).TeamID).GetCoachID(2)).GetCoachPhoto
                VisitorControl = 0
                mRef.VisitorFavor = -2
                g_webUI.executeJavaScript("vbEjectAway()")
            ElseIf mRef.VisitorTechs < 2 Then
                mRef.VisitorFavor = -2
            End If

            iTechShots = 2

            mPossession.PlayFlag = "ShootTech"

        End If

        ' Argument rolls run only when neither technical was flagged on entry. Each of the ten
        ' on-court players gets a 1-in-120 roll per call.
        If mWorking.HomeTech = False And mWorking.VisitorTech = False Then
            For i = 0 To 1
                For t = 1 To 5

                    ArgueRoll = RandomRange(1, 120)

                    ' Both flags are False when the loop starts, so this triggers only once a flag
                    ' turns True inside the loop. It then stops further rolls for the side already
                    ' charged.
                    If i = 0 And mWorking.HomeTech = True Or i = 1 And mWorking.VisitorTech = True Then
                        ArgueRoll = 0
                    End If

                    If ArgueRoll = 1 Then
                        ' The player argues when a 1 to 85 roll reaches a threshold blended from
                        ' attitude and personality. For example, Attitude 60 and Personality 40
                        ' give Int(33 + 18) = 51, so 35 of 85 rolls pass. Higher values make
                        ' arguing less likely.
                        If RandomRange(1, 85) >= Int((mInGame(i, t).Attitude * 0.55) + (PlayerList(mInGame(i, t).PlayerID).Personality * 0.45)) Then
                            WorkRefPlayer(i, t)
                        End If
                    End If
                Next
            Next

            'MOVED THIS UP TO AFTER LOOP
            If mWorking.HomeTech = True Then
                ' Prepares the tech shots for a technical raised during the loop, using the same
                ' state as the branches above. It skips the sound, announcement, count and
                ' ejection steps used there.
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

        ' A pending timeout is skipped while tech shots are queued. During free throws, the
        ' ShootFreeThrow flag is kept so shooting resumes after the timeout. Otherwise the
        ' possession restarts as a dead ball, so ContinuePossession re-picks the strategy and
        ' routes to InboundBall.
        If TimeOutFlag = True And mPossession.PlayFlag <> "ShootTech" Then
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
        Else
            ' Each case runs one phase. Heave goes to ContinuePossession, which only swaps the
            ' flag to ShootHeave, so the heave shot happens on the next call. An unknown flag runs
            ' nothing.
            With mPossession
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
                    Case "Heave"
                        ContinuePossession()
                    Case "ShootHeave"
                        Heave()
                End Select
            End With
        End If


    End Sub

    ''' <summary>
    ''' Starts a period with a tip. GetJumpBall(0, 1) returns the winning side index. That side gets
    ''' possession, and the possession arrow and the defenders go to the other side.
    ''' </summary>
    Private Sub JumpBall()

        Dim i As Integer
        Dim x As Integer
        Dim t As Integer

        mWorking.IsNewPossession = True
        mWorking.BasketScored = False
        mWorking.IsInbounds = True
        mWorking.IsDeadball = False
        mWorking.IsTimeout = False
        mWorking.IsStartOfGame = False
        x = GetJumpBall(0, 1)
        mWorking.Possession = x

        If x = 0 Then
            mWorking.PossessionArrow = 1
            mWorking.Defenders = 1
        Else
            mWorking.PossessionArrow = 0
            mWorking.Defenders = 0
        End If

        sMoveType = "JumpBall"
        If FastForward = False Then
            AnimateMovement()
        End If

        ' Only the first-half tip records starters: each on-court player is credited with a start
        ' at their slot number. Tips in other periods leave these stats alone.
        If mWorking.Half = 1 Then
            For i = 0 To 1
                For t = 1 To 5
                    mInGameStats(i, t).GamesStarted = 1
                    mInGameStats(i, t).StartingPosition = t
                Next
            Next
        End If
        mWorking.PlayerWithBall = 1
        mWorking.BallPosition = 1

        ' TakeTimeOff(GetTimeOffClock(1, 2)) charges the time used by the tip.
        TakeTimeOff(GetTimeOffClock(1, 2))

        mPossession.PlayFlag = "ContinuePossession"
        If mWorking.Possession = 0 Then
            g_webUI.html("#awayposs", "<i class='parking icon'></i>")
            g_webUI.html("#homeposs", "")
        Else
            g_webUI.html("#homeposs", "<i class='parking icon'></i>")
            g_webUI.html("#awayposs", "")
        End If


        ' vbUpdateTimeout takes four Y/N flags: full and 30-second for side 0, then the same for
        ' side 1. Only the tip winner, and only if user-controlled, can get a Y. For example, x =
        ' 0, HomeControl 1, no full timeouts left and two 30s left gives N, Y, N, N.
        If x = 0 Then

            If HomeControl = 1 Then

                If mWorking.HomeFullTimeOuts > 0 Then
                    g_webUI.executeJavaScript("vbUpdateTimeout('Y', '" & If(mWorking.Home30sTimeOuts > 0, "Y", "N") & "', 'N', 'N')")
                Else
                    g_webUI.executeJavaScript("vbUpdateTimeout('N', '" & If(mWorking.Home30sTimeOuts > 0, "Y", "N") & "', 'N', 'N')")
                End If

            Else
                g_webUI.executeJavaScript("vbUpdateTimeout('N', 'N', 'N', 'N')")
            End If

        Else

            If VisitorControl = 1 Then

                If mWorking.AwayFullTimeOuts > 0 Then
                    g_webUI.executeJavaScript("vbUpdateTimeout('N', 'N', 'Y', '" & If(mWorking.Away30sTimeOuts > 0, "Y", "N") & "')")
                Else
                    g_webUI.executeJavaScript("vbUpdateTimeout('N', 'N', 'N', '" & If(mWorking.Away30sTimeOuts > 0, "Y", "N") & "')")
                End If

            Else
                g_webUI.executeJavaScript("vbUpdateTimeout('N', 'N', 'N', 'N')")
            End If
        End If

        DisplayPBP("JumpBall")

    End Sub

    ''' <summary>
    ''' Called at the start of each play within a possession. It clears per-play fields and then
    ''' routes by ball state: not yet inbounded goes to InboundBall, BallPosition 0 goes to
    ''' BringBallUp, and anything else goes to DetermineAction.
    ''' </summary>
    Private Sub ContinuePossession()

        Dim t As Integer
        Dim i As Integer

        If mPossession.PlayFlag = "Heave" Then
            mPossession.PlayFlag = "ShootHeave"
        Else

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
                .MadeRightPass = False
            End With
            mWorking.FoulOnPlay = False
            ShootingTeam = 0
            ShootingPlayer = 0
            ' TimeOutFlag is cleared here so a timeout already taken is not run again on the next
            ' call.
            TimeOutFlag = False
            TimeOutTeam = -1
            ' The strategy is chosen once per possession, because DeterminePlayStrategy sets
            ' IsNewPossession back to False.
            If mWorking.IsNewPossession = True Then
                DeterminePlayStrategy()
            End If
            If mWorking.IsInbounds = False Then
                mPossession.PlayFlag = "InboundBall"
            ElseIf mWorking.BallPosition = 0 Then
                mPossession.PlayFlag = "BringBallUp"
            Else
                mPossession.PlayFlag = "DetermineAction"
            End If
        End If

    End Sub

    ''' <summary>
    ''' Picks the defensive set, pressure, offensive pace and offensive set for a new possession. It
    ''' logs the score, clock and sets to sGamePBP, charges some clock by pace, and then applies
    ''' fatigue.
    ''' </summary>
    Private Sub DeterminePlayStrategy()

        Dim i As Integer
        Dim t As Integer
        Dim x As Integer

        mPossession.NewPlayStarted = True
        mWorking.IsDeadball = False
        mPossession.DefenseSet = GetDefenseSet()

        If mWorking.Half = 1 Then
            sGamePBP = sGamePBP & "<br><br>" & mTeam(1).SchoolName & " " & CStr(mWorking.ScoreAway) & ", " & mTeam(0).SchoolName & " " & CStr(mWorking.ScoreHome) & " - " & CStr(mWorking.Minutes) & ":" & Format(mWorking.Seconds, "00") & ", " & "1st Half"
        ElseIf mWorking.Half = 2 Then
            sGamePBP = sGamePBP & "<br><br>" & mTeam(1).SchoolName & " " & CStr(mWorking.ScoreAway) & ", " & mTeam(0).SchoolName & " " & CStr(mWorking.ScoreHome) & " - " & CStr(mWorking.Minutes) & ":" & Format(mWorking.Seconds, "00") & ", " & "2nd Half"
        Else
            sGamePBP = sGamePBP & "<br><br>" & mTeam(1).SchoolName & " " & CStr(mWorking.ScoreAway) & ", " & mTeam(0).SchoolName & " " & CStr(mWorking.ScoreHome) & " - " & CStr(mWorking.Minutes) & ":" & Format(mWorking.Seconds, "00") & ", " & "Overtime"
        End If

        If FastForward = False Then
            g_webUI.html("#pbptxt", sGamePBP & "")
            g_webUI.executeJavaScript("vbUpdateScroll()")
        End If

        mPossession.DefensePressure = GetDefensePressure()
        mPossession.OffensePace = GetOffensePace()

        ' In the last 30 seconds of a period, the pace is forced to 4 whatever GetOffensePace
        ' returned.
        If mWorking.Minutes = 0 And mWorking.Seconds < 30 Then
            mPossession.OffensePace = 4
        End If

        mPossession.OffenseSet = GetOffenseSet()

        mWorking.IsNewPossession = False

        ' Sets 1 to 5 are half-court defenses and 6 to 10 are presses or traps. InboundBall and
        ' BringBallUp rely on this split through their >= 6 and > 5 tests.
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

        ' Any OffenseSet outside 1 to 10 is logged as none, the same as 0.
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

        ' Clock is charged for setting up only with at least 20 on the shot clock and a minute
        ' left in the period. Pace 4 always takes exactly 2 seconds, and an unlisted pace takes 2
        ' to 3.
        If mWorking.ShotClock >= 20 And mWorking.Minutes >= 1 Then
            If mPossession.OffensePace = 1 Then
                TakeTimeOff(RandomRange(3, 6))
            ElseIf mPossession.OffensePace = 2 Then
                TakeTimeOff(RandomRange(3, 5))
            ElseIf mPossession.OffensePace = 3 Then
                TakeTimeOff(RandomRange(2, 5))
            ElseIf mPossession.OffensePace = 4 Then
                TakeTimeOff(RandomRange(2, 2))
            Else
                TakeTimeOff(RandomRange(2, 3))
            End If
        End If

        FatiguePlayers()

    End Sub

    ''' <summary>
    ''' Inbounds the ball. GetOutlet picks the receiver, and a called play overrides it with the
    ''' slot whose PlayerID matches PlayerCalled(1). If no slot matches, the outlet stands.
    ''' </summary>
    Private Sub InboundBall()

        Dim i As Integer
        Dim x As Integer
        Dim y(2) As Integer
        Dim k As Integer

        mWorking.PlayerWithBall = GetOutlet()

        TakeTimeOff(GetTimeOffClock(1, 1))
        mWorking.IsInbounds = True
        mWorking.IsDeadball = False

        If mPossession.SpecificPlay = True Then
            For x = 1 To 5
                If mInGame(mWorking.Possession, x).PlayerID = mTeam(mWorking.Possession).PlayerCalled(1) Then
                    mWorking.PlayerWithBall = x
                End If
            Next
        Else
            ' Without a called play, an outlet to slot 3 is moved to slot 1.
            If mWorking.PlayerWithBall = 3 Then
                mWorking.PlayerWithBall = 1
            End If
        End If
        mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches + 1

        ' On a full-court inbound against a press (set 6 or higher), the receiver is slot 1 or 2,
        ' weighted by handling with slot 1 doubled. For example, handling 60 and 80 gives 120 /
        ' 200, so slot 1 wins 60 percent. k is raised to at least 1 to avoid dividing by zero.
        ' With both ratings zero, slot 1 gets 0 percent, so slot 2 always receives.
        If mWorking.BallPosition = 0 Then
            If mPossession.DefenseSet >= 6 Then
                ' Setting BasketScored routes BringBallUp into its press branch, which calls
                ' RunPress for sets 6 and up.
                mWorking.BasketScored = True
                k = 0
                y(1) = mInGame(mWorking.Possession, 1).Rating_Handling * 2
                y(2) = mInGame(mWorking.Possession, 2).Rating_Handling
                k = y(1) + y(2)
                If k <= 0 Then
                    k = 1
                End If
                y(1) = Int((y(1) / k) * 100)
                y(2) = 100 - y(1)
                If RandomRange(1, 100) <= y(1) Then
                    mWorking.PlayerWithBall = 1
                Else
                    mWorking.PlayerWithBall = 2
                End If
            End If

            DisplayInboundFull()
            mPossession.PlayFlag = "BringBallUp"

        Else

            ' A half-court inbound puts the ball in the front court, where a press set does not
            ' apply. A set above 5 is therefore re-rolled.
            mWorking.BallPosition = 1
            DisplayInboundHalf()
            mPossession.PlayFlag = "DetermineAction"
            If mPossession.DefenseSet > 5 Then
                mPossession.DefenseSet = GetDefenseSet()
            End If

        End If

        DisplayPBP("Inbound")

        ' iOrigTopCoord is taken from the ball's current top coordinate plus 30 before the pass
        ' animation runs.
        iOrigTopCoord = LocationBall_T + 30
        If FastForward = False Then
            sMoveType = "Pass"
            AnimateMovement()
        End If

    End Sub

    ''' <summary>
    ''' Moves the ball into the front court. Under 5 seconds left in the period, with the possessing
    ''' side tied or trailing, it heaves instead. Possession 0 compares ScoreHome against ScoreAway,
    ''' and 1 does the reverse.
    ''' </summary>
    Private Sub BringBallUp()

        Dim i As Integer
        Dim t As Integer
        Dim HeaveFlag As Boolean

        HeaveFlag = False

        If mWorking.Minutes = 0 And mWorking.Seconds < 5 Then
            If mWorking.Possession = 0 Then
                If mWorking.ScoreHome <= mWorking.ScoreAway Then
                    HeaveFlag = True
                End If
            Else
                If mWorking.ScoreAway <= mWorking.ScoreHome Then
                    HeaveFlag = True
                End If
            End If
        End If

        ' BasketScored False is the normal bring-up, with no press handling.
        If mWorking.BasketScored = False Then
            bDefReady = False
            mWorking.BallPosition = 1
            If HeaveFlag = True Then
                ' The heave runs the clock down by Seconds - 1; for example, at 0:04 it takes off
                ' 3. The next call runs ContinuePossession, which turns the flag into ShootHeave.
                TakeTimeOff(mWorking.Seconds - 1)
                DisplayPBP("BallUpH")
                mPossession.PlayFlag = "Heave"
                mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches + 1
                If FastForward = False Then
                    sMoveType = "Heave"
                    AnimateMovement()
                End If


            Else
                TakeTimeOff(GetTimeOffClock(2, 4))
                ' If GetOutlet names a different player, an outlet pass is logged.
                ' PotentialAssistBy is set only while DisplayPBP runs and is then cleared, and the
                ' offense set is re-picked after the pass.
                t = GetOutlet()
                If mWorking.PlayerWithBall = t Then
                    DisplayPBP("BallUp")
                Else
                    mWorking.PotentialAssistBy = mWorking.PlayerWithBall
                    mWorking.PlayerWithBall = t
                    DisplayPBP("Outlet")
                    mWorking.PotentialAssistBy = 0
                    mPossession.OffenseSet = GetOffenseSet()
                    mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches + 1
                    If FastForward = False Then
                        sMoveType = "Outlet"
                        AnimateMovement()
                        iOrigTopCoord = LocationBall_T + 30
                        sMoveType = "BallUp"
                        AnimateMovement()
                    End If

                End If

                mPossession.PlayFlag = "ContinuePossession"

            End If
        Else
            ' After a made basket, or a full-court press inbound, the defense is marked ready and
            ' the flag is cleared. If BallPosition is already 1, nothing else happens and PlayFlag
            ' stays BringBallUp, so the next call takes the normal branch above.
            bDefReady = True
            mWorking.BasketScored = False
            If mWorking.BallPosition = 0 Then

                ' Against a half-court set, the ball goes straight to DetermineAction, without
                ' passing through ContinuePossession.
                If mPossession.DefenseSet < 6 Then
                    mWorking.BallPosition = 1

                    If HeaveFlag = True Then
                        TakeTimeOff(mWorking.Seconds - 1)
                        DisplayPBP("BallUpH")
                        mPossession.PlayFlag = "Heave"
                        mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches + 1
                        If FastForward = False Then
                            sMoveType = "Heave"
                            AnimateMovement()
                        End If


                    Else

                        TakeTimeOff(GetTimeOffClock(2, 5))
                        DisplayPBP("BallUp")
                        mPossession.PlayFlag = "DetermineAction"
                        iOrigTopCoord = LocationBall_T + 30
                        If FastForward = False Then

                            sMoveType = "BallUp"
                            AnimateMovement()

                        End If

                    End If

                Else

                    If HeaveFlag = True Then
                        ' Against a press, a heave-eligible side heaves only on rolls 1 to 49 of
                        ' 100. Otherwise it starts RunPress at stage 1 in this same call, as it
                        ' always does when no heave is due.
                        If RandomRange(1, 100) < 50 Then
                            TakeTimeOff(mWorking.Seconds - 1)
                            DisplayPBP("BallUpH")
                            mPossession.PlayFlag = "Heave"
                            mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches + 1
                            If FastForward = False Then
                                sMoveType = "Heave"
                                AnimateMovement()

                            End If

                        Else

                            mPossession.PressStage = 1
                            RunPress()
                        End If
                    Else
                        mPossession.PressStage = 1
                        RunPress()
                    End If

                End If

            End If


        End If


    End Sub

End Class
