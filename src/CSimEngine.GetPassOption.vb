Option Strict Off
Option Explicit On

Imports System.Data.SQLite

Partial Public Class CSimEngine
    ''' <summary>
    ''' Returns the lineup slot, 1 to 5, of the teammate who receives the next pass for the team in
    ''' possession. OffenseSet 0 weighs receivers by ratings, spot and defense. Sets 1 to 13 follow
    ''' scripted tables. Higher sets ask the play list. It draws random numbers and may set
    ''' mPossession.MadeRightPass.
    ''' </summary>
    Public Function GetPassOption() As Integer
        ' The slot number is the only result returned; the one other effect on shared state is
        ' that mPossession.MadeRightPass may be raised further down.
        Dim ReturnValue As Integer
        ' Index 0 of both arrays is never used. Slots 1 to 5 match the mInGame columns.
        Dim PlayerProb(5) As Integer, ControlProb(5) As Integer
        ' TotalProb starts at 0 on every call and only the free-play branch adds to it. It is the
        ' divisor that turns the five adjusted weights into percentage shares.
        Dim TotalProb As Integer = 0
        ' ctr walks lineup slots 1 to 5, both in free play and in the called-player search of sets
        ' 11 to 13. ctr2 walks the 16 court spots of OffenseLocation and DefenseLocation.
        Dim ctr As Integer, ctr2 As Integer
        ' RandomNumber holds only the free-play roll. The scripted branches draw into tempint, so
        ' the two kinds of roll never share a variable.
        Dim RandomNumber As Integer
        ' HaveBadGuy ends up holding the highest Rating_Scoring in the lineup. That value decides
        ' which weight formula each non-holder gets.
        Dim HaveBadGuy As Integer
        ' RightPass is the CheckRightPass answer for this one call. MadeRightPass records whether
        ' a branch actually used that answer to choose its target. Sets 8 to 10 read RightPass but
        ' leave MadeRightPass False.
        Dim RightPass As Boolean
        Dim MadeRightPass As Boolean
        ' tempint holds the scripted rolls of 1 to 100 behind the 50/50, 80/20, 85/15, 40/40/20
        ' and 30/30/20/20 splits.
        Dim tempint As Integer

        ' MadeRightPass is local and starts False on each call. Only a scripted branch that
        ' actually takes its RightPass target sets it.
        MadeRightPass = False
        ' 0 is the value the final check reads as "no receiver chosen". Any version, stage, holder
        ' or OffenseSet that no branch lists leaves it untouched and so reaches the random
        ' fallback.
        ReturnValue = 0
        ' RightPass is taken once per call, so every branch below sees the same answer. Within the
        ' 50/50 splits, it decides which pair of receivers is possible before the coin flip.
        RightPass = CheckRightPass()

        ' Inside this block, the dotted names OffenseSet, PlayVersion and PlayStage are read from
        ' mPossession. The lineup, holder, ball position and court spots come from mWorking, and
        ' the team settings come from mTeam, both indexed by mWorking.Possession. The only shared
        ' field this method itself writes is mPossession.MadeRightPass.
        With mPossession
            ' OffenseSet 0 is free play. Every other value follows a called or custom play.
            If .OffenseSet = 0 Then
                'If this is not a selected play  

                'Check to see if we have a bad guy in the lineup
                HaveBadGuy = 0
                ' The maximum is taken over all five slots, holder included. The holder's rating
                ' can therefore set HaveBadGuy even though the holder's own weight is forced to 0.
                ' Example: ratings 25, 28, 20, 28 and 10 give 28, and because the test below uses
                ' equality, slots 2 and 4 both get the larger formula.
                For ctr = 1 To 5
                    ' The running maximum starts at 0 and rises only on a strict greater-than, so
                    ' ratings of 0 or less never raise it. If every rating is 0 or less,
                    ' HaveBadGuy stays 0 and only players rated exactly 0 match it.
                    If mInGame(mWorking.Possession, ctr).Rating_Scoring > HaveBadGuy Then HaveBadGuy = mInGame(mWorking.Possession, ctr).Rating_Scoring
                Next

                ' Each pass of this loop builds one slot's weight, scales it by spot and defense,
                ' and adds it to TotalProb before any share is computed. A change to any one
                ' weight therefore moves every player's share.
                For ctr = 1 To 5
                    ' PlayerWithBall is compared with slot numbers. If it holds a value outside 1
                    ' to 5, no slot is zeroed and all five players get rated weights.
                    If mWorking.PlayerWithBall = ctr Then
                        ' The holder's weight stays 0 through the spot multipliers, since scaling
                        ' 0 leaves 0.
                        PlayerProb(ctr) = 0
                    Else
                        'Figure out the percentage 
                        If mInGame(mWorking.Possession, ctr).Rating_Scoring = HaveBadGuy And HaveBadGuy <= 30 Then
                            ' Worked example: Rating_Scoring 60 and Rating_Passing 50 give Int(264
                            ' + 30) = 294, roughly five times the other formula's result for the
                            ' same ratings.
                            PlayerProb(ctr) = CInt(Int(mInGame(mWorking.Possession, ctr).Rating_Scoring * 4.4 + mInGame(mWorking.Possession, ctr).Rating_Passing * 0.6))
                        Else
                            ' Worked example: Rating_Scoring 60 and Rating_Passing 50 give
                            ' Int((144 + 30) / 3) = 58. Scoring carries four times the weight of
                            ' passing.
                            PlayerProb(ctr) = CInt(Int((mInGame(mWorking.Possession, ctr).Rating_Scoring * 2.4 +
                                                       mInGame(mWorking.Possession, ctr).Rating_Passing * 0.6) / 3))
                        End If
                    End If
                    ' DefenseSet is read once per slot, for the holder as well. Only the value 1
                    ' takes the first table; any other value, 0 included, takes the second.
                    If mPossession.DefenseSet = 1 Then
                        'Man Defense - When we are in man defense you will be more open toward the basket and less open outside.  
                        For ctr2 = 1 To 16
                            ' OffenseLocation maps a court spot to the player standing there. The
                            ' loop checks all 16 spots, so a player listed at more than one spot
                            ' has the matching multiplier applied once per spot. Each step
                            ' truncates with Int, so the order of the multipliers affects the
                            ' result.
                            If mWorking.OffenseLocation(ctr2) = ctr Then
                                ' The two tests split the spot indexes into three bands: 12 and
                                ' above, below 6, and 6 to 11, which neither test changes.
                                If ctr2 >= 12 Then
                                    ' Man defense scaling by spot. Spots 12 to 16 scale by 0.95.
                                    ' Spots 1 to 5 double when the team has ShootThrees = 1 and
                                    ' otherwise scale by 1.05. Spots 6 to 11 keep their weight.
                                    ' Example: 58 at spot 3 with ShootThrees 1 and no defender
                                    ' gives 116, then Int(116 * 1.1) = 127.
                                    PlayerProb(ctr) = CInt(Int(PlayerProb(ctr) * 0.95))
                                Else
                                    ' This test is reached only for spots 1 to 11, so it picks out
                                    ' spots 1 to 5.
                                    If ctr2 < 6 Then
                                        ' ShootThrees is read from the team in possession, and
                                        ' only the value 1 counts. Any other value takes the
                                        ' smaller multiplier.
                                        If mTeam(mWorking.Possession).ShootThrees = 1 Then
                                            ' Doubling an integer is exact, so Int changes nothing
                                            ' here; truncation enters at the open-man step.
                                            ' Example: 37 becomes 74, then Int(81.4) = 81 if the
                                            ' defender slot for that spot is 0.
                                            PlayerProb(ctr) = Int(PlayerProb(ctr) * 2)
                                        Else
                                            ' Example: 58 becomes Int(60.9) = 60. With an empty
                                            ' defender slot it then becomes Int(66) = 66.
                                            PlayerProb(ctr) = CInt(Int(PlayerProb(ctr) * 1.05))
                                        End If
                                    End If
                                End If
                                ' The open-man bonus looks at the defender slot for the same spot
                                ' index. It is applied after the spot multiplier and only in this
                                ' branch. Zone play below has no such bonus.
                                If mWorking.DefenseLocation(ctr2) = 0 Then PlayerProb(ctr) = CInt(Int(PlayerProb(ctr) * 1.1))
                            End If
                        Next
                    Else
                        ' This loop uses the same spot mapping as the man branch. It repeats the
                        ' scaling for a player listed at several spots, but it never reads
                        ' DefenseLocation.
                        For ctr2 = 1 To 16
                            If mWorking.OffenseLocation(ctr2) = ctr Then
                                If ctr2 >= 12 Then
                                    ' Any DefenseSet other than 1 uses these harsher figures.
                                    ' Spots 12 to 16 scale by 0.8. Spots 1 to 5 scale by 2.05 for
                                    ' three-point teams and by 1.15 otherwise. Example: 58 at spot
                                    ' 14 gives Int(46.4) = 46.
                                    PlayerProb(ctr) = CInt(Int(PlayerProb(ctr) * 0.8))
                                Else
                                    ' As in the man branch, this inner test only sees spots 1 to
                                    ' 11, so it selects spots 1 to 5.
                                    If ctr2 < 6 Then
                                        If mTeam(mWorking.Possession).ShootThrees = 1 Then
                                            ' Example: 58 becomes Int(118.9) = 118 for a team with
                                            ' ShootThrees 1, against 66 for any other team on the
                                            ' next path.
                                            PlayerProb(ctr) = CInt(Int(PlayerProb(ctr) * 2.05))
                                        Else
                                            ' Example: 58 becomes Int(66.7) = 66.
                                            PlayerProb(ctr) = CInt(Int(PlayerProb(ctr) * 1.15))
                                        End If
                                    End If
                                End If
                            End If
                        Next

                    End If
                    ' The total is summed after the spot and defense adjustments, so the shares
                    ' reflect the adjusted weights.
                    TotalProb = TotalProb + PlayerProb(ctr)
                Next

                'Now we have the probabilities and the total.  Figure out the percent chance each player is getting the ball.   
                For ctr = 1 To 5
                    ' Worked example of the integer truncation here. With weights 0, 50, 25, 25
                    ' and 20 the total is 120, and the shares become 0, 41, 20, 20 and 16, which
                    ' add to 97 rather than 100. A roll of 98 to 100 finds no range below and
                    ' falls to the final Else, so the truncation leftover always goes to player 5.
                    ControlProb(ctr) = CInt(Int((PlayerProb(ctr) / TotalProb) * 100))
                Next

                ' The roll is matched against cumulative ranges in slot order. With shares 0, 41,
                ' 20, 20 and 16, a roll of 1 to 41 picks 2, 42 to 61 picks 3, 62 to 81 picks 4,
                ' and 82 to 100 picks 5.
                RandomNumber = RandomRange(1, 100)
                ' The ranges are cumulative from 1. A slot whose share is 0 adds nothing to the
                ' running sum, so its range is empty. Example with holder 3 and shares 25, 30, 0,
                ' 25, 20: rolls 1 to 25 pick 1, 26 to 55 pick 2, 56 to 80 pick 4, and 81 to 100
                ' pick 5.
                If RandomNumber <= ControlProb(1) Then
                    ReturnValue = 1
                ElseIf RandomNumber > ControlProb(1) And RandomNumber <= ControlProb(1) + ControlProb(2) Then
                    ' Each lower-bound test is already true once the earlier tests have failed, so
                    ' the order of the ElseIf tests alone decides the slot.
                    ReturnValue = 2
                ElseIf RandomNumber > ControlProb(1) + ControlProb(2) _
                    And RandomNumber <= ControlProb(1) + ControlProb(2) + ControlProb(3) Then
                    ' When ControlProb(3) is 0, as for a holder in slot 3, this range is empty and
                    ' the roll moves on to slot 4.
                    ReturnValue = 3
                ElseIf RandomNumber > ControlProb(1) + ControlProb(2) + ControlProb(3) _
                    And RandomNumber <= ControlProb(1) + ControlProb(2) + ControlProb(3) + ControlProb(4) Then
                    ReturnValue = 4
                Else
                    ' Every roll above the sum of the first four shares lands here, so slot 5 gets
                    ' its own share plus whatever truncation left unassigned.
                    ReturnValue = 5
                End If

                ' The ball holder's weight was forced to 0, so its range below is empty for slots
                ' 1 to 4. The holder can still come out of the final Else when it is player 5 and
                ' the shares leave a leftover. That case is moved to player 4. The holder-1 case
                ' rolls among 2 to 5 instead.
                If ReturnValue = mWorking.PlayerWithBall Then
                    'Code to prevent own man from throwing the ball to self
                    If ReturnValue = 1 Then
                        ' Player 1 holding the ball has no lower slot to step down to, so it rolls
                        ' among 2 to 5.
                        ReturnValue = RandomRange(2, 5)
                    Else
                        ' Example: player 5 holds the ball and the shares are 30, 30, 20, 17 and
                        ' 0, summing to 97. A roll of 99 falls to the Else, picks 5, and is moved
                        ' to 4. Slot 4 therefore wins rolls 98 to 100 as well as its own 81 to 97.
                        ReturnValue = ReturnValue - 1
                    End If
                End If


            ' Set 1 is a fixed three-pass sequence per version with no RightPass choice. Any
            ' version outside 1 to 4, or any stage past 3, leaves 0.
            ElseIf .OffenseSet = 1 Then            'Break or SOB
                ' Over stages 1 to 3, version 1 passes to 2, 5, 1; version 2 to 3, 4, 1; version 3
                ' to 2, 5, 4; and version 4 to 2, 3, 4. Version 2 is version 1 with players 2 and
                ' 3 exchanged and players 4 and 5 exchanged.
                If .PlayVersion = 1 Then
                    If .PlayStage = 1 Then
                        ReturnValue = 2
                    ElseIf .PlayStage = 2 Then
                        ReturnValue = 5
                    ElseIf .PlayStage = 3 Then
                        ReturnValue = 1
                    End If
                ElseIf .PlayVersion = 2 Then
                    If .PlayStage = 1 Then
                        ReturnValue = 3
                    ElseIf .PlayStage = 2 Then
                        ReturnValue = 4
                    ElseIf .PlayStage = 3 Then
                        ReturnValue = 1
                    End If
                ElseIf .PlayVersion = 3 Then
                    If .PlayStage = 1 Then
                        ReturnValue = 2
                    ElseIf .PlayStage = 2 Then
                        ReturnValue = 5
                    ElseIf .PlayStage = 3 Then
                        ReturnValue = 4
                    End If
                ElseIf .PlayVersion = 4 Then
                    If .PlayStage = 1 Then
                        ReturnValue = 2
                    ElseIf .PlayStage = 2 Then
                        ReturnValue = 3
                    ElseIf .PlayStage = 3 Then
                        ReturnValue = 4
                    End If
                End If

                '**ViewBreak
                '**CutFlash
            ElseIf .OffenseSet = 2 Then
                ' In set 2, stage 1 is fixed. Each later stage picks one receiver when RightPass
                ' holds and another when it does not.
                If .PlayVersion = 1 Then
                    ' With RightPass at every stage, version 1 runs 5, 2, 3, 1, 5. With RightPass
                    ' missing at every stage it runs 5, 4, 2, 3, 1. Each stage is a separate call
                    ' with its own CheckRightPass draw, so a real possession can mix the two
                    ' columns.
                    If .PlayStage = 1 Then
                        ReturnValue = 5
                    ElseIf .PlayStage = 2 Then
                        ' Each RightPass branch sets MadeRightPass next to its target. Only those
                        ' assignments can later raise mPossession.MadeRightPass.
                        If RightPass Then
                            ReturnValue = 2
                            MadeRightPass = True
                        Else
                            ReturnValue = 4
                        End If
                    ElseIf .PlayStage = 3 Then
                        If RightPass Then
                            ReturnValue = 3
                            MadeRightPass = True
                        Else
                            ReturnValue = 2
                        End If
                    ElseIf .PlayStage = 4 Then
                        If RightPass Then
                            ReturnValue = 1
                            MadeRightPass = True
                        Else
                            ReturnValue = 3
                        End If
                    ElseIf .PlayStage = 5 Then
                        ' Stage 5's RightPass receiver is player 5, the same as stage 1's target.
                        ' If player 5 holds the ball here, the fallback rerolls the pick, although
                        ' MadeRightPass is already True.
                        If RightPass Then
                            ReturnValue = 5
                            MadeRightPass = True
                        Else
                            ReturnValue = 1
                        End If
                    End If
                ' Version 2 is version 1 with players 2 and 3 exchanged and players 4 and 5
                ' exchanged. Its all-RightPass run is 4, 3, 2, 1, 4, and its no-RightPass run is
                ' 4, 5, 3, 2, 1.
                ElseIf .PlayVersion = 2 Then
                    If .PlayStage = 1 Then
                        ReturnValue = 4
                    ElseIf .PlayStage = 2 Then
                        If RightPass Then
                            ReturnValue = 3
                            MadeRightPass = True
                        Else
                            ReturnValue = 5
                        End If
                    ElseIf .PlayStage = 3 Then
                        If RightPass Then
                            ReturnValue = 2
                            MadeRightPass = True
                        Else
                            ReturnValue = 3
                        End If
                    ElseIf .PlayStage = 4 Then
                        If RightPass Then
                            ReturnValue = 1
                            MadeRightPass = True
                        Else
                            ReturnValue = 2
                        End If
                    ElseIf .PlayStage = 5 Then
                        If RightPass Then
                            ReturnValue = 4
                            MadeRightPass = True
                        Else
                            ReturnValue = 1
                        End If
                    End If
                ' Version 3 runs 2, 1, 2, 2, 4 when RightPass holds at every stage and 2, 5, 4, 2,
                ' 1 when it never does. Stage 4 is a fixed pass with no RightPass test.
                ElseIf .PlayVersion = 3 Then
                    If .PlayStage = 1 Then
                        ReturnValue = 2
                    ElseIf .PlayStage = 2 Then
                        If RightPass Then
                            ReturnValue = 1
                            MadeRightPass = True
                        Else
                            ReturnValue = 5
                        End If
                    ElseIf .PlayStage = 3 Then
                        If RightPass Then
                            ReturnValue = 2
                            MadeRightPass = True
                        Else
                            ReturnValue = 4
                        End If
                    ElseIf .PlayStage = 4 Then
                        ' If player 2 holds the ball at this stage, the fixed target equals the
                        ' holder and the fallback below rerolls it.
                        ReturnValue = 2
                    ElseIf .PlayStage = 5 Then
                        If RightPass Then
                            ReturnValue = 4
                            MadeRightPass = True
                        Else
                            ReturnValue = 1
                        End If
                    End If
                ' Version 4 runs 2, 1, 2, 2, 3 with RightPass at every stage and 2, 4, 3, 2, 1
                ' without it.
                ElseIf .PlayVersion = 4 Then
                    If .PlayStage = 1 Then
                        ReturnValue = 2
                    ElseIf .PlayStage = 2 Then
                        If RightPass Then
                            ReturnValue = 1
                            MadeRightPass = True
                        Else
                            ReturnValue = 4
                        End If
                    ElseIf .PlayStage = 3 Then
                        If RightPass Then
                            ReturnValue = 2
                            MadeRightPass = True
                        Else
                            ReturnValue = 3
                        End If
                    ElseIf .PlayStage = 4 Then
                        ' As in version 3, this fixed target repeats player 2, so a holder in slot
                        ' 2 sends the pick to the reroll.
                        ReturnValue = 2
                    ElseIf .PlayStage = 5 Then
                        If RightPass Then
                            ReturnValue = 3
                            MadeRightPass = True
                        Else
                            ReturnValue = 1
                        End If
                    End If
                End If

                '**Cut Flash
            ElseIf .OffenseSet = 3 Then
                ' Version 1 passes to 2 and then 4, splits at stages 3 and 4, and ends with a
                ' fixed pass to 3 at stage 5. Stage 4's RightPass receiver is also player 3.
                If .PlayVersion = 1 Then
                    If .PlayStage = 1 Then
                        ReturnValue = 2
                    ElseIf .PlayStage = 2 Then
                        ReturnValue = 4
                    ElseIf .PlayStage = 3 Then
                        If RightPass Then
                            ReturnValue = 2
                            MadeRightPass = True
                        Else
                            ReturnValue = 5
                        End If
                    ElseIf .PlayStage = 4 Then
                        If RightPass Then
                            ReturnValue = 3
                            MadeRightPass = True
                        Else
                            ReturnValue = 1
                        End If
                    ElseIf .PlayStage = 5 Then
                        ' Player 3 is also stage 4's RightPass receiver. If player 3 holds the
                        ' ball here, the fallback rerolls the pick.
                        ReturnValue = 3
                    End If
                ' Version 2 passes to 3 and then 4, sends both RightPass choices at stages 3 and 4
                ' to player 3, and ends with 2 at stage 5.
                ElseIf .PlayVersion = 2 Then
                    If .PlayStage = 1 Then
                        ReturnValue = 3
                    ElseIf .PlayStage = 2 Then
                        ReturnValue = 4
                    ElseIf .PlayStage = 3 Then
                        If RightPass Then
                            ReturnValue = 3
                            MadeRightPass = True
                        Else
                            ReturnValue = 5
                        End If
                    ElseIf .PlayStage = 4 Then
                        ' If stage 3 named player 3 and player 3 is the holder now, this RightPass
                        ' pick equals the holder and is rerolled below. MadeRightPass is set first
                        ' in that case.
                        If RightPass Then
                            ReturnValue = 3
                            MadeRightPass = True
                        Else
                            ReturnValue = 1
                        End If
                    ElseIf .PlayStage = 5 Then
                        ReturnValue = 2
                    End If
                ' Version 3 passes to 2 and then 3. Stage 3 chooses 4 or 5. Stage 4 flips a coin
                ' between 2 and 4 on RightPass and otherwise goes to 1.
                ElseIf .PlayVersion = 3 Then
                    If .PlayStage = 1 Then
                        ReturnValue = 2
                    ElseIf .PlayStage = 2 Then
                        ReturnValue = 3
                    ElseIf .PlayStage = 3 Then
                        If RightPass Then
                            ReturnValue = 4
                            MadeRightPass = True
                        Else
                            ReturnValue = 5
                        End If
                    ElseIf .PlayStage = 4 Then
                        If RightPass Then
                            ' The roll splits the RightPass receivers evenly: 1 to 50 goes to the
                            ' first, 51 to 100 to the second.
                            tempint = RandomRange(1, 100)
                            If tempint <= 50 Then
                                ReturnValue = 2
                            Else
                                ReturnValue = 4
                            End If
                            ' MadeRightPass is set whichever side of the coin flip wins, because
                            ' both receivers count as the RightPass pass.
                            MadeRightPass = True
                        Else
                            ReturnValue = 1
                        End If
                    End If
                ' Version 4 passes to 3 and then 2. Stage 3 chooses 4 or 5. Stage 4 flips between
                ' 3 and 4 on RightPass and otherwise goes to 1.
                ElseIf .PlayVersion = 4 Then
                    If .PlayStage = 1 Then
                        ReturnValue = 3
                    ElseIf .PlayStage = 2 Then
                        ReturnValue = 2
                    ElseIf .PlayStage = 3 Then
                        If RightPass Then
                            ReturnValue = 4
                            MadeRightPass = True
                        Else
                            ReturnValue = 5
                        End If
                    ElseIf .PlayStage = 4 Then
                        If RightPass Then
                            tempint = RandomRange(1, 100)
                            If tempint <= 50 Then
                                ReturnValue = 3
                            Else
                                ReturnValue = 4
                            End If
                            MadeRightPass = True
                        Else
                            ReturnValue = 1
                        End If
                    End If
                End If
            ' Set 4 lists five stages for versions 1 and 3 and six for versions 2 and 4. Any other
            ' version or stage leaves 0 for the fallback.
            ElseIf .OffenseSet = 4 Then
                '**Loop
                If .PlayVersion = 1 Or .PlayVersion = 3 Then
                    ' Versions 1 and 3 share this five-stage table. Versions 2 and 4 below share a
                    ' six-stage table.
                    If .PlayStage = 1 Then
                        ' The sequence is 2, 4, a 1-or-3 coin or 5, 2, then a 4-or-1 coin or 3.
                        ' Every RightPass stage in set 4 splits 50/50 between two receivers.
                        ReturnValue = 2
                    ElseIf .PlayStage = 2 Then
                        ReturnValue = 4
                    ElseIf .PlayStage = 3 Then
                        If RightPass Then
                            tempint = RandomRange(1, 100)
                            If tempint <= 50 Then
                                ReturnValue = 1
                            Else
                                ReturnValue = 3
                            End If
                            MadeRightPass = True
                        Else
                            ReturnValue = 5
                        End If
                    ElseIf .PlayStage = 4 Then
                        ' The stage 4 target repeats stage 1's player 2. A holder in slot 2 here
                        ' is rerolled below.
                        ReturnValue = 2
                    ElseIf .PlayStage = 5 Then
                        If RightPass Then
                            tempint = RandomRange(1, 100)
                            If tempint <= 50 Then
                                ReturnValue = 4
                            Else
                                ReturnValue = 1
                            End If
                            MadeRightPass = True
                        Else
                            ReturnValue = 3
                        End If
                    End If
                ' The sequence is 5, a 2-or-4 coin or 1, 3, a 5-or-2 coin or 4, 1, then a 3-or-5
                ' coin or 2. Fixed and RightPass stages alternate.
                ElseIf .PlayVersion = 2 Or .PlayVersion = 4 Then
                    If .PlayStage = 1 Then
                        ReturnValue = 5
                    ElseIf .PlayStage = 2 Then
                        If RightPass Then
                            tempint = RandomRange(1, 100)
                            If tempint <= 50 Then
                                ReturnValue = 2
                            Else
                                ReturnValue = 4
                            End If
                            MadeRightPass = True
                        Else
                            ReturnValue = 1
                        End If
                    ElseIf .PlayStage = 3 Then
                        ReturnValue = 3
                    ElseIf .PlayStage = 4 Then
                        If RightPass Then
                            tempint = RandomRange(1, 100)
                            If tempint <= 50 Then
                                ' This coin can name player 5, the stage 1 target. If player 5
                                ' holds the ball, that pick goes to the fallback.
                                ReturnValue = 5
                            Else
                                ReturnValue = 2
                            End If
                            MadeRightPass = True
                        Else
                            ReturnValue = 4
                        End If
                    ElseIf .PlayStage = 5 Then
                        ReturnValue = 1
                    ElseIf .PlayStage = 6 Then
                        If RightPass Then
                            tempint = RandomRange(1, 100)
                            If tempint <= 50 Then
                                ReturnValue = 3
                            Else
                                ReturnValue = 5
                            End If
                            MadeRightPass = True
                        Else
                            ReturnValue = 2
                        End If
                    End If
                End If
            ElseIf .OffenseSet = 5 Then
                ' Versions 1 and 2 run six stages. Versions 3 and 4 run seven, with coin-flip
                ' receivers at stages 3 and 7.
                If .PlayVersion = 1 Then
                    ' Version 1 runs 3, 5, then 2 or 1, then 4 or 2, then 5, then 3 or 1. Stages 2
                    ' and 5 both pass to player 5.
                    If .PlayStage = 1 Then
                        ReturnValue = 3
                    ElseIf .PlayStage = 2 Then
                        ReturnValue = 5
                    ElseIf .PlayStage = 3 Then
                        If RightPass Then
                            ReturnValue = 2
                            MadeRightPass = True
                        Else
                            ReturnValue = 1
                        End If
                    ElseIf .PlayStage = 4 Then
                        If RightPass Then
                            ReturnValue = 4
                            MadeRightPass = True
                        Else
                            ReturnValue = 2
                        End If
                    ElseIf .PlayStage = 5 Then
                        ' If player 5 still holds the ball from stage 2's target or another pass,
                        ' this fixed target equals the holder and is rerolled below.
                        ReturnValue = 5
                    ElseIf .PlayStage = 6 Then
                        If RightPass Then
                            ReturnValue = 3
                            MadeRightPass = True
                        Else
                            ReturnValue = 1
                        End If
                    End If
                ' Version 2 is version 1 with players 2 and 3 exchanged: 2, 5, 3 or 1, 4 or 3, 5,
                ' 2 or 1.
                ElseIf .PlayVersion = 2 Then
                    If .PlayStage = 1 Then
                        ReturnValue = 2
                    ElseIf .PlayStage = 2 Then
                        ReturnValue = 5
                    ElseIf .PlayStage = 3 Then
                        If RightPass Then
                            ReturnValue = 3
                            MadeRightPass = True
                        Else
                            ReturnValue = 1
                        End If
                    ElseIf .PlayStage = 4 Then
                        If RightPass Then
                            ReturnValue = 4
                            MadeRightPass = True
                        Else
                            ReturnValue = 3
                        End If
                    ElseIf .PlayStage = 5 Then
                        ReturnValue = 5
                    ElseIf .PlayStage = 6 Then
                        If RightPass Then
                            ReturnValue = 2
                            MadeRightPass = True
                        Else
                            ReturnValue = 1
                        End If
                    End If
                ' Version 3 runs 2, 5, a 3-or-4 coin or 2, 4, 3 or 2, 4 or 5, then a 1-or-4 coin
                ' or 2. The non-RightPass answer at stage 3 repeats stage 1's player 2.
                ElseIf .PlayVersion = 3 Then
                    If .PlayStage = 1 Then
                        ReturnValue = 2
                    ElseIf .PlayStage = 2 Then
                        ReturnValue = 5
                    ElseIf .PlayStage = 3 Then
                        If RightPass Then
                            tempint = RandomRange(1, 100)
                            If tempint <= 50 Then
                                ReturnValue = 3
                            Else
                                ReturnValue = 4
                            End If
                            MadeRightPass = True
                        Else
                            ReturnValue = 2
                        End If
                    ElseIf .PlayStage = 4 Then
                        ' Stage 3's RightPass coin can also name player 4. If player 4 then holds
                        ' the ball, this fixed target is rerolled.
                        ReturnValue = 4
                    ElseIf .PlayStage = 5 Then
                        If RightPass Then
                            ReturnValue = 3
                            MadeRightPass = True
                        Else
                            ReturnValue = 2
                        End If
                    ElseIf .PlayStage = 6 Then
                        If RightPass Then
                            ReturnValue = 4
                            MadeRightPass = True
                        Else
                            ReturnValue = 5
                        End If
                    ElseIf .PlayStage = 7 Then
                        If RightPass Then
                            tempint = RandomRange(1, 100)
                            If tempint <= 50 Then
                                ReturnValue = 1
                            Else
                                ReturnValue = 4
                            End If
                            MadeRightPass = True
                        Else
                            ReturnValue = 2
                        End If
                    End If
                ' Version 4 is version 3 with players 3 and 4 exchanged at every stage, including
                ' the sides of both coin flips.
                ElseIf .PlayVersion = 4 Then
                    If .PlayStage = 1 Then
                        ReturnValue = 2
                    ElseIf .PlayStage = 2 Then
                        ReturnValue = 5
                    ElseIf .PlayStage = 3 Then
                        If RightPass Then
                            tempint = RandomRange(1, 100)
                            If tempint <= 50 Then
                                ReturnValue = 4
                            Else
                                ReturnValue = 3
                            End If
                            MadeRightPass = True
                        Else
                            ReturnValue = 2
                        End If
                    ElseIf .PlayStage = 4 Then
                        ReturnValue = 3
                    ElseIf .PlayStage = 5 Then
                        If RightPass Then
                            ReturnValue = 4
                            MadeRightPass = True
                        Else
                            ReturnValue = 2
                        End If
                    ElseIf .PlayStage = 6 Then
                        If RightPass Then
                            ReturnValue = 3
                            MadeRightPass = True
                        Else
                            ReturnValue = 5
                        End If
                    ElseIf .PlayStage = 7 Then
                        If RightPass Then
                            tempint = RandomRange(1, 100)
                            If tempint <= 50 Then
                                ReturnValue = 1
                            Else
                                ReturnValue = 3
                            End If
                            MadeRightPass = True
                        Else
                            ReturnValue = 2
                        End If
                    End If
                End If
                '**Quick Round
            ElseIf .OffenseSet = 6 Then
                ' Set 6 ends every version with a pass to player 1 at stage 6. Only stages 4 and 5
                ' depend on RightPass.
                If .PlayVersion = 1 Then
                    ' Version 1 runs 3, 5, 1, 2, then 5 or 4, then 1. Stage 3 and stage 6 both
                    ' pass to player 1.
                    If .PlayStage = 1 Then
                        ReturnValue = 3
                    ElseIf .PlayStage = 2 Then
                        ReturnValue = 5
                    ElseIf .PlayStage = 3 Then
                        ReturnValue = 1
                    ElseIf .PlayStage = 4 Then
                        ReturnValue = 2
                    ElseIf .PlayStage = 5 Then
                        If RightPass Then
                            ReturnValue = 5
                            MadeRightPass = True
                        Else
                            ReturnValue = 4
                        End If
                    ElseIf .PlayStage = 6 Then
                        ' A holder in slot 1 at this stage, for example after stage 3's pass,
                        ' makes this target equal the holder and sends it to the fallback.
                        ReturnValue = 1
                    End If
                ' Version 2 is version 1 with players 2 and 3 exchanged and players 4 and 5
                ' exchanged: 2, 4, 1, 3, 4 or 5, 1.
                ElseIf .PlayVersion = 2 Then
                    If .PlayStage = 1 Then
                        ReturnValue = 2
                    ElseIf .PlayStage = 2 Then
                        ReturnValue = 4
                    ElseIf .PlayStage = 3 Then
                        ReturnValue = 1
                    ElseIf .PlayStage = 4 Then
                        ReturnValue = 3
                    ElseIf .PlayStage = 5 Then
                        If RightPass Then
                            ReturnValue = 4
                            MadeRightPass = True
                        Else
                            ReturnValue = 5
                        End If
                    ElseIf .PlayStage = 6 Then
                        ReturnValue = 1
                    End If
                ' Version 3 runs 3, 2, 1, then 4 or 5, then 4 or 3, then 1. Stages 4 and 5 both
                ' send RightPass passes to player 4.
                ElseIf .PlayVersion = 3 Then
                    If .PlayStage = 1 Then
                        ReturnValue = 3
                    ElseIf .PlayStage = 2 Then
                        ReturnValue = 2
                    ElseIf .PlayStage = 3 Then
                        ReturnValue = 1
                    ElseIf .PlayStage = 4 Then
                        If RightPass Then
                            ReturnValue = 4
                            MadeRightPass = True
                        Else
                            ReturnValue = 5
                        End If
                    ElseIf .PlayStage = 5 Then
                        If RightPass Then
                            ' If stage 4 named player 4 and player 4 is the holder now, this
                            ' RightPass pick is rerolled below, although MadeRightPass is already
                            ' set.
                            ReturnValue = 4
                            MadeRightPass = True
                        Else
                            ReturnValue = 3
                        End If
                    ElseIf .PlayStage = 6 Then
                        ReturnValue = 1
                    End If
                ' Version 4 is version 3 with players 2 and 3 exchanged and players 4 and 5
                ' exchanged. Its RightPass passes at stages 4 and 5 both go to player 5.
                ElseIf .PlayVersion = 4 Then
                    If .PlayStage = 1 Then
                        ReturnValue = 2
                    ElseIf .PlayStage = 2 Then
                        ReturnValue = 3
                    ElseIf .PlayStage = 3 Then
                        ReturnValue = 1
                    ElseIf .PlayStage = 4 Then
                        If RightPass Then
                            ReturnValue = 5
                            MadeRightPass = True
                        Else
                            ReturnValue = 4
                        End If
                    ElseIf .PlayStage = 5 Then
                        If RightPass Then
                            ReturnValue = 5
                            MadeRightPass = True
                        Else
                            ReturnValue = 2
                        End If
                    ElseIf .PlayStage = 6 Then
                        ReturnValue = 1
                    End If
                End If

                '**Give and Go
            ElseIf .OffenseSet = 7 Then
                ' Set 7 alternates fixed stages with RightPass stages across six stages in all
                ' four versions.
                If .PlayVersion = 1 Then
                    ' Version 1 runs 3, 2 or 4, 1, 3 or 2, 5, then 3 or 1. The RightPass stages
                    ' are 2, 4 and 6.
                    If .PlayStage = 1 Then
                        ReturnValue = 3
                    ElseIf .PlayStage = 2 Then
                        If RightPass Then
                            ReturnValue = 2
                            MadeRightPass = True
                        Else
                            ReturnValue = 4
                        End If
                    ElseIf .PlayStage = 3 Then
                        ReturnValue = 1
                    ElseIf .PlayStage = 4 Then
                        If RightPass Then
                            ReturnValue = 3
                            MadeRightPass = True
                        Else
                            ReturnValue = 2
                        End If
                    ElseIf .PlayStage = 5 Then
                        ReturnValue = 5
                    ElseIf .PlayStage = 6 Then
                        If RightPass Then
                            ReturnValue = 3
                            MadeRightPass = True
                        Else
                            ReturnValue = 1
                        End If
                    End If
                ' Version 2 is version 1 with players 2 and 3 exchanged and players 4 and 5
                ' exchanged: 2, 3 or 5, 1, 2 or 3, 4, 2 or 1.
                ElseIf .PlayVersion = 2 Then
                    If .PlayStage = 1 Then
                        ReturnValue = 2
                    ElseIf .PlayStage = 2 Then
                        If RightPass Then
                            ReturnValue = 3
                            MadeRightPass = True
                        Else
                            ReturnValue = 5
                        End If
                    ElseIf .PlayStage = 3 Then
                        ReturnValue = 1
                    ElseIf .PlayStage = 4 Then
                        If RightPass Then
                            ReturnValue = 2
                            MadeRightPass = True
                        Else
                            ReturnValue = 3
                        End If
                    ElseIf .PlayStage = 5 Then
                        ReturnValue = 4
                    ElseIf .PlayStage = 6 Then
                        If RightPass Then
                            ReturnValue = 2
                            MadeRightPass = True
                        Else
                            ReturnValue = 1
                        End If
                    End If
                ' Version 3 opens with three fixed stages, 3, 5 and 2. It then runs 3 or 1, then
                ' 4, then 1 or 2.
                ElseIf .PlayVersion = 3 Then
                    If .PlayStage = 1 Then
                        ReturnValue = 3
                    ElseIf .PlayStage = 2 Then
                        ReturnValue = 5
                    ElseIf .PlayStage = 3 Then
                        ReturnValue = 2
                    ElseIf .PlayStage = 4 Then
                        If RightPass Then
                            ReturnValue = 3
                            MadeRightPass = True
                        Else
                            ReturnValue = 1
                        End If
                    ElseIf .PlayStage = 5 Then
                        ReturnValue = 4
                    ElseIf .PlayStage = 6 Then
                        If RightPass Then
                            ReturnValue = 1
                            MadeRightPass = True
                        Else
                            ReturnValue = 2
                        End If
                    End If
                ' Version 4 opens with fixed passes to 4, 5's neighbour 2 and then 5. It then runs
                ' 4 or 1, then 3, then 1 or 2.
                ElseIf .PlayVersion = 4 Then
                    If .PlayStage = 1 Then
                        ReturnValue = 4
                    ElseIf .PlayStage = 2 Then
                        ReturnValue = 2
                    ElseIf .PlayStage = 3 Then
                        ReturnValue = 5
                    ElseIf .PlayStage = 4 Then
                        If RightPass Then
                            ReturnValue = 4
                            MadeRightPass = True
                        Else
                            ReturnValue = 1
                        End If
                    ElseIf .PlayStage = 5 Then
                        ReturnValue = 3
                    ElseIf .PlayStage = 6 Then
                        If RightPass Then
                            ReturnValue = 1
                            MadeRightPass = True
                        Else
                            ReturnValue = 2
                        End If
                    End If
                End If

                'Slice
            ElseIf .OffenseSet = 8 Then
                ' Sets 8 to 10 are keyed by who holds the ball and by BallPosition, not by
                ' PlayStage. Versions 1 and 2 share one table, and versions 3 and 4 share the
                ' other.
                If .PlayVersion = 1 Or .PlayVersion = 2 Then
                    ' A PlayerWithBall outside 1 to 5 matches none of these tests and leaves 0 for
                    ' the fallback. Holder 1 sends RightPass to 5 and otherwise splits evenly
                    ' between 2 and 3; sets 9 and 10 repeat this pattern for holder 1.
                    If mWorking.PlayerWithBall = 1 Then
                        If RightPass Then
                            ReturnValue = 5
                        Else
                            tempint = RandomRange(1, 100)
                            If tempint <= 50 Then
                                ReturnValue = 2
                            Else
                                ReturnValue = 3
                            End If
                        End If
                    ElseIf mWorking.PlayerWithBall = 2 Then
                        ' For holder 2, the RightPass coin between 4 and 5 ignores BallPosition.
                        ' Only the non-RightPass answer looks at whether the ball is at 4 or 8.
                        If RightPass Then
                            tempint = RandomRange(1, 100)
                            If tempint <= 50 Then
                                ReturnValue = 4
                            Else
                                ReturnValue = 5
                            End If
                        ElseIf mWorking.BallPosition = 4 Or mWorking.BallPosition = 8 Then
                            ' BallPosition 4 or 8 sends the non-RightPass pass back to 1. Every
                            ' other position sends it to 3.
                            ReturnValue = 1
                        Else
                            ReturnValue = 3
                        End If
                    ElseIf mWorking.PlayerWithBall = 3 Then
                        ' Holder 3 sends RightPass to 4 and otherwise splits evenly between 2 and
                        ' 1.
                        If RightPass Then
                            ReturnValue = 4
                        Else
                            tempint = RandomRange(1, 100)
                            If tempint <= 50 Then
                                ReturnValue = 2
                            Else
                                ReturnValue = 1
                            End If
                        End If
                    ElseIf mWorking.PlayerWithBall = 4 Then
                        ' Only BallPosition 11 changes holder 4's table. At 11, RightPass goes to
                        ' 1 and the split is 2 or 3. Anywhere else, RightPass goes to 3 and the
                        ' split is 2 or 1.
                        If mWorking.BallPosition = 11 Then
                            If RightPass Then
                                ReturnValue = 1
                            Else
                                tempint = RandomRange(1, 100)
                                If tempint <= 50 Then
                                    ReturnValue = 2
                                Else
                                    ReturnValue = 3
                                End If
                            End If
                        Else
                            If RightPass Then
                                ReturnValue = 3
                            Else
                                tempint = RandomRange(1, 100)
                                If tempint <= 50 Then
                                    ReturnValue = 2
                                Else
                                    ReturnValue = 1
                                End If
                            End If
                        End If
                    ElseIf mWorking.PlayerWithBall = 5 Then
                        ' For holder 5, BallPosition 10 sends RightPass to 3 with a 2-or-1 split
                        ' otherwise. Any other position sends RightPass to 1 with a 2-or-3 split.
                        If mWorking.BallPosition = 10 Then
                            If RightPass Then
                                ReturnValue = 3
                            Else
                                tempint = RandomRange(1, 100)
                                If tempint <= 50 Then
                                    ReturnValue = 2
                                Else
                                    ReturnValue = 1
                                End If
                            End If
                        Else
                            If RightPass Then
                                ReturnValue = 1
                            Else
                                tempint = RandomRange(1, 100)
                                If tempint <= 50 Then
                                    ReturnValue = 2
                                Else
                                    ReturnValue = 3
                                End If
                            End If
                        End If
                    End If
                ' In versions 3 and 4, RightPass sends the ball to 5 for holders 1 to 4. Holder 5
                ' instead splits its RightPass pass between 3 and 4.
                ElseIf .PlayVersion = 3 Or .PlayVersion = 4 Then
                    If mWorking.PlayerWithBall = 1 Then
                        If RightPass Then
                            ReturnValue = 5
                        Else
                            tempint = RandomRange(1, 100)
                            If tempint <= 50 Then
                                ReturnValue = 2
                            Else
                                ReturnValue = 4
                            End If
                        End If
                    ElseIf mWorking.PlayerWithBall = 2 Then
                        If RightPass Then
                            ReturnValue = 5
                        Else
                            tempint = RandomRange(1, 100)
                            If tempint <= 50 Then
                                ReturnValue = 1
                            Else
                                ReturnValue = 3
                            End If
                        End If
                    ElseIf mWorking.PlayerWithBall = 3 Then
                        If RightPass Then
                            ReturnValue = 5
                        Else
                            tempint = RandomRange(1, 100)
                            ' An 80/20 split: rolls 1 to 80 pick the first receiver and 81 to 100
                            ' the second.
                            If tempint <= 80 Then
                                ReturnValue = 2
                            Else
                                ReturnValue = 1
                            End If
                        End If
                    ElseIf mWorking.PlayerWithBall = 4 Then
                        If RightPass Then
                            ReturnValue = 5
                        Else
                            tempint = RandomRange(1, 100)
                            ' This split favours the reverse of holder 3's. Holder 4 sends 80 of
                            ' 100 rolls to player 1 and the rest to player 2.
                            If tempint <= 80 Then
                                ReturnValue = 1
                            Else
                                ReturnValue = 2
                            End If
                        End If
                    ElseIf mWorking.PlayerWithBall = 5 Then
                        If RightPass Then
                            tempint = RandomRange(1, 100)
                            If tempint <= 50 Then
                                ReturnValue = 3
                            Else
                                ReturnValue = 4
                            End If
                        Else
                            ' For holder 5 both outcomes are coin flips: 3 or 4 on RightPass, and
                            ' 2 or 1 otherwise. BallPosition is not consulted.
                            tempint = RandomRange(1, 100)
                            If tempint <= 50 Then
                                ReturnValue = 2
                            Else
                                ReturnValue = 1
                            End If
                        End If
                    End If
                End If

                'PnR
            ElseIf .OffenseSet = 9 Then
                ' For PnR, the receivers for players 2 and 3 also depend on whether the ball sits
                ' at that player's own numbered position.
                If .PlayVersion = 1 Or .PlayVersion = 2 Then
                    If mWorking.PlayerWithBall = 1 Then
                        If RightPass Then
                            ReturnValue = 5
                        Else
                            tempint = RandomRange(1, 100)
                            If tempint <= 50 Then
                                ReturnValue = 2
                            Else
                                ReturnValue = 3
                            End If
                        End If
                    ElseIf mWorking.PlayerWithBall = 2 Then
                        ' Holder 2 sends every RightPass pass to 5. Without RightPass, only
                        ' BallPosition 2 adds player 4 as a 50/50 option; any other position goes
                        ' straight to 1.
                        If RightPass Then
                            ReturnValue = 5
                        Else
                            If mWorking.BallPosition = 2 Then
                                tempint = RandomRange(1, 100)
                                If tempint <= 50 Then
                                    ReturnValue = 1
                                Else
                                    ReturnValue = 4
                                End If
                            Else
                                ReturnValue = 1
                            End If
                        End If
                    ElseIf mWorking.PlayerWithBall = 3 Then
                        ' Holder 3 mirrors holder 2, with BallPosition 3 as the position that
                        ' opens the 1-or-4 split.
                        If RightPass Then
                            ReturnValue = 5
                        Else
                            If mWorking.BallPosition = 3 Then
                                tempint = RandomRange(1, 100)
                                If tempint <= 50 Then
                                    ReturnValue = 1
                                Else
                                    ReturnValue = 4
                                End If
                            Else
                                ReturnValue = 1
                            End If
                        End If
                    ElseIf mWorking.PlayerWithBall = 4 Then
                        ' At BallPosition 4 or 8, holder 4's RightPass coin names 5 or 3, and the
                        ' 85/15 split favours 2. Elsewhere the coin names 5 or 2, and the split
                        ' favours 3.
                        If mWorking.BallPosition = 4 Or mWorking.BallPosition = 8 Then
                            If RightPass Then
                                tempint = RandomRange(1, 100)
                                If tempint <= 50 Then
                                    ReturnValue = 5
                                Else
                                    ReturnValue = 3
                                End If
                            Else
                                tempint = RandomRange(1, 100)
                                ' An 85/15 split: rolls 1 to 85 pick the first receiver and 86 to
                                ' 100 the second.
                                If tempint <= 85 Then
                                    ReturnValue = 2
                                Else
                                    ReturnValue = 1
                                End If
                            End If
                        Else
                            If RightPass Then
                                tempint = RandomRange(1, 100)
                                If tempint <= 50 Then
                                    ReturnValue = 5
                                Else
                                    ReturnValue = 2
                                End If
                            Else
                                tempint = RandomRange(1, 100)
                                If tempint <= 85 Then
                                    ReturnValue = 3
                                Else
                                    ReturnValue = 1
                                End If
                            End If
                        End If
                    ElseIf mWorking.PlayerWithBall = 5 Then
                        ' At BallPosition 14, holder 5's RightPass pass goes to 4. Otherwise rolls
                        ' 1 to 40 pick 3, 41 to 80 pick 2, and 81 to 100 pick 1.
                        If mWorking.BallPosition = 14 Then
                            If RightPass Then
                                ReturnValue = 4
                            Else
                                tempint = RandomRange(1, 100)
                                ' Cumulative thresholds give 40/40/20: 1 to 40, 41 to 80, and 81
                                ' to 100.
                                If tempint <= 40 Then
                                    ReturnValue = 3
                                ElseIf tempint <= 80 Then
                                    ReturnValue = 2
                                Else
                                    ReturnValue = 1
                                End If
                            End If
                        Else
                            ' Away from 14, holder 5's RightPass pass goes to 3. The non-RightPass
                            ' split then depends on whether the ball sits at 12, at 13, or
                            ' elsewhere.
                            If RightPass Then
                                ReturnValue = 3
                            Else
                                ' At BallPosition 12 the 40/40/20 split goes to 2, 4 and 1. At 13
                                ' it goes to 3, 4 and 1.
                                If mWorking.BallPosition = 12 Then
                                    tempint = RandomRange(1, 100)
                                    If tempint <= 40 Then
                                        ReturnValue = 2
                                    ElseIf tempint <= 80 Then
                                        ReturnValue = 4
                                    Else
                                        ReturnValue = 1
                                    End If
                                ElseIf mWorking.BallPosition = 13 Then
                                    tempint = RandomRange(1, 100)
                                    If tempint <= 40 Then
                                        ReturnValue = 3
                                    ElseIf tempint <= 80 Then
                                        ReturnValue = 4
                                    Else
                                        ReturnValue = 1
                                    End If
                                Else
                                    tempint = RandomRange(1, 100)
                                    ' Cumulative thresholds give 30/30/20/20 across players 1 to 4
                                    ' when the centre holds the ball away from positions 12, 13
                                    ' and 14.
                                    If tempint <= 30 Then
                                        ReturnValue = 1
                                    ElseIf tempint <= 60 Then
                                        ReturnValue = 2
                                    ElseIf tempint <= 80 Then
                                        ReturnValue = 3
                                    Else
                                        ReturnValue = 4
                                    End If
                                End If
                            End If
                        End If
                    End If
                ' Versions 3 and 4 keep holder 1's table and holder 5's position 14 table. They
                ' drop the position tests for holders 2 to 4.
                ElseIf .PlayVersion = 3 Or .PlayVersion = 4 Then
                    If mWorking.PlayerWithBall = 1 Then
                        If RightPass Then
                            ReturnValue = 5
                        Else
                            tempint = RandomRange(1, 100)
                            If tempint <= 50 Then
                                ReturnValue = 2
                            Else
                                ReturnValue = 3
                            End If
                        End If
                    ElseIf mWorking.PlayerWithBall = 2 Then
                        ' Holder 2's RightPass roll sends 1 to 80 to player 3 and 81 to 100 to
                        ' player 5. Without RightPass the pass always goes to 1.
                        If RightPass Then
                            tempint = RandomRange(1, 100)
                            If tempint <= 80 Then
                                ReturnValue = 3
                            Else
                                ReturnValue = 5
                            End If
                        Else
                            ReturnValue = 1
                        End If
                    ElseIf mWorking.PlayerWithBall = 3 Then
                        ' Holder 3 mirrors holder 2: 80 of 100 RightPass rolls go to 2, the rest
                        ' to 4, and the non-RightPass pass goes to 1.
                        If RightPass Then
                            tempint = RandomRange(1, 100)
                            If tempint <= 80 Then
                                ReturnValue = 2
                            Else
                                ReturnValue = 4
                            End If
                        Else
                            ReturnValue = 1
                        End If
                    ElseIf mWorking.PlayerWithBall = 4 Then
                        ' Holder 4 sends RightPass to 2 and otherwise splits evenly between 3 and
                        ' 1.
                        If RightPass Then
                            ReturnValue = 2
                        Else
                            tempint = RandomRange(1, 100)
                            If tempint <= 50 Then
                                ReturnValue = 3
                            Else
                                ReturnValue = 1
                            End If
                        End If
                    ElseIf mWorking.PlayerWithBall = 5 Then
                        If mWorking.BallPosition = 14 Then
                            If RightPass Then
                                ReturnValue = 4
                            Else
                                tempint = RandomRange(1, 100)
                                If tempint <= 40 Then
                                    ReturnValue = 3
                                ElseIf tempint <= 80 Then
                                    ReturnValue = 2
                                Else
                                    ReturnValue = 1
                                End If
                            End If
                        Else
                            ' Away from BallPosition 14, holder 5 sends RightPass to 3 and
                            ' otherwise splits evenly between 2 and 1.
                            If RightPass Then
                                ReturnValue = 3
                            Else
                                tempint = RandomRange(1, 100)
                                If tempint <= 50 Then
                                    ReturnValue = 2
                                Else
                                    ReturnValue = 1
                                End If
                            End If
                        End If
                    End If
                End If

                'King 
            ElseIf .OffenseSet = 10 Then
                ' In versions 1 and 2 of set 10, only holder 2 looks at BallPosition, and holder 2
                ' never rolls. Holders 3, 4 and 5 send RightPass to 4, 5 and 4, and each flips a
                ' coin otherwise.
                If .PlayVersion = 1 Or .PlayVersion = 2 Then
                    If mWorking.PlayerWithBall = 1 Then
                        If RightPass Then
                            ReturnValue = 5
                        Else
                            tempint = RandomRange(1, 100)
                            If tempint <= 50 Then
                                ReturnValue = 2
                            Else
                                ReturnValue = 3
                            End If
                        End If
                    ElseIf mWorking.PlayerWithBall = 2 Then
                        ' Player 2 at BallPosition 4 or 8 picks 4 or 1. At any other position it
                        ' picks 5 or 3.
                        If mWorking.BallPosition = 4 Or mWorking.BallPosition = 8 Then
                            ' At BallPosition 4 or 8 the choice for holder 2 is fixed: 4 with
                            ' RightPass, 1 without. No roll is drawn.
                            If RightPass Then
                                ReturnValue = 4
                            Else
                                ReturnValue = 1
                            End If
                        Else
                            If RightPass Then
                                ReturnValue = 5
                            Else
                                ReturnValue = 3
                            End If
                        End If
                    ElseIf mWorking.PlayerWithBall = 3 Then
                        If RightPass Then
                            ReturnValue = 4
                        Else
                            tempint = RandomRange(1, 100)
                            If tempint <= 50 Then
                                ReturnValue = 1
                            Else
                                ReturnValue = 2
                            End If
                        End If
                    ElseIf mWorking.PlayerWithBall = 4 Then
                        If RightPass Then
                            ReturnValue = 5
                        Else
                            tempint = RandomRange(1, 100)
                            If tempint <= 50 Then
                                ReturnValue = 2
                            Else
                                ReturnValue = 1
                            End If
                        End If
                    ElseIf mWorking.PlayerWithBall = 5 Then
                        If RightPass Then
                            ReturnValue = 4
                        Else
                            tempint = RandomRange(1, 100)
                            If tempint <= 50 Then
                                ReturnValue = 2
                            Else
                                ReturnValue = 3
                            End If
                        End If
                    End If
                ' In versions 3 and 4, holder 1 has separate tables for BallPosition 1, 4 and 5,
                ' plus a catch-all that ignores RightPass. Holders 2 and 3 choose without any
                ' roll.
                ElseIf .PlayVersion = 3 Or .PlayVersion = 4 Then
                    If mWorking.PlayerWithBall = 1 Then
                        ' At BallPosition 1 this matches the holder 1 table of versions 1 and 2:
                        ' RightPass to 5, otherwise 2 or 3.
                        If mWorking.BallPosition = 1 Then
                            If RightPass Then
                                ReturnValue = 5
                            Else
                                tempint = RandomRange(1, 100)
                                If tempint <= 50 Then
                                    ReturnValue = 2
                                Else
                                    ReturnValue = 3
                                End If
                            End If
                        ElseIf mWorking.BallPosition = 4 Then
                            ' At BallPosition 4 the choice is fixed, 5 or 2. At BallPosition 5 it
                            ' is fixed as 4 or 3. Neither draws a roll.
                            If RightPass Then
                                ReturnValue = 5
                            Else
                                ReturnValue = 2
                            End If
                        ElseIf mWorking.BallPosition = 5 Then
                            If RightPass Then
                                ReturnValue = 4
                            Else
                                ReturnValue = 3
                            End If
                        Else
                            ' At any other BallPosition, player 1 ignores RightPass and spreads
                            ' the pass 30/30/20/20 over players 2 to 5.
                            tempint = RandomRange(1, 100)
                            If tempint <= 30 Then
                                ReturnValue = 2
                            ElseIf tempint <= 60 Then
                                ReturnValue = 3
                            ElseIf tempint <= 80 Then
                                ReturnValue = 4
                            Else
                                ReturnValue = 5
                            End If
                        End If
                    ElseIf mWorking.PlayerWithBall = 2 Then
                        ' Holder 2 sends RightPass to 5 and otherwise to 1. Holder 3 does the same
                        ' with 4 in place of 5.
                        If RightPass Then
                            ReturnValue = 5
                        Else
                            ReturnValue = 1
                        End If
                    ElseIf mWorking.PlayerWithBall = 3 Then
                        If RightPass Then
                            ReturnValue = 4
                        Else
                            ReturnValue = 1
                        End If
                    ElseIf mWorking.PlayerWithBall = 4 Then
                        If RightPass Then
                            ReturnValue = 5
                        Else
                            tempint = RandomRange(1, 100)
                            If tempint <= 50 Then
                                ReturnValue = 3
                            Else
                                ReturnValue = 1
                            End If
                        End If
                    ElseIf mWorking.PlayerWithBall = 5 Then
                        ' Holder 5 sends RightPass to 4 at every BallPosition. Only the
                        ' non-RightPass split changes: 40/40/20 over 3, 2 and 1 at position 14,
                        ' and 2 or 1 elsewhere.
                        If mWorking.BallPosition = 14 Then
                            If RightPass Then
                                ReturnValue = 4
                            Else
                                tempint = RandomRange(1, 100)
                                If tempint <= 40 Then
                                    ReturnValue = 3
                                ElseIf tempint <= 80 Then
                                    ReturnValue = 2
                                Else
                                    ReturnValue = 1
                                End If
                            End If
                        Else
                            If RightPass Then
                                ReturnValue = 4
                            Else
                                tempint = RandomRange(1, 100)
                                If tempint <= 50 Then
                                    ReturnValue = 2
                                Else
                                    ReturnValue = 1
                                End If
                            End If
                        End If
                    End If
                End If

                '**Vert
            ElseIf .OffenseSet = 11 Then
                ' The slot holding the player in PlayerCalled(2) becomes the target. If the same
                ' PlayerID appeared twice, the last slot would win. No match leaves 0 for the
                ' fallback below.
                For ctr = 1 To 5
                    ' The match compares PlayerID values, not slots. The target ignores RightPass,
                    ' PlayStage and PlayVersion, and MadeRightPass stays False. If the called
                    ' player is the holder, the pick equals PlayerWithBall and is rerolled below.
                    If mInGame(mWorking.Possession, ctr).PlayerID = mTeam(mWorking.Possession).PlayerCalled(2) Then
                        ReturnValue = ctr
                    End If
                Next

                '**AdeBayo
            ElseIf .OffenseSet = 12 Then
                For ctr = 1 To 5
                    ' This loop is identical to the one for set 11, so within this method sets 11,
                    ' 12 and 13 choose the same receiver for the same lineup and called player.
                    If mInGame(mWorking.Possession, ctr).PlayerID = mTeam(mWorking.Possession).PlayerCalled(2) Then
                        ReturnValue = ctr
                    End If
                Next

                'Jordon Cut
            ElseIf .OffenseSet = 13 Then
                For ctr = 1 To 5
                    ' As in sets 11 and 12, no match leaves 0, and the pass becomes a uniform
                    ' random pick among the other four slots.
                    If mInGame(mWorking.Possession, ctr).PlayerID = mTeam(mWorking.Possession).PlayerCalled(2) Then
                        ReturnValue = ctr
                    End If
                Next

            ' OffenseSet 15 reads PlayIDs(2), 16 reads PlayIDs(3), and so on. A negative
            ' OffenseSet matches none of the branches and reaches the fallback with 0. This branch
            ' never reads RightPass.
            ElseIf .OffenseSet > 13 Then
                ' Custom plays start at OffenseSet 14, which reads PlayIDs(1). The target for the
                ' current stage comes from the play list and still passes through the holder and
                ' zero check below.
                ReturnValue = PlayList.Item(mTeam(mWorking.Possession).PlayIDs(.OffenseSet - 13)).GetTarget(.PlayStage)
            End If

            ' Only scripted sets 2 to 7 raise the possession flag. Sets 8 to 10 choose targets by
            ' RightPass but never set MadeRightPass, so they never raise it. The flag is only ever
            ' set to True here, never cleared. It is also set before the fallback below, which may
            ' still replace the scripted target.
            If RightPass And MadeRightPass And mPossession.OffenseSet <= 7 Then mPossession.MadeRightPass = True

            'making sure that we don't throw to the hoop or random throw to ourselves
            'remember that I could be calling an isolation.  An isolation is never a random pass.

            If ReturnValue = mWorking.PlayerWithBall Or ReturnValue = 0 Then
                ' A target of 0 means nothing above matched. This happens when the version and
                ' stage combination has no entry. For example, set 1 only lists stages 1 to 3, and
                ' versions 3 and 4 of set 3 stop at stage 4. It also happens when the called
                ' player for sets 11 to 13 is not on the floor, or when a custom play returns 0.
                ' Both cases, and a pass to the holder, end here.
                Dim boolGood As Boolean = False

                ' The reroll is uniform over the other four slots and ignores ratings, spots and
                ' the play. It repeats until the slot differs from the holder. When PlayerWithBall
                ' is outside 1 to 5, the first roll already ends the loop.
                Do While boolGood = False
                    ' Each roll from 1 to 5 has four chances in five of ending the loop when the
                    ' holder is in 1 to 5. Example with holder 3: rolls 3, 3 and then 5 return 5.
                    ReturnValue = RandomRange(1, 5)
                    ' Only inequality with the holder is checked. The reroll can therefore return
                    ' a slot with a weight of 0 in free play, or a slot no script names.
                    If ReturnValue <> mWorking.PlayerWithBall Then boolGood = True
                Loop

            End If

            ' The result is always a slot from 1 to 5 that differs from PlayerWithBall whenever
            ' the holder is in 1 to 5.
            Return ReturnValue


        End With

    End Function

End Class
