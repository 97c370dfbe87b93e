' Picks which of the five players on the team with the ball receives the next pass, and returns
' that slot number. The choice is keyed on mPossession's offense set, play version and play stage,
' and for some sets on mWorking's ball holder and ball position. DidRightPass, read once from
' CheckRightPass, chooses between alternative receivers. With no set it makes a weighted random
' draw from mInGame ratings and the mWorking location arrays; sets 11 to 13 search for the called
' player, and sets above 13 ask the PlayList entry. A final step replaces a zero target or the
' ball holder with a random teammate, and in sets 2 to 7 a right pass that changed the receiver
' marks mPossession.MadeRightPass.
Option Strict Off
Option Explicit On

Imports ElectricUI

Partial Public Class gamescreen2d
	Inherits BasePageHandler
	Implements ICustomPageBackground
	
	
	'GET PASS OPTION     - This function will select a player to target a pass in a play.
	'                      The method of selection is based on both the current play and
	'                      tactics selected.  These will be outlined in DDS style guides.
	'                      It will look at the current status in which set, play, and stage
	'                      the offense is in and return a passing decision.
	Public Function GetPassOption() As Integer
		
		
		'Declaration Section
		
		Dim TargetNum As Integer
		Dim i As Integer
		' Sized 0 to 5 so the arrays can be indexed directly by slot number 1 to 5; element 0 is
		' never touched.
		Dim Percent(5) As Integer
		' Holds each player's whole-number share of 100, derived from Percent; the shares are read
		' as cumulative bands for the roll.
		Dim Total(5) As Integer
		' Starts at 0 by default and is only accumulated in the no-set branch, where it is the
		' divisor that turns Percent into Total.
		Dim PercentSum As Integer
		Dim Index As Integer
		Dim roll As Integer
		' Holds the 1-to-100 roll used for the fixed-odds splits inside the play tables, such as
		' 50/50 or 80/20.
		Dim temp As Integer
		' Fetched once, so every table below sees the same answer within this call.
		Dim DidRightPass As Boolean
		Dim FoundTarget As Boolean
		' Set only in sets 2 to 7, when DidRightPass made the play take its alternative receiver;
		' it gates MadeRightPass at the end.
		Dim changed3soptions As Boolean
		' Holds the highest Rating_Scoring among the five; the False assigned below lands here as
		' 0 because Option Strict is off.
		Dim TopScorer As Integer
		
		
		'Initialize Values
		
		changed3soptions = False
		' Zero means no target chosen. Any branch that leaves it at 0, such as a stage number a
		' table does not list, falls through to the random pick at the end.
		TargetNum = 0
		DidRightPass = CheckRightPass
		
		
		'If the current set is no set then look at tactics to see look at shooting priority.
		
		With mPossession
			' No set: build a weight for each player from ratings and court spots, then roll
			' against the normalized weights.
			If .OffenseSet = 0 Then
				
				
				'First find out if there is a legit shot scorer on the floor.
				TopScorer = False
				For i = 1 To 5
					' Strict greater-than keeps the highest value, but several players may still
					' share it, and each of them gets the top-scorer formula below.
					If mInGame(mWorking.Possession, i).Rating_Scoring > TopScorer Then
						TopScorer = mInGame(mWorking.Possession, i).Rating_Scoring
					End If
				Next i
				
				
				'Next set up the percentages base on rating.
				
				For i = 1 To 5
					' The ball holder gets weight 0, so it normally cannot win the roll.
					If mWorking.PlayerWithBall = i Then
						Percent(i) = 0
					ElseIf mInGame(mWorking.Possession, i).Rating_Scoring = TopScorer And TopScorer <= 30 Then 
						Percent(i) = Int(mInGame(mWorking.Possession, i).Rating_Scoring * 4.4 + mInGame(mWorking.Possession, i).Rating_Passing * 0.6)
					Else
						' Example: scoring 20 and passing 10 give Int((48 + 6) / 3) = 18, so in
						' this pair the top scorer's 116 is more than six times this player's
						' weight.
						Percent(i) = Int((mInGame(mWorking.Possession, i).Rating_Scoring * 2.4 + mInGame(mWorking.Possession, i).Rating_Passing * 0.6) / 3)
					End If
					' With DefenseSet 1 the spot multipliers are milder and an empty defensive
					' spot adds a bonus. Any other defense set uses a stronger penalty and boost,
					' with no open-spot check.
					If mPossession.DefenseSet = 1 Then
						' Scans all 16 location slots. A player found in more than one slot is
						' multiplied once per slot, and each multiply is truncated by Int.
						For Index = 1 To 16
							If mWorking.OffenseLocation(Index) = i Then
								' Slots 12 to 16 cut the weight by 5 percent, slots 1 to 5 raise
								' it, and slots 6 to 11 leave it unchanged.
								If Index >= 12 Then
									Percent(i) = Int(Percent(i) * 0.95)
								ElseIf Index < 6 Then 
									' A team with ShootThrees = 1 doubles the weight here;
									' otherwise only 5 percent is added. Example: 18 becomes 36 in
									' the first case and Int(18.9) = 18 in the second.
									If mTeam(mWorking.Possession).ShootThrees = 1 Then
										Percent(i) = Int(Percent(i) * 2)
									Else
										Percent(i) = Int(Percent(i) * 1.05)
									End If
								End If
								' Checked for every matching slot, after the slot multiplier.
								' Example: 36 at an empty defensive spot becomes Int(39.6) = 39.
								If mWorking.DefenseLocation(Index) = 0 Then
									Percent(i) = Int(Percent(i) * 1.1)
								End If
							End If
						Next Index
					Else
						' Example for any other defense set: weight 18 in slot 14 becomes
						' Int(14.4) = 14. In slot 3 it becomes Int(36.9) = 36 with ShootThrees =
						' 1, or Int(20.7) = 20 otherwise.
						For Index = 1 To 16
							If mWorking.OffenseLocation(Index) = i Then
								If Index >= 12 Then
									Percent(i) = Int(Percent(i) * 0.8)
								ElseIf Index < 6 Then 
									If mTeam(mWorking.Possession).ShootThrees = 1 Then
										Percent(i) = Int(Percent(i) * 2.05)
									Else
										Percent(i) = Int(Percent(i) * 1.15)
									End If
								End If
							End If
						Next Index
					End If
					' Running sum of all five weights, including the holder's 0.
					PercentSum = PercentSum + Percent(i)
				Next i
				For i = 1 To 5
					' Each share is truncated, so the five usually add up to a little under 100.
					' Example: weights 0, 39, 18, 18, 116 sum to 191 and give shares 0, 20, 9, 9,
					' 60, which total 98.
					Total(i) = Int((Percent(i) / PercentSum) * 100)
				Next i
				' Cumulative bands. With the shares above, a roll of 1 to 20 picks 2, 21 to 29
				' picks 3 and 30 to 38 picks 4. Everything higher, including the 2 points lost to
				' truncation, falls to player 5 through the Else.
				roll = RandomRange(1, 100)
				If roll <= Total(1) Then
					TargetNum = 1
				ElseIf roll > Total(1) And roll <= Total(1) + Total(2) Then 
					TargetNum = 2
				ElseIf roll > Total(1) + Total(2) And roll <= Total(1) + Total(2) + Total(3) Then 
					TargetNum = 3
				ElseIf roll > Total(1) + Total(2) + Total(3) And roll <= Total(1) + Total(2) + Total(3) + Total(4) Then 
					TargetNum = 4
				Else
					TargetNum = 5
				End If
				' Player 5 can win through the Else even with weight 0, because leftover points
				' land there; a holder in slot 5 then passes to 4. A holder in slot 1 is replaced
				' by a random slot from 2 to 5.
				If TargetNum = mWorking.PlayerWithBall Then
					If TargetNum = 1 Then
						TargetNum = RandomRange(2, 5)
					Else
						TargetNum -= 1
					End If
				End If
				
				'If the set is the motion offense then select the designated passer for the set.
				
			ElseIf .OffenseSet = 1 Then 
				' Motion offense: a fixed receiver for each version and stage, covering stages 1
				' to 3. DidRightPass is ignored here and changed3soptions stays False.
				If .PlayVersion = 1 Then
					If .PlayStage = 1 Then
						TargetNum = 2
					ElseIf .PlayStage = 2 Then 
						TargetNum = 5
					ElseIf .PlayStage = 3 Then 
						TargetNum = 1
					End If
				ElseIf .PlayVersion = 2 Then 
					If .PlayStage = 1 Then
						TargetNum = 3
					ElseIf .PlayStage = 2 Then 
						TargetNum = 4
					ElseIf .PlayStage = 3 Then 
						TargetNum = 1
					End If
				ElseIf .PlayVersion = 3 Then 
					If .PlayStage = 1 Then
						TargetNum = 2
					ElseIf .PlayStage = 2 Then 
						TargetNum = 5
					ElseIf .PlayStage = 3 Then 
						TargetNum = 4
					End If
				ElseIf .PlayVersion = 4 Then 
					If .PlayStage = 1 Then
						TargetNum = 2
					ElseIf .PlayStage = 2 Then 
						TargetNum = 3
					ElseIf .PlayStage = 3 Then 
						TargetNum = 4
					End If
				End If
				
				'IF the offense is in the power offense then there is a lot to look at and a lot of
				'variables to consider.  The play may be a one stage or two stage play and could
				'be either triple or double stack.  THIS CODE COULD BE MODIFIED LATER.  Currently
				'a random seelction is made in each situation for a decision.  An AI could be
				'set up here for each to look at the available alternatives and make a decision.
				
			ElseIf .OffenseSet = 2 Then 
				' From here through set 7 the tables share one pattern. Some stages have a fixed
				' receiver; in the others DidRightPass selects the alternative receiver and sets
				' changed3soptions.
				If .PlayVersion = 1 Then
					If .PlayStage = 1 Then
						TargetNum = 5
					ElseIf .PlayStage = 2 Then 
						' A right pass sends stage 2 to player 2 instead of 4 and is recorded in
						' changed3soptions. The later stages of this version follow the same form,
						' each with its own pair.
						If DidRightPass = True Then
							TargetNum = 2
							changed3soptions = True
						Else
							TargetNum = 4
						End If
					ElseIf .PlayStage = 3 Then 
						If DidRightPass = True Then
							TargetNum = 3
							changed3soptions = True
						Else
							TargetNum = 2
						End If
					ElseIf .PlayStage = 4 Then 
						If DidRightPass = True Then
							TargetNum = 1
							changed3soptions = True
						Else
							TargetNum = 3
						End If
					ElseIf .PlayStage = 5 Then 
						If DidRightPass = True Then
							TargetNum = 5
							changed3soptions = True
						Else
							TargetNum = 1
						End If
					End If
				ElseIf .PlayVersion = 2 Then 
					If .PlayStage = 1 Then
						TargetNum = 4
					ElseIf .PlayStage = 2 Then 
						If DidRightPass = True Then
							TargetNum = 3
							changed3soptions = True
						Else
							TargetNum = 5
						End If
					ElseIf .PlayStage = 3 Then 
						If DidRightPass = True Then
							TargetNum = 2
							changed3soptions = True
						Else
							TargetNum = 3
						End If
					ElseIf .PlayStage = 4 Then 
						If DidRightPass = True Then
							TargetNum = 1
							changed3soptions = True
						Else
							TargetNum = 2
						End If
					ElseIf .PlayStage = 5 Then 
						If DidRightPass = True Then
							TargetNum = 4
							changed3soptions = True
						Else
							TargetNum = 1
						End If
					End If
				ElseIf .PlayVersion = 3 Then 
					If .PlayStage = 1 Then
						TargetNum = 2
					ElseIf .PlayStage = 2 Then 
						If DidRightPass = True Then
							TargetNum = 1
							changed3soptions = True
						Else
							TargetNum = 5
						End If
					ElseIf .PlayStage = 3 Then 
						If DidRightPass = True Then
							TargetNum = 2
							changed3soptions = True
						Else
							TargetNum = 4
						End If
					' Stage 4 of this version is fixed at 2 whatever DidRightPass says.
					ElseIf .PlayStage = 4 Then 
						TargetNum = 2
					ElseIf .PlayStage = 5 Then 
						If DidRightPass = True Then
							TargetNum = 4
							changed3soptions = True
						Else
							TargetNum = 1
						End If
					End If
				ElseIf .PlayVersion = 4 Then 
					If .PlayStage = 1 Then
						TargetNum = 2
					ElseIf .PlayStage = 2 Then 
						If DidRightPass = True Then
							TargetNum = 1
							changed3soptions = True
						Else
							TargetNum = 4
						End If
					ElseIf .PlayStage = 3 Then 
						If DidRightPass = True Then
							TargetNum = 2
							changed3soptions = True
						Else
							TargetNum = 3
						End If
					ElseIf .PlayStage = 4 Then 
						TargetNum = 2
					ElseIf .PlayStage = 5 Then 
						If DidRightPass = True Then
							TargetNum = 3
							changed3soptions = True
						Else
							TargetNum = 1
						End If
					End If
				End If
				
				'if the offense is continuity three stack then there are many options modeled in
				'here.  For now it is an almost random selection, but could later be expanded to
				'include a more comprehensive decision making process.
				
			ElseIf .OffenseSet = 3 Then 
				' Three-stack continuity: stages 1 and 2 are fixed, and later stages branch on
				' DidRightPass.
				If .PlayVersion = 1 Then
					If .PlayStage = 1 Then
						TargetNum = 2
					ElseIf .PlayStage = 2 Then 
						TargetNum = 4
					ElseIf .PlayStage = 3 Then 
						If DidRightPass Then
							TargetNum = 2
							changed3soptions = True
						Else
							TargetNum = 5
						End If
					ElseIf .PlayStage = 4 Then 
						If DidRightPass Then
							TargetNum = 3
							changed3soptions = True
						Else
							TargetNum = 1
						End If
					ElseIf .PlayStage = 5 Then 
						TargetNum = 3
					End If
				ElseIf .PlayVersion = 2 Then 
					If .PlayStage = 1 Then
						TargetNum = 3
					ElseIf .PlayStage = 2 Then 
						TargetNum = 4
					ElseIf .PlayStage = 3 Then 
						If DidRightPass = True Then
							TargetNum = 3
							changed3soptions = True
						Else
							TargetNum = 5
						End If
					ElseIf .PlayStage = 4 Then 
						If DidRightPass = True Then
							TargetNum = 3
							changed3soptions = True
						Else
							TargetNum = 1
						End If
					ElseIf .PlayStage = 5 Then 
						TargetNum = 2
					End If
				ElseIf .PlayVersion = 3 Then 
					If .PlayStage = 1 Then
						TargetNum = 2
					ElseIf .PlayStage = 2 Then 
						TargetNum = 3
					ElseIf .PlayStage = 3 Then 
						If DidRightPass Then
							TargetNum = 4
							changed3soptions = True
						Else
							TargetNum = 5
						End If
					ElseIf .PlayStage = 4 Then 
						If DidRightPass = True Then
							' The alternative is itself a coin flip: a roll of 50 or less gives 2,
							' otherwise 4. changed3soptions is set whichever one wins.
							temp = RandomRange(1, 100)
							If temp <= 50 Then
								TargetNum = 2
							Else
								TargetNum = 4
							End If
							changed3soptions = True
						Else
							TargetNum = 1
						End If
					End If
				ElseIf .PlayVersion = 4 Then 
					If .PlayStage = 1 Then
						TargetNum = 3
					ElseIf .PlayStage = 2 Then 
						TargetNum = 2
					ElseIf .PlayStage = 3 Then 
						If DidRightPass = True Then
							TargetNum = 4
							changed3soptions = True
						Else
							TargetNum = 5
						End If
					ElseIf .PlayStage = 4 Then 
						If DidRightPass = True Then
							temp = RandomRange(1, 100)
							If temp <= 50 Then
								TargetNum = 3
							Else
								TargetNum = 4
							End If
							changed3soptions = True
						Else
							TargetNum = 1
						End If
					End If
				End If
				
				'If the offense is running dice series then there are two go to players to
				'pass to.  It is either 2 or 4 (and sometimes 5) that the ball will be passed to.
				'The AI random decision here indicates which of the two will get the ball.
				
			ElseIf .OffenseSet = 4 Then 
				' Versions 1 and 3 share one table and versions 2 and 4 share another; only the
				' second table reaches stage 6.
				If .PlayVersion = 1 Or .PlayVersion = 3 Then
					If .PlayStage = 1 Then
						TargetNum = 2
					ElseIf .PlayStage = 2 Then 
						TargetNum = 4
					ElseIf .PlayStage = 3 Then 
						If DidRightPass = True Then
							' In this stage a right pass splits evenly between 1 and 3; otherwise
							' the ball goes to 5.
							temp = RandomRange(1, 100)
							If temp <= 50 Then
								TargetNum = 1
							Else
								TargetNum = 3
							End If
							changed3soptions = True
						Else
							TargetNum = 5
						End If
					ElseIf .PlayStage = 4 Then 
						TargetNum = 2
					ElseIf .PlayStage = 5 Then 
						If DidRightPass = True Then
							temp = RandomRange(1, 100)
							If temp <= 50 Then
								TargetNum = 4
							Else
								TargetNum = 1
							End If
							changed3soptions = True
						Else
							TargetNum = 3
						End If
					End If
				ElseIf .PlayVersion = 2 Or .PlayVersion = 4 Then 
					If .PlayStage = 1 Then
						TargetNum = 5
					ElseIf .PlayStage = 2 Then 
						If DidRightPass = True Then
							temp = RandomRange(1, 100)
							If temp <= 50 Then
								TargetNum = 2
							Else
								TargetNum = 4
							End If
							changed3soptions = True
						Else
							TargetNum = 1
						End If
					ElseIf .PlayStage = 3 Then 
						TargetNum = 3
					ElseIf .PlayStage = 4 Then 
						If DidRightPass = True Then
							temp = RandomRange(1, 100)
							If temp <= 50 Then
								TargetNum = 5
							Else
								TargetNum = 2
							End If
							changed3soptions = True
						Else
							TargetNum = 4
						End If
					ElseIf .PlayStage = 5 Then 
						TargetNum = 1
					' Stage 6 exists only for versions 2 and 4.
					ElseIf .PlayStage = 6 Then 
						If DidRightPass = True Then
							temp = RandomRange(1, 100)
							If temp <= 50 Then
								TargetNum = 3
							Else
								TargetNum = 5
							End If
							changed3soptions = True
						Else
							TargetNum = 2
						End If
					End If
				End If
				
				'If the offense is Rocket options then the possible pass receivers are many, and
				'often two targets in the decision.
				
			ElseIf .OffenseSet = 5 Then 
				' Versions 1 and 2 run six stages and versions 3 and 4 run seven. Stage 7's
				' right-pass case splits between two receivers.
				If .PlayVersion = 1 Then
					If .PlayStage = 1 Then
						TargetNum = 3
					ElseIf .PlayStage = 2 Then 
						TargetNum = 5
					ElseIf .PlayStage = 3 Then 
						If DidRightPass Then
							TargetNum = 2
							changed3soptions = True
						Else
							TargetNum = 1
						End If
					ElseIf .PlayStage = 4 Then 
						If DidRightPass Then
							TargetNum = 4
							changed3soptions = True
						Else
							TargetNum = 2
						End If
					ElseIf .PlayStage = 5 Then 
						TargetNum = 5
					ElseIf .PlayStage = 6 Then 
						If DidRightPass Then
							TargetNum = 3
							changed3soptions = True
						Else
							TargetNum = 1
						End If
					End If
				ElseIf .PlayVersion = 2 Then 
					If .PlayStage = 1 Then
						TargetNum = 2
					ElseIf .PlayStage = 2 Then 
						TargetNum = 5
					ElseIf .PlayStage = 3 Then 
						If DidRightPass Then
							TargetNum = 3
							changed3soptions = True
						Else
							TargetNum = 1
						End If
					ElseIf .PlayStage = 4 Then 
						If DidRightPass Then
							TargetNum = 4
							changed3soptions = True
						Else
							TargetNum = 3
						End If
					ElseIf .PlayStage = 5 Then 
						TargetNum = 5
					ElseIf .PlayStage = 6 Then 
						If DidRightPass Then
							TargetNum = 2
							changed3soptions = True
						Else
							TargetNum = 1
						End If
					End If
				ElseIf .PlayVersion = 3 Then 
					If .PlayStage = 1 Then
						TargetNum = 2
					ElseIf .PlayStage = 2 Then 
						TargetNum = 5
					ElseIf .PlayStage = 3 Then 
						If DidRightPass = True Then
							temp = RandomRange(1, 100)
							If temp <= 50 Then
								TargetNum = 3
							Else
								TargetNum = 4
							End If
							changed3soptions = True
						Else
							TargetNum = 2
						End If
					ElseIf .PlayStage = 4 Then 
						TargetNum = 4
					ElseIf .PlayStage = 5 Then 
						If DidRightPass = True Then
							TargetNum = 3
							changed3soptions = True
						Else
							TargetNum = 2
						End If
					ElseIf .PlayStage = 6 Then 
						If DidRightPass = True Then
							TargetNum = 4
							changed3soptions = True
						Else
							TargetNum = 5
						End If
					ElseIf .PlayStage = 7 Then 
						If DidRightPass = True Then
							temp = RandomRange(1, 100)
							If temp <= 50 Then
								TargetNum = 1
							Else
								TargetNum = 4
							End If
							changed3soptions = True
						Else
							TargetNum = 2
						End If
					End If
				ElseIf .PlayVersion = 4 Then 
					If .PlayStage = 1 Then
						TargetNum = 2
					ElseIf .PlayStage = 2 Then 
						TargetNum = 5
					ElseIf .PlayStage = 3 Then 
						If DidRightPass = True Then
							temp = RandomRange(1, 100)
							If temp <= 50 Then
								TargetNum = 4
							Else
								TargetNum = 3
							End If
							changed3soptions = True
						Else
							TargetNum = 2
						End If
					ElseIf .PlayStage = 4 Then 
						TargetNum = 3
					ElseIf .PlayStage = 5 Then 
						If DidRightPass = True Then
							TargetNum = 4
							changed3soptions = True
						Else
							TargetNum = 2
						End If
					ElseIf .PlayStage = 6 Then 
						If DidRightPass = True Then
							TargetNum = 3
							changed3soptions = True
						Else
							TargetNum = 5
						End If
					ElseIf .PlayStage = 7 Then 
						If DidRightPass = True Then
							temp = RandomRange(1, 100)
							If temp <= 50 Then
								TargetNum = 1
							Else
								TargetNum = 3
							End If
							changed3soptions = True
						Else
							TargetNum = 2
						End If
					End If
				End If
				
				'IF the offense is horns then four possible teammates can be considered as targets
				
			ElseIf .OffenseSet = 6 Then 
				' Horns: the opening stages are fixed, and stage 6 targets 1 in every version.
				' Only one or two stages branch on DidRightPass.
				If .PlayVersion = 1 Then
					If .PlayStage = 1 Then
						TargetNum = 3
					ElseIf .PlayStage = 2 Then 
						TargetNum = 5
					ElseIf .PlayStage = 3 Then 
						TargetNum = 1
					ElseIf .PlayStage = 4 Then 
						TargetNum = 2
					ElseIf .PlayStage = 5 Then 
						If DidRightPass = True Then
							TargetNum = 5
							changed3soptions = True
						Else
							TargetNum = 4
						End If
					ElseIf .PlayStage = 6 Then 
						TargetNum = 1
					End If
				ElseIf .PlayVersion = 2 Then 
					If .PlayStage = 1 Then
						TargetNum = 2
					ElseIf .PlayStage = 2 Then 
						TargetNum = 4
					ElseIf .PlayStage = 3 Then 
						TargetNum = 1
					ElseIf .PlayStage = 4 Then 
						TargetNum = 3
					ElseIf .PlayStage = 5 Then 
						If DidRightPass = True Then
							TargetNum = 4
							changed3soptions = True
						Else
							TargetNum = 5
						End If
					ElseIf .PlayStage = 6 Then 
						TargetNum = 1
					End If
				ElseIf .PlayVersion = 3 Then 
					If .PlayStage = 1 Then
						TargetNum = 3
					ElseIf .PlayStage = 2 Then 
						TargetNum = 2
					ElseIf .PlayStage = 3 Then 
						TargetNum = 1
					ElseIf .PlayStage = 4 Then 
						If DidRightPass = True Then
							TargetNum = 4
							changed3soptions = True
						Else
							TargetNum = 5
						End If
					ElseIf .PlayStage = 5 Then 
						If DidRightPass = True Then
							TargetNum = 4
							changed3soptions = True
						Else
							TargetNum = 3
						End If
					ElseIf .PlayStage = 6 Then 
						TargetNum = 1
					End If
				ElseIf .PlayVersion = 4 Then 
					If .PlayStage = 1 Then
						TargetNum = 2
					ElseIf .PlayStage = 2 Then 
						TargetNum = 3
					ElseIf .PlayStage = 3 Then 
						TargetNum = 1
					ElseIf .PlayStage = 4 Then 
						If DidRightPass = True Then
							TargetNum = 5
							changed3soptions = True
						Else
							TargetNum = 4
						End If
					ElseIf .PlayStage = 5 Then 
						If DidRightPass = True Then
							TargetNum = 5
							changed3soptions = True
						Else
							TargetNum = 2
						End If
					ElseIf .PlayStage = 6 Then 
						TargetNum = 1
					End If
				End If
				
				'If the set is  KOBE then 3 targets are possible.
				
			ElseIf .OffenseSet = 7 Then 
				' Kobe: fixed stages alternate with DidRightPass stages. Versions 1 and 2 branch
				' at stages 2, 4 and 6; versions 3 and 4 branch at stages 4 and 6.
				If .PlayVersion = 1 Then
					If .PlayStage = 1 Then
						TargetNum = 3
					ElseIf .PlayStage = 2 Then 
						If DidRightPass = True Then
							TargetNum = 2
							changed3soptions = True
						Else
							TargetNum = 4
						End If
					ElseIf .PlayStage = 3 Then 
						TargetNum = 1
					ElseIf .PlayStage = 4 Then 
						If DidRightPass = True Then
							TargetNum = 3
							changed3soptions = True
						Else
							TargetNum = 2
						End If
					ElseIf .PlayStage = 5 Then 
						TargetNum = 5
					ElseIf .PlayStage = 6 Then 
						If DidRightPass = True Then
							TargetNum = 3
							changed3soptions = True
						Else
							TargetNum = 1
						End If
					End If
				ElseIf .PlayVersion = 2 Then 
					If .PlayStage = 1 Then
						TargetNum = 2
					ElseIf .PlayStage = 2 Then 
						If DidRightPass = True Then
							TargetNum = 3
							changed3soptions = True
						Else
							TargetNum = 5
						End If
					ElseIf .PlayStage = 3 Then 
						TargetNum = 1
					ElseIf .PlayStage = 4 Then 
						If DidRightPass = True Then
							TargetNum = 2
							changed3soptions = True
						Else
							TargetNum = 3
						End If
					ElseIf .PlayStage = 5 Then 
						TargetNum = 4
					ElseIf .PlayStage = 6 Then 
						If DidRightPass = True Then
							TargetNum = 2
							changed3soptions = True
						Else
							TargetNum = 1
						End If
					End If
				ElseIf .PlayVersion = 3 Then 
					If .PlayStage = 1 Then
						TargetNum = 3
					ElseIf .PlayStage = 2 Then 
						TargetNum = 5
					ElseIf .PlayStage = 3 Then 
						TargetNum = 2
					ElseIf .PlayStage = 4 Then 
						If DidRightPass = True Then
							TargetNum = 3
							changed3soptions = True
						Else
							TargetNum = 1
						End If
					ElseIf .PlayStage = 5 Then 
						TargetNum = 4
					ElseIf .PlayStage = 6 Then 
						If DidRightPass = True Then
							TargetNum = 1
							changed3soptions = True
						Else
							TargetNum = 2
						End If
					End If
				ElseIf .PlayVersion = 4 Then 
					If .PlayStage = 1 Then
						TargetNum = 4
					ElseIf .PlayStage = 2 Then 
						TargetNum = 2
					ElseIf .PlayStage = 3 Then 
						TargetNum = 5
					ElseIf .PlayStage = 4 Then 
						If DidRightPass = True Then
							TargetNum = 4
							changed3soptions = True
						Else
							TargetNum = 1
						End If
					ElseIf .PlayStage = 5 Then 
						TargetNum = 3
					ElseIf .PlayStage = 6 Then 
						If DidRightPass = True Then
							TargetNum = 1
							changed3soptions = True
						Else
							TargetNum = 2
						End If
					End If
				End If
				
				'If the set involves a combo set then the pass target is always 5 predominately
				'with an occasional spoke to change that.
				
			ElseIf .OffenseSet = 8 Then 
				' Sets 8 to 10 key on which slot holds the ball, and sometimes on BallPosition,
				' instead of PlayStage. DidRightPass changes the receiver here but never sets
				' changed3soptions, so these sets never mark MadeRightPass.
				If .PlayVersion = 1 Or .PlayVersion = 2 Then
					If mWorking.PlayerWithBall = 1 Then
						If DidRightPass = True Then
							TargetNum = 5
						Else
							temp = RandomRange(1, 100)
							If temp <= 50 Then
								TargetNum = 2
							Else
								TargetNum = 3
							End If
						End If
					ElseIf mWorking.PlayerWithBall = 2 Then 
						' With a right pass, holder 2 splits evenly between 4 and 5.
						If DidRightPass = True Then
							temp = RandomRange(1, 100)
							If temp <= 50 Then
								TargetNum = 4
							Else
								TargetNum = 5
							End If
						ElseIf mWorking.BallPosition = 4 Or mWorking.BallPosition = 8 Then 
							TargetNum = 1
						Else
							TargetNum = 3
						End If
					ElseIf mWorking.PlayerWithBall = 3 Then 
						If DidRightPass = True Then
							TargetNum = 4
						Else
							temp = RandomRange(1, 100)
							If temp <= 50 Then
								TargetNum = 2
							Else
								TargetNum = 1
							End If
						End If
					ElseIf mWorking.PlayerWithBall = 4 Then 
						' Holder 4 at BallPosition 11 swaps the general case: a right pass goes to
						' 1 instead of 3, and the even split picks 2 or 3 instead of 2 or 1.
						If mWorking.BallPosition = 11 Then
							If DidRightPass = True Then
								TargetNum = 1
							Else
								temp = RandomRange(1, 100)
								If temp <= 50 Then
									TargetNum = 2
								Else
									TargetNum = 3
								End If
							End If
						ElseIf DidRightPass = True Then 
							TargetNum = 3
						Else
							temp = RandomRange(1, 100)
							If temp <= 50 Then
								TargetNum = 2
							Else
								TargetNum = 1
							End If
						End If
					ElseIf mWorking.PlayerWithBall = 5 Then 
						If mWorking.BallPosition = 10 Then
							If DidRightPass = True Then
								TargetNum = 3
							Else
								temp = RandomRange(1, 100)
								If temp <= 50 Then
									TargetNum = 2
								Else
									TargetNum = 1
								End If
							End If
						ElseIf DidRightPass = True Then 
							TargetNum = 1
						Else
							temp = RandomRange(1, 100)
							If temp <= 50 Then
								TargetNum = 2
							Else
								TargetNum = 3
							End If
						End If
					End If
				ElseIf .PlayVersion = 3 Or .PlayVersion = 4 Then 
					If mWorking.PlayerWithBall = 1 Then
						If DidRightPass = True Then
							TargetNum = 5
						Else
							temp = RandomRange(1, 100)
							If temp <= 50 Then
								TargetNum = 2
							Else
								TargetNum = 4
							End If
						End If
					ElseIf mWorking.PlayerWithBall = 2 Then 
						If DidRightPass = True Then
							TargetNum = 5
						Else
							temp = RandomRange(1, 100)
							If temp <= 50 Then
								TargetNum = 1
							Else
								TargetNum = 3
							End If
						End If
					ElseIf mWorking.PlayerWithBall = 3 Then 
						If DidRightPass = True Then
							TargetNum = 5
						Else
							temp = RandomRange(1, 100)
							' Weighted 80/20: a roll of 1 to 80 gives 2, and 81 to 100 gives 1.
							If temp <= 80 Then
								TargetNum = 2
							Else
								TargetNum = 1
							End If
						End If
					ElseIf mWorking.PlayerWithBall = 4 Then 
						If DidRightPass = True Then
							TargetNum = 5
						Else
							temp = RandomRange(1, 100)
							If temp <= 80 Then
								TargetNum = 1
							Else
								TargetNum = 2
							End If
						End If
					ElseIf mWorking.PlayerWithBall = 5 Then 
						If DidRightPass = True Then
							temp = RandomRange(1, 100)
							If temp <= 50 Then
								TargetNum = 3
							Else
								TargetNum = 4
							End If
						Else
							temp = RandomRange(1, 100)
							If temp <= 50 Then
								TargetNum = 2
							Else
								TargetNum = 1
							End If
						End If
					End If
				End If
				
				'Decision targets are mixed depending on version when the offense is running FLEX.
				
			ElseIf .OffenseSet = 9 Then 
				' Flex versions 1 and 2. Holders 2 and 3 split evenly between 1 and 4 only at
				' their own BallPosition (2 or 3); elsewhere they pass to 1.
				If .PlayVersion = 1 Or .PlayVersion = 2 Then
					If mWorking.PlayerWithBall = 1 Then
						If DidRightPass = True Then
							TargetNum = 5
						Else
							temp = RandomRange(1, 100)
							If temp <= 50 Then
								TargetNum = 2
							Else
								TargetNum = 3
							End If
						End If
					ElseIf mWorking.PlayerWithBall = 2 Then 
						If DidRightPass = True Then
							TargetNum = 5
						Else
							If mWorking.BallPosition = 2 Then
								temp = RandomRange(1, 100)
								If temp <= 50 Then
									TargetNum = 1
								Else
									TargetNum = 4
								End If
							Else
								TargetNum = 1
							End If
						End If
					ElseIf mWorking.PlayerWithBall = 3 Then 
						If DidRightPass = True Then
							TargetNum = 5
						Else
							If mWorking.BallPosition = 3 Then
								temp = RandomRange(1, 100)
								If temp <= 50 Then
									TargetNum = 1
								Else
									TargetNum = 4
								End If
							Else
								TargetNum = 1
							End If
						End If
					ElseIf mWorking.PlayerWithBall = 4 Then 
						If mWorking.BallPosition = 4 Or mWorking.BallPosition = 8 Then
							If DidRightPass = True Then
								temp = RandomRange(1, 100)
								If temp <= 50 Then
									TargetNum = 5
								Else
									TargetNum = 3
								End If
							Else
								temp = RandomRange(1, 100)
								' An 85/15 split favouring 2 when holder 4 is at BallPosition 4 or
								' 8 with no right pass; at other positions the same odds favour 3.
								If temp <= 85 Then
									TargetNum = 2
								Else
									TargetNum = 1
								End If
							End If
						ElseIf DidRightPass = True Then 
							temp = RandomRange(1, 100)
							If temp <= 50 Then
								TargetNum = 5
							Else
								TargetNum = 2
							End If
						Else
							temp = RandomRange(1, 100)
							If temp <= 85 Then
								TargetNum = 3
							Else
								TargetNum = 1
							End If
						End If
					ElseIf mWorking.PlayerWithBall = 5 Then 
						' Three-way split by thresholds: 1 to 40 gives 3, 41 to 80 gives 2, and 81
						' to 100 gives 1.
						If mWorking.BallPosition = 14 Then
							If DidRightPass = True Then
								TargetNum = 4
							Else
								temp = RandomRange(1, 100)
								If temp <= 40 Then
									TargetNum = 3
								ElseIf temp <= 80 Then 
									TargetNum = 2
								Else
									TargetNum = 1
								End If
							End If
						ElseIf DidRightPass = True Then 
							' For holder 5 away from BallPosition 14, a right pass is tested
							' before BallPosition, so positions 12 and 13 matter only when
							' DidRightPass is False.
							TargetNum = 3
						ElseIf mWorking.BallPosition = 12 Then 
							temp = RandomRange(1, 100)
							If temp <= 40 Then
								TargetNum = 2
							ElseIf temp <= 80 Then 
								TargetNum = 4
							Else
								TargetNum = 1
							End If
						ElseIf mWorking.BallPosition = 13 Then 
							temp = RandomRange(1, 100)
							If temp <= 40 Then
								TargetNum = 3
							ElseIf temp <= 80 Then 
								TargetNum = 4
							Else
								TargetNum = 1
							End If
						Else
							' Four-way split: 30 percent to 1, 30 to 2, 20 to 3 and 20 to 4.
							temp = RandomRange(1, 100)
							If temp <= 30 Then
								TargetNum = 1
							ElseIf temp <= 60 Then 
								TargetNum = 2
							ElseIf temp <= 80 Then 
								TargetNum = 3
							Else
								TargetNum = 4
							End If
						End If
					End If
				' Flex versions 3 and 4: holders 2 and 3 pass to 1 without a right pass, and split
				' 80/20 with one.
				ElseIf .PlayVersion = 3 Or .PlayVersion = 4 Then 
					If mWorking.PlayerWithBall = 1 Then
						If DidRightPass = True Then
							TargetNum = 5
						Else
							temp = RandomRange(1, 100)
							If temp <= 50 Then
								TargetNum = 2
							Else
								TargetNum = 3
							End If
						End If
					ElseIf mWorking.PlayerWithBall = 2 Then 
						If DidRightPass = True Then
							temp = RandomRange(1, 100)
							If temp <= 80 Then
								TargetNum = 3
							Else
								TargetNum = 5
							End If
						Else
							TargetNum = 1
						End If
					ElseIf mWorking.PlayerWithBall = 3 Then 
						If DidRightPass = True Then
							temp = RandomRange(1, 100)
							If temp <= 80 Then
								TargetNum = 2
							Else
								TargetNum = 4
							End If
						Else
							TargetNum = 1
						End If
					ElseIf mWorking.PlayerWithBall = 4 Then 
						If DidRightPass = True Then
							TargetNum = 2
						Else
							temp = RandomRange(1, 100)
							If temp <= 50 Then
								TargetNum = 3
							Else
								TargetNum = 1
							End If
						End If
					ElseIf mWorking.PlayerWithBall = 5 Then 
						If mWorking.BallPosition = 14 Then
							If DidRightPass = True Then
								TargetNum = 4
							Else
								temp = RandomRange(1, 100)
								If temp <= 40 Then
									TargetNum = 3
								ElseIf temp <= 80 Then 
									TargetNum = 2
								Else
									TargetNum = 1
								End If
							End If
						ElseIf DidRightPass = True Then 
							TargetNum = 3
						Else
							temp = RandomRange(1, 100)
							If temp <= 50 Then
								TargetNum = 2
							Else
								TargetNum = 1
							End If
						End If
					End If
				End If
				
				'If the offense is running Double stack plays then two possible targets come into
				'play.
				
			ElseIf .OffenseSet = 10 Then 
				' Double stack. Holder 2 at BallPosition 4 or 8 switches the pair of receivers
				' from 5 and 3 to 4 and 1.
				If .PlayVersion = 1 Or .PlayVersion = 2 Then
					If mWorking.PlayerWithBall = 1 Then
						If DidRightPass = True Then
							TargetNum = 5
						Else
							temp = RandomRange(1, 100)
							If temp <= 50 Then
								TargetNum = 2
							Else
								TargetNum = 3
							End If
						End If
					ElseIf mWorking.PlayerWithBall = 2 Then 
						If mWorking.BallPosition = 4 Or mWorking.BallPosition = 8 Then
							If DidRightPass = True Then
								TargetNum = 4
							Else
								TargetNum = 1
							End If
						ElseIf DidRightPass = True Then 
							TargetNum = 5
						Else
							TargetNum = 3
						End If
					ElseIf mWorking.PlayerWithBall = 3 Then 
						If DidRightPass = True Then
							TargetNum = 4
						Else
							temp = RandomRange(1, 100)
							If temp <= 50 Then
								TargetNum = 1
							Else
								TargetNum = 2
							End If
						End If
					ElseIf mWorking.PlayerWithBall = 4 Then 
						If DidRightPass = True Then
							TargetNum = 5
						Else
							temp = RandomRange(1, 100)
							If temp <= 50 Then
								TargetNum = 2
							Else
								TargetNum = 1
							End If
						End If
					ElseIf mWorking.PlayerWithBall = 5 Then 
						If DidRightPass = True Then
							TargetNum = 4
						Else
							temp = RandomRange(1, 100)
							If temp <= 50 Then
								TargetNum = 2
							Else
								TargetNum = 3
							End If
						End If
					End If
				ElseIf .PlayVersion = 3 Or .PlayVersion = 4 Then 
					If mWorking.PlayerWithBall = 1 Then
						' Holder 1 in versions 3 and 4 is keyed on BallPosition 1, 4 or 5. Any
						' other position ignores DidRightPass and draws 30/30/20/20 among 2, 3, 4
						' and 5.
						If mWorking.BallPosition = 1 Then
							If DidRightPass = True Then
								TargetNum = 5
							Else
								temp = RandomRange(1, 100)
								If temp <= 50 Then
									TargetNum = 2
								Else
									TargetNum = 3
								End If
							End If
						ElseIf mWorking.BallPosition = 4 Then 
							If DidRightPass = True Then
								TargetNum = 5
							Else
								TargetNum = 2
							End If
						ElseIf mWorking.BallPosition = 5 Then 
							If DidRightPass = True Then
								TargetNum = 4
							Else
								TargetNum = 3
							End If
						Else
							temp = RandomRange(1, 100)
							If temp <= 30 Then
								TargetNum = 2
							ElseIf temp <= 60 Then 
								TargetNum = 3
							ElseIf temp <= 80 Then 
								TargetNum = 4
							Else
								TargetNum = 5
							End If
						End If
					ElseIf mWorking.PlayerWithBall = 2 Then 
						If DidRightPass = True Then
							TargetNum = 5
						Else
							TargetNum = 1
						End If
					ElseIf mWorking.PlayerWithBall = 3 Then 
						If DidRightPass = True Then
							TargetNum = 4
						Else
							TargetNum = 1
						End If
					ElseIf mWorking.PlayerWithBall = 4 Then 
						If DidRightPass = True Then
							TargetNum = 5
						Else
							temp = RandomRange(1, 100)
							If temp <= 50 Then
								TargetNum = 3
							Else
								TargetNum = 1
							End If
						End If
					ElseIf mWorking.PlayerWithBall = 5 Then 
						' Holder 5 at BallPosition 14 uses the same 40/40/20 split as in flex.
						' Elsewhere a right pass goes to 4, and otherwise the ball goes to 2 or 1
						' evenly.
						If mWorking.BallPosition = 14 Then
							If DidRightPass = True Then
								TargetNum = 4
							Else
								temp = RandomRange(1, 100)
								If temp <= 40 Then
									TargetNum = 3
								ElseIf temp <= 80 Then 
									TargetNum = 2
								Else
									TargetNum = 1
								End If
							End If
						ElseIf DidRightPass = True Then 
							TargetNum = 4
						Else
							temp = RandomRange(1, 100)
							If temp <= 50 Then
								TargetNum = 2
							Else
								TargetNum = 1
							End If
						End If
					End If
				End If
				
				'If the set is a flare then the target is the player called for the play.
				
			ElseIf .OffenseSet = 11 Then 
				' Flare: the receiver is the in-game slot whose PlayerID equals PlayerCalled(2).
				' If several slots match, the last one wins; if none match, TargetNum stays 0 for
				' the random fallback.
				For i = 1 To 5
					If mInGame(mWorking.Possession, i).PlayerID = mTeam(mWorking.Possession).PlayerCalled(2) Then
						TargetNum = i
					End If
				Next i
				
				'If the set is criss cross then the target is the player called for the play.
				
			ElseIf .OffenseSet = 12 Then 
				' Criss cross uses the same PlayerCalled(2) lookup as flare.
				For i = 1 To 5
					If mInGame(mWorking.Possession, i).PlayerID = mTeam(mWorking.Possession).PlayerCalled(2) Then
						TargetNum = i
					End If
				Next i
				
				'If the set is vertical motion then the target is the player called for the play.
				
			ElseIf .OffenseSet = 13 Then 
				' Vertical motion uses the same lookup again.
				For i = 1 To 5
					If mInGame(mWorking.Possession, i).PlayerID = mTeam(mWorking.Possession).PlayerCalled(2) Then
						TargetNum = i
					End If
				Next i
				
				'If in the ATO deluxe series then look up the pass target designated by the play
				'called.
				
			ElseIf .OffenseSet > 13 Then 
				' Sets above 13 index the team's PlayIDs from 1, so set 14 reads PlayIDs(1), and
				' that play's GetTarget is given the stage. Its answer still passes through the
				' holder and zero checks below.
				TargetNum = PlayList(mTeam(mWorking.Possession).PlayIDs(.OffenseSet - 13)).GetTarget(.PlayStage)
			End If
			
		End With
		
		'If the designed right pass was made in one of the play sets then mark it for the
		'possession.  If no valid target was found then pick a random teammate.
		
		If DidRightPass = True And changed3soptions = True And mPossession.OffenseSet <= 7 Then
			mPossession.MadeRightPass = True
		End If
		' Catches what every branch leaves over: a stage or holder a table does not list
		' (TargetNum 0), a called player not on the floor, or a table or GetTarget answer that
		' names the holder.
		If TargetNum = mWorking.PlayerWithBall Or TargetNum = 0 Then
			FoundTarget = False
			Do Until FoundTarget = True
				' Draws from 1 to 5 until the slot is not the holder's, so a target replaced here
				' is never the holder and never 0.
				TargetNum = RandomRange(1, 5)
				If TargetNum <> mWorking.PlayerWithBall Then
					FoundTarget = True
				End If
			Loop 
		End If
		' The returned number uses the same slot numbering that indexes mInGame for the team in
		' mWorking.Possession above.
		GetPassOption = TargetNum
		
	End Function
End Class
