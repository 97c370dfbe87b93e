' Simulates three kinds of basketball play for the game screen: technical free throws, a fast
' break that is first laid out and then shot, and a long heave. Each routine rolls with
' RandomRange against player ratings in mInGame, writes counting stats into mInGameStats and
' scores into mWorking, updates the play-by-play and the UI, and then sets mPossession.PlayFlag to
' name the next step. FastBreak has to run before FastBreakShot. It fixes the class-level intBack
' defender and lays out court locations with the ball carrier at location 16, and FastBreakShot
' then charges fouls and blocks to that same intBack. Animations and sounds through MoveLoop run
' only when FastForward is False, while stats and scores update either way.
Imports DataHelper
Imports System.Data.SQLite
Imports System.Math
Imports ElectricUI

Partial Public Class gamescreen
    Inherits BasePageHandler
    Implements ICustomPageBackground

    ''' <summary>
    ''' Shoots one technical free throw for the team in mWorking.Possession. iTechShots counts the
    ''' shots still to take and drops on every call. Only when it reaches zero does the ball pass to
    ''' intTechPossession as a fresh possession; until then this routine leaves PlayFlag as it was.
    ''' </summary>
    Private Sub ShootTech()
        Dim intShooter, intCounter As Integer
        Dim intRoll, intMod As Integer
        Dim intMinutes, intRatingBest As Integer
        Dim intResult As Integer
        Dim intShots As Integer
        Dim intType As Integer
        Dim intMake As Integer
        Dim DisplayDialog As String

        '' Play the play
        '' Free throw
        mWorking.IsDeadball = True
        mWorking.IsInbounds = False
        mWorking.HomeTech = False
        mWorking.VisitorTech = False

        '' First find best shooter
        '' Only 5 shooters for free throws
        intShooter = 1
        intRatingBest = 0
        intCounter = 1
        ' The test is strictly greater, so when two players have equal Rating_FT the earlier of
        ' the five slots keeps the shot. The chosen shooter also becomes PlayerWithBall, which
        ' supplies the names in the play-by-play and the rating used for the make test.
        For intCounter = 1 To 5
            If mInGame(mWorking.Possession, intCounter).Rating_FT > intRatingBest Then
                intShooter = intCounter
                mWorking.PlayerWithBall = intShooter
                intRatingBest = mInGame(mWorking.Possession, intCounter).Rating_FT
            End If
        Next intCounter

        '' Display roll pop-up
        DisplayTechFT()
        If FastForward = False Then g_webUI.executeJavaScript("vbPulseBall()")
        MessagePumpSet(100)

        '' Calculate the roll
        mWorking.BallPosition = 14  ''Setting it to 14 because it is not ball possession yet and freethrows are not necessarily meant to be a rebounding opportunity.
        ' The roll is pushed upward by fatigue below, and a higher roll is worse, since the make
        ' test needs the roll to be at or under Rating_FT.
        intRoll = RandomRange(1, 100)

        '' Add modifiers
        ''Use current energy to determine free throw shooting.
        intMod = Int(100 - mInGame(mWorking.Possession, intShooter).Rating_CurrentEnergy) ''Energy is a percent so 100 is the max energy they have left so we subtract that from 100 to see how much towards their max they have used up on free throw attempts this game.
        ' Each point of energy used adds half a point to the roll once the divide by 10 is
        ' applied.
        intMod = intMod * 5 ''Multiply the energy used up by 5 before scaling it down below.

        ' Worked example: Rating_CurrentEnergy 80 gives 20 used, 100 after scaling and 10 after
        ' dividing, so the roll rises by 10. The / operator yields a Double, and assigning it back
        ' to Integer rounds half to even, so 125 / 10 = 12.5 becomes 12 while 135 / 10 = 13.5
        ' becomes 14.
        intMod = intMod / 10 ''Divide into tenths, rounded, before comparing to the free throw success.
        intRoll = intRoll + intMod

        '' Set shot statuses
        mInGameStats(mWorking.Possession, intShooter).FTA += 1

        '' Do result
        intResult = RandomRange(1, 3)
        ' With Rating_FT 80 and the +10 fatigue modifier above, the shot is good only on raw rolls
        ' 1 to 70, which is a 70 percent chance. At full energy the same shooter makes on rolls 1
        ' to 80.
        If intRoll <= mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_FT Then
            mInGameStats(mWorking.Possession, intShooter).FTM += 1
            mInGameStats(mWorking.Possession, intShooter).Points += 1
            ' Possession 0 scores for the home side and 1 for the away side. The score strings
            ' shown afterwards print the away score first.
            If mWorking.Possession = 0 Then
                mWorking.ScoreHome = mWorking.ScoreHome + 1
            ElseIf mWorking.Possession = 1 Then
                mWorking.ScoreAway = mWorking.ScoreAway + 1
            End If

            ' UpdateExtraTeamStats receives the points of this make. Heave passes 3 and
            ' FastBreakShot passes 2 in the same way.
            UpdateExtraTeamStats(1)
            intMake = 1

            ShowPopup("FT")

            If intResult = 1 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " hits the free throw"
            ElseIf intResult = 2 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " drops one in from the line"
            Else
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " sinks one from the charity stripe"
            End If
            ' The whole accumulated sGamePBP log is rewritten to #pbptxt on every shot, while
            ' #labpbp shows only the latest line.
            g_webUI.html("#pbptxt", sGamePBP, False)
            g_webUI.html("#labpbp", mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " makes the free throw", False)
            ' Format with "00" pads the seconds, so 5 minutes and 3 seconds shows as 5:03. The
            ' made line is wrapped in bold, while the missed line below is plain text.
            DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">", "<b>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " makes free throw</b>", "<b>" & mWorking.ScoreAway & " - " & mWorking.ScoreHome & "</b>")
        Else
            If intResult = 1 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " misses the free throw"
            ElseIf intResult = 2 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " throws up a brick from the line"
            Else
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " bounces the free throw off the rim"
            End If
            g_webUI.html("#pbptxt", sGamePBP, False)
            g_webUI.html("#labpbp", mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " misses the free throw", False)
            DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">", mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " misses free throw", mWorking.ScoreAway & " - " & mWorking.ScoreHome)

        End If

        ' The count drops once per attempt, made or missed. If iTechShots starts at 2, this
        ' routine must run twice before possession changes.
        iTechShots = iTechShots - 1
        With mWorking
            If intMake > 0 Then
                '' Make shot
                If FastForward = False Then
                    sMoveType = "ShotMake2"
                    MoveLoop()
                    DisplayDialog = "make"
                    PlayGameSound(DisplayDialog)
                End If
            Else
                If FastForward = False Then
                    sMoveType = "ShotMiss"
                    MoveLoop()
                    DisplayDialog = "miss"
                    PlayGameSound(DisplayDialog)
                End If
            End If

            '' Now make sure we aren't at the end
            If iTechShots = 0 Then
                mWorking.Possession = intTechPossession
                If mWorking.Possession = 0 Then
                    mWorking.Defenders = 1
                Else
                    mWorking.Defenders = 0
                End If
                intTechPossession = 0
                CheckForSubs()
                mWorking.IsInbounds = False
                ' The ball is placed at location 1 with IsNewPossession set, and
                ' ContinuePossession hands control back to the normal possession flow.
                mWorking.BallPosition = 1
                mWorking.IsNewPossession = True
                mPossession.PlayFlag = "ContinuePossession"
            End If

            ' The scoreboard refreshes after every attempt, including attempts that do not end the
            ' technical sequence.
            UpdateScoreboard()
        End With

    End Sub

    ''' <summary>
    ''' Lays out a fast break without resolving it. It clears PotentialAssistBy, so FastBreakShot
    ''' credits an assist only if something sets it again in between. It then chooses intBack,
    ''' builds ordered lists of offense and defense players, wipes every court location, and places
    ''' the carrier and intBack at 16 and up to four others at locations 15, 6, 11 and 1.
    ''' </summary>
    Private Sub FastBreak()
        Dim intCounter, intCounter2, killswitch, intPosition, intDefPosition, intRoll, intRoll2, intBlock As Integer
        Dim intMinutes, intRatingBest, intPosSeconds, intTeamSeconds As Integer
        Dim intResult As Integer
        Dim iPassCount, i As Integer
        Dim intShots As Integer
        Dim intOffPositionPass(5), intDefPositionPass(5) As Integer
        Dim blnAssignedDefense(5) As Boolean

        '' Find an open guard who does not have the ball to end the play
        mWorking.PotentialAssistBy = 0
        ' intBack is a class-level field that FastBreakShot reads as the defending slot charged
        ' with a drawn foul or credited with a block. For sets up to 5 it takes the first non-zero
        ' entry in OffenseLocation, scanning locations 1 to 16.
        If mPossession.DefenseSet <= 5 Then ''Defense sets Off vs Man, Add vs Zone, and Add vs Man
            intBack = 0
            For intCounter = 1 To 16
                If mWorking.OffenseLocation(intCounter) > 0 Then
                    If intBack = 0 Then
                        intBack = mWorking.OffenseLocation(intCounter)
                    End If
                End If
            Next
        ElseIf mPossession.DefenseSet = 6 Then ''Off vs 2-3 matchup
            For intCounter = 1 To 5
                ' Set 6 takes the defender whose DefendedBy equals the ball carrier. A later match
                ' overwrites an earlier one, so the highest matching slot wins; with no match,
                ' intBack keeps the value it already held.
                If mInGame(mWorking.Defenders, intCounter).DefendedBy = mWorking.PlayerWithBall Then
                    intBack = intCounter
                End If
            Next
        ElseIf mPossession.DefenseSet <= 9 Then ''Off vs BOB, Off vs 2-3 Zone, and Off vs 3-2 Zone
            ' Sets 7 to 9 always name slot 3 as the back defender, and set 10 names slot 1.
            intBack = 3
        ElseIf mPossession.DefenseSet = 10 Then ''Off vs 3-1-1
            intBack = 1
        End If
        ' Any 0 left by the branches above becomes slot 1. This includes a DefenseSet above 10,
        ' which matches none of the branches.
        If intBack = 0 Then intBack = 1

        '' Zero out locations
        For intCounter = 1 To 4
            ' Only indices 1 to 4 of both lists are ever read. A 0 there places nobody, because
            ' location entries count as occupied only when greater than 0.
            intOffPositionPass(intCounter) = 0
            intDefPositionPass(intCounter) = 0
        Next

        For intCounter = 1 To 5
            ' blnAssignedDefense marks players already added to the offense list, so a player
            ' found in several DefenseLocation slots is listed only once. Because the array is
            ' indexed by those values, DefenseLocation entries must stay within 0 to 5.
            blnAssignedDefense(intCounter) = False
        Next

        '' Put everyone else in a position - we only assign to whoever is near the basket
        '' INFO: first go through and find how many open guys there are, then assign them locations
        If mPossession.DefenseSet <= 6 Then ''Defense sets Off vs Man, Add vs Zone, Add vs Man, and Off vs 2-3 matchup
            ' x takes each value once, so each branch scans locations 1 to 15 exactly once. The
            ' defending-side pass collects occupied OffenseLocation entries other than intBack
            ' into intDefPositionPass. The other pass collects distinct DefenseLocation entries
            ' other than the carrier into intOffPositionPass. Scan order sets list order, so the
            ' first one found is placed at court location 15.
            For x = 0 To 1
                iPassCount = 0
                For iCounter = 1 To 15
                    If mWorking.Defenders = x Then
                        If mWorking.OffenseLocation(iCounter) > 0 And mWorking.OffenseLocation(iCounter) <> intBack Then
                            ' Only the first four entries of each list are placed further down, so
                            ' anything found after the fourth is ignored.
                            iPassCount += 1
                            intDefPositionPass(iPassCount) = mWorking.OffenseLocation(iCounter)
                        End If
                    Else
                        If mWorking.DefenseLocation(iCounter) > 0 And mWorking.DefenseLocation(iCounter) <> mWorking.PlayerWithBall Then
                            If blnAssignedDefense(mWorking.DefenseLocation(iCounter)) = False Then
                                blnAssignedDefense(mWorking.DefenseLocation(iCounter)) = True
                                iPassCount += 1
                                intOffPositionPass(iPassCount) = mWorking.DefenseLocation(iCounter)
                            End If
                        End If
                    End If
                Next
            Next
        ElseIf mPossession.DefenseSet = 7 Then ''Defense set Off vs BOB
            ' The fixed-layout sets use tables keyed by the ball carrier. A carrier with no row
            ' here leaves all four offense spots at 0, so only the defense is placed around the
            ' break.
            If mWorking.PlayerWithBall = 1 Then
                intOffPositionPass(1) = 4
                intOffPositionPass(2) = 2
                intOffPositionPass(3) = 3
                intOffPositionPass(4) = 5
            ElseIf mWorking.PlayerWithBall = 2 Then
                intOffPositionPass(1) = 4
                intOffPositionPass(2) = 1
                intOffPositionPass(3) = 3
                intOffPositionPass(4) = 5
            ElseIf mWorking.PlayerWithBall = 3 Then
                intOffPositionPass(1) = 4
                intOffPositionPass(2) = 2
                intOffPositionPass(3) = 1
                intOffPositionPass(4) = 5
            End If
            intDefPositionPass(1) = 2
            intDefPositionPass(2) = 1
            intDefPositionPass(3) = 4
            intDefPositionPass(4) = 5
        ElseIf mPossession.DefenseSet <= 9 Then ''Defense set Off vs 3-2 or 2-3 Zone
            ' For a carrier of 3, the offense order is 1, 5, 2, 4, landing at locations 15, 6, 11
            ' and 1. Defenders 2, 1, 4 and 5 take the same locations, and intBack, which is 3 for
            ' these sets, takes 16.
            If mWorking.PlayerWithBall = 2 Then
                intOffPositionPass(1) = 1
                intOffPositionPass(2) = 3
                intOffPositionPass(3) = 4
                intOffPositionPass(4) = 5
            ElseIf mWorking.PlayerWithBall = 3 Then
                intOffPositionPass(1) = 1
                intOffPositionPass(2) = 5
                intOffPositionPass(3) = 2
                intOffPositionPass(4) = 4
            ElseIf mWorking.PlayerWithBall = 4 Then
                intOffPositionPass(1) = 1
                intOffPositionPass(2) = 3
                intOffPositionPass(3) = 2
                intOffPositionPass(4) = 5
            ElseIf mWorking.PlayerWithBall = 5 Then
                intOffPositionPass(1) = 1
                intOffPositionPass(2) = 3
                intOffPositionPass(3) = 2
                intOffPositionPass(4) = 4
            End If
            intDefPositionPass(1) = 2
            intDefPositionPass(2) = 1
            intDefPositionPass(3) = 4
            intDefPositionPass(4) = 5
        ElseIf mPossession.DefenseSet = 10 Then ''Defense set Off vs 3-1-1
            ' Only carriers 1 and 2 have a row for the 3-1-1 set.
            If mWorking.PlayerWithBall = 1 Then
                intOffPositionPass(1) = 2
                intOffPositionPass(2) = 3
                intOffPositionPass(3) = 4
                intOffPositionPass(4) = 5
            ElseIf mWorking.PlayerWithBall = 2 Then
                intOffPositionPass(1) = 1
                intOffPositionPass(2) = 4
                intOffPositionPass(3) = 3
                intOffPositionPass(4) = 5
            End If
            intDefPositionPass(1) = 2
            intDefPositionPass(2) = 4
            intDefPositionPass(3) = 3
            intDefPositionPass(4) = 5
        End If

        '' Clean locations
        For intCounter = 1 To 16
            ' All three location arrays are wiped across 1 to 16 before placement, so no one from
            ' the previous layout remains on a location this play leaves empty.
            mWorking.OffenseLocation(intCounter) = 0
            mWorking.DefenseLocation(intCounter) = 0
            mWorking.DefenseLocation2(intCounter) = 0
        Next


        '' move everyone into place
        mWorking.BallPosition = 16
        ' The carrier and the back defender share location 16, which is also where the ball is
        ' placed.
        mWorking.OffenseLocation(16) = mWorking.PlayerWithBall
        mWorking.DefenseLocation(16) = intBack

        '' Place offense
        mWorking.OffenseLocation(15) = intOffPositionPass(1)
        ' List entry 1 goes to location 15, entry 2 to 6, entry 3 to 11 and entry 4 to 1, in the
        ' same order for offense and defense.
        mWorking.OffenseLocation(6) = intOffPositionPass(2)
        mWorking.OffenseLocation(11) = intOffPositionPass(3)
        mWorking.OffenseLocation(1) = intOffPositionPass(4)

        '' Place defense
        mWorking.DefenseLocation(15) = intDefPositionPass(1)
        mWorking.DefenseLocation(6) = intDefPositionPass(2)
        mWorking.DefenseLocation(11) = intDefPositionPass(3)
        mWorking.DefenseLocation(1) = intDefPositionPass(4)

        ' The next step resolves the shot through FastBreakShot. The HCFB animation is skipped
        ' when fast-forwarding, but the flag is set regardless.
        mPossession.PlayFlag = "FastBreakShot"
        If FastForward = False Then
            sMoveType = "HCFB"
            MoveLoop()
        End If

    End Sub

    ''' <summary>
    ''' Resolves a heave. It runs off the seconds held in mWorking.Seconds, never calls a foul, and
    ''' makes the three with a small chance based on rating. It records the attempt under shot
    ''' location 1, adjusts the plus-minus figures for both teams, and picks the next step.
    ''' </summary>
    Private Sub Heave()
        Dim intCounter As Integer
        Dim intCounter2 As Integer
        Dim killswitch As Integer
        Dim intPosition As Integer
        Dim intDefPosition As Integer
        Dim intRoll As Integer
        Dim intRoll2 As Integer
        Dim intBlock As Integer
        Dim intPosSeconds As Integer
        Dim iScore As Integer
        Dim DisplayPopup As String

        ' The inner parentheses turn the argument into an expression, so a ByRef parameter in
        ' TakeTimeOff would receive a temporary value rather than the field itself.
        TakeTimeOff((mWorking.Seconds))

        ''Heave Fouls
        intRoll = RandomRange(1, 10)
        mWorking.FoulOnPlay = False
        iScore = 0

        '' No foul on a heave, roll for a shot
        intRoll = RandomRange(1, 100)
        ' The make chance is a tenth of Rating_3PT, floored, plus 5. For example, Rating_3PT 70
        ' gives 7 + 5 = 12, so only rolls 1 to 12 make it.
        intRoll2 = Int(mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_3PT * 0.1) + 5
        If intRoll <= intRoll2 Then
            '' Shot made
            mWorking.BasketScored = True
            mWorking.IsInbounds = False
            mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGA3 += 1
            mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGM3 += 1
            ' A heave is tallied under shot location 1, while fast-break shots are tallied under
            ' location 16.
            mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGLocA(1) += 1
            mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGLocM(1) += 1
            mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points += 3
            If mWorking.Possession = 0 Then
                mWorking.ScoreHome = mWorking.ScoreHome + 3
            Else
                mWorking.ScoreAway = mWorking.ScoreAway + 3
            End If
            UpdateExtraTeamStats(3)
            DisplayPopup = "HeaveMake"
            iScore = 3
            ShowPopup("3 Points")
        Else
            '' Shot missed
            mWorking.BasketScored = False
            mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGA3 += 1
            mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGLocA(1) += 1
            ' A missed heave leaves IsInbounds True, while a make sets it False.
            mWorking.IsInbounds = True
            DisplayPopup = "HeaveMiss"
        End If

        ' DisplayPBP receives the key chosen above, HeaveMake or HeaveMiss.
        DisplayPBP(DisplayPopup)

        ' Plus-minus: each of the five players on the floor for the scoring team gains iScore, and
        ' each defender on the floor loses it. For example, a made heave moves every player on the
        ' floor by 3.
        If iScore > 0 Then
            For intCounter = 1 To 5
                mInGameStats(mWorking.Possession, intCounter).OnFloor += iScore
                mInGameStats(mWorking.Defenders, intCounter).OnFloor -= iScore
            Next
            ' The twelve roster slots in mPlayers are matched by PlayerID against the five players
            ' in mInGame. Only players not on the floor have their OffFloor adjusted, which is
            ' stored in mStats by roster slot rather than in-game slot.
            For intCounter = 1 To 12
                Dim blnSkip As Boolean
                blnSkip = False
                For intCounter2 = 1 To 5
                    If mPlayers(mWorking.Possession, intCounter).PlayerID = mInGame(mWorking.Possession, intCounter2).PlayerID Then
                        blnSkip = True
                    End If
                Next intCounter2
                If blnSkip = False Then
                    mStats(mWorking.Possession, intCounter).OffFloor += iScore
                End If
                blnSkip = False
                For intCounter2 = 1 To 5
                    If mPlayers(mWorking.Defenders, intCounter).PlayerID = mInGame(mWorking.Defenders, intCounter2).PlayerID Then
                        blnSkip = True
                    End If
                Next intCounter2
                If blnSkip = False Then
                    mStats(mWorking.Defenders, intCounter).OffFloor -= iScore
                End If
            Next
        End If

        '' Set up results
        If mWorking.BasketScored = False Then
            ' A miss hands off to the rebound step. A make records PlayResult and calls
            ' NewPossession before PlayFlag is set, so ContinuePossession is the value the next
            ' step reads.
            mPossession.PlayFlag = "ReboundBall"
            If FastForward = False Then
                sMoveType = "ShotMiss"
                MoveLoop()
            End If
        Else
            mPossession.PlayResult = "3 Points"
            NewPossession()
            mPossession.PlayFlag = "ContinuePossession"
            If FastForward = False Then
                sMoveType = "ShotMake"
                MoveLoop()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Resolves the shot set up by FastBreak. An offensive foul turns the ball over at once.
    ''' Otherwise a drawn foul against intBack leads to an and-one attempt and free throws; without
    ''' a foul, the shot is blocked by intBack, made, or missed. Stats, milestone popups, plus-minus
    ''' and the next PlayFlag all follow from that outcome.
    ''' </summary>
    Private Sub FastBreakShot()
        Dim iMinutes As Integer
        Dim intCounter As Integer
        Dim intCounter2 As Integer
        Dim killswitch As Integer
        Dim intPosition As Integer
        Dim intDefPosition As Integer
        Dim intRoll As Integer
        Dim intRoll2 As Integer
        Dim intBlock As Integer
        Dim intPosSeconds As Integer
        Dim iScore As Integer
        Dim blnSkip As Boolean
        Dim iHoopMade As Boolean
        Dim DisplayPopup As String

        ' Clock time comes off before any foul check, so even an offensive foul uses time.
        TakeTimeOff(GetTimeOffClock(4, 7))

        '' Check for fouls
        intRoll = RandomRange(1, 10)
        ' With intBack 1, only rolls 5 to 10 on the ten-sided roll consult CheckForOffFoul. With
        ' any other back defender, every roll does.
        If intRoll >= 5 Or intBack > 1 Then
            mWorking.FoulOnPlay = CheckForOffFoul()
        Else
            mWorking.FoulOnPlay = False
        End If
        iScore = 0

        '' If foul happens then skip to that
        If mWorking.FoulOnPlay = True Then
            ' The offensive-foul path turns the ball over, starts the new possession, checks subs
            ' and exits. It skips the shot stats, plus-minus and animation below.
            TurnoverBall()
            NewPossession()
            CheckForSubs()
            mPossession.PlayFlag = "ContinuePossession"
            Exit Sub
        Else
            If FastForward = False Then g_webUI.executeJavaScript("vbPulseBall()")
            MessagePumpSet(100)
            '' If no foul then roll for a shot
            intRoll = RandomRange(1, 100)
            ' A back defender with 5 or more fouls in mInGameStats is never charged with the drawn foul.
            If intRoll <= mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_DrawFoul And mInGameStats(mWorking.Defenders, intBack).Fouls < 5 Then
                mWorking.FoulOnPlay = True

                ' A drawn foul resets the shot clock and sets up a dead-ball restart.
                ResetShotClock(True)

                mWorking.IsDeadball = True
                mWorking.IsInbounds = False
                mWorking.IsTimeout = False
                mWorking.IsNewPossession = True
                mPossession.NewPlayStarted = True
                ' The personal foul always goes to intBack, the defender FastBreak placed at
                ' location 16.
                mInGameStats(mWorking.Defenders, intBack).Fouls += 1
                ' Defenders 0 is the home side, so its fouls count toward the away bonus. Team
                ' fouls stop at 10, and the bonus turns on at 7. For example, going from 6 to 7
                ' sets BonusAway.
                If mWorking.Defenders = 0 Then
                    mWorking.TeamFoulsHome += 1
                    If mWorking.TeamFoulsHome > 10 Then mWorking.TeamFoulsHome = 10
                    If mWorking.TeamFoulsHome >= 7 Then
                        mWorking.BonusAway = True
                        ShootingPlayer = mWorking.PlayerWithBall
                        ShootingTeam = mWorking.Possession
                    End If
                Else
                    mWorking.TeamFoulsAway += 1
                    If mWorking.TeamFoulsAway > 10 Then mWorking.TeamFoulsAway = 10
                    If mWorking.TeamFoulsAway >= 7 Then
                        mWorking.BonusHome = True
                        ShootingPlayer = mWorking.PlayerWithBall
                        ShootingTeam = mWorking.Possession
                    End If
                End If

                ' The and-one basket counts on rolls 1 to 25, which is a quarter of drawn fouls.
                intRoll = RandomRange(1, 100)
                If intRoll <= 25 Then
                    '' And-1 Made
                    mWorking.BasketScored = True
                    ' Only a made shot through a foul is counted as a field-goal attempt, under
                    ' location 16 and as fast-break points.
                    mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGA += 1
                    mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGM += 1
                    mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGLocA(16) += 1
                    mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGLocM(16) += 1
                    mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points += 2
                    If mWorking.Possession = 0 Then
                        mWorking.ScoreHome = mWorking.ScoreHome + 2
                    Else
                        mWorking.ScoreAway = mWorking.ScoreAway + 2
                    End If
                    mTeam(mWorking.Possession).FastBreakPoints += 2
                    UpdateExtraTeamStats(2)
                    DisplayPopup = "FBMake"
                    iScore = 2
                    ShowPopup("2 Points")
                Else
                    '' And-1 Missed
                    mWorking.BasketScored = False
                    ' A missed shot on the foul records no attempt. It leaves the ball dead, and
                    ' the result section below awards two free throws.
                    mWorking.IsInbounds = False
                    DisplayPopup = "FBMiss"
                End If

            Else
                mWorking.FoulOnPlay = False
                '' No foul
                '' Check for a block
                intRoll = RandomRange(1, 100)
                ' Block chance is 30 percent of Rating_Block above 30, floored. For example,
                ' Rating_Block 80 gives Int(50 * 0.3) = 15. A rating of 30 or less gives zero or a
                ' negative value, which a roll starting at 1 never meets.
                intBlock = Int((mInGame(mWorking.Defenders, intBack).Rating_Block - 30) * 0.3)
                ' Setting the roll to 500 pushes it past both thresholds below, into the blocked
                ' branch.
                If RandomRange(1, 100) <= intBlock Then intRoll = 500
                ' Without a block, rolls up to 95 make the layup and 96 to 100 miss. So
                ' Rating_Block 80 leaves an 85 percent times 95 percent chance of a make.
                If intRoll <= 95 Then
                    '' Shot made
                    mWorking.BasketScored = True
                    mWorking.IsInbounds = False
                    mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGA += 1
                    mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGM += 1
                    mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGLocA(16) += 1
                    mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGLocM(16) += 1
                    mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points += 2
                    If mWorking.Possession = 0 Then
                        mWorking.ScoreHome = mWorking.ScoreHome + 2
                    Else
                        mWorking.ScoreAway = mWorking.ScoreAway + 2
                    End If
                    mTeam(mWorking.Possession).FastBreakPoints += 2
                    UpdateExtraTeamStats(2)
                    DisplayPopup = "FBMake"
                    iScore = 2
                    ShowPopup("2 Points")
                ElseIf intRoll <= 100 Then
                    '' Shot Clanked
                    mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGA += 1
                    mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGLocA(16) += 1
                    mWorking.BasketScored = False
                    mWorking.IsInbounds = True
                    DisplayPopup = "FBMiss"
                Else
                    '' Shot Blocked
                    mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGA += 1
                    mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGLocA(16) += 1
                    mInGameStats(mWorking.Defenders, intBack).Blocks += 1
                    mWorking.BasketScored = False
                    mWorking.IsInbounds = True
                    intDefender = intBack
                    DisplayPopup = "Blocked"
                    ShowPopup("Block")
                End If
            End If

            ' The assist goes to PotentialAssistBy only on a scored basket. Block results keep
            ' their own popup key, while make and miss keys switch to their pass variants.
            If mWorking.PotentialAssistBy > 0 Then
                If mWorking.BasketScored = True Then
                    '' Update assist
                    mInGameStats(mWorking.Possession, mWorking.PotentialAssistBy).Assists += 1
                End If
                If DisplayPopup = "FBMiss" Then
                    DisplayPopup = "FBMisswPass"
                ElseIf DisplayPopup = "FBMake" Then
                    DisplayPopup = "FBMakewPass"
                End If
            End If

            ''Checking for Player Achievements here with showing of results after updating entire play
            If mWorking.BasketScored Then
                ' Each points milestone checks two adjacent totals, so a two-point basket from one
                ' below still triggers; for example, 9 to 11 shows the 10-point check. Triple
                ' doubles are checked only at 10 or 11 points.
                If mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 10 Or mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 11 Then '' Checks for and displays triple double 
                    If mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points >= 10 And mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Assists >= 10 And (mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).DRebs + mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).ORebs) >= 10 Then
                        SpecialPopup(mWorking.Possession, mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerID, "tripledouble")
                    End If
                ElseIf mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 20 Or mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 21 Then '' Checks for and displays 20 points 
                    SpecialPopup(mWorking.Possession, mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerID, "20pointcheck")
                ElseIf mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 30 Or mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 31 Then '' Checks for and displays 30 points 
                    SpecialPopup(mWorking.Possession, mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerID, "30points")
                ElseIf mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 40 Or mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 41 Then '' Checks for and displays 40 points 
                    SpecialPopup(mWorking.Possession, mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerID, "40points")
                ElseIf mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 50 Or mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 51 Then '' Checks for and displays 50 points 
                    SpecialPopup(mWorking.Possession, mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerID, "50points")
                ElseIf mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 60 Or mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 61 Then '' Checks for and displays 60 points 
                    SpecialPopup(mWorking.Possession, mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerID, "60points")
                ElseIf mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 70 Or mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 71 Then '' Checks for and displays 70 points 
                    SpecialPopup(mWorking.Possession, mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerID, "70points")
                ElseIf mWorking.PotentialAssistBy > 0 Then
                    If mInGameStats(mWorking.Possession, mWorking.PotentialAssistBy).Assists = 10 Then '' Checks for and displays triple double for the assist
                        If mInGameStats(mWorking.Possession, mWorking.PotentialAssistBy).Points >= 10 And mInGameStats(mWorking.Possession, mWorking.PotentialAssistBy).Assists >= 10 And (mInGameStats(mWorking.Possession, mWorking.PotentialAssistBy).DRebs + mInGameStats(mWorking.Possession, mWorking.PotentialAssistBy).ORebs) >= 10 Then
                            SpecialPopup(mWorking.Possession, mInGame(mWorking.Possession, mWorking.PotentialAssistBy).PlayerID, "tripledouble")
                        End If
                    ElseIf mInGameStats(mWorking.Possession, mWorking.PotentialAssistBy).Assists = 15 Then '' Checks for and displays 15 assists 
                        SpecialPopup(mWorking.Possession, mInGame(mWorking.Possession, mWorking.PotentialAssistBy).PlayerID, "15assists")
                    ElseIf mInGameStats(mWorking.Possession, mWorking.PotentialAssistBy).Assists = 20 Then '' Checks for and displays 20 assists 
                        SpecialPopup(mWorking.Possession, mInGame(mWorking.Possession, mWorking.PotentialAssistBy).PlayerID, "20assists")
                    End If
                End If
            End If

            ' The popup key may carry the pass suffix added above.
            DisplayPBP(DisplayPopup)

            ' This is the same plus-minus update as in Heave, using 2 points instead of 3, and it
            ' runs only when a basket counted.
            If iScore > 0 Then
                For intCounter = 1 To 5
                    mInGameStats(mWorking.Possession, intCounter).OnFloor += iScore
                    mInGameStats(mWorking.Defenders, intCounter).OnFloor -= iScore
                Next
                For intCounter = 1 To 12
                    blnSkip = False
                    For intCounter2 = 1 To 5
                        If mPlayers(mWorking.Possession, intCounter).PlayerID = mInGame(mWorking.Possession, intCounter2).PlayerID Then
                            blnSkip = True
                        End If
                    Next intCounter2
                    If blnSkip = False Then
                        mStats(mWorking.Possession, intCounter).OffFloor += iScore
                    End If
                    blnSkip = False
                    For intCounter2 = 1 To 5
                        If mPlayers(mWorking.Defenders, intCounter).PlayerID = mInGame(mWorking.Defenders, intCounter2).PlayerID Then
                            blnSkip = True
                        End If
                    Next intCounter2
                    If blnSkip = False Then
                        mStats(mWorking.Defenders, intCounter).OffFloor -= iScore
                    End If
                Next
            End If
        End If

        '' Set up results
        If mWorking.BasketScored = False And mWorking.FoulOnPlay = False Then
            ' A miss with no foul goes to the rebound step. A blocked shot takes this path too,
            ' since it sets neither flag.
            mPossession.PlayFlag = "ReboundBall"
            If FastForward = False Then
                sMoveType = "ShotMiss"
                MoveLoop()
            End If
        Else
            ' After a drawn foul, the fouled carrier becomes ShootingPlayer. A made and-one earns
            ' one free throw and a miss earns two, both through the ShootFreeThrow step.
            If mWorking.FoulOnPlay = True Then
                ShootingPlayer = mWorking.PlayerWithBall
                ShootingTeam = mWorking.Possession
                CheckForSubs()
                If mWorking.BasketScored Then
                    mPossession.IsShootingFoul = True
                    mPossession.FoulShotsLeft = 1
                    mPossession.PlayFlag = "ShootFreeThrow"
                    If FastForward = False Then
                        sMoveType = "ShotMake2"
                        MoveLoop()
                    End If
                Else
                    mPossession.IsShootingFoul = True
                    mPossession.FoulShotsLeft = 2
                    mPossession.PlayFlag = "ShootFreeThrow"
                    If FastForward = False Then
                        sMoveType = "ShotMiss"
                        MoveLoop()
                    End If

                End If
            Else
                ' A clean make records the result and starts the other side's possession, in the
                ' same order as Heave uses.
                mPossession.PlayResult = "2 Points"
                NewPossession()
                mPossession.PlayFlag = "ContinuePossession"
                If FastForward = False Then
                    sMoveType = "ShotMake"
                    MoveLoop()
                End If
            End If
        End If

    End Sub

End Class
