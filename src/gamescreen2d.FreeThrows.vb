' Free throws and the rebounds after them are resolved here, one step per call, using state shared
' across the game screen: mWorking (ball, score, locations), mPossession (shots left, play result,
' next PlayFlag), the in-game ratings in mInGame and the stat tables. ShootFreeThrow takes one
' attempt each time it runs and lowers FoulShotsLeft. When the count hits zero after a miss, it
' sets the inbound flags and the "ReboundBallFT" play flag. ReboundBallFT then picks the
' rebounding side and player with weighted rolls. It records the rebound, runs the clocks and sets
' the next PlayFlag. PlayerWithBall must still name the shooter when the rebound starts.
Imports ElectricUI

Partial Public Class gamescreen2d
    Inherits BasePageHandler
    Implements ICustomPageBackground

    ''' <summary>
    ''' Expects PlayerWithBall to still hold the free-throw shooter, because that slot decides which
    ''' offensive teammates may compete for the board. The same field is then overwritten with the
    ''' rebounder's slot.
    ''' </summary>
    Private Sub ReboundBallFT()
        Dim i As Integer
        Dim k As Integer
        ' Declared with upper bound 5, so indices 0 to 5 exist. Only 1 to 5 are used, one per
        ' on-court slot, and index 0 stays untouched.
        Dim iHome(5) As Integer
        Dim iAway(5) As Integer
        Dim iHomeTotal As Integer
        Dim iAwayTotal As Integer
        Dim iTotal As Integer
        Dim iRoll As Integer
        Dim sSide As String
        Dim sType As String

        ' Taken from the ball's current top coordinate before BallPosition is moved to the
        ' rebounder further down.
        iOrigTopCoord = LocationBall_T + 30

        iHomeTotal = 0
        iAwayTotal = 0

        For i = 1 To 5
            iHome(i) = 0
            iAway(i) = 0
        Next

        iTotal = 0
        iRoll = 0
        ' Cleared up front so nothing reading the flag during this rebound treats the missed trip
        ' as a scoring play.
        mWorking.BasketScored = False
        sSide = ""
        sType = ""

        ' Possession 0 is the home side, and any other value is handled as away. On offence, only
        ' the two slots among 3 to 5 other than the shooter get a weight. Slots 1 and 2 and the
        ' shooter weigh zero, and if PlayerWithBall is outside 1 to 5 every offensive weight stays
        ' zero.
        If mWorking.Possession = 0 Then
            'HOME BALL
            If mWorking.PlayerWithBall <= 3 Then
                'PLAYER WITH BALL
                iHome(1) = 0
                iHome(2) = 0
                iHome(3) = 0
                ' Offensive weight is half the OReb rating, with Int truncating the result: a
                ' rating of 41 gives 20, and 60 gives 30.
                iHome(4) = Int(mInGame(mWorking.Possession, 4).Rating_OReb / 2)
                iHome(5) = Int(mInGame(mWorking.Possession, 5).Rating_OReb / 2)
            ElseIf mWorking.PlayerWithBall = 4 Then
                iHome(1) = 0
                iHome(2) = 0
                iHome(3) = Int(mInGame(mWorking.Possession, 3).Rating_OReb / 2)
                iHome(4) = 0
                iHome(5) = Int(mInGame(mWorking.Possession, 5).Rating_OReb / 2)
            ElseIf mWorking.PlayerWithBall = 5 Then
                iHome(1) = 0
                iHome(2) = 0
                iHome(3) = Int(mInGame(mWorking.Possession, 3).Rating_OReb / 2)
                iHome(4) = Int(mInGame(mWorking.Possession, 4).Rating_OReb / 2)
                iHome(5) = 0
            End If

            'AWAY DEFENSE
            iAway(1) = 0
            ' Defenders in slots 2 to 5 compete at their full DReb rating, while slot 1 never
            ' does. The team index comes from mWorking.Defenders rather than the opposite of
            ' Possession.
            iAway(2) = Int(mInGame(mWorking.Defenders, 2).Rating_DReb)
            iAway(3) = Int(mInGame(mWorking.Defenders, 3).Rating_DReb)
            iAway(4) = Int(mInGame(mWorking.Defenders, 4).Rating_DReb)
            iAway(5) = Int(mInGame(mWorking.Defenders, 5).Rating_DReb)
        Else
            'AWAY BALL
            If mWorking.PlayerWithBall <= 3 Then
                'PLAYER WITH BALL
                iAway(1) = 0
                iAway(2) = 0
                iAway(3) = 0
                iAway(4) = Int(mInGame(mWorking.Possession, 4).Rating_OReb / 2)
                iAway(5) = Int(mInGame(mWorking.Possession, 5).Rating_OReb / 2)
            ElseIf mWorking.PlayerWithBall = 4 Then
                iAway(1) = 0
                iAway(2) = 0
                iAway(3) = Int(mInGame(mWorking.Possession, 3).Rating_OReb / 2)
                iAway(4) = 0
                iAway(5) = Int(mInGame(mWorking.Possession, 5).Rating_OReb / 2)
            ElseIf mWorking.PlayerWithBall = 5 Then
                iAway(1) = 0
                iAway(2) = 0
                iAway(3) = Int(mInGame(mWorking.Possession, 3).Rating_OReb / 2)
                iAway(4) = Int(mInGame(mWorking.Possession, 4).Rating_OReb / 2)
                iAway(5) = 0
            End If

            'HOME DEFENSE
            iHome(1) = 0
            iHome(2) = Int(mInGame(mWorking.Defenders, 2).Rating_DReb)
            iHome(3) = Int(mInGame(mWorking.Defenders, 3).Rating_DReb)
            iHome(4) = Int(mInGame(mWorking.Defenders, 4).Rating_DReb)
            iHome(5) = Int(mInGame(mWorking.Defenders, 5).Rating_DReb)

        End If

        'WHICH TEAM WILL GAIN POSSESSION
        For i = 1 To 5
            iHomeTotal = iHomeTotal + iHome(i)
            iAwayTotal = iAwayTotal + iAway(i)
        Next

        iTotal = iHomeTotal + iAwayTotal

        ' One roll over both teams' combined weight, so each side's chance is its share of the
        ' total. Example: home offence weighs 50 and away defence 200, giving a roll of 1 to 250.
        ' Home wins on 1 to 50, which is 20%.
        iRoll = RandomRange(1, iTotal)

        ' The rebound type follows whether the winning side was the one with the ball.
        If iRoll <= iHomeTotal Then
            sSide = "Home"
            If mWorking.Possession = 0 Then
                sType = "Offensive"
            Else
                sType = "Defensive"
            End If

        ElseIf iRoll > iHomeTotal Then
            sSide = "Away"
            If mWorking.Possession = 1 Then
                sType = "Offensive"
            Else
                sType = "Defensive"
            End If
        End If

        'WHICH PLAYER WILL GRAB THE REBOUND?
        If sSide = "Home" Then
            k = RandomRange(1, iHomeTotal)
            If k <= iHome(1) Then
                mWorking.PlayerWithBall = 1
            ElseIf k > iHome(1) And k <= iHome(1) + iHome(2) Then
                mWorking.PlayerWithBall = 2
            ElseIf k > iHome(1) + iHome(2) And k <= iHome(1) + iHome(2) + iHome(3) Then
                mWorking.PlayerWithBall = 3
            ElseIf k > iHome(1) + iHome(2) + iHome(3) And k <= iHome(1) + iHome(2) + iHome(3) + iHome(4) Then
                mWorking.PlayerWithBall = 4
            Else
                mWorking.PlayerWithBall = 5
            End If
        ElseIf sSide = "Away" Then
            k = RandomRange(1, iAwayTotal)
            If k <= iAway(1) Then
                mWorking.PlayerWithBall = 1
            ElseIf k > iAway(1) And k <= iAway(1) + iAway(2) Then
                mWorking.PlayerWithBall = 2
            ElseIf k > iAway(1) + iAway(2) And k <= iAway(1) + iAway(2) + iAway(3) Then
                mWorking.PlayerWithBall = 3
            ElseIf k > iAway(1) + iAway(2) + iAway(3) And k <= iAway(1) + iAway(2) + iAway(3) + iAway(4) Then
                mWorking.PlayerWithBall = 4
            Else
                mWorking.PlayerWithBall = 5
            End If
        End If

        ' Scans all 16 court positions, and the last matching position wins. An offensive
        ' rebounder is found through OffenseLocation, a defensive one through either defensive
        ' location array. With no match, BallPosition keeps its old value.
        For i = 1 To 16
            If sType = "Offensive" Then
                If (mWorking.OffenseLocation(i) = mWorking.PlayerWithBall) Then
                    mWorking.BallPosition = i
                End If
            Else
                If (mWorking.DefenseLocation(i) = mWorking.PlayerWithBall) Or (mWorking.DefenseLocation2(i) = mWorking.PlayerWithBall) Then
                    mWorking.BallPosition = i
                End If
            End If
        Next

        'ADD A POSSESSION STAT AND A REBOUND
        If (mPossession.PlayResult <> "Block" And mPossession.PlayResult <> "Block2" And mWorking.FoulOnPlay = False) Or (mPossession.PlayResult = "FT Miss" And mWorking.FoulOnPlay = True) Then
            If sSide = "Home" And sType = "Defensive" Then
                mInGameStats(0, mWorking.PlayerWithBall).DRebs = mInGameStats(0, mWorking.PlayerWithBall).DRebs + 1
            ElseIf sSide = "Home" And sType = "Offensive" Then
                mInGameStats(0, mWorking.PlayerWithBall).ORebs = mInGameStats(0, mWorking.PlayerWithBall).ORebs + 1
            ElseIf sSide = "Away" And sType = "Defensive" Then
                mInGameStats(1, mWorking.PlayerWithBall).DRebs = mInGameStats(1, mWorking.PlayerWithBall).DRebs + 1
            ElseIf sSide = "Away" And sType = "Offensive" Then
                mInGameStats(1, mWorking.PlayerWithBall).ORebs = mInGameStats(1, mWorking.PlayerWithBall).ORebs + 1
            End If

            ' Milestones compare the new total with exact values, so each fires once as the count
            ' reaches it. At 10, the triple-double popup also needs at least 10 points and 10
            ' assists. The second branch reads team index 1 for any side that is not Home.
            If sSide = "Home" Then
                If (mInGameStats(0, mWorking.PlayerWithBall).DRebs + mInGameStats(0, mWorking.PlayerWithBall).ORebs) = 10 Then
                    If mInGameStats(0, mWorking.PlayerWithBall).Points >= 10 And mInGameStats(0, mWorking.PlayerWithBall).Assists >= 10 And (mInGameStats(0, mWorking.PlayerWithBall).DRebs + mInGameStats(0, mWorking.PlayerWithBall).ORebs) >= 10 Then
                        SpecialPopup(0, mInGame(0, mWorking.PlayerWithBall).PlayerID, "tripledouble")
                    End If
                ElseIf (mInGameStats(0, mWorking.PlayerWithBall).DRebs + mInGameStats(0, mWorking.PlayerWithBall).ORebs) = 15 Then
                    SpecialPopup(0, mInGame(0, mWorking.PlayerWithBall).PlayerID, "15rebounds")
                ElseIf (mInGameStats(0, mWorking.PlayerWithBall).DRebs + mInGameStats(0, mWorking.PlayerWithBall).ORebs) = 20 Then
                    SpecialPopup(0, mInGame(0, mWorking.PlayerWithBall).PlayerID, "20rebounds")
                ElseIf (mInGameStats(0, mWorking.PlayerWithBall).DRebs + mInGameStats(0, mWorking.PlayerWithBall).ORebs) = 25 Then
                    SpecialPopup(0, mInGame(0, mWorking.PlayerWithBall).PlayerID, "25rebounds")
                End If
            ElseIf (mInGameStats(1, mWorking.PlayerWithBall).DRebs + mInGameStats(1, mWorking.PlayerWithBall).ORebs) = 10 Then
                If mInGameStats(1, mWorking.PlayerWithBall).Points >= 10 And mInGameStats(1, mWorking.PlayerWithBall).Assists >= 10 And (mInGameStats(1, mWorking.PlayerWithBall).DRebs + mInGameStats(1, mWorking.PlayerWithBall).ORebs) >= 10 Then
                    SpecialPopup(1, mInGame(1, mWorking.PlayerWithBall).PlayerID, "tripledouble")
                End If
            ElseIf (mInGameStats(1, mWorking.PlayerWithBall).DRebs + mInGameStats(1, mWorking.PlayerWithBall).ORebs) = 15 Then
                SpecialPopup(1, mInGame(1, mWorking.PlayerWithBall).PlayerID, "15rebounds")
            ElseIf (mInGameStats(1, mWorking.PlayerWithBall).DRebs + mInGameStats(1, mWorking.PlayerWithBall).ORebs) = 20 Then
                SpecialPopup(1, mInGame(1, mWorking.PlayerWithBall).PlayerID, "20rebounds")
            ElseIf (mInGameStats(1, mWorking.PlayerWithBall).DRebs + mInGameStats(1, mWorking.PlayerWithBall).ORebs) = 25 Then
                SpecialPopup(1, mInGame(1, mWorking.PlayerWithBall).PlayerID, "25rebounds")
            End If

        End If

        'TAKE OFF THE TIME
        TakeTimeOff(GetTimeOffClock(2, 3))

        'RESET THE SHOT CLOCK
        If sType = "Defensive" Then
            ' The shot-clock reset is called with True after a defensive board and False after an
            ' offensive one.
            ResetShotClock(True)
        Else
            ResetShotClock(False)
        End If

        ' Cleared only after the rebound-stat check above has read it, so the next play starts
        ' with no pending foul.
        mWorking.FoulOnPlay = False

        'IF DEFENSE
        If sType = "Defensive" Then
            'ADD A NEW POSSESSION FOR DEFENSE
            NewPossession()
            mPossession.PlayFlag = "ContinuePossession"
            DisplayPBP("DefRebound")

            ' Counted after NewPossession, so the touch goes under Possession as NewPossession
            ' leaves it, at the rebounder's slot chosen above.
            mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches + 1

            ' In fast-forward the animation is skipped, but possession, play flag and stats are
            ' already set either way.
            If FastForward = False Then
                sMoveType = "DefReb"
                AnimateMovement()
            End If
        Else
            'IF OFFENSIVE REBOUND

            If mWorking.BallPosition < 10 Then
                ' An offensive rebound at a position below 10 flags a new possession, while
                ' positions 10 and up do not.
                mWorking.IsNewPossession = True
            End If

            ' At positions 12, 13 or 15 and up, a roll of 10 or more on 1 to 100 makes the
            ' rebounder shoot straight away. A lower roll, or any other position, lets the
            ' possession continue normally.
            If mWorking.BallPosition = 12 Or mWorking.BallPosition = 13 Or mWorking.BallPosition >= 15 Then
                If RandomRange(1, 100) >= 10 Then
                    mPossession.PlayerDecision = "Shot"
                    mPossession.PlayFlag = "CarryOutAction"
                Else
                    mPossession.PlayFlag = "ContinuePossession"
                End If
            Else
                mPossession.PlayFlag = "ContinuePossession"
            End If

            ' Marks the rest of this trip as a second-chance possession.
            mPossession.SecondChance = True

            mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches + 1

            DisplayPBP("OffRebound")

            If FastForward = False Then
                sMoveType = "HC"
                AnimateMovement()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Takes one attempt per call while FoulShotsLeft is above zero, with Possession and
    ''' PlayerWithBall naming the shooter. With no shots left on entry, it only settles the end of
    ''' the trip, using the BasketScored value left by the previous attempt.
    ''' </summary>
    Private Sub ShootFreeThrow()

        Dim i As Integer
        Dim j As Integer
        Dim iScore As Integer
        Dim iLoop As Integer
        Dim sType As String
        Dim bOnFloor As Boolean

        If mPossession.FoulShotsLeft > 0 Then
            DisplayFT()

            iScore = 0
            mWorking.BallPosition = 14 'WHEN AT THE FREE-THROW LINE

            ' Make test: a roll of 1 to 93 plus a fatigue penalty must not exceed Rating_FT. The
            ' penalty is (100 − energy) / 10, assigned back to an Integer, which rounds to nearest
            ' with ties to even. Energy 75 gives 2.5, which rounds to 2. Energy 65 gives 3.5,
            ' which rounds to 4. With Rating_FT 80 and energy 75, rolls up to 78 score.
            i = RandomRange(1, 93)

            j = Int(100 - mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_CurrentEnergy)
            j = j / 10 'DIVIDE FOR A MODIFIER TO THE SHOT MADE

            i = i + j

            ' The attempt is counted before the outcome, so makes and misses both add to FTA.
            mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FTA = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FTA + 1

            If i <= mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_FT Then
                ' Animation and sound are skipped in fast-forward, but the stats and score below
                ' update in both modes.
                If FastForward = False Then
                    sMoveType = "ShotMake2"
                    AnimateMovement()
                    sType = "make"
                    PlayGameSound(sType)
                End If

                mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FTM = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FTM + 1
                mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points + 1

                ' The point goes to home for Possession 0 and to away for 1. Any other value adds
                ' nothing to either score.
                If mWorking.Possession = 0 Then
                    mWorking.ScoreHome = mWorking.ScoreHome + 1
                ElseIf mWorking.Possession = 1 Then
                    mWorking.ScoreAway = mWorking.ScoreAway + 1
                End If
                UpdateExtraTeamStats(1)

                iScore = 1
                mWorking.BasketScored = True

                mPossession.PlayResult = "1 Point"
                ShowPopup("FT")

                'CHECK FOR SPECIAL POPUPS HERE
                If mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 10 Then
                    If mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points >= 10 And mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Assists >= 10 And (mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).DRebs + mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).ORebs) >= 10 Then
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
                If FastForward = False Then
                    sMoveType = "ShotMiss"
                    AnimateMovement()
                    sType = "miss"
                    PlayGameSound(sType)
                End If

                mPossession.PlayResult = "FT Miss"
                mWorking.BasketScored = False

                ShowPopup("FT")
            End If

            'ADDS OR DEDUCT FT AS NEEDED IN THE CASE OF A SPLIT FT

            If mPossession.FoulShotsLeft = 11 Then 'FT 1 OF 1
                If mPossession.PlayResult = "FT Miss" Then
                    'DEDUCT ALL SHOTS
                    mPossession.FoulShotsLeft = 0
                Else
                    ' LEAVE ONE SHOT LEFT
                    mPossession.FoulShotsLeft = 1
                End If
            Else
                mPossession.FoulShotsLeft = mPossession.FoulShotsLeft - 1
            End If

            ' The variable i is reused here to pick one of three wordings. sGamePBP grows even in
            ' fast-forward, but it is only pushed to #pbptxt and scrolled when not
            ' fast-forwarding.
            i = RandomRange(1, 3)
            If mPossession.PlayResult = "1 Point" Then
                If i = 1 Then
                    sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " hits the free throw"
                ElseIf i = 2 Then
                    sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " drops one in from the line"
                Else
                    sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " sinks one from the charity stripe"
                End If
                If FastForward = False Then
                    g_webUI.html("#pbptxt", sGamePBP & "", False)
                    g_webUI.executeJavaScript("vbUpdateScroll()")
                End If
                ' The labels and game-cast line are written whether or not fast-forward is on. The
                ' team colour is stored as an OLE colour and converted to an HTML colour string.
                ' The score is shown away first, then home.
                g_webUI.html("#labpbp", "<div class='ui label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'><img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " makes the free throw </div>", False)
                g_webUI.html("#screenwidepbp", "<div class='ui fluid label' style='text-align:center; border: 2px solid #FFFFFF; background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'><img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " makes the free throw </div>", False)
                DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">", "<b>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " makes free throw</b>", "<b>" & mWorking.ScoreAway & " - " & mWorking.ScoreHome & "</b>")
            Else
                If i = 1 Then
                    sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " misses the free throw"
                ElseIf i = 2 Then
                    sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " throws up a brick from the line"
                Else
                    sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " bounces the free throw off the rim"
                End If
                If FastForward = False Then
                    g_webUI.html("#pbptxt", sGamePBP & "", False)
                    g_webUI.executeJavaScript("vbUpdateScroll()")
                End If
                g_webUI.html("#labpbp", "<div class='ui label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'><img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " misses the free throw </div>", False)
                g_webUI.html("#screenwidepbp", "<div class='ui fluid label' style='text-align:center; border: 2px solid #FFFFFF; background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'><img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " misses the free throw </div>", False)
                DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">", "" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " misses free throw", "" & mWorking.ScoreAway & " - " & mWorking.ScoreHome)
            End If


            'CHECK FOR +/-
            If iScore > 0 Then
                For i = 1 To 5
                    mInGameStats(mWorking.Possession, i).OnFloor = mInGameStats(mWorking.Possession, i).OnFloor + iScore
                    mInGameStats(mWorking.Defenders, i).OnFloor = mInGameStats(mWorking.Defenders, i).OnFloor - iScore
                Next

                ' For roster slots 1 to 12 of both teams, a player whose PlayerID matches none of
                ' that team's five in-game IDs gets OffFloor changed in mStats. It goes up for the
                ' scoring team and down for the other. bOnFloor is reset before each team's scan.
                For j = 1 To 12
                    'CHECK FOR OFFENSE
                    bOnFloor = False
                    For iLoop = 1 To 5
                        If mPlayers(mWorking.Possession, j).PlayerID = mInGame(mWorking.Possession, iLoop).PlayerID Then
                            bOnFloor = True
                        End If
                    Next

                    If bOnFloor = False Then 'ADD +/-
                        mStats(mWorking.Possession, j).OffFloor = mStats(mWorking.Possession, j).OffFloor + iScore
                    End If

                    'CHECK FOR DEFENSE
                    bOnFloor = False
                    For iLoop = 1 To 5
                        If mPlayers(mWorking.Defenders, j).PlayerID = mInGame(mWorking.Defenders, iLoop).PlayerID Then
                            bOnFloor = True
                        End If
                    Next

                    If bOnFloor = False Then 'ADD +/-
                        mStats(mWorking.Defenders, j).OffFloor = mStats(mWorking.Defenders, j).OffFloor - iScore
                    End If
                Next
            End If

            ' The trip ends only once the count reaches zero, and BasketScored then reflects just
            ' this last attempt. A miss sets up the inbound flags and the "ReboundBallFT" play
            ' flag. A make checks substitutions and starts a new possession.
            If mPossession.FoulShotsLeft = 0 Then
                ShootingPlayer = 0
                ShootingTeam = 0
                If mWorking.BasketScored = False Then
                    'WILL GO TO A REBOUND SEQUENCE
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

            ' The scoreboard is refreshed only in the branch where an attempt was actually taken.
            UpdateScoreboard()
        Else
            ' Reached when no shots remain on entry. It repeats the end-of-trip handling above,
            ' driven by BasketScored from the previous call.
            ShootingPlayer = 0
            ShootingTeam = 0
            If mWorking.BasketScored = False Then
                'WILL GO TO A REBOUND SEQUENCE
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
