-- default.db: the reference league every new career starts from (g_defaultDB, mainmenu.vb:57;
-- create.vb:96-331; create2.vb:365-690; create3.BuildLeague.vb:54-84). All names of schools, places and
-- conferences are invented.
--
-- Rules the code imposes (see the file:line notes at each table):
--  * Teams: exactly 363 rows, TeamID 1..363 in ORDER BY order (clsTeamList.Item takes a position).
--  * Conferences: ConfID 1..N (N <= 33), at most 16 teams each, NumTeams adding up to 363.
--    A team's ConfID is its conference's position in ConferenceList (CSchedule.vb:200).
--  * Teams of one-division conferences have DivID 0: almanac.vb:711 treats any DivisionID above 0
--    as a two-division conference, and realignment writes 0 (CEndSeason.MoveTeams.vb:128).
--  * CoachH/Coach1-3 are 0: create3.SetupCoaches.vb:64 keeps any non-zero coach id and the default league
--    has no Coaches table.
--  * Every text column read into the game has a value (no NULL), because the setters take String.

BEGIN;

------------------------------------------------------------------------------------------------
-- Conferences (create.vb:267, create2.vb:612, editdatabase.vb:102,316; updated by
-- editdatabase.vb:422). ConfType picks the schedule template (CSchedule.vb:117-173, all types
-- exist in schedule.db); TourneyType picks the conference tournament bracket
-- (modProcesses.ConferenceTournaments.vb); NumInTourney is the bracket size. ConfTourney is read into a Boolean.
-- "Academia" is one of the abbreviations realignment leaves alone (CEndSeason.MoveTeams.vb:50); it has
-- no tournament, so its regular-season leader takes the bid (CSchedule.PostSeason.vb:97).
------------------------------------------------------------------------------------------------
CREATE TABLE Conferences (
  ConfID INTEGER PRIMARY KEY, ConfName TEXT, ConfAbbrev TEXT,
  ConfType TEXT, TourneyType TEXT, ConfTourney BOOLEAN,
  NumInTourney INTEGER, NumTeams INTEGER, NumDivisions INTEGER,
  DivName1 TEXT DEFAULT '', DivName2 TEXT DEFAULT '', LogoPath TEXT
);
INSERT INTO Conferences (ConfID, ConfName, ConfAbbrev, ConfType, TourneyType, ConfTourney, NumInTourney, NumTeams, NumDivisions, DivName1, DivName2, LogoPath) VALUES
  ( 1, 'Crown Conference',         'Crown',    '16a', '12a', 1, 12, 16, 1, '', '', 'crown.png'),
  ( 2, 'Meridian Conference',      'Meridian', '16b', '12a', 1, 12, 16, 1, '', '', 'meridian.png'),
  ( 3, 'Granite Conference',       'Granite',  '15a', '15a', 1, 15, 15, 1, '', '', 'granite.png'),
  ( 4, 'Prairie League',           'Prairie',  '15b', '15a', 1, 15, 15, 1, '', '', 'prairie.png'),
  ( 5, 'Lakeshore Conference',     'Lakeshore','14a', '14a', 1, 14, 14, 1, '', '', 'lakeshore.png'),
  ( 6, 'Timberline Conference',    'Timber',   '14b', '14b', 1, 14, 14, 1, '', '', 'timber.png'),
  ( 7, 'Harbor League',            'Harbor',   '14c', '14a', 1, 14, 14, 1, '', '', 'harbor.png'),
  ( 8, 'Canyon Conference',        'Canyon',   '14d', '14b', 1, 14, 14, 2, 'Rim', 'Basin', 'canyon.png'),
  ( 9, 'Orchard Conference',       'Orchard',  '13a', '13a', 1, 13, 13, 1, '', '', 'orchard.png'),
  (10, 'Ridgeline Conference',     'Ridge',    '13b', '13b', 1, 13, 13, 1, '', '', 'ridge.png'),
  (11, 'Delta Conference',         'Delta',    '13c', '13a', 1, 13, 13, 1, '', '', 'delta.png'),
  (12, 'Pinewood Conference',      'Pinewood', '12a', '12a', 1, 12, 12, 1, '', '', 'pinewood.png'),
  (13, 'Bluestem Conference',      'Bluestem', '12b', '12a', 1, 12, 12, 1, '', '', 'bluestem.png'),
  (14, 'Saltmarsh Conference',     'Saltmarsh','12c', '12b', 1, 12, 12, 1, '', '', 'saltmarsh.png'),
  (15, 'Ironwood Conference',      'Ironwood', '12d', '12b', 1, 12, 12, 1, '', '', 'ironwood.png'),
  (16, 'Sagebrush Conference',     'Sagebrush','12e', '12b', 1, 12, 12, 2, 'East', 'West', 'sagebrush.png'),
  (17, 'Cedar Hollow Conference',  'Cedar',    '12f', '12b', 1, 12, 12, 2, 'North', 'South', 'cedar.png'),
  (18, 'Bayou Conference',         'Bayou',    '12g', '12a', 1, 12, 12, 1, '', '', 'bayou.png'),
  (19, 'Glacier Conference',       'Glacier',  '11a', '11a', 1, 11, 11, 1, '', '', 'glacier.png'),
  (20, 'Mesa Conference',          'Mesa',     '11b', '11b', 1, 11, 11, 1, '', '', 'mesa.png'),
  (21, 'Riverbend Conference',     'Riverbend','11c', '11a', 1, 11, 11, 1, '', '', 'riverbend.png'),
  (22, 'Highland League',          'Highland', '11d', '11b', 1, 11, 11, 1, '', '', 'highland.png'),
  (23, 'Copperline Conference',    'Copper',   '10a', '10a', 1, 10, 10, 1, '', '', 'copper.png'),
  (24, 'Maple League',             'Maple',    '10b', '10b', 1, 10, 10, 1, '', '', 'maple.png'),
  (25, 'Cypress Conference',       'Cypress',  '9a',  '9a',  1,  9,  9, 1, '', '', 'cypress.png'),
  (26, 'Academy League',           'Academia', '8a',  '8a',  0,  0,  8, 1, '', '', 'academia.png'),
  (27, 'Bison Plains Conference',  'Bison',    '10a', '10b', 1, 10, 10, 1, '', '', 'bison.png'),
  (28, 'Willow Conference',        'Willow',   '11a', '11a', 1, 11, 11, 1, '', '', 'willow.png'),
  (29, 'Sandhill Conference',      'Sandhill', '10b', '10a', 1, 10, 10, 1, '', '', 'sandhill.png'),
  (30, 'Northwind Conference',     'Northwind','10a', '10b', 1, 10, 10, 1, '', '', 'northwind.png');

