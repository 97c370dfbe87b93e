' Builds the complete starting state of a new game from the pre-game selections and the league
' lists. It fills the game, referee, team and coach records in turn. Eligible players are then
' packed per side from the depth chart into mPlayers, and the mStats slots are zeroed. The packed
' count becomes NumPlayers, which bounds the form scaling, the injury cuts and the starter search
' that follow. The starters are copied into mInGame and mInGameStats and give each team its
' offense and defense averages. CheckForSubs and UpdateScoreboard then run on that finished state.
Partial Public Class gamescreen2d
    Inherits ElectricUI.BasePageHandler
    Implements ElectricUI.ICustomPageBackground

    ''' <summary>
    ''' Reads team identity, control, jersey and tournament values only from the Temp fields, so
    ''' those must be set before this runs. The steps depend on their order: the injury pass needs
    ''' the packed NumPlayers, the energy step needs the cut MaxHealth, and the starter search needs
    ''' the final ratings.
    ''' </summary>
    Private Sub InitializeGame()

        ' The Temp selections are copied into the fields the rest of the method and the game read.
        ' HomeID and VisitorID become the keys for every TeamList lookup below.
        HomeControl = HomeControlTemp
        HomeID = HomeTeamTemp
        HomeJersey = HomeJerseyTemp
        VisitorControl = AwayControlTemp
        VisitorID = AwayTeamTemp
        VisitorJersey = AwayJerseyTemp
        Tournament = TournamentTemp
        TournamentNumber = TournamentNumberTemp
        TournamentRegion = TournamentRegionTemp
        iHalftime = 0

        'Initializing Game-Level Data
        With mWorking
            ' Initialize runs first so the explicit values after it take effect. Momentum is not
            ' assigned in this block and is only raised later from the home side's Facilities.
            .Initialize()
            .Half = 1
            ' Minutes and Seconds show the half's clock as 20:00, and HSeconds holds the same time
            ' in seconds, 20 × 60 = 1200, so the two forms start in agreement.
            .Minutes = 20
            .Seconds = 0
            .HSeconds = 1200
            .ShotClock = 30
            .ScoreHome = 0
            .ScoreAway = 0
            .Possession = 0
            .Defenders = 1
            .TeamFoulsHome = 0
            .TeamFoulsAway = 0
            ' Each side starts with 1 in its FullTimeOuts count and 3 in its 30sTimeOuts count.
            .HomeFullTimeOuts = 1
            .Home30sTimeOuts = 3
            .AwayFullTimeOuts = 1
            .Away30sTimeOuts = 3
            .BonusHome = False
            .BonusAway = False
            ' The game opens at a dead ball with IsStartOfGame set and no end, timeout or
            ' technical flag raised.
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

            ' HomeScore and VisitorScore are cleared for indexes 1 to 15 only.
            For a = 1 To 15
                .HomeScore(a) = 0
                .VisitorScore(a) = 0
            Next
            ' The three location arrays are cleared for indexes 1 to 16, the same range later
            ' cleared in each player's FGLocA and FGLocM.
            For a = 1 To 16
                .OffenseLocation(a) = 0
                .DefenseLocation(a) = 0
                .DefenseLocation2(a) = 0
            Next
            .LeadChanges = 0
            .Ties = 0
            .LastTime = 0
            .LastHome = 0
            .LastAway = 0
            .MediaTimeOut = False
        End With
        bBlowoutOn = False

        'Initializing Current Player Data
        ShootingTeam = 0
        ShootingPlayer = 0

        'Initialzing Referee Data
        With mRef
            .RefID = 0
            .RefName = "Referee"
            ' Referee favor goes only to the home side. It is 0 in tournament games. Otherwise it
            ' is 2 when the home team's CurrentPrestige plus HistoricalPrestige is at least 90
            ' (for example 55 + 35 = 90), and 1 below that. VisitorFavor is always 0.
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
            ' Tolerance and FoulRate are drawn once per call from RandomRange, so each game gets
            ' its own referee values.
            .Tolerance = RandomRange(70, 89)
            .FoulRate = RandomRange(7, 12)
            .HomeTimesWorked = 0
            .VisitorTimesWorked = 0
            .HomeTechs = 0
            .VisitorTechs = 0
        End With


        '======================================================================================================
        '-------------------------------------TEAM DATA--------------------------------------------------------
        '======================================================================================================
        mTeam(0).TeamID = HomeID
        mTeam(1).TeamID = VisitorID
        ' The same fill runs for index 0 (home) and index 1 (visitor). Every TeamList lookup is
        ' keyed by the TeamID stored just before the loop.
        For a = 0 To 1
            'Team Object Data
            With mTeam(a)
                .Initialize()
                .Arena = TeamList.Item(mTeam(a).TeamID).GetArena()
                .BiggestLead = 0
                .Capacity = TeamList.Item(mTeam(a).TeamID).Capacity
                For b = 1 To 10
                    .DefensiveSets(b) = TeamList.Item(mTeam(a).TeamID).GetDefenseSets(b)
                    .OffensiveSets(b) = TeamList.Item(mTeam(a).TeamID).GetOffenseSets(b)
                Next
                ' The five starter fields take depth chart slots 1 to 5 directly, with no redshirt
                ' or injury check, unlike the bench below.
                .Depth_PG1 = TeamList.Item(mTeam(a).TeamID).GetDepthChart(1)
                .Depth_SG1 = TeamList.Item(mTeam(a).TeamID).GetDepthChart(2)
                .Depth_SF1 = TeamList.Item(mTeam(a).TeamID).GetDepthChart(3)
                .Depth_PF1 = TeamList.Item(mTeam(a).TeamID).GetDepthChart(4)
                .Depth_C1 = TeamList.Item(mTeam(a).TeamID).GetDepthChart(5)
                ' The bench is packed from slots 6 to 15, skipping empty slots (0), redshirted
                ' players and players with InjuryID 55 or more. The rest fill Depth_Bench from
                ' index 1 with no gaps, so 7 qualifying slots land in Depth_Bench 1 to 7.
                intCount = 0
                For b = 6 To 15
                    If TeamList.Item(mTeam(a).TeamID).GetDepthChart(b) > 0 Then
                        If PlayerList.Item(TeamList.Item(mTeam(a).TeamID).GetDepthChart(b)).Redshirt = False And PlayerList.Item(TeamList.Item(mTeam(a).TeamID).GetDepthChart(b)).InjuryID < 55 Then
                            intCount = intCount + 1
                            .Depth_Bench(intCount) = TeamList.Item(mTeam(a).TeamID).GetDepthChart(b)
                        End If
                    End If
                Next
                Dim ListEnd As Integer
                ' Bench slots past the packed count are set to 0. With 7 qualifying players, slots
                ' 8 to 10 become 0; with all 10 qualifying, this block is skipped.
                If intCount < 10 Then
                    ListEnd = intCount + 1
                    For x = ListEnd To 10
                        .Depth_Bench(x) = 0
                    Next
                End If
                ' In tournament play, game types 31-33 and 61-63 use the team's own Facilities
                ' value except on GameDate 135-138, which are neutral (1). Every other
                ' tournament game is neutral.
                If Tournament = True Then
                    If GamePlayType = GameTypes.Tournament Or GamePlayType = GameTypes.CustomTournament Or GamePlayType = GameTypes.ChallengeTournament Or GamePlayType = GameTypes.DailyTournament Or GamePlayType = GameTypes.CustomDailyTournament Or GamePlayType = GameTypes.ChallengeDailyTournament Then
                        If League.GameDate >= 135 And League.GameDate <= 138 Then
                            .Facilities = 1
                        Else
                            .Facilities = TeamList.Item(mTeam(a).TeamID).Facilities
                        End If
                    Else
                        .Facilities = 1
                    End If
                Else
                    .Facilities = TeamList.Item(mTeam(a).TeamID).Facilities
                End If
                ' Only the home side's Facilities set Momentum: 10 or more gives 2, 7 to 9 gives
                ' 1, and below 7 this code leaves Momentum unchanged. A neutral value of 1 never
                ' raises it.
                If a = 0 Then
                    If .Facilities >= 10 Then
                        mWorking.Momentum = 2
                    ElseIf .Facilities >= 7 Then
                        mWorking.Momentum = 1
                    End If
                End If
                .FastBreakPoints = 0
                ' Jersey choices 0, 1 and 2 select the home, away and alternate art with the
                ' matching number color. Any other value leaves JerseyPath and NumberColor
                ' unassigned here.
                If a = 0 Then
                    If HomeJersey = 0 Then
                        .JerseyPath = TeamList.Item(mTeam(a).TeamID).GetHomeJerseyPath()
                        .NumberColor = TeamList.Item(mTeam(a).TeamID).NumberColorHome
                    ElseIf HomeJersey = 1 Then
                        .JerseyPath = TeamList.Item(mTeam(a).TeamID).GetAwayJerseyPath()
                        .NumberColor = TeamList.Item(mTeam(a).TeamID).NumberColorAway
                    ElseIf HomeJersey = 2 Then
                        .JerseyPath = TeamList.Item(mTeam(a).TeamID).GetAlternateJerseyPath()
                        .NumberColor = TeamList.Item(mTeam(a).TeamID).NumberColorAlternate
                    End If
                Else
                    If VisitorJersey = 0 Then
                        .JerseyPath = TeamList.Item(mTeam(a).TeamID).GetHomeJerseyPath()
                        .NumberColor = TeamList.Item(mTeam(a).TeamID).NumberColorHome
                    ElseIf VisitorJersey = 1 Then
                        .JerseyPath = TeamList.Item(mTeam(a).TeamID).GetAwayJerseyPath()
                        .NumberColor = TeamList.Item(mTeam(a).TeamID).NumberColorAway
                    ElseIf VisitorJersey = 2 Then
                        .JerseyPath = TeamList.Item(mTeam(a).TeamID).GetAlternateJerseyPath()
                        .NumberColor = TeamList.Item(mTeam(a).TeamID).NumberColorAlternate
                    End If
                End If
                .LastDefense = 0
                .LogoPath = TeamList.Item(mTeam(a).TeamID).GetLogoPath()
                .MascotName = TeamList.Item(mTeam(a).TeamID).GetMascotName()
                .NormalOff = TeamList.Item(mTeam(a).TeamID).NormalOff
                ' NumPlayers starts as the five starter slots plus the eligible bench entries
                ' counted above, and is set to the packed player count once players are
                ' loaded. The injury loop iterates up to that value.
                .NumPlayers = intCount + 5
                .OffFocus = TeamList.Item(mTeam(a).TeamID).OffFocus
                .OffPace = TeamList.Item(mTeam(a).TeamID).OffPace
                .PlayCalled = 0
                .PlayerCalled(1) = 0
                .PlayerCalled(2) = 0
                .PointsInPaint = 0
                .PressOpt = TeamList.Item(mTeam(a).TeamID).PressOpt
                .PrimeColor = TeamList.Item(mTeam(a).TeamID).PrimeColor
                .Rank = TeamList.Item(mTeam(a).TeamID).Rank
                .SchoolName = TeamList.Item(mTeam(a).TeamID).GetSchoolName()
                .SecondChancePoints = 0
                .SecondColor = TeamList.Item(mTeam(a).TeamID).SecondColor
                .TeamAbbrev = TeamList.Item(mTeam(a).TeamID).GetTeamAbbrev()
                .TeamDefense = 0
                .TeamOffense = 0
                ' TeamID is rewritten from the TeamList item's own TeamID field, which is the
                ' value later used to key TeamStatsList for LineupCombo.
                .TeamID = TeamList.Item(mTeam(a).TeamID).TeamID
                .TeamLosses = TeamList.Item(mTeam(a).TeamID).TeamLosses
                .TeamWins = TeamList.Item(mTeam(a).TeamID).TeamWins
                .TransOff = TeamList.Item(mTeam(a).TeamID).TransOff
                .OffSetInUse = 0
                .DefSetInUse = 0
                .PressSetInUse = 11
                .TO30onScore = 0
                .TOFonScore = 0
                .LastShot = 0
                ' The substitution matrix is copied as 5 rows by 22 columns from the team record.
                For b = 1 To 5
                    For c = 1 To 22
                        .SubMatrix(b, c) = TeamList.Item(mTeam(a).TeamID).GetSubMatrix(b, c)
                    Next
                Next
                ' PlaybookUse is zeroed for all 10 entries. NumPlays ends as the highest index
                ' with a nonzero playbook entry, and only nonzero entries are copied into PlayIDs.
                ' With entries 1 to 6 set and 7 to 10 zero, NumPlays is 6. If every entry is zero,
                ' NumPlays is not assigned here.
                For b = 1 To 10
                    .PlaybookUse(b) = 0
                    If TeamList.Item(mTeam(a).TeamID).GetPlaybook(b) > 0 Then
                        .NumPlays = b
                        .PlayIDs(b) = TeamList.Item(mTeam(a).TeamID).GetPlaybook(b)
                    End If
                Next
                ' LineupCombo is copied from the season team stats for 5 by 500 entries, while
                ' LineupStat is zeroed for 22 by 500 so this game's values start at zero.
                For b = 1 To 5
                    For c = 1 To 500
                        .LineupCombo(b, c) = TeamStatsList.Item(.TeamID).GetLineupCombo(b, c)
                    Next
                Next
                For b = 1 To 22
                    For c = 1 To 500
                        .LineupStat(b, c) = 0
                    Next
                Next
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

        '======================================================================================================
        '-------------------------------------COACH DATA-------------------------------------------------------
        '======================================================================================================
        mCoach(0).TeamID = HomeID
        mCoach(1).TeamID = VisitorID
        ' Each side's coach data comes from the coach at GetCoachID(1) of its team. That coach's
        ' own TeamID then replaces the TeamID set just before the loop.
        For a = 0 To 1
            With mCoach(a)
                .CoachName = CoachList.Item(TeamList.Item(mTeam(a).TeamID).GetCoachID(1)).GetFirstName() & " " & CoachList.Item(TeamList.Item(mTeam(a).TeamID).GetCoachID(1)).GetLastName()
                .DefSkill = CoachList.Item(TeamList.Item(mTeam(a).TeamID).GetCoachID(1)).GetDefSkill(1)
                .OffSkill = CoachList.Item(TeamList.Item(mTeam(a).TeamID).GetCoachID(1)).GetOffSkill(1)
                .TeamID = CoachList.Item(TeamList.Item(mTeam(a).TeamID).GetCoachID(1)).TeamID
                .CoachPhoto = CoachList.Item(TeamList.Item(mTeam(a).TeamID).GetCoachID(1)).GetCoachPhoto()
                .Temper = CoachList.Item(TeamList.Item(mTeam(a).TeamID).GetCoachID(1)).Temper
                .CrashDefReb = CoachList.Item(TeamList.Item(mTeam(a).TeamID).GetCoachID(1)).CrashDefReb
                .CrashOffReb = CoachList.Item(TeamList.Item(mTeam(a).TeamID).GetCoachID(1)).CrashOffReb
                .DefIntensity = CoachList.Item(TeamList.Item(mTeam(a).TeamID).GetCoachID(1)).DefIntensity
            End With
        Next
        ' GameBonus is the incoming bonus divided by 6 and truncated, so HomeBonus 13 gives
        ' Int(2.17) = 2 and any bonus below 6 gives 0. It is later added to Discipline, IQ and all
        ' 20 awareness entries of that side's players.
        mTeam(0).GameBonus = Int(HomeBonus / 6)
        mTeam(1).GameBonus = Int(AwayBonus / 6)
        ' A bonus above 1 also adds Bonus − 1 scout points to the coach chosen through
        ' GetAssignedCoach(2), so HomeBonus 4 adds 3. This writes to the shared CoachList, so each
        ' call of this method adds again.
        If HomeBonus > 1 Then
            CoachList.Item(TeamList.Item(mTeam(0).TeamID).GetCoachID(TeamList.Item(mTeam(0).TeamID).GetAssignedCoach(2))).ScoutPoints = CoachList.Item(TeamList.Item(mTeam(0).TeamID).GetCoachID(TeamList.Item(mTeam(0).TeamID).GetAssignedCoach(2))).ScoutPoints + (HomeBonus - 1)
        End If
        If AwayBonus > 1 Then
            CoachList.Item(TeamList.Item(mTeam(1).TeamID).GetCoachID(TeamList.Item(mTeam(1).TeamID).GetAssignedCoach(2))).ScoutPoints = CoachList.Item(TeamList.Item(mTeam(1).TeamID).GetCoachID(TeamList.Item(mTeam(1).TeamID).GetAssignedCoach(2))).ScoutPoints + (AwayBonus - 1)
        End If

        '======================================================================================================
        '-------------------------------------PLAYER DATA------------------------------------------------------
        '======================================================================================================
        Dim playernum As Integer
        Dim attributebonus As Integer
        ' Players are packed per side in depth chart order, using the bench filter: nonzero slot,
        ' not redshirted, InjuryID below 55. intCount is the packed index, so mPlayers(a, n) need
        ' not match depth slot n once a slot is skipped. For that reason the starter search below
        ' matches by PlayerID.
        For a = 0 To 1
            intCount = 0
            For b = 1 To 15
                If TeamList.Item(mTeam(a).TeamID).GetDepthChart(b) > 0 Then
                    playernum = TeamList.Item(mTeam(a).TeamID).GetDepthChart(b)
                    With PlayerList.Item(playernum)
                        If .Redshirt = False And .InjuryID < 55 Then
                            intCount = intCount + 1
                            mPlayers(a, intCount).Initialize()
                            mPlayers(a, intCount).bBestOption = False
                            ' Attitude weights AttitudeT at 70% and AttitudeC at 30%, then
                            ' truncates: 80 and 50 give 56 + 15 = 71.
                            mPlayers(a, intCount).Attitude = Int(.AttitudeT * 0.7 + .AttitudeC * 0.3)
                            mPlayers(a, intCount).Consistency = .Consistency
                            mPlayers(a, intCount).DefendedBy = 0
                            mPlayers(a, intCount).DepthPG = .DepthPG
                            mPlayers(a, intCount).DepthSG = .DepthSG
                            mPlayers(a, intCount).DepthSF = .DepthSF
                            mPlayers(a, intCount).DepthPF = .DepthPF
                            mPlayers(a, intCount).DepthC = .DepthC
                            mPlayers(a, intCount).DisplayHeight = .GetDisplayHeight()
                            mPlayers(a, intCount).Doubled = 0
                            mPlayers(a, intCount).Durability = .Durability
                            mPlayers(a, intCount).Ejected = False
                            mPlayers(a, intCount).Experience = .Experience
                            mPlayers(a, intCount).FirstName = .GetFirstName()
                            mPlayers(a, intCount).Height = .Height
                            mPlayers(a, intCount).IsOutOfGame = False
                            mPlayers(a, intCount).JerseyNumber = .JerseyNum
                            mPlayers(a, intCount).LastName = .GetLastName()
                            mPlayers(a, intCount).Photo = .GetPhoto()
                            mPlayers(a, intCount).PlayerID = .PlayerID
                            mPlayers(a, intCount).PlayerName = mPlayers(a, intCount).FirstName & " " & mPlayers(a, intCount).LastName
                            mPlayers(a, intCount).Position = .Position
                            mPlayers(a, intCount).Rating_3PT = .GetFG3(1)
                            ' The +4 three-point boost applies only to positive ratings, so a
                            ' player rated 0 stays 0 at this point.
                            If mPlayers(a, intCount).Rating_3PT > 0 Then mPlayers(a, intCount).Rating_3PT = mPlayers(a, intCount).Rating_3PT + 4
                            mPlayers(a, intCount).Rating_Athletic = .GetAthletic(1)
                            mPlayers(a, intCount).Rating_Block = .GetBlock(1)
                            mPlayers(a, intCount).Rating_Defender = .GetDefender(1)
                            ' Discipline and IQ receive the side's GameBonus. The other leveled
                            ' ratings are read at level 1 without it.
                            mPlayers(a, intCount).Rating_Discipline = .GetDiscipline(1) + mTeam(a).GameBonus
                            mPlayers(a, intCount).Rating_DrawFoul = .GetDrawFoul(1)
                            mPlayers(a, intCount).Rating_DReb = .GetDReb(1)
                            mPlayers(a, intCount).Rating_Endurance = .Endurance
                            mPlayers(a, intCount).Rating_FGD = .GetFGD(1)
                            mPlayers(a, intCount).Rating_FGI = .GetFGI(1)
                            mPlayers(a, intCount).Rating_FGJ = .GetFGJ(1)
                            mPlayers(a, intCount).Rating_FT = .GetFT(1)
                            ' The free-throw rating is capped at 99 here, before any form or
                            ' injury scaling.
                            If mPlayers(a, intCount).Rating_FT >= 100 Then mPlayers(a, intCount).Rating_FT = 99
                            mPlayers(a, intCount).Rating_Handling = .GetHandling(1)
                            mPlayers(a, intCount).Rating_IQ = .GetBballIQ(1) + mTeam(a).GameBonus
                            mPlayers(a, intCount).Rating_OReb = .GetOReb(1)
                            mPlayers(a, intCount).Rating_Passing = .GetPassing(1)
                            'Non-Leveled Player Data
                            mPlayers(a, intCount).Rating_PrefDrive = .PrefDrive
                            mPlayers(a, intCount).Rating_PrefDunk = .PrefDunk
                            mPlayers(a, intCount).Rating_PrefJumper = .PrefJumper
                            mPlayers(a, intCount).Rating_PrefPerim = .PrefPerim
                            ' The perimeter preference is raised by 15%, truncated, and the same
                            ' amount is taken from the jumper preference, so their sum is
                            ' unchanged. PrefPerim 30 gives Int(34.5) − 30 = 4, making it 34 and
                            ' lowering PrefJumper by 4.
                            If mPlayers(a, intCount).Rating_PrefPerim > 0 Then
                                attributebonus = Int(mPlayers(a, intCount).Rating_PrefPerim * 1.15) - mPlayers(a, intCount).Rating_PrefPerim
                                mPlayers(a, intCount).Rating_PrefPerim = mPlayers(a, intCount).Rating_PrefPerim + attributebonus
                                mPlayers(a, intCount).Rating_PrefJumper = mPlayers(a, intCount).Rating_PrefJumper - attributebonus
                            End If
                            mPlayers(a, intCount).Rating_PrefPost = .PrefPost
                            mPlayers(a, intCount).Rating_Scoring = .GetScoring(1)
                            mPlayers(a, intCount).Rating_Steal = .GetSteal(1)
                            ' All 10 defensive and all 10 offensive awareness entries get
                            ' GameBonus added.
                            For c = 1 To 10
                                mPlayers(a, intCount).Rating_DefenseAware(c) = .GetDefenseAware(c) + mTeam(a).GameBonus
                                mPlayers(a, intCount).Rating_OffenseAware(c) = .GetOffenseAware(c) + mTeam(a).GameBonus
                            Next
                            ' Every loaded player starts at 100 energy and 100 max health; the
                            ' injury pass below may lower both.
                            mPlayers(a, intCount).Rating_CurrentEnergy = 100
                            mPlayers(a, intCount).Rating_MaxHealth = 100
                            mPlayers(a, intCount).SubOut = .SubOut
                            mPlayers(a, intCount).Weight = .Weight

                            ' The injury fields are copied so the injury pass can work from
                            ' mPlayers alone.
                            mPlayers(a, intCount).InjuryID = .InjuryID
                            mPlayers(a, intCount).TimeInjured = .TimeInjured
                            mPlayers(a, intCount).DayInjured = .DayInjured
                            mPlayers(a, intCount).TotalInjury = .InjuryLength

                            mPlayers(a, intCount).Today = League.GameDate
                            'End Non-Leveled Player Data
                            mPlayers(a, intCount).ModelNumber = .ModelNumber
                            'Players Stat Object Data
                            mStats(a, intCount).PlayerID = .PlayerID
                        End If
                    End With
                End If
                ' This reset runs for every depth slot b from 1 to 15, whether or not a player was
                ' loaded there. All 15 mStats slots of the side get the listed counters and the 16
                ' FGLocA and FGLocM entries set to zero.
                With mStats(a, b)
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
                    For c = 1 To 16
                        .FGLocA(c) = 0
                        .FGLocM(c) = 0
                    Next
                End With
            Next
            ' The packed count replaces the value set during the team fill, and every later player
            ' loop runs up to it. The two values differ when a starter slot is empty or filtered
            ' out.
            mTeam(a).NumPlayers = intCount
        Next

        '======================================================================================================
        '-------------------------------------RATINGS OVERRIDE-------------------------------------------------
        '======================================================================================================
        Dim ShootingOverride As Boolean
        Dim FormPercent As Integer
        Dim FormRoll As Integer

        ' ShootingOverride is on for every non-tournament game. For NCAA and NIT it holds only
        ' while GameDate is below 332, and for WNIT below 331. For any other tournament type it is
        ' off.
        If Tournament = False Then
            ShootingOverride = True
        Else
            If TournamentNumber = TournamentTypes.NCAA Or TournamentNumber = TournamentTypes.NIT Then
                If League.GameDate < 332 Then
                    ShootingOverride = True
                Else
                    ShootingOverride = False
                End If
            ElseIf TournamentNumber = TournamentTypes.WNIT Then
                If League.GameDate < 331 Then
                    ShootingOverride = True
                Else
                    ShootingOverride = False
                End If

            Else
                ShootingOverride = False
            End If
        End If

        ' The outer loop takes only the value 1, so the scaling below reaches the players of side
        ' index 1.
        If ShootingOverride = True Then
            For a = 1 To 1
                For b = 1 To mTeam(a).NumPlayers
                    With mPlayers(a, b)
                        ' FormRoll picks a band for the shooting ratings. Up to 20 gives 100
                        ' percent; up to 50 gives 98 + Int(Consistency / 50); up to 95 gives 97 +
                        ' Int(Consistency / 30); above that gives 96 + Int(Consistency / 25). At
                        ' Consistency 75 the last three bands all give 99; at 0 they give 98, 97
                        ' and 96.
                        FormRoll = RandomRange(1, 100)

                        If FormRoll <= 20 Then
                            FormPercent = 100
                        ElseIf FormRoll <= 50 Then
                            FormPercent = 98 + Int(.Consistency / 50)
                        ElseIf FormRoll <= 95 Then
                            FormPercent = 97 + Int(.Consistency / 30)
                        Else
                            FormPercent = 96 + Int(.Consistency / 25)
                        End If
                        ' FormPercent / 100 is floating division, and Int truncates the
                        ' result. For example, 80 at 98 percent becomes Int(78.4) = 78.
                        .Rating_FGD = Int(.Rating_FGD * (FormPercent / 100))
                        .Rating_FGI = Int(.Rating_FGI * (FormPercent / 100))
                        .Rating_FGJ = Int(.Rating_FGJ * (FormPercent / 100))
                        .Rating_FT = Int(.Rating_FT * (FormPercent / 100))
                        .Rating_3PT = Int(.Rating_3PT * (FormPercent / 100))

                        ' Non-shooting ratings ignore the roll and use 96 + Int(Consistency / 25).
                        ' Consistency 50 gives 98, so a Passing of 70 becomes Int(68.6) = 68.
                        FormPercent = 96 + Int(.Consistency / 25)
                        .Rating_Scoring = Int(.Rating_Scoring * (FormPercent / 100))
                        .Rating_Passing = Int(.Rating_Passing * (FormPercent / 100))
                        .Rating_Handling = Int(.Rating_Handling * (FormPercent / 100))
                        .Rating_OReb = Int(.Rating_OReb * (FormPercent / 100))
                        .Rating_DReb = Int(.Rating_DReb * (FormPercent / 100))
                        .Rating_Block = Int(.Rating_Block * (FormPercent / 100))
                        .Rating_Steal = Int(.Rating_Steal * (FormPercent / 100))
                        .Rating_Defender = Int(.Rating_Defender * (FormPercent / 100))
                        .Rating_Athletic = Int(.Rating_Athletic * (FormPercent / 100))
                    End With
                Next
            Next
        End If

        '======================================================================================================
        '-------------------------------------INJURY EFFECTS---------------------------------------------------
        '======================================================================================================
        For a = 0 To 1
            ' Players with InjuryID above 0 have ratings cut by the injury's Eff percentages. For
            ' InjuryCode 4 or less, the full cut applies once TimeInjured / TotalInjury reaches
            ' 0.5; for higher codes it applies from 0.1. Below those points a ramped percent is
            ' used. Every result gets +1 after truncation, so a rating of 0 comes out as 1.
            For b = 1 To mTeam(a).NumPlayers
                If mPlayers(a, b).InjuryID > 0 Then
                    If InjuryList.Item(mPlayers(a, b).InjuryID).InjuryCode <= 4 Then
                        If mPlayers(a, b).TimeInjured / mPlayers(a, b).TotalInjury >= 0.5 Then
                            With mPlayers(a, b)
                                ' With EffShooting 60, a full cut turns an FGD of 80 into Int(48)
                                ' + 1 = 49.
                                .Rating_FGD = Int(.Rating_FGD * (InjuryList.Item(mPlayers(a, b).InjuryID).EffShooting / 100)) + 1
                                .Rating_FGI = Int(.Rating_FGI * (InjuryList.Item(mPlayers(a, b).InjuryID).EffShooting / 100)) + 1
                                .Rating_FGJ = Int(.Rating_FGJ * (InjuryList.Item(mPlayers(a, b).InjuryID).EffShooting / 100)) + 1
                                .Rating_FT = Int(.Rating_FT * (InjuryList.Item(mPlayers(a, b).InjuryID).EffShooting / 100)) + 1
                                .Rating_3PT = Int(.Rating_3PT * (InjuryList.Item(mPlayers(a, b).InjuryID).EffShooting / 100)) + 1
                                .Rating_Scoring = Int(.Rating_Scoring * (InjuryList.Item(mPlayers(a, b).InjuryID).EffScoring / 100)) + 1
                                .Rating_Passing = Int(.Rating_Passing * (InjuryList.Item(mPlayers(a, b).InjuryID).EffPassing / 100)) + 1
                                .Rating_Handling = Int(.Rating_Handling * (InjuryList.Item(mPlayers(a, b).InjuryID).EffHandling / 100)) + 1
                                .Rating_OReb = Int(.Rating_OReb * (InjuryList.Item(mPlayers(a, b).InjuryID).EffRebounding / 100)) + 1
                                .Rating_DReb = Int(.Rating_DReb * (InjuryList.Item(mPlayers(a, b).InjuryID).EffRebounding / 100)) + 1
                                .Rating_Block = Int(.Rating_Block * (InjuryList.Item(mPlayers(a, b).InjuryID).EffBlocking / 100)) + 1
                                .Rating_Steal = Int(.Rating_Steal * (InjuryList.Item(mPlayers(a, b).InjuryID).EffStealing / 100)) + 1
                                .Rating_Defender = Int(.Rating_Defender * (InjuryList.Item(mPlayers(a, b).InjuryID).EffDefense / 100)) + 1
                                ' Athletic, Endurance and MaxHealth all scale by EffEndurance.
                                ' This lowers the MaxHealth that the energy step below compares
                                ' and copies.
                                .Rating_Athletic = Int(.Rating_Athletic * (InjuryList.Item(mPlayers(a, b).InjuryID).EffEndurance / 100)) + 1
                                .Rating_Endurance = Int(.Rating_Endurance * (InjuryList.Item(mPlayers(a, b).InjuryID).EffEndurance / 100)) + 1
                                .Rating_MaxHealth = Int(.Rating_MaxHealth * (InjuryList.Item(mPlayers(a, b).InjuryID).EffEndurance / 100)) + 1
                            End With
                        Else
                            With mPlayers(a, b)
                                ' The ramped percent is Eff + (100 − Eff) × ((TotalInjury / 2 −
                                ' TimeInjured) / (TotalInjury / 2)). It is 100 at TimeInjured 0
                                ' and falls to Eff at half of TotalInjury. With Eff 60,
                                ' TotalInjury 10 and TimeInjured 2, the factor is 3 / 5 = 0.6 and
                                ' the percent is 84, so an 80 becomes Int(67.2) + 1 = 68.
                                .Rating_FGD = Int(.Rating_FGD * (InjuryList.Item(.InjuryID).EffShooting + (100 - InjuryList.Item(.InjuryID).EffShooting) * ((.TotalInjury / 2 - .TimeInjured) / (.TotalInjury / 2))) / 100) + 1
                                .Rating_FGI = Int(.Rating_FGI * (InjuryList.Item(.InjuryID).EffShooting + (100 - InjuryList.Item(.InjuryID).EffShooting) * ((.TotalInjury / 2 - .TimeInjured) / (.TotalInjury / 2))) / 100) + 1
                                .Rating_FGJ = Int(.Rating_FGJ * (InjuryList.Item(.InjuryID).EffShooting + (100 - InjuryList.Item(.InjuryID).EffShooting) * ((.TotalInjury / 2 - .TimeInjured) / (.TotalInjury / 2))) / 100) + 1
                                .Rating_FT = Int(.Rating_FT * (InjuryList.Item(.InjuryID).EffShooting + (100 - InjuryList.Item(.InjuryID).EffShooting) * ((.TotalInjury / 2 - .TimeInjured) / (.TotalInjury / 2))) / 100) + 1
                                .Rating_3PT = Int(.Rating_3PT * (InjuryList.Item(.InjuryID).EffShooting + (100 - InjuryList.Item(.InjuryID).EffShooting) * ((.TotalInjury / 2 - .TimeInjured) / (.TotalInjury / 2))) / 100) + 1
                                .Rating_Scoring = Int(.Rating_Scoring * (InjuryList.Item(.InjuryID).EffScoring + (100 - InjuryList.Item(.InjuryID).EffScoring) * ((.TotalInjury / 2 - .TimeInjured) / (.TotalInjury / 2))) / 100) + 1
                                .Rating_Passing = Int(.Rating_Passing * (InjuryList.Item(.InjuryID).EffPassing + (100 - InjuryList.Item(.InjuryID).EffPassing) * ((.TotalInjury / 2 - .TimeInjured) / (.TotalInjury / 2))) / 100) + 1
                                .Rating_Handling = Int(.Rating_Handling * (InjuryList.Item(.InjuryID).EffHandling + (100 - InjuryList.Item(.InjuryID).EffHandling) * ((.TotalInjury / 2 - .TimeInjured) / (.TotalInjury / 2))) / 100) + 1
                                .Rating_OReb = Int(.Rating_OReb * (InjuryList.Item(.InjuryID).EffRebounding + (100 - InjuryList.Item(.InjuryID).EffRebounding) * ((.TotalInjury / 2 - .TimeInjured) / (.TotalInjury / 2))) / 100) + 1
                                .Rating_DReb = Int(.Rating_DReb * (InjuryList.Item(.InjuryID).EffRebounding + (100 - InjuryList.Item(.InjuryID).EffRebounding) * ((.TotalInjury / 2 - .TimeInjured) / (.TotalInjury / 2))) / 100) + 1
                                .Rating_Block = Int(.Rating_Block * (InjuryList.Item(.InjuryID).EffBlocking + (100 - InjuryList.Item(.InjuryID).EffBlocking) * ((.TotalInjury / 2 - .TimeInjured) / (.TotalInjury / 2))) / 100) + 1
                                .Rating_Steal = Int(.Rating_Steal * (InjuryList.Item(.InjuryID).EffStealing + (100 - InjuryList.Item(.InjuryID).EffStealing) * ((.TotalInjury / 2 - .TimeInjured) / (.TotalInjury / 2))) / 100) + 1
                                .Rating_Defender = Int(.Rating_Defender * (InjuryList.Item(.InjuryID).EffDefense + (100 - InjuryList.Item(.InjuryID).EffDefense) * ((.TotalInjury / 2 - .TimeInjured) / (.TotalInjury / 2))) / 100) + 1
                                .Rating_Athletic = Int(.Rating_Athletic * (InjuryList.Item(.InjuryID).EffEndurance + (100 - InjuryList.Item(.InjuryID).EffEndurance) * ((.TotalInjury / 2 - .TimeInjured) / (.TotalInjury / 2))) / 100) + 1
                                .Rating_Endurance = Int(.Rating_Endurance * (InjuryList.Item(.InjuryID).EffEndurance + (100 - InjuryList.Item(.InjuryID).EffEndurance) * ((.TotalInjury / 2 - .TimeInjured) / (.TotalInjury / 2))) / 100) + 1
                                .Rating_MaxHealth = Int(.Rating_MaxHealth * (InjuryList.Item(.InjuryID).EffEndurance + (100 - InjuryList.Item(.InjuryID).EffEndurance) * ((.TotalInjury / 2 - .TimeInjured) / (.TotalInjury / 2))) / 100) + 1
                            End With
                        End If
                    Else
                        ' For codes above 4 the full cut starts once TimeInjured reaches a tenth
                        ' of TotalInjury.
                        If mPlayers(a, b).TimeInjured / mPlayers(a, b).TotalInjury >= 0.1 Then
                            With mPlayers(a, b)
                                .Rating_FGD = Int(.Rating_FGD * (InjuryList.Item(.InjuryID).EffShooting / 100)) + 1
                                .Rating_FGI = Int(.Rating_FGI * (InjuryList.Item(.InjuryID).EffShooting / 100)) + 1
                                .Rating_FGJ = Int(.Rating_FGJ * (InjuryList.Item(.InjuryID).EffShooting / 100)) + 1
                                .Rating_FT = Int(.Rating_FT * (InjuryList.Item(.InjuryID).EffShooting / 100)) + 1
                                .Rating_3PT = Int(.Rating_3PT * (InjuryList.Item(.InjuryID).EffShooting / 100)) + 1
                                .Rating_Scoring = Int(.Rating_Scoring * (InjuryList.Item(.InjuryID).EffScoring / 100)) + 1
                                .Rating_Passing = Int(.Rating_Passing * (InjuryList.Item(.InjuryID).EffPassing / 100)) + 1
                                .Rating_Handling = Int(.Rating_Handling * (InjuryList.Item(.InjuryID).EffHandling / 100)) + 1
                                .Rating_OReb = Int(.Rating_OReb * (InjuryList.Item(.InjuryID).EffRebounding / 100)) + 1
                                .Rating_DReb = Int(.Rating_DReb * (InjuryList.Item(.InjuryID).EffRebounding / 100)) + 1
                                .Rating_Block = Int(.Rating_Block * (InjuryList.Item(.InjuryID).EffBlocking / 100)) + 1
                                .Rating_Steal = Int(.Rating_Steal * (InjuryList.Item(.InjuryID).EffStealing / 100)) + 1
                                .Rating_Defender = Int(.Rating_Defender * (InjuryList.Item(.InjuryID).EffDefense / 100)) + 1
                                .Rating_Athletic = Int(.Rating_Athletic * (InjuryList.Item(.InjuryID).EffEndurance / 100)) + 1
                                .Rating_Endurance = Int(.Rating_Endurance * (InjuryList.Item(.InjuryID).EffEndurance / 100)) + 1
                                .Rating_MaxHealth = Int(.Rating_MaxHealth * (InjuryList.Item(.InjuryID).EffEndurance / 100)) + 1
                            End With
                        Else
                            With mPlayers(a, b)
                                ' This ramp keeps the TotalInjury / 2 denominator, so the factor
                                ' is 0.45 / 0.5 = 0.9 at a ratio of 0.05 and 0.8 at the 0.1
                                ' threshold.
                                .Rating_FGD = Int(.Rating_FGD * (InjuryList.Item(.InjuryID).EffShooting + (100 - InjuryList.Item(.InjuryID).EffShooting) * ((.TotalInjury / 2 - .TimeInjured) / (.TotalInjury / 2))) / 100) + 1
                                .Rating_FGI = Int(.Rating_FGI * (InjuryList.Item(.InjuryID).EffShooting + (100 - InjuryList.Item(.InjuryID).EffShooting) * ((.TotalInjury / 2 - .TimeInjured) / (.TotalInjury / 2))) / 100) + 1
                                .Rating_FGJ = Int(.Rating_FGJ * (InjuryList.Item(.InjuryID).EffShooting + (100 - InjuryList.Item(.InjuryID).EffShooting) * ((.TotalInjury / 2 - .TimeInjured) / (.TotalInjury / 2))) / 100) + 1
                                .Rating_FT = Int(.Rating_FT * (InjuryList.Item(.InjuryID).EffShooting + (100 - InjuryList.Item(.InjuryID).EffShooting) * ((.TotalInjury / 2 - .TimeInjured) / (.TotalInjury / 2))) / 100) + 1
                                .Rating_3PT = Int(.Rating_3PT * (InjuryList.Item(.InjuryID).EffShooting + (100 - InjuryList.Item(.InjuryID).EffShooting) * ((.TotalInjury / 2 - .TimeInjured) / (.TotalInjury / 2))) / 100) + 1
                                .Rating_Scoring = Int(.Rating_Scoring * (InjuryList.Item(.InjuryID).EffScoring + (100 - InjuryList.Item(.InjuryID).EffScoring) * ((.TotalInjury / 2 - .TimeInjured) / (.TotalInjury / 2))) / 100) + 1
                                .Rating_Passing = Int(.Rating_Passing * (InjuryList.Item(.InjuryID).EffPassing + (100 - InjuryList.Item(.InjuryID).EffPassing) * ((.TotalInjury / 2 - .TimeInjured) / (.TotalInjury / 2))) / 100) + 1
                                .Rating_Handling = Int(.Rating_Handling * (InjuryList.Item(.InjuryID).EffHandling + (100 - InjuryList.Item(.InjuryID).EffHandling) * ((.TotalInjury / 2 - .TimeInjured) / (.TotalInjury / 2))) / 100) + 1
                                .Rating_OReb = Int(.Rating_OReb * (InjuryList.Item(.InjuryID).EffRebounding + (100 - InjuryList.Item(.InjuryID).EffRebounding) * ((.TotalInjury / 2 - .TimeInjured) / (.TotalInjury / 2))) / 100) + 1
                                .Rating_DReb = Int(.Rating_DReb * (InjuryList.Item(.InjuryID).EffRebounding + (100 - InjuryList.Item(.InjuryID).EffRebounding) * ((.TotalInjury / 2 - .TimeInjured) / (.TotalInjury / 2))) / 100) + 1
                                .Rating_Block = Int(.Rating_Block * (InjuryList.Item(.InjuryID).EffBlocking + (100 - InjuryList.Item(.InjuryID).EffBlocking) * ((.TotalInjury / 2 - .TimeInjured) / (.TotalInjury / 2))) / 100) + 1
                                .Rating_Steal = Int(.Rating_Steal * (InjuryList.Item(.InjuryID).EffStealing + (100 - InjuryList.Item(.InjuryID).EffStealing) * ((.TotalInjury / 2 - .TimeInjured) / (.TotalInjury / 2))) / 100) + 1
                                .Rating_Defender = Int(.Rating_Defender * (InjuryList.Item(.InjuryID).EffDefense + (100 - InjuryList.Item(.InjuryID).EffDefense) * ((.TotalInjury / 2 - .TimeInjured) / (.TotalInjury / 2))) / 100) + 1
                                .Rating_Athletic = Int(.Rating_Athletic * (InjuryList.Item(.InjuryID).EffEndurance + (100 - InjuryList.Item(.InjuryID).EffEndurance) * ((.TotalInjury / 2 - .TimeInjured) / (.TotalInjury / 2))) / 100) + 1
                                .Rating_Endurance = Int(.Rating_Endurance * (InjuryList.Item(.InjuryID).EffEndurance + (100 - InjuryList.Item(.InjuryID).EffEndurance) * ((.TotalInjury / 2 - .TimeInjured) / (.TotalInjury / 2))) / 100) + 1
                                .Rating_MaxHealth = Int(.Rating_MaxHealth * (InjuryList.Item(.InjuryID).EffEndurance + (100 - InjuryList.Item(.InjuryID).EffEndurance) * ((.TotalInjury / 2 - .TimeInjured) / (.TotalInjury / 2))) / 100) + 1
                            End With
                        End If
                    End If
                End If

                ' Energy and availability are set after the rating cuts because they read the
                ' already reduced MaxHealth.
                If mPlayers(a, b).InjuryID <> 0 Then 'Injured
                    ' For InjuryCode 4 or less, CurrentEnergy ends equal to MaxHealth. When
                    ' MaxHealth is at most SubOut + 5 and the side's control value is 0
                    ' (HomeControl for side 0, VisitorControl for side 1), MaxHealth is halved
                    ' first. For example, MaxHealth 60 with SubOut 58 is within 63, so under
                    ' control 0 both values become 30.
                    If InjuryList.Item(mPlayers(a, b).InjuryID).InjuryCode <= 4 Then
                        If mPlayers(a, b).Rating_MaxHealth <= mPlayers(a, b).SubOut + 5 Then
                            If (a = 0 And HomeControl = 0) Or (a = 1 And VisitorControl = 0) Then
                                mPlayers(a, b).Rating_MaxHealth = Int(mPlayers(a, b).Rating_MaxHealth * 0.5)
                                mPlayers(a, b).Rating_CurrentEnergy = mPlayers(a, b).Rating_MaxHealth
                            Else
                                mPlayers(a, b).Rating_CurrentEnergy = mPlayers(a, b).Rating_MaxHealth
                            End If
                        Else
                            mPlayers(a, b).Rating_CurrentEnergy = mPlayers(a, b).Rating_MaxHealth
                        End If
                    ElseIf InjuryList.Item(mPlayers(a, b).InjuryID).InjuryCode <= 6 Then
                        If mPlayers(a, b).TimeInjured / mPlayers(a, b).TotalInjury >= 0.1 Then
                            mPlayers(a, b).Rating_CurrentEnergy = 0
                            mPlayers(a, b).Rating_MaxHealth = 0
                            mPlayers(a, b).IsOutOfGame = True
                        Else
                            If mPlayers(a, b).Rating_MaxHealth <= mPlayers(a, b).SubOut + 5 Then
                                If (a = 0 And HomeControl = 0) Or (a = 1 And VisitorControl = 0) Then
                                    mPlayers(a, b).Rating_MaxHealth = Int(mPlayers(a, b).Rating_MaxHealth * 0.5)
                                    mPlayers(a, b).Rating_CurrentEnergy = mPlayers(a, b).Rating_MaxHealth
                                Else
                                    mPlayers(a, b).Rating_CurrentEnergy = mPlayers(a, b).Rating_MaxHealth
                                End If
                            Else
                                mPlayers(a, b).Rating_CurrentEnergy = mPlayers(a, b).Rating_MaxHealth
                            End If
                        End If
                    ElseIf InjuryList.Item(mPlayers(a, b).InjuryID).InjuryCode = 7 Then
                        mPlayers(a, b).Rating_CurrentEnergy = 0
                        mPlayers(a, b).Rating_MaxHealth = 0
                        mPlayers(a, b).IsOutOfGame = True
                    End If
                End If
            Next
        Next

        Dim DefenseSum As Integer
        Dim OffenseSum As Integer

        DefenseSum = 0
        OffenseSum = 0
        ' For each starter slot 1 to 5, the loaded players are searched by PlayerID. Setting b to
        ' NumPlayers ends the inner loop after the first match. That player and stats go into
        ' mInGame and mInGameStats at the slot, and DefendedBy and DefendedByOrig record the slot
        ' number. A slot whose player was filtered out at load finds no match, writes nothing here
        ' and adds nothing to the sums.
        For a = 1 To 5
            For b = 1 To mTeam(0).NumPlayers
                If mPlayers(0, b).PlayerID = TeamList.Item(HomeID).GetDepthChart(a) Then
                    mInGame(0, a) = mPlayers(0, b)
                    mInGame(0, a).DefendedBy = a
                    mInGameStats(0, a) = mStats(0, b)
                    ' DefenseSum and OffenseSum add up this side's own starters' Defender
                    ' and Scoring ratings. These sums become the team's
                    ' defense and offense averages.
                    DefenseSum = DefenseSum + mInGame(0, a).Rating_Defender
                    OffenseSum = OffenseSum + mInGame(0, a).Rating_Scoring
                    mInGame(0, a).DefendedByOrig = a
                    b = mTeam(0).NumPlayers
                End If
            Next
        Next
        ' The averages always divide by 5 and truncate: Defender ratings summing to 352 give
        ' Int(70.4) = 70.
        mTeam(0).TeamDefense = Int(DefenseSum / 5)
        mTeam(0).TeamOffense = Int(OffenseSum / 5)

        DefenseSum = 0
        OffenseSum = 0
        ' The same starter search and averages run for the visitor side, matched against
        ' VisitorID's depth chart.
        For a = 1 To 5
            For b = 1 To mTeam(1).NumPlayers
                If mPlayers(1, b).PlayerID = TeamList.Item(VisitorID).GetDepthChart(a) Then
                    mInGame(1, a) = mPlayers(1, b)
                    mInGame(1, a).DefendedBy = a
                    mInGameStats(1, a) = mStats(1, b)
                    DefenseSum = DefenseSum + mInGame(1, a).Rating_Defender
                    OffenseSum = OffenseSum + mInGame(1, a).Rating_Scoring
                    mInGame(1, a).DefendedByOrig = a
                    b = mTeam(1).NumPlayers
                End If
            Next
        Next
        mTeam(1).TeamDefense = Int(DefenseSum / 5)
        mTeam(1).TeamOffense = Int(OffenseSum / 5)


        ' The stat popup flag and board counters are reset before the first scoreboard refresh.
        ShowingStatPopup = False
        TableBoardSeconds = 0
        BoardNumber = 0
        BoardVersion = 0

        ' CheckForSubs and UpdateScoreboard run only after both sides' mInGame lineups and team
        ' averages are in place.
        CheckForSubs()

        UpdateScoreboard()
    End Sub
End Class
