' Tests whether a jersey number is free on a team by comparing it with the jersey of each current
' player on that team.
Option Strict On
Option Explicit On

Imports EVVITO.modGlobals

Module modJerseyCheck

    Public Function JerseyCheck(ByVal iTeam As Integer, ByVal iJersey As Integer) As Boolean

        'iJersey = -1 -> uniform doesn't show jersey color, return true (available)
        JerseyCheck = True
        For iCntr As Integer = 1 To TeamList.Item(iTeam).NumPlayers
            With PlayerList.Item(TeamList.Item(iTeam).GetCurrentPlayers(iCntr))
                ' Any match makes the result False; the loop keeps running, but the result stays
                ' False.
                If .JerseyNum = iJersey Then JerseyCheck = False
            End With

        Next iCntr

    End Function

    Public Function InitialJerseyCheck(ByVal iTeam As Integer, ByVal iJersey As Integer, ByVal iPlayer As Integer) As Boolean

        InitialJerseyCheck = True
        For iCntr As Integer = 1 To TeamList.Item(iTeam).NumPlayers
            With PlayerList.Item(TeamList.Item(iTeam).GetCurrentPlayers(iCntr))
                ' A match with the player being checked is ignored, so keeping one's own number
                ' counts as available.
                If .JerseyNum = iJersey And Not (.PlayerID = iPlayer) Then InitialJerseyCheck = False
                ' A requested -1 returns False whenever the team has at least one current player.
                If iJersey = -1 Then InitialJerseyCheck = False
            End With

        Next iCntr

    End Function

End Module
