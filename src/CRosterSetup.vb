' Builds a team's game lineup from its roster. Initialize copies up to 15 players into a private
' working array and ranks them by a score kept in Credits. SetupDepthChart fills a 15-slot depth
' chart from that ranking, UpdateTeam writes the chart and per-player SubOut and position flags
' back to the global team and player lists, and UpdateSubMatrix turns the stored chart into the
' team's position-by-time substitution matrix. These steps must run in that order, because each
' one reads what the previous one wrote. The head coach's PlayerPref and Rotation are captured
' into fields during Initialize and steer both the ranking and the planned minutes.
Imports EVVITO.ModGlobals

''' <summary>
''' Holds the working state for one lineup build; the arrays are declared 0 To 15 and the loops work
''' on indexes 1 to 15.
''' </summary>
Public Class CRosterSetup
    Private intDay As Integer
    ''' <summary>
    ''' Player IDs by chart slot, with 0 meaning empty. Slots 1-5 are the starters, and each slot
    ''' number equals the position number that the Depth flags name in order PG, SG, SF, PF, C.
    ''' Slots 6-15 are the bench, which is ranked by score at the end of SetupDepthChart.
    ''' </summary>
    Private intDepthChart(15) As Integer
    Private bHumanControlled As Boolean
    ''' <summary>
    ''' Copied from the head coach in Initialize and read later by UpdateTeam and MinToPlay. When
    ''' the team has no head coach, they keep the value from the previous Initialize on this
    ''' instance, or 0 on a new instance.
    ''' </summary>
    Private iPlayerPref As Integer, iRotation As Integer
    ''' <summary>
    ''' Private copy of one roster player, used only for building the chart; PlayerList is not
    ''' changed through it.
    ''' </summary>
    Private Structure typPlayer
        Dim PlayerID As Integer
        Dim Position As Integer
        Dim DepthPG As Boolean
        Dim DepthSG As Boolean
        Dim DepthSF As Boolean
        Dim DepthPF As Boolean
        Dim DepthC As Boolean
        Dim Attitude As Integer
        Dim Rhythm As Integer
        ''' <summary>
        ''' Ranking score: it starts as the player's credits, may be adjusted for the coach, and is
        ''' then rewritten by CalculateOverall, including negative codes for players who must not
        ''' start.
        ''' </summary>
        Dim Credits As Integer
        Dim InjurySeverity As Integer
        Dim InjuryID As Integer
        Dim Redshirt As Boolean
        ''' <summary>
        ''' Set once the player is placed on the depth chart, so later passes skip that player; the
        ''' flag moves with the structure when the sort swaps entries.
        ''' </summary>
        Dim Used As Boolean
    End Structure
    ''' <summary>
    ''' Working roster. After CalculateOverall it is sorted from high to low Credits, and every
    ''' first-match search in SetupDepthChart depends on that order to pick the best player.
    ''' </summary>
    Private mPlayers(15) As typPlayer
    ''' <summary>
    ''' Swap buffer for the bubble sort in CalculateOverall.
    ''' </summary>
    Private mDummy As typPlayer

    ''' <summary>
    ''' Runs the whole build for team intTeam. The reset below is needed because an instance can be
    ''' reused, and SetupDepthChart treats any nonzero chart slot or set Used flag as already taken.
    ''' </summary>
    Public Sub Initialize(intTeam As Integer, bStart As Boolean)
        Dim lSpot As Integer
        For lSpot = 1 To 15
            intDepthChart(lSpot) = 0
            mPlayers(lSpot).Position = 0
            mPlayers(lSpot).PlayerID = 0
            mPlayers(lSpot).DepthPG = False
            mPlayers(lSpot).DepthSG = False
            mPlayers(lSpot).DepthSF = False
            mPlayers(lSpot).DepthPF = False
            mPlayers(lSpot).DepthC = False
            mPlayers(lSpot).Credits = Nothing
            mPlayers(lSpot).Attitude = 0
            mPlayers(lSpot).Rhythm = 0
            mPlayers(lSpot).Redshirt = False
            mPlayers(lSpot).InjurySeverity = 0
            mPlayers(lSpot).InjuryID = 0
            mPlayers(lSpot).Used = False
        Next lSpot
        bHumanControlled = TeamList.Item(intTeam).HumanOwned
        intDay = League.GameDate
        Dim lCount As Integer, lTemp As Double
        ' Roster index lCount maps straight to mPlayers(lCount). A zero ID leaves the cleared
        ' entry in place, and CalculateOverall later marks that entry as empty with -10.
        For lCount = 1 To TeamList.Item(intTeam).NumPlayers
            If TeamList.Item(intTeam).GetCurrentPlayers(lCount) > 0 Then
                mPlayers(lCount).PlayerID = TeamList.Item(intTeam).GetCurrentPlayers(lCount)
                With PlayerList.Item(mPlayers(lCount).PlayerID)
                    mPlayers(lCount).Position = .Position
                    mPlayers(lCount).DepthPG = .DepthPG
                    mPlayers(lCount).DepthSG = .DepthSG
                    mPlayers(lCount).DepthSF = .DepthSF
                    mPlayers(lCount).DepthPF = .DepthPF
                    mPlayers(lCount).DepthC = .DepthC
                    mPlayers(lCount).Credits = .Credits
                    ' Blends two attitude values with weights 0.75 and 0.4, which add up to 1.15.
                    ' For example, AttitudeT 60 and AttitudeC 50 give 45 + 20 = 65, and CInt
                    ' rounds the result.
                    mPlayers(lCount).Attitude = CInt(.AttitudeT * 0.75 + .AttitudeC * 0.4)
                    mPlayers(lCount).Rhythm = .Rhythm
                    mPlayers(lCount).Redshirt = .Redshirt
                    mPlayers(lCount).InjurySeverity = .TimeInjured
                    mPlayers(lCount).InjuryID = .InjuryID
                    ' The coach adjustment runs only when coach slot 1 is filled; otherwise
                    ' Credits stays as copied. The coach is looked up again for every player, but
                    ' the lookup returns the same two values each time.
                    If TeamList.Item(intTeam).GetCoachID(1) > 0 Then
                        iPlayerPref = CoachList.Item(TeamList.Item(intTeam).GetCoachID(1)).PlayerPref
                        iRotation = CoachList.Item(TeamList.Item(intTeam).GetCoachID(1)).Rotation
                        lTemp = mPlayers(lCount).Credits
                        ' PlayerPref shifts value toward players with Experience 3 or more, or
                        ' toward less experienced players. A pref of 9+ or 7-8 favours the
                        ' experienced, 5-6 leaves Credits alone, and 3-4 or below 3 favours the
                        ' others. The favoured group gets a rise plus 10 and the other group a
                        ' cut. For example, Credits 800 at pref 9 becomes 800*1.05+10 = 850 for an
                        ' experienced player and 800*0.95 = 760 otherwise.
                        If iPlayerPref >= 9 Then
                            If .Experience >= 3 Then
                                lTemp = lTemp * 1.05 + 10
                            Else
                                lTemp *= 0.95
                            End If
                        ElseIf iPlayerPref >= 7 Then
                            If .Experience >= 3 Then
                                lTemp = lTemp * 1.025 + 10
                            Else
                                lTemp *= 0.975
                            End If
                        ElseIf iPlayerPref < 5 Then
                            If iPlayerPref >= 3 Then
                                If .Experience >= 3 Then
                                    lTemp *= 0.975
                                Else
                                    lTemp = lTemp * 1.025 + 10
                                End If
                            Else
                                If .Experience >= 3 Then
                                    lTemp *= 0.95
                                Else
                                    lTemp = lTemp * 1.05 + 10
                                End If
                            End If
                        End If
                        ' Int drops the fraction. For example, 1000*1.025+10 gives exactly 1035,
                        ' while 555*0.975 = 541.125 becomes 541.
                        mPlayers(lCount).Credits = Int(lTemp)
                    End If
                End With
            End If
        Next lCount
        ' The order matters. The sort in CalculateOverall feeds the best-first picks of
        ' SetupDepthChart, UpdateTeam publishes intDepthChart to the team, and UpdateSubMatrix
        ' reads the stored chart together with the Depth flags that UpdateTeam has just set.
        CalculateOverall()
        SetupDepthChart()
        UpdateTeam(intTeam)
        UpdateSubMatrix(intTeam)
    End Sub
    ''' <summary>
    ''' Turns each slot's Credits into a ranking score with these codes: -10 for an empty slot, -5
    ''' for a redshirt, -4 for injury code 7 or higher, and 0 for a major injury past its early
    ''' window. A non-redshirted player without an injury scores at least 1. SetupDepthChart starts
    ''' only players above 0 and takes backups at 0 or above.
    ''' </summary>
    Private Sub CalculateOverall() 'Used to determine depth chart
        'If injured, sets effective overall based on game statistics and injury effectiveness
        'If a player is redshirted, the overall gets set to -5
        'Then bubble sorts the players by score
        Dim lCount As Integer, lCount2 As Integer
        Dim lOverall As Integer, lSeverity As Integer, lTemp As Double
        For lCount = 1 To 15
            ' Comparing to Nothing tests for 0, the ID an unfilled slot keeps from Initialize.
            If mPlayers(lCount).PlayerID <> Nothing Then
                ' For an injured player, the copied Credits is replaced by a score rebuilt from
                ' game statistics (index 1 of each getter). Each statistic is scaled by the
                ' matching effectiveness percentage of the injury.
                If mPlayers(lCount).InjuryID > 0 Then
                    With PlayerList.Item(mPlayers(lCount).PlayerID)
                        lOverall = 0
                        lTemp = 0
                        ' Each statistic maps through two linear pieces. A value below 10 adds
                        ' nothing, a value of 10-29 adds (stat-10)*0.053, and from 30 on the slope
                        ' changes but the line is set so that 30 adds exactly 1 (1*0.4143+0.5857).
                        ' For example, scoring 40 at EffScoring 80 adds (11*0.4143+0.5857)*0.8 =
                        ' 5.143*0.8, about 4.114.
                        If .GetScoring(1) >= 30 Then
                            lTemp += ((.GetScoring(1) - 29) * 0.4143 + 0.5857) * (InjuryList.Item(mPlayers(lCount).InjuryID).EffScoring / 100)
                        ElseIf .GetScoring(1) >= 10 Then
                            lTemp += (.GetScoring(1) - 10) * 0.053 * (InjuryList.Item(mPlayers(lCount).InjuryID).EffScoring / 100)
                        End If
                        If .GetPassing(1) >= 30 Then
                            lTemp += ((.GetPassing(1) - 29) * 0.1429 + 0.8571) * (InjuryList.Item(mPlayers(lCount).InjuryID).EffPassing / 100)
                        ElseIf .GetPassing(1) >= 10 Then
                            lTemp += (.GetPassing(1) - 10) * 0.053 * (InjuryList.Item(mPlayers(lCount).InjuryID).EffPassing / 100)
                        End If
                        If .GetOReb(1) >= 30 Then
                            lTemp += ((.GetOReb(1) - 29) * 0.05 + 0.95) * (InjuryList.Item(mPlayers(lCount).InjuryID).EffRebounding / 100)
                        ElseIf .GetOReb(1) >= 10 Then
                            lTemp += (.GetOReb(1) - 10) * 0.053 * (InjuryList.Item(mPlayers(lCount).InjuryID).EffRebounding / 100)
                        End If
                        If .GetDReb(1) >= 30 Then
                            lTemp += ((.GetDReb(1) - 29) * 0.1429 + 0.8571) * (InjuryList.Item(mPlayers(lCount).InjuryID).EffRebounding / 100)
                        ElseIf .GetDReb(1) >= 10 Then
                            lTemp += (.GetDReb(1) - 10) * 0.053 * (InjuryList.Item(mPlayers(lCount).InjuryID).EffRebounding / 100)
                        End If
                        If .GetBlock(1) >= 30 Then
                            lTemp += ((.GetBlock(1) - 29) * 0.0357 + 0.9643) * (InjuryList.Item(mPlayers(lCount).InjuryID).EffBlocking / 100)
                        ElseIf .GetBlock(1) >= 10 Then
                            lTemp += (.GetBlock(1) - 10) * 0.053 * (InjuryList.Item(mPlayers(lCount).InjuryID).EffBlocking / 100)
                        End If
                        If .GetSteal(1) >= 30 Then
                            lTemp += ((.GetSteal(1) - 29) * 0.0214 + 0.9786) * (InjuryList.Item(mPlayers(lCount).InjuryID).EffStealing / 100)
                        ElseIf .GetSteal(1) >= 10 Then
                            lTemp += (.GetSteal(1) - 10) * 0.053 * (InjuryList.Item(mPlayers(lCount).InjuryID).EffStealing / 100)
                        End If
                        ' The summed points are scaled by 82, so the scoring example alone gives
                        ' about 337. A Defender value of 85 or more adds a flat 200 before Int
                        ' truncates.
                        lTemp *= 82
                        If .GetDefender(1) >= 85 Then lTemp += 200
                        lOverall = Int(lTemp)
                    End With
                    mPlayers(lCount).Credits = lOverall
                End If
                ' A redshirt ranks -5 even after the injury score above. The player therefore
                ' never starts and misses the backup passes, and only the final catch-all pass of
                ' SetupDepthChart puts them on the bench.
                If mPlayers(lCount).Redshirt Then
                    mPlayers(lCount).Credits = -5
                Else
                    ' The floor of 1 keeps a player with zero or negative credits eligible to
                    ' start, because starters need Credits above 0.
                    If mPlayers(lCount).Credits <= 0 Then mPlayers(lCount).Credits = 1
                    If mPlayers(lCount).InjuryID > 0 Then
                        ' Injuries with code up to 4 and with codes 5-6 reduce the score by how
                        ' far recovery has gone, each with its own cut-off; codes 7 and up skip
                        ' this and rank -4.
                        If InjuryList.Item(mPlayers(lCount).InjuryID).InjuryCode < 7 Then
                            If InjuryList.Item(mPlayers(lCount).InjuryID).InjuryCode <= 4 Then
                                ' The cut-off uses TimeInjured divided by InjuryLength. At half or
                                ' more, or with TimeInjured above 30, the current score is simply
                                ' scaled by EffEndurance; for example, 500 at 70 gives 350.
                                If PlayerList.Item(mPlayers(lCount).PlayerID).TimeInjured / PlayerList.Item(mPlayers(lCount).PlayerID).InjuryLength >= 0.5 _
                                Or PlayerList.Item(mPlayers(lCount).PlayerID).TimeInjured > 30 Then 'Recovering from a long term injury
                                    mPlayers(lCount).Credits = Int(mPlayers(lCount).Credits * (InjuryList.Item(mPlayers(lCount).InjuryID).EffEndurance / 100))
                                Else 'Still recovering at start of the game
                                    ' The ramp starts from lOverall, the injury-based score
                                    ' computed above for this same player, and it replaces the
                                    ' floor of 1.
                                    mPlayers(lCount).Credits = lOverall
                                    lSeverity = Int(PlayerList.Item(mPlayers(lCount).PlayerID).InjuryLength / 2)
                                    If lSeverity < 1 Then lSeverity = 1
                                    ' The factor moves from full strength toward EffEndurance as
                                    ' TimeInjured approaches lSeverity, which is half the injury
                                    ' length with a minimum of 1. For example, lOverall 400 with
                                    ' InjuryLength 10 gives lSeverity 5; TimeInjured 2 and
                                    ' EffEndurance 60 then give 60 + 40*3/5 = 84, so 400*84/100 =
                                    ' 336.
                                    mPlayers(lCount).Credits = Int(mPlayers(lCount).Credits * (InjuryList.Item(mPlayers(lCount).InjuryID).EffEndurance + (100 - InjuryList.Item(mPlayers(lCount).InjuryID).EffEndurance) * (lSeverity - PlayerList.Item(mPlayers(lCount).PlayerID).TimeInjured) / lSeverity) / 100)
                                End If
                            Else
                                ' For codes 5 and 6, the score drops to 0 once a tenth of the
                                ' injury length has passed. That keeps the player out of the
                                ' starting five, which needs more than 0, but still allows a
                                ' backup slot.
                                If PlayerList.Item(mPlayers(lCount).PlayerID).TimeInjured / PlayerList.Item(mPlayers(lCount).PlayerID).InjuryLength >= 0.1 Then 'Major injury, only plays 10% of total
                                    mPlayers(lCount).Credits = 0
                                Else 'Come back early
                                    mPlayers(lCount).Credits = lOverall
                                    lSeverity = Int(PlayerList.Item(mPlayers(lCount).PlayerID).InjuryLength / 2)
                                    If lSeverity < 1 Then lSeverity = 1
                                    mPlayers(lCount).Credits = Int(mPlayers(lCount).Credits * (InjuryList.Item(mPlayers(lCount).InjuryID).EffEndurance + (100 - InjuryList.Item(mPlayers(lCount).InjuryID).EffEndurance) * (lSeverity - PlayerList.Item(mPlayers(lCount).PlayerID).TimeInjured) / lSeverity) / 100)
                                End If
                            End If
                        Else
                            ' Codes 7 and up rank -4, below the 0 that the backup passes need, so
                            ' only the final catch-all pass puts such a player on the chart.
                            mPlayers(lCount).Credits = -4
                        End If
                    End If
                End If
            Else
                ' A score of -10 sorts empty slots below every real player, so they collect at the
                ' end of mPlayers.
                mPlayers(lCount).Credits = -10
            End If
        Next lCount
        ' Bubble sort, descending by Credits: 15 passes over the 14 adjacent pairs, swapping only
        ' when the first is strictly smaller, so equal scores keep their roster order. For
        ' example, scores 300, 900, -10 become 900, 300, -10.
        For lCount = 1 To 15
            For lCount2 = 1 To 14
                If mPlayers(lCount2).Credits < mPlayers(lCount2 + 1).Credits Then
                    mDummy = mPlayers(lCount2 + 1)
                    mPlayers(lCount2 + 1) = mPlayers(lCount2)
                    mPlayers(lCount2) = mDummy
                End If
            Next lCount2
        Next lCount
    End Sub
    ''' <summary>
    ''' Fills intDepthChart from the sorted mPlayers in stages. Starters come first by exact
    ''' position, then by Depth flags, then by nearby positions, then from anyone left. Bench slots
    ''' are filled from 6 upward. Every search takes the first match, which is the highest score
    ''' because of the sort, and sets Used so no player is placed twice.
    ''' </summary>
    Private Sub SetupDepthChart()
        'First fill the 5 main spots based on position
        Dim lCount As Integer, lCount2 As Integer, bCheck As Boolean, lSpot As Integer
        Dim lTempDepth(15) As Integer, bFilled(5) As Boolean
        For lCount = 1 To 15
            ' A player whose own position's starting slot is free takes it. Position serves as the
            ' slot index, so an empty entry with Position 0 only reads slot 0, and its Credits of
            ' -10 fails the test.
            If intDepthChart(mPlayers(lCount).Position) = 0 And mPlayers(lCount).Credits > 0 Then
                intDepthChart(mPlayers(lCount).Position) = mPlayers(lCount).PlayerID
                mPlayers(lCount).Used = True
            Else
                ' Otherwise the player takes the lowest-numbered empty starting slot they are
                ' flagged for. The loop keeps going, but Used now blocks a second slot.
                For lCount2 = 1 To 5
                    If intDepthChart(lCount2) = 0 Then
                        If lCount2 = 1 Then
                            If mPlayers(lCount).DepthPG And Not mPlayers(lCount).Used And mPlayers(lCount).Credits > 0 Then
                                intDepthChart(lCount2) = mPlayers(lCount).PlayerID
                                mPlayers(lCount).Used = True
                            End If
                        ElseIf lCount2 = 2 Then
                            If mPlayers(lCount).DepthSG And Not mPlayers(lCount).Used And mPlayers(lCount).Credits > 0 Then
                                intDepthChart(lCount2) = mPlayers(lCount).PlayerID
                                mPlayers(lCount).Used = True
                            End If
                        ElseIf lCount2 = 3 Then
                            If mPlayers(lCount).DepthSF And Not mPlayers(lCount).Used And mPlayers(lCount).Credits > 0 Then
                                intDepthChart(lCount2) = mPlayers(lCount).PlayerID
                                mPlayers(lCount).Used = True
                            End If
                        ElseIf lCount2 = 4 Then
                            If mPlayers(lCount).DepthPF And Not mPlayers(lCount).Used And mPlayers(lCount).Credits > 0 Then
                                intDepthChart(lCount2) = mPlayers(lCount).PlayerID
                                mPlayers(lCount).Used = True
                            End If
                        ElseIf lCount2 = 5 Then
                            If mPlayers(lCount).DepthC And Not mPlayers(lCount).Used And mPlayers(lCount).Credits > 0 Then
                                intDepthChart(lCount2) = mPlayers(lCount).PlayerID
                                mPlayers(lCount).Used = True
                            End If
                        End If
                    End If
                Next lCount2
            End If
        Next lCount
        ' Starting slots that are still empty take the best remaining player scoring above 0 from
        ' a position band: slot 1 takes positions up to 2, slot 2 up to 3, slot 3 from 2 to 4,
        ' slot 4 from 3 to 5, and slot 5 from 4 up. Setting the loop counter to 15 ends the search
        ' after the first hit.
        For lCount = 1 To 5
            If intDepthChart(lCount) = 0 Then
                If lCount = 1 Then
                    For lCount2 = 1 To 15
                        If mPlayers(lCount2).Position <= 2 And Not mPlayers(lCount2).Used And mPlayers(lCount2).Credits > 0 Then
                            intDepthChart(lCount) = mPlayers(lCount2).PlayerID
                            mPlayers(lCount2).Used = True
                            lCount2 = 15
                        End If
                    Next lCount2
                ElseIf lCount = 2 Then
                    For lCount2 = 1 To 15
                        If mPlayers(lCount2).Position <= 3 And Not mPlayers(lCount2).Used And mPlayers(lCount2).Credits > 0 Then
                            intDepthChart(lCount) = mPlayers(lCount2).PlayerID
                            mPlayers(lCount2).Used = True
                            lCount2 = 15
                        End If
                    Next lCount2
                ElseIf lCount = 3 Then
                    For lCount2 = 1 To 15
                        If mPlayers(lCount2).Position > 1 And mPlayers(lCount2).Position <= 4 And Not mPlayers(lCount2).Used And mPlayers(lCount2).Credits > 0 Then
                            intDepthChart(lCount) = mPlayers(lCount2).PlayerID
                            mPlayers(lCount2).Used = True
                            lCount2 = 15
                        End If
                    Next lCount2
                ElseIf lCount = 4 Then
                    For lCount2 = 1 To 15
                        If mPlayers(lCount2).Position > 2 And mPlayers(lCount2).Position <= 5 And Not mPlayers(lCount2).Used And mPlayers(lCount2).Credits > 0 Then
                            intDepthChart(lCount) = mPlayers(lCount2).PlayerID
                            mPlayers(lCount2).Used = True
                            lCount2 = 15
                        End If
                    Next lCount2
                Else
                    For lCount2 = 1 To 15
                        If mPlayers(lCount2).Position >= 4 And Not mPlayers(lCount2).Used And mPlayers(lCount2).Credits > 0 Then
                            intDepthChart(lCount) = mPlayers(lCount2).PlayerID
                            mPlayers(lCount2).Used = True
                            lCount2 = 15
                        End If
                    Next lCount2
                End If
            End If
        Next lCount
        'Fill in remaining empty spots
        For lCount = 1 To 5 'First fill in the first 5 empty spots with any-comers
            ' As a last resort, any unplaced player scoring above 0 takes the slot, best first. A
            ' starting slot can still stay 0 when no such player is left.
            If intDepthChart(lCount) = 0 Then
                For lCount2 = 1 To 15
                    If Not mPlayers(lCount2).Used And mPlayers(lCount2).Credits > 0 Then
                        intDepthChart(lCount) = mPlayers(lCount2).PlayerID
                        mPlayers(lCount2).Used = True
                        lCount2 = 15
                    End If
                Next lCount2
            End If
        Next lCount
        ' bFilled(n) records whether position n got a backup in the exact-position pass, so the
        ' flag-based passes below only fill the gaps.
        For lCount = 1 To 5
            bFilled(lCount) = False
        Next lCount
        ' Bench slots are handed out in sequence from 6, and lSpot always points at the next free
        ' slot.
        lSpot = 6
        'Assign the highest performing player at each position to backup the starter
        For lCount = 1 To 5
            For lCount2 = 1 To 15
                ' One backup per position, taken from players at that exact position scoring 0 or
                ' more, best first, going through positions 1 to 5.
                If Not mPlayers(lCount2).Used And mPlayers(lCount2).Position = lCount And mPlayers(lCount2).Credits >= 0 Then
                    intDepthChart(lSpot) = mPlayers(lCount2).PlayerID
                    mPlayers(lCount2).Used = True
                    bFilled(lCount) = True
                    lSpot += 1
                    lCount2 = 15
                End If
            Next lCount2
        Next lCount
        'Then fill in the backup spots not filled yet
        If Not bFilled(1) Then
            ' A position with no exact-position backup takes the best unplaced player flagged for
            ' it instead, scoring 0 or more.
            For lCount = 1 To 15
                If Not mPlayers(lCount).Used And mPlayers(lCount).DepthPG And mPlayers(lCount).Credits >= 0 Then
                    intDepthChart(lSpot) = mPlayers(lCount).PlayerID
                    mPlayers(lCount).Used = True
                    bFilled(1) = True
                    lSpot += 1
                    lCount = 15
                End If
            Next lCount
        End If
        If Not bFilled(2) Then
            For lCount = 1 To 15
                If Not mPlayers(lCount).Used And mPlayers(lCount).DepthSG And mPlayers(lCount).Credits >= 0 Then
                    intDepthChart(lSpot) = mPlayers(lCount).PlayerID
                    mPlayers(lCount).Used = True
                    bFilled(2) = True
                    lSpot += 1
                    lCount = 15
                End If
            Next lCount
        End If
        If Not bFilled(3) Then
            For lCount = 1 To 15
                If Not mPlayers(lCount).Used And mPlayers(lCount).DepthSF And mPlayers(lCount).Credits >= 0 Then
                    intDepthChart(lSpot) = mPlayers(lCount).PlayerID
                    mPlayers(lCount).Used = True
                    bFilled(3) = True
                    lSpot += 1
                    lCount = 15
                End If
            Next lCount
        End If
        If Not bFilled(4) Then
            For lCount = 1 To 15
                If Not mPlayers(lCount).Used And mPlayers(lCount).DepthPF And mPlayers(lCount).Credits >= 0 Then
                    intDepthChart(lSpot) = mPlayers(lCount).PlayerID
                    mPlayers(lCount).Used = True
                    bFilled(4) = True
                    lSpot += 1
                    lCount = 15
                End If
            Next lCount
        End If
        If Not bFilled(5) Then
            For lCount = 1 To 15
                If Not mPlayers(lCount).Used And mPlayers(lCount).DepthC And mPlayers(lCount).Credits >= 0 Then
                    intDepthChart(lSpot) = mPlayers(lCount).PlayerID
                    mPlayers(lCount).Used = True
                    bFilled(5) = True
                    lSpot += 1
                    lCount = 15
                End If
            Next lCount
        End If
        'Put remaining players on the depth chart
        For lCount = 1 To 15
            ' Everyone still unplaced with a real ID goes to the bench, including redshirts (-5)
            ' and players with injury code 7 or higher (-4) that the earlier passes refused.
            If Not mPlayers(lCount).Used And mPlayers(lCount).PlayerID > 0 Then
                intDepthChart(lSpot) = mPlayers(lCount).PlayerID
                mPlayers(lCount).Used = True
                lSpot += 1
            End If
        Next lCount
        'Reorder spots 6-15 by overall
        lSpot = 1
        ' Rebuilds slots 6-15 in mPlayers order, which is score order, so the bench ends up ranked
        ' by Credits no matter which pass placed each player. Empty entries have ID 0 and match
        ' any 0 left on the bench, so such zeros come out at the end.
        For lCount = 1 To 15
            bCheck = False
            For lCount2 = 6 To 15
                If mPlayers(lCount).PlayerID = intDepthChart(lCount2) Then bCheck = True
            Next lCount2
            If bCheck Then
                lTempDepth(lSpot) = mPlayers(lCount).PlayerID
                lSpot += 1
            End If
        Next lCount
        For lCount = 6 To 15
            intDepthChart(lCount) = lTempDepth(lCount - 5)
        Next lCount
    End Sub
    ''' <summary>
    ''' Publishes the chart to the team and sets each charted player's SubOut and Depth flags in
    ''' PlayerList. It reads the players' stored Credits, not the adjusted scores in mPlayers, and
    ''' it uses the iRotation from the last Initialize.
    ''' </summary>
    Private Sub UpdateTeam(intTeam As Integer)
        Dim lCount As Integer, lCount2 As Integer, lSub As Integer, lSpot As Integer, lSpot2 As Integer
        ' SetDepthChart is called for all 15 slots, zeros included, so the team's stored chart is
        ' fully replaced.
        For lCount = 1 To 15
            TeamList.Item(intTeam).SetDepthChart(intDepthChart(lCount), lCount)
            If intDepthChart(lCount) > 0 Then
                With PlayerList.Item(intDepthChart(lCount))
                    ' SubOut steps down as Credits rises, in bands from 80 below 50 credits to 45
                    ' at 1600 or more. The upper-bound test in each ElseIf is already implied by
                    ' the branch before it.
                    If .Credits >= 1600 Then
                        .SubOut = 45
                    ElseIf .Credits >= 1250 And .Credits < 1600 Then
                        .SubOut = 50
                    ElseIf .Credits >= 1085 And .Credits < 1250 Then
                        .SubOut = 55
                    ElseIf .Credits >= 930 And .Credits < 1085 Then
                        .SubOut = 60
                    ElseIf .Credits >= 500 And .Credits < 930 Then
                        .SubOut = 65
                    ElseIf .Credits >= 150 And .Credits < 500 Then
                        .SubOut = 70
                    ElseIf .Credits >= 50 And .Credits < 150 Then
                        .SubOut = 75
                    Else
                        .SubOut = 80
                    End If
                    ' Rotation then shifts SubOut: 9+ adds 10, 7-8 adds 5, 5-6 adds nothing, 3-4
                    ' subtracts 5 and below 3 subtracts 10. Starters in slots 1-5 are also capped,
                    ' at 75, 70, 65, 60 or 55 in the same order. For example, Credits 1000 gives
                    ' 60, and rotation 9 makes it 70, which is under the starter cap of 75.
                    If iRotation >= 9 Then
                        .SubOut = .SubOut + 10
                        If lCount <= 5 And .SubOut > 75 Then .SubOut = 75
                    ElseIf iRotation >= 7 Then
                        .SubOut = .SubOut + 5
                        If lCount <= 5 And .SubOut > 70 Then .SubOut = 70
                    ElseIf iRotation >= 5 Then
                        If lCount <= 5 And .SubOut > 65 Then .SubOut = 65
                    ElseIf iRotation >= 3 Then
                        .SubOut = .SubOut - 5
                        If lCount <= 5 And .SubOut > 60 Then .SubOut = 60
                    Else
                        .SubOut = .SubOut - 10
                        If lCount <= 5 And .SubOut > 55 Then .SubOut = 55
                    End If
                    ' The final range is 45-85 for everyone. For example, a bench player with 40
                    ' credits at rotation 9 reaches 90 and is cut to 85.
                    If .SubOut > 85 Then
                        .SubOut = 85
                    ElseIf .SubOut < 45 Then
                        .SubOut = 45
                    End If
                End With
            End If
        Next lCount
        'Update depth chart booleans to match
        For lCount = 1 To 15
            ' Flags are only ever set to True here and never cleared, so a player keeps every
            ' position flag gained in earlier builds. A starter's slot sets the flag for that
            ' spot, and then the natural position adds more flags by size or skill thresholds.
            If TeamList.Item(intTeam).GetDepthChart(lCount) > 0 Then
                With PlayerList.Item(TeamList.Item(intTeam).GetDepthChart(lCount))
                    If lCount = 1 Then
                        .DepthPG = True
                    ElseIf lCount = 2 Then
                        .DepthSG = True
                    ElseIf lCount = 3 Then
                        .DepthSF = True
                    ElseIf lCount = 4 Then
                        .DepthPF = True
                    ElseIf lCount = 5 Then
                        .DepthC = True
                    End If
                    ' Thresholds by position: 1 adds SG at Height 72+. 2 adds PG at Handling 45+
                    ' and SF at Height 77+. 3 with Height up to 78 adds SG at FGJ 38+ and PG at
                    ' Handling 60+, while a taller 3 adds PF at Weight 215+. 4 adds SF up to
                    ' Height 79 and C above that. 5 adds PF when Height is under 84 and Weight is
                    ' at most 280.
                    If .Position = 1 Then
                        .DepthPG = True
                        If .Height >= 72 Then .DepthSG = True
                    ElseIf .Position = 2 Then
                        .DepthSG = True
                        If .GetHandling(1) >= 45 Then .DepthPG = True
                        If .Height >= 77 Then .DepthSF = True
                    ElseIf .Position = 3 Then
                        .DepthSF = True
                        If .Height <= 78 Then
                            If .GetFGJ(1) >= 38 Then .DepthSG = True
                            If .GetHandling(1) >= 60 Then .DepthPG = True
                        Else 'Goes Down
                            If .Weight >= 215 Then .DepthPF = True
                        End If
                    ElseIf .Position = 4 Then
                        .DepthPF = True
                        If .Height <= 79 Then
                            .DepthSF = True
                        Else
                            .DepthC = True
                        End If
                    ElseIf .Position = 5 Then
                        .DepthC = True
                        If .Height < 84 And .Weight <= 280 Then .DepthPF = True
                    End If
                End With
            End If
        Next lCount
        'Confirm backup point guard
        lSub = 0
        ' Counts bench players who can cover PG: natural PGs or PG-flagged players who are not
        ' redshirted and have an InjuryID below 55.
        For lCount = 6 To 15
            If TeamList.Item(intTeam).GetDepthChart(lCount) > 0 Then
                If (PlayerList.Item(TeamList.Item(intTeam).GetDepthChart(lCount)).Position = 1 Or PlayerList.Item(TeamList.Item(intTeam).GetDepthChart(lCount)).DepthPG) And PlayerList.Item(TeamList.Item(intTeam).GetDepthChart(lCount)).Redshirt = False And PlayerList.Item(TeamList.Item(intTeam).GetDepthChart(lCount)).InjuryID < 55 Then lSub += 1
            End If
        Next lCount
        ' When none is found, the loop runs 2 - 0 = 2 rounds. Each round flags the bench player
        ' with the highest Handling among those not at position 1, not yet PG-flagged and at
        ' Position 3 or lower. Flagging in round one removes that player from round two, so up to
        ' two cover players result.
        If lSub < 1 Then
            For lCount = 1 To 2 - lSub
                lSpot = 0
                lSpot2 = 0
                ' The strict greater-than test starting from 0 means a value of 0 never qualifies,
                ' and ties go to the earlier bench slot; the same holds for the four searches
                ' below.
                For lCount2 = 6 To 15
                    If TeamList.Item(intTeam).GetDepthChart(lCount2) > 0 Then
                        If PlayerList.Item(TeamList.Item(intTeam).GetDepthChart(lCount2)).Position <> 1 _
                        And PlayerList.Item(TeamList.Item(intTeam).GetDepthChart(lCount2)).DepthPG = False _
                        And PlayerList.Item(TeamList.Item(intTeam).GetDepthChart(lCount2)).Redshirt = False _
                        And PlayerList.Item(TeamList.Item(intTeam).GetDepthChart(lCount2)).InjuryID < 55 _
                        And PlayerList.Item(TeamList.Item(intTeam).GetDepthChart(lCount2)).GetHandling(1) > lSpot _
                        And PlayerList.Item(TeamList.Item(intTeam).GetDepthChart(lCount2)).Position <= 3 Then
                            lSpot = PlayerList.Item(TeamList.Item(intTeam).GetDepthChart(lCount2)).GetHandling(1)
                            lSpot2 = PlayerList.Item(TeamList.Item(intTeam).GetDepthChart(lCount2)).PlayerID
                        End If
                    End If
                Next lCount2
                If lSpot2 > 0 Then PlayerList.Item(lSpot2).DepthPG = True
            Next lCount
        End If
        'Confirm backup shooting guard
        lSub = 0
        For lCount = 6 To 15
            If TeamList.Item(intTeam).GetDepthChart(lCount) > 0 Then
                If (PlayerList.Item(TeamList.Item(intTeam).GetDepthChart(lCount)).Position = 2 Or PlayerList.Item(TeamList.Item(intTeam).GetDepthChart(lCount)).DepthSG) And PlayerList.Item(TeamList.Item(intTeam).GetDepthChart(lCount)).Redshirt = False And PlayerList.Item(TeamList.Item(intTeam).GetDepthChart(lCount)).InjuryID < 55 Then lSub += 1
            End If
        Next lCount
        If lSub < 1 Then
            For lCount = 1 To 2 - lSub
                lSpot = 0
                lSpot2 = 0
                For lCount2 = 6 To 15
                    If TeamList.Item(intTeam).GetDepthChart(lCount2) > 0 Then
                        ' SG cover comes from players below Position 4 other than 2, chosen by
                        ' Scoring, with the same two rounds as for PG.
                        If PlayerList.Item(TeamList.Item(intTeam).GetDepthChart(lCount2)).Position <> 2 _
                        And PlayerList.Item(TeamList.Item(intTeam).GetDepthChart(lCount2)).Position < 4 _
                        And PlayerList.Item(TeamList.Item(intTeam).GetDepthChart(lCount2)).DepthSG = False _
                        And PlayerList.Item(TeamList.Item(intTeam).GetDepthChart(lCount2)).Redshirt = False _
                        And PlayerList.Item(TeamList.Item(intTeam).GetDepthChart(lCount2)).InjuryID < 55 _
                        And PlayerList.Item(TeamList.Item(intTeam).GetDepthChart(lCount2)).GetScoring(1) > lSpot Then
                            lSpot = PlayerList.Item(TeamList.Item(intTeam).GetDepthChart(lCount2)).GetScoring(1)
                            lSpot2 = PlayerList.Item(TeamList.Item(intTeam).GetDepthChart(lCount2)).PlayerID
                        End If
                    End If
                Next lCount2
                If lSpot2 > 0 Then PlayerList.Item(lSpot2).DepthSG = True
            Next lCount
        End If
        'Confirm backup small forward
        lSub = 0
        For lCount = 6 To 15
            If TeamList.Item(intTeam).GetDepthChart(lCount) > 0 Then
                If (PlayerList.Item(TeamList.Item(intTeam).GetDepthChart(lCount)).Position = 3 Or PlayerList.Item(TeamList.Item(intTeam).GetDepthChart(lCount)).DepthSF) And PlayerList.Item(TeamList.Item(intTeam).GetDepthChart(lCount)).Redshirt = False And PlayerList.Item(TeamList.Item(intTeam).GetDepthChart(lCount)).InjuryID < 55 Then lSub += 1
            End If
        Next lCount
        If lSub < 1 Then
            For lCount = 1 To 2 - lSub
                lSpot = 0
                lSpot2 = 0
                For lCount2 = 6 To 15
                    If TeamList.Item(intTeam).GetDepthChart(lCount2) > 0 Then
                        ' SF cover excludes Positions 1 and 3 and is chosen by Scoring.
                        If PlayerList.Item(TeamList.Item(intTeam).GetDepthChart(lCount2)).Position <> 3 _
                        And PlayerList.Item(TeamList.Item(intTeam).GetDepthChart(lCount2)).Position <> 1 _
                        And PlayerList.Item(TeamList.Item(intTeam).GetDepthChart(lCount2)).DepthSF = False _
                        And PlayerList.Item(TeamList.Item(intTeam).GetDepthChart(lCount2)).Redshirt = False _
                        And PlayerList.Item(TeamList.Item(intTeam).GetDepthChart(lCount2)).InjuryID < 55 _
                        And PlayerList.Item(TeamList.Item(intTeam).GetDepthChart(lCount2)).GetScoring(1) > lSpot Then
                            lSpot = PlayerList.Item(TeamList.Item(intTeam).GetDepthChart(lCount2)).GetScoring(1)
                            lSpot2 = PlayerList.Item(TeamList.Item(intTeam).GetDepthChart(lCount2)).PlayerID
                        End If
                    End If
                Next lCount2
                If lSpot2 > 0 Then PlayerList.Item(lSpot2).DepthSF = True
            Next lCount
        End If
        'Confirm backup power forward
        lSub = 0
        For lCount = 6 To 15
            If TeamList.Item(intTeam).GetDepthChart(lCount) > 0 Then
                If (PlayerList.Item(TeamList.Item(intTeam).GetDepthChart(lCount)).Position = 4 Or PlayerList.Item(TeamList.Item(intTeam).GetDepthChart(lCount)).DepthPF) And PlayerList.Item(TeamList.Item(intTeam).GetDepthChart(lCount)).Redshirt = False And PlayerList.Item(TeamList.Item(intTeam).GetDepthChart(lCount)).InjuryID < 55 Then lSub += 1
            End If
        Next lCount
        If lSub < 1 Then
            For lCount = 1 To 2 - lSub
                lSpot = 0
                lSpot2 = 0
                For lCount2 = 6 To 15
                    If TeamList.Item(intTeam).GetDepthChart(lCount2) > 0 Then
                        ' PF cover takes a Position above 2 other than 4, chosen by Scoring.
                        If PlayerList.Item(TeamList.Item(intTeam).GetDepthChart(lCount2)).Position <> 4 _
                        And PlayerList.Item(TeamList.Item(intTeam).GetDepthChart(lCount2)).Position > 2 _
                        And PlayerList.Item(TeamList.Item(intTeam).GetDepthChart(lCount2)).DepthPF = False _
                        And PlayerList.Item(TeamList.Item(intTeam).GetDepthChart(lCount2)).Redshirt = False _
                        And PlayerList.Item(TeamList.Item(intTeam).GetDepthChart(lCount2)).InjuryID < 55 _
                        And PlayerList.Item(TeamList.Item(intTeam).GetDepthChart(lCount2)).GetScoring(1) > lSpot Then
                            lSpot = PlayerList.Item(TeamList.Item(intTeam).GetDepthChart(lCount2)).GetScoring(1)
                            lSpot2 = PlayerList.Item(TeamList.Item(intTeam).GetDepthChart(lCount2)).PlayerID
                        End If
                    End If
                Next lCount2
                If lSpot2 > 0 Then PlayerList.Item(lSpot2).DepthPF = True
            Next lCount
        End If
        'Confirm backup center
        lSub = 0
        For lCount = 6 To 15
            If TeamList.Item(intTeam).GetDepthChart(lCount) > 0 Then
                If (PlayerList.Item(TeamList.Item(intTeam).GetDepthChart(lCount)).Position = 5 Or PlayerList.Item(TeamList.Item(intTeam).GetDepthChart(lCount)).DepthC) And PlayerList.Item(TeamList.Item(intTeam).GetDepthChart(lCount)).Redshirt = False And PlayerList.Item(TeamList.Item(intTeam).GetDepthChart(lCount)).InjuryID < 55 Then lSub += 1
            End If
        Next lCount
        If lSub < 1 Then
            For lCount = 1 To 2 - lSub
                lSpot = 0
                lSpot2 = 0
                For lCount2 = 6 To 15
                    If TeamList.Item(intTeam).GetDepthChart(lCount2) > 0 Then
                        ' C cover takes a Position 4 player or anyone with Height 81 or more,
                        ' chosen by Scoring.
                        If (PlayerList.Item(TeamList.Item(intTeam).GetDepthChart(lCount2)).Position = 4 Or PlayerList.Item(TeamList.Item(intTeam).GetDepthChart(lCount2)).Height >= 81) _
                        And PlayerList.Item(TeamList.Item(intTeam).GetDepthChart(lCount2)).Redshirt = False _
                        And PlayerList.Item(TeamList.Item(intTeam).GetDepthChart(lCount2)).InjuryID < 55 _
                        And PlayerList.Item(TeamList.Item(intTeam).GetDepthChart(lCount2)).GetScoring(1) > lSpot Then
                            lSpot = PlayerList.Item(TeamList.Item(intTeam).GetDepthChart(lCount2)).GetScoring(1)
                            lSpot2 = PlayerList.Item(TeamList.Item(intTeam).GetDepthChart(lCount2)).PlayerID
                        End If
                    End If
                Next lCount2
                If lSpot2 > 0 Then PlayerList.Item(lSpot2).DepthC = True
            Next lCount
        End If

    End Sub
    ''' <summary>
    ''' Rebuilds the team's substitution matrix, whose cells are indexed by position row 1-5 and
    ''' column 1-22 and hold player IDs. Columns 1-20 are time blocks, and the minute counts below
    ''' use them at 2 minutes each. Columns 21 and 22 are filled last. The method reads only the
    ''' team's stored depth chart and PlayerList, so it needs UpdateTeam to have run for the current
    ''' chart.
    ''' </summary>
    Public Sub UpdateSubMatrix(intTeam As Integer)
        Dim lCount As Integer, lCount2 As Integer, lCount3 As Integer, lCount4 As Integer, lMinutes As Integer, lTemp As Integer, bCheck As Boolean, lNumPlayers As Integer
        Dim cTeam As clsTeam = TeamList.Item(intTeam)
        ' Clears all 5 x 22 cells to 0, and every later pass treats 0 as a free cell.
        For lCount = 1 To 5
            For lCount2 = 1 To 22
                cTeam.SetSubMatrix(0, lCount, lCount2)
            Next lCount2
        Next lCount
        ' lNumPlayers counts chart entries that are not redshirted and have an InjuryID below 55.
        ' Later loops use it as a count of chart slots from the top.
        lNumPlayers = 0
        For lCount = 1 To 15
            If cTeam.GetDepthChart(lCount) > 0 Then
                If Not PlayerList.Item(cTeam.GetDepthChart(lCount)).Redshirt And PlayerList.Item(cTeam.GetDepthChart(lCount)).InjuryID < 55 Then lNumPlayers += 1
            End If
        Next lCount
        'First assign time for 5 starters
        If cTeam.GetDepthChart(1) > 0 Then AssignTime(intTeam, cTeam.GetDepthChart(1), 1)
        ' Each starter is written into the row of the slot they hold, so AssignTime never competes
        ' for a row. The cells it leaves at 0 are that starter's rest blocks.
        If cTeam.GetDepthChart(2) > 0 Then AssignTime(intTeam, cTeam.GetDepthChart(2), 2)
        If cTeam.GetDepthChart(3) > 0 Then AssignTime(intTeam, cTeam.GetDepthChart(3), 3)
        If cTeam.GetDepthChart(4) > 0 Then AssignTime(intTeam, cTeam.GetDepthChart(4), 4)
        If cTeam.GetDepthChart(5) > 0 Then AssignTime(intTeam, cTeam.GetDepthChart(5), 5)
        ' Bench players from slot 6 up to slot 12, or up to the last counted player if there are
        ' fewer, get planned minutes. Lower slots only get leftovers in the passes that follow.
        If lNumPlayers > 12 Then
            lTemp = 12
        Else
            lTemp = lNumPlayers
        End If
        'Then assign minimum time in possible positions for other players
        For lCount = 6 To lTemp 'Must be at least 6 because starters are assigned first
            If cTeam.GetDepthChart(lCount) > 0 Then
                ' Bench minutes come from MinToPlay with bStarter False, using the player's stored
                ' Credits.
                lMinutes = MinToPlay(intTeam, PlayerList.Item(cTeam.GetDepthChart(lCount)).Credits, False)
                ' Planned minutes first go into free cells of the player's natural position row, 2
                ' minutes per cell, across columns 1 to 20, until the count runs out. For example,
                ' 12 minutes fill the first 6 free cells in that row.
                For lCount2 = 1 To 20
                    If cTeam.GetSubMatrix(PlayerList.Item(cTeam.GetDepthChart(lCount)).Position, lCount2) = 0 _
                    And lMinutes > 0 Then
                        cTeam.SetSubMatrix(PlayerList.Item(cTeam.GetDepthChart(lCount)).PlayerID, PlayerList.Item(cTeam.GetDepthChart(lCount)).Position, lCount2)
                        lMinutes -= 2
                    End If
                Next lCount2
                ' Any remaining minutes spill into each flagged row in PG to C order, skipping
                ' columns where the player already sits in some row. Within this pass a player is
                ' therefore never in two rows of one column.
                If PlayerList.Item(cTeam.GetDepthChart(lCount)).DepthPG Then
                    For lCount2 = 1 To 20
                        If cTeam.GetSubMatrix(1, lCount2) = 0 _
                        And lMinutes > 0 Then
                            bCheck = True
                            For lCount3 = 1 To 5
                                If cTeam.GetSubMatrix(lCount3, lCount2) = PlayerList.Item(cTeam.GetDepthChart(lCount)).PlayerID Then bCheck = False
                            Next lCount3
                            If bCheck = True Then
                                cTeam.SetSubMatrix(PlayerList.Item(cTeam.GetDepthChart(lCount)).PlayerID, 1, lCount2)
                                lMinutes -= 2
                            End If
                        End If
                    Next lCount2
                End If
                If PlayerList.Item(cTeam.GetDepthChart(lCount)).DepthSG Then
                    For lCount2 = 1 To 20
                        If cTeam.GetSubMatrix(2, lCount2) = 0 _
                        And lMinutes > 0 Then
                            bCheck = True
                            For lCount3 = 1 To 5
                                If cTeam.GetSubMatrix(lCount3, lCount2) = PlayerList.Item(cTeam.GetDepthChart(lCount)).PlayerID Then bCheck = False
                            Next lCount3
                            If bCheck = True Then
                                cTeam.SetSubMatrix(PlayerList.Item(cTeam.GetDepthChart(lCount)).PlayerID, 2, lCount2)
                                lMinutes -= 2
                            End If
                        End If
                    Next lCount2
                End If
                If PlayerList.Item(cTeam.GetDepthChart(lCount)).DepthSF Then
                    For lCount2 = 1 To 20
                        If cTeam.GetSubMatrix(3, lCount2) = 0 _
                        And lMinutes > 0 Then
                            bCheck = True
                            For lCount3 = 1 To 5
                                If cTeam.GetSubMatrix(lCount3, lCount2) = PlayerList.Item(cTeam.GetDepthChart(lCount)).PlayerID Then bCheck = False
                            Next lCount3
                            If bCheck = True Then
                                cTeam.SetSubMatrix(PlayerList.Item(cTeam.GetDepthChart(lCount)).PlayerID, 3, lCount2)
                                lMinutes -= 2
                            End If
                        End If
                    Next lCount2
                End If
                If PlayerList.Item(cTeam.GetDepthChart(lCount)).DepthPF Then
                    For lCount2 = 1 To 20
                        If cTeam.GetSubMatrix(4, lCount2) = 0 _
                        And lMinutes > 0 Then
                            bCheck = True
                            For lCount3 = 1 To 5
                                If cTeam.GetSubMatrix(lCount3, lCount2) = PlayerList.Item(cTeam.GetDepthChart(lCount)).PlayerID Then bCheck = False
                            Next lCount3
                            If bCheck = True Then
                                cTeam.SetSubMatrix(PlayerList.Item(cTeam.GetDepthChart(lCount)).PlayerID, 4, lCount2)
                                lMinutes -= 2
                            End If
                        End If
                    Next lCount2
                End If
                If PlayerList.Item(cTeam.GetDepthChart(lCount)).DepthC Then
                    For lCount2 = 1 To 20
                        If cTeam.GetSubMatrix(5, lCount2) = 0 _
                        And lMinutes > 0 Then
                            bCheck = True
                            For lCount3 = 1 To 5
                                If cTeam.GetSubMatrix(lCount3, lCount2) = PlayerList.Item(cTeam.GetDepthChart(lCount)).PlayerID Then bCheck = False
                            Next lCount3
                            If bCheck = True Then
                                cTeam.SetSubMatrix(PlayerList.Item(cTeam.GetDepthChart(lCount)).PlayerID, 5, lCount2)
                                lMinutes -= 2
                            End If
                        End If
                    Next lCount2
                End If
            End If
        Next lCount
        'Then fill in the rest
        For lCount = 1 To 5
            ' Every cell still at 0 in columns 1-20 gets the highest-charted player among the
            ' first lNumPlayers slots who is flagged for that row and not already in that column.
            ' Rows are handled from PG onward, so earlier rows get first pick, and a cell stays 0
            ' if nobody qualifies.
            For lCount2 = 1 To 20
                If cTeam.GetSubMatrix(lCount, lCount2) = 0 Then
                    For lCount3 = 1 To lNumPlayers
                        If cTeam.GetDepthChart(lCount3) > 0 Then
                            bCheck = False
                            If lCount = 1 And PlayerList.Item(cTeam.GetDepthChart(lCount3)).DepthPG Then
                                bCheck = True
                            ElseIf lCount = 2 And PlayerList.Item(cTeam.GetDepthChart(lCount3)).DepthSG Then
                                bCheck = True
                            ElseIf lCount = 3 And PlayerList.Item(cTeam.GetDepthChart(lCount3)).DepthSF Then
                                bCheck = True
                            ElseIf lCount = 4 And PlayerList.Item(cTeam.GetDepthChart(lCount3)).DepthPF Then
                                bCheck = True
                            ElseIf lCount = 5 And PlayerList.Item(cTeam.GetDepthChart(lCount3)).DepthC Then
                                bCheck = True
                            End If
                            If bCheck Then
                                For lCount4 = 1 To 5
                                    If cTeam.GetSubMatrix(lCount4, lCount2) = cTeam.GetDepthChart(lCount3) Then bCheck = False
                                Next lCount4
                                If bCheck Then
                                    cTeam.SetSubMatrix(cTeam.GetDepthChart(lCount3), lCount, lCount2)
                                    ' Setting lCount3 to lNumPlayers ends the scan after the first
                                    ' placement.
                                    lCount3 = lNumPlayers
                                End If
                            End If
                        End If
                    Next lCount3
                End If
            Next lCount2
        Next lCount
        'Bench positions
        For lCount = 1 To 5
            ' Column 21 of each row copies that row's entry in column 1.
            cTeam.SetSubMatrix(cTeam.GetSubMatrix(lCount, 1), lCount, 21)
        Next lCount
        'Insert Backup5-1 into the bench positions if they are playing the position
        For lCount = lNumPlayers To 1 Step -1
            ' Column 22 is filled by walking the chart from the last counted slot up to slot 1, so
            ' lower-ranked players claim it first. A player takes the natural position's cell if
            ' it is free, otherwise the first flagged row whose cell is free. Each player is
            ' placed at most once, because the flag loop stops at the first placement.
            If cTeam.GetDepthChart(lCount) > 0 Then
                If cTeam.GetSubMatrix(PlayerList.Item(cTeam.GetDepthChart(lCount)).Position, 22) = 0 Then
                    cTeam.SetSubMatrix(cTeam.GetDepthChart(lCount), PlayerList.Item(cTeam.GetDepthChart(lCount)).Position, 22)
                Else
                    For lCount2 = 1 To 5
                        If lCount2 = 1 And PlayerList.Item(cTeam.GetDepthChart(lCount)).DepthPG Then
                            If cTeam.GetSubMatrix(lCount2, 22) = 0 Then
                                cTeam.SetSubMatrix(cTeam.GetDepthChart(lCount), lCount2, 22)
                                lCount2 = 5
                            End If
                        ElseIf lCount2 = 2 And PlayerList.Item(cTeam.GetDepthChart(lCount)).DepthSG Then
                            If cTeam.GetSubMatrix(lCount2, 22) = 0 Then
                                cTeam.SetSubMatrix(cTeam.GetDepthChart(lCount), lCount2, 22)
                                lCount2 = 5
                            End If
                        ElseIf lCount2 = 3 And PlayerList.Item(cTeam.GetDepthChart(lCount)).DepthSF Then
                            If cTeam.GetSubMatrix(lCount2, 22) = 0 Then
                                cTeam.SetSubMatrix(cTeam.GetDepthChart(lCount), lCount2, 22)
                                lCount2 = 5
                            End If
                        ElseIf lCount2 = 4 And PlayerList.Item(cTeam.GetDepthChart(lCount)).DepthPF Then
                            If cTeam.GetSubMatrix(lCount2, 22) = 0 Then
                                cTeam.SetSubMatrix(cTeam.GetDepthChart(lCount), lCount2, 22)
                                lCount2 = 5
                            End If
                        ElseIf lCount2 = 5 And PlayerList.Item(cTeam.GetDepthChart(lCount)).DepthC Then
                            If cTeam.GetSubMatrix(lCount2, 22) = 0 Then
                                cTeam.SetSubMatrix(cTeam.GetDepthChart(lCount), lCount2, 22)
                                lCount2 = 5
                            End If
                        End If
                    Next lCount2
                End If
            End If
        Next lCount
        'Finally go through and assign a player at each open spot, even if they aren't qualified
        For lCount = 1 To 5
            ' Any row still without a column 22 entry takes the lowest-charted player not yet in
            ' column 22, ignoring flags. Setting lCount2 to 1 ends the Step -1 loop.
            If cTeam.GetSubMatrix(lCount, 22) = 0 Then
                For lCount2 = lNumPlayers To 1 Step -1
                    If cTeam.GetDepthChart(lCount2) > 0 Then
                        bCheck = True
                        For lCount3 = 1 To 5
                            If cTeam.GetSubMatrix(lCount3, 22) = cTeam.GetDepthChart(lCount2) Then bCheck = False
                        Next lCount3
                        If bCheck Then
                            cTeam.SetSubMatrix(cTeam.GetDepthChart(lCount2), lCount, 22)
                            lCount2 = 1
                        End If
                    End If
                Next lCount2
            End If
        Next lCount
    End Sub
    ''' <summary>
    ''' Writes a starter's minutes into row intSpot of the matrix, and only into cells that are
    ''' still 0. The minute count from MinToPlay picks a pattern that leaves (40 - minutes) / 2
    ''' columns empty. For example, 32 minutes leaves columns 5, 10, 16 and 17 free for bench
    ''' players.
    ''' </summary>
    Private Sub AssignTime(intTeam As Integer, intPlayer As Integer, intSpot As Integer)
        Dim lCount As Integer, lMinutes As Integer, lTemp As Integer
        lMinutes = MinToPlay(intTeam, PlayerList.Item(intPlayer).Credits, True)
        If lMinutes = 40 Then
            For lCount = 1 To 20
                If TeamList.Item(intTeam).GetSubMatrix(intSpot, lCount) = 0 Then
                    TeamList.Item(intTeam).SetSubMatrix(intPlayer, intSpot, lCount)
                End If
            Next lCount
        ElseIf lMinutes = 38 Then
            ' For 38, 36 and 34 minutes, RandomRange picks one of three rest patterns so that when
            ' the starter sits varies between builds. For 24 minutes it picks one of two.
            lTemp = RandomRange(1, 3)
            If lTemp = 1 Then
                For lCount = 1 To 20
                    If lCount <> 16 Then
                        If TeamList.Item(intTeam).GetSubMatrix(intSpot, lCount) = 0 Then
                            TeamList.Item(intTeam).SetSubMatrix(intPlayer, intSpot, lCount)
                        End If
                    End If
                Next lCount
            ElseIf lTemp = 2 Then
                For lCount = 1 To 20
                    If lCount <> 17 Then
                        If TeamList.Item(intTeam).GetSubMatrix(intSpot, lCount) = 0 Then
                            TeamList.Item(intTeam).SetSubMatrix(intPlayer, intSpot, lCount)
                        End If
                    End If
                Next lCount
            ElseIf lTemp = 3 Then
                For lCount = 1 To 20
                    If lCount <> 18 Then
                        If TeamList.Item(intTeam).GetSubMatrix(intSpot, lCount) = 0 Then
                            TeamList.Item(intTeam).SetSubMatrix(intPlayer, intSpot, lCount)
                        End If
                    End If
                Next lCount
            End If
        ElseIf lMinutes = 36 Then
            lTemp = RandomRange(1, 3)
            If lTemp = 1 Then
                For lCount = 1 To 20
                    If lCount <> 7 And lCount <> 16 Then
                        If TeamList.Item(intTeam).GetSubMatrix(intSpot, lCount) = 0 Then
                            TeamList.Item(intTeam).SetSubMatrix(intPlayer, intSpot, lCount)
                        End If
                    End If
                Next lCount
            ElseIf lTemp = 2 Then
                For lCount = 1 To 20
                    If lCount <> 6 And lCount <> 15 Then
                        If TeamList.Item(intTeam).GetSubMatrix(intSpot, lCount) = 0 Then
                            TeamList.Item(intTeam).SetSubMatrix(intPlayer, intSpot, lCount)
                        End If
                    End If
                Next lCount
            ElseIf lTemp = 3 Then
                For lCount = 1 To 20
                    If lCount <> 8 And lCount <> 17 Then
                        If TeamList.Item(intTeam).GetSubMatrix(intSpot, lCount) = 0 Then
                            TeamList.Item(intTeam).SetSubMatrix(intPlayer, intSpot, lCount)
                        End If
                    End If
                Next lCount
            End If
        ElseIf lMinutes = 34 Then
            lTemp = RandomRange(1, 3)
            If lTemp = 1 Then
                For lCount = 1 To 20
                    If lCount <> 5 And lCount <> 6 And lCount <> 16 Then
                        If TeamList.Item(intTeam).GetSubMatrix(intSpot, lCount) = 0 Then
                            TeamList.Item(intTeam).SetSubMatrix(intPlayer, intSpot, lCount)
                        End If
                    End If
                Next lCount
            ElseIf lTemp = 2 Then
                For lCount = 1 To 20
                    If lCount <> 5 And lCount <> 15 And lCount <> 16 Then
                        If TeamList.Item(intTeam).GetSubMatrix(intSpot, lCount) = 0 Then
                            TeamList.Item(intTeam).SetSubMatrix(intPlayer, intSpot, lCount)
                        End If
                    End If
                Next lCount
            ElseIf lTemp = 3 Then
                For lCount = 1 To 20
                    If lCount <> 5 And lCount <> 10 And lCount <> 15 Then
                        If TeamList.Item(intTeam).GetSubMatrix(intSpot, lCount) = 0 Then
                            TeamList.Item(intTeam).SetSubMatrix(intPlayer, intSpot, lCount)
                        End If
                    End If
                Next lCount
            End If
        ElseIf lMinutes = 32 Then
            For lCount = 1 To 20
                If lCount <> 5 And lCount <> 10 And lCount <> 16 And lCount <> 17 Then
                    If TeamList.Item(intTeam).GetSubMatrix(intSpot, lCount) = 0 Then
                        TeamList.Item(intTeam).SetSubMatrix(intPlayer, intSpot, lCount)
                    End If
                End If
            Next lCount
        ElseIf lMinutes = 30 Then
            For lCount = 1 To 20
                If lCount <> 4 And lCount <> 5 And lCount <> 10 And lCount <> 14 And lCount <> 18 Then
                    If TeamList.Item(intTeam).GetSubMatrix(intSpot, lCount) = 0 Then
                        TeamList.Item(intTeam).SetSubMatrix(intPlayer, intSpot, lCount)
                    End If
                End If
            Next lCount
        ElseIf lMinutes = 28 Then
            For lCount = 1 To 20
                If lCount <> 6 And lCount <> 7 And lCount <> 8 And lCount <> 16 And lCount <> 17 And lCount <> 18 Then
                    If TeamList.Item(intTeam).GetSubMatrix(intSpot, lCount) = 0 Then
                        TeamList.Item(intTeam).SetSubMatrix(intPlayer, intSpot, lCount)
                    End If
                End If
            Next lCount
        ElseIf lMinutes = 26 Then
            For lCount = 1 To 20
                If lCount <> 5 And lCount <> 6 And lCount <> 9 And lCount <> 10 And lCount <> 14 And lCount <> 17 And lCount <> 18 Then
                    If TeamList.Item(intTeam).GetSubMatrix(intSpot, lCount) = 0 Then
                        TeamList.Item(intTeam).SetSubMatrix(intPlayer, intSpot, lCount)
                    End If
                End If
            Next lCount
        ElseIf lMinutes = 24 Then
            lTemp = RandomRange(1, 2)
            If lTemp = 1 Then
                For lCount = 1 To 20
                    If lCount <> 4 And lCount <> 5 And lCount <> 6 And lCount <> 7 And lCount <> 14 And lCount <> 15 And lCount <> 16 And lCount <> 17 Then
                        If TeamList.Item(intTeam).GetSubMatrix(intSpot, lCount) = 0 Then
                            TeamList.Item(intTeam).SetSubMatrix(intPlayer, intSpot, lCount)
                        End If
                    End If
                Next lCount
            Else
                For lCount = 1 To 20
                    If lCount <> 5 And lCount <> 6 And lCount <> 9 And lCount <> 10 And lCount <> 15 And lCount <> 16 And lCount <> 17 And lCount <> 18 Then
                        If TeamList.Item(intTeam).GetSubMatrix(intSpot, lCount) = 0 Then
                            TeamList.Item(intTeam).SetSubMatrix(intPlayer, intSpot, lCount)
                        End If
                    End If
                Next lCount
            End If
        ElseIf lMinutes = 20 Then
            For lCount = 1 To 20
                If lCount <> 4 And lCount <> 5 And lCount <> 6 And lCount <> 9 And lCount <> 10 And lCount <> 13 And lCount <> 14 And lCount <> 15 And lCount <> 18 And lCount <> 19 Then
                    If TeamList.Item(intTeam).GetSubMatrix(intSpot, lCount) = 0 Then
                        TeamList.Item(intTeam).SetSubMatrix(intPlayer, intSpot, lCount)
                    End If
                End If
            Next lCount
        ElseIf lMinutes = 16 Then
            ' From 16 minutes down, the test lists the columns to play rather than the ones to
            ' skip. For example, 8 minutes plays columns 1, 2, 11 and 12.
            For lCount = 1 To 20
                If (lCount = 1 Or lCount = 2 Or lCount = 7 Or lCount = 8 Or lCount = 11 Or lCount = 12 Or lCount = 17 Or lCount = 18) Then
                    If TeamList.Item(intTeam).GetSubMatrix(intSpot, lCount) = 0 Then
                        TeamList.Item(intTeam).SetSubMatrix(intPlayer, intSpot, lCount)
                    End If
                End If
            Next lCount
        ElseIf lMinutes = 12 Then
            For lCount = 1 To 20
                If (lCount = 1 Or lCount = 2 Or lCount = 3 Or lCount = 11 Or lCount = 12 Or lCount = 13) Then
                    If TeamList.Item(intTeam).GetSubMatrix(intSpot, lCount) = 0 Then
                        TeamList.Item(intTeam).SetSubMatrix(intPlayer, intSpot, lCount)
                    End If
                End If
            Next lCount
        ElseIf lMinutes = 8 Then
            For lCount = 1 To 20
                If (lCount = 1 Or lCount = 2 Or lCount = 11 Or lCount = 12) Then
                    If TeamList.Item(intTeam).GetSubMatrix(intSpot, lCount) = 0 Then
                        TeamList.Item(intTeam).SetSubMatrix(intPlayer, intSpot, lCount)
                    End If
                End If
            Next lCount
        ElseIf lMinutes = 4 Then
            For lCount = 1 To 20
                If (lCount = 1 Or lCount = 11) Then
                    If TeamList.Item(intTeam).GetSubMatrix(intSpot, lCount) = 0 Then
                        TeamList.Item(intTeam).SetSubMatrix(intPlayer, intSpot, lCount)
                    End If
                End If
            Next lCount
        End If
    End Sub
    ''' <summary>
    ''' Turns a player's credits into planned minutes for the sub matrix. Starters get 20-40 and
    ''' bench players 4-36, after the credits are scaled by prestige and the result is adjusted for
    ''' rotation. lCredits is passed ByVal, so the caller's value does not change.
    ''' </summary>
    Private Function MinToPlay(iTeam As Integer, lCredits As Integer, bStarter As Boolean) As Integer
        Dim lReturn As Integer = 0
        Dim lTemp As Double
        ' With P = CurrentPrestige + HistoricalPrestige, credits are scaled by 1 + (80 - P)/100
        ' when P is 80 or more, otherwise by 1 + (90 - P)/100, and Int then truncates. For
        ' example, P 100 gives 0.8 and P 50 gives 1.4, while P 79 gives 1.11 and P 80 gives
        ' exactly 1.0.
        If TeamList.Item(iTeam).CurrentPrestige + TeamList.Item(iTeam).HistoricalPrestige >= 80 Then
            lTemp = 1 + (80 - (TeamList.Item(iTeam).CurrentPrestige + TeamList.Item(iTeam).HistoricalPrestige)) / 100
            lCredits = Int(lCredits * lTemp)
        Else
            lTemp = 1 + (90 - (TeamList.Item(iTeam).CurrentPrestige + TeamList.Item(iTeam).HistoricalPrestige)) / 100
            lCredits = Int(lCredits * lTemp)
        End If
        ' Starter table: scaled credits up to 1600 give 36, for example 1300, and 2140 or more
        ' gives 40.
        If bStarter = True Then
            If lCredits <= 100 Then
                lReturn = 20
            ElseIf lCredits <= 150 Then
                lReturn = 24
            ElseIf lCredits <= 200 Then
                lReturn = 26
            ElseIf lCredits <= 250 Then
                lReturn = 28
            ElseIf lCredits <= 350 Then
                lReturn = 30
            ElseIf lCredits <= 500 Then
                lReturn = 32
            ElseIf lCredits <= 700 Then
                lReturn = 34
            ElseIf lCredits <= 1600 Then
                lReturn = 36
            ElseIf lCredits < 2140 Then
                lReturn = 38
            ElseIf lCredits >= 2140 Then
                lReturn = 40
            End If
            ' More rotation means fewer starter minutes: 9+ takes off 8, 7-8 takes 6, 5-6 takes 4
            ' and 3-4 takes 2. The floor of 20 then applies, so 24 at rotation 9 drops to 16 and
            ' is raised to 20. Credits 1000 at P 60 scale to 1300, give 36, and rotation 5 leaves
            ' 32.
            If iRotation >= 9 Then
                lReturn -= 8
            ElseIf iRotation >= 7 Then
                lReturn -= 6
            ElseIf iRotation >= 5 Then
                lReturn -= 4
            ElseIf iRotation >= 3 Then
                lReturn -= 2
            End If
            If lReturn < 20 Then lReturn = 20
        Else
            ' Bench table: minutes rise by 4 per 100 credits up to 24 at 600, then by 2 per 100,
            ' reaching 30 above 800.
            If lCredits <= 100 Then
                lReturn = 4
            ElseIf lCredits <= 200 Then
                lReturn = 8
            ElseIf lCredits <= 300 Then
                lReturn = 12
            ElseIf lCredits <= 400 Then
                lReturn = 16
            ElseIf lCredits <= 500 Then
                lReturn = 20
            ElseIf lCredits <= 600 Then
                lReturn = 24
            ElseIf lCredits <= 700 Then
                lReturn = 26
            ElseIf lCredits <= 800 Then
                lReturn = 28
            ElseIf lCredits > 800 Then
                lReturn = 30
            End If
            ' Rotation adds bench minutes the other way round: 9+ adds 6, 7-8 adds 4, 5-6 adds 2,
            ' and below 5 adds nothing. For example, credits 450 at P 90 scale by 0.9 to 405, give
            ' 20, and rotation 7 makes 24, which fills 12 cells.
            If iRotation >= 9 Then
                lReturn += 6
            ElseIf iRotation >= 7 Then
                lReturn += 4
            ElseIf iRotation >= 5 Then
                lReturn += 2
            ElseIf iRotation >= 3 Then
            End If
        End If
        MinToPlay = lReturn
    End Function

End Class
