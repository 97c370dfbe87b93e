-- commish.db: empty template of the commissioner's mailbox. It is copied to
-- saves/<league>/commish.coa (create3.BuildLeague.vb:487) and opened as g_commishDB.

BEGIN;

-- One row, inserted for multiplayer leagues only (create3.BuildLeague.vb:518), read at
-- commishoffice.vb:70 and loadleague.vb:202, updated without WHERE (commishoffice.vb:176).
CREATE TABLE Commish (
  Password TEXT
);

-- Same layout as Emails in user.db.
CREATE TABLE Emails (
  ID INTEGER PRIMARY KEY,
  [From] TEXT, Subject TEXT, Message TEXT,
  Day INTEGER DEFAULT 0, CoachID INTEGER DEFAULT 0,
  ActionNeeded INTEGER DEFAULT 0, ActionTaken INTEGER DEFAULT 0, Read INTEGER DEFAULT 0,
  Player INTEGER DEFAULT 0, TeamID INTEGER DEFAULT 0, Type TEXT
);

COMMIT;
