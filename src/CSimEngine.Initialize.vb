' Sets up one simulated game between HomeID and VisitorID and then plays it through to the end.
' Initialize resets the clock, score and timeout state in mWorking and builds the referee in mRef.
' It then copies team settings, depth charts, playbooks and lineup data into mTeam (index 0 home,
' 1 visitor) and coach data into mCoach, and rolls a scouting bonus per side. Eligible players go
' into mPlayers with zeroed rows in mStats, and their ratings are scaled by a random form factor
' and by injury effects. Starters are matched into mInGame and opening text is built in sGamePBP
' before the possession loop runs. The order matters: GameBonus is set before player ratings add
' it, NumPlayers is final before the rating passes loop over it, and the energy pass reads
' MaxHealth after the injury scaling has changed it.
Partial Public Class CSimEngine
    ''' <summary>
    ''' Before calling, HomeID, VisitorID, Tournament, GameType, TournamentNumber, HomeJersey,
    ''' VisitorJersey, HomeControl and VisitorControl must be set, because every section below reads
    ''' them. The method returns only after RunPossession has set mWorking.IsEndOfGame.
    ''' </summary>
    Public Sub Initialize()
        PSDoevents()

        ' Cleared here and rebuilt near the end with the welcome text, so no text from an earlier
        ' call is left over.
        sGamePBP = ""

        Dim a As Integer
        Dim b As Integer
        Dim c As Integer
        Dim e As Integer
        Dim p As Integer
        Dim x As Integer
        Dim y As Integer
        Dim z As Integer
        Dim r As Integer
        Dim t As Integer
        Dim f As Integer
        ' Holds the amount moved from jumper preference to perimeter preference for one player at
        ' a time.
        Dim tmpDis As Integer
        ' Decides whether the random form-factor pass runs over player ratings. It is set from
        ' Tournament, TournamentNumber and League.GameDate after players are loaded.
        Dim UseFT As Boolean

        '   Initialize working game variables
        With mWorking
            ' Initialize is called first, so every assignment below overrides whatever it leaves
            ' in these fields.
            .Initialize()
            .Half = 1
            .Minutes = 20
            .Seconds = 0
            ' HSeconds holds the same half clock in seconds, so it must agree with Minutes and
            ' Seconds: 20 minutes times 60 gives 1200.
            .HSeconds = 1200
            .ShotClock = 30
            .ScoreHome = 0
            .ScoreAway = 0
            ' Momentum starts at zero here and may be raised in the team loop from the home team's
            ' facilities, so this reset has to come before that loop.
            .Momentum = 0
            .Possession = 0
            .Defenders = 1
            .TeamFoulsHome = 0
            .TeamFoulsAway = 0
            ' Each side starts with one full timeout and three 30-second timeouts.
            .HomeFullTimeOuts = 1
            .Home30sTimeOuts = 3
            .AwayFullTimeOuts = 1
            .Away30sTimeOuts = 3
            .BonusHome = False
            .BonusAway = False
            .IsStartOfGame = True
            .IsEndOfGame = False
            .IsDeadball = True
            .IsTimeout = False
            .PossessionArrow = 0
            .BallPosition = 1
            .BasketScored = False
            .IsNewPossession = True
            .HomeTech = False
            .VisitorTech = False
            ' Slots 1 to 15 of both per-period score arrays are zeroed for each side.
            For f = 1 To 15
                .HomeScore(f) = 0
                .VisitorScore(f) = 0
            Next f
            ' Slot 1 to 16 location arrays are zeroed, the same range used for the FGLocA and
            ' FGLocM arrays in the stats reset further down.
            For f = 1 To 16
                .OffenseLocation(f) = 0
                .DefenseLocation(f) = 0
                .DefenseLocation2(f) = 0
            Next f
            .LeadChanges = 0
            .Ties = 0
            .MediaTimeOut = False
        End With

        bBlowoutOn = False

        ' Cleared so no shooter from an earlier call is carried into the new game.
        ShootingTeam = 0
        ShootingPlayer = 0

        '   Initialize working ref variables
        With mRef
            .RefID = 0
            .RefName = "Referee"
            ' In tournament games the home side gets no referee favor. Otherwise HomeFavor is 2
            ' when the home team's current plus historical prestige reaches 90 (for example 50 +
            ' 45 = 95), and 1 otherwise.
            If Tournament = True Then
                .HomeFavor = 0
            Else
                If (TeamList.Item(HomeID).CurrentPrestige + TeamList.Item(HomeID).HistoricalPrestige) >= 90 Then
                    .HomeFavor = 2
                Else
                    .HomeFavor = 1
                End If
            End If
            .VisitorFavor = 0
            ' Tolerance and FoulRate are drawn once per game from RandomRange. They stay fixed for
            ' every possession that follows.
            .Tolerance = RandomRange(70, 89)
            .FoulRate = RandomRange(7, 12)
            .HomeTimesWorked = 0
            .VisitorTimesWorked = 0
            .HomeTechs = 0
            .VisitorTechs = 0
        End With

        '   Initialize Teams
        mTeam(0).TeamID = HomeID
        ' The loop below reads mTeam(p).TeamID after calling .Initialize(), so the IDs set here
        ' must still be present after that call.
        mTeam(1).TeamID = VisitorID
        For p = 0 To 1
            With mTeam(p)
                .Initialize()

                .Arena = TeamList.Item(mTeam(p).TeamID).GetArena
                .BiggestLead = 0
                .Capacity = TeamList.Item(mTeam(p).TeamID).Capacity
                For a = 1 To 10
                    ' Ten defensive and ten offensive set entries are copied from the team record.
                    .DefensiveSets(a) = TeamList.Item(mTeam(p).TeamID).GetDefenseSets(a)
                    .OffensiveSets(a) = TeamList.Item(mTeam(p).TeamID).GetOffenseSets(a)
                Next a
                ' The five first-string depth slots are copied without the redshirt and injury
                ' filter. Only the bench below is filtered.
                .Depth_PG1 = TeamList.Item(mTeam(p).TeamID).GetDepthChart(1)
                .Depth_SG1 = TeamList.Item(mTeam(p).TeamID).GetDepthChart(2)
                .Depth_SF1 = TeamList.Item(mTeam(p).TeamID).GetDepthChart(3)
                .Depth_PF1 = TeamList.Item(mTeam(p).TeamID).GetDepthChart(4)
                .Depth_C1 = TeamList.Item(mTeam(p).TeamID).GetDepthChart(5)

                ' Bench players
                x = 0
                ' Bench candidates come from depth slots 6 to 15. A candidate must have a positive
                ' id, not be redshirted and have an InjuryID below 55. Survivors are packed into
                ' Depth_Bench from 1 upward with no gaps. For example, if slot 7 fails the filter,
                ' slot 6 becomes Depth_Bench(1) and slot 8 becomes Depth_Bench(2).
                For a = 6 To 15
                    If TeamList.Item(mTeam(p).TeamID).GetDepthChart(a) > 0 Then
                        If PlayerList.Item(TeamList.Item(mTeam(p).TeamID).GetDepthChart(a)).Redshirt = False And PlayerList.Item((TeamList.Item(mTeam(p).TeamID).GetDepthChart(a))).InjuryID < 55 Then
                            x = x + 1
                            .Depth_Bench(x) = TeamList.Item(mTeam(p).TeamID).GetDepthChart(a)
                        End If
                    End If
                Next a
                ' The unused tail of Depth_Bench is zeroed so a shorter bench leaves no stale ids.
                ' When all ten pass (x = 10), this step is skipped.
                If x < 10 Then
                    For a = x + 1 To 10
                        .Depth_Bench(a) = 0
                    Next a
                End If

                ' In the listed tournament game types, League.GameDate from 135 to 138 forces
                ' Facilities to 1. Other tournament types always get 1. Non-tournament games use
                ' the team's own Facilities value.
                If Tournament = True Then
                    If GameType = GameTypes.Tournament Or GameType = GameTypes.CustomTournament Or GameType = GameTypes.ChallengeTournament Or GameType = GameTypes.DailyTournament Or GameType = GameTypes.CustomDailyTournament Or GameType = GameTypes.ChallengeDailyTournament Then
                        If League.GameDate >= 135 And League.GameDate <= 138 Then
                            .Facilities = 1
                        Else
                            .Facilities = TeamList.Item(mTeam(p).TeamID).Facilities
                        End If
                    Else
                        .Facilities = 1
                    End If
                Else
                    .Facilities = TeamList.Item(mTeam(p).TeamID).Facilities
                End If
                ' Only the home side's facilities move momentum: 10 or more gives 2, 7 to 9 gives
                ' 1, and anything lower leaves the zero set earlier.
                If p = 0 Then
                    If .Facilities >= 10 Then
                        mWorking.Momentum = 2
                    ElseIf .Facilities >= 7 Then
                        mWorking.Momentum = 1
                    End If
                End If
                .FastBreakPoints = 0
                If p = 0 Then
                    ' HomeJersey and VisitorJersey pick the home (0), away (1) or alternate (2)
                    ' jersey and the matching number color. Any other value assigns neither field
                    ' here.
                    Select Case HomeJersey
                        Case 0
                            .JerseyPath = TeamList.Item(mTeam(p).TeamID).GetHomeJerseyPath
                            .NumberColor = TeamList.Item(mTeam(p).TeamID).NumberColorHome
                        Case 1
                            .JerseyPath = TeamList.Item(mTeam(p).TeamID).GetAwayJerseyPath
                            .NumberColor = TeamList.Item(mTeam(p).TeamID).NumberColorAway
                        Case 2
                            .JerseyPath = TeamList.Item(mTeam(p).TeamID).GetAlternateJerseyPath
                            .NumberColor = TeamList.Item(mTeam(p).TeamID).NumberColorAlternate
                    End Select
                Else
                    Select Case VisitorJersey
                        Case 0
                            .JerseyPath = TeamList.Item(mTeam(p).TeamID).GetHomeJerseyPath
                            .NumberColor = TeamList.Item(mTeam(p).TeamID).NumberColorHome
                        Case 1
                            .JerseyPath = TeamList.Item(mTeam(p).TeamID).GetAwayJerseyPath
                            .NumberColor = TeamList.Item(mTeam(p).TeamID).NumberColorAway
                        Case 2
                            .JerseyPath = TeamList.Item(mTeam(p).TeamID).GetAlternateJerseyPath
                            .NumberColor = TeamList.Item(mTeam(p).TeamID).NumberColorAlternate
                    End Select
                End If
                .LastDefense = 0
                .LogoPath = TeamList.Item(mTeam(p).TeamID).GetLogoPath
                .MascotName = TeamList.Item(mTeam(p).TeamID).GetMascotName
                .NormalOff = TeamList.Item(mTeam(p).TeamID).NormalOff
                ' This first count assumes five starters ahead of the x bench players that passed
                ' the filter. It is replaced by the loaded player count once players are read.
                .NumPlayers = x + 5
                .OffFocus = TeamList.Item(mTeam(p).TeamID).OffFocus
                .OffPace = TeamList.Item(mTeam(p).TeamID).OffPace
                .PlayCalled = 0
                .PlayerCalled(1) = 0
                .PlayerCalled(2) = 0
                .PointsInPaint = 0
                .PressOpt = TeamList.Item(mTeam(p).TeamID).PressOpt
                .PrimeColor = TeamList.Item(mTeam(p).TeamID).PrimeColor
                .Rank = TeamList.Item(mTeam(p).TeamID).Rank
                .SchoolName = TeamList.Item(mTeam(p).TeamID).GetSchoolName
                .SecondChancePoints = 0
                .SecondColor = TeamList.Item(mTeam(p).TeamID).SecondColor
                .TeamAbbrev = TeamList.Item(mTeam(p).TeamID).GetTeamAbbrev
                .TeamDefense = 0
                .TeamOffense = 0

                ' TeamID is reassigned from the record's own TeamID. That record was looked up by
                ' the same id, so later lookups by .TeamID reach the same team.
                .TeamID = TeamList.Item(mTeam(p).TeamID).TeamID
                .TeamLosses = TeamList.Item(mTeam(p).TeamID).TeamLosses
                .TeamWins = TeamList.Item(mTeam(p).TeamID).TeamWins

                .TransOff = TeamList.Item(mTeam(p).TeamID).TransOff
                ' The substitution matrix is copied as 5 rows by 22 columns.
                For a = 1 To 5
                    For b = 1 To 22
                        .SubMatrix(a, b) = TeamList.Item(mTeam(p).TeamID).GetSubMatrix(a, b)
                    Next b
                Next a
                .IntFoul = 0
                .ShootThrees = False
                .LastShot = 0
                .TwoForOne = 0
                ' Each PlaybookUse counter is reset. NumPlays ends as the highest slot with a
                ' positive playbook id. For example, entries 1 to 4 positive and 5 to 10 zero give
                ' NumPlays = 4. Slots with no positive id leave PlayIDs unassigned here.
                For c = 1 To 10
                    .PlaybookUse(c) = 0
                    If TeamList.Item(.TeamID).GetPlaybook(c) > 0 Then
                        .NumPlays = c
                        .PlayIDs(c) = TeamList.Item(.TeamID).GetPlaybook(c)
                    End If
                Next c
                ' Lineup combinations come from TeamStatsList, 5 by 500. The lineup stat table, 22
                ' by 500, is zeroed for the new game.
                For a = 1 To 5
                    For b = 1 To 500
                        .LineupCombo(a, b) = TeamStatsList.Item(.TeamID).GetLineupCombo(a, b)
                    Next b
                Next a
                For a = 1 To 22
                    For b = 1 To 500
                        .LineupStat(a, b) = 0
                    Next b
                Next a
                ' The "last" team shooting, rebounding and turnover counters start at zero.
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
        Next p

        '   Initialize coaches
        mCoach(0).TeamID = HomeID
        mCoach(1).TeamID = VisitorID
        For x = 0 To 1
            ' Each side's coach is the first coach id on the team record. The With block reads the
            ' coach record once for most fields.
            With CoachList.Item(TeamList.Item(mTeam(x).TeamID).GetCoachID(1))
                mCoach(x).CoachName = .GetFirstName & " " & .GetLastName
                mCoach(x).DefSkill = .GetDefSkill(1)
                mCoach(x).OffSkill = .GetOffSkill(1)
                ' mCoach(x).TeamID is overwritten with the TeamID stored on the coach record,
                ' replacing the value set just above.
                mCoach(x).TeamID = .TeamID
                mCoach(x).CoachPhoto = .GetCoachPhoto
                mCoach(x).Temper = CoachList.Item(TeamList.Item(mTeam(x).TeamID).GetCoachID(1)).Temper
                mCoach(x).CrashDefReb = .CrashDefReb
                mCoach(x).CrashOffReb = .CrashOffReb
                mCoach(x).DefIntensity = .DefIntensity
            End With
        Next x

        ' Six scouting rolls per side, using the coach picked by GetAssignedCoach(2). Each roll at
        ' or below Int(scouting * 0.9) adds 1 and any other roll subtracts 1. For example, a
        ' scouting value of 80 gives a threshold of 72.
        For a = 1 To 6
            If RandomRange(1, 100) <= Int(CoachList.Item(TeamList.Item(mTeam(0).TeamID).GetCoachID(TeamList.Item(mTeam(0).TeamID).GetAssignedCoach(2))).GetScouting(1) * 0.9) Then
                HomeBonus += 1
            Else
                HomeBonus -= 1
            End If
        Next a

        ' The same six rolls for the visitor, using the visitor's coach slot given by
        ' GetAssignedCoach(2).
        For a = 1 To 6
            If RandomRange(1, 100) <= Int(CoachList.Item(TeamList.Item(mTeam(1).TeamID).GetCoachID(TeamList.Item(mTeam(1).TeamID).GetAssignedCoach(2))).GetScouting(1) * 0.9) Then
                AwayBonus += 1
            Else
                AwayBonus -= 1
            End If
        Next a

        ' Int floors toward negative infinity, so a total of 6 or more gives a GameBonus of 1, 0
        ' to 5 gives 0, and a negative total such as -2 gives -1 (Int(-0.33) = -1).
        mTeam(0).GameBonus = Int(HomeBonus / 6)
        mTeam(1).GameBonus = Int(AwayBonus / 6)

        ' When a side's bonus total is above 1, the scouting coach gains ScoutPoints equal to the
        ' total minus one. For example, a total of 4 adds 3.
        If HomeBonus > 1 Then
            CoachList.Item(TeamList.Item(mTeam(0).TeamID).GetCoachID(TeamList.Item(mTeam(0).TeamID).GetAssignedCoach(2))).ScoutPoints += (HomeBonus - 1)
        End If
        If AwayBonus > 1 Then
            CoachList.Item(TeamList.Item(mTeam(1).TeamID).GetCoachID(TeamList.Item(mTeam(1).TeamID).GetAssignedCoach(2))).ScoutPoints += (AwayBonus - 1)
        End If

        '   Initialize Players & Stats
        For x = 0 To 1
            ' y counts loaded players for side x, while b walks all 15 depth slots. A loaded
            ' player's index y can therefore be lower than the depth slot b it came from.
            y = 0
            For b = 1 To 15
                If TeamList.Item(mTeam(x).TeamID).GetDepthChart(b) > 0 Then
                    r = TeamList.Item(mTeam(x).TeamID).GetDepthChart(b)
                    With PlayerList.Item(r)
                        ' The same redshirt and InjuryID filter used for the bench applies here to
                        ' all 15 slots, starters included. A filtered-out starter is therefore
                        ' missing from mPlayers.
                        If .Redshirt = False And .InjuryID < 55 Then
                            y += 1
                            mPlayers(x, y).Initialize()
                            mPlayers(x, y).bBestOption = False
                            ' Attitude is a 70/30 blend. For example, AttitudeT 80 and AttitudeC
                            ' 60 give Int(56 + 18) = 74.
                            mPlayers(x, y).Attitude = Int((.AttitudeT * 0.7) + (.AttitudeC * 0.3))
                            mPlayers(x, y).Consistency = .Consistency
                            mPlayers(x, y).DefendedBy = 0
                            mPlayers(x, y).DepthPG = .DepthPG
                            mPlayers(x, y).DepthSG = .DepthSG
                            mPlayers(x, y).DepthSF = .DepthSF
                            mPlayers(x, y).DepthPF = .DepthPF
                            mPlayers(x, y).DepthC = .DepthC
                            mPlayers(x, y).DisplayHeight = .GetDisplayHeight
                            mPlayers(x, y).Doubled = 0
                            mPlayers(x, y).Durability = .Durability
                            mPlayers(x, y).Ejected = False
                            mPlayers(x, y).Experience = .Experience
                            mPlayers(x, y).FirstName = .GetFirstName
                            mPlayers(x, y).Height = .Height
                            mPlayers(x, y).IsOutOfGame = False
                            mPlayers(x, y).JerseyNumber = .JerseyNum
                            mPlayers(x, y).LastName = .GetLastName
                            mPlayers(x, y).Photo = .GetPhoto
                            mPlayers(x, y).PlayerID = .PlayerID
                            mPlayers(x, y).PlayerName = mPlayers(x, y).FirstName & " " & mPlayers(x, y).LastName
                            mPlayers(x, y).Position = .Position
                            mPlayers(x, y).Rating_3PT = .GetFG3(1)
                            ' Only a positive three-point rating gets the +4, so a player rated 0
                            ' stays at 0.
                            If mPlayers(x, y).Rating_3PT > 0 Then
                                mPlayers(x, y).Rating_3PT += 4
                            End If
                            mPlayers(x, y).Rating_Athletic = .GetAthletic(1)
                            mPlayers(x, y).Rating_Block = .GetBlock(1)
                            mPlayers(x, y).Rating_Defender = .GetDefender(1)
                            ' GameBonus, which is -1, 0 or 1, is added to discipline, IQ and every
                            ' awareness entry, so these can move one point either side of the
                            ' stored value.
                            mPlayers(x, y).Rating_Discipline = .GetDiscipline(1) + mTeam(x).GameBonus
                            mPlayers(x, y).Rating_DrawFoul = .GetDrawFoul(1)
                            mPlayers(x, y).Rating_DReb = .GetDReb(1)
                            mPlayers(x, y).Rating_Endurance = .Endurance
                            mPlayers(x, y).Rating_FGD = .GetFGD(1)
                            mPlayers(x, y).Rating_FGI = .GetFGI(1)
                            mPlayers(x, y).Rating_FGJ = .GetFGJ(1)

                            mPlayers(x, y).Rating_FT = .GetFT(1)
                            ' Free-throw ratings of 100 or more are capped at 99 before any later
                            ' scaling.
                            If mPlayers(x, y).Rating_FT >= 100 Then
                                mPlayers(x, y).Rating_FT = 99
                            End If
                            mPlayers(x, y).Rating_Handling = .GetHandling(1)
                            mPlayers(x, y).Rating_IQ = .GetBballIQ(1) + mTeam(x).GameBonus
                            mPlayers(x, y).Rating_OReb = .GetOReb(1)
                            mPlayers(x, y).Rating_Passing = .GetPassing(1)
                            mPlayers(x, y).Rating_PrefDrive = .PrefDrive
                            mPlayers(x, y).Rating_PrefDunk = .PrefDunk
                            mPlayers(x, y).Rating_PrefJumper = .PrefJumper
                            mPlayers(x, y).Rating_PrefPerim = .PrefPerim
                            ' About 15 percent of perimeter preference is moved out of jumper
                            ' preference, so the two together stay the same. For example,
                            ' PrefPerim 50 gives Int(57.5) - 50 = 7: perimeter becomes 57 and
                            ' jumper drops by 7.
                            If mPlayers(x, y).Rating_PrefPerim > 0 Then
                                tmpDis = Int(mPlayers(x, y).Rating_PrefPerim * 1.15) - mPlayers(x, y).Rating_PrefPerim
                                mPlayers(x, y).Rating_PrefPerim = mPlayers(x, y).Rating_PrefPerim + tmpDis
                                mPlayers(x, y).Rating_PrefJumper = mPlayers(x, y).Rating_PrefJumper - tmpDis
                            End If
                            mPlayers(x, y).Rating_PrefPost = .PrefPost
                            mPlayers(x, y).Rating_Scoring = .GetScoring(1)
                            mPlayers(x, y).Rating_Steal = .GetSteal(1)
                            For z = 1 To 10
                                mPlayers(x, y).Rating_DefenseAware(z) = .GetDefenseAware(z) + mTeam(x).GameBonus
                                mPlayers(x, y).Rating_OffenseAware(z) = .GetOffenseAware(z) + mTeam(x).GameBonus
                            Next z
                            ' Energy and max health start at 100. The injury passes below may
                            ' lower both.
                            mPlayers(x, y).Rating_CurrentEnergy = 100
                            mPlayers(x, y).Rating_MaxHealth = 100
                            mPlayers(x, y).SubOut = .SubOut
                            mPlayers(x, y).Weight = .Weight
                            mPlayers(x, y).InjuryID = .InjuryID
                            mPlayers(x, y).TimeInjured = .TimeInjured
                            mPlayers(x, y).DayInjured = .DayInjured
                            mPlayers(x, y).TotalInjury = .InjuryLength
                            ' Today records the current League.GameDate on the player.
                            mPlayers(x, y).Today = League.GameDate

                            mStats(x, y).PlayerID = .PlayerID
                        End If
                    End With
                End If
                ' Every one of the 15 stat slots for side x is reset, whether or not a player was
                ' loaded from depth slot b.
                With mStats(x, b)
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
                    ' Shot-location attempt and make counters cover slots 1 to 16.
                    For c = 1 To 16
                        .FGLocA(c) = 0
                        .FGLocM(c) = 0
                    Next c
                End With
            Next b
            ' Replaces the earlier x + 5 estimate with the count of players actually loaded, which
            ' every later loop over players uses as its bound.
            mTeam(x).NumPlayers = y
        Next x

        ' Non-tournament games always use the form pass. NCAA and NIT games use it before GameDate
        ' 332, WNIT games before 331, and any other tournament never does.
        If Tournament = False Then
            UseFT = True
        Else
            If TournamentNumber = TournamentTypes.NCAA Or TournamentNumber = TournamentTypes.NIT Then
                If League.GameDate >= 332 Then
                    UseFT = False
                Else
                    UseFT = True
                End If
            ElseIf TournamentNumber = TournamentTypes.WNIT Then
                If League.GameDate >= 331 Then
                    UseFT = False
                Else
                    UseFT = True
                End If
            Else
                UseFT = False
            End If
        End If
        If UseFT = True Then
            ' The outer loop covers team index 1 only, so only the visitor's loaded players are
            ' scaled in this pass.
            For x = 1 To 1
                For y = 1 To mTeam(x).NumPlayers
                    With mPlayers(x, y)
                        ' One roll per player picks the shooting form factor t. Rolls up to 20
                        ' give exactly 100. Rolls 21 to 50 give 98 + Int(Consistency/50), rolls 51
                        ' to 95 give 97 + Int(Consistency/30), and the rest give 96 +
                        ' Int(Consistency/25). For example, Consistency 75 gives 100, 99, 99 or
                        ' 99, and Consistency 100 gives 100 in every branch.
                        r = RandomRange(1, 100)

                        If r <= 20 Then
                            t = 100
                        ElseIf r > 20 And r <= 50 Then
                            t = 98 + Int(.Consistency / 50)
                        ElseIf r > 50 And r <= 95 Then
                            t = 97 + Int(.Consistency / 30)
                        Else
                            t = 96 + Int(.Consistency / 25)
                        End If
                        ' Each shooting rating is multiplied by t/100 and floored. For example, a
                        ' rating of 80 with t = 99 gives Int(79.2) = 79.
                        .Rating_FGD = Int(.Rating_FGD * (t / 100))
                        .Rating_FGI = Int(.Rating_FGI * (t / 100))
                        .Rating_FGJ = Int(.Rating_FGJ * (t / 100))
                        .Rating_FT = Int(.Rating_FT * (t / 100))
                        .Rating_3PT = Int(.Rating_3PT * (t / 100))
                        ' The non-shooting ratings use a fixed t from Consistency alone, with no
                        ' roll. For example, Consistency 50 gives 98.
                        t = 96 + Int(.Consistency / 25)

                        .Rating_Scoring = Int(.Rating_Scoring * (t / 100))
                        .Rating_Passing = Int(.Rating_Passing * (t / 100))
                        .Rating_Handling = Int(.Rating_Handling * (t / 100))
                        .Rating_OReb = Int(.Rating_OReb * (t / 100))
                        .Rating_DReb = Int(.Rating_DReb * (t / 100))
                        .Rating_Block = Int(.Rating_Block * (t / 100))
                        .Rating_Steal = Int(.Rating_Steal * (t / 100))
                        .Rating_Defender = Int(.Rating_Defender * (t / 100))
                        .Rating_Athletic = Int(.Rating_Athletic * (t / 100))
                    End With
                Next y
            Next x
        End If

        ' Injury pass for both sides. Each rating is scaled toward the injury's effect percentage
        ' and then has 1 added, so with a non-negative rating the result is at least 1. Athletic,
        ' endurance and max health all use the endurance effect.
        For x = 0 To 1
            For y = 1 To mTeam(x).NumPlayers
                If mPlayers(x, y).InjuryID > 0 Then
                    ' Injury codes up to 4 get the full penalty once TimeInjured is at least half
                    ' of TotalInjury. Below that point the penalty is interpolated.
                    If InjuryList.Item(mPlayers(x, y).InjuryID).InjuryCode <= 4 Then
                        If mPlayers(x, y).TimeInjured / mPlayers(x, y).TotalInjury >= 0.5 Then
                            With mPlayers(x, y)
                                ' Full penalty: for example, a rating of 80 with EffShooting 60
                                ' gives Int(48) + 1 = 49.
                                .Rating_FGD = Int(.Rating_FGD * (InjuryList.Item(mPlayers(x, y).InjuryID).EffShooting / 100)) + 1
                                .Rating_FGI = Int(.Rating_FGI * (InjuryList.Item(mPlayers(x, y).InjuryID).EffShooting / 100)) + 1
                                .Rating_FGJ = Int(.Rating_FGJ * (InjuryList.Item(mPlayers(x, y).InjuryID).EffShooting / 100)) + 1
                                .Rating_FT = Int(.Rating_FT * (InjuryList.Item(mPlayers(x, y).InjuryID).EffShooting / 100)) + 1
                                .Rating_3PT = Int(.Rating_3PT * (InjuryList.Item(mPlayers(x, y).InjuryID).EffShooting / 100)) + 1

                                .Rating_Scoring = Int(.Rating_Scoring * (InjuryList.Item(mPlayers(x, y).InjuryID).EffScoring / 100)) + 1
                                .Rating_Passing = Int(.Rating_Passing * (InjuryList.Item(mPlayers(x, y).InjuryID).EffPassing / 100)) + 1
                                .Rating_Handling = Int(.Rating_Handling * (InjuryList.Item(mPlayers(x, y).InjuryID).EffHandling / 100)) + 1
                                .Rating_OReb = Int(.Rating_OReb * (InjuryList.Item(mPlayers(x, y).InjuryID).EffRebounding / 100)) + 1
                                .Rating_DReb = Int(.Rating_DReb * (InjuryList.Item(mPlayers(x, y).InjuryID).EffRebounding / 100)) + 1
                                .Rating_Block = Int(.Rating_Block * (InjuryList.Item(mPlayers(x, y).InjuryID).EffBlocking / 100)) + 1
                                .Rating_Steal = Int(.Rating_Steal * (InjuryList.Item(mPlayers(x, y).InjuryID).EffStealing / 100)) + 1
                                .Rating_Defender = Int(.Rating_Defender * (InjuryList.Item(mPlayers(x, y).InjuryID).EffDefense / 100)) + 1
                                .Rating_Athletic = Int(.Rating_Athletic * (InjuryList.Item(mPlayers(x, y).InjuryID).EffEndurance / 100)) + 1
                                .Rating_Endurance = Int(.Rating_Endurance * (InjuryList.Item(mPlayers(x, y).InjuryID).EffEndurance / 100)) + 1
                                .Rating_MaxHealth = Int(.Rating_MaxHealth * (InjuryList.Item(mPlayers(x, y).InjuryID).EffEndurance / 100)) + 1
                            End With
                        Else
                            With mPlayers(x, y)
                                ' The factor runs from 100 when TimeInjured is 0 down to the
                                ' effect value when TimeInjured reaches half of TotalInjury. For
                                ' example, Eff 60, TotalInjury 10, TimeInjured 2: (5 - 2)/5 = 0.6,
                                ' so the factor is 60 + 40 * 0.6 = 84, and a rating of 80 becomes
                                ' Int(67.2) + 1 = 68.
                                .Rating_FGD = Int(.Rating_FGD * (InjuryList.Item(.InjuryID).EffShooting + ((100 - InjuryList.Item(.InjuryID).EffShooting) * ((.TotalInjury / 2 - .TimeInjured) / (.TotalInjury / 2)))) / 100) + 1
                                .Rating_FGI = Int(.Rating_FGI * (InjuryList.Item(.InjuryID).EffShooting + ((100 - InjuryList.Item(.InjuryID).EffShooting) * ((.TotalInjury / 2 - .TimeInjured) / (.TotalInjury / 2)))) / 100) + 1
                                .Rating_FGJ = Int(.Rating_FGJ * (InjuryList.Item(.InjuryID).EffShooting + ((100 - InjuryList.Item(.InjuryID).EffShooting) * ((.TotalInjury / 2 - .TimeInjured) / (.TotalInjury / 2)))) / 100) + 1
                                .Rating_FT = Int(.Rating_FT * (InjuryList.Item(.InjuryID).EffShooting + ((100 - InjuryList.Item(.InjuryID).EffShooting) * ((.TotalInjury / 2 - .TimeInjured) / (.TotalInjury / 2)))) / 100) + 1
                                .Rating_3PT = Int(.Rating_3PT * (InjuryList.Item(.InjuryID).EffShooting + ((100 - InjuryList.Item(.InjuryID).EffShooting) * ((.TotalInjury / 2 - .TimeInjured) / (.TotalInjury / 2)))) / 100) + 1

                                .Rating_Scoring = Int(.Rating_Scoring * (InjuryList.Item(.InjuryID).EffScoring + ((100 - InjuryList.Item(.InjuryID).EffScoring) * ((.TotalInjury / 2 - .TimeInjured) / (.TotalInjury / 2)))) / 100) + 1
                                .Rating_Passing = Int(.Rating_Passing * (InjuryList.Item(.InjuryID).EffPassing + ((100 - InjuryList.Item(.InjuryID).EffPassing) * ((.TotalInjury / 2 - .TimeInjured) / (.TotalInjury / 2)))) / 100) + 1
                                .Rating_Handling = Int(.Rating_Handling * (InjuryList.Item(.InjuryID).EffHandling + ((100 - InjuryList.Item(.InjuryID).EffHandling) * ((.TotalInjury / 2 - .TimeInjured) / (.TotalInjury / 2)))) / 100) + 1
                                .Rating_OReb = Int(.Rating_OReb * (InjuryList.Item(.InjuryID).EffRebounding + ((100 - InjuryList.Item(.InjuryID).EffRebounding) * ((.TotalInjury / 2 - .TimeInjured) / (.TotalInjury / 2)))) / 100) + 1
                                .Rating_DReb = Int(.Rating_DReb * (InjuryList.Item(.InjuryID).EffRebounding + ((100 - InjuryList.Item(.InjuryID).EffRebounding) * ((.TotalInjury / 2 - .TimeInjured) / (.TotalInjury / 2)))) / 100) + 1
                                .Rating_Block = Int(.Rating_Block * (InjuryList.Item(.InjuryID).EffBlocking + ((100 - InjuryList.Item(.InjuryID).EffBlocking) * ((.TotalInjury / 2 - .TimeInjured) / (.TotalInjury / 2)))) / 100) + 1
                                .Rating_Steal = Int(.Rating_Steal * (InjuryList.Item(.InjuryID).EffStealing + ((100 - InjuryList.Item(.InjuryID).EffStealing) * ((.TotalInjury / 2 - .TimeInjured) / (.TotalInjury / 2)))) / 100) + 1
                                .Rating_Defender = Int(.Rating_Defender * (InjuryList.Item(.InjuryID).EffDefense + ((100 - InjuryList.Item(.InjuryID).EffDefense) * ((.TotalInjury / 2 - .TimeInjured) / (.TotalInjury / 2)))) / 100) + 1
                                .Rating_Athletic = Int(.Rating_Athletic * (InjuryList.Item(.InjuryID).EffEndurance + ((100 - InjuryList.Item(.InjuryID).EffEndurance) * ((.TotalInjury / 2 - .TimeInjured) / (.TotalInjury / 2)))) / 100) + 1
                                .Rating_Endurance = Int(.Rating_Endurance * (InjuryList.Item(.InjuryID).EffEndurance + ((100 - InjuryList.Item(.InjuryID).EffEndurance) * ((.TotalInjury / 2 - .TimeInjured) / (.TotalInjury / 2)))) / 100) + 1
                                .Rating_MaxHealth = Int(.Rating_MaxHealth * (InjuryList.Item(.InjuryID).EffEndurance + ((100 - InjuryList.Item(.InjuryID).EffEndurance) * ((.TotalInjury / 2 - .TimeInjured) / (.TotalInjury / 2)))) / 100) + 1
                            End With
                        End If
                    Else
                        ' Codes above 4 take the full penalty once TimeInjured reaches a tenth of
                        ' TotalInjury.
                        If mPlayers(x, y).TimeInjured / mPlayers(x, y).TotalInjury >= 0.1 Then
                            With mPlayers(x, y)
                                .Rating_FGD = Int(.Rating_FGD * (InjuryList.Item(mPlayers(x, y).InjuryID).EffShooting / 100)) + 1
                                .Rating_FGI = Int(.Rating_FGI * (InjuryList.Item(mPlayers(x, y).InjuryID).EffShooting / 100)) + 1
                                .Rating_FGJ = Int(.Rating_FGJ * (InjuryList.Item(mPlayers(x, y).InjuryID).EffShooting / 100)) + 1
                                .Rating_FT = Int(.Rating_FT * (InjuryList.Item(mPlayers(x, y).InjuryID).EffShooting / 100)) + 1
                                .Rating_3PT = Int(.Rating_3PT * (InjuryList.Item(mPlayers(x, y).InjuryID).EffShooting / 100)) + 1

                                .Rating_Scoring = Int(.Rating_Scoring * (InjuryList.Item(mPlayers(x, y).InjuryID).EffScoring / 100)) + 1
                                .Rating_Passing = Int(.Rating_Passing * (InjuryList.Item(mPlayers(x, y).InjuryID).EffPassing / 100)) + 1
                                .Rating_Handling = Int(.Rating_Handling * (InjuryList.Item(mPlayers(x, y).InjuryID).EffHandling / 100)) + 1
                                .Rating_OReb = Int(.Rating_OReb * (InjuryList.Item(mPlayers(x, y).InjuryID).EffRebounding / 100)) + 1
                                .Rating_DReb = Int(.Rating_DReb * (InjuryList.Item(mPlayers(x, y).InjuryID).EffRebounding / 100)) + 1
                                .Rating_Block = Int(.Rating_Block * (InjuryList.Item(mPlayers(x, y).InjuryID).EffBlocking / 100)) + 1
                                .Rating_Steal = Int(.Rating_Steal * (InjuryList.Item(mPlayers(x, y).InjuryID).EffStealing / 100)) + 1
                                .Rating_Defender = Int(.Rating_Defender * (InjuryList.Item(mPlayers(x, y).InjuryID).EffDefense / 100)) + 1
                                .Rating_Athletic = Int(.Rating_Athletic * (InjuryList.Item(mPlayers(x, y).InjuryID).EffEndurance / 100)) + 1
                                .Rating_Endurance = Int(.Rating_Endurance * (InjuryList.Item(mPlayers(x, y).InjuryID).EffEndurance / 100)) + 1
                                .Rating_MaxHealth = Int(.Rating_MaxHealth * (InjuryList.Item(mPlayers(x, y).InjuryID).EffEndurance / 100)) + 1
                            End With
                        Else
                            With mPlayers(x, y)
                                ' Same interpolation as above. It is reached only when TimeInjured
                                ' is under a tenth of TotalInjury, so the fraction 1 - 2 *
                                ' TimeInjured/TotalInjury stays above 0.8. For example, Eff 50
                                ' gives a factor above 90.
                                .Rating_FGD = Int(.Rating_FGD * (InjuryList.Item(.InjuryID).EffShooting + ((100 - InjuryList.Item(.InjuryID).EffShooting) * ((.TotalInjury / 2 - .TimeInjured) / (.TotalInjury / 2)))) / 100) + 1
                                .Rating_FGI = Int(.Rating_FGI * (InjuryList.Item(.InjuryID).EffShooting + ((100 - InjuryList.Item(.InjuryID).EffShooting) * ((.TotalInjury / 2 - .TimeInjured) / (.TotalInjury / 2)))) / 100) + 1
                                .Rating_FGJ = Int(.Rating_FGJ * (InjuryList.Item(.InjuryID).EffShooting + ((100 - InjuryList.Item(.InjuryID).EffShooting) * ((.TotalInjury / 2 - .TimeInjured) / (.TotalInjury / 2)))) / 100) + 1
                                .Rating_FT = Int(.Rating_FT * (InjuryList.Item(.InjuryID).EffShooting + ((100 - InjuryList.Item(.InjuryID).EffShooting) * ((.TotalInjury / 2 - .TimeInjured) / (.TotalInjury / 2)))) / 100) + 1
                                .Rating_3PT = Int(.Rating_3PT * (InjuryList.Item(.InjuryID).EffShooting + ((100 - InjuryList.Item(.InjuryID).EffShooting) * ((.TotalInjury / 2 - .TimeInjured) / (.TotalInjury / 2)))) / 100) + 1

                                .Rating_Scoring = Int(.Rating_Scoring * (InjuryList.Item(.InjuryID).EffScoring + ((100 - InjuryList.Item(.InjuryID).EffScoring) * ((.TotalInjury / 2 - .TimeInjured) / (.TotalInjury / 2)))) / 100) + 1
                                .Rating_Passing = Int(.Rating_Passing * (InjuryList.Item(.InjuryID).EffPassing + ((100 - InjuryList.Item(.InjuryID).EffPassing) * ((.TotalInjury / 2 - .TimeInjured) / (.TotalInjury / 2)))) / 100) + 1
                                .Rating_Handling = Int(.Rating_Handling * (InjuryList.Item(.InjuryID).EffHandling + ((100 - InjuryList.Item(.InjuryID).EffHandling) * ((.TotalInjury / 2 - .TimeInjured) / (.TotalInjury / 2)))) / 100) + 1
                                .Rating_OReb = Int(.Rating_OReb * (InjuryList.Item(.InjuryID).EffRebounding + ((100 - InjuryList.Item(.InjuryID).EffRebounding) * ((.TotalInjury / 2 - .TimeInjured) / (.TotalInjury / 2)))) / 100) + 1
                                .Rating_DReb = Int(.Rating_DReb * (InjuryList.Item(.InjuryID).EffRebounding + ((100 - InjuryList.Item(.InjuryID).EffRebounding) * ((.TotalInjury / 2 - .TimeInjured) / (.TotalInjury / 2)))) / 100) + 1
                                .Rating_Block = Int(.Rating_Block * (InjuryList.Item(.InjuryID).EffBlocking + ((100 - InjuryList.Item(.InjuryID).EffBlocking) * ((.TotalInjury / 2 - .TimeInjured) / (.TotalInjury / 2)))) / 100) + 1
                                .Rating_Steal = Int(.Rating_Steal * (InjuryList.Item(.InjuryID).EffStealing + ((100 - InjuryList.Item(.InjuryID).EffStealing) * ((.TotalInjury / 2 - .TimeInjured) / (.TotalInjury / 2)))) / 100) + 1
                                .Rating_Defender = Int(.Rating_Defender * (InjuryList.Item(.InjuryID).EffDefense + ((100 - InjuryList.Item(.InjuryID).EffDefense) * ((.TotalInjury / 2 - .TimeInjured) / (.TotalInjury / 2)))) / 100) + 1
                                .Rating_Athletic = Int(.Rating_Athletic * (InjuryList.Item(.InjuryID).EffEndurance + ((100 - InjuryList.Item(.InjuryID).EffEndurance) * ((.TotalInjury / 2 - .TimeInjured) / (.TotalInjury / 2)))) / 100) + 1
                                .Rating_Endurance = Int(.Rating_Endurance * (InjuryList.Item(.InjuryID).EffEndurance + ((100 - InjuryList.Item(.InjuryID).EffEndurance) * ((.TotalInjury / 2 - .TimeInjured) / (.TotalInjury / 2)))) / 100) + 1
                                .Rating_MaxHealth = Int(.Rating_MaxHealth * (InjuryList.Item(.InjuryID).EffEndurance + ((100 - InjuryList.Item(.InjuryID).EffEndurance) * ((.TotalInjury / 2 - .TimeInjured) / (.TotalInjury / 2)))) / 100) + 1
                            End With
                        End If
                    End If
                End If
                ' Energy pass, which runs after the ratings pass and so reads the already scaled
                ' Rating_MaxHealth. Codes up to 4 keep the player available, but when max health
                ' is within SubOut + 5, a side whose control value is 0 has it halved. For
                ' example, 51 becomes 25 when SubOut is 60.
                If mPlayers(x, y).InjuryID <> 0 Then
                    If InjuryList.Item(mPlayers(x, y).InjuryID).InjuryCode <= 4 Then
                        If mPlayers(x, y).Rating_MaxHealth <= mPlayers(x, y).SubOut + 5 Then
                            ' And binds tighter than Or, so this reads as (home side with
                            ' HomeControl 0) or (visitor side with VisitorControl 0).
                            If x = 0 And HomeControl = 0 Or x = 1 And VisitorControl = 0 Then
                                mPlayers(x, y).Rating_MaxHealth = Int(mPlayers(x, y).Rating_MaxHealth * 0.5)
                                mPlayers(x, y).Rating_CurrentEnergy = mPlayers(x, y).Rating_MaxHealth
                            Else
                                mPlayers(x, y).Rating_CurrentEnergy = mPlayers(x, y).Rating_MaxHealth
                            End If
                        Else
                            mPlayers(x, y).Rating_CurrentEnergy = mPlayers(x, y).Rating_MaxHealth
                        End If
                    ElseIf InjuryList.Item(mPlayers(x, y).InjuryID).InjuryCode <= 6 Then
                        If mPlayers(x, y).TimeInjured / mPlayers(x, y).TotalInjury >= 0.1 Then
                            mPlayers(x, y).Rating_CurrentEnergy = 0
                            mPlayers(x, y).Rating_MaxHealth = 0
                            mPlayers(x, y).IsOutOfGame = True
                        ElseIf mPlayers(x, y).Rating_MaxHealth <= mPlayers(x, y).SubOut + 5 Then
                            If x = 0 And HomeControl = 0 Or x = 1 And VisitorControl = 0 Then
                                mPlayers(x, y).Rating_MaxHealth = Int(mPlayers(x, y).Rating_MaxHealth * 0.5)
                                mPlayers(x, y).Rating_CurrentEnergy = mPlayers(x, y).Rating_MaxHealth
                            Else
                                mPlayers(x, y).Rating_CurrentEnergy = mPlayers(x, y).Rating_MaxHealth
                            End If
                        Else
                            mPlayers(x, y).Rating_CurrentEnergy = mPlayers(x, y).Rating_MaxHealth
                        End If
                    ElseIf InjuryList.Item(mPlayers(x, y).InjuryID).InjuryCode = 7 Then
                        mPlayers(x, y).Rating_CurrentEnergy = 0
                        mPlayers(x, y).Rating_MaxHealth = 0
                        mPlayers(x, y).IsOutOfGame = True
                    End If
                End If
            Next y
        Next x

        'Populate the Starting 5
        b = 0
        a = 0
        For e = 1 To 5
            For y = 1 To mTeam(0).NumPlayers
                ' Starters are matched by PlayerID against depth slots 1 to 5. A starter filtered
                ' out at load time finds no match, leaving that mInGame slot unassigned here and
                ' adding nothing to the sums.
                If mPlayers(0, y).PlayerID = TeamList.Item(HomeID).GetDepthChart(e) Then
                    mInGame(0, e) = mPlayers(0, y)
                    ' Each starter is first marked as defended by the opponent in the same depth
                    ' slot. DefendedByOrig keeps that starting pairing.
                    mInGame(0, e).DefendedBy = e
                    mInGame(0, e).DefendedByOrig = e
                    mInGameStats(0, e) = mStats(0, y)
                    b = b + mInGame(0, e).Rating_Defender
                    a = a + mInGame(0, e).Rating_Scoring
                    ' Setting y to the loop's upper bound ends the search after the first match.
                    y = mTeam(0).NumPlayers
                End If
            Next y
        Next e
        ' The sums are always divided by five. For example, defender ratings 70, 65, 80, 60 and 75
        ' total 350, giving a TeamDefense of 70.
        mTeam(0).TeamDefense = Int(b / 5)
        mTeam(0).TeamOffense = Int(a / 5)
        b = 0
        a = 0
        ' Same starter matching and averaging for the visitor, using VisitorID's depth chart.
        For e = 1 To 5
            For y = 1 To mTeam(1).NumPlayers
                If mPlayers(1, y).PlayerID = TeamList.Item(VisitorID).GetDepthChart(e) Then
                    mInGame(1, e) = mPlayers(1, y)
                    mInGame(1, e).DefendedBy = e
                    mInGame(1, e).DefendedByOrig = e
                    mInGameStats(1, e) = mStats(1, y)
                    b = b + mInGame(1, e).Rating_Defender
                    a = a + mInGame(1, e).Rating_Scoring
                    y = mTeam(1).NumPlayers
                End If
            Next y
        Next e
        mTeam(1).TeamDefense = Int(b / 5)
        mTeam(1).TeamOffense = Int(a / 5)

        ' Tournament numbers up to 19 use League's tournament names and 90 to 93 use the four
        ' named League tournaments. Other numbers below 100 map to conference TournamentNumber -
        ' 19 (for example 25 gives conference 6), and 100 or above falls back to the arena
        ' welcome.
        If Tournament = True Then
            If TournamentNumber <= 19 Then
                sGamePBP = "Welcome to the " & League.GetTournName(TournamentNumber) & " Tournament"
            ElseIf TournamentNumber = 90 Then
                sGamePBP = "Welcome to the " & League.GetMainTourn() & " Tournament"
            ElseIf TournamentNumber = 91 Then
                sGamePBP = "Welcome to the " & League.GetSecondTourn() & " Tournament"
            ElseIf TournamentNumber = 92 Then
                sGamePBP = "Welcome to the " & League.GetThirdTourn() & " Tournament"
            ElseIf TournamentNumber = 93 Then
                sGamePBP = "Welcome to the " & League.GetFourthTourn() & " Tournament"
            ElseIf TournamentNumber < 100 Then
                sGamePBP = "Welcome to the " & ConferenceList.Item(TournamentNumber - 19).GetConfName() & " Tournament"
            Else
                sGamePBP = "Welcome to " & TeamList.Item(HomeID).GetArena
            End If
        Else
            sGamePBP = "Welcome to " & TeamList.Item(HomeID).GetArena
        End If
        ' The matchup line joins visitor and home school names with HTML line-break tags, so
        ' sGamePBP is meant to be shown as HTML.
        sGamePBP = sGamePBP & "<br>Tonights game features " & vbNewLine & TeamList.Item(VisitorID).GetSchoolName() & "<br> against <br>" & TeamList.Item(HomeID).GetSchoolName()
        sGamePBP = sGamePBP & "<br>It's time for the opening tip"

        ' Substitutions and the scoreboard are handled once before the first possession, after all
        ' players and starters are in place.
        CheckForSubs()
        UpdateScoreboard()
        ' Possessions run until RunPossession or something it calls sets IsEndOfGame. Initialize
        ' does not return before that.
        Do Until mWorking.IsEndOfGame = True
            RunPossession()
        Loop
    End Sub

End Class
