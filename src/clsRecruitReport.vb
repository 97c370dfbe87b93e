''' <summary>
''' Holds one report, identified by ReportID, as three parallel arrays whose shared slot index ties
''' a player to its rank and credits; each getter or setter touches one slot.
''' </summary>
Public Class clsRecruitReport

    Public ReportID As Integer
    ''' <summary>
    ''' An upper bound of 200 gives 201 slots, indexes 0 to 200; any other index raises
    ''' IndexOutOfRangeException.
    ''' </summary>
    Private Player(200) As Integer
    Private Rank(200) As Integer
    Private Credits(200) As Integer

    Public Function GetPlayer(iIndex As Integer) As Integer
        Dim iPlayer As Integer
        iPlayer = Player(iIndex)
        GetPlayer = iPlayer
    End Function

    ''' <summary>
    ''' The value comes before the index in every setter here.
    ''' </summary>
    Public Sub SetPlayer(iPlayer As Integer, iIndex As Integer)
        Player(iIndex) = iPlayer
    End Sub

    Public Function GetRank(iIndex As Integer) As Integer
        Dim iRank As Integer
        iRank = Rank(iIndex)
        GetRank = iRank
    End Function

    Public Sub SetRank(iRank As Integer, iIndex As Integer)
        Rank(iIndex) = iRank
    End Sub

    Public Function GetCredits(iIndex As Integer) As Integer
        Dim iCredits As Integer
        iCredits = Credits(iIndex)
        GetCredits = iCredits
    End Function

    Public Sub SetCredits(iCredits As Integer, iIndex As Integer)
        Credits(iIndex) = iCredits
    End Sub

End Class
