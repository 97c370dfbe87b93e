' Builds a random shooting-guard profile on the passed recruit by rolling numbers against
' cumulative percentage bands and writing shot preferences, shooting percentages and skill ratings
' through its setters. Post, jumper and perimeter preferences are rolled raw and then rescaled
' into shares of 100. Offensive and defensive rebounding, blocks, steals and passing are rolled as
' weights, turned into percentage shares, and scaled by the module-level dPointsAvail. When sType
' is "0star" or "1star", any of those five ratings left at the floor of 30 is replaced by a share
' of a smaller random total. Handling, draw-foul, discipline and athleticism are set last, and
' draw-foul is banded on whatever GetScoring returns at that point.
Option Strict Off
Option Explicit On

Module modCreateRecruits
	
    '****************************************************************************************
    '*Functions Called
    '*GetOReb: clsPlayer.GetOReb
    '*GetDReb: clsPlayer.GetDReb
    '*GetBlock: clsPlayer.GetBlock
    '*GetSteal: clsPlayer.GetSteal
    '*GetPassing: clsPlayer.GetPassing
    '*GetScoring: clsPlayer.GetScoring
    '*SetAthletic: clsPlayer.SetAthletic
    '*SetBlock: clsPlayer.SetBlock
    '*SetDReb: clsPlayer.SetDReb
    '*SetDiscipline: clsPlayer.SetDiscipline
    '*SetDrawFoul: clsPlayer.SetDrawFoul
    '*SetFG3: clsPlayer.SetFG3
    '*SetFGD: clsPlayer.SetFGD
    '*SetFGI: clsPlayer.SetFGI
    '*SetFGJ: clsPlayer.SetFGJ
    '*SetFT: clsPlayer.SetFT
    '*SetHandling: clsPlayer.SetHandling
    '*SetOReb: clsPlayer.SetOReb
    '*SetPassing: clsPlayer.SetPassing
    '*SetSteal: clsPlayer.SetSteal
    '****************************************************************************************

    Private Sub MakeSG(ByVal oPlayer As clsRecruit)

        Dim iRoll As Integer
		Dim iTotal As Integer
		' Index 0 is never touched; slots 1 to 5 hold the five skill weights and slot 6 collects
		' their sum.
		Dim aiPointsTemp(6) As Integer
		Dim i As Integer
		Dim iTotalPoints As Integer
		With oPlayer
			
			iTotal = 0
			
			'DUNKING
			iRoll = Int(Rnd() * 100) + 1
			' Players 74 or shorter get no dunk preference; taller ones get 31 to 42. Dunk and
			' drive preferences stay on their own scale and are left out of the normalization
			' below.
			If .Height <= 74 Then
				.PrefDunk = 0
			Else
				.PrefDunk = Int(Rnd() * 12) + 31
			End If
			
			'DRIVING
			iRoll = Int(Rnd() * 100) + 1
			' Cumulative bands give 15% a drive preference of 1-10, 38% 11-20, 30% 21-30, 14%
			' 31-40 and 3% 41-45.
			If iRoll <= 15 Then
				.PrefDrive = Int(Rnd() * 10) + 1
			ElseIf iRoll <= 53 Then 
				.PrefDrive = Int(Rnd() * 10) + 11
			ElseIf iRoll <= 83 Then 
				.PrefDrive = Int(Rnd() * 10) + 21
			ElseIf iRoll <= 97 Then 
				.PrefDrive = Int(Rnd() * 10) + 31
			Else
				.PrefDrive = Int(Rnd() * 5) + 41
			End If
			
			'POST
			iRoll = Int(Rnd() * 100) + 1
			' A quarter of rolls give no post preference at all, and only 2% reach the 16-35 tail.
			If iRoll <= 25 Then
				.PrefPost = 0
			ElseIf iRoll <= 60 Then 
				.PrefPost = Int(Rnd() * 2) + 1
			ElseIf iRoll <= 80 Then 
				.PrefPost = Int(Rnd() * 2) + 3
			ElseIf iRoll <= 90 Then 
				.PrefPost = Int(Rnd() * 2) + 5
			ElseIf iRoll <= 95 Then 
				.PrefPost = Int(Rnd() * 4) + 7
			ElseIf iRoll <= 98 Then 
				.PrefPost = Int(Rnd() * 4) + 11
			Else
				.PrefPost = Int(Rnd() * 20) + 16
			End If
			iTotal = iTotal + .PrefPost
			
			'JUMPER
			iRoll = Int(Rnd() * 100) + 1
			' The jumper preference is never below 20, so iTotal is at least 20 and the division
			' in the rescale below cannot be by zero.
			If iRoll <= 5 Then
				.PrefJumper = Int(Rnd() * 5) + 20
			ElseIf iRoll <= 10 Then 
				.PrefJumper = Int(Rnd() * 5) + 25
			ElseIf iRoll <= 15 Then 
				.PrefJumper = Int(Rnd() * 5) + 30
			ElseIf iRoll <= 25 Then 
				.PrefJumper = Int(Rnd() * 5) + 35
			ElseIf iRoll <= 40 Then 
				.PrefJumper = Int(Rnd() * 6) + 40
			ElseIf iRoll <= 55 Then 
				.PrefJumper = Int(Rnd() * 5) + 46
			ElseIf iRoll <= 65 Then 
				.PrefJumper = Int(Rnd() * 4) + 51
			ElseIf iRoll <= 75 Then 
				.PrefJumper = Int(Rnd() * 5) + 55
			ElseIf iRoll <= 85 Then 
				.PrefJumper = Int(Rnd() * 4) + 60
			ElseIf iRoll <= 90 Then 
				.PrefJumper = Int(Rnd() * 5) + 64
			ElseIf iRoll <= 95 Then 
				.PrefJumper = Int(Rnd() * 3) + 69
			Else
				.PrefJumper = Int(Rnd() * 4) + 72
			End If
			iTotal = iTotal + .PrefJumper
			
			'PERIM
			iRoll = Int(Rnd() * 100) + 1
			If iRoll <= 5 Then
				.PrefPerim = Int(Rnd() * 5) + 1
			ElseIf iRoll <= 15 Then 
				.PrefPerim = Int(Rnd() * 4) + 6
			ElseIf iRoll <= 25 Then 
				.PrefPerim = Int(Rnd() * 6) + 10
			ElseIf iRoll <= 35 Then 
				.PrefPerim = Int(Rnd() * 5) + 16
			ElseIf iRoll <= 45 Then 
				.PrefPerim = Int(Rnd() * 4) + 21
			ElseIf iRoll <= 55 Then 
				.PrefPerim = Int(Rnd() * 4) + 24
			ElseIf iRoll <= 65 Then 
				.PrefPerim = Int(Rnd() * 3) + 28
			ElseIf iRoll <= 80 Then 
				.PrefPerim = Int(Rnd() * 5) + 31
			ElseIf iRoll <= 90 Then 
				.PrefPerim = Int(Rnd() * 5) + 36
			Else
				.PrefPerim = Int(Rnd() * 10) + 41
			End If
			iTotal = iTotal + .PrefPerim
			
			' Post and perimeter become truncated percentages of the three-way total, and jumper
			' takes the remainder so the three always sum to 100. Example: post 4, jumper 50,
			' perim 26 gives total 80, post Int(5) = 5, perim Int(32.5) = 32, jumper 63.
			.PrefPost = Int(CDbl(.PrefPost) / CDbl(iTotal) * 100)
			.PrefPerim = Int(CDbl(.PrefPerim) / CDbl(iTotal) * 100)
			.PrefJumper = 100 - .PrefPost - .PrefPerim
			
			'***FGD
			iRoll = Int(Rnd() * 100) + 1
			' Roughly the middle half of rolls, 11 to 66, land between 51 and 65.
			If iRoll <= 10 Then
				.SetFGD(Int(Rnd() * 11) + 40, 2)
			ElseIf iRoll <= 42 Then 
				.SetFGD(Int(Rnd() * 10) + 51, 2)
			ElseIf iRoll <= 66 Then 
				.SetFGD(Int(Rnd() * 5) + 61, 2)
			ElseIf iRoll <= 91 Then 
				.SetFGD(Int(Rnd() * 10) + 66, 2)
			Else
				.SetFGD(Int(Rnd() * 10) + 76, 2)
			End If
			
			'FGI
			iRoll = RandomRange(1, 100)
			' Most rolls, 73 of 100, fall in the lowest 41-45 band.
			If iRoll <= 73 Then
				.SetFGI(RandomRange(41, 45), 2)
			ElseIf iRoll <= 89 Then 
				.SetFGI(RandomRange(46, 55), 2)
			ElseIf iRoll <= 96 Then 
				.SetFGI(RandomRange(56, 60), 2)
			Else
				.SetFGI(RandomRange(61, 65), 2)
			End If
			
			'FGJ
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
				' PrefPerim here is already the rescaled share, not the raw roll.
				iRoll = Int(Rnd() * 100) + 1
				If iRoll <= 4 Then
					.SetFG3(Int(Rnd() * 3) + 27, 2)
				ElseIf iRoll <= 24 Then 
					.SetFG3(Int(Rnd() * 5) + 29, 2)
				ElseIf iRoll <= 49 Then 
					.SetFG3(Int(Rnd() * 3) + 34, 2)
				ElseIf iRoll <= 70 Then 
					.SetFG3(Int(Rnd() * 4) + 36, 2)
				Else
					.SetFG3(Int(Rnd() * 6) + 39, 2)
				End If
			Else
				' Reached only when truncation makes the perimeter share 0, which needs the raw
				' perimeter value to be under 1% of the total, for example 1 out of 160, giving a
				' three-point rating of 1 to 3.
				.SetFG3(Int(Rnd() * 3) + 1, 2)
			End If
			
			'FT
			iRoll = Int(Rnd() * 100) + 1
			' Free-throw ratings run from 60 to 94, with 33% of rolls in the 80-84 band.
			If iRoll <= 3 Then
				.SetFT(Int(Rnd() * 5) + 60, 2)
			ElseIf iRoll <= 6 Then 
				.SetFT(Int(Rnd() * 5) + 65, 2)
			ElseIf iRoll <= 26 Then 
				.SetFT(Int(Rnd() * 5) + 70, 2)
			ElseIf iRoll <= 50 Then 
				.SetFT(Int(Rnd() * 5) + 75, 2)
			ElseIf iRoll <= 83 Then 
				.SetFT(Int(Rnd() * 5) + 80, 2)
			ElseIf iRoll <= 98 Then 
				.SetFT(Int(Rnd() * 5) + 85, 2)
			Else
				.SetFT(Int(Rnd() * 5) + 90, 2)
			End If
			
			'ESTABLISH THE BASE POINT VALUES
			For i = 1 To 6
				' Slot 6 must start at zero because it accumulates the sum below.
				aiPointsTemp(i) = 0
			Next i
			
			'OREB
			iRoll = Int(Rnd() * 1000) + 1
			' Each skill weight uses a 1-1000 roll split 159 low, 682 middle and 159 high, so
			' about 68% of players land in the middle band.
			If iRoll <= 159 Then
				aiPointsTemp(1) = Int(Rnd() * 24) + 24
			ElseIf iRoll <= 841 Then 
				aiPointsTemp(1) = Int(Rnd() * 67) + 48
			Else
				aiPointsTemp(1) = Int(Rnd() * 94) + 115
			End If
			
			'DREB
			iRoll = Int(Rnd() * 1000) + 1
			If iRoll <= 159 Then
				aiPointsTemp(2) = Int(Rnd() * 61) + 269
			ElseIf iRoll <= 841 Then 
				aiPointsTemp(2) = Int(Rnd() * 143) + 330
			Else
				aiPointsTemp(2) = Int(Rnd() * 92) + 473
			End If
			
			'BLOCKS
			iRoll = Int(Rnd() * 1000) + 1
			If iRoll <= 159 Then
				aiPointsTemp(3) = Int(Rnd() * 24) + 0
			ElseIf iRoll <= 841 Then 
				aiPointsTemp(3) = Int(Rnd() * 56) + 24
			Else
				aiPointsTemp(3) = Int(Rnd() * 40) + 80
			End If
			
			'STEALS
			iRoll = Int(Rnd() * 1000) + 1
			If iRoll <= 159 Then
				aiPointsTemp(4) = Int(Rnd() * 39) + 60
			ElseIf iRoll <= 841 Then 
				aiPointsTemp(4) = Int(Rnd() * 69) + 99
			Else
				aiPointsTemp(4) = Int(Rnd() * 49) + 168
			End If
			
			'PASSINg
			iRoll = Int(Rnd() * 1000) + 1
			If iRoll <= 159 Then
				aiPointsTemp(5) = Int(Rnd() * 109) + 110
			ElseIf iRoll <= 841 Then 
				aiPointsTemp(5) = Int(Rnd() * 159) + 220
			Else
				aiPointsTemp(5) = Int(Rnd() * 65) + 379
			End If
			
			' The smallest possible sum is 24 + 269 + 0 + 60 + 110 = 463, so the divisor used next
			' is never zero.
			For i = 1 To 5
				aiPointsTemp(6) = aiPointsTemp(6) + aiPointsTemp(i)
			Next i
			For i = 1 To 5
				' Weights become truncated percentage shares. Example: 60, 400, 50, 120 and 300
				' sum to 930, giving 6, 43, 5, 12 and 32.
				aiPointsTemp(i) = Int(CDbl(aiPointsTemp(i)) / CDbl(aiPointsTemp(6)) * 100)
			Next i
			' Each rating is share/100 * dPointsAvail / divisor * 70 + 30, with a different
			' divisor per skill, so 30 is the floor when the product is under 1. Example: a DReb
			' share of 43 with dPointsAvail 11 gives 0.43 * 11 / 11 * 70 + 30 = 60.1, stored as
			' 60.
			.SetOReb(Int((aiPointsTemp(1) / 100) * dPointsAvail / 4.5 * 70 + 30), 2)
			.SetDReb(Int((aiPointsTemp(2) / 100) * dPointsAvail / 11 * 70 + 30), 2)
			.SetBlock(Int((aiPointsTemp(3) / 100) * dPointsAvail / 3.5 * 70 + 30), 2)
			.SetSteal(Int((aiPointsTemp(4) / 100) * dPointsAvail / 2.5 * 70 + 30), 2)
			.SetPassing(Int((aiPointsTemp(5) / 100) * dPointsAvail / 11 * 70 + 30), 2)

            ' For the two lowest tiers, a rating that stayed at exactly 30 is replaced by its
            ' share of iTotalPoints plus 1. For "0star" iTotalPoints is 50 to 149. Example: share
            ' 43 and total 100 give Int(43) + 1 = 44. Any other sType keeps the scaled ratings.
            If sType = "0star" Then
                iTotalPoints = Int((100 * Rnd()) + 50)
                If .GetOReb(2) = 30 Then .SetOReb(Int(aiPointsTemp(1) / 100 * iTotalPoints) + 1, 2)
                If .GetDReb(2) = 30 Then .SetDReb(Int(aiPointsTemp(2) / 100 * iTotalPoints) + 1, 2)
                If .GetBlock(2) = 30 Then .SetBlock(Int(aiPointsTemp(3) / 100 * iTotalPoints) + 1, 2)
                If .GetSteal(2) = 30 Then .SetSteal(Int(aiPointsTemp(4) / 100 * iTotalPoints) + 1, 2)
                If .GetPassing(2) = 30 Then .SetPassing(Int(aiPointsTemp(5) / 100 * iTotalPoints) + 1, 2)
            ElseIf sType = "1star" Then
                ' The "1star" total runs from 75 to 174, so its replacements are larger on average
                ' than "0star".
                iTotalPoints = Int((100 * Rnd()) + 75)
                If .GetOReb(2) = 30 Then .SetOReb(Int(aiPointsTemp(1) / 100 * iTotalPoints) + 1, 2)
                If .GetDReb(2) = 30 Then .SetDReb(Int(aiPointsTemp(2) / 100 * iTotalPoints) + 1, 2)
                If .GetBlock(2) = 30 Then .SetBlock(Int(aiPointsTemp(3) / 100 * iTotalPoints) + 1, 2)
                If .GetSteal(2) = 30 Then .SetSteal(Int(aiPointsTemp(4) / 100 * iTotalPoints) + 1, 2)
                If .GetPassing(2) = 30 Then .SetPassing(Int(aiPointsTemp(5) / 100 * iTotalPoints) + 1, 2)
            End If
			
			'HANDLING
			iRoll = Int(Rnd() * 100) + 1
			' Handling ranges from 44 to 76 over ten bands, with the widest share, 15%, at 50-52
			' and 59-61.
			If iRoll <= 5 Then
				.SetHandling(Int(Rnd() * 3) + 44, 2)
			ElseIf iRoll <= 15 Then 
				.SetHandling(Int(Rnd() * 3) + 47, 2)
			ElseIf iRoll <= 30 Then 
				.SetHandling(Int(Rnd() * 3) + 50, 2)
			ElseIf iRoll <= 40 Then 
				.SetHandling(Int(Rnd() * 4) + 53, 2)
			ElseIf iRoll <= 50 Then 
				.SetHandling(Int(Rnd() * 2) + 57, 2)
			ElseIf iRoll <= 65 Then 
				.SetHandling(Int(Rnd() * 3) + 59, 2)
			ElseIf iRoll <= 75 Then 
				.SetHandling(Int(Rnd() * 4) + 62, 2)
			ElseIf iRoll <= 85 Then 
				.SetHandling(Int(Rnd() * 3) + 66, 2)
			ElseIf iRoll <= 95 Then 
				.SetHandling(Int(Rnd() * 4) + 69, 2)
			Else
				.SetHandling(Int(Rnd() * 4) + 73, 2)
			End If
			
			'DRAWFOUL
			If .GetScoring(2) >= 80 Then
				' A scoring value of 80 or more gives 9-15, 65 to 79 gives 7-15, and anything
				' lower gives 3-11. The bands overlap, so higher scoring raises the floor and not
				' always the result.
				.SetDrawFoul(Int(Rnd() * 7) + 9, 2)
			ElseIf .GetScoring(2) >= 65 Then
				.SetDrawFoul(Int(Rnd() * 9) + 7, 2)
			Else
				.SetDrawFoul(Int(Rnd() * 9) + 3, 2)
			End If
			
			'DISCIPLINE
			iRoll = Int(Rnd() * 100) + 1
			' Only 3% of recruits get the wide 30-99 discipline range; the rest get 70-84.
			If iRoll <= 3 Then
				.SetDiscipline(Int(Rnd() * 70) + 30, 2)
			Else
				.SetDiscipline(Int(Rnd() * 15) + 70, 2)
			End If
			
			'ATHLETIC
			iRoll = Int(Rnd() * 100) + 1
			' Athletic bands overlap: 8% get 90-99, 62% get 75-90, 25% get 65-80 and the last 5%
			' get 40-65.
			If iRoll <= 8 Then
				.SetAthletic(Int(Rnd() * 10) + 90, 2)
			ElseIf iRoll <= 70 Then 
				.SetAthletic(Int(Rnd() * 16) + 75, 2)
			ElseIf iRoll <= 95 Then 
				.SetAthletic(Int(Rnd() * 16) + 65, 2)
			Else
				.SetAthletic(Int(Rnd() * 26) + 40, 2)
			End If
		End With
	End Sub
End Module
