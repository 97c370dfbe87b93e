''' <summary>
''' Holds one player's record: public fields for numeric and flag data, private text fields read
''' back trimmed through Get methods, and private rating arrays reached by index through paired Get
''' and Set methods. GetPhoto picks a picture file by probing the disk: first for a file named from
''' the lowercased names, then for the stored photo under fac/, then default.png. The game-stat list
''' is created lazily on first read, so callers can use it without setting it first.
''' </summary>
Public Class clsPlayer
    ''' <summary>
    ''' clsPlayerList turns this value into a string and uses it as the collection key, so it must
    ''' be unique within one list or the add fails.
    ''' </summary>
    Public PlayerID As Integer
    Public UniquePID As Integer
    Public TeamID As Integer
    Public Destiny As Integer
    Public ModelNumber As Integer
    ''' <summary>
    ''' Text fields are stored exactly as set and trimmed only when read, so padded input stays
    ''' padded here but never reaches callers.
    ''' </summary>
    Private FirstName As String
    Private LastName As String
    Private Photo As String
    Public DepthPG As Boolean
    Public DepthSG As Boolean
    Public DepthSF As Boolean
    Public DepthPF As Boolean
    Public DepthC As Boolean
    Public Redshirt As Boolean
    Public RedshirtUsed As Boolean
    Public RedshirtMed As Boolean
    Public Scholarship As Boolean
    Public Position As Integer
    Public Age As Integer
    Public Experience As Integer
    Public JerseyNum As Integer
    Public Height As Integer
    Public Weight As Integer
    Private DisplayHeight As String
    Private HighSchool As String
    Private HomeTown As String
    Private HomeState As String
    Public Country As Integer
    Public SAT As Integer
    Public GPA As Double
    Public AttitudeC As Double
    Public AttitudeT As Double
    Public Consistency As Integer
    Public Rhythm As Integer
    Public Declaring As Boolean
    Public HasTransferred As Boolean
    Public Personality As Integer
    Public Durability As Integer
    Public WorkEthic As Integer
    Public Popularity As Integer
    Public PlayingTime As Integer
    ''' <summary>
    ''' Each array declared with upper bound 4 has five slots, indices 0 through 4; the Get and Set
    ''' methods do no bounds check, so any other index raises IndexOutOfRangeException.
    ''' </summary>
    Private ScoutedCredits(4) As Integer
    Private ScoutedPotential(4) As Integer
    Public PrefDunk As Integer
    Public PrefPost As Integer
    Public PrefDrive As Integer
    Public PrefJumper As Integer
    Public PrefPerim As Integer
    Private FGD(4) As Integer
    Private FGI(4) As Integer
    Private FGJ(4) As Integer
    Private FT(4) As Integer
    Private FG3(4) As Integer
    Private Scoring(4) As Integer
    Private Passing(4) As Integer
    Private Handling(4) As Integer
    Private OReb(4) As Integer
    Private DReb(4) As Integer
    Private Block(4) As Integer
    Private Steal(4) As Integer
    Private Defender(4) As Integer
    Private Discipline(4) As Integer
    Private DrawFoul(4) As Integer
    Private BballIQ(4) As Integer
    Private Athletic(4) As Integer
    ''' <summary>
    ''' These two arrays have upper bound 10, giving eleven slots, indices 0 through 10.
    ''' </summary>
    Private OffenseAware(10) As Integer
    Private DefenseAware(10) As Integer
    Public Endurance As Integer
    Public TimeInjured As Integer
    Public InjuryLength As Integer
    Public DayInjured As Integer
    Public InjuryID As Integer
    Public SubOut As Integer
    Public Credits As Integer
    Public CreditsPot As Integer
    Public HighPoints As Integer
    Public HighRebounds As Integer
    Public HighAssists As Integer
    Public HighBlocks As Integer
    Public HighSteals As Integer
    Public PlayerOfGame As Integer
    Public PlayerOfWeek As Integer
    Public PlayerOfMonth As Integer
    Public RookieOfMonth As Integer
    Public DoubleDoubles As Integer
    Public TripleDoubles As Integer
    Public WeekScore As Integer
    Public WeekG As Integer
    Public MonthScore As Integer
    Public MonthG As Integer

    ''' <summary>
    ''' Returns the first name with leading and trailing spaces removed; the stored value is not
    ''' changed.
    ''' </summary>
    Public Function GetFirstName() As String
        GetFirstName = Trim(FirstName)
    End Function

    ''' <summary>
    ''' Stored as given, including any padding; GetFirstName and GetPhoto both trim it.
    ''' </summary>
    Public Sub SetFirstName(ByVal sFirstName As String)
        FirstName = sFirstName
    End Sub

    Public Function GetLastName() As String
        GetLastName = Trim(LastName)
    End Function

    Public Sub SetLastName(ByVal sLastName As String)
        LastName = sLastName
    End Sub

    Public Function GetPhoto() As String
        ' Probes the players graphics folder for a trimmed, lowercased first_last name with .png
        ' and then .jpg; for example FirstName " Ab " and LastName "Cd" give ab_cd.png. Dir
        ' returns an empty string when nothing matches, so this branch runs only when neither file
        ' exists.
        If Dir(My.Application.Info.DirectoryPath & "/app/disk/graphics/players/" & Trim(LCase(FirstName)) & "_" & Trim(LCase(LastName)) & ".png") = "" And Dir(My.Application.Info.DirectoryPath & "/app/disk/graphics/players/" & Trim(LCase(FirstName)) & "_" & Trim(LCase(LastName)) & ".jpg") = "" Then
            ' The stored Photo is used only when it is non-blank and the file exists under fac/;
            ' OrElse skips the disk probe for a blank value, and every other case falls back to
            ' default.png.
            If Trim(Photo) = "" OrElse Dir(My.Application.Info.DirectoryPath & "/app/disk/graphics/players/fac/" & Trim(Photo)) = "" Then
                GetPhoto = "default.png"
            Else
                ' The result is relative to the players folder, so the fac/ prefix must stay for
                ' callers to locate the file.
                GetPhoto = "fac/" & Trim(Photo)
            End If
        Else
            ' At least one name-based file exists here; when both do, .png wins because .jpg is
            ' chosen only if the .png probe comes back empty.
            If Dir(My.Application.Info.DirectoryPath & "/app/disk/graphics/players/" & Trim(LCase(FirstName)) & "_" & Trim(LCase(LastName)) & ".png") = "" Then
                GetPhoto = Trim(LCase(FirstName)) & "_" & Trim(LCase(LastName)) & ".jpg"
            Else
                ' Only the file name is returned, not the folder, built from the same trimmed,
                ' lowercased parts as the probe.
                GetPhoto = Trim(LCase(FirstName)) & "_" & Trim(LCase(LastName)) & ".png"
            End If
        End If
    End Function

    ''' <summary>
    ''' Unlike GetPhoto, returns the stored photo value trimmed, with no check that the file exists
    ''' and no fallback.
    ''' </summary>
    Public Function GetPhotoPath() As String
        GetPhotoPath = Trim(Photo)
    End Function

    ''' <summary>
    ''' Stored untrimmed; GetPhoto and GetPhotoPath trim it when read.
    ''' </summary>
    Public Sub SetPhoto(ByVal sPhoto As String)
        Photo = sPhoto
    End Sub

    Public Function GetDisplayHeight() As String
        GetDisplayHeight = Trim(DisplayHeight)
    End Function

    Public Sub SetDisplayHeight(ByVal sDisplayHeight As String)
        DisplayHeight = sDisplayHeight
    End Sub

    Public Function GetHighSchool() As String
        GetHighSchool = Trim(HighSchool)
    End Function

    Public Sub SetHighSchool(ByVal sHighSchool As String)
        HighSchool = sHighSchool
    End Sub

    Public Function GetHomeTown() As String
        GetHomeTown = Trim(HomeTown)
    End Function

    Public Sub SetHomeTown(ByVal sHomeTown As String)
        HomeTown = sHomeTown
    End Sub

    Public Function GetHomeState() As String
        GetHomeState = Trim(HomeState)
    End Function

    Public Sub SetHomeState(ByVal sHomeState As String)
        HomeState = sHomeState
    End Sub

    ''' <summary>
    ''' Reads one slot by index; the caller must pass 0 to 4.
    ''' </summary>
    Public Function GetScoutedCredits(ByVal iIndex As Integer) As Integer
        GetScoutedCredits = ScoutedCredits(iIndex)
    End Function

    ''' <summary>
    ''' Setters in this class take the value first and the index second; swapping the arguments
    ''' writes the wrong slot or throws.
    ''' </summary>
    Public Sub SetScoutedCredits(ByVal iScoutedCredits As Integer, ByVal iIndex As Integer)
        ScoutedCredits(iIndex) = iScoutedCredits
    End Sub

    Public Function GetScoutedPotential(ByVal iIndex As Integer) As Integer
        GetScoutedPotential = ScoutedPotential(iIndex)
    End Function

    Public Sub SetScoutedPotential(ByVal iScoutedPotential As Integer, ByVal iIndex As Integer)
        ScoutedPotential(iIndex) = iScoutedPotential
    End Sub

    Public Function GetFGD(ByVal iIndex As Integer) As Integer
        GetFGD = FGD(iIndex)
    End Function

    Public Sub SetFGD(ByVal iFGD As Integer, ByVal iIndex As Integer)
        FGD(iIndex) = iFGD
    End Sub

    Public Function GetFGI(ByVal iIndex As Integer) As Integer
        GetFGI = FGI(iIndex)
    End Function

    Public Sub SetFGI(ByVal iFGI As Integer, ByVal iIndex As Integer)
        FGI(iIndex) = iFGI
    End Sub

    Public Function GetFGJ(ByVal iIndex As Integer) As Integer
        GetFGJ = FGJ(iIndex)
    End Function

    Public Sub SetFGJ(ByVal iFGJ As Integer, ByVal iIndex As Integer)
        FGJ(iIndex) = iFGJ
    End Sub

    Public Function GetFT(ByVal iIndex As Integer) As Integer
        GetFT = FT(iIndex)
    End Function

    Public Sub SetFT(ByVal iFT As Integer, ByVal iIndex As Integer)
        FT(iIndex) = iFT
    End Sub

    Public Function GetFG3(ByVal iIndex As Integer) As Integer
        GetFG3 = FG3(iIndex)
    End Function

    Public Sub SetFG3(ByVal iFG3 As Integer, ByVal iIndex As Integer)
        FG3(iIndex) = iFG3
    End Sub

    Public Function GetScoring(ByVal iIndex As Integer) As Integer
        GetScoring = Scoring(iIndex)
    End Function

    Public Sub SetScoring(ByVal iScoring As Integer, ByVal iIndex As Integer)
        Scoring(iIndex) = iScoring
    End Sub

    Public Function GetPassing(ByVal iIndex As Integer) As Integer
        GetPassing = Passing(iIndex)
    End Function

    Public Sub SetPassing(ByVal iPassing As Integer, ByVal iIndex As Integer)
        Passing(iIndex) = iPassing
    End Sub

    Public Function GetHandling(ByVal iIndex As Integer) As Integer
        GetHandling = Handling(iIndex)
    End Function

    Public Sub SetHandling(ByVal iHandling As Integer, ByVal iIndex As Integer)
        Handling(iIndex) = iHandling
    End Sub

    Public Function GetOReb(ByVal iIndex As Integer) As Integer
        GetOReb = OReb(iIndex)
    End Function

    Public Sub SetOReb(ByVal iOReb As Integer, ByVal iIndex As Integer)
        OReb(iIndex) = iOReb
    End Sub

    Public Function GetDReb(ByVal iIndex As Integer) As Integer
        GetDReb = DReb(iIndex)
    End Function

    Public Sub SetDReb(ByVal iDReb As Integer, ByVal iIndex As Integer)
        DReb(iIndex) = iDReb
    End Sub

    Public Function GetBlock(ByVal iIndex As Integer) As Integer
        GetBlock = Block(iIndex)
    End Function

    Public Sub SetBlock(ByVal iBlock As Integer, ByVal iIndex As Integer)
        Block(iIndex) = iBlock
    End Sub

    Public Function GetSteal(ByVal iIndex As Integer) As Integer
        GetSteal = Steal(iIndex)
    End Function

    Public Sub SetSteal(ByVal iSteal As Integer, ByVal iIndex As Integer)
        Steal(iIndex) = iSteal
    End Sub

    Public Function GetDefender(ByVal iIndex As Integer) As Integer
        GetDefender = Defender(iIndex)
    End Function

    Public Sub SetDefender(ByVal iDefender As Integer, ByVal iIndex As Integer)
        Defender(iIndex) = iDefender
    End Sub

    Public Function GetDiscipline(ByVal iIndex As Integer) As Integer
        GetDiscipline = Discipline(iIndex)
    End Function

    Public Sub SetDiscipline(ByVal iDiscipline As Integer, ByVal iIndex As Integer)
        Discipline(iIndex) = iDiscipline
    End Sub

    Public Function GetDrawFoul(ByVal iIndex As Integer) As Integer
        GetDrawFoul = DrawFoul(iIndex)
    End Function

    Public Sub SetDrawFoul(ByVal iDrawFoul As Integer, ByVal iIndex As Integer)
        DrawFoul(iIndex) = iDrawFoul
    End Sub

    Public Function GetBballIQ(ByVal iIndex As Integer) As Integer
        GetBballIQ = BballIQ(iIndex)
    End Function

    Public Sub SetBballIQ(ByVal iBballIQ As Integer, ByVal iIndex As Integer)
        BballIQ(iIndex) = iBballIQ
    End Sub

    Public Function GetAthletic(ByVal iIndex As Integer) As Integer
        GetAthletic = Athletic(iIndex)
    End Function

    Public Sub SetAthletic(ByVal iAthletic As Integer, ByVal iIndex As Integer)
        Athletic(iIndex) = iAthletic
    End Sub

    ''' <summary>
    ''' Valid indices here are 0 through 10, wider than the other rating arrays.
    ''' </summary>
    Public Function GetOffenseAware(ByVal iIndex As Integer) As Integer
        GetOffenseAware = OffenseAware(iIndex)
    End Function

    Public Sub SetOffenseAware(ByVal iOffenseAware As Integer, ByVal iIndex As Integer)
        OffenseAware(iIndex) = iOffenseAware
    End Sub

    Public Function GetDefenseAware(ByVal iIndex As Integer) As Integer
        GetDefenseAware = DefenseAware(iIndex)
    End Function

    Public Sub SetDefenseAware(ByVal iDefenseAware As Integer, ByVal iIndex As Integer)
        DefenseAware(iIndex) = iDefenseAware
    End Sub

    ''' <summary>
    ''' Backing field for the game-stat list; stays Nothing until the property is first read or set.
    ''' </summary>
    Private mvarGameStatsList As clsPlayerGameStats
    Public Property clsGameStatsList() As clsPlayerGameStats
        Get
            ' Lazy creation means a Get never returns Nothing; after the setter is given Nothing,
            ' the next Get builds a fresh empty list and the old entries are no longer reachable
            ' from this player.
            If mvarGameStatsList Is Nothing Then mvarGameStatsList = New clsPlayerGameStats
            clsGameStatsList = mvarGameStatsList
        End Get
        Set(ByVal vData As clsPlayerGameStats)
            ' Stores the reference as given, so the player and the caller share one list object.
            mvarGameStatsList = vData
        End Set
    End Property
End Class