------------------------------------------------------------------------------------------------
-- ConferencesRel: the tiers of a relegation league (create2.vb:579, same columns). Teams are
-- placed by prestige: tiers 1-22 take 16 teams each and tier 23 the remaining 11
-- (create2.vb:890-911); movement and tournament champions assume this (CEndSeason.MoveTeams.vb:576-664).
-- Relegation leagues use one division (create3.SetupTeams.vb:450-457).
------------------------------------------------------------------------------------------------
CREATE TABLE ConferencesRel (
  ConfID INTEGER PRIMARY KEY, ConfName TEXT, ConfAbbrev TEXT,
  ConfType TEXT, TourneyType TEXT, ConfTourney BOOLEAN,
  NumInTourney INTEGER, NumTeams INTEGER, NumDivisions INTEGER,
  DivName1 TEXT DEFAULT '', DivName2 TEXT DEFAULT '', LogoPath TEXT
);
INSERT INTO ConferencesRel (ConfID, ConfName, ConfAbbrev, ConfType, TourneyType, ConfTourney, NumInTourney, NumTeams, NumDivisions, DivName1, DivName2, LogoPath)
WITH RECURSIVE tier(n) AS (SELECT 1 UNION ALL SELECT n + 1 FROM tier WHERE n < 23)
SELECT n,
       CASE n WHEN 1 THEN 'Premier Tier' ELSE 'Tier ' || n END,
       'T' || n,
       CASE WHEN n = 23 THEN '11a' WHEN n % 2 = 1 THEN '16a' ELSE '16b' END,
       CASE WHEN n = 23 THEN '11a' ELSE '12a' END,
       1,
       CASE WHEN n = 23 THEN 11 ELSE 12 END,
       CASE WHEN n = 23 THEN 11 ELSE 16 END,
       1, '', '', 'tier' || n || '.png'
FROM tier;

------------------------------------------------------------------------------------------------
-- Teams (create.vb:112, create2.vb:381, editdatabase.vb:160,208; updated by editdatabase.vb:377).
-- Generated from the conference list: teams are numbered conference by conference.
-- HistoricalPrestige is on a 0-80 scale and CurrentPrestige on 0-20 (create3.BuildLeague.vb:384-385);
-- Academics and Facilities run 1-12 (GetMinTestScore, CRecruitReports.vb:56); colours are OLE
-- colours (ColorTranslator.FromOle). NonConfRival pairs are symmetric and cross conferences
-- (the rivalry game of CSchedule.NonConference.vb:152-230 is booked for both teams).
------------------------------------------------------------------------------------------------
CREATE TABLE Teams (
  TeamID INTEGER PRIMARY KEY,
  SchoolName TEXT, MascotName TEXT, Abbrev TEXT,
  City TEXT, State TEXT, Arena TEXT, Capacity INTEGER,
  CurrentPrestige INTEGER, HistoricalPrestige INTEGER,
  Academics INTEGER, Facilities INTEGER,
  ConfID INTEGER, DivID INTEGER, NonConfRival INTEGER DEFAULT 0,
  CoachH INTEGER DEFAULT 0, Coach1 INTEGER DEFAULT 0,
  Coach2 INTEGER DEFAULT 0, Coach3 INTEGER DEFAULT 0,
  TeamWins INTEGER, TeamLosses INTEGER, TeamChampionships INTEGER,
  TeamFinalFours INTEGER, TeamSweetSixteens INTEGER, TeamConfChamps INTEGER,
  TeamMainTournAppear INTEGER, TeamSecondTournAppear INTEGER,
  TeamSecondTournChamps INTEGER, TeamThirdTournAppear INTEGER,
  TeamThirdTournChamps INTEGER, TeamFourthTournAppear INTEGER,
  TeamFourthTournChamps INTEGER,
  LogoPath TEXT, CourtPath TEXT,
  HomeJersey TEXT, AwayJersey TEXT, AltJersey TEXT,
  PrimeColor INTEGER, SecondColor INTEGER,
  NumColorHome INTEGER, NumColorAway INTEGER, NumColorAlt INTEGER,
  OutlineColorHome INTEGER, OutlineColorAway INTEGER, OutlineColorAlt INTEGER
);

-- Build-time helpers (TEMP tables vanish when the build closes the database).
-- Tier 1 conferences are the strongest. Region follows GetRegionByGroup (ModGlobals.Regions.vb:649).
CREATE TEMP TABLE conf_plan (ConfID INTEGER PRIMARY KEY, Tier INTEGER, Region INTEGER, RivalConf INTEGER);
INSERT INTO conf_plan VALUES
  (1,1,1,2), (2,1,2,1), (3,1,3,4), (4,1,4,3), (5,1,3,6), (6,1,5,5),
  (7,2,1,8), (8,2,5,7), (9,2,2,10), (10,2,4,9), (11,2,2,0), (12,2,1,13), (13,2,4,12), (14,2,1,0),
  (15,3,3,16), (16,3,5,15), (17,3,2,0), (18,3,2,19), (19,3,3,18), (20,3,5,0), (21,3,3,22),
  (22,3,1,21), (23,3,5,0), (24,3,3,0), (25,3,2,0), (26,2,1,0), (27,3,4,0), (28,3,1,0),
  (29,3,2,0), (30,3,4,0);

CREATE TEMP TABLE tier_plan (Tier INTEGER PRIMARY KEY, HistBase INTEGER, HistRange INTEGER,
  CurBase INTEGER, CurRange INTEGER, FacBase INTEGER, CapBase INTEGER, CapRange INTEGER);
INSERT INTO tier_plan VALUES
  (1, 42, 37, 6, 15, 7, 11000, 9000),
  (2, 24, 28, 3, 12, 4,  6000, 6000),
  (3,  6, 25, 1,  9, 1,  2500, 4500);

-- The 50 state codes of GetStateNumber (ModGlobals.StatesAndRatings.vb:6), numbered 1..50, with their region.
CREATE TEMP TABLE states (StateNo INTEGER PRIMARY KEY, Code TEXT, Region INTEGER);
INSERT INTO states VALUES
  (1,'AL',2), (2,'AK',5), (3,'AZ',5), (4,'AR',2), (5,'CA',5), (6,'CO',4), (7,'CT',1), (8,'DE',1),
  (9,'FL',2), (10,'GA',2), (11,'HI',5), (12,'ID',5), (13,'IL',3), (14,'IN',3), (15,'IA',4),
  (16,'KS',4), (17,'KY',2), (18,'LA',2), (19,'ME',1), (20,'MD',1), (21,'MA',1), (22,'MI',3),
  (23,'MN',3), (24,'MS',2), (25,'MO',4), (26,'MT',5), (27,'NE',4), (28,'NV',5), (29,'NH',1),
  (30,'NJ',1), (31,'NM',5), (32,'NY',1), (33,'NC',1), (34,'ND',4), (35,'OH',3), (36,'OK',4),
  (37,'OR',5), (38,'PA',1), (39,'RI',1), (40,'SC',2), (41,'SD',4), (42,'TN',2), (43,'TX',4),
  (44,'UT',5), (45,'VT',1), (46,'VA',1), (47,'WA',5), (48,'WV',1), (49,'WI',3), (50,'WY',5);

