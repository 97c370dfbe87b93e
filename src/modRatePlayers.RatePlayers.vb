Imports ElectricUI.Au.DataAccess

Partial Module modRatePlayers
    ''' <summary>
    ''' Two paths share this routine. When a team rates itself, every player it may view gets slots
    ''' 3 and 4 rewritten as the staff's skewed view of slots 1 and 2 (current and potential). When
    ''' it rates another team, only that roster is re-rated, then a ScoutReport row and an email are
    ''' written into the receiving coach's own database. ScoutedCredits and ScoutedPotential use
    ''' slot 1 only.
    ''' </summary>
    Public Sub RatePlayers(ByVal iRatingTeam As Integer, ByVal iTeamToRate As Integer)
        'This function takes a player's stats that is being analyzed by a specific
        'team and adds or removes the proper percentages from each stat based on
        'how well that team's coaches scout.  The result is what get's displayed
        'in the player's strength and category scouting sections (on the screen for how
        'that team's coaches rate that player).
        Dim p As Integer
        ' p2 does several jobs over a run. In the self path it is the current/potential slot loop
        ' (1 to 2). In the rival path it is the roster spot loop, then the starter and bench depth
        ' slot index, and finally the game index within one schedule day. p, declared just above,
        ' walks PlayerList in the self path. In the rival path p is the coach slot loop, then the
        ' display slot loop, and last the first schedule day to search.
        Dim p2 As Integer
        ' p3 is the coach slot loop (1 to 4) in the self path, then the display scale multiplier
        ' (1 or 10) once ratings are converted. In the rival path it ends up as the PlayerID of
        ' the best starter, which the report passes to PlayerList.Item. Each later use overwrites
        ' the earlier value, so new code that reads p3 must sit where the wanted meaning is the
        ' current one.
        Dim p3 As Integer
        ' p4 is the whole-number skew added to every rating of one player, summed from the
        ' weighted coach opinions. Negative values make the staff read the player low and positive
        ' values read him high. It also serves as a percentage for the shooting values, so p4 = -4
        ' means 4 points off a rating and 4 percent off FG3.
        Dim p4 As Integer
        ' dCredits accumulates the weighted six-stat sum as a Double, first for the current slot
        ' and then, after a reset, for the potential slot. Fractions are kept until the Int calls
        ' that store the results.
        Dim dCredits As Double
        ' opinion is one coach's error from one draw. With the widest band (edges 25 and 75) it
        ' spans -25 to +24, and every narrower band stays inside that range.
        Dim opinion As Integer
        ' deviance is the raw random draw that the band windows turn into an opinion; it is never
        ' added to a rating itself.
        Dim deviance As Integer
        ' humanFile holds the save-folder path of the .coa file, named by first and last name, of
        ' whichever coach the rival path picks to receive the report.
        Dim humanFile As String
        ' coachNum is a coach ID. It serves as the CoachList key, and that coach's CoachID picks
        ' the owner database for every rival-path write.
        Dim coachNum As Integer
        Dim PG As Integer
        ' gpcount first holds the best usage count seen while searching the offense, half-court
        ' defense and press sets. It is then overwritten with the winning set index so that the
        ' side-set loops can leave that set out.
        Dim gpcount As Integer
        ' t is the set loop index in the report section and the schedule day in the game search.
        ' Before that it briefly holds the highest scouted credits found among the starters.
        Dim t As Integer
        ' scoutLevel blends the assigned scout's scouting with the head coach's into one number
        ' that picks one of three wording tiers: 60 and up, 40 to 59, and below 40. Example: head
        ' 100 and scout 30 give Int(22.5 + 25) = 47, the middle tier, so a strong head coach
        ' cannot lift a weak scout to the top tier alone.
        Dim scoutLevel As Integer
        ' The eight strings below hold the report wording. sOff, sDef and sPressDef hold the
        ' primary offense, half-court and press sets. The sSide names list the other used sets
        ' joined by commas. sOffScout and sDefScout are the two finished paragraphs stored in the
        ' report.
        Dim sOff As String
        Dim sSideOff As String
        Dim sDef As String
        Dim sSideDef As String
        Dim sPressDef As String
        Dim sSidePres As String
        Dim sOffScout As String
        Dim sDefScout As String

        ' tempDBValues collects the named parameters for one insert. The Scouted, ScoutReport and
        ' Emails inserts each build their own list from empty.
        Dim tempDBValues As New List(Of insertParameterSQLite)
        ' inserts holds SQL text for the prepared inserts. In the rival path it briefly holds the
        ' email body instead, which is copied into @Message before the Emails INSERT text replaces
        ' it.
        Dim inserts As String
        ' iBenchDiff is an Integer running sum, positive when our bench reads stronger and
        ' negative when the opponent's does.
        Dim iBenchDiff As Integer
        ' human is set on every self-path call before the player loop; the rival path never reads
        ' it.
        Dim human As Boolean
        ' iReportID receives the newest ScoutReport ID from the receiving coach's database and
        ' becomes the email's @Player value.
        Dim iReportID As Integer


        ' Equal indexes pick the self path; any other pair goes to the rival path. Neither path
        ' returns a value. The results are left on the Player objects and, depending on the path,
        ' in the coach databases.
        If iRatingTeam = iTeamToRate Then 'Team is looking at itself
            ' A human view needs both the head coach's .coa file in the save folder and the
            ' IsHuman flag. It only decides whether Scouted notes are written. The re-rating runs
            ' either way.
            If fileExists(My.Application.Info.DirectoryPath & "/app/disk/saves/" & League.GetSaveName & "/" & CoachList.Item(TeamList.Item(iRatingTeam).GetCoachID(1)).GetFirstName & " " & CoachList.Item(TeamList.Item(iRatingTeam).GetCoachID(1)).GetLastName & ".coa") = True And CoachList.Item(TeamList.Item(iRatingTeam).GetCoachID(1)).IsHuman = True Then
                ' The test uses And rather than AndAlso, so fileExists runs even when IsHuman is
                ' False. The flag only becomes True when both parts hold.
                human = True
            Else
                human = False
            End If
            ' PlayerList is read from index 1 to Count, so it is treated as 1-based. Every player
            ' in that range is visited, but only those that pass the filter below are zeroed and
            ' re-rated. The rest go straight to the Scouted check, whose TeamID test also skips
            ' them.
            For p = 1 To PlayerList.Count
                ' Declaring with an initializer inside the loop resets updateInsert to False on
                ' every pass, so a True for one player never leaks into the next.
                Dim updateInsert As Boolean = False
                ' A team's own players are always re-rated. In a single-player league, players
                ' from anywhere with Credits of 930 or more are also re-rated through this team's
                ' staff. In a multiplayer league, only the team's own players are.
                If PlayerList.Item(p).TeamID = iTeamToRate Then
                    updateInsert = True
                Else
                    If League.IsMPLeague = False Then
                        ' The test uses the true Credits value, not a scouted one, so which
                        ' outside players get re-rated does not depend on this staff's own errors.
                        ' Example: a player on another team with Credits 930 is re-rated, while
                        ' one with 929 keeps his earlier slot 3 and 4 view and his earlier scouted
                        ' credits.
                        If PlayerList.Item(p).Credits >= 930 Then
                            updateInsert = True
                        End If
                    End If
                End If
                ' p4 is the total skew for one player and must start at 0 for each, or one
                ' player's error would carry into the next.
                p4 = 0
                ' Everything inside this With block works on one player. The skew p4 computed
                ' below is shared by all of that player's stats and by both slots, so the whole
                ' view shifts together rather than stat by stat.
                With PlayerList.Item(p)
                    If updateInsert = True Then
                        ' Players that pass the filter are zeroed before recomputing. Players that
                        ' do not pass keep their old slot 3 and 4 values.
                        .SetScoutedCredits(0, 1)
                        .SetScoutedPotential(0, 1)
                        ' Tiers narrow as Experience rises: 1 has the widest error windows and 4
                        ' or more the narrowest. A player with Experience below 1 matches no tier,
                        ' so p4 stays 0 apart from the scholarship rule.
                        If .Experience = 1 Then
                            ' p3 walks the four coach slots of the rating team in order. The order
                            ' matters because each slot's opinion is weighted by its slot number
                            ' once the band has set it.
                            For p3 = 1 To 4 'orientated value of i is different IN THIS CASE (!)
                                ' One draw per coach slot, 1 to 100. In every band below, draws
                                ' inside the middle window give an exact opinion (0). A draw d at
                                ' or under the lower edge L gives -d, so the error goes as low as
                                ' -L. A draw above the upper edge U gives 100 - d, which runs from
                                ' 99 - U down to 0 at d = 100. Example with L = 10, U = 90: 80
                                ' percent exact, the rest between -10 and +9.
                                deviance = RandomRange(1, 100)
                                ' An empty coach slot (ID 0) still counts with its slot weight,
                                ' using a fixed middle-grade band: 17/82 here, 12/87 at Experience
                                ' 2, and exact at Experience 3 and up.
                                If TeamList.Item(iRatingTeam).GetCoachID(p3) > 0 Then
                                    ' Bands are tested from the highest floor down, so each coach
                                    ' lands in the first band his slot 1 scouting reaches.
                                    ' Example: scouting 65 fails the 80 test and lands in the 60
                                    ' band, with edges 12 and 87, so 75 of every 100 draws are
                                    ' exact.
                                    If CoachList.Item(TeamList.Item(iRatingTeam).GetCoachID(p3)).GetScouting(1) >= 80 Then
                                        ' Example for this band: a draw of 7 gives -7, a draw of
                                        ' 95 gives +5, and a draw of 50 gives 0.
                                        If deviance > 10 And deviance <= 90 Then
                                            opinion = 0
                                        ElseIf deviance <= 10 Then
                                            opinion = 0 - deviance
                                        Else
                                            opinion = 100 - deviance
                                        End If
                                    ElseIf CoachList.Item(TeamList.Item(iRatingTeam).GetCoachID(p3)).GetScouting(1) >= 60 Then
                                        If deviance > 12 And deviance <= 87 Then
                                            opinion = 0
                                        ElseIf deviance <= 12 Then
                                            opinion = 0 - deviance
                                        Else
                                            opinion = 100 - deviance
                                        End If
                                    ElseIf CoachList.Item(TeamList.Item(iRatingTeam).GetCoachID(p3)).GetScouting(1) >= 40 Then
                                        If deviance > 17 And deviance <= 82 Then
                                            opinion = 0
                                        ElseIf deviance <= 17 Then
                                            opinion = 0 - deviance
                                        Else
                                            opinion = 100 - deviance
                                        End If
                                    ElseIf CoachList.Item(TeamList.Item(iRatingTeam).GetCoachID(p3)).GetScouting(1) >= 20 Then
                                        If deviance > 20 And deviance <= 80 Then
                                            opinion = 0
                                        ElseIf deviance <= 20 Then
                                            opinion = 0 - deviance
                                        Else
                                            opinion = 100 - deviance
                                        End If
                                    ElseIf CoachList.Item(TeamList.Item(iRatingTeam).GetCoachID(p3)).GetScouting(1) >= 0 Then
                                        ' Scouting from 0 to 19 gets the widest band at this tier,
                                        ' edges 25 and 75. Half of all draws are exact and the
                                        ' rest spread from -25 to +24.
                                        If deviance > 25 And deviance <= 75 Then
                                            opinion = 0
                                        ElseIf deviance <= 25 Then
                                            opinion = 0 - deviance
                                        Else
                                            opinion = 100 - deviance
                                        End If
                                    End If
                                Else
                                    If deviance > 17 And deviance <= 82 Then
                                        opinion = 0
                                    ElseIf deviance <= 17 Then
                                        opinion = 0 - deviance
                                    Else
                                        opinion = 100 - deviance
                                    End If
                                End If
                                ' Coach slots are weighted 50/25/15/10 percent. Int floors toward
                                ' negative infinity, so Int(-7 * 0.5) = -4 while Int(5 * 0.25) =
                                ' 1. Example: opinions of -8, 0, 5, 0 give -4 + 0 + 0 + 0 = -4.
                                If p3 = 1 Then
                                    ' With every slot in the widest band, the weighted sum can
                                    ' reach -27 at worst and +23 at best. At worst, Int turns
                                    ' -12.5, -6.25, -3.75 and -2.5 into -13, -7, -4 and -3. At
                                    ' best, four draws of +24 give 12 + 6 + 3 + 2.
                                    p4 = p4 + Int(opinion * 0.5)
                                ElseIf p3 = 2 Then
                                    p4 = p4 + Int(opinion * 0.25)
                                ElseIf p3 = 3 Then
                                    p4 = p4 + Int(opinion * 0.15)
                                Else
                                    p4 = p4 + Int(opinion * 0.1)
                                End If
                            Next p3
                        ' Experience 2 narrows each band. The edges run 5/95, 7/92, 12/87, 15/85
                        ' and 20/80 from the best scouts down. Example for the top band: 90 of 100
                        ' draws are exact, and the rest fall between -5 and +4.
                        ElseIf .Experience = 2 Then
                            For p3 = 1 To 4
                                deviance = RandomRange(1, 100)
                                If TeamList.Item(iRatingTeam).GetCoachID(p3) > 0 Then
                                    If CoachList.Item(TeamList.Item(iRatingTeam).GetCoachID(p3)).GetScouting(1) >= 80 Then
                                        If deviance > 5 And deviance <= 95 Then
                                            opinion = 0
                                        ElseIf deviance <= 5 Then
                                            opinion = 0 - deviance
                                        Else
                                            opinion = 100 - deviance
                                        End If
                                    ElseIf CoachList.Item(TeamList.Item(iRatingTeam).GetCoachID(p3)).GetScouting(1) >= 60 Then
                                        If deviance > 7 And deviance <= 92 Then
                                            opinion = 0
                                        ElseIf deviance <= 7 Then
                                            opinion = 0 - deviance
                                        Else
                                            opinion = 100 - deviance
                                        End If
                                    ElseIf CoachList.Item(TeamList.Item(iRatingTeam).GetCoachID(p3)).GetScouting(1) >= 40 Then
                                        If deviance > 12 And deviance <= 87 Then
                                            opinion = 0
                                        ElseIf deviance <= 12 Then
                                            opinion = 0 - deviance
                                        Else
                                            opinion = 100 - deviance
                                        End If
                                    ElseIf CoachList.Item(TeamList.Item(iRatingTeam).GetCoachID(p3)).GetScouting(1) >= 20 Then
                                        If deviance > 15 And deviance <= 85 Then
                                            opinion = 0
                                        ElseIf deviance <= 15 Then
                                            opinion = 0 - deviance
                                        Else
                                            opinion = 100 - deviance
                                        End If
                                    ElseIf CoachList.Item(TeamList.Item(iRatingTeam).GetCoachID(p3)).GetScouting(1) >= 0 Then
                                        If deviance > 20 And deviance <= 80 Then
                                            opinion = 0
                                        ElseIf deviance <= 20 Then
                                            opinion = 0 - deviance
                                        Else
                                            opinion = 100 - deviance
                                        End If
                                    End If
                                Else
                                    If deviance > 12 And deviance <= 87 Then
                                        opinion = 0
                                    ElseIf deviance <= 12 Then
                                        opinion = 0 - deviance
                                    Else
                                        opinion = 100 - deviance
                                    End If
                                End If
                                If p3 = 1 Then
                                    p4 = p4 + Int(opinion * 0.5)
                                ElseIf p3 = 2 Then
                                    p4 = p4 + Int(opinion * 0.25)
                                ElseIf p3 = 3 Then
                                    p4 = p4 + Int(opinion * 0.15)
                                Else
                                    p4 = p4 + Int(opinion * 0.1)
                                End If
                            Next p3
                        ' From Experience 3, a coach with scouting 80 or more always reads this
                        ' player exactly.
                        ElseIf .Experience = 3 Then
                            For p3 = 1 To 4
                                deviance = RandomRange(1, 100)
                                If TeamList.Item(iRatingTeam).GetCoachID(p3) > 0 Then
                                    If CoachList.Item(TeamList.Item(iRatingTeam).GetCoachID(p3)).GetScouting(1) >= 80 Then
                                        opinion = 0
                                    ElseIf CoachList.Item(TeamList.Item(iRatingTeam).GetCoachID(p3)).GetScouting(1) >= 60 Then
                                        ' This window is lopsided: only draws 1 and 2 read low (-1
                                        ' or -2), while draws 96 to 100 read up to +4 high.
                                        If deviance > 2 And deviance <= 95 Then
                                            opinion = 0
                                        ElseIf deviance <= 2 Then
                                            opinion = 0 - deviance
                                        Else
                                            opinion = 100 - deviance
                                        End If
                                    ElseIf CoachList.Item(TeamList.Item(iRatingTeam).GetCoachID(p3)).GetScouting(1) >= 40 Then
                                        ' At this tier, scouting 40 to 59 uses the 5/95 window
                                        ' that the best scouts had at Experience 2. Scouting 20 to
                                        ' 39 uses 10/90, the top band of Experience 1.
                                        If deviance > 5 And deviance <= 95 Then
                                            opinion = 0
                                        ElseIf deviance <= 5 Then
                                            opinion = 0 - deviance
                                        Else
                                            opinion = 100 - deviance
                                        End If
                                    ElseIf CoachList.Item(TeamList.Item(iRatingTeam).GetCoachID(p3)).GetScouting(1) >= 20 Then
                                        If deviance > 10 And deviance <= 90 Then
                                            opinion = 0
                                        ElseIf deviance <= 10 Then
                                            opinion = 0 - deviance
                                        Else
                                            opinion = 100 - deviance
                                        End If
                                    ElseIf CoachList.Item(TeamList.Item(iRatingTeam).GetCoachID(p3)).GetScouting(1) >= 0 Then
                                        If deviance > 15 And deviance <= 85 Then
                                            opinion = 0
                                        ElseIf deviance <= 15 Then
                                            opinion = 0 - deviance
                                        Else
                                            opinion = 100 - deviance
                                        End If
                                    End If
                                Else
                                    opinion = 0
                                End If
                                If p3 = 1 Then
                                    p4 = p4 + Int(opinion * 0.5)
                                ElseIf p3 = 2 Then
                                    p4 = p4 + Int(opinion * 0.25)
                                ElseIf p3 = 3 Then
                                    p4 = p4 + Int(opinion * 0.15)
                                Else
                                    p4 = p4 + Int(opinion * 0.1)
                                End If
                            Next p3
                        ' From Experience 4, any coach with scouting 40 or more is exact, so only
                        ' weak scouts add error.
                        ElseIf .Experience >= 4 Then
                            For p3 = 1 To 4
                                ' A draw is taken for every slot even where the band fixes opinion
                                ' at 0. So each re-rated player with Experience 1 or more always
                                ' uses four random draws in this path, whatever the staff.
                                deviance = RandomRange(1, 100)
                                If TeamList.Item(iRatingTeam).GetCoachID(p3) > 0 Then
                                    If CoachList.Item(TeamList.Item(iRatingTeam).GetCoachID(p3)).GetScouting(1) >= 80 Then
                                        opinion = 0
                                    ElseIf CoachList.Item(TeamList.Item(iRatingTeam).GetCoachID(p3)).GetScouting(1) >= 60 Then
                                        opinion = 0
                                    ElseIf CoachList.Item(TeamList.Item(iRatingTeam).GetCoachID(p3)).GetScouting(1) >= 40 Then
                                        opinion = 0
                                    ElseIf CoachList.Item(TeamList.Item(iRatingTeam).GetCoachID(p3)).GetScouting(1) >= 20 Then
                                        If deviance > 5 And deviance <= 95 Then
                                            opinion = 0
                                        ElseIf deviance <= 5 Then
                                            opinion = 0 - deviance
                                        Else
                                            opinion = 100 - deviance
                                        End If
                                    ElseIf CoachList.Item(TeamList.Item(iRatingTeam).GetCoachID(p3)).GetScouting(1) >= 0 Then
                                        If deviance > 10 And deviance <= 90 Then
                                            opinion = 0
                                        ElseIf deviance <= 10 Then
                                            opinion = 0 - deviance
                                        Else
                                            opinion = 100 - deviance
                                        End If
                                    End If
                                Else
                                    opinion = 0
                                End If
                                If p3 = 1 Then
                                    p4 = p4 + Int(opinion * 0.5)
                                ElseIf p3 = 2 Then
                                    p4 = p4 + Int(opinion * 0.25)
                                ElseIf p3 = 3 Then
                                    p4 = p4 + Int(opinion * 0.15)
                                Else
                                    p4 = p4 + Int(opinion * 0.1)
                                End If
                            Next p3
                        End If
                        ' dCredits is cleared before the current-slot sum. The same variable is
                        ' cleared again before the potential sum, since it carries both in turn.
                        dCredits = 0
                        If Not .Scholarship Then
                            ' This replaces the staff's skew rather than adding to it. A
                            ' non-scholarship player whose coaches drew a total of +3 is still
                            ' shown 10 points low on every rating.
                            p4 = -10
                        End If
                        ' Each stat adds nothing below 10, 0.053 per point from 10 to 29, and a
                        ' steeper per-stat slope from 30 up. The offsets make every stat worth
                        ' exactly 1.0 at 30 (0.4143 + 0.5857, 0.05 + 0.95, and so on), so 29 gives
                        ' 1.007 and 30 gives 1.0. Example: Scoring 40 with p4 = 0 adds 11 * 0.4143
                        ' + 0.5857 = 5.143.
                        If .GetScoring(1) + p4 >= 30 Then
                            dCredits = dCredits + (.GetScoring(1) + p4 - 29) * 0.4143 + 0.5857
                        ElseIf .GetScoring(1) + p4 >= 10 Then
                            ' Below 30 every stat uses the same slope of 0.053 from 10. So a stat
                            ' of 20 adds 0.53 whatever its kind, and a stat of 10 adds exactly 0.
                            dCredits = dCredits + (.GetScoring(1) + p4 - 10) * 0.053
                        End If
                        ' Passing and DReb share the 0.1429 slope; at 40 each adds 11 * 0.1429 +
                        ' 0.8571 = 2.429.
                        If .GetPassing(1) + p4 >= 30 Then
                            dCredits = dCredits + (.GetPassing(1) + p4 - 29) * 0.1429 + 0.8571
                        ElseIf .GetPassing(1) + p4 >= 10 Then
                            dCredits = dCredits + (.GetPassing(1) + p4 - 10) * 0.053
                        End If
                        ' OReb has the 0.05 slope; at 40 it adds 0.55 + 0.95 = 1.5.
                        If .GetOReb(1) + p4 >= 30 Then
                            dCredits = dCredits + (.GetOReb(1) + p4 - 29) * 0.05 + 0.95
                        ElseIf .GetOReb(1) + p4 >= 10 Then
                            dCredits = dCredits + (.GetOReb(1) + p4 - 10) * 0.053
                        End If
                        If .GetDReb(1) + p4 >= 30 Then
                            dCredits = dCredits + (.GetDReb(1) + p4 - 29) * 0.1429 + 0.8571
                        ElseIf .GetDReb(1) + p4 >= 10 Then
                            dCredits = dCredits + (.GetDReb(1) + p4 - 10) * 0.053
                        End If
                        ' Block has the 0.0357 slope; at 40 it adds 0.3927 + 0.9643 = 1.357.
                        If .GetBlock(1) + p4 >= 30 Then
                            dCredits = dCredits + (.GetBlock(1) + p4 - 29) * 0.0357 + 0.9643
                        ElseIf .GetBlock(1) + p4 >= 10 Then
                            dCredits = dCredits + (.GetBlock(1) + p4 - 10) * 0.053
                        End If
                        ' Steal has the flattest slope, 0.0214; at 40 it adds 0.2354 + 0.9786 =
                        ' 1.214. Example total: with all six stats at 40 and p4 = 0, the sum is
                        ' 5.143 + 2.429 + 1.5 + 2.429 + 1.357 + 1.214 = 14.072.
                        If .GetSteal(1) + p4 >= 30 Then
                            dCredits = dCredits + (.GetSteal(1) + p4 - 29) * 0.0214 + 0.9786
                        ElseIf .GetSteal(1) + p4 >= 10 Then
                            dCredits = dCredits + (.GetSteal(1) + p4 - 10) * 0.053
                        End If
                        ' Scaling step: six stats all at 30 sum to 6.0, so dCredits becomes 492, or 692
                        ' if the +200 defender bonus below applies.
                        dCredits = dCredits * 82
                        ' Defender is not part of the weighted sum; it only decides the +200
                        ' bonus, at 85 or more after the skew. Example: Defender 80 with p4 = +5
                        ' reaches 85 and earns the bonus. A non-scholarship player, with p4 = -10,
                        ' needs a true 95.
                        If .GetDefender(1) + p4 >= 85 Then
                            dCredits = dCredits + 200
                        End If
                        ' Int floors, so the fraction is dropped before the split below.
                        .SetScoutedCredits(Int(dCredits), 1)
                        ' Values of 400 and up lose 190, lower values are halved. The two sides
                        ' almost meet at the edge: 400 becomes 210 and 399 becomes 199. The all-30
                        ' example gives 492 - 190 = 302, and a raw 350 gives 175.
                        If .GetScoutedCredits(1) >= 400 Then
                            ' Continuing the all-40 example without the bonus: 14.072 * 82 =
                            ' 1153.904, floored to 1153, and 1153 - 190 = 963.
                            .SetScoutedCredits(.GetScoutedCredits(1) - 190, 1)
                        Else
                            ' An odd value drops its half: 351 becomes Int(175.5) = 175, the same
                            ' as 350.
                            .SetScoutedCredits(Int(.GetScoutedCredits(1) * 0.5), 1)
                        End If
                        dCredits = 0
                        ' The potential sum reads slot 2 of each stat with the same p4 and the
                        ' same slopes, so one set of coach draws moves the current and potential
                        ' views together. Example: all six at 40 in slot 2 gives 1153.904, so
                        ' potential becomes Int(1153.904 - 390) = 763.
                        If .GetScoring(2) + p4 >= 30 Then
                            dCredits = dCredits + (.GetScoring(2) + p4 - 29) * 0.4143 + 0.5857
                        ElseIf .GetScoring(2) + p4 >= 10 Then
                            dCredits = dCredits + (.GetScoring(2) + p4 - 10) * 0.053
                        End If
                        If .GetPassing(2) + p4 >= 30 Then
                            dCredits = dCredits + (.GetPassing(2) + p4 - 29) * 0.1429 + 0.8571
                        ElseIf .GetPassing(2) + p4 >= 10 Then
                            dCredits = dCredits + (.GetPassing(2) + p4 - 10) * 0.053
                        End If
                        If .GetOReb(2) + p4 >= 30 Then
                            dCredits = dCredits + (.GetOReb(2) + p4 - 29) * 0.05 + 0.95
                        ElseIf .GetOReb(2) + p4 >= 10 Then
                            dCredits = dCredits + (.GetOReb(2) + p4 - 10) * 0.053
                        End If
                        If .GetDReb(2) + p4 >= 30 Then
                            dCredits = dCredits + (.GetDReb(2) + p4 - 29) * 0.1429 + 0.8571
                        ElseIf .GetDReb(2) + p4 >= 10 Then
                            dCredits = dCredits + (.GetDReb(2) + p4 - 10) * 0.053
                        End If
                        If .GetBlock(2) + p4 >= 30 Then
                            dCredits = dCredits + (.GetBlock(2) + p4 - 29) * 0.0357 + 0.9643
                        ElseIf .GetBlock(2) + p4 >= 10 Then
                            dCredits = dCredits + (.GetBlock(2) + p4 - 10) * 0.053
                        End If
                        If .GetSteal(2) + p4 >= 30 Then
                            dCredits = dCredits + (.GetSteal(2) + p4 - 29) * 0.0214 + 0.9786
                        ElseIf .GetSteal(2) + p4 >= 10 Then
                            dCredits = dCredits + (.GetSteal(2) + p4 - 10) * 0.053
                        End If
                        dCredits = dCredits * 82
                        If .GetDefender(2) + p4 >= 85 Then
                            dCredits = dCredits + 200
                        End If
                        ' Potential uses the same sum on slot 2 but only subtracts 390, with no
                        ' halving. The all-30 example gives 492 - 390 = 102. Raw sums below 390
                        ' give a negative value.
                        .SetScoutedPotential(Int(dCredits - 390), 1)
                        ' DisplayMode 0 shows ratings on a 1 to 10 scale and 2 on a 10 to 100
                        ' scale. p3 is reused here as that scale multiplier, 1 or 10, once the
                        ' coach loop above has finished with it. Any other mode takes the raw
                        ' branch further down.
                        If League.DisplayMode = eDisplayMode.RealDraft Or League.DisplayMode = eDisplayMode.RealDraftDecimal Then
                            If League.DisplayMode = eDisplayMode.RealDraft Then p3 = 1 Else p3 = 10
                            ' p2 = 1 reads the current ratings and p2 = 2 the potential ones. Each
                            ' writes into slot p2 + 2, so slot 3 holds the scouted current view
                            ' and slot 4 the scouted potential. Slots 1 and 2 are only read in
                            ' this loop, which lets the same formulas run twice without feeding on
                            ' their own output.
                            For p2 = 1 To 2
                                ' (rating + p4 - 20) / 7.3, times the multiplier. Example:
                                ' Athletic 56 with p4 = 0 gives 36 / 7.3 = 4.93, shown as 4 in
                                ' mode 0 and 49 in mode 2. Defender uses an offset of 0 instead of
                                ' 20, so Defender 50 gives 6.
                                .SetAthletic(Int(((.GetAthletic(p2) + p4) - 20) / 7.3 * p3), p2 + 2) 'BASE ON 50
                                .SetBballIQ(Int(((.GetBballIQ(p2) + p4) - 20) / 7.3 * p3), p2 + 2) 'BASE ON 50
                                .SetDefender(Int(((.GetDefender(p2) + p4) - 0) / 7.3 * p3), p2 + 2) 'BASE ON 50
                                .SetDiscipline(Int(((.GetDiscipline(p2) + p4) - 20) / 7.3 * p3), p2 + 2) 'BASE ON 50
                                .SetHandling(Int(((.GetHandling(p2) + p4) - 20) / 7.3 * p3), p2 + 2) 'BASE ON 50
                                ' Two linear pieces that meet at 30: (30 - 12) / 3 + 1 = 7 and 31
                                ' gives 7.1. Example: Block 50 gives 9, Block 15 gives 2.
                                If .GetBlock(p2) + p4 > 30 Then
                                    .SetBlock(Int((((.GetBlock(p2) + p4) - 30) / 10 + 7) * p3), p2 + 2) 'BASE ON 70
                                Else
                                    .SetBlock(Int((((.GetBlock(p2) + p4) - 12) / 3 + 1) * p3), p2 + 2) 'BASE ON 30
                                End If
                                If .GetDReb(p2) + p4 > 30 Then
                                    .SetDReb(Int((((.GetDReb(p2) + p4) - 30) / 10 + 7) * p3), p2 + 2) 'BASE ON 70
                                Else
                                    .SetDReb(Int((((.GetDReb(p2) + p4) - 12) / 3 + 1) * p3), p2 + 2) 'BASE ON 30
                                End If
                                If .GetOReb(p2) + p4 > 30 Then
                                    .SetOReb(Int((((.GetOReb(p2) + p4) - 30) / 10 + 7) * p3), p2 + 2) 'BASE ON 70
                                Else
                                    .SetOReb(Int((((.GetOReb(p2) + p4) - 12) / 3 + 1) * p3), p2 + 2) 'BASE ON 30
                                End If
                                If .GetPassing(p2) + p4 > 30 Then
                                    .SetPassing(Int((((.GetPassing(p2) + p4) - 30) / 10 + 7) * p3), p2 + 2) 'BASE ON 70
                                Else
                                    .SetPassing(Int((((.GetPassing(p2) + p4) - 12) / 3 + 1) * p3), p2 + 2) 'BASE ON 30
                                End If
                                If .GetScoring(p2) + p4 > 30 Then
                                    .SetScoring(Int((((.GetScoring(p2) + p4) - 30) / 10 + 7) * p3), p2 + 2) 'BASE ON 70
                                Else
                                    .SetScoring(Int((((.GetScoring(p2) + p4) - 12) / 3 + 1) * p3), p2 + 2) 'BASE ON 30
                                End If
                                If .GetSteal(p2) + p4 > 30 Then
                                    .SetSteal(Int((((.GetSteal(p2) + p4) - 30) / 10 + 7) * p3), p2 + 2) 'BASE ON 70
                                Else
                                    .SetSteal(Int((((.GetSteal(p2) + p4) - 12) / 3 + 1) * p3), p2 + 2) 'BASE ON 30
                                End If
                                ' DrawFoul takes no p4 skew and no clamp below. FGD only gets the
                                ' percentage skew on the next lines.
                                .SetDrawFoul(Int((.GetDrawFoul(p2) / 2.7 + 1) * p3), p2 + 2)
                                ' The skew here is a percentage, not added points. Example: FG3 35
                                ' with p4 = -4 gives Int(35 * 0.96) = 33.
                                .SetFG3(Int(.GetFG3(p2) * ((100 + p4) / 100)), p2 + 2)
                                .SetFGD(Int(.GetFGD(p2) * ((100 + p4) / 100)), p2 + 2)
                                .SetFGI(Int(.GetFGI(p2) * ((100 + p4) / 100)), p2 + 2)
                                ' The skewed FG3, FGJ and FT written here are read back and
                                ' rescaled a few lines down, so the percentage skew carries into
                                ' the values finally shown.
                                .SetFGJ(Int(.GetFGJ(p2) * ((100 + p4) / 100)), p2 + 2)
                                .SetFT(Int(.GetFT(p2) * ((100 + p4) / 100)), p2 + 2)
                                ' This sets slot p2 + 2 FGI again, from shot preferences with the
                                ' unskewed Scoring and inside shooting. Scoring under 30 is
                                ' treated as 30 with a constant 3, which matches 30 / 10, so the
                                ' two forms meet at 30. Example: Dunk 20, Post 30, Drive 20,
                                ' Scoring 40, FGI 55 gives (60 * 40 / 100) + (30 * 10 / 100) + 4 =
                                ' 31.
                                If .GetScoring(p2) >= 30 Then
                                    ' PrefDrive counts half as much as PrefDunk and PrefPost in
                                    ' the weight on Scoring. Only PrefPost scales the inside
                                    ' shooting term, which is centred on 45, so an FGI below 45
                                    ' pulls the result down in proportion to PrefPost.
                                    .SetFGI(Int((.PrefDunk + .PrefPost + .PrefDrive / 2) * .GetScoring(p2) / 100 + .PrefPost * (.GetFGI(p2) - 45) / 100 + .GetScoring(p2) / 10), p2 + 2)
                                Else
                                    .SetFGI(Int((.PrefDunk + .PrefPost + .PrefDrive / 2) * 30 / 100 + .PrefPost * (.GetFGI(p2) - 45) / 100 + 3), p2 + 2)
                                End If
                                ' These four read back the slot p2 + 2 values just written, so
                                ' they must come after the writes above. Examples in mode 0: FGI
                                ' 31 / 6 = 5, FT (70 - 40) / 5.5 = 5, FG3 35 / 5 = 7, FGJ (48 -
                                ' 20) / 3.5 = 8.
                                .SetFGI(Int(.GetFGI(p2 + 2) / 6 * p3), p2 + 2)
                                ' FT 40 maps to 0 and each further 5.5 points adds 1, so FT under
                                ' 40 goes negative and is lifted by the clamp. Example in mode 0:
                                ' FT 35 gives Int(-0.909) = -1, shown as 1.
                                .SetFT(Int((.GetFT(p2 + 2) - 40) / 5.5 * p3), p2 + 2)
                                .SetFG3(Int(.GetFG3(p2 + 2) / 5 * p3), p2 + 2)
                                ' FGJ 20 maps to 0 and each further 3.5 points adds 1. FG3 has no
                                ' offset, so every 5 points add 1 from zero.
                                .SetFGJ(Int((.GetFGJ(p2 + 2) - 20) / 3.5 * p3), p2 + 2)
                                ' The clamp comes last so the converted values end within 1 to 10
                                ' (mode 0) or 10 to 100 (mode 2). FGD and DrawFoul are not
                                ' clamped.
                                If League.DisplayMode = eDisplayMode.RealDraft Then
                                    ' Example in mode 0: Athletic 15 with p4 = 0 gives Int(-5 /
                                    ' 7.3) = -1, since Int floors, and the clamp lifts it to 1.
                                    ' Each line tests the upper limit first; the Else If only runs
                                    ' when the value is not above it.
                                    If .GetAthletic(p2 + 2) > 10 Then .SetAthletic(10, p2 + 2) Else If .GetAthletic(p2 + 2) < 1 Then .SetAthletic(1, p2 + 2)
                                    If .GetBballIQ(p2 + 2) > 10 Then .SetBballIQ(10, p2 + 2) Else If .GetBballIQ(p2 + 2) < 1 Then .SetBballIQ(1, p2 + 2)
                                    If .GetScoring(p2 + 2) > 10 Then .SetScoring(10, p2 + 2) Else If .GetScoring(p2 + 2) < 1 Then .SetScoring(1, p2 + 2)
                                    If .GetPassing(p2 + 2) > 10 Then .SetPassing(10, p2 + 2) Else If .GetPassing(p2 + 2) < 1 Then .SetPassing(1, p2 + 2)
                                    If .GetHandling(p2 + 2) > 10 Then .SetHandling(10, p2 + 2) Else If .GetHandling(p2 + 2) < 1 Then .SetHandling(1, p2 + 2)
                                    If .GetOReb(p2 + 2) > 10 Then .SetOReb(10, p2 + 2) Else If .GetOReb(p2 + 2) < 1 Then .SetOReb(1, p2 + 2)
                                    If .GetDReb(p2 + 2) > 10 Then .SetDReb(10, p2 + 2) Else If .GetDReb(p2 + 2) < 1 Then .SetDReb(1, p2 + 2)
                                    If .GetBlock(p2 + 2) > 10 Then .SetBlock(10, p2 + 2) Else If .GetBlock(p2 + 2) < 1 Then .SetBlock(1, p2 + 2)
                                    If .GetSteal(p2 + 2) > 10 Then .SetSteal(10, p2 + 2) Else If .GetSteal(p2 + 2) < 1 Then .SetSteal(1, p2 + 2)
                                    If .GetDefender(p2 + 2) > 10 Then .SetDefender(10, p2 + 2) Else If .GetDefender(p2 + 2) < 1 Then .SetDefender(1, p2 + 2)
                                    If .GetDiscipline(p2 + 2) > 10 Then .SetDiscipline(10, p2 + 2) Else If .GetDiscipline(p2 + 2) < 1 Then .SetDiscipline(1, p2 + 2)
                                    If .GetFGI(p2 + 2) > 10 Then .SetFGI(10, p2 + 2) Else If .GetFGI(p2 + 2) < 1 Then .SetFGI(1, p2 + 2)
                                    If .GetFGJ(p2 + 2) > 10 Then .SetFGJ(10, p2 + 2) Else If .GetFGJ(p2 + 2) < 1 Then .SetFGJ(1, p2 + 2)
                                    If .GetFG3(p2 + 2) > 10 Then .SetFG3(10, p2 + 2) Else If .GetFG3(p2 + 2) < 1 Then .SetFG3(1, p2 + 2)
                                    If .GetFT(p2 + 2) > 10 Then .SetFT(10, p2 + 2) Else If .GetFT(p2 + 2) < 1 Then .SetFT(1, p2 + 2)
                                Else
                                    ' This branch serves mode 2. Defender 80 gives Int(80 / 7.3 *
                                    ' 10) = 109 and is shown as 100, while in mode 0 the same
                                    ' player gives 10 and needs no clamp.
                                    If .GetAthletic(p2 + 2) > 100 Then .SetAthletic(100, p2 + 2) Else If .GetAthletic(p2 + 2) < 10 Then .SetAthletic(10, p2 + 2)
                                    If .GetBballIQ(p2 + 2) > 100 Then .SetBballIQ(100, p2 + 2) Else If .GetBballIQ(p2 + 2) < 10 Then .SetBballIQ(10, p2 + 2)
                                    If .GetScoring(p2 + 2) > 100 Then .SetScoring(100, p2 + 2) Else If .GetScoring(p2 + 2) < 10 Then .SetScoring(10, p2 + 2)
                                    If .GetPassing(p2 + 2) > 100 Then .SetPassing(100, p2 + 2) Else If .GetPassing(p2 + 2) < 10 Then .SetPassing(10, p2 + 2)
                                    If .GetHandling(p2 + 2) > 100 Then .SetHandling(100, p2 + 2) Else If .GetHandling(p2 + 2) < 10 Then .SetHandling(10, p2 + 2)
                                    If .GetOReb(p2 + 2) > 100 Then .SetOReb(100, p2 + 2) Else If .GetOReb(p2 + 2) < 10 Then .SetOReb(10, p2 + 2)
                                    If .GetDReb(p2 + 2) > 100 Then .SetDReb(100, p2 + 2) Else If .GetDReb(p2 + 2) < 10 Then .SetDReb(10, p2 + 2)
                                    If .GetBlock(p2 + 2) > 100 Then .SetBlock(100, p2 + 2) Else If .GetBlock(p2 + 2) < 10 Then .SetBlock(10, p2 + 2)
                                    If .GetSteal(p2 + 2) > 100 Then .SetSteal(100, p2 + 2) Else If .GetSteal(p2 + 2) < 10 Then .SetSteal(10, p2 + 2)
                                    If .GetDefender(p2 + 2) > 100 Then .SetDefender(100, p2 + 2) Else If .GetDefender(p2 + 2) < 10 Then .SetDefender(10, p2 + 2)
                                    If .GetDiscipline(p2 + 2) > 100 Then .SetDiscipline(100, p2 + 2) Else If .GetDiscipline(p2 + 2) < 10 Then .SetDiscipline(10, p2 + 2)
                                    If .GetFGI(p2 + 2) > 100 Then .SetFGI(100, p2 + 2) Else If .GetFGI(p2 + 2) < 10 Then .SetFGI(10, p2 + 2)
                                    If .GetFGJ(p2 + 2) > 100 Then .SetFGJ(100, p2 + 2) Else If .GetFGJ(p2 + 2) < 10 Then .SetFGJ(10, p2 + 2)
                                    If .GetFG3(p2 + 2) > 100 Then .SetFG3(100, p2 + 2) Else If .GetFG3(p2 + 2) < 10 Then .SetFG3(10, p2 + 2)
                                    If .GetFT(p2 + 2) > 100 Then .SetFT(100, p2 + 2) Else If .GetFT(p2 + 2) < 10 Then .SetFT(10, p2 + 2)
                                End If
                            Next p2
                        Else
                            ' In raw mode, ratings get p4 added with no rescale. The shooting
                            ' values and DrawFoul are still moved onto the 10 to 100 scale, then
                            ' clamped to 10 to 100.
                            For p2 = 1 To 2
                                ' Here the ratings keep their own scale and p4 is added as points.
                                ' Example: Athletic 60 with p4 = -10 is shown as 50.
                                .SetAthletic(.GetAthletic(p2) + p4, p2 + 2)
                                .SetBballIQ(.GetBballIQ(p2) + p4, p2 + 2)
                                .SetDefender(.GetDefender(p2) + p4, p2 + 2)
                                .SetDiscipline(.GetDiscipline(p2) + p4, p2 + 2)
                                .SetHandling(.GetHandling(p2) + p4, p2 + 2)
                                .SetBlock(.GetBlock(p2) + p4, p2 + 2)
                                .SetDReb(.GetDReb(p2) + p4, p2 + 2)
                                .SetOReb(.GetOReb(p2) + p4, p2 + 2)
                                .SetPassing(.GetPassing(p2) + p4, p2 + 2)
                                .SetScoring(.GetScoring(p2) + p4, p2 + 2)
                                .SetSteal(.GetSteal(p2) + p4, p2 + 2)
                                ' DrawFoul uses the mode 2 formula with a fixed 10. Example:
                                ' DrawFoul 30 gives Int((11.11 + 1) * 10) = 121, which stays as is
                                ' because DrawFoul is not among the values clamped below.
                                .SetDrawFoul(Int(((.GetDrawFoul(p2) / 2.7) + 1) * 10), p2 + 2)
                                .SetFG3(Int(.GetFG3(p2) * ((100 + p4) / 100)), p2 + 2)
                                .SetFGD(Int(.GetFGD(p2) * ((100 + p4) / 100)), p2 + 2)
                                .SetFGI(Int(.GetFGI(p2) * ((100 + p4) / 100)), p2 + 2)
                                .SetFGJ(Int(.GetFGJ(p2) * ((100 + p4) / 100)), p2 + 2)
                                .SetFT(Int(.GetFT(p2) * ((100 + p4) / 100)), p2 + 2)
                                If .GetScoring(p2) >= 30 Then
                                    .SetFGI(Int(((.PrefDunk + .PrefPost + .PrefDrive / 2) * .GetScoring(p2) / 100) + (.PrefPost * (.GetFGI(p2) - 45) / 100) + (.GetScoring(p2) / 10)), p2 + 2)
                                Else
                                    .SetFGI(Int(((.PrefDunk + .PrefPost + .PrefDrive / 2) * 30 / 100) + (.PrefPost * (.GetFGI(p2) - 45) / 100) + 3), p2 + 2)
                                End If
                                ' These are the same rescales as in the display branch, with the
                                ' multiplier fixed at 10. Example: a preference-based FGI of 31
                                ' gives Int(31 / 6 * 10) = 51.
                                .SetFGI(Int(.GetFGI(p2 + 2) / 6 * 10), p2 + 2)
                                .SetFT(Int(((.GetFT(p2 + 2) - 40) / 5.5) * 10), p2 + 2)
                                .SetFG3(Int(.GetFG3(p2 + 2) / 5 * 10), p2 + 2)
                                .SetFGJ(Int(((.GetFGJ(p2 + 2) - 20) / 3.5) * 10), p2 + 2)
                                ' Example: Athletic 5 with p4 = 0 is raised to 10, and Scoring 95
                                ' with p4 = +8 is cut from 103 to 100.
                                If .GetAthletic(p2 + 2) > 100 Then .SetAthletic(100, p2 + 2) Else If .GetAthletic(p2 + 2) < 10 Then .SetAthletic(10, p2 + 2)
                                If .GetBballIQ(p2 + 2) > 100 Then .SetBballIQ(100, p2 + 2) Else If .GetBballIQ(p2 + 2) < 10 Then .SetBballIQ(10, p2 + 2)
                                If .GetScoring(p2 + 2) > 100 Then .SetScoring(100, p2 + 2) Else If .GetScoring(p2 + 2) < 10 Then .SetScoring(10, p2 + 2)
                                If .GetPassing(p2 + 2) > 100 Then .SetPassing(100, p2 + 2) Else If .GetPassing(p2 + 2) < 10 Then .SetPassing(10, p2 + 2)
                                If .GetHandling(p2 + 2) > 100 Then .SetHandling(100, p2 + 2) Else If .GetHandling(p2 + 2) < 10 Then .SetHandling(10, p2 + 2)
                                If .GetOReb(p2 + 2) > 100 Then .SetOReb(100, p2 + 2) Else If .GetOReb(p2 + 2) < 10 Then .SetOReb(10, p2 + 2)
                                If .GetDReb(p2 + 2) > 100 Then .SetDReb(100, p2 + 2) Else If .GetDReb(p2 + 2) < 10 Then .SetDReb(10, p2 + 2)
                                If .GetBlock(p2 + 2) > 100 Then .SetBlock(100, p2 + 2) Else If .GetBlock(p2 + 2) < 10 Then .SetBlock(10, p2 + 2)
                                If .GetSteal(p2 + 2) > 100 Then .SetSteal(100, p2 + 2) Else If .GetSteal(p2 + 2) < 10 Then .SetSteal(10, p2 + 2)
                                If .GetDefender(p2 + 2) > 100 Then .SetDefender(100, p2 + 2) Else If .GetDefender(p2 + 2) < 10 Then .SetDefender(10, p2 + 2)
                                If .GetDiscipline(p2 + 2) > 100 Then .SetDiscipline(100, p2 + 2) Else If .GetDiscipline(p2 + 2) < 10 Then .SetDiscipline(10, p2 + 2)
                                If .GetFGI(p2 + 2) > 100 Then .SetFGI(100, p2 + 2) Else If .GetFGI(p2 + 2) < 10 Then .SetFGI(10, p2 + 2)
                                If .GetFGJ(p2 + 2) > 100 Then .SetFGJ(100, p2 + 2) Else If .GetFGJ(p2 + 2) < 10 Then .SetFGJ(10, p2 + 2)
                                If .GetFG3(p2 + 2) > 100 Then .SetFG3(100, p2 + 2) Else If .GetFG3(p2 + 2) < 10 Then .SetFG3(10, p2 + 2)
                                If .GetFT(p2 + 2) > 100 Then .SetFT(100, p2 + 2) Else If .GetFT(p2 + 2) < 10 Then .SetFT(10, p2 + 2)
                            Next p2
                        End If
                    End If
                End With
                ' Scouted notes are written only for the team's own players and only once. A
                ' player who already has a row keeps the first notes even after later re-ratings.
                If human = True And PlayerList.Item(p).TeamID = iTeamToRate Then 'ADD SCOUTING REPORT INFORMATION
                    ' Only the Count of the returned rows is used, so the columns fetched by
                    ' SELECT * do not matter. The head coach's CoachID picks the database, the
                    ' same one the insert below writes to.
                    If CType(g_ownerDB(CShort(CoachList.Item(TeamList.Item(iRatingTeam).GetCoachID(1)).CoachID)).loadDataListSQL("SELECT * FROM Scouted WHERE PlayerID = " & PlayerList.Item(p).PlayerID), List(Of Dictionary(Of String, Object))).Count = 0 Then

                        ' The Strengths and Weaknesses columns take sStrengths and sWeaknesses as
                        ' they stand after this call for this player.
                        GetQuotes(PlayerList.Item(p).PlayerID, PlayerList.Item(p).GetScoutedPotential(1))
                        ' A fresh parameter list for each insert keeps earlier parameters from
                        ' carrying into this statement.
                        tempDBValues = New List(Of insertParameterSQLite)
                        tempDBValues.Add(New insertParameterSQLite With {.name = "@PlayerID", .value = PlayerList.Item(p).PlayerID})
                        tempDBValues.Add(New insertParameterSQLite With {.name = "@Strengths", .value = sStrengths})
                        tempDBValues.Add(New insertParameterSQLite With {.name = "@Weaknesses", .value = sWeaknesses})
                        ' Only three columns are named, so any other Scouted column gets its
                        ' default when the row is added.
                        inserts = "INSERT INTO Scouted (PlayerID, Strengths, Weaknesses) VALUES (@PlayerID, @Strengths, @Weaknesses)"
                        ' Each coach has a separate database picked by CoachID. CShort throws
                        ' OverflowException for IDs above 32767.
                        g_ownerDB(CShort(CoachList.Item(TeamList.Item(iRatingTeam).GetCoachID(1)).CoachID)).preparedInsert(inserts, tempDBValues, Nothing)

                    End If
                End If
            Next p
        Else 'Team is looking at other
            ' A human head coach receives the report. For a computer-run staff it goes to the
            ' coach in the assigned scouting slot instead.
            If CoachList.Item(TeamList.Item(iRatingTeam).GetCoachID(1)).IsHuman = True Then
                ' The path is built the same way as in the self path, from the save name and the
                ' coach's first and last names.
                humanFile = My.Application.Info.DirectoryPath & "/app/disk/saves/" & League.GetSaveName & "/" & CoachList.Item(TeamList.Item(iRatingTeam).GetCoachID(1)).GetFirstName & " " & CoachList.Item(TeamList.Item(iRatingTeam).GetCoachID(1)).GetLastName & ".coa"
                ' coachNum is the coach ID whose database gets the Scouted rows, the ScoutReport
                ' and the email.
                coachNum = TeamList.Item(iRatingTeam).GetCoachID(1)
            Else
                ' GetAssignedCoach(2) gives a slot number, which GetCoachID turns into a coach ID.
                ' The same two-step lookup is used later for scoutLevel, the email sender and the
                ' scout points.
                humanFile = My.Application.Info.DirectoryPath & "/app/disk/saves/" & League.GetSaveName & "/" & CoachList.Item(TeamList.Item(iRatingTeam).GetCoachID(TeamList.Item(iRatingTeam).GetAssignedCoach(2))).GetFirstName & " " & CoachList.Item(TeamList.Item(iRatingTeam).GetCoachID(TeamList.Item(iRatingTeam).GetAssignedCoach(2))).GetLastName & ".coa"
                coachNum = TeamList.Item(iRatingTeam).GetCoachID(TeamList.Item(iRatingTeam).GetAssignedCoach(2))
            End If
            ' In a multiplayer league the opponent's roster is not re-rated, so the report and
            ' advantages use whatever scouted values those players already hold.
            If League.IsMPLeague = False Then
                ' GetCurrentPlayers(p2) gives the PlayerList key for each roster spot from 1 to
                ' NumPlayers, and the With block below works on that player.
                For p2 = 1 To TeamList.Item(iTeamToRate).NumPlayers
                    ' PG holds a coach slot index (1 to 4) from GetAssignedCoach(2), not a player.
                    ' It chooses which staff member's scouting counts, whose name signs the email,
                    ' and who earns two scout points at the end.
                    PG = TeamList.Item(iRatingTeam).GetAssignedCoach(2)
                    p4 = 0
                    With PlayerList.Item(TeamList.Item(iTeamToRate).GetCurrentPlayers(p2))
                        ' Unlike the self path, there is no Credits filter here: every current
                        ' player on the opposing roster is zeroed and re-rated.
                        .SetScoutedCredits(0, 1)
                        .SetScoutedPotential(0, 1)

                        If .Experience = 1 Then
                            ' p is free to serve as the slot loop here, since the self path that
                            ' uses it to walk players is not running.
                            For p = 1 To 4 'orientated value of i is different IN THIS CASE (!)
                                ' Only the head coach (slot 1) and the slot held in PG draw here.
                                ' The other two slots add nothing to p4 when rating another team.
                                If p = 1 Or p = PG Then
                                    ' Unlike the self path, a draw is taken only for the counted
                                    ' slots. So this path uses one draw per player when PG is 1
                                    ' and two otherwise.
                                    deviance = RandomRange(1, 100)
                                    ' The five bands and their edges repeat the self path's
                                    ' Experience 1 tier: 10/90, 12/87, 17/82, 20/80 and 25/75.
                                    If CoachList.Item(TeamList.Item(iRatingTeam).GetCoachID(p)).GetScouting(1) >= 80 Then
                                        If deviance > 10 And deviance <= 90 Then
                                            opinion = 0
                                        ElseIf deviance <= 10 Then
                                            opinion = 0 - deviance
                                        Else
                                            opinion = 100 - deviance
                                        End If
                                    ElseIf CoachList.Item(TeamList.Item(iRatingTeam).GetCoachID(p)).GetScouting(1) >= 60 Then
                                        If deviance > 12 And deviance <= 87 Then
                                            opinion = 0
                                        ElseIf deviance <= 12 Then
                                            opinion = 0 - deviance
                                        Else
                                            opinion = 100 - deviance
                                        End If
                                    ElseIf CoachList.Item(TeamList.Item(iRatingTeam).GetCoachID(p)).GetScouting(1) >= 40 Then
                                        If deviance > 17 And deviance <= 82 Then
                                            opinion = 0
                                        ElseIf deviance <= 17 Then
                                            opinion = 0 - deviance
                                        Else
                                            opinion = 100 - deviance
                                        End If
                                    ElseIf CoachList.Item(TeamList.Item(iRatingTeam).GetCoachID(p)).GetScouting(1) >= 20 Then
                                        If deviance > 20 And deviance <= 80 Then
                                            opinion = 0
                                        ElseIf deviance <= 20 Then
                                            opinion = 0 - deviance
                                        Else
                                            opinion = 100 - deviance
                                        End If
                                    ElseIf CoachList.Item(TeamList.Item(iRatingTeam).GetCoachID(p)).GetScouting(1) >= 0 Then
                                        If deviance > 25 And deviance <= 75 Then
                                            opinion = 0
                                        ElseIf deviance <= 25 Then
                                            opinion = 0 - deviance
                                        Else
                                            opinion = 100 - deviance
                                        End If
                                    End If
                                    ' Slot 3 Scoring above 0 is used as the sign that the player
                                    ' already has a scouted view. In that case the head coach and
                                    ' the assigned scout count half each. On a first look the
                                    ' assigned scout counts 75 percent. Example first look: head
                                    ' -6, scout +8 gives Int(-1.5) + Int(6) = -2 + 6 = 4. If the
                                    ' assigned slot is 1, only the head coach branch runs, so a
                                    ' single 0.5 or 0.25 weight applies.
                                    If .GetScoring(3) > 0 Then
                                        If p = 1 Then
                                            p4 = p4 + Int(opinion * 0.5)
                                        ElseIf p = PG Then
                                            p4 = p4 + Int(opinion * 0.5)
                                        End If
                                    Else
                                        ' Both weight pairs add up to 1 (0.25 + 0.75 and 0.5 +
                                        ' 0.5), so the reach of p4 is set by the bands. Only the
                                        ' split between the two coaches changes with the slot 3
                                        ' test.
                                        If p = 1 Then
                                            p4 = p4 + Int(opinion * 0.25)
                                        ElseIf p = PG Then
                                            p4 = p4 + Int(opinion * 0.75)
                                        End If
                                    End If
                                End If
                            Next p
                        ' Experience 2 here uses the self path's Experience 2 windows: 5/95, 7/92,
                        ' 12/87, 15/85 and 20/80.
                        ElseIf .Experience = 2 Then
                            For p = 1 To 4
                                If p = 1 Or p = PG Then
                                    deviance = RandomRange(1, 100)
                                    If CoachList.Item(TeamList.Item(iRatingTeam).GetCoachID(p)).GetScouting(1) >= 80 Then
                                        If deviance > 5 And deviance <= 95 Then
                                            opinion = 0
                                        ElseIf deviance <= 5 Then
                                            opinion = 0 - deviance
                                        Else
                                            opinion = 100 - deviance
                                        End If
                                    ElseIf CoachList.Item(TeamList.Item(iRatingTeam).GetCoachID(p)).GetScouting(1) >= 60 Then
                                        If deviance > 7 And deviance <= 92 Then
                                            opinion = 0
                                        ElseIf deviance <= 7 Then
                                            opinion = 0 - deviance
                                        Else
                                            opinion = 100 - deviance
                                        End If
                                    ElseIf CoachList.Item(TeamList.Item(iRatingTeam).GetCoachID(p)).GetScouting(1) >= 40 Then
                                        If deviance > 12 And deviance <= 87 Then
                                            opinion = 0
                                        ElseIf deviance <= 12 Then
                                            opinion = 0 - deviance
                                        Else
                                            opinion = 100 - deviance
                                        End If
                                    ElseIf CoachList.Item(TeamList.Item(iRatingTeam).GetCoachID(p)).GetScouting(1) >= 20 Then
                                        If deviance > 15 And deviance <= 85 Then
                                            opinion = 0
                                        ElseIf deviance <= 15 Then
                                            opinion = 0 - deviance
                                        Else
                                            opinion = 100 - deviance
                                        End If
                                    ElseIf CoachList.Item(TeamList.Item(iRatingTeam).GetCoachID(p)).GetScouting(1) >= 0 Then
                                        If deviance > 20 And deviance <= 80 Then
                                            opinion = 0
                                        ElseIf deviance <= 20 Then
                                            opinion = 0 - deviance
                                        Else
                                            opinion = 100 - deviance
                                        End If
                                    End If
                                    ' As in the Experience 1 tier, this reads slot 3 Scoring
                                    ' before the display block further down overwrites it, so it
                                    ' sees the view left by an earlier rating.
                                    If .GetScoring(3) > 0 Then
                                        If p = 1 Then
                                            p4 = p4 + Int(opinion * 0.5)
                                        ElseIf p = PG Then
                                            p4 = p4 + Int(opinion * 0.5)
                                        End If
                                    Else
                                        If p = 1 Then
                                            p4 = p4 + Int(opinion * 0.25)
                                        ElseIf p = PG Then
                                            p4 = p4 + Int(opinion * 0.75)
                                        End If
                                    End If
                                End If
                            Next p
                        ' Experience 3 again matches the self path: exact at scouting 80 and up,
                        ' then windows of 2/95, 5/95, 10/90 and 15/85.
                        ElseIf .Experience = 3 Then
                            For p = 1 To 4
                                If p = 1 Or p = PG Then
                                    deviance = RandomRange(1, 100)
                                    If CoachList.Item(TeamList.Item(iRatingTeam).GetCoachID(p)).GetScouting(1) >= 80 Then
                                        opinion = 0
                                    ElseIf CoachList.Item(TeamList.Item(iRatingTeam).GetCoachID(p)).GetScouting(1) >= 60 Then
                                        If deviance > 2 And deviance <= 95 Then
                                            opinion = 0
                                        ElseIf deviance <= 2 Then
                                            opinion = 0 - deviance
                                        Else
                                            opinion = 100 - deviance
                                        End If
                                    ElseIf CoachList.Item(TeamList.Item(iRatingTeam).GetCoachID(p)).GetScouting(1) >= 40 Then
                                        If deviance > 5 And deviance <= 95 Then
                                            opinion = 0
                                        ElseIf deviance <= 5 Then
                                            opinion = 0 - deviance
                                        Else
                                            opinion = 100 - deviance
                                        End If
                                    ElseIf CoachList.Item(TeamList.Item(iRatingTeam).GetCoachID(p)).GetScouting(1) >= 20 Then
                                        If deviance > 10 And deviance <= 90 Then
                                            opinion = 0
                                        ElseIf deviance <= 10 Then
                                            opinion = 0 - deviance
                                        Else
                                            opinion = 100 - deviance
                                        End If
                                    ElseIf CoachList.Item(TeamList.Item(iRatingTeam).GetCoachID(p)).GetScouting(1) >= 0 Then
                                        If deviance > 15 And deviance <= 85 Then
                                            opinion = 0
                                        ElseIf deviance <= 15 Then
                                            opinion = 0 - deviance
                                        Else
                                            opinion = 100 - deviance
                                        End If
                                    End If
                                    If .GetScoring(3) > 0 Then
                                        If p = 1 Then
                                            p4 = p4 + Int(opinion * 0.5)
                                        ElseIf p = PG Then
                                            p4 = p4 + Int(opinion * 0.5)
                                        End If
                                    Else
                                        If p = 1 Then
                                            p4 = p4 + Int(opinion * 0.25)
                                        ElseIf p = PG Then
                                            p4 = p4 + Int(opinion * 0.75)
                                        End If
                                    End If
                                End If
                            Next p
                        ' From Experience 4, only a counted coach with scouting under 40 can add
                        ' error. The window is 5/95 for 20 to 39 and 10/90 below 20.
                        ElseIf .Experience >= 4 Then
                            For p = 1 To 4
                                If p = 1 Or p = PG Then
                                    deviance = RandomRange(1, 100)
                                    If CoachList.Item(TeamList.Item(iRatingTeam).GetCoachID(p)).GetScouting(1) >= 80 Then
                                        opinion = 0
                                    ElseIf CoachList.Item(TeamList.Item(iRatingTeam).GetCoachID(p)).GetScouting(1) >= 60 Then
                                        opinion = 0
                                    ElseIf CoachList.Item(TeamList.Item(iRatingTeam).GetCoachID(p)).GetScouting(1) >= 40 Then
                                        opinion = 0
                                    ElseIf CoachList.Item(TeamList.Item(iRatingTeam).GetCoachID(p)).GetScouting(1) >= 20 Then
                                        If deviance > 5 And deviance <= 95 Then
                                            opinion = 0
                                        ElseIf deviance <= 5 Then
                                            opinion = 0 - deviance
                                        Else
                                            opinion = 100 - deviance
                                        End If
                                    ElseIf CoachList.Item(TeamList.Item(iRatingTeam).GetCoachID(p)).GetScouting(1) >= 0 Then
                                        If deviance > 10 And deviance <= 90 Then
                                            opinion = 0
                                        ElseIf deviance <= 10 Then
                                            opinion = 0 - deviance
                                        Else
                                            opinion = 100 - deviance
                                        End If
                                    End If
                                    If .GetScoring(3) > 0 Then
                                        If p = 1 Then
                                            p4 = p4 + Int(opinion * 0.5)
                                        ElseIf p = PG Then
                                            p4 = p4 + Int(opinion * 0.5)
                                        End If
                                    Else
                                        If p = 1 Then
                                            p4 = p4 + Int(opinion * 0.25)
                                        ElseIf p = PG Then
                                            p4 = p4 + Int(opinion * 0.75)
                                        End If
                                    End If
                                End If
                            Next p
                        End If
                        ' Credits and potential here use the same formula and constants as the
                        ' self-rating path. A change to one path needs the same change in the
                        ' other, or own and rival views drift apart.
                        dCredits = 0
                        If Not .Scholarship Then
                            p4 = -10
                        End If
                        If .GetScoring(1) + p4 >= 30 Then
                            dCredits = dCredits + (.GetScoring(1) + p4 - 29) * 0.4143 + 0.5857
                        ElseIf .GetScoring(1) + p4 >= 10 Then
                            dCredits = dCredits + (.GetScoring(1) + p4 - 10) * 0.053
                        End If
                        If .GetPassing(1) + p4 >= 30 Then
                            dCredits = dCredits + (.GetPassing(1) + p4 - 29) * 0.1429 + 0.8571
                        ElseIf .GetPassing(1) + p4 >= 10 Then
                            dCredits = dCredits + (.GetPassing(1) + p4 - 10) * 0.053
                        End If
                        If .GetOReb(1) + p4 >= 30 Then
                            dCredits = dCredits + (.GetOReb(1) + p4 - 29) * 0.05 + 0.95
                        ElseIf .GetOReb(1) + p4 >= 10 Then
                            dCredits = dCredits + (.GetOReb(1) + p4 - 10) * 0.053
                        End If
                        If .GetDReb(1) + p4 >= 30 Then
                            dCredits = dCredits + (.GetDReb(1) + p4 - 29) * 0.1429 + 0.8571
                        ElseIf .GetDReb(1) + p4 >= 10 Then
                            dCredits = dCredits + (.GetDReb(1) + p4 - 10) * 0.053
                        End If
                        If .GetBlock(1) + p4 >= 30 Then
                            dCredits = dCredits + (.GetBlock(1) + p4 - 29) * 0.0357 + 0.9643
                        ElseIf .GetBlock(1) + p4 >= 10 Then
                            dCredits = dCredits + (.GetBlock(1) + p4 - 10) * 0.053
                        End If
                        If .GetSteal(1) + p4 >= 30 Then
                            dCredits = dCredits + (.GetSteal(1) + p4 - 29) * 0.0214 + 0.9786
                        ElseIf .GetSteal(1) + p4 >= 10 Then
                            dCredits = dCredits + (.GetSteal(1) + p4 - 10) * 0.053
                        End If
                        dCredits = dCredits * 82
                        If .GetDefender(1) + p4 >= 85 Then
                            dCredits = dCredits + 200
                        End If
                        ' From here to the potential line the arithmetic is identical to the self
                        ' path, so the earlier worked example holds here too: all six stats at 40
                        ' with p4 = 0 give 963 credits and 763 potential.
                        .SetScoutedCredits(Int(dCredits), 1)
                        If .GetScoutedCredits(1) >= 400 Then
                            .SetScoutedCredits(.GetScoutedCredits(1) - 190, 1)
                        Else
                            .SetScoutedCredits(Int(.GetScoutedCredits(1) * 0.5), 1)
                        End If
                        dCredits = 0
                        If .GetScoring(2) + p4 >= 30 Then
                            dCredits = dCredits + (.GetScoring(2) + p4 - 29) * 0.4143 + 0.5857
                        ElseIf .GetScoring(2) + p4 >= 10 Then
                            dCredits = dCredits + (.GetScoring(2) + p4 - 10) * 0.053
                        End If
                        If .GetPassing(2) + p4 >= 30 Then
                            dCredits = dCredits + (.GetPassing(2) + p4 - 29) * 0.1429 + 0.8571
                        ElseIf .GetPassing(2) + p4 >= 10 Then
                            dCredits = dCredits + (.GetPassing(2) + p4 - 10) * 0.053
                        End If
                        If .GetOReb(2) + p4 >= 30 Then
                            dCredits = dCredits + (.GetOReb(2) + p4 - 29) * 0.05 + 0.95
                        ElseIf .GetOReb(2) + p4 >= 10 Then
                            dCredits = dCredits + (.GetOReb(2) + p4 - 10) * 0.053
                        End If
                        If .GetDReb(2) + p4 >= 30 Then
                            dCredits = dCredits + (.GetDReb(2) + p4 - 29) * 0.1429 + 0.8571
                        ElseIf .GetDReb(2) + p4 >= 10 Then
                            dCredits = dCredits + (.GetDReb(2) + p4 - 10) * 0.053
                        End If
                        If .GetBlock(2) + p4 >= 30 Then
                            dCredits = dCredits + (.GetBlock(2) + p4 - 29) * 0.0357 + 0.9643
                        ElseIf .GetBlock(2) + p4 >= 10 Then
                            dCredits = dCredits + (.GetBlock(2) + p4 - 10) * 0.053
                        End If
                        If .GetSteal(2) + p4 >= 30 Then
                            dCredits = dCredits + (.GetSteal(2) + p4 - 29) * 0.0214 + 0.9786
                        ElseIf .GetSteal(2) + p4 >= 10 Then
                            dCredits = dCredits + (.GetSteal(2) + p4 - 10) * 0.053
                        End If
                        dCredits = dCredits * 82
                        If .GetDefender(2) + p4 >= 85 Then
                            dCredits = dCredits + 200
                        End If
                        .SetScoutedPotential(Int(dCredits - 390), 1)
                        ' Same display conversion and clamps as the self-rating path, with p as
                        ' the slot loop variable. p is overwritten again when the schedule search
                        ' starts.
                        If League.DisplayMode = eDisplayMode.RealDraft Or League.DisplayMode = eDisplayMode.RealDraftDecimal Then
                            If League.DisplayMode = eDisplayMode.RealDraft Then p3 = 1 Else p3 = 10
                            For p = 1 To 2
                                .SetAthletic(Int(((.GetAthletic(p) + p4) - 20) / 7.3 * p3), p + 2) 'BASE ON 50
                                .SetBballIQ(Int(((.GetBballIQ(p) + p4) - 20) / 7.3 * p3), p + 2) 'BASE ON 50
                                .SetDefender(Int(((.GetDefender(p) + p4) - 0) / 7.3 * p3), p + 2) 'BASE ON 50
                                .SetDiscipline(Int(((.GetDiscipline(p) + p4) - 20) / 7.3 * p3), p + 2) 'BASE ON 50
                                .SetHandling(Int(((.GetHandling(p) + p4) - 20) / 7.3 * p3), p + 2) 'BASE ON 50
                                If .GetBlock(p) + p4 > 30 Then
                                    .SetBlock(Int((((.GetBlock(p) + p4) - 30) / 10 + 7) * p3), p + 2) 'BASE ON 70
                                Else
                                    .SetBlock(Int((((.GetBlock(p) + p4) - 12) / 3 + 1) * p3), p + 2) 'BASE ON 30
                                End If
                                If .GetDReb(p) + p4 > 30 Then
                                    .SetDReb(Int((((.GetDReb(p) + p4) - 30) / 10 + 7) * p3), p + 2) 'BASE ON 70
                                Else
                                    .SetDReb(Int((((.GetDReb(p) + p4) - 12) / 3 + 1) * p3), p + 2) 'BASE ON 30
                                End If
                                If .GetOReb(p) + p4 > 30 Then
                                    .SetOReb(Int((((.GetOReb(p) + p4) - 30) / 10 + 7) * p3), p + 2) 'BASE ON 70
                                Else
                                    .SetOReb(Int((((.GetOReb(p) + p4) - 12) / 3 + 1) * p3), p + 2) 'BASE ON 30
                                End If
                                If .GetPassing(p) + p4 > 30 Then
                                    .SetPassing(Int((((.GetPassing(p) + p4) - 30) / 10 + 7) * p3), p + 2) 'BASE ON 70
                                Else
                                    .SetPassing(Int((((.GetPassing(p) + p4) - 12) / 3 + 1) * p3), p + 2) 'BASE ON 30
                                End If
                                If .GetScoring(p) + p4 > 30 Then
                                    .SetScoring(Int((((.GetScoring(p) + p4) - 30) / 10 + 7) * p3), p + 2) 'BASE ON 70
                                Else
                                    .SetScoring(Int((((.GetScoring(p) + p4) - 12) / 3 + 1) * p3), p + 2) 'BASE ON 30
                                End If
                                If .GetSteal(p) + p4 > 30 Then
                                    .SetSteal(Int((((.GetSteal(p) + p4) - 30) / 10 + 7) * p3), p + 2) 'BASE ON 70
                                Else
                                    .SetSteal(Int((((.GetSteal(p) + p4) - 12) / 3 + 1) * p3), p + 2) 'BASE ON 30
                                End If
                                .SetDrawFoul(Int((.GetDrawFoul(p) / 2.7 + 1) * p3), p + 2)
                                .SetFG3(Int(.GetFG3(p) * ((100 + p4) / 100)), p + 2)
                                .SetFGD(Int(.GetFGD(p) * ((100 + p4) / 100)), p + 2)
                                .SetFGI(Int(.GetFGI(p) * ((100 + p4) / 100)), p + 2)
                                .SetFGJ(Int(.GetFGJ(p) * ((100 + p4) / 100)), p + 2)
                                .SetFT(Int(.GetFT(p) * ((100 + p4) / 100)), p + 2)
                                If .GetScoring(p) >= 30 Then
                                    .SetFGI(Int(((.PrefDunk + .PrefPost + .PrefDrive / 2) * .GetScoring(p) / 100) + (.PrefPost * (.GetFGI(p) - 45) / 100) + (.GetScoring(p) / 10)), p + 2)
                                Else
                                    .SetFGI(Int(((.PrefDunk + .PrefPost + .PrefDrive / 2) * 30 / 100) + (.PrefPost * (.GetFGI(p) - 45) / 100) + 3), p + 2)
                                End If
                                .SetFGI(Int(.GetFGI(p + 2) / 6 * p3), p + 2)
                                .SetFT(Int(((.GetFT(p + 2) - 40) / 5.5) * p3), p + 2)
                                .SetFG3(Int(.GetFG3(p + 2) / 5 * p3), p + 2)
                                .SetFGJ(Int(((.GetFGJ(p + 2) - 20) / 3.5) * p3), p + 2)
                                If League.DisplayMode = eDisplayMode.RealDraft Then
                                    If .GetAthletic(p + 2) > 10 Then .SetAthletic(10, p + 2) Else If .GetAthletic(p + 2) < 1 Then .SetAthletic(1, p + 2)
                                    If .GetBballIQ(p + 2) > 10 Then .SetBballIQ(10, p + 2) Else If .GetBballIQ(p + 2) < 1 Then .SetBballIQ(1, p + 2)
                                    If .GetScoring(p + 2) > 10 Then .SetScoring(10, p + 2) Else If .GetScoring(p + 2) < 1 Then .SetScoring(1, p + 2)
                                    If .GetPassing(p + 2) > 10 Then .SetPassing(10, p + 2) Else If .GetPassing(p + 2) < 1 Then .SetPassing(1, p + 2)
                                    If .GetHandling(p + 2) > 10 Then .SetHandling(10, p + 2) Else If .GetHandling(p + 2) < 1 Then .SetHandling(1, p + 2)
                                    If .GetOReb(p + 2) > 10 Then .SetOReb(10, p + 2) Else If .GetOReb(p + 2) < 1 Then .SetOReb(1, p + 2)
                                    If .GetDReb(p + 2) > 10 Then .SetDReb(10, p + 2) Else If .GetDReb(p + 2) < 1 Then .SetDReb(1, p + 2)
                                    If .GetBlock(p + 2) > 10 Then .SetBlock(10, p + 2) Else If .GetBlock(p + 2) < 1 Then .SetBlock(1, p + 2)
                                    If .GetSteal(p + 2) > 10 Then .SetSteal(10, p + 2) Else If .GetSteal(p + 2) < 1 Then .SetSteal(1, p + 2)
                                    If .GetDefender(p + 2) > 10 Then .SetDefender(10, p + 2) Else If .GetDefender(p + 2) < 1 Then .SetDefender(1, p + 2)
                                    If .GetDiscipline(p + 2) > 10 Then .SetDiscipline(10, p + 2) Else If .GetDiscipline(p + 2) < 1 Then .SetDiscipline(1, p + 2)
                                    If .GetFGI(p + 2) > 10 Then .SetFGI(10, p + 2) Else If .GetFGI(p + 2) < 1 Then .SetFGI(1, p + 2)
                                    If .GetFGJ(p + 2) > 10 Then .SetFGJ(10, p + 2) Else If .GetFGJ(p + 2) < 1 Then .SetFGJ(1, p + 2)
                                    If .GetFG3(p + 2) > 10 Then .SetFG3(10, p + 2) Else If .GetFG3(p + 2) < 1 Then .SetFG3(1, p + 2)
                                    If .GetFT(p + 2) > 10 Then .SetFT(10, p + 2) Else If .GetFT(p + 2) < 1 Then .SetFT(1, p + 2)
                                Else
                                    If .GetAthletic(p + 2) > 100 Then .SetAthletic(100, p + 2) Else If .GetAthletic(p + 2) < 10 Then .SetAthletic(10, p + 2)
                                    If .GetBballIQ(p + 2) > 100 Then .SetBballIQ(100, p + 2) Else If .GetBballIQ(p + 2) < 10 Then .SetBballIQ(10, p + 2)
                                    If .GetScoring(p + 2) > 100 Then .SetScoring(100, p + 2) Else If .GetScoring(p + 2) < 10 Then .SetScoring(10, p + 2)
                                    If .GetPassing(p + 2) > 100 Then .SetPassing(100, p + 2) Else If .GetPassing(p + 2) < 10 Then .SetPassing(10, p + 2)
                                    If .GetHandling(p + 2) > 100 Then .SetHandling(100, p + 2) Else If .GetHandling(p + 2) < 10 Then .SetHandling(10, p + 2)
                                    If .GetOReb(p + 2) > 100 Then .SetOReb(100, p + 2) Else If .GetOReb(p + 2) < 10 Then .SetOReb(10, p + 2)
                                    If .GetDReb(p + 2) > 100 Then .SetDReb(100, p + 2) Else If .GetDReb(p + 2) < 10 Then .SetDReb(10, p + 2)
                                    If .GetBlock(p + 2) > 100 Then .SetBlock(100, p + 2) Else If .GetBlock(p + 2) < 10 Then .SetBlock(10, p + 2)
                                    If .GetSteal(p + 2) > 100 Then .SetSteal(100, p + 2) Else If .GetSteal(p + 2) < 10 Then .SetSteal(10, p + 2)
                                    If .GetDefender(p + 2) > 100 Then .SetDefender(100, p + 2) Else If .GetDefender(p + 2) < 10 Then .SetDefender(10, p + 2)
                                    If .GetDiscipline(p + 2) > 100 Then .SetDiscipline(100, p + 2) Else If .GetDiscipline(p + 2) < 10 Then .SetDiscipline(10, p + 2)
                                    If .GetFGI(p + 2) > 100 Then .SetFGI(100, p + 2) Else If .GetFGI(p + 2) < 10 Then .SetFGI(10, p + 2)
                                    If .GetFGJ(p + 2) > 100 Then .SetFGJ(100, p + 2) Else If .GetFGJ(p + 2) < 10 Then .SetFGJ(10, p + 2)
                                    If .GetFG3(p + 2) > 100 Then .SetFG3(100, p + 2) Else If .GetFG3(p + 2) < 10 Then .SetFG3(10, p + 2)
                                    If .GetFT(p + 2) > 100 Then .SetFT(100, p + 2) Else If .GetFT(p + 2) < 10 Then .SetFT(10, p + 2)
                                End If
                            Next p
                        Else
                            ' The raw branch matches the self path line for line, with p in place
                            ' of p2 as the slot index.
                            For p = 1 To 2
                                .SetAthletic(.GetAthletic(p) + p4, p + 2)
                                .SetBballIQ(.GetBballIQ(p) + p4, p + 2)
                                .SetDefender(.GetDefender(p) + p4, p + 2)
                                .SetDiscipline(.GetDiscipline(p) + p4, p + 2)
                                .SetHandling(.GetHandling(p) + p4, p + 2)
                                .SetBlock(.GetBlock(p) + p4, p + 2)
                                .SetDReb(.GetDReb(p) + p4, p + 2)
                                .SetOReb(.GetOReb(p) + p4, p + 2)
                                .SetPassing(.GetPassing(p) + p4, p + 2)
                                .SetScoring(.GetScoring(p) + p4, p + 2)
                                .SetSteal(.GetSteal(p) + p4, p + 2)
                                .SetDrawFoul(Int(((.GetDrawFoul(p) / 2.7) + 1) * 10), p + 2)
                                .SetFG3(Int(.GetFG3(p) * ((100 + p4) / 100)), p + 2)
                                .SetFGD(Int(.GetFGD(p) * ((100 + p4) / 100)), p + 2)
                                .SetFGI(Int(.GetFGI(p) * ((100 + p4) / 100)), p + 2)
                                .SetFGJ(Int(.GetFGJ(p) * ((100 + p4) / 100)), p + 2)
                                .SetFT(Int(.GetFT(p) * ((100 + p4) / 100)), p + 2)
                                If .GetScoring(p) >= 30 Then
                                    .SetFGI(Int(((.PrefDunk + .PrefPost + .PrefDrive / 2) * .GetScoring(p) / 100) + (.PrefPost * (.GetFGI(p) - 45) / 100) + (.GetScoring(p) / 10)), p + 2)
                                Else
                                    .SetFGI(Int(((.PrefDunk + .PrefPost + .PrefDrive / 2) * 30 / 100) + (.PrefPost * (.GetFGI(p) - 45) / 100) + 3), p + 2)
                                End If
                                .SetFGI(Int(.GetFGI(p + 2) / 6 * 10), p + 2)
                                .SetFT(Int(((.GetFT(p + 2) - 40) / 5.5) * 10), p + 2)
                                .SetFG3(Int(.GetFG3(p + 2) / 5 * 10), p + 2)
                                .SetFGJ(Int(((.GetFGJ(p + 2) - 20) / 3.5) * 10), p + 2)
                                If .GetAthletic(p + 2) > 100 Then .SetAthletic(100, p + 2) Else If .GetAthletic(p + 2) < 10 Then .SetAthletic(10, p + 2)
                                If .GetBballIQ(p + 2) > 100 Then .SetBballIQ(100, p + 2) Else If .GetBballIQ(p + 2) < 10 Then .SetBballIQ(10, p + 2)
                                If .GetScoring(p + 2) > 100 Then .SetScoring(100, p + 2) Else If .GetScoring(p + 2) < 10 Then .SetScoring(10, p + 2)
                                If .GetPassing(p + 2) > 100 Then .SetPassing(100, p + 2) Else If .GetPassing(p + 2) < 10 Then .SetPassing(10, p + 2)
                                If .GetHandling(p + 2) > 100 Then .SetHandling(100, p + 2) Else If .GetHandling(p + 2) < 10 Then .SetHandling(10, p + 2)
                                If .GetOReb(p + 2) > 100 Then .SetOReb(100, p + 2) Else If .GetOReb(p + 2) < 10 Then .SetOReb(10, p + 2)
                                If .GetDReb(p + 2) > 100 Then .SetDReb(100, p + 2) Else If .GetDReb(p + 2) < 10 Then .SetDReb(10, p + 2)
                                If .GetBlock(p + 2) > 100 Then .SetBlock(100, p + 2) Else If .GetBlock(p + 2) < 10 Then .SetBlock(10, p + 2)
                                If .GetSteal(p + 2) > 100 Then .SetSteal(100, p + 2) Else If .GetSteal(p + 2) < 10 Then .SetSteal(10, p + 2)
                                If .GetDefender(p + 2) > 100 Then .SetDefender(100, p + 2) Else If .GetDefender(p + 2) < 10 Then .SetDefender(10, p + 2)
                                If .GetDiscipline(p + 2) > 100 Then .SetDiscipline(100, p + 2) Else If .GetDiscipline(p + 2) < 10 Then .SetDiscipline(10, p + 2)
                                If .GetFGI(p + 2) > 100 Then .SetFGI(100, p + 2) Else If .GetFGI(p + 2) < 10 Then .SetFGI(10, p + 2)
                                If .GetFGJ(p + 2) > 100 Then .SetFGJ(100, p + 2) Else If .GetFGJ(p + 2) < 10 Then .SetFGJ(10, p + 2)
                                If .GetFG3(p + 2) > 100 Then .SetFG3(100, p + 2) Else If .GetFG3(p + 2) < 10 Then .SetFG3(10, p + 2)
                                If .GetFT(p + 2) > 100 Then .SetFT(100, p + 2) Else If .GetFT(p + 2) < 10 Then .SetFT(10, p + 2)
                            Next p
                        End If
                    End With
                    'human stuff
                    If CType(g_ownerDB(CShort(CoachList.Item(coachNum).CoachID)).loadDataListSQL("SELECT * FROM Scouted WHERE PlayerID = " & PlayerList.Item(TeamList.Item(iTeamToRate).GetCurrentPlayers(p2)).PlayerID), List(Of Dictionary(Of String, Object))).Count = 0 Then
                        ' Opponent notes follow the same write-once rule, per receiving coach's
                        ' database.
                        GetQuotes(PlayerList.Item(TeamList.Item(iTeamToRate).GetCurrentPlayers(p2)).PlayerID, PlayerList.Item(TeamList.Item(iTeamToRate).GetCurrentPlayers(p2)).GetScoutedPotential(1))
                        tempDBValues = New List(Of insertParameterSQLite)
                        tempDBValues.Add(New insertParameterSQLite With {.name = "@PlayerID", .value = PlayerList.Item(TeamList.Item(iTeamToRate).GetCurrentPlayers(p2)).PlayerID})
                        tempDBValues.Add(New insertParameterSQLite With {.name = "@Strengths", .value = sStrengths})
                        tempDBValues.Add(New insertParameterSQLite With {.name = "@Weaknesses", .value = sWeaknesses})
                        inserts = "INSERT INTO Scouted (PlayerID, Strengths, Weaknesses) VALUES (@PlayerID, @Strengths, @Weaknesses)"
                        ' The rows go to coachNum's database. That is the assigned scout's
                        ' database rather than the head coach's when the head coach is not human.
                        ' The check runs for every opponent player, with no IsHuman test.
                        g_ownerDB(CShort(CoachList.Item(coachNum).CoachID)).preparedInsert(inserts, tempDBValues, Nothing)

                    End If
                Next p2
            Else
                ' PG must be set even without re-rating, because scoutLevel, the email sender and
                ' the scout points below all use it.
                PG = TeamList.Item(iRatingTeam).GetAssignedCoach(2)
            End If
            'advanced scout report
            With TeamList.Item(iTeamToRate)
                ' The best player is the starter (depth slots 1 to 5) with the highest scouted
                ' credits. Strict > keeps the earlier depth slot on a tie, and empty depth slots
                ' are skipped.
                p3 = 0
                ' t starts at 0, so a starter is picked only if his scouted credits are above 0;
                ' if none are, p3 stays at the 0 set just above. p3 is later the PlayerList key
                ' for the Best Player line of the report.
                t = 0
                For p2 = 1 To 5
                    If .GetDepthChart(p2) > 0 Then
                        With PlayerList.Item(.GetDepthChart(p2))
                            If .GetScoutedCredits(1) > t Then
                                t = .GetScoutedCredits(1)
                                p3 = .PlayerID
                            End If
                        End With
                    End If
                Next p2

                'get team's best offensive and defensive set
                sOff = 0
                gpcount = 0
                ' Strict > keeps the lowest-numbered set when two share the top usage count.
                For t = 1 To 10
                    ' Example: usage counts 0, 5, 5 and 2 for sets 1 to 4 make set 2 the primary,
                    ' since set 3 only ties it.
                    If .GetOffenseSets(t) > gpcount Then
                        gpcount = .GetOffenseSets(t)
                        sOff = t
                    End If
                Next t

                ' sOff is a String holding the winning set index as text. These comparisons
                ' against numbers convert it back. gpcount is reused to remember that index so the
                ' side list below leaves the primary set out. Index 0 means no set had any use, so
                ' the label is "transition" and nothing is excluded.
                If sOff = 1 Then
                    ' The names here and in the side list below must stay in the same order,
                    ' because both map set indexes 1 to 10 the same way. Renaming a set in one
                    ' place alone would make the primary and side wording disagree.
                    sOff = "motion"
                    gpcount = 1
                ElseIf sOff = 2 Then
                    sOff = "flex"
                    gpcount = 2
                ElseIf sOff = 3 Then
                    sOff = "high post"
                    gpcount = 3
                ElseIf sOff = 4 Then
                    sOff = "shuffle"
                    gpcount = 4
                ElseIf sOff = 5 Then
                    sOff = "princeton"
                    gpcount = 5
                ElseIf sOff = 6 Then
                    sOff = "triangle"
                    gpcount = 6
                ElseIf sOff = 7 Then
                    sOff = "5 out"
                    gpcount = 7
                ElseIf sOff = 8 Then
                    sOff = "1-3-1 zone attack"
                    gpcount = 8
                ElseIf sOff = 9 Then
                    sOff = "2-3 zone attack"
                    gpcount = 9
                ElseIf sOff = 10 Then
                    sOff = "1-2-2 zone attack"
                    gpcount = 10
                ElseIf sOff = 0 Then
                    sOff = "transition"
                    gpcount = 0
                End If

                ' Every other set with usage above 0 is appended in index order, each followed by
                ' ", ". Example: usage on sets 1, 3 and 6 with set 3 primary gives "motion,
                ' triangle, " before trimming.
                sSideOff = ""
                For t = 1 To 10
                    If .GetOffenseSets(t) > 0 And t <> gpcount Then
                        If t = 1 Then
                            sSideOff = sSideOff & "motion, "
                        ElseIf t = 2 Then
                            sSideOff = sSideOff & "flex, "
                        ElseIf t = 3 Then
                            sSideOff = sSideOff & "high post, "
                        ElseIf t = 4 Then
                            sSideOff = sSideOff & "shuffle, "
                        ElseIf t = 5 Then
                            sSideOff = sSideOff & "princeton, "
                        ElseIf t = 6 Then
                            sSideOff = sSideOff & "triangle, "
                        ElseIf t = 7 Then
                            sSideOff = sSideOff & "5 out, "
                        ElseIf t = 8 Then
                            sSideOff = sSideOff & "1-3-1 zone attack, "
                        ElseIf t = 9 Then
                            sSideOff = sSideOff & "2-3 zone attack, "
                        ElseIf t = 10 Then
                            sSideOff = sSideOff & "1-2-2 zone attack, "
                        End If
                    End If
                Next t

                ' This strips the trailing ", " left by the loop. Example: "flex, 5 out, " becomes
                ' "flex, 5 out". An empty list stays empty.
                If Len(sSideOff) > 1 Then
                    sSideOff = Left(sSideOff, Len(sSideOff) - 2)
                End If

                ' Half-court defense reads sets 1 to 5 and the press reads sets 6 to 10 of the
                ' same GetDefenseSets list. Each group picks its own primary with the same strict
                ' > rule as the offense.
                sDef = 0
                gpcount = 0
                For t = 1 To 5
                    If .GetDefenseSets(t) > gpcount Then
                        gpcount = .GetDefenseSets(t)
                        sDef = t
                    End If
                Next t

                If sDef = 1 Then
                    sDef = "man-to-man"
                    gpcount = 1
                ElseIf sDef = 2 Then
                    sDef = "2-3 zone"
                    gpcount = 2
                ElseIf sDef = 3 Then
                    sDef = "1-3-1 zone"
                    gpcount = 3
                ElseIf sDef = 4 Then
                    sDef = "1-2-2 zone"
                    gpcount = 4
                ElseIf sDef = 5 Then
                    sDef = "3-2 zone"
                    gpcount = 5
                End If

                ' This is built like the offensive side list, over sets 1 to 5. Example: usage on
                ' sets 1, 2 and 4 with set 2 primary gives "man-to-man, 1-2-2 zone" after
                ' trimming.
                sSideDef = ""
                For t = 1 To 5
                    If .GetDefenseSets(t) > 0 And t <> gpcount Then
                        If t = 1 Then
                            sSideDef = sSideDef & "man-to-man, "
                        ElseIf t = 2 Then
                            sSideDef = sSideDef & "2-3 zone, "
                        ElseIf t = 3 Then
                            sSideDef = sSideDef & "1-3-1 zone, "
                        ElseIf t = 4 Then
                            sSideDef = sSideDef & "1-2-2 zone, "
                        ElseIf t = 5 Then
                            sSideDef = sSideDef & "3-2 zone, "
                        End If
                    End If
                Next t

                If Len(sSideDef) > 1 Then
                    sSideDef = Left(sSideDef, Len(sSideDef) - 2)
                End If

                ' gpcount restarts at 0 for the press search, so the half-court index still held
                ' in it cannot act as a usage count to beat.
                sPressDef = 0
                gpcount = 0
                For t = 6 To 10
                    If .GetDefenseSets(t) > gpcount Then
                        gpcount = .GetDefenseSets(t)
                        sPressDef = t
                    End If
                Next t

                ' With no press set in use, the index stays 0 and is reported as full court
                ' man-to-man. gpcount 6 then keeps that same set out of the side list.
                If sPressDef = 0 Or sPressDef = 6 Then
                    sPressDef = "full court man-to-man"
                    gpcount = 6
                ElseIf sPressDef = 7 Then
                    sPressDef = "1-2-1-1 full court press"
                    gpcount = 7
                ElseIf sPressDef = 8 Then
                    sPressDef = "1-2-2 full court press"
                    gpcount = 8
                ElseIf sPressDef = 9 Then
                    sPressDef = "2-2-1 full court press"
                    gpcount = 9
                ElseIf sPressDef = 10 Then
                    sPressDef = "2-2-1 half court press"
                    gpcount = 10
                End If

                sSidePres = ""
                For t = 6 To 10
                    If .GetDefenseSets(t) > 0 And t <> gpcount Then
                        If t = 6 Then
                            sSidePres = sSidePres & "full court man-to-man, "
                        ElseIf t = 7 Then
                            sSidePres = sSidePres & "1-2-1-1 full court press, "
                        ElseIf t = 8 Then
                            sSidePres = sSidePres & "1-2-2 full court press, "
                        ElseIf t = 9 Then
                            sSidePres = sSidePres & "2-2-1 full court press, "
                        ElseIf t = 10 Then
                            sSidePres = sSidePres & "2-2-1 half court press, "
                        End If
                    End If
                Next t

                If Len(sSidePres) > 1 Then
                    sSidePres = Left(sSidePres, Len(sSidePres) - 2)
                End If
            End With

            ' The assigned scout counts 75 percent and the head coach 25. Example: scout 70, head
            ' 50 gives Int(52.5 + 12.5) = 65, the top wording tier. Both rounding and the tier
            ' edges at 60 and 40 decide how detailed the report text is.
            scoutLevel = Int(CoachList.Item(TeamList.Item(iRatingTeam).GetCoachID(PG)).GetScouting(1) * 0.75 + CoachList.Item(TeamList.Item(iRatingTeam).GetCoachID(1)).GetScouting(1) * 0.25)

            ' OffPace, OffFocus and PressOption start empty, so a team value outside every branch
            ' of the chosen tier leaves that phrase blank in the report.
            Dim OffPace As String = ""
            Dim OffTrans As String
            Dim OffFocus As String = ""
            Dim PressOption As String = ""

            ' The tier sets how finely pace, freedom, focus and pressing are worded. Below 60 the
            ' side offensive and side defensive sets are also left out of the report text further
            ' down.
            If scoutLevel >= 60 Then
                With TeamList.Item(iTeamToRate)
                    'define everything from average to good
                    If .OffPace <= 2 Then
                        OffPace = "very slow"
                    ElseIf .OffPace <= 4 Then
                        OffPace = "slow"
                    ElseIf .OffPace <= 6 Then
                        OffPace = "normal"
                    ElseIf .OffPace <= 8 Then
                        OffPace = "fast"
                    ElseIf .OffPace <= 10 Then
                        OffPace = "very fast"
                    End If

                    ' The Else makes sure OffTrans always gets a value at every tier.
                    If .TransOff <= 10 Then
                        ' Example: TransOff 30 reads "a good deal of offensive freedom", and 61 or
                        ' more reads unlimited.
                        OffTrans = "little to no offensive freedom"
                    ElseIf .TransOff <= 25 Then
                        OffTrans = "some offensive freedom"
                    ElseIf .TransOff <= 40 Then
                        OffTrans = "a good deal of offensive freedom"
                    ElseIf .TransOff <= 60 Then
                        OffTrans = "a significant amount of offensive freedom"
                    Else
                        OffTrans = "unlimited offensive freedom"
                    End If

                    ' Focus runs from 1 (heavy inside) to 5 (heavy outside). Each phrase carries
                    ' its own article so it fits the report's "they sport ... attack" wording.
                    If .OffFocus = 1 Then
                        OffFocus = "a heavy inside"
                    ElseIf .OffFocus = 2 Then
                        OffFocus = "an inside"
                    ElseIf .OffFocus = 3 Then
                        OffFocus = "a balanced"
                    ElseIf .OffFocus = 4 Then
                        OffFocus = "an outside"
                    ElseIf .OffFocus = 5 Then
                        OffFocus = "a heavy outside"
                    End If

                    ' At the top tier, 1 is the only value worded as never pressing. Lower tiers
                    ' fold 1 into "rarely".
                    If .PressOpt = 1 Then
                        PressOption = "never seems to press"
                    ElseIf .PressOpt <= 3 Then
                        PressOption = "only seems to press in close and late situations"
                    ElseIf .PressOpt <= 5 Then
                        PressOption = "presses on occasion"
                    ElseIf .PressOpt <= 7 Then
                        PressOption = "tends to press about half the game"
                    ElseIf .PressOpt <= 9 Then
                        PressOption = "will press most of the time"
                    ElseIf .PressOpt = 10 Then
                        PressOption = "will press as often as possible"
                    End If
                End With
            ElseIf scoutLevel >= 40 Then
                ' The middle tier keeps the top tier's freedom wording but merges pace and focus
                ' into three words each. Example: OffPace 7 reads normal here but fast at the top
                ' tier.
                With TeamList.Item(iTeamToRate)
                    'define everything from average to OK
                    If .OffPace <= 3 Then
                        OffPace = "slow"
                    ElseIf .OffPace <= 7 Then
                        OffPace = "normal"
                    ElseIf .OffPace <= 10 Then
                        OffPace = "fast"
                    End If

                    If .TransOff <= 10 Then
                        OffTrans = "little to no offensive freedom"
                    ElseIf .TransOff <= 25 Then
                        OffTrans = "some offensive freedom"
                    ElseIf .TransOff <= 40 Then
                        OffTrans = "a good deal of offensive freedom"
                    ElseIf .TransOff <= 60 Then
                        OffTrans = "a significant amount of offensive freedom"
                    Else
                        OffTrans = "unlimited offensive freedom"
                    End If

                    If .OffFocus = 1 Or .OffFocus = 2 Then
                        OffFocus = "an inside"
                    ElseIf .OffFocus = 3 Then
                        OffFocus = "a balanced"
                    ElseIf .OffFocus = 4 Or .OffFocus = 5 Then
                        OffFocus = "an outside"
                    End If

                    ' Example: PressOpt 9 reads "will press most of the game" here, and PressOpt 1
                    ' or 2 reads "rarely seems to press".
                    If .PressOpt <= 2 Then
                        PressOption = "rarely seems to press"
                    ElseIf .PressOpt <= 5 Then
                        PressOption = "presses on occasion"
                    ElseIf .PressOpt <= 8 Then
                        PressOption = "tends to press about half the game"
                    ElseIf .PressOpt <= 10 Then
                        PressOption = "will press most of the game"
                    End If
                End With
            Else
                ' The lowest tier uses wider freedom steps, at 15 and 30, and only three press
                ' phrases. Example: TransOff 20 reads "some offensive freedom", and PressOpt 5
                ' reads "press at points throughout the game".
                With TeamList.Item(iTeamToRate)
                    If .OffPace <= 3 Then
                        OffPace = "slow"
                    ElseIf .OffPace <= 7 Then
                        OffPace = "normal"
                    ElseIf .OffPace <= 10 Then
                        OffPace = "fast"
                    End If

                    If .TransOff <= 15 Then
                        OffTrans = "very limited offensive freedom"
                    ElseIf .TransOff <= 30 Then
                        OffTrans = "some offensive freedom"
                    Else
                        OffTrans = "a significant amount of offensive freedom"
                    End If

                    If .OffFocus = 1 Or .OffFocus = 2 Then
                        OffFocus = "an inside"
                    ElseIf .OffFocus = 3 Then
                        OffFocus = "a balanced"
                    ElseIf .OffFocus = 4 Or .OffFocus = 5 Then
                        OffFocus = "an outside"
                    End If

                    If .PressOpt <= 3 Then
                        PressOption = "rarely seems to press"
                    ElseIf .PressOpt <= 7 Then
                        PressOption = "press at points throughout the game"
                    ElseIf .PressOpt <= 10 Then
                        PressOption = "seems to press alot"
                    End If
                End With
            End If

            ' This test uses the opponent's raw PressOpt, not the scouted wording. So a team set
            ' to 1 never gets a press sentence, at any scouting level.
            If TeamList.Item(iTeamToRate).PressOpt = 1 Then
                ' In this case sPressDef and sSidePres are not used, even if some press sets show
                ' usage.
                sDef = "In the half court their primary defense is " & sDef & "."
                sSideDef = "They also like to mix in some " & sSideDef & " when defending in the half court."
            Else
                ' sDef and sSideDef change here from set names to full report sentences. Anything
                ' reading them after this point gets sentences.
                sDef = "In the half court their primary defense is " & sDef & " and for pressure defense they go with a " & sPressDef & "."

                ' sSidePres only decides whether the press clause is added; the half-court clause
                ' is written either way.
                If sSidePres <> "" Then
                    sSideDef = "They also like to mix in some " & sSideDef & " when defending in the half court and have used " & sSidePres & " to pressure teams as well."
                Else
                    sSideDef = "They also like to mix in some " & sSideDef & " when defending in the half court."
                End If
            End If

            ' Side sets (sSideOff, sSideDef) appear only at scoutLevel 60 or more.
            If scoutLevel >= 60 Then
                ' Each phrase sits between fixed lead-in words, so any new wording must read well
                ' in place. Example: "runs a fast paced offense and allows their players some
                ' offensive freedom outside of their sets".
                sOffScout = TeamList.Item(iTeamToRate).GetSchoolName & " runs a " & OffPace & " paced offense and allows their players " & OffTrans & " outside of their sets. In the half court they sport " & OffFocus & " attack with their primary set being the " & sOff & " offense. They are also known to run " & sSideOff & "."
                sDefScout = TeamList.Item(iTeamToRate).GetSchoolName & " " & PressOption & ". " & sDef & " " & sSideDef
            Else
                sOffScout = TeamList.Item(iTeamToRate).GetSchoolName & " runs a " & OffPace & " paced offense and allows their players " & OffTrans & " outside of their sets. In the half court they sport " & OffFocus & " attack with their primary set being the " & sOff & " offense."
                ' Below 60 the defensive paragraph stops after sDef, so only the primary
                ' half-court and press sets are named.
                sDefScout = TeamList.Item(iTeamToRate).GetSchoolName & " " & PressOption & ". " & sDef
            End If


            'write to database
            tempDBValues = New List(Of insertParameterSQLite)
            ' The report is stored as HTML, with <br> tags between the best player, offense and
            ' defense sections.
            tempDBValues.Add(New insertParameterSQLite With {.name = "@Report", .value = "Best Player : " & ConvertPosition(PlayerList.Item(p3).Position) & " " & PlayerList.Item(p3).GetFirstName & " " & PlayerList.Item(p3).GetLastName & "<br><br>Offensive Style : " & sOffScout & "<br><br>Defensive Style : " & sDefScout})

            ' ScheduleList is indexed by game date minus 196, so schedule day t is game date t +
            ' 196. Example: GameDate 250 starts the search at day 54. A start at or below 0 is
            ' raised to 1, so searching from before the schedule begins starts at day 1.
            p = League.GameDate - 196
            If p <= 0 Then
                p = 1
            End If

            ' The first game found between the two teams, from today through day 142, supplies
            ' @GameDate and @Home.
            For t = p To 142
                ' ScheduleList(t) is the list of games on schedule day t, read from 1 to Count.
                For p2 = 1 To ScheduleList(t).Count
                    ' The match test is symmetric: either team may be home, as long as both appear
                    ' in the same game.
                    If (ScheduleList(t).Item(p2).Home = iTeamToRate Or ScheduleList(t).Item(p2).Visitor = iTeamToRate) And (ScheduleList(t).Item(p2).Home = iRatingTeam Or ScheduleList(t).Item(p2).Visitor = iRatingTeam) Then
                        ' Example: a game found on schedule day 60 is stored as GameDate 256.
                        tempDBValues.Add(New insertParameterSQLite With {.name = "@GameDate", .value = t + 196})
                        If ScheduleList(t).Item(p2).Home = iTeamToRate Then
                            ' @Home is from the rating team's side: False when the opponent is the
                            ' home team, True when the opponent is the visitor.
                            tempDBValues.Add(New insertParameterSQLite With {.name = "@Home", .value = False})
                        Else
                            tempDBValues.Add(New insertParameterSQLite With {.name = "@Home", .value = True})
                        End If
                        ' Setting both loop variables to their limits lets Next push them past the
                        ' end, so both loops stop after the first match. This keeps @GameDate and
                        ' @Home from being added twice.
                        p2 = ScheduleList(t).Count
                        t = 142
                    End If
                Next p2
            Next t

            ' The parameters from here on do not depend on the schedule search. @OppID is the team
            ' index iTeamToRate, the same value used as the TeamList key.
            tempDBValues.Add(New insertParameterSQLite With {.name = "@OppID", .value = iTeamToRate})
            tempDBValues.Add(New insertParameterSQLite With {.name = "@Rank", .value = TeamList.Item(iRatingTeam).Rank})
            tempDBValues.Add(New insertParameterSQLite With {.name = "@OppRank", .value = TeamList.Item(iTeamToRate).Rank})
            ' Records read as (wins-losses, conference wins-conference losses). Example: 12 wins,
            ' 4 losses and a 5-2 conference mark give "(12-4, 5-2)".
            tempDBValues.Add(New insertParameterSQLite With {.name = "@Record", .value = "(" & TeamList.Item(iRatingTeam).Wins & "-" & TeamList.Item(iRatingTeam).Losses & ", " & TeamList.Item(iRatingTeam).ConfWins & "-" & TeamList.Item(iRatingTeam).ConfLosses & ")"})
            tempDBValues.Add(New insertParameterSQLite With {.name = "@OppRecord", .value = "(" & TeamList.Item(iTeamToRate).Wins & "-" & TeamList.Item(iTeamToRate).Losses & ", " & TeamList.Item(iTeamToRate).ConfWins & "-" & TeamList.Item(iTeamToRate).ConfLosses & ")"})
            ' Depth chart slots 1 to 5 are stored in position order for both teams, and the same
            ' order is used by the advantage checks below.
            tempDBValues.Add(New insertParameterSQLite With {.name = "@PG", .value = TeamList.Item(iRatingTeam).GetDepthChart(1)})
            tempDBValues.Add(New insertParameterSQLite With {.name = "@SG", .value = TeamList.Item(iRatingTeam).GetDepthChart(2)})
            tempDBValues.Add(New insertParameterSQLite With {.name = "@SF", .value = TeamList.Item(iRatingTeam).GetDepthChart(3)})
            tempDBValues.Add(New insertParameterSQLite With {.name = "@PF", .value = TeamList.Item(iRatingTeam).GetDepthChart(4)})
            tempDBValues.Add(New insertParameterSQLite With {.name = "@C", .value = TeamList.Item(iRatingTeam).GetDepthChart(5)})
            tempDBValues.Add(New insertParameterSQLite With {.name = "@OppPG", .value = TeamList.Item(iTeamToRate).GetDepthChart(1)})
            tempDBValues.Add(New insertParameterSQLite With {.name = "@OppSG", .value = TeamList.Item(iTeamToRate).GetDepthChart(2)})
            tempDBValues.Add(New insertParameterSQLite With {.name = "@OppSF", .value = TeamList.Item(iTeamToRate).GetDepthChart(3)})
            tempDBValues.Add(New insertParameterSQLite With {.name = "@OppPF", .value = TeamList.Item(iTeamToRate).GetDepthChart(4)})
            tempDBValues.Add(New insertParameterSQLite With {.name = "@OppC", .value = TeamList.Item(iTeamToRate).GetDepthChart(5)})

            'Advantages
            If PlayerList.Item(TeamList.Item(iRatingTeam).GetDepthChart(1)).GetScoutedCredits(1) - PlayerList.Item(TeamList.Item(iTeamToRate).GetDepthChart(1)).GetScoutedCredits(1) >= 100 Then
                ' Per position, 0 means our starter's scouted credits are at least 100 above the
                ' opponent's. 1 means at least 100 below. 2 means within 99 either way. Example:
                ' ours 302 and theirs 175 differ by 127, giving 0. Both sides come from each
                ' player's last scouted view, so our own starters reflect the last self-rating.
                tempDBValues.Add(New insertParameterSQLite With {.name = "@AdvPG", .value = 0})
            Else
                ' The <= -100 test runs only when the >= 100 test has failed, so the three
                ' outcomes cannot overlap. Example: ours 175 and theirs 302 differ by -127, giving
                ' 1.
                If PlayerList.Item(TeamList.Item(iRatingTeam).GetDepthChart(1)).GetScoutedCredits(1) - PlayerList.Item(TeamList.Item(iTeamToRate).GetDepthChart(1)).GetScoutedCredits(1) <= -100 Then
                    tempDBValues.Add(New insertParameterSQLite With {.name = "@AdvPG", .value = 1})
                Else
                    tempDBValues.Add(New insertParameterSQLite With {.name = "@AdvPG", .value = 2})
                End If
            End If
            ' SG through C repeat the same three-way test on depth slots 2 to 5, each adding its
            ' own named parameter.
            If PlayerList.Item(TeamList.Item(iRatingTeam).GetDepthChart(2)).GetScoutedCredits(1) - PlayerList.Item(TeamList.Item(iTeamToRate).GetDepthChart(2)).GetScoutedCredits(1) >= 100 Then
                tempDBValues.Add(New insertParameterSQLite With {.name = "@AdvSG", .value = 0})
            Else
                If PlayerList.Item(TeamList.Item(iRatingTeam).GetDepthChart(2)).GetScoutedCredits(1) - PlayerList.Item(TeamList.Item(iTeamToRate).GetDepthChart(2)).GetScoutedCredits(1) <= -100 Then
                    tempDBValues.Add(New insertParameterSQLite With {.name = "@AdvSG", .value = 1})
                Else
                    tempDBValues.Add(New insertParameterSQLite With {.name = "@AdvSG", .value = 2})
                End If
            End If
            If PlayerList.Item(TeamList.Item(iRatingTeam).GetDepthChart(3)).GetScoutedCredits(1) - PlayerList.Item(TeamList.Item(iTeamToRate).GetDepthChart(3)).GetScoutedCredits(1) >= 100 Then
                tempDBValues.Add(New insertParameterSQLite With {.name = "@AdvSF", .value = 0})
            Else
                If PlayerList.Item(TeamList.Item(iRatingTeam).GetDepthChart(3)).GetScoutedCredits(1) - PlayerList.Item(TeamList.Item(iTeamToRate).GetDepthChart(3)).GetScoutedCredits(1) <= -100 Then
                    tempDBValues.Add(New insertParameterSQLite With {.name = "@AdvSF", .value = 1})
                Else
                    tempDBValues.Add(New insertParameterSQLite With {.name = "@AdvSF", .value = 2})
                End If
            End If
            If PlayerList.Item(TeamList.Item(iRatingTeam).GetDepthChart(4)).GetScoutedCredits(1) - PlayerList.Item(TeamList.Item(iTeamToRate).GetDepthChart(4)).GetScoutedCredits(1) >= 100 Then
                tempDBValues.Add(New insertParameterSQLite With {.name = "@AdvPF", .value = 0})
            Else
                If PlayerList.Item(TeamList.Item(iRatingTeam).GetDepthChart(4)).GetScoutedCredits(1) - PlayerList.Item(TeamList.Item(iTeamToRate).GetDepthChart(4)).GetScoutedCredits(1) <= -100 Then
                    tempDBValues.Add(New insertParameterSQLite With {.name = "@AdvPF", .value = 1})
                Else
                    tempDBValues.Add(New insertParameterSQLite With {.name = "@AdvPF", .value = 2})
                End If
            End If
            If PlayerList.Item(TeamList.Item(iRatingTeam).GetDepthChart(5)).GetScoutedCredits(1) - PlayerList.Item(TeamList.Item(iTeamToRate).GetDepthChart(5)).GetScoutedCredits(1) >= 100 Then
                tempDBValues.Add(New insertParameterSQLite With {.name = "@AdvC", .value = 0})
            Else
                If PlayerList.Item(TeamList.Item(iRatingTeam).GetDepthChart(5)).GetScoutedCredits(1) - PlayerList.Item(TeamList.Item(iTeamToRate).GetDepthChart(5)).GetScoutedCredits(1) <= -100 Then
                    tempDBValues.Add(New insertParameterSQLite With {.name = "@AdvC", .value = 1})
                Else
                    tempDBValues.Add(New insertParameterSQLite With {.name = "@AdvC", .value = 2})
                End If
            End If
            ' Bench value is the sum of our depth slots 6 to 9 minus the opponent's, compared against the same
            ' ±100 limits. Empty slots (0) are skipped, so they add nothing.
            iBenchDiff = 0
            ' Example: our bench has three filled slots at 200, 180 and 150 (530), and theirs has
            ' four at 210, 190, 100 and 90 (590). The difference of -60 lies within 99 either way,
            ' giving 2.
            For p2 = 6 To 9
                If TeamList.Item(iRatingTeam).GetDepthChart(p2) > 0 Then
                    iBenchDiff += PlayerList.Item(TeamList.Item(iRatingTeam).GetDepthChart(p2)).GetScoutedCredits(1)
                End If
                If TeamList.Item(iTeamToRate).GetDepthChart(p2) > 0 Then
                    iBenchDiff -= PlayerList.Item(TeamList.Item(iTeamToRate).GetDepthChart(p2)).GetScoutedCredits(1)
                End If
            Next p2
            ' Unlike the starters, the bench compares sums, so several small gaps can add up.
            ' Example: four gaps of 30 in our favour give 120, which reads 0.
            If iBenchDiff >= 100 Then
                tempDBValues.Add(New insertParameterSQLite With {.name = "@AdvBench", .value = 0})
            Else
                If iBenchDiff <= -100 Then
                    tempDBValues.Add(New insertParameterSQLite With {.name = "@AdvBench", .value = 1})
                Else
                    tempDBValues.Add(New insertParameterSQLite With {.name = "@AdvBench", .value = 2})
                End If
            End If
            ' The placeholder names must match the parameters added to tempDBValues above,
            ' including @GameDate and @Home from the schedule search.
            inserts = "INSERT INTO ScoutReport (Report, GameDate, Home, OppID, Rank, OppRank, Record, OppRecord, PG, SG, SF, PF, C, OppPG, OppSG, OppSF, OppPF, OppC, AdvPG, AdvSG, AdvSF, AdvPF, AdvC, AdvBench) VALUES (@Report, @GameDate, @Home, @OppID, @Rank, @OppRank, @Record, @OppRecord, @PG, @SG, @SF, @PF, @C, @OppPG, @OppSG, @OppSF, @OppPF, @OppC, @AdvPG, @AdvSG, @AdvSF, @AdvPF, @AdvC, @AdvBench)"
            ' The report row goes to coachNum's database, the same one that received the
            ' opponent's Scouted rows above.
            g_ownerDB(CShort(CoachList.Item(coachNum).CoachID)).preparedInsert(inserts, tempDBValues, Nothing)

            'get the sreport number
            iReportID = CType(g_ownerDB(CShort(CoachList.Item(coachNum).CoachID)).loadDataListSQL("SELECT ID FROM ScoutReport ORDER BY ID Desc"), List(Of Dictionary(Of String, Object)))(0)("ID")
            'After adding a scoutreport send the coach a email about it.
            'Adds the email reminding that something happened that day.
            inserts = "Scouting Report - " & TeamList.Item(iTeamToRate).GetSchoolName & " (" & TeamList.Item(iTeamToRate).Wins & "-" & TeamList.Item(iTeamToRate).Losses & ", " & TeamList.Item(iTeamToRate).ConfWins & "-" & TeamList.Item(iTeamToRate).ConfLosses & ") - NET #" & TeamList.Item(iTeamToRate).RPIRank & " - " & ConferenceList.Item(TeamList.Item(iTeamToRate).ConferenceID).GetConfName & "<br><br>Click the button that says 'View Report' to see my notes and breakdown for this game.<br><br><br>Assistant Coach<br>" & CoachList.Item(TeamList.Item(iRatingTeam).GetCoachID(PG)).GetFirstName & " " & CoachList.Item(TeamList.Item(iRatingTeam).GetCoachID(PG)).GetLastName
            ' @Player carries the newest ScoutReport ID, read as the highest ID right after the
            ' insert, so the email can open this report.
            tempDBValues = New List(Of insertParameterSQLite)
            ' @From names the coach in slot PG by last name, so when the head coach holds the
            ' assigned slot he signs his own report.
            tempDBValues.Add(New insertParameterSQLite With {.name = "@From", .value = "Coach " & CoachList.Item(TeamList.Item(iRatingTeam).GetCoachID(PG)).GetLastName})
            tempDBValues.Add(New insertParameterSQLite With {.name = "@Subject", .value = TeamList.Item(iTeamToRate).GetSchoolName & " Scouting Report"})
            ' @Message takes the email body built in inserts just above. inserts is then reused
            ' for the Emails INSERT text, so the body has to be added before that line.
            tempDBValues.Add(New insertParameterSQLite With {.name = "@Message", .value = inserts})
            ' @Day is today's game date, not the game date of the matchup.
            tempDBValues.Add(New insertParameterSQLite With {.name = "@Day", .value = League.GameDate})
            ' @CoachID is coachNum, the same coach whose database stores the email, and @TeamID
            ' comes from that coach's own TeamID.
            tempDBValues.Add(New insertParameterSQLite With {.name = "@CoachID", .value = coachNum})
            ' The new email starts with no action needed, none taken, and not yet read.
            tempDBValues.Add(New insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
            tempDBValues.Add(New insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
            tempDBValues.Add(New insertParameterSQLite With {.name = "@Read", .value = 0})
            tempDBValues.Add(New insertParameterSQLite With {.name = "@Player", .value = iReportID})
            tempDBValues.Add(New insertParameterSQLite With {.name = "@TeamID", .value = CoachList.Item(coachNum).TeamID})
            tempDBValues.Add(New insertParameterSQLite With {.name = "@Type", .value = "scoutreport"})
            ' From is bracketed because FROM is an SQL keyword and would otherwise break the
            ' column list.
            inserts = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
            g_ownerDB(CShort(CoachList.Item(coachNum).CoachID)).preparedInsert(inserts, tempDBValues, Nothing)

            ' The sound plays only when the receiving coach is the one currently loaded.
            If CoachList.Item(coachNum).CoachID = League.CoachLoaded Then
                PlayNonLoopSound("app\sound\email.wav")
            End If

            ' The head coach earns 1 scout point and the assigned slot earns 2. If the assigned
            ' slot is 1, the head coach gets all 3.
            CoachList.Item(TeamList.Item(iRatingTeam).GetCoachID(1)).ScoutPoints = CoachList.Item(TeamList.Item(iRatingTeam).GetCoachID(1)).ScoutPoints + 1
            ' This looks up the assigned slot again from GetAssignedCoach(2) rather than reading
            ' PG. Both come from the same call with nothing changing in between, so they name the
            ' same coach here.
            CoachList.Item(TeamList.Item(iRatingTeam).GetCoachID(TeamList.Item(iRatingTeam).GetAssignedCoach(2))).ScoutPoints = CoachList.Item(TeamList.Item(iRatingTeam).GetCoachID(TeamList.Item(iRatingTeam).GetAssignedCoach(2))).ScoutPoints + 2
        End If

    End Sub

End Module
