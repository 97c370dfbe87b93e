Partial Public Class gamescreen
    Inherits ElectricUI.BasePageHandler
    Implements ElectricUI.ICustomPageBackground

    ''' <summary>
    ''' Returns the slot of the teammate who receives the next pass for the team in
    ''' mWorking.Possession. Set 0 draws by weights built from ratings and court spots. Sets 1 to 7
    ''' follow a script keyed on PlayVersion and PlayStage. Sets 8 to 10 pick by the holder's slot
    ''' and BallPosition. Sets 11 to 13 pass to the called player, and sets above 13 ask the team's
    ''' play list. When the holder is a slot from 1 to 5, the result is never the holder, and a
    ''' missing choice becomes a random teammate.
    ''' </summary>
    Function GetPassOption() As Integer
        ' Used only by set 0. It has no initializer, so it starts at 0 and sums the slot weights.
        ' Each weight is later divided by it to get a share. If the holder is outside slots 1 to
        ' 5, all five weights go into the sum.
        Dim intTotalPass As Integer
        ' Index 0 is never used; slots run from 1 to 5.
        Dim intAddPass(5) As Integer
        ' Set 0 stores each slot's truncated share of intTotalPass here, and the draw reads these
        ' shares as consecutive bands. The holder's entry is 0 because its weight is 0.
        Dim intAddPassPerc(5) As Integer
        ' Set 0 draws this value once and compares it against running sums of intAddPassPerc, not
        ' against each share on its own.
        Dim intSelect As Integer
        ' Slot counter for the loops in set 0 and in sets 11 to 13. Each For loop resets it, so no
        ' loop depends on the value another loop left behind.
        Dim x As Integer
        ' Holds the chosen slot. The scripted and positional branches write only literal slots
        ' from 1 to 5. Sets above 13 take whatever GetTarget returns. The value left after the
        ' fallback is what the caller receives.
        Dim vals As Integer
        ' It is never reassigned after CheckRightPass fills it, so every branch and the assist
        ' check at the end all read the same value.
        Dim blnGoodPass As Boolean
        ' Declared as an Integer. Set 0 uses it to hold the highest Rating_Scoring among the five
        ' slots. The False assigned before the scan converts to 0.
        Dim blnFoundGood As Integer
        ' Loop flag for the fallback redraw at the end. It turns True only when a draw differs
        ' from the holder.
        Dim blnPassFound As Boolean
        ' Starts False, so any branch that does not flag an assist leaves the MadeRightPass test
        ' unmet. Only good-pass targets in the scripted sets 2 to 7 set it; set 1 and sets 8 and
        ' up never do.
        Dim blnCouldBeAssist As Boolean = False
        ' Receives the 1 to 100 rolls for random splits. Each call follows a single path, and no
        ' path holds more than one split, so it is drawn at most once per pass.
        Dim intVariance As Integer

        ' A value of 0 means no target was chosen. Any set, version or stage without an entry
        ' leaves it at 0, and the fallback at the end turns that into a random teammate.
        vals = 0

        ' This is evaluated once, before any branch, so every set and stage below sees the same
        ' answer for this pass. The scripted stages use it to choose between a lead target and an
        ' outlet.
        blnGoodPass = CheckRightPass()

        ' intAddPass, intAddPassPerc and intTotalPass are locals, so the weights are rebuilt from
        ' scratch on each call and nothing from an earlier pass carries into this draw.
        If mPossession.OffenseSet = 0 Then

            ' Starting the maximum at 0 means only ratings above 0 can raise it.
            blnFoundGood = False
            ' The scan includes the holder's slot. When the holder has the top rating, no teammate
            ' equals it, and every teammate takes the smaller formula below.
            For x = 1 To 5
                If mInGame(mWorking.Possession, x).Rating_Scoring > blnFoundGood Then
                    ' A strict greater-than keeps the first maximum on ties, but the value is the
                    ' same. Several slots can therefore share the top rating, and each of them
                    ' qualifies for the larger formula.
                    blnFoundGood = mInGame(mWorking.Possession, x).Rating_Scoring
                End If
            Next

            ' Each slot's weight is built in three steps: the rating base, then location
            ' multipliers, then adding it to the total. Every multiplier is truncated with Int, so
            ' the order of the factors can move the result by a point.
            For x = 1 To 5
                ' Only a holder in slots 1 to 5 matches here. With any other holder value, all
                ' five slots get a rating weight and a band.
                If mWorking.PlayerWithBall = x Then
                    ' The holder's weight is 0 and stays 0 through every multiplier below, so the
                    ' holder gets an empty band in the draw.
                    intAddPass(x) = 0
                Else
                    ' The larger formula applies only to slots that tie the top rating, and only
                    ' while that top is 25 or below. For example, if the holder has 25 and the
                    ' best teammate 20, no teammate matches, so all four teammates use the
                    ' divided-by-3 formula. The same happens whenever the top scorer is above 25.
                    If mInGame(mWorking.Possession, x).Rating_Scoring = blnFoundGood And blnFoundGood <= 25 Then
                        ' Scoring 20 and passing 10 give Int(88 + 6) = 94.
                        intAddPass(x) = Int(((mInGame(mWorking.Possession, x).Rating_Scoring * 4.4) + (mInGame(mWorking.Possession, x).Rating_Passing * 0.6)))
                    Else
                        ' Scoring 20 and passing 10 give Int((48 + 6) / 3) = 18, about a fifth of
                        ' the 94 from the other formula.
                        intAddPass(x) = Int(((mInGame(mWorking.Possession, x).Rating_Scoring * 2.4) + (mInGame(mWorking.Possession, x).Rating_Passing * 0.6)) / 3)
                    End If
                End If
                ' There are two tables of spot multipliers. With DefenseSet 1, spots 12 and up
                ' cost only 5%, and a spot whose DefenseLocation entry is 0 adds 10%. Otherwise
                ' spots 12 and up cost 20%, the boosts for spots below 6 are slightly larger, and
                ' DefenseLocation is not checked.
                If mPossession.DefenseSet = 1 Then

                    ' All 16 spots are scanned. A slot listed in more than one OffenseLocation
                    ' entry gets its multipliers compounded once per entry. Spots 6 to 11 leave
                    ' the weight unchanged.
                    For y = 1 To 16
                        ' Spot y is occupied by slot x when its OffenseLocation entry equals x. A
                        ' slot that appears at no spot keeps its rating weight unchanged.
                        If mWorking.OffenseLocation(y) = x Then
                            If y >= 12 Then
                                ' A weight of 36 on spot 12 or higher becomes Int(34.2) = 34 under
                                ' this table.
                                intAddPass(x) = Int(intAddPass(x) * 0.95)
                            ElseIf y < 6 Then
                                ' ShootThrees is read from the team in possession. Any value other
                                ' than 1 takes the smaller 1.05 factor.
                                If mTeam(mWorking.Possession).ShootThrees = 1 Then
                                    ' With ShootThrees = 1 a spot below 6 doubles the weight, so
                                    ' 18 becomes 36. If that spot's DefenseLocation entry is also
                                    ' 0, Int(36 * 1.1) gives 39.
                                    intAddPass(x) = Int(intAddPass(x) * 2)
                                Else
                                    ' A weight of 20 becomes Int(21) = 21, while 18 becomes
                                    ' Int(18.9) = 18. At low weights this factor often changes
                                    ' nothing after truncation.
                                    intAddPass(x) = Int(intAddPass(x) * 1.05)
                                End If
                            End If
                            ' This check sits outside the spot-range branches, so an undefended
                            ' spot from 6 to 11 still earns the 10%. On spots 12 and up it follows
                            ' the 5% cut: 40 becomes Int(38) = 38, and then Int(41.8) = 41.
                            If mWorking.DefenseLocation(y) = 0 Then
                                intAddPass(x) = Int(intAddPass(x) * 1.1)
                            End If
                        End If
                    Next
                Else
                    ' The same scan of all 16 spots, but without the DefenseLocation test. Spots 6
                    ' to 11 again leave the weight as it is.
                    For y = 1 To 16
                        If mWorking.OffenseLocation(y) = x Then
                            If y >= 12 Then
                                ' Outside DefenseSet 1, a weight of 39 on spot 12 or higher drops
                                ' to Int(31.2) = 31.
                                intAddPass(x) = Int(intAddPass(x) * 0.8)
                            ElseIf y < 6 Then
                                If mTeam(mWorking.Possession).ShootThrees = 1 Then
                                    ' A weight of 18 gives Int(36.9) = 36, the same as the factor
                                    ' of 2 under DefenseSet 1. The extra 0.05 only shows on larger
                                    ' weights; 40 gives 82 here rather than 80.
                                    intAddPass(x) = Int(intAddPass(x) * 2.05)
                                Else
                                    ' A weight of 18 becomes Int(20.7) = 20 here, compared with
                                    ' Int(18.9) = 18 from the 1.05 factor under DefenseSet 1.
                                    intAddPass(x) = Int(intAddPass(x) * 1.15)
                                End If
                            End If
                        End If
                    Next
                End If
                ' intTotalPass starts at 0 and also adds the holder's 0, so it ends as the sum of
                ' the four teammates' weights.
                intTotalPass = intTotalPass + intAddPass(x)
            Next

            ' A zero weight gives a zero share, so the bands never pick the holder or a teammate
            ' whose weight truncated to 0. The one exception is slot 5, which also takes every
            ' roll past band 4.
            For x = 1 To 5
                ' Int truncates each share, so the five percentages add up to 100 or a little
                ' less. Weights 0, 36, 18, 20, 30 (total 104) give 0, 34, 17, 19, 28, which sum to
                ' 98.
                intAddPassPerc(x) = Int((intAddPass(x) / intTotalPass) * 100)
            Next

            ' The roll is matched against cumulative bands in slot order. Band 1 covers 1 up to
            ' p1, band 2 covers the next p2 values, and so on.
            intSelect = RandomRange(1, 100)

            ' If slot 1's share is 0, this test fails for every roll, because rolls start at 1.
            If intSelect <= intAddPassPerc(1) Then
                vals = 1
            ElseIf intSelect > intAddPassPerc(1) And intSelect <= intAddPassPerc(1) + intAddPassPerc(2) Then
                ' Each ElseIf repeats a lower bound that the previous test has already ruled out,
                ' so only the upper sum decides. With shares 0, 34, 17, 19 and 28, a roll of 34
                ' lands in band 2 and a roll of 35 in band 3, because band 2 ends at 0 + 34.
                vals = 2
            ElseIf intSelect > intAddPassPerc(1) + intAddPassPerc(2) And intSelect <= intAddPassPerc(1) + intAddPassPerc(2) + intAddPassPerc(3) Then
                vals = 3
            ElseIf intSelect > intAddPassPerc(1) + intAddPassPerc(2) + intAddPassPerc(3) And intSelect <= intAddPassPerc(1) + intAddPassPerc(2) + intAddPassPerc(3) + intAddPassPerc(4) Then
                ' Band 4 ends at the sum of the first four shares. In the example those sum to 70,
                ' so rolls 52 to 70 go to slot 4.
                vals = 4
            Else
                ' Every roll past band 4 lands here, including the leftover from truncation. In
                ' the example above slot 5 gets rolls 71 to 100, 30 values rather than its own 28.
                vals = 5
            End If

            ' The holder's band is empty, so this mainly catches the holder being slot 5 with the
            ' roll landing in the Else; that pick moves to slot 4. A holder in slot 1 would be
            ' replaced by a random slot from 2 to 5.
            If vals = mWorking.PlayerWithBall Then
                If vals = 1 Then
                    ' If RandomRange stays within 2 to 5, slot 1 cannot come back, so the result
                    ' differs from the holder.
                    vals = RandomRange(2, 5)
                Else
                    ' Stepping down one slot gives a slot from 1 to 4 that is neither 0 nor the
                    ' holder, so the fallback at the end does not run for this pick.
                    vals = vals - 1
                End If
            End If
        ElseIf mPossession.OffenseSet = 1 Then
            ' In sets 1 to 7 the target depends only on PlayVersion and PlayStage, not on who
            ' holds the ball. A stage with no entry, here anything but 1 to 3, leaves vals at 0. A
            ' scripted target equal to the holder is redirected at random by the fallback. Set 1
            ' never consults blnGoodPass, so it never flags an assist.
            If mPossession.PlayVersion = 1 Then
                ' Version 1 runs 2, 5 and then 1 over stages 1 to 3. Each stage maps straight to a
                ' slot with no roll, so the same stage always yields the same target.
                If mPossession.PlayStage = 1 Then
                    vals = 2
                ElseIf mPossession.PlayStage = 2 Then
                    vals = 5
                ElseIf mPossession.PlayStage = 3 Then
                    vals = 1
                End If
            ElseIf mPossession.PlayVersion = 2 Then
                ' Version 2 runs 3, 4 and then 1. Version 3 runs 2, 5, 4, and version 4 runs 2, 3,
                ' 4.
                If mPossession.PlayStage = 1 Then
                    vals = 3
                ElseIf mPossession.PlayStage = 2 Then
                    vals = 4
                ElseIf mPossession.PlayStage = 3 Then
                    vals = 1
                End If
            ElseIf mPossession.PlayVersion = 3 Then
                If mPossession.PlayStage = 1 Then
                    vals = 2
                ElseIf mPossession.PlayStage = 2 Then
                    vals = 5
                ElseIf mPossession.PlayStage = 3 Then
                    vals = 4
                End If
            ElseIf mPossession.PlayVersion = 4 Then
                If mPossession.PlayStage = 1 Then
                    vals = 2
                ElseIf mPossession.PlayStage = 2 Then
                    vals = 3
                ElseIf mPossession.PlayStage = 3 Then
                    vals = 4
                End If
            End If
        ElseIf mPossession.OffenseSet = 2 Then
            ' Where blnGoodPass splits a stage, only the good-pass target sets blnCouldBeAssist;
            ' the outlet target does not. Stage 1 never flags an assist.
            If mPossession.PlayVersion = 1 Then
                ' Stage 1 opens with a fixed pass to slot 5. Stages 2 to 5 each pair a good-pass
                ' target with an outlet, and the good-pass target at stage 5 comes back to slot 5.
                If mPossession.PlayStage = 1 Then
                    vals = 5
                ElseIf mPossession.PlayStage = 2 Then
                    If blnGoodPass = True Then
                        vals = 2
                        blnCouldBeAssist = True
                    Else
                        vals = 4
                    End If
                ElseIf mPossession.PlayStage = 3 Then
                    If blnGoodPass = True Then
                        vals = 3
                        blnCouldBeAssist = True
                    Else
                        vals = 2
                    End If
                ElseIf mPossession.PlayStage = 4 Then
                    If blnGoodPass = True Then
                        vals = 1
                        blnCouldBeAssist = True
                    Else
                        vals = 3
                    End If
                ElseIf mPossession.PlayStage = 5 Then
                    If blnGoodPass = True Then
                        vals = 5
                        blnCouldBeAssist = True
                    Else
                        vals = 1
                    End If
                End If
            ElseIf mPossession.PlayVersion = 2 Then
                ' Version 2 has the same layout: a fixed opener to slot 4, then split stages 2 to
                ' 5 whose good-pass targets run 3, 2, 1, 4.
                If mPossession.PlayStage = 1 Then
                    vals = 4
                ElseIf mPossession.PlayStage = 2 Then
                    If blnGoodPass = True Then
                        vals = 3
                        blnCouldBeAssist = True
                    Else
                        vals = 5
                    End If
                ElseIf mPossession.PlayStage = 3 Then
                    If blnGoodPass = True Then
                        vals = 2
                        blnCouldBeAssist = True
                    Else
                        vals = 3
                    End If
                ElseIf mPossession.PlayStage = 4 Then
                    If blnGoodPass = True Then
                        vals = 1
                        blnCouldBeAssist = True
                    Else
                        vals = 2
                    End If
                ElseIf mPossession.PlayStage = 5 Then
                    If blnGoodPass = True Then
                        vals = 4
                        blnCouldBeAssist = True
                    Else
                        vals = 1
                    End If
                End If
            ElseIf mPossession.PlayVersion = 3 Then
                ' Version 3 opens to slot 2. Stages 2, 3 and 5 split on blnGoodPass, while stage 4
                ' is fixed.
                If mPossession.PlayStage = 1 Then
                    vals = 2
                ElseIf mPossession.PlayStage = 2 Then
                    If blnGoodPass = True Then
                        vals = 1
                        blnCouldBeAssist = True
                    Else
                        vals = 5
                    End If
                ElseIf mPossession.PlayStage = 3 Then
                    If blnGoodPass = True Then
                        vals = 2
                        blnCouldBeAssist = True
                    Else
                        vals = 4
                    End If
                ElseIf mPossession.PlayStage = 4 Then
                    ' This stage ignores blnGoodPass and flags no assist.
                    vals = 2
                ElseIf mPossession.PlayStage = 5 Then
                    If blnGoodPass = True Then
                        vals = 4
                        blnCouldBeAssist = True
                    Else
                        vals = 1
                    End If
                End If
            ElseIf mPossession.PlayVersion = 4 Then
                ' Version 4 follows version 3's layout. Its good-pass targets are slots 1, 2 and 3
                ' at stages 2, 3 and 5, and stage 4 is a fixed pass to slot 2 that flags no
                ' assist.
                If mPossession.PlayStage = 1 Then
                    vals = 2
                ElseIf mPossession.PlayStage = 2 Then
                    If blnGoodPass = True Then
                        vals = 1
                        blnCouldBeAssist = True
                    Else
                        vals = 4
                    End If
                ElseIf mPossession.PlayStage = 3 Then
                    If blnGoodPass = True Then
                        vals = 2
                        blnCouldBeAssist = True
                    Else
                        vals = 3
                    End If
                ElseIf mPossession.PlayStage = 4 Then
                    vals = 2
                ElseIf mPossession.PlayStage = 5 Then
                    If blnGoodPass = True Then
                        vals = 3
                        blnCouldBeAssist = True
                    Else
                        vals = 1
                    End If
                End If
            End If
        ElseIf mPossession.OffenseSet = 3 Then
            ' In set 3, stages 1 and 2 are fixed openers and stages 3 and 4 split on blnGoodPass.
            ' Versions 1 and 2 add a fixed stage 5; versions 3 and 4 end at stage 4.
            If mPossession.PlayVersion = 1 Then
                If mPossession.PlayStage = 1 Then
                    vals = 2
                ElseIf mPossession.PlayStage = 2 Then
                    vals = 4
                ElseIf mPossession.PlayStage = 3 Then
                    ' Version 1 sends the good pass back to slot 2, the same slot that received
                    ' the stage 1 opener.
                    If blnGoodPass = True Then
                        vals = 2
                        blnCouldBeAssist = True
                    Else
                        vals = 5
                    End If
                ElseIf mPossession.PlayStage = 4 Then
                    If blnGoodPass = True Then
                        vals = 3
                        blnCouldBeAssist = True
                    Else
                        vals = 1
                    End If
                ElseIf mPossession.PlayStage = 5 Then
                    vals = 3
                End If
            ElseIf mPossession.PlayVersion = 2 Then
                If mPossession.PlayStage = 1 Then
                    vals = 3
                ElseIf mPossession.PlayStage = 2 Then
                    vals = 4
                ElseIf mPossession.PlayStage = 3 Then
                    ' Both of version 2's split stages send a good pass to slot 3, which also
                    ' received the stage 1 opener. Only the outlets differ: slot 5 at stage 3,
                    ' then slot 1 at stage 4.
                    If blnGoodPass = True Then
                        vals = 3
                        blnCouldBeAssist = True
                    Else
                        vals = 5
                    End If
                ElseIf mPossession.PlayStage = 4 Then
                    If blnGoodPass = True Then
                        vals = 3
                        blnCouldBeAssist = True
                    Else
                        vals = 1
                    End If
                ElseIf mPossession.PlayStage = 5 Then
                    vals = 2
                End If
            ElseIf mPossession.PlayVersion = 3 Then
                ' This version has no stage 5, so reaching it leaves vals at 0.
                If mPossession.PlayStage = 1 Then
                    vals = 2
                ElseIf mPossession.PlayStage = 2 Then
                    vals = 3
                ElseIf mPossession.PlayStage = 3 Then
                    If blnGoodPass = True Then
                        vals = 4
                        blnCouldBeAssist = True
                    Else
                        vals = 5
                    End If
                ElseIf mPossession.PlayStage = 4 Then
                    If blnGoodPass = True Then
                        ' A good pass at this stage goes to one of two targets, split at 50 on the
                        ' roll. Either target counts as a possible assist.
                        intVariance = RandomRange(1, 100)
                        ' Rolls 1 to 50 pick slot 2 and rolls 51 to 100 pick slot 4. The assist
                        ' flag is set after the roll whichever slot wins.
                        If intVariance <= 50 Then
                            vals = 2
                        Else
                            vals = 4
                        End If
                        blnCouldBeAssist = True
                    Else
                        vals = 1
                    End If
                End If
            ElseIf mPossession.PlayVersion = 4 Then
                ' Version 4 matches version 3's layout, with fixed openers to slots 3 and 2 and a
                ' stage 4 good pass split between slots 3 and 4.
                If mPossession.PlayStage = 1 Then
                    vals = 3
                ElseIf mPossession.PlayStage = 2 Then
                    vals = 2
                ElseIf mPossession.PlayStage = 3 Then
                    If blnGoodPass = True Then
                        vals = 4
                        blnCouldBeAssist = True
                    Else
                        vals = 5
                    End If
                ElseIf mPossession.PlayStage = 4 Then
                    If blnGoodPass = True Then
                        intVariance = RandomRange(1, 100)
                        If intVariance <= 50 Then
                            vals = 3
                        Else
                            vals = 4
                        End If
                        blnCouldBeAssist = True
                    Else
                        vals = 1
                    End If
                End If
            End If
        ElseIf mPossession.OffenseSet = 4 Then
            ' Versions 1 and 3 share one script, and versions 2 and 4 share another. Only the
            ' second script has a stage 6.
            If mPossession.PlayVersion = 1 Or mPossession.PlayVersion = 3 Then
                ' This shared script splits its good passes at stages 3 and 5, each with a 50/50
                ' roll, and keeps stages 1, 2 and 4 as fixed passes.
                If mPossession.PlayStage = 1 Then
                    vals = 2
                ElseIf mPossession.PlayStage = 2 Then
                    vals = 4
                ElseIf mPossession.PlayStage = 3 Then
                    If blnGoodPass = True Then
                        intVariance = RandomRange(1, 100)
                        If intVariance <= 50 Then
                            vals = 1
                        Else
                            vals = 3
                        End If
                        blnCouldBeAssist = True
                    Else
                        vals = 5
                    End If
                ElseIf mPossession.PlayStage = 4 Then
                    vals = 2
                ElseIf mPossession.PlayStage = 5 Then
                    If blnGoodPass = True Then
                        intVariance = RandomRange(1, 100)
                        If intVariance <= 50 Then
                            vals = 4
                        Else
                            vals = 1
                        End If
                        blnCouldBeAssist = True
                    Else
                        vals = 3
                    End If
                End If
            ElseIf mPossession.PlayVersion = 2 Or mPossession.PlayVersion = 4 Then
                ' The second script alternates. Stages 1, 3 and 5 are fixed passes to slots 5, 3
                ' and 1. Stages 2, 4 and 6 split a good pass 50/50 and otherwise go to a fixed
                ' outlet.
                If mPossession.PlayStage = 1 Then
                    vals = 5
                ElseIf mPossession.PlayStage = 2 Then
                    If blnGoodPass = True Then
                        intVariance = RandomRange(1, 100)
                        If intVariance <= 50 Then
                            vals = 2
                        Else
                            vals = 4
                        End If
                        blnCouldBeAssist = True
                    Else
                        vals = 1
                    End If
                ElseIf mPossession.PlayStage = 3 Then
                    vals = 3
                ElseIf mPossession.PlayStage = 4 Then
                    If blnGoodPass = True Then
                        intVariance = RandomRange(1, 100)
                        If intVariance <= 50 Then
                            vals = 5
                        Else
                            vals = 2
                        End If
                        blnCouldBeAssist = True
                    Else
                        vals = 4
                    End If
                ElseIf mPossession.PlayStage = 5 Then
                    vals = 1
                ElseIf mPossession.PlayStage = 6 Then
                    ' Versions 1 and 3 never reach this branch, so in those versions a stage of 6
                    ' leaves vals at 0 and the fallback picks a random teammate.
                    If blnGoodPass = True Then
                        intVariance = RandomRange(1, 100)
                        If intVariance <= 50 Then
                            vals = 3
                        Else
                            vals = 5
                        End If
                        blnCouldBeAssist = True
                    Else
                        vals = 2
                    End If
                End If
            End If
        ElseIf mPossession.OffenseSet = 5 Then
            ' In set 5, versions 1 and 2 end at stage 6 and versions 3 and 4 at stage 7. Every
            ' version opens with two fixed passes, and the second one always goes to slot 5.
            If mPossession.PlayVersion = 1 Then
                If mPossession.PlayStage = 1 Then
                    vals = 3
                ElseIf mPossession.PlayStage = 2 Then
                    vals = 5
                ElseIf mPossession.PlayStage = 3 Then
                    If blnGoodPass = True Then
                        vals = 2
                        blnCouldBeAssist = True
                    Else
                        vals = 1
                    End If
                ElseIf mPossession.PlayStage = 4 Then
                    If blnGoodPass = True Then
                        vals = 4
                        blnCouldBeAssist = True
                    Else
                        vals = 2
                    End If
                ElseIf mPossession.PlayStage = 5 Then
                    ' Stage 5 repeats the stage 2 target, slot 5, with no roll and no assist flag.
                    vals = 5
                ElseIf mPossession.PlayStage = 6 Then
                    If blnGoodPass = True Then
                        vals = 3
                        blnCouldBeAssist = True
                    Else
                        vals = 1
                    End If
                End If
            ElseIf mPossession.PlayVersion = 2 Then
                ' Version 2 shares version 1's fixed passes to slot 5 at stages 2 and 5. Its
                ' opener goes to slot 2 instead, and its good passes at stages 3 and 6 swap to
                ' slots 3 and 2.
                If mPossession.PlayStage = 1 Then
                    vals = 2
                ElseIf mPossession.PlayStage = 2 Then
                    vals = 5
                ElseIf mPossession.PlayStage = 3 Then
                    If blnGoodPass = True Then
                        vals = 3
                        blnCouldBeAssist = True
                    Else
                        vals = 1
                    End If
                ElseIf mPossession.PlayStage = 4 Then
                    If blnGoodPass = True Then
                        vals = 4
                        blnCouldBeAssist = True
                    Else
                        vals = 3
                    End If
                ElseIf mPossession.PlayStage = 5 Then
                    vals = 5
                ElseIf mPossession.PlayStage = 6 Then
                    If blnGoodPass = True Then
                        vals = 2
                        blnCouldBeAssist = True
                    Else
                        vals = 1
                    End If
                End If
            ElseIf mPossession.PlayVersion = 3 Then
                ' Version 3 rolls 50/50 only at stages 3 and 7. Stages 5 and 6 split on
                ' blnGoodPass alone, and stage 4 is a fixed pass to slot 4.
                If mPossession.PlayStage = 1 Then
                    vals = 2
                ElseIf mPossession.PlayStage = 2 Then
                    vals = 5
                ElseIf mPossession.PlayStage = 3 Then
                    If blnGoodPass = True Then
                        intVariance = RandomRange(1, 100)
                        If intVariance <= 50 Then
                            vals = 3
                        Else
                            vals = 4
                        End If
                        blnCouldBeAssist = True
                    Else
                        vals = 2
                    End If
                ElseIf mPossession.PlayStage = 4 Then
                    vals = 4
                ElseIf mPossession.PlayStage = 5 Then
                    If blnGoodPass = True Then
                        vals = 3
                        blnCouldBeAssist = True
                    Else
                        vals = 2
                    End If
                ElseIf mPossession.PlayStage = 6 Then
                    If blnGoodPass = True Then
                        vals = 4
                        blnCouldBeAssist = True
                    Else
                        vals = 5
                    End If
                ElseIf mPossession.PlayStage = 7 Then
                    ' Stage 7 exists only in versions 3 and 4 of this set. In versions 1 and 2
                    ' that stage leaves vals at 0.
                    If blnGoodPass = True Then
                        intVariance = RandomRange(1, 100)
                        If intVariance <= 50 Then
                            vals = 1
                        Else
                            vals = 4
                        End If
                        blnCouldBeAssist = True
                    Else
                        vals = 2
                    End If
                End If
            ElseIf mPossession.PlayVersion = 4 Then
                ' Version 4 has version 3's layout. Its stage 3 split is between slots 4 and 3,
                ' and its stage 7 split is between slots 1 and 3.
                If mPossession.PlayStage = 1 Then
                    vals = 2
                ElseIf mPossession.PlayStage = 2 Then
                    vals = 5
                ElseIf mPossession.PlayStage = 3 Then
                    If blnGoodPass = True Then
                        intVariance = RandomRange(1, 100)
                        If intVariance <= 50 Then
                            vals = 4
                        Else
                            vals = 3
                        End If
                        blnCouldBeAssist = True
                    Else
                        vals = 2
                    End If
                ElseIf mPossession.PlayStage = 4 Then
                    vals = 3
                ElseIf mPossession.PlayStage = 5 Then
                    If blnGoodPass = True Then
                        vals = 4
                        blnCouldBeAssist = True
                    Else
                        vals = 2
                    End If
                ElseIf mPossession.PlayStage = 6 Then
                    If blnGoodPass = True Then
                        vals = 3
                        blnCouldBeAssist = True
                    Else
                        vals = 5
                    End If
                ElseIf mPossession.PlayStage = 7 Then
                    If blnGoodPass = True Then
                        intVariance = RandomRange(1, 100)
                        If intVariance <= 50 Then
                            vals = 1
                        Else
                            vals = 3
                        End If
                        blnCouldBeAssist = True
                    Else
                        vals = 2
                    End If
                End If
            End If
        ElseIf mPossession.OffenseSet = 6 Then
            ' In set 6 every version sends stages 3 and 6 to slot 1. Versions 1 and 2 have four
            ' fixed stages before a single split at stage 5; versions 3 and 4 split at stages 4
            ' and 5.
            If mPossession.PlayVersion = 1 Then
                If mPossession.PlayStage = 1 Then
                    vals = 3
                ElseIf mPossession.PlayStage = 2 Then
                    vals = 5
                ElseIf mPossession.PlayStage = 3 Then
                    vals = 1
                ElseIf mPossession.PlayStage = 4 Then
                    vals = 2
                ElseIf mPossession.PlayStage = 5 Then
                    If blnGoodPass = True Then
                        vals = 5
                        blnCouldBeAssist = True
                    Else
                        vals = 4
                    End If
                ElseIf mPossession.PlayStage = 6 Then
                    vals = 1
                End If
            ElseIf mPossession.PlayVersion = 2 Then
                If mPossession.PlayStage = 1 Then
                    vals = 2
                ElseIf mPossession.PlayStage = 2 Then
                    vals = 4
                ElseIf mPossession.PlayStage = 3 Then
                    vals = 1
                ElseIf mPossession.PlayStage = 4 Then
                    vals = 3
                ElseIf mPossession.PlayStage = 5 Then
                    If blnGoodPass = True Then
                        vals = 4
                        blnCouldBeAssist = True
                    Else
                        vals = 5
                    End If
                ElseIf mPossession.PlayStage = 6 Then
                    vals = 1
                End If
            ElseIf mPossession.PlayVersion = 3 Then
                ' Both of version 3's split stages send a good pass to slot 4, with outlets to
                ' slot 5 and then slot 3.
                If mPossession.PlayStage = 1 Then
                    vals = 3
                ElseIf mPossession.PlayStage = 2 Then
                    vals = 2
                ElseIf mPossession.PlayStage = 3 Then
                    vals = 1
                ElseIf mPossession.PlayStage = 4 Then
                    If blnGoodPass = True Then
                        vals = 4
                        blnCouldBeAssist = True
                    Else
                        vals = 5
                    End If
                ElseIf mPossession.PlayStage = 5 Then
                    If blnGoodPass = True Then
                        vals = 4
                        blnCouldBeAssist = True
                    Else
                        vals = 3
                    End If
                ElseIf mPossession.PlayStage = 6 Then
                    vals = 1
                End If
            ElseIf mPossession.PlayVersion = 4 Then
                ' Both of version 4's split stages send a good pass to slot 5, with outlets to
                ' slot 4 and then slot 2.
                If mPossession.PlayStage = 1 Then
                    vals = 2
                ElseIf mPossession.PlayStage = 2 Then
                    vals = 3
                ElseIf mPossession.PlayStage = 3 Then
                    vals = 1
                ElseIf mPossession.PlayStage = 4 Then
                    If blnGoodPass = True Then
                        vals = 5
                        blnCouldBeAssist = True
                    Else
                        vals = 4
                    End If
                ElseIf mPossession.PlayStage = 5 Then
                    If blnGoodPass = True Then
                        vals = 5
                        blnCouldBeAssist = True
                    Else
                        vals = 2
                    End If
                ElseIf mPossession.PlayStage = 6 Then
                    vals = 1
                End If
            End If
        ElseIf mPossession.OffenseSet = 7 Then
            ' In set 7, versions 1 and 2 split at stages 2, 4 and 6, with fixed passes in between.
            ' Versions 3 and 4 keep stages 1, 2, 3 and 5 fixed and split only at stages 4 and 6.
            If mPossession.PlayVersion = 1 Then
                If mPossession.PlayStage = 1 Then
                    vals = 3
                ElseIf mPossession.PlayStage = 2 Then
                    If blnGoodPass = True Then
                        vals = 2
                        blnCouldBeAssist = True
                    Else
                        vals = 4
                    End If
                ElseIf mPossession.PlayStage = 3 Then
                    vals = 1
                ElseIf mPossession.PlayStage = 4 Then
                    If blnGoodPass = True Then
                        vals = 3
                        blnCouldBeAssist = True
                    Else
                        vals = 2
                    End If
                ElseIf mPossession.PlayStage = 5 Then
                    vals = 5
                ElseIf mPossession.PlayStage = 6 Then
                    If blnGoodPass = True Then
                        vals = 3
                        blnCouldBeAssist = True
                    Else
                        vals = 1
                    End If
                End If
            ElseIf mPossession.PlayVersion = 2 Then
                ' Version 2's fixed passes go to slots 2, 1 and 4 at stages 1, 3 and 5. Its good
                ' passes go to slots 3, 2 and 2 at stages 2, 4 and 6.
                If mPossession.PlayStage = 1 Then
                    vals = 2
                ElseIf mPossession.PlayStage = 2 Then
                    If blnGoodPass = True Then
                        vals = 3
                        blnCouldBeAssist = True
                    Else
                        vals = 5
                    End If
                ElseIf mPossession.PlayStage = 3 Then
                    vals = 1
                ElseIf mPossession.PlayStage = 4 Then
                    If blnGoodPass = True Then
                        vals = 2
                        blnCouldBeAssist = True
                    Else
                        vals = 3
                    End If
                ElseIf mPossession.PlayStage = 5 Then
                    vals = 4
                ElseIf mPossession.PlayStage = 6 Then
                    If blnGoodPass = True Then
                        vals = 2
                        blnCouldBeAssist = True
                    Else
                        vals = 1
                    End If
                End If
            ElseIf mPossession.PlayVersion = 3 Then
                If mPossession.PlayStage = 1 Then
                    vals = 3
                ElseIf mPossession.PlayStage = 2 Then
                    vals = 5
                ElseIf mPossession.PlayStage = 3 Then
                    vals = 2
                ElseIf mPossession.PlayStage = 4 Then
                    If blnGoodPass = True Then
                        vals = 3
                        blnCouldBeAssist = True
                    Else
                        vals = 1
                    End If
                ElseIf mPossession.PlayStage = 5 Then
                    vals = 4
                ElseIf mPossession.PlayStage = 6 Then
                    If blnGoodPass = True Then
                        vals = 1
                        blnCouldBeAssist = True
                    Else
                        vals = 2
                    End If
                End If
            ElseIf mPossession.PlayVersion = 4 Then
                ' Version 4 has four fixed stages, sending stages 1, 2, 3 and 5 to slots 4, 2, 5
                ' and 3.
                If mPossession.PlayStage = 1 Then
                    vals = 4
                ElseIf mPossession.PlayStage = 2 Then
                    vals = 2
                ElseIf mPossession.PlayStage = 3 Then
                    vals = 5
                ElseIf mPossession.PlayStage = 4 Then
                    If blnGoodPass = True Then
                        vals = 4
                        blnCouldBeAssist = True
                    Else
                        vals = 1
                    End If
                ElseIf mPossession.PlayStage = 5 Then
                    vals = 3
                ElseIf mPossession.PlayStage = 6 Then
                    If blnGoodPass = True Then
                        vals = 1
                        blnCouldBeAssist = True
                    Else
                        vals = 2
                    End If
                End If
            End If
        ElseIf mPossession.OffenseSet = 8 Then
            ' In sets 8 to 10 the target depends on the holder's slot and, for some holders, on
            ' BallPosition, not on PlayStage. These branches never set blnCouldBeAssist, so they
            ' never mark MadeRightPass.
            If mPossession.PlayVersion = 1 Or mPossession.PlayVersion = 2 Then
                ' If PlayerWithBall is not 1 to 5, no holder branch in sets 8 to 10 matches. vals
                ' stays 0, and the fallback replaces it with a random slot.
                If mWorking.PlayerWithBall = 1 Then
                    If blnGoodPass = True Then
                        vals = 5
                    Else
                        ' The outlet roll is drawn only when blnGoodPass is False, so a good pass
                        ' from this holder uses no random number.
                        intVariance = RandomRange(1, 100)
                        If intVariance <= 50 Then
                            vals = 2
                        Else
                            vals = 3
                        End If
                    End If
                ElseIf mWorking.PlayerWithBall = 2 Then
                    If blnGoodPass = True Then
                        intVariance = RandomRange(1, 100)
                        If intVariance <= 50 Then
                            vals = 4
                        Else
                            vals = 5
                        End If
                    Else
                        ' Only BallPosition 4 or 8 sends this outlet to slot 1; any other position
                        ' sends it to slot 3.
                        If mWorking.BallPosition = 4 Or mWorking.BallPosition = 8 Then
                            vals = 1
                        Else
                            vals = 3
                        End If
                    End If
                ElseIf mWorking.PlayerWithBall = 3 Then
                    ' A good pass from holder 3 goes to slot 4 at any BallPosition. Only holders
                    ' 2, 4 and 5 in this version pair read the position.
                    If blnGoodPass = True Then
                        vals = 4
                    Else
                        intVariance = RandomRange(1, 100)
                        If intVariance <= 50 Then
                            vals = 2
                        Else
                            vals = 1
                        End If
                    End If
                ElseIf mWorking.PlayerWithBall = 4 Then
                    ' At BallPosition 11 the good pass goes to slot 1 and the outlet splits
                    ' between slots 2 and 3. Anywhere else the good pass goes to slot 3 and the
                    ' outlet splits between slots 2 and 1.
                    If mWorking.BallPosition = 11 Then
                        If blnGoodPass = True Then
                            vals = 1
                        Else
                            intVariance = RandomRange(1, 100)
                            If intVariance <= 50 Then
                                vals = 2
                            Else
                                vals = 3
                            End If
                        End If
                    Else
                        If blnGoodPass = True Then
                            vals = 3
                        Else
                            intVariance = RandomRange(1, 100)
                            If intVariance <= 50 Then
                                vals = 2
                            Else
                                vals = 1
                            End If
                        End If
                    End If
                ElseIf mWorking.PlayerWithBall = 5 Then
                    ' For holder 5, BallPosition 10 sends the good pass to slot 3 and splits the
                    ' outlet between slots 2 and 1. Anywhere else the good pass goes to slot 1 and
                    ' the outlet splits between slots 2 and 3.
                    If mWorking.BallPosition = 10 Then
                        If blnGoodPass = True Then
                            vals = 3
                        Else
                            intVariance = RandomRange(1, 100)
                            If intVariance <= 50 Then
                                vals = 2
                            Else
                                vals = 1
                            End If
                        End If
                    Else
                        If blnGoodPass = True Then
                            vals = 1
                        Else
                            intVariance = RandomRange(1, 100)
                            If intVariance <= 50 Then
                                vals = 2
                            Else
                                vals = 3
                            End If
                        End If
                    End If

                End If
            ElseIf mPossession.PlayVersion = 3 Or mPossession.PlayVersion = 4 Then
                ' In versions 3 and 4, holders 1 to 4 all send a good pass to slot 5. Only holder
                ' 5 splits its good pass, between slots 3 and 4.
                If mWorking.PlayerWithBall = 1 Then
                    If blnGoodPass = True Then
                        vals = 5
                    Else
                        intVariance = RandomRange(1, 100)
                        If intVariance <= 50 Then
                            vals = 2
                        Else
                            vals = 4
                        End If
                    End If
                ElseIf mWorking.PlayerWithBall = 2 Then
                    If blnGoodPass = True Then
                        vals = 5
                    Else
                        intVariance = RandomRange(1, 100)
                        If intVariance <= 50 Then
                            vals = 1
                        Else
                            vals = 3
                        End If
                    End If
                ElseIf mWorking.PlayerWithBall = 3 Then
                    If blnGoodPass = True Then
                        vals = 5
                    Else
                        intVariance = RandomRange(1, 100)
                        ' This split is uneven: rolls up to 80 go to slot 2 and higher rolls go to
                        ' slot 1.
                        If intVariance <= 80 Then
                            vals = 2
                        Else
                            vals = 1
                        End If
                    End If
                ElseIf mWorking.PlayerWithBall = 4 Then
                    If blnGoodPass = True Then
                        vals = 5
                    Else
                        intVariance = RandomRange(1, 100)
                        ' Like holder 3's outlet, this split is 80/20, but the favoured slot is 1,
                        ' and slot 2 gets rolls 81 to 100.
                        If intVariance <= 80 Then
                            vals = 1
                        Else
                            vals = 2
                        End If
                    End If
                ElseIf mWorking.PlayerWithBall = 5 Then
                    ' Holder 5 is the only holder in these versions that rolls for its good pass
                    ' as well as its outlet, so either branch draws intVariance.
                    If blnGoodPass = True Then
                        intVariance = RandomRange(1, 100)
                        If intVariance <= 50 Then
                            vals = 3
                        Else
                            vals = 4
                        End If
                    Else
                        intVariance = RandomRange(1, 100)
                        If intVariance <= 50 Then
                            vals = 2
                        Else
                            vals = 1
                        End If
                    End If

                End If
            End If
        ElseIf mPossession.OffenseSet = 9 Then
            ' For holders 1 to 3 in versions 1 and 2 of set 9, the good pass goes to slot 5. The
            ' differences between those holders show up only in their outlets.
            If mPossession.PlayVersion = 1 Or mPossession.PlayVersion = 2 Then
                If mWorking.PlayerWithBall = 1 Then
                    If blnGoodPass = True Then
                        vals = 5
                    Else
                        intVariance = RandomRange(1, 100)
                        If intVariance <= 50 Then
                            vals = 2
                        Else
                            vals = 3
                        End If
                    End If
                ElseIf mWorking.PlayerWithBall = 2 Then
                    ' BallPosition is checked only on the outlet side. Position 2 splits the
                    ' outlet 50/50 between slots 1 and 4, and any other position sends it straight
                    ' to slot 1.
                    If blnGoodPass = True Then
                        vals = 5
                    Else
                        If mWorking.BallPosition = 2 Then
                            intVariance = RandomRange(1, 100)
                            If intVariance <= 50 Then
                                vals = 1
                            Else
                                vals = 4
                            End If
                        Else
                            vals = 1
                        End If
                    End If
                ElseIf mWorking.PlayerWithBall = 3 Then
                    If blnGoodPass = True Then
                        vals = 5
                    Else
                        ' Holder 3 follows the same rule, keyed on BallPosition 3 instead of 2.
                        If mWorking.BallPosition = 3 Then
                            intVariance = RandomRange(1, 100)
                            If intVariance <= 50 Then
                                vals = 1
                            Else
                                vals = 4
                            End If
                        Else
                            vals = 1
                        End If
                    End If
                ElseIf mWorking.PlayerWithBall = 4 Then
                    ' At BallPosition 4 or 8 the good pass splits between slots 5 and 3, and the
                    ' 85/15 outlet goes to slots 2 and 1. Anywhere else the good pass splits
                    ' between slots 5 and 2, and the outlet goes to slots 3 and 1.
                    If mWorking.BallPosition = 4 Or mWorking.BallPosition = 8 Then
                        If blnGoodPass = True Then
                            intVariance = RandomRange(1, 100)
                            If intVariance <= 50 Then
                                vals = 5
                            Else
                                vals = 3
                            End If
                        Else
                            intVariance = RandomRange(1, 100)
                            ' Rolls up to 85 go to slot 2 and the rest go to slot 1.
                            If intVariance <= 85 Then
                                vals = 2
                            Else
                                vals = 1
                            End If
                        End If
                    Else
                        If blnGoodPass = True Then
                            intVariance = RandomRange(1, 100)
                            If intVariance <= 50 Then
                                vals = 5
                            Else
                                vals = 2
                            End If
                        Else
                            intVariance = RandomRange(1, 100)
                            If intVariance <= 85 Then
                                vals = 3
                            Else
                                vals = 1
                            End If
                        End If
                    End If
                ElseIf mWorking.PlayerWithBall = 5 Then
                    ' For a holder in slot 5, BallPosition 14 has its own targets. Positions 12
                    ' and 13 only change how the outlet is split.
                    If mWorking.BallPosition = 14 Then
                        If blnGoodPass = True Then
                            vals = 4
                        Else
                            intVariance = RandomRange(1, 100)
                            ' One roll gives a three-way split: up to 40 goes to slot 3, up to 80
                            ' to slot 2, and higher rolls to slot 1.
                            If intVariance <= 40 Then
                                vals = 3
                            ElseIf intVariance <= 80 Then
                                vals = 2
                            Else
                                vals = 1
                            End If
                        End If
                    Else
                        If blnGoodPass = True Then
                            vals = 3
                        Else
                            ' Rolls 1 to 40, 41 to 80 and 81 to 100 cover 40, 40 and 20 of the 100
                            ' values, so slot 1 is the least likely outlet at both position 12 and
                            ' position 13.
                            If mWorking.BallPosition = 12 Then
                                intVariance = RandomRange(1, 100)
                                If intVariance <= 40 Then
                                    vals = 2
                                ElseIf intVariance <= 80 Then
                                    vals = 4
                                Else
                                    vals = 1
                                End If
                            ElseIf mWorking.BallPosition = 13 Then
                                intVariance = RandomRange(1, 100)
                                If intVariance <= 40 Then
                                    vals = 3
                                ElseIf intVariance <= 80 Then
                                    vals = 4
                                Else
                                    vals = 1
                                End If
                            Else
                                ' Any BallPosition other than 12, 13 or 14 spreads the outlet over
                                ' slots 1 to 4 at thresholds 30, 60 and 80.
                                intVariance = RandomRange(1, 100)
                                ' The four bands cover 30, 30, 20 and 20 values, so slots 1 and 2
                                ' are the likelier outlets.
                                If intVariance <= 30 Then
                                    vals = 1
                                ElseIf intVariance <= 60 Then
                                    vals = 2
                                ElseIf intVariance <= 80 Then
                                    vals = 3
                                Else
                                    vals = 4
                                End If
                            End If
                        End If
                    End If
                End If
            ElseIf mPossession.PlayVersion = 3 Or mPossession.PlayVersion = 4 Then
                ' In versions 3 and 4, holders 2 and 3 send the outlet straight to slot 1 and roll
                ' only for the good pass, with an 80/20 split.
                If mWorking.PlayerWithBall = 1 Then
                    If blnGoodPass = True Then
                        vals = 5
                    Else
                        intVariance = RandomRange(1, 100)
                        If intVariance <= 50 Then
                            vals = 2
                        Else
                            vals = 3
                        End If
                    End If
                ElseIf mWorking.PlayerWithBall = 2 Then
                    ' Rolls up to 80 send the good pass to slot 3, and rolls 81 to 100 send it to
                    ' slot 5.
                    If blnGoodPass = True Then
                        intVariance = RandomRange(1, 100)
                        If intVariance <= 80 Then
                            vals = 3
                        Else
                            vals = 5
                        End If
                    Else
                        vals = 1
                    End If
                ElseIf mWorking.PlayerWithBall = 3 Then
                    If blnGoodPass = True Then
                        intVariance = RandomRange(1, 100)
                        If intVariance <= 80 Then
                            vals = 2
                        Else
                            vals = 4
                        End If
                    Else
                        vals = 1
                    End If
                ElseIf mWorking.PlayerWithBall = 4 Then
                    ' Holder 4 sends a good pass to slot 2 with no roll. The outlet splits 50/50
                    ' between slots 3 and 1.
                    If blnGoodPass = True Then
                        vals = 2
                    Else
                        intVariance = RandomRange(1, 100)
                        If intVariance <= 50 Then
                            vals = 3
                        Else
                            vals = 1
                        End If
                    End If
                ElseIf mWorking.PlayerWithBall = 5 Then
                    ' At BallPosition 14, holder 5 uses the same targets as in versions 1 and 2.
                    ' Elsewhere the outlet is a plain 50/50 split between slots 2 and 1, not the
                    ' position-based tables used there.
                    If mWorking.BallPosition = 14 Then
                        If blnGoodPass = True Then
                            vals = 4
                        Else
                            intVariance = RandomRange(1, 100)
                            If intVariance <= 40 Then
                                vals = 3
                            ElseIf intVariance <= 80 Then
                                vals = 2
                            Else
                                vals = 1
                            End If
                        End If
                    Else
                        If blnGoodPass = True Then
                            vals = 3
                        Else
                            intVariance = RandomRange(1, 100)
                            If intVariance <= 50 Then
                                vals = 2
                            Else
                                vals = 1
                            End If
                        End If
                    End If
                End If
            End If
        ElseIf mPossession.OffenseSet = 10 Then
            ' In set 10 versions 1 and 2, each holder except holder 2 has at most one roll, on the
            ' outlet. Holder 2's targets depend only on BallPosition and blnGoodPass, with no
            ' roll.
            If mPossession.PlayVersion = 1 Or mPossession.PlayVersion = 2 Then
                If mWorking.PlayerWithBall = 1 Then
                    If blnGoodPass = True Then
                        vals = 5
                    Else
                        intVariance = RandomRange(1, 100)
                        If intVariance <= 50 Then
                            vals = 2
                        Else
                            vals = 3
                        End If
                    End If
                ElseIf mWorking.PlayerWithBall = 2 Then
                    ' BallPosition 4 or 8 changes both targets: the good pass goes to slot 4
                    ' instead of 5, and the outlet goes to slot 1 instead of 3.
                    If mWorking.BallPosition = 4 Or mWorking.BallPosition = 8 Then
                        If blnGoodPass = True Then
                            vals = 4
                        Else
                            vals = 1
                        End If
                    Else
                        If blnGoodPass = True Then
                            vals = 5
                        Else
                            vals = 3
                        End If
                    End If
                ElseIf mWorking.PlayerWithBall = 3 Then
                    If blnGoodPass = True Then
                        vals = 4
                    Else
                        intVariance = RandomRange(1, 100)
                        If intVariance <= 50 Then
                            vals = 1
                        Else
                            vals = 2
                        End If
                    End If
                ElseIf mWorking.PlayerWithBall = 4 Then
                    If blnGoodPass = True Then
                        vals = 5
                    Else
                        intVariance = RandomRange(1, 100)
                        If intVariance <= 50 Then
                            vals = 2
                        Else
                            vals = 1
                        End If
                    End If
                ElseIf mWorking.PlayerWithBall = 5 Then
                    ' Holder 5 sends a good pass to slot 4 here with no BallPosition check, unlike
                    ' the holder 5 branches in sets 8 and 9.
                    If blnGoodPass = True Then
                        vals = 4
                    Else
                        intVariance = RandomRange(1, 100)
                        If intVariance <= 50 Then
                            vals = 2
                        Else
                            vals = 3
                        End If
                    End If
                End If
            ElseIf mPossession.PlayVersion = 3 Or mPossession.PlayVersion = 4 Then
                If mWorking.PlayerWithBall = 1 Then
                    ' For a holder in slot 1, BallPosition 1, 4 and 5 each have their own targets.
                    ' Any other position ignores blnGoodPass and spreads the pass over slots 2 to
                    ' 5 at thresholds 30, 60 and 80.
                    If mWorking.BallPosition = 1 Then
                        If blnGoodPass = True Then
                            vals = 5
                        Else
                            intVariance = RandomRange(1, 100)
                            If intVariance <= 50 Then
                                vals = 2
                            Else
                                vals = 3
                            End If
                        End If
                    ElseIf mWorking.BallPosition = 4 Then
                        If blnGoodPass = True Then
                            vals = 5
                        Else
                            vals = 2
                        End If
                    ElseIf mWorking.BallPosition = 5 Then
                        If blnGoodPass = True Then
                            vals = 4
                        Else
                            vals = 3
                        End If
                    Else
                        ' This roll runs whatever blnGoodPass is. Slots 2 and 3 get 30 values
                        ' each, and slots 4 and 5 get 20 each.
                        intVariance = RandomRange(1, 100)
                        If intVariance <= 30 Then
                            vals = 2
                        ElseIf intVariance <= 60 Then
                            vals = 3
                        ElseIf intVariance <= 80 Then
                            vals = 4
                        Else
                            vals = 5
                        End If
                    End If
                ElseIf mWorking.PlayerWithBall = 2 Then
                    ' Holders 2 and 3 never roll in these versions. A good pass goes to slot 5 or
                    ' slot 4, and the outlet goes to slot 1.
                    If blnGoodPass = True Then
                        vals = 5
                    Else
                        vals = 1
                    End If
                ElseIf mWorking.PlayerWithBall = 3 Then
                    If blnGoodPass = True Then
                        vals = 4
                    Else
                        vals = 1
                    End If
                ElseIf mWorking.PlayerWithBall = 4 Then
                    If blnGoodPass = True Then
                        vals = 5
                    Else
                        intVariance = RandomRange(1, 100)
                        If intVariance <= 50 Then
                            vals = 3
                        Else
                            vals = 1
                        End If
                    End If
                ElseIf mWorking.PlayerWithBall = 5 Then
                    ' At BallPosition 14 this uses the same targets as set 9's holder 5. Elsewhere
                    ' the good pass goes to slot 4 rather than slot 3.
                    If mWorking.BallPosition = 14 Then
                        If blnGoodPass = True Then
                            vals = 4
                        Else
                            intVariance = RandomRange(1, 100)
                            If intVariance <= 40 Then
                                vals = 3
                            ElseIf intVariance <= 80 Then
                                vals = 2
                            Else
                                vals = 1
                            End If
                        End If
                    Else
                        If blnGoodPass = True Then
                            vals = 4
                        Else
                            intVariance = RandomRange(1, 100)
                            If intVariance <= 50 Then
                                vals = 2
                            Else
                                vals = 1
                            End If
                        End If
                    End If
                End If
            End If
        ElseIf mPossession.OffenseSet = 11 Then
            ' Sets 11 to 13 pass to the on-court slot whose PlayerID equals PlayerCalled(2), and
            ' blnGoodPass is not consulted. If several slots matched, the last one would win. If
            ' none matches, vals stays 0 and the fallback picks at random.
            For x = 1 To 5
                ' PlayerID is compared with PlayerCalled(2), not with a slot number, so the result
                ' follows that player to whichever slot they hold at the moment.
                If mInGame(mWorking.Possession, x).PlayerID = mTeam(mWorking.Possession).PlayerCalled(2) Then
                    vals = x
                End If
            Next
        ElseIf mPossession.OffenseSet = 12 Then
            For x = 1 To 5
                ' This loop, and the one for set 13, work the same way as set 11.
                If mInGame(mWorking.Possession, x).PlayerID = mTeam(mWorking.Possession).PlayerCalled(2) Then
                    vals = x
                End If
            Next
        ElseIf mPossession.OffenseSet = 13 Then
            For x = 1 To 5
                If mInGame(mWorking.Possession, x).PlayerID = mTeam(mWorking.Possession).PlayerCalled(2) Then
                    vals = x
                End If
            Next
        ElseIf mPossession.OffenseSet > 13 Then
            ' Set 14 reads PlayIDs(1), set 15 reads PlayIDs(2), and so on, with the current stage
            ' passed through. A result of 0 or the holder is caught by the fallback below.
            vals = PlayList(mTeam(mWorking.Possession).PlayIDs(mPossession.OffenseSet - 13)).GetTarget(mPossession.PlayStage)
        End If

        ' Both a good pass and an assist-flagged target are needed, and only sets 1 to 7 ever set
        ' blnCouldBeAssist; set 0 never does. This only sets MadeRightPass to True and nothing in
        ' this function clears it. It runs before the fallback below, so a flagged target that
        ' turns out to be the holder still marks the pass even though a random teammate then
        ' receives it.
        If blnGoodPass = True And blnCouldBeAssist = True And mPossession.OffenseSet <= 7 Then
            ' For example, in set 2 version 1 stage 2 with a good pass, vals is 2 and the flag is
            ' set. With the outlet, vals is 4, and MadeRightPass keeps whatever value it already
            ' had.
            mPossession.MadeRightPass = True
        End If

        ' This catches both a missing target (0) and a pass to oneself. The loop redraws until the
        ' slot differs from the holder. If RandomRange covers 1 to 5, four of the five slots
        ' qualify on every draw. A holder outside 1 to 5 ends the loop on the first draw.
        If vals = mWorking.PlayerWithBall Or vals = 0 Then
            blnPassFound = False
            ' The flag is cleared just before the loop, so at least one draw always happens.
            Do While blnPassFound = False
                ' Each draw is independent. With a holder in slots 1 to 5 and RandomRange covering
                ' 1 to 5, a draw matches the holder one time in five, and the loop repeats until
                ' one does not.
                vals = RandomRange(1, 5)
                ' Only the holder is checked. The redrawn slot is not tested against
                ' OffenseLocation, ratings or the scripted stage.
                If vals <> mWorking.PlayerWithBall Then
                    blnPassFound = True
                End If
            Loop
        End If

        ' The returned slot is never 0 and never the holder, because either the branch result
        ' passed that test or the fallback redrew it.
        Return vals
    End Function

End Class
