''' <summary>
''' League-wide settings, tournament names, polls and asset paths. Most string getters trim, but the
''' tournament, region and FTP getters return text as stored.
''' </summary>
Public Class clsLeague
    Public GameType As Integer
    Private LeagueName As String
    Private SaveName As String
    ''' <summary>
    ''' These single tournament names are kept apart from the TournName array. Their getters trim,
    ''' while GetTournName does not, so the same text can read back differently depending on where
    ''' it was stored.
    ''' </summary>
    Private MainTourn As String
    Private SecondTourn As String
    Private ThirdTourn As String
    Private FourthTourn As String
    Private MainTourn16 As String
    Private MainTourn8 As String
    Private MainTourn4 As String
    'Tournaments
    Private TournName(19) As String
    ''' <summary>
    ''' TournName, TournLogo and TournLocked each hold indices 0 to 19.
    ''' </summary>
    Private TournLogo(19) As String
    ''' <summary>
    ''' Every lock flag starts as False, and every name and logo starts as Nothing, until a setter
    ''' writes that index.
    ''' </summary>
    Private TournLocked(19) As Boolean

    ''' <summary>
    ''' These public fields are read and written directly, with no accessor, trimming or range
    ''' check. Only the private strings and arrays go through the Get/Set pairs below.
    ''' </summary>
    Public NumTeams As Integer
    Public TotalPIDs As Integer
    Public TotalCIDs As Integer
    Public SeasonID As Integer
    Public FirstYear As Integer
    Public GameDate As Integer
    Public AllowConfMove As Boolean
    Public MaxReqYears As Integer
    Public LeaveEarlyLevel As Integer
    Public NoFire As Boolean
    Public TeamLoaded As Integer
    Public CoachLoaded As Integer
    Public AutoSave As Boolean
    Public AutoSim As Boolean
    Public StopOnInjury As Boolean
    Public StopOnEmail As Boolean
    Public OutputPBP As Boolean
    Public AutoDepth As Boolean
    Public AutoManage As Boolean
    Public AutoOffseason As Boolean
    Public IsMPLeague As Boolean
    Public IsRelegationLeague As Boolean
    Public DisplayMode As Integer
    Public LastHTML As Integer
    Public NoRatings As Boolean
    Public AllowIllegalRec As Boolean
    Public RecruitingDifficulty As Integer
    Public InjuryFactor As Integer
    Public JobPressure As Integer
    Public MakeGameLogs As Boolean
    Public UseQuickRecruiting As Boolean
    Public UseSound As Boolean
    Public SimStyle As Integer
    Public ShowPriorSimDay As Boolean
    Public IsLinkedLeague As Boolean
    Public UseTransferPortal As Boolean
    Public TickerDisplay As Integer
    ''' <summary>
    ''' These stay Nothing until set. Because their getters skip Trim, an unset FTP value reads back
    ''' as Nothing, while an unset trimmed string reads back as an empty string.
    ''' </summary>
    Private FTPSite As String
    Private FTPUser As String
    Private FTPPath As String
    Private FTPPassword As String
    'Polls
    Private APPoll(25, 2) As Integer
    Private WSPoll(25, 2) As Integer
    ''' <summary>
    ''' This array is one-dimensional, unlike the polls. Unset entries read back as 0.
    ''' </summary>
    Private NortonList(50) As Integer
    'Regions
    Private Regions(4) As String
    Private LeagueLogoPath As String
    Private CourtPath As String
    Private PhotoPath As String
    Private CoachPhotoPath As String
    Private LogoPath As String
    Private JerseyPath As String
    'Memory
    Public SelectReport As Integer
    Public SelectList As Integer
    Public SelectAvail As Integer
    Public SelectJuco As Integer
    Public SelectPosition As Integer
    Public SelectStar As Integer
    Public LastColSort As Integer

    Public Function GetTournName(ByVal iIndex As Integer) As String
        ' An index outside 0 to 19 throws IndexOutOfRangeException. An unset entry returns
        ' Nothing, and the text comes back with any padding it was stored with.
        GetTournName = TournName(iIndex)
    End Function
    ''' <summary>
    ''' Setters here take the value before the index.
    ''' </summary>
    Public Sub SetTournName(ByVal sTournName As String, ByVal iIndex As Integer)
        TournName(iIndex) = sTournName
    End Sub
    Public Function GetTournLogo(ByVal iIndex As Integer) As String
        GetTournLogo = TournLogo(iIndex)
    End Function
    Public Sub SetTournLogo(ByVal sTournLogo As String, ByVal iIndex As Integer)
        TournLogo(iIndex) = sTournLogo
    End Sub
    ''' <summary>
    ''' The Boolean comes back as the text "True" or "False".
    ''' </summary>
    Public Function GetTournLocked(ByVal iIndex As Integer) As String
        ' The Boolean-to-String conversion is implicit, so this compiles only with Option Strict
        ' off. A caller comparing the result must match the text exactly, for example "True" and
        ' not "true".
        GetTournLocked = TournLocked(iIndex)
    End Function
    ''' <summary>
    ''' The text is converted to Boolean. "True", "False" and numeric text are accepted, and any
    ''' other text throws InvalidCastException.
    ''' </summary>
    Public Sub SetTournLocked(ByVal sTournLocked As String, ByVal iIndex As Integer)
        ' Numeric text converts by value. "1" or "-1" stores True and "0" stores False. Text such
        ' as "Yes" throws before the array is touched, so the old flag stays in place.
        TournLocked(iIndex) = sTournLocked
    End Sub
    ''' <summary>
    ''' NortonList holds indices 0 to 50.
    ''' </summary>
    Public Function GetNortonList(ByVal iIndex As Integer) As Integer
        GetNortonList = NortonList(iIndex)
    End Function
    Public Sub SetNortonList(ByVal iNortonList As Integer, ByVal iIndex As Integer)
        NortonList(iIndex) = iNortonList
    End Sub
    ''' <summary>
    ''' Regions holds indices 0 to 4.
    ''' </summary>
    Public Function GetRegions(ByVal iIndex As Integer) As String
        ' Region names come back exactly as stored, with no trimming. An unset entry returns
        ' Nothing.
        GetRegions = Regions(iIndex)
    End Function
    Public Sub SetRegions(ByVal sRegions As String, ByVal iIndex As Integer)
        Regions(iIndex) = sRegions
    End Sub
    Public Function GetLeagueName() As String
        ' The setter stores the text as given, so padding survives in the field and is removed on
        ' every read. For example, "  My League  " is stored with its spaces, and GetLeagueName
        ' returns "My League".
        GetLeagueName = Trim(LeagueName)
    End Function
    Public Sub SetLeagueName(ByVal sLeagueName As String)
        LeagueName = sLeagueName
    End Sub
    Public Function GetSaveName() As String
        GetSaveName = Trim(SaveName)
    End Function
    Public Sub SetSaveName(ByVal sSaveName As String)
        SaveName = sSaveName
    End Sub
    Public Function GetMainTourn() As String
        ' Trim also turns an unset Nothing into an empty string. Callers can therefore compare the
        ' result with "" without a null check.
        GetMainTourn = Trim(MainTourn)
    End Function
    Public Sub SetMainTourn(ByVal sMainTourn As String)
        MainTourn = sMainTourn
    End Sub
    Public Function GetSecondTourn() As String
        GetSecondTourn = Trim(SecondTourn)
    End Function
    Public Sub SetSecondTourn(ByVal sSecondTourn As String)
        SecondTourn = sSecondTourn
    End Sub
    Public Function GetThirdTourn() As String
        GetThirdTourn = Trim(ThirdTourn)
    End Function
    Public Sub SetThirdTourn(ByVal sThirdTourn As String)
        ThirdTourn = sThirdTourn
    End Sub
    Public Function GetFourthTourn() As String
        GetFourthTourn = Trim(FourthTourn)
    End Function
    Public Sub SetFourthTourn(ByVal sFourthTourn As String)
        FourthTourn = sFourthTourn
    End Sub
    Public Function GetMainTourn16() As String
        GetMainTourn16 = Trim(MainTourn16)
    End Function
    Public Sub SetMainTourn16(ByVal sMainTourn16 As String)
        MainTourn16 = sMainTourn16
    End Sub
    Public Function GetMainTourn8() As String
        GetMainTourn8 = Trim(MainTourn8)
    End Function
    Public Sub SetMainTourn8(ByVal sMainTourn8 As String)
        MainTourn8 = sMainTourn8
    End Sub
    Public Function GetMainTourn4() As String
        GetMainTourn4 = Trim(MainTourn4)
    End Function
    Public Sub SetMainTourn4(ByVal sMainTourn4 As String)
        MainTourn4 = sMainTourn4
    End Sub
    Public Function GetLeagueLogoPath() As String
        GetLeagueLogoPath = Trim(LeagueLogoPath)
    End Function
    Public Sub SetLeagueLogoPath(ByVal sLeagueLogoPath As String)
        ' All six path setters store text unchanged. Each paired getter trims on the way out, so a
        ' path stored with trailing spaces still comes back usable.
        LeagueLogoPath = sLeagueLogoPath
    End Sub
    Public Function GetLogoPath() As String
        GetLogoPath = Trim(LogoPath)
    End Function
    Public Sub SetLogoPath(ByVal sLogoPath As String)
        LogoPath = sLogoPath
    End Sub
    Public Function GetCourtPath() As String
        GetCourtPath = Trim(CourtPath)
    End Function
    Public Sub SetCourtPath(ByVal sCourtPath As String)
        CourtPath = sCourtPath
    End Sub
    Public Function GetPhotoPath() As String
        GetPhotoPath = Trim(PhotoPath)
    End Function
    Public Sub SetPhotoPath(ByVal sPhotoPath As String)
        PhotoPath = sPhotoPath
    End Sub
    Public Function GetCoachPhotoPath() As String
        GetCoachPhotoPath = Trim(CoachPhotoPath)
    End Function
    ''' <summary>
    ''' The parameter is named sPhotoPath, but the value goes only to CoachPhotoPath. PhotoPath is
    ''' set separately through SetPhotoPath.
    ''' </summary>
    Public Sub SetCoachPhotoPath(ByVal sPhotoPath As String)
        CoachPhotoPath = sPhotoPath
    End Sub
    Public Function GetJerseyPath() As String
        GetJerseyPath = Trim(JerseyPath)
    End Function
    Public Sub SetJerseyPath(ByVal sJerseyPath As String)
        JerseyPath = sJerseyPath
    End Sub
    ''' <summary>
    ''' APPoll and WSPoll take a first index of 0 to 25 and a period of 0 to 2. Anything else throws
    ''' IndexOutOfRangeException.
    ''' </summary>
    Public Function GetAPPoll(ByVal iIndex As Integer, ByVal iPeriod As Integer) As Integer
        GetAPPoll = APPoll(iIndex, iPeriod)
    End Function
    ''' <summary>
    ''' The argument order is team value, then index, then period. All three are Integer, so a
    ''' reordered call compiles without warning.
    ''' </summary>
    Public Sub SetAPPoll(ByVal iTeam As Integer, ByVal iIndex As Integer, ByVal iPeriod As Integer)
        ' The first argument becomes the stored value, and the next two pick the cell.
        ' SetAPPoll(5, 0, 1) writes 5 into row 0, period 1, and GetAPPoll(0, 1) then returns 5. An
        ' out-of-range row or period throws before anything is written.
        APPoll(iIndex, iPeriod) = iTeam
    End Sub
    Public Function GetWSPoll(ByVal iIndex As Integer, ByVal iPeriod As Integer) As Integer
        GetWSPoll = WSPoll(iIndex, iPeriod)
    End Function
    Public Sub SetWSPoll(ByVal iTeam As Integer, ByVal iIndex As Integer, ByVal iPeriod As Integer)
        ' WSPoll follows the same layout and argument order as APPoll but is a separate array.
        ' Writing one poll never changes the other.
        WSPoll(iIndex, iPeriod) = iTeam
    End Sub
    ''' <summary>
    ''' The FTP values, including the password, are returned untrimmed, unlike the path getters.
    ''' </summary>
    Public Function GetFTPSite() As String
        ' An unset site returns Nothing rather than an empty string. Callers that build text from
        ' these values must handle Nothing themselves.
        GetFTPSite = FTPSite
    End Function
    Public Sub SetFTPSite(ByVal sFTPSite As String)
        FTPSite = sFTPSite
    End Sub
    Public Function GetFTPUser() As String
        GetFTPUser = FTPUser
    End Function
    Public Sub SetFTPUser(ByVal sFTPUser As String)
        FTPUser = sFTPUser
    End Sub
    Public Function GetFTPPath() As String
        GetFTPPath = FTPPath
    End Function
    Public Sub SetFTPPath(ByVal sFTPPath As String)
        FTPPath = sFTPPath
    End Sub
    Public Function GetFTPPassword() As String
        ' The password is held as a plain String field and returned exactly as set, with the same
        ' Nothing-before-set behaviour as the other FTP getters.
        GetFTPPassword = FTPPassword
    End Function
    Public Sub SetFTPPassword(ByVal sFTPPassword As String)
        FTPPassword = sFTPPassword
    End Sub
End Class
