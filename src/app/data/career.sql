-- career.db: empty template of a league's history database. It is copied to
-- saves/<league>/career.cbb (create3.BuildLeague.vb:46, mainmenu.vb:355) and opened as g_gameDB.
--
-- create3.BuildLeague.vb:60-81 then runs "INSERT INTO other.X SELECT * FROM X" from default.db for all 22
-- tables, so default.sql declares the same tables with the same columns in the same order.
-- Keep the two files in step.
--
-- Types follow what the code writes and how it compares: ids that queries quote
-- (PlayerID = '123') need INTEGER affinity; text that is compared with "" (CoachHistory.Postseason,
-- coachcard.vb:758) must be TEXT; averages and percentages are REAL.

BEGIN;

-- CEndSeason.UpdatePlayers.vb:471, yearawards.UpdateData.vb:24-141
CREATE TABLE Awards (
  PlayerID INTEGER, PlayerName TEXT, Season INTEGER, AwardName TEXT, TeamID INTEGER
);

-- CRecruiting.CheckSignings.vb:233; rows are deleted by ID (CEndSeason.vb:94)
CREATE TABLE Bribes (
  ID INTEGER PRIMARY KEY, BribeID INTEGER, SeasonID INTEGER, CoachID INTEGER, TeamID INTEGER, Player TEXT
);

-- CRecruitReports.vb:637-669
CREATE TABLE CampPrev (
  CampID INTEGER, RecID INTEGER, FirstName TEXT, LastName TEXT
);

-- CSchedule.UpdateDB.vb:26, CSimEngine.UpdateDB.vb:55; TournID 1-19 early-season events, 20+ conference
-- tournaments (ConfID + 19), 90-93 postseason
CREATE TABLE Champions (
  SeasonID INTEGER, ChampID INTEGER, ChampSchool TEXT, ChampMascot TEXT, Loser TEXT,
  ChampScore INTEGER, LoserScore INTEGER, TournID INTEGER
);

-- yearawards.UpdateCoaches.vb:291; Postseason is text such as "... Tournament (2nd Round)" or ""
CREATE TABLE CoachHistory (
  Season INTEGER, TeamID INTEGER, Team TEXT, CoachName TEXT, CoachID INTEGER,
  Wins INTEGER, Losses INTEGER, ConfWins INTEGER, ConfLosses INTEGER, Postseason TEXT, Rank INTEGER
);

-- CEndSeason.UpdateStats.vb:135 (same columns as SeasonStats, without Key)
CREATE TABLE LastSeason (
  SeasonID INTEGER, PlayerID INTEGER, PlayerName TEXT, Team TEXT, TeamID INTEGER,
  G INTEGER, GS INTEGER, Minutes INTEGER, MPG REAL,
  FGA INTEGER, FGM INTEGER, FGPct REAL, FTA INTEGER, FTM INTEGER, FTPct REAL,
  FG3PA INTEGER, FG3PM INTEGER, FG3PPct REAL, Points INTEGER, PPG REAL, Assists INTEGER, APG REAL,
  ORebs INTEGER, DRebs INTEGER, ORPG REAL, DRPG REAL, RPG REAL, Steals INTEGER, SPG REAL,
  Blocks INTEGER, BPG REAL, Turnovers INTEGER, TOPG REAL,
  DQ INTEGER, DoubleDoubles INTEGER, TripleDoubles INTEGER
);

-- modNewsGen.vb:243,572 and others; PersonType is "P", "R", "C", "T" or ""
CREATE TABLE MediaNews (
  Day INTEGER, StoryType INTEGER, Title TEXT, Story TEXT, RefID INTEGER, MainTeam INTEGER,
  Conf INTEGER, Conf2 INTEGER, StoryValue INTEGER, PersonType TEXT
);

-- CEndSeason.UpdateTeams.vb:42; WinPct is the team's win percentage times 1000
CREATE TABLE PastStandings (
  Season INTEGER, Team TEXT, TeamID INTEGER, Wins INTEGER, Losses INTEGER, WinPct REAL,
  ConfWins INTEGER, ConfLosses INTEGER, ConferenceID INTEGER, DivisionID INTEGER,
  ConferenceName TEXT, DivisionName TEXT
);

