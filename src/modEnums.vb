''' <summary>
''' Possession side, as in mWorking.Possession.
''' </summary>
Public Enum typPossessing
    Home = 0
    Visit = 1
End Enum

''' <summary>
''' Email flags (ActionNeeded, ActionTaken, Read).
''' </summary>
Public Enum enumNoYes
    No = 0
End Enum

''' <summary>
''' GamePlayType values of the later tournament rounds; the daily kinds are the same rounds
''' plus 30.
''' </summary>
Public Enum GameTypes
    Tournament = 31
    CustomTournament = 32
    ChallengeTournament = 33
    DailyTournament = 61
    CustomDailyTournament = 62
    ChallengeDailyTournament = 63
End Enum

''' <summary>
''' TournamentNumber values of the postseason tournaments.
''' </summary>
Public Enum TournamentTypes
    NCAA = 91
    WNIT = 92
    NIT = 93
End Enum

''' <summary>
''' GamePlayType of a game the user only watches.
''' </summary>
Public Enum enumPlayType
    Watch = 7
End Enum

''' <summary>
''' GamePlayType values of games outside the league.
''' </summary>
Public Enum eGameType
    Exhibition = 0
    DemoA = 7
    Dreamlife = 100
End Enum

''' <summary>
''' GamePlayType values in which no chants play.
''' </summary>
Public Enum eLeaguePlayType
    LocalOffline = 0
    Playoffs = 6
    Custom = 100
End Enum

''' <summary>
''' League.DisplayMode values of the two draft-style rating scales (1-10 and 10-100).
''' </summary>
Public Enum eDisplayMode
    RealDraft = 0
    RealDraftDecimal = 2
End Enum

''' <summary>
''' League.GameType values.
''' </summary>
Public Enum SchoolType
    iAssoc = 2
    iHighSchool = 3
End Enum

''' <summary>
''' GameSimSpeed values (1 slowest to 10 fastest).
''' </summary>
Public Enum eGameSimSpeed
    s4Min = 9
End Enum

''' <summary>
''' Index passed to the clsCoach skill getters: 1 is the current rating (2 is the potential).
''' </summary>
Public Enum Coach
    Recruiting = 1
End Enum
