''' <summary>
''' Recruit profile. Most scalars are public fields, while text values and the indexed ratings,
''' rankings and family preferences are private and reached through Get/Set pairs. Every indexed
''' setter takes the value first and the index second, so swapping the two Integer arguments still
''' compiles and writes the wrong slot.
''' </summary>
Public Class clsRecruit

    Public RecruitID As Integer
    Private FirstName As String
    Private LastName As String
    Private Photo As String
    Public ModelNumber As Integer
    Public Position As Integer
    Public Age As Integer
    Public Year As Integer
    Public Height As Integer
    Public Weight As Integer
    Private DisplayHeight As String
    Private HighSchool As String
    Private HomeTown As String
    Private HomeState As String
    Public Country As Integer
    Public WillDeclare As Boolean
    Public SAT As Integer
    ''' <summary>
    ''' GPA is the only Double among the academic values, so it can hold a fractional value while
    ''' SAT and the rating fields hold whole numbers.
    ''' </summary>
    Public GPA As Double
    Public Personality As Integer
    Public Consistency As Integer
    Public Durability As Integer
    Public WorkEthic As Integer
    Public Popularity As Integer
    Public PrefDunk As Integer
    Public PrefPost As Integer
    Public PrefDrive As Integer
    Public PrefJumper As Integer
    Public PrefPerim As Integer
    ''' <summary>
    ''' Each rating array has three slots, indices 0 to 2. Any other index raises
    ''' IndexOutOfRangeException in its getter or setter.
    ''' </summary>
    Private FGD(2) As Integer
    ''' <summary>
    ''' Like FGD above, this and every other rating array start with each slot at 0 when a recruit
    ''' is created, so reading a slot nobody has set returns 0 rather than raising.
    ''' </summary>
    Private FGI(2) As Integer
    Private FGJ(2) As Integer
    Private FT(2) As Integer
    Private FG3(2) As Integer
    Private Scoring(2) As Integer
    Private Passing(2) As Integer
    Private Handling(2) As Integer
    Private OReb(2) As Integer
    Private DReb(2) As Integer
    Private Block(2) As Integer
    Private Steal(2) As Integer
    Private Defender(2) As Integer
    Private Discipline(2) As Integer
    Private DrawFoul(2) As Integer
    Private BballIQ(2) As Integer
    Private Athletic(2) As Integer
    ''' <summary>
    ''' The awareness arrays have eleven slots, indices 0 to 10.
    ''' </summary>
    Private OffenseAware(10) As Integer
    ''' <summary>
    ''' DefenseAware matches OffenseAware in size, so one loop over indices 0 to 10 can walk both
    ''' arrays.
    ''' </summary>
    Private DefenseAware(10) As Integer
    Public Endurance As Integer
    ''' <summary>
    ''' Credits and CreditsPot are separate Integers and nothing in this class derives one from the
    ''' other, so each must be set on its own.
    ''' </summary>
    Public Credits As Integer
    Public CreditsPot As Integer
    ''' <summary>
    ''' The per-game values PPG through FPG are plain Doubles set from outside; nothing in this
    ''' class computes them from other fields, and each starts at 0.
    ''' </summary>
    Public PPG As Double
    Public RPG As Double
    Public APG As Double
    Public SPG As Double
    Public BPG As Double
    Public TOPG As Double
    Public MPG As Double
    Public FGAPG As Double
    Public FG3APG As Double
    Public FGPercent As Double
    Public FG3Percent As Double
    Public FTPercent As Double
    Public FPG As Double
    ''' <summary>
    ''' Per-school arrays have 364 slots, indices 0 to 363. They are public and also have Get/Set
    ''' accessors. Both routes reach the same array, so a write through one is seen through the
    ''' other.
    ''' </summary>
    Public PointsSpent(363) As Integer
    ''' <summary>
    ''' Integer per-school arrays start at 0 in every slot and the two Boolean ones at False, so a
    ''' school slot with nothing recorded reads as zero or False rather than failing.
    ''' </summary>
    Public Interest(363) As Integer
    Public ScoutedCredits(363) As Integer
    Public Bribes(363) As Integer
    Public ScholarshipOffer(363) As Boolean
    Public Visited(363) As Boolean
    Public Verbal As Boolean
    Public Signed As Boolean
    Public Qualified As Boolean
    Public CommittedTeam As Integer
    ''' <summary>
    ''' WSSN rankings use indices 0 to 4, and national and regional rankings use 0 to 2. Each Last
    ''' array has the same size as its current array, so the current and previous values for a slot
    ''' share an index.
    ''' </summary>
    Private WSSNRank(4) As Integer
    ''' <summary>
    ''' Nothing in this class copies a current rank into its Last array; each array in a pair is
    ''' written only through its own setter.
    ''' </summary>
    Private WSSNRankLast(4) As Integer
    Private NationalRank(2) As Integer
    Private NationalRankLast(2) As Integer
    Private RegionRank(2) As Integer
    Private RegionRankLast(2) As Integer
    ''' <summary>
    ''' ParentsTop uses indices 0 to 5, PlayerTop 0 to 10, both Wants arrays 0 to 7 and
    ''' ParentsSchools 0 to 2.
    ''' </summary>
    Private ParentsTop(5) As Integer
    ''' <summary>
    ''' PlayerTop has eleven slots against ParentsTop's six, so an index above 5 that works on
    ''' PlayerTop raises on ParentsTop.
    ''' </summary>
    Private PlayerTop(10) As Integer
    Private ParentWants(7) As Integer
    Private PlayerWants(7) As Integer
    Public ParentInfluence As Integer
    Public CampAttend As Integer
    ''' <summary>
    ''' NumParents has no link to the array sizes below; ParentsSchools keeps its three slots
    ''' whatever value NumParents holds.
    ''' </summary>
    Public NumParents As Integer
    Public ParentsWealth As Integer
    Private ParentsSchools(2) As Integer

    ''' <summary>
    ''' Text getters return the stored value trimmed, while setters store it exactly as given.
    ''' Compare against getter output rather than the raw field. Trim returns an empty string for a
    ''' field that was never set.
    ''' </summary>
    Public Function GetFirstName() As String
        Dim sFirstName As String
        sFirstName = Trim(FirstName)
        GetFirstName = sFirstName
    End Function

    ''' <summary>
    ''' No trimming or validation happens on the way in, so a value with surrounding spaces is kept
    ''' as given; GetPhoto also trims and lower-cases the names before building a file name from
    ''' them.
    ''' </summary>
    Public Sub SetFirstName(sFirstName As String)
        FirstName = sFirstName
    End Sub

    Public Function GetLastName() As String
        Dim sLastName As String
        sLastName = Trim(LastName)
        GetLastName = sLastName
    End Function

    Public Sub SetLastName(sLastName As String)
        LastName = sLastName
    End Sub

    ''' <summary>
    ''' Lookup order is a name-based PNG, then a name-based JPG, then the stored Photo under fac/,
    ''' then default.png. The result is relative to the players graphics folder, not a full path.
    ''' </summary>
    Public Function GetPhoto() As String
        ' The folder path is rebuilt from the application directory on every Dir call and nothing
        ' is cached, so the result reflects the disk at the moment of the call. Example: first
        ' name " Ab " and last name "CD" give the candidates ab_cd.png and then ab_cd.jpg.
        Dim sPhoto As String

        ' The name-based file is firstname_lastname, both trimmed and lower-cased. Dir returns an
        ' empty string when nothing matches, so both checks being empty means neither extension
        ' exists.
        If Dir(My.Application.Info.DirectoryPath & "/app/disk/graphics/players/" & Trim(LCase(FirstName)) & "_" & Trim(LCase(LastName)) & ".png") = "" And Dir(My.Application.Info.DirectoryPath & "/app/disk/graphics/players/" & Trim(LCase(FirstName)) & "_" & Trim(LCase(LastName)) & ".jpg") = "" Then
            ' OrElse stops before Dir runs when Photo is blank, so an empty Photo goes straight to
            ' default.png without a lookup on the bare fac/ folder path.
            If Trim(Photo) = "" OrElse Dir(My.Application.Info.DirectoryPath & "/app/disk/graphics/players/fac/" & Trim(Photo)) = "" Then
                ' default.png is returned without any Dir check of its own.
                sPhoto = "default.png"
            Else
                ' The fac/ prefix keeps this result relative to the players folder, the same base
                ' as the name-based and default results, so callers can join every return value to
                ' that one folder.
                sPhoto = "fac/" & Trim(Photo)
            End If
        Else
            ' At least one of the two name-based files exists here. When both exist, the PNG is
            ' used.
            If Dir(My.Application.Info.DirectoryPath & "/app/disk/graphics/players/" & Trim(LCase(FirstName)) & "_" & Trim(LCase(LastName)) & ".png") = "" Then
                ' The PNG test is repeated because the first check's result was not kept; reaching
                ' this branch means the PNG is absent and the JPG matched. Example: with only
                ' ab_cd.jpg on disk for names Ab and CD, the result is ab_cd.jpg.
                sPhoto = Trim(LCase(FirstName)) & "_" & Trim(LCase(LastName)) & ".jpg"
            Else
                sPhoto = Trim(LCase(FirstName)) & "_" & Trim(LCase(LastName)) & ".png"
            End If
        End If
        GetPhoto = sPhoto
    End Function

    ''' <summary>
    ''' Unlike GetPhoto, this and GetPhotoPath return the stored Photo trimmed, without checking the
    ''' disk or adding a folder.
    ''' </summary>
    Public Function GetBasePhoto() As String
        Dim sPhoto As String
        sPhoto = Trim(Photo)
        GetBasePhoto = sPhoto
    End Function

    Public Function GetPhotoPath() As String
        Dim sPhoto As String
        sPhoto = Trim(Photo)
        GetPhotoPath = sPhoto
    End Function

    ''' <summary>
    ''' Store a file name relative to the fac/ subfolder: GetPhoto prefixes fac/ and looks for the
    ''' trimmed value there, while GetBasePhoto and GetPhotoPath return it with no prefix.
    ''' </summary>
    Public Sub SetPhoto(sPhoto As String)
        Photo = sPhoto
    End Sub

    ''' <summary>
    ''' The text height is kept apart from the Integer Height field, and nothing in this class
    ''' derives one from the other, so callers changing one must update the other themselves.
    ''' </summary>
    Public Function GetDisplayHeight() As String
        Dim sDisplayHeight As String
        sDisplayHeight = Trim(DisplayHeight)
        GetDisplayHeight = sDisplayHeight
    End Function

    Public Sub SetDisplayHeight(sDisplayHeight As String)
        DisplayHeight = sDisplayHeight
    End Sub

    Public Function GetHighSchool() As String
        Dim sHighSchool As String
        sHighSchool = Trim(HighSchool)
        GetHighSchool = sHighSchool
    End Function

    Public Sub SetHighSchool(sHighSchool As String)
        HighSchool = sHighSchool
    End Sub

    Public Function GetHomeTown() As String
        Dim sHomeTown As String
        sHomeTown = Trim(HomeTown)
        GetHomeTown = sHomeTown
    End Function

    Public Sub SetHomeTown(sHomeTown As String)
        HomeTown = sHomeTown
    End Sub

    Public Function GetHomeState() As String
        Dim sHomeState As String
        sHomeState = Trim(HomeState)
        GetHomeState = sHomeState
    End Function

    Public Sub SetHomeState(sHomeState As String)
        HomeState = sHomeState
    End Sub

    ''' <summary>
    ''' Each indexed getter reads its slot directly with no default or clamping, so the result is
    ''' whatever the last setter stored for that index, or 0 if none did.
    ''' </summary>
    Public Function GetFGD(iIndex As Integer) As Integer
        Dim iFGD As Integer
        iFGD = FGD(iIndex)
        GetFGD = iFGD
    End Function

    ''' <summary>
    ''' Example of the argument order: SetFGD(75, 1) puts 75 in slot 1. Swapped as SetFGD(1, 75) it
    ''' raises because 75 is past slot 2, but SetFGD(1, 2) puts 1 in slot 2 with no error, so a swap
    ''' with a small value goes unnoticed.
    ''' </summary>
    Public Sub SetFGD(iFGD As Integer, iIndex As Integer)
        FGD(iIndex) = iFGD
    End Sub

    Public Function GetFGI(iIndex As Integer) As Integer
        Dim iFGI As Integer
        iFGI = FGI(iIndex)
        GetFGI = iFGI
    End Function

    Public Sub SetFGI(iFGI As Integer, iIndex As Integer)
        FGI(iIndex) = iFGI
    End Sub

    Public Function GetFGJ(iIndex As Integer) As Integer
        Dim iFGJ As Integer
        iFGJ = FGJ(iIndex)
        GetFGJ = iFGJ
    End Function

    Public Sub SetFGJ(iFGJ As Integer, iIndex As Integer)
        FGJ(iIndex) = iFGJ
    End Sub

    Public Function GetFT(iIndex As Integer) As Integer
        Dim iFT As Integer
        iFT = FT(iIndex)
        GetFT = iFT
    End Function

    Public Sub SetFT(iFT As Integer, iIndex As Integer)
        FT(iIndex) = iFT
    End Sub

    Public Function GetFG3(iIndex As Integer) As Integer
        Dim iFG3 As Integer
        iFG3 = FG3(iIndex)
        GetFG3 = iFG3
    End Function

    Public Sub SetFG3(iFG3 As Integer, iIndex As Integer)
        FG3(iIndex) = iFG3
    End Sub

    Public Function GetScoring(iIndex As Integer) As Integer
        Dim iScoring As Integer
        iScoring = Scoring(iIndex)
        GetScoring = iScoring
    End Function

    Public Sub SetScoring(iScoring As Integer, iIndex As Integer)
        Scoring(iIndex) = iScoring
    End Sub

    Public Function GetPassing(iIndex As Integer) As Integer
        Dim iPassing As Integer
        iPassing = Passing(iIndex)
        GetPassing = iPassing
    End Function

    Public Sub SetPassing(iPassing As Integer, iIndex As Integer)
        Passing(iIndex) = iPassing
    End Sub

    Public Function GetHandling(iIndex As Integer) As Integer
        Dim iHandling As Integer
        iHandling = Handling(iIndex)
        GetHandling = iHandling
    End Function

    Public Sub SetHandling(iHandling As Integer, iIndex As Integer)
        Handling(iIndex) = iHandling
    End Sub

    Public Function GetOReb(iIndex As Integer) As Integer
        Dim iOReb As Integer
        iOReb = OReb(iIndex)
        GetOReb = iOReb
    End Function

    Public Sub SetOReb(iOReb As Integer, iIndex As Integer)
        OReb(iIndex) = iOReb
    End Sub

    Public Function GetDReb(iIndex As Integer) As Integer
        Dim iDReb As Integer
        iDReb = DReb(iIndex)
        GetDReb = iDReb
    End Function

    Public Sub SetDReb(iDReb As Integer, iIndex As Integer)
        DReb(iIndex) = iDReb
    End Sub

    Public Function GetBlock(iIndex As Integer) As Integer
        Dim iBlock As Integer
        iBlock = Block(iIndex)
        GetBlock = iBlock
    End Function

    Public Sub SetBlock(iBlock As Integer, iIndex As Integer)
        Block(iIndex) = iBlock
    End Sub

    Public Function GetSteal(iIndex As Integer) As Integer
        Dim iSteal As Integer
        iSteal = Steal(iIndex)
        GetSteal = iSteal
    End Function

    Public Sub SetSteal(iSteal As Integer, iIndex As Integer)
        Steal(iIndex) = iSteal
    End Sub

    Public Function GetDefender(iIndex As Integer) As Integer
        Dim iDefender As Integer
        iDefender = Defender(iIndex)
        GetDefender = iDefender
    End Function

    Public Sub SetDefender(iDefender As Integer, iIndex As Integer)
        Defender(iIndex) = iDefender
    End Sub

    Public Function GetDiscipline(iIndex As Integer) As Integer
        Dim iDiscipline As Integer
        iDiscipline = Discipline(iIndex)
        GetDiscipline = iDiscipline
    End Function

    Public Sub SetDiscipline(iDiscipline As Integer, iIndex As Integer)
        Discipline(iIndex) = iDiscipline
    End Sub

    Public Function GetDrawFoul(iIndex As Integer) As Integer
        Dim iDrawFoul As Integer
        iDrawFoul = DrawFoul(iIndex)
        GetDrawFoul = iDrawFoul
    End Function

    Public Sub SetDrawFoul(iDrawFoul As Integer, iIndex As Integer)
        DrawFoul(iIndex) = iDrawFoul
    End Sub

    Public Function GetBballIQ(iIndex As Integer) As Integer
        Dim iBballIQ As Integer
        iBballIQ = BballIQ(iIndex)
        GetBballIQ = iBballIQ
    End Function

    Public Sub SetBballIQ(iBballIQ As Integer, iIndex As Integer)
        BballIQ(iIndex) = iBballIQ
    End Sub

    Public Function GetAthletic(iIndex As Integer) As Integer
        Dim iAthletic As Integer
        iAthletic = Athletic(iIndex)
        GetAthletic = iAthletic
    End Function

    Public Sub SetAthletic(iAthletic As Integer, iIndex As Integer)
        Athletic(iIndex) = iAthletic
    End Sub

    Public Function GetOffenseAware(iIndex As Integer) As Integer
        Dim iOffenseAware As Integer
        iOffenseAware = OffenseAware(iIndex)
        GetOffenseAware = iOffenseAware
    End Function

    ''' <summary>
    ''' With eleven slots, a swapped call whose value also lies between 0 and 10, such as
    ''' SetOffenseAware(4, 9) written for SetOffenseAware(9, 4), writes the wrong slot without
    ''' raising.
    ''' </summary>
    Public Sub SetOffenseAware(iOffenseAware As Integer, iIndex As Integer)
        OffenseAware(iIndex) = iOffenseAware
    End Sub

    Public Function GetDefenseAware(iIndex As Integer) As Integer
        Dim iDefenseAware As Integer
        iDefenseAware = DefenseAware(iIndex)
        GetDefenseAware = iDefenseAware
    End Function

    Public Sub SetDefenseAware(iDefenseAware As Integer, iIndex As Integer)
        DefenseAware(iIndex) = iDefenseAware
    End Sub

    ''' <summary>
    ''' Gives the same result as reading PointsSpent(iIndex) directly; index 363 is the last valid
    ''' school slot, and 364 or a negative index raises.
    ''' </summary>
    Public Function GetPointsSpent(iIndex As Integer) As Integer
        Dim iPointsSpent As Integer
        iPointsSpent = PointsSpent(iIndex)
        GetPointsSpent = iPointsSpent
    End Function

    ''' <summary>
    ''' Replaces the slot rather than adding to it, so accumulating points requires reading
    ''' GetPointsSpent first. Example: slot 12 holding 30 and a call SetPointsSpent(5, 12) leaves 5,
    ''' not 35.
    ''' </summary>
    Public Sub SetPointsSpent(iPointsSpent As Integer, iIndex As Integer)
        PointsSpent(iIndex) = iPointsSpent
    End Sub

    Public Function GetInterest(iIndex As Integer) As Integer
        Dim iInterest As Integer
        iInterest = Interest(iIndex)
        GetInterest = iInterest
    End Function

    Public Sub SetInterest(iInterest As Integer, iIndex As Integer)
        Interest(iIndex) = iInterest
    End Sub

    Public Function GetScoutedCredits(iIndex As Integer) As Integer
        Dim iScoutedCredits As Integer
        iScoutedCredits = ScoutedCredits(iIndex)
        GetScoutedCredits = iScoutedCredits
    End Function

    Public Sub SetScoutedCredits(iScoutedCredits As Integer, iIndex As Integer)
        ScoutedCredits(iIndex) = iScoutedCredits
    End Sub

    Public Function GetBribes(iIndex As Integer) As Integer
        Dim iBribes As Integer
        iBribes = Bribes(iIndex)
        GetBribes = iBribes
    End Function

    ''' <summary>
    ''' Like SetPointsSpent, this overwrites the stored amount; a caller that wants a running total
    ''' must read GetBribes for the slot and add to it before calling.
    ''' </summary>
    Public Sub SetBribes(iBribes As Integer, iIndex As Integer)
        Bribes(iIndex) = iBribes
    End Sub

    Public Function GetScholarshipOffer(iIndex As Integer) As Boolean
        Dim bScholarshipOffer As Boolean
        bScholarshipOffer = ScholarshipOffer(iIndex)
        GetScholarshipOffer = bScholarshipOffer
    End Function

    ''' <summary>
    ''' Passing False clears the flag for that school slot; no other field, such as Verbal, Signed
    ''' or CommittedTeam, changes with it.
    ''' </summary>
    Public Sub SetScholarshipOffer(bScholarshipOffer As Boolean, iIndex As Integer)
        ScholarshipOffer(iIndex) = bScholarshipOffer
    End Sub

    Public Function GetVisited(iIndex As Integer) As Boolean
        Dim bVisited As Boolean
        bVisited = Visited(iIndex)
        GetVisited = bVisited
    End Function

    Public Sub SetVisited(bVisited As Boolean, iIndex As Integer)
        Visited(iIndex) = bVisited
    End Sub

    Public Function GetWSSNRank(iIndex As Integer) As Integer
        Dim iWSSNRank As Integer
        iWSSNRank = WSSNRank(iIndex)
        GetWSSNRank = iWSSNRank
    End Function

    ''' <summary>
    ''' Valid indices run 0 to 4, wider than the 0 to 2 of the national and regional ranks, so a
    ''' loop bound written for WSSN ranks raises on those arrays at index 3.
    ''' </summary>
    Public Sub SetWSSNRank(iWSSNRank As Integer, iIndex As Integer)
        WSSNRank(iIndex) = iWSSNRank
    End Sub

    Public Function GetWSSNRankLast(iIndex As Integer) As Integer
        Dim iWSSNRankLast As Integer
        iWSSNRankLast = WSSNRankLast(iIndex)
        GetWSSNRankLast = iWSSNRankLast
    End Function

    ''' <summary>
    ''' Writing here leaves WSSNRank untouched. Example: with WSSNRank(2) = 15 and a new rank of 9,
    ''' call SetWSSNRankLast(GetWSSNRank(2), 2) and then SetWSSNRank(9, 2); in the reverse order
    ''' both slots end up holding 9.
    ''' </summary>
    Public Sub SetWSSNRankLast(iWSSNRankLast As Integer, iIndex As Integer)
        WSSNRankLast(iIndex) = iWSSNRankLast
    End Sub

    Public Function GetNationalRank(iIndex As Integer) As Integer
        Dim iNationalRank As Integer
        iNationalRank = NationalRank(iIndex)
        GetNationalRank = iNationalRank
    End Function

    Public Sub SetNationalRank(iNationalRank As Integer, iIndex As Integer)
        NationalRank(iIndex) = iNationalRank
    End Sub

    Public Function GetNationalRankLast(iIndex As Integer) As Integer
        Dim iNationalRankLast As Integer
        iNationalRankLast = NationalRankLast(iIndex)
        GetNationalRankLast = iNationalRankLast
    End Function

    Public Sub SetNationalRankLast(iNationalRankLast As Integer, iIndex As Integer)
        NationalRankLast(iIndex) = iNationalRankLast
    End Sub

    Public Function GetRegionRank(iIndex As Integer) As Integer
        Dim iRegionRank As Integer
        iRegionRank = RegionRank(iIndex)
        GetRegionRank = iRegionRank
    End Function

    Public Sub SetRegionRank(iRegionRank As Integer, iIndex As Integer)
        RegionRank(iIndex) = iRegionRank
    End Sub

    Public Function GetRegionRankLast(iIndex As Integer) As Integer
        Dim iRegionRankLast As Integer
        iRegionRankLast = RegionRankLast(iIndex)
        GetRegionRankLast = iRegionRankLast
    End Function

    Public Sub SetRegionRankLast(iRegionRankLast As Integer, iIndex As Integer)
        RegionRankLast(iIndex) = iRegionRankLast
    End Sub

    Public Function GetParentsTop(iIndex As Integer) As Integer
        Dim iParentsTop As Integer
        iParentsTop = ParentsTop(iIndex)
        GetParentsTop = iParentsTop
    End Function

    Public Sub SetParentsTop(iParentsTop As Integer, iIndex As Integer)
        ParentsTop(iIndex) = iParentsTop
    End Sub

    Public Function GetPlayerTop(iIndex As Integer) As Integer
        Dim iPlayerTop As Integer
        iPlayerTop = PlayerTop(iIndex)
        GetPlayerTop = iPlayerTop
    End Function

    Public Sub SetPlayerTop(iPlayerTop As Integer, iIndex As Integer)
        PlayerTop(iIndex) = iPlayerTop
    End Sub

    ''' <summary>
    ''' PlayerWants and ParentWants share the 0 to 7 range, so one index reads the matching slot of
    ''' each array.
    ''' </summary>
    Public Function GetPlayerWants(iIndex As Integer) As Integer
        Dim iPlayerWants As Integer
        iPlayerWants = PlayerWants(iIndex)
        GetPlayerWants = iPlayerWants
    End Function

    Public Sub SetPlayerWants(iPlayerWants As Integer, iIndex As Integer)
        PlayerWants(iIndex) = iPlayerWants
    End Sub

    Public Function GetParentWants(iIndex As Integer) As Integer
        Dim iParentWants As Integer
        iParentWants = ParentWants(iIndex)
        GetParentWants = iParentWants
    End Function

    Public Sub SetParentWants(iParentWants As Integer, iIndex As Integer)
        ParentWants(iIndex) = iParentWants
    End Sub

    ''' <summary>
    ''' Only three slots, indices 0 to 2; an index that fits the 364-slot per-school arrays raises
    ''' here whenever it is above 2.
    ''' </summary>
    Public Function GetParentsSchools(iIndex As Integer) As Integer
        Dim iParentsSchools As Integer
        iParentsSchools = ParentsSchools(iIndex)
        GetParentsSchools = iParentsSchools
    End Function

    ''' <summary>
    ''' SetParentsSchools(150, 1) stores 150 in slot 1; swapped as SetParentsSchools(1, 150) it
    ''' raises, since 150 is past slot 2.
    ''' </summary>
    Public Sub SetParentsSchools(iParentsSchools As Integer, iIndex As Integer)
        ParentsSchools(iIndex) = iParentsSchools
    End Sub

End Class
