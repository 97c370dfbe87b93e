' Builds one randomly generated PG into the shared oPlayer and depends on module-level
' RandomRange, dPointsAvail and sType. Most attributes follow the same pattern: a roll picks a
' band with a fixed chance, then a uniform value is drawn inside that band. The post, jumper and
' perimeter preferences are turned into percentages that sum to 100. The five rebounding, block,
' steal and passing weights are turned into shares, scaled by dPointsAvail, and may then be
' rewritten according to sType. Height and the scoring rating are only read, so they must be set
' on oPlayer before MakePG runs.
Partial Module modCreatePlayers
	' Object for currently created player

#Region "Create the PG"
	''' <summary>
	''' Because Rnd() returns a value in [0,1), each Int(Rnd()*n)+k below yields k to k+n-1. For
	''' example, Int(Rnd()*14)+25 gives 25 to 38.
	''' </summary>
	Private Sub MakePG()
		Dim iRoll As Integer
		Dim ltotal As Integer
		' Slots 1-5 hold raw weights and then their percentage shares. Slot 6 holds their sum, and
		' slot 0 is not used.
		Dim lValArray(6) As Integer
		Dim i As Integer
		Dim scale As Integer

		With oPlayer

			' Preferences

			'Height and Dunking
			ltotal = 0
			' Players of height 74 or less never get a dunk preference. Taller players have an
			' even chance of 0 or a value from 25 to 38.
			If .Height <= 74 Then
				.PrefDunk = 0
			Else
				iRoll = RandomRange(1, 100)
				If iRoll <= 50 Then
					.PrefDunk = 0
				Else
					.PrefDunk = Int(Rnd()*14) + 25
				End If
			End If

			'Drive
			iRoll = RandomRange(1, 100)
			' The drive bands are 15% for 1-10, 38% for 11-20, 30% for 21-30, 14% for 31-40 and 3%
			' for 41-45. PrefDrive is not added to ltotal, so it stays a raw value.
			If iRoll <= 15 Then
				.PrefDrive = Int(Rnd()*10) + 1
			ElseIf iRoll <= 53 Then
				.PrefDrive = Int(Rnd()*10) + 11
			ElseIf iRoll <= 83 Then
				.PrefDrive = Int(Rnd()*10) + 21
			ElseIf iRoll <= 97 Then
				.PrefDrive = Int(Rnd()*10) + 31
			Else
				.PrefDrive = Int(Rnd()*5) + 41
			End If

			'Post
			iRoll = RandomRange(1, 100)
			' In 60% of players the post preference is zero. Non-zero values run from 1 to 35.
			If iRoll <= 60 Then
				.PrefPost = 0
			ElseIf iRoll <= 85 Then
				.PrefPost = Int(Rnd()*5) + 1
			ElseIf iRoll <= 90 Then
				.PrefPost = Int(Rnd()*5) + 6
			ElseIf iRoll <= 95 Then
				.PrefPost = Int(Rnd()*10) + 11
			ElseIf iRoll <= 98 Then
				.PrefPost = Int(Rnd()*10) + 21
			Else
				.PrefPost = Int(Rnd()*5) + 31
			End If
			' The jumper draw is at least 15, so ltotal is never zero when the normalisation below
			' divides by it.
			ltotal = ltotal + .PrefPost

			'Jumper
			iRoll = RandomRange(1, 100)
			' The jumper bands are uneven in width. For example, rolls 36-50 give only 43-45.
			If iRoll <= 2 Then
				.PrefJumper = Int(Rnd()*16) + 15
			ElseIf iRoll <= 15 Then
				.PrefJumper = Int(Rnd()*4) + 30
			ElseIf iRoll <= 25 Then
				.PrefJumper = Int(Rnd()*6) + 34
			ElseIf iRoll <= 35 Then
				.PrefJumper = Int(Rnd()*3) + 40
			ElseIf iRoll <= 50 Then
				.PrefJumper = Int(Rnd()*3) + 43
			ElseIf iRoll <= 55 Then
				.PrefJumper = Int(Rnd()*5) + 46
			ElseIf iRoll <= 60 Then
				.PrefJumper = Int(Rnd()*4) + 51
			ElseIf iRoll <= 65 Then
				.PrefJumper = Int(Rnd()*2) + 55
			ElseIf iRoll <= 70 Then
				.PrefJumper = Int(Rnd()*3) + 57
			ElseIf iRoll <= 80 Then
				.PrefJumper = Int(Rnd()*3) + 60
			ElseIf iRoll <= 90 Then
				.PrefJumper = Int(Rnd()*6) + 63
			ElseIf iRoll <= 95 Then
				.PrefJumper = Int(Rnd()*4) + 69
			Else
				.PrefJumper = Int(Rnd()*9) + 72
			End If
			ltotal = ltotal + .PrefJumper

			'Perim
			iRoll = RandomRange(1, 100)
			If iRoll <= 10 Then
				.PrefPerim = Int(Rnd()*5) + 1
			ElseIf iRoll <= 20 Then
				.PrefPerim = Int(Rnd()*5) + 6
			ElseIf iRoll <= 30 Then
				.PrefPerim = Int(Rnd()*5) + 11
			ElseIf iRoll <= 40 Then
				.PrefPerim = Int(Rnd()*5) + 16
			ElseIf iRoll <= 50 Then
				.PrefPerim = Int(Rnd()*3) + 21
			ElseIf iRoll <= 60 Then
				.PrefPerim = Int(Rnd()*6) + 24
			ElseIf iRoll <= 70 Then
				.PrefPerim = Int(Rnd()*2) + 30
			ElseIf iRoll <= 85 Then
				.PrefPerim = Int(Rnd()*4) + 32
			ElseIf iRoll <= 90 Then
				.PrefPerim = Int(Rnd()*6) + 36
			ElseIf iRoll <= 95 Then
				.PrefPerim = Int(Rnd()*9) + 42
			Else
				.PrefPerim = Int(Rnd()*10) + 51
			End If
			ltotal = ltotal + .PrefPerim

			' Post and perimeter become truncated percentages, and jumper takes the remainder, so
			' the three sum to exactly 100. Example: post 0, jumper 45 and perimeter 30 give
			' ltotal 75, so post is 0, perimeter 40 and jumper 60.
			.PrefPost = Int(CDbl(.PrefPost) / ltotal * 100)
			.PrefPerim = Int(CDbl(.PrefPerim) / ltotal * 100)
			.PrefJumper = 100 - .PrefPost - .PrefPerim

			'Attributes
			'FG
			iRoll = RandomRange(1, 100)
			' The FGD bands are 11% for 35-45, 31% for 46-55, 35% for 56-60, 21% for 61-70 and 2%
			' for 71-80.
			If iRoll <= 11 Then
				.SetFGD(Int(Rnd()*11) + 35, 2)
			ElseIf iRoll <= 42 Then
				.SetFGD(Int(Rnd()*10) + 46, 2)
			ElseIf iRoll <= 77 Then
				.SetFGD(Int(Rnd()*5) + 56, 2)
			ElseIf iRoll <= 98 Then
				.SetFGD(Int(Rnd()*10) + 61, 2)
			Else
				.SetFGD(Int(Rnd()*10) + 71, 2)
			End If

			iRoll = RandomRange(1, 100)
			If iRoll <= 75 Then
				.SetFGI(RandomRange(41, 45), 2)
			ElseIf iRoll <= 85 Then
				.SetFGI(RandomRange(46, 50), 2)
			ElseIf iRoll <= 95 Then
				.SetFGI(RandomRange(51, 55), 2)
			Else
				.SetFGI(RandomRange(51, 60), 2)
			End If

			iRoll = RandomRange(1, 100)
			If iRoll <= 20 Then
				.SetFGJ(RandomRange(31, 35), 2)
			ElseIf iRoll <= 65 Then
				.SetFGJ(RandomRange(36, 40), 2)
			ElseIf iRoll <= 90 Then
				.SetFGJ(RandomRange(41, 45), 2)
			ElseIf iRoll <= 97 Then
				.SetFGJ(RandomRange(46, 50), 2)
			Else
				.SetFGJ(RandomRange(51, 55), 2)
			End If

			'FG3
			If .PrefPerim > 0 Then
				iRoll = RandomRange(1, 100)
				If iRoll <= 4 Then
					.SetFG3(Int(Rnd()*3) + 28, 2)
				ElseIf iRoll <= 24 Then
					.SetFG3(Int(Rnd()*5) + 30, 2)
				ElseIf iRoll <= 49 Then
					.SetFG3(Int(Rnd()*3) + 35, 2)
				ElseIf iRoll <= 70 Then
					.SetFG3(Int(Rnd()*4) + 37, 2)
				Else
					.SetFG3(Int(Rnd()*6) + 40, 2)
				End If
			Else
				.SetFG3(Int(Rnd()*3) + 1, 2)
			End If

			'FT
			iRoll = RandomRange(1, 100)
			' Free-throw values run from 60 to 94. Most players land in 75-89, because rolls 26-98
			' cover those two bands.
			If iRoll <= 4 Then
				.SetFT(Int(Rnd()*5) + 60, 2)
			ElseIf iRoll <= 8 Then
				.SetFT(Int(Rnd()*5) + 65, 2)
			ElseIf iRoll <= 25 Then
				.SetFT(Int(Rnd()*5) + 70, 2)
			ElseIf iRoll <= 51 Then
				.SetFT(Int(Rnd()*5) + 75, 2)
			ElseIf iRoll <= 82 Then
				.SetFT(Int(Rnd()*5) + 80, 2)
			ElseIf iRoll <= 98 Then
				.SetFT(Int(Rnd()*5) + 85, 2)
			Else
				.SetFT(Int(Rnd()*5) + 90, 2)
			End If

			'Others
			For i = 1 To 6
				lValArray(i) = 0
			Next i

			'OReb
			iRoll = Int(Rnd()*1000) + 1
			If iRoll <= 159 Then
				lValArray(1) = Int(Rnd()*16) + 19
			ElseIf iRoll <= 841 Then
				lValArray(1) = Int(Rnd()*47) + 35
			Else
				lValArray(1) = Int(Rnd()*54) + 82
			End If

			'DReb
			iRoll = Int(Rnd()*1000) + 1
			If iRoll <= 159 Then
				lValArray(2) = Int(Rnd()*25) + 216
			ElseIf iRoll <= 841 Then
				lValArray(2) = Int(Rnd()*105) + 241
			Else
				lValArray(2) = Int(Rnd()*83) + 346
			End If

			'Block
			iRoll = Int(Rnd()*1000) + 1
			If iRoll <= 159 Then
				lValArray(3) = Int(Rnd()*7) + 0
			ElseIf iRoll <= 841 Then
				lValArray(3) = Int(Rnd()*35) + 7
			Else
				lValArray(3) = Int(Rnd()*62) + 39
			End If

			'Steal
			iRoll = Int(Rnd()*1000) + 1
			If iRoll <= 159 Then
				lValArray(4) = Int(Rnd()*23) + 61
			ElseIf iRoll <= 841 Then
				lValArray(4) = Int(Rnd()*67) + 84
			Else
				lValArray(4) = Int(Rnd()*72) + 151
			End If

			'Passing
			iRoll = Int(Rnd()*1000) + 1
			If iRoll <= 159 Then
				lValArray(5) = Int(Rnd()*137) + 297
			ElseIf iRoll <= 841 Then
				lValArray(5) = Int(Rnd()*153) + 434
			Else
				lValArray(5) = Int(Rnd()*75) + 587
			End If

			'Calculate %ages for each relevant category
			'Preliminary addition
			For i = 1 To 5
				' The sum is at least 19+216+0+61+297 = 593, so the division below never divides
				' by zero.
				lValArray(6) = lValArray(6) + lValArray(i)
			Next i

			'Do the calcs
			For i = 1 To 5
				' Each share is truncated, so the five shares sum to 100 or less. Example: raw
				' values 50, 300, 20, 100 and 500 sum to 970, giving shares 5, 30, 2, 10 and 51.
				lValArray(i) = Int(CDbl(lValArray(i)) / lValArray(6) * 100)
			Next i

			'Make the assignments
			.SetOReb(Int(lValArray(1) / 100 * dPointsAvail / 4.5 * 70 + 30), 2)
			.SetDReb(Int(lValArray(2) / 100 * dPointsAvail / 11 * 70 + 30), 2)
			.SetBlock(Int(lValArray(3) / 100 * dPointsAvail / 3.5 * 70 + 30), 2)
			.SetSteal(Int(lValArray(4) / 100 * dPointsAvail / 2.5 * 70 + 30), 2)
			.SetPassing(Int(lValArray(5) / 100 * dPointsAvail / 11 * 70 + 30), 2)

			'5th tweak (applied by user preference)
			'Depending on which icon was clicked upon, add an arbitrary subfactor
			' to make the PGs more to the liking
			If modCreatePlayers.sType = "sub0star" Then
				' Every rating is overwritten here, whatever dPointsAvail is. scale is 25-124 here,
				' 50-149 for 0star and 75-174 for 1star.
				scale = Int(100 * Rnd()) + 25
				' Example: a passing share of 51 with scale 124 gives Int(63.24)+1 = 64.
				.SetOReb(Int(lValArray(1) / 100 * scale) + 1, 2)
				.SetDReb(Int(lValArray(2) / 100 * scale) + 1, 2)
				.SetBlock(Int(lValArray(3) / 100 * scale) + 1, 2)
				.SetSteal(Int(lValArray(4) / 100 * scale) + 1, 2)
				.SetPassing(Int(lValArray(5) / 100 * scale) + 1, 2)

			ElseIf modCreatePlayers.sType = "0star" Then
				scale = Int(100 * Rnd()) + 50
				' Only ratings left at the floor of 30 are replaced, with share * scale / 100 + 1,
				' so a zero share gives 1. Example: share 3 and scale 60 give 2.
				If .GetOReb(2) = 30 Then
					.SetOReb(Int(lValArray(1) / 100 * scale) + 1, 2)
				End If
				If .GetDReb(2) = 30 Then
					.SetDReb(Int(lValArray(2) / 100 * scale) + 1, 2)
				End If
				If .GetBlock(2) = 30 Then
					.SetBlock(Int(lValArray(3) / 100 * scale) + 1, 2)
				End If
				If .GetSteal(2) = 30 Then
					.SetSteal(Int(lValArray(4) / 100 * scale) + 1, 2)
				End If
				If .GetPassing(2) = 30 Then
					.SetPassing(Int(lValArray(5) / 100 * scale) + 1, 2)
				End If

			ElseIf modCreatePlayers.sType = "1star" Then
				scale = Int(100 * Rnd()) + 75
				' This uses the same rule as the 0star branch, only with a larger scale, so any
				' rating above 30 from the dPointsAvail formula is kept.
				If .GetOReb(2) = 30 Then
					.SetOReb(Int(lValArray(1) / 100 * scale) + 1, 2)
				End If
				If .GetDReb(2) = 30 Then
					.SetDReb(Int(lValArray(2) / 100 * scale) + 1, 2)
				End If
				If .GetBlock(2) = 30 Then
					.SetBlock(Int(lValArray(3) / 100 * scale) + 1, 2)
				End If
				If .GetSteal(2) = 30 Then
					.SetSteal(Int(lValArray(4) / 100 * scale) + 1, 2)
				End If
				If .GetPassing(2) = 30 Then
					.SetPassing(Int(lValArray(5) / 100 * scale) + 1, 2)
				End If
			End If

			'Handling
			iRoll = RandomRange(1, 100)
			' Handling runs from 50 to 77. Rolls 26-55 all give 68 or 69.
			If iRoll <= 10 Then
				.SetHandling(Int(Rnd()*6) + 50, 2)
			ElseIf iRoll <= 15 Then
				.SetHandling(Int(Rnd()*10) + 56, 2)
			ElseIf iRoll <= 25 Then
				.SetHandling(Int(Rnd()*2) + 66, 2)
			ElseIf iRoll <= 55 Then
				.SetHandling(Int(Rnd()*2) + 68, 2)
			ElseIf iRoll <= 70 Then
				.SetHandling(Int(Rnd()*2) + 70, 2)
			ElseIf iRoll <= 85 Then
				.SetHandling(Int(Rnd()*3) + 72, 2)
			Else
				.SetHandling(Int(Rnd()*3) + 75, 2)
			End If

			'Draw foul
			If .GetScoring(2) >= 80 Then
				.SetDrawFoul(Int(Rnd()*7) + 9, 2)
			ElseIf .GetScoring(2) >= 65 Then
				.SetDrawFoul(Int(Rnd()*9) + 7, 2)
			Else
				.SetDrawFoul(Int(Rnd()*9) + 2, 2)
			End If

			'Discipline
			iRoll = RandomRange(1, 100)
			' A 3% chance gives a wide 30-99 spread. Otherwise discipline is 70-84.
			If iRoll <= 3 Then
				.SetDiscipline(Int(Rnd()*70) + 30, 2)
			Else
				.SetDiscipline(Int(Rnd()*15) + 70, 2)
			End If

			'Athletic
			iRoll = RandomRange(1, 100)
			' The athletic bands are 5% for 90-99, 60% for 75-90, 30% for 65-80 and 5% for 40-65.
			' Neighbouring bands overlap at their edges.
			If iRoll <= 5 Then
				.SetAthletic(Int(Rnd()*10) + 90, 2)
			ElseIf iRoll <= 65 Then
				.SetAthletic(Int(Rnd()*16) + 75, 2)
			ElseIf iRoll <= 95 Then
				.SetAthletic(Int(Rnd()*16) + 65, 2)
			Else
				.SetAthletic(Int(Rnd()*26) + 40, 2)
			End If

		End With
	End Sub
#End Region

End Module
