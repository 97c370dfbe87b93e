-- linkeddata.db: empty template of the linked-league export, copied to
-- the save's linked-league file when missing (modProcesses.DumpLinkedData.vb:27). Each table is emptied
-- (:34-39) and refilled (:46-183). Nothing in this program reads it back.

BEGIN;

CREATE TABLE League (
  LeagueName TEXT, LeagueLogoPath TEXT, LeagueDate INTEGER
);

CREATE TABLE ConferenceList (
  ConferenceID INTEGER, ConfName TEXT, NumDiv INTEGER, DivName1 TEXT, DivName2 TEXT, LogoPath TEXT
);

CREATE TABLE TeamList (
  TeamID INTEGER, SchoolName TEXT, MascotName TEXT, ConferenceID INTEGER, DivisionID INTEGER,
  GetLogoPath TEXT, Wins INTEGER, Losses INTEGER, ConfWins INTEGER, ConfLosses INTEGER,
  HomeWins INTEGER, HomeLosses INTEGER, AwayWins INTEGER, AwayLosses INTEGER,
  Rank INTEGER, RPI REAL, RPIRank INTEGER
);

CREATE TABLE ScheduleList (
  Home INTEGER, Visitor INTEGER, HomeScore INTEGER, VisitorScore INTEGER
);

-- FG, FG3 and FT are "made-attempted" text.
CREATE TABLE PlayerList (
  PlayerID INTEGER, TeamID INTEGER, FirstName TEXT, LastName TEXT, Position INTEGER, BioLine TEXT,
  Potential INTEGER, GP INTEGER, MPG REAL, FG TEXT, FGPct REAL, FG3 TEXT, FG3Pct REAL, FT TEXT,
  FTPct REAL, ORPG REAL, DRPG REAL, RPG REAL, APG REAL, SPG REAL, BPG REAL, TOPG REAL, FPG REAL,
  PPG REAL
);

CREATE TABLE MediaNews (
  Day INTEGER, Title TEXT, Story TEXT, MainTeam INTEGER
);

COMMIT;
