-- ddscbpool.db: empty template of the pro-draft export read by a linked game. It is copied to
-- saves/<league>/PBdraft.rkf (modProcesses.DumpRookies.vb:92, 71 columns inserted at :470) and to
-- the save's draft pool file (modProcesses.DumpDDSPBRookies.vb:29, the same columns plus PlayerID at :638).
-- Nothing in this program reads it back.

BEGIN;

CREATE TABLE Rookies (
  FirstName TEXT, LastName TEXT, Position INTEGER, Age INTEGER, CollegeYear INTEGER, Photo TEXT,
  Height INTEGER, DisplayHeight TEXT, Weight INTEGER, College TEXT,
  Consistency INTEGER, Greed INTEGER, Loyalty INTEGER, PlayForWinner INTEGER, PlayingTime INTEGER,
  Personality INTEGER, Durability INTEGER, WorkEthic INTEGER,
  DunkRate INTEGER, RARate INTEGER, DriveKick INTEGER, DriveShot INTEGER, PostUp INTEGER,
  PullUp INTEGER, CS INTEGER, Pass INTEGER,
  LocATB INTEGER, LocCorner INTEGER, LocMidrange INTEGER, LocPaint INTEGER,
  FG_RA INTEGER, FG_ITP INTEGER, FG_MID INTEGER, FG_COR INTEGER, FG_ATB INTEGER, FT INTEGER,
  Scoring INTEGER, Passing INTEGER, Handling INTEGER, OReb INTEGER, DReb INTEGER, Block INTEGER,
  Steal INTEGER, DrawFoul INTEGER, Defender INTEGER, Discipline INTEGER, BballIQ INTEGER,
  FG_RA_POT INTEGER, FG_ITP_POT INTEGER, FG_MID_POT INTEGER, FG_COR_POT INTEGER, FG_ATB_POT INTEGER,
  FT_POT INTEGER, Scoring_POT INTEGER, Passing_POT INTEGER, Handling_POT INTEGER, OReb_POT INTEGER,
  DReb_POT INTEGER, Block_POT INTEGER, Steal_POT INTEGER, DrawFoul_POT INTEGER, Defender_POT INTEGER,
  Discipline_POT INTEGER, BballIQ_POT INTEGER,
  MPG REAL, PPG REAL, APG REAL, RPG REAL, BPG REAL, SPG REAL, TOPG REAL,
  PlayerID INTEGER
);

COMMIT;