-- Invented place names are a first part and an ending: 25 x 15 = 375 combinations.
CREATE TEMP TABLE place_first (i INTEGER PRIMARY KEY, w TEXT);
INSERT INTO place_first VALUES
  (0,'Alder'), (1,'Bram'), (2,'Cask'), (3,'Dorn'), (4,'Elver'), (5,'Fenn'), (6,'Garrow'),
  (7,'Holm'), (8,'Ivel'), (9,'Jask'), (10,'Kell'), (11,'Larch'), (12,'Morrow'), (13,'Nettle'),
  (14,'Orrin'), (15,'Pell'), (16,'Quill'), (17,'Rook'), (18,'Sall'), (19,'Tarn'), (20,'Umber'),
  (21,'Vell'), (22,'Wick'), (23,'Yarrow'), (24,'Zenn');
CREATE TEMP TABLE place_end (i INTEGER PRIMARY KEY, w TEXT);
INSERT INTO place_end VALUES
  (0,'ford'), (1,'mere'), (2,'ton'), (3,'wyn'), (4,'stead'), (5,'dale'), (6,'bury'), (7,'haven'),
  (8,'crest'), (9,'ley'), (10,'port'), (11,'ridge'), (12,'gate'), (13,'view'), (14,'knoll');

CREATE TEMP TABLE mascots (i INTEGER PRIMARY KEY, w TEXT);
INSERT INTO mascots VALUES
  (0,'Hawks'), (1,'Foxes'), (2,'Bears'), (3,'Otters'), (4,'Herons'), (5,'Badgers'), (6,'Bison'),
  (7,'Comets'), (8,'Pilots'), (9,'Rangers'), (10,'Falcons'), (11,'Owls'), (12,'Lynx'),
  (13,'Stags'), (14,'Ravens'), (15,'Coyotes'), (16,'Beavers'), (17,'Hornets'), (18,'Wolves'),
  (19,'Pioneers'), (20,'Mariners'), (21,'Lancers'), (22,'Miners'), (23,'Storm'), (24,'Cardinals'),
  (25,'Panthers'), (26,'Voyagers'), (27,'Knights'), (28,'Eagles'), (29,'Rams');

CREATE TEMP TABLE arena_kinds (i INTEGER PRIMARY KEY, w TEXT);
INSERT INTO arena_kinds VALUES (0,'Arena'), (1,'Fieldhouse'), (2,'Coliseum'), (3,'Events Center'), (4,'Gymnasium');

CREATE TEMP TABLE team_base AS
WITH RECURSIVE
  pos(p) AS (SELECT 1 UNION ALL SELECT p + 1 FROM pos WHERE p < 16),
  conf AS (
    SELECT c.ConfID, c.NumTeams, c.NumDivisions, cp.Tier, cp.Region, cp.RivalConf,
           SUM(c.NumTeams) OVER (ORDER BY c.ConfID) - c.NumTeams AS Offset
    FROM Conferences c JOIN conf_plan cp ON cp.ConfID = c.ConfID),
  region_states AS (
    SELECT Code, Region,
           ROW_NUMBER() OVER (PARTITION BY Region ORDER BY StateNo) - 1 AS Seq,
           COUNT(*) OVER (PARTITION BY Region) AS Cnt
    FROM states)
SELECT conf.Offset + pos.p AS TeamID, conf.ConfID, pos.p AS Pos, conf.NumTeams, conf.NumDivisions,
       conf.Tier, conf.Region, conf.RivalConf,
       (SELECT Code FROM region_states rs
         WHERE rs.Region = conf.Region AND rs.Seq = (pos.p - 1 + conf.ConfID) % rs.Cnt) AS State
FROM conf JOIN pos ON pos.p <= conf.NumTeams;

CREATE TEMP TABLE team_names AS
SELECT tb.TeamID,
       CASE WHEN substr(f.w, -1) = substr(e.w, 1, 1) THEN f.w || substr(e.w, 2) ELSE f.w || e.w END AS Place,
       upper(substr(f.w, 1, 2) || substr(e.w, 1, 2)) AS Abbrev
FROM team_base tb
JOIN place_first f ON f.i = (tb.TeamID - 1) % 25
JOIN place_end e ON e.i = ((tb.TeamID - 1) / 25 + 2 * ((tb.TeamID - 1) % 25)) % 15;

INSERT INTO Teams (TeamID, SchoolName, MascotName, Abbrev, City, State, Arena, Capacity,
  CurrentPrestige, HistoricalPrestige, Academics, Facilities, ConfID, DivID, NonConfRival,
  CoachH, Coach1, Coach2, Coach3,
  TeamWins, TeamLosses, TeamChampionships, TeamFinalFours, TeamSweetSixteens, TeamConfChamps,
  TeamMainTournAppear, TeamSecondTournAppear, TeamSecondTournChamps, TeamThirdTournAppear,
  TeamThirdTournChamps, TeamFourthTournAppear, TeamFourthTournChamps,
  LogoPath, CourtPath, HomeJersey, AwayJersey, AltJersey,
  PrimeColor, SecondColor, NumColorHome, NumColorAway, NumColorAlt,
  OutlineColorHome, OutlineColorAway, OutlineColorAlt)
SELECT t.TeamID,
       CASE WHEN t.TeamID % 5 = 0 THEN n.Place || ' State' ELSE n.Place END,
       m.w,
       n.Abbrev,
       n.Place,
       t.State,
       n.Place || ' ' || a.w,
       (tp.CapBase + (t.TeamID * 797) % tp.CapRange) / 10 * 10,
       t.Cur, t.Hist,
       CASE WHEN t.ConfID = 26 THEN 10 + t.TeamID % 3 ELSE 1 + (t.TeamID * 5 + t.ConfID) % 12 END,
       tp.FacBase + (t.TeamID * 3) % 6,
       t.ConfID,
       CASE WHEN t.NumDivisions = 2 THEN CASE WHEN t.Pos <= t.NumTeams / 2 THEN 1 ELSE 2 END ELSE 0 END,
       COALESCE((SELECT r.TeamID FROM team_base r
                  WHERE t.Pos <= 3 AND r.ConfID = t.RivalConf AND r.Pos = t.Pos), 0),
       0, 0, 0, 0,
       700 + t.Hist * 12 + (t.TeamID * 13) % 150,
       1500 - t.Hist * 9 + (t.TeamID * 17) % 150,
       max(0, (t.Hist - 68) / 5),
       max(0, (t.Hist - 55) / 6),
       max(0, (t.Hist - 30) / 5),
       t.Hist / 5 + t.TeamID % 4,
       t.Hist / 4 + t.TeamID % 3,
       (90 - t.Hist) / 10 + t.TeamID % 3,
       CASE WHEN t.TeamID % 7 = 0 THEN 1 ELSE 0 END,
       (90 - t.Hist) / 15 + t.TeamID % 2,
       CASE WHEN t.TeamID % 11 = 0 THEN 1 ELSE 0 END,
       (90 - t.Hist) / 20,
       CASE WHEN t.TeamID % 13 = 0 THEN 1 ELSE 0 END,
       lower(n.Abbrev) || '.png', lower(n.Abbrev) || '.jpg',
       lower(n.Abbrev) || '_home.png', lower(n.Abbrev) || '_away.png', lower(n.Abbrev) || '_alt.png',
       t.Prime, t.Second, t.Prime, 16777215, t.Second, t.Second, t.Prime, 16777215
