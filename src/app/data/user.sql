-- user.db: empty template of one human coach's mailbox and scouting notes. It is copied to
-- saves/<league>/<First Last>.coa (create3.BuildLeague.vb:482, commishoffice.vb:578, office.vb:835-839)
-- and opened as g_ownerDB(CoachID).

BEGIN;

-- 120 INSERT sites name all eleven columns after ID; ActionNeeded, ActionTaken and Read are
-- compared with 0 and 1 (modProcesses.CheckEndSimDay.vb:77-105), so they are INTEGER. ID is updated by
-- "WHERE ID = @ID" (modProcesses.CheckEndSimDay.vb:99).
CREATE TABLE Emails (
  ID INTEGER PRIMARY KEY,
  [From] TEXT, Subject TEXT, Message TEXT,
  Day INTEGER DEFAULT 0, CoachID INTEGER DEFAULT 0,
  ActionNeeded INTEGER DEFAULT 0, ActionTaken INTEGER DEFAULT 0, Read INTEGER DEFAULT 0,
  Player INTEGER DEFAULT 0, TeamID INTEGER DEFAULT 0, Type TEXT
);

-- sidemenu.vb:198-223,859; usermenu.vb:208-230,474
CREATE TABLE CoachNotes (
  Notes TEXT, CoachID INTEGER
);

-- CRecruiting.ApplyRecruiting.vb:339,849; CRecruiting.GetFeedback.vb:1323; CSummerCamp.vb:641,654
CREATE TABLE RecruitNotes (
  RecruitID INTEGER, Date INTEGER, Note TEXT
);

-- Full insert at CRecruiting.GetFeedback.vb:174; partial inserts of (RecruitID, PARInfoUnlocked) at
-- phone.vb:1569, recruitcard.vb:3079 and modRatePlayers.RateRecruit.vb:145 are followed by
-- "TimesScouted = TimesScouted + 1" and reads of the other columns, so all default to 0.
-- PARInfoUnlocked is compared with True (recruitcard.vb:1320).
CREATE TABLE RecruitSkills (
  RecruitID INTEGER,
  TimesScouted INTEGER DEFAULT 0, Scoring INTEGER DEFAULT 0, Passing INTEGER DEFAULT 0,
  Handling INTEGER DEFAULT 0, Rebounding INTEGER DEFAULT 0, Defense INTEGER DEFAULT 0,
  Blocking INTEGER DEFAULT 0, Stealing INTEGER DEFAULT 0, InShooting INTEGER DEFAULT 0,
  OutShooting INTEGER DEFAULT 0, FTShooting INTEGER DEFAULT 0, Athletic INTEGER DEFAULT 0,
  Academics INTEGER DEFAULT 0, TeamPrestige INTEGER DEFAULT 0, Discipline INTEGER DEFAULT 0,
  PlayingTime INTEGER DEFAULT 0, Location INTEGER DEFAULT 0, ConfPrestige INTEGER DEFAULT 0,
  Facilities INTEGER DEFAULT 0,
  Academics_PAR INTEGER DEFAULT 0, TeamPrestige_PAR INTEGER DEFAULT 0, Discipline_PAR INTEGER DEFAULT 0,
  PlayingTime_PAR INTEGER DEFAULT 0, Location_PAR INTEGER DEFAULT 0, ConfPrestige_PAR INTEGER DEFAULT 0,
  Facilities_PAR INTEGER DEFAULT 0,
  PARControl INTEGER DEFAULT 0, TimesContacted INTEGER DEFAULT 0,
  PARInfoUnlocked BOOLEAN DEFAULT 0
);

-- modRatePlayers.RatePlayers.vb:596,1083; modRatePlayers.RateIndivPlayer.vb:769
CREATE TABLE Scouted (
  PlayerID INTEGER, Strengths TEXT, Weaknesses TEXT
);

-- modRatePlayers.RatePlayers.vb:1585; Home is compared with True (scoutreport.vb:123); the id is read
-- as "ID" and "Id" (modRatePlayers.RatePlayers.vb:1589, staff.vb:1194).
CREATE TABLE ScoutReport (
  ID INTEGER PRIMARY KEY,
  Report TEXT, GameDate INTEGER, Home BOOLEAN, OppID INTEGER, Rank INTEGER, OppRank INTEGER,
  Record TEXT, OppRecord TEXT,
  PG INTEGER, SG INTEGER, SF INTEGER, PF INTEGER, C INTEGER,
  OppPG INTEGER, OppSG INTEGER, OppSF INTEGER, OppPF INTEGER, OppC INTEGER,
  AdvPG INTEGER, AdvSG INTEGER, AdvSF INTEGER, AdvPF INTEGER, AdvC INTEGER, AdvBench INTEGER
);

-- Only "UPDATE Calls SET Taken = @Taken WHERE Id = ..." (phone.vb:156); no code inserts rows.
CREATE TABLE Calls (
  Id INTEGER PRIMARY KEY, Taken BOOLEAN DEFAULT 0
);

COMMIT;
