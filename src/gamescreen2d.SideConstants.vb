Partial Public Class gamescreen2d

    ' Possession and mInGame side values: the home team is 0 and the away team 1.
    Private Const HomeTeam As Integer = 0
    Private Const AwayTeam As Integer = 1

End Class