FROM (SELECT tb.*, tp.HistBase + (tb.TeamID * 37 + tb.Pos * 11) % tp.HistRange AS Hist,
             tp.CurBase + (tb.TeamID * 53 + 7) % tp.CurRange AS Cur,
             (tb.TeamID * 2246822519) % 16777216 AS Prime,
             (tb.TeamID * 3266489917 + 7) % 16777216 AS Second
      FROM team_base tb JOIN tier_plan tp ON tp.Tier = tb.Tier) t
JOIN tier_plan tp ON tp.Tier = t.Tier
JOIN team_names n ON n.TeamID = t.TeamID
JOIN mascots m ON m.i = (t.TeamID * 7 + t.ConfID) % 30
JOIN arena_kinds a ON a.i = (t.TeamID * 3) % 5
ORDER BY t.TeamID;

------------------------------------------------------------------------------------------------
-- Injuries (create.vb:331, create2.vb:690, always from default.db). The simulation draws ids by
-- tier: 1-10 major, 11-20 minor, 21-30 sit-out, 31-40 insignificant, 41-50 normal, 51-54 tough
-- (CSimEngine.UpdateDB.vb:268-274,438-442; gamescreen.UpdateDB.vb:254-391). 55 and 56 are set directly:
-- 55 for academic ineligibility (CEndSeason.StartNewSeason.vb:193) and 56 for a transfer sitting out
-- (CRecruitReports.vb:924); the roster code then reads InjuryList.Item(55/56) like any injury
-- (CRosterSetup.vb:138-147). InjuryCode: 1-4 play hurt, 5-6 out, 7 always out
-- (CSimEngine.Initialize.vb:522-668). MaxTime is in days (length = MaxTime/2+1 plus a roll of the same).
-- Eff* are percentages applied to the ratings while hurt (CRosterSetup.vb:147-222).
------------------------------------------------------------------------------------------------
CREATE TABLE Injuries (
  InjuryID INTEGER PRIMARY KEY, InjuryName TEXT NOT NULL, InjuryCode INTEGER NOT NULL,
  MaxTime INTEGER NOT NULL,
  EffScoring INTEGER NOT NULL, EffHandling INTEGER NOT NULL, EffPassing INTEGER NOT NULL,
  EffRebounding INTEGER NOT NULL, EffDefense INTEGER NOT NULL, EffShooting INTEGER NOT NULL,
  EffBlocking INTEGER NOT NULL, EffStealing INTEGER NOT NULL, EffEndurance INTEGER NOT NULL
);
INSERT INTO Injuries (InjuryID, InjuryName, InjuryCode, MaxTime, EffScoring, EffHandling, EffPassing, EffRebounding, EffDefense, EffShooting, EffBlocking, EffStealing, EffEndurance) VALUES
  ( 1, 'Torn ACL',                6, 120, 70, 75, 90, 65, 65, 80, 65, 70, 60),
  ( 2, 'Broken Foot',             6,  90, 75, 75, 90, 70, 70, 85, 70, 75, 65),
  ( 3, 'Torn Achilles Tendon',    6, 120, 65, 70, 90, 60, 60, 80, 60, 65, 55),
  ( 4, 'Stress Fracture',         6,  60, 80, 80, 95, 75, 75, 90, 75, 80, 70),
  ( 5, 'Broken Wrist',            6,  60, 70, 60, 75, 85, 90, 60, 85, 80, 90),
  ( 6, 'Torn Meniscus',           6,  50, 80, 80, 95, 70, 70, 90, 70, 75, 65),
  ( 7, 'Dislocated Shoulder',     6,  45, 75, 75, 80, 70, 80, 70, 70, 85, 85),
  ( 8, 'Herniated Disc',          6,  70, 75, 80, 90, 70, 70, 80, 70, 80, 60),
  ( 9, 'Broken Hand',             6,  45, 70, 60, 75, 85, 90, 65, 85, 80, 95),
  (10, 'Fractured Kneecap',       6,  90, 70, 75, 90, 65, 65, 85, 65, 70, 60),
  (11, 'Sprained Ankle',          4,  10, 90, 90, 95, 85, 85, 95, 85, 90, 85),
  (12, 'Hamstring Strain',        4,  12, 90, 90, 95, 90, 85, 95, 90, 90, 80),
  (13, 'Groin Strain',            4,  12, 90, 90, 95, 85, 85, 95, 85, 90, 80),
  (14, 'Sprained Wrist',          4,   8, 90, 85, 90, 95, 95, 85, 95, 90, 95),
  (15, 'Bruised Knee',            4,   6, 95, 95, 95, 90, 90, 95, 90, 95, 90),
  (16, 'Hip Pointer',             4,   8, 90, 95, 95, 90, 90, 95, 90, 95, 85),
  (17, 'Back Spasms',             4,   7, 90, 90, 95, 85, 85, 90, 85, 90, 85),
  (18, 'Jammed Finger',           4,   6, 95, 90, 90, 95, 95, 90, 95, 95, 100),
  (19, 'Shin Splints',            4,  14, 95, 95, 95, 90, 90, 95, 90, 95, 85),
  (20, 'Strained Calf',           4,  10, 90, 90, 95, 85, 85, 95, 85, 90, 85),
  (21, 'Concussion',              5,  10, 85, 85, 85, 85, 85, 85, 85, 85, 80),
  (22, 'Eye Injury',              5,   6, 80, 85, 85, 90, 90, 75, 90, 90, 95),
  (23, 'Bruised Ribs',            5,   8, 90, 90, 95, 85, 85, 90, 85, 90, 80),
  (24, 'Sprained Knee',           5,  10, 85, 85, 95, 80, 80, 90, 80, 85, 80),
  (25, 'Twisted Ankle',           5,   6, 90, 90, 95, 85, 85, 95, 85, 90, 85),
  (26, 'Dislocated Finger',       5,   6, 90, 85, 85, 95, 95, 85, 95, 90, 100),
  (27, 'Neck Strain',             5,   5, 90, 90, 90, 90, 90, 90, 90, 90, 90),
  (28, 'Abdominal Strain',        5,   8, 90, 90, 95, 85, 85, 95, 85, 90, 80),
  (29, 'Bone Bruise',             5,   7, 90, 90, 95, 85, 85, 95, 85, 90, 85),
  (30, 'Flu',                     5,   4, 90, 95, 95, 90, 90, 95, 90, 95, 70),
  (31, 'Leg Cramps',              1,   1, 100, 100, 100, 95, 95, 100, 95, 100, 90),
  (32, 'Bruised Thigh',           1,   2, 100, 100, 100, 95, 95, 100, 95, 100, 95),
  (33, 'Cut Above Eye',           1,   2, 95, 100, 100, 100, 100, 95, 100, 100, 100),
  (34, 'Stubbed Toe',             1,   2, 100, 95, 100, 95, 95, 100, 95, 100, 95),
  (35, 'Sore Knee',               2,   3, 95, 95, 100, 90, 95, 100, 90, 95, 95),
  (36, 'Sore Back',               2,   3, 95, 95, 100, 90, 95, 95, 90, 95, 90),
  (37, 'Blister',                 1,   2, 100, 95, 100, 100, 95, 100, 100, 100, 95),
  (38, 'Tweaked Ankle',           2,   4, 95, 95, 100, 95, 90, 100, 95, 95, 95),
  (39, 'Jammed Thumb',            2,   3, 95, 90, 95, 100, 100, 90, 100, 95, 100),
  (40, 'Dehydration',             2,   2, 95, 100, 100, 95, 95, 100, 95, 100, 80),
  (41, 'Mild Ankle Sprain',       3,   8, 90, 90, 95, 90, 85, 95, 90, 90, 90),
  (42, 'Knee Tendinitis',         4,  14, 90, 90, 95, 85, 85, 95, 85, 90, 85),
  (43, 'Plantar Fasciitis',       4,  12, 90, 90, 95, 85, 85, 95, 85, 90, 85),
  (44, 'Strained Quadriceps',     3,  10, 90, 90, 95, 85, 90, 95, 85, 90, 85),
  (45, 'Sore Shoulder',           3,   6, 90, 90, 90, 90, 95, 85, 90, 95, 95),
  (46, 'Bruised Elbow',           3,   5, 95, 90, 90, 95, 95, 90, 95, 95, 100),
  (47, 'Turf Toe',                4,  12, 90, 90, 95, 85, 85, 95, 85, 90, 85),
  (48, 'Lower Back Strain',       4,  10, 90, 90, 95, 85, 85, 90, 85, 90, 85),
  (49, 'Wrist Tendinitis',        3,   8, 90, 85, 90, 95, 95, 85, 95, 90, 100),
  (50, 'Hip Flexor Strain',       4,  10, 90, 90, 95, 85, 85, 95, 85, 90, 85),
  (51, 'High Ankle Sprain',       6,  30, 80, 80, 90, 75, 75, 90, 75, 80, 75),
  (52, 'Broken Nose',             6,  20, 85, 90, 90, 85, 85, 85, 85, 90, 85),
  (53, 'Partially Torn Ligament', 6,  45, 75, 80, 90, 70, 70, 85, 70, 75, 70),
  (54, 'Fractured Finger',        6,  25, 80, 75, 80, 90, 90, 75, 90, 85, 100),
  (55, 'Academically Ineligible', 7, 238, 100, 100, 100, 100, 100, 100, 100, 100, 100),
  (56, 'Transfer Sitting Out',    7, 366, 100, 100, 100, 100, 100, 100, 100, 100, 100);

