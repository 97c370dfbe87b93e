' Resolves free-throw attempts and the rebound after a miss, working on the shared game state in
' mWorking and mPossession and on the stat arrays. Control passes on through mPossession.PlayFlag.
' ShootFreeThrow takes one attempt per call and lowers mPossession.FoulShotsLeft. When no shots
' remain, it either sets PlayFlag to "ReboundBallFT" after a miss or starts a new possession after
' a make. ReboundBallFT picks the rebounding team and then the player by weighted draws on rebound
' ratings, moves the ball to that player's court spot, credits the rebound and sets the next flag.
' Both routines run MoveLoop only when FastForward is off, but they update stats and play-by-play
' text either way.
Imports System.Data.SQLite
Imports Steamworks
Imports ElectricUI

Partial Public Class gamescreen
    Inherits BasePageHandler
    Implements ICustomPageBackground


    ''' <summary>
    ''' Picks who secures the ball after a missed free throw. Each of the ten players gets a weight.
    ''' One random draw against the home weight total picks the team, and a second draw inside that
    ''' team's weights picks the player. The shooting side uses half its OReb ratings, with slots 1
    ''' and 2, the shooter's slot, and slot 3 too when the shooter is in slots 1 to 3, all left at
    ''' zero. The other side uses full DReb ratings for slots 2 to 5.
    ''' </summary>
    Private Sub ReboundBallFT()
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer

        ' Index 0 is unused. Slots 1 to 5 hold each home player's weight for this draw, and
        ' aOffReb each away player's weight, whether that side is attacking or defending.
        Dim hOffReb(5) As Integer
        Dim aOffReb(5) As Integer

        Dim hTotalOff As Integer
        Dim aTotalOff As Integer

        ' Clearing keeps unassigned slots at zero. If PlayerWithBall is outside 1 to 5, none of
        ' the shooting-side branches below assign anything, so that side has no weight at all.
        For k = 1 To 5
            hOffReb(k) = 0
            aOffReb(k) = 0
        Next k

        hTotalOff = 0
        aTotalOff = 0

        Dim sReboundTotal As Integer
        Dim sHA As String
        Dim sOD As String

        sReboundTotal = 0
        i = 0

        ' Reset so a scored flag from the free throw does not carry into the rebound play.
        mWorking.BasketScored = False

        sHA = ""
        sOD = ""

        ' Possession 0 means the home side took the free throw, so home weights come from OReb and
        ' away weights from DReb.
        If mWorking.Possession = 0 Then
            If mWorking.PlayerWithBall <= 3 Then
                'only give weaker rebounds a chance
                hOffReb(1) = 0
                hOffReb(2) = 0
                hOffReb(3) = 0
                ' Int floors the halved rating, e.g. an OReb of 61 gives Int(30.5) = 30.
                hOffReb(4) = Int(mInGame(mWorking.Possession, 4).Rating_OReb / 2)
                hOffReb(5) = Int(mInGame(mWorking.Possession, 5).Rating_OReb / 2)
            ElseIf mWorking.PlayerWithBall = 4 Then
                'only give weaker rebounds a chance
                hOffReb(1) = 0
                hOffReb(2) = 0
                hOffReb(3) = Int(mInGame(mWorking.Possession, 3).Rating_OReb / 2)
                hOffReb(4) = 0
                hOffReb(5) = Int(mInGame(mWorking.Possession, 5).Rating_OReb / 2)
            ElseIf mWorking.PlayerWithBall = 5 Then
                'only give weaker rebounds a chance
                hOffReb(1) = 0
                hOffReb(2) = 0
                hOffReb(3) = Int(mInGame(mWorking.Possession, 3).Rating_OReb / 2)
                hOffReb(4) = Int(mInGame(mWorking.Possession, 4).Rating_OReb / 2)
                hOffReb(5) = 0
            End If

            ' The defending side's slot 1 gets no chance, while slots 2 to 5 use their full DReb
            ' rating.
            aOffReb(1) = 0
            aOffReb(2) = Int(mInGame(mWorking.Defenders, 2).Rating_DReb)
            aOffReb(3) = Int(mInGame(mWorking.Defenders, 3).Rating_DReb)
            aOffReb(4) = Int(mInGame(mWorking.Defenders, 4).Rating_DReb)
            aOffReb(5) = Int(mInGame(mWorking.Defenders, 5).Rating_DReb)
        Else
            ' Mirror of the home branch, with the away side shooting and the home side defending.
            If mWorking.PlayerWithBall <= 3 Then
                'only give weaker rebounds a chance
                aOffReb(1) = 0
                aOffReb(2) = 0
                aOffReb(3) = 0
                aOffReb(4) = Int(mInGame(mWorking.Possession, 4).Rating_OReb / 2)
                aOffReb(5) = Int(mInGame(mWorking.Possession, 5).Rating_OReb / 2)
            ElseIf mWorking.PlayerWithBall = 4 Then
                'only give weaker rebounds a chance
                aOffReb(1) = 0
                aOffReb(2) = 0
                aOffReb(3) = Int(mInGame(mWorking.Possession, 3).Rating_OReb / 2)
                aOffReb(4) = 0
                aOffReb(5) = Int(mInGame(mWorking.Possession, 5).Rating_OReb / 2)
            ElseIf mWorking.PlayerWithBall = 5 Then
                'only give weaker rebounds a chance
                aOffReb(1) = 0
                aOffReb(2) = 0
                aOffReb(3) = Int(mInGame(mWorking.Possession, 3).Rating_OReb / 2)
                aOffReb(4) = Int(mInGame(mWorking.Possession, 4).Rating_OReb / 2)
                aOffReb(5) = 0
            End If

            hOffReb(1) = 0
            hOffReb(2) = Int(mInGame(mWorking.Defenders, 2).Rating_DReb)
            hOffReb(3) = Int(mInGame(mWorking.Defenders, 3).Rating_DReb)
            hOffReb(4) = Int(mInGame(mWorking.Defenders, 4).Rating_DReb)
            hOffReb(5) = Int(mInGame(mWorking.Defenders, 5).Rating_DReb)
        End If

        ' The team totals become the bounds of both draws below.
        For k = 1 To 5
            hTotalOff = hTotalOff + hOffReb(k)
            aTotalOff = aTotalOff + aOffReb(k)
        Next k

        sReboundTotal = hTotalOff + aTotalOff

        ' Team draw. Example: home weights totalling 60 and away weights totalling 240 give
        ' sReboundTotal 300. A draw from 1 to 60 goes to the home side and anything higher to the
        ' away side.
        i = RandomRange(1, sReboundTotal)

        ' The rebound is Offensive when the winning side is the one in mWorking.Possession, and
        ' Defensive otherwise.
        If i <= hTotalOff Then
            sHA = "Home"

            If mWorking.Possession = 0 Then
                sOD = "Offensive"
            Else
                sOD = "Defensive"
            End If

        ElseIf i > hTotalOff Then
            sHA = "Away"

            If mWorking.Possession = 1 Then
                sOD = "Offensive"
            Else
                sOD = "Defensive"
            End If

        End If

        ' Player draw over cumulative ranges. Example: home weights 0, 50, 60, 70, 80 give bounds
        ' 50, 110, 180, 260, so j = 115 lands in slot 3's range of 111 to 180. A zero-weight slot
        ' has an empty range and cannot be chosen, and anything past slot 4's bound falls to slot
        ' 5.
        If sHA = "Home" Then
            'allocate player with the ball
            j = RandomRange(1, hTotalOff)

            If j <= hOffReb(1) Then
                mWorking.PlayerWithBall = 1
            ElseIf j > hOffReb(1) And j <= hOffReb(1) + hOffReb(2) Then
                mWorking.PlayerWithBall = 2
            ElseIf j > hOffReb(1) + hOffReb(2) And j <= hOffReb(1) + hOffReb(2) + hOffReb(3) Then
                mWorking.PlayerWithBall = 3
            ElseIf j > hOffReb(1) + hOffReb(2) + hOffReb(3) And j <= hOffReb(1) + hOffReb(2) + hOffReb(3) + hOffReb(4) Then
                mWorking.PlayerWithBall = 4
            Else
                mWorking.PlayerWithBall = 5
            End If

        ElseIf sHA = "Away" Then
            'determine player with the ball
            j = RandomRange(1, aTotalOff)

            If j <= aOffReb(1) Then
                mWorking.PlayerWithBall = 1
            ElseIf j > aOffReb(1) And j <= aOffReb(1) + aOffReb(2) Then
                mWorking.PlayerWithBall = 2
            ElseIf j > aOffReb(1) + aOffReb(2) And j <= aOffReb(1) + aOffReb(2) + aOffReb(3) Then
                mWorking.PlayerWithBall = 3
            ElseIf j > aOffReb(1) + aOffReb(2) + aOffReb(3) And j <= aOffReb(1) + aOffReb(2) + aOffReb(3) + aOffReb(4) Then
                mWorking.PlayerWithBall = 4
            Else
                mWorking.PlayerWithBall = 5
            End If

        End If

        'move the ball to the player in this position
        For i = 1 To 16
            ' Scans all 16 court spots, using OffenseLocation for an offensive rebounder and
            ' either defense map for a defensive one. The loop does not stop at a match, so the
            ' highest matching spot wins. BallPosition keeps its old value if nothing matches.
            If sOD = "Offensive" Then
                If mWorking.OffenseLocation(i) = mWorking.PlayerWithBall Then
                    mWorking.BallPosition = i
                End If
            ElseIf mWorking.DefenseLocation(i) = mWorking.PlayerWithBall Or mWorking.DefenseLocation2(i) = mWorking.PlayerWithBall Then
                mWorking.BallPosition = i
            End If
        Next i


        ' The rebound is credited unless the preceding play was a block or carried a foul, except
        ' that an "FT Miss" on a fouled play still counts. This test reads FoulOnPlay, so it must
        ' stay above the line that clears it.
        If (mPossession.PlayResult <> "Block" And mPossession.PlayResult <> "Block2" And Not mWorking.FoulOnPlay) Or (mPossession.PlayResult = "FT Miss" And mWorking.FoulOnPlay) Then
            If sHA = "Home" And sOD = "Defensive" Then
                mInGameStats(0, mWorking.PlayerWithBall).DRebs = mInGameStats(0, mWorking.PlayerWithBall).DRebs + 1
            ElseIf sHA = "Home" And sOD = "Offensive" Then
                mInGameStats(0, mWorking.PlayerWithBall).ORebs = mInGameStats(0, mWorking.PlayerWithBall).ORebs + 1
            ElseIf sHA = "Away" And sOD = "Defensive" Then
                mInGameStats(1, mWorking.PlayerWithBall).DRebs = mInGameStats(1, mWorking.PlayerWithBall).DRebs + 1
            ElseIf sHA = "Away" And sOD = "Offensive" Then
                mInGameStats(1, mWorking.PlayerWithBall).ORebs = mInGameStats(1, mWorking.PlayerWithBall).ORebs + 1
            End If

            ' Milestones use equality, so each popup fires only on the rebound that brings the
            ' total to exactly that value. At 10 the triple-double popup needs points and assists
            ' already at 10 or more; the rebound part of that test is always true there.
            If sHA = "Home" Then
                If mInGameStats(0, mWorking.PlayerWithBall).DRebs + mInGameStats(0, mWorking.PlayerWithBall).ORebs = 10 Then
                    If mInGameStats(0, mWorking.PlayerWithBall).Points >= 10 And mInGameStats(0, mWorking.PlayerWithBall).Assists >= 10 And mInGameStats(0, mWorking.PlayerWithBall).DRebs + mInGameStats(0, mWorking.PlayerWithBall).ORebs >= 10 Then
                        SpecialPopup(0, mInGame(0, mWorking.PlayerWithBall).PlayerID, "tripledouble")
                    End If
                ElseIf mInGameStats(0, mWorking.PlayerWithBall).DRebs + mInGameStats(0, mWorking.PlayerWithBall).ORebs = 15 Then
                    SpecialPopup(0, mInGame(0, mWorking.PlayerWithBall).PlayerID, "15rebounds")
                ElseIf mInGameStats(0, mWorking.PlayerWithBall).DRebs + mInGameStats(0, mWorking.PlayerWithBall).ORebs = 20 Then
                    SpecialPopup(0, mInGame(0, mWorking.PlayerWithBall).PlayerID, "20rebounds")
                ElseIf mInGameStats(0, mWorking.PlayerWithBall).DRebs + mInGameStats(0, mWorking.PlayerWithBall).ORebs = 25 Then
                    SpecialPopup(0, mInGame(0, mWorking.PlayerWithBall).PlayerID, "25rebounds")
                End If
            Else
                If mInGameStats(1, mWorking.PlayerWithBall).DRebs + mInGameStats(1, mWorking.PlayerWithBall).ORebs = 10 Then
                    If mInGameStats(1, mWorking.PlayerWithBall).Points >= 10 And mInGameStats(1, mWorking.PlayerWithBall).Assists >= 10 And mInGameStats(1, mWorking.PlayerWithBall).DRebs + mInGameStats(1, mWorking.PlayerWithBall).ORebs >= 10 Then
                        SpecialPopup(1, mInGame(1, mWorking.PlayerWithBall).PlayerID, "tripledouble")
                    End If
                ElseIf mInGameStats(1, mWorking.PlayerWithBall).DRebs + mInGameStats(1, mWorking.PlayerWithBall).ORebs = 15 Then
                    SpecialPopup(1, mInGame(1, mWorking.PlayerWithBall).PlayerID, "15rebounds")
                ElseIf mInGameStats(1, mWorking.PlayerWithBall).DRebs + mInGameStats(1, mWorking.PlayerWithBall).ORebs = 20 Then
                    SpecialPopup(1, mInGame(1, mWorking.PlayerWithBall).PlayerID, "20rebounds")
                ElseIf mInGameStats(1, mWorking.PlayerWithBall).DRebs + mInGameStats(1, mWorking.PlayerWithBall).ORebs = 25 Then
                    SpecialPopup(1, mInGame(1, mWorking.PlayerWithBall).PlayerID, "25rebounds")
                End If
            End If

        End If

        'time comes off the clock
        TakeTimeOff(GetTimeOffClock(2, 3))

        ' True is passed after a defensive rebound and False after an offensive one; what the flag
        ' changes lies inside ResetShotClock.
        If sOD = "Defensive" Then
            ResetShotClock(True)
        Else
            ResetShotClock(False)
        End If

        ' Cleared only after the stats test above has read it, so the next play starts with no
        ' pending foul.
        mWorking.FoulOnPlay = False

        ' Defensive rebound: NewPossession runs first, and the touch is then credited under
        ' mWorking.Possession as NewPossession leaves it.
        If sOD = "Defensive" Then
            NewPossession()

            mPossession.PlayFlag = "ContinuePossession"

            DisplayPBP("DefRebound")

            mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches + 1

            If Not FastForward Then
                sMoveType = "DefReb"
                MoveLoop()
            End If

        Else

            ' Offensive rebound: any spot below 10 marks the trip as a new possession.
            If mWorking.BallPosition < 10 Then
                mWorking.IsNewPossession = True
            End If

            ' Spots 12, 13, 15 and 16 allow a putback. A draw of 10 or more sets a shot to be
            ' carried out, and lower draws keep the possession going. Every other spot simply
            ' continues the possession.
            If mWorking.BallPosition = 12 Or mWorking.BallPosition = 13 Or mWorking.BallPosition >= 15 Then
                If RandomRange(1, 100) >= 10 Then
                    'shoot the ball
                    mPossession.PlayerDecision = "Shot"
                    mPossession.PlayFlag = "CarryOutAction"
                Else
                    'continue possession
                    mPossession.PlayFlag = "ContinuePossession"
                End If
            Else
                'continue possession
                mPossession.PlayFlag = "ContinuePossession"
            End If

            'player shoots the ball again after passing ball back out
            mPossession.SecondChance = True

            mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches + 1

            DisplayPBP("OffRebound")

            If Not FastForward Then
                sMoveType = "HC"
                MoveLoop()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Takes one free-throw attempt per call while FoulShotsLeft is positive. It updates score,
    ''' stats, play-by-play, plus-minus and animation. When the count reaches zero, it hands off to
    ''' ReboundBallFT through PlayFlag after a miss, or to a new possession after a make. Called
    ''' with no shots left, it only performs that hand-off.
    ''' </summary>
    Private Sub ShootFreeThrow()
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim m As Integer
        Dim l As Integer

        Dim sStartScoreHome As Integer
        Dim sPointsScored As Integer

        l = 0

        If mPossession.FoulShotsLeft > 0 Then

            DisplayFT()

            sStartScoreHome = 0
            sPointsScored = 0

            ' The ball sits at spot 14 for the attempt.
            mWorking.BallPosition = 14

            ' The roll is k plus a fatigue penalty, and the shot is made when the sum does not
            ' exceed Rating_FT.
            k = RandomRange(1, 93)

            'get ft mod
            m = Int(100 - mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_CurrentEnergy)
            ' m is an Integer, so m / 10 is stored with VB's round-half-to-even. Energy 75 gives
            ' 25, then 2.5, stored as 2; energy 63 gives 37, then 3.7, stored as 4. With k = 70
            ' and energy 63, i = 74, which is a make against a Rating_FT of 75 and a miss against
            ' 73.
            m = m / 10

            i = k + m

            ' Every call counts as an attempt, made or missed.
            mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FTA = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FTA + 1

            If i <= mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_FT Then
                mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FTM = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FTM + 1

                mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points + 1

                If mWorking.Possession = 0 Then
                    mWorking.ScoreHome = mWorking.ScoreHome + 1
                ElseIf mWorking.Possession = 1 Then
                    mWorking.ScoreAway = mWorking.ScoreAway + 1
                End If

                ' The team-level extra stats receive the single point.
                UpdateExtraTeamStats(1)

                ' sPointsScored never exceeds 1 in one call. It drives the plus-minus updates and
                ' the choice of animation below.
                sPointsScored = sPointsScored + 1

                mWorking.BasketScored = True

                mPossession.PlayResult = "1 Point"

                ShowPopup("FT")

                ' Points milestones also use equality and fire only on the point that reaches the
                ' value. At 10 the triple-double popup needs assists and total rebounds at 10 or
                ' more as well.
                If mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 10 Then
                    If mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points >= 10 And mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Assists >= 10 And mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).DRebs + mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).ORebs >= 10 Then
                        SpecialPopup(mWorking.Possession, mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerID, "tripledouble")
                    End If
                ElseIf mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 20 Then
                    SpecialPopup(mWorking.Possession, mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerID, "20pointcheck")
                ElseIf mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 30 Then
                    SpecialPopup(mWorking.Possession, mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerID, "30points")
                ElseIf mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 40 Then
                    SpecialPopup(mWorking.Possession, mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerID, "40points")
                ElseIf mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 50 Then
                    SpecialPopup(mWorking.Possession, mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerID, "50points")
                ElseIf mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 60 Then
                    SpecialPopup(mWorking.Possession, mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerID, "60points")
                ElseIf mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 70 Then
                    SpecialPopup(mWorking.Possession, mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerID, "70points")
                End If

            Else

                mPossession.PlayResult = "FT Miss"
                mWorking.BasketScored = False

                ShowPopup("FT")
            End If

            ' A FoulShotsLeft of 11 is handled as a special count: a miss ends the trip at 0,
            ' while a make leaves exactly one more attempt. Any other count drops by one per
            ' attempt, e.g. 2, then 1, then 0.
            If mPossession.FoulShotsLeft = 11 Then
                If mPossession.PlayResult = "FT Miss" Then
                    mPossession.FoulShotsLeft = 0
                Else
                    mPossession.FoulShotsLeft = 1
                End If
            Else
                mPossession.FoulShotsLeft = mPossession.FoulShotsLeft - 1
            End If

            If Not FastForward Then
                g_webUI.executeJavaScript("vbPulseBall()")
            End If

            MessagePumpSet(100)

            ' j selects one of three phrasings. Values 1 and 2 pick the first two, and anything
            ' else picks the third.
            j = RandomRange(1, 3)

            If mPossession.PlayResult = "1 Point" Then
                If j = 1 Then
                    sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " hits the free throw"
                ElseIf j = 2 Then
                    sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " drops one in from the line"
                Else
                    sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " sinks one from the charity stripe"
                End If

                g_webUI.html("#pbptxt", sGamePBP & "", False)

                g_webUI.html("#labpbp", "<div class='ui big label' style='background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'><img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " makes the free throw </div>", False)

                ' The game log lists the away score before the home score. Made free throws are
                ' shown in bold and misses are not.
                DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">", "<b>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " makes free throw</b>", "<b>" & mWorking.ScoreAway & " - " & mWorking.ScoreHome & "</b>")
            Else
                If j = 1 Then
                    sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " misses the free throw"
                ElseIf j = 2 Then
                    sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " throws up a brick from the line"
                Else
                    sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " bounces the free throw off the rim"
                End If

                g_webUI.html("#pbptxt", sGamePBP & "", False)

                g_webUI.html("#labpbp", "<div class='ui big label' style='background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'><img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " misses the free throw </div>", False)

                DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">", mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " misses free throw", mWorking.ScoreAway & " - " & mWorking.ScoreHome)
            End If

            ' Plus-minus: each of the scoring side's five on-floor players gains the point and
            ' each defender on the floor loses it.
            If sPointsScored > 0 Then
                For j = 1 To 5
                    mInGameStats(mWorking.Possession, j).OnFloor = mInGameStats(mWorking.Possession, j).OnFloor + sPointsScored
                    mInGameStats(mWorking.Defenders, j).OnFloor = mInGameStats(mWorking.Defenders, j).OnFloor - sPointsScored
                Next j

                ' Bench tally: a roster slot 1 to 12 whose PlayerID matches none of the five
                ' in-game players has OffFloor adjusted in mStats. It rises for the scoring side
                ' and falls for the other side. sPlayerMatch is reset before the defender scan so
                ' the scoring side's result does not carry over.
                For j = 1 To 12
                    Dim sPlayerMatch As Boolean

                    sPlayerMatch = False

                    For k = 1 To 5
                        If mPlayers(mWorking.Possession, j).PlayerID = mInGame(mWorking.Possession, k).PlayerID Then
                            sPlayerMatch = True
                        End If
                    Next k

                    If sPlayerMatch = False Then
                        mStats(mWorking.Possession, j).OffFloor = mStats(mWorking.Possession, j).OffFloor + sPointsScored
                    End If

                    sPlayerMatch = False

                    For k = 1 To 5
                        If mPlayers(mWorking.Defenders, j).PlayerID = mInGame(mWorking.Defenders, k).PlayerID Then
                            sPlayerMatch = True
                        End If
                    Next k

                    If sPlayerMatch = False Then
                        mStats(mWorking.Defenders, j).OffFloor = mStats(mWorking.Defenders, j).OffFloor - sPointsScored
                    End If
                Next j
            End If

            ' BasketScored reflects only this last attempt. On a two-shot trip, a miss followed by
            ' a make starts a new possession, while a make followed by a miss sends play to
            ' ReboundBallFT.
            If mPossession.FoulShotsLeft = 0 Then
                ShootingPlayer = 0
                ShootingTeam = 0

                ' A missed final shot leaves the ball live and sets PlayFlag so the rebound
                ' routine handles the next step.
                If Not mWorking.BasketScored Then
                    mWorking.IsInbounds = True
                    mWorking.IsDeadball = False

                    mPossession.PlayFlag = "ReboundBallFT"
                Else

                    ' After a made final shot, substitutions are checked before NewPossession
                    ' switches the trip over.
                    CheckForSubs()

                    mWorking.IsInbounds = False

                    NewPossession()

                    mPossession.PlayFlag = "ContinuePossession"
                End If
            End If

            ' ShotMake plays on the last attempt of the trip and ShotMake2 when attempts remain.
            ' Animation and sound are both skipped under FastForward.
            If sPointsScored > 0 Then
                If Not FastForward Then
                    If mPossession.FoulShotsLeft = 0 Then
                        sMoveType = "ShotMake"
                    Else
                        sMoveType = "ShotMake2"
                    End If

                    MoveLoop()

                    PlayGameSound("make")

                End If
            Else
                If Not FastForward Then
                    sMoveType = "ShotMiss"
                    MoveLoop()

                    PlayGameSound("miss")
                End If
            End If

            ' The scoreboard refreshes after every attempt, whether or not the trip has ended.
            UpdateScoreboard()
        Else
            ' Same hand-off as at the end of a trip, driven by whatever value BasketScored was
            ' left at.
            ShootingPlayer = 0
            ShootingTeam = 0

            If Not mWorking.BasketScored Then
                mWorking.IsInbounds = True
                mWorking.IsDeadball = False

                mPossession.PlayFlag = "ReboundBallFT"
            Else

                CheckForSubs()

                mWorking.IsInbounds = False

                NewPossession()

                mPossession.PlayFlag = "ContinuePossession"
            End If
        End If


    End Sub

End Class
