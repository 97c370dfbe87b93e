''' <summary>
''' Holds team statistics and team records in fixed arrays behind getter and setter pairs, and wraps
''' each kind in a keyed Collection list. clsTeamRecordInd keeps 18 record slots, reached either by
''' raw index through the Binary methods or by stat name through GetRecordIndex; both routes address
''' the same arrays. clsTeamStat keeps season totals for a team and its opponents, plus lineup
''' tables. Each list class stores its entries under CStr of their TeamID and returns Nothing when a
''' lookup fails.
''' </summary>
Public Class clsTeamRecordInd
    Public ID As Integer
    ''' <summary>
    ''' With upper bound 17, each array has slots 0 through 17. GetRecordIndex uses 1 to 17 for
    ''' named records and 0 for any unrecognised name.
    ''' </summary>
    Private FirstName(17) As String
    Private LastName(17) As String
    Private dValue(17) As Double
    Private iTeam(17) As Integer
    Private iYear(17) As Integer
    Private iOpp(17) As Integer
    Private iHome(17) As Integer

    ''' <summary>
    ''' The Binary methods take the slot number directly, so index i is the same slot that
    ''' GetRecordIndex returns for a name, e.g. 10 for "Points".
    ''' </summary>
    Public Sub BinarySetHome(i As Integer, iRHome As Integer)
        iHome(i) = iRHome
    End Sub
    Public Function BinaryGetHome(i As Integer) As Integer
        BinaryGetHome = iHome(i)
    End Function
    Public Sub BinarySetOpp(i As Integer, iROpp As Integer)
        iOpp(i) = iROpp
    End Sub
    Public Function BinaryGetOpp(i As Integer) As Integer
        BinaryGetOpp = iOpp(i)
    End Function
    Public Sub BinarySetYear(i As Integer, iRYear As Integer)
        iYear(i) = iRYear
    End Sub
    Public Function BinaryGetYear(i As Integer) As Integer
        BinaryGetYear = iYear(i)
    End Function
    Public Sub BinarySetTeam(i As Integer, iRTeam As Integer)
        iTeam(i) = iRTeam
    End Sub
    Public Function BinaryGetTeam(i As Integer) As Integer
        BinaryGetTeam = iTeam(i)
    End Function
    Public Sub BinarySetValue(i As Integer, dRValue As Double)
        dValue(i) = dRValue
    End Sub
    Public Function BinaryGetValue(i As Integer) As Double
        BinaryGetValue = dValue(i)
    End Function
    Public Sub BinarySetFName(i As Integer, sFName As String)
        FirstName(i) = sFName
    End Sub
    Public Function BinaryGetFName(i As Integer) As String
        BinaryGetFName = FirstName(i)
    End Function
    Public Sub BinarySetLName(i As Integer, sLName As String)
        LastName(i) = sLName
    End Sub
    Public Function BinaryGetLName(i As Integer) As String
        BinaryGetLName = LastName(i)
    End Function
    ''' <summary>
    ''' Named accessors resolve the slot through GetRecordIndex on every call. A name outside the
    ''' list reads or writes slot 0 instead of raising an error.
    ''' </summary>
    Public Sub SetRecordHome(sRecord As String, iRHome As Integer)
        iHome(GetRecordIndex(sRecord)) = iRHome
    End Sub
    Public Function GetRecordHome(sRecord As String) As Integer
        GetRecordHome = iHome(GetRecordIndex(sRecord))
    End Function
    Public Sub SetRecordOpp(sRecord As String, iROpp As Integer)
        iOpp(GetRecordIndex(sRecord)) = iROpp
    End Sub
    Public Function GetRecordOpp(sRecord As String) As Integer
        GetRecordOpp = iOpp(GetRecordIndex(sRecord))
    End Function
    Public Sub SetRecordTeam(sRecord As String, iRTeam As Integer)
        iTeam(GetRecordIndex(sRecord)) = iRTeam
    End Sub
    Public Function GetRecordTeam(sRecord As String) As Integer
        GetRecordTeam = iTeam(GetRecordIndex(sRecord))
    End Function
    Public Sub SetRecordYear(sRecord As String, iRYear As Integer)
        iYear(GetRecordIndex(sRecord)) = iRYear
    End Sub
    Public Function GetRecordYear(sRecord As String) As Integer
        GetRecordYear = iYear(GetRecordIndex(sRecord))
    End Function
    Public Sub SetRecordValue(sRecord As String, dRValue As Double)
        dValue(GetRecordIndex(sRecord)) = dRValue
    End Sub
    Public Function GetRecordValue(sRecord As String) As Double
        GetRecordValue = dValue(GetRecordIndex(sRecord))
    End Function
    Public Sub SetRecordFirstName(sRecord As String, sFirstName As String)
        FirstName(GetRecordIndex(sRecord)) = sFirstName
    End Sub
    Public Function GetRecordFirstName(sRecord As String) As String
        GetRecordFirstName = FirstName(GetRecordIndex(sRecord))
    End Function
    Public Sub SetRecordLastName(sRecord As String, sLastName As String)
        LastName(GetRecordIndex(sRecord)) = sLastName
    End Sub
    Public Function GetRecordLastName(sRecord As String) As String
        GetRecordLastName = LastName(GetRecordIndex(sRecord))
    End Function
    Public Function GetRecordFullName(sRecord As String) As String
        ' Trims each stored part and joins the two with a single space.
        GetRecordFullName = Trim(FirstName(GetRecordIndex(sRecord))) & " " & Trim(LastName(GetRecordIndex(sRecord)))
    End Function
    Public Function GetRecordIndex(sRecord As String) As Integer
        ' Starts at 0, so a name that matches no branch falls back to slot 0.
        GetRecordIndex = 0
        If sRecord = "FGM" Then
            GetRecordIndex = 1
        ElseIf sRecord = "FGA" Then
            GetRecordIndex = 2
        ElseIf sRecord = "FTM" Then
            GetRecordIndex = 3
        ElseIf sRecord = "FTA" Then
            GetRecordIndex = 4
        ElseIf sRecord = "3PM" Then
            GetRecordIndex = 5
        ElseIf sRecord = "3PA" Then
            GetRecordIndex = 6
        ElseIf sRecord = "FG%" Then
            GetRecordIndex = 7
        ElseIf sRecord = "FT%" Then
            GetRecordIndex = 8
        ElseIf sRecord = "3P%" Then
            GetRecordIndex = 9
        ElseIf sRecord = "Points" Then
            GetRecordIndex = 10
        ElseIf sRecord = "Assists" Then
            GetRecordIndex = 11
        ElseIf sRecord = "Rebounds" Then
            GetRecordIndex = 12
        ElseIf sRecord = "Steals" Then
            GetRecordIndex = 13
        ElseIf sRecord = "Blocks" Then
            GetRecordIndex = 14
        ElseIf sRecord = "DoubleDoubles" Then
            GetRecordIndex = 15
        ElseIf sRecord = "TripleDoubles" Then
            GetRecordIndex = 16
        ElseIf sRecord = "Games" Then
            GetRecordIndex = 17
        End If
    End Function
