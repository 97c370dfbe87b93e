-- schedule.db: conference round-robin templates, read by CSchedule (CSchedule.vb and its Conferences* pieces).
--
-- One table per conference type. Each row is one game:
--   WeekNumber  conference week, 1..10. The game day is (WeekNumber - 1) * 7 + the base day of
--               GameNumber (44/47, 45/48 or 46/49 for two-game weeks; 44/46/48 or 44/47/49 for
--               three-game weeks). Week 10 ends on day 112, the last day of the regular season:
--               conference tournaments are set up on day 113 (GameDate 309) and tie-breaks
--               only look at days 43..112.
--   GameNumber  1 or 2 (two games a week), 1..3 for 11b, 11d, 13b, 13c, 14c, 15a, 15b, 18a.
--   Home, Away  1-based slots in the conference's team list (1..N).
-- Each round (one GameNumber of one week) has every team at most once.
--
-- The first usable week depends on the non-conference scheduler (CSchedule.NonConference.vb): types whose
-- teams keep non-conference week 7 open must not use conference week 1 (same days), and types
-- that also keep week 8 open must not use week 2. Every template here ends on week 10, and
-- starts late enough to respect that rule.
--
-- Rounds are built with the circle method: slot m-1 stays fixed and the others rotate; an odd
-- N gets a dummy slot (a bye). The second cycle swaps home and away. A template with fewer
-- rounds than a double round robin plays a full single round robin, then the first rounds of
-- the return cycle.
-- The divisional types (12b, read also by 12e; 12f; 14d) keep slots 1..N/2 and N/2+1..N as the
-- two divisions: division games home and away, every cross-division pair once.

BEGIN;

CREATE TABLE Sched8a  (WeekNumber INTEGER NOT NULL, GameNumber INTEGER NOT NULL, Home INTEGER NOT NULL, Away INTEGER NOT NULL);
CREATE TABLE Sched9a  (WeekNumber INTEGER NOT NULL, GameNumber INTEGER NOT NULL, Home INTEGER NOT NULL, Away INTEGER NOT NULL);
CREATE TABLE Sched10a (WeekNumber INTEGER NOT NULL, GameNumber INTEGER NOT NULL, Home INTEGER NOT NULL, Away INTEGER NOT NULL);
CREATE TABLE Sched10b (WeekNumber INTEGER NOT NULL, GameNumber INTEGER NOT NULL, Home INTEGER NOT NULL, Away INTEGER NOT NULL);
CREATE TABLE Sched11a (WeekNumber INTEGER NOT NULL, GameNumber INTEGER NOT NULL, Home INTEGER NOT NULL, Away INTEGER NOT NULL);
CREATE TABLE Sched11b (WeekNumber INTEGER NOT NULL, GameNumber INTEGER NOT NULL, Home INTEGER NOT NULL, Away INTEGER NOT NULL);
CREATE TABLE Sched11c (WeekNumber INTEGER NOT NULL, GameNumber INTEGER NOT NULL, Home INTEGER NOT NULL, Away INTEGER NOT NULL);
CREATE TABLE Sched11d (WeekNumber INTEGER NOT NULL, GameNumber INTEGER NOT NULL, Home INTEGER NOT NULL, Away INTEGER NOT NULL);
CREATE TABLE Sched12a (WeekNumber INTEGER NOT NULL, GameNumber INTEGER NOT NULL, Home INTEGER NOT NULL, Away INTEGER NOT NULL);
CREATE TABLE Sched12b (WeekNumber INTEGER NOT NULL, GameNumber INTEGER NOT NULL, Home INTEGER NOT NULL, Away INTEGER NOT NULL);
CREATE TABLE Sched12c (WeekNumber INTEGER NOT NULL, GameNumber INTEGER NOT NULL, Home INTEGER NOT NULL, Away INTEGER NOT NULL);
CREATE TABLE Sched12d (WeekNumber INTEGER NOT NULL, GameNumber INTEGER NOT NULL, Home INTEGER NOT NULL, Away INTEGER NOT NULL);
CREATE TABLE Sched12f (WeekNumber INTEGER NOT NULL, GameNumber INTEGER NOT NULL, Home INTEGER NOT NULL, Away INTEGER NOT NULL);
CREATE TABLE Sched12g (WeekNumber INTEGER NOT NULL, GameNumber INTEGER NOT NULL, Home INTEGER NOT NULL, Away INTEGER NOT NULL);
CREATE TABLE Sched13a (WeekNumber INTEGER NOT NULL, GameNumber INTEGER NOT NULL, Home INTEGER NOT NULL, Away INTEGER NOT NULL);
CREATE TABLE Sched13b (WeekNumber INTEGER NOT NULL, GameNumber INTEGER NOT NULL, Home INTEGER NOT NULL, Away INTEGER NOT NULL);
CREATE TABLE Sched13c (WeekNumber INTEGER NOT NULL, GameNumber INTEGER NOT NULL, Home INTEGER NOT NULL, Away INTEGER NOT NULL);
CREATE TABLE Sched14a (WeekNumber INTEGER NOT NULL, GameNumber INTEGER NOT NULL, Home INTEGER NOT NULL, Away INTEGER NOT NULL);
CREATE TABLE Sched14b (WeekNumber INTEGER NOT NULL, GameNumber INTEGER NOT NULL, Home INTEGER NOT NULL, Away INTEGER NOT NULL);
CREATE TABLE Sched14c (WeekNumber INTEGER NOT NULL, GameNumber INTEGER NOT NULL, Home INTEGER NOT NULL, Away INTEGER NOT NULL);
CREATE TABLE Sched14d (WeekNumber INTEGER NOT NULL, GameNumber INTEGER NOT NULL, Home INTEGER NOT NULL, Away INTEGER NOT NULL);
CREATE TABLE Sched15a (WeekNumber INTEGER NOT NULL, GameNumber INTEGER NOT NULL, Home INTEGER NOT NULL, Away INTEGER NOT NULL);
CREATE TABLE Sched15b (WeekNumber INTEGER NOT NULL, GameNumber INTEGER NOT NULL, Home INTEGER NOT NULL, Away INTEGER NOT NULL);
CREATE TABLE Sched16a (WeekNumber INTEGER NOT NULL, GameNumber INTEGER NOT NULL, Home INTEGER NOT NULL, Away INTEGER NOT NULL);
CREATE TABLE Sched16b (WeekNumber INTEGER NOT NULL, GameNumber INTEGER NOT NULL, Home INTEGER NOT NULL, Away INTEGER NOT NULL);
CREATE TABLE Sched18a (WeekNumber INTEGER NOT NULL, GameNumber INTEGER NOT NULL, Home INTEGER NOT NULL, Away INTEGER NOT NULL);

