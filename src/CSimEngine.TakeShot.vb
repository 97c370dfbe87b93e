Partial Public Class CSimEngine

#Region "Class Variables"
#End Region

#Region "TakeShot"
    Private Sub TakeShot()

        Dim ctr As Integer
        Dim ctr2 As Integer
        Dim intTimeUsed As Integer
        Dim intPointsScored As Integer
        Dim blnInGame As Boolean

        'this begins the process of taking the shot - if the ball is stolen, we chagne possession
        mWorking.FoulOnPlay = False
        ' On a turnover no shot is resolved. Ball position and inbound state are reset after
        ' NewPossession so the new offense starts from position 0.
        If CheckForOffenseMistake() = True Then
            TurnoverBall()
            NewPossession()
            mWorking.IsInbounds = False
            mWorking.BallPosition = 0
            CheckForSubs()
            mPossession.PlayFlag = "ContinuePossession"
        Else

            'if no turnover occurs, then we calculate the shot result and time used
            sShotResult = GetShotResult()
            ' Time used depends on ball position. Positions 12, 13 and 15 upward take 1 to 2.
            ' Positions below 6 take 2 to 3. Positions 6 to 11 and 14 take 1 to 3.
            If mWorking.BallPosition >= 12 And Not mWorking.BallPosition = 14 Then
                intTimeUsed = CInt(GetTimeOffClock(1, 2))
            ElseIf mWorking.BallPosition < 6 Then
                intTimeUsed = CInt(GetTimeOffClock(2, 3))
            Else
                intTimeUsed = CInt(GetTimeOffClock(1, 3))
            End If
            'take the time off the clock - at this point there are 4 possibilities
            'the shot is a miss, the shot is blocked, the shot is made, or the player is fouled

            'if the shot misses, isn't blocked, and there's no foul on the play or
            'if the shot is made, add 1 to shots attempted and shots made
            TakeTimeOff(intTimeUsed)
            ' A field goal attempt counts when there is no foul, or when the shot is made through
            ' the foul. A fouled miss or block is not charged as an attempt and goes to free
            ' throws instead.
            If mWorking.FoulOnPlay = False Or (mWorking.FoulOnPlay = True And _
                (sShotResult = "2 Points" Or sShotResult = "3 Points")) Then
                mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGA = _
                 mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGA + 1
                ' FGLocA and FGLocM are indexed by BallPosition, so every position used must be
                ' within those arrays.
                mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGLocA(mWorking.BallPosition) = _
                 mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGLocA(mWorking.BallPosition) + 1
                'if there's an active player defending this area, add 1 to their Shots Faced total
                If intDefender > 0 Then
                    mInGameStats(mWorking.Defenders, intDefender).ShotsFaced = _
                     mInGameStats(mWorking.Defenders, intDefender).ShotsFaced + 1
                End If
            End If

            'figure out what happens with the play - if made we update our scoring stats
            If sShotResult = "2 Points" Then
                mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGM = _
                    mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGM + 1
                mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = _
                    mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points + 2
                'add the assist to the potential assister
                mInGameStats(mWorking.Possession, mWorking.PotentialAssistBy).Assists = _
                    mInGameStats(mWorking.Possession, mWorking.PotentialAssistBy).Assists + 1
                ' Possession 0 scores for home and 1 for away.
                If mWorking.Possession = 0 Then
                    mWorking.ScoreHome = mWorking.ScoreHome + 2
                ElseIf mWorking.Possession = 1 Then
                    mWorking.ScoreAway = mWorking.ScoreAway + 2
                End If
                'update team stats
                If mWorking.SecondsOff >= 29 Then
                    mTeam(mWorking.Possession).FastBreakPoints = mTeam(mWorking.Possession).FastBreakPoints + 2
                End If
                UpdateExtraTeamStats(2)
            ElseIf sShotResult = "3 Points" Then
                mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGM = _
                    mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGM + 1
                'update our 3 point stats - makes, attempts
                mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGA3 = _
                    mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGA3 + 1
                mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGM3 = _
                    mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGM3 + 1
                mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points = _
                    mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points + 3
                'add the assist to the potential assister
                mInGameStats(mWorking.Possession, mWorking.PotentialAssistBy).Assists = _
                    mInGameStats(mWorking.Possession, mWorking.PotentialAssistBy).Assists + 1
                If mWorking.Possession = 0 Then
                    mWorking.ScoreHome = mWorking.ScoreHome + 3
                ElseIf mWorking.Possession = 1 Then
                    mWorking.ScoreAway = mWorking.ScoreAway + 3
                End If
                'update team stats
                If mWorking.SecondsOff >= 29 Then
                    mTeam(mWorking.Possession).FastBreakPoints = mTeam(mWorking.Possession).FastBreakPoints + 3
                End If
                UpdateExtraTeamStats(3)
                'update our 3 point attempt stats if he misses a three
            ElseIf (sShotResult = "Miss" Or sShotResult = "Block" Or sShotResult = "Block2") And mWorking.BallPosition <= 5 Then
                If mWorking.FoulOnPlay = False Then
                    mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGA3 = _
                        mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGA3 + 1
                End If
            End If

            'CHECK FOR FIREFIGHT - ONLY WORKS IF SOMEONE SCORES
            intPointsScored = 0
            If sShotResult = "2 Points" Or sShotResult = "3 Points" Then
                If sShotResult = "2 Points" Then
                    intPointsScored = 2
                Else
                    intPointsScored = 3
                End If
                ' FGLocM is only raised on makes, giving a made/attempted pair per location.
                mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGLocM(mWorking.BallPosition) = _
                 mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGLocM(mWorking.BallPosition) + 1
                'if there's an active player defending this area, add 1 to their points allowed total
                If intDefender > 0 Then
                    mInGameStats(mWorking.Defenders, intDefender).PointsAllowed = _
                     mInGameStats(mWorking.Defenders, intDefender).PointsAllowed + intPointsScored
                End If
            End If
            If intPointsScored > 0 Then
                ' On-floor slots 1 to 5 get plus/minus in mInGameStats: offense gains the points
                ' and defense loses them. A made two gives +2 to each of the five shooters and -2
                ' to each of the five defenders.
                For ctr = 1 To 5
                    'the offshift player doesn't get points added to his total
                    'unless he replaced my player who left the court when fouled out
                    'or he's the entering player when I'm subbing
                    'he also gets no +/- for or against for firefights unless he subs before the play ends
                    mInGameStats(mWorking.Possession, ctr).OnFloor = _
                        mInGameStats(mWorking.Possession, ctr).OnFloor + intPointsScored
                    mInGameStats(mWorking.Defenders, ctr).OnFloor = _
                        mInGameStats(mWorking.Defenders, ctr).OnFloor - intPointsScored
                Next ctr
                ' Every rostered player from 1 to 15 who is not among the five matched by PlayerID
                ' in mInGame gets the opposite bookkeeping in mStats.OffFloor. For example, a made
                ' three adds 3 to each offensive bench player and subtracts 3 from each defensive
                ' bench player.
                For ctr = 1 To 15
                    'this just checks to see if the played is one of the present offenders
                    'we check to see if the two entering players stay on the floor through the end of the play
                    blnInGame = False
                    For ctr2 = 1 To 5
                        If mPlayers(mWorking.Possession, ctr).PlayerID = mInGame(mWorking.Possession, ctr2).PlayerID Then
                            blnInGame = True
                        End If
                    Next ctr2
                    If blnInGame = False Then
                        mStats(mWorking.Possession, ctr).OffFloor = mStats(mWorking.Possession, ctr).OffFloor + _
                          intPointsScored
                    End If
                    'this just checks to see if the played is one of the present defenders
                    'we check to see if the two entering players stay on the floor through the end of the play
                    blnInGame = False
                    For ctr2 = 1 To 5
                        If mPlayers(mWorking.Defenders, ctr).PlayerID = mInGame(mWorking.Defenders, ctr2).PlayerID Then
                            blnInGame = True
                        End If
                    Next ctr2
                    If blnInGame = False Then
                        mStats(mWorking.Defenders, ctr).OffFloor = mStats(mWorking.Defenders, ctr).OffFloor - _
                          intPointsScored
                    End If
                Next ctr
            End If

            'RECORD AN OPPONENT SHOT BLOCK - THE DEFENDER IS ONE OF THE OTHER THREE STATUSES
            If sShotResult = "Block" And mWorking.FoulOnPlay = False Then
                mInGameStats(mWorking.Defenders, intDefender).Blocks = _
                 mInGameStats(mWorking.Defenders, intDefender).Blocks + 1

            ElseIf sShotResult = "Block2" And mWorking.FoulOnPlay = False Then
                mInGameStats(mWorking.Defenders, intDefender2).Blocks = _
                 mInGameStats(mWorking.Defenders, intDefender2).Blocks + 1
            End If

            mPossession.PlayResult = sShotResult
            If sShotResult = "2 Points" Then
                DisplayPBP("Made2")
            ElseIf sShotResult = "3 Points" Then
                DisplayPBP("Made3")
            ElseIf sShotResult = "Miss" Then
                DisplayPBP("Missed")
            ElseIf sShotResult = "Block" Then
                DisplayPBP("Blocked")
            ElseIf sShotResult = "Block2" Then
                DisplayPBP("Blocked2")
            End If

            'now we're out of the BoB section and into the SoB section
            'if the play ended with a miss or a block, 
            'we'll end the offensive set - otherwise end the possession
            mPossession.PlayStage = mPossession.PlayStage + 1
            ' PlayStage has just been advanced, and each set restarts once it runs past its last
            ' stage. For example, set 1 restarts on the fourth stage. Set 3 restarts past stage 5
            ' for versions 1 and 2, and past stage 4 for later versions.
            If mPossession.OffenseSet = 1 Then
                If mPossession.PlayStage > 3 Then
                    'this sets things up for the next go of things
                    'this is also a ninja patch there's a good chance this could bite me in the ass
                    RestartOffense(1)
                End If
            ElseIf mPossession.OffenseSet = 2 Then
                If mPossession.PlayStage > 5 Then
                    'this sets things up for the next go of things
                    'this is also a ninja patch there's a good chance this could bite me in the ass
                    RestartOffense(2)
                End If
            ElseIf mPossession.OffenseSet = 3 Then
                If (mPossession.PlayStage > 5 And mPossession.PlayVersion <= 2) Or _
                 (mPossession.PlayStage > 4 And mPossession.PlayVersion > 2) Then
                    'this sets things up for the next go of things
                    'this is also a ninja patch there's a good chance this could bite me in the ass
                    RestartOffense(3)
                End If
            ElseIf mPossession.OffenseSet = 4 Then
                If (mPossession.PlayStage > 5 And (mPossession.PlayVersion = 1 Or _
                 mPossession.PlayVersion = 3)) Or (mPossession.PlayStage > 6 And _
                 (mPossession.PlayVersion = 2 Or mPossession.PlayVersion = 4)) Then
                    'this sets things up for the next go of things
                    'this is also a ninja patch there's a good chance this could bite me in the ass
                    RestartOffense(4)
                End If
            ElseIf mPossession.OffenseSet = 5 Then
                If (mPossession.PlayStage > 6 And mPossession.PlayVersion <= 2) Or _
                 (mPossession.PlayStage > 7 And mPossession.PlayVersion > 2) Then
                    'this sets things up for the next go of things
                    'this is also a ninja patch there's a good chance this could bite me in the ass
                    RestartOffense(5)
                End If
            ElseIf mPossession.OffenseSet = 6 Then
                If mPossession.PlayStage > 6 Then
                    'this sets things up for the next go of things
                    'this is also a ninja patch there's a good chance this could bite me in the ass
                    RestartOffense(6)
                End If
            ElseIf mPossession.OffenseSet = 7 Then
                If mPossession.PlayStage > 6 Then
                    'this sets things up for the next go of things
                    'this is also a ninja patch there's a good chance this could bite me in the ass
                    RestartOffense(7)
                End If
            End If

            ' Unfouled misses and blocks go to a rebound. Any foul, including one on a made shot,
            ' goes through CheckForSubs and then to free throws. Only an unfouled make marks
            ' BasketScored and starts a new possession.
            If ((sShotResult = "Block" Or sShotResult = "Block2" Or sShotResult = "Miss") _
            And mWorking.FoulOnPlay = False) Then
                mPossession.PlayFlag = "ReboundBall"
            ElseIf mWorking.FoulOnPlay = True Then
                CheckForSubs()
                mPossession.PlayFlag = "ShootFreeThrow"
            Else
                mWorking.BasketScored = True
                NewPossession()
                mPossession.PlayFlag = "ContinuePossession"
            End If

        End If

    End Sub
#End Region

End Class
