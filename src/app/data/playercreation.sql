-- playercreation.db: 700 shot-profile templates (g_playercreationDB, mainmenu.vb:58).
--
-- When draft prospects are exported, each player is matched to the closest template
-- (modProcesses.DumpRookies.vb:256-378, modProcesses.DumpDDSPBRookies.vb:365-492): shot locations are compared with the
-- player's post, perimeter and jumper preferences, then the seven _POT ratings and the position
-- decide. If nothing matches, a random PlayerID from 1..700 is read back with "(0)", so every id
-- 1..700 must exist. From the chosen row the export copies DunkRate, RARate, the five tendencies
-- (DriveKick, DriveShot, PostUp, PullUp, CS; Pass is 100 minus their sum after a +/-2 jitter,
-- so they stay well under 100 here), the four location shares (adding up to 100) and the
-- rim (FG_RA) and in-the-paint (FG_ITP) percentages.
--
-- Rows are generated: Position cycles 1..5 (PG, SG, SF, PF, C), and r1, r2, r3 are fixed
-- pseudo-random numbers (0..96, 0..88, 0..82) derived from the id, giving a spread within each position.
-- Some guards never shoot in the paint and some centers never shoot from outside, so the
-- extreme preferences also find a template.

BEGIN;

CREATE TABLE Players (
  PlayerID INTEGER PRIMARY KEY, Position INTEGER NOT NULL,
  LocPaint INTEGER NOT NULL, LocMidrange INTEGER NOT NULL, LocCorner INTEGER NOT NULL, LocATB INTEGER NOT NULL,
  DunkRate INTEGER NOT NULL, RARate INTEGER NOT NULL,
  DriveKick INTEGER NOT NULL, DriveShot INTEGER NOT NULL, PostUp INTEGER NOT NULL,
  PullUp INTEGER NOT NULL, CS INTEGER NOT NULL,
  FG_RA INTEGER NOT NULL, FG_RA_POT INTEGER NOT NULL, FG_ITP INTEGER NOT NULL, FG_ITP_POT INTEGER NOT NULL,
  Scoring_POT INTEGER NOT NULL, Passing_POT INTEGER NOT NULL, OReb_POT INTEGER NOT NULL,
  DReb_POT INTEGER NOT NULL, Block_POT INTEGER NOT NULL, Steal_POT INTEGER NOT NULL,
  Defender_POT INTEGER NOT NULL
);

INSERT INTO Players
WITH RECURSIVE
  ids(id) AS (SELECT 1 UNION ALL SELECT id + 1 FROM ids WHERE id < 700),
  base AS (
    SELECT id, (id - 1) % 5 + 1 AS pos,
           (id * 37 + 11) % 97 AS r1, (id * 53 + 29) % 89 AS r2, (id * 71 + 3) % 83 AS r3
    FROM ids),
  loc AS (
    SELECT id, pos, r1, r2, r3,
           CASE pos
             WHEN 1 THEN CASE WHEN r1 < 8 THEN r1 % 5 ELSE 12 + r1 % 22 END
             WHEN 2 THEN CASE WHEN r1 < 10 THEN r1 % 6 ELSE 10 + r1 % 20 END
             WHEN 3 THEN 22 + r1 % 24
             WHEN 4 THEN 38 + r1 % 24
             ELSE CASE WHEN r1 < 15 THEN 75 + r1 % 20 ELSE 58 + r1 % 30 END
           END AS paint,
           CASE pos
             WHEN 1 THEN 14 + r2 % 20
             WHEN 2 THEN 18 + r2 % 22
             WHEN 3 THEN 16 + r2 % 18
             WHEN 4 THEN 12 + r2 % 20
             ELSE 4 + r2 % 10
           END AS mid,
           CASE pos
             WHEN 1 THEN 6 + r3 % 14
             WHEN 2 THEN 10 + r3 % 15
             WHEN 3 THEN 6 + r3 % 12
             WHEN 4 THEN r3 % 6
             ELSE CASE WHEN r1 < 15 THEN 0 ELSE r3 % 3 END
           END AS corner
    FROM base)
