' Records the end of a game for both sides, with team 0 as home and 1 as away, and players indexed
' from 1 to NumPlayers in mTeam, mPlayers and mStats. AddTMStats folds each player's box score
' into the Stats table of g_miscDB, either updating an existing row or inserting a new one. It
' then passes the database and the tournament file path to BackupAndClean. UpdatePlayerIntangibles
' works on the PlayerList entries: it lowers long-term attitude for players who sat through a
' loss, may file an incident email to a human coach, shifts immediate attitude by result and
' playing time, and clamps both values at the end.
Imports ElectricUI
Imports ElectricUI.Au.DataAccess

Partial Public Class gamescreen
	Inherits BasePageHandler
	Implements ICustomPageBackground

	''' <summary>
	''' Runs once per game. For each team and each player it checks Stats for the player's row and
	''' builds parameters for one of two statements: an UPDATE that adds this game's numbers to the
	''' stored totals, or an INSERT that starts new totals. It runs that statement before moving to
	''' the next player.
	''' </summary>
	Private Sub AddTMStats()

		Dim params As New List(Of insertParameterSQLite)(0)
		Dim sql As String
		Dim recs As List(Of Dictionary(Of String, Object)) = New List(Of Dictionary(Of String, Object))
		Dim exists As Boolean

		' Team 0 = Home, 1 = Away

		For team = 0 To 1
			For idx = 1 To mTeam(team).NumPlayers

				' Reloaded for every player rather than once, so the scan sees rows inserted
				' earlier in this same loop.
				recs = g_miscDB.loadDataListSQL("SELECT * FROM Stats")

				exists = False
				' There is no early exit: the whole table is scanned, and exists ends True if any
				' row carries this PlayerID.
				For Each row In recs
					If row("PlayerID") = mPlayers(team, idx).PlayerID Then
						exists = True
					End If
				Next

				' A fresh list per player, so parameters from the previous player's statement
				' never carry over.
				params = New List(Of insertParameterSQLite)(0)

				If exists Then
					' Only the first matching row is read; its totals are the base to which this
					' game is added.
					recs = g_miscDB.loadDataListSQL("SELECT * FROM Stats WHERE PlayerID = " & mStats(team, idx).PlayerID)
					' Games started accumulate whether or not the player got on the floor, so GS
					' is added before the SecondsPlayed check.
					params.Add(New insertParameterSQLite With {.name = "@GS", .value = recs(0)("GS") + mStats(team, idx).GamesStarted})
					' Any playing time at all counts as one game.
					If mStats(team, idx).SecondsPlayed > 0 Then
						params.Add(New insertParameterSQLite With {.name = "@G", .value = recs(0)("G") + 1})
						' Minutes are whole minutes rounded down by Int, with a floor of one for
						' anyone who played. For 150 seconds, Int(2.5) adds 2; for 45 seconds or
						' exactly 60, the Else branch adds 1.
						If mStats(team, idx).SecondsPlayed > 60 Then
							params.Add(New insertParameterSQLite With {.name = "@Minutes", .value = recs(0)("Minutes") + Int(mStats(team, idx).SecondsPlayed / 60)})
						Else
							params.Add(New insertParameterSQLite With {.name = "@Minutes", .value = recs(0)("Minutes") + 1})
						End If
						params.Add(New insertParameterSQLite With {.name = "@FGA", .value = recs(0)("FGA") + mStats(team, idx).FGA})
						params.Add(New insertParameterSQLite With {.name = "@FGM", .value = recs(0)("FGM") + mStats(team, idx).FGM})
						params.Add(New insertParameterSQLite With {.name = "@FTA", .value = recs(0)("FTA") + mStats(team, idx).FTA})
						params.Add(New insertParameterSQLite With {.name = "@FTM", .value = recs(0)("FTM") + mStats(team, idx).FTM})
						params.Add(New insertParameterSQLite With {.name = "@FG3PA", .value = recs(0)("FG3PA") + mStats(team, idx).FGA3})
						params.Add(New insertParameterSQLite With {.name = "@FG3PM", .value = recs(0)("FG3PM") + mStats(team, idx).FGM3})
						params.Add(New insertParameterSQLite With {.name = "@Points", .value = recs(0)("Points") + mStats(team, idx).Points})
						params.Add(New insertParameterSQLite With {.name = "@Assists", .value = recs(0)("Assists") + mStats(team, idx).Assists})
						params.Add(New insertParameterSQLite With {.name = "@ORebs", .value = recs(0)("ORebs") + mStats(team, idx).ORebs})
						params.Add(New insertParameterSQLite With {.name = "@DRebs", .value = recs(0)("DRebs") + mStats(team, idx).DRebs})
						params.Add(New insertParameterSQLite With {.name = "@Steals", .value = recs(0)("Steals") + mStats(team, idx).Steals})
						params.Add(New insertParameterSQLite With {.name = "@Blocks", .value = recs(0)("Blocks") + mStats(team, idx).Blocks})
						params.Add(New insertParameterSQLite With {.name = "@Turnovers", .value = recs(0)("Turnovers") + mStats(team, idx).Turnovers})
					Else
						' The UPDATE names every column, so a player who did not play still needs
						' each parameter; these pass the stored totals through unchanged.
						params.Add(New insertParameterSQLite With {.name = "@G", .value = recs(0)("G")})
						params.Add(New insertParameterSQLite With {.name = "@Minutes", .value = recs(0)("Minutes")})
						params.Add(New insertParameterSQLite With {.name = "@FGA", .value = recs(0)("FGA")})
						params.Add(New insertParameterSQLite With {.name = "@FGM", .value = recs(0)("FGM")})
						params.Add(New insertParameterSQLite With {.name = "@FTA", .value = recs(0)("FTA")})
						params.Add(New insertParameterSQLite With {.name = "@FTM", .value = recs(0)("FTM")})
						params.Add(New insertParameterSQLite With {.name = "@FG3PA", .value = recs(0)("FG3PA")})
						params.Add(New insertParameterSQLite With {.name = "@FG3PM", .value = recs(0)("FG3PM")})
						params.Add(New insertParameterSQLite With {.name = "@Points", .value = recs(0)("Points")})
						params.Add(New insertParameterSQLite With {.name = "@Assists", .value = recs(0)("Assists")})
						params.Add(New insertParameterSQLite With {.name = "@ORebs", .value = recs(0)("ORebs")})
						params.Add(New insertParameterSQLite With {.name = "@DRebs", .value = recs(0)("DRebs")})
						params.Add(New insertParameterSQLite With {.name = "@Steals", .value = recs(0)("Steals")})
						params.Add(New insertParameterSQLite With {.name = "@Blocks", .value = recs(0)("Blocks")})
						params.Add(New insertParameterSQLite With {.name = "@Turnovers", .value = recs(0)("Turnovers")})
					End If

					params.Add(New insertParameterSQLite With {.name = "@PlayerID", .value = mStats(team, idx).PlayerID})
					' Both branches use the same column set. Adding a stat means adding it to the
					' UPDATE text, both UPDATE parameter branches, the INSERT text and both INSERT
					' branches.
					sql = "UPDATE Stats SET GS = @GS, G = @G, Minutes = @Minutes, FGA = @FGA, FGM = @FGM, FTA = @FTA, FTM = @FTM, FG3PA = @FG3PA, FG3PM = @FG3PM, Points = @Points, Assists = @Assists, ORebs = @ORebs, DRebs = @DRebs, Steals = @Steals, Blocks = @Blocks, Turnovers = @Turnovers WHERE PLayerID = @PlayerID"
				Else
					' Identity and display fields are set only when the row is created, from the
					' player's first and last name and the team's SchoolName; later games update
					' the numbers alone.
					params.Add(New insertParameterSQLite With {.name = "@PlayerID", .value = mPlayers(team, idx).PlayerID})
					params.Add(New insertParameterSQLite With {.name = "@PlayerName", .value = mPlayers(team, idx).FirstName + " " + mPlayers(team, idx).LastName})
					params.Add(New insertParameterSQLite With {.name = "@Team", .value = mTeam(team).SchoolName})
					params.Add(New insertParameterSQLite With {.name = "@GS", .value = mStats(team, idx).GamesStarted})
					If mStats(team, idx).SecondsPlayed > 0 Then
						' The same rules as the update path, but starting from zero: G is 1, and
						' minutes follow the Int(seconds / 60) rule with a one-minute floor.
						params.Add(New insertParameterSQLite With {.name = "@G", .value = 1})
						If mStats(team, idx).SecondsPlayed > 60 Then
							params.Add(New insertParameterSQLite With {.name = "@Minutes", .value = Int(mStats(team, idx).SecondsPlayed / 60)})
						Else
							params.Add(New insertParameterSQLite With {.name = "@Minutes", .value = 1})
						End If
						params.Add(New insertParameterSQLite With {.name = "@FGA", .value = mStats(team, idx).FGA})
						params.Add(New insertParameterSQLite With {.name = "@FGM", .value = mStats(team, idx).FGM})
						params.Add(New insertParameterSQLite With {.name = "@FTA", .value = mStats(team, idx).FTA})
						params.Add(New insertParameterSQLite With {.name = "@FTM", .value = mStats(team, idx).FTM})
						params.Add(New insertParameterSQLite With {.name = "@FG3PA", .value = mStats(team, idx).FGA3})
						params.Add(New insertParameterSQLite With {.name = "@FG3PM", .value = mStats(team, idx).FGM3})
						params.Add(New insertParameterSQLite With {.name = "@Points", .value = mStats(team, idx).Points})
						params.Add(New insertParameterSQLite With {.name = "@Assists", .value = mStats(team, idx).Assists})
						params.Add(New insertParameterSQLite With {.name = "@ORebs", .value = mStats(team, idx).ORebs})
						params.Add(New insertParameterSQLite With {.name = "@DRebs", .value = mStats(team, idx).DRebs})
						params.Add(New insertParameterSQLite With {.name = "@Steals", .value = mStats(team, idx).Steals})
						params.Add(New insertParameterSQLite With {.name = "@Blocks", .value = mStats(team, idx).Blocks})
						params.Add(New insertParameterSQLite With {.name = "@Turnovers", .value = mStats(team, idx).Turnovers})
					Else
						' A rostered player with no playing time still gets a row, with GS as
						' computed above and every other stat zero.
						params.Add(New insertParameterSQLite With {.name = "@G", .value = 0})
						params.Add(New insertParameterSQLite With {.name = "@Minutes", .value = 0})
						params.Add(New insertParameterSQLite With {.name = "@FGA", .value = 0})
						params.Add(New insertParameterSQLite With {.name = "@FGM", .value = 0})
						params.Add(New insertParameterSQLite With {.name = "@FTA", .value = 0})
						params.Add(New insertParameterSQLite With {.name = "@FTM", .value = 0})
						params.Add(New insertParameterSQLite With {.name = "@FG3PA", .value = 0})
						params.Add(New insertParameterSQLite With {.name = "@FG3PM", .value = 0})
						params.Add(New insertParameterSQLite With {.name = "@Points", .value = 0})
						params.Add(New insertParameterSQLite With {.name = "@Assists", .value = 0})
						params.Add(New insertParameterSQLite With {.name = "@ORebs", .value = 0})
						params.Add(New insertParameterSQLite With {.name = "@DRebs", .value = 0})
						params.Add(New insertParameterSQLite With {.name = "@Steals", .value = 0})
						params.Add(New insertParameterSQLite With {.name = "@Blocks", .value = 0})
						params.Add(New insertParameterSQLite With {.name = "@Turnovers", .value = 0})
					End If

					sql = "INSERT INTO Stats (PlayerID, PlayerName, Team, GS, G, Minutes, FGA, FGM, FTA, FTM, FG3PA, FG3PM, Points, Assists, ORebs, DRebs, Steals, Blocks, Turnovers) VALUES (@PlayerID, @PlayerName, @Team, @GS, @G, @Minutes, @FGA, @FGM, @FTA, @FTM, @FG3PA, @FG3PM, @Points, @Assists, @ORebs, @DRebs, @Steals, @Blocks, @Turnovers)"
				End If
				' One call serves both statements; sql and params are whichever branch was just
				' built.
				g_miscDB.preparedInsert(sql, params, Nothing)
			Next
		Next

		' Called once, after both teams' players are written, with g_miscDB and a tournament path
		' built from the application directory and TMFile.
		BackupAndClean(g_miscDB, My.Application.Info.DirectoryPath & "/app/disk/tournaments/" & TMFile)

	End Sub

	''' <summary>
	''' Two attitude values change per player. AttitudeT falls through incidents when a player sat
	''' through a loss, and AttitudeC moves with the result and playing time. Any incident email
	''' goes to the head coach's own database.
	''' </summary>
	Private Sub UpdatePlayerIntangibles()

		' Called at the end of a game to update player attributes around attitude.
		'
		' All of these measurements happen after a team's game. Be
		' sure to include a day and type filter in any query against
		' the emails table.
		'
		' 2024-11-25	version 12 was changed to include immediate attitude and longer term internal thought.
		'				this affects player personality and any value that relies on that measurement
		'				(such as chemistry which male make more sense).

		Dim i, j, avgMin, resMod, teamLead As Integer
		' True when this player's team lost and he played fewer seconds than avgMin.
		Dim screwOver As Boolean
		Dim params As New List(Of insertParameterSQLite)(0)
		Dim sql As String
		Dim jsMessage As String

		'	Team 0 = home, 1 = away

		For team = 0 To 1
			For idx = 1 To mTeam(team).NumPlayers

				' Members inside the With refer to this player's PlayerList entry; players with
				' Credits under 200 skip all of it.
				With PlayerList.Item(mPlayers(team, idx).PlayerID)

					' First, lets set the minimum amount of minutes a player HAS to play to
					' avoid attitude loss and maybe gain attitude as these minutes actually
					' translate to playing time.

					If .Credits >= 200 Then
						' avgMin is the number of seconds a player must reach, scaled by
						' PlayingTime: 80 and up needs 1800, 60 to 79 needs 1200, 40 to 59 needs
						' 600, 20 to 39 needs 300, and anything lower needs 0. A PlayingTime of 65
						' therefore expects 1200 seconds.
						If .PlayingTime >= 80 Then
							avgMin = 1800
						ElseIf .PlayingTime >= 60 And .PlayingTime < 80 Then
							avgMin = 1200
						ElseIf .PlayingTime >= 40 And .PlayingTime < 60 Then
							avgMin = 600
						ElseIf .PlayingTime >= 20 And .PlayingTime < 40 Then
							avgMin = 300
						Else
							avgMin = 0
						End If

						' With avgMin forced to 0 for an injured player, no nonnegative playing
						' time falls short of the target.
						If .InjuryID > 0 Then
							avgMin = 0
						End If

						' Reset for each player, since it is declared once for the whole method.
						screwOver = False

						' A loss here means strictly fewer points; a tie does not set screwOver.
						If team = 0 Then
							If mWorking.ScoreHome < mWorking.ScoreAway Then
								'game lost
								If mStats(team, idx).SecondsPlayed < avgMin Then
									screwOver = True
								End If
							End If
						ElseIf mWorking.ScoreAway < mWorking.ScoreHome Then
							'game lost
							If mStats(team, idx).SecondsPlayed < avgMin Then
								screwOver = True
							End If
						End If

						' The comparison player is the PlayerID that GetSubMatrix returns for this
						' player's Position and 1; a player who is that entry himself is skipped.
						If screwOver Then
							'use coaching influence against them
							If Not mPlayers(team, idx).PlayerID = TeamList.Item(mTeam(team).TeamID).GetSubMatrix(mPlayers(team, idx).Position, 1) Then
								' Matching Destiny takes the harsher path without a roll. This
								' player's AttitudeT drops to Int(x * 0.93) - 10 and the other
								' player's to Int(x * 0.93); from 50 each, that gives 36 and 46.
								If .Destiny = PlayerList.Item(TeamList.Item(mTeam(team).TeamID).GetSubMatrix(mPlayers(team, idx).Position, 1)).Destiny Then
									.AttitudeT = Int(.AttitudeT * 0.93) - 10
									PlayerList.Item(TeamList.Item(mTeam(team).TeamID).GetSubMatrix(mPlayers(team, idx).Position, 1)).AttitudeT = Int(PlayerList.Item(TeamList.Item(mTeam(team).TeamID).GetSubMatrix(mPlayers(team, idx).Position, 1)).AttitudeT * 0.93)
									' The email is written only when the team is HumanOwned and
									' its coach at GetCoachID(1) IsHuman; the toast also needs
									' that coach to be UserLoaded.
									If TeamList.Item(mTeam(team).TeamID).HumanOwned And CoachList.Item(TeamList.Item(mTeam(team).TeamID).GetCoachID(1)).IsHuman Then
										If UserLoaded = TeamList.Item(mTeam(team).TeamID).GetCoachID(1) Then
											jsMessage = "You have a team incident email that needs handling in your inbox!"
											' jsMessage is spliced inside single quotes in the
											' script, so its text must stay free of apostrophes.
											g_webUI.executeJavaScript("_e.include.incidentnotifyToast('" & jsMessage & "')")
										End If

										params = New List(Of insertParameterSQLite)(0)
										' The sender is named from the coach at GetCoachID(2),
										' while CoachID and TeamID point at the coach at
										' GetCoachID(1), who receives the email.
										params.Add(New insertParameterSQLite With {.name = "@From", .value = "Coach " + CoachList.Item(TeamList.Item(mTeam(team).TeamID).GetCoachID(2)).GetLastName})
										params.Add(New insertParameterSQLite With {.name = "@Subject", .value = "Post Game Incident Report"})
										params.Add(New insertParameterSQLite With {.name = "@Message", .value = "I think you need to know about something that happened after you left the locker room. Apparently " & PlayerList.Item(mPlayers(team, idx).PlayerID).GetFirstName & " " & PlayerList.Item(mPlayers(team, idx).PlayerID).GetLastName & " started yelling at " & PlayerList.Item(TeamList.Item(mTeam(team).TeamID).GetSubMatrix(mPlayers(team, idx).Position, 1)).GetFirstName & " " & PlayerList.Item(TeamList.Item(mTeam(team).TeamID).GetSubMatrix(mPlayers(team, idx).Position, 1)).GetLastName & ". He accused him of costing us this game and claimed he could do a far better job if given the chance. I'll leave it up to you to handle this one but be careful, this probably won't be the only instance like this.<br><br>" & PlayerList.Item(mPlayers(team, idx).PlayerID).GetFirstName & " " & PlayerList.Item(mPlayers(team, idx).PlayerID).GetLastName & "'s attitude towards his teammates has dropped because of this incident."})
										params.Add(New insertParameterSQLite With {.name = "@Day", .value = League.GameDate})
										params.Add(New insertParameterSQLite With {.name = "@CoachID", .value = TeamList.Item(mTeam(team).TeamID).GetCoachID(1)})
										' ActionNeeded 1 with ActionTaken and Read at 0 stores the
										' email as open and unread, with Type incident3 and Day
										' set to League.GameDate.
										params.Add(New insertParameterSQLite With {.name = "@ActionNeeded", .value = 1})
										params.Add(New insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
										params.Add(New insertParameterSQLite With {.name = "@Read", .value = 0})
										params.Add(New insertParameterSQLite With {.name = "@Player", .value = 0})
										params.Add(New insertParameterSQLite With {.name = "@TeamID", .value = CoachList.Item(TeamList.Item(mTeam(team).TeamID).GetCoachID(1)).TeamID})
										params.Add(New insertParameterSQLite With {.name = "@Type", .value = "incident3"})

										sql = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
										' Each coach has a separate database in g_ownerDB, indexed
										' by his CoachID converted with CShort.
										g_ownerDB(CShort(CoachList.Item(TeamList.Item(mTeam(team).TeamID).GetCoachID(1)).CoachID)).preparedInsert(sql, params, Nothing)

										' The sound plays only when the receiving coach is
										' League.CoachLoaded.
										If CoachList.Item(TeamList.Item(mTeam(team).TeamID).GetCoachID(1)).CoachID = League.CoachLoaded Then
											PlayNonLoopSound("app\sound\email.wav")
										End If
									End If
								Else
									' Without matching Destiny, the drop depends on a roll against
									' the two players' combined Personality. With Personalities of
									' 40 and 30, teamLead is 70 and resMod must exceed 170. If
									' RandomRange stays within 1 to 200, a teamLead of 100 or more
									' never triggers it.
									teamLead = .Personality + PlayerList.Item(TeamList.Item(mTeam(team).TeamID).GetSubMatrix(mPlayers(team, idx).Position, 1)).Personality
									resMod = RandomRange(1, 200)
									If resMod > teamLead + 100 Then
										' This path lowers only this player's AttitudeT, by 7
										' percent rounded down, with no flat deduction and no
										' change to the other player.
										.AttitudeT = Int(.AttitudeT * 0.93)
										If TeamList.Item(mTeam(team).TeamID).HumanOwned And CoachList.Item(TeamList.Item(mTeam(team).TeamID).GetCoachID(1)).IsHuman Then
											If UserLoaded = TeamList.Item(mTeam(team).TeamID).GetCoachID(1) Then
												jsMessage = "You have a team incident email that needs handling in your inbox!"
												g_webUI.executeJavaScript("_e.include.incidentnotifyToast('" & jsMessage & "')")
											End If

											' The email fields match the Destiny case; only the
											' message text differs.
											params = New List(Of insertParameterSQLite)(0)
											params.Add(New insertParameterSQLite With {.name = "@From", .value = "Coach " + CoachList.Item(TeamList.Item(mTeam(team).TeamID).GetCoachID(2)).GetLastName})
											params.Add(New insertParameterSQLite With {.name = "@Subject", .value = "Post Game Incident Report"})
											params.Add(New insertParameterSQLite With {.name = "@Message", .value = "I think you need to know about something that happened after you left the locker room. A couple of the guys came to me and said that " & PlayerList.Item(mPlayers(team, idx).PlayerID).GetFirstName & " " & PlayerList.Item(mPlayers(team, idx).PlayerID).GetLastName & " was mouthing off about " & PlayerList.Item(TeamList.Item(mTeam(team).TeamID).GetSubMatrix(mPlayers(team, idx).Position, 1)).GetFirstName & " " & PlayerList.Item(TeamList.Item(mTeam(team).TeamID).GetSubMatrix(mPlayers(team, idx).Position, 1)).GetLastName & ". He was saying the usual stuff about how you don't like him and we would be so much better if you played him instead. I'll leave it up to you to handle this one but be careful, this probably won't be the only instance like this.<br><br>" & PlayerList.Item(mPlayers(team, idx).PlayerID).GetFirstName & " " & PlayerList.Item(mPlayers(team, idx).PlayerID).GetLastName & "'s attitude towards his teammates has dropped because of this incident."})
											params.Add(New insertParameterSQLite With {.name = "@Day", .value = League.GameDate})
											params.Add(New insertParameterSQLite With {.name = "@CoachID", .value = TeamList.Item(mTeam(team).TeamID).GetCoachID(1)})
											params.Add(New insertParameterSQLite With {.name = "@ActionNeeded", .value = 1})
											params.Add(New insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
											params.Add(New insertParameterSQLite With {.name = "@Read", .value = 0})
											params.Add(New insertParameterSQLite With {.name = "@Player", .value = 0})
											params.Add(New insertParameterSQLite With {.name = "@TeamID", .value = CoachList.Item(TeamList.Item(mTeam(team).TeamID).GetCoachID(1)).TeamID})
											params.Add(New insertParameterSQLite With {.name = "@Type", .value = "incident3"})

											sql = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
											g_ownerDB(CShort(CoachList.Item(TeamList.Item(mTeam(team).TeamID).GetCoachID(1)).CoachID)).preparedInsert(sql, params, Nothing)

											If CoachList.Item(TeamList.Item(mTeam(team).TeamID).GetCoachID(1)).CoachID = League.CoachLoaded Then
												PlayNonLoopSound("app\sound\email.wav")
											End If
										End If
									End If
								End If
							End If
						End If

						' This next section checks wether or not we adjust a player's
						' immediate attitude based on wether or not they played well,
						' win or lose.

						i = 0

						' i is the change to AttitudeC, and it stays 0 for an injured player. On a
						' win, enough seconds with AttitudeC under 100 give RandomRange(0, 1) + 1,
						' too few seconds give RandomRange(0, 1) - 1, and enough seconds at 100
						' give 0.
						If .InjuryID = 0 Then
							If team = 0 Then
								If mWorking.ScoreHome > mWorking.ScoreAway Then
									'home team won the game
									If mStats(team, idx).SecondsPlayed >= avgMin And .AttitudeC < 100 Then
										i = RandomRange(0, 1) + 1
									Else
										If mStats(team, idx).SecondsPlayed < avgMin Then
											i = RandomRange(0, 1) - 1
										End If
									End If
								Else
									' This branch covers ties as well as losses, unlike the
									' screwOver test. With AttitudeC above 0, too few seconds give
									' RandomRange(0, 1) - 2 and enough seconds give RandomRange(0,
									' 1) - 1; at 0 or below, i stays 0.
									If mStats(team, idx).SecondsPlayed < avgMin And .AttitudeC > 0 Then
										i = RandomRange(0, 1) - 2
									Else
										If mStats(team, idx).SecondsPlayed >= avgMin And .AttitudeC > 0 Then
											i = RandomRange(0, 1) - 1
										End If
									End If
								End If
							Else
								' Mirrors the home branch with the two scores swapped.
								If mWorking.ScoreAway > mWorking.ScoreHome Then
									'away team won the game
									If mStats(team, idx).SecondsPlayed >= avgMin And .AttitudeC < 100 Then
										i = RandomRange(0, 1) + 1
									Else
										If mStats(team, idx).SecondsPlayed < avgMin Then
											i = RandomRange(0, 1) - 1
										End If
									End If
								Else
									If mStats(team, idx).SecondsPlayed < avgMin And .AttitudeC > 0 Then
										i = RandomRange(0, 1) - 2
									Else
										If mStats(team, idx).SecondsPlayed >= avgMin And .AttitudeC > 0 Then
											i = RandomRange(0, 1) - 1
										End If
									End If
								End If
							End If
						End If

						' j is drawn for every player but used only when i is negative.
						j = RandomRange(1, 100)
						If i < 0 Then
							'attitude loss: players with higher personalities will
							'be less inclined to lose their attitude.
							If .Personality >= 80 And j >= 70 Then
								' A loss applies only if j reaches a bar that falls as Personality
								' falls: 70 for 80 and up, 60 for 60 to 79, 45 for 40 to 59, 30
								' for 20 to 39, and 20 for 0 to 19. A Personality of 85 with a j
								' of 65 keeps its AttitudeC, and a Personality below 0 matches no
								' branch and never loses.
								.AttitudeC += i
							ElseIf .Personality >= 60 And .Personality < 80 And j >= 60 Then
								.AttitudeC += i
							ElseIf .Personality >= 40 And .Personality < 60 And j >= 45 Then
								.AttitudeC += i
							ElseIf .Personality >= 20 And .Personality < 40 And j >= 30 Then
								.AttitudeC += i
							ElseIf .Personality >= 0 And .Personality < 20 And j >= 20 Then
								.AttitudeC += i
							End If
						Else
							' Gains and a zero change apply with no roll.
							.AttitudeC += i
						End If

					End If

				End With

			Next
		Next

		' Clamping runs as a separate pass after all adjustments, because the Destiny case also
		' lowers the AttitudeT of a player other than the one being processed. It covers every
		' rostered player, including those skipped for Credits.
		For team = 0 To 1
			For idx = 1 To mTeam(team).NumPlayers

				' Both values are kept within 1 to 100, and zero or below becomes 1, so the -10
				' step in the Destiny case cannot leave a value at 0 or below.
				If PlayerList.Item(mPlayers(team, idx).PlayerID).AttitudeT > 100 Then
					PlayerList.Item(mPlayers(team, idx).PlayerID).AttitudeT = 100
				ElseIf PlayerList.Item(mPlayers(team, idx).PlayerID).AttitudeT <= 0 Then
					PlayerList.Item(mPlayers(team, idx).PlayerID).AttitudeT = 1
				End If

				If PlayerList.Item(mPlayers(team, idx).PlayerID).AttitudeC > 100 Then
					PlayerList.Item(mPlayers(team, idx).PlayerID).AttitudeC = 100
				ElseIf PlayerList.Item(mPlayers(team, idx).PlayerID).AttitudeC <= 0 Then
					PlayerList.Item(mPlayers(team, idx).PlayerID).AttitudeC = 1
				End If

			Next
		Next

	End Sub

End Class
