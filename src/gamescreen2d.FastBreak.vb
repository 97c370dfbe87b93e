' Runs three steps of a basketball game simulation, and each one reads and changes shared game
' state: mWorking holds court and score state, mPossession holds the play flag, and
' mInGame/mInGameStats are indexed by team side (0 or 1) and on-floor slot (1 to 5). ShootTech
' resolves one technical free throw per call and gives possession to intTechPossession once
' iTechShots reaches zero. FastBreak moves every player into a fixed fast-break layout and sets
' PlayFlag to "FastBreakShot" for the next step. Heave runs time off, resolves a long three-point
' try, updates stats and score, then sets PlayFlag to a rebound or a new possession. Animations
' run only when FastForward is False.
Imports ElectricUI

Partial Public Class gamescreen2d
    Inherits BasePageHandler
    Implements ICustomPageBackground

    Private Sub ShootTech()
        Dim intFTMake2 As Integer

        ' The ball is dead during technical free throws, and both technical flags are cleared
        ' before the shot is taken.
        mWorking.IsDeadball = True
        mWorking.IsInbounds = False
        mWorking.HomeTech = False
        mWorking.VisitorTech = False

        Dim ThrowerID As Object = 1
        Dim highestFTVal As Integer = 0
        Dim intFTMake As Integer
        Dim iRand As Integer
        Dim iMake As Integer = 0

        Dim i As Integer
        ' The shooter is the on-floor player of the possessing team with the highest Rating_FT.
        ' Because the test is strict, a tie keeps the earlier slot. If no rating is above 0,
        ' ThrowerID stays 1.
        For i = 1 To 5
            If mInGame(mWorking.Possession, i).Rating_FT > highestFTVal Then
                ThrowerID = i
                mWorking.PlayerWithBall = ThrowerID
                highestFTVal = mInGame(mWorking.Possession, i).Rating_FT
            End If
        Next
        DisplayTechFT()


        mWorking.BallPosition = 14
        ' The roll of 1 to 100 is raised by a fatigue penalty of (100 - energy) * 5 / 10, and the
        ' shot is made when the total is at most Rating_FT. For energy 80: 20 * 5 = 100, then 100
        ' / 10 = 10, so the roll becomes 11 to 110. The division gives a Double that is rounded
        ' when stored back into the Integer, so energy 99 gives 0.5, which rounds to 0, and energy
        ' 97 gives 1.5, which rounds to 2.
        intFTMake = ModGlobals.RandomRange(1, 100)
        iRand = Int(100 - mInGame(mWorking.Possession, ThrowerID).Rating_CurrentEnergy) * 5
        iRand = iRand / 10
        intFTMake += iRand
        ' The attempt is counted before the outcome is known, so both a make and a miss add to
        ' FTA.
        mInGameStats(mWorking.Possession, ThrowerID).FTA = mInGameStats(mWorking.Possession, ThrowerID).FTA + 1


        ' Picks one of three wordings for the play-by-play line; it has no effect on the result.
        intFTMake2 = ModGlobals.RandomRange(1, 3)
        If intFTMake <= mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_FT Then
            mInGameStats(mWorking.Possession, ThrowerID).FTM = mInGameStats(mWorking.Possession, ThrowerID).FTM + 1
            mInGameStats(mWorking.Possession, ThrowerID).Points = mInGameStats(mWorking.Possession, ThrowerID).Points + 1
            ' Possession 0 scores for the home side and 1 for the away side; any other value
            ' changes neither score.
            If mWorking.Possession = 0 Then
                mWorking.ScoreHome = mWorking.ScoreHome + 1
            ElseIf mWorking.Possession = 1 Then
                mWorking.ScoreAway = mWorking.ScoreAway + 1
            End If
            ' UpdateExtraTeamStats receives the points scored: 1 here and 3 in Heave.
            Call UpdateExtraTeamStats(1)
            iMake = 1
            ShowPopup("FT")
            If intFTMake2 = 1 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " hits the free throw"
            ElseIf intFTMake2 = 2 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " drops one in from the line"
            Else
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " sinks one from the charity stripe"
            End If
            ' The full play-by-play log is redrawn only at normal speed, but the two one-line
            ' labels and DisplayGC below are updated even when fast-forwarding.
            If FastForward = False Then
                g_webUI.html("#pbptxt", sGamePBP, False)
                g_webUI.executeJavaScript("vbUpdateScroll()")
            End If
            ' The label background is the team's PrimeColor, stored as an OLE color and turned
            ' into an HTML color string.
            g_webUI.html("#labpbp", "<div class='ui label' style='background-color:" + ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) + "; color:white'><img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " makes the free throw </div>", False)
            g_webUI.html("#screenwidepbp", "<div class='ui fluid label' style='text-align:center; border: 2px solid #FFFFFF; background-color:" + ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) + "; color:white'><img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " makes the free throw </div>", False)
            ' The score text passed to DisplayGC lists the away score first, then the home score.
            DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">", "<b>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " makes free throw</b>", "<b>" & mWorking.ScoreAway & " - " & mWorking.ScoreHome & "</b>")
        Else

            If intFTMake2 = 1 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " misses the free throw"
            ElseIf intFTMake2 = 2 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " throws up a brick from the line"
            Else
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " bounces the free throw off the rim"
            End If
            If FastForward = False Then
                g_webUI.html("#pbptxt", sGamePBP, False)
                g_webUI.executeJavaScript("vbUpdateScroll()")
            End If
            g_webUI.html("#labpbp", "<div class='ui label' style='background-color:" + ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) + "; color:white'><img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " misses the free throw </div>", False)
            g_webUI.html("#screenwidepbp", "<div class='ui fluid label' style='text-align:center; border: 2px solid #FFFFFF; background-color:" + ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) + "; color:white'><img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " misses the free throw </div>", False)
            DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">", mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " misses free throw", mWorking.ScoreAway & " - " & mWorking.ScoreHome)
        End If

        ' Each call uses up one technical shot, whether it is made or missed.
        iTechShots -= 1

        ' Both cases run the same code, so the animation and sound depend only on whether the shot
        ' was made.
        Select Case mWorking.Possession
            Case 0
                If iMake > 0 Then
                    If FastForward = False Then
                        sMoveType = "ShotMake2"
                        Call AnimateMovement()
                    End If
                    PlayGameSound("make")
                Else
                    If FastForward = False Then
                        sMoveType = "ShotMiss"
                        Call AnimateMovement()
                    End If
                    PlayGameSound("miss")
                End If
            Case Else
                If iMake > 0 Then
                    If FastForward = False Then
                        sMoveType = "ShotMake2"
                        Call AnimateMovement()
                    End If
                    PlayGameSound("make")
                Else
                    If FastForward = False Then
                        sMoveType = "ShotMiss"
                        Call AnimateMovement()
                    End If
                    PlayGameSound("miss")
                End If
        End Select

        ' After the last shot, possession goes to intTechPossession and the other side (0 or 1)
        ' becomes the defense. The ball then restarts at position 1 as a new possession. While
        ' shots remain, the ball stays dead at position 14 for the next call.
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
            mWorking.BallPosition = 1
            mWorking.IsNewPossession = True
            mPossession.PlayFlag = "ContinuePossession"
        End If
        ' The scoreboard is refreshed after every shot, not only the last one.
        UpdateScoreboard()
    End Sub

    Private Sub FastBreak()
        Dim i As Integer
        Dim j As Integer
        Dim offenseOrder(5) As Integer
        Dim defenseOrder(5) As Integer
        Dim isPlaced(5) As Boolean

        ' intBack is the defender left back to guard the ball handler. For DefenseSet up to 5 it
        ' is the first nonzero entry of OffenseLocation across spots 1 to 16. For set 6 it is the
        ' last defender whose DefendedBy matches the ball handler. Sets 7 to 9 use 3 and set 10
        ' uses 1. Any other case leaves it at 0, which the fallback below turns into 1.
        mWorking.PotentialAssistBy = 0
        If mPossession.DefenseSet <= 5 Then
            intBack = 0
            For i = 1 To 16
                If mWorking.OffenseLocation(i) > 0 AndAlso intBack = 0 Then intBack = mWorking.OffenseLocation(i)
            Next
        ElseIf mPossession.DefenseSet = 6 Then
            For i = 1 To 5
                If mInGame(mWorking.Defenders, i).DefendedBy = mWorking.PlayerWithBall Then intBack = i
            Next
        ElseIf mPossession.DefenseSet <= 9 Then
            intBack = 3
        ElseIf mPossession.DefenseSet = 10 Then
            intBack = 1
        End If
        If intBack = 0 Then intBack = 1


        ' CLEAR FROM OLD PLAY
        For i = 1 To 4
            ' Only entries 1 to 4 are cleared, because only those four are copied into court spots
            ' below.
            offenseOrder(i) = 0
            defenseOrder(i) = 0
        Next i

        Dim playertest As Integer = 0
        For i = 1 To 5
            isPlaced(i) = False
        Next


        ' For DefenseSet up to 6, court spots 1 to 15 are scanned twice, once for each side value.
        ' On the pass where playertest equals Defenders, defenseOrder is filled from
        ' OffenseLocation, skipping intBack. On the other pass, offenseOrder is filled from
        ' DefenseLocation, skipping the ball handler; isPlaced stops a player listed at two spots
        ' from being added twice. j restarts at 0 on each pass, and entries keep the order of
        ' their spots.
        If mPossession.DefenseSet <= 6 Then
            For playertest = 0 To 1
                j = 0
                For i = 1 To 15

                    'CHECK OFFENSIVE PLAYERS
                    If mWorking.Defenders = playertest Then
                        If mWorking.OffenseLocation(i) > 0 And mWorking.OffenseLocation(i) <> intBack Then
                            j += 1
                            defenseOrder(j) = mWorking.OffenseLocation(i)
                        End If
                    Else
                        If mWorking.DefenseLocation(i) > 0 And mWorking.DefenseLocation(i) <> mWorking.PlayerWithBall Then

                            If isPlaced(mWorking.DefenseLocation(i)) = False Then
                                isPlaced(mWorking.DefenseLocation(i)) = True
                                j += 1
                                offenseOrder(j) = mWorking.DefenseLocation(i)
                            End If
                        End If
                    End If
                Next i
            Next playertest
        ElseIf mPossession.DefenseSet = 7 Then
            ' Sets 7 to 10 use fixed layouts chosen by the ball handler. A handler not listed for
            ' a set leaves offenseOrder at zero, so those spots stay empty.
            If mWorking.PlayerWithBall = 1 Then
                offenseOrder(1) = 4
                offenseOrder(2) = 2
                offenseOrder(3) = 3
                offenseOrder(4) = 5
            ElseIf mWorking.PlayerWithBall = 2 Then
                offenseOrder(1) = 4
                offenseOrder(2) = 1
                offenseOrder(3) = 3
                offenseOrder(4) = 5
            ElseIf mWorking.PlayerWithBall = 3 Then
                offenseOrder(1) = 4
                offenseOrder(2) = 2
                offenseOrder(3) = 1
                offenseOrder(4) = 5
            End If
            defenseOrder(1) = 2 : defenseOrder(2) = 1 : defenseOrder(3) = 4 : defenseOrder(4) = 5
        ElseIf mPossession.DefenseSet <= 9 Then
            If mWorking.PlayerWithBall = 2 Then
                offenseOrder(1) = 1 : offenseOrder(2) = 3 : offenseOrder(3) = 4 : offenseOrder(4) = 5
            ElseIf mWorking.PlayerWithBall = 3 Then
                offenseOrder(1) = 1 : offenseOrder(2) = 5 : offenseOrder(3) = 2 : offenseOrder(4) = 4
            ElseIf mWorking.PlayerWithBall = 4 Then
                offenseOrder(1) = 1 : offenseOrder(2) = 3 : offenseOrder(3) = 2 : offenseOrder(4) = 5
            ElseIf mWorking.PlayerWithBall = 5 Then
                offenseOrder(1) = 1 : offenseOrder(2) = 3 : offenseOrder(3) = 2 : offenseOrder(4) = 4
            End If
            defenseOrder(1) = 2 : defenseOrder(2) = 1 : defenseOrder(3) = 4 : defenseOrder(4) = 5
        ElseIf mPossession.DefenseSet = 10 Then
            If mWorking.PlayerWithBall = 1 Then
                offenseOrder(1) = 2 : offenseOrder(2) = 3 : offenseOrder(3) = 4 : offenseOrder(4) = 5
            ElseIf mWorking.PlayerWithBall = 2 Then
                offenseOrder(1) = 1 : offenseOrder(2) = 4 : offenseOrder(3) = 3 : offenseOrder(4) = 5
            End If
            defenseOrder(1) = 2 : defenseOrder(2) = 4 : defenseOrder(3) = 3 : defenseOrder(4) = 5
        End If

        ' SET NEW POSITION
        For i = 1 To 16
            ' All 16 spots of the three location arrays are wiped before the new layout is placed,
            ' so no player from the old play remains.
            mWorking.OffenseLocation(i) = 0
            mWorking.DefenseLocation(i) = 0
            mWorking.DefenseLocation2(i) = 0
        Next i

        ' The ball handler and intBack take spot 16, and the four remaining players of each side
        ' fill spots 15, 6, 11 and 1 in order. For example, with set 10 and handler 2, the offense
        ' gets 15=1, 6=4, 11=3, 1=5, and the defense gets 15=2, 6=4, 11=3, 1=5, with defender 1 at
        ' spot 16.
        mWorking.BallPosition = 16
        mWorking.OffenseLocation(16) = mWorking.PlayerWithBall
        mWorking.DefenseLocation(16) = intBack
        mWorking.OffenseLocation(15) = offenseOrder(1)
        mWorking.OffenseLocation(6) = offenseOrder(2)
        mWorking.OffenseLocation(11) = offenseOrder(3)
        mWorking.OffenseLocation(1) = offenseOrder(4)
        mWorking.DefenseLocation(15) = defenseOrder(1)
        mWorking.DefenseLocation(6) = defenseOrder(2)
        mWorking.DefenseLocation(11) = defenseOrder(3)
        mWorking.DefenseLocation(1) = defenseOrder(4)
        ' This flag makes the next step resolve the fast-break shot.
        mPossession.PlayFlag = "FastBreakShot"

        If FastForward = False Then
            sMoveType = "HCFB"
            Call AnimateMovement()
        End If

    End Sub

    Private Sub Heave()
        Dim i As Integer
        Dim j As Integer
        Dim line As Integer
        Dim intFTMake As Integer
        Dim iRand As Integer
        Dim HasShotMade As Boolean
        Dim strPopup As String


        ' TakeTimeOff is called with the clock's current seconds value before the shot is
        ' resolved.
        Call TakeTimeOff(mWorking.Seconds)

        line = ModGlobals.RandomRange(1, 10)
        iRand = 0
        mWorking.FoulOnPlay = False

        ' The chance of making the shot is Int(Rating_3PT * 0.1) + 5 percent. A rating of 75 gives
        ' Int(7.5) + 5 = 12, so a roll of 1 to 12 scores. A rating of 0 still gives 5.
        intFTMake = ModGlobals.RandomRange(1, 100)
        j = Int(mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_3PT * 0.1) + 5

        If intFTMake <= j Then
            mWorking.BasketScored = True
            mWorking.IsInbounds = False
            ' The heave counts as a three-point attempt and is logged at shot location 1, both for
            ' a make and for a miss.
            mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGA3 = (mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGA3 + 1)
            mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGM3 = (mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGM3 + 1)
            mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGLocA(1) = (mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGLocA(1) + 1)
            mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGLocM(1) = (mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGLocM(1) + 1)
            mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = (mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points + 3)
            ' Unlike ShootTech, any possession value other than 0 adds to the away score.
            If mWorking.Possession = 0 Then
                mWorking.ScoreHome = (mWorking.ScoreHome + 3)
            Else
                mWorking.ScoreAway = (mWorking.ScoreAway + 3)
            End If
            Call UpdateExtraTeamStats(3)
            strPopup = "HeaveMake"
            iRand = 3
            ShowPopup("3 Points")
        Else
            mWorking.BasketScored = False
            ' On a miss the ball stays live and in bounds, and the rebound step takes it from
            ' there.
            mWorking.IsInbounds = True
            mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGA3 = (mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGA3 + 1)
            mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGLocA(1) = (mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGLocA(1) + 1)
            strPopup = "HeaveMiss"
        End If
        ' DisplayPBP receives "HeaveMake" or "HeaveMiss" to match the outcome.
        Call DisplayPBP(strPopup)

        ' On a make, the five on-floor players of the scoring side gain 3 in OnFloor and the five
        ' defenders lose 3.
        If iRand > 0 Then
            For i = 1 To 5
                mInGameStats(mWorking.Possession, i).OnFloor = mInGameStats(mWorking.Possession, i).OnFloor + iRand
                mInGameStats(mWorking.Defenders, i).OnFloor = mInGameStats(mWorking.Defenders, i).OnFloor - iRand
            Next i

            ' Bench players are found by checking each of the 12 roster entries against the five
            ' on-floor PlayerIDs. HasShotMade is used here as the on-floor flag. Bench players of
            ' the scoring side gain 3 in OffFloor, and those of the other side lose 3.
            For i = 1 To 12
                HasShotMade = False
                For j = 1 To 5
                    If mPlayers(mWorking.Possession, i).PlayerID = mInGame(mWorking.Possession, j).PlayerID Then
                        HasShotMade = True
                    End If
                Next j
                If HasShotMade = False Then
                    mStats(mWorking.Possession, i).OffFloor = mStats(mWorking.Possession, i).OffFloor + iRand
                End If
                HasShotMade = False
                For j = 1 To 5
                    If mPlayers(mWorking.Defenders, i).PlayerID = mInGame(mWorking.Defenders, j).PlayerID Then
                        HasShotMade = True
                    End If
                Next j
                If HasShotMade = False Then
                    mStats(mWorking.Defenders, i).OffFloor = mStats(mWorking.Defenders, i).OffFloor - iRand
                End If
            Next i
        End If


        ' A miss sends play to the rebound step. A make records "3 Points", starts a new
        ' possession, and sets PlayFlag afterwards to "ContinuePossession".
        If mWorking.BasketScored = False Then
            mPossession.PlayFlag = "ReboundBall"
            If FastForward = False Then
                sMoveType = "ShotMiss"
                Call AnimateMovement()
            End If
        Else
            mPossession.PlayResult = "3 Points"
            NewPossession()
            mPossession.PlayFlag = "ContinuePossession"

            If FastForward = False Then
                sMoveType = "ShotMake"
                Call AnimateMovement()
            End If
        End If

    End Sub

End Class
