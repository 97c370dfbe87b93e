-- tournamentmaker.db: empty template of a Tournament Maker file, copied to
-- app/disk/tournaments/<name>.trn (tournamentmakersetup.vb:193) and opened as g_miscDB.

BEGIN;

-- One row: the league save the tournament was built from and the bracket size
-- (written at tournamentmakersetup.vb:540, read at :150).
CREATE TABLE FileName (
  FileName TEXT, NumTeams INTEGER
);

-- tournamentmakersetup.vb:550; tournamentmaker.vb:313-443
CREATE TABLE Seeds (
  Region INTEGER, Seed INTEGER, TeamID INTEGER
);

-- tournamentmakersetup.vb:569-636; updated by the game screens and CSimEngine.GetShotResult.vb:156-275
CREATE TABLE Scores (
  Region INTEGER, GameNumber INTEGER, Home INTEGER DEFAULT 0, Away INTEGER DEFAULT 0,
  HomeScore INTEGER DEFAULT 0, AwayScore INTEGER DEFAULT 0
);

-- Counting columns are written by CSimEngine.AddTMStats.vb:83,129 and the game screens. The per-game
-- columns are never written but are read (tournamentmaker.vb:743-760), so they default to 0.
CREATE TABLE Stats (
  PlayerID INTEGER, PlayerName TEXT, Team TEXT,
  GS INTEGER DEFAULT 0, G INTEGER DEFAULT 0, Minutes INTEGER DEFAULT 0,
  FGA INTEGER DEFAULT 0, FGM INTEGER DEFAULT 0, FTA INTEGER DEFAULT 0, FTM INTEGER DEFAULT 0,
  FG3PA INTEGER DEFAULT 0, FG3PM INTEGER DEFAULT 0, Points INTEGER DEFAULT 0,
  Assists INTEGER DEFAULT 0, ORebs INTEGER DEFAULT 0, DRebs INTEGER DEFAULT 0,
  Steals INTEGER DEFAULT 0, Blocks INTEGER DEFAULT 0, Turnovers INTEGER DEFAULT 0,
  MPG REAL DEFAULT 0, FGPct REAL DEFAULT 0, FG3PPct REAL DEFAULT 0, FTPct REAL DEFAULT 0,
  ORPG REAL DEFAULT 0, DRPG REAL DEFAULT 0, RPG REAL DEFAULT 0, APG REAL DEFAULT 0,
  SPG REAL DEFAULT 0, BPG REAL DEFAULT 0, TOPG REAL DEFAULT 0, PPG REAL DEFAULT 0
);

COMMIT;
