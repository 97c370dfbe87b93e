-- gamesettings.db: the user's settings, one row per table, updated in place (UPDATE without WHERE).
--
-- Settings is read with SELECT * and by column position (mainmenu.vb:74,288;
-- gamescreen.DeadballAndPopups.vb:330-350; gamescreen2d.DeadballAndPopups.vb:415-435):
--   0 Id, 1 LastSave (assigned to a String, so never NULL), 2 AutoSub, 3 PauseAtStops,
--   4 ShowHalf, 5 Speed, 6 GameSounds.
-- Columns 2, 3, 4 and 6 are compared with True, so they are BOOLEAN. AppSounds (7) is written
-- (Hamburger_Helper.vb:131,152) and read back the same way by the main menu; DashboardByName is
-- written (dashboard.vb:1765,1789) but never read back. Speed 5 is the game's own default (gamescreen.PageEvents.vb:478).
--
-- RecruitSettings is read by name (recruiting.vb:398-409) and updated without WHERE
-- (recruiting.vb:567-573,1799); a second row would break the read. Values are the code's own
-- defaults for a missing row (recruiting.vb:412-421).

BEGIN;

CREATE TABLE Settings (
  Id              INTEGER PRIMARY KEY,
  LastSave        TEXT    NOT NULL DEFAULT '',
  AutoSub         BOOLEAN DEFAULT 1,
  PauseAtStops    BOOLEAN DEFAULT 0,
  ShowHalf        BOOLEAN DEFAULT 1,
  Speed           INTEGER DEFAULT 5,
  GameSounds      BOOLEAN DEFAULT 1,
  AppSounds       BOOLEAN DEFAULT 1,
  DashboardByName BOOLEAN DEFAULT 0
);
INSERT INTO Settings (Id, LastSave, AutoSub, PauseAtStops, ShowHalf, Speed, GameSounds, AppSounds, DashboardByName)
VALUES (1, '', 1, 0, 1, 5, 1, 1, 0);

CREATE TABLE RecruitSettings (
  SelectReport   INTEGER DEFAULT 0,
  SelectList     INTEGER DEFAULT 1,
  SelectAvail    INTEGER DEFAULT 2,
  SelectJuco     INTEGER DEFAULT 1,
  SelectPosition INTEGER DEFAULT 8,
  SelectStar     INTEGER DEFAULT 9,
  LastColSort    INTEGER DEFAULT 0
);
INSERT INTO RecruitSettings (SelectReport, SelectList, SelectAvail, SelectJuco, SelectPosition, SelectStar, LastColSort)
VALUES (0, 1, 2, 1, 8, 9, 0);

COMMIT;
