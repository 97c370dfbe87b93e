' Decides, with weighted random rolls, whether the current play produces a defensive foul, an
' offensive foul or an injury, and writes the outcome into the shared game state. CheckForFoul
' handles defensive fouls: passes get one short roll, and other plays get a longer chain of
' multipliers. CheckForOffFoul charges the ball handler. CheckForInjury is reached from
' CheckForFoul only after a defensive foul on the ball handler. All three read and write the
' partial class's shared state (mWorking, mPossession, mInGame, mInGameStats, mRef), so
' Possession, Defenders, PlayerWithBall and BallPosition must already describe the current play. A
' called foul makes the ball dead, starts a new possession and raises player and team foul counts,
' with team fouls capped at ten.
Option Strict Off
Option Explicit On

Imports System.Media

Partial Public Class gamescreen
    Inherits ElectricUI.BasePageHandler
    Implements ElectricUI.ICustomPageBackground

	'Everything Game

	Public Function CheckForFoul(bDisplayNow As Boolean) As Boolean

		' FoulOnPlay is cleared first, so a previous play's foul never carries over. The function
		' returns True only when a defensive foul is charged. bDisplayNow controls only whether
		' the play-by-play line is shown here.
		mWorking.FoulOnPlay = False

		Dim intCounter As Integer
		Dim intPlayerCounter As Integer
		Dim blnRun As Boolean
		Dim intRoll As Integer
		Dim intDefenderLocation As Integer

		If mPossession.PlayerDecision = "Pass" Then

			' Pass fouls start from a base of 4, and the defender's discipline moves it by up to
			' three either way. For example, discipline 95 gives 1 and discipline 30 gives 7. The
			' defender in slot 1 gets a further -2.
			intRoll = 4
			intDefenderLocation = mWorking.DefenseLocation(mWorking.BallPosition)

			If mWorking.DefenseLocation(mWorking.BallPosition) = 0 Then intDefenderLocation = 0

			If intDefenderLocation > 0 Then
				If mInGame(mWorking.Defenders, intDefenderLocation).Rating_Discipline >= 90 Then
					intRoll = intRoll - 3
				ElseIf mInGame(mWorking.Defenders, intDefenderLocation).Rating_Discipline >= 80 And mInGame(mWorking.Defenders, intDefenderLocation).Rating_Discipline < 90 Then
					intRoll = intRoll - 2
				ElseIf mInGame(mWorking.Defenders, intDefenderLocation).Rating_Discipline >= 70 And mInGame(mWorking.Defenders, intDefenderLocation).Rating_Discipline < 80 Then
					intRoll = intRoll - 1
				ElseIf mInGame(mWorking.Defenders, intDefenderLocation).Rating_Discipline >= 60 And mInGame(mWorking.Defenders, intDefenderLocation).Rating_Discipline < 70 Then
					intRoll = intRoll - 0
				ElseIf mInGame(mWorking.Defenders, intDefenderLocation).Rating_Discipline >= 50 And mInGame(mWorking.Defenders, intDefenderLocation).Rating_Discipline < 60 Then
					intRoll = intRoll + 1
				ElseIf mInGame(mWorking.Defenders, intDefenderLocation).Rating_Discipline >= 40 And mInGame(mWorking.Defenders, intDefenderLocation).Rating_Discipline < 50 Then
					intRoll = intRoll + 2
				Else
					intRoll = intRoll + 3
				End If

				If intDefenderLocation = 1 Then
					intRoll = intRoll - 2
				End If
			Else
				intRoll = 0
			End If

			' When the defenders' IntFoul equals 1, the base is replaced by a much higher roll:
			' 100 in the last ten seconds, otherwise a random band that is lower for player 1. The
			' later adjustments still apply to it.
			If intDefenderLocation > 0 Then
				If mTeam(mWorking.Defenders).IntFoul = 1 Then
					If mWorking.Minutes = 0 And mWorking.Seconds <= 10 Then
						intRoll = 100
					ElseIf mWorking.Minutes = 0 And mWorking.Seconds <= 30 Then
						If mWorking.PlayerWithBall = 1 Then
							intRoll = RandomRange(50, 99)
						Else
							intRoll = RandomRange(90, 99)
						End If
					Else
						If mWorking.PlayerWithBall = 1 Then
							intRoll = RandomRange(25, 99)
						Else
							intRoll = RandomRange(75, 99)
						End If
					End If
				End If

				' Only a disciplined defender (65+) backs off when in foul trouble. The trouble
				' point is 2 fouls in the first half and 4 from the second half on.
				If mInGame(mWorking.Defenders, intDefenderLocation).Rating_Discipline >= 65 Then
					If mWorking.Half = 1 Then
						If mInGameStats(mWorking.Defenders, intDefenderLocation).Fouls >= 2 Then
							intRoll = intRoll - 1
						End If
					ElseIf mWorking.Half >= 2 Then
						If mInGameStats(mWorking.Defenders, intDefenderLocation).Fouls >= 4 Then
							intRoll = intRoll - 1
						End If
					End If
				End If

				' Deep ball positions (12 and up, except 14) add 2 and low positions (5 or less)
				' subtract 1. For example, discipline 75 (3) at position 8 (+1) gives 4, which is
				' about a 4-in-100 chance at the final draw.
				If mWorking.BallPosition <= 5 Then
					intRoll = intRoll - 1
				ElseIf mWorking.BallPosition >= 12 And mWorking.BallPosition <> 14 Then
					intRoll = intRoll + 2
				Else
					intRoll = intRoll + 1
				End If

				If mWorking.Minutes = 0 And mWorking.Seconds < 5 And mTeam(mWorking.Defenders).IntFoul <> 1 Then intRoll = 0

				' The roll is cut by 10% when the defenders' combined current and historical
				' prestige beats the offense's by 50 or more. Int truncates, so 4 becomes 3.
				If TeamList(mTeam(mWorking.Defenders).TeamID).CurrentPrestige + TeamList(mTeam(mWorking.Defenders).TeamID).HistoricalPrestige - TeamList(mTeam(mWorking.Possession).TeamID).CurrentPrestige - TeamList(mTeam(mWorking.Possession).TeamID).HistoricalPrestige >= 50 Then
					intRoll = Int(intRoll * 0.9)
				End If

				If RandomRange(1, 100) <= intRoll Then blnRun = True
			Else
				blnRun = False
			End If

			If blnRun = True Then
				mWorking.FoulOnPlay = True

				ResetShotClock(True)

				'Set deadball so that a foul call is tacked on to the end of the pass
				mWorking.IsDeadball = True
				mWorking.IsInbounds = False
				mWorking.IsTimeout = False
				mWorking.IsNewPossession = True
				mPossession.NewPlayStarted = True
			Else
				mWorking.FoulOnPlay = False
			End If
		Else

			'Pre-step 1: Determine Free Throw Bonus

			intRoll = RandomRange(1, 102)
			' Free throw attempts are totalled per side so that a team that has already shot many
			' free throws is less likely to be fouled again. A rostered player found in the
			' five-man lineup contributes in-game FTA. A player not in the lineup contributes
			' mStats FTA.
			Dim intBonusHome As Integer = 0
			Dim intBonusAway As Integer = 0
			Dim blnIsTeamInGame As Boolean

			For intPlayerCounter = 1 To mTeam(0).NumPlayers
				blnIsTeamInGame = False

				For intCounter = 1 To 5
					If mPlayers(0, intPlayerCounter).PlayerID = mInGame(0, intCounter).PlayerID Then
						blnIsTeamInGame = True
						intBonusHome = intBonusHome + mInGameStats(0, intCounter).FTA
					End If
				Next intCounter

				If blnIsTeamInGame = False Then intBonusHome = intBonusHome + mStats(0, intPlayerCounter).FTA
			Next intPlayerCounter

			For intPlayerCounter = 1 To mTeam(1).NumPlayers
				blnIsTeamInGame = False

				For intCounter = 1 To 5
					If mPlayers(1, intPlayerCounter).PlayerID = mInGame(1, intCounter).PlayerID Then
						blnIsTeamInGame = True
						intBonusAway = intBonusAway + mInGameStats(1, intCounter).FTA
					End If
				Next intCounter

				If blnIsTeamInGame = False Then intBonusAway = intBonusAway + mStats(1, intPlayerCounter).FTA
			Next intPlayerCounter

			' The skew applies only once the two sides total at least 10 attempts, and only when
			' one side has at least triple the other's. Example: the home team has the ball with
			' 12 attempts to 3, and a roll of 80 becomes 8. The reverse case multiplies by 1.25.
			If intBonusHome + intBonusAway >= 10 Then
				If mWorking.Possession = 0 Then
					If intBonusHome >= intBonusAway * 3 Then
						intRoll = Int(intRoll * 0.1)
					ElseIf intBonusAway >= intBonusHome * 3 Then
						intRoll = Int(intRoll * 1.25)
					End If
				Else
					If intBonusHome >= intBonusAway * 3 Then
						intRoll = Int(intRoll * 1.25)
					ElseIf intBonusAway >= intBonusHome * 3 Then
						intRoll = Int(intRoll * 0.1)
					End If
				End If
			End If

			' With BallPosition 0, the defender comes from the defensive set instead of the court
			' map. Set 6 uses the ball handler's DefendedBy. Set 7 maps player 1 to slot 3 and
			' player 2 to slot 2. Any other case leaves 0, which means no foul.
			If mWorking.BallPosition > 0 Then
				intDefenderLocation = mWorking.DefenseLocation(mWorking.BallPosition)

				If mWorking.DefenseLocation(mWorking.BallPosition) = 0 Then intDefenderLocation = 0
			Else
				intDefenderLocation = 0

				If mPossession.DefenseSet = 6 Then
					intDefenderLocation = mInGame(mWorking.Possession, mWorking.PlayerWithBall).DefendedBy
				ElseIf mPossession.DefenseSet = 7 Then
					If mWorking.PlayerWithBall = 1 Then
						intDefenderLocation = 3
					ElseIf mWorking.PlayerWithBall = 2 Then
						intDefenderLocation = 2
					End If
				End If
			End If

			If intDefenderLocation > 0 Then
				If mInGame(mWorking.Defenders, intDefenderLocation).Rating_Discipline >= 85 Then
					intRoll = Int(intRoll * 0.95)
				ElseIf mInGame(mWorking.Defenders, intDefenderLocation).Rating_Discipline >= 75 And mInGame(mWorking.Defenders, intDefenderLocation).Rating_Discipline < 85 Then
					intRoll = Int(intRoll * 0.975)
				ElseIf mInGame(mWorking.Defenders, intDefenderLocation).Rating_Discipline >= 65 And mInGame(mWorking.Defenders, intDefenderLocation).Rating_Discipline < 75 Then
					intRoll = Int(intRoll * 1)
				ElseIf mInGame(mWorking.Defenders, intDefenderLocation).Rating_Discipline >= 45 And mInGame(mWorking.Defenders, intDefenderLocation).Rating_Discipline < 65 Then
					intRoll = Int(intRoll * 1.025)
				Else
					intRoll = Int(intRoll * 1.05)
				End If
			Else
				'No one is defending, so ILLOGICALLY DON'T foul.
				intRoll = -1000
			End If

			' Every adjustment below needs a real defender. Without one, the else branch returns
			' False, whatever the -1000 roll above.
			If intDefenderLocation > 0 Then
				If mPossession.DefensePressure = 5 Then
					intRoll = intRoll + 4
				ElseIf mPossession.DefensePressure = 4 Then
					intRoll = intRoll + 2
				ElseIf mPossession.DefensePressure <= 2 Then
					intRoll = intRoll - 3
				End If

				' Defensive sets 2 to 5 take a flat 10 off when the ball is at position 12 or
				' lower. Sets 6 and up add 2.
				If mPossession.DefenseSet > 1 And mPossession.DefenseSet < 6 And mWorking.BallPosition <= 12 Then
					intRoll = intRoll - 10
				ElseIf mPossession.DefenseSet >= 6 Then
					intRoll = intRoll + 2
				End If

				If mWorking.BallPosition <= 5 Then
					intRoll = Int(intRoll * 0.8)
				ElseIf mWorking.BallPosition >= 12 And mWorking.BallPosition <> 14 Then
					intRoll = Int(intRoll * 1.2)
				Else
					intRoll = Int(intRoll * 1.05)
				End If

				' Fatigue adds (100 - energy) * 5 / 75. Assigning the Double to an Integer rounds
				' it. For example, energy 40 gives 300 / 75 = 4.
				intPlayerCounter = Int(100 - mInGame(mWorking.Defenders, intDefenderLocation).Rating_CurrentEnergy) * 5
				intPlayerCounter = intPlayerCounter / 75

				intRoll = intRoll + intPlayerCounter

				' A FoulRate of 10 is neutral. With 20, 3.5 is added before truncation, so 50
				' becomes 53.
				intRoll = Int(intRoll + ((mRef.FoulRate - 10) * 0.35))

				'Added for referees with favors
				If mWorking.Possession = 0 Then
					' Favor toward the team with the ball raises the chance of a foul on the
					' defense. The bonus is capped at +5, but a negative difference is added in
					' full.
					If mRef.HomeFavor - mRef.VisitorFavor > 5 Then
						intRoll = intRoll + 5
					Else
						intRoll = intRoll + (mRef.HomeFavor - mRef.VisitorFavor)
					End If
				Else
					If mRef.VisitorFavor - mRef.HomeFavor > 5 Then
						intRoll = intRoll + 5
					Else
						intRoll = intRoll + (mRef.VisitorFavor - mRef.HomeFavor)
					End If
				End If

				' With IntFoul 1, the roll is overwritten again after the multipliers: a sure 100
				' under five seconds, 80 to 99 in set 6, 50 to 99 for player 1, and 75 to 99
				' otherwise.
				If mTeam(mWorking.Defenders).IntFoul = 1 Then
					If mWorking.Minutes = 0 And mWorking.Seconds < 5 Then
						intRoll = 100
					ElseIf mPossession.DefenseSet = 6 Then
						intRoll = RandomRange(80, 99)
					ElseIf mWorking.PlayerWithBall = 1 Then
						intRoll = RandomRange(50, 99)
					Else
						intRoll = RandomRange(75, 99)
					End If
				End If

				' A defender with four or more fouls pulls back while HSeconds exceeds 30. Even a
				' forced 100 drops to 10.
				If mInGameStats(mWorking.Defenders, intDefenderLocation).Fouls >= 4 And mWorking.HSeconds > 30 Then
					If intRoll >= 100 Then
						intRoll = 10
					Else
						intRoll = Int(intRoll * 0.9)
					End If
				End If

				If mInGame(mWorking.Defenders, intDefenderLocation).Rating_Scoring >= 45 Then
					intRoll = Int(intRoll * 0.9)
				End If

				If mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Scoring >= 45 Then
					intRoll = Int(intRoll * 1.05)
				End If

				' Historical prestige gap, offense minus defense: 50+ gives x1.1, 30+ gives x1.05,
				' -50 or less gives x0.95, -30 or less gives x1.02, and anything between gives
				' x1.07.
				If TeamList(mTeam(mWorking.Possession).TeamID).HistoricalPrestige - TeamList(mTeam(mWorking.Defenders).TeamID).HistoricalPrestige >= 50 Then
					intRoll = Int(intRoll * 1.1)
				ElseIf TeamList(mTeam(mWorking.Possession).TeamID).HistoricalPrestige - TeamList(mTeam(mWorking.Defenders).TeamID).HistoricalPrestige >= 30 Then
					intRoll = Int(intRoll * 1.05)
				ElseIf TeamList(mTeam(mWorking.Possession).TeamID).HistoricalPrestige - TeamList(mTeam(mWorking.Defenders).TeamID).HistoricalPrestige <= -50 Then
					intRoll = Int(intRoll * 0.95)
				ElseIf TeamList(mTeam(mWorking.Possession).TeamID).HistoricalPrestige - TeamList(mTeam(mWorking.Defenders).TeamID).HistoricalPrestige <= -30 Then
					intRoll = Int(intRoll * 1.02)
				Else
					intRoll = Int(intRoll * 1.07)
				End If

				'Don't foul the last five seconds
				If mWorking.Minutes = 0 And mWorking.Seconds < 5 And mTeam(mWorking.Defenders).IntFoul <> 1 Then intRoll = 0

				' Halves past the second halve the roll unless the defenders have IntFoul 1.
				If mWorking.Half > 2 And mTeam(mWorking.Defenders).IntFoul <> 1 Then intRoll = Int(intRoll * 0.5)

				'Can't foul when the offense has a 20 point lead.

				If mWorking.Possession = 0 And mWorking.ScoreHome - mWorking.ScoreAway >= 20 Then
					intRoll = 0
				ElseIf mWorking.Possession = 1 And mWorking.ScoreAway - mWorking.ScoreHome >= 20 Then
					intRoll = 0
				End If

				' The fouled player's DrawFoul lowers the bar. With DrawFoul 60, any roll of 41 or
				' more is a foul. With DrawFoul 0, the roll must reach 101, which only IntFoul's
				' 100 plus later multipliers could approach.
				If intRoll >= 101 - mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_DrawFoul Then
					blnRun = True

					' The injury check runs only here, so CheckForInjury always looks at the
					' fouled ball handler.
					mInGame(mWorking.Possession, mWorking.PlayerWithBall).IsOutOfGame = CheckForInjury()

					If mInGame(mWorking.Possession, mWorking.PlayerWithBall).IsOutOfGame = True Then
						' The score is written away first, then home.
						DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">", "<b>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " will leave the game with an injury</b>", mWorking.ScoreAway & " - " & mWorking.ScoreHome)
						mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_CurrentEnergy = 0 'Force pick on the original player if injured.
						mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Endurance = 0
					End If

					mWorking.FoulOnPlay = True

					ResetShotClock(True)

					mWorking.IsDeadball = True
					mWorking.IsInbounds = False
					mWorking.IsTimeout = False
					mWorking.IsNewPossession = True
					mPossession.NewPlayStarted = True
				Else
					blnRun = False
					mWorking.FoulOnPlay = False
				End If
			Else
				blnRun = False
				mWorking.FoulOnPlay = False
			End If
		End If

		If blnRun = True Then
			' The foul is charged to the slot found above, so intDefenderLocation must still hold
			' that slot here.
			mInGameStats(mWorking.Defenders, intDefenderLocation).Fouls = mInGameStats(mWorking.Defenders, intDefenderLocation).Fouls + 1

			If mWorking.Defenders = 0 Then
				mWorking.TeamFoulsHome = mWorking.TeamFoulsHome + 1

				' Team fouls stop at 10. From the seventh, the other side's bonus flag is set, and
				' the fouled player and team are stored as the shooters.
				If mWorking.TeamFoulsHome > 10 Then mWorking.TeamFoulsHome = 10
				If mWorking.TeamFoulsHome >= 7 Then
					mWorking.BonusAway = True
					ShootingPlayer = mWorking.PlayerWithBall
					ShootingTeam = mWorking.Possession
				End If
			Else
				mWorking.TeamFoulsAway = mWorking.TeamFoulsAway + 1

				If mWorking.TeamFoulsAway > 10 Then mWorking.TeamFoulsAway = 10
				If mWorking.TeamFoulsAway >= 7 Then
					mWorking.BonusHome = True
					ShootingPlayer = mWorking.PlayerWithBall
					ShootingTeam = mWorking.Possession
				End If
			End If

			' The fouling slot is copied into the shared intDefender before the play-by-play call.
			intDefender = intDefenderLocation

			If bDisplayNow = True Then DisplayPBP("Foul")
		End If

		Return blnRun
	End Function

	''' <summary>
	''' Offensive fouls start from a draw between 1 and 97 and are charged to the ball handler. A
	''' foul needs a defender at the ball's position. Without one, the roll starts at -1000 and
	''' cannot reach the bar.
	''' </summary>
	Public Function CheckForOffFoul() As Boolean
		Dim blnRun As Boolean
		Dim intRoll As Integer = RandomRange(1, 97)
		Dim intEnergy As Integer

		Dim mPredictedDefense = mWorking.DefenseLocation(mWorking.BallPosition)

		mWorking.FoulOnPlay = False

		If mPredictedDefense > 0 Then
			If mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Discipline >= 85 Then
				intRoll = Int(intRoll * 0.85)
			ElseIf mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Discipline >= 70 And mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Discipline < 85 Then
				intRoll = Int(intRoll * 0.9)
			ElseIf mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Discipline >= 60 And mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Discipline < 70 Then
				intRoll = Int(intRoll * 1)
			ElseIf mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Discipline >= 45 And mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Discipline < 60 Then
				intRoll = Int(intRoll * 1.025)
			Else
				intRoll = Int(intRoll * 1.05)
			End If
		Else
			intRoll = -1000
		End If

		' Fatigue counts more heavily here than for defenders, using /50 instead of /75. For
		' example, energy 40 gives 300 / 50 = 6.
		intEnergy = Int(100 - mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_CurrentEnergy) * 5
		intEnergy = intEnergy / 50

		intRoll = intRoll + intEnergy

		' Int is applied to the referee term alone, so FoulRate 20 adds Int(3.5) = 3.
		intRoll = intRoll + Int((mRef.FoulRate - 10) * 0.35)

		If mWorking.Possession = 0 Then
			' The Math.Min cap allows at most 5 to be subtracted for a favoured offense. A
			' negative favor difference is subtracted in full, which raises the roll.
			intRoll = intRoll - Math.Min(mRef.HomeFavor - mRef.VisitorFavor, 5)
		Else
			intRoll = intRoll - Math.Min(mRef.VisitorFavor - mRef.HomeFavor, 5)
		End If

		' The 35% cut applies only at exactly four fouls, not at five or more.
		If mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Fouls = 4 Then
			intRoll = Int(intRoll * 0.65)
		End If

		' High scorers (85+) get a further 15% off.
		If mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_Scoring >= 85 Then
			intRoll = Int(intRoll * 0.85)
		End If

		' There is no IntFoul exception here: no offensive foul in the last five seconds.
		If mWorking.Minutes = 0 And mWorking.Seconds < 5 Then
			intRoll = 0
		End If

		' The bar is 100 minus a tenth of the defender's Rating_Defender. For example, a rating of
		' 80 needs a roll of 92 or more, which the 1 to 97 draw rarely reaches without fatigue or
		' referee help.
		If intRoll >= 100 - (mInGame(mWorking.Defenders, mPredictedDefense).Rating_Defender / 10) Then
			blnRun = True
			mWorking.FoulOnPlay = True

			ResetShotClock(True)

			'Set deadball so that a foul call is tacked on to the end of the pass
			mWorking.IsDeadball = True
			mWorking.IsInbounds = False
			mWorking.IsTimeout = False
			mWorking.IsNewPossession = True
			mPossession.NewPlayStarted = True
		Else
			blnRun = False
			mWorking.FoulOnPlay = False
		End If

		If blnRun = True Then
			mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Fouls = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Fouls + 1

			' Offensive fouls add to the offense's team total with the same cap of 10, but never
			' set a bonus flag.
			If mWorking.Possession = 0 Then
				mWorking.TeamFoulsHome = mWorking.TeamFoulsHome + 1

				If mWorking.TeamFoulsHome > 10 Then mWorking.TeamFoulsHome = 10
			Else
				mWorking.TeamFoulsAway = mWorking.TeamFoulsAway + 1

				If mWorking.TeamFoulsAway > 10 Then mWorking.TeamFoulsAway = 10
			End If

			intDefender = mPredictedDefense

			' Unlike CheckForFoul, this always shows the play-by-play line.
			DisplayPBP("OffFoul")
		End If

		Return blnRun
	End Function

	''' <summary>
	''' Injury odds for the ball handler are set by durability as a one-in-N chance: N is 650 at
	''' 80+, 450, 300, 180, and 80 below 20. N is then scaled by the league's injury factor.
	''' </summary>
	Public Function CheckForInjury() As Boolean
		Dim blnRun As Boolean
		Dim intRoll As Integer

		'10/2012: Version 7.0: New, more balanced system of checking for injuries.
		If mInGame(mWorking.Possession, mWorking.PlayerWithBall).Durability >= 80 Then
			intRoll = 650
		ElseIf mInGame(mWorking.Possession, mWorking.PlayerWithBall).Durability >= 60 And mInGame(mWorking.Possession, mWorking.PlayerWithBall).Durability < 80 Then
			intRoll = 450
		ElseIf mInGame(mWorking.Possession, mWorking.PlayerWithBall).Durability >= 40 And mInGame(mWorking.Possession, mWorking.PlayerWithBall).Durability < 60 Then
			intRoll = 300
		ElseIf mInGame(mWorking.Possession, mWorking.PlayerWithBall).Durability >= 20 And mInGame(mWorking.Possession, mWorking.PlayerWithBall).Durability < 40 Then
			intRoll = 180
		Else
			intRoll = 80
		End If

		' Dividing by InjuryFactor / 100 shrinks N as the factor grows. With durability 70 and
		' factor 150, 450 becomes 300. A factor of 0 or less turns injuries off and avoids
		' dividing by zero.
		If League.InjuryFactor > 0 Then

			intRoll = Int(intRoll / (League.InjuryFactor / 100))

			' Only a draw of exactly 1 counts as an injury, and the play-by-play line is shown
			' immediately, before CheckForFoul shows its own message.
			If RandomRange(1, intRoll) = 1 Then
				blnRun = True
				DisplayPBP("Injury")
			Else
				blnRun = False
			End If
		Else
			blnRun = False
		End If

		Return blnRun

	End Function

End Class
