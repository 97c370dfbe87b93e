' Generates random shooting preferences, shooting percentages, floor ratings and ability ratings
' for oPlayer. Most values come from a draw of 1 to 100 (or 1 to 1000) that selects a band, and
' then Int(Rnd() * n) + base picks a value inside that band. Post, jumper and perimeter
' preferences are drawn raw and then rescaled to shares of 100. The five floor ratings are drawn
' as raw weights in j, turned into shares of 100, scaled by dPointsAvail, and then possibly
' overwritten according to sType. oPlayer.Height, dPointsAvail and sType must be set before the
' call.
Option Strict Off
Option Explicit On
Partial Module modCreatePlayers
	Private Sub MakePF()
		Dim i As Integer
		' j(1) to j(5) hold raw weights for OReb, DReb, Block, Steal and Passing, and j(6)
		' accumulates their sum. Index 0 is not used.
		Dim j(6) As Integer
		Dim RandomNumber As Integer
		' Makes Percentage and numeric FG attributes
		With oPlayer
			' Preference values
			i = 0
			RandomNumber = RandomRange(1, 100)
			' A height of 74 or less gives PrefDunk 0; taller players get 32 to 61. PrefDunk is
			' not part of the rescaling into shares of 100.
			If .Height <= 74 Then
				.PrefDunk = 0 ' If you are 6-2 or less you cannot dunk!
			Else : .PrefDunk = Int(Rnd() * 30) + 32
			End If
			RandomNumber = RandomRange(1, 100)
			' For example, a draw of 45 falls in 32 To 59 and gives a PrefDrive of 31 to 40. Draws
			' of 76 to 100 give 51 to 60.
			Select Case RandomNumber
				Case Is <= 2 : .PrefDrive = Int(Rnd() * 10) + 0
				Case 3 To 7 : .PrefDrive = Int(Rnd() * 10) + 11
				Case 8 To 31 : .PrefDrive = Int(Rnd() * 10) + 21
				Case 32 To 59 : .PrefDrive = Int(Rnd() * 10) + 31
				Case 60 To 75 : .PrefDrive = Int(Rnd() * 10) + 41
				Case Else : .PrefDrive = Int(Rnd() * 10) + 51
			End Select
			RandomNumber = RandomRange(1, 100)
			Select Case RandomNumber
				' Raw PrefPost ranges from 1 to 80. It is added to i so that it can be rescaled
				' later.
				Case Is <= 5 : .PrefPost = Int(Rnd() * 9) + 1
				Case 6 To 10 : .PrefPost = Int(Rnd() * 5) + 10
				Case 11 To 25 : .PrefPost = Int(Rnd() * 6) + 15
				Case 26 To 35 : .PrefPost = Int(Rnd() * 5) + 21
				Case 36 To 50 : .PrefPost = Int(Rnd() * 4) + 26
				Case 51 To 65 : .PrefPost = Int(Rnd() * 6) + 30
				Case 66 To 75 : .PrefPost = Int(Rnd() * 5) + 36
				Case 76 To 85 : .PrefPost = Int(Rnd() * 10) + 41
				Case 86 To 90 : .PrefPost = Int(Rnd() * 10) + 51
				Case 91 To 95 : .PrefPost = Int(Rnd() * 10) + 61
				Case Else : .PrefPost = Int(Rnd() * 10) + 71
			End Select
			i = i + .PrefPost
			RandomNumber = RandomRange(1, 100)
			If RandomNumber <= 10 Then
				.PrefJumper = Int(Rnd() * 11) + 10
			ElseIf RandomNumber <= 20 Then
				.PrefJumper = Int(Rnd() * 10) + 21
			ElseIf RandomNumber <= 30 Then
				.PrefJumper = Int(Rnd() * 10) + 31
			ElseIf RandomNumber <= 50 Then
				.PrefJumper = Int(Rnd() * 10) + 41
			ElseIf RandomNumber <= 62 Then
				.PrefJumper = Int(Rnd() * 3) + 51
			ElseIf RandomNumber <= 73 Then
				.PrefJumper = Int(Rnd() * 3) + 54
			ElseIf RandomNumber <= 84 Then
				.PrefJumper = Int(Rnd() * 6) + 57
			ElseIf RandomNumber <= 95 Then
				.PrefJumper = Int(Rnd() * 8) + 63
			Else : .PrefJumper = Int(Rnd() * 11) + 70
			End If
			i = i + .PrefJumper
			RandomNumber = RandomRange(1, 100)
			Select Case RandomNumber
				' Draws of 1 to 10 give a perimeter preference of 0. That zero survives the
				' rescaling and later selects the low FG3 branch.
				Case Is <= 10 : .PrefPerim = 0
				Case 11 To 25 : .PrefPerim = Int(Rnd() * 9) + 1
				Case 26 To 40 : .PrefPerim = Int(Rnd() * 10) + 10
				Case 41 To 70 : .PrefPerim = Int(Rnd() * 10) + 20
				Case 71 To 85 : .PrefPerim = Int(Rnd() * 10) + 30
				Case 86 To 99 : .PrefPerim = Int(Rnd() * 10) + 40
				Case Else : .PrefPerim = Int(Rnd() * 21) + 50
			End Select
			i = i + .PrefPerim
			' Each preference becomes a truncated percentage of i. For example, Post 25, Jumper 41
			' and Perim 9 give i = 75, which yields Post 33, Perim 12 and Jumper 55. i is at least
			' 11, because raw PrefPost is at least 1 and raw PrefJumper is at least 10, so the
			' division cannot be by zero.
			.PrefPost = Int(.PrefPost / i * 100)
			.PrefPerim = Int(.PrefPerim / i * 100)
			' Jumper takes whatever remains, so the three preferences always total exactly 100
			' despite the truncation.
			.PrefJumper = 100 - .PrefPost - .PrefPerim
			RandomNumber = RandomRange(1, 100)
			Select Case RandomNumber
				Case Is <= 18 : .SetFGD(Int(Rnd() * 6) + 50, 2)
				Case 19 To 38 : .SetFGD(Int(Rnd() * 5) + 56, 2)
				Case 39 To 63 : .SetFGD(Int(Rnd() * 5) + 61, 2)
				Case 64 To 94 : .SetFGD(Int(Rnd() * 10) + 66, 2)
				Case Else : .SetFGD(Int(Rnd() * 10) + 76, 2)
			End Select
			RandomNumber = RandomRange(1, 100)
			If RandomNumber <= 83 Then
				.SetFGI(RandomRange(46, 55), 2)
			ElseIf RandomNumber <= 93 Then
				.SetFGI(RandomRange(56, 60), 2)
			Else : .SetFGI(RandomRange(61, 65), 2)
			End If
			RandomNumber = RandomRange(1, 100)
			If RandomNumber <= 46 Then
				.SetFGJ(RandomRange(31, 35), 2)
			ElseIf RandomNumber <= 63 Then
				.SetFGJ(RandomRange(36, 40), 2)
			ElseIf RandomNumber <= 91 Then
				.SetFGJ(RandomRange(41, 45), 2)
			ElseIf RandomNumber <= 98 Then
				.SetFGJ(RandomRange(46, 50), 2)
			Else : .SetFGJ(RandomRange(51, 55), 2)
			End If
			' OK, here we go with the FG3 numerical.  Only
			' need to do this stuff for guys with a 3pt pref.
			If .PrefPerim > 0 Then
				RandomNumber = RandomRange(1, 100)
				If RandomNumber <= 0 Then
					.SetFG3(Int(Rnd() * 5) + 1, 2)
				ElseIf RandomNumber <= 4 Then
					.SetFG3(Int(Rnd() * 5) + 20, 2)
				ElseIf RandomNumber <= 12 Then
					.SetFG3(Int(Rnd() * 5) + 25, 2)
				ElseIf RandomNumber <= 24 Then
					.SetFG3(Int(Rnd() * 5) + 27, 2)
				ElseIf RandomNumber <= 32 Then
					.SetFG3(Int(Rnd() * 5) + 30, 2)
				ElseIf RandomNumber <= 50 Then
					.SetFG3(Int(Rnd() * 5) + 32, 2)
				ElseIf RandomNumber <= 82 Then
					.SetFG3(Int(Rnd() * 5) + 34, 2)
				ElseIf RandomNumber <= 96 Then
					.SetFG3(Int(Rnd() * 5) + 36, 2)
				Else : .SetFG3(Int(Rnd() * 3) + 40, 2)
				End If
			Else
				' Players with no perimeter share get an FG3 of only 1 to 3.
				.SetFG3(Int(Rnd() * 3) + 1, 2)
			End If
			RandomNumber = RandomRange(1, 100)
			Select Case RandomNumber
				' FT ranges from 40 to 89. The widest band, draws 41 to 71, gives 70 to 74.
				Case Is <= 1 : .SetFT(Int(Rnd() * 5) + 40, 2)
				Case 2 To 3 : .SetFT(Int(Rnd() * 5) + 45, 2)
				Case 4 To 6 : .SetFT(Int(Rnd() * 5) + 50, 2)
				Case 7 To 11 : .SetFT(Int(Rnd() * 5) + 55, 2)
				Case 12 To 21 : .SetFT(Int(Rnd() * 5) + 60, 2)
				Case 22 To 40 : .SetFT(Int(Rnd() * 5) + 65, 2)
				Case 41 To 71 : .SetFT(Int(Rnd() * 5) + 70, 2)
				Case 72 To 91 : .SetFT(Int(Rnd() * 5) + 75, 2)
				Case 92 To 96 : .SetFT(Int(Rnd() * 5) + 80, 2)
				Case Else : .SetFT(Int(Rnd() * 5) + 85, 2)
			End Select
			' Now distribute the Offense, Defense and Passing as access points:
			Dim iCount As Integer
			' j(6) must start at 0 because the loop below accumulates the sum into it.
			For iCount = 1 To 6
				j(iCount) = 0
			Next iCount
			' Draws of 1 to 159 pick the low band, 160 to 841 the middle band, and 842 to 1000 the
			' high band. That is roughly 15.9%, 68.2% and 15.9%, the share of a normal curve
			' outside and inside one standard deviation.
			RandomNumber = Int(Rnd() * 1000) + 1
			If RandomNumber <= 159 Then  ' whole range 61-117, mean 89, (bell-shaped 4-5)
				j(1) = Int(Rnd() * 57) + 61
			ElseIf RandomNumber <= 841 Then ' whole range 118-248, mean 183, (bell-shapec 4-5)
				j(1) = Int(Rnd() * 131) + 118
			Else : j(1) = Int(Rnd() * 62) + 249
			End If
			RandomNumber = Int(Rnd() * 1000) + 1
			If RandomNumber <= 159 Then
				j(2) = Int(Rnd() * 101) + 318
			ElseIf RandomNumber <= 841 Then
				j(2) = Int(Rnd() * 137) + 419
			Else : j(2) = Int(Rnd() * 97) + 556
			End If
			RandomNumber = Int(Rnd() * 1000) + 1
			If RandomNumber <= 159 Then
				j(3) = Int(Rnd() * 20) + 21
			ElseIf RandomNumber <= 841 Then
				j(3) = Int(Rnd() * 84) + 42
			Else : j(3) = Int(Rnd() * 97) + 132
			End If
			RandomNumber = Int(Rnd() * 1000) + 1
			If RandomNumber <= 159 Then  ' whole range 14-54, mean 34, exp. 3.5
				j(4) = Int(Rnd() * 40) + 14
			ElseIf RandomNumber <= 841 Then
				j(4) = Int(Rnd() * 53) + 54
			Else : j(4) = Int(Rnd() * 61) + 107
			End If
			RandomNumber = Int(Rnd() * 1000) + 1
			If RandomNumber <= 159 Then  ' whole range 65-97, mean 81, (bell-shaped 3.5, sample)
				j(5) = Int(Rnd() * 32) + 65
			ElseIf RandomNumber <= 841 Then
				j(5) = Int(Rnd() * 118) + 92
			Else : j(5) = Int(Rnd() * 109) + 198
			End If
			For iCount = 1 To 5
				j(6) = j(6) + j(iCount)
			Next iCount
			For iCount = 1 To 5
				' Each weight becomes a truncated share of the total. For example, weights 100,
				' 500, 80, 60 and 150 sum to 890 and give 11, 56, 8, 6 and 16.
				j(iCount) = Int(j(iCount) / j(6) * 100)
			Next iCount
			' Now set the five attributes:
			.SetOReb(Int((j(1) / 100 * dPointsAvail / 4.5) * 70 + 30), 2)
			' Each rating is share / 100 * dPointsAvail, divided by its own constant, then times
			' 70 plus 30. A term that truncates to 0 therefore leaves exactly 30. For example, a
			' DReb share of 56 with dPointsAvail 10 gives 0.509 * 70 + 30, which truncates to 65.
			.SetDReb(Int((j(2) / 100 * dPointsAvail / 11) * 70 + 30), 2)
			.SetBlock(Int((j(3) / 100 * dPointsAvail / 3.5) * 70 + 30), 2)
			.SetSteal(Int((j(4) / 100 * dPointsAvail / 2.5) * 70 + 30), 2)
			.SetPassing(Int((j(5) / 100 * dPointsAvail / 11) * 70 + 30), 2)
			' Now let's adjust the numbers for VersatilePlayers only
			If sType = "sub0star" Then
				' For sub0star, all five ratings are replaced by share / 100 * scale + 1, with
				' scale from 25 to 124. For example, a share of 56 with scale 100 gives 57.
				Dim scale As Integer
				scale = Int(100 * Rnd()) + 25
				.SetOReb(Int((j(1) / 100 * scale) + 1), 2)
				.SetDReb(Int((j(2) / 100 * scale) + 1), 2)
				.SetBlock(Int((j(3) / 100 * scale) + 1), 2)
				.SetSteal(Int((j(4) / 100 * scale) + 1), 2)
				.SetPassing(Int((j(5) / 100 * scale) + 1), 2)
			ElseIf sType = "0star" Then
				Dim scale As Integer
				' For 0star, scale runs from 50 to 149. Only ratings still at the floor of 30 are
				' replaced.
				scale = Int(100 * Rnd()) + 50
				' Only change the ones that are 30 right now:
				If .GetOReb(2) = 30 Then
					.SetOReb(Int((j(1) / 100 * scale) + 1), 2)
				End If
				If .GetDReb(2) = 30 Then
					.SetDReb(Int((j(2) / 100 * scale) + 1), 2)
				End If
				If .GetBlock(2) = 30 Then
					.SetBlock(Int((j(3) / 100 * scale) + 1), 2)
				End If
				If .GetSteal(2) = 30 Then
					.SetSteal(Int((j(4) / 100 * scale) + 1), 2)
				End If
				If .GetPassing(2) = 30 Then
					.SetPassing(Int((j(5) / 100 * scale) + 1), 2)
				End If
			ElseIf sType = "1star" Then
				' 1star works the same way as 0star, but with scale from 75 to 174, so the replaced
				' floor ratings tend to be higher.
				Dim scale As Integer
				scale = Int(100 * Rnd()) + 75
				' Only change the ones that are 30 right now:
				If .GetOReb(2) = 30 Then
					.SetOReb(Int((j(1) / 100 * scale) + 1), 2)
				End If
				If .GetDReb(2) = 30 Then
					.SetDReb(Int((j(2) / 100 * scale) + 1), 2)
				End If
				If .GetBlock(2) = 30 Then
					.SetBlock(Int((j(3) / 100 * scale) + 1), 2)
				End If
				If .GetSteal(2) = 30 Then
					.SetSteal(Int((j(4) / 100 * scale) + 1), 2)
				End If
				If .GetPassing(2) = 30 Then
					.SetPassing(Int((j(5) / 100 * scale) + 1), 2)
				End If
			End If
			' Passing only
			RandomNumber = RandomRange(1, 100)
			' 36-38, M-37, T-4/3, exp 16
			If RandomNumber <= 5 Then
				.SetHandling(Int(Rnd() * 3) + 36, 2)
			ElseIf RandomNumber <= 15 Then
				.SetHandling(Int(Rnd() * 2) + 39, 2)
			ElseIf RandomNumber <= 20 Then
				.SetHandling(Int(Rnd() * 2) + 41, 2)
			ElseIf RandomNumber <= 30 Then
				.SetHandling(Int(Rnd() * 2) + 43, 2)
			ElseIf RandomNumber <= 50 Then
				.SetHandling(Int(Rnd() * 2) + 45, 2)
			ElseIf RandomNumber <= 65 Then
				.SetHandling(Int(Rnd() * 2) + 47, 2)
			ElseIf RandomNumber <= 80 Then
				.SetHandling(Int(Rnd() * 2) + 49, 2)
			ElseIf RandomNumber <= 85 Then
				.SetHandling(Int(Rnd() * 3) + 51, 2)
			ElseIf RandomNumber <= 90 Then
				.SetHandling(Int(Rnd() * 4) + 54, 2)
			Else : .SetHandling(Int(Rnd() * 5) + 58, 2)
			End If
			' Defense only
			RandomNumber = RandomRange(1, 100)
			' DrawFoul ranges from 5 to 25. Draws of 92 to 100 give the top band of 20 to 25.
			If RandomNumber <= 25 Then  ' 5=1/3, 10=2/3
				.SetDrawFoul(Int(Rnd() * 5) + 5, 2)
			ElseIf RandomNumber <= 60 Then
				.SetDrawFoul(Int(Rnd() * 5) + 10, 2)
			ElseIf RandomNumber <= 91 Then
				.SetDrawFoul(Int(Rnd() * 5) + 15, 2)
			Else : .SetDrawFoul(Int(Rnd() * 6) + 20, 2)
			End If
			RandomNumber = RandomRange(1, 100)
			' 3% of players get a wide Discipline range of 30 to 99. Everyone else gets 50 to 74.
			If RandomNumber <= 3 Then
				.SetDiscipline(Int(Rnd() * 70) + 30, 2)
			Else : .SetDiscipline(Int(Rnd() * 25) + 50, 2)
			End If
			' Athletic Ability
			RandomNumber = RandomRange(1, 100)
			' Athletic ranges from 40 to 99. Draws of 81 to 100 give the lowest band, 40 to 65.
			If RandomNumber <= 2 Then
				.SetAthletic(Int(Rnd() * 10) + 90, 2)
			ElseIf RandomNumber <= 35 Then
				.SetAthletic(Int(Rnd() * 16) + 75, 2)
			ElseIf RandomNumber <= 80 Then
				.SetAthletic(Int(Rnd() * 16) + 65, 2)
			Else : .SetAthletic(Int(Rnd() * 26) + 40, 2)
			End If
		End With
	End Sub
End Module