-- Plan per type: teams, rounds played, games per week (the Setup routine decides the days).
-- Rounds never exceed the weeks the type may use times games per week.
CREATE TEMP TABLE plan (tbl TEXT PRIMARY KEY, n INTEGER, rounds INTEGER, perweek INTEGER);
INSERT INTO plan VALUES
  ('8a',  8, 14, 2),   -- double round robin
  ('9a',  9, 18, 2),   -- double round robin
  ('10a', 10, 18, 2),  -- double round robin
  ('10b', 10, 16, 2),
  ('11a', 11, 18, 2),
  ('11b', 11, 20, 3),
  ('11c', 11, 16, 2),
  ('11d', 11, 22, 3),  -- double round robin
  ('12a', 12, 16, 2),
  ('12c', 12, 18, 2),
  ('12d', 12, 14, 2),
  ('12g', 12, 20, 2),
  ('13a', 13, 18, 2),
  ('13b', 13, 20, 3),
  ('13c', 13, 22, 3),
  ('14a', 14, 16, 2),
  ('14b', 14, 18, 2),
  ('14c', 14, 20, 3),
  ('15a', 15, 20, 3),
  ('15b', 15, 22, 3),
  ('16a', 16, 16, 2),
  ('16b', 16, 16, 2),
  ('18a', 18, 20, 3);

-- Divisional plans: d teams per division. Rounds: first cycle inside the divisions, then the
-- cross-division rounds, then the return cycle inside the divisions. With an odd d the two teams
-- that have the bye in a first-cycle round meet across the divisions.
CREATE TEMP TABLE dplan (tbl TEXT PRIMARY KEY, d INTEGER, perweek INTEGER);
INSERT INTO dplan VALUES ('12b', 6, 2), ('12f', 6, 2), ('14d', 7, 2);

CREATE TEMP TABLE games (tbl TEXT, rnd INTEGER, rounds INTEGER, perweek INTEGER, home INTEGER, away INTEGER);