------------------------------------------------------------------------------------------------
-- US names (ModGlobals.NamesAndStarCodes.vb:49,59): read in table order into 4000-slot arrays; a name is drawn
-- weighted by Frequency, and the sum of the frequencies must fit an Integer.
------------------------------------------------------------------------------------------------
CREATE TABLE USFirstName (Id INTEGER PRIMARY KEY, FirstName TEXT NOT NULL, Frequency INTEGER NOT NULL);
INSERT INTO USFirstName (FirstName, Frequency) VALUES
  ('James',30), ('John',28), ('Robert',26), ('Michael',30), ('William',24), ('David',26),
  ('Richard',14), ('Joseph',18), ('Thomas',16), ('Charles',14), ('Christopher',20), ('Daniel',20),
  ('Matthew',20), ('Anthony',18), ('Mark',12), ('Donald',8), ('Steven',12), ('Paul',10),
  ('Andrew',18), ('Joshua',18), ('Kenneth',8), ('Kevin',14), ('Brian',12), ('George',8),
  ('Timothy',10), ('Ronald',6), ('Jason',14), ('Edward',8), ('Jeffrey',8), ('Ryan',16),
  ('Jacob',16), ('Gary',5), ('Nicholas',14), ('Eric',12), ('Jonathan',14), ('Stephen',8),
  ('Larry',5), ('Justin',14), ('Scott',8), ('Brandon',16), ('Benjamin',12), ('Samuel',12),
  ('Gregory',8), ('Alexander',12), ('Patrick',10), ('Frank',6), ('Raymond',6), ('Jack',8),
  ('Dennis',5), ('Jerry',5), ('Tyler',16), ('Aaron',12), ('Jose',10), ('Adam',10),
  ('Nathan',12), ('Henry',6), ('Zachary',10), ('Douglas',5), ('Peter',6), ('Kyle',12),
  ('Noah',10), ('Ethan',12), ('Jeremy',8), ('Walter',4), ('Christian',10), ('Keith',6),
  ('Roger',4), ('Terry',5), ('Austin',10), ('Sean',8), ('Gerald',4), ('Carl',4),
  ('Harold',3), ('Dylan',10), ('Arthur',3), ('Lawrence',4), ('Jordan',12), ('Jesse',6),
  ('Bryan',6), ('Billy',4), ('Bruce',4), ('Gabriel',6), ('Joe',4), ('Logan',8),
  ('Alan',4), ('Juan',6), ('Albert',3), ('Willie',5), ('Elijah',8), ('Wayne',4),
  ('Randy',4), ('Vincent',5), ('Mason',8), ('Roy',3), ('Ralph',3), ('Bobby',4),
  ('Russell',4), ('Bradley',5), ('Philip',4), ('Eugene',3), ('Marcus',10), ('Darius',6),
  ('Malik',6), ('Jamal',6), ('Andre',8), ('Terrence',5), ('Derrick',6), ('Isaiah',8),
  ('Cameron',8), ('Trevor',5), ('Devin',8), ('Jalen',8), ('Caleb',8), ('Xavier',5),
  ('Dominic',5), ('Tristan',4), ('Quentin',3), ('Reggie',3), ('Lamar',4), ('Desmond',3),
  ('Cedric',3), ('Trent',3), ('Garrett',4), ('Colin',4), ('Spencer',4), ('Miles',4);

