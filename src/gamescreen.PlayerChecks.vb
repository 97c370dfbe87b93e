' Answers per-player questions the game screen needs while a game runs: a fixed placement value
' for each of sixteen spots given the half, team and possession, and yes/no checks for whether a
' player is already in the five-man lineup, in foul trouble, tired, or able to cover a position.
' The player checks share one pattern: they scan roster slots 1 to mTeam(team).NumPlayers of
' mPlayers for the matching PlayerID and read that slot, with mStats indexed the same way for
' fouls. Shared state is read through the class members intLineup, mTeam, mPlayers, mStats and
' mWorking. None of these routines writes to that state or to their ByRef arguments, so they can
' be called in any order.
Imports System.Data.SQLite
Imports System.Drawing.Printing
Imports ElectricUI

Partial Public Class gamescreen
    Inherits BasePageHandler
    Implements ICustomPageBackground

    ''' <summary>
    ''' Picks the value from one of four 16-entry tables, first by half, team and possession, then
    ''' by spot. In half 1, Team 0 with Possession 0 gives the first table and Team 0 with any other
    ''' possession gives the second. Any other team with Possession 1 gives the third table, and the
    ''' rest get the fourth. In any other half the same tables are reached with Team 1 in place of
    ''' Team 0. So Half 2, Team 1, Possession 1, spot 4 returns 536, just as Half 1, Team 0,
    ''' Possession 0, spot 4 does. The result comes back as a boxed Integer.
    ''' </summary>
    Function GetTopCord(ByRef Half As Integer, ByRef spot As Integer, ByRef Team As Integer, ByRef Possession As Integer) As Object

        'the way this will work is I will get settings for X & Y for each location depending on if it is home or away in the 1st Half
        'if it is a tip, just show JB on other so use the other settings for him.
        Dim X As Object = 0

        ' Any Half value other than 1, not only 2, falls to the Else branch below.
        If Half = 1 Then
            If Team = 0 Then 'Home team has possession
                ' Possession is tested against 0 here but against 1 in the other-team branch. So
                ' for Team and Possession each 0 or 1, the first or third table is used when the
                ' two are equal, and the second or fourth when they differ.
                If Possession = 0 Then
                    If spot = 1 Then 'PG
                        X = 292
                    ElseIf spot = 2 Then 'OG
                        X = 476
                    ElseIf spot = 3 Then 'SF
                        X = 128
                    ElseIf spot = 4 Then 'PF
                        X = 536
                    ElseIf spot = 5 Then 'C
                        X = 62
                    ElseIf spot = 6 Then 'BH
                        X = 452
                    ElseIf spot = 7 Then 'OP
                        X = 140
                    ElseIf spot = 8 Then 'BS
                        X = 454
                    ElseIf spot = 9 Then 'OM
                        X = 134
                    ElseIf spot = 10 Then 'PE
                        X = 372
                    ElseIf spot = 11 Then 'PH
                        X = 216
                    ElseIf spot = 12 Then 'PS
                        X = 390
                    ElseIf spot = 13 Then 'Pm
                        X = 200
                    ElseIf spot = 14 Then 'TW
                        X = 302
                    ElseIf spot = 15 Then 'TE
                        X = 300
                    ElseIf spot = 16 Then 'Ball
                        X = 302
                    End If
                Else
                    If spot = 1 Then 'PG
                        X = 304
                    ElseIf spot = 2 Then 'OG
                        X = 148
                    ElseIf spot = 3 Then 'SF
                        X = 454
                    ElseIf spot = 4 Then 'PF
                        X = 106
                    ElseIf spot = 5 Then 'C
                        X = 504
                    ElseIf spot = 6 Then 'BH
                        X = 170
                    ElseIf spot = 7 Then 'OP
                        X = 442
                    ElseIf spot = 8 Then 'BS
                        X = 190
                    ElseIf spot = 9 Then 'OM
                        X = 434
                    ElseIf spot = 10 Then 'PE
                        X = 238
                    ElseIf spot = 11 Then 'PH
                        X = 378
                    ElseIf spot = 12 Then 'PS
                        X = 236
                    ElseIf spot = 13 Then 'Pm
                        X = 382
                    ElseIf spot = 14 Then 'TW
                        X = 302
                    ElseIf spot = 15 Then 'TE
                        X = 306
                    ElseIf spot = 16 Then 'Ball
                        X = 302
                    End If
                End If
            Else
                ' This table is the first table mirrored around 302: every entry is 604 minus its
                ' counterpart, so PG 312 pairs with 292 and C 542 pairs with 62. The fourth table
                ' below mirrors the second table the same way.
                If Possession = 1 Then
                    If spot = 1 Then 'PG
                        X = 312
                    ElseIf spot = 2 Then 'OG
                        X = 128
                    ElseIf spot = 3 Then 'SF
                        X = 476
                    ElseIf spot = 4 Then 'PF
                        X = 68
                    ElseIf spot = 5 Then 'C
                        X = 542
                    ElseIf spot = 6 Then 'BH
                        X = 152
                    ElseIf spot = 7 Then 'OP
                        X = 464
                    ElseIf spot = 8 Then 'BS
                        X = 150
                    ElseIf spot = 9 Then 'OM
                        X = 470
                    ElseIf spot = 10 Then 'PE
                        X = 232
                    ElseIf spot = 11 Then 'PH
                        X = 388
                    ElseIf spot = 12 Then 'PS
                        X = 214
                    ElseIf spot = 13 Then 'Pm
                        X = 404
                    ElseIf spot = 14 Then 'TW
                        X = 302
                    ElseIf spot = 15 Then 'TE
                        X = 304
                    ElseIf spot = 16 Then 'Ball
                        X = 302
                    End If
                Else
                    If spot = 1 Then 'PG
                        X = 300
                    ElseIf spot = 2 Then 'OG
                        X = 456
                    ElseIf spot = 3 Then 'SF
                        X = 150
                    ElseIf spot = 4 Then 'PF
                        X = 498
                    ElseIf spot = 5 Then 'C
                        X = 100
                    ElseIf spot = 6 Then 'BH
                        X = 434
                    ElseIf spot = 7 Then 'OP
                        X = 162
                    ElseIf spot = 8 Then 'BS
                        X = 414
                    ElseIf spot = 9 Then 'OM
                        X = 170
                    ElseIf spot = 10 Then 'PE
                        X = 366
                    ElseIf spot = 11 Then 'PH
                        X = 226
                    ElseIf spot = 12 Then 'PS
                        X = 368
                    ElseIf spot = 13 Then 'Pm
                        X = 222
                    ElseIf spot = 14 Then 'TW
                        X = 302
                    ElseIf spot = 15 Then 'TE
                        X = 298
                    ElseIf spot = 16 Then 'Ball
                        X = 302
                    End If
                End If
            End If
        Else
            ' These two tables repeat the first half's first two tables value for value, reached
            ' now with Team 1 instead of Team 0.
            If Team = 1 Then 'Home team has possession
                If Possession = 1 Then
                    If spot = 1 Then 'PG
                        X = 292
                    ElseIf spot = 2 Then 'OG
                        X = 476
                    ElseIf spot = 3 Then 'SF
                        X = 128
                    ElseIf spot = 4 Then 'PF
                        X = 536
                    ElseIf spot = 5 Then 'C
                        X = 62
                    ElseIf spot = 6 Then 'BH
                        X = 452
                    ElseIf spot = 7 Then 'OP
                        X = 140
                    ElseIf spot = 8 Then 'BS
                        X = 454
                    ElseIf spot = 9 Then 'OM
                        X = 134
                    ElseIf spot = 10 Then 'PE
                        X = 372
                    ElseIf spot = 11 Then 'PH
                        X = 216
                    ElseIf spot = 12 Then 'PS
                        X = 390
                    ElseIf spot = 13 Then 'Pm
                        X = 200
                    ElseIf spot = 14 Then 'TW
                        X = 302
                    ElseIf spot = 15 Then 'TE
                        X = 300
                    ElseIf spot = 16 Then 'Ball
                        X = 302
                    End If
                Else
                    If spot = 1 Then 'PG
                        X = 304
                    ElseIf spot = 2 Then 'OG
                        X = 148
                    ElseIf spot = 3 Then 'SF
                        X = 454
                    ElseIf spot = 4 Then 'PF
                        X = 106
                    ElseIf spot = 5 Then 'C
                        X = 504
                    ElseIf spot = 6 Then 'BH
                        X = 170
                    ElseIf spot = 7 Then 'OP
                        X = 442
                    ElseIf spot = 8 Then 'BS
                        X = 190
                    ElseIf spot = 9 Then 'OM
                        X = 434
                    ElseIf spot = 10 Then 'PE
                        X = 238
                    ElseIf spot = 11 Then 'PH
                        X = 378
                    ElseIf spot = 12 Then 'PS
                        X = 236
                    ElseIf spot = 13 Then 'Pm
                        X = 382
                    ElseIf spot = 14 Then 'TW
                        X = 302
                    ElseIf spot = 15 Then 'TE
                        X = 306
                    ElseIf spot = 16 Then 'Ball
                        X = 302
                    End If
                End If
            Else
                ' Team 0, or any value other than 1, gets the mirrored tables in this half, with
                ' Possession 0 here playing the role Possession 1 had in the first half.
                If Possession = 0 Then
                    If spot = 1 Then 'PG
                        X = 312
                    ElseIf spot = 2 Then 'OG
                        X = 128
                    ElseIf spot = 3 Then 'SF
                        X = 476
                    ElseIf spot = 4 Then 'PF
                        X = 68
                    ElseIf spot = 5 Then 'C
                        X = 542
                    ElseIf spot = 6 Then 'BH
                        X = 152
                    ElseIf spot = 7 Then 'OP
                        X = 464
                    ElseIf spot = 8 Then 'BS
                        X = 150
                    ElseIf spot = 9 Then 'OM
                        X = 470
                    ElseIf spot = 10 Then 'PE
                        X = 232
                    ElseIf spot = 11 Then 'PH
                        X = 388
                    ElseIf spot = 12 Then 'PS
                        X = 214
                    ElseIf spot = 13 Then 'Pm
                        X = 404
                    ElseIf spot = 14 Then 'TW
                        X = 302
                    ElseIf spot = 15 Then 'TE
                        X = 304
                    ElseIf spot = 16 Then 'Ball
                        X = 302
                    End If
                Else
                    If spot = 1 Then 'PG
                        X = 300
                    ElseIf spot = 2 Then 'OG
                        X = 456
                    ElseIf spot = 3 Then 'SF
                        X = 150
                    ElseIf spot = 4 Then 'PF
                        X = 498
                    ElseIf spot = 5 Then 'C
                        X = 100
                    ElseIf spot = 6 Then 'BH
                        X = 434
                    ElseIf spot = 7 Then 'OP
                        X = 162
                    ElseIf spot = 8 Then 'BS
                        X = 414
                    ElseIf spot = 9 Then 'OM
                        X = 170
                    ElseIf spot = 10 Then 'PE
                        X = 366
                    ElseIf spot = 11 Then 'PH
                        X = 226
                    ElseIf spot = 12 Then 'PS
                        X = 368
                    ElseIf spot = 13 Then 'Pm
                        X = 222
                    ElseIf spot = 14 Then 'TW
                        X = 302
                    ElseIf spot = 15 Then 'TE
                        X = 298
                    ElseIf spot = 16 Then 'Ball
                        X = 302
                    End If
                End If
            End If
        End If
        ' Spots outside 1 to 16 leave X at its starting 0. Spots 14 and 16 are 302 in every table,
        ' so only the other fourteen spots change with half, team and possession.
        Return X
    End Function

    ''' <summary>
    ''' Returns True when intPlayer matches any of lineup slots 1 to 5 for intTeam; slot 0 is never
    ''' checked. All five slots are scanned even after a hit, and an ID found in no slot returns
    ''' False.
    ''' </summary>
    Function IsInGameAlready(ByRef intTeam As Integer, ByRef intPlayer As Integer) As Boolean
        Dim bInGame As Boolean = False

        For i As Integer = 1 To 5
            If intPlayer = intLineup(intTeam, i) Then
                bInGame = True
            End If
        Next

        Return bInGame
    End Function

    ''' <summary>
    ''' Returns True when the player's foul count reaches the threshold for the current game time
    ''' held in mWorking. Exactly 5 fouls, or being out of the game, always counts. In half 1, 2 or
    ''' more fouls count when Minutes is above 6 or at most 1, and 3 or more otherwise. In half 2, 3
    ''' or more count when Minutes is above 14, and 4 or more when it is above 5. With Half 2 and
    ''' Minutes at most 5, or any other Half value, only the 5-foul case returns True.
    ''' </summary>
    Function IsInFoulTrouble(ByVal intTeam As Integer, ByVal intPlayer As Integer) As Boolean
        Dim bFoulTrouble As Boolean = False
        Dim intFouls As Integer

        ' If the ID is not on the roster, intFouls keeps its default 0, which is below every
        ' threshold, so the result is False. If the ID appears more than once, the last matching
        ' slot wins.
        For i As Integer = 1 To mTeam(intTeam).NumPlayers
            If mPlayers(intTeam, i).PlayerID = intPlayer Then
                intFouls = mStats(intTeam, i).Fouls
                ' Setting the count to 5 routes an out-of-game player into the first branch below,
                ' whatever fouls are recorded.
                If mPlayers(intTeam, i).IsOutOfGame Then intFouls = 5
            End If
        Next

        If intFouls = 5 Then
            bFoulTrouble = True
        ElseIf mWorking.Half = 1 And (mWorking.Minutes > 6 Or mWorking.Minutes <= 1) Then
            ' Example: in half 1 with 2 fouls, Minutes 8 returns True here, while Minutes 4 falls
            ' to the next branch, where 3 fouls are needed, and returns False.
            If intFouls >= 2 Then
                bFoulTrouble = True
            End If
        ElseIf mWorking.Half = 1 And mWorking.Minutes <= 6 Then
            ' Reached only when Minutes is above 1, since values of 1 or less were taken by the
            ' branch above.
            If intFouls >= 3 Then
                bFoulTrouble = True
            End If
        ElseIf mWorking.Half = 2 And mWorking.Minutes > 14 Then
            If intFouls >= 3 Then
                bFoulTrouble = True
            End If
        ElseIf mWorking.Half = 2 And mWorking.Minutes > 5 Then
            ' Reached only for Minutes above 5 and at most 14, because higher values took the
            ' branch above.
            If intFouls >= 4 Then
                bFoulTrouble = True
            End If
        End If

        Return bFoulTrouble
    End Function

    ''' <summary>
    ''' Returns True when the player's Rating_CurrentEnergy has fallen to or below that player's own
    ''' SubOut level, so equal values count as tired. For example, energy 40 against SubOut 40
    ''' returns True and 41 returns False. An ID not found on the roster returns False.
    ''' </summary>
    Function IsPlayerTired(ByRef intTeam As Integer, ByRef intPlayer As Integer) As Boolean
        Dim bIsTired As Boolean = False

        For i As Integer = 1 To mTeam(intTeam).NumPlayers
            If mPlayers(intTeam, i).PlayerID = intPlayer Then
                If mPlayers(intTeam, i).Rating_CurrentEnergy <= mPlayers(intTeam, i).SubOut Then
                    bIsTired = True
                End If
            End If
        Next

        Return bIsTired
    End Function

    ''' <summary>
    ''' Decides whether a player may fill positions 1 to 5, which map in turn to the DepthPG,
    ''' DepthSG, DepthSF, DepthPF and DepthC flags. The strict check passes on the player's listed
    ''' Position or on the Depth flag for that exact position. When bExpand is True and the strict
    ''' check fails, neighbouring positions are also accepted. An ID not on the roster returns
    ''' False.
    ''' </summary>
    Function CanPlayPosition(ByRef intTeam As Integer, ByRef intPlayer As Integer, ByRef intPositionNeeded As Integer, ByVal bExpand As Boolean) As Boolean
        Dim bCan As Boolean = False
        For i As Integer = 1 To mTeam(intTeam).NumPlayers
            If mPlayers(intTeam, i).PlayerID = intPlayer Then
                If mPlayers(intTeam, i).Position = intPositionNeeded Then
                    bCan = True
                ElseIf mPlayers(intTeam, i).DepthPG And intPositionNeeded = 1 Then
                    bCan = True
                ElseIf mPlayers(intTeam, i).DepthSG And intPositionNeeded = 2 Then
                    bCan = True
                ElseIf mPlayers(intTeam, i).DepthSF And intPositionNeeded = 3 Then
                    bCan = True
                ElseIf mPlayers(intTeam, i).DepthPF And intPositionNeeded = 4 Then
                    bCan = True
                ElseIf mPlayers(intTeam, i).DepthC And intPositionNeeded = 5 Then
                    bCan = True
                End If
                ' The expanded check accepts flags from a three-position window: PG, SG or SF for
                ' positions up to 2; SG, SF or PF for 3; and SF, PF or C for 4 and above. Example:
                ' a player with only DepthC set passes for position 4 when expanding, but not for
                ' 3.
                If bExpand And bCan = False Then
                    If intPositionNeeded <= 2 Then
                        If mPlayers(intTeam, i).DepthPG Or mPlayers(intTeam, i).DepthSG Or mPlayers(intTeam, i).DepthSF Then
                            bCan = True
                        End If
                    End If
                    If intPositionNeeded = 3 Then
                        If mPlayers(intTeam, i).DepthSG Or mPlayers(intTeam, i).DepthSF Or mPlayers(intTeam, i).DepthPF Then
                            bCan = True
                        End If
                    End If
                    If intPositionNeeded >= 4 Then
                        If mPlayers(intTeam, i).DepthSF Or mPlayers(intTeam, i).DepthPF Or mPlayers(intTeam, i).DepthC Then
                            bCan = True
                        End If
                    End If
                End If
            End If

        Next
        ' bCan is never reset inside the loop, so once any matching roster slot qualifies, the
        ' result stays True.
        Return bCan
    End Function


End Class
