Partial Public Class gamescreen

    ' Side indices into mTeam and mCoach: the home team is 0 and the away team 1.
    Private Const homeind As Integer = 0
    Private Const awayind As Integer = 1

End Class