-- Plain types: rounds 0..rounds-1, pairs k = 0..m/2-1 of the circle method (0-based slots).
INSERT INTO games
WITH RECURSIVE
  r(tbl, n, m, rounds, perweek, rnd) AS (
    SELECT tbl, n, n + n % 2, rounds, perweek, 0 FROM plan
    UNION ALL
    SELECT tbl, n, m, rounds, perweek, rnd + 1 FROM r WHERE rnd + 1 < rounds),
  k(k) AS (SELECT 0 UNION ALL SELECT k + 1 FROM k WHERE k < 9),
  pairs AS (
    SELECT tbl, n, rounds, perweek, rnd,
           (rnd / (m - 1)) % 2 AS leg,
           CASE WHEN k = 0 THEN m - 1 ELSE (rnd % (m - 1) + k) % (m - 1) END AS a,
           CASE WHEN k = 0 THEN rnd % (m - 1) ELSE (rnd % (m - 1) - k + m - 1) % (m - 1) END AS b,
           CASE WHEN k = 0 THEN (rnd % (m - 1)) % 2 ELSE k % 2 END AS a_home
    FROM r JOIN k ON k.k < r.m / 2)
SELECT tbl, rnd, rounds, perweek,
       CASE WHEN a_home <> leg THEN a ELSE b END + 1,
       CASE WHEN a_home <> leg THEN b ELSE a END + 1
FROM pairs
WHERE a < n AND b < n;

-- Divisional types.
INSERT INTO games
WITH RECURSIVE
  base AS (
    SELECT tbl, d, d + d % 2 AS m, d - d % 2 AS ncross, perweek,
           2 * (d + d % 2 - 1) + (d - d % 2) AS rounds
    FROM dplan),
  r(tbl, d, m, ncross, perweek, rounds, rnd) AS (
    SELECT tbl, d, m, ncross, perweek, rounds, 0 FROM base
    UNION ALL
    SELECT tbl, d, m, ncross, perweek, rounds, rnd + 1 FROM r WHERE rnd + 1 < rounds),
  k(k) AS (SELECT 0 UNION ALL SELECT k + 1 FROM k WHERE k < 7),
  divs(off) AS (VALUES (0), (1)),
  -- games inside a division: first cycle in rounds 0..m-2, return cycle after the cross rounds
  intra AS (
    SELECT tbl, d, m, perweek, rounds, rnd, off,
           CASE WHEN rnd < m - 1 THEN 0 ELSE 1 END AS leg,
           CASE WHEN rnd < m - 1 THEN rnd ELSE rnd - (m - 1) - ncross END AS rr
    FROM r JOIN divs
    WHERE rnd < m - 1 OR rnd >= m - 1 + ncross),
  intra_pairs AS (
    SELECT tbl, d, perweek, rounds, rnd, off, leg,
           CASE WHEN k = 0 THEN m - 1 ELSE (rr + k) % (m - 1) END AS a,
           CASE WHEN k = 0 THEN rr ELSE (rr - k + m - 1) % (m - 1) END AS b,
           CASE WHEN k = 0 THEN rr % 2 ELSE k % 2 END AS a_home
    FROM intra JOIN k ON k.k < intra.m / 2),
  -- cross-division rounds: division-1 slot i meets division-2 slot (i + s) mod d
  crossr AS (
    SELECT tbl, d, perweek, rounds, rnd, rnd - (m - 1) + d % 2 AS s
    FROM r WHERE rnd >= m - 1 AND rnd < m - 1 + ncross),
  i(i) AS (SELECT 0 UNION ALL SELECT i + 1 FROM i WHERE i < 7)
SELECT tbl, rnd, rounds, perweek,
       CASE WHEN a_home <> leg THEN a ELSE b END + off * d + 1,
       CASE WHEN a_home <> leg THEN b ELSE a END + off * d + 1
FROM intra_pairs WHERE a < d AND b < d
UNION ALL
-- odd d: the two first-cycle bye teams meet across the divisions
SELECT tbl, rnd, rounds, perweek,
       CASE WHEN rnd % 2 = 0 THEN rnd + 1 ELSE d + rnd + 1 END,
       CASE WHEN rnd % 2 = 0 THEN d + rnd + 1 ELSE rnd + 1 END
FROM r WHERE d % 2 = 1 AND rnd < m - 1
UNION ALL
SELECT tbl, rnd, rounds, perweek,
       CASE WHEN s % 2 = 0 THEN i + 1 ELSE d + (i + s) % d + 1 END,
       CASE WHEN s % 2 = 0 THEN d + (i + s) % d + 1 ELSE i + 1 END
FROM crossr JOIN i ON i.i < crossr.d;

-- Week and game number: the last round falls in week 10.
CREATE TEMP VIEW sched_rows AS
SELECT tbl,
       10 - (rounds + perweek - 1) / perweek + 1 + rnd / perweek AS WeekNumber,
       rnd % perweek + 1 AS GameNumber,
       home AS Home, away AS Away, rnd