CREATE TABLE USLastName (Id INTEGER PRIMARY KEY, LastName TEXT NOT NULL, Frequency INTEGER NOT NULL);
INSERT INTO USLastName (LastName, Frequency) VALUES
  ('Smith',30), ('Johnson',26), ('Williams',24), ('Brown',22), ('Jones',22), ('Miller',18),
  ('Davis',18), ('Garcia',14), ('Rodriguez',12), ('Wilson',14), ('Martinez',12), ('Anderson',12),
  ('Taylor',12), ('Thomas',12), ('Hernandez',10), ('Moore',10), ('Martin',10), ('Jackson',12),
  ('Thompson',10), ('White',10), ('Lopez',8), ('Lee',8), ('Gonzalez',8), ('Harris',10),
  ('Clark',8), ('Lewis',8), ('Robinson',8), ('Walker',8), ('Perez',6), ('Hall',8),
  ('Young',8), ('Allen',8), ('Sanchez',6), ('Wright',8), ('King',8), ('Scott',8),
  ('Green',8), ('Baker',6), ('Adams',6), ('Nelson',6), ('Hill',6), ('Ramirez',5),
  ('Campbell',6), ('Mitchell',6), ('Roberts',6), ('Carter',6), ('Phillips',5), ('Evans',5),
  ('Turner',5), ('Torres',4), ('Parker',5), ('Collins',5), ('Edwards',5), ('Stewart',5),
  ('Flores',4), ('Morris',5), ('Nguyen',4), ('Murphy',5), ('Rivera',4), ('Cook',5),
  ('Rogers',5), ('Morgan',5), ('Peterson',5), ('Cooper',5), ('Reed',5), ('Bailey',5),
  ('Bell',5), ('Gomez',3), ('Kelly',5), ('Howard',5), ('Ward',5), ('Cox',4),
  ('Diaz',3), ('Richardson',5), ('Wood',4), ('Watson',5), ('Brooks',5), ('Bennett',4),
  ('Gray',4), ('James',5), ('Reyes',3), ('Cruz',3), ('Hughes',4), ('Price',4),
  ('Myers',4), ('Long',4), ('Foster',4), ('Sanders',4), ('Ross',4), ('Morales',3),
  ('Powell',4), ('Sullivan',4), ('Russell',4), ('Ortiz',3), ('Jenkins',4), ('Gutierrez',3),
  ('Perry',4), ('Butler',4), ('Barnes',4), ('Fisher',4), ('Henderson',4), ('Coleman',4),
  ('Simmons',4), ('Patterson',4), ('Jordan',4), ('Reynolds',4), ('Hamilton',4), ('Graham',4),
  ('Kim',2), ('Wallace',4), ('Woods',4), ('Cole',3), ('West',3), ('Owens',3),
  ('Marshall',3), ('Harrison',3), ('Gibson',3), ('Ellis',3), ('Mcdonald',3), ('Hayes',3),
  ('Bryant',3), ('Grant',3), ('Stone',3), ('Warren',3), ('Dixon',3), ('Fowler',2),
  ('Porter',3), ('Hunter',3), ('Hicks',3), ('Crawford',3), ('Boyd',3), ('Mason',3),
  ('Kennedy',3), ('Holmes',3), ('Palmer',3), ('Black',3), ('Robertson',3), ('Dunn',2),
  ('Mills',2), ('Freeman',3), ('Wells',3), ('Webb',2), ('Tucker',3), ('Burns',2),
  ('Crane',2), ('Whitfield',2), ('Lockhart',2), ('Pruitt',2), ('Ashby',2), ('Colby',2),
  ('Danforth',2), ('Easley',2), ('Fairley',2), ('Gaines',2), ('Holloway',2), ('Ingram',2),
  ('Jennings',2), ('Kirby',2), ('Langley',2), ('Mabry',2), ('Norwood',2), ('Oakes',2);

------------------------------------------------------------------------------------------------
-- HighSchools (ModGlobals.NamesAndStarCodes.vb:69-88): SELECT * in table order; every one of the 50 state codes
-- must be present because recruits draw RandomRange(1, count of the state)
-- (modCreateRecruits.CreateRecruit.vb:151, modCreatePlayers.CreatePlayer.vb:450). At most 1000 per state and 14000 in
-- all. HomeTown is read as both "Hometown" and "HomeTown". Region is the GetRegionByGroup group.
-- 16 invented schools per state, each in an invented town.
------------------------------------------------------------------------------------------------
CREATE TABLE HighSchools (HighSchool TEXT NOT NULL, HomeTown TEXT NOT NULL, State TEXT NOT NULL, Region INTEGER NOT NULL);

CREATE TEMP TABLE town_first (i INTEGER PRIMARY KEY, w TEXT);
INSERT INTO town_first VALUES
  (0,'Brindle'), (1,'Corrow'), (2,'Dunnet'), (3,'Fallow'), (4,'Gable'), (5,'Hazel'), (6,'Kettle'),
  (7,'Lantern'), (8,'Marrow'), (9,'Nutmeg'), (10,'Pebble'), (11,'Quarry'), (12,'Rushing'),
  (13,'Saddle'), (14,'Thistle'), (15,'Tumble'), (16,'Wren'), (17,'Yew'), (18,'Copper'), (19,'Flint');
CREATE TEMP TABLE town_end (i INTEGER PRIMARY KEY, w TEXT);
INSERT INTO town_end VALUES
  (0,'brook'), (1,'field'), (2,'ton'), (3,'wood'), (4,'ridge'), (5,'ville'), (6,'mead'),
  (7,'hollow'), (8,'bend'), (9,'ford'), (10,'dale'), (11,'grove'), (12,'mill'), (13,'stone'),
  (14,'gate'), (15,'more');
CREATE TEMP TABLE school_kinds (i INTEGER PRIMARY KEY, w TEXT);
INSERT INTO school_kinds VALUES
  (0,'High School'), (1,'Central High'), (2,'Academy'), (3,'North High'), (4,'Prep'), (5,'Christian');

INSERT INTO HighSchools (HighSchool, HomeTown, State, Region)
WITH RECURSIVE k(k) AS (SELECT 0 UNION ALL SELECT k + 1 FROM k WHERE k < 15),
  towns AS (
    SELECT s.StateNo, s.Code, s.Region, k.k,
           f.w || e.w AS Town
    FROM states s CROSS JOIN k
    JOIN town_first f ON f.i = ((s.StateNo - 1) * 3 + k.k * 7) % 20
    JOIN town_end e ON e.i = ((s.StateNo - 1) * 5 + k.k) % 16)
SELECT Town || ' ' || sk.w, Town, Code, Region
FROM towns JOIN school_kinds sk ON sk.i = k % 6
ORDER BY StateNo, k;

------------------------------------------------------------------------------------------------
-- Countries (modCreateRecruits.CreateRecruit.vb:177): ids follow GetCountry (ModGlobals.StatesAndRatings.vb:351). An
-- international recruit draws 5..29 and remaps 6, 10, 13, 14, 27, 28, 29, so the ids in use are
-- 5, 7, 8, 9, 11, 12, 15-26, 31, 39, 44 and 45; each of them has rows in NonUSFirstName and
-- NonUSLastName under the same Country text (ModGlobals.NamesAndStarCodes.vb:141-214).
------------------------------------------------------------------------------------------------
CREATE TABLE Countries (Id INTEGER PRIMARY KEY, Country TEXT NOT NULL);
INSERT INTO Countries (Id, Country) VALUES
  (1,'USA'), (2,'Bosnia'), (3,'Belgium'), (4,'Bulgaria'), (5,'Croatia'), (6,'Estonia'),
  (7,'France'), (8,'Germany'), (9,'Greece'), (10,'Netherlands'), (11,'Israel'), (12,'Italy'),
  (13,'Latvia'), (14,'Lithuania'), (15,'Poland'), (16,'Russia'), (17,'Serbia'), (18,'Slovenia'),
  (19,'Spain'), (20,'Turkey'), (21,'China'), (22,'Brazil'), (23,'Argentina'), (24,'Australia'),
  (25,'Czech Republic'), (26,'Canada'), (27,'Senegal'), (28,'Philippines'), (29,'Sudan'),
  (30,'Puerto Rico'), (31,'England'), (32,'Congo'), (33,'Iran'), (34,'Denmark'), (35,'Cameroon'),
  (36,'Mexico'), (37,'New Zealand'), (38,'Switzerland'), (39,'Finland'), (40,'Haiti'),
  (41,'Dominican Republic'), (42,'Ukraine'), (43,'Tanzania'), (44,'Sweden'), (45,'Nigeria'),
  (46,'Japan'), (47,'Belarus'), (48,'Venezuela'), (49,'Jamaica');

