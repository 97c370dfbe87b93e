''' <summary>
''' Holds one coach's record (identity, ratings, tactical settings, career totals and contract) plus
''' a list of such records. Names, password and photo file are stored exactly as set and trimmed on
''' every read, so padded values come back without surrounding blanks. The indexed ratings and the
''' pipeline and protege slots sit in fixed private arrays reached only through Get/Set pairs.
''' clsCoachList keeps coaches in a Collection keyed by CoachID, and its Item returns Nothing when a
''' lookup fails rather than raising.
''' </summary>
Public Class clsCoach
    Public CoachID As Integer
    Public UniqueCID As Integer
    Public TeamID As Integer
    Public Level As Integer
    Public IsHuman As Boolean
    Private CoachPassword As String
    Public VactionMode As Boolean
    Private FirstName As String
    Private LastName As String
    Private CoachPhoto As String
    Public CoachStyle As Integer
    Public CoachAge As Integer
    Public CoachExperience As Integer
    ''' <summary>
    ''' Each of the five skill arrays has three slots, indexes 0 through 2; any other index raises
    ''' IndexOutOfRangeException in the matching Get or Set, since none of them checks bounds.
    ''' </summary>
    Private OffSkill(2) As Integer
    Private DefSkill(2) As Integer
    Private DevPlayer(2) As Integer
    Private Scouting(2) As Integer
    Private Recruiting(2) As Integer
    Private Pipeline(50) As Integer
    Public Mentor As Integer
    Private Proteges(100) As Integer
    Public IsProtege As Boolean
    Public AlmaMater As Integer
    Public RecPoints As Integer
    Public ScoutPoints As Integer
    Public DevPoints As Integer
    Public TransOff As Integer
    Public NormalOff As Integer
    Public MainDef As Integer
    Public MainPress As Integer
    Public OffFocus As Integer
    Public OffPace As Integer
    Public Rotation As Integer
    Public PlayerPref As Integer
    Public FullCtD As Integer
    Public ZoneD As Integer
    Public DefIntensity As Integer
    Public CrashDefReb As Integer
    Public CrashOffReb As Integer
    Public Ambition As Integer
    Public Academics As Integer
    Public Discipline As Integer
    Public Integrity As Integer
    Public CurrentRep As Integer
    Public HistoricalRep As Integer
    Public FireRating As Integer
    Public Temper As Integer
    Public Destiny As Integer
    Public CoachWins As Integer
    Public CoachLosses As Integer
    Public ConfChamps As Integer
    Public MainTournAppear As Integer
    Public Sweet16s As Integer
    Public Final4s As Integer
    Public Championships As Integer
    Public SecondTournAppear As Integer
    Public SecondTournChamps As Integer
    Public ThirdTournAppear As Integer
    Public ThirdTournChamps As Integer
    Public FourthTournAppear As Integer
    Public FourthTournChamps As Integer
    Public TwentyWinSeasons As Integer
    Public ConfCOY As Integer
    Public NationalCOY As Integer
    Public AllConfPlayers As Integer
    Public AllAmericanPlayers As Integer
    Public NationalPOYs As Integer
    Public DraftedPlayers As Integer
    Public ContractYears As Integer
    Public ContractPerYear As Integer
    Public CareerEarnings As Integer

    ''' <summary>
    ''' Only reads are trimmed; SetFirstName keeps the raw value, so the stored name may still carry
    ''' blanks.
    ''' </summary>
    Public Function GetFirstName() As String
        GetFirstName = Trim(FirstName)
    End Function
    Public Sub SetFirstName(ByVal sFirstName As String)
        FirstName = sFirstName
    End Sub
    Public Function GetLastName() As String
        GetLastName = Trim(LastName)
    End Function
    Public Sub SetLastName(ByVal sLastName As String)
        LastName = sLastName
    End Sub
    Public Function GetCoachPhoto() As String
        ' Lookup order: a lowercased, trimmed first_last file in the coaches folder wins, with
        ' .jpg before .png, so names "A " and " B" give a_b.jpg. Only when neither exists is the
        ' stored CoachPhoto tried. The result is a name relative to app/disk/graphics/coaches, and
        ' each test relies on Dir returning an empty string for a missing file.
        If Dir(My.Application.Info.DirectoryPath & "/app/disk/graphics/coaches/" & Trim(LCase(FirstName)) & "_" & Trim(LCase(LastName)) & ".jpg") = "" And Dir(My.Application.Info.DirectoryPath & "/app/disk/graphics/coaches/" & Trim(LCase(FirstName)) & "_" & Trim(LCase(LastName)) & ".png") = "" Then
            ' A blank CoachPhoto skips both folder checks, so a coach with no name-matched file
            ' and no stored photo falls through to default.png.
            If Trim(CoachPhoto) = "" OrElse Dir(My.Application.Info.DirectoryPath & "/app/disk/graphics/coaches/" & Trim(CoachPhoto)) = "" Then
                ' The fac prefix is added so the caller can still resolve the returned name
                ' against the coaches folder.
                If Trim(CoachPhoto) = "" OrElse Dir(My.Application.Info.DirectoryPath & "/app/disk/graphics/coaches/fac/" & Trim(CoachPhoto)) = "" Then
                    GetCoachPhoto = "default.png"
                Else
                    GetCoachPhoto = "fac/" & Trim(CoachPhoto)
                End If
            Else
                GetCoachPhoto = Trim(CoachPhoto)
            End If
        ElseIf Dir(My.Application.Info.DirectoryPath & "/app/disk/graphics/coaches/" & Trim(LCase(FirstName)) & "_" & Trim(LCase(LastName)) & ".jpg") = "" Then
            GetCoachPhoto = Trim(LCase(FirstName)) & "_" & Trim(LCase(LastName)) & ".png"
        Else
            GetCoachPhoto = Trim(LCase(FirstName)) & "_" & Trim(LCase(LastName)) & ".jpg"
        End If
    End Function
    Public Sub SetCoachPhoto(ByVal sPhoto As String)
        CoachPhoto = sPhoto
    End Sub
    Public Function GetCoachPassword() As String
        GetCoachPassword = Trim(CoachPassword)
    End Function
    Public Sub SetCoachPassword(ByVal sCoachPassword As String)
        CoachPassword = sCoachPassword
    End Sub
    Public Function GetOffSkill(ByVal iIndex As Integer) As Integer
        GetOffSkill = OffSkill(iIndex)
    End Function
    ''' <summary>
    ''' Value comes first and slot second; every indexed setter in these classes uses that order.
    ''' </summary>
    Public Sub SetOffSkill(ByVal iOffSkill As Integer, ByVal iIndex As Integer)
        OffSkill(iIndex) = iOffSkill
    End Sub
    Public Function GetDefSkill(ByVal iIndex As Integer) As Integer
        GetDefSkill = DefSkill(iIndex)
    End Function
    Public Sub SetDefSkill(ByVal iDefSkill As Integer, ByVal iIndex As Integer)
        DefSkill(iIndex) = iDefSkill
    End Sub
    Public Function GetScouting(ByVal iIndex As Integer) As Integer
        GetScouting = Scouting(iIndex)
    End Function
    Public Sub SetScouting(ByVal iScouting As Integer, ByVal iIndex As Integer)
        Scouting(iIndex) = iScouting
    End Sub
    Public Function GetRecruiting(ByVal iIndex As Integer) As Integer
        GetRecruiting = Recruiting(iIndex)
    End Function
    Public Sub SetRecruiting(ByVal iRecruiting As Integer, ByVal iIndex As Integer)
        Recruiting(iIndex) = iRecruiting
    End Sub
    Public Function GetDevPlayer(ByVal iIndex As Integer) As Integer
        GetDevPlayer = DevPlayer(iIndex)
    End Function
    Public Sub SetDevPlayer(ByVal iDevPlayer As Integer, ByVal iIndex As Integer)
        DevPlayer(iIndex) = iDevPlayer
    End Sub
    Public Function GetProteges(ByVal iIndex As Integer) As Integer
        GetProteges = Proteges(iIndex)
    End Function
    Public Sub SetProteges(ByVal iProteges As Integer, ByVal iIndex As Integer)
        Proteges(iIndex) = iProteges
    End Sub
    Public Function GetPipeline(ByVal iIndex As Integer) As Integer
        GetPipeline = Pipeline(iIndex)
    End Function
    Public Sub SetPipeline(ByVal iPipeline As Integer, ByVal iIndex As Integer)
        Pipeline(iIndex) = iPipeline
    End Sub
End Class

Public Class clsCoachList
    Private mcolCoaches As New Collection
    Default Public ReadOnly Property Item(Index As Object) As clsCoach
        Get
        ' Collection treats an Integer index as a 1-based position and a String as a key, so
        ' finding a coach by CoachID needs the ID passed as a string; either way a miss jumps to
        ' UhOh and yields Nothing.
        On Error GoTo UhOh
        Item = mcolCoaches.Item(Index)
        Exit Property
UhOh:
        Item = Nothing
        End Get
    End Property
    Public Sub Add(ByVal oCoach As clsCoach)
        ' CoachID becomes the string key; a second coach with the same ID raises, since Collection
        ' keys must be unique.
        mcolCoaches.Add(oCoach, oCoach.CoachID)
    End Sub
    Public Function Count() As Integer
        Count = mcolCoaches.Count
    End Function
    ''' <summary>
    ''' Unlike Item, this has no error trap, so an absent key or out-of-range position raises.
    ''' </summary>
    Public Sub Delete(Index As Object)
        mcolCoaches.Remove(Index)
    End Sub
End Class
