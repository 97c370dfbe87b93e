''' <summary>
''' One school's team: identity, recruiting lists, staff, records, lineup, playbook and uniform
''' data. Strings are stored as passed and trimmed on read. The arrays are private and reached only
''' through Get/Set pairs, which take the value first and the index last.
''' </summary>
Public Class clsTeam
    ''' <summary>
    ''' Callers read and write public fields like this one directly. The class runs no code when
    ''' they are assigned, so it never validates, clamps or recalculates any of them.
    ''' </summary>
    Public TeamID As Integer
    Private SchoolName As String
    Private MascotName As String
    Private CityName As String
    Private State As String
    Private TeamAbbrev As String
    Public NCRival As Integer
    Public CurrentPrestige As Integer
    Public HistoricalPrestige As Integer
    Public Rank As Integer
    ''' <summary>
    ''' Typed Object rather than a number, so it starts as Nothing and accepts a value of any type.
    ''' A caller doing arithmetic or comparison must convert it, and Nothing converts to 0 under
    ''' VB's conversion rules.
    ''' </summary>
    Public RPI As Object
    Public RPIRank As Integer
    ''' <summary>
    ''' Nothing in this class stops this count from going below zero, so a caller's decrement is
    ''' never checked.
    ''' </summary>
    Public ScholarshipsAvail As Integer
    ''' <summary>
    ''' A VB array bound is its upper index, so each array holds one more entry than its number.
    ''' TransferContact runs 0 to 40; CallList, WatchList and CoachCalled run 0 to 50; GameTapes
    ''' runs 0 to 10. An index outside these throws IndexOutOfRangeException.
    ''' </summary>
    Private TransferContact(40) As Integer
    ''' <summary>
    ''' CallList, WatchList and CoachCalled share the 0 to 50 range, so one loop over 0 To 50 fits
    ''' all three. They are still separate arrays, and nothing here keeps their entries in step.
    ''' </summary>
    Private CallList(50) As Integer
    Private WatchList(50) As Integer
    Private GameTapes(10) As Integer
    ''' <summary>
    ''' ScoutLive and Hosting run 0 to 3. Visiting, VisitPitch and CoachID run 0 to 4.
    ''' </summary>
    Private ScoutLive(3) As Integer
    Private Hosting(3) As Integer
    Private Visiting(4) As Integer
    Private VisitPitch(4) As Integer
    ''' <summary>
    ''' QuestionsLeft and the two year counters below it are plain Integers with no floor. Nothing
    ''' here stops a caller from driving them negative.
    ''' </summary>
    Public QuestionsLeft As Integer
    Private CoachCalled(50) As Integer
    Public NoScholYearsLeft As Integer
    Public NoTournYearsLeft As Integer
    Private CoachID(4) As Integer
    Public DivisionID As Integer
    Public ConferenceID As Integer
    ''' <summary>
    ''' This field is kept apart from ConferenceID. Assigning either one leaves the other as it was,
    ''' so the two can hold different values.
    ''' </summary>
    Public ConfID_Orig As Integer
    ''' <summary>
    ''' These season counters, the TeamWins and TeamLosses totals further down, and WinPct are all
    ''' independent. None is derived from another here, so recording a game means updating each
    ''' field the caller needs.
    ''' </summary>
    Public Wins As Integer
    Public Losses As Integer
    ''' <summary>
    ''' This is an Integer, so any ratio stored here loses its fraction. With implicit conversion,
    ''' 0.6 becomes 1 and 62.5 becomes 62, because VB rounds a half to the even neighbour.
    ''' </summary>
    Public WinPct As Integer
    Public ConfWins As Integer
    Public ConfLosses As Integer
    Public HomeWins As Integer
    Public HomeLosses As Integer
    Public AwayWins As Integer
    Public AwayLosses As Integer
    ''' <summary>
    ''' Head-to-head wins and losses have 364 slots each, 0 to 363, and the two arrays share these
    ''' bounds. Unset entries read 0.
    ''' </summary>
    Private vsTeamW(363) As Integer
    ''' <summary>
    ''' The setters overwrite a slot rather than add to it, so tallying one result is a read
    ''' followed by a write. For example, SetvsTeamW(GetvsTeamW(7) + 1, 7) raises slot 7 from 0 to 1
    ''' on first use.
    ''' </summary>
    Private vsTeamL(363) As Integer
    Private Arena As String
    Public Capacity As Integer
    Public Facilities As Integer
    Public FacTrainSpend As Integer
    Public FacAmenitySpend As Integer
    Public FacWellnessSpend As Integer
    Public FacTrainRank As Integer
    Public FacAmenityRank As Integer
    Public FacWellnessRank As Integer
    Public Academics As Integer
    ''' <summary>
    ''' OrigBudget and CurrentBudget are set separately. Nothing in this class copies one into the
    ''' other or resets CurrentBudget.
    ''' </summary>
    Public OrigBudget As Integer
    Public CurrentBudget As Integer
    ''' <summary>
    ''' RecReport holds 15 flags (0 to 14) and CampVisit holds 10 (0 to 9). Unset flags read False.
    ''' </summary>
    Private RecReport(14) As Boolean
    Private CampVisit(9) As Boolean
    Public ScheduleLevel As Integer
    ''' <summary>
    ''' All three offer arrays run 0 to 4, so the same index is valid in each.
    ''' </summary>
    Private CoachOffering(4) As Integer
    Private CoachOfferSalary(4) As Integer
    Private CoachOfferYears(4) As Integer
    ''' <summary>
    ''' This count is not tied to the 16 CurrentPlayers slots. The class never counts filled slots,
    ''' so NumPlayers is only as accurate as the caller keeps it.
    ''' </summary>
    Public NumPlayers As Integer
    Public NumRedshirt As Integer
    ''' <summary>
    ''' A new instance starts with this set to False, like every Boolean field in the class.
    ''' </summary>
    Public HumanOwned As Boolean
    Public TeamWins As Integer
    Public TeamLosses As Integer
    ''' <summary>
    ''' These history counters start at 0 and change only when a caller writes them. No method here
    ''' increments one when another changes.
    ''' </summary>
    Public TeamConfChamp As Integer
    Public TeamMainTournAppear As Integer
    Public TeamSweet16s As Integer
    Public TeamFinal4s As Integer
    Public TeamChampionships As Integer
    Public TeamSecondTournAppear As Integer
    Public TeamSecondTournChamps As Integer
    Public TeamThirdTournAppear As Integer
    Public TeamThirdTournChamps As Integer
    Public TeamFourthTournAppear As Integer
    Public TeamFourthTournChamps As Integer
    ''' <summary>
    ''' DepthChart and CurrentPlayers hold 16 entries each, 0 to 15.
    ''' </summary>
    Private DepthChart(15) As Integer
    ''' <summary>
    ''' CurrentPlayers and DepthChart have the same 16 slots, so an index valid in one is valid in
    ''' the other. The class does not link an entry in one array to an entry in the other.
    ''' </summary>
    Private CurrentPlayers(15) As Integer
    ''' <summary>
    ''' Both matrices are 6 by 23: the first index runs 0 to 5 and the second 0 to 22. The accessors
    ''' call the first index iIndex and the second iPeriod.
    ''' </summary>
    Private SubMatrix(5, 22) As Integer
    Private LockedMatrix(5, 22) As Integer
    ''' <summary>
    ''' Playbook, OffenseSets and DefenseSets each run 0 to 10.
    ''' </summary>
    Private Playbook(10) As Integer
    Public PressOpt As Integer
    Public TransOff As Integer
    Public NormalOff As Integer
    Private OffenseSets(10) As Integer
    Private DefenseSets(10) As Integer
    Public OffFocus As Integer
    Public OffPace As Integer
    ''' <summary>
    ''' AssignedCoach runs 0 to 3, PracticeSet 0 to 20 and TeamGoals 0 to 5.
    ''' </summary>
    Private AssignedCoach(3) As Integer
    Private PracticeSet(20) As Integer
    Private TeamGoals(5) As Integer
    Public BracketBuster As Integer
    Private LogoPath As String
    Private CourtPath As String
    Private HomeJerseyPath As String
    Private AwayJerseyPath As String
    Private AlternateJerseyPath As String
    ''' <summary>
    ''' The colour fields are plain Integers, and this class never interprets or converts them.
    ''' </summary>
    Public PrimeColor As Integer
    Public SecondColor As Integer
    Public NumberColorHome As Integer
    Public NumberColorAway As Integer
    Public NumberColorAlternate As Integer
    Public OutlineColorHome As Integer
    Public OutlineColorAway As Integer
    Public OutlineColorAlternate As Integer
    ''' <summary>
    ''' GetTeamPassword trims this value like the other strings, so leading or trailing spaces given
    ''' to the setter never come back out.
    ''' </summary>
    Private TeamPassword As String
    ''' <summary>
    ''' Trim returns an empty string for a name never set, so callers get "" rather than Nothing.
    ''' For example, "  Central " reads back as "Central".
    ''' </summary>
    Public Function GetCityName() As String
        GetCityName = Trim(Me.CityName)
    End Function
    Public Sub SetCityName(ByVal sCityName As String)
        ' The reference is stored unchanged, Nothing included, so the field can differ from what
        ' GetCityName returns. For example, setting "Ames  " keeps the two spaces in the field,
        ' but the value reads back as "Ames".
        Me.CityName = sCityName
    End Sub
    Public Function GetSchoolName() As String
        GetSchoolName = Trim(Me.SchoolName)
    End Function
    Public Sub SetSchoolName(ByVal sSchoolName As String)
        Me.SchoolName = sSchoolName
    End Sub
    Public Function GetMascotName() As String
        GetMascotName = Trim(Me.MascotName)
    End Function
    Public Sub SetMascotName(ByVal sMascotName As String)
        Me.MascotName = sMascotName
    End Sub
    Public Function GetState() As String
        GetState = Trim(Me.State)
    End Function
    Public Sub SetState(ByVal sState As String)
        Me.State = sState
    End Sub
    Public Function GetTeamAbbrev() As String
        GetTeamAbbrev = Trim(Me.TeamAbbrev)
    End Function
    Public Sub SetTeamAbbrev(ByVal sTeamAbbrev As String)
        Me.TeamAbbrev = sTeamAbbrev
    End Sub
    Public Function GetArena() As String
        GetArena = Trim(Me.Arena)
    End Function
    Public Sub SetArena(ByVal sArena As String)
        Me.Arena = sArena
    End Sub
    Public Function GetTransferContact(ByVal iIndex As Integer) As Integer
        ' The slot is read directly, and no method in this class catches errors. An index of 41
        ' therefore fails at the array access, and the exception reaches the caller.
        GetTransferContact = Me.TransferContact(iIndex)
    End Function
    Public Sub SetTransferContact(ByVal iTransferContact As Integer, ByVal iIndex As Integer)
        ' The value comes first and the index second, so SetTransferContact(5, 2) stores 5 in slot
        ' 2. Because both arguments are Integers, swapping them writes 2 into slot 5 without any
        ' error.
        Me.TransferContact(iIndex) = iTransferContact
    End Sub
    Public Function GetCallList(ByVal iIndex As Integer) As Integer
        GetCallList = Me.CallList(iIndex)
    End Function
    ''' <summary>
    ''' This setter uses the same value-then-index order, and the compiler cannot catch a swapped
    ''' call.
    ''' </summary>
    Public Sub SetCallList(ByVal iCallList As Integer, ByVal iIndex As Integer)
        Me.CallList(iIndex) = iCallList
    End Sub
    Public Function GetWatchList(ByVal iIndex As Integer) As Integer
        GetWatchList = Me.WatchList(iIndex)
    End Function
    Public Sub SetWatchList(ByVal iWatchList As Integer, ByVal iIndex As Integer)
        Me.WatchList(iIndex) = iWatchList
    End Sub
    Public Function GetGameTapes(ByVal iIndex As Integer) As Integer
        GetGameTapes = Me.GameTapes(iIndex)
    End Function
    Public Sub SetGameTapes(ByVal iGameTapes As Integer, ByVal iIndex As Integer)
        ' The slot is overwritten, so any earlier value is lost rather than added to.
        Me.GameTapes(iIndex) = iGameTapes
    End Sub
    Public Function GetScoutLive(ByVal iIndex As Integer) As Integer
        GetScoutLive = Me.ScoutLive(iIndex)
    End Function
    Public Sub SetScoutLive(ByVal iScoutLive As Integer, ByVal iIndex As Integer)
        Me.ScoutLive(iIndex) = iScoutLive
    End Sub
    Public Function GetHosting(ByVal iIndex As Integer) As Integer
        GetHosting = Me.Hosting(iIndex)
    End Function
    Public Sub SetHosting(ByVal iHosting As Integer, ByVal iIndex As Integer)
        Me.Hosting(iIndex) = iHosting
    End Sub
    Public Function GetVisiting(ByVal iIndex As Integer) As Integer
        GetVisiting = Me.Visiting(iIndex)
    End Function
    Public Sub SetVisiting(ByVal iVisiting As Integer, ByVal iIndex As Integer)
        ' Visiting has one more slot than Hosting (0 to 4 against 0 to 3). An index of 4 works
        ' here but throws in SetHosting.
        Me.Visiting(iIndex) = iVisiting
    End Sub
    Public Function GetVisitPitch(ByVal iIndex As Integer) As Integer
        GetVisitPitch = Me.VisitPitch(iIndex)
    End Function
    Public Sub SetVisitPitch(ByVal iVisitPitch As Integer, ByVal iIndex As Integer)
        Me.VisitPitch(iIndex) = iVisitPitch
    End Sub
    Public Function GetCoachCalled(ByVal iIndex As Integer) As Integer
        GetCoachCalled = Me.CoachCalled(iIndex)
    End Function
    Public Sub SetCoachCalled(ByVal iCoachCalled As Integer, ByVal iIndex As Integer)
        Me.CoachCalled(iIndex) = iCoachCalled
    End Sub
    Public Function GetRecReport(ByVal iIndex As Integer) As Boolean
        GetRecReport = Me.RecReport(iIndex)
    End Function
    Public Sub SetRecReport(ByVal bRecReport As Boolean, ByVal iIndex As Integer)
        ' Under Option Strict Off, an Integer passed here is converted: 0 gives False and any
        ' other value gives True.
        Me.RecReport(iIndex) = bRecReport
    End Sub
    Public Function GetCampVisit(ByVal iIndex As Integer) As Boolean
        GetCampVisit = Me.CampVisit(iIndex)
    End Function
    Public Sub SetCampVisit(ByVal bCampVisit As Boolean, ByVal iIndex As Integer)
        Me.CampVisit(iIndex) = bCampVisit
    End Sub
    Public Function GetCoachOffering(ByVal iIndex As Integer) As Integer
        GetCoachOffering = Me.CoachOffering(iIndex)
    End Function
    Public Sub SetCoachOffering(ByVal iCoachOffering As Integer, ByVal iIndex As Integer)
        ' The offer arrays are written one at a time. Setting index 2 here leaves
        ' CoachOfferSalary(2) and CoachOfferYears(2) holding whatever they held before, which is 0
        ' if they were never set.
        Me.CoachOffering(iIndex) = iCoachOffering
    End Sub
    Public Function GetCoachOfferSalary(ByVal iIndex As Integer) As Integer
        GetCoachOfferSalary = Me.CoachOfferSalary(iIndex)
    End Function
    Public Sub SetCoachOfferSalary(ByVal iCoachOfferSalary As Integer, ByVal iIndex As Integer)
        Me.CoachOfferSalary(iIndex) = iCoachOfferSalary
    End Sub
    Public Function GetCoachOfferYears(ByVal iIndex As Integer) As Integer
        GetCoachOfferYears = Me.CoachOfferYears(iIndex)
    End Function
    Public Sub SetCoachOfferYears(ByVal iCoachOfferYears As Integer, ByVal iIndex As Integer)
        Me.CoachOfferYears(iIndex) = iCoachOfferYears
    End Sub
    Public Function GetDepthChart(ByVal iIndex As Integer) As Integer
        GetDepthChart = Me.DepthChart(iIndex)
    End Function
    Public Sub SetDepthChart(ByVal iDepthChart As Integer, ByVal iIndex As Integer)
        Me.DepthChart(iIndex) = iDepthChart
    End Sub
    Public Function GetCoachID(ByVal iIndex As Integer) As Integer
        GetCoachID = Me.CoachID(iIndex)
    End Function
    Public Sub SetCoachID(ByVal iCoachID As Integer, ByVal iIndex As Integer)
        Me.CoachID(iIndex) = iCoachID
    End Sub
    Public Function GetCurrentPlayers(ByVal iIndex As Integer) As Integer
        GetCurrentPlayers = Me.CurrentPlayers(iIndex)
    End Function
    Public Sub SetCurrentPlayers(ByVal iCurrentPlayers As Integer, ByVal iIndex As Integer)
        Me.CurrentPlayers(iIndex) = iCurrentPlayers
    End Sub
    Public Function GetSubMatrix(ByVal iIndex As Integer, ByVal iPeriod As Integer) As Integer
        ' iIndex picks the row and iPeriod picks the column. GetSubMatrix(5, 22) is the last valid
        ' cell, while (6, 0) or (0, 23) throws.
        GetSubMatrix = Me.SubMatrix(iIndex, iPeriod)
    End Function
    ''' <summary>
    ''' The player value comes first, then iIndex and iPeriod, which differs from the getter's
    ''' argument list.
    ''' </summary>
    Public Sub SetSubMatrix(ByVal iPlayer As Integer, ByVal iIndex As Integer, ByVal iPeriod As Integer)
        ' To copy a cell between the matrices, a caller reads with (iIndex, iPeriod) and writes
        ' with (value, iIndex, iPeriod). For example, SetLockedMatrix(GetSubMatrix(1, 4), 1, 4)
        ' copies one cell.
        Me.SubMatrix(iIndex, iPeriod) = iPlayer
    End Sub
    Public Function GetLockedMatrix(ByVal iIndex As Integer, ByVal iPeriod As Integer) As Integer
        GetLockedMatrix = Me.LockedMatrix(iIndex, iPeriod)
    End Function
    ''' <summary>
    ''' Same argument order as SetSubMatrix. The locked matrix has its own storage, so setting one
    ''' leaves the other unchanged.
    ''' </summary>
    Public Sub SetLockedMatrix(ByVal iPlayer As Integer, ByVal iIndex As Integer, ByVal iPeriod As Integer)
        Me.LockedMatrix(iIndex, iPeriod) = iPlayer
    End Sub
    Public Function GetOffenseSets(ByVal iIndex As Integer) As Integer
        GetOffenseSets = Me.OffenseSets(iIndex)
    End Function
    Public Sub SetOffenseSets(ByVal iOffenseSets As Integer, ByVal iIndex As Integer)
        Me.OffenseSets(iIndex) = iOffenseSets
    End Sub
    Public Function GetDefenseSets(ByVal iIndex As Integer) As Integer
        GetDefenseSets = Me.DefenseSets(iIndex)
    End Function
    Public Sub SetDefenseSets(ByVal iDefenseSets As Integer, ByVal iIndex As Integer)
        Me.DefenseSets(iIndex) = iDefenseSets
    End Sub
    Public Function GetAssignedCoach(ByVal iIndex As Integer) As Integer
        GetAssignedCoach = Me.AssignedCoach(iIndex)
    End Function
    Public Sub SetAssignedCoach(ByVal iAssignedCoach As Integer, ByVal iIndex As Integer)
        ' AssignedCoach stops at index 3 while CoachID runs to 4. A loop that uses the CoachID
        ' range must stop one slot early here.
        Me.AssignedCoach(iIndex) = iAssignedCoach
    End Sub
    Public Function GetPracticeSet(ByVal iIndex As Integer) As Integer
        GetPracticeSet = Me.PracticeSet(iIndex)
    End Function
    Public Sub SetPracticeSet(ByVal iPracticeSet As Integer, ByVal iIndex As Integer)
        Me.PracticeSet(iIndex) = iPracticeSet
    End Sub
    Public Function GetTeamGoals(ByVal iIndex As Integer) As Integer
        GetTeamGoals = Me.TeamGoals(iIndex)
    End Function
    Public Sub SetTeamGoals(ByVal iTeamGoals As Integer, ByVal iIndex As Integer)
        Me.TeamGoals(iIndex) = iTeamGoals
    End Sub
    Public Function GetvsTeamW(ByVal iIndex As Integer) As Integer
        GetvsTeamW = Me.vsTeamW(iIndex)
    End Function
    Public Sub SetvsTeamW(ByVal ivsTeamW As Integer, ByVal iIndex As Integer)
        ' vsTeamW and vsTeamL are written separately, so recording one result touches only one of
        ' the two arrays. Nothing here checks the index against TeamID or any team count.
        Me.vsTeamW(iIndex) = ivsTeamW
    End Sub
    Public Function GetvsTeamL(ByVal iIndex As Integer) As Integer
        GetvsTeamL = Me.vsTeamL(iIndex)
    End Function
    Public Sub SetvsTeamL(ByVal ivsTeamL As Integer, ByVal iIndex As Integer)
        Me.vsTeamL(iIndex) = ivsTeamL
    End Sub
    Public Function GetPlaybook(ByVal iIndex As Integer) As Integer
        GetPlaybook = Me.Playbook(iIndex)
    End Function
    Public Sub SetPlaybook(ByVal iPlaybook As Integer, ByVal iIndex As Integer)
        ' Playbook shares the 0 to 10 range with OffenseSets and DefenseSets, but the three are
        ' independent arrays.
        Me.Playbook(iIndex) = iPlaybook
    End Sub
    ''' <summary>
    ''' Paths are only trimmed on read, and nothing here checks that the file exists.
    ''' </summary>
    Public Function GetLogoPath() As String
        GetLogoPath = Trim(Me.LogoPath)
    End Function
    Public Sub SetLogoPath(ByVal sLogoPath As String)
        Me.LogoPath = sLogoPath
    End Sub
    Public Function GetCourtPath() As String
        GetCourtPath = Trim(Me.CourtPath)
    End Function
    Public Sub SetCourtPath(ByVal sCourtPath As String)
        Me.CourtPath = sCourtPath
    End Sub
    Public Function GetHomeJerseyPath() As String
        GetHomeJerseyPath = Trim(Me.HomeJerseyPath)
    End Function
    Public Sub SetHomeJerseyPath(ByVal sHomeJerseyPath As String)
        Me.HomeJerseyPath = sHomeJerseyPath
    End Sub
    Public Function GetAwayJerseyPath() As String
        GetAwayJerseyPath = Trim(Me.AwayJerseyPath)
    End Function
    Public Sub SetAwayJerseyPath(ByVal sAwayJerseyPath As String)
        Me.AwayJerseyPath = sAwayJerseyPath
    End Sub
    Public Function GetAlternateJerseyPath() As String
        GetAlternateJerseyPath = Trim(Me.AlternateJerseyPath)
    End Function
    Public Sub SetAlternateJerseyPath(ByVal sAlternateJerseyPath As String)
        Me.AlternateJerseyPath = sAlternateJerseyPath
    End Sub
    Public Function GetTeamPassword() As String
        ' Because the value is trimmed, a password set as "abc " reads back as "abc". That result
        ' compares unequal with the untrimmed original.
        GetTeamPassword = Trim(Me.TeamPassword)
    End Function
    Public Sub SetTeamPassword(ByVal sTeamPassword As String)
        ' The text is stored unchanged. The trim in GetTeamPassword is the only change the class
        ' ever makes to it.
        Me.TeamPassword = sTeamPassword
    End Sub
End Class
