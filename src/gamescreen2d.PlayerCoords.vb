' Picks random left and top coordinates for a numbered spot from 1 to 16, and checks whether a
' player number is already in a team's lineup. GetLeftCord and GetTopCord choose between the same
' two layouts using the same tests on Half, Team and Possession, so one argument set always lands
' in matching tables in both. They share state through the iOrigLeftCoord field. For spots 2, 3, 6
' and 7, GetLeftCord stores a base value there and GetTopCord derives the top from it, so
' GetLeftCord must run first for the same spot and arguments. IsInGameAlready is independent and
' only reads the first five lineup slots of one team.
Partial Public Class gamescreen2d
    Inherits ElectricUI.BasePageHandler
    Implements ElectricUI.ICustomPageBackground

    ''' <summary>
    ''' Returns a boxed left coordinate for one spot. The four ByRef arguments are only read, never
    ''' written. Spots outside 1 to 16 fall through every branch and return 0. Spots 2, 3, 6 and 7
    ''' also overwrite iOrigLeftCoord, which the next GetTopCord call for that spot reads. The other
    ''' spots leave it holding whatever an earlier call stored.
    ''' </summary>
    Function GetLeftCord(ByRef Half As Integer,
                         ByRef spot As Integer,
                         ByRef Team As Integer,
                         ByRef Possession As Integer) As Object
        ' Default result for a spot no branch matches; every other path assigns over it.
        GetLeftCord = 0
        ' Holds the drawn base value before jitter is added, so the base can be copied to
        ' iOrigLeftCoord unchanged.
        Dim i As Integer
        ' Lineup of players (1 to 5) in yellow and blue half
        If Half = 1 Then ' Yellow Half
            'User holds possession
            If Team = 0 Then 'User is yellow
                ' Team 0 with Possession 0 uses the high-left table. Any other Possession value
                ' for Team 0 goes to the Else below, not to the Possession 1 branch further down.
                If Possession = 0 Then
                    ' Every bound in both tables has 12 subtracted, so this draw is
                    ' RandomRange(873, 993). Changing the offset means changing every line in all
                    ' eight copies.
                    If spot = 1 Then ' Outfield LM
                        GetLeftCord = RandomRange(885 - 12, 1005 - 12)
                    ElseIf spot = 2 Then ' Outfield CM1
                        ' Spot 2 is drawn in two steps. A base comes from RandomRange(882, 1047),
                        ' then a second draw from RandomRange(0, 85) is added. For example, a base
                        ' of 900 gives a left of 900 plus that jitter.
                        i = RandomRange(894 - 12, 1059 - 12)
                        ' Only the base reaches iOrigLeftCoord. GetTopCord maps this base onto a
                        ' line, so the top follows the base while the left gets the extra jitter
                        ' on top.
                        iOrigLeftCoord = i
                        GetLeftCord = iOrigLeftCoord + RandomRange(0, 85)
                    ElseIf spot = 3 Then ' Outfield CM1
                        ' Spot 3 in the high table has a base width of 94 (888 to 982) and jitter
                        ' of 50. This pairs with spot 2 in the low table, which has the same
                        ' widths.
                        i = RandomRange(900 - 12, 994 - 12)
                        iOrigLeftCoord = i
                        GetLeftCord = iOrigLeftCoord + RandomRange(0, 50)
                    ElseIf spot = 4 Then 'RM
                        ' Single-draw spots, such as this one and spots 1, 5 and 8 to 16, do not
                        ' touch iOrigLeftCoord.
                        GetLeftCord = RandomRange(1207 - 12, 1377 - 12)
                    ElseIf spot = 5 Then 'RW
                        GetLeftCord = RandomRange(1084 - 12, 1184 - 12)
                    ElseIf spot = 6 Then 'FW
                        ' Spot 6 uses base RandomRange(1000, 1140) plus jitter RandomRange(0, 70).
                        ' Its widths match spot 7 in the low table.
                        i = RandomRange(1012 - 12, 1152 - 12)
                        iOrigLeftCoord = i
                        GetLeftCord = iOrigLeftCoord + RandomRange(0, 70)
                    ElseIf spot = 7 Then 'FW
                        ' Spot 7 uses base RandomRange(964, 1064) plus jitter RandomRange(0, 50).
                        ' Its widths match spot 6 in the low table.
                        i = RandomRange(976 - 12, 1076 - 12)
                        iOrigLeftCoord = i
                        GetLeftCord = iOrigLeftCoord + RandomRange(0, 50)
                    ElseIf spot = 8 Then 'C
                        GetLeftCord = RandomRange(1229 - 12, 1324 - 12)
                    ElseIf spot = 9 Then 'W
                        GetLeftCord = RandomRange(1099 - 12, 1172 - 12)
                    ElseIf spot = 10 Then '2T
                        GetLeftCord = RandomRange(1093 - 12, 1195 - 12)
                    ElseIf spot = 11 Then '2T
                        GetLeftCord = RandomRange(1051 - 12, 1138 - 12)
                    ElseIf spot = 12 Then 'LW
                        GetLeftCord = RandomRange(1204 - 12, 1263 - 12)
                    ElseIf spot = 13 Then 'N/A
                        ' Spot 13 still gets a real range here despite its label, so it is placed
                        ' like any other spot.
                        GetLeftCord = RandomRange(1137 - 12, 1177 - 12)
                    ElseIf spot = 14 Then '1T
                        GetLeftCord = RandomRange(977 - 12, 1067 - 12)
                    ElseIf spot = 15 Then '3T
                        GetLeftCord = RandomRange(1091 - 12, 1166 - 12)
                    ElseIf spot = 16 Then '3T
                        GetLeftCord = RandomRange(1162 - 12, 1202 - 12)
                    End If
                Else
                    ' Outfield LM
                    If spot = 1 Then
                        ' The low-left table starts here. After the 12 shift its values lie
                        ' roughly between 116 and 612, well left of the high table's 865 to 1365.
                        GetLeftCord = RandomRange(567 - 12, 624 - 12)
                    ElseIf spot = 2 Then ' Outfield CM1
                        ' The low table swaps the two-step widths between spots. Spot 2 here has a
                        ' base width of 94 with jitter 50, which is what spot 3 has in the high
                        ' table.
                        i = RandomRange(465 - 12, 559 - 12)
                        iOrigLeftCoord = i
                        GetLeftCord = iOrigLeftCoord + RandomRange(0, 50)
                    ElseIf spot = 3 Then ' Outfield CM1
                        ' Spot 3 here has a base width of 165 with jitter 85, matching spot 2 in
                        ' the high table.
                        i = RandomRange(367 - 12, 532 - 12)
                        iOrigLeftCoord = i
                        GetLeftCord = iOrigLeftCoord + RandomRange(0, 85)
                    ElseIf spot = 4 Then 'RM
                        GetLeftCord = RandomRange(321 - 12, 421 - 12)
                    ElseIf spot = 5 Then 'RW
                        GetLeftCord = RandomRange(128 - 12, 298 - 12)
                    ElseIf spot = 6 Then 'FW
                        ' Spot 6 here has a base width of 100 with jitter 50, matching spot 7 in
                        ' the high table.
                        i = RandomRange(402 - 12, 502 - 12)
                        iOrigLeftCoord = i
                        GetLeftCord = iOrigLeftCoord + RandomRange(0, 50)
                    ElseIf spot = 7 Then 'FW
                        ' Spot 7 here has a base width of 140 with jitter 70, matching spot 6 in
                        ' the high table.
                        i = RandomRange(307 - 12, 447 - 12)
                        iOrigLeftCoord = i
                        GetLeftCord = iOrigLeftCoord + RandomRange(0, 70)
                    ElseIf spot = 8 Then 'C
                        GetLeftCord = RandomRange(323 - 12, 396 - 12)
                    ElseIf spot = 9 Then 'W
                        GetLeftCord = RandomRange(201 - 12, 296 - 12)
                    ElseIf spot = 10 Then '2T
                        GetLeftCord = RandomRange(380 - 12, 467 - 12)
                    ElseIf spot = 11 Then '2T
                        GetLeftCord = RandomRange(323 - 12, 425 - 12)
                    ElseIf spot = 12 Then 'LW
                        GetLeftCord = RandomRange(317 - 12, 357 - 12)
                    ElseIf spot = 13 Then 'N/A
                        GetLeftCord = RandomRange(251 - 12, 310 - 12)
                    ElseIf spot = 14 Then '1T
                        GetLeftCord = RandomRange(457 - 12, 547 - 12)
                    ElseIf spot = 15 Then '3T
                        GetLeftCord = RandomRange(352 - 12, 427 - 12)
                    ElseIf spot = 16 Then '3T
                        GetLeftCord = RandomRange(292 - 12, 332 - 12)
                    End If
                End If
            ElseIf Possession = 1 Then
                'User does not hold possession so team is blue
                If spot = 1 Then
                    ' This branch is reached only when Team is not 0 and Possession is 1. It is a
                    ' line-for-line copy of the low-left table above, so edits must be made to
                    ' every copy.
                    GetLeftCord = RandomRange(567 - 12, 624 - 12)
                ElseIf spot = 2 Then ' Outfield CM1
                    i = RandomRange(465 - 12, 559 - 12)
                    iOrigLeftCoord = i
                    GetLeftCord = iOrigLeftCoord + RandomRange(0, 50)
                ElseIf spot = 3 Then ' Outfield CM1
                    i = RandomRange(367 - 12, 532 - 12)
                    iOrigLeftCoord = i
                    GetLeftCord = iOrigLeftCoord + RandomRange(0, 85)
                ElseIf spot = 4 Then 'RM
                    GetLeftCord = RandomRange(321 - 12, 421 - 12)
                ElseIf spot = 5 Then 'RW
                    GetLeftCord = RandomRange(128 - 12, 298 - 12)
                ElseIf spot = 6 Then 'FW
                    i = RandomRange(402 - 12, 502 - 12)
                    iOrigLeftCoord = i
                    GetLeftCord = iOrigLeftCoord + RandomRange(0, 50)
                ElseIf spot = 7 Then 'FW
                    i = RandomRange(307 - 12, 447 - 12)
                    iOrigLeftCoord = i
                    GetLeftCord = iOrigLeftCoord + RandomRange(0, 70)
                ElseIf spot = 8 Then 'C
                    GetLeftCord = RandomRange(323 - 12, 396 - 12)
                ElseIf spot = 9 Then 'W
                    GetLeftCord = RandomRange(201 - 12, 296 - 12)
                ElseIf spot = 10 Then '2T
                    GetLeftCord = RandomRange(380 - 12, 467 - 12)
                ElseIf spot = 11 Then '2T
                    GetLeftCord = RandomRange(323 - 12, 425 - 12)
                ElseIf spot = 12 Then 'LW
                    GetLeftCord = RandomRange(317 - 12, 357 - 12)
                ElseIf spot = 13 Then 'N/A
                    GetLeftCord = RandomRange(251 - 12, 310 - 12)
                ElseIf spot = 14 Then '1T
                    GetLeftCord = RandomRange(457 - 12, 547 - 12)
                ElseIf spot = 15 Then '3T
                    GetLeftCord = RandomRange(352 - 12, 427 - 12)
                ElseIf spot = 16 Then '3T
                    GetLeftCord = RandomRange(292 - 12, 332 - 12)
                End If
            Else
                ' Team is not 0 and Possession is not 1, which includes values other than 0, so
                ' the high-left table is used. It is an exact copy of the first table.
                If spot = 1 Then
                    GetLeftCord = RandomRange(885 - 12, 1005 - 12)
                ElseIf spot = 2 Then ' Outfield CM1
                    ' As in the first table, the base goes to iOrigLeftCoord and the
                    ' RandomRange(0, 85) jitter is added only to the returned left.
                    i = RandomRange(894 - 12, 1059 - 12)
                    iOrigLeftCoord = i
                    GetLeftCord = iOrigLeftCoord + RandomRange(0, 85)
                ElseIf spot = 3 Then ' Outfield CM1
                    i = RandomRange(900 - 12, 994 - 12)
                    iOrigLeftCoord = i
                    GetLeftCord = iOrigLeftCoord + RandomRange(0, 50)
                ElseIf spot = 4 Then 'RM
                    GetLeftCord = RandomRange(1207 - 12, 1377 - 12)
                ElseIf spot = 5 Then 'RW
                    GetLeftCord = RandomRange(1084 - 12, 1184 - 12)
                ElseIf spot = 6 Then 'FW
                    i = RandomRange(1012 - 12, 1152 - 12)
                    iOrigLeftCoord = i
                    GetLeftCord = iOrigLeftCoord + RandomRange(0, 70)
                ElseIf spot = 7 Then 'FW
                    i = RandomRange(976 - 12, 1076 - 12)
                    iOrigLeftCoord = i
                    GetLeftCord = iOrigLeftCoord + RandomRange(0, 50)
                ElseIf spot = 8 Then 'C
                    GetLeftCord = RandomRange(1229 - 12, 1324 - 12)
                ElseIf spot = 9 Then 'W
                    GetLeftCord = RandomRange(1099 - 12, 1172 - 12)
                ElseIf spot = 10 Then '2T
                    GetLeftCord = RandomRange(1093 - 12, 1195 - 12)
                ElseIf spot = 11 Then '2T
                    GetLeftCord = RandomRange(1051 - 12, 1138 - 12)
                ElseIf spot = 12 Then 'LW
                    GetLeftCord = RandomRange(1204 - 12, 1263 - 12)
                ElseIf spot = 13 Then 'N/A
                    GetLeftCord = RandomRange(1137 - 12, 1177 - 12)
                ElseIf spot = 14 Then '1T
                    GetLeftCord = RandomRange(977 - 12, 1067 - 12)
                ElseIf spot = 15 Then '3T
                    GetLeftCord = RandomRange(1091 - 12, 1166 - 12)
                ElseIf spot = 16 Then '3T
                    GetLeftCord = RandomRange(1162 - 12, 1202 - 12)
                End If
            End If
        Else 'blue half
            ' In the second half the team that is tested flips from 0 to 1, and each outcome keeps
            ' the same table pairing as in the first half.
            If Team = 1 Then 'If player isblue
                If Possession = 1 Then 'If blue holds possession
                    ' Team 1 with Possession 1 takes the high-left table, again copied verbatim.
                    If spot = 1 Then ' Outfield LM
                        GetLeftCord = RandomRange(885 - 12, 1005 - 12)
                    ElseIf spot = 2 Then ' Outfield CM1
                        i = RandomRange(894 - 12, 1059 - 12)
                        iOrigLeftCoord = i
                        GetLeftCord = iOrigLeftCoord + RandomRange(0, 85)
                    ElseIf spot = 3 Then ' Outfield CM1
                        i = RandomRange(900 - 12, 994 - 12)
                        iOrigLeftCoord = i
                        GetLeftCord = iOrigLeftCoord + RandomRange(0, 50)
                    ElseIf spot = 4 Then 'RM
                        GetLeftCord = RandomRange(1207 - 12, 1377 - 12)
                    ElseIf spot = 5 Then 'RW
                        GetLeftCord = RandomRange(1084 - 12, 1184 - 12)
                    ElseIf spot = 6 Then 'FW
                        i = RandomRange(1012 - 12, 1152 - 12)
                        iOrigLeftCoord = i
                        GetLeftCord = iOrigLeftCoord + RandomRange(0, 70)
                    ElseIf spot = 7 Then 'FW
                        i = RandomRange(976 - 12, 1076 - 12)
                        iOrigLeftCoord = i
                        GetLeftCord = iOrigLeftCoord + RandomRange(0, 50)
                    ElseIf spot = 8 Then 'C
                        GetLeftCord = RandomRange(1229 - 12, 1324 - 12)
                    ElseIf spot = 9 Then 'W
                        GetLeftCord = RandomRange(1099 - 12, 1172 - 12)
                    ElseIf spot = 10 Then '2T
                        GetLeftCord = RandomRange(1093 - 12, 1195 - 12)
                    ElseIf spot = 11 Then '2T
                        GetLeftCord = RandomRange(1051 - 12, 1138 - 12)
                    ElseIf spot = 12 Then 'LW
                        GetLeftCord = RandomRange(1204 - 12, 1263 - 12)
                    ElseIf spot = 13 Then 'N/A
                        GetLeftCord = RandomRange(1137 - 12, 1177 - 12)
                    ElseIf spot = 14 Then '1T
                        GetLeftCord = RandomRange(977 - 12, 1067 - 12)
                    ElseIf spot = 15 Then '3T
                        GetLeftCord = RandomRange(1091 - 12, 1166 - 12)
                    ElseIf spot = 16 Then '3T
                        GetLeftCord = RandomRange(1162 - 12, 1202 - 12)
                    End If
                Else ' if player is blue and does not have possession
                    ' Team 1 with any Possession other than 1 takes the low-left table.
                    If spot = 1 Then ' Outfield LM
                        GetLeftCord = RandomRange(567 - 12, 624 - 12)
                    ElseIf spot = 2 Then ' Outfield CM1
                        i = RandomRange(465 - 12, 559 - 12)
                        iOrigLeftCoord = i
                        GetLeftCord = iOrigLeftCoord + RandomRange(0, 50)
                    ElseIf spot = 3 Then ' Outfield CM1
                        i = RandomRange(367 - 12, 532 - 12)
                        iOrigLeftCoord = i
                        GetLeftCord = iOrigLeftCoord + RandomRange(0, 85)
                    ElseIf spot = 4 Then 'RM
                        GetLeftCord = RandomRange(321 - 12, 421 - 12)
                    ElseIf spot = 5 Then 'RW
                        GetLeftCord = RandomRange(128 - 12, 298 - 12)
                    ElseIf spot = 6 Then 'FW
                        i = RandomRange(402 - 12, 502 - 12)
                        iOrigLeftCoord = i
                        GetLeftCord = iOrigLeftCoord + RandomRange(0, 50)
                    ElseIf spot = 7 Then 'FW
                        i = RandomRange(307 - 12, 447 - 12)
                        iOrigLeftCoord = i
                        GetLeftCord = iOrigLeftCoord + RandomRange(0, 70)
                    ElseIf spot = 8 Then 'C
                        GetLeftCord = RandomRange(323 - 12, 396 - 12)
                    ElseIf spot = 9 Then 'W
                        GetLeftCord = RandomRange(201 - 12, 296 - 12)
                    ElseIf spot = 10 Then '2T
                        GetLeftCord = RandomRange(380 - 12, 467 - 12)
                    ElseIf spot = 11 Then '2T
                        GetLeftCord = RandomRange(323 - 12, 425 - 12)
                    ElseIf spot = 12 Then 'LW
                        GetLeftCord = RandomRange(317 - 12, 357 - 12)
                    ElseIf spot = 13 Then 'N/A
                        GetLeftCord = RandomRange(251 - 12, 310 - 12)
                    ElseIf spot = 14 Then '1T
                        GetLeftCord = RandomRange(457 - 12, 547 - 12)
                    ElseIf spot = 15 Then '3T
                        GetLeftCord = RandomRange(352 - 12, 427 - 12)
                    ElseIf spot = 16 Then '3T
                        GetLeftCord = RandomRange(292 - 12, 332 - 12)
                    End If
                End If
            Else ' if player is not blue
                If Possession = 0 Then 'if user does not hold possession
                    ' Team other than 1 with Possession 0 takes the low-left table.
                    If spot = 1 Then ' Outfield LM
                        GetLeftCord = RandomRange(567 - 12, 624 - 12)
                    ElseIf spot = 2 Then ' Outfield CM1
                        i = RandomRange(465 - 12, 559 - 12)
                        iOrigLeftCoord = i
                        GetLeftCord = iOrigLeftCoord + RandomRange(0, 50)
                    ElseIf spot = 3 Then ' Outfield CM1
                        i = RandomRange(367 - 12, 532 - 12)
                        iOrigLeftCoord = i
                        GetLeftCord = iOrigLeftCoord + RandomRange(0, 85)
                    ElseIf spot = 4 Then 'RM
                        GetLeftCord = RandomRange(321 - 12, 421 - 12)
                    ElseIf spot = 5 Then 'RW
                        GetLeftCord = RandomRange(128 - 12, 298 - 12)
                    ElseIf spot = 6 Then 'FW
                        i = RandomRange(402 - 12, 502 - 12)
                        iOrigLeftCoord = i
                        GetLeftCord = iOrigLeftCoord + RandomRange(0, 50)
                    ElseIf spot = 7 Then 'FW
                        i = RandomRange(307 - 12, 447 - 12)
                        iOrigLeftCoord = i
                        GetLeftCord = iOrigLeftCoord + RandomRange(0, 70)
                    ElseIf spot = 8 Then 'C
                        GetLeftCord = RandomRange(323 - 12, 396 - 12)
                    ElseIf spot = 9 Then 'W
                        GetLeftCord = RandomRange(201 - 12, 296 - 12)
                    ElseIf spot = 10 Then '2T
                        GetLeftCord = RandomRange(380 - 12, 467 - 12)
                    ElseIf spot = 11 Then '2T
                        GetLeftCord = RandomRange(323 - 12, 425 - 12)
                    ElseIf spot = 12 Then 'LW
                        GetLeftCord = RandomRange(317 - 12, 357 - 12)
                    ElseIf spot = 13 Then 'N/A
                        GetLeftCord = RandomRange(251 - 12, 310 - 12)
                    ElseIf spot = 14 Then '1T
                        GetLeftCord = RandomRange(457 - 12, 547 - 12)
                    ElseIf spot = 15 Then '3T
                        GetLeftCord = RandomRange(352 - 12, 427 - 12)
                    ElseIf spot = 16 Then '3T
                        GetLeftCord = RandomRange(292 - 12, 332 - 12)
                    End If
                Else ' if user holds possession
                    ' Team other than 1 with Possession other than 0 takes the high-left table.
                    ' This is the last of the four high copies, and all four must stay in step
                    ' with the four A-layout copies in GetTopCord.
                    If spot = 1 Then ' Outfield LM
                        GetLeftCord = RandomRange(885 - 12, 1005 - 12)
                    ElseIf spot = 2 Then ' Outfield CM1
                        ' This copy also stores the unjittered base, so a following GetTopCord
                        ' call in the matching branch reads a base drawn from 882 to 1047.
                        i = RandomRange(894 - 12, 1059 - 12)
                        iOrigLeftCoord = i
                        GetLeftCord = iOrigLeftCoord + RandomRange(0, 85)
                    ElseIf spot = 3 Then ' Outfield CM1
                        i = RandomRange(900 - 12, 994 - 12)
                        iOrigLeftCoord = i
                        GetLeftCord = iOrigLeftCoord + RandomRange(0, 50)
                    ElseIf spot = 4 Then 'RM
                        GetLeftCord = RandomRange(1207 - 12, 1377 - 12)
                    ElseIf spot = 5 Then 'RW
                        GetLeftCord = RandomRange(1084 - 12, 1184 - 12)
                    ElseIf spot = 6 Then 'FW
                        i = RandomRange(1012 - 12, 1152 - 12)
                        iOrigLeftCoord = i
                        GetLeftCord = iOrigLeftCoord + RandomRange(0, 70)
                    ElseIf spot = 7 Then 'FW
                        i = RandomRange(976 - 12, 1076 - 12)
                        iOrigLeftCoord = i
                        GetLeftCord = iOrigLeftCoord + RandomRange(0, 50)
                    ElseIf spot = 8 Then 'C
                        GetLeftCord = RandomRange(1229 - 12, 1324 - 12)
                    ElseIf spot = 9 Then 'W
                        GetLeftCord = RandomRange(1099 - 12, 1172 - 12)
                    ElseIf spot = 10 Then '2T
                        GetLeftCord = RandomRange(1093 - 12, 1195 - 12)
                    ElseIf spot = 11 Then '2T
                        GetLeftCord = RandomRange(1051 - 12, 1138 - 12)
                    ElseIf spot = 12 Then 'LW
                        GetLeftCord = RandomRange(1204 - 12, 1263 - 12)
                    ElseIf spot = 13 Then 'N/A
                        GetLeftCord = RandomRange(1137 - 12, 1177 - 12)
                    ElseIf spot = 14 Then '1T
                        GetLeftCord = RandomRange(977 - 12, 1067 - 12)
                    ElseIf spot = 15 Then '3T
                        GetLeftCord = RandomRange(1091 - 12, 1166 - 12)
                    ElseIf spot = 16 Then '3T
                        GetLeftCord = RandomRange(1162 - 12, 1202 - 12)
                    End If
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Returns a boxed top coordinate for one spot, shifted up by 69 at the end. It uses the same
    ''' branch tests as GetLeftCord, so the A layout here pairs with the high-left table and the B
    ''' layout with the low-left table. Spots 2, 3, 6 and 7 read iOrigLeftCoord instead of drawing
    ''' randomly, so GetLeftCord must be called first with the same arguments. Otherwise the top
    ''' comes from a stale or mismatched base.
    ''' </summary>
    Function GetTopCord(ByRef Half As Integer,
                        ByRef spot As Integer,
                        ByRef Team As Integer,
                        ByRef Possession As Integer) As Object
        ' A spot outside 1 to 16 keeps this 0, and the final subtraction turns it into -69.
        GetTopCord = 0
        ' Lineup of players (1 to 5) in yellow and blue half
        If Half = 1 Then ' Yellow Half
            'User holds possession
            If Team = 0 Then 'User is yellow
                If Possession = 0 Then
                    If spot = 1 Then ' Outfield LM
                        ' Spot 1 uses the same band, 275 to 405, in both layouts. Only its left
                        ' differs between them.
                        GetTopCord = RandomRange(275, 405)
                    ElseIf spot = 2 Then ' Outfield CM1
                        ' Int floors the line value, and the result is reflected about 417 as 2 ×
                        ' 417 − Int(line). For a base of 1000, the line gives −781 + 1106.56 =
                        ' 325.56, Int gives 325, and the top is 417 + 92 = 509 (440 after the
                        ' −69). Near the low end of the base range the two terms almost cancel and
                        ' the top stays near 417. Int on a Double returns a Double, so these
                        ' formula spots return a boxed Double.
                        GetTopCord = 417 + (417 - Int(-0.781 * iOrigLeftCoord + 1106.56))
                    ElseIf spot = 3 Then ' Outfield CM1
                        ' The top falls as the base grows. A base of 888 gives 699.03 − 431.03 =
                        ' 268.0, so Int gives 268 and the top is 268. A base of 982 gives 342.0,
                        ' so Int gives 342 and the top is 268 − 74 = 194.
                        GetTopCord = 268 + (268 - Int(0.7872 * iOrigLeftCoord - 431.03))
                    ElseIf spot = 4 Then 'RM
                        ' Spots 4 and 5 hold opposite bands: 544 to 568 here and 191 to 203 for
                        ' spot 5. The B layout swaps them.
                        GetTopCord = RandomRange(544, 568)
                    ElseIf spot = 5 Then 'RW
                        GetTopCord = RandomRange(191, 203)
                    ElseIf spot = 6 Then 'FW
                        ' A base of 1000 gives −714 + 1119.29 = 405.29, Int gives 405, and the top
                        ' is 405. A base of 1140 gives 305.33, so Int gives 305 and the top is
                        ' 505.
                        GetTopCord = 405 + (405 - Int(-0.714 * iOrigLeftCoord + 1119.29))
                    ElseIf spot = 7 Then 'FW
                        ' A base of 1000 gives 700 − 395.8 = 304.2, Int gives 304, and the top is
                        ' 279 − 25 = 254.
                        GetTopCord = 279 + (279 - Int(0.7 * iOrigLeftCoord - 395.8))
                    ElseIf spot = 8 Then 'C
                        ' Spots 8 and 9, 10 and 11, and 12 and 13 each swap their bands between
                        ' the A and B layouts. Spots 14, 15 and 16 keep the same bands in both.
                        GetTopCord = RandomRange(448, 528)
                    ElseIf spot = 9 Then 'W
                        GetTopCord = RandomRange(208, 248)
                    ElseIf spot = 10 Then '2T
                        GetTopCord = RandomRange(392, 427)
                    ElseIf spot = 11 Then '2T
                        GetTopCord = RandomRange(262, 292)
                    ElseIf spot = 12 Then 'LW
                        GetTopCord = RandomRange(370, 440)
                    ElseIf spot = 13 Then 'N/A
                        GetTopCord = RandomRange(250, 305)
                    ElseIf spot = 14 Then '1T
                        GetTopCord = RandomRange(297, 383)
                    ElseIf spot = 15 Then '3T
                        GetTopCord = RandomRange(291, 381)
                    ElseIf spot = 16 Then '3T
                        GetTopCord = RandomRange(313, 366)
                    End If
                Else
                    ' Outfield LM
                    If spot = 1 Then
                        ' The B layout starts here and pairs with the low-left table in
                        ' GetLeftCord.
                        GetTopCord = RandomRange(275, 405)
                    ElseIf spot = 2 Then ' Outfield CM1
                        ' A base of 520 gives −409.344 + 550.6 = 141.256, Int gives 141, and the
                        ' top is 194 + 53 = 247. Near a base of 453 the line is close to 194, so
                        ' the top stays near 194.
                        GetTopCord = 194 + (194 - Int(-0.7872 * iOrigLeftCoord + 550.6))
                    ElseIf spot = 3 Then ' Outfield CM1
                        ' A base of 400 gives 312.4 + 270 = 582.4, Int gives 582, and the top is
                        ' 547 − 35 = 512. Larger bases push the top further up.
                        GetTopCord = 547 + (547 - Int(0.781 * iOrigLeftCoord + 270))
                    ElseIf spot = 4 Then 'RM
                        GetTopCord = RandomRange(191, 203)
                    ElseIf spot = 5 Then 'RW
                        ' The spot 4 and spot 5 bands are reversed relative to the A layout.
                        GetTopCord = RandomRange(544, 568)
                    ElseIf spot = 6 Then 'FW
                        ' A base of 455 gives −318.5 + 482 = 163.5, Int gives 163, and the top is
                        ' 209 + 46 = 255.
                        GetTopCord = 209 + (209 - Int(-0.7 * iOrigLeftCoord + 482))
                    ElseIf spot = 7 Then 'FW
                        ' A base of 300 gives 214.2 + 294.4 = 508.6, Int gives 508, and the top is
                        ' 505 − 3 = 502.
                        GetTopCord = 505 + (505 - Int(0.714 * iOrigLeftCoord + 294.4))
                    ElseIf spot = 8 Then 'C
                        ' The spot 8 and spot 9 bands are reversed relative to the A layout.
                        GetTopCord = RandomRange(208, 248)
                    ElseIf spot = 9 Then 'W
                        GetTopCord = RandomRange(448, 528)
                    ElseIf spot = 10 Then '2T
                        GetTopCord = RandomRange(262, 292)
                    ElseIf spot = 11 Then '2T
                        GetTopCord = RandomRange(392, 427)
                    ElseIf spot = 12 Then 'LW
                        GetTopCord = RandomRange(250, 305)
                    ElseIf spot = 13 Then 'N/A
                        GetTopCord = RandomRange(370, 440)
                    ElseIf spot = 14 Then '1T
                        GetTopCord = RandomRange(297, 383)
                    ElseIf spot = 15 Then '3T
                        GetTopCord = RandomRange(291, 381)
                    ElseIf spot = 16 Then '3T
                        GetTopCord = RandomRange(313, 366)
                    End If
                End If
            ElseIf Possession = 1 Then
                'User does not hold possession so team is blue
                If spot = 1 Then
                    ' Team is not 0 and Possession is 1, which matches GetLeftCord's low-left
                    ' copy. This is a line-for-line copy of the B layout.
                    GetTopCord = RandomRange(275, 405)
                ElseIf spot = 2 Then ' Outfield CM1
                    ' This formula expects a base from the low-left spot 2 range. A base left over
                    ' from a high-left call would put the top far outside the usual band.
                    GetTopCord = 194 + (194 - Int(-0.7872 * iOrigLeftCoord + 550.6))
                ElseIf spot = 3 Then ' Outfield CM1
                    GetTopCord = 547 + (547 - Int(0.781 * iOrigLeftCoord + 270))
                ElseIf spot = 4 Then 'RM
                    GetTopCord = RandomRange(191, 203)
                ElseIf spot = 5 Then 'RW
                    GetTopCord = RandomRange(544, 568)
                ElseIf spot = 6 Then 'FW
                    GetTopCord = 209 + (209 - Int(-0.7 * iOrigLeftCoord + 482))
                ElseIf spot = 7 Then 'FW
                    GetTopCord = 505 + (505 - Int(0.714 * iOrigLeftCoord + 294.4))
                ElseIf spot = 8 Then 'C
                    GetTopCord = RandomRange(208, 248)
                ElseIf spot = 9 Then 'W
                    GetTopCord = RandomRange(448, 528)
                ElseIf spot = 10 Then '2T
                    GetTopCord = RandomRange(262, 292)
                ElseIf spot = 11 Then '2T
                    GetTopCord = RandomRange(392, 427)
                ElseIf spot = 12 Then 'LW
                    GetTopCord = RandomRange(250, 305)
                ElseIf spot = 13 Then 'N/A
                    GetTopCord = RandomRange(370, 440)
                ElseIf spot = 14 Then '1T
                    GetTopCord = RandomRange(297, 383)
                ElseIf spot = 15 Then '3T
                    GetTopCord = RandomRange(291, 381)
                ElseIf spot = 16 Then '3T
                    GetTopCord = RandomRange(313, 366)
                End If
            Else
                If spot = 1 Then
                    ' Team is not 0 and Possession is not 1, so this copy of the A layout pairs
                    ' with GetLeftCord's high-left copy.
                    GetTopCord = RandomRange(275, 405)
                ElseIf spot = 2 Then ' Outfield CM1
                    GetTopCord = 417 + (417 - Int(-0.781 * iOrigLeftCoord + 1106.56))
                ElseIf spot = 3 Then ' Outfield CM1
                    GetTopCord = 268 + (268 - Int(0.7872 * iOrigLeftCoord - 431.03))
                ElseIf spot = 4 Then 'RM
                    GetTopCord = RandomRange(544, 568)
                ElseIf spot = 5 Then 'RW
                    GetTopCord = RandomRange(191, 203)
                ElseIf spot = 6 Then 'FW
                    GetTopCord = 405 + (405 - Int(-0.714 * iOrigLeftCoord + 1119.29))
                ElseIf spot = 7 Then 'FW
                    GetTopCord = 279 + (279 - Int(0.7 * iOrigLeftCoord - 395.8))
                ElseIf spot = 8 Then 'C
                    GetTopCord = RandomRange(448, 528)
                ElseIf spot = 9 Then 'W
                    GetTopCord = RandomRange(208, 248)
                ElseIf spot = 10 Then '2T
                    GetTopCord = RandomRange(392, 427)
                ElseIf spot = 11 Then '2T
                    GetTopCord = RandomRange(262, 292)
                ElseIf spot = 12 Then 'LW
                    GetTopCord = RandomRange(370, 440)
                ElseIf spot = 13 Then 'N/A
                    GetTopCord = RandomRange(250, 305)
                ElseIf spot = 14 Then '1T
                    GetTopCord = RandomRange(297, 383)
                ElseIf spot = 15 Then '3T
                    GetTopCord = RandomRange(291, 381)
                ElseIf spot = 16 Then '3T
                    GetTopCord = RandomRange(313, 366)
                End If
            End If
        Else 'blue half
            ' In the second half Team 1 is tested, mirroring GetLeftCord's second-half tests so
            ' the layouts still pair up.
            If Team = 1 Then 'If player isblue
                If Possession = 1 Then 'If blue holds possession
                    If spot = 1 Then ' Outfield LM
                        ' Team 1 with Possession 1 uses the A layout.
                        GetTopCord = RandomRange(275, 405)
                    ElseIf spot = 2 Then ' Outfield CM1
                        GetTopCord = 417 + (417 - Int(-0.781 * iOrigLeftCoord + 1106.56))
                    ElseIf spot = 3 Then ' Outfield CM1
                        GetTopCord = 268 + (268 - Int(0.7872 * iOrigLeftCoord - 431.03))
                    ElseIf spot = 4 Then 'RM
                        GetTopCord = RandomRange(544, 568)
                    ElseIf spot = 5 Then 'RW
                        GetTopCord = RandomRange(191, 203)
                    ElseIf spot = 6 Then 'FW
                        GetTopCord = 405 + (405 - Int(-0.714 * iOrigLeftCoord + 1119.29))
                    ElseIf spot = 7 Then 'FW
                        GetTopCord = 279 + (279 - Int(0.7 * iOrigLeftCoord - 395.8))
                    ElseIf spot = 8 Then 'C
                        GetTopCord = RandomRange(448, 528)
                    ElseIf spot = 9 Then 'W
                        GetTopCord = RandomRange(208, 248)
                    ElseIf spot = 10 Then '2T
                        GetTopCord = RandomRange(392, 427)
                    ElseIf spot = 11 Then '2T
                        GetTopCord = RandomRange(262, 292)
                    ElseIf spot = 12 Then 'LW
                        GetTopCord = RandomRange(370, 440)
                    ElseIf spot = 13 Then 'N/A
                        GetTopCord = RandomRange(250, 305)
                    ElseIf spot = 14 Then '1T
                        GetTopCord = RandomRange(297, 383)
                    ElseIf spot = 15 Then '3T
                        GetTopCord = RandomRange(291, 381)
                    ElseIf spot = 16 Then '3T
                        GetTopCord = RandomRange(313, 366)
                    End If
                Else ' if player is blue and does not have possession
                    If spot = 1 Then ' Outfield LM
                        ' Team 1 with any other Possession uses the B layout.
                        GetTopCord = RandomRange(275, 405)
                    ElseIf spot = 2 Then ' Outfield CM1
                        GetTopCord = 194 + (194 - Int(-0.7872 * iOrigLeftCoord + 550.6))
                    ElseIf spot = 3 Then ' Outfield CM1
                        GetTopCord = 547 + (547 - Int(0.781 * iOrigLeftCoord + 270))
                    ElseIf spot = 4 Then 'RM
                        GetTopCord = RandomRange(191, 203)
                    ElseIf spot = 5 Then 'RW
                        GetTopCord = RandomRange(544, 568)
                    ElseIf spot = 6 Then 'FW
                        GetTopCord = 209 + (209 - Int(-0.7 * iOrigLeftCoord + 482))
                    ElseIf spot = 7 Then 'FW
                        GetTopCord = 505 + (505 - Int(0.714 * iOrigLeftCoord + 294.4))
                    ElseIf spot = 8 Then 'C
                        GetTopCord = RandomRange(208, 248)
                    ElseIf spot = 9 Then 'W
                        GetTopCord = RandomRange(448, 528)
                    ElseIf spot = 10 Then '2T
                        GetTopCord = RandomRange(262, 292)
                    ElseIf spot = 11 Then '2T
                        GetTopCord = RandomRange(392, 427)
                    ElseIf spot = 12 Then 'LW
                        GetTopCord = RandomRange(250, 305)
                    ElseIf spot = 13 Then 'N/A
                        GetTopCord = RandomRange(370, 440)
                    ElseIf spot = 14 Then '1T
                        GetTopCord = RandomRange(297, 383)
                    ElseIf spot = 15 Then '3T
                        GetTopCord = RandomRange(291, 381)
                    ElseIf spot = 16 Then '3T
                        GetTopCord = RandomRange(313, 366)
                    End If
                End If
            Else ' if player is not blue
                If Possession = 0 Then 'if user does not hold possession
                    If spot = 1 Then ' Outfield LM
                        ' Team other than 1 with Possession 0 uses the B layout.
                        GetTopCord = RandomRange(275, 405)
                    ElseIf spot = 2 Then ' Outfield CM1
                        GetTopCord = 194 + (194 - Int(-0.7872 * iOrigLeftCoord + 550.6))
                    ElseIf spot = 3 Then ' Outfield CM1
                        GetTopCord = 547 + (547 - Int(0.781 * iOrigLeftCoord + 270))
                    ElseIf spot = 4 Then 'RM
                        GetTopCord = RandomRange(191, 203)
                    ElseIf spot = 5 Then 'RW
                        GetTopCord = RandomRange(544, 568)
                    ElseIf spot = 6 Then 'FW
                        GetTopCord = 209 + (209 - Int(-0.7 * iOrigLeftCoord + 482))
                    ElseIf spot = 7 Then 'FW
                        GetTopCord = 505 + (505 - Int(0.714 * iOrigLeftCoord + 294.4))
                    ElseIf spot = 8 Then 'C
                        GetTopCord = RandomRange(208, 248)
                    ElseIf spot = 9 Then 'W
                        GetTopCord = RandomRange(448, 528)
                    ElseIf spot = 10 Then '2T
                        GetTopCord = RandomRange(262, 292)
                    ElseIf spot = 11 Then '2T
                        GetTopCord = RandomRange(392, 427)
                    ElseIf spot = 12 Then 'LW
                        GetTopCord = RandomRange(250, 305)
                    ElseIf spot = 13 Then 'N/A
                        GetTopCord = RandomRange(370, 440)
                    ElseIf spot = 14 Then '1T
                        GetTopCord = RandomRange(297, 383)
                    ElseIf spot = 15 Then '3T
                        GetTopCord = RandomRange(291, 381)
                    ElseIf spot = 16 Then '3T
                        GetTopCord = RandomRange(313, 366)
                    End If
                Else ' if user holds possession
                    If spot = 1 Then ' Outfield LM
                        ' Team other than 1 with Possession other than 0 uses the A layout. This
                        ' is the last of the four A copies, and all of them must change together
                        ' with their high-left counterparts.
                        GetTopCord = RandomRange(275, 405)
                    ElseIf spot = 2 Then ' Outfield CM1
                        GetTopCord = 417 + (417 - Int(-0.781 * iOrigLeftCoord + 1106.56))
                    ElseIf spot = 3 Then ' Outfield CM1
                        GetTopCord = 268 + (268 - Int(0.7872 * iOrigLeftCoord - 431.03))
                    ElseIf spot = 4 Then 'RM
                        GetTopCord = RandomRange(544, 568)
                    ElseIf spot = 5 Then 'RW
                        GetTopCord = RandomRange(191, 203)
                    ElseIf spot = 6 Then 'FW
                        GetTopCord = 405 + (405 - Int(-0.714 * iOrigLeftCoord + 1119.29))
                    ElseIf spot = 7 Then 'FW
                        GetTopCord = 279 + (279 - Int(0.7 * iOrigLeftCoord - 395.8))
                    ElseIf spot = 8 Then 'C
                        GetTopCord = RandomRange(448, 528)
                    ElseIf spot = 9 Then 'W
                        GetTopCord = RandomRange(208, 248)
                    ElseIf spot = 10 Then '2T
                        GetTopCord = RandomRange(392, 427)
                    ElseIf spot = 11 Then '2T
                        GetTopCord = RandomRange(262, 292)
                    ElseIf spot = 12 Then 'LW
                        GetTopCord = RandomRange(370, 440)
                    ElseIf spot = 13 Then 'N/A
                        GetTopCord = RandomRange(250, 305)
                    ElseIf spot = 14 Then '1T
                        GetTopCord = RandomRange(297, 383)
                    ElseIf spot = 15 Then '3T
                        GetTopCord = RandomRange(291, 381)
                    ElseIf spot = 16 Then '3T
                        GetTopCord = RandomRange(313, 366)
                    End If
                End If
            End If
        End If
        ' This runs for every branch and the default, so every returned top is shifted by 69. The
        ' subtraction works on the Object result through late binding.
        GetTopCord -= 69
    End Function

    ''' <summary>
    ''' Returns True when intPlayer equals any of slots 1 to 5 in intTeam's row of intLineup, and
    ''' False otherwise. Slot 0 and any slot past 5 are not examined. intTeam must be a valid first
    ''' index of intLineup for the reads to succeed.
    ''' </summary>
    Function IsInGameAlready(ByRef intTeam As Integer, ByRef intPlayer As Integer) As Boolean
        ' False stands when no slot matches, including when every slot holds some other number.
        IsInGameAlready = False

        ' The loop has no early exit, so all five slots are read even after a match. A player
        ' listed twice still just yields True.
        For i As Integer = 1 To 5
            ' CInt leaves the Integer team index unchanged. The comparison is a plain integer
            ' equality against the stored lineup entry.
            If intPlayer = intLineup(CInt(intTeam), i) Then
                IsInGameAlready = True
            End If
        Next
    End Function

End Class
