' Builds the full starting state for one simulated game from the pending selections and the league
' lists, then hands control to the page script. InitializeGame copies the *Temp selections into
' the live fields and resets the shared game record mWorking. It then sets up the referee mRef and
' fills mTeam and mCoach for index 0 (home) and index 1 (visitor) from TeamList, TeamStatsList and
' CoachList. Next it loads each side's eligible players into mPlayers, resets mStats, adjusts the
' visitor's ratings in booster games, scales ratings for injuries, and places the five depth-chart
' starters into mInGame. The order of these steps matters: GameBonus must be set before player
' ratings are read, NumPlayers must be final before the booster and injury passes, and
' CheckForSubs and UpdateScoreboard run only after both lineups are in place.
Imports ElectricUI
Partial Public Class gamescreen
    Inherits BasePageHandler
    Implements ICustomPageBackground

    ''' <summary>
    ''' Takes no arguments and returns nothing. Every input comes from shared fields and lists (the
    ''' Temp values, TeamList, PlayerList, CoachList, InjuryList, TeamStatsList, League), and every
    ''' result is written back to shared fields such as mWorking, mRef, mTeam, mCoach, mPlayers,
    ''' mStats, mInGame and mInGameStats.
    ''' </summary>
    Private Sub InitializeGame()

        ' The Temp fields hold the pending matchup. Copying them first fixes HomeID and VisitorID
        ' before they are used below as keys into TeamList, and fixes Tournament and
        ' TournamentNumber before the referee, facilities and booster rules read them.
        HomeControl = HomeControlTemp
        HomeID = HomeTeamTemp
        HomeJersey = HomeJerseyTemp
        VisitorControl = AwayControlTemp
        VisitorID = AwayTeamTemp
        VisitorJersey = AwayJerseyTemp
        Tournament = TournamentTemp
        TournamentNumber = TournamentNumberTemp
        TournamentRegion = TournamentRegionTemp
        ' The halftime marker is cleared here so a new game never starts with the previous game's
        ' halftime state.
        iHalftime = 0

        ' j is normally the side index (0 home, 1 visitor), i a player or slot index, and k an
        ' inner index. Near the end, j is reused as the starter slot 1 to 5. iEff and iRand are
        ' scratch values that are overwritten in several separate passes.
        Dim i As Integer, j As Integer, k As Integer, iEff As Integer, iRand As Integer

        With mWorking
            ' Initialize runs before the explicit assignments so that they override its defaults.
            ' Any field not assigned here, such as Momentum, keeps the value Initialize gave it
            ' unless the home facilities step below changes it.
            .Initialize()
            .Half = 1
            .Minutes = 20
            .Seconds = 0
            ' HSeconds is the same 20:00 as Minutes and Seconds expressed in seconds (20 × 60 =
            ' 1200). If the starting clock changes, both representations must be changed together.
            .HSeconds = 1200
            .ShotClock = 30
            .ScoreHome = 0
            .ScoreAway = 0
            .Possession = 0
            .Defenders = 1
            .TeamFoulsHome = 0
            .TeamFoulsAway = 0
            ' Each side starts with one full timeout and three 30-second timeouts, as the field
            ' names indicate, and both bonus flags start off.
            .HomeFullTimeOuts = 1
            .Home30sTimeOuts = 3
            .AwayFullTimeOuts = 1
            .Away30sTimeOuts = 3
            .BonusHome = False
            .BonusAway = False
            .IsStartOfGame = True
            .IsEndOfGame = False
            .EndGameCalled = False
            .IsDeadball = True
            .IsTimeout = False
            .PossessionArrow = 0
            .BallPosition = 1
            .BasketScored = False
            .IsNewPossession = True
            .HomeTech = False
            .VisitorTech = False

            ' Only indices 1 to 15 of the score arrays and 1 to 16 of the location arrays are
            ' cleared. Index 0 of each array is not touched here.
            For i = 1 To 15
                .HomeScore(i) = 0
                .VisitorScore(i) = 0
            Next i

            For i = 1 To 16
                .OffenseLocation(i) = 0     ' to handle outside position
                .DefenseLocation(i) = 0
                .DefenseLocation2(i) = 0
            Next i

            ' Lead-change and tie counters, together with the last recorded time and scores, start
            ' at zero so that lead tracking begins from a 0–0 game.
            .LeadChanges = 0
            .Ties = 0
            .LastTime = 0
            .LastHome = 0
            .LastAway = 0
            .MediaTimeOut = False
        End With

        ' Class-level flags for blowout handling and the current shooter are cleared so no shooter
        ' carries over from an earlier game.
        bBlowoutOn = False
        ShootingTeam = 0
        ShootingPlayer = 0

        With mRef
            .RefID = 0
            .RefName = "Referee"
            ' Tournament games give no home favor. Otherwise the home favor is 2 when the home
            ' team's current plus historical prestige reaches 90, and 1 below that. For example,
            ' 50 + 45 = 95 gives 2, while 50 + 39 = 89 gives 1. VisitorFavor is always 0, so only
            ' the home side can be favored.
            If Tournament = True Then
                .HomeFavor = 0
            Else
                If TeamList.Item(HomeID).CurrentPrestige + TeamList.Item(HomeID).HistoricalPrestige >= 90 Then
                    .HomeFavor = 2
                Else
                    .HomeFavor = 1
                End If
            End If

            .VisitorFavor = 0
            ' Tolerance and FoulRate are drawn again for every game from RandomRange, with bounds
            ' 70–89 and 7–12. As a result, the referee's strictness varies from game to game.
            .Tolerance = RandomRange(70, 89)
            .FoulRate = RandomRange(7, 12)
            .HomeTimesWorked = 0
            .VisitorTimesWorked = 0
            .HomeTechs = 0
            .VisitorTechs = 0
        End With

        ' The loop below uses mTeam(j).TeamID as its key for every TeamList and TeamStatsList
        ' lookup, so the two IDs are written before the loop starts.
        mTeam(0).TeamID = HomeID
        mTeam(1).TeamID = VisitorID

        ' Side 0 is the home team and side 1 the visitor. The same convention holds in mCoach,
        ' mPlayers, mStats, mInGame and mInGameStats.
        For j = 0 To 1
            With mTeam(j)
                .Initialize()
                .Arena = TeamList.Item(mTeam(j).TeamID).GetArena
                .BiggestLead = 0
                .Capacity = TeamList.Item(mTeam(j).TeamID).Capacity
                ' Ten defensive and ten offensive sets are copied slot by slot, indices 1 to 10,
                ' from the team record.
                For i = 1 To 10
                    .DefensiveSets(i) = TeamList.Item(mTeam(j).TeamID).GetDefenseSets(i)
                    .OffensiveSets(i) = TeamList.Item(mTeam(j).TeamID).GetOffenseSets(i)
                Next i

                ' Depth-chart slots 1 to 5 fill Depth_PG1 through Depth_C1 in that order. The same
                ' five slots are matched again at the end of the method to choose the starters
                ' placed in mInGame.
                .Depth_PG1 = TeamList.Item(mTeam(j).TeamID).GetDepthChart(1)
                .Depth_SG1 = TeamList.Item(mTeam(j).TeamID).GetDepthChart(2)
                .Depth_SF1 = TeamList.Item(mTeam(j).TeamID).GetDepthChart(3)
                .Depth_PF1 = TeamList.Item(mTeam(j).TeamID).GetDepthChart(4)
                .Depth_C1 = TeamList.Item(mTeam(j).TeamID).GetDepthChart(5)

                ' Depth slots 6 to 15 are packed into Depth_Bench(1..intCount) with no gaps. For
                ' example, if all ten slots are filled but the player in slot 8 is redshirted,
                ' bench entries 1 to 9 are filled and entry 10 is set to 0 below.
                intCount = 0
                For i = 6 To 15
                    If TeamList.Item(mTeam(j).TeamID).GetDepthChart(i) > 0 Then
                        ' A player counts only when not redshirted and InjuryID is below 55. The
                        ' same test at the player-loading step decides who enters mPlayers, so the
                        ' two checks must stay identical.
                        If Not PlayerList.Item(TeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).Redshirt And PlayerList.Item(TeamList.Item(mTeam(j).TeamID).GetDepthChart(i)).InjuryID < 55 Then
                            intCount = intCount + 1
                            .Depth_Bench(intCount) = TeamList.Item(mTeam(j).TeamID).GetDepthChart(i)
                        End If
                    End If
                Next i

                ' Unused bench entries are zeroed so every slot past intCount reads 0. When all
                ' ten bench players qualify, nothing is zeroed.
                If intCount < 10 Then
                    For i = intCount + 1 To 10
                        .Depth_Bench(i) = 0
                    Next i
                End If

                ' Only tournament games can override the home team's facilities. Tournament-type
                ' play modes force Facilities to 1 on GameDate 135 through 138 and use the team's
                ' own value otherwise. Any other play mode in a tournament always forces 1, and
                ' non-tournament games use the team's value.
                If Tournament Then
                    If GamePlayType = GameTypes.Tournament Or GamePlayType = GameTypes.CustomTournament Or GamePlayType = GameTypes.ChallengeTournament _
                        Or GamePlayType = GameTypes.ChallengeDailyTournament Or GamePlayType = GameTypes.DailyTournament Or GamePlayType = GameTypes.CustomDailyTournament Then

                        If League.GameDate >= 135 And League.GameDate <= 138 Then
                            .Facilities = 1
                        Else
                            .Facilities = TeamList.Item(mTeam(j).TeamID).Facilities
                        End If
                    Else
                        .Facilities = 1
                    End If
                Else
                    .Facilities = TeamList.Item(mTeam(j).TeamID).Facilities
                End If

                ' Momentum depends only on the home side's facilities: 10 or more gives 2, 7 to 9
                ' gives 1, and lower values leave Momentum as mWorking.Initialize set it. Because
                ' Facilities may have been forced to 1 just above, tournament neutral-site games
                ' get no momentum from this step.
                If j = 0 Then
                    If .Facilities >= 10 Then
                        mWorking.Momentum = 2
                    ElseIf .Facilities >= 7 Then
                        mWorking.Momentum = 1
                    End If
                End If

                .FastBreakPoints = 0

                ' A jersey choice of 0 selects the home set, 1 the away set and 2 the alternate
                ' set, together with the matching number color converted by CStr. Any other value
                ' leaves JerseyPath and NumberColor as Initialize set them.
                If j = 0 Then
                    If HomeJersey = 0 Then
                        .JerseyPath = TeamList.Item(mTeam(j).TeamID).GetHomeJerseyPath
                        .NumberColor = CStr(TeamList.Item(mTeam(j).TeamID).NumberColorHome)

                    ElseIf HomeJersey = 1 Then
                        .JerseyPath = TeamList.Item(mTeam(j).TeamID).GetAwayJerseyPath
                        .NumberColor = CStr(TeamList.Item(mTeam(j).TeamID).NumberColorAway)

                    ElseIf HomeJersey = 2 Then
                        .JerseyPath = TeamList.Item(mTeam(j).TeamID).GetAlternateJerseyPath
                        .NumberColor = CStr(TeamList.Item(mTeam(j).TeamID).NumberColorAlternate)

                    End If
                Else
                    If VisitorJersey = 0 Then
                        .JerseyPath = TeamList.Item(mTeam(j).TeamID).GetHomeJerseyPath
                        .NumberColor = CStr(TeamList.Item(mTeam(j).TeamID).NumberColorHome)

                    ElseIf VisitorJersey = 1 Then
                        .JerseyPath = TeamList.Item(mTeam(j).TeamID).GetAwayJerseyPath
                        .NumberColor = CStr(TeamList.Item(mTeam(j).TeamID).NumberColorAway)

                    ElseIf VisitorJersey = 2 Then
                        .JerseyPath = TeamList.Item(mTeam(j).TeamID).GetAlternateJerseyPath
                        .NumberColor = CStr(TeamList.Item(mTeam(j).TeamID).NumberColorAlternate)

                    End If
                End If

                .LastDefense = 0
                .LogoPath = TeamList.Item(mTeam(j).TeamID).GetLogoPath
                .MascotName = TeamList.Item(mTeam(j).TeamID).GetMascotName
                .NormalOff = TeamList.Item(mTeam(j).TeamID).NormalOff
                ' The five starter slots are counted as present; intCount here is the bench count
                ' from the loop above. It is replaced by the loaded player count once players are read.
                .NumPlayers = intCount + 5
                .OffFocus = TeamList.Item(mTeam(j).TeamID).OffFocus
                .OffPace = TeamList.Item(mTeam(j).TeamID).OffPace
                ' No play or called players exist yet. PlayerCalled holds player IDs, so 0 means
                ' none.
                .PlayCalled = 0
                .PlayerCalled(1) = 0        ' iPlayerID
                .PlayerCalled(2) = 0
                .PointsInPaint = 0
                .PressOpt = TeamList.Item(mTeam(j).TeamID).PressOpt
                .PrimeColor = CStr(TeamList.Item(mTeam(j).TeamID).PrimeColor)

                .Rank = TeamList.Item(mTeam(j).TeamID).Rank
                .SchoolName = TeamList.Item(mTeam(j).TeamID).GetSchoolName
                .SecondChancePoints = 0
                .SecondColor = CStr(TeamList.Item(mTeam(j).TeamID).SecondColor)
                .TeamAbbrev = TeamList.Item(mTeam(j).TeamID).GetTeamAbbrev
                .TeamDefense = 0
                .TeamOffense = 0
                ' TeamID is reloaded from the team record itself. From here on, the later coach
                ' and stats lookups use this stored value.
                .TeamID = TeamList.Item(mTeam(j).TeamID).TeamID
                .TeamLosses = TeamList.Item(mTeam(j).TeamID).TeamLosses
                .TeamWins = TeamList.Item(mTeam(j).TeamID).TeamWins

                .TransOff = TeamList.Item(mTeam(j).TeamID).TransOff
                .OffSetInUse = 0
                .DefSetInUse = 0
                .PressSetInUse = 11
                .TO30onScore = 0
                .TOFonScore = 0
                .LastShot = 0
                ' The substitution matrix is copied as 5 rows by 22 columns. Both bounds must
                ' match the dimensions of GetSubMatrix and SubMatrix.
                For i = 1 To 5
                    For k = 1 To 22
                        .SubMatrix(i, k) = TeamList.Item(mTeam(j).TeamID).GetSubMatrix(i, k)
                    Next k
                Next i

                ' All ten usage counters are cleared, but only nonzero playbook entries are
                ' stored. NumPlays becomes the highest filled index, not the count of filled
                ' entries. For example, if entries 1, 2 and 5 are filled, NumPlays is 5 and
                ' PlayIDs 3 and 4 keep whatever Initialize left there.
                For i = 1 To 10
                    .PlaybookUse(i) = 0
                    Dim playid As Integer = TeamList.Item(.TeamID).GetPlaybook(i)
                    If playid > 0 Then
                        .NumPlays = i
                        .PlayIDs(i) = TeamList.Item(.TeamID).GetPlaybook(i)
                    End If

                Next i

                ' Lineup combinations come from TeamStatsList, not TeamList, as 5 × 500 entries.
                ' The 22 × 500 per-game lineup statistics are then zeroed, so each game records
                ' its lineups from scratch.
                For i = 1 To 5
                    For k = 1 To 500
                        .LineupCombo(i, k) = TeamStatsList.Item(mTeam(j).TeamID).GetLineupCombo(i, k)
                    Next k
                Next i

                For i = 1 To 22
                    For k = 1 To 500
                        .LineupStat(i, k) = 0
                    Next k
                Next i

                ' The last-seen team shooting, rebounding and turnover counters start at zero for
                ' this game.
                .LastTm3PA = 0
                .LastTm3PM = 0
                .LastTmFGA = 0
                .LastTmFGM = 0
                .LastTmFTA = 0
                .LastTmFTM = 0
                .LastTmOrb = 0
                .LastTmTo = 0
                .LastTmDrb = 0

            End With

        Next

        ' These TeamIDs are overwritten inside the loop with the coach record's TeamID. The coach
        ' itself is always looked up through the team's GetCoachID(1), and each field repeats that
        ' lookup.
        mCoach(0).TeamID = HomeID
        mCoach(1).TeamID = VisitorID

        For j = 0 To 1
            With mCoach(j)
                ' The display name is the coach's first and last names joined with a single space.
                .CoachName = CoachList.Item(TeamList.Item(mTeam(j).TeamID).GetCoachID(1)).GetFirstName & " " & CoachList.Item(TeamList.Item(mTeam(j).TeamID).GetCoachID(1)).GetLastName
                .DefSkill = CoachList.Item(TeamList.Item(mTeam(j).TeamID).GetCoachID(1)).GetDefSkill(1)
                .OffSkill = CoachList.Item(TeamList.Item(mTeam(j).TeamID).GetCoachID(1)).GetOffSkill(1)
                .TeamID = CoachList.Item(TeamList.Item(mTeam(j).TeamID).GetCoachID(1)).TeamID
                .CoachPhoto = CoachList.Item(TeamList.Item(mTeam(j).TeamID).GetCoachID(1)).GetCoachPhoto
                .Temper = CoachList.Item(TeamList.Item(mTeam(j).TeamID).GetCoachID(1)).Temper
                .CrashDefReb = CoachList.Item(TeamList.Item(mTeam(j).TeamID).GetCoachID(1)).CrashDefReb
                .CrashOffReb = CoachList.Item(TeamList.Item(mTeam(j).TeamID).GetCoachID(1)).CrashOffReb
                .DefIntensity = CoachList.Item(TeamList.Item(mTeam(j).TeamID).GetCoachID(1)).DefIntensity
            End With
        Next

        ' GameBonus is the bonus divided by 6 and rounded down. For example, 13 gives Int(2.17) =
        ' 2, and any bonus below 6 gives 0. This value is added to discipline, IQ and awareness
        ' when players are loaded, so it must be set before that loop.
        mTeam(0).GameBonus = CInt(Int(HomeBonus / 6))
        mTeam(1).GameBonus = CInt(Int(AwayBonus / 6))
        '11/6/2021
        If HomeBonus > 1 Then CoachList.Item(TeamList.Item(mTeam(0).TeamID).GetAssignedCoach(2)).ScoutPoints += HomeBonus - 1
        ' As for the home side just above, a bonus above 1 adds bonus − 1 scout points to the
        ' coach returned by GetAssignedCoach(2). For example, 13 adds 12 points, while 0 or 1 adds
        ' nothing.
        If AwayBonus > 1 Then CoachList.Item(TeamList.Item(mTeam(1).TeamID).GetAssignedCoach(2)).ScoutPoints += AwayBonus - 1

        ' Depth slots 1 to 15 are walked in order, and eligible players are packed into
        ' mPlayers(j, 1..intCount). mPlayers indices are therefore not depth slots, which is why
        ' the starters are later found by PlayerID rather than by index.
        For j = 0 To 1

            intCount = 0
            For i = 1 To 15
                If TeamList.Item(mTeam(j).TeamID).GetDepthChart(i) > 0 Then
                    Dim lngID As Integer = TeamList.Item(mTeam(j).TeamID).GetDepthChart(i)

                    With PlayerList.Item(lngID)

                        If Not .Redshirt And .InjuryID < 55 Then

                            intCount = intCount + 1

                            ' Initialize runs first so that every field not assigned below starts
                            ' from its default and not from a player loaded in an earlier game.
                            mPlayers(j, intCount).Initialize()

                            mPlayers(j, intCount).bBestOption = False
                            ' Attitude is a 70/30 blend of AttitudeT and AttitudeC, rounded down
                            ' by Int.
                            mPlayers(j, intCount).Attitude = CInt(Int(.AttitudeT * 0.7 + .AttitudeC * 0.3))
                            mPlayers(j, intCount).Consistency = .Consistency
                            mPlayers(j, intCount).DefendedBy = 0
                            mPlayers(j, intCount).DepthPG = .DepthPG
                            mPlayers(j, intCount).DepthSG = .DepthSG
                            mPlayers(j, intCount).DepthSF = .DepthSF
                            mPlayers(j, intCount).DepthPF = .DepthPF
                            mPlayers(j, intCount).DepthC = .DepthC
                            mPlayers(j, intCount).DisplayHeight = .GetDisplayHeight()
                            mPlayers(j, intCount).Doubled = 0
                            mPlayers(j, intCount).Durability = .Durability
                            mPlayers(j, intCount).Ejected = False
                            mPlayers(j, intCount).Experience = .Experience
                            mPlayers(j, intCount).FirstName = .GetFirstName()
                            mPlayers(j, intCount).Height = .Height
                            mPlayers(j, intCount).IsOutOfGame = False
                            mPlayers(j, intCount).JerseyNumber = .JerseyNum
                            mPlayers(j, intCount).LastName = .GetLastName()

                            mPlayers(j, intCount).Photo = .GetPhoto()
                            mPlayers(j, intCount).PlayerID = .PlayerID
                            mPlayers(j, intCount).PlayerName = mPlayers(j, intCount).FirstName & " " & mPlayers(j, intCount).LastName
                            mPlayers(j, intCount).Position = .Position
                            mPlayers(j, intCount).Rating_3PT = .GetFG3(1)
                            ' Only a nonzero three-point rating receives the +4, so a player rated
                            ' 0 from three stays at 0.
                            If mPlayers(j, intCount).Rating_3PT > 0 Then
                                mPlayers(j, intCount).Rating_3PT += 4    'make the ratings a bit more accurate
                            End If
                            mPlayers(j, intCount).Rating_Athletic = .GetAthletic(1)
                            mPlayers(j, intCount).Rating_Block = .GetBlock(1)
                            mPlayers(j, intCount).Rating_Defender = .GetDefender(1)
                            mPlayers(j, intCount).Rating_Discipline = .GetDiscipline(1) + mTeam(j).GameBonus
                            mPlayers(j, intCount).Rating_DrawFoul = .GetDrawFoul(1)
                            mPlayers(j, intCount).Rating_DReb = .GetDReb(1)
                            mPlayers(j, intCount).Rating_Endurance = .Endurance
                            mPlayers(j, intCount).Rating_FGD = .GetFGD(1)
                            mPlayers(j, intCount).Rating_FGI = .GetFGI(1)
                            mPlayers(j, intCount).Rating_FGJ = .GetFGJ(1)
                            mPlayers(j, intCount).Rating_FT = .GetFT(1)
                            ' Free-throw ratings are capped at 99, so even a perfect source rating
                            ' cannot make free throws certain at this stage.
                            If mPlayers(j, intCount).Rating_FT >= 100 Then mPlayers(j, intCount).Rating_FT = 99

                            mPlayers(j, intCount).Rating_Handling = .GetHandling(1)
                            ' GameBonus raises discipline, basketball IQ and all ten awareness
                            ' slots for every loaded player on that side. This is the only place
                            ' the bonus enters player ratings.
                            mPlayers(j, intCount).Rating_IQ = .GetBballIQ(1) + mTeam(j).GameBonus
                            mPlayers(j, intCount).Rating_OReb = .GetOReb(1)
                            mPlayers(j, intCount).Rating_Passing = .GetPassing(1)
                            mPlayers(j, intCount).Rating_PrefDrive = .PrefDrive
                            mPlayers(j, intCount).Rating_PrefDunk = .PrefDunk
                            mPlayers(j, intCount).Rating_PrefJumper = .PrefJumper
                            mPlayers(j, intCount).Rating_PrefPerim = .PrefPerim

                            ' Roughly 15 percent of PrefPerim, rounded down, is moved from
                            ' PrefJumper to PrefPerim. The sum of the two preferences does not
                            ' change, and players with PrefPerim of 0 are skipped.
                            If mPlayers(j, intCount).Rating_PrefPerim > 0 Then
                                iRand = CInt(Int(mPlayers(j, intCount).Rating_PrefPerim * 1.15) - mPlayers(j, intCount).Rating_PrefPerim)
                                mPlayers(j, intCount).Rating_PrefPerim += iRand
                                mPlayers(j, intCount).Rating_PrefJumper -= iRand
                                'don't want to make 3pt shooters do all their perim shooting from the paint
                            End If
                            mPlayers(j, intCount).Rating_PrefPost = .PrefPost
                            mPlayers(j, intCount).Rating_Scoring = .GetScoring(1)
                            mPlayers(j, intCount).Rating_Steal = .GetSteal(1)

                            For k = 1 To 10
                                mPlayers(j, intCount).Rating_DefenseAware(k) = .GetDefenseAware(k) + mTeam(j).GameBonus
                                mPlayers(j, intCount).Rating_OffenseAware(k) = .GetOffenseAware(k) + mTeam(j).GameBonus
                            Next
                            ' Every player starts at 100 energy and 100 maximum health. The injury
                            ' pass below may lower both values or set them to 0.
                            mPlayers(j, intCount).Rating_CurrentEnergy = 100
                            mPlayers(j, intCount).Rating_MaxHealth = 100
                            mPlayers(j, intCount).SubOut = .SubOut
                            mPlayers(j, intCount).Weight = .Weight

                            ' Injury fields are copied into the game player so the injury pass can
                            ' work from mPlayers alone. Today records the league date of this
                            ' game.
                            mPlayers(j, intCount).InjuryID = .InjuryID
                            mPlayers(j, intCount).TimeInjured = .TimeInjured
                            mPlayers(j, intCount).DayInjured = .DayInjured
                            mPlayers(j, intCount).TotalInjury = .InjuryLength
                            mPlayers(j, intCount).Today = League.GameDate

                            ' The stats PlayerID is stored at the packed index intCount, so
                            ' mStats(j, n) lines up with mPlayers(j, n).
                            mStats(j, intCount).PlayerID = .PlayerID
                        End If
                    End With
                End If
                ' This reset is indexed by the depth slot i, not by intCount. It runs for every
                ' slot from 1 to 15, whether or not that slot was filled or eligible.
                With mStats(j, i)
                    .Initialize()
                    .SeasonID = 0
                    .GamesPlayedIn = 0
                    .GamesStarted = 0
                    .SecondsPlayed = 0
                    .FGA = 0
                    .FGM = 0
                    .FTA = 0
                    .FTM = 0
                    .FGA3 = 0
                    .FGM3 = 0
                    .Points = 0
                    .Assists = 0
                    .ORebs = 0
                    .DRebs = 0
                    .Steals = 0
                    .Blocks = 0
                    .Turnovers = 0
                    .Fouls = 0
                    .Touches = 0
                    .OnFloor = 0
                    .OffFloor = 0
                    .DrivesFaced = 0
                    .DrivesStopped = 0
                    .ShotsFaced = 0
                    .PointsAllowed = 0
                    .TOForced = 0
                    .Charges = 0
                    .Techs = 0
                    For k = 1 To 16
                        .FGLocA(j) = 0
                        .FGLocM(j) = 0
                    Next k

                End With

            Next i
            ' The provisional count from the bench step is replaced with the number of players
            ' actually loaded. The booster, injury and starter loops below all iterate up to this
            ' value.
            mTeam(j).NumPlayers = intCount
        Next j

        ' Booster adjustments apply to every non-tournament game. In the NCAA and NIT they apply
        ' only before GameDate 332, in the WNIT only before 331, and in any other tournament
        ' never. For example, an NCAA game on date 331 qualifies, while one on date 332 does not.
        Dim bBooster As Boolean

        If Tournament = False Then
            bBooster = True
        Else
            If TournamentNumber = TournamentTypes.NCAA Or TournamentNumber = TournamentTypes.NIT Then
                If League.GameDate < 332 Then
                    bBooster = True
                Else
                    bBooster = False
                End If
            ElseIf TournamentNumber = TournamentTypes.WNIT Then
                If League.GameDate < 331 Then
                    bBooster = True
                Else
                    bBooster = False
                End If
            Else
                bBooster = False
            End If

        End If

        If bBooster Then

            ' The loop covers only side 1, so the adjustment changes only the visitor's ratings.
            For j = 1 To 1
                For i = 1 To mTeam(j).NumPlayers
                    With mPlayers(j, i)
                        ' The shooting multiplier iEff depends on one draw from 1 to 100 and the
                        ' player's Consistency. With Consistency 60, the four tiers give 100, 98 +
                        ' 1 = 99, 97 + 2 = 99 and 96 + 2 = 98.
                        iRand = RandomRange(1, 100)

                        If iRand <= 20 Then
                            iEff = 100
                        ElseIf iRand <= 50 Then
                            iEff = CInt(98 + Int(.Consistency / 50))
                        ElseIf iRand <= 95 Then
                            iEff = CInt(97 + Int(.Consistency / 30))
                        Else
                            iEff = CInt(96 + Int(.Consistency / 25))

                        End If

                        ' Each shooting rating is multiplied by iEff/100 and rounded down. For
                        ' example, FGJ 80 at iEff 99 becomes Int(79.2) = 79.
                        .Rating_FGD = CInt(Int(.Rating_FGD * (iEff / 100)))
                        .Rating_FGI = CInt(Int(.Rating_FGI * (iEff / 100)))
                        .Rating_FGJ = CInt(Int(.Rating_FGJ * (iEff / 100)))
                        .Rating_FT = CInt(Int(.Rating_FT * (iEff / 100)))
                        .Rating_3PT = CInt(Int(.Rating_3PT * (iEff / 100)))
                        ' Non-shooting ratings always use the lowest-tier formula, whatever the
                        ' draw was. Consistency 60 gives 98, and Consistency 100 gives 100, which
                        ' leaves those ratings unchanged.
                        iEff = CInt(96 + Int(.Consistency / 25))
                        .Rating_Scoring = CInt(Int(.Rating_Scoring * (iEff / 100)))
                        .Rating_Passing = CInt(Int(.Rating_Passing * (iEff / 100)))
                        .Rating_Handling = CInt(Int(.Rating_Handling * (iEff / 100)))
                        .Rating_OReb = CInt(Int(.Rating_OReb * (iEff / 100)))
                        .Rating_DReb = CInt(Int(.Rating_DReb * (iEff / 100)))
                        .Rating_Block = CInt(Int(.Rating_Block * (iEff / 100)))
                        .Rating_Steal = CInt(Int(.Rating_Steal * (iEff / 100)))
                        .Rating_Defender = CInt(Int(.Rating_Defender * (iEff / 100)))
                        .Rating_Athletic = CInt(Int(.Rating_Athletic * (iEff / 100)))

                    End With
                Next i
            Next j
        End If

        'injury

        For j = 0 To 1
            ' This pass covers only the NumPlayers loaded players on each side. It runs after the
            ' booster, so a visitor's boosted ratings are scaled again here.
            For i = 1 To mTeam(j).NumPlayers
                With mPlayers(j, i)
                    If .InjuryID > 0 Then

                        ' Injury codes 4 and below reach full effect once TimeInjured is at least
                        ' half of TotalInjury. Higher codes reach full effect at one tenth.
                        ' TotalInjury is a divisor, so any player with a nonzero InjuryID needs a
                        ' nonzero TotalInjury.
                        If InjuryList.Item(.InjuryID).InjuryCode <= 4 Then

                            If .TimeInjured / .TotalInjury >= 0.5 Then
                                ' At full effect, each rating is multiplied by the injury's
                                ' matching percentage, rounded down, and increased by 1. The +1
                                ' keeps a nonnegative rating from dropping to 0. Endurance,
                                ' athleticism and maximum health all use EffEndurance.
                                .Rating_FGD = CInt(Int(.Rating_FGD * (InjuryList.Item(.InjuryID).EffShooting / 100)) + 1)
                                .Rating_FGI = CInt(Int(.Rating_FGI * (InjuryList.Item(.InjuryID).EffShooting / 100)) + 1)
                                .Rating_FGJ = CInt(Int(.Rating_FGJ * (InjuryList.Item(.InjuryID).EffShooting / 100)) + 1)
                                .Rating_FT = CInt(Int(.Rating_FT * (InjuryList.Item(.InjuryID).EffShooting / 100)) + 1)
                                .Rating_3PT = CInt(Int(.Rating_3PT * (InjuryList.Item(.InjuryID).EffShooting / 100)) + 1)
                                .Rating_Scoring = CInt(Int(.Rating_Scoring * (InjuryList.Item(.InjuryID).EffScoring / 100)) + 1)
                                .Rating_Passing = CInt(Int(.Rating_Passing * (InjuryList.Item(.InjuryID).EffPassing / 100)) + 1)
                                .Rating_Handling = CInt(Int(.Rating_Handling * (InjuryList.Item(.InjuryID).EffHandling / 100)) + 1)
                                .Rating_OReb = CInt(Int(.Rating_OReb * (InjuryList.Item(.InjuryID).EffRebounding / 100)) + 1)
                                .Rating_DReb = CInt(Int(.Rating_DReb * (InjuryList.Item(.InjuryID).EffRebounding / 100)) + 1)
                                .Rating_Block = CInt(Int(.Rating_Block * (InjuryList.Item(.InjuryID).EffBlocking / 100)) + 1)
                                .Rating_Steal = CInt(Int(.Rating_Steal * (InjuryList.Item(.InjuryID).EffStealing / 100)) + 1)
                                .Rating_Defender = CInt(Int(.Rating_Defender * (InjuryList.Item(.InjuryID).EffDefense / 100)) + 1)
                                .Rating_Athletic = CInt(Int(.Rating_Athletic * (InjuryList.Item(.InjuryID).EffEndurance / 100)) + 1)
                                .Rating_Endurance = CInt(Int(.Rating_Endurance * (InjuryList.Item(.InjuryID).EffEndurance / 100)) + 1)
                                .Rating_MaxHealth = CInt(Int(.Rating_MaxHealth * (InjuryList.Item(.InjuryID).EffEndurance / 100)) + 1)

                            Else
                                ' Below the threshold, the percentage is blended toward 100 by
                                ' ((TotalInjury/2 − TimeInjured)/(TotalInjury/2)). For example,
                                ' with Eff 80, TotalInjury 10 and TimeInjured 2, the factor is
                                ' 0.6, giving 80 + 20 × 0.6 = 92. A rating of 70 then becomes
                                ' Int(64.4) + 1 = 65.
                                .Rating_FGD = CInt(Int(.Rating_FGD * (InjuryList.Item(.InjuryID).EffShooting + (100 - InjuryList.Item(.InjuryID).EffShooting) _
                                    * (((.TotalInjury / 2) - .TimeInjured) / (.TotalInjury / 2))) / 100) + 1)
                                .Rating_FGI = CInt(Int(.Rating_FGI * (InjuryList.Item(.InjuryID).EffShooting + (100 - InjuryList.Item(.InjuryID).EffShooting) _
                                    * (((.TotalInjury / 2) - .TimeInjured) / (.TotalInjury / 2))) / 100) + 1)
                                .Rating_FGJ = CInt(Int(.Rating_FGJ * (InjuryList.Item(.InjuryID).EffShooting + (100 - InjuryList.Item(.InjuryID).EffShooting) _
                                    * (((.TotalInjury / 2) - .TimeInjured) / (.TotalInjury / 2))) / 100) + 1)
                                .Rating_FT = CInt(Int(.Rating_FT * (InjuryList.Item(.InjuryID).EffShooting + (100 - InjuryList.Item(.InjuryID).EffShooting) _
                                    * (((.TotalInjury / 2) - .TimeInjured) / (.TotalInjury / 2))) / 100) + 1)
                                .Rating_3PT = CInt(Int(.Rating_3PT * (InjuryList.Item(.InjuryID).EffShooting + (100 - InjuryList.Item(.InjuryID).EffShooting) _
                                    * (((.TotalInjury / 2) - .TimeInjured) / (.TotalInjury / 2))) / 100) + 1)
                                .Rating_Scoring = CInt(Int(.Rating_Scoring * (InjuryList.Item(.InjuryID).EffScoring + (100 - InjuryList.Item(.InjuryID).EffScoring) _
                                    * (((.TotalInjury / 2) - .TimeInjured) / (.TotalInjury / 2))) / 100) + 1)
                                .Rating_Passing = CInt(Int(.Rating_Passing * (InjuryList.Item(.InjuryID).EffPassing + (100 - InjuryList.Item(.InjuryID).EffPassing) _
                                    * (((.TotalInjury / 2) - .TimeInjured) / (.TotalInjury / 2))) / 100) + 1)
                                .Rating_Handling = CInt(Int(.Rating_Handling * (InjuryList.Item(.InjuryID).EffHandling + (100 - InjuryList.Item(.InjuryID).EffHandling) _
                                    * (((.TotalInjury / 2) - .TimeInjured) / (.TotalInjury / 2))) / 100) + 1)
                                .Rating_OReb = CInt(Int(.Rating_OReb * (InjuryList.Item(.InjuryID).EffRebounding + (100 - InjuryList.Item(.InjuryID).EffRebounding) _
                                    * (((.TotalInjury / 2) - .TimeInjured) / (.TotalInjury / 2))) / 100) + 1)
                                .Rating_DReb = CInt(Int(.Rating_DReb * (InjuryList.Item(.InjuryID).EffRebounding + (100 - InjuryList.Item(.InjuryID).EffRebounding) _
                                    * (((.TotalInjury / 2) - .TimeInjured) / (.TotalInjury / 2))) / 100) + 1)
                                .Rating_Block = CInt(Int(.Rating_Block * (InjuryList.Item(.InjuryID).EffBlocking + (100 - InjuryList.Item(.InjuryID).EffBlocking) _
                                    * (((.TotalInjury / 2) - .TimeInjured) / (.TotalInjury / 2))) / 100) + 1)
                                .Rating_Steal = CInt(Int(.Rating_Steal * (InjuryList.Item(.InjuryID).EffStealing + (100 - InjuryList.Item(.InjuryID).EffStealing) _
                                    * (((.TotalInjury / 2) - .TimeInjured) / (.TotalInjury / 2))) / 100) + 1)
                                .Rating_Defender = CInt(Int(.Rating_Defender * (InjuryList.Item(.InjuryID).EffDefense + (100 - InjuryList.Item(.InjuryID).EffDefense) _
                                    * (((.TotalInjury / 2) - .TimeInjured) / (.TotalInjury / 2))) / 100) + 1)
                                .Rating_Athletic = CInt(Int(.Rating_Athletic * (InjuryList.Item(.InjuryID).EffEndurance + (100 - InjuryList.Item(.InjuryID).EffEndurance) _
                                    * (((.TotalInjury / 2) - .TimeInjured) / (.TotalInjury / 2))) / 100) + 1)
                                .Rating_Endurance = CInt(Int(.Rating_Endurance * (InjuryList.Item(.InjuryID).EffEndurance + (100 - InjuryList.Item(.InjuryID).EffEndurance) _
                                    * (((.TotalInjury / 2) - .TimeInjured) / (.TotalInjury / 2))) / 100) + 1)
                                .Rating_MaxHealth = CInt(Int(.Rating_MaxHealth * (InjuryList.Item(.InjuryID).EffEndurance + (100 - InjuryList.Item(.InjuryID).EffEndurance) _
                                    * (((.TotalInjury / 2) - .TimeInjured) / (.TotalInjury / 2))) / 100) + 1)

                            End If

                        Else

                            ' Codes above 4 use the same full-effect formula as above, but switch
                            ' to it once TimeInjured reaches one tenth of TotalInjury.
                            If .TimeInjured / .TotalInjury >= 0.1 Then
                                .Rating_FGD = CInt(Int(.Rating_FGD * (InjuryList.Item(mPlayers(j, i).InjuryID).EffShooting / 100)) + 1)
                                .Rating_FGI = CInt(Int(.Rating_FGI * (InjuryList.Item(mPlayers(j, i).InjuryID).EffShooting / 100)) + 1)
                                .Rating_FGJ = CInt(Int(.Rating_FGJ * (InjuryList.Item(mPlayers(j, i).InjuryID).EffShooting / 100)) + 1)
                                .Rating_FT = CInt(Int(.Rating_FT * (InjuryList.Item(mPlayers(j, i).InjuryID).EffShooting / 100)) + 1)
                                .Rating_3PT = CInt(Int(.Rating_3PT * (InjuryList.Item(mPlayers(j, i).InjuryID).EffShooting / 100)) + 1)
                                .Rating_Scoring = CInt(Int(.Rating_Scoring * (InjuryList.Item(mPlayers(j, i).InjuryID).EffScoring / 100)) + 1)
                                .Rating_Passing = CInt(Int(.Rating_Passing * (InjuryList.Item(mPlayers(j, i).InjuryID).EffPassing / 100)) + 1)
                                .Rating_Handling = CInt(Int(.Rating_Handling * (InjuryList.Item(mPlayers(j, i).InjuryID).EffHandling / 100)) + 1)
                                .Rating_OReb = CInt(Int(.Rating_OReb * (InjuryList.Item(mPlayers(j, i).InjuryID).EffRebounding / 100)) + 1)
                                .Rating_DReb = CInt(Int(.Rating_DReb * (InjuryList.Item(mPlayers(j, i).InjuryID).EffRebounding / 100)) + 1)
                                .Rating_Block = CInt(Int(.Rating_Block * (InjuryList.Item(mPlayers(j, i).InjuryID).EffBlocking / 100)) + 1)
                                .Rating_Steal = CInt(Int(.Rating_Steal * (InjuryList.Item(mPlayers(j, i).InjuryID).EffStealing / 100)) + 1)
                                .Rating_Defender = CInt(Int(.Rating_Defender * (InjuryList.Item(mPlayers(j, i).InjuryID).EffDefense / 100)) + 1)
                                .Rating_Athletic = CInt(Int(.Rating_Athletic * (InjuryList.Item(mPlayers(j, i).InjuryID).EffEndurance / 100)) + 1)
                                .Rating_Endurance = CInt(Int(.Rating_Endurance * (InjuryList.Item(mPlayers(j, i).InjuryID).EffEndurance / 100)) + 1)
                                .Rating_MaxHealth = CInt(Int(.Rating_MaxHealth * (InjuryList.Item(mPlayers(j, i).InjuryID).EffEndurance / 100)) + 1)

                            Else
                                ' This uses the same half-based blend as the lower codes. Just
                                ' below the one-tenth point, the factor is (0.5 − 0.1)/0.5 = 0.8,
                                ' so a large part of the healthy value is still kept.
                                .Rating_FGD = CInt(Int(.Rating_FGD * (InjuryList.Item(mPlayers(j, i).InjuryID).EffShooting + (100 - InjuryList.Item(mPlayers(j, i).InjuryID).EffShooting) _
                                    * (((.TotalInjury / 2) - .TimeInjured) / (.TotalInjury / 2))) / 100) + 1)
                                .Rating_FGI = CInt(Int(.Rating_FGI * (InjuryList.Item(mPlayers(j, i).InjuryID).EffShooting + (100 - InjuryList.Item(mPlayers(j, i).InjuryID).EffShooting) _
                                    * (((.TotalInjury / 2) - .TimeInjured) / (.TotalInjury / 2))) / 100) + 1)
                                .Rating_FGJ = CInt(Int(.Rating_FGJ * (InjuryList.Item(mPlayers(j, i).InjuryID).EffShooting + (100 - InjuryList.Item(mPlayers(j, i).InjuryID).EffShooting) _
                                    * (((.TotalInjury / 2) - .TimeInjured) / (.TotalInjury / 2))) / 100) + 1)
                                .Rating_FT = CInt(Int(.Rating_FT * (InjuryList.Item(mPlayers(j, i).InjuryID).EffShooting + (100 - InjuryList.Item(mPlayers(j, i).InjuryID).EffShooting) _
                                    * (((.TotalInjury / 2) - .TimeInjured) / (.TotalInjury / 2))) / 100) + 1)
                                .Rating_3PT = CInt(Int(.Rating_3PT * (InjuryList.Item(mPlayers(j, i).InjuryID).EffShooting + (100 - InjuryList.Item(mPlayers(j, i).InjuryID).EffShooting) _
                                    * (((.TotalInjury / 2) - .TimeInjured) / (.TotalInjury / 2))) / 100) + 1)
                                .Rating_Scoring = CInt(Int(.Rating_Scoring * (InjuryList.Item(mPlayers(j, i).InjuryID).EffScoring + (100 - InjuryList.Item(mPlayers(j, i).InjuryID).EffScoring) _
                                    * (((.TotalInjury / 2) - .TimeInjured) / (.TotalInjury / 2))) / 100) + 1)
                                .Rating_Passing = CInt(Int(.Rating_Passing * (InjuryList.Item(mPlayers(j, i).InjuryID).EffPassing + (100 - InjuryList.Item(mPlayers(j, i).InjuryID).EffPassing) _
                                    * (((.TotalInjury / 2) - .TimeInjured) / (.TotalInjury / 2))) / 100) + 1)
                                .Rating_Handling = CInt(Int(.Rating_Handling * (InjuryList.Item(mPlayers(j, i).InjuryID).EffHandling + (100 - InjuryList.Item(mPlayers(j, i).InjuryID).EffHandling) _
                                    * (((.TotalInjury / 2) - .TimeInjured) / (.TotalInjury / 2))) / 100) + 1)
                                .Rating_OReb = CInt(Int(.Rating_OReb * (InjuryList.Item(mPlayers(j, i).InjuryID).EffRebounding + (100 - InjuryList.Item(mPlayers(j, i).InjuryID).EffRebounding) _
                                    * (((.TotalInjury / 2) - .TimeInjured) / (.TotalInjury / 2))) / 100) + 1)
                                .Rating_DReb = CInt(Int(.Rating_DReb * (InjuryList.Item(mPlayers(j, i).InjuryID).EffRebounding + (100 - InjuryList.Item(mPlayers(j, i).InjuryID).EffRebounding) _
                                    * (((.TotalInjury / 2) - .TimeInjured) / (.TotalInjury / 2))) / 100) + 1)
                                .Rating_Block = CInt(Int(.Rating_Block * (InjuryList.Item(mPlayers(j, i).InjuryID).EffBlocking + (100 - InjuryList.Item(mPlayers(j, i).InjuryID).EffBlocking) _
                                    * (((.TotalInjury / 2) - .TimeInjured) / (.TotalInjury / 2))) / 100) + 1)
                                .Rating_Steal = CInt(Int(.Rating_Steal * (InjuryList.Item(mPlayers(j, i).InjuryID).EffStealing + (100 - InjuryList.Item(mPlayers(j, i).InjuryID).EffStealing) _
                                    * (((.TotalInjury / 2) - .TimeInjured) / (.TotalInjury / 2))) / 100) + 1)
                                .Rating_Defender = CInt(Int(.Rating_Defender * (InjuryList.Item(mPlayers(j, i).InjuryID).EffDefense + (100 - InjuryList.Item(mPlayers(j, i).InjuryID).EffDefense) _
                                    * (((.TotalInjury / 2) - .TimeInjured) / (.TotalInjury / 2))) / 100) + 1)
                                .Rating_Athletic = CInt(Int(.Rating_Athletic * (InjuryList.Item(mPlayers(j, i).InjuryID).EffEndurance + (100 - InjuryList.Item(mPlayers(j, i).InjuryID).EffEndurance) _
                                    * (((.TotalInjury / 2) - .TimeInjured) / (.TotalInjury / 2))) / 100) + 1)
                                .Rating_Endurance = CInt(Int(.Rating_Endurance * (InjuryList.Item(mPlayers(j, i).InjuryID).EffEndurance + (100 - InjuryList.Item(mPlayers(j, i).InjuryID).EffEndurance) _
                                    * (((.TotalInjury / 2) - .TimeInjured) / (.TotalInjury / 2))) / 100) + 1)
                                .Rating_MaxHealth = CInt(Int(.Rating_MaxHealth * (InjuryList.Item(mPlayers(j, i).InjuryID).EffEndurance + (100 - InjuryList.Item(mPlayers(j, i).InjuryID).EffEndurance) _
                                    * (((.TotalInjury / 2) - .TimeInjured) / (.TotalInjury / 2))) / 100) + 1)
                            End If
                        End If
                    End If
                    ' Energy is set after the ratings pass, so Rating_MaxHealth here has already
                    ' been scaled by the injury.
                    If mPlayers(j, i).InjuryID <> 0 Then

                        If InjuryList.Item(mPlayers(j, i).InjuryID).InjuryCode <= 4 Then
                            ' A player whose reduced maximum health is within 5 of the SubOut
                            ' threshold has it halved, but only on a side whose control value is
                            ' 0. For example, MaxHealth 55 with SubOut 50 becomes 27. In every
                            ' other case, energy simply starts at the maximum.
                            If mPlayers(j, i).Rating_MaxHealth <= mPlayers(j, i).SubOut + 5 Then
                                If (j = 0 And HomeControl = 0) Or (j = 1 And VisitorControl = 0) Then
                                    mPlayers(j, i).Rating_MaxHealth = CInt(Int(mPlayers(j, i).Rating_MaxHealth * 0.5))
                                    mPlayers(j, i).Rating_CurrentEnergy = mPlayers(j, i).Rating_MaxHealth
                                Else
                                    mPlayers(j, i).Rating_CurrentEnergy = mPlayers(j, i).Rating_MaxHealth
                                End If
                            Else
                                mPlayers(j, i).Rating_CurrentEnergy = mPlayers(j, i).Rating_MaxHealth
                            End If

                        ElseIf InjuryList.Item(mPlayers(j, i).InjuryID).InjuryCode <= 6 Then
                            ' Codes 5 and 6 sit the player out once a tenth of the injury has
                            ' passed, with energy and health set to 0 and IsOutOfGame set. Before
                            ' that point, they follow the same halving rule as codes 4 and below.
                            If mPlayers(j, i).TimeInjured / mPlayers(j, i).TotalInjury >= 0.1 Then
                                mPlayers(j, i).Rating_CurrentEnergy = 0
                                mPlayers(j, i).Rating_MaxHealth = 0
                                mPlayers(j, i).IsOutOfGame = True
                            Else
                                If mPlayers(j, i).Rating_MaxHealth <= mPlayers(j, i).SubOut + 5 Then
                                    If (j = 0 And HomeControl = 0) Or (j = 1 And VisitorControl = 0) Then
                                        mPlayers(j, i).Rating_MaxHealth = CInt(Int(mPlayers(j, i).Rating_MaxHealth * 0.5))
                                        mPlayers(j, i).Rating_CurrentEnergy = mPlayers(j, i).Rating_MaxHealth
                                    Else
                                        mPlayers(j, i).Rating_CurrentEnergy = mPlayers(j, i).Rating_MaxHealth
                                    End If
                                Else
                                    mPlayers(j, i).Rating_CurrentEnergy = mPlayers(j, i).Rating_MaxHealth
                                End If
                            End If
                        ElseIf InjuryList.Item(mPlayers(j, i).InjuryID).InjuryCode = 7 Then
                            ' Code 7 always removes the player for the whole game. Codes above 7
                            ' match none of these branches, so CurrentEnergy stays at 100.
                            mPlayers(j, i).Rating_CurrentEnergy = 0
                            mPlayers(j, i).Rating_MaxHealth = 0
                            mPlayers(j, i).IsOutOfGame = True
                        End If

                    End If
                End With
            Next

        Next

        ' For each side in turn, lHome sums the starters' Rating_Defender and lAway sums their
        ' Rating_Scoring, whichever team is being processed.
        Dim lHome As Integer, lAway As Integer

        lHome = 0
        lAway = 0

        For j = 1 To 5
            For i = 1 To mTeam(0).NumPlayers
                ' A starter is the loaded player whose PlayerID equals depth slot j. If that
                ' player was skipped as redshirted or injured, slot j in mInGame is not filled by
                ' this loop, yet the divisor below remains 5.
                If mPlayers(0, i).PlayerID = TeamList.Item(HomeID).GetDepthChart(j) Then
                    mInGame(0, j) = mPlayers(0, i)
                    ' Each starter starts out matched by its slot number to the opposing starter
                    ' in the same slot. DefendedByOrig keeps that original pairing.
                    mInGame(0, j).DefendedBy = j
                    mInGameStats(0, j) = mStats(0, i)
                    lHome = lHome + mInGame(0, j).Rating_Defender
                    lAway = lAway + mInGame(0, j).Rating_Scoring
                    mInGame(0, j).DefendedByOrig = j

                    ' Setting i to the loop limit ends the inner search after the first match, so
                    ' the rest of the roster is not scanned.
                    i = mTeam(0).NumPlayers
                End If
            Next
        Next

        ' Team ratings are the five-starter averages, rounded down. For example, defender ratings
        ' of 70, 65, 80, 75 and 60 sum to 350, giving TeamDefense 70.
        mTeam(0).TeamDefense = CInt(Int(lHome / 5))
        mTeam(0).TeamOffense = CInt(Int(lAway / 5))

        lHome = 0
        lAway = 0

        ' The visitor's starters are matched the same way, using VisitorID's depth chart against
        ' side 1's loaded players.
        For j = 1 To 5
            For i = 1 To mTeam(1).NumPlayers
                If mPlayers(1, i).PlayerID = TeamList.Item(VisitorID).GetDepthChart(j) Then
                    mInGame(1, j) = mPlayers(1, i)
                    mInGame(1, j).DefendedBy = j
                    mInGameStats(1, j) = mStats(1, i)
                    lHome = lHome + mInGame(1, j).Rating_Defender
                    lAway = lAway + mInGame(1, j).Rating_Scoring
                    mInGame(1, j).DefendedByOrig = j
                    i = mTeam(1).NumPlayers
                End If
            Next i
        Next j

        ' The visitor's team ratings use the same divide-by-5 averages, after which both injury
        ' popups are cleared.
        mTeam(1).TeamDefense = CInt(Int(lHome / 5))
        mTeam(1).TeamOffense = CInt(Int(lAway / 5))
        ShowingHomePopup = False
        ShowingAwayPopup = False
        ' CheckForSubs and UpdateScoreboard run only after both mInGame lineups and team averages
        ' exist. Moving them earlier would make them work on empty lineups.
        CheckForSubs()
        UpdateScoreboard()
        ' g_webUI.messagePumpAll(1) is called 100 times before the page's vbInitGame script
        ' function is invoked through executeJavaScript.
        For j = 1 To 100
            g_webUI.messagePumpAll(1)
        Next
        g_webUI.executeJavaScript("vbInitGame()")
    End Sub

End Class
