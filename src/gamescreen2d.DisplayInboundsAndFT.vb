' Positions the players and the ball for three kinds of stoppage: a full-court inbound, a
' half-court inbound and a set where one player holds the ball with the other four around them.
' Each routine picks one of four layouts from the half and the team in possession. Between the
' first half and the second the same team switches ends of the court. They write target
' coordinates into the shared LocationHome, LocationAway and LocationBall arrays, where slots 1 to
' 5 are the players. When FastForward is off they then set sMoveType, call AnimateMovement and
' show the ball through the web UI.
Imports ElectricUI

Partial Public Class gamescreen2d
	Inherits BasePageHandler
	Implements ICustomPageBackground

	''' <summary>
	''' Lays out a full-court inbound. The offense's players 1 to 3 go to fixed spots at the
	''' inbounding end, players 4 and 5 slide from where they stood, and the defense is placed
	''' according to mPossession.DefenseSet. Both team layouts rely on the arrays already holding
	''' the previous positions, because several of the steps are relative moves rather than fixed
	''' spots.
	''' </summary>
	Private Sub DisplayInboundFull()
		'works for kickoff or touchdown where the could be putting in fg/xp team
		'will work for timeouts and punts
		'Display ball carrier with runner moves and normal gaint

		If mWorking.Half >= 2 Then
			'away inbound
			If mWorking.Possession = 0 Then
				'home has ball
				LocationHome_L(1) = 370
				' In the second half with home in possession, home works from the left end. Player
				' 3 at 197 is nearest the ball, which is placed at 217.
				LocationHome_T(1) = 346
				LocationHome_L(2) = 418
				LocationHome_T(2) = 217
				LocationHome_L(3) = 197
				LocationHome_T(3) = 275
				' Players 4 and 5 move 300 to the right of wherever they were and keep their
				' vertical position.
				LocationHome_L(4) += 300
				LocationHome_T(4) = LocationHome_T(4)
				LocationHome_L(5) += 300
				LocationHome_T(5) = LocationHome_T(5)

				' For any set of 5 or below, every defender moves 400 to the right of their
				' current spot. A set above 10 matches no branch, so the defense stays where it
				' was.
				If mPossession.DefenseSet <= 5 Then
					LocationAway_L(1) += 400
					LocationAway_T(1) = LocationAway_T(1)
					LocationAway_L(2) += 400
					LocationAway_T(2) = LocationAway_T(2)
					LocationAway_L(3) += 400
					LocationAway_T(3) = LocationAway_T(3)
					LocationAway_L(4) += 400
					LocationAway_T(4) = LocationAway_T(4)
					LocationAway_L(5) += 400
					LocationAway_T(5) = LocationAway_T(5)
				ElseIf mPossession.DefenseSet = 6 Then
					'on an offset from each defender
					LocationAway_L(mInGame(mWorking.Possession, 1).DefendedBy) = LocationHome_L(1) + 40
					' Each attacker's DefendedBy gives the index of the defender to move, who is
					' placed 40 to the right at the same height. For example, home player 1 at
					' (370, 346) puts their defender at (410, 346). For players 4 and 5 this uses
					' the positions already shifted by 300 above, so that shift must come first.
					LocationAway_T(mInGame(mWorking.Possession, 1).DefendedBy) = LocationHome_T(1)
					LocationAway_L(mInGame(mWorking.Possession, 2).DefendedBy) = LocationHome_L(2) + 40
					LocationAway_T(mInGame(mWorking.Possession, 2).DefendedBy) = LocationHome_T(2)
					LocationAway_L(mInGame(mWorking.Possession, 3).DefendedBy) = LocationHome_L(3) + 40
					LocationAway_T(mInGame(mWorking.Possession, 3).DefendedBy) = LocationHome_T(3)
					LocationAway_L(mInGame(mWorking.Possession, 4).DefendedBy) = LocationHome_L(4) + 40
					LocationAway_T(mInGame(mWorking.Possession, 4).DefendedBy) = LocationHome_T(4)
					LocationAway_L(mInGame(mWorking.Possession, 5).DefendedBy) = LocationHome_L(5) + 40
					LocationAway_T(mInGame(mWorking.Possession, 5).DefendedBy) = LocationHome_T(5)
				ElseIf mPossession.DefenseSet = 7 Then 'deep zone
					' Sets 7 to 10 place the five defenders by index at fixed spots, whoever they
					' mark.
					LocationAway_L(1) = 531
					LocationAway_T(1) = 267
					LocationAway_L(2) = 494
					LocationAway_T(2) = 212
					LocationAway_L(3) = 396
					LocationAway_T(3) = 369
					LocationAway_L(4) = 230
					LocationAway_T(4) = 281
					LocationAway_L(5) = 705
					LocationAway_T(5) = 332
				ElseIf mPossession.DefenseSet = 8 Then 'stable zone
					LocationAway_L(1) = 439
					LocationAway_T(1) = 281
					LocationAway_L(2) = 490
					LocationAway_T(2) = 389
					LocationAway_L(3) = 526
					LocationAway_T(3) = 212
					LocationAway_L(4) = 680
					LocationAway_T(4) = 429
					LocationAway_L(5) = 687
					LocationAway_T(5) = 182
				ElseIf mPossession.DefenseSet = 9 Then 'fire zone
					LocationAway_L(1) = 402
					LocationAway_T(1) = 344
					LocationAway_L(2) = 448
					LocationAway_T(2) = 223
					LocationAway_L(3) = 561
					LocationAway_T(3) = 410
					LocationAway_L(4) = 568
					LocationAway_T(4) = 190
					LocationAway_L(5) = 688
					LocationAway_T(5) = 275
				ElseIf mPossession.DefenseSet = 10 Then 'tackle zone
					LocationAway_L(1) = 781
					LocationAway_T(1) = 336
					LocationAway_L(2) = 783
					LocationAway_T(2) = 229
					LocationAway_L(3) = 944
					LocationAway_T(3) = 398
					LocationAway_L(4) = 920
					LocationAway_T(4) = 187
					LocationAway_L(5) = 1054
					LocationAway_T(5) = 277
				End If
				' The ball sits beside player 3's spot at the left end.
				LocationBall_L = 217
				LocationBall_T = 301
			Else
				'away has ball
				LocationAway_L(1) = 1079
				' With away in possession in the second half, the layout moves to the right end.
				' Players 1 to 3 get fixed spots near 1079 to 1280, and the ball goes at 1270.
				LocationAway_T(1) = 217
				LocationAway_L(2) = 1076
				LocationAway_T(2) = 346
				LocationAway_L(3) = 1280
				LocationAway_T(3) = 275
				' Here players 4 and 5 move 300 left instead of right, because the play runs the
				' other way.
				LocationAway_L(4) -= 300
				LocationAway_T(4) = LocationAway_T(4)
				LocationAway_L(5) -= 300
				LocationAway_T(5) = LocationAway_T(5)

				' The blanket defensive shift is 400 to the left on this end.
				If mPossession.DefenseSet <= 5 Then
					LocationHome_L(1) -= 400
					LocationHome_T(1) = LocationHome_T(1)
					LocationHome_L(2) -= 400
					LocationHome_T(2) = LocationHome_T(2)
					LocationHome_L(3) -= 400
					LocationHome_T(3) = LocationHome_T(3)
					LocationHome_L(4) -= 400
					LocationHome_T(4) = LocationHome_T(4)
					LocationHome_L(5) -= 400
					LocationHome_T(5) = LocationHome_T(5)
				ElseIf mPossession.DefenseSet = 6 Then
					'on an offset from each defender
					LocationHome_L(mInGame(mWorking.Possession, 1).DefendedBy) = LocationAway_L(1) - 40
					' Defenders stand 40 to the left of their attacker. For example, away player 2
					' at (1076, 346) gets their defender at (1036, 346).
					LocationHome_T(mInGame(mWorking.Possession, 1).DefendedBy) = LocationAway_T(1)
					LocationHome_L(mInGame(mWorking.Possession, 2).DefendedBy) = LocationAway_L(2) - 40
					LocationHome_T(mInGame(mWorking.Possession, 2).DefendedBy) = LocationAway_T(2)
					LocationHome_L(mInGame(mWorking.Possession, 3).DefendedBy) = LocationAway_L(3) - 40
					LocationHome_T(mInGame(mWorking.Possession, 3).DefendedBy) = LocationAway_T(3)
					LocationHome_L(mInGame(mWorking.Possession, 4).DefendedBy) = LocationAway_L(4) - 40
					LocationHome_T(mInGame(mWorking.Possession, 4).DefendedBy) = LocationAway_T(4)
					LocationHome_L(mInGame(mWorking.Possession, 5).DefendedBy) = LocationAway_L(5) - 40
					LocationHome_T(mInGame(mWorking.Possession, 5).DefendedBy) = LocationAway_T(5)
				ElseIf mPossession.DefenseSet = 7 Then 'deep zone
					' Right-end zone spots for sets 7 to 10. They are separate values, not a
					' computed reflection of the left-end ones.
					LocationHome_L(1) = 937
					LocationHome_T(1) = 293
					LocationHome_L(2) = 1058
					LocationHome_T(2) = 360
					LocationHome_L(3) = 1036
					LocationHome_T(3) = 212
					LocationHome_L(4) = 1240
					LocationHome_T(4) = 272
					LocationHome_L(5) = 761
					LocationHome_T(5) = 230
				ElseIf mPossession.DefenseSet = 8 Then 'stable zone
					LocationHome_L(1) = 1033
					LocationHome_T(1) = 281
					LocationHome_L(2) = 921
					LocationHome_T(2) = 212
					LocationHome_L(3) = 928
					LocationHome_T(3) = 389
					LocationHome_L(4) = 764
					LocationHome_T(4) = 182
					LocationHome_L(5) = 771
					LocationHome_T(5) = 429
				ElseIf mPossession.DefenseSet = 9 Then 'fire zone
					LocationHome_L(1) = 1019
					LocationHome_T(1) = 223
					LocationHome_L(2) = 1049
					LocationHome_T(2) = 344
					LocationHome_L(3) = 833
					LocationHome_T(3) = 190
					LocationHome_L(4) = 848
					LocationHome_T(4) = 410
					LocationHome_L(5) = 768
					LocationHome_T(5) = 275
				ElseIf mPossession.DefenseSet = 10 Then 'tackle zone
					LocationHome_L(1) = 672
					LocationHome_T(1) = 229
					LocationHome_L(2) = 676
					LocationHome_T(2) = 336
					LocationHome_L(3) = 546
					LocationHome_T(3) = 187
					LocationHome_L(4) = 531
					LocationHome_T(4) = 398
					LocationHome_L(5) = 423
					LocationHome_T(5) = 277
				End If
				LocationBall_L = 1270
				LocationBall_T = 301
			End If


		ElseIf mWorking.Possession = 1 Then
			'home inbound    (standardize code kick to the left)
			LocationAway_L(1) = 370
			' In the first half, Possession 1 (away) takes the left-end layout that home uses in
			' the second half, so each team inbounds from opposite ends in the two halves.
			LocationAway_T(1) = 346
			LocationAway_L(2) = 418
			LocationAway_T(2) = 217
			LocationAway_L(3) = 197
			LocationAway_T(3) = 275
			' Same relative moves as the second-half left-end case: plus 300 for players 4 and 5,
			' then plus 400 or plus 40 for the defense.
			LocationAway_L(4) += 300
			LocationAway_T(4) = LocationAway_T(4)
			LocationAway_L(5) += 300
			LocationAway_T(5) = LocationAway_T(5)

			If mPossession.DefenseSet <= 5 Then
				LocationHome_L(1) += 400
				LocationHome_T(1) = LocationHome_T(1)
				LocationHome_L(2) += 400
				LocationHome_T(2) = LocationHome_T(2)
				LocationHome_L(3) += 400
				LocationHome_T(3) = LocationHome_T(3)
				LocationHome_L(4) += 400
				LocationHome_T(4) = LocationHome_T(4)
				LocationHome_L(5) += 400
				LocationHome_T(5) = LocationHome_T(5)
			ElseIf mPossession.DefenseSet = 6 Then
				'on an offset from each defender
				LocationHome_L(mInGame(mWorking.Possession, 1).DefendedBy) = LocationAway_L(1) + 40
				' The mInGame row is mWorking.Possession (1 here), so DefendedBy picks the home
				' defender of each away player.
				LocationHome_T(mInGame(mWorking.Possession, 1).DefendedBy) = LocationAway_T(1)
				LocationHome_L(mInGame(mWorking.Possession, 2).DefendedBy) = LocationAway_L(2) + 40
				LocationHome_T(mInGame(mWorking.Possession, 2).DefendedBy) = LocationAway_T(2)
				LocationHome_L(mInGame(mWorking.Possession, 3).DefendedBy) = LocationAway_L(3) + 40
				LocationHome_T(mInGame(mWorking.Possession, 3).DefendedBy) = LocationAway_T(3)
				LocationHome_L(mInGame(mWorking.Possession, 4).DefendedBy) = LocationAway_L(4) + 40
				LocationHome_T(mInGame(mWorking.Possession, 4).DefendedBy) = LocationAway_T(4)
				LocationHome_L(mInGame(mWorking.Possession, 5).DefendedBy) = LocationAway_L(5) + 40
				LocationHome_T(mInGame(mWorking.Possession, 5).DefendedBy) = LocationAway_T(5)
			ElseIf mPossession.DefenseSet = 7 Then 'deep zone
				' Home defends with the same left-end zone coordinates that away uses in the
				' second half.
				LocationHome_L(1) = 531
				LocationHome_T(1) = 267
				LocationHome_L(2) = 494
				LocationHome_T(2) = 212
				LocationHome_L(3) = 396
				LocationHome_T(3) = 369
				LocationHome_L(4) = 230
				LocationHome_T(4) = 281
				LocationHome_L(5) = 705
				LocationHome_T(5) = 332
			ElseIf mPossession.DefenseSet = 8 Then 'stable zone
				LocationHome_L(1) = 439
				LocationHome_T(1) = 281
				LocationHome_L(2) = 490
				LocationHome_T(2) = 389
				LocationHome_L(3) = 526
				LocationHome_T(3) = 212
				LocationHome_L(4) = 680
				LocationHome_T(4) = 429
				LocationHome_L(5) = 687
				LocationHome_T(5) = 182
			ElseIf mPossession.DefenseSet = 9 Then 'fire zone
				LocationHome_L(1) = 402
				LocationHome_T(1) = 344
				LocationHome_L(2) = 448
				LocationHome_T(2) = 223
				LocationHome_L(3) = 561
				LocationHome_T(3) = 410
				LocationHome_L(4) = 568
				LocationHome_T(4) = 190
				LocationHome_L(5) = 688
				LocationHome_T(5) = 275
			ElseIf mPossession.DefenseSet = 10 Then 'tackle zone
				LocationHome_L(1) = 781
				LocationHome_T(1) = 336
				LocationHome_L(2) = 783
				LocationHome_T(2) = 229
				LocationHome_L(3) = 944
				LocationHome_T(3) = 398
				LocationHome_L(4) = 920
				LocationHome_T(4) = 187
				LocationHome_L(5) = 1054
				LocationHome_T(5) = 277
			End If
			' The ball goes at the left end, beside the offense's player 3.
			LocationBall_L = 217
			LocationBall_T = 301
		Else
			'home has ball
			LocationHome_L(1) = 1079
			' Any first-half Possession value other than 1 falls here, and home takes the
			' right-end layout.
			LocationHome_T(1) = 217
			LocationHome_L(2) = 1076
			LocationHome_T(2) = 346
			LocationHome_L(3) = 1280
			LocationHome_T(3) = 275
			' Players 4 and 5 slide 300 left, and the blanket defensive shift that follows is 400
			' left.
			LocationHome_L(4) -= 300
			LocationHome_T(4) = LocationHome_T(4)
			LocationHome_L(5) -= 300
			LocationHome_T(5) = LocationHome_T(5)

			If mPossession.DefenseSet <= 5 Then
				LocationAway_L(1) -= 400
				LocationAway_T(1) = LocationAway_T(1)
				LocationAway_L(2) -= 400
				LocationAway_T(2) = LocationAway_T(2)
				LocationAway_L(3) -= 400
				LocationAway_T(3) = LocationAway_T(3)
				LocationAway_L(4) -= 400
				LocationAway_T(4) = LocationAway_T(4)
				LocationAway_L(5) -= 400
				LocationAway_T(5) = LocationAway_T(5)
			ElseIf mPossession.DefenseSet = 6 Then
				'on an offset from each defender
				LocationAway_L(mInGame(mWorking.Possession, 1).DefendedBy) = LocationHome_L(1) - 40
				' Away defenders are placed 40 to the left of the home attackers they mark, using
				' the shifted spots for players 4 and 5.
				LocationAway_T(mInGame(mWorking.Possession, 1).DefendedBy) = LocationHome_T(1)
				LocationAway_L(mInGame(mWorking.Possession, 2).DefendedBy) = LocationHome_L(2) - 40
				LocationAway_T(mInGame(mWorking.Possession, 2).DefendedBy) = LocationHome_T(2)
				LocationAway_L(mInGame(mWorking.Possession, 3).DefendedBy) = LocationHome_L(3) - 40
				LocationAway_T(mInGame(mWorking.Possession, 3).DefendedBy) = LocationHome_T(3)
				LocationAway_L(mInGame(mWorking.Possession, 4).DefendedBy) = LocationHome_L(4) - 40
				LocationAway_T(mInGame(mWorking.Possession, 4).DefendedBy) = LocationHome_T(4)
				LocationAway_L(mInGame(mWorking.Possession, 5).DefendedBy) = LocationHome_L(5) - 40
				LocationAway_T(mInGame(mWorking.Possession, 5).DefendedBy) = LocationHome_T(5)
			ElseIf mPossession.DefenseSet = 7 Then 'deep zone
				' These are the right-end zone coordinates, the same ones home uses in the second
				' half.
				LocationAway_L(1) = 937
				LocationAway_T(1) = 293
				LocationAway_L(2) = 1058
				LocationAway_T(2) = 360
				LocationAway_L(3) = 1036
				LocationAway_T(3) = 212
				LocationAway_L(4) = 1240
				LocationAway_T(4) = 272
				LocationAway_L(5) = 761
				LocationAway_T(5) = 230
			ElseIf mPossession.DefenseSet = 8 Then 'stable zone
				LocationAway_L(1) = 1033
				LocationAway_T(1) = 281
				LocationAway_L(2) = 921
				LocationAway_T(2) = 212
				LocationAway_L(3) = 928
				LocationAway_T(3) = 389
				LocationAway_L(4) = 764
				LocationAway_T(4) = 182
				LocationAway_L(5) = 771
				LocationAway_T(5) = 429
			ElseIf mPossession.DefenseSet = 9 Then 'fire zone
				LocationAway_L(1) = 1019
				LocationAway_T(1) = 223
				LocationAway_L(2) = 1049
				LocationAway_T(2) = 344
				LocationAway_L(3) = 833
				LocationAway_T(3) = 190
				LocationAway_L(4) = 848
				LocationAway_T(4) = 410
				LocationAway_L(5) = 768
				LocationAway_T(5) = 275
			ElseIf mPossession.DefenseSet = 10 Then 'tackle zone
				LocationAway_L(1) = 672
				LocationAway_T(1) = 229
				LocationAway_L(2) = 676
				LocationAway_T(2) = 336
				LocationAway_L(3) = 546
				LocationAway_T(3) = 187
				LocationAway_L(4) = 531
				LocationAway_T(4) = 398
				LocationAway_L(5) = 423
				LocationAway_T(5) = 277
			End If
			' The ball goes at the right end, beside the offense's player 3.
			LocationBall_L = 1270
			LocationBall_T = 301
		End If

		' During fast forward only the target positions change. Nothing is animated, and the ball
		' is not re-shown.
		If Not FastForward Then
			' sMoveType and all the positions are assigned before AnimateMovement runs, and the
			' ball is shown after it.
			sMoveType = "InboundFull"
			AnimateMovement()
			g_webUI.executeJavaScript("vbShowBall()")

		End If
	End Sub

	''' <summary>
	''' Lays out a half-court inbound. It assigns the five attackers to fixed spots by role rather
	''' than by index, and puts each attacker's marker (found through DefendedBy) right beside them.
	''' Unlike the full-court version, every coordinate here is absolute, so the earlier positions
	''' do not matter.
	''' </summary>
	Private Sub DisplayInboundHalf()
		' Slots 1 to 5 hold player indexes in role order, and slot 0 is unused. Slot 1 is the ball
		' holder, the one on the inbound spot.
		Dim OutsidePlayers(5) As Integer
		OutsidePlayers(1) = mWorking.PlayerWithBall
		'figure outside players
		If OutsidePlayers(1) = 3 Then OutsidePlayers(2) = 1 Else OutsidePlayers(2) = 3
		If OutsidePlayers(1) = 2 Then OutsidePlayers(3) = 1 Else OutsidePlayers(3) = 2
		OutsidePlayers(4) = 4 : OutsidePlayers(5) = 5
		If OutsidePlayers(1) > 3 Then OutsidePlayers(OutsidePlayers(1)) = 1

		' In the second half with home in possession, home attacks at the right end around x 809
		' to 1107. The ball is put at (811, 561), just below the holder at (809, 399).
		If mWorking.Half >= 2 Then
			'away inbound
			If mWorking.Possession = 0 Then
				'home has ball
				LocationHome_L(OutsidePlayers(1)) = 809
				LocationHome_T(OutsidePlayers(1)) = 399
				LocationHome_L(OutsidePlayers(2)) = 918
				LocationHome_T(OutsidePlayers(2)) = 179
				LocationHome_L(OutsidePlayers(3)) = 805
				LocationHome_T(OutsidePlayers(3)) = 528
				LocationHome_L(OutsidePlayers(4)) = 1107
				LocationHome_T(OutsidePlayers(4)) = 382
				LocationHome_L(OutsidePlayers(5)) = 1104
				LocationHome_T(OutsidePlayers(5)) = 227

				' The mInGame row is fixed at 0 for a home offense. Most markers stand 40 to the
				' right at the same height, but the third role's marker is offset 25 right and 40
				' up instead.
				LocationAway_L(mInGame(0, OutsidePlayers(1)).DefendedBy) = 849
				LocationAway_T(mInGame(0, OutsidePlayers(1)).DefendedBy) = 399
				LocationAway_L(mInGame(0, OutsidePlayers(2)).DefendedBy) = 958
				LocationAway_T(mInGame(0, OutsidePlayers(2)).DefendedBy) = 179
				LocationAway_L(mInGame(0, OutsidePlayers(3)).DefendedBy) = 830
				LocationAway_T(mInGame(0, OutsidePlayers(3)).DefendedBy) = 488
				LocationAway_L(mInGame(0, OutsidePlayers(4)).DefendedBy) = 1147
				LocationAway_T(mInGame(0, OutsidePlayers(4)).DefendedBy) = 382
				LocationAway_L(mInGame(0, OutsidePlayers(5)).DefendedBy) = 1144
				LocationAway_T(mInGame(0, OutsidePlayers(5)).DefendedBy) = 227
				LocationBall_L = 811
				LocationBall_T = 561
			Else
				'away has ball
				LocationAway_L(OutsidePlayers(1)) = 616
				' With away in possession, away attacks at the left end around x 343 to 649.
				LocationAway_T(OutsidePlayers(1)) = 399
				LocationAway_L(OutsidePlayers(2)) = 555
				LocationAway_T(OutsidePlayers(2)) = 179
				LocationAway_L(OutsidePlayers(3)) = 649
				LocationAway_T(OutsidePlayers(3)) = 528
				LocationAway_L(OutsidePlayers(4)) = 350
				LocationAway_T(OutsidePlayers(4)) = 382
				LocationAway_L(OutsidePlayers(5)) = 343
				LocationAway_T(OutsidePlayers(5)) = 227

				' Row 1 is used for an away offense. Home markers stand 40 to the left, except the
				' third role's, which is 25 left and 40 up.
				LocationHome_L(mInGame(1, OutsidePlayers(1)).DefendedBy) = 576
				LocationHome_T(mInGame(1, OutsidePlayers(1)).DefendedBy) = 399
				LocationHome_L(mInGame(1, OutsidePlayers(2)).DefendedBy) = 515
				LocationHome_T(mInGame(1, OutsidePlayers(2)).DefendedBy) = 179
				LocationHome_L(mInGame(1, OutsidePlayers(3)).DefendedBy) = 624
				LocationHome_T(mInGame(1, OutsidePlayers(3)).DefendedBy) = 488
				LocationHome_L(mInGame(1, OutsidePlayers(4)).DefendedBy) = 310
				LocationHome_T(mInGame(1, OutsidePlayers(4)).DefendedBy) = 382
				LocationHome_L(mInGame(1, OutsidePlayers(5)).DefendedBy) = 303
				LocationHome_T(mInGame(1, OutsidePlayers(5)).DefendedBy) = 227
				' The ball is placed below the holder's spot at 616.
				LocationBall_L = 655
				LocationBall_T = 561
			End If
		ElseIf mWorking.Possession = 1 Then
			'home inbound    (standardize code kick to the left)
			LocationAway_L(OutsidePlayers(1)) = 809
			' In the first half, Possession 1 puts away at the right end, using the coordinates
			' home uses in the second half.
			LocationAway_T(OutsidePlayers(1)) = 399
			LocationAway_L(OutsidePlayers(2)) = 918
			LocationAway_T(OutsidePlayers(2)) = 179
			LocationAway_L(OutsidePlayers(3)) = 805
			LocationAway_T(OutsidePlayers(3)) = 528
			LocationAway_L(OutsidePlayers(4)) = 1107
			LocationAway_T(OutsidePlayers(4)) = 382
			LocationAway_L(OutsidePlayers(5)) = 1104
			LocationAway_T(OutsidePlayers(5)) = 227

			' Home defenders are found through row 1 of mInGame and use the right-end marker
			' offsets.
			LocationHome_L(mInGame(1, OutsidePlayers(1)).DefendedBy) = 849
			LocationHome_T(mInGame(1, OutsidePlayers(1)).DefendedBy) = 399
			LocationHome_L(mInGame(1, OutsidePlayers(2)).DefendedBy) = 958
			LocationHome_T(mInGame(1, OutsidePlayers(2)).DefendedBy) = 179
			LocationHome_L(mInGame(1, OutsidePlayers(3)).DefendedBy) = 830
			LocationHome_T(mInGame(1, OutsidePlayers(3)).DefendedBy) = 488
			LocationHome_L(mInGame(1, OutsidePlayers(4)).DefendedBy) = 1147
			LocationHome_T(mInGame(1, OutsidePlayers(4)).DefendedBy) = 382
			LocationHome_L(mInGame(1, OutsidePlayers(5)).DefendedBy) = 1144
			LocationHome_T(mInGame(1, OutsidePlayers(5)).DefendedBy) = 227
			' The ball goes at (811, 561), as in the mirrored second-half case.
			LocationBall_L = 811
			LocationBall_T = 561
		Else
			'home has ball
			LocationHome_L(OutsidePlayers(1)) = 616
			' Any other first-half possession value puts home on the left end.
			LocationHome_T(OutsidePlayers(1)) = 399
			LocationHome_L(OutsidePlayers(2)) = 555
			LocationHome_T(OutsidePlayers(2)) = 179
			LocationHome_L(OutsidePlayers(3)) = 649
			LocationHome_T(OutsidePlayers(3)) = 528
			LocationHome_L(OutsidePlayers(4)) = 350
			LocationHome_T(OutsidePlayers(4)) = 382
			LocationHome_L(OutsidePlayers(5)) = 343
			LocationHome_T(OutsidePlayers(5)) = 227

			' Away markers come from row 0 and use the left-end offsets, 40 to the left.
			LocationAway_L(mInGame(0, OutsidePlayers(1)).DefendedBy) = 576
			LocationAway_T(mInGame(0, OutsidePlayers(1)).DefendedBy) = 399
			LocationAway_L(mInGame(0, OutsidePlayers(2)).DefendedBy) = 515
			LocationAway_T(mInGame(0, OutsidePlayers(2)).DefendedBy) = 179
			LocationAway_L(mInGame(0, OutsidePlayers(3)).DefendedBy) = 624
			LocationAway_T(mInGame(0, OutsidePlayers(3)).DefendedBy) = 488
			LocationAway_L(mInGame(0, OutsidePlayers(4)).DefendedBy) = 310
			LocationAway_T(mInGame(0, OutsidePlayers(4)).DefendedBy) = 382
			LocationAway_L(mInGame(0, OutsidePlayers(5)).DefendedBy) = 303
			LocationAway_T(mInGame(0, OutsidePlayers(5)).DefendedBy) = 227
			LocationBall_L = 655
			LocationBall_T = 561
		End If

		' Same rule as the full-court inbound: the move type is set, the players are animated, and
		' then the ball is shown, all skipped during fast forward.
		If Not FastForward Then
			sMoveType = "InboundHalf"
			AnimateMovement()
			g_webUI.executeJavaScript("vbShowBall()")

		End If

	End Sub

	''' <summary>
	''' Lays out a set where the ball holder stands at a fixed spot and the other four attackers are
	''' spread around them. The defenders take fixed spots by index, not by who they mark. The
	''' inline comments say it covers scrambles and forced timeouts.
	''' </summary>
	Private Sub DisplayFT()
		'works for scrambles and forced time outs
		'Display ball carrier with runner moves and normal gaint
		Dim Other1 As Integer
		Dim Other2 As Integer
		Dim Other3 As Integer
		Dim Other4 As Integer
		'assume the most common home has the ball and is shooting up
		'so work from this assumption and change if needed
		If mWorking.PlayerWithBall = 1 Then
			' Other1 to Other4 list the four players who are not the holder. The first two are
			' always the lower-numbered remaining players; for a holder of 1 to 3 the last two are
			' 5 then 4, for a holder of 4 they are 5 then 3, and for a holder of 5 they are 4 then
			' 3.
			Other1 = 2 : Other2 = 3 : Other3 = 5 : Other4 = 4
		ElseIf mWorking.PlayerWithBall = 2 Then
			Other1 = 1 : Other2 = 3 : Other3 = 5 : Other4 = 4
		ElseIf mWorking.PlayerWithBall = 3 Then
			Other1 = 1 : Other2 = 2 : Other3 = 5 : Other4 = 4
		ElseIf mWorking.PlayerWithBall = 4 Then
			Other1 = 1 : Other2 = 2 : Other3 = 5 : Other4 = 3
		ElseIf mWorking.PlayerWithBall = 5 Then
			Other1 = 1 : Other2 = 2 : Other3 = 4 : Other4 = 3
		End If

		' The end of the court flips with the half and the team in possession, following the same
		' pattern as the inbound routines.
		If mWorking.Half >= 2 Then
			'away inbound
			If mWorking.Possession = 0 Then
				'home has ball
				LocationHome_L(mWorking.PlayerWithBall) = 1033
				' In the second half with home in possession, the holder stands at (1033, 273).
				' Other1 and Other2 stand behind them, near 860, and the last two stand beyond
				' them, near 1130 to 1177.
				LocationHome_T(mWorking.PlayerWithBall) = 273
				LocationHome_L(Other1) = 861
				LocationHome_T(Other1) = 323
				LocationHome_L(Other2) = 858
				LocationHome_T(Other2) = 243
				LocationHome_L(Other3) = 1177
				LocationHome_T(Other3) = 327
				LocationHome_L(Other4) = 1131
				LocationHome_T(Other4) = 229

				' Away defenders 1 to 5 take fixed spots by index, whatever DefendedBy says.
				LocationAway_L(1) = 928
				LocationAway_T(1) = 222
				LocationAway_L(2) = 940
				LocationAway_T(2) = 350
				LocationAway_L(3) = 1096
				LocationAway_T(3) = 229
				LocationAway_L(4) = 1227
				LocationAway_T(4) = 327
				LocationAway_L(5) = 1177
				LocationAway_T(5) = 229
				' The ball is offset from the holder by (+21, +33), going from (1033, 273) to
				' (1054, 306).
				LocationBall_L = 1054
				LocationBall_T = 306
			Else
				'away has ball
				LocationAway_L(mWorking.PlayerWithBall) = 436
				' With away in possession, the layout moves to the left end and the holder stands
				' at (436, 273).
				LocationAway_T(mWorking.PlayerWithBall) = 273
				LocationAway_L(Other1) = 608
				LocationAway_T(Other1) = 323
				LocationAway_L(Other2) = 611
				LocationAway_T(Other2) = 243
				LocationAway_L(Other3) = 294
				LocationAway_T(Other3) = 326
				LocationAway_L(Other4) = 341
				LocationAway_T(Other4) = 229

				' Home defenders take fixed left-end spots by index.
				LocationHome_L(1) = 541
				LocationHome_T(1) = 222
				LocationHome_L(2) = 529
				LocationHome_T(2) = 350
				LocationHome_L(3) = 377
				LocationHome_T(3) = 229
				LocationHome_L(4) = 241
				LocationHome_T(4) = 327
				LocationHome_L(5) = 299
				LocationHome_T(5) = 229
				' On this end the ball is offset (-9, +33) from the holder.
				LocationBall_L = 427
				LocationBall_T = 306
			End If
		ElseIf mWorking.Possession = 1 Then
			'home inbound    (standardize code kick to the left)
			LocationAway_L(mWorking.PlayerWithBall) = 1033
			' In the first half with away in possession, away uses the right-end spots that home
			' uses in the second half.
			LocationAway_T(mWorking.PlayerWithBall) = 273
			LocationAway_L(Other1) = 861
			LocationAway_T(Other1) = 323
			LocationAway_L(Other2) = 858
			LocationAway_T(Other2) = 243
			LocationAway_L(Other3) = 1177
			LocationAway_T(Other3) = 327
			LocationAway_L(Other4) = 1131
			LocationAway_T(Other4) = 229

			' Home defenders take the right-end defensive spots by index.
			LocationHome_L(1) = 928
			LocationHome_T(1) = 222
			LocationHome_L(2) = 940
			LocationHome_T(2) = 350
			LocationHome_L(3) = 1096
			LocationHome_T(3) = 229
			LocationHome_L(4) = 1227
			LocationHome_T(4) = 327
			LocationHome_L(5) = 1177
			LocationHome_T(5) = 229
			LocationBall_L = 1054
			LocationBall_T = 306
		Else
			'home has ball
			LocationHome_L(mWorking.PlayerWithBall) = 436
			' Any other first-half possession value puts home at the left end, with the holder at
			' (436, 273).
			LocationHome_T(mWorking.PlayerWithBall) = 273
			LocationHome_L(Other1) = 608
			LocationHome_T(Other1) = 323
			LocationHome_L(Other2) = 611
			LocationHome_T(Other2) = 243
			LocationHome_L(Other3) = 294
			LocationHome_T(Other3) = 326
			LocationHome_L(Other4) = 341
			LocationHome_T(Other4) = 229

			' Away defenders take the left-end spots by index.
			LocationAway_L(1) = 541
			LocationAway_T(1) = 222
			LocationAway_L(2) = 529
			LocationAway_T(2) = 350
			LocationAway_L(3) = 377
			LocationAway_T(3) = 229
			LocationAway_L(4) = 241
			LocationAway_T(4) = 327
			LocationAway_L(5) = 299
			LocationAway_T(5) = 229
			LocationBall_L = 427
			LocationBall_T = 306
		End If

		' Here vbShowBall runs before AnimateMovement, the reverse of the two inbound routines, so
		' the ball appears before the players start moving.
		If Not FastForward Then
			sMoveType = "FTset"

			g_webUI.executeJavaScript("vbShowBall()")
			AnimateMovement()
		End If

	End Sub

End Class
