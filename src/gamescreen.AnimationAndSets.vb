' Makes the possession-level decisions of the game simulation: momentum swings, jump balls, time
' off the clock, defensive set and pressure, offensive pace and set, losing a potential assist,
' one-on-one drives and steals on press passes. It also sends ball and player coordinates to the
' page's JavaScript. Nearly every routine reads and writes the shared match state in mWorking,
' mPossession, mTeam, mCoach, mInGame and mInGameStats, and draws its randomness from
' ModGlobals.RandomRange. GetDefenseSet and GetOffenseSet both write their choice as a colored
' label into #homeplay or #awayplay, so a team's panel shows whichever of them ran last.
' GetOffenseSet and CheckOneonOne read mPossession.DefenseSet and DefensePressure, so those fields
' must hold the current possession's defense before either runs.
Option Strict Off
Option Explicit On

Imports ElectricUI

Partial Public Class gamescreen
    Inherits BasePageHandler
    Implements ElectricUI.ICustomPageBackground

    ''' <summary>
    ''' Moves the signed mWorking.Momentum toward team 0 (added) or team 1 (subtracted) by up to
    ''' about iMax points. Every branch scales by the home team's Facilities, mTeam(0).Facilities,
    ''' whichever team is scoring. A team that pushes momentum further its own way gains little. A
    ''' team that pulls it back from the other side gains more, but only as far as zero.
    ''' </summary>
    Private Sub ChangeMomentum(iTeam As Integer, iMax As Integer)
        ' Stays 0 when no branch matches, such as an iTeam other than 0 or 1, so the final update
        ' then changes nothing.
        Dim iPoints As Integer

        ' Home team adding to momentum that is already zero or in its favour: higher facilities
        ' keep more of iMax.
        If iTeam = 0 And mWorking.Momentum >= 0 Then
            If mTeam(0).Facilities >= 10 Then
                iPoints = iMax
            ElseIf mTeam(0).Facilities >= 7 Then
                If iMax > 1 Then
                    iPoints = iMax - 1
                Else
                    iPoints = 1
                End If
            ElseIf mTeam(0).Facilities >= 4 Then
                If iMax > 1 Then
                    iPoints = iMax - 1
                ElseIf ModGlobals.RandomRange(1, 10) <= 6 Then
                    iPoints = 1
                Else
                    iPoints = 0
                End If
            ElseIf mTeam(0).Facilities >= 1 Then
                If iMax > 2 Then
                    iPoints = iMax - 2
                ElseIf ModGlobals.RandomRange(1, 10) <= 4 Then
                    iPoints = 1
                Else
                    iPoints = 0
                End If
            Else
                ' Facilities below 1 leave only a roll of 1 or 2 out of 10 for a single point,
                ' whatever iMax is.
                If ModGlobals.RandomRange(1, 10) <= 2 Then
                    iPoints = 1
                Else
                    iPoints = 0
                End If
            End If
        ElseIf iTeam = 0 And mWorking.Momentum < 0 Then
            ' Home team recovering from negative momentum: the jump grows with facilities, from
            ' Int(iMax * 0.5) + 1 up to iMax * 2.
            If mTeam(0).Facilities >= 10 Then
                iPoints = iMax * 2
            ElseIf mTeam(0).Facilities >= 7 Then
                ' Int returns a Double, and Option Strict Off lets it narrow into the Integer
                ' silently. For iMax 3 this gives Int(4.5) + 1 = 5.
                iPoints = (Int(iMax * 1.5) + 1)
            ElseIf mTeam(0).Facilities >= 4 Then
                iPoints = iMax + 1
            ElseIf mTeam(0).Facilities >= 1 Then
                iPoints = iMax
            Else
                iPoints = Int(iMax * 0.5) + 1
            End If

            ' Caps the recovery so momentum stops at zero. Example: Momentum -3, Facilities 8,
            ' iMax 2 gives iPoints 4. Because -3 + 4 is above zero, iPoints becomes 3 and momentum
            ' ends at exactly 0.
            If mWorking.Momentum + iPoints > 0 Then iPoints = Int(mWorking.Momentum * -1)
        ElseIf iTeam = 1 And mWorking.Momentum <= 0 Then
            ' Away team pushing momentum further negative: any iMax above 1 yields exactly one
            ' point. At iMax 1 or less the odds of that point rise as the home team's facilities
            ' fall.
            If iMax > 1 Then
                iPoints = 1
            ElseIf mTeam(0).Facilities >= 10 Then
                If ModGlobals.RandomRange(1, 10) <= 2 Then
                    iPoints = 1
                Else
                    iPoints = 0
                End If
            ElseIf mTeam(0).Facilities >= 7 Then
                If ModGlobals.RandomRange(1, 10) <= 4 Then
                    iPoints = 1
                Else
                    iPoints = 0
                End If
            ElseIf mTeam(0).Facilities >= 4 Then
                If ModGlobals.RandomRange(1, 10) <= 6 Then
                    iPoints = 1
                Else
                    iPoints = 0
                End If
            ElseIf mTeam(0).Facilities >= 1 Then
                If ModGlobals.RandomRange(1, 10) <= 8 Then
                    iPoints = 1
                Else
                    iPoints = 0
                End If
            Else
                iPoints = 1
            End If
        ElseIf iTeam = 1 And mWorking.Momentum > 0 Then
            ' Away team recovering from positive momentum: lower home facilities give the away
            ' side a larger pull, up to iMax * 2 when Facilities is below 1.
            If mTeam(0).Facilities >= 10 Then
                iPoints = (iMax)
            ElseIf mTeam(0).Facilities >= 7 Then
                iPoints = (iMax) + 1
            ElseIf mTeam(0).Facilities >= 4 Then
                iPoints = (Int(iMax * 1.5) + 1)
            ElseIf mTeam(0).Facilities >= 1 Then
                iPoints = (Int(iMax * 1.75) + 1)
            Else
                iPoints = (iMax) * 2
            End If
            ' Same cap as the home side. Example: Momentum 2, Facilities 0, iMax 3 gives iPoints
            ' 6, trimmed to 2, so momentum lands on 0.
            If mWorking.Momentum - iPoints < 0 Then iPoints = mWorking.Momentum
        End If

        ' Momentum is frozen once the scoring team already leads by 25 or more. Any iTeam other
        ' than 0 takes the away branch.
        If iTeam = 0 Then
            If mWorking.ScoreHome - mWorking.ScoreAway < 25 Then mWorking.Momentum = mWorking.Momentum + iPoints
        Else
            If mWorking.ScoreAway - mWorking.ScoreHome < 25 Then mWorking.Momentum = mWorking.Momentum - iPoints
        End If

    End Sub
    ''' <summary>
    ''' Passes the ball's left/top and those of five home and five away players (indexes 1 to 5) to
    ''' the page function vbAnimate. Each value is wrapped in single quotes, so they arrive as
    ''' strings.
    ''' </summary>
    Private Sub UpdateAnimation()
        g_webUI.executeJavaScript("vbAnimate('" & LocationBall_L & "', '" & LocationBall_T & "', '" & LocationHome_L(1) & "', '" & LocationHome_T(1) & "', '" & LocationHome_L(2) & "', '" & LocationHome_T(2) & "', '" & LocationHome_L(3) & "', '" & LocationHome_T(3) & "', '" & LocationHome_L(4) & "', '" & LocationHome_T(4) & "', '" & LocationHome_L(5) & "', '" & LocationHome_T(5) & "', '" & LocationAway_L(1) & "', '" & LocationAway_T(1) & "', '" & LocationAway_L(2) & "', '" & LocationAway_T(2) & "', '" & LocationAway_L(3) & "', '" & LocationAway_T(3) & "', '" & LocationAway_L(4) & "', '" & LocationAway_T(4) & "', '" & LocationAway_L(5) & "', '" & LocationAway_T(5) & "')")
    End Sub
    ''' <summary>
    ''' Moves only the ball on the page, through vbBallAnimate, leaving the player markers where
    ''' they are.
    ''' </summary>
    Private Sub UpdateBallAnimation()
        g_webUI.executeJavaScript("vbBallAnimate('" & LocationBall_L & "', '" & LocationBall_T & "')")
    End Sub
    ''' <summary>
    ''' Clears the MediaTimeOut flag on the shared working state so it can be raised again.
    ''' </summary>
    Public Sub ClearMediaFlag()
        mWorking.MediaTimeOut = False
    End Sub
    ''' <summary>
    ''' Returns 0 for the home team or 1 for the away team, comparing the Height of player slot 5 on
    ''' each side. A gap above 6 wins outright. A gap of 4 to 6 gives the taller side the ball
    ''' unless RandomRange(1, 3) returns 2. For example, heights 80 and 75 go home unless the roll
    ''' is 2. Smaller gaps return RandomRange(low, high) unchanged, so that result is a team index
    ''' only when low and high span 0 and 1.
    ''' </summary>
    Public Function GetJumpBall(low As Integer, high As Integer) As Integer
        If mInGame(0, 5).Height - mInGame(1, 5).Height > 6 Then
            GetJumpBall = 0
        ElseIf mInGame(1, 5).Height - mInGame(0, 5).Height > 6 Then
            GetJumpBall = 1
        ElseIf mInGame(0, 5).Height - mInGame(1, 5).Height > 3 And mInGame(0, 5).Height - mInGame(1, 5).Height <= 6 Then
            GetJumpBall = ModGlobals.RandomRange(1, 3)
            If GetJumpBall = 2 Then
                GetJumpBall = 1
            Else
                GetJumpBall = 0
            End If
        ElseIf mInGame(1, 5).Height - mInGame(0, 5).Height > 3 And mInGame(1, 5).Height - mInGame(0, 5).Height <= 6 Then
            GetJumpBall = ModGlobals.RandomRange(1, 3)
            If GetJumpBall = 2 Then
                GetJumpBall = 0
            Else
                GetJumpBall = 1
            End If
        Else
            GetJumpBall = ModGlobals.RandomRange(low, high)
        End If
    End Function
    ''' <summary>
    ''' Returns RandomRange(low, high). With no As clause the result is typed Object, which Option
    ''' Strict Off lets callers assign to numeric variables. The ByRef arguments are only read.
    ''' </summary>
    Public Function GetTimeOffClock(ByRef low As Integer, ByRef high As Integer)
        GetTimeOffClock = ModGlobals.RandomRange(low, high)
    End Function
    ''' <summary>
    ''' Chooses the defending team's set: 1 to 5 are half-court defenses and 6 to 10 are presses. It
    ''' stores the set in LastDefense, shows it as a label and returns it. A press is only
    ''' considered when BallPosition is 0 and the ball is not being inbounded. A set of 0 in
    ''' DefSetInUse or 11 in PressSetInUse means pick at random by the team's DefensiveSets weights.
    ''' Any other value is used as the set number directly.
    ''' </summary>
    Public Function GetDefenseSet() As Integer

        Dim roll As Integer
        Dim iRoll As Integer
        Dim iRunner As Integer
        Dim bStraight As Boolean
        Dim bRunning As Boolean
        Dim bPress As Boolean
        Dim iPot(5) As Integer
        Dim i As Integer

        roll = 1

        bStraight = False
        bRunning = False
        bPress = False

        If mWorking.BallPosition = 0 And mWorking.IsInbounds = False Then
            ' A PressOpt of 1 or less never presses. From 4 up, the press odds climb with
            ' PressOpt: a 1 to 100 roll of at most 25, 50, 75 or 90.
            If mTeam(mWorking.Defenders).PressOpt > 1 Then
                iRoll = ModGlobals.RandomRange(1, 100)
                If mTeam(mWorking.Defenders).PressOpt = 10 Then
                    If iRoll <= 90 Then
                        bPress = True
                    End If
                ElseIf mTeam(mWorking.Defenders).PressOpt >= 8 Then
                    If iRoll <= 75 Then
                        bPress = True
                    End If
                ElseIf mTeam(mWorking.Defenders).PressOpt >= 6 Then
                    If iRoll <= 50 Then
                        bPress = True
                    End If
                ElseIf mTeam(mWorking.Defenders).PressOpt >= 4 Then
                    If iRoll <= 25 Then
                        bPress = True
                    End If
                ElseIf mTeam(mWorking.Defenders).PressOpt >= 2 Then
                    ' PressOpt 2 or 3 presses only late in the second half or later. With 2 or 3
                    ' minutes left the defenders must trail by more than 3, for example 60 to 64.
                    ' With a minute or less, any deficit is enough.
                    If mWorking.Half >= 2 And mWorking.Minutes <= 3 And mWorking.Minutes > 1 Then
                        If mWorking.Defenders = 0 Then
                            If mWorking.ScoreHome + 3 < mWorking.ScoreAway Then
                                bPress = True
                            End If
                        Else
                            If mWorking.ScoreAway + 3 < mWorking.ScoreHome Then
                                bPress = True
                            End If
                        End If
                    ElseIf mWorking.Half >= 2 And mWorking.Minutes <= 1 Then
                        If mWorking.Defenders = 0 Then
                            If mWorking.ScoreHome < mWorking.ScoreAway Then
                                bPress = True
                            End If
                        Else
                            If mWorking.ScoreAway < mWorking.ScoreHome Then
                                bPress = True
                            End If
                        End If
                    End If
                End If

                If bPress = True Then
                    ' A PressSetInUse of 11 sends the choice to the weighted press roll below. Any
                    ' other value becomes the set number as it stands.
                    If mTeam(mWorking.Defenders).PressSetInUse = 11 Then
                        bRunning = True
                    Else
                        roll = mTeam(mWorking.Defenders).PressSetInUse
                    End If
                Else
                    If mTeam(mWorking.Defenders).DefSetInUse = 0 Then
                        bStraight = True
                    Else
                        roll = mTeam(mWorking.Defenders).DefSetInUse
                    End If
                End If
            Else
                If mTeam(mWorking.Defenders).DefSetInUse = 0 Then
                    bStraight = True
                Else
                    roll = mTeam(mWorking.Defenders).DefSetInUse
                End If
            End If
        Else
            If mTeam(mWorking.Defenders).DefSetInUse = 0 Then
                bStraight = True
            Else
                roll = mTeam(mWorking.Defenders).DefSetInUse
            End If
        End If

        If bStraight = True Then
            iRoll = ModGlobals.RandomRange(1, 100)
            ' A random half-court defense mostly repeats the previous one. It re-rolls on a roll
            ' of 1 to 20, or when LastDefense is 0 or a press (above 5).
            If iRoll <= 20 Or mTeam(mWorking.Defenders).LastDefense = 0 Or mTeam(mWorking.Defenders).LastDefense > 5 Then
                iRoll = ModGlobals.RandomRange(1, 100)
                iRunner = 0
                ' Builds running totals of the five half-court weights. Weights 50, 20, 10, 10, 10
                ' give iPot 50, 70, 80, 90, 100, so a roll of 75 selects 3 (1-3-1 Zone). If the
                ' weights sum below the roll, Man-to-Man is used.
                For i = 1 To 5
                    iPot(i) = mTeam(mWorking.Defenders).DefensiveSets(i) + iRunner
                    iRunner = iRunner + mTeam(mWorking.Defenders).DefensiveSets(i)
                Next

                If iRoll <= iPot(1) Then
                    roll = 1
                ElseIf iRoll <= iPot(2) Then
                    roll = 2
                ElseIf iRoll <= iPot(3) Then
                    roll = 3
                ElseIf iRoll <= iPot(4) Then
                    roll = 4
                ElseIf iRoll <= iPot(5) Then
                    roll = 5
                Else
                    roll = 1
                End If
            Else
                roll = mTeam(mWorking.Defenders).LastDefense
            End If
        ElseIf bRunning = True Then
            iRoll = ModGlobals.RandomRange(1, 100)
            iRunner = 0
            ' Same cumulative pick over DefensiveSets(6) to (10), mapped to presses 6 to 10, with
            ' Man Press as the fallback when the weights run out.
            For i = 1 To 5
                iPot(i) = mTeam(mWorking.Defenders).DefensiveSets(i + 5) + iRunner
                iRunner = iRunner + mTeam(mWorking.Defenders).DefensiveSets(i + 5)
            Next

            If iRoll <= iPot(1) Then
                roll = 6
            ElseIf iRoll <= iPot(2) Then
                roll = 7
            ElseIf iRoll <= iPot(3) Then
                roll = 8
            ElseIf iRoll <= iPot(4) Then
                roll = 9
            ElseIf iRoll <= iPot(5) Then
                roll = 10
            Else
                roll = 6
            End If
        End If

        If roll <= 5 Then
            ' When IntFoul is 1 in the press situation and the defending side's control flag is 0,
            ' any half-court choice is replaced by Man Press.
            If mTeam(mWorking.Defenders).IntFoul = 1 And mWorking.BallPosition = 0 And mWorking.IsInbounds = False Then
                If mWorking.Defenders = 0 And HomeControl = 0 Then
                    roll = 6
                ElseIf mWorking.Defenders = 1 And VisitorControl = 0 Then
                    roll = 6
                End If
            End If
        End If
        ' Saved after every override, including presses, so the next straight roll re-rolls
        ' instead of repeating a press.
        mTeam(mWorking.Defenders).LastDefense = roll

        Dim strDefense As String
        If roll = 1 Then
            strDefense = "Man-to-Man"
        ElseIf roll = 2 Then
            strDefense = "2-3 Zone"
        ElseIf roll = 3 Then
            strDefense = "1-3-1 Zone"
        ElseIf roll = 4 Then
            strDefense = "1-2-2 Zone"
        ElseIf roll = 5 Then
            strDefense = "3-2 Zone"
        ElseIf roll = 6 Then
            strDefense = "Man Press"
        ElseIf roll = 7 Then
            strDefense = "1-2-1-1 Press"
        ElseIf roll = 8 Then
            strDefense = "1-2-2 Press"
        ElseIf roll = 9 Then
            strDefense = "2-2-1 Press"
        ElseIf roll = 10 Then
            strDefense = "Half Ct Trap"
        End If

        g_webUI.messagePumpAll(1)
        If mWorking.Defenders = 0 Then

            ' The label's background is the team's PrimeColor, converted from an OLE color value
            ' to HTML notation. The home panel's label is right aligned and the away panel's is
            ' not.
            g_webUI.html("#homeplay", "<div class='right aligned ui label' style='color:#FFFFFF; background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Defenders).PrimeColor)) & "'>" & UCase(strDefense) & "</div>", False)
        Else

            g_webUI.html("#awayplay", "<div class='ui label' style='color:#FFFFFF; background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Defenders).PrimeColor)) & "'>" & UCase(strDefense) & "</div>", False)
        End If
        GetDefenseSet = roll

    End Function
    ''' <summary>
    ''' Maps the defending coach's DefIntensity to a pressure of 2, 3 or 4. This function never
    ''' returns 1 or 5. "lower" is the share of a 1 to 100 roll giving 2 and "middle" the next share
    ''' giving 3. Example at intensity 5: rolls 1 to 25 give 2, 26 to 80 give 3 and 81 to 100 give
    ''' 4.
    ''' </summary>
    Public Function GetDefensePressure() As Integer

        Dim roll As Integer
        Dim iRoll As Integer
        Dim lower As Integer
        Dim middle As Integer


        If mCoach(mWorking.Defenders).DefIntensity <= 1 Then
            lower = 80
            middle = 20
        ElseIf mCoach(mWorking.Defenders).DefIntensity = 2 Then
            lower = 60
            middle = 30
        ElseIf mCoach(mWorking.Defenders).DefIntensity = 3 Then
            lower = 40
            middle = 40
        ElseIf mCoach(mWorking.Defenders).DefIntensity = 4 Then
            lower = 30
            middle = 50
        ElseIf mCoach(mWorking.Defenders).DefIntensity = 5 Then
            lower = 25
            middle = 55
        ElseIf mCoach(mWorking.Defenders).DefIntensity = 6 Then
            lower = 20
            middle = 55
        ElseIf mCoach(mWorking.Defenders).DefIntensity = 7 Then
            lower = 20
            middle = 40
        ElseIf mCoach(mWorking.Defenders).DefIntensity = 8 Then
            lower = 20
            middle = 50
        ElseIf mCoach(mWorking.Defenders).DefIntensity = 9 Then
            lower = 10
            middle = 30
        ElseIf mCoach(mWorking.Defenders).DefIntensity <= 10 Then
            lower = 0
            middle = 20
        End If

        iRoll = ModGlobals.RandomRange(1, 100)
        If iRoll <= lower Then
            roll = 2
        ElseIf iRoll > lower And iRoll <= lower + middle Then
            roll = 3
        Else
            roll = 4
        End If


        GetDefensePressure = roll

    End Function
    ''' <summary>
    ''' Returns a pace code from 1 to 5 from the offense's OffPace weights, or 6 when a trailing
    ''' team must hurry late in the game. Because roll starts at 3, the weighted block always runs.
    ''' </summary>
    Public Function GetOffensePace() As Integer

        Dim roll As Integer
        Dim iRoll As Integer
        Dim Fast As Integer
        Dim Normal As Integer
        Dim Slow As Integer
        Dim Hyper As Integer

        roll = 3 'no time off clock option. already handled in in controller

        If roll <> 0 Then
            'notes are for Triple Fast Break Offense
            '80% chance of basket
            If mTeam(mWorking.Possession).OffPace <= 1 Then Fast = 60 : Normal = 35 : Slow = 5 : Hyper = 0
            '66% chance of basket
            If mTeam(mWorking.Possession).OffPace = 2 Then Fast = 50 : Normal = 35 : Slow = 10 : Hyper = 5
            '57% chance of basket
            If mTeam(mWorking.Possession).OffPace = 3 Then Fast = 40 : Normal = 35 : Slow = 15 : Hyper = 5
            '50% chance of basket
            If mTeam(mWorking.Possession).OffPace = 4 Then Fast = 35 : Normal = 30 : Slow = 20 : Hyper = 10
            '44% chance of basket
            If mTeam(mWorking.Possession).OffPace = 5 Then Fast = 25 : Normal = 30 : Slow = 20 : Hyper = 10
            '40% chance of basket
            If mTeam(mWorking.Possession).OffPace = 6 Then Fast = 20 : Normal = 25 : Slow = 20 : Hyper = 15
            '36%
            If mTeam(mWorking.Possession).OffPace = 7 Then Fast = 15 : Normal = 20 : Slow = 15 : Hyper = 20
            '34%
            If mTeam(mWorking.Possession).OffPace = 8 Then Fast = 10 : Normal = 15 : Slow = 15 : Hyper = 15
            '29%
            If mTeam(mWorking.Possession).OffPace = 9 Then Fast = 5 : Normal = 10 : Slow = 15 : Hyper = 20
            '26%
            If mTeam(mWorking.Possession).OffPace >= 10 Then Fast = 5 : Normal = 5 : Slow = 10 : Hyper = 20

            ' Any roll above the four weights' sum gives pace 5. At OffPace 4 the weights total
            ' 95, so rolls 96 to 100 give 5. At OffPace 8 they total 55, so rolls 56 to 100 give
            ' 5.
            iRoll = ModGlobals.RandomRange(1, 100)
            If iRoll <= Fast Then
                roll = 1
            ElseIf iRoll > Fast And iRoll <= Fast + Normal Then
                roll = 2
            ElseIf iRoll > Fast + Normal And iRoll <= Fast + Normal + Slow Then
                roll = 3
            ElseIf iRoll > Fast + Normal + Slow And iRoll <= Fast + Normal + Slow + Hyper Then
                roll = 4
            Else
                roll = 5
            End If

        End If
        ' Late in the second half or later, a team with the ball that trails by enough is forced
        ' to pace 6. With 0 minutes the deficit must exceed 3. With 1 or 2 minutes it must exceed
        ' Minutes * 2 + 6, so with 2 minutes a deficit of 11 or more is needed.
        If mWorking.Half >= 2 And mWorking.Minutes < 3 Then
            If mWorking.Minutes = 0 Then
                If mWorking.Possession = 0 Then
                    If mWorking.ScoreAway - mWorking.ScoreHome > 3 Then
                        roll = 6
                    End If
                ElseIf mWorking.ScoreHome - mWorking.ScoreAway > 3 Then
                    roll = 6
                End If
            Else
                If mWorking.Possession = 0 Then
                    If mWorking.ScoreAway - mWorking.ScoreHome > (mWorking.Minutes * 2) + 6 Then
                        roll = 6
                    End If
                Else

                    If mWorking.ScoreHome - mWorking.ScoreAway > (mWorking.Minutes * 2) + 6 Then
                        roll = 6
                    End If
                End If
            End If
        End If
        GetOffensePace = roll

    End Function
    ''' <summary>
    ''' Returns the offensive set: 0 means none (transition), 1 to 7 are half-court sets, 8 to 10
    ''' are zone offenses and 11 or more are plays the team called. It also resets the
    ''' per-possession play fields and shows the set as a label. It depends on
    ''' mPossession.DefenseSet, where 1 is Man-to-Man as numbered by GetDefenseSet.
    ''' </summary>
    Public Function GetOffenseSet() As Integer


        Dim roll As Integer
        Dim iRoll As Integer
        Dim iTotal As Integer
        Dim i As Integer

        Dim bRunning As Boolean

        bRunning = False
        iRoll = 0
        roll = 0


        '***** IF CONDITIONS FOR SPECIFIC SET *****

        'SITUATION: 1) PLAY CALLED AND HALF COURT
        'SPECIFIC PLAY FOR CALLING HALF COURT OFFENSE
        If mPossession.DefenseSet = 1 Then
            iRoll = ModGlobals.RandomRange(1, 100)
            ' Against Man-to-Man, a 1 to 100 roll at or under TransOff, or a ShootThrees setting
            ' of 1, skips any set. Otherwise OffSetInUse is used, and 0 there means a weighted
            ' pick.
            If iRoll <= mTeam(mWorking.Possession).TransOff Or mTeam(mWorking.Possession).ShootThrees = 1 Then
                roll = 0
            Else
                If mTeam(mWorking.Possession).OffSetInUse = 0 Then
                    bRunning = True
                Else
                    roll = mTeam(mWorking.Possession).OffSetInUse
                End If
            End If
            'check to calculate based on running offense
        Else
            ' Against other defenses, OffSetInUse 0 rolls TransOff first and falls to the weighted
            ' or zone choice. A nonzero OffSetInUse is used as the set directly.
            If mTeam(mWorking.Possession).OffSetInUse = 0 Then
                iRoll = ModGlobals.RandomRange(1, 100)
                If iRoll <= mTeam(mWorking.Possession).TransOff Then
                    roll = 0
                Else
                    bRunning = True
                End If
            Else
                roll = mTeam(mWorking.Possession).OffSetInUse
            End If
        End If

        'SITUTION 2) If Set in Use is 0
        'SPECIFIC WHEN TO DO CALCULATION BASED ON OVERALL FREQUENCY
        If bRunning = True Then
            'SITUATION: 1) HALF COURT OFFENSE
            If mPossession.DefenseSet = 1 Then
                iTotal = 0
                'loop thru and get total of all halfcourt weights
                For i = 1 To 7
                    iTotal = iTotal + mTeam(mWorking.Possession).OffensiveSets(i)
                Next
                ' Weighted pick over OffensiveSets(1) to (7). Weights 3, 1, 0, 0, 0, 0, 1 give a
                ' total of 5, and a roll of 4 passes the running total at set 2 (Flex).
                iRoll = ModGlobals.RandomRange(1, iTotal)
                iTotal = 0
                'loops adds the weights until get the one we roll
                For i = 1 To 7
                    iTotal = iTotal + mTeam(mWorking.Possession).OffensiveSets(i)
                    If iRoll <= iTotal Then
                        roll = i
                        ' Setting i to 7 makes Next step it to 8, ending the loop after the first
                        ' matching set.
                        i = 7
                    End If
                Next
            ElseIf mPossession.DefenseSet = 2 Then
                'SITUATION: 2) 23 ZONE
                roll = 9
            ElseIf mPossession.DefenseSet = 3 Then
                'SITUATION: 3) 131 ZONE
                roll = 8
            Else
                'SITUATION: 4) 122 ZONE
                roll = 10
            End If
        End If

        'SITUATION: 4) SET ALREADY CALLED BY PLAYER
        If mWorking.Possession = 0 And HomeControl = 0 Then
            ' Whenever the offense's control flag is 0, a 2-3, 1-3-1 or 1-2-2/3-2 zone always gets
            ' its matching zone offense. This overrides OffSetInUse and the transition roll.
            ' Man-to-Man and presses keep the earlier result.
            If mPossession.DefenseSet = 2 Then
                roll = 9
            ElseIf mPossession.DefenseSet = 3 Then
                roll = 8
            ElseIf mPossession.DefenseSet = 4 Or mPossession.DefenseSet = 5 Then
                roll = 10
            End If
        ElseIf mWorking.Possession = 1 And VisitorControl = 0 Then
            If mPossession.DefenseSet = 2 Then
                roll = 9
            ElseIf mPossession.DefenseSet = 3 Then
                roll = 8
            ElseIf mPossession.DefenseSet = 4 Or mPossession.DefenseSet = 5 Then
                roll = 10
            End If
        End If

        'No set play when transition after takeaway
        If mWorking.PlayerWithBall > 1 And mWorking.IsInbounds = True And roll <= 7 Then roll = 0

        'If team called a specific play then institute that play type
        If mTeam(mWorking.Possession).PlayCalled > 0 Then
            ' SpecificPlay records whether a play was called, before PlayCalled is cleared below.
            mPossession.SpecificPlay = True
        Else
            mPossession.SpecificPlay = False
        End If

        'check if match up
        If mTeam(mWorking.Possession).PlayCalled = mTeam(mWorking.Defenders).PlayCalled And mTeam(mWorking.Possession).PlayerCalled(2) = mTeam(mWorking.Defenders).PlayerCalled(2) Then
            ' A match needs equal PlayCalled and equal PlayerCalled(2) on both teams. Two teams
            ' with no call (0) and equal PlayerCalled(2) also count as matched.
            mPossession.MatchedPlay = True
        Else
            mPossession.MatchedPlay = False
        End If


        ' A called play overrides every earlier choice. PlayCalled 3 becomes set 13, which the
        ' label chain shows as a blank.
        If mTeam(mWorking.Possession).PlayCalled > 0 Then roll = (mTeam(mWorking.Possession).PlayCalled + 10)

        ' Clearing both calls after the match check limits a called play to this one possession.
        mTeam(mWorking.Possession).PlayCalled = 0
        mTeam(mWorking.Defenders).PlayCalled = 0
        mPossession.PlayStage = 1
        'determine which version of play
        If roll > 0 And roll <= 10 Then
            ' Only regular sets 1 to 10 get a random version from 1 to 4. No set and called plays
            ' use version 0.
            mPossession.PlayVersion = ModGlobals.RandomRange(1, 4)
        Else
            mPossession.PlayVersion = 0
        End If

        Dim strSetCalled As String
        'SITUATION: 1) HALF COURT OFFENSE
        If roll = 0 Then
            strSetCalled = "none"
        ElseIf roll = 1 Then
            strSetCalled = "Motion"
        ElseIf roll = 2 Then
            strSetCalled = "Flex"
        ElseIf roll = 3 Then
            strSetCalled = "High Post"
        ElseIf roll = 4 Then
            strSetCalled = "Shuffle"
        ElseIf roll = 5 Then
            strSetCalled = "Princeton"
        ElseIf roll = 6 Then
            strSetCalled = "Triangle"
        ElseIf roll = 7 Then
            strSetCalled = "5 Out"
        ElseIf roll = 8 Then
            strSetCalled = "1-3-1 Zone Off"
        ElseIf roll = 9 Then
            strSetCalled = "2-3 Zone Off"
        ElseIf roll = 10 Then
            strSetCalled = "1-2-2 Zone Off"
        Else
            strSetCalled = " "
        End If

        g_webUI.messagePumpAll(1)
        If mWorking.Possession = 0 Then
            ' Writes into the same panel GetDefenseSet uses, so the offense's label replaces any
            ' earlier defense label for that team.
            g_webUI.html("#homeplay", "<div class='right aligned ui label' style='color:#FFFFFF; background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "'>" & UCase(strSetCalled) & "</div>", False)
        Else
            g_webUI.html("#awayplay", "<div class='ui label' style='color:#FFFFFF; background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "'>" & UCase(strSetCalled) & "</div>", False)
        End If


        GetOffenseSet = roll

    End Function
    ''' <summary>
    ''' May strip the pending assist by setting PotentialAssistBy to 0. The chance depends on the
    ''' passer's Rating_Passing. Passers rated 80 or more always keep it. Below 70, iType 1 uses
    ''' higher odds than iType 2, topping out at 35 against 24. Example: a rating of 55 with iType 2
    ''' gives 16, so a 1 to 100 roll of 16 or less clears the assist.
    ''' </summary>
    Private Sub CheckAssistTakeaway(iType As Integer)
        'This will run before each offensive session to determine if the passer keeps the assist
        'iType = 1 when dribble down and exchange is determined to reroll
        '2 is the normal roll for dribble down, exchange and pass is through roll
        Dim AssistPct As Integer

        If iType = 1 Then
            If mInGame(mWorking.Possession, mWorking.PotentialAssistBy).Rating_Passing >= 90 Then
                AssistPct = 0
            ElseIf mInGame(mWorking.Possession, mWorking.PotentialAssistBy).Rating_Passing >= 80 Then
                AssistPct = 0
            ElseIf mInGame(mWorking.Possession, mWorking.PotentialAssistBy).Rating_Passing >= 70 Then
                AssistPct = 5
            ElseIf mInGame(mWorking.Possession, mWorking.PotentialAssistBy).Rating_Passing >= 60 Then
                AssistPct = 10
            ElseIf mInGame(mWorking.Possession, mWorking.PotentialAssistBy).Rating_Passing >= 50 Then
                AssistPct = 20
            ElseIf mInGame(mWorking.Possession, mWorking.PotentialAssistBy).Rating_Passing >= 40 Then
                AssistPct = 30
            Else
                AssistPct = 35
            End If
        Else
            If mInGame(mWorking.Possession, mWorking.PotentialAssistBy).Rating_Passing >= 90 Then
                AssistPct = 0
            ElseIf mInGame(mWorking.Possession, mWorking.PotentialAssistBy).Rating_Passing >= 80 Then
                AssistPct = 0
            ElseIf mInGame(mWorking.Possession, mWorking.PotentialAssistBy).Rating_Passing >= 70 Then
                AssistPct = 6
            ElseIf mInGame(mWorking.Possession, mWorking.PotentialAssistBy).Rating_Passing >= 60 Then
                AssistPct = 10
            ElseIf mInGame(mWorking.Possession, mWorking.PotentialAssistBy).Rating_Passing >= 50 Then
                AssistPct = 16
            ElseIf mInGame(mWorking.Possession, mWorking.PotentialAssistBy).Rating_Passing >= 40 Then
                AssistPct = 20
            Else
                AssistPct = 24
            End If
        End If

        If ModGlobals.RandomRange(1, 100) <= AssistPct Then mWorking.PotentialAssistBy = 0


    End Sub
    ''' <summary>
    ''' Scores the ball handler against the defender named in his DefendedBy and returns "Offense"
    ''' or "Defense", with ties going to the offense. The defender's DrivesFaced rises on every call
    ''' and DrivesStopped only when the defense wins.
    ''' </summary>
    Private Function CheckOneonOne() As String

        'this section will determine the outcome of a one on one battle
        'they ensure that situations arise that make sense and that folks on the court have fair chances to get the ball
        Dim iOff As Integer
        Dim iDef As Integer

        If mWorking.BallPosition > 0 Then
            iDef = ModGlobals.RandomRange(1, 10)
            ' Beyond the backcourt, offense blends 60% Handling with 40% Scoring. Handling 70 and
            ' Scoring 50 give Int(42 + 20) = 62, plus a 1 to 10 roll held briefly in iDef.
            iOff = Int((mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Handling * 0.6) + (mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Scoring * 0.4)) + iDef
        Else
            iDef = ModGlobals.RandomRange(1, 10)
            iOff = mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Handling + iDef
        End If


        ' iDef is now replaced by the defense score's own 10 to 44 roll. The earlier 1 to 10 value
        ' served only the offense.
        iDef = ModGlobals.RandomRange(10, 44)
        ' Steal and Rating_Defender both come from the assigned defender (DefendedBy).
        iDef = Int(mInGame(mWorking.Defenders, mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy).Rating_Steal / 2) + Int(mInGame(mWorking.Defenders, mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy).Rating_Defender / 2) + iDef

        ' Any press (set above 5) gets +15 at pressure 4 or more, otherwise +10, and skips the
        ' half-court ladder. In half court, pressure 5 adds 15, 4 adds 5, 3 changes nothing, 2
        ' subtracts 5 and 1 subtracts 15.
        If mPossession.DefenseSet > 5 Then
            If mPossession.DefensePressure >= 4 Then
                iDef = iDef + 15
            Else
                iDef = iDef + 10
            End If
        ElseIf mPossession.DefensePressure = 5 Then
            iDef = iDef + 15
        ElseIf mPossession.DefensePressure = 4 Then
            iDef = iDef + 5
        ElseIf mPossession.DefensePressure = 2 Then
            iDef = iDef - 5
        ElseIf mPossession.DefensePressure = 1 Then
            iDef = iDef - 15
        End If
        'throw in some weight factor so people of much smaller stature will have trouble gettings shots off against much larger players
        'only apply a neg impact if difference is over 2 inches. shows up as 40 on the program. 12 on the roster page.
        If mInGame(mWorking.Defenders, mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy).Weight - mInGame(mWorking.Possession, mWorking.PlayerWithBall).Weight > 40 Then
            ' The 60-point cut is far larger than the 10 to 44 random spread, so it nearly always
            ' decides the duel.
            iDef = iDef - 60
        End If

        mInGameStats(mWorking.Defenders, mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy).DrivesFaced = mInGameStats(mWorking.Defenders, mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy).DrivesFaced + 1
        If iOff >= iDef Then
            CheckOneonOne = "Offense"
        Else
            CheckOneonOne = "Defense"
            mInGameStats(mWorking.Defenders, mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy).DrivesStopped = mInGameStats(mWorking.Defenders, mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy).DrivesStopped + 1
        End If

    End Function
    ''' <summary>
    ''' Decides whether the defender at intDef steals a press pass meant for the offensive player at
    ''' intOff, and returns True on a steal. On a steal it records the stat, gives the ball to the
    ''' defender's index and logs the play.
    ''' </summary>
    Private Function CheckForStolenPressPass(intOff As Integer, intDef As Integer) As Boolean
        Dim iOff As Integer
        Dim iDef As Integer
        Dim iPctChance As Integer

        ' The class-level intDefender is set on every call, whether or not the pass is stolen.
        intDefender = intDef
        'determine steal chance
        iDef = CInt((mInGame(mWorking.Defenders, intDef).Rating_Steal * 0.2) + 30)
        If mInGame(mWorking.Defenders, intDef).Rating_Athletic >= 90 Then
            iDef = Int(iDef * 1.5)
        ElseIf mInGame(mWorking.Defenders, intDef).Rating_Athletic >= 80 Then
            iDef = Int(iDef * 1.3)
        ElseIf mInGame(mWorking.Defenders, intDef).Rating_Athletic >= 70 Then
            iDef = Int(iDef * 1.1)
        ElseIf mInGame(mWorking.Defenders, intDef).Rating_Athletic >= 50 Then
            iDef = Int(iDef * 1)
        Else
            iDef = Int(iDef * 0.9)
        End If
        'determine offense chance of getting to their man
        iOff = Int(40 + Int(0.25 * mInGame(mWorking.Possession, intOff).Rating_Handling))

        'calc energy factors
        iPctChance = Int((100 - mInGame(mWorking.Defenders, intDef).Rating_CurrentEnergy) / 5)
        iDef = iDef - iPctChance
        iPctChance = Int((100 - mInGame(mWorking.Possession, intOff).Rating_CurrentEnergy) / 10)
        iOff = iOff - iPctChance

        'get some randomness
        iPctChance = ModGlobals.RandomRange(1, 10)
        iDef = iDef + iPctChance
        ' Offense gets a wider random range (1 to 15) than defense (1 to 10). Continuing the
        ' example, defense 55 + 5 = 60 and offense 40 + 15 - 1 + 10 = 64.
        iPctChance = ModGlobals.RandomRange(1, 15)
        iOff = iOff + iPctChance

        'get decision  - Default to Offense whom you tossed to
        If iDef > iOff Then
            ' A steal requires the defense to score strictly higher, so a tie keeps the pass with
            ' the offense.
            CheckForStolenPressPass = True
        Else
            CheckForStolenPressPass = False
        End If
        If CheckForStolenPressPass = True Then
            'update pbp and stats
            mPossession.PlayerDecision = "Pass"
            mInGameStats(mWorking.Defenders, intDef).Steals = mInGameStats(mWorking.Defenders, intDef).Steals + 1
            mWorking.BasketScored = False
            ' Only the ball holder changes here. The defender's index takes the ball before
            ' DisplayPBP reports the steal.
            mWorking.PlayerWithBall = intDef
            DisplayPBP("PassStolen")
        End If


    End Function


End Class
