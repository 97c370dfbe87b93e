' Simulates one shot attempt in the 2D game screen and moves the possession to its next step.
' TakeShot first asks CheckForOffenseMistake whether the play ends early. If it doesn't, it takes
' time off the clock, gets a result string from GetShotResult, and animates the shot unless
' FastForward is set. It then updates shooter, defender, plus-minus and team stats, shows popups
' and play-by-play, and may restart the offensive set. It finally sets mPossession.PlayFlag, which
' picks the next phase. The shared state is mWorking (score, ball, possession, foul flag),
' mPossession (set, stage, version, flag) and the per-player stat arrays, all indexed by the
' possessing or defending side.
Imports ElectricUI

Partial Public Class gamescreen2d
   Inherits BasePageHandler

   Implements ICustomPageBackground
#Region "Variables"

#End Region
#Region "Subs"
   ''' <summary>
   ''' All branches below key off the exact result strings "2 Points", "3 Points", "Miss", "Block"
   ''' and "Block2". Any other string from GetShotResult updates no made-shot stats, gets no
   ''' play-by-play, and falls through to the made-basket PlayFlag branch.
   ''' </summary>
   Private Sub TakeShot()
      ' Cleared before the shot is resolved, so a flag left over from an earlier play can't steer
      ' the animation, stat and PlayFlag branches. Those branches read it after GetShotResult.
      mWorking.FoulOnPlay = False
      'determine and take time off clock
      Dim set1 As Integer
      Dim set2 As Integer
      Dim intTimeOff As Integer
      Dim strResult As String
      Dim intNewPoints As Integer
      Dim bDefender As Boolean
      Dim i As Integer
      Dim x As Integer

      ' A True result skips the whole shot and takes the turnover path in the Else branch at the
      ' end.
      If CheckForOffenseMistake() = False Then
         'get new game time
         If mWorking.BallPosition >= 12 And mWorking.BallPosition <> 14 Then
            set1 = 1
            set2 = 2
            intTimeOff = GetTimeOffClock(set1, set2)
         ElseIf mWorking.BallPosition < 6 Then
            set1 = 3
            set2 = 2
            intTimeOff = GetTimeOffClock(set2, set1)
         Else
            set1 = 1
            set2 = 3
            intTimeOff = GetTimeOffClock(set1, set2)
         End If
         TakeTimeOff(intTimeOff)
         'show shot animation
         strResult = GetShotResult() 'result of the shot
         ' When FastForward is on, no animation or JavaScript runs, but every stat and flag update
         ' below still happens.
         If FastForward = False Then
            ' Unfouled misses and blocks animate as misses or blocks. Fouled plays animate a miss
            ' or a make and then hide the ball for the free throws. Every other result animates as
            ' a make; "ShotMake2" is used for both 2- and 3-pointers.
            If (strResult = "Block" Or strResult = "Block2" Or strResult = "Miss") And mWorking.FoulOnPlay = False Then
               If strResult = "Miss" Then
                  sMoveType = "ShotMiss"
                  AnimateMovement()
               ElseIf strResult = "Block" Or strResult = "Block2" Then
                  sMoveType = "ShotBlock"
                  AnimateMovement()
               End If
            ElseIf mWorking.FoulOnPlay = True Then
               If strResult = "Miss" Then
                  sMoveType = "ShotMiss"
                  AnimateMovement()
               ElseIf strResult = "2 Points" Or strResult = "3 Points" Then
                  sMoveType = "ShotMake2"
                  AnimateMovement()
               End If
               g_webUI.executeJavaScript("vbHideBall()")
            Else
               sMoveType = "ShotMake2"
               AnimateMovement()
            End If
         End If
         'update offensive shooter stats (make or miss)
         If mWorking.FoulOnPlay = False Or (mWorking.FoulOnPlay = True And (strResult = "2 Points" Or strResult = "3 Points")) Then
            mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGA += 1
            mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGLocA(mWorking.BallPosition) += 1
            ' intDefender of 0 means no defender was assigned, so no ShotsFaced is recorded.
            If intDefender > 0 Then mInGameStats(mWorking.Defenders, intDefender).ShotsFaced += 1
         End If
         If strResult = "2 Points" Then
            mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGM += 1
            mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points += 2
            mInGameStats(mWorking.Possession, mWorking.PotentialAssistBy).Assists += 1 'assist stat
            If mWorking.Possession = typPossessing.Home Then
               mWorking.ScoreHome += 2
            ElseIf mWorking.Possession = typPossessing.Visit Then
               mWorking.ScoreAway += 2
            End If
            ' A basket counts as fast-break points when SecondsOff is 29 or more.
            If mWorking.SecondsOff >= 29 Then
               mTeam(mWorking.Possession).FastBreakPoints += 2
            End If
            UpdateExtraTeamStats(2)
            ShowPopup(strResult)
            'check for triple double or 20+ pointc check
            If mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 10 Or mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 11 Then
               ' The triple-double test runs only at the moment the shooter reaches 10 points.
               ' Double-digit assists and rebounds gained after that moment are not checked in
               ' this method.
               If mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points >= 10 And mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Assists >= 10 And (mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).DRebs + mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).ORebs) >= 10 Then SpecialPopup(mWorking.Possession, mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerID, "tripledouble")
            ElseIf mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 20 Or mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 21 Then
               SpecialPopup(mWorking.Possession, mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerID, "20pointcheck")
            ElseIf mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 30 Or mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 31 Then
               SpecialPopup(mWorking.Possession, mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerID, "30points")
            ElseIf mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 40 Or mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 41 Then
               SpecialPopup(mWorking.Possession, mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerID, "40points")
            ElseIf mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 50 Or mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 51 Then
               SpecialPopup(mWorking.Possession, mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerID, "50points")
            ElseIf mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 60 Or mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 61 Then
               SpecialPopup(mWorking.Possession, mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerID, "60points")
            ElseIf mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 70 Or mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 71 Then
               SpecialPopup(mWorking.Possession, mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerID, "70points")
            ElseIf mInGameStats(mWorking.Possession, mWorking.PotentialAssistBy).Assists = 10 Then
               If mInGameStats(mWorking.Possession, mWorking.PotentialAssistBy).Points >= 10 And mInGameStats(mWorking.Possession, mWorking.PotentialAssistBy).Assists >= 10 And (mInGameStats(mWorking.Possession, mWorking.PotentialAssistBy).DRebs + mInGameStats(mWorking.Possession, mWorking.PotentialAssistBy).ORebs) >= 10 Then SpecialPopup(mWorking.Possession, mInGame(mWorking.Possession, mWorking.PotentialAssistBy).PlayerID, "tripledouble")
            ElseIf mInGameStats(mWorking.Possession, mWorking.PotentialAssistBy).Assists = 15 Then
               SpecialPopup(mWorking.Possession, mInGame(mWorking.Possession, mWorking.PotentialAssistBy).PlayerID, "15assists")
            ElseIf mInGameStats(mWorking.Possession, mWorking.PotentialAssistBy).Assists = 20 Then
               SpecialPopup(mWorking.Possession, mInGame(mWorking.Possession, mWorking.PotentialAssistBy).PlayerID, "20assists")
            End If
         ElseIf strResult = "3 Points" Then
            mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGM += 1
            mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGA3 += 1
            mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGM3 += 1
            mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points += 3
            mInGameStats(mWorking.Possession, mWorking.PotentialAssistBy).Assists += 1
            If mWorking.Possession = typPossessing.Home Then
               mWorking.ScoreHome += 3
            ElseIf mWorking.Possession = typPossessing.Visit Then
               mWorking.ScoreAway += 3
            End If
            If mWorking.SecondsOff >= 29 Then
               mTeam(mWorking.Possession).FastBreakPoints += 3
            End If
            UpdateExtraTeamStats(3)
            ShowPopup(strResult)
            'check for triple double or 30+ pointc check
            If mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 10 Or mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 11 Or mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 12 Then
               If mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points >= 10 And mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Assists >= 10 And (mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).DRebs + mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).ORebs) >= 10 Then SpecialPopup(mWorking.Possession, mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerID, "tripledouble")
            ElseIf mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 20 Or mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 21 Or mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 22 Then
               SpecialPopup(mWorking.Possession, mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerID, "20pointcheck")
            ElseIf mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 30 Or mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 31 Or mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 32 Then
               SpecialPopup(mWorking.Possession, mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerID, "30points")
            ElseIf mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 40 Or mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 41 Or mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 42 Then
               SpecialPopup(mWorking.Possession, mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerID, "40points")
            ElseIf mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 50 Or mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 51 Or mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 52 Then
               SpecialPopup(mWorking.Possession, mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerID, "50points")
            ElseIf mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 60 Or mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 61 Or mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 62 Then
               SpecialPopup(mWorking.Possession, mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerID, "60points")
            ElseIf mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 70 Or mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 71 Or mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = 72 Then
               SpecialPopup(mWorking.Possession, mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerID, "70points")
            ElseIf mInGameStats(mWorking.Possession, mWorking.PotentialAssistBy).Assists = 10 Then
               If mInGameStats(mWorking.Possession, mWorking.PotentialAssistBy).Points >= 10 And mInGameStats(mWorking.Possession, mWorking.PotentialAssistBy).Assists >= 10 And (mInGameStats(mWorking.Possession, mWorking.PotentialAssistBy).DRebs + mInGameStats(mWorking.Possession, mWorking.PotentialAssistBy).ORebs) >= 10 Then SpecialPopup(mWorking.Possession, mInGame(mWorking.Possession, mWorking.PotentialAssistBy).PlayerID, "tripledouble")
            ElseIf mInGameStats(mWorking.Possession, mWorking.PotentialAssistBy).Assists = 15 Then
               SpecialPopup(mWorking.Possession, mInGame(mWorking.Possession, mWorking.PotentialAssistBy).PlayerID, "15assists")
            ElseIf mInGameStats(mWorking.Possession, mWorking.PotentialAssistBy).Assists = 20 Then
               SpecialPopup(mWorking.Possession, mInGame(mWorking.Possession, mWorking.PotentialAssistBy).PlayerID, "20assists")
            End If
         ElseIf (strResult = "Miss" Or strResult = "Block" Or strResult = "Block2") And mWorking.BallPosition <= 5 And mWorking.FoulOnPlay = False Then
            mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGA3 += 1
         End If
         ' intNewPoints stays 0 for anything but a make. That skips the location, points-allowed
         ' and plus-minus updates below.
         intNewPoints = 0
         If strResult = "2 Points" Or strResult = "3 Points" Then
            If strResult = "2 Points" Then intNewPoints = 2 Else intNewPoints = 3
            'update shooter stats: field goal made by court location
            mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGLocM(mWorking.BallPosition) += 1
            ' PointsAllowed is charged only to the primary defender, not to intDefender2.
            If intDefender > 0 Then mInGameStats(mWorking.Defenders, intDefender).PointsAllowed += intNewPoints
         End If
         ' Plus-minus: slots 1 to 5 of mInGameStats are taken as the players on the floor. For
         ' example, after a 3-pointer each of the five scorers gets +3 OnFloor and each of the
         ' five defenders gets -3.
         If intNewPoints > 0 Then
            'update on floor stats
            For i = 1 To 5
               mInGameStats(mWorking.Possession, i).OnFloor += intNewPoints
               mInGameStats(mWorking.Defenders, i).OnFloor -= intNewPoints
            Next
            'update on/off floor for players not on the floor
            For i = 1 To 15
               'possession team
               bDefender = False
               For x = 1 To 5
                  If mPlayers(mWorking.Possession, i).PlayerID = mInGame(mWorking.Possession, x).PlayerID Then bDefender = True
               Next
               If bDefender = False Then mStats(mWorking.Possession, i).OffFloor += intNewPoints
               'defenders team
               bDefender = False
               For x = 1 To 5
                  If mPlayers(mWorking.Defenders, i).PlayerID = mInGame(mWorking.Defenders, x).PlayerID Then bDefender = True
               Next
               If bDefender = False Then mStats(mWorking.Defenders, i).OffFloor -= intNewPoints
            Next
         End If
         ' "Block" credits the primary defender (intDefender) and "Block2" credits intDefender2. A
         ' block on a fouled shot is not credited.
         If strResult = "Block" And mWorking.FoulOnPlay = False Then
            mInGameStats(mWorking.Defenders, intDefender).Blocks += 1
            ShowPopup(strResult)
         ElseIf strResult = "Block2" And mWorking.FoulOnPlay = False Then
            mInGameStats(mWorking.Defenders, intDefender2).Blocks += 1
            ShowPopup(strResult)
         End If
         'display play-by-play
         mPossession.PlayResult = strResult
         ' Each shot advances the play stage. The checks below compare this new value against
         ' per-set limits.
         mPossession.PlayStage += 1
         If strResult = "2 Points" Then
            DisplayPBP("Made2")
         ElseIf strResult = "3 Points" Then
            DisplayPBP("Made3")
         ElseIf strResult = "Miss" Then
            DisplayPBP("Missed")
         ElseIf strResult = "Block" Then
            DisplayPBP("Blocked")
         ElseIf strResult = "Block2" Then
            DisplayPBP("Blocked2")
         End If
         'restart offense if needed
         If mPossession.OffenseSet = 1 Then
            If mPossession.PlayStage > 3 Then RestartOffense(1)
         ElseIf mPossession.OffenseSet = 2 Then
            If mPossession.PlayStage > 5 Then RestartOffense(2)
         ElseIf mPossession.OffenseSet = 3 Then
            If mPossession.PlayStage > 5 And mPossession.PlayVersion <= 2 Then
               RestartOffense(3)
            ElseIf mPossession.PlayStage > 4 And mPossession.PlayVersion > 2 Then
               RestartOffense(3)
            End If
         ElseIf mPossession.OffenseSet = 4 Then
            If mPossession.PlayStage > 5 And (mPossession.PlayVersion = 1 Or mPossession.PlayVersion = 3) Then
               RestartOffense(4)
            ElseIf mPossession.PlayStage > 6 And (mPossession.PlayVersion = 2 Or mPossession.PlayVersion = 4) Then
               RestartOffense(4)
            End If
         ElseIf mPossession.OffenseSet = 5 Then
            If mPossession.PlayStage > 6 And mPossession.PlayVersion <= 2 Then
               RestartOffense(5)
            ElseIf mPossession.PlayStage > 7 And mPossession.PlayVersion > 2 Then
               RestartOffense(5)
            End If
         ElseIf mPossession.OffenseSet = 6 Then
            If mPossession.PlayStage > 6 Then RestartOffense(6)
         ElseIf mPossession.OffenseSet = 7 Then
            If mPossession.PlayStage > 6 Then RestartOffense(7)
         End If
         ' The foul test comes before the made-basket case. An and-one therefore goes to free
         ' throws without calling NewPossession or setting BasketScored.
         If ((strResult = "Block" Or strResult = "Block2" Or strResult = "Miss") And mWorking.FoulOnPlay = False) Then 'rebound player is determined by algorithm
            mPossession.PlayFlag = "ReboundBall"
         ElseIf mWorking.FoulOnPlay = True Then
            ' A substitution check runs before the free throws are set up.
            Call CheckForSubs()
            mPossession.PlayFlag = "ShootFreeThrow"
         Else
            ' BasketScored is set before NewPossession is called.
            mWorking.BasketScored = True
            NewPossession()
            mPossession.PlayFlag = "ContinuePossession"
         End If
         ' A 2-pointer picks the dunk sound, then the layup sound, then the generic sound, using
         ' the bDunkMade and bLayupMade flags. Blocks play no sound here.
         If strResult = "2 Points" Then
            If bDunkMade = True Then
               PlayGameSound("dunk")
            ElseIf bLayupMade = True Then
               PlayGameSound("layup")
            Else
               PlayGameSound("make")
            End If
         ElseIf strResult = "3 Points" Then
            PlayGameSound("make")
         ElseIf strResult = "Miss" Then
            PlayGameSound("miss")
         End If
      Else
         ' On an offensive mistake, no clock time is taken and no shot stats are touched in this
         ' method. The ball changes hands, is reset to position 0 as not in-bounds, subs are
         ' checked, and play continues with the new possession.
         TurnoverBall()
         NewPossession()
         mWorking.IsInbounds = False
         mWorking.BallPosition = 0
         Call CheckForSubs()
         mPossession.PlayFlag = "ContinuePossession"
      End If
   End Sub
#End Region

End Class
