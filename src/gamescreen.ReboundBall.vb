' Settles a missed shot's rebound and hands control to whatever the game runs next. Strong
' rebounders on both teams are first moved to deeper court slots. Every player then gets a weight
' from his slot, the shot location in mWorking.BallPosition and his rebound rating, and the
' weights are adjusted for guards and for each coach's crash settings. A weighted draw picks the
' team and then the player, and BallPosition is overwritten with that player's slot. From there
' the code either rules a team rebound and dead ball, or credits the rebound, resets the shot
' clock, sets mPossession flags and runs the MoveLoop animation unless FastForward is set.
Partial Public Class gamescreen
    Inherits ElectricUI.BasePageHandler
    Implements ElectricUI.ICustomPageBackground

    ''' <summary>
    ''' Expects BallPosition to hold where the shot was taken and Possession to hold the shooting
    ''' team. By the end, BallPosition, PlayerWithBall, the possession flags and the shot clock have
    ''' all been rewritten.
    ''' </summary>
    Private Sub ReboundBall()
        Dim i As Integer
        Dim r As Integer
        Dim x As Integer
        Dim y As Integer
        ' Only indexes 1 to 5 are used. Total always holds the home team's five weights and
        ' Reduction the away team's, whichever team shot; the Possession branches below decide
        ' which array gets offensive or defensive ratings.
        Dim Total(5) As Integer
        Dim Reduction(5) As Integer
        Dim TotalHome As Integer = 0
        Dim TotalAway As Integer = 0
        Dim TotalReb As Integer
        Dim Rate As Integer
        Dim RebTeam As String = "" 'home or away team
        ' Holds "Offensive" or "Defensive" for whichever team wins the rebound, home or away, not
        ' only for the home team.
        Dim HomeReb As String = "" 'offensive or defensive
        Dim r1 As Integer
        Dim bDeadball As Boolean
        Dim sResult As String = ""

        For i = 1 To 5
            Total(i) = 0
            Reduction(i) = 0
        Next

        TotalReb = 0
        Rate = 0
        ' Cleared at entry, before any branch, so every outcome below leaves no basket and no
        ' pending assister.
        mWorking.BasketScored = False
        mWorking.PotentialAssistBy = 0

        'if defense players have rating_dreb higher than make them jump for mvmnt
        For i = 1 To 5
            ' Defenders rated 40 or more in DReb step toward the basket before the weights are
            ' computed; the new slot then decides which weight tier they fall into below.
            If mInGame(mWorking.Defenders, i).Rating_DReb >= 40 Then 'show on screen movement to get rebound
                ' Because x keeps rising after a move, a player can be moved again in the same
                ' pass when his new slot is still 11 or less; for example slot 2 to 6, then at x=6
                ' to 10, then at x=10 to 15, as long as each target is empty.
                For x = 1 To 11
                    If mWorking.DefenseLocation(x) = i Then
                        ' Each step only happens into an empty (0) target slot; if the target is
                        ' taken, the player stays where he is.
                        If x = 1 And mWorking.DefenseLocation(14) = 0 Then 'in front of basket
                            mWorking.DefenseLocation(x) = 0
                            mWorking.DefenseLocation(14) = i
                        ElseIf x = 2 And mWorking.DefenseLocation(6) = 0 Then
                            mWorking.DefenseLocation(x) = 0
                            mWorking.DefenseLocation(6) = i
                        ElseIf x = 3 And mWorking.DefenseLocation(7) = 0 Then
                            mWorking.DefenseLocation(x) = 0
                            mWorking.DefenseLocation(7) = i
                        ElseIf x = 4 And mWorking.DefenseLocation(8) = 0 Then
                            mWorking.DefenseLocation(x) = 0
                            mWorking.DefenseLocation(8) = i
                        ElseIf x = 5 And mWorking.DefenseLocation(9) = 0 Then
                            mWorking.DefenseLocation(x) = 0
                            mWorking.DefenseLocation(9) = i
                        ElseIf x = 6 And mWorking.DefenseLocation(10) = 0 Then
                            mWorking.DefenseLocation(x) = 0
                            mWorking.DefenseLocation(10) = i
                        ElseIf x = 7 And mWorking.DefenseLocation(11) = 0 Then
                            mWorking.DefenseLocation(x) = 0
                            mWorking.DefenseLocation(11) = i
                        ElseIf x = 8 And mWorking.DefenseLocation(12) = 0 Then
                            mWorking.DefenseLocation(x) = 0
                            mWorking.DefenseLocation(12) = i
                        ElseIf x = 9 And mWorking.DefenseLocation(13) = 0 Then
                            mWorking.DefenseLocation(x) = 0
                            mWorking.DefenseLocation(13) = i
                        ElseIf x = 10 And mWorking.DefenseLocation(15) = 0 Then
                            mWorking.DefenseLocation(x) = 0
                            mWorking.DefenseLocation(15) = i
                        ElseIf x = 11 And mWorking.DefenseLocation(15) = 0 Then
                            mWorking.DefenseLocation(x) = 0
                            mWorking.DefenseLocation(15) = i
                        End If
                    End If
                Next
            End If
            ' Offensive players need an OReb of 50 or more to crash, a higher bar than the
            ' defenders' 40, with the same slot mapping applied to OffenseLocation.
            If mInGame(mWorking.Possession, i).Rating_OReb >= 50 Then 'show on screen movement to get rebound
                For x = 1 To 11
                    If mWorking.OffenseLocation(x) = i Then
                        If x = 1 And mWorking.OffenseLocation(14) = 0 Then 'in front of basket
                            mWorking.OffenseLocation(x) = 0
                            mWorking.OffenseLocation(14) = i
                        ElseIf x = 2 And mWorking.OffenseLocation(6) = 0 Then
                            mWorking.OffenseLocation(x) = 0
                            mWorking.OffenseLocation(6) = i
                        ElseIf x = 3 And mWorking.OffenseLocation(7) = 0 Then
                            mWorking.OffenseLocation(x) = 0
                            mWorking.OffenseLocation(7) = i
                        ElseIf x = 4 And mWorking.OffenseLocation(8) = 0 Then
                            mWorking.OffenseLocation(x) = 0
                            mWorking.OffenseLocation(8) = i
                        ElseIf x = 5 And mWorking.OffenseLocation(9) = 0 Then
                            mWorking.OffenseLocation(x) = 0
                            mWorking.OffenseLocation(9) = i
                        ElseIf x = 6 And mWorking.OffenseLocation(10) = 0 Then
                            mWorking.OffenseLocation(x) = 0
                            mWorking.OffenseLocation(10) = i
                        ElseIf x = 7 And mWorking.OffenseLocation(11) = 0 Then
                            mWorking.OffenseLocation(x) = 0
                            mWorking.OffenseLocation(11) = i
                        ElseIf x = 8 And mWorking.OffenseLocation(12) = 0 Then
                            mWorking.OffenseLocation(x) = 0
                            mWorking.OffenseLocation(12) = i
                        ElseIf x = 9 And mWorking.OffenseLocation(13) = 0 Then
                            mWorking.OffenseLocation(x) = 0
                            mWorking.OffenseLocation(13) = i
                        ElseIf x = 10 And mWorking.OffenseLocation(15) = 0 Then
                            mWorking.OffenseLocation(x) = 0
                            mWorking.OffenseLocation(15) = i
                        ElseIf x = 11 And mWorking.OffenseLocation(15) = 0 Then
                            mWorking.OffenseLocation(x) = 0
                            mWorking.OffenseLocation(15) = i
                        End If
                    End If
                Next
            End If
        Next
        'end movement

        'determine who gets the rebound
        For i = 1 To 5

            'player position on the court
            '1 = high post, right        9 = left low post                      17 = rebound
            '2 = high post, left         10 = panel, right low post             18 = bounds
            '3 = high post, center       11 = panel, left low post
            '4 = right baseline          12 = panel
            '5 = right wing              13 = top of key
            '6 = left baseline           14 = free throw line
            '7 = left wing               15 = just in front of basket
            '8 = right low post          16 = at basket
            '17 = rebound area
            '18 = out of bounds area

            If mWorking.Possession = 0 Then 'home has the ball
                ' Shot bands are tested in order: 12, 13, 15 and 16 count as deep; 14 drops to the
                ' next test, so the second band covers 10, 11 and 14; then 6 to 9; then 5 and
                ' below.
                If mWorking.BallPosition >= 12 And mWorking.BallPosition <> 14 Then 'shot taken from behind the arc, 14 = ft so no reb
                    ' Finds the offensive player in slot i by scanning slots 1 to 16. A player in
                    ' none of them keeps the 0 set at the start.
                    For x = 1 To 16
                        If mWorking.OffenseLocation(x) = i Then
                            ' Worked example for OReb 69: slot 16 on a shot from 16 gives 69;
                            ' slots 12, 13 or 15 give Int(69/2.3)=30.
                            If x = 16 And mWorking.BallPosition = 16 Then 'only home players can offensive rebound this position so give rebounder bonus based on reb rating (no input from defense)
                                Total(i) = Int(mInGame(mWorking.Possession, i).Rating_OReb * 1)
                            ElseIf x = 12 Or x = 13 Or x > 14 Then 'home rebounder
                                Total(i) = Int(mInGame(mWorking.Possession, i).Rating_OReb / 2.3) 'home: just behind defender  
                            Else 'everyone else
                                Total(i) = 0
                            End If
                            ' Slots 1 and 2 lose a quarter after the slot tier is applied: 30
                            ' becomes Int(22.5)=22.
                            If i <= 2 Then 'guards dont reb as much
                                Total(i) = Int(Total(i) * 0.75)
                            End If
                            ' Pushing x to 16 ends the For loop at its next step, so only the
                            ' first matching slot counts.
                            x = 16
                        End If
                    Next
                    For x = 1 To 16
                        ' A defender can be listed in either location array; the first slot where
                        ' he appears in either one sets his tier.
                        If mWorking.DefenseLocation(x) = i Or mWorking.DefenseLocation2(x) = i Then
                            If x >= 10 Then 'defensive rebounder  
                                ' Defenders in slots 10 to 16 use their full DReb with no divisor,
                                ' so on deep shots they usually outweigh offensive players, who
                                ' get at most OReb/2.3 unless the ball is at 16.
                                Reduction(i) = Int(mInGame(mWorking.Defenders, i).Rating_DReb)
                            Else 'everyone else
                                Reduction(i) = 0
                            End If
                            If i <= 2 Then 'guards dont reb as much
                                Reduction(i) = Int(Reduction(i) * 0.75)
                            End If
                            x = 16
                        End If
                    Next
                ElseIf mWorking.BallPosition >= 10 Then 'shot taken from panel or low post
                    For x = 1 To 16
                        If mWorking.OffenseLocation(x) = i Then
                            If x >= 12 And x <> 14 Then
                                Total(i) = Int(mInGame(mWorking.Possession, i).Rating_OReb / 2)  'home: just behind defender
                            Else
                                Total(i) = 0
                            End If
                            x = 16
                        End If
                    Next
                    For x = 1 To 16
                        If mWorking.DefenseLocation(x) = i Or mWorking.DefenseLocation2(x) = i Then
                            If x >= 6 Then 'defensive rebounder
                                Reduction(i) = Int(mInGame(mWorking.Defenders, i).Rating_DReb)
                            Else 'everyone else
                                Reduction(i) = 0
                            End If
                            x = 16
                        End If
                    Next
                ElseIf mWorking.BallPosition > 5 Then 'shot taken in msg or lm           
                    For x = 1 To 16
                        If mWorking.OffenseLocation(x) = i Then
                            If x > 5 Then 'home rebounder
                                Total(i) = Int(mInGame(mWorking.Possession, i).Rating_OReb / 2)  'home: just behind defender
                            Else 'everyone else
                                Total(i) = 0
                            End If
                            x = 16
                        End If
                    Next
                    For x = 1 To 16
                        If mWorking.DefenseLocation(x) = i Or mWorking.DefenseLocation2(x) = i Then
                            If x > 5 Then 'defensive rebounder
                                Reduction(i) = Int(mInGame(mWorking.Defenders, i).Rating_DReb)
                            Else 'everyone else
                                Reduction(i) = 0
                            End If
                            x = 16
                        End If
                    Next
                Else
                    ' Shots from slot 5 or below, including 0.
                    For x = 1 To 16
                        If mWorking.OffenseLocation(x) = i Then
                            ' And binds tighter than Or in VB, so this reads (6 to 11) or 14, each
                            ' at OReb/2. Slots 12 and 13 get the larger OReb/1.2, for example 60
                            ' becomes 50.
                            If x > 5 And x < 12 Or x = 14 Then 'home rebounder
                                Total(i) = Int(mInGame(mWorking.Possession, i).Rating_OReb / 2)  'home: just behind defender
                            ElseIf x = 12 Or x = 13 Then
                                Total(i) = Int(mInGame(mWorking.Possession, i).Rating_OReb / 1.2)
                            Else 'everyone else
                                Total(i) = 0
                            End If
                            x = 16
                        End If
                    Next
                    For x = 1 To 16
                        If mWorking.DefenseLocation(x) = i Or mWorking.DefenseLocation2(x) = i Then
                            ' Defenders get three tiers here: slots 6 to 11 and 14 at full DReb;
                            ' slots 1 to 5 at DReb/1.25 (60 becomes 48); slots 12, 13, 15 and 16
                            ' at DReb/1.1 (60 becomes 54).
                            If x > 5 And x <> 12 And x <> 13 And x <> 15 And x <> 16 Then 'defensive rebounder
                                Reduction(i) = Int(mInGame(mWorking.Defenders, i).Rating_DReb)
                            ElseIf x <= 5 Then 'guard crashing
                                Reduction(i) = Int(mInGame(mWorking.Defenders, i).Rating_DReb / 1.25)
                            Else 'everyone else 
                                Reduction(i) = Int(mInGame(mWorking.Defenders, i).Rating_DReb / 1.1)
                            End If
                            x = 16
                        End If
                    Next
                End If

            ElseIf mWorking.Possession = 1 Then 'away has the ball
                ' Same bands and formulas as the home-ball branch with the arrays swapped: the
                ' away offense fills Reduction and the home defense fills Total, so each array
                ' stays tied to one team.
                If mWorking.BallPosition >= 12 And mWorking.BallPosition <> 14 Then 'shot taken from behind the arc
                    For x = 1 To 16
                        If mWorking.OffenseLocation(x) = i Then
                            If x = 16 And mWorking.BallPosition = 16 Then 'only away players can offensive rebound this position so give rebounder bonus based on reb rating (no input from defense)
                                Reduction(i) = Int(mInGame(mWorking.Possession, i).Rating_OReb * 1)
                            ElseIf x = 12 Or x = 13 Or x > 14 Then 'away rebounder 
                                Reduction(i) = Int(mInGame(mWorking.Possession, i).Rating_OReb / 2.3)
                            Else
                                Reduction(i) = 0
                            End If
                            If i <= 2 Then 'guards dont reb as much
                                Reduction(i) = Int(Reduction(i) * 0.75)
                            End If
                            x = 16
                        End If
                    Next
                    ' Home defenders go into Total here, with the same slot tiers and guard cut
                    ' that away defenders get above.
                    For x = 1 To 16
                        If mWorking.DefenseLocation(x) = i Or mWorking.DefenseLocation2(x) = i Then
                            If x >= 10 Then 'defensive rebounder 
                                Total(i) = Int(mInGame(mWorking.Defenders, i).Rating_DReb)
                            Else 'everyone else
                                Total(i) = 0
                            End If
                            If i <= 2 Then 'guards dont reb as much
                                Total(i) = Int(Total(i) * 0.75)
                            End If
                            x = 16
                        End If
                    Next
                ElseIf mWorking.BallPosition >= 10 Then 'shot taken from panel or low post 
                    For x = 1 To 16
                        If mWorking.OffenseLocation(x) = i Then
                            If x >= 12 And x <> 14 Then
                                Reduction(i) = Int(mInGame(mWorking.Possession, i).Rating_OReb / 2)
                            Else
                                Reduction(i) = 0
                            End If
                            x = 16
                        End If
                    Next
                    For x = 1 To 16
                        If mWorking.DefenseLocation(x) = i Or mWorking.DefenseLocation2(x) = i Then
                            If x >= 6 Then 'defensive rebounder
                                Total(i) = Int(mInGame(mWorking.Defenders, i).Rating_DReb)
                            Else 'everyone else
                                Total(i) = 0
                            End If
                            x = 16
                        End If
                    Next
                ElseIf mWorking.BallPosition > 5 Then 'shot taken in msg or lm
                    For x = 1 To 16
                        If mWorking.OffenseLocation(x) = i Then
                            If x > 5 Then 'away rebounder 
                                Reduction(i) = Int(mInGame(mWorking.Possession, i).Rating_OReb / 2)
                            Else 'everyone else
                                Reduction(i) = 0
                            End If
                            x = 16
                        End If
                    Next
                    For x = 1 To 16
                        If mWorking.DefenseLocation(x) = i Or mWorking.DefenseLocation2(x) = i Then
                            If x > 5 Then 'defensive rebounder
                                Total(i) = Int(mInGame(mWorking.Defenders, i).Rating_DReb)
                            Else 'everyone else
                                Total(i) = 0
                            End If
                            x = 16
                        End If
                    Next
                Else
                    For x = 1 To 16
                        If mWorking.OffenseLocation(x) = i Then
                            If x > 5 And x < 12 Or x = 14 Then 'away rebounder
                                Reduction(i) = Int(mInGame(mWorking.Possession, i).Rating_OReb / 2)
                            ElseIf x = 12 Or x = 13 Then
                                Reduction(i) = Int(mInGame(mWorking.Possession, i).Rating_OReb / 1.2)
                            Else 'everyone else
                                Reduction(i) = 0
                            End If
                            x = 16
                        End If
                    Next
                    For x = 1 To 16
                        If mWorking.DefenseLocation(x) = i Or mWorking.DefenseLocation2(x) = i Then
                            If x > 5 And x <> 12 And x <> 13 And x <> 15 And x <> 16 Then 'defensive rebounder
                                Total(i) = Int(mInGame(mWorking.Defenders, i).Rating_DReb)
                            ElseIf x <= 5 Then 'guard crashing
                                Total(i) = Int(mInGame(mWorking.Defenders, i).Rating_DReb / 1.25)
                            Else 'everyone else
                                Total(i) = Int(mInGame(mWorking.Defenders, i).Rating_DReb / 1.1)
                            End If
                            x = 16
                        End If
                    Next
                End If
            End If
        Next

        'reduce home guards' share of the rebounds
        r = Int(Total(1) + Total(2)) * 0.2
        ' Moves 20% of the combined slot 1 and 2 weight to slots 4 and 5. Example: 20 and 30 give
        ' r=10, so slot 1 becomes 14, slot 2 becomes 26, slot 4 gains 4 and slot 5 gains 6. The
        ' amounts taken out equal the amounts put in, so the team total changes only by the +1
        ' below.
        Total(1) = Total(1) - Int(r * 0.6)
        Total(2) = Total(2) - Int(r * 0.4)
        ' The +1 means a team whose players all scored 0 still sums to 1. That keeps the draws
        ' below from having an empty range, and in that case slot 3 gets the ball.
        Total(3) = Total(3) + 1
        Total(4) = Total(4) + Int(r * 0.4)
        Total(5) = Total(5) + Int(r * 0.6)

        'reduce away guards' share of the rebounds
        r = Int((Reduction(1) + Reduction(2))) * 0.2
        ' Same guard shift for the away team's Reduction weights.
        Reduction(1) = Reduction(1) - Int(r * 0.6)
        Reduction(2) = Reduction(2) - Int(r * 0.4)
        Reduction(3) = Reduction(3) + 1
        Reduction(4) = Reduction(4) + Int(r * 0.4)
        Reduction(5) = Reduction(5) + Int(r * 0.6)

        'determine number of chances for each team to get the ball
        If mWorking.Possession = 0 Then 'home has the ball
            ' mCoach(0) is home and mCoach(1) is away. Only the side with the larger crash setting
            ' is scaled, by 5% per point of difference. Example: a gap of 2 turns a weight of 30
            ' into 30+Int(0.1*30)=33. Equal settings leave both sides alone.
            If mCoach(1).CrashDefReb > mCoach(0).CrashOffReb Then 'easiest way to calc, x5 b/c # of reb per game in ddsc 1 is 5 per, 10 per = 1 per
                For i = 1 To 5
                    Reduction(i) = Reduction(i) + Int((mCoach(1).CrashDefReb - mCoach(0).CrashOffReb) * 5 / 100 * Reduction(i))
                Next
            ElseIf mCoach(0).CrashOffReb > mCoach(1).CrashDefReb Then 'easiest way to calc for home rating higher than away
                For i = 1 To 5
                    Total(i) = Total(i) + Int((mCoach(0).CrashOffReb - mCoach(1).CrashDefReb) * 5 / 100 * Total(i))
                Next
            End If
        Else 'away has the ball
            ' Any Possession other than 0 is treated as the away team having the ball.
            If mCoach(0).CrashDefReb > mCoach(1).CrashOffReb Then 'easiest way to calc for home rating higher than away
                For i = 1 To 5
                    Total(i) = Total(i) + Int((mCoach(0).CrashDefReb - mCoach(1).CrashOffReb) * 5 / 100 * Total(i))
                Next
            ElseIf mCoach(1).CrashOffReb > mCoach(0).CrashDefReb Then
                For i = 1 To 5
                    Reduction(i) = Reduction(i) + Int((mCoach(1).CrashOffReb - mCoach(0).CrashDefReb) * 5 / 100 * Reduction(i))
                Next
            End If
        End If

        'total up home team chances
        For i = 1 To 5
            TotalHome = TotalHome + Total(i)
            TotalAway = TotalAway + Reduction(i)
        Next

        ' Home weights come first in the range 1..TotalReb. For example, TotalHome 51 and
        ' TotalAway 49 give a roll of 1 to 100, where 1 to 51 goes to home.
        TotalReb = TotalHome + TotalAway

        'roll
        Rate = RandomRange(1, TotalReb)

        'determine who gets this chance based on teams coaching
        If Rate <= TotalHome Then
            ' The rebound is offensive only when the winning team is also the team recorded in
            ' Possession.
            RebTeam = "Home"
            If mWorking.Possession = 0 Then
                HomeReb = "Offensive"
            Else
                HomeReb = "Defensive"
            End If
        ElseIf Rate > TotalHome Then 'away gets chance
            RebTeam = "Away"
            If mWorking.Possession = 1 Then
                HomeReb = "Offensive"
            Else
                HomeReb = "Defensive"
            End If
        End If

        'pick the player that gets the rebound
        If RebTeam = "Home" Then
            ' Cumulative pick over the five weights. With 14, 26, 1, 4, 6 (sum 51), a roll of 20
            ' passes slot 1 (14) and lands in slot 2 (up to 40); rolls of 47 to 51 fall through to
            ' slot 5.
            r1 = RandomRange(1, TotalHome)
            If r1 <= Total(1) Then
                mWorking.PlayerWithBall = 1
            ElseIf r1 > Total(1) And r1 <= (Total(1) + Total(2)) Then
                mWorking.PlayerWithBall = 2
            ElseIf r1 > (Total(1) + Total(2)) And r1 <= (Total(1) + Total(2) + Total(3)) Then
                mWorking.PlayerWithBall = 3
            ElseIf r1 > (Total(1) + Total(2) + Total(3)) And r1 <= (Total(1) + Total(2) + Total(3) + Total(4)) Then
                mWorking.PlayerWithBall = 4
            Else
                mWorking.PlayerWithBall = 5
            End If
        ElseIf RebTeam = "Away" Then
            ' Same cumulative pick over the away weights.
            r1 = RandomRange(1, TotalAway)
            If r1 <= Reduction(1) Then
                mWorking.PlayerWithBall = 1
            ElseIf r1 > Reduction(1) And r1 <= (Reduction(1) + Reduction(2)) Then
                mWorking.PlayerWithBall = 2
            ElseIf r1 > (Reduction(1) + Reduction(2)) And r1 <= (Reduction(1) + Reduction(2) + Reduction(3)) Then
                mWorking.PlayerWithBall = 3
            ElseIf r1 > (Reduction(1) + Reduction(2) + Reduction(3)) And r1 <= (Reduction(1) + Reduction(2) + Reduction(3) + Reduction(4)) Then
                mWorking.PlayerWithBall = 4
            Else
                mWorking.PlayerWithBall = 5
            End If
        End If

        'assign the ball position the player that is getting position on the floor
        For i = 1 To 16
            ' The scan does not stop early, so the highest matching slot wins. If the rebounder is
            ' in no slot, BallPosition keeps the shot location.
            If HomeReb = "Offensive" Then
                If mWorking.OffenseLocation(i) = mWorking.PlayerWithBall Then 'assign location of player temp
                    mWorking.BallPosition = i
                End If
            Else
                If mWorking.DefenseLocation(i) = mWorking.PlayerWithBall Or mWorking.DefenseLocation2(i) = mWorking.PlayerWithBall Then 'assign location of player temp
                    mWorking.BallPosition = i
                End If
            End If
        Next

        'determine any non shooting rebound offenses
        bDeadball = False

        'ball screen analysis
        If HomeReb = "Defensive" And mWorking.BallPosition >= 12 And mWorking.BallPosition <> 14 Then
            ' BallPosition now holds the rebounder's slot, not the shot spot. A defensive rebound
            ' in slot 12, 13, 15 or 16 becomes a dead ball 15 times in 100.
            If RandomRange(1, 100) <= 15 Then '15% chance
                bDeadball = True
                sResult = "TeamReb1"
            End If
        ElseIf HomeReb = "Defensive" Then 'clean rebound
            ' Any other defensive rebound becomes a dead ball only 2 times in 100.
            If RandomRange(1, 100) <= 2 Then
                bDeadball = True
                sResult = "TeamReb2"
            End If
        ElseIf HomeReb = "Offensive" And mWorking.BallPosition >= 12 And mWorking.BallPosition <> 14 Then
            ' Offensive rebounds turn dead only from slots 12, 13, 15 or 16; from any other slot
            ' they are always live.
            If RandomRange(1, 100) <= 15 Then '15% chance
                bDeadball = True
                sResult = "TeamReb3"
            End If
        End If

        'tick clock
        Dim iTime As Integer = GetTimeOffClock(2, 3)
        ' Time comes off the clock before either the live or dead-ball path runs, so both outcomes
        ' use the game clock after this deduction.
        TakeTimeOff(iTime)

        If bDeadball = False Then
            'dont give a foul if there is a change of possession (assuming ctrl)
            If mWorking.FoulOnPlay = False Or (mPossession.PlayResult = "FT Miss" And mWorking.FoulOnPlay = True) Then
                'determine whether its reb or oreb
                If RebTeam = "Home" And HomeReb = "Defensive" Then
                    ' Rebound stats are credited only when no foul is on the play, or when the
                    ' foul came with a missed free throw. A dead ball credits no rebound at all.
                    mInGameStats(0, mWorking.PlayerWithBall).DRebs = mInGameStats(0, mWorking.PlayerWithBall).DRebs + 1
                ElseIf RebTeam = "Home" And HomeReb = "Offensive" Then
                    mInGameStats(0, mWorking.PlayerWithBall).ORebs = mInGameStats(0, mWorking.PlayerWithBall).ORebs + 1
                ElseIf RebTeam = "Away" And HomeReb = "Defensive" Then
                    mInGameStats(1, mWorking.PlayerWithBall).DRebs = mInGameStats(1, mWorking.PlayerWithBall).DRebs + 1
                ElseIf RebTeam = "Away" And HomeReb = "Offensive" Then
                    mInGameStats(1, mWorking.PlayerWithBall).ORebs = mInGameStats(1, mWorking.PlayerWithBall).ORebs + 1
                End If
            End If

            If RebTeam = "Home" Then
                ' The counts are matched exactly, so each milestone popup fires only on the
                ' rebound that reaches it. At 10 rebounds, the triple-double popup also needs at
                ' least 10 points and 10 assists.
                If mInGameStats(0, mWorking.PlayerWithBall).DRebs + mInGameStats(0, mWorking.PlayerWithBall).ORebs = 10 Then
                    If mInGameStats(0, mWorking.PlayerWithBall).Points >= 10 And mInGameStats(0, mWorking.PlayerWithBall).Assists >= 10 And mInGameStats(0, mWorking.PlayerWithBall).DRebs + mInGameStats(0, mWorking.PlayerWithBall).ORebs >= 10 Then
                        Call SpecialPopup(0, mInGame(0, mWorking.PlayerWithBall).PlayerID, "tripledouble")
                    End If
                ElseIf mInGameStats(0, mWorking.PlayerWithBall).DRebs + mInGameStats(0, mWorking.PlayerWithBall).ORebs = 15 Then
                    Call SpecialPopup(0, mInGame(0, mWorking.PlayerWithBall).PlayerID, "15rebounds")
                ElseIf mInGameStats(0, mWorking.PlayerWithBall).DRebs + mInGameStats(0, mWorking.PlayerWithBall).ORebs = 20 Then
                    Call SpecialPopup(0, mInGame(0, mWorking.PlayerWithBall).PlayerID, "20rebounds")
                ElseIf mInGameStats(0, mWorking.PlayerWithBall).DRebs + mInGameStats(0, mWorking.PlayerWithBall).ORebs = 25 Then
                    Call SpecialPopup(0, mInGame(0, mWorking.PlayerWithBall).PlayerID, "25rebounds")
                End If
            Else 'away
                If mInGameStats(1, mWorking.PlayerWithBall).DRebs + mInGameStats(1, mWorking.PlayerWithBall).ORebs = 10 Then
                    If mInGameStats(1, mWorking.PlayerWithBall).Points >= 10 And mInGameStats(1, mWorking.PlayerWithBall).Assists >= 10 And mInGameStats(1, mWorking.PlayerWithBall).DRebs + mInGameStats(1, mWorking.PlayerWithBall).ORebs >= 10 Then
                        Call SpecialPopup(1, mInGame(1, mWorking.PlayerWithBall).PlayerID, "tripledouble")
                    End If
                ElseIf mInGameStats(1, mWorking.PlayerWithBall).DRebs + mInGameStats(1, mWorking.PlayerWithBall).ORebs = 15 Then
                    Call SpecialPopup(1, mInGame(1, mWorking.PlayerWithBall).PlayerID, "15rebounds")
                ElseIf mInGameStats(1, mWorking.PlayerWithBall).DRebs + mInGameStats(1, mWorking.PlayerWithBall).ORebs = 20 Then
                    Call SpecialPopup(1, mInGame(1, mWorking.PlayerWithBall).PlayerID, "20rebounds")
                ElseIf mInGameStats(1, mWorking.PlayerWithBall).DRebs + mInGameStats(1, mWorking.PlayerWithBall).ORebs = 25 Then
                    Call SpecialPopup(1, mInGame(1, mWorking.PlayerWithBall).PlayerID, "25rebounds")
                End If
            End If

            ' After a "Block" or "Block2", only a defensive rebound resets the shot clock; an
            ' offensive rebound after a block makes no call. Otherwise defensive passes True and
            ' offensive passes False.
            If sShotResult = "Block" Or sShotResult = "Block2" Then
                If HomeReb = "Defensive" Then
                    Call ResetShotClock(True)
                End If
            Else 'reset the shot clock if its a def reb
                If HomeReb = "Defensive" Then
                    Call ResetShotClock(True)
                Else
                    Call ResetShotClock(False)
                End If
            End If
            ' Cleared on every live rebound so a foul flag from the shot does not reach the next
            ' play.
            mWorking.FoulOnPlay = False
            bPutback = False
            If HomeReb = "Defensive" Then
                ' NewPossession runs before Touches is credited, so the team index read from
                ' mWorking.Possession is the one NewPossession leaves.
                NewPossession()
                mPossession.PlayFlag = "ContinuePossession"
                DisplayPBP("DefRebound")
                mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches + 1
                ' The popup is skipped only for "Block", so a "Block2" defensive rebound still
                ' shows it.
                If sShotResult <> "Block" Then
                    ShowPopup("DReb")
                End If
                ' With FastForward set, no movement animation runs and only the state changes
                ' remain.
                If FastForward = False Then
                    sMoveType = "DefReb"
                    MoveLoop()
                End If
            Else
                ' When DefenseSet is 1, the defense is rebuilt before the offense takes its second
                ' chance.
                If mPossession.DefenseSet = 1 Then 'zone
                    'before shooting, first determine better positioning down low
                    For y = 1 To 16
                        If mWorking.OffenseLocation(y) > 0 Then
                            ' Each occupied offensive slot gets that player's assigned defender.
                            ' Slots with no offensive player keep whatever defender was there
                            ' before.
                            mWorking.DefenseLocation(y) = mInGame(mWorking.Possession, mWorking.OffenseLocation(y)).DefendedBy
                        End If
                    Next

                    For y = 1 To 16
                        ' The secondary defender list is emptied, so only DefenseLocation holds
                        ' defenders from here on.
                        mWorking.DefenseLocation2(y) = Nothing
                    Next

                    'if shooting from panel low post etc... reset back to the orig defensive handling first if applicable
                    If mWorking.BallPosition >= 10 Then
                        ' When the rebound is in slot 10 or higher, players in slots 2 to 9 may
                        ' step back. Each move succeeds when RandomRange(1,10) is no more than the
                        ' coach's crash setting; a setting of 3 gives 3 in 10. Walking downward
                        ' means a moved player lands on an already visited slot (or one above 9),
                        ' so nobody moves twice.
                        For y = 9 To 2 Step -1
                            If mWorking.OffenseLocation(y) > 0 Then
                                ' The preferred target is four slots up (2 goes to 6, 9 goes to
                                ' 13). If that is taken, slot 15 is tried, then slot 14. Nothing
                                ' moves if all three are taken.
                                If mWorking.OffenseLocation(y + 4) = 0 Then
                                    If RandomRange(1, 10) <= mCoach(mWorking.Possession).CrashOffReb Then 'move offensive player back to orig position
                                        mWorking.OffenseLocation(y + 4) = mWorking.OffenseLocation(y)
                                        mWorking.OffenseLocation(y) = Nothing
                                    End If
                                ElseIf mWorking.OffenseLocation(15) = 0 Then
                                    If RandomRange(1, 10) <= mCoach(mWorking.Possession).CrashOffReb Then 'move offensive player back to orig position
                                        mWorking.OffenseLocation(15) = mWorking.OffenseLocation(y)
                                        mWorking.OffenseLocation(y) = Nothing
                                    End If
                                ElseIf mWorking.OffenseLocation(14) = 0 Then
                                    If RandomRange(1, 10) <= mCoach(mWorking.Possession).CrashOffReb Then 'move offensive player back to orig position
                                        mWorking.OffenseLocation(14) = mWorking.OffenseLocation(y)
                                        mWorking.OffenseLocation(y) = Nothing
                                    End If
                                End If
                            End If
                            ' The same step-back for defenders, rolled against the defending
                            ' coach's CrashDefReb.
                            If mWorking.DefenseLocation(y) > 0 Then
                                If mWorking.DefenseLocation(y + 4) = 0 Then
                                    If RandomRange(1, 10) <= mCoach(mWorking.Defenders).CrashDefReb Then 'move defensive player back to orig position
                                        mWorking.DefenseLocation(y + 4) = mWorking.DefenseLocation(y)
                                        mWorking.DefenseLocation(y) = Nothing
                                    End If
                                ElseIf mWorking.DefenseLocation(15) = 0 Then
                                    If RandomRange(1, 10) <= mCoach(mWorking.Defenders).CrashDefReb Then 'move defensive player back to orig position
                                        mWorking.DefenseLocation(15) = mWorking.DefenseLocation(y)
                                        mWorking.DefenseLocation(y) = Nothing
                                    End If
                                ElseIf mWorking.DefenseLocation(14) = 0 Then
                                    If RandomRange(1, 10) <= mCoach(mWorking.Defenders).CrashDefReb Then 'move defensive player back to orig position
                                        mWorking.DefenseLocation(14) = mWorking.DefenseLocation(y)
                                        mWorking.DefenseLocation(y) = Nothing
                                    End If
                                End If
                            End If
                        Next
                    End If
                End If

                ' A rebound in slot 12, 13, 15 or 16 becomes a putback shot when the roll is 10 or
                ' higher, which is 91 of the 100 values. Otherwise, and from any other slot, the
                ' possession simply continues.
                If mWorking.BallPosition = 12 Or mWorking.BallPosition = 13 Or mWorking.BallPosition >= 15 Then
                    'if deadball after ball screen slip then nothing happens, otherwise exit (10%)
                    If RandomRange(1, 100) >= 10 Then 'start offense over again behind the arc, kick it out
                        mPossession.PlayerDecision = "Shot"
                        mPossession.PlayFlag = "CarryOutAction"
                        bPutback = True
                    Else
                        mPossession.PlayFlag = "ContinuePossession"
                    End If
                Else
                    mPossession.PlayFlag = "ContinuePossession"
                End If
                ' Marks the possession as a second chance on every live offensive rebound, whether
                ' or not a putback was chosen.
                mPossession.SecondChance = True
                mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches + 1
                DisplayPBP("OffRebound")
                If sShotResult <> "Block" Then
                    ShowPopup("OReb")
                End If
                ' Offensive rebounds animate with "HC" instead of "DefReb".
                If FastForward = False Then
                    sMoveType = "HC"
                    MoveLoop()
                End If
            End If
        Else 'Dead Ball
            ' "TeamReb3" is the only dead ball that follows an offensive rebound. The shooting
            ' team keeps the ball, so there is no NewPossession and no shot clock reset.
            If sResult = "TeamReb3" Then
                'mark it as out of bounds (if an offensive reb was picked
                mWorking.FoulOnPlay = False
                mWorking.IsDeadball = True
                ' The offensive-team dead ball sets BallPosition to 1. The defensive-team branch
                ' below sets it to 0.
                mWorking.BallPosition = 1 'out of bounds
                DisplayPBP(sResult)
                mWorking.IsInbounds = False
                CheckForSubs()
                mPossession.PlayFlag = "ContinuePossession"
                If FastForward = False Then
                    sMoveType = "ShotOB"
                    MoveLoop()
                End If
            Else
                'reset the shot clock
                ResetShotClock(True)
                ' "TeamReb1" and "TeamReb2" give the ball to the defense: the shot clock is reset
                ' with True, then NewPossession runs before BallPosition is set.
                mWorking.FoulOnPlay = False
                mWorking.IsDeadball = True
                NewPossession()
                mWorking.BallPosition = 0 'out of bounds
                DisplayPBP(sResult)
                mWorking.IsInbounds = False
                CheckForSubs()
                mPossession.PlayFlag = "ContinuePossession"
                If FastForward = False Then
                    sMoveType = "ShotOB"
                    MoveLoop()
                End If
            End If
        End If
    End Sub

End Class
