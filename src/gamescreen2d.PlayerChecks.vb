' Three checks answer questions about the player whose PlayerID equals intPlayer on team index
' intTeam, by scanning that team's roster in mPlayers and mStats from 1 to
' mTeam(intTeam).NumPlayers. Foul trouble weighs the foul count, removal from the game, the half,
' the minutes and the score margin. Tiredness compares current energy with the player's SubOut
' threshold. Position eligibility checks the listed position and depth flags, and can also accept
' neighbouring positions. None of them changes the shared game state they read.
Imports System.Math
Imports ElectricUI

Partial Public Class gamescreen2d
    Inherits BasePageHandler
    Implements ICustomPageBackground

#Region "TYPES"
#End Region

#Region "SUBS COPIED FROM Team.vb to yield player information"
    'request from team.vb
    Public Function IsInFoulTrouble(ByRef intTeam As Object, ByRef intPlayer As Integer) As Boolean

        ' If no roster entry matches intPlayer, intFouls stays 0 and the result stays False.
        IsInFoulTrouble = False
        Dim intFouls As Integer

        For i = 1 To mTeam(intTeam).NumPlayers
            If mPlayers(intTeam, i).PlayerID = intPlayer Then
                intFouls = mStats(intTeam, i).Fouls
                If mPlayers(intTeam, i).IsOutOfGame Then
                    ' A player out of the game counts as having 5 fouls, which always reports foul
                    ' trouble below.
                    intFouls = 5
                End If

            End If
        Next i

        ' bRisked is True unless the team trails by 10 or more, e.g. home 40 and away 50 gives
        ' -10, which is not above -10, so False; any intTeam other than 0 or 1 leaves it False.
        Dim bRisked As Boolean

        'did the team risk it?
        If intTeam = 0 Then
            'home team
            If (mWorking.ScoreHome - mWorking.ScoreAway) > -10 Then
                bRisked = True
            Else
                bRisked = False
            End If
        ElseIf intTeam = 1 Then
            If (mWorking.ScoreAway - mWorking.ScoreHome) > -10 Then
                bRisked = True
            Else
                bRisked = False
            End If
        End If

        'make a guess here (half, minute, # of fouls)
        If intFouls = 5 Then
            IsInFoulTrouble = True
        ElseIf mWorking.Half = 1 And ((mWorking.Minutes > 6) Or (mWorking.Minutes <= 1)) Then
            If intFouls >= 2 Then
                IsInFoulTrouble = True
            End If
        ElseIf mWorking.Half = 1 And mWorking.Minutes <= 6 Then
            If intFouls >= 3 Then
                IsInFoulTrouble = True
            ElseIf intFouls = 2 Then
                If bRisked = True Then
                    IsInFoulTrouble = True
                End If
            End If
        ElseIf mWorking.Half = 2 And mWorking.Minutes > 14 Then
            If intFouls >= 3 Then
                IsInFoulTrouble = True
            End If
        ElseIf mWorking.Half = 2 And mWorking.Minutes > 5 Then
            If intFouls >= 4 Then
                IsInFoulTrouble = True
            End If
        End If

    End Function
    'request from team.vb
    Public Function IsPlayerTired(ByRef intTeam As Object, ByRef intPlayer As Integer) As Boolean

        IsPlayerTired = False

        For i = 1 To mTeam(intTeam).NumPlayers
            If mPlayers(intTeam, i).PlayerID = intPlayer Then
                ' For example, energy 40 with SubOut 45 gives True, and equal values also count as
                ' tired.
                If mPlayers(intTeam, i).Rating_CurrentEnergy <= mPlayers(intTeam, i).SubOut Then
                    IsPlayerTired = True
                End If
            End If
        Next

    End Function
    'request from team.vb
    Public Function CanPlayPosition(ByRef intTeam As Object, ByRef intPlayer As Integer, ByRef intPositionNeeded As Object, ByVal bExpand As Boolean) As Boolean

        ' The result is only ever set to True in the loop, so a qualifying match stays True for
        ' the rest of the scan.
        CanPlayPosition = False

        For i = 1 To mTeam(intTeam).NumPlayers
            If mPlayers(intTeam, i).PlayerID = intPlayer Then
                If mPlayers(intTeam, i).Position = intPositionNeeded Then
                    CanPlayPosition = True
                ElseIf (mPlayers(intTeam, i).DepthPG And intPositionNeeded = 1) Then
                    CanPlayPosition = True
                ElseIf (mPlayers(intTeam, i).DepthSG And intPositionNeeded = 2) Then
                    CanPlayPosition = True
                ElseIf (mPlayers(intTeam, i).DepthSF And intPositionNeeded = 3) Then
                    CanPlayPosition = True
                ElseIf (mPlayers(intTeam, i).DepthPF And intPositionNeeded = 4) Then
                    CanPlayPosition = True
                ElseIf (mPlayers(intTeam, i).DepthC And intPositionNeeded = 5) Then
                    CanPlayPosition = True
                End If
            End If


            'depth positions (do we want to allow adjacent position play?)
            If bExpand And CanPlayPosition = False And mPlayers(intTeam, i).PlayerID = intPlayer Then
                If intPositionNeeded <= 2 Then
                    If mPlayers(intTeam, i).DepthPG Or mPlayers(intTeam, i).DepthSG Or mPlayers(intTeam, i).DepthSF Then
                        CanPlayPosition = True
                    End If
                End If
                If intPositionNeeded = 3 Then
                    If mPlayers(intTeam, i).DepthSG Or mPlayers(intTeam, i).DepthSF Or mPlayers(intTeam, i).DepthPF Then
                        CanPlayPosition = True
                    End If
                End If
                If intPositionNeeded >= 4 Then
                    If mPlayers(intTeam, i).DepthSF Or mPlayers(intTeam, i).DepthPF Or mPlayers(intTeam, i).DepthC Then
                        CanPlayPosition = True
                    End If
                End If
            End If

        Next

    End Function
#End Region

End Class