-- Common given names and family names of each country, as one list per country.
CREATE TEMP TABLE nonus_names (Country TEXT, First TEXT, Last TEXT);
INSERT INTO nonus_names VALUES
  ('Croatia',        'Luka,Ivan,Marko,Josip,Ante,Mateo',               'Horvat,Kovacic,Babic,Maric,Juric,Novak'),
  ('France',         'Louis,Hugo,Lucas,Theo,Julien,Antoine',           'Martin,Bernard,Dubois,Moreau,Laurent,Girard'),
  ('Germany',        'Lukas,Jonas,Felix,Paul,Maximilian,Tim',          'Muller,Schmidt,Schneider,Fischer,Weber,Becker'),
  ('Greece',         'Giorgos,Nikos,Kostas,Dimitris,Yannis,Christos',  'Papadopoulos,Pappas,Nikolaidis,Georgiou,Karras,Vlachos'),
  ('Israel',         'Noam,Itai,Yonatan,Omer,Eitan,Amit',              'Cohen,Levi,Mizrahi,Peretz,Biton,Dahan'),
  ('Italy',          'Marco,Luca,Matteo,Andrea,Davide,Simone',         'Rossi,Russo,Ferrari,Esposito,Bianchi,Romano'),
  ('Poland',         'Jakub,Kacper,Mateusz,Piotr,Tomasz,Pawel',        'Nowak,Kowalski,Wisniewski,Wojcik,Kaminski,Zielinski'),
  ('Russia',         'Ivan,Dmitri,Sergei,Alexei,Nikita,Mikhail',       'Ivanov,Smirnov,Kuznetsov,Popov,Sokolov,Volkov'),
  ('Serbia',         'Nikola,Stefan,Milos,Aleksandar,Nemanja,Dusan',   'Jovanovic,Petrovic,Nikolic,Markovic,Djordjevic,Stojanovic'),
  ('Slovenia',       'Ziga,Jan,Rok,Matic,Luka,Anze',                   'Novak,Krajnc,Zupancic,Potocnik,Kovac,Mlakar'),
  ('Spain',          'Pablo,Alejandro,Javier,Sergio,Daniel,Alvaro',    'Garcia,Fernandez,Lopez,Martinez,Sanchez,Perez'),
  ('Turkey',         'Mehmet,Emre,Burak,Can,Mert,Kerem',               'Yilmaz,Kaya,Demir,Sahin,Celik,Yildiz'),
  ('China',          'Wei,Jun,Hao,Lei,Yi,Bo',                          'Wang,Li,Zhang,Liu,Chen,Yang'),
  ('Brazil',         'Lucas,Gabriel,Rafael,Thiago,Bruno,Felipe',       'Silva,Santos,Oliveira,Souza,Lima,Pereira'),
  ('Argentina',      'Santiago,Mateo,Nicolas,Facundo,Tomas,Agustin',   'Gonzalez,Rodriguez,Gomez,Diaz,Romero,Alvarez'),
  ('Australia',      'Jack,Liam,Cooper,Lachlan,Riley,Mitchell',        'Smith,Jones,Williams,Brown,Wilson,Taylor'),
  ('Czech Republic', 'Jakub,Jan,Tomas,Ondrej,Vojtech,Lukas',           'Novak,Svoboda,Novotny,Dvorak,Cerny,Prochazka'),
  ('Canada',         'Liam,Noah,Ethan,Owen,Logan,Nathan',              'Tremblay,Gagnon,Roy,Campbell,Macdonald,Bouchard'),
  ('England',        'Oliver,Harry,George,Charlie,Alfie,Jack',         'Smith,Jones,Taylor,Brown,Davies,Evans'),
  ('Finland',        'Mikko,Juho,Elias,Onni,Aleksi,Ville',             'Korhonen,Virtanen,Makinen,Nieminen,Hamalainen,Laine'),
  ('Sweden',         'Erik,Lars,Oskar,William,Elias,Hugo',             'Johansson,Andersson,Karlsson,Nilsson,Eriksson,Larsson'),
  ('Nigeria',        'Chinedu,Emeka,Tunde,Obinna,Segun,Ifeanyi',       'Okafor,Adeyemi,Okonkwo,Eze,Balogun,Nwosu');

-- Ids are global (the name is read back by Id alone). Frequency gives the first names of each
-- list a little more weight.
CREATE TABLE NonUSFirstName (Id INTEGER PRIMARY KEY, FirstName TEXT NOT NULL, Frequency INTEGER NOT NULL, Country TEXT NOT NULL);
CREATE TABLE NonUSLastName  (Id INTEGER PRIMARY KEY, LastName TEXT NOT NULL, Frequency INTEGER NOT NULL, Country TEXT NOT NULL);

INSERT INTO NonUSFirstName (FirstName, Frequency, Country)
WITH RECURSIVE split(Country, n, item, rest) AS (
    SELECT Country, 0, '', First || ',' FROM nonus_names
    UNION ALL
    SELECT Country, n + 1, substr(rest, 1, instr(rest, ',') - 1), substr(rest, instr(rest, ',') + 1)
    FROM split WHERE rest <> '')
SELECT item, 7 - n, Country FROM split WHERE n > 0
ORDER BY (SELECT rowid FROM nonus_names x WHERE x.Country = split.Country), n;

INSERT INTO NonUSLastName (LastName, Frequency, Country)
WITH RECURSIVE split(Country, n, item, rest) AS (
    SELECT Country, 0, '', Last || ',' FROM nonus_names
    UNION ALL
    SELECT Country, n + 1, substr(rest, 1, instr(rest, ',') - 1), substr(rest, instr(rest, ',') + 1)
    FROM split WHERE rest <> '')
SELECT item, 7 - n, Country FROM split WHERE n > 0
ORDER BY (SELECT rowid FROM nonus_names x WHERE x.Country = split.Country), n;