FROM games;

INSERT INTO Sched8a  SELECT WeekNumber, GameNumber, Home, Away FROM sched_rows WHERE tbl = '8a'  ORDER BY rnd, Home;
INSERT INTO Sched9a  SELECT WeekNumber, GameNumber, Home, Away FROM sched_rows WHERE tbl = '9a'  ORDER BY rnd, Home;
INSERT INTO Sched10a SELECT WeekNumber, GameNumber, Home, Away FROM sched_rows WHERE tbl = '10a' ORDER BY rnd, Home;
INSERT INTO Sched10b SELECT WeekNumber, GameNumber, Home, Away FROM sched_rows WHERE tbl = '10b' ORDER BY rnd, Home;
INSERT INTO Sched11a SELECT WeekNumber, GameNumber, Home, Away FROM sched_rows WHERE tbl = '11a' ORDER BY rnd, Home;
INSERT INTO Sched11b SELECT WeekNumber, GameNumber, Home, Away FROM sched_rows WHERE tbl = '11b' ORDER BY rnd, Home;
INSERT INTO Sched11c SELECT WeekNumber, GameNumber, Home, Away FROM sched_rows WHERE tbl = '11c' ORDER BY rnd, Home;
INSERT INTO Sched11d SELECT WeekNumber, GameNumber, Home, Away FROM sched_rows WHERE tbl = '11d' ORDER BY rnd, Home;
INSERT INTO Sched12a SELECT WeekNumber, GameNumber, Home, Away FROM sched_rows WHERE tbl = '12a' ORDER BY rnd, Home;
INSERT INTO Sched12b SELECT WeekNumber, GameNumber, Home, Away FROM sched_rows WHERE tbl = '12b' ORDER BY rnd, Home;
INSERT INTO Sched12c SELECT WeekNumber, GameNumber, Home, Away FROM sched_rows WHERE tbl = '12c' ORDER BY rnd, Home;
INSERT INTO Sched12d SELECT WeekNumber, GameNumber, Home, Away FROM sched_rows WHERE tbl = '12d' ORDER BY rnd, Home;
INSERT INTO Sched12f SELECT WeekNumber, GameNumber, Home, Away FROM sched_rows WHERE tbl = '12f' ORDER BY rnd, Home;
INSERT INTO Sched12g SELECT WeekNumber, GameNumber, Home, Away FROM sched_rows WHERE tbl = '12g' ORDER BY rnd, Home;
INSERT INTO Sched13a SELECT WeekNumber, GameNumber, Home, Away FROM sched_rows WHERE tbl = '13a' ORDER BY rnd, Home;
INSERT INTO Sched13b SELECT WeekNumber, GameNumber, Home, Away FROM sched_rows WHERE tbl = '13b' ORDER BY rnd, Home;
INSERT INTO Sched13c SELECT WeekNumber, GameNumber, Home, Away FROM sched_rows WHERE tbl = '13c' ORDER BY rnd, Home;
INSERT INTO Sched14a SELECT WeekNumber, GameNumber, Home, Away FROM sched_rows WHERE tbl = '14a' ORDER BY rnd, Home;
INSERT INTO Sched14b SELECT WeekNumber, GameNumber, Home, Away FROM sched_rows WHERE tbl = '14b' ORDER BY rnd, Home;
INSERT INTO Sched14c SELECT WeekNumber, GameNumber, Home, Away FROM sched_rows WHERE tbl = '14c' ORDER BY rnd, Home;
INSERT INTO Sched14d SELECT WeekNumber, GameNumber, Home, Away FROM sched_rows WHERE tbl = '14d' ORDER BY rnd, Home;
INSERT INTO Sched15a SELECT WeekNumber, GameNumber, Home, Away FROM sched_rows WHERE tbl = '15a' ORDER BY rnd, Home;
INSERT INTO Sched15b SELECT WeekNumber, GameNumber, Home, Away FROM sched_rows WHERE tbl = '15b' ORDER BY rnd, Home;
INSERT INTO Sched16a SELECT WeekNumber, GameNumber, Home, Away FROM sched_rows WHERE tbl = '16a' ORDER BY rnd, Home;
INSERT INTO Sched16b SELECT WeekNumber, GameNumber, Home, Away FROM sched_rows WHERE tbl = '16b' ORDER BY rnd, Home;
INSERT INTO Sched18a SELECT WeekNumber, GameNumber, Home, Away FROM sched_rows WHERE tbl = '18a' ORDER BY rnd, Home;

COMMIT;
