' Writes the roster, ratings and depth chart sections of a team report as HTML tables to file
' number 4, which must already be open for output when any of these routines runs.
' OutputRosterInfo and OutputPlayerRatings copy the team's player IDs into 15-slot arrays and sort
' them by position before writing one row per player. OutputDepthChart instead follows the team's
' depth chart order. All three build the player cell with GetPlayerLabel and read the shared
' global lists (TeamList, PlayerList, CoachList, InjuryList, CurrentStatsList, League). In each
' table the wrapper lines are printed directly, while the header and body rows are collected in a
' StringBuilder and printed in one call before the closing table tag.
Option Strict Off
Option Explicit On

Imports System.Text

Partial Module modHTMLReports


    ''' <summary>
    ''' Writes two tables: the players sorted by position, with bio, mood and star ratings, followed
    ''' by the four coaching slots. iTeam indexes TeamList, and that team's NumPlayers must be at
    ''' most 15 because the arrays only hold slots 1 to 15.
    ''' </summary>
    Public Sub OutputRosterInfo(ByRef iTeam As Integer)
        Dim i As Integer
        Dim CurrentImport As String
        Dim CurrentOutput As New StringBuilder
        Dim strTemp As String
        Dim CurrentPlayers(15) As Integer
        Dim PosArray(15) As Integer
        Dim NumPlayers As Integer
        Dim TempVar As Integer
        Dim j As Integer
        Dim k As Integer
        Dim CurrentFlag As String
        Dim CurrentType As String
        Dim sLabel As String
        Dim sTypeLabel As String
        Dim sRosterLabel As String
        Dim CurrentRecord As String
        Dim CurrentPct As String
        Dim CurrentRating As String
        Dim CurrentPotential As String

        ' Empty slots get player 0 and position 100, so the sort below moves them behind real
        ' players whose positions are lower.
        For i = 1 To 15
            CurrentPlayers(i) = 0
            PosArray(i) = 100
        Next i

        NumPlayers = TeamList(iTeam).NumPlayers
        For i = 1 To NumPlayers
            ' Position is copied next to each ID because the sort compares PosArray and must move
            ' both arrays together to keep each ID paired with its position.
            CurrentPlayers(i) = TeamList(iTeam).GetCurrentPlayers(i)
            PosArray(i) = PlayerList(CurrentPlayers(i)).Position
        Next i

        j = TeamList(iTeam).NumPlayers

        ' This is a bubble sort: 15 passes over the 14 adjacent pairs. The strict > leaves players
        ' with equal positions in roster order. For example, positions 3,1,2,100 become 1,2,3,100
        ' after the passes.
        For i = 1 To 15
            k = 1
            Do While k <= 14
                If PosArray(k) > PosArray(k + 1) Then
                    TempVar = PosArray(k)
                    PosArray(k) = PosArray(k + 1)
                    PosArray(k + 1) = TempVar

                    TempVar = CurrentPlayers(k)
                    CurrentPlayers(k) = CurrentPlayers(k + 1)
                    CurrentPlayers(k + 1) = TempVar
                End If

                k = k + 1
            Loop
        Next i

        PrintLine(4, "<h5 class='ui header'><i class='basketball ball icon'></i><div class='content'>Players</div></h5>")
        PrintLine(4, "<table class='ui selectable basic table' style='width:100%;'>")
        CurrentOutput.Append("<thead><tr><th>NUM</th><th>POS</th><th>PLAYER</th><th>HT</th><th>WT</th><th>AGE</th><th>FROM</th><th>HIGH SCHOOL</th><th>HOMETOWN</th><th>GPA</th><th>MOOD</th><th>OVERALL</th><th>POTENTIAL</th><th>TYPE</th></tr></thead>")

        CurrentOutput.Append("<tbody>")

        ' Only the first j slots are printed; after the sort these hold the real players. The > 0
        ' check skips any zero ID left among them.
        For i = 1 To j
            If CurrentPlayers(i) > 0 Then
                With PlayerList(CurrentPlayers(i))
                    sLabel = GetPlayerLabel(CurrentPlayers(i))

                    ' Country 1 fills the high school column and shows "town, state". Every other
                    ' country leaves the high school column empty and shows only the home state.
                    If .Country = 1 Then
                        CurrentImport = .GetHighSchool
                        CurrentRecord = .GetHomeTown & ", " & .GetHomeState
                    Else
                        CurrentImport = ""
                        CurrentRecord = .GetHomeState
                    End If

                    CurrentFlag = GetFlagCode(.PlayerID, 1)
                    CurrentType = GetTypeCode(.PlayerID, "roster", "#000000")

                    ' The label from GetPlayerLabel already carries its own tooltip div for an
                    ' injured player, so this wraps it in a second div. InjuryCode 1 or 2 is shown
                    ' as probable and the rest as out. The return date is League.GameDate plus
                    ' TimeInjured, passed to ConvertDate; for example, 5 days injured shows the
                    ' date five days after the current game date.
                    If .InjuryID > 0 Then
                        If InjuryList(.InjuryID).InjuryCode <= 2 Then
                            sLabel = "<div data-tooltip='" & InjuryList(.InjuryID).GetInjuryName & " (PROB - " & .TimeInjured & " days until " & ConvertDate(League.GameDate + .TimeInjured) & ")' data-position='right'>" & sLabel & " <i class='user injured red icon'></i></div>"
                        Else
                            sLabel = "<div data-tooltip='" & InjuryList(.InjuryID).GetInjuryName & " (OUT - " & .TimeInjured & " days, return " & ConvertDate(League.GameDate + .TimeInjured) & ")' data-position='right'>" & sLabel & " <i class='user injured red icon'></i></div>"
                        End If
                    End If

                    ' Mood uses stricter thresholds once Experience is above 1. With AttitudeC 70
                    ' and AttitudeT 90, Experience 2 gives the yellow icon because 70 is below 80.
                    ' Experience 1 with the same values gives the green icon because neither value
                    ' is below 40.
                    If .Experience > 1 Then
                        If .AttitudeC <= 50 Or .AttitudeT <= 50 Then
                            strTemp = "<i class='angry red icon'></i>"
                        ElseIf .AttitudeC < 80 Or .AttitudeT < 80 Then
                            strTemp = "<i class='meh yellow icon'></i>"
                        Else
                            strTemp = "<i class='smile green icon'></i>"
                        End If
                    Else
                        If .AttitudeC = 0 And .AttitudeT = 0 Then
                            strTemp = "<i class='angry red icon'></i>"
                        ElseIf .AttitudeC < 40 Or .AttitudeT < 40 Then
                            strTemp = "<i class='meh yellow icon'></i>"
                        Else
                            strTemp = "<i class='smile green icon'></i>"
                        End If
                    End If

                    ' A zero value from GetScoring(3) hides the star columns. In that case the
                    ' else branch writes blank rating, potential and type cells.
                    If .GetScoring(3) > 0 Then
                        k = GetRating(.PlayerID)
                        TempVar = GetRatingPot(.PlayerID)

                        ' Potential is raised to the current rating so its stars never show fewer
                        ' than the rating stars. A rating of 70 with a potential of 65 displays 70
                        ' for both.
                        If k > TempVar Then
                            TempVar = k
                        End If

                        CurrentRating = GetRatingStarCode(k)
                        CurrentPotential = GetRatingStarCode(TempVar)

                        ' The link target is UniquePID followed by ".html" and is written without
                        ' quotes, so it has to stay free of spaces.
                        CurrentOutput.Append("<tr><td>" & .JerseyNum & "</td><td>" & ConvertPosition(.Position) & "</td><td><a href=" & .UniquePID & ".html>" & sLabel & "</a></td><td>" & .GetDisplayHeight & "</td><td>" & .Weight & " lbs</td><td>" & .Age & "</td><td>" & CurrentFlag & "</td><td>" & CurrentImport & "</td><td>" & CurrentRecord & "</td><td>" & Format(.GPA, "0.0") & "</td><td>" & strTemp & "</td><td>" & CurrentRating & "</td><td>" & CurrentPotential & "</td><td>" & CurrentType & "</td></tr>")
                    Else
                        CurrentOutput.Append("<tr><td>" & .JerseyNum & "</td><td>" & ConvertPosition(.Position) & "</td><td><a href=" & .UniquePID & ".html>" & sLabel & "</a></td><td>" & .GetDisplayHeight & "</td><td>" & .Weight & " lbs</td><td>" & .Age & "</td><td>" & CurrentFlag & "</td><td>" & CurrentImport & "</td><td>" & CurrentRecord & "</td><td>" & Format(.GPA, "0.0") & "</td><td>" & strTemp & "</td><td>" & "</td><td>" & "</td><td> </td></tr>")
                    End If
                End With
            End If
        Next i

        CurrentOutput.Append("</tbody>")
        PrintLine(4, CurrentOutput.ToString)
        PrintLine(4, "</table>")

        ' A fresh builder is needed because the player rows were already printed; reusing the old
        ' one would write them again above the coach table.
        CurrentOutput = New StringBuilder

        PrintLine(4, "<h5 class='ui header'><i class='clipboard icon'></i><div class='content'>Coaching Staff</div></h5>")
        PrintLine(4, "<table class='ui selectable basic table' style='width:100%;'>")
        CurrentOutput.Append("<thead><tr><th>JOB</th><th>COACH</th><th>RECORD</th><th>AGE</th><th>EXP</th><th>REP</th><th>YRS</th><th>SALARY</th><th>OFFENSE</th><th>DEFENSE</th><th>RECRUIT</th><th>SCOUT</th><th>DEVELOP</th></tr></thead>")

        CurrentOutput.Append("<tbody>")
        ' Slot 1 is labeled head coach and slots 2 to 4 assistant coach. A coach ID of 0 produces
        ' a "Vacant" row instead of looking up CoachList.
        For i = 1 To 4
            If i = 1 Then sTypeLabel = "Head Coach" Else sTypeLabel = "Asst. Coach"
            If TeamList(iTeam).GetCoachID(i) > 0 Then
                With CoachList(TeamList(iTeam).GetCoachID(i))
                    ' The games check keeps the percentage from dividing by zero for a coach with
                    ' no games. For example, 15 wins and 5 losses give "15-5 (.750)".
                    If .CoachWins + .CoachLosses > 0 Then
                        CurrentPct = Format(.CoachWins / (.CoachWins + .CoachLosses), ".000")
                        sRosterLabel = CStr(.CoachWins) & "-" & CStr(.CoachLosses) & " (" & CurrentPct & ")"
                    Else
                        ' For a coach with no games, the record cell is left empty; CurrentPct is
                        ' set but not printed.
                        CurrentPct = ".000"
                        sRosterLabel = ""
                    End If
                    ' REP is the sum of CurrentRep and HistoricalRep. The salary format "$0,000"
                    ' turns 250000 into "$250,000". Each skill getter is read with index 1.
                    CurrentOutput.Append("<tr><td>" & sTypeLabel & "</td><td>" & .GetFirstName & " " & .GetLastName & "</td><td>" & sRosterLabel & "</td><td>" & CStr(.CoachAge) & "</td><td>" & CStr(.CoachExperience) & "</td><td>" & CStr(.CurrentRep + .HistoricalRep) & "</td><td>" & CStr(.ContractYears) & "</td><td>" & Format(.ContractPerYear, "$0,000") & "</td><td>" & CStr(.GetOffSkill(1)) & "</td><td>" & CStr(.GetDefSkill(1)) & "</td><td>" & CStr(.GetRecruiting(1)) & "</td><td>" & CStr(.GetScouting(1)) & "</td><td>" & CStr(.GetDevPlayer(1)) & "</td></tr>")
                End With
            Else
                CurrentOutput.Append("<tr><td>" & sTypeLabel & "</td><td><i>Vacant</i></td><td></td><td></td><td></td><td></td><td></td><td></td><td></td><td></td><td></td><td></td><td></td><td></td></tr>")
            End If
        Next i
        CurrentOutput.Append("</tbody>")
        PrintLine(4, CurrentOutput.ToString)
        PrintLine(4, "</table>")

    End Sub

    ''' <summary>
    ''' Writes a single ratings table for the team's players in the same position-sorted order as
    ''' the roster. Every attribute getter is read with index 3.
    ''' </summary>
    Public Sub OutputPlayerRatings(ByRef iTeam As Integer)
        Dim i As Integer
        Dim CurrentOutput As New StringBuilder
        Dim CurrentPlayers(15) As Integer
        Dim PosArray(15) As Integer
        Dim NumPlayers As Integer
        Dim TempVar As Integer
        Dim k As Integer
        Dim sLabel As String
        Dim lCurrentRating As Integer
        Dim lCurrentPotential As Integer
        Dim sCurrentRating As String
        Dim sCurrentPotential As String

        For i = 1 To 15
            CurrentPlayers(i) = 0
            PosArray(i) = 100
        Next i

        NumPlayers = TeamList(iTeam).NumPlayers
        For i = 1 To NumPlayers
            CurrentPlayers(i) = TeamList(iTeam).GetCurrentPlayers(i)
            PosArray(i) = PlayerList(CurrentPlayers(i)).Position
        Next i

        ' The loop bound is the player count. Empty slots sorted to the end fall outside it, and
        ' the > 0 check skips any zero ID that remains.
        NumPlayers = TeamList(iTeam).NumPlayers

        For i = 1 To 15
            k = 1
            Do While k <= 14
                If PosArray(k) > PosArray(k + 1) Then
                    TempVar = PosArray(k)
                    PosArray(k) = PosArray(k + 1)
                    PosArray(k + 1) = TempVar

                    TempVar = CurrentPlayers(k)
                    CurrentPlayers(k) = CurrentPlayers(k + 1)
                    CurrentPlayers(k + 1) = TempVar
                End If

                k = k + 1
            Loop
        Next i

        PrintLine(4, "<table class='ui selectable basic table' style='width:100%;'>")
        CurrentOutput.Append("<thead><tr><th>NUM</th><th>POS</th><th>PLAYER</th><th>FGI</th><th>FGJ</th><th>FG3</th><th>FT</th><th>SCR</th><th>PAS</th><th>HDL</th><th>ORB</th><th>DRB</th><th>DEF</th><th>BLK</th><th>STL</th><th>DRFL</th><th>DI</th><th>IQ</th><th>ATH</th><th>OVERALL</th><th>POTENTIAL</th></tr></thead>")
        CurrentOutput.Append("<tbody>")
        For i = 1 To NumPlayers
            If CurrentPlayers(i) > 0 Then
                With PlayerList(CurrentPlayers(i))
                    sLabel = GetPlayerLabel(CurrentPlayers(i))

                    ' When GetScoring(3) is zero, every attribute cell is printed as 0 and the two
                    ' star cells are left blank instead of calling the rating functions.
                    If .GetScoring(3) > 0 Then
                        lCurrentRating = GetRating(.PlayerID)
                        lCurrentPotential = GetRatingPot(.PlayerID)

                        ' As in the roster table, potential is lifted to at least the current
                        ' rating before both values are turned into star markup.
                        If lCurrentRating > lCurrentPotential Then
                            lCurrentPotential = lCurrentRating
                        End If

                        sCurrentRating = GetRatingStarCode(lCurrentRating)
                        sCurrentPotential = GetRatingStarCode(lCurrentPotential)

                        CurrentOutput.Append("<tr><td>" & .JerseyNum & "</td><td>" & ConvertPosition(.Position) & "</td><td><a href=" & .UniquePID & ".html>" & sLabel & "</a></td><td>" & .GetFGI(3) & "</td><td>" & .GetFGJ(3) & "</td><td>" & .GetFG3(3) & "</td><td>" & .GetFT(3) & "</td><td>" & .GetScoring(3) & "</td><td>" & .GetPassing(3) & "</td><td>" & .GetHandling(3) & "</td><td>" & .GetOReb(3) & "</td><td>" & .GetDReb(3) & "</td><td>" & .GetDefender(3) & "</td><td>" & .GetBlock(3) & "</td><td>" & .GetSteal(3) & "</td><td>" & .GetDrawFoul(3) & "</td><td>" & .GetDiscipline(3) & "</td><td>" & .GetBballIQ(3) & "</td><td>" & .GetAthletic(3) & "</td><td>" & sCurrentRating & "</td><td>" & sCurrentPotential & "</td></tr>")
                    Else
                        CurrentOutput.Append("<tr><td>" & .JerseyNum & "</td><td>" & ConvertPosition(.Position) & "</td><td><a href=" & .UniquePID & ".html>" & sLabel & "</a></td><td>0</td><td>0</td><td>0</td><td>0</td><td>0</td><td>0</td><td>0</td><td>0</td><td>0</td><td>0</td><td>0</td><td>0</td><td>0</td><td>0</td><td>0</td><td>0</td><td>" & "</td><td>" & "</td></tr>")
                    End If

                End With
            End If
        Next i
        CurrentOutput.Append("</tbody>")
        PrintLine(4, CurrentOutput.ToString)
        PrintLine(4, "</table>")

    End Sub

    ''' <summary>
    ''' Writes the starting lineup from depth chart slots 1 to 5 and the bench from slots 6 to 15,
    ''' in depth chart order rather than by position. A slot holding 0 is skipped.
    ''' </summary>
    Public Sub OutputDepthChart(ByRef iTeam As Integer)
        Dim i As Integer
        Dim CurrentPos As Integer
        Dim CurrentOutput As New StringBuilder
        Dim CurrentID As String
        Dim sLabel As String

        PrintLine(4, "<h5 class='ui header'><i class='basketball ball icon'></i><div class='content'>Starting Lineup</div></h5>")
        PrintLine(4, "<table class='ui selectable basic table' style='width:100%;'>")
        CurrentOutput.Append("<thead><tr><th>POS</th><th>PLAYER</th><th>PPG</th><th>APG</th><th>RPG</th><th>BPG</th><th>SPG</th></tr></thead>")

        CurrentOutput.Append("<tbody>")
        For i = 1 To 5
            If TeamList(iTeam).GetDepthChart(i) > 0 Then
                ' Position and UniquePID are copied out here because the next With block switches
                ' to the stats record. The same depth chart ID indexes both PlayerList and
                ' CurrentStatsList.
                With PlayerList(TeamList(iTeam).GetDepthChart(i))
                    sLabel = GetPlayerLabel(TeamList(iTeam).GetDepthChart(i))

                    CurrentPos = .Position
                    CurrentID = CStr(.UniquePID)
                End With

                With CurrentStatsList(TeamList(iTeam).GetDepthChart(i))
                    ' Per-game averages use the "0.0" format, so 12.34 points per game displays as
                    ' 12.3.
                    CurrentOutput.Append("<tr><td>" & ConvertPosition(CurrentPos) & "</td><td><a href=" & CurrentID & ".html>" & sLabel & "</a></td><td>" & Format(.PPG, "0.0") & "</td><td>" & Format(.APG, "0.0") & "</td><td>" & Format(.RPG, "0.0") & "</td><td>" & Format(.BPG, "0.0") & "</td><td>" & Format(.SPG, "0.0") & "</td></tr>")
                End With
            End If
        Next i
        CurrentOutput.Append("</tbody>")
        PrintLine(4, CurrentOutput.ToString)
        PrintLine(4, "</table>")

        ' The builder is replaced so the bench table starts with only its own header and rows.
        CurrentOutput = New StringBuilder
        PrintLine(4, "<h5 class='ui header'><i class='basketball ball icon'></i><div class='content'>Bench Depth</div></h5>")
        PrintLine(4, "<table class='ui selectable basic table' style='width:100%;'>")
        CurrentOutput.Append("<thead><tr><th>POS</th><th>PLAYER</th><th>PPG</th><th>APG</th><th>RPG</th><th>BPG</th><th>SPG</th></tr></thead>")

        CurrentOutput.Append("<tbody>")
        For i = 6 To 15
            If TeamList(iTeam).GetDepthChart(i) > 0 Then
                With PlayerList(TeamList(iTeam).GetDepthChart(i))
                    sLabel = GetPlayerLabel(TeamList(iTeam).GetDepthChart(i))

                    CurrentPos = .Position
                    CurrentID = CStr(.UniquePID)
                End With

                With CurrentStatsList(TeamList(iTeam).GetDepthChart(i))
                    CurrentOutput.Append("<tr><td>" & ConvertPosition(CurrentPos) & "</td><td><a href=" & CurrentID & ".html>" & sLabel & "</a></td><td>" & Format(.PPG, "0.0") & "</td><td>" & Format(.APG, "0.0") & "</td><td>" & Format(.RPG, "0.0") & "</td><td>" & Format(.BPG, "0.0") & "</td><td>" & Format(.SPG, "0.0") & "</td></tr>")
                End With
            End If
        Next i
        CurrentOutput.Append("</tbody>")
        PrintLine(4, CurrentOutput.ToString)
        PrintLine(4, "</table>")

    End Sub

    ''' <summary>
    ''' Returns the player cell text of the team report tables (roster, ratings, depth chart and
    ''' player stats): the name, the class year with the redshirt mark, the walk-on icon and, for an
    ''' injured player, the injury tooltip and icon.
    ''' </summary>
    Private Function GetPlayerLabel(ByRef iPlayer As Integer) As String
        Dim sLabel As String

        ' The class year from ConvertToYear(Experience) is placed in brackets after the first and
        ' last name.
        With PlayerList(iPlayer)
            sLabel = .GetFirstName & " " & .GetLastName

            ' A player redshirting now gets a red t-shirt icon. A player who used a redshirt
            ' earlier gets "(R)" after the year instead.
            If .RedshirtUsed = True Then
                If .Redshirt = True Then
                    sLabel = sLabel & " [" & ConvertToYear(.Experience) & "] <i class='tshirt red icon'></i>"
                Else
                    sLabel = sLabel & " [" & ConvertToYear(.Experience) & "  - (R)]"
                End If
            Else
                sLabel = sLabel & " [" & ConvertToYear(.Experience) & "]"
            End If

            ' A player without a scholarship gets a walking icon appended to the label.
            If .Scholarship = False Then
                sLabel = sLabel & "<i class='walking icon'></i>"
            End If

            ' Injury IDs below 55 get the injured icon and higher IDs the slashed user icon. Both
            ' tooltips show the injury name, a percentage and the days out. The percentage is half
            ' of EffEndurance plus half of EffScoring, each cut down to a whole number; for
            ' example, 40 and 30 give 20 + 15 = "35%".
            If .InjuryID > 0 Then
                If .InjuryID < 55 Then
                    sLabel = "<div data-tooltip='" & InjuryList(.InjuryID).GetInjuryName & " (" & CStr(Int((100 * (InjuryList(.InjuryID).EffEndurance / 100)) / 2) + Int(InjuryList(.InjuryID).EffScoring / 2)) & "% - " & .TimeInjured & " days)' data-position='top left'>" & sLabel & " <i class='user injured red icon'></i></div>"
                Else
                    sLabel = "<div data-tooltip='" & InjuryList(.InjuryID).GetInjuryName & " (" & CStr(Int((100 * (InjuryList(.InjuryID).EffEndurance / 100)) / 2) + Int(InjuryList(.InjuryID).EffScoring / 2)) & "% - " & .TimeInjured & " days)' data-position='top left'>" & sLabel & " <i class='user alternate slash red icon'></i></div>"
                End If
            End If
        End With

        ' The label is returned as HTML, and the callers put it inside a link cell without
        ' escaping it.
        GetPlayerLabel = sLabel

    End Function

End Module