-- CEndSeason.vb:46
CREATE TABLE Ratings (
  PlayerID INTEGER, SeasonID INTEGER, FGRA INTEGER, FGITP INTEGER, FGMID INTEGER, FGCOR INTEGER,
  FGATB INTEGER, FT INTEGER, Scoring INTEGER, Passing INTEGER, Handling INTEGER, OReb INTEGER,
  DReb INTEGER, Block INTEGER, Steal INTEGER, Defender INTEGER
);

-- yearawards.UpdateCoaches.vb:41
CREATE TABLE RatingsCoach (
  CoachID INTEGER, SeasonID INTEGER, OffSkill INTEGER, DefSkill INTEGER, DevPlayer INTEGER,
  Scouting INTEGER, Recruiting INTEGER, Reputation INTEGER
);

-- modProcesses.RankClassesAndBoard.vb:158
CREATE TABLE RecClass (
  TeamID INTEGER, TeamRank INTEGER, PlayerID INTEGER, Points INTEGER
);

-- CEndSeason.UpdatePlayers.vb:486
CREATE TABLE RecruitingHistory (
  UniqueID INTEGER, TeamID INTEGER, Season INTEGER, FirstName TEXT, LastName TEXT,
  WSSNRank INTEGER, NXTRank INTEGER, HomeCity TEXT, HomeState TEXT
);

-- office.vb:573, yearawards.UpdateTeams.vb:1145
CREATE TABLE RetiredCoaches (
  CoachID INTEGER, FirstName TEXT, LastName TEXT, Mentor INTEGER, Wins INTEGER, Losses INTEGER,
  ConfChamps INTEGER, MainAppear INTEGER, MainChamps INTEGER, Sweet16s INTEGER, Final4s INTEGER,
  SecondAppear INTEGER, SecondChamps INTEGER, ThirdAppear INTEGER, ThirdChamps INTEGER,
  FourthAppear INTEGER, FourthChamps INTEGER, TwentyWins INTEGER
);

-- modNewsGen.vb:1112 (109 columns)
CREATE TABLE SeasonPrev (
  TeamID INTEGER, Top25 INTEGER, ConfID INTEGER, DivID INTEGER, ConfRank INTEGER, DivRank INTEGER,
  Wins INTEGER, Losses INTEGER, PtsScored REAL, PtsScoredRank INTEGER, PtsAllowed REAL,
  PtsAllowedRank INTEGER, CoachID INTEGER,
  PlayerID1 INTEGER, PPG1 REAL, APG1 REAL, RPG1 REAL, BPG1 REAL, SPG1 REAL, FG1 REAL, FT1 REAL,
  PlayerID2 INTEGER, PPG2 REAL, APG2 REAL, RPG2 REAL, BPG2 REAL, SPG2 REAL, FG2 REAL, FT2 REAL,
  PlayerID3 INTEGER, PPG3 REAL, APG3 REAL, RPG3 REAL, BPG3 REAL, SPG3 REAL, FG3 REAL, FT3 REAL,
  PlayerID4 INTEGER, PPG4 REAL, APG4 REAL, RPG4 REAL, BPG4 REAL, SPG4 REAL, FG4 REAL, FT4 REAL,
  PlayerID5 INTEGER, PPG5 REAL, APG5 REAL, RPG5 REAL, BPG5 REAL, SPG5 REAL, FG5 REAL, FT5 REAL,
  PlayerID6 INTEGER, PPG6 REAL, APG6 REAL, RPG6 REAL, BPG6 REAL, SPG6 REAL, FG6 REAL, FT6 REAL,
  PlayerID7 INTEGER, PPG7 REAL, APG7 REAL, RPG7 REAL, BPG7 REAL, SPG7 REAL, FG7 REAL, FT7 REAL,
  PlayerID8 INTEGER, PPG8 REAL, APG8 REAL, RPG8 REAL, BPG8 REAL, SPG8 REAL, FG8 REAL, FT8 REAL,
  PlayerID9 INTEGER, PPG9 REAL, APG9 REAL, RPG9 REAL, BPG9 REAL, SPG9 REAL, FG9 REAL, FT9 REAL,
  PlayerID10 INTEGER, PPG10 REAL, APG10 REAL, RPG10 REAL, BPG10 REAL, SPG10 REAL, FG10 REAL, FT10 REAL,
  PlayerID11 INTEGER, PPG11 REAL, APG11 REAL, RPG11 REAL, BPG11 REAL, SPG11 REAL, FG11 REAL, FT11 REAL,
  PlayerID12 INTEGER, PPG12 REAL, APG12 REAL, RPG12 REAL, BPG12 REAL, SPG12 REAL, FG12 REAL, FT12 REAL
);