------------------------------------------------------------------------------------------------
-- PlayerQuotes (modRatePlayers.GetQuotes.vb:54-305): scouting notes. For each code 1..12 the code counts
-- the rows and draws QuoteID = lowest id + Int(Rnd * count), so the ids of a code must be
-- consecutive; rows are inserted code by code. A row fits when the rated value, the position and
-- the height lie within Min..Max, MinPos..MaxPos and MinHT..MaxHT (all inclusive). Strength and
-- Weakness are compared with True, so they are BOOLEAN.
-- Values: 1 scoring, 5 passing, 6 handling, 7 rebounding, 8 defence, 9 blocks, 10 steals and
-- 12 basketball IQ are ratings on a 1-100 scale; 2 inside shooting, 3 jump shooting and 4 free
-- throws are percentages; 11 drawing fouls runs about 1-20.
------------------------------------------------------------------------------------------------
CREATE TABLE PlayerQuotes (
  QuoteID INTEGER PRIMARY KEY, Code INTEGER NOT NULL, Quote TEXT NOT NULL,
  Strength BOOLEAN NOT NULL, Weakness BOOLEAN NOT NULL,
  Min INTEGER NOT NULL, Max INTEGER NOT NULL, MinPos INTEGER NOT NULL, MaxPos INTEGER NOT NULL,
  MinHT INTEGER NOT NULL, MaxHT INTEGER NOT NULL
);
INSERT INTO PlayerQuotes (Code, Quote, Strength, Weakness, Min, Max, MinPos, MaxPos, MinHT, MaxHT) VALUES
  (1,  'A natural scorer who can put up points in bunches', 1, 0, 82, 999, 1, 5, 0, 999),
  (1,  'Knows how to find his shot and finish plays', 1, 0, 75, 999, 1, 5, 0, 999),
  (1,  'Struggles to create his own offense', 0, 1, 0, 45, 1, 5, 0, 999),
  (1,  'Rarely looks for his own shot', 0, 1, 0, 38, 1, 5, 0, 999),
  (2,  'Finishes strong around the basket', 1, 0, 56, 999, 1, 5, 0, 999),
  (2,  'Soft touch from close range', 1, 0, 52, 999, 1, 5, 0, 999),
  (2,  'Misses too many easy looks inside', 0, 1, 0, 42, 1, 5, 0, 999),
  (2,  'Gets his shot blocked often in the paint', 0, 1, 0, 38, 1, 5, 0, 999),
  (3,  'Pure shooter with a quick release', 1, 0, 46, 999, 1, 5, 0, 999),
  (3,  'Reliable from the perimeter', 1, 0, 42, 999, 1, 5, 0, 999),
  (3,  'Jump shot is a work in progress', 0, 1, 0, 33, 1, 5, 0, 999),
  (3,  'Defenders can sag off him on the perimeter', 0, 1, 0, 29, 1, 5, 0, 999),
  (4,  'Automatic at the free throw line', 1, 0, 82, 999, 1, 5, 0, 999),
  (4,  'Steady from the line late in games', 1, 0, 76, 999, 1, 5, 0, 999),
  (4,  'Leaves points at the free throw line', 0, 1, 0, 62, 1, 5, 0, 999),
  (4,  'Free throws are a liability', 0, 1, 0, 55, 1, 5, 0, 999),
  (5,  'Sees the floor and finds the open man', 1, 0, 80, 999, 1, 5, 0, 999),
  (5,  'Unselfish passer who makes teammates better', 1, 0, 72, 999, 1, 5, 0, 999),
  (5,  'Tunnel vision once he has the ball', 0, 1, 0, 40, 1, 5, 0, 999),
  (5,  'Passing is sloppy and careless', 0, 1, 0, 34, 1, 5, 0, 999),
  (6,  'Handles the ball like it is on a string', 1, 0, 80, 999, 1, 5, 0, 999),
  (6,  'Comfortable bringing the ball up under pressure', 1, 0, 72, 999, 1, 5, 0, 999),
  (6,  'Loose handle against pressure', 0, 1, 0, 40, 1, 5, 0, 999),
  (6,  'Turns the ball over too often', 0, 1, 0, 34, 1, 5, 0, 999),
  (7,  'Relentless on the glass', 1, 0, 80, 999, 1, 5, 0, 999),
  (7,  'Has a nose for the basketball', 1, 0, 72, 999, 1, 5, 0, 999),
  (7,  'Does not box out', 0, 1, 0, 40, 1, 5, 0, 999),
  (7,  'Gets pushed around under the basket', 0, 1, 0, 34, 1, 5, 0, 999),
  (8,  'Lockdown defender on the ball', 1, 0, 80, 999, 1, 5, 0, 999),
  (8,  'Stays in front of his man', 1, 0, 72, 999, 1, 5, 0, 999),
  (8,  'Gets lost on defense', 0, 1, 0, 40, 1, 5, 0, 999),
  (8,  'Slow to rotate on help defense', 0, 1, 0, 34, 1, 5, 0, 999),
  (9,  'Changes shots at the rim', 1, 0, 80, 999, 1, 5, 0, 999),
  (9,  'Good timing as a shot blocker', 1, 0, 70, 999, 1, 5, 0, 999),
  (9,  'Offers little rim protection', 0, 1, 0, 30, 1, 5, 0, 999),
  (9,  'Rarely contests shots at the basket', 0, 1, 0, 22, 1, 5, 0, 999),
  (10, 'Quick hands in the passing lanes', 1, 0, 80, 999, 1, 5, 0, 999),
  (10, 'Jumps passing lanes and creates turnovers', 1, 0, 70, 999, 1, 5, 0, 999),
  (10, 'Rarely forces turnovers', 0, 1, 0, 30, 1, 5, 0, 999),
  (10, 'Slow reactions in the passing lanes', 0, 1, 0, 22, 1, 5, 0, 999),
  (11, 'Lives at the free throw line', 1, 0, 14, 999, 1, 5, 0, 999),
  (11, 'Attacks the basket and draws contact', 1, 0, 11, 999, 1, 5, 0, 999),
  (11, 'Avoids contact on drives', 0, 1, 0, 4, 1, 5, 0, 999),
  (11, 'Seldom gets to the line', 0, 1, 0, 3, 1, 5, 0, 999),
  (12, 'High basketball IQ and a coach on the floor', 1, 0, 80, 999, 1, 5, 0, 999),
  (12, 'Makes smart decisions with the ball', 1, 0, 72, 999, 1, 5, 0, 999),
  (12, 'Makes poor decisions under pressure', 0, 1, 0, 45, 1, 5, 0, 999),
  (12, 'Still learning the game', 0, 1, 0, 38, 1, 5, 0, 999);

------------------------------------------------------------------------------------------------
-- History tables copied into every new career.cbb by "INSERT INTO other.X SELECT * FROM X"
-- (create3.BuildLeague.vb:60-81). They must have exactly the columns, in the same order, of career.sql;
-- the block below is the same text as there. They start empty, except TeamsLast, which holds a
-- made-up previous season so that the first preseason previews have numbers to rank
-- (modNewsGen.vb:627-698; the table is cleared and refilled at each season end,
-- CEndSeason.UpdateTeams.vb:345,567).
------------------------------------------------------------------------------------------------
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

INSERT INTO TeamsLast (TeamID, Wins, Losses, PtsScored, PtsAllowed)
SELECT TeamID,
       8 + (HistoricalPrestige + CurrentPrestige) / 6 + TeamID % 4,
       22 - (HistoricalPrestige + CurrentPrestige) / 6 - TeamID % 4,
       62 + (HistoricalPrestige + CurrentPrestige) / 7.0 + (TeamID % 7) * 0.7,
       79 - (HistoricalPrestige + CurrentPrestige) / 9.0 + (TeamID % 5) * 0.6
FROM Teams ORDER BY TeamID;

COMMIT;
