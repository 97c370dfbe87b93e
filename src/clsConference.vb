''' <summary>
''' Holds one conference's settings, its display strings and its member team slots, plus a list of
''' conferences. String fields are stored as set and trimmed on read. Division names and team IDs
''' live in fixed arrays reached by index through Get/Set pairs that take the value first and the
''' slot second. clsConferenceList keys conferences by ConferenceID.
''' </summary>
Public Class clsConference
    Public ConferenceID As Integer
    Public NumTeams As Integer
    Public ConfTourn As Boolean
    Public NumInTourn As Integer
    Public Prestige As Integer
    Public NumDiv As Integer
    ''' <summary>
    ''' Three division names, indexes 0 to 2; any other index raises.
    ''' </summary>
    Private DivName(2) As String
    Private ConfType As String
    Private TournType As String
    Private ConfName As String
    Private ConfAbbrev As String
    Private LogoPath As String
    ''' <summary>
    ''' Nineteen team slots, indexes 0 to 18; nothing here ties NumTeams to how many slots are
    ''' filled.
    ''' </summary>
    Private Teams(18) As Integer

    Public Function GetConfType() As String
        GetConfType = Trim(ConfType)
    End Function
    Public Sub SetConfType(ByVal sConfType As String)
        ConfType = sConfType
    End Sub
    Public Function GetTournType() As String
        GetTournType = Trim(TournType)
    End Function
    Public Sub SetTournType(ByVal sTournType As String)
        TournType = sTournType
    End Sub
    Public Function GetConfName() As String
        GetConfName = Trim(ConfName)
    End Function
    Public Sub SetConfName(ByVal sConfName As String)
        ConfName = sConfName
    End Sub
    Public Function GetConfAbbrev() As String
        GetConfAbbrev = Trim(ConfAbbrev)
    End Function
    Public Sub SetConfAbbrev(ByVal sConfAbbrev As String)
        ConfAbbrev = sConfAbbrev
    End Sub
    Public Function GetLogoPath() As String
        GetLogoPath = Trim(LogoPath)
    End Function
    Public Sub SetLogoPath(ByVal sLogoPath As String)
        LogoPath = sLogoPath
    End Sub
    Public Function GetTeams(ByVal iIndex As Integer) As Integer
        GetTeams = Teams(iIndex)
    End Function
    Public Sub SetTeams(ByVal iTeams As Integer, ByVal iIndex As Integer)
        Teams(iIndex) = iTeams
    End Sub
    Public Function GetDivName(ByVal iIndex As Integer) As String
        GetDivName = Trim(DivName(iIndex))
    End Function
    Public Sub SetDivName(ByVal sDivName As String, ByVal iIndex As Integer)
        DivName(iIndex) = sDivName
    End Sub
End Class
Public Class clsConferenceList
    Private mcolConferences As New Collection
    Default Public ReadOnly Property Item(Index As Object) As clsConference
        Get
        On Error GoTo UhOh
        Item = mcolConferences.Item(Index)
        Exit Property
UhOh:
        Item = Nothing
        End Get
    End Property
    Public Sub Add(ByVal oConference As clsConference)
        ' The ID becomes a string key, so a duplicate ConferenceID raises. Looking up by ID
        ' through Item needs a string, because an Integer is read as a 1-based position.
        mcolConferences.Add(oConference, oConference.ConferenceID)
    End Sub
    Public Function Count() As Integer
        Count = mcolConferences.Count
    End Function
    Public Sub Delete(Index As Object)
        mcolConferences.Remove(Index)
    End Sub
End Class
