-- editor.db: empty template used twice:
--  * the league export/import of the commissioner's office, copied to
--    saves/<league>/DB/<league>edit.db (commishoffice.vb:976): Players, Coaches and Teams are
--    written with the column lists at commishoffice.vb:1071,1138,1168 and read back by name at
--    commishoffice.vb:1201,1284,1349 (the import matches rows by position, ORDER BY id);
--  * the draft list, copied to saves/<league>/rookies.cbb (modProcesses.DumpRookies.vb:46): Rookies,
--    written at modProcesses.DumpRookies.vb:76 and read at CSummerTravel.vb:841,867.
-- Booleans of the player record (Depth*, Redshirt, RedshirtUsed, Scholarship) are BOOLEAN so that
-- they read back as Boolean.

BEGIN;

CREATE TABLE Players (
  PlayerID INTEGER, TeamID INTEGER, Team TEXT, FirstName TEXT, LastName TEXT,
  Country INTEGER, Position INTEGER,
  DepthPG BOOLEAN, DepthSG BOOLEAN, DepthSF BOOLEAN, DepthPF BOOLEAN, DepthC BOOLEAN,
  Age INTEGER, Experience INTEGER, JerseyNum INTEGER, Feet INTEGER, Inches INTEGER, Weight INTEGER,
  Redshirt BOOLEAN, RedshirtUsed BOOLEAN, Scholarship BOOLEAN,
  HighSchool TEXT, HomeTown TEXT, HomeState TEXT, SAT INTEGER, GPA REAL,
  AttitudeC REAL, AttitudeT REAL, Consistency INTEGER, PlayingTime INTEGER, Personality INTEGER,
  Durability INTEGER, WorkEthic INTEGER, Popularity INTEGER,
  Dunk INTEGER, Post INTEGER, Drive INTEGER, Jumper INTEGER, Three INTEGER,
  FGJ INTEGER, FT INTEGER, FGI INTEGER, FGD INTEGER, FG3 INTEGER, Scoring INTEGER, Passing INTEGER,
  Handling INTEGER, OReb INTEGER, DReb INTEGER, Block INTEGER, Steal INTEGER, Defender INTEGER,
  Discipline INTEGER, DrawFoul INTEGER, BballIQ INTEGER, Endurance INTEGER, Athletic INTEGER,
  FGJ_POT INTEGER, FT_POT INTEGER, FGI_POT INTEGER, FGD_POT INTEGER, FG3_POT INTEGER,
  Scoring_POT INTEGER, Passing_POT INTEGER, Handling_POT INTEGER, OReb_POT INTEGER, DReb_POT INTEGER,
  Block_POT INTEGER, Steal_POT INTEGER, Defender_POT INTEGER, Discipline_POT INTEGER,
  DrawFoul_POT INTEGER, BballIQ_POT INTEGER, Athletic_POT INTEGER,
  TimeInjured INTEGER, InjuryID INTEGER, Photo TEXT, CurrentStars REAL, PotentialStars REAL,
  Model INTEGER
);

CREATE TABLE Coaches (
  CoachID INTEGER, FirstName TEXT, LastName TEXT, TeamID INTEGER, Level INTEGER, Age INTEGER,
  Experience INTEGER, Wins INTEGER, Losses INTEGER, CurrentRep INTEGER, HistoricalRep INTEGER,
  Mentor INTEGER, ContractYears INTEGER, ContractPer INTEGER,
  MainDef INTEGER, MainPress INTEGER, FullCourtD INTEGER, ZoneD INTEGER, DefIntensity INTEGER,
  DefCrash INTEGER, OffCrash INTEGER, Rotation INTEGER, PlayerPref INTEGER, OffPace INTEGER,
  OffFreedom INTEGER, Temper INTEGER, Ambition INTEGER, Academics INTEGER, Integrity INTEGER,
  Discipline INTEGER, Goodwill INTEGER,
  Offense INTEGER, Defense INTEGER, Recruiting INTEGER, Scouting INTEGER, DevPlayers INTEGER,
  Offense_POT INTEGER, Defense_POT INTEGER, Recruiting_POT INTEGER, Scouting_POT INTEGER,
  DevPlayers_POT INTEGER,
  ConfTourneyChamp INTEGER, MainTourneyAppear INTEGER, SecondTourneyAppear INTEGER,
  ThirdTourneyAppear INTEGER, FourthTourneyAppear INTEGER, Sweet16s INTEGER, Final4s INTEGER,
  MainTourneyChamps INTEGER, SecondTourneyChamps INTEGER, ThirdTourneyChamps INTEGER,
  FourthTourneyChamps INTEGER, TwentyWins INTEGER, ConfCOY INTEGER, NationalCOY INTEGER,
  AllConfPlayers INTEGER, AllAmericanPlayers INTEGER, NationalPOYs INTEGER, ProPlayers INTEGER,
  Photo TEXT, Clothing INTEGER
);

CREATE TABLE Teams (
  TeamID INTEGER, SchoolName TEXT, MascotName TEXT, Abbrev TEXT, City TEXT, State TEXT,
  CurrentPrestige INTEGER, HistoricalPrestige INTEGER, Arena TEXT, Capacity INTEGER,
  Academics INTEGER, Facilities INTEGER,
  TeamWins INTEGER, TeamLosses INTEGER, TeamChampionships INTEGER, TeamFinalFours INTEGER,
  TeamSweetSixteens INTEGER, TeamConfChamps INTEGER, TeamMainTournAppear INTEGER,
  TeamSecondTournAppear INTEGER, TeamSecondTournChamps INTEGER, TeamThirdTournAppear INTEGER,
  TeamThirdTournChamps INTEGER, TeamFourthTournAppear INTEGER, TeamFourthTournChamps INTEGER
);

-- Draft list; CSummerTravel.vb:866 reads the 60 best by Credits.
CREATE TABLE Rookies (
  RookieID INTEGER, PlayerName TEXT, Credits INTEGER, CoachID INTEGER, CoachName TEXT,
  School TEXT, Position INTEGER
);

COMMIT;
