' Holds the per-possession decision helpers of the 2D game screen. They stage a technical
' free-throw lineup and start its animation, shift the shared mWorking.Momentum value, and draw
' the defensive set, defensive pressure, offensive pace and offensive set for a possession,
' writing set names into the #homeplay and #awayplay labels. Most choices are weighted draws from
' RandomRange against team and coach ratings in mTeam and mCoach, with late-game score and clock
' overrides. GetDefenseSet saves its pick in LastDefense for the next call. GetOffenseSet reads
' mPossession.DefenseSet, which nothing here assigns, so that value must be stored before the
' offense is chosen; it also clears both teams' PlayCalled, so a called play counts for one call
' only. CheckOneonOne and CheckAssistTakeaway settle single ball-handler duels and lost assist
' credit, updating mInGameStats and mWorking.PotentialAssistBy.
Partial Public Class gamescreen2d
    Inherits ElectricUI.BasePageHandler
    Implements ElectricUI.ICustomPageBackground

    ''' <summary>
    ''' Stages a free-throw lineup. The shooter and ball go to one of two end spots picked by half
    ''' and possession, the shooter's four teammates take four fixed lane spots for their team, and
    ''' all five opponents take their team's five lane spots. Each team keeps the same lane
    ''' coordinates whether it shoots or rebounds; only the shooter and ball switch ends.
    ''' </summary>
    Private Sub DisplayTechFT()
        Dim lOffPlay(4) As Integer
        Dim lCount As Integer
        Dim x As Integer

        ' Collects the four players other than the shooter, in slot order, into entries 1 to 4,
        ' leaving entry 0 unused; with PlayerWithBall = 3 the list is 1, 2, 4, 5. PlayerWithBall
        ' must be 1 to 5, or a fifth entry would be written past the array's upper bound of 4.
        lCount = 0
        For x = 1 To 5
            If x <> mWorking.PlayerWithBall Then
                lCount = lCount + 1
                lOffPlay(lCount) = x
            End If
        Next x

        ' From half 2 onward the home shooter takes the 1033/273 spot, while before half 2 the
        ' away shooter uses it, so the two halves mirror each other. Teammates fill only the first
        ' four of their team's lane spots; the fifth spot is used only when that team rebounds.
        If mWorking.Half >= 2 Then
            If mWorking.Possession = HomeTeam Then
                'Place Shooter
                LocationHome_L(mWorking.PlayerWithBall) = 1033
                LocationHome_T(mWorking.PlayerWithBall) = 273

                'Place OffPlays
                LocationHome_L(lOffPlay(1)) = 771
                LocationHome_T(lOffPlay(1)) = 138

                LocationHome_L(lOffPlay(2)) = 805
                LocationHome_T(lOffPlay(2)) = 141

                LocationHome_L(lOffPlay(3)) = 756
                LocationHome_T(lOffPlay(3)) = 157

                LocationHome_L(lOffPlay(4)) = 790
                LocationHome_T(lOffPlay(4)) = 160

                'Place Rebounders
                LocationAway_L(1) = 660
                LocationAway_T(1) = 129

                LocationAway_L(2) = 690
                LocationAway_T(2) = 134

                LocationAway_L(3) = 645
                LocationAway_T(3) = 148

                LocationAway_L(4) = 675
                LocationAway_T(4) = 160

                LocationAway_L(5) = 708
                LocationAway_T(5) = 148

                LocationBall_L = 1054
                LocationBall_T = 306
            Else
                'Place Shooter
                LocationAway_L(mWorking.PlayerWithBall) = 436
                LocationAway_T(mWorking.PlayerWithBall) = 273

                'Place OffPlay
                LocationAway_L(lOffPlay(1)) = 660
                LocationAway_T(lOffPlay(1)) = 129

                LocationAway_L(lOffPlay(2)) = 690
                LocationAway_T(lOffPlay(2)) = 134

                LocationAway_L(lOffPlay(3)) = 645
                LocationAway_T(lOffPlay(3)) = 148

                LocationAway_L(lOffPlay(4)) = 675
                LocationAway_T(lOffPlay(4)) = 160

                'Place Rebounders
                LocationHome_L(1) = 771
                LocationHome_T(1) = 138

                LocationHome_L(2) = 805
                LocationHome_T(2) = 141

                LocationHome_L(3) = 756
                LocationHome_T(3) = 157

                LocationHome_L(4) = 790
                LocationHome_T(4) = 160

                LocationHome_L(5) = 821
                LocationHome_T(5) = 157

                LocationBall_L = 427
                LocationBall_T = 306
            End If
        Else
            ' Before half 2 the ends are reversed: away possession puts the shooter and ball at
            ' the spot the home shooter uses later, and the opponents still fill their slots 1 to
            ' 5 by index, regardless of who holds the ball.
            If mWorking.Possession = AwayTeam Then
                'Place Shooter
                LocationAway_L(mWorking.PlayerWithBall) = 1033
                LocationAway_T(mWorking.PlayerWithBall) = 273

                'Place OffPlays
                LocationAway_L(lOffPlay(1)) = 660
                LocationAway_T(lOffPlay(1)) = 129

                LocationAway_L(lOffPlay(2)) = 690
                LocationAway_T(lOffPlay(2)) = 134

                LocationAway_L(lOffPlay(3)) = 645
                LocationAway_T(lOffPlay(3)) = 148

                LocationAway_L(lOffPlay(4)) = 675
                LocationAway_T(lOffPlay(4)) = 160

                'Place Rebounders
                LocationHome_L(1) = 771
                LocationHome_T(1) = 138

                LocationHome_L(2) = 805
                LocationHome_T(2) = 141

                LocationHome_L(3) = 756
                LocationHome_T(3) = 157

                LocationHome_L(4) = 790
                LocationHome_T(4) = 160

                LocationHome_L(5) = 821
                LocationHome_T(5) = 157

                LocationBall_L = 1054
                LocationBall_T = 306
            Else
                'Place Shooter
                LocationHome_L(mWorking.PlayerWithBall) = 436
                LocationHome_T(mWorking.PlayerWithBall) = 273

                'Place Offplay
                LocationHome_L(lOffPlay(1)) = 771
                LocationHome_T(lOffPlay(1)) = 138

                LocationHome_L(lOffPlay(2)) = 805
                LocationHome_T(lOffPlay(2)) = 141

                LocationHome_L(lOffPlay(3)) = 756
                LocationHome_T(lOffPlay(3)) = 157

                LocationHome_L(lOffPlay(4)) = 790
                LocationHome_T(lOffPlay(4)) = 160

                'Place Rebounders
                LocationAway_L(1) = 660
                LocationAway_T(1) = 129

                LocationAway_L(2) = 690
                LocationAway_T(2) = 134

                LocationAway_L(3) = 645
                LocationAway_T(3) = 148

                LocationAway_L(4) = 675
                LocationAway_T(4) = 160

                LocationAway_L(5) = 708
                LocationAway_T(5) = 148

                LocationBall_L = 427
                LocationBall_T = 306
            End If
        End If

        ' When FastForward is set, the positions are only stored. Otherwise the move type FTset is
        ' recorded, the ball is shown through the web UI, and AnimateMovement is called after all
        ' the Location arrays have been filled.
        If FastForward = False Then
            sMoveType = "FTset"
            g_webUI.executeJavaScript("vbShowBall()")

            AnimateMovement()
        End If
    End Sub

    ''' <summary>
    ''' Shifts mWorking.Momentum toward team iTeam: team 0 adds and team 1 subtracts, so positive
    ''' momentum favors team 0. Every branch sizes iPlus from mTeam(0).Facilities, so high
    ''' facilities enlarge team 0's gains and shrink team 1's. A step that would flip the sign stops
    ''' at zero, and no step applies once the gaining side leads by 25 or more.
    ''' </summary>
    Private Sub ChangeMomentum(iTeam As Integer, iMax As Integer)
        Dim iPlus As Integer

        ' Team 0 already ahead or level gets at most iMax, and weaker facilities cut it. For
        ' example, Facilities 5 with iMax 3 gives 2, and with iMax 1 it gives 1 on a 1–10 draw of
        ' 6 or less, else 0.
        If iTeam = 0 And mWorking.Momentum >= 0 Then
            If mTeam(0).Facilities >= 10 Then
                iPlus = iMax
            ElseIf mTeam(0).Facilities >= 7 Then
                If iMax > 1 Then
                    iPlus = iMax - 1
                Else
                    iPlus = 1
                End If
            ElseIf mTeam(0).Facilities >= 4 Then
                If iMax > 1 Then
                    iPlus = iMax - 1
                Else
                    If RandomRange(1, 10) <= 6 Then
                        iPlus = 1
                    Else
                        iPlus = 0
                    End If
                End If
            ElseIf mTeam(0).Facilities >= 1 Then
                If iMax > 2 Then
                    iPlus = iMax - 2
                Else
                    If RandomRange(1, 10) <= 4 Then
                        iPlus = 1
                    Else
                        iPlus = 0
                    End If
                End If
            Else
                If RandomRange(1, 10) <= 2 Then
                    iPlus = 1
                Else
                    iPlus = 0
                End If
            End If
        ElseIf iTeam = 0 And mWorking.Momentum < 0 Then
            'Team 2 had the momentum
            If mTeam(0).Facilities >= 10 Then
                ' Recovering from negative momentum uses larger steps, from iMax * 2 at Facilities
                ' 10 down to Int(iMax * 0.5) + 1 at 0 or below; iMax 3 at Facilities 8 gives
                ' Int(4.5) + 1 = 5.
                iPlus = iMax * 2
            ElseIf mTeam(0).Facilities >= 7 Then
                iPlus = Int(iMax * 1.5) + 1
            ElseIf mTeam(0).Facilities >= 4 Then
                iPlus = iMax + 1
            ElseIf mTeam(0).Facilities >= 1 Then
                iPlus = iMax
            Else
                iPlus = Int(iMax * 0.5) + 1
            End If

            ' Caps the recovery at zero: Momentum -3 with iPlus 6 would reach 3, so iPlus becomes
            ' 3 and Momentum lands on 0.
            If mWorking.Momentum + iPlus > 0 Then
                iPlus = Int(mWorking.Momentum * -1)
            End If
        ElseIf iTeam = 1 And mWorking.Momentum <= 0 Then
            ' With team 1 already ahead or level, an iMax above 1 yields exactly 1. For iMax 1 or
            ' less, the chance of 1 falls as team 0's facilities rise, from every time at 0 or
            ' below to a 1–10 draw of 2 or less at 10.
            If iMax > 1 Then
                iPlus = 1
            Else
                If mTeam(0).Facilities >= 10 Then
                    If RandomRange(1, 10) <= 2 Then
                        iPlus = 1
                    Else
                        iPlus = 0
                    End If
                ElseIf mTeam(0).Facilities >= 7 Then
                    If RandomRange(1, 10) <= 4 Then
                        iPlus = 1
                    Else
                        iPlus = 0
                    End If
                ElseIf mTeam(0).Facilities >= 4 Then
                    If RandomRange(1, 10) <= 6 Then
                        iPlus = 1
                    Else
                        iPlus = 0
                    End If
                ElseIf mTeam(0).Facilities >= 1 Then
                    If RandomRange(1, 10) <= 8 Then
                        iPlus = 1
                    Else
                        iPlus = 0
                    End If
                Else
                    iPlus = 1
                End If
            End If
        ElseIf iTeam = 1 And mWorking.Momentum > 0 Then
            'Team 1 had the momentum
            If mTeam(0).Facilities >= 10 Then
                ' Team 1 cutting into positive momentum takes steps that grow as team 0's
                ' facilities fall, from iMax at 10 to iMax * 2 at 0 or below; iMax 2 at Facilities
                ' 2 gives Int(3.5) + 1 = 4.
                iPlus = iMax
            ElseIf mTeam(0).Facilities >= 7 Then
                iPlus = iMax + 1
            ElseIf mTeam(0).Facilities >= 4 Then
                iPlus = Int(iMax * 1.5) + 1
            ElseIf mTeam(0).Facilities >= 1 Then
                iPlus = Int(iMax * 1.75) + 1
            Else
                iPlus = iMax * 2
            End If

            ' Mirrors the cap above: Momentum 2 with iPlus 4 would go to -2, so iPlus becomes 2
            ' and the subtraction leaves 0.
            If mWorking.Momentum - iPlus < 0 Then
                iPlus = mWorking.Momentum
            End If
        End If

        ' The step is dropped only when the gaining side leads by 25 or more; home 80 against away
        ' 54, a lead of 26, leaves team 0's gain unapplied. An iTeam other than 0 or 1 leaves
        ' iPlus at 0, so the subtraction below changes nothing.
        If iTeam = 0 Then
            If mWorking.ScoreHome - mWorking.ScoreAway < 25 Then
                mWorking.Momentum = mWorking.Momentum + iPlus
            End If
        Else
            If mWorking.ScoreAway - mWorking.ScoreHome < 25 Then
                mWorking.Momentum = mWorking.Momentum - iPlus
            End If
        End If
    End Sub

    ''' <summary>
    ''' Clears mWorking.MediaTimeOut; no code in this file sets it to True.
    ''' </summary>
    Public Sub ClearMediaFlag()
        mWorking.MediaTimeOut = False
    End Sub

    ''' <summary>
    ''' Picks the jump-ball side from the heights of each team's slot-5 player. A gap above 6 goes
    ''' to the taller side outright, and a gap above 3 up to 6 goes to the taller side unless
    ''' RandomRange(1, 3) returns 2. Any smaller gap returns RandomRange(low, high) as is, so the
    ''' caller's bounds decide that result; heights 82 and 77 differ by 5, so the taller side wins
    ''' unless the draw is 2.
    ''' </summary>
    Public Function GetJumpBall(low As Integer, high As Integer) As Integer
        Dim jumpit As Integer

        If mInGame(HomeTeam, 5).Height - mInGame(AwayTeam, 5).Height > 6 Then
            jumpit = HomeTeam
        ElseIf mInGame(AwayTeam, 5).Height - mInGame(HomeTeam, 5).Height > 6 Then
            jumpit = AwayTeam
        ElseIf mInGame(HomeTeam, 5).Height - mInGame(AwayTeam, 5).Height > 3 And mInGame(HomeTeam, 5).Height - mInGame(AwayTeam, 5).Height <= 6 Then
            jumpit = RandomRange(1, 3)
            If jumpit = 2 Then jumpit = AwayTeam Else jumpit = HomeTeam
        ElseIf mInGame(AwayTeam, 5).Height - mInGame(HomeTeam, 5).Height > 3 And mInGame(AwayTeam, 5).Height - mInGame(HomeTeam, 5).Height <= 6 Then
            jumpit = RandomRange(1, 3)
            If jumpit = 2 Then jumpit = HomeTeam Else jumpit = AwayTeam
        Else
            jumpit = RandomRange(low, high)
        End If

        Return jumpit
    End Function

    ''' <summary>
    ''' Returns a draw from RandomRange(low, high). With no As clause the result is typed Object,
    ''' and the ByRef arguments are left unchanged.
    ''' </summary>
    Public Function GetTimeOffClock(ByRef low As Integer, ByRef high As Integer)
        GetTimeOffClock = RandomRange(low, high)
    End Function

    ''' <summary>
    ''' Chooses the defenders' set number: per the label table below, 1 to 5 are half-court sets and
    ''' 6 to 10 presses. A press is considered only in the backcourt (BallPosition 0) off a live
    ''' ball (IsInbounds False). Otherwise, or when no press is drawn, DefSetInUse applies, with 0
    ''' meaning pick automatically.
    ''' </summary>
    Public Function GetDefenseSet() As Integer
        'HomeTeam      - HomeTeam
        'mTeam(1)      - AwayTeam
        Dim f1 As Integer, x As Integer, y As Integer, x1 As Boolean, press As Boolean, specPress As Boolean, pressset As Integer
        Dim lSumset(5) As Integer

        press = False
        x1 = False
        pressset = 1
        specPress = False

        If mWorking.BallPosition = 0 And mWorking.IsInbounds = False Then
            If mTeam(mWorking.Defenders).PressOpt > 1 Then
                ' PressOpt tiers set the press chance on a 1–100 draw: 10 presses at 90 or less,
                ' 8–9 at 75, 6–7 at 50 and 4–5 at 25. Values 2–3 never press on the draw and only
                ' press late when trailing.
                f1 = RandomRange(1, 100)
                If mTeam(mWorking.Defenders).PressOpt = 10 Then
                    If f1 <= 90 Then press = True
                ElseIf mTeam(mWorking.Defenders).PressOpt >= 8 Then
                    If f1 <= 75 Then press = True
                ElseIf mTeam(mWorking.Defenders).PressOpt >= 6 Then
                    If f1 <= 50 Then press = True
                ElseIf mTeam(mWorking.Defenders).PressOpt >= 4 Then
                    If f1 <= 25 Then press = True
                ElseIf mTeam(mWorking.Defenders).PressOpt >= 2 Then
                    ' In half 2 or later with more than 1 and at most 3 minutes left, the
                    ' defenders press only when down by more than 3; with 1 minute or less, they
                    ' press when down by any amount.
                    If mWorking.Half >= 2 And mWorking.Minutes <= 3 And mWorking.Minutes > 1 Then
                        If mWorking.Defenders = HomeTeam Then
                            If mWorking.ScoreHome + 3 < mWorking.ScoreAway Then press = True
                        Else
                            If mWorking.ScoreAway + 3 < mWorking.ScoreHome Then press = True
                        End If
                    ElseIf mWorking.Half >= 2 And mWorking.Minutes <= 1 Then
                        If mWorking.Defenders = HomeTeam Then
                            If mWorking.ScoreHome < mWorking.ScoreAway Then press = True
                        Else
                            If mWorking.ScoreAway < mWorking.ScoreHome Then press = True
                        End If
                    End If
                End If


                If press = True Then
                    ' PressSetInUse 11 asks for an automatic press pick from weights 6 to 10; any
                    ' other value is used directly as the set.
                    If mTeam(mWorking.Defenders).PressSetInUse = 11 Then
                        specPress = True
                    Else
                        pressset = mTeam(mWorking.Defenders).PressSetInUse
                    End If
                Else
                    If mTeam(mWorking.Defenders).DefSetInUse = 0 Then
                        x1 = True
                    Else
                        pressset = mTeam(mWorking.Defenders).DefSetInUse
                    End If
                End If
            Else
                If mTeam(mWorking.Defenders).DefSetInUse = 0 Then
                    x1 = True
                Else
                    pressset = mTeam(mWorking.Defenders).DefSetInUse
                End If
            End If
        Else
            If mTeam(mWorking.Defenders).DefSetInUse = 0 Then
                x1 = True
            Else
                pressset = mTeam(mWorking.Defenders).DefSetInUse
            End If
        End If

        If x1 = True Then
            ' An automatic half-court pick redraws when a 1–100 draw is 20 or less, or when
            ' LastDefense is 0 or above 5 and so holds no half-court set to repeat; otherwise the
            ' last set is kept.
            If RandomRange(1, 100) <= 20 Or mTeam(mWorking.Defenders).LastDefense = 0 Or mTeam(mWorking.Defenders).LastDefense > 5 Then
                f1 = RandomRange(1, 100)
                ' Turns DefensiveSets(1..5) into running totals. Weights 50, 30, 20, 0, 0 give
                ' totals 50, 80, 100, 100, 100, so a draw of 65 picks set 2.
                y = 0
                For x = 1 To 5
                    lSumset(x) = mTeam(mWorking.Defenders).DefensiveSets(x) + y
                    y = y + mTeam(mWorking.Defenders).DefensiveSets(x)
                Next x

                If f1 <= lSumset(1) Then
                    pressset = 1
                ElseIf f1 <= lSumset(2) Then
                    pressset = 2
                ElseIf f1 <= lSumset(3) Then
                    pressset = 3
                ElseIf f1 <= lSumset(4) Then
                    pressset = 4
                ElseIf f1 <= lSumset(5) Then
                    pressset = 5
                Else
                    ' A draw above the last total, possible when the weights sum to under 100,
                    ' falls back to Man-to-Man.
                    pressset = 1
                End If
            Else
                pressset = mTeam(mWorking.Defenders).LastDefense
            End If
        ElseIf specPress = True Then
            ' Runs the same running-total pick over DefensiveSets(6..10), mapped to press sets 6
            ' to 10, with 6 as the fallback.
            f1 = RandomRange(1, 100)
            y = 0
            For x = 1 To 5
                lSumset(x) = mTeam(mWorking.Defenders).DefensiveSets(x + 5) + y
                y = y + mTeam(mWorking.Defenders).DefensiveSets(x + 5)
            Next x

            If f1 <= lSumset(1) Then
                pressset = 6
            ElseIf f1 <= lSumset(2) Then
                pressset = 7
            ElseIf f1 <= lSumset(3) Then
                pressset = 8
            ElseIf f1 <= lSumset(4) Then
                pressset = 9
            ElseIf f1 <= lSumset(5) Then
                pressset = 10
            Else
                pressset = 6
            End If
        End If

        '***Note all pressing works the same if the team is not in control
        'Defense Only Pressure Break or trap sets if an advantage is present for the Defending Team
        If pressset <= 5 And mTeam(mWorking.Defenders).IntFoul = 1 Then
            ' With IntFoul 1, and the defending side's HomeControl or VisitorControl at 0, a
            ' backcourt live-ball half-court pick becomes set 6, Man Press; presses already chosen
            ' are left as they are.
            If mWorking.BallPosition = 0 And mWorking.IsInbounds = False Then
                If mWorking.Defenders = HomeTeam And HomeControl = 0 Then
                    pressset = 6
                ElseIf mWorking.Defenders = AwayTeam And VisitorControl = 0 Then
                    pressset = 6
                End If
            End If
        End If

        ' Saved even when it is a press; a press stored here forces the next automatic pick to
        ' redraw, because LastDefense above 5 skips the repeat.
        mTeam(mWorking.Defenders).LastDefense = pressset

        Dim Dset As String

        ' Only 1 to 10 have names; any other pressset, which can come only from DefSetInUse or
        ' PressSetInUse, leaves Dset as Nothing.
        If pressset = 1 Then
            Dset = "Man-to-Man"
        ElseIf pressset = 2 Then
            Dset = "2-3 Zone"
        ElseIf pressset = 3 Then
            Dset = "1-3-1 Zone"
        ElseIf pressset = 4 Then
            Dset = "1-2-2 Zone"
        ElseIf pressset = 5 Then
            Dset = "3-2 Zone"
        ElseIf pressset = 6 Then
            Dset = "Man Press"
        ElseIf pressset = 7 Then
            Dset = "1-2-1-1 Press"
        ElseIf pressset = 8 Then
            Dset = "1-2-2 Press"
        ElseIf pressset = 9 Then
            Dset = "2-2-1 Press"
        ElseIf pressset = 10 Then
            Dset = "Half Ct Trap"
        End If

        ' The home label is right-aligned. PrimeColor is read as an OLE color and converted to an
        ' HTML color string for the background, and the set name is upper-cased.
        If mWorking.Defenders = HomeTeam Then
            g_webUI.html("#homeplay", "<div class='right aligned ui label' style='color:#FFFFFF; background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Defenders).PrimeColor)) & "'>" & UCase(Dset) & "</div>", False)
        Else
            g_webUI.html("#awayplay", "<div class='ui label' style='color:#FFFFFF; background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Defenders).PrimeColor)) & "'>" & UCase(Dset) & "</div>", False)
        End If

        'Return immediate change
        Return pressset
    End Function

    ''' <summary>
    ''' Returns pressure 2, 3 or 4 from the coach's DefIntensity. A 1–100 draw at or below low gives
    ''' 2, a draw up to low + medium gives 3, and anything higher gives 4; at intensity 3 that is
    ''' 1–40 for 2, 41–80 for 3 and 81–100 for 4.
    ''' </summary>
    Public Function GetDefensePressure() As Integer
        Dim pressure As Integer, f1 As Integer, low As Integer, medium As Integer

        ' Intensity 1 or below, including 0 and negatives, uses this row.
        If mCoach(mWorking.Defenders).DefIntensity <= 1 Then
            low = 80
            medium = 20
        ElseIf mCoach(mWorking.Defenders).DefIntensity = 2 Then
            low = 60
            medium = 30
        ElseIf mCoach(mWorking.Defenders).DefIntensity = 3 Then
            low = 40
            medium = 40
        ElseIf mCoach(mWorking.Defenders).DefIntensity = 4 Then
            low = 30
            medium = 50
        ElseIf mCoach(mWorking.Defenders).DefIntensity = 5 Then
            low = 25
            medium = 55
        ElseIf mCoach(mWorking.Defenders).DefIntensity = 6 Then
            low = 20
            medium = 55
        ElseIf mCoach(mWorking.Defenders).DefIntensity = 7 Then
            low = 20
            medium = 40
        ElseIf mCoach(mWorking.Defenders).DefIntensity = 8 Then
            low = 20
            medium = 50
        ElseIf mCoach(mWorking.Defenders).DefIntensity = 9 Then
            low = 10
            medium = 30
        ElseIf mCoach(mWorking.Defenders).DefIntensity <= 10 Then
            low = 0
            medium = 20
        End If
        ' Intensity 10 never yields 2. Above 10 no row matches, so low and medium stay 0 and every
        ' draw returns 4.
        f1 = RandomRange(1, 100)
        If f1 <= low Then
            pressure = 2
        ElseIf f1 > low And f1 <= low + medium Then
            pressure = 3
        Else
            pressure = 4
        End If
        Return pressure
    End Function

    ''' <summary>
    ''' Draws batcOrder 1 to 5 from the possession team's OffPace row using cumulative bands on a
    ''' 1–100 draw, then overrides it with 6 when the team trails late. shotclock is fixed at 1, so
    ''' the table branch always runs.
    ''' </summary>
    Public Function GetOffensePace() As Integer
        Dim shotclock As Integer = 1, batcOrder As Integer = 3
        Dim f1 As Integer, low As Integer, loMed As Integer, highMed As Integer, high As Integer

        If shotclock <> 0 Then
            If mTeam(mWorking.Possession).OffPace <= 1 Then
                low = 60
                loMed = 35
                highMed = 5
                high = 0
            ElseIf mTeam(mWorking.Possession).OffPace = 2 Then
                low = 50
                loMed = 35
                highMed = 10
                high = 5
            ElseIf mTeam(mWorking.Possession).OffPace = 3 Then
                low = 40
                loMed = 35
                highMed = 15
                high = 5
            ElseIf mTeam(mWorking.Possession).OffPace = 4 Then
                low = 35
                loMed = 30
                highMed = 20
                high = 10
            ElseIf mTeam(mWorking.Possession).OffPace = 5 Then
                low = 25
                loMed = 30
                highMed = 20
                high = 10
            ElseIf mTeam(mWorking.Possession).OffPace = 6 Then
                low = 20
                loMed = 25
                highMed = 20
                high = 15
            ElseIf mTeam(mWorking.Possession).OffPace = 7 Then
                low = 15
                loMed = 20
                highMed = 15
                high = 20
            ElseIf mTeam(mWorking.Possession).OffPace = 8 Then
                low = 10
                loMed = 15
                highMed = 15
                high = 15
            ElseIf mTeam(mWorking.Possession).OffPace = 9 Then
                low = 5
                loMed = 10
                highMed = 15
                high = 20
            ElseIf mTeam(mWorking.Possession).OffPace >= 10 Then
                low = 5
                loMed = 5
                highMed = 10
                high = 20
            End If
            ' Pace 5 gives 1–25 for 1, 26–55 for 2, 56–75 for 3, 76–85 for 4 and 86–100 for 5. The
            ' bands for paces 1 and 2 already add up to 100, so 5 cannot come up there, and each
            ' higher pace leaves an equal or wider remainder for 5.
            f1 = RandomRange(1, 100)
            If f1 <= low Then
                batcOrder = 1
            ElseIf f1 > low And f1 <= low + loMed Then
                batcOrder = 2
            ElseIf f1 > low + loMed And f1 <= low + loMed + highMed Then
                batcOrder = 3
            ElseIf f1 > low + loMed + highMed And f1 <= low + loMed + highMed + high Then
                batcOrder = 4
            Else
                batcOrder = 5
            End If
        End If
        'Batting Order Changes in the Close for aggressive teams
        If mWorking.Half >= 2 And mWorking.Minutes < 3 Then
            ' Late-game override when the team with the ball trails. At 0 minutes a deficit above
            ' 3 sets 6; with 1 or 2 minutes left the deficit must exceed Minutes * 2 + 6, which
            ' means above 10 with 2 minutes. The ElseIf branch covers away possession by testing
            ' the home lead.
            If mWorking.Minutes = 0 Then
                If mWorking.Possession = HomeTeam Then
                    If mWorking.ScoreAway - mWorking.ScoreHome > 3 Then
                        batcOrder = 6
                    End If
                ElseIf mWorking.ScoreHome - mWorking.ScoreAway > 3 Then
                    batcOrder = 6
                End If
            Else
                If mWorking.Possession = HomeTeam Then
                    If mWorking.ScoreAway - mWorking.ScoreHome > (mWorking.Minutes * 2) + 6 Then
                        batcOrder = 6
                    End If
                ElseIf mWorking.ScoreHome - mWorking.ScoreAway > (mWorking.Minutes * 2) + 6 Then
                    batcOrder = 6
                End If
            End If
        End If
        Return batcOrder
    End Function

    ''' <summary>
    ''' Chooses the offense's set: 0 for none (transition), 1 to 7 for named sets, 8 to 10 for zone
    ''' offenses, or PlayCalled + 10 for a called play. It also fills SpecificPlay, MatchedPlay,
    ''' PlayStage and PlayVersion on mPossession and shows the set in the possession team's label.
    ''' </summary>
    Public Function GetOffenseSet() As Integer
        Dim offset As Integer, f1 As Integer, pt As Integer, lSumset As Integer, x1 As Boolean

        x1 = False
        lSumset = 0

        'Transition Offense
        offset = 0
        ' Against set 1, a transition draw at or below TransOff, or ShootThrees 1, skips any set;
        ' otherwise OffSetInUse applies, with 0 meaning pick automatically. Against other sets a
        ' fixed OffSetInUse is used with no transition chance, and only an automatic team gets the
        ' TransOff draw.
        If mPossession.DefenseSet = 1 Then
            f1 = RandomRange(1, 100)
            If f1 <= mTeam(mWorking.Possession).TransOff Or mTeam(mWorking.Possession).ShootThrees = 1 Then
                offset = 0
            Else
                If mTeam(mWorking.Possession).OffSetInUse = 0 Then
                    x1 = True
                Else
                    offset = mTeam(mWorking.Possession).OffSetInUse
                End If
            End If
        Else
            If mTeam(mWorking.Possession).OffSetInUse = 0 Then
                f1 = RandomRange(1, 100)
                If f1 <= mTeam(mWorking.Possession).TransOff Then
                    offset = 0
                Else
                    x1 = True
                End If
            Else
                offset = mTeam(mWorking.Possession).OffSetInUse
            End If
        End If

        If x1 = True Then
            ' Against Man-to-Man, a draw from 1 to the total of OffensiveSets(1..7) is walked
            ' through running totals. Weights 3, 1, 0, 0, 0, 0, 0 total 4, so a draw of 4 picks
            ' set 2. Assigning pt = 7 ends the loop after this pass.
            If mPossession.DefenseSet = 1 Then
                lSumset = 0
                For pt = 1 To 7
                    lSumset = lSumset + mTeam(mWorking.Possession).OffensiveSets(pt)
                Next pt
                f1 = RandomRange(1, lSumset)
                lSumset = 0
                For pt = 1 To 7
                    lSumset = lSumset + mTeam(mWorking.Possession).OffensiveSets(pt)
                    If f1 <= lSumset Then
                        offset = pt
                        pt = 7
                    End If
                Next pt
            Else
                ' Against zones the matching zone offense is used: 2-3 Zone gets 9, 1-3-1 Zone
                ' gets 8, and every other set, presses included, gets 10.
                If mPossession.DefenseSet = 2 Then
                    offset = 9
                ElseIf mPossession.DefenseSet = 3 Then
                    offset = 8
                Else
                    offset = 10
                End If
            End If
        End If

        ' When the possessing side's HomeControl or VisitorControl is 0, zone sets 2 to 5 force
        ' the matching zone offense, even over a fixed or transition choice; sets 1 and 6 to 10
        ' keep the offset already chosen.
        If mWorking.Possession = HomeTeam And HomeControl = 0 Then
            If mPossession.DefenseSet = 2 Then
                offset = 9
            ElseIf mPossession.DefenseSet = 3 Then
                offset = 8
            ElseIf mPossession.DefenseSet = 4 Or mPossession.DefenseSet = 5 Then
                offset = 10
            End If
        ElseIf mWorking.Possession = AwayTeam And VisitorControl = 0 Then
            If mPossession.DefenseSet = 2 Then
                offset = 9
            ElseIf mPossession.DefenseSet = 3 Then
                offset = 8
            ElseIf mPossession.DefenseSet = 4 Or mPossession.DefenseSet = 5 Then
                offset = 10
            End If
        End If

        ' Zone offenses 8 to 10 survive this reset.
        If mWorking.PlayerWithBall > 1 And mWorking.IsInbounds = True Then
            ' On an inbound by any slot but 1, a chosen set of 7 or below resets the call to 0.
            If offset <= 7 Then
                offset = 0
            End If
        End If
        'Set Offset for SpecificPlay
        If mTeam(mWorking.Possession).PlayCalled > 0 Then
            mPossession.SpecificPlay = True
        Else
            mPossession.SpecificPlay = False
        End If

        ' Compared before both PlayCalled values are cleared below. MatchedPlay is True whenever
        ' both teams hold equal PlayCalled and PlayerCalled(2), which includes neither side
        ' calling a play if PlayerCalled(2) also agrees.
        If mTeam(mWorking.Possession).PlayCalled = mTeam(mWorking.Defenders).PlayCalled And mTeam(mWorking.Possession).PlayerCalled(2) = mTeam(mWorking.Defenders).PlayerCalled(2) Then
            mPossession.MatchedPlay = True
        Else
            mPossession.MatchedPlay = False
        End If

        If mTeam(mWorking.Possession).PlayCalled > 0 Then
            ' A called play overrides every earlier choice; PlayCalled 3 gives offset 13, which
            ' has no name in the label table and shows a blank label.
            offset = mTeam(mWorking.Possession).PlayCalled + 10
        End If

        ' Both calls are consumed here, so any later read of PlayCalled sees 0 until a new play is
        ' called.
        mTeam(mWorking.Possession).PlayCalled = 0
        mTeam(mWorking.Defenders).PlayCalled = 0

        mPossession.PlayStage = 1

        ' Only sets 1 to 10 get a version from RandomRange(1, 4); transition and called plays use
        ' version 0.
        If offset > 0 And offset <= 10 Then
            mPossession.PlayVersion = RandomRange(1, 4)
        Else
            mPossession.PlayVersion = 0
        End If

        Dim Oset As String

        If offset = 0 Then
            Oset = "none"
        ElseIf offset = 1 Then
            Oset = "Motion"
        ElseIf offset = 2 Then
            Oset = "Flex"
        ElseIf offset = 3 Then
            Oset = "High Post"
        ElseIf offset = 4 Then
            Oset = "Shuffle"
        ElseIf offset = 5 Then
            Oset = "Princeton"
        ElseIf offset = 6 Then
            Oset = "Triangle"
        ElseIf offset = 7 Then
            Oset = "5 Out"
        ElseIf offset = 8 Then
            Oset = "1-3-1 Zone Off"
        ElseIf offset = 9 Then
            Oset = "2-3 Zone Off"
        ElseIf offset = 10 Then
            Oset = "1-2-2 Zone Off"
        Else
            Oset = " "
        End If

        If mWorking.Possession = HomeTeam Then
            g_webUI.html("#homeplay", "<div class='right aligned ui label' style='color:#FFFFFF; background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "'>" & UCase(Oset) & "</div>", False)
        Else
            g_webUI.html("#awayplay", "<div class='ui label' style='color:#FFFFFF; background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "'>" & UCase(Oset) & "</div>", False)
        End If

        'Return Immediate change
        Return offset
    End Function

    ''' <summary>
    ''' May wipe the pending assist credit. The passer's Rating_Passing maps to a percent chance,
    ''' and a 1–100 draw at or below it sets PotentialAssistBy to 0. Passers rated 80 or more never
    ''' lose it, and type 1 uses a steeper table, 35 against 24 below 40 passing. PotentialAssistBy
    ''' must index a valid slot on entry, and iType is not changed despite ByRef.
    ''' </summary>
    Private Sub CheckAssistTakeaway(ByRef iType As Integer)
        Dim iChance As Integer

        If iType = 1 Then
            'Thrown Into Bounds
            'Passer Check
            If mInGame(mWorking.Possession, mWorking.PotentialAssistBy).Rating_Passing >= 90 Then
                iChance = 0
            ElseIf mInGame(mWorking.Possession, mWorking.PotentialAssistBy).Rating_Passing >= 80 Then
                iChance = 0
            ElseIf mInGame(mWorking.Possession, mWorking.PotentialAssistBy).Rating_Passing >= 70 Then
                iChance = 5
            ElseIf mInGame(mWorking.Possession, mWorking.PotentialAssistBy).Rating_Passing >= 60 Then
                iChance = 10
            ElseIf mInGame(mWorking.Possession, mWorking.PotentialAssistBy).Rating_Passing >= 50 Then
                iChance = 20
            ElseIf mInGame(mWorking.Possession, mWorking.PotentialAssistBy).Rating_Passing >= 40 Then
                iChance = 30
            Else
                iChance = 35
            End If
        Else
            'Passer Check
            If mInGame(mWorking.Possession, mWorking.PotentialAssistBy).Rating_Passing >= 90 Then
                iChance = 0
            ElseIf mInGame(mWorking.Possession, mWorking.PotentialAssistBy).Rating_Passing >= 80 Then
                iChance = 0
            ElseIf mInGame(mWorking.Possession, mWorking.PotentialAssistBy).Rating_Passing >= 70 Then
                iChance = 6
            ElseIf mInGame(mWorking.Possession, mWorking.PotentialAssistBy).Rating_Passing >= 60 Then
                iChance = 10
            ElseIf mInGame(mWorking.Possession, mWorking.PotentialAssistBy).Rating_Passing >= 50 Then
                iChance = 16
            ElseIf mInGame(mWorking.Possession, mWorking.PotentialAssistBy).Rating_Passing >= 40 Then
                iChance = 20
            Else
                iChance = 24
            End If
        End If

        If RandomRange(1, 100) <= iChance Then
            mWorking.PotentialAssistBy = 0
        End If
    End Sub

    ''' <summary>
    ''' Settles one duel between the ball handler and the player in DefendedBy, returning "Offense"
    ''' when the handler's s1 is at least the defender's d1, so ties stay with the offense. Every
    ''' call adds one to that defender's DrivesFaced, and a defensive win also adds one to
    ''' DrivesStopped.
    ''' </summary>
    Private Function CheckOneonOne() As String
        'In theory will run about 7 times per possession
        Dim s1 As Integer, d1 As Integer, rand As Integer

        'Guard with the ball
        If mWorking.BallPosition > 0 Then
            ' Past the backcourt, s1 blends 60% handling with 40% scoring: 70 and 50 give Int(42 +
            ' 20) = 62 plus a 1–10 draw. In the backcourt it is handling plus the draw.
            rand = RandomRange(1, 10)
            s1 = Int(mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Handling * 0.6 + mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Scoring * 0.4) + rand
        Else
            rand = RandomRange(1, 10)
            s1 = mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Handling + rand
        End If

        'Defender with the Ball- Will create chance for steal
        rand = RandomRange(10, 44)
        ' Halves the steal and defender ratings separately, rounding each down, then adds a draw
        ' between 10 and 44; steal 61 and defender 50 give 30 + 25 plus the draw.
        d1 = Int(mInGame(mWorking.Defenders, mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy).Rating_Steal / 2) + Int(mInGame(mWorking.Defenders, mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy).Rating_Defender / 2) + rand

        'HELP PRESSURE MAKES MORE PLAYERS att the ball MORE DIFFICULT
        If mPossession.DefenseSet > 5 Then
            ' Press sets (above 5) add 10, or 15 at pressure 4 or more. For half-court sets,
            ' pressure 5 adds 15, 4 adds 5, 3 adds nothing, 2 subtracts 5 and 1 subtracts 15.
            If mPossession.DefensePressure >= 4 Then
                d1 = d1 + 15
            Else
                d1 = d1 + 10
            End If
        ElseIf mPossession.DefensePressure = 5 Then
            d1 = d1 + 15
        ElseIf mPossession.DefensePressure = 4 Then
            d1 = d1 + 5
        ElseIf mPossession.DefensePressure = 2 Then
            d1 = d1 - 5
        ElseIf mPossession.DefensePressure = 1 Then
            d1 = d1 - 15
        End If

        'Weight Balance Check
        If mInGame(mWorking.Defenders, mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy).Weight - mInGame(mWorking.Possession, mWorking.PlayerWithBall).Weight > 40 Then
            ' Only a defender more than 40 heavier than the handler is penalised, and the 60-point
            ' cut exceeds the whole 10–44 draw range.
            d1 = d1 - 60
        End If

        mInGameStats(mWorking.Defenders, mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy).DrivesFaced = mInGameStats(mWorking.Defenders, mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy).DrivesFaced + 1
        '1-1 is 1/2 everytime therefore a tie ball remains in possession
        'This will favor the offense- meaning with the handling and steal rates
        'Most balls should always remain in possesion meaning if in possesion a 12 you will
        'Be in possesion on most plays- most offensive sets are designed to out play
        'a defensive play of simular rating.
        'Only chance to turn over is rebound most likely off a forced shot.
        If s1 >= d1 Then
            Return "Offense"
        Else
            mInGameStats(mWorking.Defenders, mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy).DrivesStopped = mInGameStats(mWorking.Defenders, mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy).DrivesStopped + 1
            Return "Defense"
        End If
    End Function
End Class