-- CEndSeason.UpdateStats.vb:130; Key orders rows within a season ("ORDER BY SeasonID Desc, Key Desc")
CREATE TABLE SeasonStats (
  Key INTEGER PRIMARY KEY,
  SeasonID INTEGER, PlayerID INTEGER, PlayerName TEXT, Team TEXT, TeamID INTEGER,
  G INTEGER, GS INTEGER, Minutes INTEGER, MPG REAL,
  FGA INTEGER, FGM INTEGER, FGPct REAL, FTA INTEGER, FTM INTEGER, FTPct REAL,
  FG3PA INTEGER, FG3PM INTEGER, FG3PPct REAL, Points INTEGER, PPG REAL, Assists INTEGER, APG REAL,
  ORebs INTEGER, DRebs INTEGER, ORPG REAL, DRPG REAL, RPG REAL, Steals INTEGER, SPG REAL,
  Blocks INTEGER, BPG REAL, Turnovers INTEGER, TOPG REAL,
  DQ INTEGER, DoubleDoubles INTEGER, TripleDoubles INTEGER
);

-- CRecruiting.CheckVerbals.vb:104, CRecruiting.CheckSignings.vb:387; Type "V" (verbal) or "S" (signed)
CREATE TABLE Signings (
  Recruit INTEGER, Day INTEGER, Team INTEGER, Type TEXT
);

-- CEndSeason.vb:229, create3.BuildLeague.vb:797
CREATE TABLE TeamPrestige (
  TeamID INTEGER, Prestige INTEGER, Season INTEGER
);

-- CEndSeason.UpdateTeams.vb:567; points per game
CREATE TABLE TeamsLast (
  TeamID INTEGER, Wins INTEGER, Losses INTEGER, PtsScored REAL, PtsAllowed REAL
);

-- Only ever copied (create3.BuildLeague.vb:74, mainmenu.vb:397); no code reads or writes its columns.
CREATE TABLE TourneyHistory (
  SeasonID INTEGER, TournID INTEGER, TeamID INTEGER, Seed INTEGER, Result TEXT
);

-- CEndSeason.UpdateStats.vb:258 (same columns as SeasonStats)
CREATE TABLE TourneyStats (
  Key INTEGER PRIMARY KEY,
  SeasonID INTEGER, PlayerID INTEGER, PlayerName TEXT, Team TEXT, TeamID INTEGER,
  G INTEGER, GS INTEGER, Minutes INTEGER, MPG REAL,
  FGA INTEGER, FGM INTEGER, FGPct REAL, FTA INTEGER, FTM INTEGER, FTPct REAL,
  FG3PA INTEGER, FG3PM INTEGER, FG3PPct REAL, Points INTEGER, PPG REAL, Assists INTEGER, APG REAL,
  ORebs INTEGER, DRebs INTEGER, ORPG REAL, DRPG REAL, RPG REAL, Steals INTEGER, SPG REAL,
  Blocks INTEGER, BPG REAL, Turnovers INTEGER, TOPG REAL,
  DQ INTEGER, DoubleDoubles INTEGER, TripleDoubles INTEGER
);

-- CEndSeason.StartNewSeason.vb:208, CTransfers.vb:1062 and others; the code always writes [Transaction]
CREATE TABLE Transactions (
  PlayerID INTEGER, PlayerName TEXT, Day INTEGER, Season INTEGER, [Transaction] TEXT, TeamID INTEGER
);

-- CRecruitReports.vb:1268; School1..5 are team ids
CREATE TABLE TransferPrev (
  Rank INTEGER, PlayerID INTEGER, TransferFrom INTEGER,
  School1 INTEGER, School2 INTEGER, School3 INTEGER, School4 INTEGER, School5 INTEGER
);

COMMIT;