End Class
Public Class clsTeamRecordList
    Private mcolTeams As Collection

    Public Sub New()
        mcolTeams = New Collection
    End Sub
    ''' <summary>
    ''' Under On Error GoTo, any failed Collection lookup, such as an unknown key or an out-of-range
    ''' position, jumps to L0 and returns Nothing, so callers must check for Nothing.
    ''' </summary>
    Default Public ReadOnly Property Item(Index As Object) As clsTeamRecord
        Get
        On Error GoTo L0
        ' A String Index is matched against the TeamID keys, while a numeric Index is taken as a
        ' 1-based position in insertion order. Pass CStr(TeamID) to look up by team.
        Item = mcolTeams.Item(Index)
        Exit Property
L0:
        Item = Nothing
        End Get
    End Property
    Public Sub Add(oTeams As clsTeamRecord)
        ' Collection.Add raises an error when the key is already present, so each TeamID can be
        ' added only once.
        mcolTeams.Add(oTeams, CStr(oTeams.TeamID))
    End Sub
    Public Function Count() As Integer
        Count = mcolTeams.Count
    End Function
    Public Sub Delete(Index As Object)
        ' Remove has no error handler here, so deleting a missing key or position raises an error.
        mcolTeams.Remove(Index)
    End Sub
End Class
Public Class clsTeamStat
    Public TeamID As Integer
    Private TeamName As String
    Public TeamG As Integer
    Public TeamFGA As Integer
    Public TeamFGM As Integer
    Public TeamFTA As Integer
    Public TeamFTM As Integer
    Public TeamFG3PA As Integer
    Public TeamFG3PM As Integer
    Public TeamPoints As Integer
    Public TeamAssists As Integer
    Public TeamDefRebounds As Integer
    Public TeamOffRebounds As Integer
    Public TeamSteals As Integer
    Public TeamBlocks As Integer
    Public TeamTurnovers As Integer

    Public OpponentFGA As Integer
    Public OpponentFGM As Integer
    Public OpponentFTA As Integer
    Public OpponentFTM As Integer
    Public OpponentFG3PA As Integer
    Public OpponentFG3PM As Integer
    Public OpponentPoints As Integer
    Public OpponentAssists As Integer
    Public OpponentDefRebounds As Integer
    Public OpponentOffRebounds As Integer
    Public OpponentSteals As Integer
    Public OpponentBlocks As Integer
    Public OpponentTurnovers As Integer
    ''' <summary>
    ''' The lineup tables are indexed (position 0 to 5, combo 0 to 500) and (stat 0 to 22, combo 0
    ''' to 500).
    ''' </summary>
    Private LineupCombo(5, 500) As Integer
    Private LineupStat(22, 500) As Long
    ''' <summary>
    ''' The name is stored as given and trimmed only when it is read.
    ''' </summary>
    Public Function GetTeamName() As String
        GetTeamName = Trim(TeamName)
    End Function
    Public Sub SetTeamName(sTeamName As String)
        TeamName = sTeamName
    End Sub
    Public Function GetLineupCombo(iPos As Integer, iCombo As Integer) As Integer
        GetLineupCombo = LineupCombo(iPos, iCombo)
    End Function
    ''' <summary>
    ''' The setters take the value first and the indexes after it.
    ''' </summary>
    Public Sub SetLineupCombo(iPlayer As Integer, iPos As Integer, iCombo As Integer)
        LineupCombo(iPos, iCombo) = iPlayer
    End Sub
    ''' <summary>
    ''' LineupStat holds Long values but this getter returns Integer, so stored values must fit the
    ''' Integer range.
    ''' </summary>
    Public Function GetLineupStat(iIndex As Integer, iCombo As Integer) As Integer
        GetLineupStat = LineupStat(iIndex, iCombo)
    End Function
    Public Sub SetLineupStat(iStat As Integer, iIndex As Integer, iCombo As Integer)
        LineupStat(iIndex, iCombo) = iStat
    End Sub
End Class
Public Class clsTeamStatsList
    Private mcolTeamStats As Collection

    Public Sub New()
        mcolTeamStats = New Collection
    End Sub
    ''' <summary>
    ''' Works like clsTeamRecordList.Item: it returns Nothing on any failed lookup, and a string
    ''' Index is a TeamID key.
    ''' </summary>
    Default Public ReadOnly Property Item(Index As Object) As clsTeamStat
        Get
        On Error GoTo L0
        Item = mcolTeamStats.Item(Index)
        Exit Property
L0:
        Item = Nothing
        End Get
    End Property
    Public Sub Add(oTeamStat As clsTeamStat)
        ' Keyed by CStr(TeamID), so stats for a given team can be added only once.
        mcolTeamStats.Add(oTeamStat, CStr(oTeamStat.TeamID))
    End Sub
    Public Function Count() As Integer
        Count = mcolTeamStats.Count
    End Function
    Public Sub Delete(Index As Object)
        mcolTeamStats.Remove(Index)
    End Sub
End Class
