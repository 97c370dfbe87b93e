' Fills the position arrays for the home players, the away players and the ball with one of four
' fixed layouts, one per routine. Each routine reads the shared state mWorking (Half, Possession,
' PlayerWithBall). DisplayInboundFull also reads mPossession.DefenseSet, and the inbound routines
' read the matchups in mInGame(row, slot).DefendedBy. The routines then write constant coordinates
' into LocationHome_L/_T, LocationAway_L/_T and LocationBall_L/_T. Each layout's numbers are
' reused for both teams, and Half below 2 versus Half 2 or more decides which team array receives
' them. Unless ModGlobals.FastForward is set, each routine ends by calling UpdateAnimation and
' running vbShowBall in g_webUI, so every array write must come before that tail.
Imports ElectricUI

Partial Public Class gamescreen
    Inherits BasePageHandler
    Implements ICustomPageBackground


#Region "Interface Routines"

    ''' <summary>
    ''' Picks one of four blocks from Half and Possession. Each block writes the inbounding side's
    ''' five positions by slot number, then the other side's five from the layout chosen by
    ''' mPossession.DefenseSet, then the ball. The Half 2+/Possession 0 block and the Half below
    ''' 2/Possession 1 block use identical numbers on opposite team arrays, as do the two Else
    ''' blocks. A change to one layout has to be copied to its twin or the two halves will disagree.
    ''' </summary>
    Private Sub DisplayInboundFull()
        'Half 1 Home shows home indicators on right side and away on left.  2nd half reverese
        If mWorking.Half >= 2 Then
            ' Possession 0 puts the home arrays on the inbounding layout; any non-zero Possession
            ' falls to the Else, where the away arrays take the other layout.
            If mWorking.Possession = 0 Then
                ' Offensive slots are written by fixed player number, not by who holds the ball,
                ' so slot 1 lands on 137,435 in this block whoever has possession.
                LocationHome_L(1) = 137
                LocationHome_T(1) = 435
                LocationHome_L(2) = 157
                LocationHome_T(2) = 298
                LocationHome_L(3) = 39
                LocationHome_T(3) = 381
                LocationHome_L(4) = 425
                LocationHome_T(4) = 516
                LocationHome_L(5) = 468
                LocationHome_T(5) = 100

                ' Any DefenseSet of 5 or less, including 0 or a negative value, uses this one
                ' layout, and 6 to 10 each have their own block. A value above 10 matches no
                ' branch, so the away positions keep whatever they held before this call.
                If mPossession.DefenseSet <= 5 Then
                    LocationAway_L(1) = 711
                    LocationAway_T(1) = 367
                    LocationAway_L(2) = 706
                    LocationAway_T(2) = 231
                    LocationAway_L(3) = 840
                    LocationAway_T(3) = 394
                    LocationAway_L(4) = 843
                    LocationAway_T(4) = 218
                    LocationAway_L(5) = 794
                    LocationAway_T(5) = 297
                ElseIf mPossession.DefenseSet = 6 Then
                    ' Only DefenseSet 6 places defenders by matchup. mInGame(Possession,
                    ' n).DefendedBy names the away slot guarding offensive slot n, and that slot
                    ' gets the spot listed for n. Example: if mInGame(0, 2).DefendedBy is 4,
                    ' LocationAway_L(4) becomes 191 and LocationAway_T(4) becomes 289. Each
                    ' DefendedBy must be a valid index into the arrays. If two offensive slots
                    ' share a defender, the later write wins and one away slot keeps its earlier
                    ' position.
                    LocationAway_L(mInGame(mWorking.Possession, 1).DefendedBy) = 177
                    LocationAway_T(mInGame(mWorking.Possession, 1).DefendedBy) = 429
                    LocationAway_L(mInGame(mWorking.Possession, 2).DefendedBy) = 191
                    LocationAway_T(mInGame(mWorking.Possession, 2).DefendedBy) = 289
                    LocationAway_L(mInGame(mWorking.Possession, 3).DefendedBy) = 92
                    LocationAway_T(mInGame(mWorking.Possession, 3).DefendedBy) = 366
                    LocationAway_L(mInGame(mWorking.Possession, 4).DefendedBy) = 487
                    LocationAway_T(mInGame(mWorking.Possession, 4).DefendedBy) = 477
                    LocationAway_L(mInGame(mWorking.Possession, 5).DefendedBy) = 550
                    LocationAway_T(mInGame(mWorking.Possession, 5).DefendedBy) = 156
                ElseIf mPossession.DefenseSet = 7 Then
                    ' DefenseSets 7 to 10 place defenders by their own slot number, ignoring who
                    ' guards whom.
                    LocationAway_L(1) = 333
                    LocationAway_T(1) = 330
                    LocationAway_L(2) = 204
                    LocationAway_T(2) = 263
                    LocationAway_L(3) = 199
                    LocationAway_T(3) = 436
                    LocationAway_L(4) = 95
                    LocationAway_T(4) = 356
                    LocationAway_L(5) = 543
                    LocationAway_T(5) = 314
                ElseIf mPossession.DefenseSet = 8 Then
                    LocationAway_L(1) = 229
                    LocationAway_T(1) = 304
                    LocationAway_L(2) = 293
                    LocationAway_T(2) = 406
                    LocationAway_L(3) = 298
                    LocationAway_T(3) = 197
                    LocationAway_L(4) = 497
                    LocationAway_T(4) = 446
                    LocationAway_L(5) = 497
                    LocationAway_T(5) = 141
                ElseIf mPossession.DefenseSet = 9 Then
                    LocationAway_L(1) = 280
                    LocationAway_T(1) = 380
                    LocationAway_L(2) = 280
                    LocationAway_T(2) = 225
                    LocationAway_L(3) = 436
                    LocationAway_T(3) = 422
                    LocationAway_L(4) = 436
                    LocationAway_T(4) = 187
                    LocationAway_L(5) = 600
                    LocationAway_T(5) = 304
                ElseIf mPossession.DefenseSet = 10 Then
                    LocationAway_L(1) = 524
                    LocationAway_T(1) = 384
                    LocationAway_L(2) = 524
                    LocationAway_T(2) = 225
                    LocationAway_L(3) = 644
                    LocationAway_T(3) = 446
                    LocationAway_L(4) = 644
                    LocationAway_T(4) = 163
                    LocationAway_L(5) = 786
                    LocationAway_T(5) = 299
                End If

                ' The ball depends only on which Half/Possession block ran, never on DefenseSet.
                LocationBall_L = 33
                LocationBall_T = 389
            Else    'away inbound
                ' In this block the away side inbounds. Its layout is written first and is the
                ' same for every DefenseSet; only the home defenders below vary with it.
                LocationAway_L(1) = 862
                LocationAway_T(1) = 169
                LocationAway_L(2) = 842
                LocationAway_T(2) = 306
                LocationAway_L(3) = 960
                LocationAway_T(3) = 223
                LocationAway_L(4) = 574
                LocationAway_T(4) = 88
                LocationAway_L(5) = 531
                LocationAway_T(5) = 504

                ' The same DefenseSet rules apply to the home defenders here, including leaving
                ' them unchanged for values above 10.
                If mPossession.DefenseSet <= 5 Then
                    LocationHome_L(1) = 288
                    LocationHome_T(1) = 237
                    LocationHome_L(2) = 293
                    LocationHome_T(2) = 373
                    LocationHome_L(3) = 159
                    LocationHome_T(3) = 210
                    LocationHome_L(4) = 156
                    LocationHome_T(4) = 386
                    LocationHome_L(5) = 205
                    LocationHome_T(5) = 307
                ElseIf mPossession.DefenseSet = 6 Then
                    ' Same matchup rule as the DefenseSet 6 block above, but mInGame is read at
                    ' row mWorking.Possession, which is non-zero here, and the home arrays are
                    ' written.
                    LocationHome_L(mInGame(mWorking.Possession, 1).DefendedBy) = 822
                    LocationHome_T(mInGame(mWorking.Possession, 1).DefendedBy) = 175
                    LocationHome_L(mInGame(mWorking.Possession, 2).DefendedBy) = 808
                    LocationHome_T(mInGame(mWorking.Possession, 2).DefendedBy) = 315
                    LocationHome_L(mInGame(mWorking.Possession, 3).DefendedBy) = 907
                    LocationHome_T(mInGame(mWorking.Possession, 3).DefendedBy) = 238
                    LocationHome_L(mInGame(mWorking.Possession, 4).DefendedBy) = 512
                    LocationHome_T(mInGame(mWorking.Possession, 4).DefendedBy) = 127
                    LocationHome_L(mInGame(mWorking.Possession, 5).DefendedBy) = 449
                    LocationHome_T(mInGame(mWorking.Possession, 5).DefendedBy) = 448
                ElseIf mPossession.DefenseSet = 7 Then
                    LocationHome_L(1) = 632
                    LocationHome_T(1) = 273
                    LocationHome_L(2) = 783
                    LocationHome_T(2) = 330
                    LocationHome_L(3) = 790
                    LocationHome_T(3) = 157
                    LocationHome_L(4) = 897
                    LocationHome_T(4) = 243
                    LocationHome_L(5) = 442
                    LocationHome_T(5) = 269

                ElseIf mPossession.DefenseSet = 8 Then
                    LocationHome_L(1) = 753
                    LocationHome_T(1) = 304
                    LocationHome_L(2) = 677
                    LocationHome_T(2) = 197
                    LocationHome_L(3) = 680
                    LocationHome_T(3) = 406
                    LocationHome_L(4) = 497
                    LocationHome_T(4) = 141
                    LocationHome_L(5) = 497
                    LocationHome_T(5) = 446
                ElseIf mPossession.DefenseSet = 9 Then
                    LocationHome_L(1) = 705
                    LocationHome_T(1) = 225
                    LocationHome_L(2) = 705
                    LocationHome_T(2) = 380
                    LocationHome_L(3) = 576
                    LocationHome_T(3) = 187
                    LocationHome_L(4) = 576
                    LocationHome_T(4) = 422
                    LocationHome_L(5) = 375
                    LocationHome_T(5) = 304
                ElseIf mPossession.DefenseSet = 10 Then
                    LocationHome_L(1) = 466
                    LocationHome_T(1) = 225
                    LocationHome_L(2) = 466
                    LocationHome_T(2) = 384
                    LocationHome_L(3) = 353
                    LocationHome_T(3) = 163
                    LocationHome_L(4) = 353
                    LocationHome_T(4) = 446
                    LocationHome_L(5) = 202
                    LocationHome_T(5) = 299
                End If

                ' The ball goes to 990,231 for this inbound, against 33,389 in the Possession 0
                ' block.
                LocationBall_L = 990
                LocationBall_T = 231
            End If
        Else
            'Home vs away inbound.  Only will change once a game though so easy
            If mWorking.Possession = 1 Then
                ' First-half twin of the later-half Possession 0 block with the same numbers on
                ' the away arrays, e.g. LocationAway_L(1) here and LocationHome_L(1) there are
                ' both 137.
                LocationAway_L(1) = 137
                LocationAway_T(1) = 435
                LocationAway_L(2) = 157
                LocationAway_T(2) = 298
                LocationAway_L(3) = 39
                LocationAway_T(3) = 381
                LocationAway_L(4) = 425
                LocationAway_T(4) = 516
                LocationAway_L(5) = 468
                LocationAway_T(5) = 100

                ' Home defenders follow the DefenseSet layouts used for away defenders in the
                ' later half; values above 10 leave them untouched.
                If mPossession.DefenseSet <= 5 Then
                    LocationHome_L(1) = 711
                    LocationHome_T(1) = 367
                    LocationHome_L(2) = 706
                    LocationHome_T(2) = 231
                    LocationHome_L(3) = 840
                    LocationHome_T(3) = 394
                    LocationHome_L(4) = 843
                    LocationHome_T(4) = 218
                    LocationHome_L(5) = 794
                    LocationHome_T(5) = 297
                ElseIf mPossession.DefenseSet = 6 Then
                    ' The matchup lookup reads mInGame row mWorking.Possession, which is 1 in this
                    ' block, and moves home defenders.
                    LocationHome_L(mInGame(mWorking.Possession, 1).DefendedBy) = 177
                    LocationHome_T(mInGame(mWorking.Possession, 1).DefendedBy) = 429
                    LocationHome_L(mInGame(mWorking.Possession, 2).DefendedBy) = 191
                    LocationHome_T(mInGame(mWorking.Possession, 2).DefendedBy) = 289
                    LocationHome_L(mInGame(mWorking.Possession, 3).DefendedBy) = 92
                    LocationHome_T(mInGame(mWorking.Possession, 3).DefendedBy) = 366
                    LocationHome_L(mInGame(mWorking.Possession, 4).DefendedBy) = 487
                    LocationHome_T(mInGame(mWorking.Possession, 4).DefendedBy) = 477
                    LocationHome_L(mInGame(mWorking.Possession, 5).DefendedBy) = 550
                    LocationHome_T(mInGame(mWorking.Possession, 5).DefendedBy) = 156
                ElseIf mPossession.DefenseSet = 7 Then
                    LocationHome_L(1) = 333
                    LocationHome_T(1) = 330
                    LocationHome_L(2) = 204
                    LocationHome_T(2) = 263
                    LocationHome_L(3) = 199
                    LocationHome_T(3) = 436
                    LocationHome_L(4) = 95
                    LocationHome_T(4) = 356
                    LocationHome_L(5) = 543
                    LocationHome_T(5) = 314
                ElseIf mPossession.DefenseSet = 8 Then
                    LocationHome_L(1) = 229
                    LocationHome_T(1) = 304
                    LocationHome_L(2) = 293
                    LocationHome_T(2) = 406
                    LocationHome_L(3) = 298
                    LocationHome_T(3) = 197
                    LocationHome_L(4) = 497
                    LocationHome_T(4) = 446
                    LocationHome_L(5) = 497
                    LocationHome_T(5) = 141
                ElseIf mPossession.DefenseSet = 9 Then
                    LocationHome_L(1) = 280
                    LocationHome_T(1) = 380
                    LocationHome_L(2) = 280
                    LocationHome_T(2) = 225
                    LocationHome_L(3) = 436
                    LocationHome_T(3) = 422
                    LocationHome_L(4) = 436
                    LocationHome_T(4) = 187
                    LocationHome_L(5) = 600
                    LocationHome_T(5) = 304
                ElseIf mPossession.DefenseSet = 10 Then
                    LocationHome_L(1) = 524
                    LocationHome_T(1) = 384
                    LocationHome_L(2) = 524
                    LocationHome_T(2) = 225
                    LocationHome_L(3) = 644
                    LocationHome_T(3) = 446
                    LocationHome_L(4) = 644
                    LocationHome_T(4) = 163
                    LocationHome_L(5) = 786
                    LocationHome_T(5) = 299
                End If

                LocationBall_L = 33
                LocationBall_T = 389
            Else    'away inbound
                ' Any Possession other than 1 lands here. The home arrays take the layout the away
                ' arrays take in the later-half Else block, starting with slot 1 at 862,169.
                LocationHome_L(1) = 862
                LocationHome_T(1) = 169
                LocationHome_L(2) = 842
                LocationHome_T(2) = 306
                LocationHome_L(3) = 960
                LocationHome_T(3) = 223
                LocationHome_L(4) = 574
                LocationHome_T(4) = 88
                LocationHome_L(5) = 531
                LocationHome_T(5) = 504

                ' Away defenders use the layouts the home defenders use in the later-half Else
                ' block, chosen by the same DefenseSet ranges.
                If mPossession.DefenseSet <= 5 Then
                    LocationAway_L(1) = 288
                    LocationAway_T(1) = 237
                    LocationAway_L(2) = 293
                    LocationAway_T(2) = 373
                    LocationAway_L(3) = 159
                    LocationAway_T(3) = 210
                    LocationAway_L(4) = 156
                    LocationAway_T(4) = 386
                    LocationAway_L(5) = 205
                    LocationAway_T(5) = 307
                ElseIf mPossession.DefenseSet = 6 Then
                    ' The row index is whatever mWorking.Possession holds, so with Possession 0
                    ' this reads mInGame(0, n).
                    LocationAway_L(mInGame(mWorking.Possession, 1).DefendedBy) = 822
                    LocationAway_T(mInGame(mWorking.Possession, 1).DefendedBy) = 175
                    LocationAway_L(mInGame(mWorking.Possession, 2).DefendedBy) = 808
                    LocationAway_T(mInGame(mWorking.Possession, 2).DefendedBy) = 315
                    LocationAway_L(mInGame(mWorking.Possession, 3).DefendedBy) = 907
                    LocationAway_T(mInGame(mWorking.Possession, 3).DefendedBy) = 238
                    LocationAway_L(mInGame(mWorking.Possession, 4).DefendedBy) = 512
                    LocationAway_T(mInGame(mWorking.Possession, 4).DefendedBy) = 127
                    LocationAway_L(mInGame(mWorking.Possession, 5).DefendedBy) = 449
                    LocationAway_T(mInGame(mWorking.Possession, 5).DefendedBy) = 448
                ElseIf mPossession.DefenseSet = 7 Then
                    LocationAway_L(1) = 632
                    LocationAway_T(1) = 273
                    LocationAway_L(2) = 783
                    LocationAway_T(2) = 330
                    LocationAway_L(3) = 790
                    LocationAway_T(3) = 157
                    LocationAway_L(4) = 897
                    LocationAway_T(4) = 243
                    LocationAway_L(5) = 442
                    LocationAway_T(5) = 269

                ElseIf mPossession.DefenseSet = 8 Then
                    LocationAway_L(1) = 753
                    LocationAway_T(1) = 304
                    LocationAway_L(2) = 677
                    LocationAway_T(2) = 197
                    LocationAway_L(3) = 680
                    LocationAway_T(3) = 406
                    LocationAway_L(4) = 497
                    LocationAway_T(4) = 141
                    LocationAway_L(5) = 497
                    LocationAway_T(5) = 446
                ElseIf mPossession.DefenseSet = 9 Then
                    LocationAway_L(1) = 705
                    LocationAway_T(1) = 225
                    LocationAway_L(2) = 705
                    LocationAway_T(2) = 380
                    LocationAway_L(3) = 576
                    LocationAway_T(3) = 187
                    LocationAway_L(4) = 576
                    LocationAway_T(4) = 422
                    LocationAway_L(5) = 375
                    LocationAway_T(5) = 304
                ElseIf mPossession.DefenseSet = 10 Then
                    LocationAway_L(1) = 466
                    LocationAway_T(1) = 225
                    LocationAway_L(2) = 466
                    LocationAway_T(2) = 384
                    LocationAway_L(3) = 353
                    LocationAway_T(3) = 163
                    LocationAway_L(4) = 353
                    LocationAway_T(4) = 446
                    LocationAway_L(5) = 202
                    LocationAway_T(5) = 299
                End If

                ' Same ball spot as the later-half Else block, since both place the inbound at the
                ' same end.
                LocationBall_L = 990
                LocationBall_T = 231
            End If
        End If
        ' Under FastForward the arrays are still written but nothing is redrawn. Here
        ' UpdateAnimation runs before vbShowBall, the reverse of the order in DisplayFT and
        ' DisplayTechFT.
        If Not ModGlobals.FastForward Then
            UpdateAnimation()
            g_webUI.executeJavaScript("vbShowBall()")
        End If

    End Sub

    ''' <summary>
    ''' Builds a layout with five spots where the ball holder always takes the first spot. Every
    ''' defender is then placed opposite the player it guards through mInGame(row, slot).DefendedBy.
    ''' DefenseSet is not read, so defenders always follow their matchup. The four blocks pair up as
    ''' in DisplayInboundFull: Half 2+/Possession 0 with Half below 2/Possession 1, and the two Else
    ''' blocks, with numbers copied across team arrays.
    ''' </summary>
    Private Sub DisplayInboundHalf()
        'They stile run players out in same animation sequence
        'Get in order getting ball, 2,3,4,5
        Dim working(5) As Integer
        working(1) = mWorking.PlayerWithBall
        ' Spot 1 is the ball holder, spot 2 is slot 3 unless slot 3 holds the ball, in which case
        ' slot 1 moves up, and spot 3 is slot 2 unless slot 2 holds the ball, with slot 1 again
        ' filling in. Examples: PlayerWithBall 1 gives 1,3,2,4,5; PlayerWithBall 2 gives
        ' 2,3,1,4,5; PlayerWithBall 3 gives 3,1,2,4,5.
        If working(1) = 3 Then working(2) = 1 Else working(2) = 3
        If working(1) = 2 Then working(3) = 1 Else working(3) = 2
        working(4) = 4
        working(5) = 5

        'ok display them
        If mWorking.Half >= 2 Then
            ' Possession 0 in the later half puts the home side on offense, so defenders are found
            ' through mInGame row 0, the home row.
            If mWorking.Possession = 0 Then
                LocationHome_L(working(1)) = 470
                LocationHome_T(working(1)) = 468
                LocationHome_L(working(2)) = 557
                LocationHome_T(working(2)) = 194
                LocationHome_L(working(3)) = 554
                LocationHome_T(working(3)) = 587
                LocationHome_L(working(4)) = 790
                LocationHome_T(working(4)) = 493
                LocationHome_L(working(5)) = 698
                LocationHome_T(working(5)) = 316

                ' Each away defender goes beside the home player it guards. If working(1) is 2 and
                ' mInGame(0, 2).DefendedBy is 5, LocationAway_L(5) becomes 529. Duplicate
                ' DefendedBy values make the later write win, and each value must be a valid array
                ' index.
                LocationAway_L(mInGame(0, working(1)).DefendedBy) = 529
                LocationAway_T(mInGame(0, working(1)).DefendedBy) = 428
                LocationAway_L(mInGame(0, working(2)).DefendedBy) = 591
                LocationAway_T(mInGame(0, working(2)).DefendedBy) = 212
                LocationAway_L(mInGame(0, working(3)).DefendedBy) = 610
                LocationAway_T(mInGame(0, working(3)).DefendedBy) = 504
                LocationAway_L(mInGame(0, working(4)).DefendedBy) = 838
                LocationAway_T(mInGame(0, working(4)).DefendedBy) = 421
                LocationAway_L(mInGame(0, working(5)).DefendedBy) = 839
                LocationAway_T(mInGame(0, working(5)).DefendedBy) = 294
                LocationBall_L = 548
                LocationBall_T = 595
            Else
                'Away player with ball, so they handle left side
                LocationAway_L(working(1)) = 540
                ' Each player value in the _L arrays in this block equals 1010 minus its
                ' counterpart in the block above, with _T values unchanged, e.g. 540 = 1010 - 470
                ' and 172 = 1010 - 838. The ball does not follow that sum (548 above, 486 here).
                LocationAway_T(working(1)) = 468
                LocationAway_L(working(2)) = 453
                LocationAway_T(working(2)) = 194
                LocationAway_L(working(3)) = 456
                LocationAway_T(working(3)) = 587
                LocationAway_L(working(4)) = 220
                LocationAway_T(working(4)) = 493
                LocationAway_L(working(5)) = 312
                LocationAway_T(working(5)) = 316

                ' Row 1 of mInGame is used for any non-zero Possession, not mWorking.Possession
                ' itself.
                LocationHome_L(mInGame(1, working(1)).DefendedBy) = 481
                LocationHome_T(mInGame(1, working(1)).DefendedBy) = 428
                LocationHome_L(mInGame(1, working(2)).DefendedBy) = 419
                LocationHome_T(mInGame(1, working(2)).DefendedBy) = 212
                LocationHome_L(mInGame(1, working(3)).DefendedBy) = 400
                LocationHome_T(mInGame(1, working(3)).DefendedBy) = 504
                LocationHome_L(mInGame(1, working(4)).DefendedBy) = 172
                LocationHome_T(mInGame(1, working(4)).DefendedBy) = 421
                LocationHome_L(mInGame(1, working(5)).DefendedBy) = 171
                LocationHome_T(mInGame(1, working(5)).DefendedBy) = 294
                LocationBall_L = 486
                LocationBall_T = 595
            End If
        Else
            ' First-half twin of the later-half Possession 0 block with team arrays swapped; the
            ' away side is on offense, so matchups come from mInGame row 1.
            If mWorking.Possession = 1 Then
                LocationAway_L(working(1)) = 470
                LocationAway_T(working(1)) = 468
                LocationAway_L(working(2)) = 557
                LocationAway_T(working(2)) = 194
                LocationAway_L(working(3)) = 554
                LocationAway_T(working(3)) = 587
                LocationAway_L(working(4)) = 790
                LocationAway_T(working(4)) = 493
                LocationAway_L(working(5)) = 698
                LocationAway_T(working(5)) = 316

                LocationHome_L(mInGame(1, working(1)).DefendedBy) = 529
                LocationHome_T(mInGame(1, working(1)).DefendedBy) = 428
                LocationHome_L(mInGame(1, working(2)).DefendedBy) = 591
                LocationHome_T(mInGame(1, working(2)).DefendedBy) = 212
                LocationHome_L(mInGame(1, working(3)).DefendedBy) = 610
                LocationHome_T(mInGame(1, working(3)).DefendedBy) = 504
                LocationHome_L(mInGame(1, working(4)).DefendedBy) = 838
                LocationHome_T(mInGame(1, working(4)).DefendedBy) = 421
                LocationHome_L(mInGame(1, working(5)).DefendedBy) = 839
                LocationHome_T(mInGame(1, working(5)).DefendedBy) = 294
                LocationBall_L = 548
                LocationBall_T = 595
            Else
                'Away player with ball, so they handle left side
                LocationHome_L(working(1)) = 540
                ' Same 1010-minus layout as the later-half Else block, written to the home arrays,
                ' with away defenders found through mInGame row 0.
                LocationHome_T(working(1)) = 468
                LocationHome_L(working(2)) = 453
                LocationHome_T(working(2)) = 194
                LocationHome_L(working(3)) = 456
                LocationHome_T(working(3)) = 587
                LocationHome_L(working(4)) = 220
                LocationHome_T(working(4)) = 493
                LocationHome_L(working(5)) = 312
                LocationHome_T(working(5)) = 316

                LocationAway_L(mInGame(0, working(1)).DefendedBy) = 481
                LocationAway_T(mInGame(0, working(1)).DefendedBy) = 428
                LocationAway_L(mInGame(0, working(2)).DefendedBy) = 419
                LocationAway_T(mInGame(0, working(2)).DefendedBy) = 212
                LocationAway_L(mInGame(0, working(3)).DefendedBy) = 400
                LocationAway_T(mInGame(0, working(3)).DefendedBy) = 504
                LocationAway_L(mInGame(0, working(4)).DefendedBy) = 172
                LocationAway_T(mInGame(0, working(4)).DefendedBy) = 421
                LocationAway_L(mInGame(0, working(5)).DefendedBy) = 171
                LocationAway_T(mInGame(0, working(5)).DefendedBy) = 294
                LocationBall_L = 486
                LocationBall_T = 595
            End If
        End If
        ' Same tail as DisplayInboundFull: redraw only when not fast-forwarding, UpdateAnimation
        ' first and vbShowBall second.
        If Not ModGlobals.FastForward Then
            UpdateAnimation()
            g_webUI.executeJavaScript("vbShowBall()")
        End If

    End Sub
    ''' <summary>
    ''' Puts the ball holder on a shooting spot beside the ball and gives the other four players on
    ''' that side named spots through a table keyed by PlayerWithBall. The opposing five go to fixed
    ''' spots by slot number. Neither matchups nor DefenseSet are read. The Half/Possession block
    ''' pairing matches the inbound routines.
    ''' </summary>
    Private Sub DisplayFT()
        'The ball location changes based on the game situation.
        Dim PlayerTopLine, PlayerTopScreen As Integer
        Dim Player12Line, Player12Screen As Integer
        ' The two lowest-numbered non-holders become PlayerTopLine then PlayerTopScreen; the two
        ' highest become Player12Line (higher) and Player12Screen (lower). Example: PlayerWithBall
        ' 4 leaves 1, 2, 3, 5, giving TopLine 1, TopScreen 2, 12Line 5, 12Screen 3. A
        ' PlayerWithBall outside 1 to 5 matches no branch and all four locals stay 0.
        If mWorking.PlayerWithBall = 1 Then
            PlayerTopLine = 2
            PlayerTopScreen = 3

            Player12Line = 5
            Player12Screen = 4
        ElseIf mWorking.PlayerWithBall = 2 Then
            PlayerTopLine = 1
            PlayerTopScreen = 3

            Player12Line = 5
            Player12Screen = 4
        ElseIf mWorking.PlayerWithBall = 3 Then
            PlayerTopLine = 1
            PlayerTopScreen = 2

            Player12Line = 5
            Player12Screen = 4
        ElseIf mWorking.PlayerWithBall = 4 Then
            PlayerTopLine = 1
            PlayerTopScreen = 2

            Player12Line = 5
            Player12Screen = 3
        ElseIf mWorking.PlayerWithBall = 5 Then
            PlayerTopLine = 1
            PlayerTopScreen = 2

            Player12Line = 4
            Player12Screen = 3
        End If

        ' Later half with Possession 0 and first half with Possession 1 share one set of numbers
        ' on opposite arrays, as in the inbound routines.
        If mWorking.Half >= 2 Then
            If mWorking.Possession = 0 Then
                ' The holder's spot 736,302 sits beside the ball's 730,310 set below;
                ' DisplayTechFT reuses both pairs.
                LocationHome_L(mWorking.PlayerWithBall) = 736
                LocationHome_T(mWorking.PlayerWithBall) = 302
                LocationHome_L(PlayerTopLine) = 523
                LocationHome_T(PlayerTopLine) = 351
                LocationHome_L(PlayerTopScreen) = 560
                LocationHome_T(PlayerTopScreen) = 243
                LocationHome_L(Player12Line) = 856
                LocationHome_T(Player12Line) = 402
                LocationHome_L(Player12Screen) = 855
                LocationHome_T(Player12Screen) = 203

                ' Defenders are placed by slot 1 to 5, so where each stands does not depend on the
                ' holder or on who guards whom.
                LocationAway_L(1) = 603
                LocationAway_T(1) = 293
                LocationAway_L(2) = 817
                LocationAway_T(2) = 402
                LocationAway_L(3) = 816
                LocationAway_T(3) = 203
                LocationAway_L(4) = 886
                LocationAway_T(4) = 203
                LocationAway_L(5) = 886
                LocationAway_T(5) = 402
                LocationBall_L = 730
                LocationBall_T = 310
            Else
                'Away player with ball
                LocationAway_L(mWorking.PlayerWithBall) = 263
                ' At the other end the holder stands at 263,302 with the ball at 293,310, both
                ' reused by DisplayTechFT.
                LocationAway_T(mWorking.PlayerWithBall) = 302
                LocationAway_L(PlayerTopLine) = 476
                LocationAway_T(PlayerTopLine) = 253
                LocationAway_L(PlayerTopScreen) = 439
                LocationAway_T(PlayerTopScreen) = 361
                LocationAway_L(Player12Line) = 143
                LocationAway_T(Player12Line) = 202
                LocationAway_L(Player12Screen) = 144
                LocationAway_T(Player12Screen) = 401

                ' Home slots are fixed by number here as well, independent of PlayerWithBall.
                LocationHome_L(1) = 396
                LocationHome_T(1) = 311
                LocationHome_L(2) = 182
                LocationHome_T(2) = 202
                LocationHome_L(3) = 183
                LocationHome_T(3) = 401
                LocationHome_L(4) = 113
                LocationHome_T(4) = 401
                LocationHome_L(5) = 114
                LocationHome_T(5) = 202
                LocationBall_L = 293
                LocationBall_T = 310
            End If
        Else
            ' First-half twin of the later-half Possession 0 block with the team arrays swapped.
            If mWorking.Possession = 1 Then
                LocationAway_L(mWorking.PlayerWithBall) = 736
                LocationAway_T(mWorking.PlayerWithBall) = 302
                LocationAway_L(PlayerTopLine) = 523
                LocationAway_T(PlayerTopLine) = 351
                LocationAway_L(PlayerTopScreen) = 560
                LocationAway_T(PlayerTopScreen) = 243
                LocationAway_L(Player12Line) = 856
                LocationAway_T(Player12Line) = 402
                LocationAway_L(Player12Screen) = 855
                LocationAway_T(Player12Screen) = 203

                LocationHome_L(1) = 603
                LocationHome_T(1) = 293
                LocationHome_L(2) = 817
                LocationHome_T(2) = 402
                LocationHome_L(3) = 816
                LocationHome_T(3) = 203
                LocationHome_L(4) = 886
                LocationHome_T(4) = 203
                LocationHome_L(5) = 885
                LocationHome_T(5) = 402
                LocationBall_L = 730
                LocationBall_T = 310
            Else
                'Away player with ball
                LocationHome_L(mWorking.PlayerWithBall) = 263
                ' Any Possession other than 1 lands here; the home arrays take the layout the away
                ' arrays take in the later-half Else block.
                LocationHome_T(mWorking.PlayerWithBall) = 302
                LocationHome_L(PlayerTopLine) = 476
                LocationHome_T(PlayerTopLine) = 253
                LocationHome_L(PlayerTopScreen) = 439
                LocationHome_T(PlayerTopScreen) = 361
                LocationHome_L(Player12Line) = 143
                LocationHome_T(Player12Line) = 202
                LocationHome_L(Player12Screen) = 144
                LocationHome_T(Player12Screen) = 401

                LocationAway_L(1) = 396
                LocationAway_T(1) = 311
                LocationAway_L(2) = 182
                LocationAway_T(2) = 202
                LocationAway_L(3) = 183
                LocationAway_T(3) = 401
                LocationAway_L(4) = 113
                LocationAway_T(4) = 401
                LocationAway_L(5) = 114
                LocationAway_T(5) = 202
                LocationBall_L = 293
                LocationBall_T = 310
            End If
        End If
        ' Here vbShowBall runs before UpdateAnimation, the opposite order from the inbound
        ' routines; both are skipped under FastForward.
        If Not ModGlobals.FastForward Then
            g_webUI.executeJavaScript("vbShowBall()")
            UpdateAnimation()
        End If

    End Sub

    ''' <summary>
    ''' Uses the same holder and ball spots as DisplayFT. The four teammates fill four spots in
    ''' ascending slot order, taken from a scan rather than DisplayFT's lookup table. The opposing
    ''' five sit at fixed spots by slot number. Block pairing across halves follows the other
    ''' routines.
    ''' </summary>
    Private Sub DisplayTechFT()
        'They stile run players out in same animation sequence
        'Excluding the player with the ball get order of others
        Dim working(4) As Integer
        Dim i As Integer
        Dim WorkingCount As Integer

        WorkingCount = 0
        ' Scans slots 1 to 5, skipping the ball holder, so the order stays ascending:
        ' PlayerWithBall 3 gives 1, 2, 4, 5. PlayerWithBall must be 1 to 5; otherwise no slot is
        ' skipped, WorkingCount reaches 5 and working(5) throws IndexOutOfRangeException.
        For i = 1 To 5
            If i <> mWorking.PlayerWithBall Then
                WorkingCount += 1
                working(WorkingCount) = i
            End If
        Next

        'ok display them
        If mWorking.Half >= 2 Then
            If mWorking.Possession = 0 Then
                LocationHome_L(mWorking.PlayerWithBall) = 736
                LocationHome_T(mWorking.PlayerWithBall) = 302
                ' The lowest-numbered non-holder always takes 410,383 and the highest takes
                ' 469,403.
                LocationHome_L(working(1)) = 410
                LocationHome_T(working(1)) = 383
                LocationHome_L(working(2)) = 436
                LocationHome_T(working(2)) = 425
                LocationHome_L(working(3)) = 445
                LocationHome_T(working(3)) = 371
                LocationHome_L(working(4)) = 469
                LocationHome_T(working(4)) = 403

                ' Away slots are fixed by number, independent of PlayerWithBall.
                LocationAway_L(1) = 337
                LocationAway_T(1) = 126
                LocationAway_L(2) = 347
                LocationAway_T(2) = 162
                LocationAway_L(3) = 374
                LocationAway_T(3) = 116
                LocationAway_L(4) = 381
                LocationAway_T(4) = 168
                LocationAway_L(5) = 404
                LocationAway_T(5) = 145
                LocationBall_L = 730
                LocationBall_T = 310
            Else
                'Away player with ball
                LocationAway_L(mWorking.PlayerWithBall) = 263
                ' Other-end layout: holder at 263,302 and ball at 293,310, as in DisplayFT.
                LocationAway_T(mWorking.PlayerWithBall) = 302
                LocationAway_L(working(1)) = 589
                LocationAway_T(working(1)) = 221
                LocationAway_L(working(2)) = 563
                LocationAway_T(working(2)) = 179
                LocationAway_L(working(3)) = 554
                LocationAway_T(working(3)) = 233
                LocationAway_L(working(4)) = 530
                LocationAway_T(working(4)) = 201

                LocationHome_L(1) = 662
                LocationHome_T(1) = 478
                LocationHome_L(2) = 652
                LocationHome_T(2) = 442
                LocationHome_L(3) = 625
                LocationHome_T(3) = 488
                LocationHome_L(4) = 618
                LocationHome_T(4) = 436
                LocationHome_L(5) = 595
                LocationHome_T(5) = 459
                LocationBall_L = 293
                LocationBall_T = 310
            End If
        Else
            ' First-half twin of the later-half Possession 0 block, same numbers with team arrays
            ' swapped.
            If mWorking.Possession = 1 Then
                LocationAway_L(mWorking.PlayerWithBall) = 736
                LocationAway_T(mWorking.PlayerWithBall) = 302
                LocationAway_L(working(1)) = 410
                LocationAway_T(working(1)) = 383
                LocationAway_L(working(2)) = 436
                LocationAway_T(working(2)) = 425
                LocationAway_L(working(3)) = 445
                LocationAway_T(working(3)) = 371
                LocationAway_L(working(4)) = 469
                LocationAway_T(working(4)) = 403

                LocationHome_L(1) = 337
                LocationHome_T(1) = 126
                LocationHome_L(2) = 347
                LocationHome_T(2) = 162
                LocationHome_L(3) = 374
                LocationHome_T(3) = 116
                LocationHome_L(4) = 381
                LocationHome_T(4) = 168
                LocationHome_L(5) = 404
                LocationHome_T(5) = 145
                LocationBall_L = 730
                LocationBall_T = 310
            Else
                'Away player with ball
                LocationHome_L(mWorking.PlayerWithBall) = 263
                ' Home layout for any Possession other than 1, matching the away layout of the
                ' later-half Else block.
                LocationHome_T(mWorking.PlayerWithBall) = 302
                LocationHome_L(working(1)) = 589
                LocationHome_T(working(1)) = 221
                LocationHome_L(working(2)) = 563
                LocationHome_T(working(2)) = 179
                LocationHome_L(working(3)) = 554
                LocationHome_T(working(3)) = 233
                LocationHome_L(working(4)) = 530
                LocationHome_T(working(4)) = 201

                LocationAway_L(1) = 662
                LocationAway_T(1) = 478
                LocationAway_L(2) = 652
                LocationAway_T(2) = 442
                LocationAway_L(3) = 625
                LocationAway_T(3) = 488
                LocationAway_L(4) = 618
                LocationAway_T(4) = 436
                LocationAway_L(5) = 595
                LocationAway_T(5) = 459
                LocationBall_L = 293
                LocationBall_T = 310
            End If
        End If
        ' Same tail as DisplayFT: vbShowBall first, then UpdateAnimation, both skipped under
        ' FastForward.
        If Not ModGlobals.FastForward Then
            g_webUI.executeJavaScript("vbShowBall()")
            UpdateAnimation()
        End If

    End Sub

#End Region

End Class