SELECT id, pos,
       paint,
       CASE WHEN pos = 5 THEN 100 - paint - corner - CASE WHEN r1 < 15 THEN 0 ELSE r2 % 3 END
            ELSE mid END,
       corner,
       CASE WHEN pos = 5 THEN CASE WHEN r1 < 15 THEN 0 ELSE r2 % 3 END
            ELSE 100 - paint - mid - corner END,
       -- DunkRate and RARate
       CASE pos WHEN 1 THEN 3 + r2 % 10 WHEN 2 THEN 6 + r2 % 12 WHEN 3 THEN 12 + r2 % 18
                WHEN 4 THEN 20 + r2 % 25 ELSE 35 + r2 % 35 END,
       CASE pos WHEN 1 THEN 18 + r3 % 15 WHEN 2 THEN 16 + r3 % 15 WHEN 3 THEN 24 + r3 % 18
                WHEN 4 THEN 32 + r3 % 20 ELSE 42 + r3 % 25 END,
       -- DriveKick, DriveShot, PostUp, PullUp, CS (sum at most 85)
       CASE pos WHEN 1 THEN 15 + r1 % 10 WHEN 2 THEN 8 + r1 % 8 WHEN 3 THEN 8 + r1 % 8
                WHEN 4 THEN 4 + r1 % 6 ELSE 2 + r1 % 5 END,
       CASE pos WHEN 1 THEN 10 + r2 % 8 WHEN 2 THEN 12 + r2 % 8 WHEN 3 THEN 12 + r2 % 8
                WHEN 4 THEN 6 + r2 % 6 ELSE 3 + r2 % 6 END,
       CASE pos WHEN 1 THEN r3 % 5 WHEN 2 THEN r3 % 6 WHEN 3 THEN 6 + r3 % 10
                WHEN 4 THEN 18 + r3 % 15 ELSE 30 + r3 % 20 END,
       CASE pos WHEN 1 THEN 10 + (r1 + r3) % 8 WHEN 2 THEN 12 + (r1 + r3) % 10 WHEN 3 THEN 10 + (r1 + r3) % 8
                WHEN 4 THEN 6 + (r1 + r3) % 8 ELSE 2 + (r1 + r3) % 6 END,
       CASE pos WHEN 1 THEN 8 + (r2 + r3) % 10 WHEN 2 THEN 14 + (r2 + r3) % 12 WHEN 3 THEN 12 + (r2 + r3) % 10
                WHEN 4 THEN 6 + (r2 + r3) % 10 ELSE 2 + (r2 + r3) % 8 END,
       -- FG_RA, FG_RA_POT, FG_ITP, FG_ITP_POT (percent)
       CASE pos WHEN 1 THEN 50 + r3 % 10 WHEN 2 THEN 52 + r3 % 10 WHEN 3 THEN 55 + r3 % 10
                WHEN 4 THEN 58 + r3 % 10 ELSE 60 + r3 % 12 END,
       CASE pos WHEN 1 THEN 56 + r3 % 10 WHEN 2 THEN 58 + r3 % 10 WHEN 3 THEN 61 + r3 % 10
                WHEN 4 THEN 64 + r3 % 10 ELSE 66 + r3 % 12 END,
       CASE pos WHEN 1 THEN 36 + r1 % 8 WHEN 2 THEN 36 + r1 % 8 WHEN 3 THEN 38 + r1 % 8
                WHEN 4 THEN 40 + r1 % 8 ELSE 42 + r1 % 8 END,
       CASE pos WHEN 1 THEN 40 + r1 % 8 WHEN 2 THEN 40 + r1 % 8 WHEN 3 THEN 42 + r1 % 8
                WHEN 4 THEN 45 + r1 % 8 ELSE 47 + r1 % 8 END,
       -- Scoring, Passing, OReb, DReb, Block, Steal, Defender (potential, 1-100)
       45 + (r1 + r2) % 50,
       CASE pos WHEN 1 THEN 65 + r2 % 33 WHEN 2 THEN 50 + r2 % 35 WHEN 3 THEN 45 + r2 % 35
                WHEN 4 THEN 35 + r2 % 35 ELSE 25 + r2 % 35 END,
       CASE pos WHEN 1 THEN 20 + r3 % 30 WHEN 2 THEN 25 + r3 % 30 WHEN 3 THEN 40 + r3 % 35
                WHEN 4 THEN 55 + r3 % 40 ELSE 60 + r3 % 38 END,
       CASE pos WHEN 1 THEN 30 + r1 % 30 WHEN 2 THEN 35 + r1 % 30 WHEN 3 THEN 45 + r1 % 35
                WHEN 4 THEN 60 + r1 % 38 ELSE 62 + r1 % 36 END,
       CASE pos WHEN 1 THEN 10 + r2 % 25 WHEN 2 THEN 15 + r2 % 25 WHEN 3 THEN 25 + r2 % 35
                WHEN 4 THEN 45 + r2 % 40 ELSE 55 + r2 % 43 END,
       CASE pos WHEN 1 THEN 55 + r3 % 40 WHEN 2 THEN 50 + r3 % 40 WHEN 3 THEN 40 + r3 % 40
                WHEN 4 THEN 30 + r3 % 35 ELSE 20 + r3 % 35 END,
       40 + (r2 + r3) % 55
FROM loc
ORDER BY id;

COMMIT;
