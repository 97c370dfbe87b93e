''' <summary>
''' One scheduled game. Home and Visitor members form matching pairs, so code that swaps sides has
''' to swap every pair, including the Inc arrays.
''' </summary>
Public Class clsSchedule
    Public GameDate As Integer
    Public Home As Integer
    Public GameNo As Integer
    Public Visitor As Integer
    Public Locked As Boolean
    ''' <summary>
    ''' Nothing in this class keeps HomeScore equal to HomeH1 + HomeH2 + HomeOT, or VisitorScore
    ''' equal to its parts; callers set each field separately.
    ''' </summary>
    Public HomeScore As Integer
    Public VisitorScore As Integer
    Public Attendance As Integer
    Public POTG As Integer
    Public Tournament As Boolean
    Public TournamentNumber As Integer
    Public Region As Integer
    Public HomeSeed As Integer
    Public VisitorSeed As Integer
    Public HomeRank As Integer
    Public VisitorRank As Integer
    Public PlayWatch As Boolean
    Public HomeHighPointsPlayer As Integer
    Public HomeHighPoints As Integer
    Public HomeHighAssistsPlayer As Integer
    Public HomeHighAssists As Integer
    Public HomeHighReboundsPlayer As Integer
    Public HomeHighRebounds As Integer
    Public VisitorHighPointsPlayer As Integer
    Public VisitorHighPoints As Integer
    Public VisitorHighAssistsPlayer As Integer
    Public VisitorHighAssists As Integer
    Public VisitorHighReboundsPlayer As Integer
    Public VisitorHighRebounds As Integer
    Public HomeH1 As Integer
    Public HomeH2 As Integer
    Public HomeOT As Integer
    Public VisitorH1 As Integer
    Public VisitorH2 As Integer
    Public VisitorOT As Integer
    ''' <summary>
    ''' Eleven slots, indices 0 to 10. Any other index raises IndexOutOfRangeException in the
    ''' accessors.
    ''' </summary>
    Private HomeInc(10) As Integer
    ''' <summary>
    ''' VisitorInc has the same eleven slots as HomeInc, so one index addresses matching slots on
    ''' both sides.
    ''' </summary>
    Private VisitorInc(10) As Integer
    ''' <summary>
    ''' LeadChanges and Ties are single game totals with no Home or Visitor form, so swapping sides
    ''' leaves them as they are.
    ''' </summary>
    Public LeadChanges As Integer
    Public Ties As Integer
    Public HomePointsInPaint As Integer
    Public HomeSecondChancePoints As Integer
    Public HomeFastBreakPoints As Integer
    Public HomeBiggestLead As Integer
    Public VisitorPointsInPaint As Integer
    Public VisitorSecondChancePoints As Integer
    Public VisitorFastBreakPoints As Integer
    Public VisitorBiggestLead As Integer

    ''' <summary>
    ''' Returns 0 for any slot never set, since Integer array slots start at 0.
    ''' </summary>
    Public Function GetHomeInc(iIndex As Integer) As Integer
        Dim iHomeInc As Integer
        iHomeInc = HomeInc(iIndex)
        GetHomeInc = iHomeInc
    End Function

    ''' <summary>
    ''' Value first, index second: SetHomeInc(12, 3) stores 12 in slot 3, while SetHomeInc(3, 12)
    ''' raises because 12 is past slot 10.
    ''' </summary>
    Public Sub SetHomeInc(iHomeInc As Integer, iIndex As Integer)
        HomeInc(iIndex) = iHomeInc
    End Sub

    Public Function GetVisitorInc(iIndex As Integer) As Integer
        Dim iVisitorInc As Integer
        iVisitorInc = VisitorInc(iIndex)
        GetVisitorInc = iVisitorInc
    End Function

    ''' <summary>
    ''' Same argument order as SetHomeInc; a swapped call with both numbers between 0 and 10 writes
    ''' the wrong slot without raising.
    ''' </summary>
    Public Sub SetVisitorInc(iVisitorInc As Integer, iIndex As Integer)
        VisitorInc(iIndex) = iVisitorInc
    End Sub

End Class
