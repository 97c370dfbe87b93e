' Runs one step of a full-court press each time RunPress is called, keeping its progress between
' calls in mPossession.PressStage and naming the next step in mPossession.PlayFlag. When the
' defending team's IntFoul is 1, a foul check runs first. Otherwise the branch is chosen by
' mPossession.DefenseSet (6 through 10), and each stage rolls RandomRange(1, 100) against
' thresholds built from the defenders' Rating_DefenseAware values. A step ends in one of three
' ways: the press goes on with PlayFlag "RunPress", the ball changes hands through TurnoverBall
' and NewPossession, or the half-court starts with BallPosition 1 and PlayFlag "DetermineAction".
' Clock runoff always goes through TakeTimeOff(GetTimeOffClock(low, high)), and narration goes
' through DisplayPBP.
Option Strict Off
Option Explicit On

Partial Public Class CSimEngine

	''' <summary>
	''' Some inputs change nothing at all: a DefenseSet outside 6 to 10, or a PressStage with no
	''' branch under the current set (for example 6 under set 7). ContinuePossessionHere then stays
	''' False, so the tail block is skipped as well.
	''' </summary>
	Private Sub RunPress()

		Dim i As Integer
		Dim TurnOver As Boolean
		Dim SwitchPossessionHere As Boolean
		Dim ContinuePossessionHere As Boolean

		' bTenSeconds stays False unless the ten-second check runs. That only happens in set 6,
		' when there was no steal, no foul and no offense mistake.
		Dim bTenSeconds As Boolean

		Dim j As Integer
		Dim Check As Integer
		Dim Temp As Integer

		' CheckForFoul runs only when IntFoul is 1. In every other case FoulOnPlay is cleared, so
		' a True left in mWorking by an earlier step cannot send this call into the foul branch at
		' the bottom.
		If mTeam(mWorking.Defenders).IntFoul = 1 Then
			mWorking.FoulOnPlay = CheckForFoul
		Else
			mWorking.FoulOnPlay = False
		End If


		If mWorking.FoulOnPlay = False Then
			' Set 6 is a pressure on the ball handler by one defender, not a sequence of passes.
			If mPossession.DefenseSet = 6 Then
				' Stage 1 only arms the press: it uses no clock and no roll, and it moves to stage
				' 2 so the next call runs the contest. Any PressStage other than 1 runs the
				' contest.
				If mPossession.PressStage = 1 Then
					mWorking.FoulOnPlay = False
					TurnOver = False
					SwitchPossessionHere = False
					mPossession.PlayFlag = "RunPress"
					mPossession.PressStage = 2
				Else
					' The ball handler's DefendedBy value picks the slot of the defender on him,
					' and that defender's rating for this set plus 10 is the chance of getting
					' into the ball. Example: a rating of 55 gives j = 65, so rolls from 1 to 65
					' (65%) start a contest.
					j = mInGame(mWorking.Defenders, mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy).Rating_DefenseAware(mPossession.DefenseSet) + 10

					i = RandomRange(1, 100)
					If i <= j Then

						' A contest costs 5 to 7 seconds. If the one-on-one goes to the offense,
						' the ball is advanced just as if the defender had never arrived.
						TakeTimeOff(GetTimeOffClock(5, 7))

						If CheckOneonOne() = "Offense" Then
							mWorking.BallPosition = 1
							mPossession.PlayFlag = "DetermineAction"
							DisplayPBP("BallUp")
							ContinuePossessionHere = True
							bDefReady = False
						Else
							' The defense won the one-on-one, so a steal is checked first. The
							' offense-mistake check runs only if there was no steal and no foul,
							' and the ten-second check runs only if there was no mistake, so at
							' most one kind of turnover applies.
							TurnOver = CheckForStolenDribble
							mPossession.PlayerDecision = "Drive"

							If TurnOver = False And mWorking.FoulOnPlay = False Then
								SwitchPossessionHere = CheckForOffenseMistake()
								If SwitchPossessionHere = False Then bTenSeconds = CheckForTenSeconds()
							End If

							' The order of these branches matters: a steal beats every other
							' result. The last ElseIf can only be reached if one of the calls
							' above set FoulOnPlay, because this path began with it False.
							If TurnOver = True And mWorking.FoulOnPlay = False Then   'Stolen!
								TurnoverBall()
								' Rolls from 11 to 100 (90%) give the new team a fast break.
								' Otherwise it walks the ball up from position 1.
								If RandomRange(1, 100) > 10 Then
									mPossession.PlayFlag = "FastBreak"
								Else
									mWorking.BallPosition = 1
									mPossession.PlayFlag = "ContinuePossession"
								End If

								NewPossession()

							ElseIf TurnOver = False And SwitchPossessionHere = True And mWorking.FoulOnPlay = False Then
								TurnoverBall()
								NewPossession()
								mWorking.BallPosition = 1
								mPossession.PlayFlag = "ContinuePossession"
							ElseIf TurnOver = False And bTenSeconds = True And mWorking.FoulOnPlay = False Then
								TurnoverBall()
								NewPossession()
								mWorking.BallPosition = 1
								mPossession.PlayFlag = "ContinuePossession"
							ElseIf TurnOver = False And SwitchPossessionHere = False And bTenSeconds = False And mWorking.FoulOnPlay = False Then   'Did not turn the ball over; advance the ball
								mWorking.BallPosition = 1
								mPossession.PlayFlag = "DetermineAction"
								DisplayPBP("BallUp")
								ContinuePossessionHere = True
								bDefReady = False

							ElseIf mWorking.FoulOnPlay = True Then     'The dribbler got fouled (it won't be on the dribbler if the dribbler's team fouled
								' Defenders 0 means the home side is defending, so the home
								' team-foul count decides. At 7 or more fouls the play becomes a
								' shooting foul, with FoulShotsLeft 11 for 7 to 9 fouls and 2 for
								' 10 or more. Below 7 the offense simply keeps the ball. The away
								' block below mirrors this, and a Defenders value other than 0 or
								' 1 sets no flag.
								If mWorking.Defenders = 0 And mWorking.TeamFoulsHome >= 7 Then
									mPossession.IsShootingFoul = True
									If mWorking.TeamFoulsHome < 10 Then
										mPossession.FoulShotsLeft = 11
									Else
										mPossession.FoulShotsLeft = 2
									End If
									mPossession.PlayFlag = "ShootFreeThrow"
								ElseIf mWorking.Defenders = 0 And mWorking.TeamFoulsHome < 7 Then
									mPossession.PlayFlag = "ContinuePossession"
								End If

								If mWorking.Defenders = 1 And mWorking.TeamFoulsAway >= 7 Then
									mPossession.IsShootingFoul = True
									If mWorking.TeamFoulsAway < 10 Then
										mPossession.FoulShotsLeft = 11
									Else
										mPossession.FoulShotsLeft = 2
									End If
									mPossession.PlayFlag = "ShootFreeThrow"
								ElseIf mWorking.Defenders = 1 And mWorking.TeamFoulsAway < 7 Then
									mPossession.PlayFlag = "ContinuePossession"
								End If

							End If
						End If
					Else
						' The roll was above j, so the defender never reached the ball. Getting it
						' across takes 3 to 5 seconds, then the half-court starts.
						TakeTimeOff(GetTimeOffClock(3, 5))
						mWorking.BallPosition = 1
						mPossession.PlayFlag = "DetermineAction"
						DisplayPBP("BallUp")
						ContinuePossessionHere = True
						bDefReady = False

					End If

				End If
			ElseIf mPossession.DefenseSet = 7 Then
				' Sets 7, 8 and 9 share one cycle of stages. Stage 1 or 7 arms the press (1 goes
				' to 2, 7 goes to 4). Stage 2 or 4 makes the first pass roll, stage 3 is the
				' return pass from player 3, and stage 5 brings the ball up. Stage 4 can never
				' lead to stage 3, so the detour through player 3 happens at most once per press.
				If mPossession.PressStage = 1 Or mPossession.PressStage = 7 Then
					mWorking.FoulOnPlay = False
					TurnOver = False
					SwitchPossessionHere = False
					mPossession.PlayFlag = "RunPress"
					If mPossession.PressStage = 1 Then
						mPossession.PressStage = 2
					Else
						mPossession.PressStage = 4
					End If
				ElseIf mPossession.PressStage = 2 Or mPossession.PressStage = 4 Then
					' Here the whole defense counts. The five on-court defenders' ratings for this
					' set are summed, the average is floored and 10 is added, then the result is
					' capped at 90. The cap leaves the offense at least 10% of clean rolls.
					' Example: a total of 303 gives Int(60.6) = 60, so j = 70.
					j = 0
					For Check = 1 To 5
						j = j + mInGame(mWorking.Defenders, Check).Rating_DefenseAware(mPossession.DefenseSet)
					Next

					j = Int(j / 5) + 10
					If j > 90 Then j = 90


					i = RandomRange(1, 100)
					If i <= j Then
						' The chance of a trap is half of j, drawn on a fresh roll. Example: with
						' j = 70, Temp is 35, so a trap happens on about 0.70 × 0.35 = 24.5% of
						' calls.
						Temp = CInt(Int(j / 2))
						i = RandomRange(1, 100)
						If i <= Temp Then
							' A third roll picks the receiver. The clock is charged before any
							' steal check, so a stolen pass still costs 1 to 2 seconds.
							i = RandomRange(1, 100)
							TakeTimeOff(GetTimeOffClock(1, 2))
							' Guard 1 throws to player 4 on rolls 1 to 20 and to player 2
							' otherwise; guard 2 throws to player 5 or to player 1. PlayerWithBall
							' and PotentialAssistBy are updated before CheckForStolenPressPass is
							' called, so the receiver already holds the ball in mWorking when that
							' check runs.
							If mWorking.PlayerWithBall = 1 Then
								If i <= 20 Then
									mWorking.PotentialAssistBy = 1
									mWorking.PlayerWithBall = 4
									TurnOver = CheckForStolenPressPass(1, 1)
									If TurnOver = True Then
										TurnoverBall()
										NewPossession()
										mPossession.PlayResult = "PassStolen"
										' Rolls from 30 to 100 (71 of the 100 values) turn the
										' steal into a fast break. Otherwise the stealing team
										' sets up at position 1.
										If RandomRange(1, 100) >= 30 Then
											mPossession.PlayFlag = "FastBreak"
										Else
											mWorking.BallPosition = 1
											mPossession.PlayFlag = "ContinuePossession"
										End If
									Else
										' A completed trap pass jumps straight to stage 5,
										' skipping the return pass through player 3.
										DisplayPBP("PressPass")
										mPossession.PlayFlag = "RunPress"
										mPossession.PressStage = 5
									End If
								Else
									mWorking.PotentialAssistBy = 1
									mWorking.PlayerWithBall = 2
									TurnOver = CheckForStolenPressPass(1, 2)
									If TurnOver = True Then
										TurnoverBall()
										NewPossession()
										mPossession.PlayResult = "PassStolen"
										If RandomRange(1, 100) >= 30 Then
											mPossession.PlayFlag = "FastBreak"
										Else
											mWorking.BallPosition = 1
											mPossession.PlayFlag = "ContinuePossession"
										End If
									Else
										DisplayPBP("PressPass")
										mPossession.PlayFlag = "RunPress"
										mPossession.PressStage = 5
									End If
								End If
							Else
								If i <= 20 Then
									mWorking.PotentialAssistBy = 2
									mWorking.PlayerWithBall = 5
									TurnOver = CheckForStolenPressPass(2, 1)
									If TurnOver = True Then
										TurnoverBall()
										NewPossession()
										mPossession.PlayResult = "PassStolen"
										If RandomRange(1, 100) >= 30 Then
											mPossession.PlayFlag = "FastBreak"
										Else
											mWorking.BallPosition = 1
											mPossession.PlayFlag = "ContinuePossession"
										End If
									Else
										DisplayPBP("PressPass")
										mPossession.PlayFlag = "RunPress"
										mPossession.PressStage = 5
									End If
								Else
									mWorking.PotentialAssistBy = 2
									mWorking.PlayerWithBall = 1
									TurnOver = CheckForStolenPressPass(2, 3)
									If TurnOver = True Then
										TurnoverBall()
										NewPossession()
										mPossession.PlayResult = "PassStolen"
										If RandomRange(1, 100) >= 30 Then
											mPossession.PlayFlag = "FastBreak"
										Else
											mWorking.BallPosition = 1
											mPossession.PlayFlag = "ContinuePossession"
										End If
									Else
										DisplayPBP("PressPass")
										mPossession.PlayFlag = "RunPress"
										mPossession.PressStage = 5
									End If

								End If
							End If
						Else
							' The defense engaged but did not trap. From stage 2, rolls 1 to 40
							' release the ball to player 3 and go to stage 3. From stage 4, or on
							' a higher roll, the two guards swap the ball and go to stage 5.
							i = RandomRange(1, 100)
							If i <= 40 And mPossession.PressStage = 2 Then
								TakeTimeOff(GetTimeOffClock(1, 2))
								mWorking.PotentialAssistBy = mWorking.PlayerWithBall
								mWorking.PlayerWithBall = 3
								DisplayPBP("PressPass")
								mPossession.PlayFlag = "RunPress"
								mPossession.PressStage = 3
							Else
								TakeTimeOff(GetTimeOffClock(1, 2))
								If mWorking.PlayerWithBall = 1 Then
									mWorking.PotentialAssistBy = 1
									mWorking.PlayerWithBall = 2
								Else
									mWorking.PotentialAssistBy = 2
									mWorking.PlayerWithBall = 1
								End If
								DisplayPBP("PressPass")
								mPossession.PlayFlag = "RunPress"
								mPossession.PressStage = 5
							End If
						End If
					Else

						' The defense did not engage, yet a share of the remaining margin still
						' ends in PassStealFastBreak. No TurnoverBall call is made here. Example:
						' with j = 70, Temp = 15, so this happens on about 0.30 × 0.15 = 4.5% of
						' calls. Otherwise the guards swap the ball.
						Temp = CInt(Int((100 - j) / 2))
						i = RandomRange(1, 100)
						If i <= Temp Then
							TakeTimeOff(GetTimeOffClock(1, 2))
							If mWorking.PlayerWithBall = 1 Then
								mWorking.PotentialAssistBy = 1
								mWorking.PlayerWithBall = 2
							Else
								mWorking.PotentialAssistBy = 2
								mWorking.PlayerWithBall = 1
							End If
							DisplayPBP("PressPass")
							mPossession.PlayFlag = "PassStealFastBreak"
						Else
							TakeTimeOff(GetTimeOffClock(1, 2))
							If mWorking.PlayerWithBall = 1 Then
								mWorking.PotentialAssistBy = 1
								mWorking.PlayerWithBall = 2
							Else
								mWorking.PotentialAssistBy = 2
								mWorking.PlayerWithBall = 1
							End If
							DisplayPBP("PressPass")
							mPossession.PlayFlag = "RunPress"
							mPossession.PressStage = 5
						End If
					End If
				ElseIf mPossession.PressStage = 3 Then
					' Player 3 returns the ball to the guard who did not throw to him: if guard 1
					' threw, the ball goes to 2, and otherwise to 1. PotentialAssistBy is set to 3
					' only after that choice, because the choice reads the earlier passer. Stage 7
					' then re-arms the press at stage 4.
					TakeTimeOff(GetTimeOffClock(1, 2))
					If mWorking.PotentialAssistBy = 1 Then
						mWorking.PlayerWithBall = 2
					Else
						mWorking.PlayerWithBall = 1
					End If
					mWorking.PotentialAssistBy = 3
					DisplayPBP("PressPass")
					mPossession.PlayFlag = "RunPress"
					mPossession.PressStage = 7

				ElseIf mPossession.PressStage = 5 Then
					' The press is beaten. The 2 to 4 seconds cover bringing the ball up before
					' play moves to the half-court.
					TakeTimeOff(GetTimeOffClock(2, 4))
					mWorking.BallPosition = 1
					mPossession.PlayFlag = "DetermineAction"
					DisplayPBP("BallUp")
					ContinuePossessionHere = True
					bDefReady = False
				End If
			ElseIf mPossession.DefenseSet = 8 Then
				' Set 8 runs the same stage cycle as set 7. The differences are the long-pass
				' share, the arguments passed to the steal check, the fast-break odds and the miss
				' margin.
				If mPossession.PressStage = 1 Or mPossession.PressStage = 7 Then
					mWorking.FoulOnPlay = False
					TurnOver = False
					SwitchPossessionHere = False
					mPossession.PlayFlag = "RunPress"
					If mPossession.PressStage = 1 Then
						mPossession.PressStage = 2
					Else
						mPossession.PressStage = 4
					End If
				ElseIf mPossession.PressStage = 2 Or mPossession.PressStage = 4 Then
					j = 0
					For Check = 1 To 5
						j = j + mInGame(mWorking.Defenders, Check).Rating_DefenseAware(mPossession.DefenseSet)
					Next

					j = Int(j / 5) + 10
					If j > 90 Then j = 90

					i = RandomRange(1, 100)
					If i <= j Then
						Temp = CInt(Int(j / 2))
						i = RandomRange(1, 100)
						If i <= Temp Then
							i = RandomRange(1, 100)
							TakeTimeOff(GetTimeOffClock(1, 2))
							If mWorking.PlayerWithBall = 1 Then
								' Here the long pass to player 4 or 5 takes rolls 1 to 30 rather
								' than 1 to 20.
								If i <= 30 Then
									mWorking.PotentialAssistBy = 1
									mWorking.PlayerWithBall = 4
									TurnOver = CheckForStolenPressPass(1, 4)
									If TurnOver = True Then
										TurnoverBall()
										NewPossession()
										mPossession.PlayResult = "PassStolen"
										' The fast break needs a roll of 60 or more (41%). It also
										' needs slot 4's Rating_Athletic to be at least 60, read
										' from the side that mWorking.Possession names after
										' TurnoverBall and NewPossession. Slot 5 takes the same
										' role in the mirrored branch.
										If RandomRange(1, 100) >= 60 And mInGame(mWorking.Possession, 4).Rating_Athletic >= 60 Then
											mPossession.PlayFlag = "FastBreak"
										Else
											mWorking.BallPosition = 1
											mPossession.PlayFlag = "ContinuePossession"
										End If
									Else
										DisplayPBP("PressPass")
										mPossession.PlayFlag = "RunPress"
										mPossession.PressStage = 5
									End If
								Else
									mWorking.PotentialAssistBy = 1
									mWorking.PlayerWithBall = 2
									TurnOver = CheckForStolenPressPass(1, 3)
									If TurnOver = True Then
										TurnoverBall()
										NewPossession()
										mPossession.PlayResult = "PassStolen"
										If RandomRange(1, 100) >= 60 Then
											mPossession.PlayFlag = "FastBreak"
										Else
											mWorking.BallPosition = 1
											mPossession.PlayFlag = "ContinuePossession"
										End If
									Else
										DisplayPBP("PressPass")
										mPossession.PlayFlag = "RunPress"
										mPossession.PressStage = 5
									End If
								End If
							Else
								If i <= 30 Then
									mWorking.PotentialAssistBy = 2
									mWorking.PlayerWithBall = 5
									TurnOver = CheckForStolenPressPass(2, 5)
									If TurnOver = True Then
										TurnoverBall()
										NewPossession()
										mPossession.PlayResult = "PassStolen"
										If RandomRange(1, 100) >= 60 And mInGame(mWorking.Possession, 5).Rating_Athletic >= 60 Then
											mPossession.PlayFlag = "FastBreak"
										Else
											mWorking.BallPosition = 1
											mPossession.PlayFlag = "ContinuePossession"
										End If
									Else
										DisplayPBP("PressPass")
										mPossession.PlayFlag = "RunPress"
										mPossession.PressStage = 5
									End If
								Else
									mWorking.PotentialAssistBy = 2
									mWorking.PlayerWithBall = 1
									TurnOver = CheckForStolenPressPass(2, 2)
									If TurnOver = True Then
										TurnoverBall()
										NewPossession()
										mPossession.PlayResult = "PassStolen"
										If RandomRange(1, 100) >= 60 Then
											mPossession.PlayFlag = "FastBreak"
										Else
											mWorking.BallPosition = 1
											mPossession.PlayFlag = "ContinuePossession"
										End If
									Else
										DisplayPBP("PressPass")
										mPossession.PlayFlag = "RunPress"
										mPossession.PressStage = 5
									End If

								End If
							End If
						Else
							i = RandomRange(1, 100)
							If i <= 40 And mPossession.PressStage = 2 Then
								TakeTimeOff(GetTimeOffClock(1, 2))
								mWorking.PotentialAssistBy = mWorking.PlayerWithBall
								mWorking.PlayerWithBall = 3
								DisplayPBP("PressPass")
								mPossession.PlayFlag = "RunPress"
								mPossession.PressStage = 3
							Else
								TakeTimeOff(GetTimeOffClock(1, 2))
								If mWorking.PlayerWithBall = 1 Then
									mWorking.PotentialAssistBy = 1
									mWorking.PlayerWithBall = 2
								Else
									mWorking.PotentialAssistBy = 2
									mWorking.PlayerWithBall = 1
								End If
								DisplayPBP("PressPass")
								mPossession.PlayFlag = "RunPress"
								mPossession.PressStage = 5
							End If
						End If
					Else
						' When the defense did not engage, the steal share is 30% of the margin,
						' floored. Example: j = 70 gives Int(30 × 0.3) = 9.
						Temp = CInt(Int((100 - j) * 0.3))
						i = RandomRange(1, 100)
						If i <= Temp Then
							TakeTimeOff(GetTimeOffClock(1, 2))
							If mWorking.PlayerWithBall = 1 Then
								mWorking.PotentialAssistBy = 1
								mWorking.PlayerWithBall = 2
							Else
								mWorking.PotentialAssistBy = 2
								mWorking.PlayerWithBall = 1
							End If
							DisplayPBP("PressPass")
							mPossession.PlayFlag = "PassStealFastBreak"
						Else
							TakeTimeOff(GetTimeOffClock(1, 2))
							If mWorking.PlayerWithBall = 1 Then
								mWorking.PotentialAssistBy = 1
								mWorking.PlayerWithBall = 2
							Else
								mWorking.PotentialAssistBy = 2
								mWorking.PlayerWithBall = 1
							End If
							DisplayPBP("PressPass")
							mPossession.PlayFlag = "RunPress"
							mPossession.PressStage = 5
						End If
					End If
				ElseIf mPossession.PressStage = 3 Then
					TakeTimeOff(GetTimeOffClock(1, 2))

					If mWorking.PotentialAssistBy = 1 Then
						mWorking.PlayerWithBall = 2
					Else
						mWorking.PlayerWithBall = 1
					End If
					mWorking.PotentialAssistBy = 3
					DisplayPBP("PressPass")
					mPossession.PlayFlag = "RunPress"
					mPossession.PressStage = 7
				ElseIf mPossession.PressStage = 5 Then
					TakeTimeOff(GetTimeOffClock(2, 4))
					mWorking.BallPosition = 1
					mPossession.PlayFlag = "DetermineAction"
					DisplayPBP("BallUp")
					ContinuePossessionHere = True
					bDefReady = False
				End If
			ElseIf mPossession.DefenseSet = 9 Then
				If mPossession.PressStage = 1 Or mPossession.PressStage = 7 Then
					mWorking.FoulOnPlay = False
					TurnOver = False
					SwitchPossessionHere = False
					mPossession.PlayFlag = "RunPress"
					If mPossession.PressStage = 1 Then
						mPossession.PressStage = 2
					Else
						mPossession.PressStage = 4
					End If
				ElseIf mPossession.PressStage = 2 Or mPossession.PressStage = 4 Then
					j = 0
					For Check = 1 To 5
						j = j + mInGame(mWorking.Defenders, Check).Rating_DefenseAware(mPossession.DefenseSet)
					Next

					j = Int(j / 5) + 10
					If j > 90 Then j = 90

					i = RandomRange(1, 100)
					If i <= j Then
						Temp = CInt(Int(j / 2))
						i = RandomRange(1, 100)
						If i <= Temp Then
							i = RandomRange(1, 100)
							TakeTimeOff(GetTimeOffClock(1, 2))
							If mWorking.PlayerWithBall = 1 Then
								' In set 9 the long pass to player 4 or 5 (rolls 1 to 30) is never
								' checked for a steal and goes straight to stage 5. Only the swap
								' between the guards can be stolen.
								If i <= 30 Then
									mWorking.PotentialAssistBy = 1
									mWorking.PlayerWithBall = 4
									DisplayPBP("PressPass")
									mPossession.PlayFlag = "RunPress"
									mPossession.PressStage = 5
								Else
									mWorking.PotentialAssistBy = 1
									mWorking.PlayerWithBall = 2
									TurnOver = CheckForStolenPressPass(1, 2)
									If TurnOver = True Then
										TurnoverBall()
										NewPossession()
										mPossession.PlayResult = "PassStolen"
										' Only a roll of 90 or more (11%) turns a set 9 steal into
										' a fast break.
										If RandomRange(1, 100) >= 90 Then
											mPossession.PlayFlag = "FastBreak"
										Else
											mWorking.BallPosition = 1
											mPossession.PlayFlag = "ContinuePossession"
										End If
									Else
										mPossession.PlayFlag = "RunPress"
										mPossession.PressStage = 5
									End If
								End If
							Else
								If i <= 30 Then
									mWorking.PotentialAssistBy = 2
									mWorking.PlayerWithBall = 5
									DisplayPBP("PressPass")
									mPossession.PlayFlag = "RunPress"
									mPossession.PressStage = 5
								Else
									mWorking.PotentialAssistBy = 2
									mWorking.PlayerWithBall = 1
									TurnOver = CheckForStolenPressPass(2, 1)
									If TurnOver = True Then
										TurnoverBall()
										NewPossession()
										mPossession.PlayResult = "PassStolen"
										If RandomRange(1, 100) >= 90 Then
											mPossession.PlayFlag = "FastBreak"
										Else
											mWorking.BallPosition = 1
											mPossession.PlayFlag = "ContinuePossession"
										End If
									Else
										DisplayPBP("PressPass")
										mPossession.PlayFlag = "RunPress"
										mPossession.PressStage = 5
									End If
								End If
							End If
						Else
							i = RandomRange(1, 100)
							If i <= 40 And mPossession.PressStage = 2 Then
								TakeTimeOff(GetTimeOffClock(1, 2))
								mWorking.PotentialAssistBy = mWorking.PlayerWithBall
								mWorking.PlayerWithBall = 3
								DisplayPBP("PressPass")
								mPossession.PlayFlag = "RunPress"
								mPossession.PressStage = 3
							Else
								TakeTimeOff(GetTimeOffClock(1, 2))
								If mWorking.PlayerWithBall = 1 Then
									mWorking.PotentialAssistBy = 1
									mWorking.PlayerWithBall = 2
								Else
									mWorking.PotentialAssistBy = 2
									mWorking.PlayerWithBall = 1
								End If
								DisplayPBP("PressPass")
								mPossession.PlayFlag = "RunPress"
								mPossession.PressStage = 5
							End If
						End If
					Else
						' Here the share is 10% of the margin. Example: j = 70 gives Int(30 × 0.1)
						' = 3, so the chance is about 0.30 × 0.03 = 0.9%.
						Temp = CInt(Int((100 - j) * 0.1))
						i = RandomRange(1, 100)
						If i <= Temp Then
							TakeTimeOff(GetTimeOffClock(1, 2))
							If mWorking.PlayerWithBall = 1 Then
								mWorking.PotentialAssistBy = 1
								mWorking.PlayerWithBall = 2
							Else
								mWorking.PotentialAssistBy = 2
								mWorking.PlayerWithBall = 1
							End If
							DisplayPBP("PressPass")
							mPossession.PlayFlag = "PassStealFastBreak"
						Else
							TakeTimeOff(GetTimeOffClock(1, 2))
							If mWorking.PlayerWithBall = 1 Then
								mWorking.PotentialAssistBy = 1
								mWorking.PlayerWithBall = 2
							Else
								mWorking.PotentialAssistBy = 2
								mWorking.PlayerWithBall = 1
							End If
							DisplayPBP("PressPass")
							mPossession.PlayFlag = "RunPress"
							mPossession.PressStage = 5
						End If
					End If
				ElseIf mPossession.PressStage = 3 Then
					TakeTimeOff(GetTimeOffClock(1, 2))
					If mWorking.PotentialAssistBy = 1 Then
						mWorking.PlayerWithBall = 2
					Else
						mWorking.PlayerWithBall = 1
					End If
					mWorking.PotentialAssistBy = 3
					DisplayPBP("PressPass")
					mPossession.PlayFlag = "RunPress"
					mPossession.PressStage = 7
				ElseIf mPossession.PressStage = 5 Then
					TakeTimeOff(GetTimeOffClock(2, 4))
					mWorking.BallPosition = 1
					mPossession.PlayFlag = "DetermineAction"
					DisplayPBP("BallUp")
					ContinuePossessionHere = True
					bDefReady = False
				End If
			ElseIf mPossession.DefenseSet = 10 Then
				' Set 10 uses only stages 1, 2 and 5, so it has no player-3 route and no
				' re-arming. Its stage 1 also charges 4 to 6 seconds and announces BallUp before
				' the press starts.
				If mPossession.PressStage = 1 Then
					mWorking.FoulOnPlay = False
					TurnOver = False
					SwitchPossessionHere = False
					mPossession.PlayFlag = "RunPress"
					If mPossession.PressStage = 1 Then
						mPossession.PressStage = 2
					End If
					TakeTimeOff(GetTimeOffClock(4, 6))
					DisplayPBP("BallUp")
				ElseIf mPossession.PressStage = 2 Then
					' j is built just as in the other sets: the five ratings are averaged and
					' floored, 10 is added and the result is capped at 90.
					j = 0
					For Check = 1 To 5
						j = j + mInGame(mWorking.Defenders, Check).Rating_DefenseAware(mPossession.DefenseSet)
					Next

					j = Int(j / 5) + 10
					If j > 90 Then j = 90

					i = RandomRange(1, 100)
					If i <= j Then
						Temp = CInt(Int(j / 2))
						i = RandomRange(1, 100)
						If i <= Temp Then
							i = RandomRange(1, 100)
							TakeTimeOff(GetTimeOffClock(1, 2))
							If mWorking.PlayerWithBall = 1 Then
								' The roles are reversed here. Rolls 1 to 30 give a safe pass
								' between the guards, and higher rolls send the ball to player 4
								' with a steal check.
								If i <= 30 Then
									mWorking.PotentialAssistBy = 1
									mWorking.PlayerWithBall = 2
									DisplayPBP("PressPass")
									mPossession.PlayFlag = "RunPress"
									mPossession.PressStage = 5
								Else
									mWorking.PotentialAssistBy = 1
									mWorking.PlayerWithBall = 4
									TurnOver = CheckForStolenPressPass(1, 2)
									If TurnOver = True Then
										TurnoverBall()
										NewPossession()
										mPossession.PlayResult = "PassStolen"
										If RandomRange(1, 100) >= 90 Then
											mPossession.PlayFlag = "FastBreak"
										Else
											' Unlike every other set, a steal that is not a fast
											' break leaves BallPosition at 0, not 1.
											mWorking.BallPosition = 0
											mPossession.PlayFlag = "ContinuePossession"
										End If
									Else
										DisplayPBP("PressPass")
										mPossession.PlayFlag = "RunPress"
										mPossession.PressStage = 5
									End If
								End If
							Else
								If i <= 30 Then
									mWorking.PotentialAssistBy = 2
									mWorking.PlayerWithBall = 1
									DisplayPBP("PressPass")
									mPossession.PlayFlag = "RunPress"
									mPossession.PressStage = 5
								Else
									mWorking.PotentialAssistBy = 2
									mWorking.PlayerWithBall = 4
									TurnOver = CheckForStolenPressPass(2, 1)
									If TurnOver = True Then
										TurnoverBall()
										NewPossession()
										mPossession.PlayResult = "PassStolen"
										If RandomRange(1, 100) >= 90 Then
											mPossession.PlayFlag = "FastBreak"
										Else
											mWorking.BallPosition = 0
											mPossession.PlayFlag = "ContinuePossession"
										End If
									Else
										DisplayPBP("PressPass")
										mPossession.PlayFlag = "RunPress"
										mPossession.PressStage = 5
									End If

								End If
							End If
						Else
							' An engaged defense that does not trap always lets the guards swap
							' the ball and moves on to stage 5.
							TakeTimeOff(GetTimeOffClock(1, 2))
							If mWorking.PlayerWithBall = 1 Then
								mWorking.PotentialAssistBy = 1
								mWorking.PlayerWithBall = 2
							Else
								mWorking.PotentialAssistBy = 2
								mWorking.PlayerWithBall = 1
							End If
							DisplayPBP("PressPass")
							mPossession.PlayFlag = "RunPress"
							mPossession.PressStage = 5
						End If
					Else

						' With the defense not engaged, the share is 10% of the margin again. In
						' this set the pass that ends in PassStealFastBreak goes to player 4, not
						' to the other guard.
						Temp = CInt(Int((100 - j) * 0.1))
						i = RandomRange(1, 100)
						If i <= Temp Then
							TakeTimeOff(GetTimeOffClock(1, 2))
							If mWorking.PlayerWithBall = 1 Then
								mWorking.PotentialAssistBy = 1
								mWorking.PlayerWithBall = 4
							Else
								mWorking.PotentialAssistBy = 2
								mWorking.PlayerWithBall = 4
							End If
							DisplayPBP("PressPass")
							mPossession.PlayFlag = "PassStealFastBreak"
						Else
							TakeTimeOff(GetTimeOffClock(1, 2))
							If mWorking.PlayerWithBall = 1 Then
								mWorking.PotentialAssistBy = 1
								mWorking.PlayerWithBall = 2
							Else
								mWorking.PotentialAssistBy = 2
								mWorking.PlayerWithBall = 1
							End If
							DisplayPBP("PressPass")
							mPossession.PlayFlag = "RunPress"
							mPossession.PressStage = 5
						End If
					End If
				ElseIf mPossession.PressStage = 5 Then
					' Stage 5 in set 10 charges no clock and shows no BallUp, because stage 1
					' already did both.
					mWorking.BallPosition = 1
					mPossession.PlayFlag = "DetermineAction"
					ContinuePossessionHere = True
					bDefReady = False
				End If
			End If

			' Runs only after the ball was advanced. DefenseSet is picked again first, so the
			' tests below see the new value. If the ball is not with guard 1 and OffenseSet is 7
			' or less, the offense restarts at set 0, stage 1. Otherwise a new defense other than
			' 1 gets a new offense, and so does an OffenseSet above 7 facing DefenseSet 1. In any
			' other case OffenseSet is kept.
			If ContinuePossessionHere = True Then
				mPossession.DefenseSet = GetDefenseSet
				If mWorking.PlayerWithBall > 1 And mPossession.OffenseSet <= 7 Then
					mPossession.OffenseSet = 0
					mPossession.PlayStage = 1
				ElseIf mPossession.DefenseSet > 1 Then
					mPossession.OffenseSet = GetOffenseSet
				ElseIf mPossession.OffenseSet > 7 And mPossession.DefenseSet = 1 Then
					mPossession.OffenseSet = GetOffenseSet
				End If
			End If
		Else
			' The foul came before any press step, so PressStage does not change. The play costs 1
			' to 2 seconds and becomes a dead ball, and substitutions are checked before the
			' free-throw decision. That decision follows the same team-foul rules as the foul
			' branch in set 6.
			TakeTimeOff(GetTimeOffClock(1, 2))
			mWorking.IsDeadball = True
			CheckForSubs()
			If mWorking.Defenders = 0 And mWorking.TeamFoulsHome >= 7 Then
				mPossession.IsShootingFoul = True
				If mWorking.TeamFoulsHome < 10 Then
					mPossession.FoulShotsLeft = 11
				Else
					mPossession.FoulShotsLeft = 2
				End If
				mPossession.PlayFlag = "ShootFreeThrow"
			ElseIf mWorking.Defenders = 0 And mWorking.TeamFoulsHome < 7 Then
				mPossession.PlayFlag = "ContinuePossession"
			End If
			If mWorking.Defenders = 1 And mWorking.TeamFoulsAway >= 7 Then
				mPossession.IsShootingFoul = True
				If mWorking.TeamFoulsAway < 10 Then
					mPossession.FoulShotsLeft = 11
				Else
					mPossession.FoulShotsLeft = 2
				End If
				mPossession.PlayFlag = "ShootFreeThrow"
			ElseIf mWorking.Defenders = 1 And mWorking.TeamFoulsAway < 7 Then
				mPossession.PlayFlag = "ContinuePossession"
			End If
		End If

	End Sub
End Class
