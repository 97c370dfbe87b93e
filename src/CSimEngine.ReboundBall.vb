' Resolves a missed shot into a rebound. ReboundBall moves strong rebounders toward basket-side
' floor slots. It then weights each of the ten players by rebound rating and by their slot
' relative to mWorking.BallPosition, and draws first a team and then a player in proportion to
' those weights. Team index 0 always fills the Home weights and index 1 the Away weights, matching
' the indexing of mCoach and mInGameStats. A small chance then turns the board into a team
' rebound, and the result is written to mWorking, mPossession and the rebounder's counts.
' OffenseLocation, DefenseLocation, DefenseLocation2 (slot-to-player maps over slots 1 to 16) and
' BallPosition must describe the miss before the call.
Partial Public Class CSimEngine

#Region "Game Variables"
#End Region

#Region "Play by Play Functions"
	' Reboud the ball, determine statistics and who gets possession of the ball
	Private Sub ReboundBall()
		Dim iCnt As Integer
		Dim iCnt2 As Integer
		Dim iCnt3 As Integer
		' Weight per roster index 1 to 5; element 0 is never used. Home always collects team 0's
		' weights and Away team 1's, so the shooting team's weights sit in Home when Possession is
		' 0 and in Away when it is 1.
		Dim iPlayersHomeLocation(5) As Integer
		Dim iPlayersAwayLocation(5) As Integer
		Dim iHomeSum As Integer
		Dim iAwaySum As Integer
		Dim iTotalSum As Integer
		Dim iRNG As Integer
		' sPossession names the team that wins the board ("Home" is team 0, "Away" team 1), and
		' sOffOrDef says whether that team was the one that shot; every later branch is steered by
		' comparing these strings.
		Dim sPossession As String = ""
		Dim sOffOrDef As String = ""
		Dim sReboundedBy As String = ""
		Dim iRNGSum As Integer
		Dim bRebound As Boolean
		Dim iTimeOffClock As Integer

		iHomeSum = 0
		iAwaySum = 0

		' Zeroing matters because the weight loop only assigns a player found in some slot; a
		' player listed in no slot keeps 0 and can never be drawn.
		For iCnt = 1 To 5
			iPlayersHomeLocation(iCnt) = 0
			iPlayersAwayLocation(iCnt) = 0
		Next iCnt

		iTotalSum = 0
		iRNG = 0

		' A rebound means the last shot did not score, so the basket flag and the pending assist
		' holder are cleared first.
		mWorking.BasketScored = False
		mWorking.PotentialAssistBy = 0


		' Add in appropriate Defensive Rebounders closest to Basket
		For iCnt = 1 To 5
			' Defenders rated 40 or more in DReb step toward the basket: slot 1 moves to 14, slots
			' 2 to 9 move up four (2 to 6 through 9 to 13), and slots 10 and 11 move to 15, each
			' only if the target slot is empty; otherwise the player stays put.
			If mInGame(mWorking.Defenders, iCnt).Rating_DReb >= 40 Then
				' Slots are scanned upward and a moved player is met again at his new slot, so one
				' player can chain several steps in one pass, e.g. 2 to 6 to 10 to 15 when all
				' three targets are empty.
				For iCnt2 = 1 To 11
					If mWorking.DefenseLocation(iCnt2) = iCnt Then
						If iCnt2 = 1 And mWorking.DefenseLocation(14) = 0 Then
							mWorking.DefenseLocation(iCnt2) = 0
							mWorking.DefenseLocation(14) = iCnt
						ElseIf iCnt2 = 2 And mWorking.DefenseLocation(6) = 0 Then
							mWorking.DefenseLocation(iCnt2) = 0
							mWorking.DefenseLocation(6) = iCnt
						ElseIf iCnt2 = 3 And mWorking.DefenseLocation(7) = 0 Then
							mWorking.DefenseLocation(iCnt2) = 0
							mWorking.DefenseLocation(7) = iCnt
						ElseIf iCnt2 = 4 And mWorking.DefenseLocation(8) = 0 Then
							mWorking.DefenseLocation(iCnt2) = 0
							mWorking.DefenseLocation(8) = iCnt
						ElseIf iCnt2 = 5 And mWorking.DefenseLocation(9) = 0 Then
							mWorking.DefenseLocation(iCnt2) = 0
							mWorking.DefenseLocation(9) = iCnt
						ElseIf iCnt2 = 6 And mWorking.DefenseLocation(10) = 0 Then
							mWorking.DefenseLocation(iCnt2) = 0
							mWorking.DefenseLocation(10) = iCnt
						ElseIf iCnt2 = 7 And mWorking.DefenseLocation(11) = 0 Then
							mWorking.DefenseLocation(iCnt2) = 0
							mWorking.DefenseLocation(11) = iCnt
						ElseIf iCnt2 = 8 And mWorking.DefenseLocation(12) = 0 Then
							mWorking.DefenseLocation(iCnt2) = 0
							mWorking.DefenseLocation(12) = iCnt
						ElseIf iCnt2 = 9 And mWorking.DefenseLocation(13) = 0 Then
							mWorking.DefenseLocation(iCnt2) = 0
							mWorking.DefenseLocation(13) = iCnt
						ElseIf iCnt2 = 10 And mWorking.DefenseLocation(15) = 0 Then
							mWorking.DefenseLocation(iCnt2) = 0
							mWorking.DefenseLocation(15) = iCnt
						ElseIf iCnt2 = 11 And mWorking.DefenseLocation(15) = 0 Then
							mWorking.DefenseLocation(iCnt2) = 0
							mWorking.DefenseLocation(15) = iCnt
						End If
					End If
				Next iCnt2
			End If
		Next iCnt

		' Add in appropriate Offensive Rebounders closest to Basket
		For iCnt = 1 To 5
			' Same one-step rules and 40 threshold for the shooting team, judged on OReb. Both
			' passes finish before weighting, so the weights below see the moved slots.
			If mInGame(mWorking.Possession, iCnt).Rating_OReb >= 40 Then
				For iCnt2 = 1 To 11
					If mWorking.OffenseLocation(iCnt2) = iCnt Then
						If iCnt2 = 1 And mWorking.OffenseLocation(14) = 0 Then
							mWorking.OffenseLocation(iCnt2) = 0
							mWorking.OffenseLocation(14) = iCnt
						ElseIf iCnt2 = 2 And mWorking.OffenseLocation(6) = 0 Then
							mWorking.OffenseLocation(iCnt2) = 0
							mWorking.OffenseLocation(6) = iCnt
						ElseIf iCnt2 = 3 And mWorking.OffenseLocation(7) = 0 Then
							mWorking.OffenseLocation(iCnt2) = 0
							mWorking.OffenseLocation(7) = iCnt
						ElseIf iCnt2 = 4 And mWorking.OffenseLocation(8) = 0 Then
							mWorking.OffenseLocation(iCnt2) = 0
							mWorking.OffenseLocation(8) = iCnt
						ElseIf iCnt2 = 5 And mWorking.OffenseLocation(9) = 0 Then
							mWorking.OffenseLocation(iCnt2) = 0
							mWorking.OffenseLocation(9) = iCnt
						ElseIf iCnt2 = 6 And mWorking.OffenseLocation(10) = 0 Then
							mWorking.OffenseLocation(iCnt2) = 0
							mWorking.OffenseLocation(10) = iCnt
						ElseIf iCnt2 = 7 And mWorking.OffenseLocation(11) = 0 Then
							mWorking.OffenseLocation(iCnt2) = 0
							mWorking.OffenseLocation(11) = iCnt
						ElseIf iCnt2 = 8 And mWorking.OffenseLocation(12) = 0 Then
							mWorking.OffenseLocation(iCnt2) = 0
							mWorking.OffenseLocation(12) = iCnt
						ElseIf iCnt2 = 9 And mWorking.OffenseLocation(13) = 0 Then
							mWorking.OffenseLocation(iCnt2) = 0
							mWorking.OffenseLocation(13) = iCnt
						ElseIf iCnt2 = 10 And mWorking.OffenseLocation(15) = 0 Then
							mWorking.OffenseLocation(iCnt2) = 0
							mWorking.OffenseLocation(15) = iCnt
						ElseIf iCnt2 = 11 And mWorking.OffenseLocation(15) = 0 Then
							mWorking.OffenseLocation(iCnt2) = 0
							mWorking.OffenseLocation(15) = iCnt
						End If
					End If
				Next iCnt2
			End If
		Next iCnt

		' Builds the ten weights. Offense weight comes from the mWorking.Possession ratings row
		' and defense weight from the mWorking.Defenders row; the two Possession branches differ
		' only in which array receives which, keeping Home tied to team 0.
		For iCnt = 1 To 5
			If mWorking.Possession = 0 Then
				' Determine the range for whom will grab the ball
				If mWorking.BallPosition >= 12 And mWorking.BallPosition <> 14 Then									' The ball was within 5 feet of the hoop
					For iCnt2 = 1 To 16
						If mWorking.OffenseLocation(iCnt2) = iCnt Then
							' Slot 16 counts at full OReb only when the ball is also in 16;
							' otherwise it falls to the two-thirds case with 12, 13 and 15, while
							' slot 14 and everything below 12 score 0.
							If iCnt2 = 16 And mWorking.BallPosition = 16 Then							' The ball bounced off the hoop super high
								iPlayersHomeLocation(iCnt) = Int(mInGame(mWorking.Possession, iCnt).Rating_OReb * 1)
							ElseIf iCnt2 = 12 Or iCnt2 = 13 Or iCnt2 > 14 Then							' The player rebounded is close to the basket
								' OReb 60 at slot 13 gives Int(60 / 1.5) = 40.
								iPlayersHomeLocation(iCnt) = Int(mInGame(mWorking.Possession, iCnt).Rating_OReb / 1.5)
							Else																			' The player reboudned is far to move from the basket
								iPlayersHomeLocation(iCnt) = 0
							End If

							' Roster indexes 1 and 2 then keep three quarters, so the 40 above
							' becomes Int(40 * 0.75) = 30.
							If iCnt <= 2 Then																' Increase rebound odds for tall players
								iPlayersHomeLocation(iCnt) = Int(iPlayersHomeLocation(iCnt) * 0.75)
							End If

							' Setting the counter to the loop's upper bound ends the For after
							' this pass, so only the lowest-numbered slot holding the player is
							' scored.
							iCnt2 = 16
						End If
					Next iCnt2
					For iCnt2 = 1 To 16
						' A defender may be listed in DefenseLocation or DefenseLocation2, and the
						' first matching slot counts. From slot 10 up he competes at full DReb and
						' below that he gets 0; indexes 1 and 2 are again cut to three quarters
						' (DReb 80 becomes 60).
						If mWorking.DefenseLocation(iCnt2) = iCnt Or mWorking.DefenseLocation2(iCnt2) = iCnt Then
							If iCnt2 >= 10 Then															' The player can rebound the ball
								iPlayersAwayLocation(iCnt) = Int(mInGame(mWorking.Defenders, iCnt).Rating_DReb)
							Else																		' The player can not rebound from their position
								iPlayersAwayLocation(iCnt) = 0
							End If

							If iCnt <= 2 Then																' Increase rebound odds for tall players
								iPlayersAwayLocation(iCnt) = Int(iPlayersAwayLocation(iCnt) * 0.75)
							End If

							iCnt2 = 16
						End If
					Next iCnt2
				ElseIf mWorking.BallPosition >= 10 Then
					' Ball in slot 10, 11 or 14: attackers must stand in 12, 13, 15 or 16 and get
					' half their OReb (55 gives 27). Defenders from slot 6 up get full DReb, and
					' this band has no reduction for indexes 1 and 2.
					For iCnt2 = 1 To 16
						If mWorking.OffenseLocation(iCnt2) = iCnt Then
							If iCnt2 >= 12 And iCnt2 <> 14 Then
								iPlayersHomeLocation(iCnt) = Int(mInGame(mWorking.Possession, iCnt).Rating_OReb / 2)
							Else
								iPlayersHomeLocation(iCnt) = 0
							End If

							iCnt2 = 16
						End If
					Next iCnt2

					For iCnt2 = 1 To 16
						If mWorking.DefenseLocation(iCnt2) = iCnt Or mWorking.DefenseLocation2(iCnt2) = iCnt Then
							If iCnt2 >= 6 Then
								iPlayersAwayLocation(iCnt) = Int(mInGame(mWorking.Defenders, iCnt).Rating_DReb)
							Else
								iPlayersAwayLocation(iCnt) = 0
							End If

							iCnt2 = 16
						End If
					Next iCnt2
				ElseIf mWorking.BallPosition > 5 Then
					' Ball in slots 6 to 9: anyone in slot 6 or higher competes, attackers at half
					' OReb and defenders at full DReb; slots 1 to 5 score 0.
					For iCnt2 = 1 To 16
						If mWorking.OffenseLocation(iCnt2) = iCnt Then
							If iCnt2 > 5 Then
								iPlayersHomeLocation(iCnt) = Int(mInGame(mWorking.Possession, iCnt).Rating_OReb / 2)
							Else
								iPlayersHomeLocation(iCnt) = 0
							End If

							iCnt2 = 16
						End If
					Next iCnt2
					For iCnt2 = 1 To 16
						If mWorking.DefenseLocation(iCnt2) = iCnt Or mWorking.DefenseLocation2(iCnt2) = iCnt Then
							If iCnt2 > 5 Then
								iPlayersAwayLocation(iCnt) = Int(mInGame(mWorking.Defenders, iCnt).Rating_DReb)
							Else
								iPlayersAwayLocation(iCnt) = 0
							End If

							iCnt2 = 16
						End If
					Next iCnt2
				Else
					' Ball in slot 5 or lower: attackers in 6 to 11 or 14 get half OReb, those in
					' 12 or 13 get Int(OReb / 1.2) (60 gives 50), and slots 1 to 5, 15 and 16 get
					' 0.
					For iCnt2 = 1 To 16
						If mWorking.OffenseLocation(iCnt2) = iCnt Then
							If (iCnt2 > 5 And iCnt2 < 12) Or (iCnt2 = 14) Then
								iPlayersHomeLocation(iCnt) = Int(mInGame(mWorking.Possession, iCnt).Rating_OReb / 2)
							ElseIf iCnt2 = 12 Or iCnt2 = 13 Then
								iPlayersHomeLocation(iCnt) = Int(mInGame(mWorking.Possession, iCnt).Rating_OReb / 1.2)
							Else
								iPlayersHomeLocation(iCnt) = 0
							End If

							iCnt2 = 16
						End If
					Next iCnt2
					For iCnt2 = 1 To 16
						If mWorking.DefenseLocation(iCnt2) = iCnt Or mWorking.DefenseLocation2(iCnt2) = iCnt Then
							' Every defender scores in this band: slots 6 to 11 and 14 at full
							' DReb, slots 1 to 5 at DReb / 1.25, and slots 12, 13, 15 and 16 at
							' DReb / 1.1. DReb 55 gives 55, 44 and 50 respectively.
							If iCnt2 > 5 And iCnt2 <> 12 And iCnt2 <> 13 And iCnt2 <> 15 And iCnt2 <> 16 Then
								iPlayersAwayLocation(iCnt) = Int(mInGame(mWorking.Defenders, iCnt).Rating_DReb)
							ElseIf iCnt2 <= 5 Then
								iPlayersAwayLocation(iCnt) = Int(mInGame(mWorking.Defenders, iCnt).Rating_DReb / 1.25)
							Else
								iPlayersAwayLocation(iCnt) = Int(mInGame(mWorking.Defenders, iCnt).Rating_DReb / 1.1)
							End If

							iCnt2 = 16
						End If
					Next iCnt2
				End If
			ElseIf mWorking.Possession = 1 Then
				' Mirror of the branch above for team 1 shooting, with identical bands and
				' factors, but attacker weights go to Away and defender weights to Home.
				If mWorking.BallPosition >= 12 And mWorking.BallPosition <> 14 Then					' The ball was within 5 feet of the hoop
					For iCnt2 = 1 To 16
						If mWorking.OffenseLocation(iCnt2) = iCnt Then
							If iCnt2 = 16 And mWorking.BallPosition = 16 Then							' The ball bounced off the hoop super high
								iPlayersAwayLocation(iCnt) = Int(mInGame(mWorking.Possession, iCnt).Rating_OReb * 1)
							ElseIf iCnt2 = 12 Or iCnt2 = 13 Or iCnt2 > 14 Then							' The player rebounded is close to the basket
								iPlayersAwayLocation(iCnt) = Int(mInGame(mWorking.Possession, iCnt).Rating_OReb / 1.5)
							Else																			' The player reboudned is far to move from the basket
								iPlayersAwayLocation(iCnt) = 0
							End If

							If iCnt <= 2 Then																' Increase rebound odds for tall players
								iPlayersAwayLocation(iCnt) = Int(iPlayersAwayLocation(iCnt) * 0.75)
							End If

							iCnt2 = 16
						End If
					Next iCnt2

					For iCnt2 = 1 To 16
						If mWorking.DefenseLocation(iCnt2) = iCnt Or mWorking.DefenseLocation2(iCnt2) = iCnt Then
							If iCnt2 >= 10 Then															' The player can rebound the ball
								iPlayersHomeLocation(iCnt) = Int(mInGame(mWorking.Defenders, iCnt).Rating_DReb)
							Else																		' The player can not rebound from their position
								iPlayersHomeLocation(iCnt) = 0
							End If

							If iCnt <= 2 Then																' Increase rebound odds for tall players
								iPlayersHomeLocation(iCnt) = Int(iPlayersHomeLocation(iCnt) * 0.75)
							End If

							iCnt2 = 16
						End If
					Next iCnt2
				ElseIf mWorking.BallPosition >= 10 Then
					For iCnt2 = 1 To 16
						If mWorking.OffenseLocation(iCnt2) = iCnt Then
							If iCnt2 >= 12 And iCnt2 <> 14 Then
								iPlayersAwayLocation(iCnt) = Int(mInGame(mWorking.Possession, iCnt).Rating_OReb / 2)
							Else
								iPlayersAwayLocation(iCnt) = 0
							End If

							iCnt2 = 16
						End If
					Next iCnt2

					For iCnt2 = 1 To 16
						If mWorking.DefenseLocation(iCnt2) = iCnt Or mWorking.DefenseLocation2(iCnt2) = iCnt Then
							If iCnt2 >= 6 Then
								iPlayersHomeLocation(iCnt) = Int(mInGame(mWorking.Defenders, iCnt).Rating_DReb)
							Else
								iPlayersHomeLocation(iCnt) = 0
							End If

							iCnt2 = 16
						End If
					Next iCnt2
				ElseIf mWorking.BallPosition > 5 Then
					For iCnt2 = 1 To 16
						If mWorking.OffenseLocation(iCnt2) = iCnt Then
							If iCnt2 > 5 Then
								iPlayersAwayLocation(iCnt) = Int(mInGame(mWorking.Possession, iCnt).Rating_OReb / 2)
							Else
								iPlayersAwayLocation(iCnt) = 0
							End If

							iCnt2 = 16
						End If
					Next iCnt2

					For iCnt2 = 1 To 16
						If mWorking.DefenseLocation(iCnt2) = iCnt Or mWorking.DefenseLocation2(iCnt2) = iCnt Then
							If iCnt2 > 5 Then
								iPlayersHomeLocation(iCnt) = Int(mInGame(mWorking.Defenders, iCnt).Rating_DReb)
							Else
								iPlayersHomeLocation(iCnt) = 0
							End If

							iCnt2 = 16
						End If
					Next iCnt2
				Else
					For iCnt2 = 1 To 16
						If mWorking.OffenseLocation(iCnt2) = iCnt Then
							If (iCnt2 > 5 And iCnt2 < 12) Or (iCnt2 = 14) Then
								iPlayersAwayLocation(iCnt) = Int(mInGame(mWorking.Possession, iCnt).Rating_OReb / 2)
							ElseIf iCnt2 = 12 Or iCnt2 = 13 Then
								iPlayersAwayLocation(iCnt) = Int(mInGame(mWorking.Possession, iCnt).Rating_OReb / 1.2)
							Else
								iPlayersAwayLocation(iCnt) = 0
							End If

							iCnt2 = 16
						End If
					Next iCnt2

					For iCnt2 = 1 To 16
						If mWorking.DefenseLocation(iCnt2) = iCnt Or mWorking.DefenseLocation2(iCnt2) = iCnt Then
							If iCnt2 > 5 And iCnt2 <> 12 And iCnt2 <> 13 And iCnt2 <> 15 And iCnt2 <> 16 Then
								iPlayersHomeLocation(iCnt) = Int(mInGame(mWorking.Defenders, iCnt).Rating_DReb)
							ElseIf iCnt2 <= 5 Then
								iPlayersHomeLocation(iCnt) = Int(mInGame(mWorking.Defenders, iCnt).Rating_DReb / 1.25)
							Else
								iPlayersHomeLocation(iCnt) = Int(mInGame(mWorking.Defenders, iCnt).Rating_DReb / 1.1)
							End If

							iCnt2 = 16
						End If
					Next iCnt2
				End If
			End If
		Next iCnt

		Dim iTempRebSum As Integer

		' Lower the rebounding values of the two Big Men because they will actually share the rebound 20% of time
		iTempRebSum = Int(iPlayersHomeLocation(1) + iPlayersHomeLocation(2)) * 0.2								' 20% change that they contest boards
		iPlayersHomeLocation(1) = iPlayersHomeLocation(1) - Int(iTempRebSum * 0.6)								' Center takes more of a beating
		iPlayersHomeLocation(2) = iPlayersHomeLocation(2) - Int(iTempRebSum * 0.4)								' Center takes more of a beating
		iPlayersHomeLocation(3) = iPlayersHomeLocation(3)														' Nobody is at this spot		
		iPlayersHomeLocation(4) = iPlayersHomeLocation(4) + Int(iTempRebSum * 0.4)								' Perimeter player helps mildly
		iPlayersHomeLocation(5) = iPlayersHomeLocation(5) + Int(iTempRebSum * 0.6)								' Perimeter player helps mildly

		' Same redistribution for the Away weights, so neither team's total is changed by it.
		iTempRebSum = Int(iPlayersAwayLocation(1) + iPlayersAwayLocation(2)) * 0.2								' 20% change that they contest boards
		iPlayersAwayLocation(1) = iPlayersAwayLocation(1) - Int(iTempRebSum * 0.6)								' Center takes more of a beating
		iPlayersAwayLocation(2) = iPlayersAwayLocation(2) - Int(iTempRebSum * 0.4)								' Center takes more of a beating
		iPlayersAwayLocation(3) = iPlayersAwayLocation(3)														' Nobody is at this spot
		iPlayersAwayLocation(4) = iPlayersAwayLocation(4) + Int(iTempRebSum * 0.4)								' Perimeter player helps mildly
		iPlayersAwayLocation(5) = iPlayersAwayLocation(5) + Int(iTempRebSum * 0.6)								' Perimeter player helps mildly

		' Increase the sums of the Team that has the advantage on the board
		If mWorking.Possession = 0 Then
			' Only the side whose coach crash value is higher gets a boost, of 5 percent per point
			' of difference on every player's weight, and equal values change nothing. Away
			' CrashDefReb 6 against home CrashOffReb 3 adds 15 percent, so a weight of 40 becomes
			' 40 + Int(6) = 46.
			If mCoach(1).CrashDefReb > mCoach(0).CrashOffReb Then
				For iCnt = 1 To 5
					iPlayersAwayLocation(iCnt) = iPlayersAwayLocation(iCnt) + Int(((mCoach(1).CrashDefReb - mCoach(0).CrashOffReb) * 5 / 100) * iPlayersAwayLocation(iCnt))
				Next iCnt
			ElseIf mCoach(0).CrashOffReb > mCoach(1).CrashDefReb Then
				For iCnt = 1 To 5
					iPlayersHomeLocation(iCnt) = iPlayersHomeLocation(iCnt) + Int(((mCoach(0).CrashOffReb - mCoach(1).CrashDefReb) * 5 / 100) * iPlayersHomeLocation(iCnt))
				Next iCnt
			End If
		Else
			' Team 1 shooting uses the same comparison with the coaches' roles swapped: home
			' CrashDefReb against away CrashOffReb.
			If mCoach(0).CrashDefReb > mCoach(1).CrashOffReb Then
				For iCnt = 1 To 5
					iPlayersHomeLocation(iCnt) = iPlayersHomeLocation(iCnt) + Int(((mCoach(0).CrashDefReb - mCoach(1).CrashOffReb) * 5 / 100) * iPlayersHomeLocation(iCnt))
				Next iCnt
			ElseIf mCoach(1).CrashOffReb > mCoach(0).CrashDefReb Then
				For iCnt = 1 To 5
					iPlayersAwayLocation(iCnt) = iPlayersAwayLocation(iCnt) + Int(((mCoach(1).CrashOffReb - mCoach(0).CrashDefReb) * 5 / 100) * iPlayersAwayLocation(iCnt))
				Next iCnt
			End If

		End If

		For iCnt = 1 To 5
			iHomeSum = iHomeSum + iPlayersHomeLocation(iCnt)
			iAwaySum = iAwaySum + iPlayersAwayLocation(iCnt)
		Next iCnt
		iTotalSum = iHomeSum + iAwaySum
		' The team draw is proportional to team totals: with Home 120 and Away 180, draws up to
		' 120 go to the home team and higher draws to the away team.
		iRNG = RandomRange(1, iTotalSum)

		' Determine which team will gain possession
		If iRNG <= iHomeSum Then
			sPossession = "Home"
			' The board is Offensive when the winner is the team that shot (team 0 with Possession
			' 0, team 1 with Possession 1), and Defensive otherwise.
			If mWorking.Possession = 0 Then
				sOffOrDef = "Offensive"
			Else
				sOffOrDef = "Defensive"
			End If
		ElseIf iRNG > iHomeSum Then
			sPossession = "Away"
			If mWorking.Possession = 1 Then
				sOffOrDef = "Offensive"
			Else
				sOffOrDef = "Defensive"
			End If
		End If

		' Determine who at that position gets the ball
		If sPossession = "Home" Then
			' Picks a player by cumulative weight within the winning team. Weights 30, 35, 0, 20,
			' 35 send draws 1 to 30 to player 1, 31 to 65 to player 2, none to player 3, 66 to 85
			' to player 4 and 86 to 120 to player 5.
			iRNGSum = RandomRange(1, iHomeSum)
			If iRNGSum <= iPlayersHomeLocation(1) Then
				mWorking.PlayerWithBall = 1
			ElseIf iRNGSum > iPlayersHomeLocation(1) And iRNGSum <= iPlayersHomeLocation(1) + iPlayersHomeLocation(2) Then
				mWorking.PlayerWithBall = 2
			ElseIf iRNGSum > iPlayersHomeLocation(1) + iPlayersHomeLocation(2) And iRNGSum <= iPlayersHomeLocation(1) + iPlayersHomeLocation(2) + iPlayersHomeLocation(3) Then
				mWorking.PlayerWithBall = 3
			ElseIf iRNGSum > iPlayersHomeLocation(1) + iPlayersHomeLocation(2) + iPlayersHomeLocation(3) And iRNGSum <= iPlayersHomeLocation(1) + iPlayersHomeLocation(2) + iPlayersHomeLocation(3) + iPlayersHomeLocation(4) Then
				mWorking.PlayerWithBall = 4
			Else
				' Every draw past the first four cumulative weights falls to player 5.
				mWorking.PlayerWithBall = 5
			End If
		ElseIf sPossession = "Away" Then
			iRNGSum = RandomRange(1, iAwaySum)
			If iRNGSum <= iPlayersAwayLocation(1) Then
				mWorking.PlayerWithBall = 1
			ElseIf iRNGSum > iPlayersAwayLocation(1) And iRNGSum <= iPlayersAwayLocation(1) + iPlayersAwayLocation(2) Then
				mWorking.PlayerWithBall = 2
			ElseIf iRNGSum > iPlayersAwayLocation(1) + iPlayersAwayLocation(2) And iRNGSum <= iPlayersAwayLocation(1) + iPlayersAwayLocation(2) + iPlayersAwayLocation(3) Then
				mWorking.PlayerWithBall = 3
			ElseIf iRNGSum > iPlayersAwayLocation(1) + iPlayersAwayLocation(2) + iPlayersAwayLocation(3) And iRNGSum <= iPlayersAwayLocation(1) + iPlayersAwayLocation(2) + iPlayersAwayLocation(3) + iPlayersAwayLocation(4) Then
				mWorking.PlayerWithBall = 4
			Else
				mWorking.PlayerWithBall = 5
			End If
		End If

		' Determine position on the floor of that player
		For iCnt2 = 1 To 16
			' The scan has no early exit, so if the rebounder sits in more than one slot the
			' highest-numbered one becomes BallPosition. If he is in none, BallPosition keeps the
			' missed shot's slot.
			If sOffOrDef = "Offensive" Then
				If mWorking.OffenseLocation(iCnt2) = mWorking.PlayerWithBall Then
					mWorking.BallPosition = iCnt2
				End If
			Else
				If mWorking.DefenseLocation(iCnt2) = mWorking.PlayerWithBall Or mWorking.DefenseLocation2(iCnt2) = mWorking.PlayerWithBall Then
					mWorking.BallPosition = iCnt2
				End If
			End If
		Next iCnt2

		' Determine if another team rebounded the ball
		bRebound = False
		' A player's board can become a team rebound: 15 in 100 near the basket (ball slot 12, 13,
		' 15 or 16) for either side, 2 in 100 elsewhere for a defensive board, and never for an
		' offensive board away from the basket.
		If sOffOrDef = "Defensive" And mWorking.BallPosition >= 12 And mWorking.BallPosition <> 14 Then
			iRNG = RandomRange(1, 100)
			If iRNG <= 15 Then
				bRebound = True
				sReboundedBy = "TeamReb1"
			End If
		ElseIf sOffOrDef = "Defensive" Then
			iRNG = RandomRange(1, 100)
			If iRNG <= 2 Then
				bRebound = True
				sReboundedBy = "TeamReb2"
			End If
		ElseIf sOffOrDef = "Offensive" And mWorking.BallPosition >= 12 And mWorking.BallPosition <> 14 Then
			iRNG = RandomRange(1, 100)
			If iRNG <= 15 Then
				bRebound = True
				sReboundedBy = "TeamReb3"
			End If
		End If

		' Determine the timeofTheClock based on losing the ball
		iTimeOffClock = GetTimeOffClock(2, 3)
		TakeTimeOff(iTimeOffClock)

		' Increment the statistics of the person rebounding (this applies for all players)
		If Not bRebound Then
			' And binds tighter than Or, so the board is credited when there was no foul on the
			' play, or when there was one and the play ended in a missed free throw.
			If Not mWorking.FoulOnPlay Or mPossession.PlayResult = "FT Miss" And mWorking.FoulOnPlay Then
				If sPossession = "Home" And sOffOrDef = "Defensive" Then
					mInGameStats(0, mWorking.PlayerWithBall).DRebs = mInGameStats(0, mWorking.PlayerWithBall).DRebs + 1
				ElseIf sPossession = "Home" And sOffOrDef = "Offensive" Then
					mInGameStats(0, mWorking.PlayerWithBall).ORebs = mInGameStats(0, mWorking.PlayerWithBall).ORebs + 1
				ElseIf sPossession = "Away" And sOffOrDef = "Defensive" Then
					mInGameStats(1, mWorking.PlayerWithBall).DRebs = mInGameStats(1, mWorking.PlayerWithBall).DRebs + 1
				ElseIf sPossession = "Away" And sOffOrDef = "Offensive" Then
					mInGameStats(1, mWorking.PlayerWithBall).ORebs = mInGameStats(1, mWorking.PlayerWithBall).ORebs + 1
				End If
			End If

			' sShotResult is held by the class. After a block the shot clock is reset only when
			' the defense recovers, and an offensive recovery after a block leaves it running;
			' after any other miss an offensive board gets the shorter reset.
			If sShotResult = "Block" Or sShotResult = "Block2" Then
				If sOffOrDef = "Defensive" Then												' This is in theory the Take It Back rule
					ResetShotClock(True)
				End If
			Else
				If sOffOrDef = "Defensive" Then												' Scenarios where player get the ball at that end of the court
					ResetShotClock(True)												' Shot clock is reset to 24 seconds
				Else
					ResetShotClock(False)											' Shot clock is reset to 14 seconds
				End If
			End If

			' Cleared after the stat check above, which is its last reader in this method.
			mWorking.FoulOnPlay = False

			' End play special check for assignments
			If sOffOrDef = "Defensive" Then
				' Touches below is indexed by mWorking.Possession after NewPossession has run, so
				' it uses whatever team index NewPossession leaves there, while the rebound stat
				' above used the fixed 0/1 of the winning team.
				NewPossession()												' Takes into account jump balls and throws the ball back to the old ball win
				mPossession.PlayFlag = "ContinuePossession"
				DisplayPBP("DefRebound")
				mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches + 1
			Else
				' With DefenseSet at 1 the defense is rebuilt from the offense: each occupied
				' offense slot gets the DefendedBy of the player there, and DefenseLocation2 is
				' wiped so each defender is listed only in DefenseLocation.
				If mPossession.DefenseSet = 1 Then
					For iCnt3 = 1 To 16
						If mWorking.OffenseLocation(iCnt3) > 0 Then
							mWorking.DefenseLocation(iCnt3) = mInGame(mWorking.Possession, mWorking.OffenseLocation(iCnt3)).DefendedBy
						End If
					Next iCnt3
					For iCnt3 = 1 To 16
						mWorking.DefenseLocation2(iCnt3) = 0
					Next iCnt3

					If (mWorking.BallPosition >= 10) Then												' Center is rebounding
						' Runs from slot 9 down to 2 because players only move to higher slots, so
						' a player moved in this pass is never revisited; slot 1 is never
						' considered.
						For iCnt3 = 9 To 2 Step -1
							If mWorking.OffenseLocation(iCnt3) > 0 Then
								If mWorking.OffenseLocation(iCnt3 + 4) = 0 Then
									' Each move succeeds when a 1 to 10 draw is at or below the
									' coach's CrashOffReb, so a value of 6 succeeds on 6 of the 10
									' values. The preferred target is four slots up (9 to 13, 6 to
									' 10, 2 to 6), then 15, then 14.
									If RandomRange(1, 10) <= (mCoach(mWorking.Possession).CrashOffReb) Then
										mWorking.OffenseLocation(iCnt3 + 4) = mWorking.OffenseLocation(iCnt3 + 0)
										mWorking.OffenseLocation(iCnt3 + 0) = 0
									End If
								ElseIf mWorking.OffenseLocation(15) = 0 Then
									If RandomRange(1, 10) <= (mCoach(mWorking.Possession).CrashOffReb) Then
										mWorking.OffenseLocation(15) = mWorking.OffenseLocation(iCnt3 + 0)
										mWorking.OffenseLocation(iCnt3 + 0) = 0
									End If
								ElseIf mWorking.OffenseLocation(14) = 0 Then
									If RandomRange(1, 10) <= (mCoach(mWorking.Possession).CrashOffReb) Then
										mWorking.OffenseLocation(14) = mWorking.OffenseLocation(iCnt3 + 0)
										mWorking.OffenseLocation(iCnt3 + 0) = 0
									End If
								End If
							End If
							' A defender in the same slot gets his own draw against the defending
							' coach's CrashDefReb, with the same target order.
							If mWorking.DefenseLocation(iCnt3) > 0 Then
								If mWorking.DefenseLocation(iCnt3 + 4) = 0 Then
									If RandomRange(1, 10) <= (mCoach(mWorking.Defenders).CrashDefReb) Then
										mWorking.DefenseLocation(iCnt3 + 4) = mWorking.DefenseLocation(iCnt3 + 0)
										mWorking.DefenseLocation(iCnt3 + 0) = 0
									End If
								ElseIf mWorking.DefenseLocation(15) = 0 Then
									If RandomRange(1, 10) <= (mCoach(mWorking.Defenders).CrashDefReb) Then
										mWorking.DefenseLocation(15) = mWorking.DefenseLocation(iCnt3 + 0)
										mWorking.DefenseLocation(iCnt3 + 0) = 0
									End If
								ElseIf mWorking.DefenseLocation(14) = 0 Then
									If RandomRange(1, 10) <= (mCoach(mWorking.Defenders).CrashDefReb) Then
										mWorking.DefenseLocation(14) = mWorking.DefenseLocation(iCnt3 + 0)
										mWorking.DefenseLocation(iCnt3 + 0) = 0
									End If
								End If
							End If
						Next iCnt3
					End If
				End If

				' Near the basket the offensive rebounder goes straight into a shot: any 1 to 100
				' draw of 10 or more sets PlayerDecision to "Shot" with CarryOutAction, and only
				' the nine values below 10 continue the possession normally.
				If mWorking.BallPosition = 12 Or mWorking.BallPosition = 13 Or mWorking.BallPosition >= 15 Then			' Closer to the 3 PointLine
					If RandomRange(1, 100) >= 10 Then											' Pass out of a crash all in for an open 3 point attempt
						mPossession.PlayerDecision = "Shot"
						mPossession.PlayFlag = "CarryOutAction"
					Else
						mPossession.PlayFlag = "ContinuePossession"
					End If
				Else
					mPossession.PlayFlag = "ContinuePossession"										' Play the ball as if you were running a set offense
				End If

				' Marks the new attempt as a second chance for whatever reads mPossession next.
				mPossession.SecondChance = True

				mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches + 1

				DisplayPBP("OffRebound")
				' End of An Offensive Rebound
			End If

		ElseIf sReboundedBy = "TeamReb3" Then
			' Offensive team rebound: possession and shot clock are left alone, the ball is dead
			' at slot 1 and must be inbounded, and substitutions are checked during the stoppage.
			mWorking.FoulOnPlay = False
			mWorking.IsDeadball = True
			mWorking.BallPosition = 1

			DisplayPBP(sReboundedBy)
			mWorking.IsInbounds = False
			CheckForSubs()
			mPossession.PlayFlag = "ContinuePossession"
			Exit Sub
		Else
			' Defensive team rebound (TeamReb1 or TeamReb2): the shot clock gets the full reset
			' and possession changes hands through NewPossession. The dead ball is placed at slot
			' 0 rather than slot 1 as in the offensive case.
			ResetShotClock(True)
			mWorking.FoulOnPlay = False
			mWorking.IsDeadball = True
			NewPossession()
			mWorking.BallPosition = 0

			DisplayPBP(sReboundedBy)
			mWorking.IsInbounds = False
			CheckForSubs()
			mPossession.PlayFlag = "ContinuePossession"
		End If
	End Sub

#End Region


End Class
