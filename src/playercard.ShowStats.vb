' Renders a player's statistics history for a player card page. ShowPCStats returns the header and
' body rows of an HTML table, and as a side effect it writes a sixteen-zone shot chart into the
' page's #shotchart element through g_webUI. Rows come from two sources: the in-memory
' current-season object in CurrentStatsList or TourneyStatsList, keyed by PlayerID, and stored
' rows from the SeasonStats or TourneyStats table, keyed by UniquePID. Both sources feed one set
' of running totals, which produce a closing CAREER row with derived PER, true shooting and
' efficiency figures. The shared g_SelectedPID must point into PlayerList before the call.
Imports ElectricUI

Partial Public Class playercard
    Implements IPageModal

    ''' <summary>
    ''' Returns the markup as a string with no table element, so the caller must place it inside
    ''' one. An iStatType of 0 builds regular-season rows and 1 builds tournament rows; any other
    ''' value yields only the header and an empty body, while the shot chart is still rebuilt.
    ''' Within each branch the order matters: the live current-season row is added and totalled
    ''' first, stored rows follow, and only then are the career figures derived from the totals.
    ''' </summary>
    Public Function ShowPCStats(iStatType As Integer)
        Dim sbOutput As New System.Text.StringBuilder
        ' iTemp holds career totals indexed by zero-based table column position, so iTemp(2) is
        ' games (column G), iTemp(13) is points and iTemp(29) is DQ. iTemp(4) holds total minutes,
        ' even though column 4 shows minutes per game.
        Dim I, iTemp(0 To 32), iCareer As Integer
        ' sTemp uses the same column positions for the career row's formatted per-game and
        ' percentage cells. sPER, sTSPct and sEFF are overwritten before every row is appended, so
        ' each row's last three cells reflect only that row.
        Dim sTemp(0 To 32), sPER, sTSPct, sEFF As String
        Dim drStats As New List(Of Dictionary(Of String, Object))
        ' sFG and sClass are indexed 1 to 16 by shot-chart zone; sFG holds the label text and
        ' sClass holds one of r, y or g, or x for a zone with no attempts.
        Dim sFG(0 To 16), sClass(0 To 16), sHTML As String
        Dim sClassSelect As String
        Dim CurrentStats As clsStat
        Dim iPlayer As Integer

        ' Stored rows are filtered by UniquePID, while the in-memory stat lists below are keyed by
        ' PlayerID; both identifiers come from the same PlayerList entry and must not be swapped.
        iPlayer = PlayerList.Item(g_SelectedPID).UniquePID

        'COLUMN TITLES
        sbOutput.Append("<thead><tr><th>Season</th><th>Team</th><th>G</th><th>GS</th><th>MPG</th><th>PPG</th><th>APG</th><th>RPG</th><th>DRPG</th><th>ORPG</th><th>SPG</th><th>BPG</th><th>TOPG</th><th>Points</th><th>FGM</th><th>FGA</th><th>FG%</th><th>FTM</th><th>FTA</th><th>FT%</th><th>3PM</th><th>3PA</th><th>3P%</th><th>Assists</th><th>DRebs</th><th>ORebs</th><th>Steals</th><th>Blocks</th><th>TOs</th><th>DQ</th><th>PER</th><th>TS%</th><th>EFF</th></tr></thead>")
        ' The header defines 33 columns, and every row appended below, including the CAREER row,
        ' must emit its cells in exactly this order, because the iTemp and sTemp indexes rely on
        ' these positions.
        sbOutput.Append("<tbody>")

        'SET CAREER STATS = 0
        For I = 1 To 32
            ' Career totals start from zero on each call. Indexes 30 to 32 are reset but never
            ' summed, since PER, TS% and EFF are derived afterwards from the other totals.
            iTemp(I) = 0
        Next

        For I = 1 To 16
            ' This is the default for zones without attempts; a zone left with class x is skipped
            ' when the chart is drawn, so this label text is never shown.
            sFG(I) = "0 / 0<br>0.0%"
            sClass(I) = "x"
        Next

        ' The shot chart always reads the regular-season current stats, whichever iStatType is
        ' requested, so the tournament view shows the same chart.
        CurrentStats = CurrentStatsList.Item(PlayerList.Item(g_SelectedPID).PlayerID)
        For I = 1 To 16
            ' Zones with zero attempts keep their defaults, which also avoids dividing by zero in
            ' the percentage and in the class bands.
            If CurrentStats.GetFGLocA(I) > 0 Then
                ' For 12 makes on 35 attempts the label reads 12 / 35<br>34.3%, since the ratio
                ' 0.3429 times 100 is formatted to one decimal.
                sFG(I) = CurrentStats.GetFGLocM(I) & " / " & CurrentStats.GetFGLocA(I) & "<br>" & Format((CurrentStats.GetFGLocM(I) / CurrentStats.GetFGLocA(I)) * 100, "0.0") & "%"
                ' Each zone group has its own band: a ratio below the lower bound is r, one up to
                ' and including the upper bound is y, and one above it is g. Zones 1 to 3 use 0.34
                ' and 0.36, so 12 of 35 (0.343) falls in y.
                If I <= 3 Then
                    If (CurrentStats.GetFGLocM(I) / CurrentStats.GetFGLocA(I)) < 0.34 Then
                        sClass(I) = "r"
                    ElseIf (CurrentStats.GetFGLocM(I) / CurrentStats.GetFGLocA(I)) <= 0.36 Then
                        sClass(I) = "y"
                    Else
                        sClass(I) = "g"
                    End If
                ElseIf I <= 5 Then
                    ' Zones 4 and 5 use bounds of 0.37 and 0.40, so 15 of 40 (0.375) is y and 17
                    ' of 40 (0.425) is g.
                    If (CurrentStats.GetFGLocM(I) / CurrentStats.GetFGLocA(I)) < 0.37 Then
                        sClass(I) = "r"
                    ElseIf (CurrentStats.GetFGLocM(I) / CurrentStats.GetFGLocA(I)) <= 0.4 Then
                        sClass(I) = "y"
                    Else
                        sClass(I) = "g"
                    End If
                ElseIf I <= 15 Then
                    ' Zones 6 to 15 use 0.38 and 0.41; a ratio of exactly 0.41 still counts as y
                    ' because the upper test is inclusive.
                    If (CurrentStats.GetFGLocM(I) / CurrentStats.GetFGLocA(I)) < 0.38 Then
                        sClass(I) = "r"
                    ElseIf (CurrentStats.GetFGLocM(I) / CurrentStats.GetFGLocA(I)) <= 0.41 Then
                        sClass(I) = "y"
                    Else
                        sClass(I) = "g"
                    End If
                Else
                    ' Zone 16 alone uses a much higher band of 0.62 and 0.64, so 30 of 50 (0.60)
                    ' is r here although it would be g in any other zone.
                    If (CurrentStats.GetFGLocM(I) / CurrentStats.GetFGLocA(I)) < 0.62 Then
                        sClass(I) = "r"
                    ElseIf (CurrentStats.GetFGLocM(I) / CurrentStats.GetFGLocA(I)) <= 0.64 Then
                        sClass(I) = "y"
                    Else
                        sClass(I) = "g"
                    End If
                End If
            End If
        Next
        ' The reference is cleared so that each branch below reassigns CurrentStats from the list
        ' it needs.
        CurrentStats = Nothing

        ''--CAREER TOTALS--
        If iStatType = 0 Then
            'CURRENT SEASON
            If League.GameDate >= 197 Then
                '--ESTIMATE RATINGS--
                CurrentStats = CurrentStatsList.Item(PlayerList.Item(g_SelectedPID).PlayerID)

                ' PER is 0.0 when the player has no shots, free throws, assists or turnovers at
                ' all. Otherwise it needs more than 500 minutes or at least 6.1 minutes per game,
                ' and it shows N/A when neither holds.
                If CurrentStats.FGA > 0 Or CurrentStats.FTA > 0 Or CurrentStats.Assists > 0 Or CurrentStats.Turnovers > 0 Then
                    ' For example, 300 minutes over 40 games is 7.5 per game and passes, while 200
                    ' minutes over 40 games is 5.0 and gives N/A.
                    If CurrentStats.Minutes > 500 Or (CurrentStats.Minutes / CurrentStats.G) >= 6.1 Then
                        ' The estimate is a weighted sum of makes and counting stats, minus fouls,
                        ' missed free throws, missed field goals and turnovers, divided by
                        ' minutes. This live version subtracts the actual Fouls, whereas stored
                        ' and career rows use a minutes-based term instead.
                        sPER = Format((((CurrentStats.FGM * 85.91 + CurrentStats.Steals * 53.897 + CurrentStats.FG3PM * 51.757 + CurrentStats.FTM * 46.845 + CurrentStats.Blocks * 39.19 + CurrentStats.ORebs * 39.19 + CurrentStats.DRebs * 14.707 + CurrentStats.Assists * 34.677 - CurrentStats.Fouls * 17.174 - (CurrentStats.FTA - CurrentStats.FTM) * 20.091 - (CurrentStats.FGA - CurrentStats.FGM) * 39.19) - CurrentStats.Turnovers * 53.897) * (1 / CurrentStats.Minutes)), "0.0")
                    Else
                        sPER = "N/A"
                    End If
                Else
                    sPER = "0.0"
                End If

                If CurrentStats.G > 0 Then
                    ' EFF per game adds points, assists, both kinds of rebound, steals and blocks,
                    ' subtracts missed field goals, missed free throws and turnovers, then divides
                    ' by games. One game with 20 points, 5 assists, 8 rebounds, 1 steal, 1 block,
                    ' 8 missed shots, 2 missed free throws and 3 turnovers gives 35 - 13 = 22.0.
                    sEFF = Format(((CurrentStats.Points + CurrentStats.Assists + CurrentStats.DRebs + CurrentStats.ORebs + CurrentStats.Steals + CurrentStats.Blocks - (CurrentStats.FGA - CurrentStats.FGM) - (CurrentStats.FTA - CurrentStats.FTM) - CurrentStats.Turnovers) / CurrentStats.G), "0.0")
                Else
                    sEFF = "0.0"
                End If

                If CurrentStats.FGA > 0 Or CurrentStats.FTA > 0 Then
                    ' True shooting divides points by twice the shot attempts, counting each free
                    ' throw attempt as 0.44. For example, 500 points on 400 FGA and 100 FTA gives
                    ' 500 / 888 = .563, shown without a leading zero by the .000 format.
                    sTSPct = Format(CurrentStats.Points / (2 * (CurrentStats.FGA + CurrentStats.FTA * 0.44)), ".000")
                Else
                    sTSPct = ".000"
                End If

                ' The live row shows the current SeasonID with the fixed text Current Season in
                ' place of a team name, and it uses the stat object's own per-game and percentage
                ' properties.
                sbOutput.Append("<tr><td>" & League.SeasonID & "</td><td>" & "Current Season" & "</td><td>" & CurrentStats.G & "</td><td>" & CurrentStats.GS & "</td><td>" & Format(CurrentStats.MPG, "0.0") & "</td><td>" & Format(CurrentStats.PPG, "0.0") & "</td><td>" & Format(CurrentStats.APG, "0.0") & "</td><td>" & Format(CurrentStats.RPG, "0.0") & "</td><td>" & Format(CurrentStats.dRPG, "0.0") & "</td><td>" & Format(CurrentStats.ORPG, "0.0") & "</td><td>" & Format(CurrentStats.SPG, "0.0") & "</td><td>" & Format(CurrentStats.BPG, "0.0") & "</td><td>" & Format(CurrentStats.TOPG, "0.0") & "</td><td>" & CurrentStats.Points & "</td><td>" & CurrentStats.FGM & "</td><td>" & CurrentStats.FGA & "</td><td>" & Format(CurrentStats.FGPct, ".000") & "</td><td>" & CurrentStats.FTM & "</td><td>" & CurrentStats.FTA & "</td><td>" & Format(CurrentStats.FTPct, ".000") & "</td><td>" & CurrentStats.FG3PM & "</td><td>" & CurrentStats.FG3PA & "</td><td>" & Format(CurrentStats.FG3PPct, ".000") & "</td><td>" & CurrentStats.Assists & "</td><td>" & CurrentStats.DRebs & "</td><td>" & CurrentStats.ORebs & "</td><td>" & CurrentStats.Steals & "</td><td>" & CurrentStats.Blocks & "</td><td>" & CurrentStats.Turnovers & "</td><td>" & CurrentStats.DQ & "</td><td>" & sPER & "</td><td>" & sTSPct & "</td><td>" & sEFF & "</td></tr>")
                ' Live totals are added before stored rows, so the career row includes the current
                ' season even when no stored row for it exists yet.
                iTemp(2) += CurrentStats.G
                iTemp(3) += CurrentStats.GS
                iTemp(4) += CurrentStats.Minutes
                iTemp(13) += CurrentStats.Points
                iTemp(14) += CurrentStats.FGM
                iTemp(15) += CurrentStats.FGA
                iTemp(17) += CurrentStats.FTM
                iTemp(18) += CurrentStats.FTA
                iTemp(20) += CurrentStats.FG3PM
                iTemp(21) += CurrentStats.FG3PA
                iTemp(23) += CurrentStats.Assists
                iTemp(24) += CurrentStats.DRebs
                iTemp(25) += CurrentStats.ORebs
                iTemp(26) += CurrentStats.Steals
                iTemp(27) += CurrentStats.Blocks
                iTemp(28) += CurrentStats.Turnovers
                iTemp(29) += CurrentStats.DQ
                CurrentStats = Nothing
            End If

            ''Get Stats
            drStats = g_gameDB.loadDataListSQL("SELECT * FROM SeasonStats Where PlayerID = '" & iPlayer & "' ORDER BY SeasonID Desc, Key Desc")
            ' Stored regular-season rows arrive newest season first, and within a season in
            ' descending Key order. Each field is read from a Dictionary of Object, so the
            ' arithmetic and comparisons below are late-bound.
            For Each el In drStats
                ' Rows with Team FA are neither shown nor counted in the career totals.
                If el("Team") <> "FA" Then
                    If el("FGA") > 0 Or el("FTA") > 0 Or el("Assists") > 0 Or el("Turnovers") > 0 Then
                        If el("Minutes") > 500 Or (el("Minutes") / el("G")) >= 6.1 Then
                            ' Stored rows use Minutes times 0.1 in place of fouls, so 1000 minutes
                            ' subtracts 100 x 17.174 = 1717.4 before the sum is divided by
                            ' minutes.
                            sPER = Format((((el("FGM") * 85.91 + el("Steals") * 53.897 + el("FG3PM") * 51.757 + el("FTM") * 46.845 + el("Blocks") * 39.19 + el("ORebs") * 39.19 + el("DRebs") * 14.707 + el("Assists") * 34.677 - el("Minutes") * 0.1 * 17.174 - (el("FTA") - el("FTM")) * 20.091 - (el("FGA") - el("FGM")) * 39.19) - el("Turnovers") * 53.897) * (1 / el("Minutes"))), "0.0")
                        Else
                            sPER = "N/A"
                        End If
                    Else
                        sPER = "0.0"
                    End If

                    If el("G") > 0 Then
                        ' CDbl forces the numerator to floating point before the division by
                        ' games.
                        sEFF = Format((CDbl(el("Points") + el("Assists") + el("DRebs") + el("ORebs") + el("Steals") + el("Blocks") - (el("FGA") - el("FGM")) - (el("FTA") - el("FTM")) - el("Turnovers")) / el("G")), "0.0")
                    Else
                        sEFF = "0.0"
                    End If

                    If el("FGA") > 0 Or el("FTA") > 0 Then
                        ' The per-row TS% uses the stored Points and attempts with the same 0.44
                        ' free-throw weight.
                        sTSPct = Format(el("Points") / (2 * (el("FGA") + el("FTA") * 0.44)), ".000")
                    Else
                        sTSPct = ".000"
                    End If

                    ' Stored rows print their per-game and percentage columns as stored; they are
                    ' not recomputed here.
                    sbOutput.Append("<tr><td>" & el("SeasonID") & "</td><td>" & el("Team") & "</td><td>" & el("G") & "</td><td>" & el("GS") & "</td><td>" & Format(el("MPG"), "0.0") & "</td><td>" & Format(el("PPG"), "0.0") & "</td><td>" & Format(el("APG"), "0.0") & "</td><td>" & Format(el("RPG"), "0.0") & "</td><td>" & Format(el("DRPG"), "0.0") & "</td><td>" & Format(el("ORPG"), "0.0") & "</td><td>" & Format(el("SPG"), "0.0") & "</td><td>" & Format(el("BPG"), "0.0") & "</td><td>" & Format(el("TOPG"), "0.0") & "</td><td>" & el("Points") & "</td><td>" & el("FGM") & "</td><td>" & el("FGA") & "</td><td>" & Format(el("FGPct"), ".000") & "</td><td>" & el("FTM") & "</td><td>" & el("FTA") & "</td><td>" & Format(el("FTPct"), ".000") & "</td><td>" & el("FG3PM") & "</td><td>" & el("FG3PA") & "</td><td>" & Format(el("FG3PPct"), ".000") & "</td><td>" & el("Assists") & "</td><td>" & el("DRebs") & "</td><td>" & el("ORebs") & "</td><td>" & el("Steals") & "</td><td>" & el("Blocks") & "</td><td>" & el("Turnovers") & "</td><td>" & el("DQ") & "</td><td>" & sPER & "</td><td>" & sTSPct & "</td><td>" & sEFF & "</td></tr>")
                    ' A stored row for the current SeasonID is shown but not added to the totals,
                    ' because the live block already added that season, so the season is counted
                    ' once.
                    If el("SeasonID") <> League.SeasonID Then
                        iTemp(2) += el("G")
                        iTemp(3) += el("GS")
                        iTemp(4) += el("Minutes")
                        iTemp(13) += el("Points")
                        iTemp(14) += el("FGM")
                        iTemp(15) += el("FGA")
                        iTemp(17) += el("FTM")
                        iTemp(18) += el("FTA")
                        iTemp(20) += el("FG3PM")
                        iTemp(21) += el("FG3PA")
                        iTemp(23) += el("Assists")
                        iTemp(24) += el("DRebs")
                        iTemp(25) += el("ORebs")
                        iTemp(26) += el("Steals")
                        iTemp(27) += el("Blocks")
                        iTemp(28) += el("Turnovers")
                        iTemp(29) += el("DQ")
                    End If
                End If
            Next

            ' Career PER applies the same gates and the minutes-based foul term to the summed
            ' totals, so it is recomputed from the totals rather than averaged from each season's
            ' value.
            If iTemp(15) > 0 Or iTemp(18) > 0 Or iTemp(23) > 0 Or iTemp(28) > 0 Then
                'ESTIMATED PER
                If iTemp(4) > 500 Or (iTemp(4) / iTemp(2)) >= 6.1 Then
                    sPER = Format((((iTemp(14) * 85.91 + iTemp(26) * 53.897 + iTemp(20) * 51.757 + iTemp(17) * 46.845 + iTemp(27) * 39.19 + iTemp(25) * 39.19 + iTemp(24) * 14.707 + iTemp(23) * 34.677 - iTemp(4) * 0.1 * 17.174 - (iTemp(18) - iTemp(17)) * 20.091 - (iTemp(15) - iTemp(14)) * 39.19) - iTemp(28) * 53.897) * (1 / iTemp(4))), "0.0")
                Else
                    sPER = "N/A"
                End If
            Else
                sPER = "0.0"
            End If

            If iTemp(2) > 0 Then
                ' Career EFF divides the summed numerator by total games; with 82 games and a
                ' numerator of 1640 it shows 20.0.
                sEFF = Format(((iTemp(13) + iTemp(23) + iTemp(24) + iTemp(25) + iTemp(26) + iTemp(27) - (iTemp(15) - iTemp(14)) - (iTemp(18) - iTemp(17)) - iTemp(28)) / iTemp(2)), "0.0")
            Else
                sEFF = "0.0"
            End If

            If iTemp(15) > 0 Or iTemp(18) > 0 Then
                ' Career TS% likewise uses the summed points and attempts, guarded against zero
                ' attempts.
                sTSPct = Format(iTemp(13) / (2 * (iTemp(15) + iTemp(18) * 0.44)), ".000")
            Else
                sTSPct = ".000"
            End If

            ''PER G STATS
            If iTemp(2) > 0 Then
                ' Per-game career cells divide each total by total games; for example, 2460
                ' minutes over 82 games shows 30.0 MPG.
                sTemp(4) = Format(iTemp(4) / iTemp(2), "0.0")
                sTemp(5) = Format(iTemp(13) / iTemp(2), "0.0")
                sTemp(6) = Format(iTemp(23) / iTemp(2), "0.0")
                ' RPG combines defensive and offensive rebounds, since no total-rebound sum is
                ' kept.
                sTemp(7) = Format((iTemp(24) + iTemp(25)) / iTemp(2), "0.0")
                sTemp(8) = Format(iTemp(24) / iTemp(2), "0.0")
                sTemp(9) = Format(iTemp(25) / iTemp(2), "0.0")
                sTemp(10) = Format(iTemp(26) / iTemp(2), "0.0")
                sTemp(11) = Format(iTemp(27) / iTemp(2), "0.0")
                sTemp(12) = Format(iTemp(28) / iTemp(2), "0.0")
                If iTemp(15) > 0 Then
                    ' Shooting percentages are career makes over career attempts, each guarded
                    ' against zero attempts; 450 of 1000 shows .450.
                    sTemp(16) = Format(iTemp(14) / iTemp(15), ".000")
                Else
                    sTemp(16) = ".000"
                End If
                If iTemp(18) > 0 Then
                    sTemp(19) = Format(iTemp(17) / iTemp(18), ".000")
                Else
                    sTemp(19) = ".000"
                End If
                If iTemp(21) > 0 Then
                    sTemp(22) = Format(iTemp(20) / iTemp(21), ".000")
                Else
                    sTemp(22) = ".000"
                End If
            Else
                ' With no games, every derived cell falls back to zero text, so the CAREER row
                ' still has all 33 cells.
                sTemp(4) = "0.0"
                sTemp(5) = "0.0"
                sTemp(6) = "0.0"
                sTemp(7) = "0.0"
                sTemp(8) = "0.0"
                sTemp(9) = "0.0"
                sTemp(10) = "0.0"
                sTemp(11) = "0.0"
                sTemp(12) = "0.0"
                sTemp(16) = ".000"
                sTemp(19) = ".000"
                sTemp(22) = ".000"
            End If

            ' The CAREER row leaves Team empty; integer totals go straight into their columns and
            ' the derived strings fill the rest.
            sbOutput.Append("<tr><td>CAREER" & "</td><td>" & "" & "</td><td>" & iTemp(2) & "</td><td>" & iTemp(3) & "</td><td>" & sTemp(4) & "</td><td>" & sTemp(5) & "</td><td>" & sTemp(6) & "</td><td>" & sTemp(7) & "</td><td>" & sTemp(8) & "</td><td>" & sTemp(9) & "</td><td>" & sTemp(10) & "</td><td>" & sTemp(11) & "</td><td>" & sTemp(12) & "</td><td>" & iTemp(13) & "</td><td>" & iTemp(14) & "</td><td>" & iTemp(15) & "</td><td>" & sTemp(16) & "</td><td>" & iTemp(17) & "</td><td>" & iTemp(18) & "</td><td>" & sTemp(19) & "</td><td>" & iTemp(20) & "</td><td>" & iTemp(21) & "</td><td>" & sTemp(22) & "</td><td>" & iTemp(23) & "</td><td>" & iTemp(24) & "</td><td>" & iTemp(25) & "</td><td>" & iTemp(26) & "</td><td>" & iTemp(27) & "</td><td>" & iTemp(28) & "</td><td>" & iTemp(29) & "</td><td>" & sPER & "</td><td>" & sTSPct & "</td><td>" & sEFF & "</td></tr>")
        ElseIf iStatType = 1 Then
            ' Tournament mode adds the live row only once League.GameDate reaches 317 and the
            ' player has played at least one tournament game.
            If League.GameDate >= 317 Then
                If TourneyStatsList.Item(PlayerList.Item(g_SelectedPID).PlayerID).G > 0 Then
                    '--ESTIMATE RATINGS--
                    CurrentStats = TourneyStatsList.Item(PlayerList.Item(g_SelectedPID).PlayerID)

                    ' From here the tournament branch mirrors the regular-season one, reading
                    ' TourneyStatsList and the TourneyStats table instead, with the same PER gates
                    ' and the actual Fouls for the live row.
                    If CurrentStats.FGA > 0 Or CurrentStats.FTA > 0 Or CurrentStats.Assists > 0 Or CurrentStats.Turnovers > 0 Then
                        If CurrentStats.Minutes > 500 Or (CurrentStats.Minutes / CurrentStats.G) >= 6.1 Then
                            sPER = Format((((CurrentStats.FGM * 85.91 + CurrentStats.Steals * 53.897 + CurrentStats.FG3PM * 51.757 + CurrentStats.FTM * 46.845 + CurrentStats.Blocks * 39.19 + CurrentStats.ORebs * 39.19 + CurrentStats.DRebs * 14.707 + CurrentStats.Assists * 34.677 - CurrentStats.Fouls * 17.174 - (CurrentStats.FTA - CurrentStats.FTM) * 20.091 - (CurrentStats.FGA - CurrentStats.FGM) * 39.19) - CurrentStats.Turnovers * 53.897) * (1 / CurrentStats.Minutes)), "0.0")
                        Else
                            sPER = "N/A"
                        End If
                    Else
                        sPER = "0.0"
                    End If

                    If CurrentStats.G > 0 Then
                        sEFF = Format(((CurrentStats.Points + CurrentStats.Assists + CurrentStats.DRebs + CurrentStats.ORebs + CurrentStats.Steals + CurrentStats.Blocks - (CurrentStats.FGA - CurrentStats.FGM) - (CurrentStats.FTA - CurrentStats.FTM) - CurrentStats.Turnovers) / CurrentStats.G), "0.0")
                    Else
                        sEFF = "0.0"
                    End If

                    If CurrentStats.FGA > 0 Or CurrentStats.FTA > 0 Then
                        sTSPct = Format(CurrentStats.Points / (2 * (CurrentStats.FGA + CurrentStats.FTA * 0.44)), ".000")
                    Else
                        sTSPct = ".000"
                    End If

                    ' The live tournament row reuses the Current Season label and the current
                    ' SeasonID.
                    sbOutput.Append("<tr><td>" & League.SeasonID & "</td><td>" & "Current Season" & "</td><td>" & CurrentStats.G & "</td><td>" & CurrentStats.GS & "</td><td>" & Format(CurrentStats.MPG, "0.0") & "</td><td>" & Format(CurrentStats.PPG, "0.0") & "</td><td>" & Format(CurrentStats.APG, "0.0") & "</td><td>" & Format(CurrentStats.RPG, "0.0") & "</td><td>" & Format(CurrentStats.dRPG, "0.0") & "</td><td>" & Format(CurrentStats.ORPG, "0.0") & "</td><td>" & Format(CurrentStats.SPG, "0.0") & "</td><td>" & Format(CurrentStats.BPG, "0.0") & "</td><td>" & Format(CurrentStats.TOPG, "0.0") & "</td><td>" & CurrentStats.Points & "</td><td>" & CurrentStats.FGM & "</td><td>" & CurrentStats.FGA & "</td><td>" & Format(CurrentStats.FGPct, ".000") & "</td><td>" & CurrentStats.FTM & "</td><td>" & CurrentStats.FTA & "</td><td>" & Format(CurrentStats.FTPct, ".000") & "</td><td>" & CurrentStats.FG3PM & "</td><td>" & CurrentStats.FG3PA & "</td><td>" & Format(CurrentStats.FG3PPct, ".000") & "</td><td>" & CurrentStats.Assists & "</td><td>" & CurrentStats.DRebs & "</td><td>" & CurrentStats.ORebs & "</td><td>" & CurrentStats.Steals & "</td><td>" & CurrentStats.Blocks & "</td><td>" & CurrentStats.Turnovers & "</td><td>" & CurrentStats.DQ & "</td><td>" & sPER & "</td><td>" & sTSPct & "</td><td>" & sEFF & "</td></tr>")
                    iTemp(2) += CurrentStats.G
                    iTemp(3) += CurrentStats.GS
                    iTemp(4) += CurrentStats.Minutes
                    iTemp(13) += CurrentStats.Points
                    iTemp(14) += CurrentStats.FGM
                    iTemp(15) += CurrentStats.FGA
                    iTemp(17) += CurrentStats.FTM
                    iTemp(18) += CurrentStats.FTA
                    iTemp(20) += CurrentStats.FG3PM
                    iTemp(21) += CurrentStats.FG3PA
                    iTemp(23) += CurrentStats.Assists
                    iTemp(24) += CurrentStats.DRebs
                    iTemp(25) += CurrentStats.ORebs
                    iTemp(26) += CurrentStats.Steals
                    iTemp(27) += CurrentStats.Blocks
                    iTemp(28) += CurrentStats.Turnovers
                    iTemp(29) += CurrentStats.DQ
                    CurrentStats = Nothing
                End If
            End If

            ''Get Stats
            drStats = g_gameDB.loadDataListSQL("SELECT * FROM TourneyStats Where PlayerID = '" & iPlayer & "' ORDER BY SeasonID Desc, Key Desc")
            ' Unlike the regular-season loop, tournament rows are not filtered by team, so FA rows
            ' are shown and counted here.
            For Each el In drStats
                If el("FGA") > 0 Or el("FTA") > 0 Or el("Assists") > 0 Or el("Turnovers") > 0 Then
                    If el("Minutes") > 500 Or (el("Minutes") / el("G")) >= 6.1 Then
                        sPER = Format((((el("FGM") * 85.91 + el("Steals") * 53.897 + el("FG3PM") * 51.757 + el("FTM") * 46.845 + el("Blocks") * 39.19 + el("ORebs") * 39.19 + el("DRebs") * 14.707 + el("Assists") * 34.677 - el("Minutes") * 0.1 * 17.174 - (el("FTA") - el("FTM")) * 20.091 - (el("FGA") - el("FGM")) * 39.19) - el("Turnovers") * 53.897) * (1 / el("Minutes"))), "0.0")
                    Else
                        sPER = "N/A"
                    End If
                Else
                    sPER = "0.0"
                End If

                If el("G") > 0 Then
                    sEFF = Format((CDbl(el("Points") + el("Assists") + el("DRebs") + el("ORebs") + el("Steals") + el("Blocks") - (el("FGA") - el("FGM")) - (el("FTA") - el("FTM")) - el("Turnovers")) / el("G")), "0.0")
                Else
                    sEFF = "0.0"
                End If

                If el("FGA") > 0 Or el("FTA") > 0 Then
                    sTSPct = Format(el("Points") / (2 * (el("FGA") + el("FTA") * 0.44)), ".000")
                Else
                    sTSPct = ".000"
                End If

                sbOutput.Append("<tr><td>" & el("SeasonID") & "</td><td>" & el("Team") & "</td><td>" & el("G") & "</td><td>" & el("GS") & "</td><td>" & Format(el("MPG"), "0.0") & "</td><td>" & Format(el("PPG"), "0.0") & "</td><td>" & Format(el("APG"), "0.0") & "</td><td>" & Format(el("RPG"), "0.0") & "</td><td>" & Format(el("DRPG"), "0.0") & "</td><td>" & Format(el("ORPG"), "0.0") & "</td><td>" & Format(el("SPG"), "0.0") & "</td><td>" & Format(el("BPG"), "0.0") & "</td><td>" & Format(el("TOPG"), "0.0") & "</td><td>" & el("Points") & "</td><td>" & el("FGM") & "</td><td>" & el("FGA") & "</td><td>" & Format(el("FGPct"), ".000") & "</td><td>" & el("FTM") & "</td><td>" & el("FTA") & "</td><td>" & Format(el("FTPct"), ".000") & "</td><td>" & el("FG3PM") & "</td><td>" & el("FG3PA") & "</td><td>" & Format(el("FG3PPct"), ".000") & "</td><td>" & el("Assists") & "</td><td>" & el("DRebs") & "</td><td>" & el("ORebs") & "</td><td>" & el("Steals") & "</td><td>" & el("Blocks") & "</td><td>" & el("Turnovers") & "</td><td>" & el("DQ") & "</td><td>" & sPER & "</td><td>" & sTSPct & "</td><td>" & sEFF & "</td></tr>")
                ' The current SeasonID is again left out of the sums, so the live tournament
                ' totals added above are not counted twice.
                If el("SeasonID") <> League.SeasonID Then
                    iTemp(2) += el("G")
                    iTemp(3) += el("GS")
                    iTemp(4) += el("Minutes")
                    iTemp(13) += el("Points")
                    iTemp(14) += el("FGM")
                    iTemp(15) += el("FGA")
                    iTemp(17) += el("FTM")
                    iTemp(18) += el("FTA")
                    iTemp(20) += el("FG3PM")
                    iTemp(21) += el("FG3PA")
                    iTemp(23) += el("Assists")
                    iTemp(24) += el("DRebs")
                    iTemp(25) += el("ORebs")
                    iTemp(26) += el("Steals")
                    iTemp(27) += el("Blocks")
                    iTemp(28) += el("Turnovers")
                    iTemp(29) += el("DQ")
                End If
            Next

            ' Career tournament figures are derived exactly as in the regular-season branch; a
            ' change to one formula needs the same change in the other.
            If iTemp(15) > 0 Or iTemp(18) > 0 Or iTemp(23) > 0 Or iTemp(28) > 0 Then
                'ESTIMATED PER
                If iTemp(4) > 500 Or (iTemp(4) / iTemp(2)) >= 6.1 Then
                    sPER = Format((((iTemp(14) * 85.91 + iTemp(26) * 53.897 + iTemp(20) * 51.757 + iTemp(17) * 46.845 + iTemp(27) * 39.19 + iTemp(25) * 39.19 + iTemp(24) * 14.707 + iTemp(23) * 34.677 - iTemp(4) * 0.1 * 17.174 - (iTemp(18) - iTemp(17)) * 20.091 - (iTemp(15) - iTemp(14)) * 39.19) - iTemp(28) * 53.897) * (1 / iTemp(4))), "0.0")
                Else
                    sPER = "N/A"
                End If
            Else
                sPER = "0.0"
            End If

            If iTemp(2) > 0 Then
                sEFF = Format(((iTemp(13) + iTemp(23) + iTemp(24) + iTemp(25) + iTemp(26) + iTemp(27) - (iTemp(15) - iTemp(14)) - (iTemp(18) - iTemp(17)) - iTemp(28)) / iTemp(2)), "0.0")
            Else
                sEFF = "0.0"
            End If

            If iTemp(15) > 0 Or iTemp(18) > 0 Then
                sTSPct = Format(iTemp(13) / (2 * (iTemp(15) + iTemp(18) * 0.44)), ".000")
            Else
                sTSPct = ".000"
            End If

            ''PER G STATS
            If iTemp(2) > 0 Then
                sTemp(4) = Format(iTemp(4) / iTemp(2), "0.0")
                sTemp(5) = Format(iTemp(13) / iTemp(2), "0.0")
                sTemp(6) = Format(iTemp(23) / iTemp(2), "0.0")
                sTemp(7) = Format((iTemp(24) + iTemp(25)) / iTemp(2), "0.0")
                sTemp(8) = Format(iTemp(24) / iTemp(2), "0.0")
                sTemp(9) = Format(iTemp(25) / iTemp(2), "0.0")
                sTemp(10) = Format(iTemp(26) / iTemp(2), "0.0")
                sTemp(11) = Format(iTemp(27) / iTemp(2), "0.0")
                sTemp(12) = Format(iTemp(28) / iTemp(2), "0.0")
                If iTemp(15) > 0 Then
                    sTemp(16) = Format(iTemp(14) / iTemp(15), ".000")
                Else
                    sTemp(16) = ".000"
                End If
                If iTemp(18) > 0 Then
                    sTemp(19) = Format(iTemp(17) / iTemp(18), ".000")
                Else
                    sTemp(19) = ".000"
                End If
                If iTemp(21) > 0 Then
                    sTemp(22) = Format(iTemp(20) / iTemp(21), ".000")
                Else
                    sTemp(22) = ".000"
                End If
            Else
                sTemp(4) = "0.0"
                sTemp(5) = "0.0"
                sTemp(6) = "0.0"
                sTemp(7) = "0.0"
                sTemp(8) = "0.0"
                sTemp(9) = "0.0"
                sTemp(10) = "0.0"
                sTemp(11) = "0.0"
                sTemp(12) = "0.0"
                sTemp(16) = ".000"
                sTemp(19) = ".000"
                sTemp(22) = ".000"
            End If

            sbOutput.Append("<tr><td>CAREER" & "</td><td>" & "" & "</td><td>" & iTemp(2) & "</td><td>" & iTemp(3) & "</td><td>" & sTemp(4) & "</td><td>" & sTemp(5) & "</td><td>" & sTemp(6) & "</td><td>" & sTemp(7) & "</td><td>" & sTemp(8) & "</td><td>" & sTemp(9) & "</td><td>" & sTemp(10) & "</td><td>" & sTemp(11) & "</td><td>" & sTemp(12) & "</td><td>" & iTemp(13) & "</td><td>" & iTemp(14) & "</td><td>" & iTemp(15) & "</td><td>" & sTemp(16) & "</td><td>" & iTemp(17) & "</td><td>" & iTemp(18) & "</td><td>" & sTemp(19) & "</td><td>" & iTemp(20) & "</td><td>" & iTemp(21) & "</td><td>" & sTemp(22) & "</td><td>" & iTemp(23) & "</td><td>" & iTemp(24) & "</td><td>" & iTemp(25) & "</td><td>" & iTemp(26) & "</td><td>" & iTemp(27) & "</td><td>" & iTemp(28) & "</td><td>" & iTemp(29) & "</td><td>" & sPER & "</td><td>" & sTSPct & "</td><td>" & sEFF & "</td></tr>")
        End If
        ' The body is closed after either branch, including the case where iStatType matched
        ' neither.
        sbOutput.Append("</tbody>")

        ' The chart starts with the base court image; each zone with attempts then adds an overlay
        ' image and a label on top of it.
        sHTML = "<img src='exe://playercard/shotchart.png'>"
        For I = 1 To 16
            ' Zones still marked x are left off the chart entirely.
            If sClass(I) <> "x" Then
                If sClass(I) = "r" Then
                    ' The label background follows the zone's class: r, y and otherwise g each map
                    ' to one fixed hex colour.
                    sClassSelect = "#DD2D00"
                ElseIf sClass(I) = "y" Then
                    sClassSelect = "#D2A800"
                Else
                    sClassSelect = "#298000"
                End If
                If I = 1 Then
                    ' Overlay images are named by zone number plus class letter, such as 2y.png,
                    ' so each zone needs an image for all three letters. Both the image and the
                    ' label use fixed viewport pixel positions that are tied to the page layout.
                    sHTML &= "<img src='exe://playercard/" & I & sClass(I) & ".png' style='position:fixed; top:765px; left:1333px'>"
                    sHTML &= "<div class='ui label' style='background-color:" & sClassSelect & "; color:white; position:fixed; top:845px; left:1453px'>" & sFG(I) & "</div>"
                ElseIf I = 2 Then
                    sHTML &= "<img src='exe://playercard/" & I & sClass(I) & ".png' style='position:fixed; top:634px; left:1580px'>"
                    sHTML &= "<div class='ui label' style='background-color:" & sClassSelect & "; color:white; position:fixed; top:784px; left:1680px'>" & sFG(I) & "</div>"
                ElseIf I = 3 Then
                    sHTML &= "<img src='exe://playercard/" & I & sClass(I) & ".png' style='position:fixed; top:634px; left:1165px'>"
                    sHTML &= "<div class='ui label' style='background-color:" & sClassSelect & "; color:white; position:fixed; top:784px; left:1225px'>" & sFG(I) & "</div>"
                ElseIf I = 4 Then
                    sHTML &= "<img src='exe://playercard/" & I & sClass(I) & ".png' style='position:fixed; top:426px; left:1752px'>"
                    sHTML &= "<div class='ui label' style='background-color:" & sClassSelect & "; color:white; position:fixed; top:506px; left:1757px'>" & sFG(I) & "</div>"
                ElseIf I = 5 Then
                    sHTML &= "<img src='exe://playercard/" & I & sClass(I) & ".png' style='position:fixed; top:426px; left:1165px'>"
                    sHTML &= "<div class='ui label' style='background-color:" & sClassSelect & "; color:white; position:fixed; top:506px; left:1151px'>" & sFG(I) & "</div>"
                ElseIf I = 6 Then
                    sHTML &= "<img src='exe://playercard/" & I & sClass(I) & ".png' style='position:fixed; top:598px; left:1563px'>"
                    sHTML &= "<div class='ui label' style='background-color:" & sClassSelect & "; color:white; position:fixed; top:646px; left:1661px'>" & sFG(I) & "</div>"
                ElseIf I = 7 Then
                    sHTML &= "<img src='exe://playercard/" & I & sClass(I) & ".png' style='position:fixed; top:598px; left:1214px'>"
                    sHTML &= "<div class='ui label' style='background-color:" & sClassSelect & "; color:white; position:fixed; top:646px; left:1241px'>" & sFG(I) & "</div>"
                ElseIf I = 8 Then
                    sHTML &= "<img src='exe://playercard/" & I & sClass(I) & ".png' style='position:fixed; top:426px; left:1651px'>"
                    sHTML &= "<div class='ui label' style='background-color:" & sClassSelect & "; color:white; position:fixed; top:476px; left:1671px'>" & sFG(I) & "</div>"
                ElseIf I = 9 Then
                    sHTML &= "<img src='exe://playercard/" & I & sClass(I) & ".png' style='position:fixed; top:426px; left:1214px'>"
                    sHTML &= "<div class='ui label' style='background-color:" & sClassSelect & "; color:white; position:fixed; top:476px; left:1231px'>" & sFG(I) & "</div>"
                ElseIf I = 10 Then
                    sHTML &= "<img src='exe://playercard/" & I & sClass(I) & ".png' style='position:fixed; top:570px; left:1561px'>"
                    sHTML &= "<div class='ui label' style='background-color:" & sClassSelect & "; color:white; position:fixed; top:596px; left:1576px'>" & sFG(I) & "</div>"
                ElseIf I = 11 Then
                    sHTML &= "<img src='exe://playercard/" & I & sClass(I) & ".png' style='position:fixed; top:570px; left:1314px'>"
                    sHTML &= "<div class='ui label' style='background-color:" & sClassSelect & "; color:white; position:fixed; top:596px; left:1329px'>" & sFG(I) & "</div>"
                ElseIf I = 12 Then
                    sHTML &= "<img src='exe://playercard/" & I & sClass(I) & ".png' style='position:fixed; top:426px; left:1561px'>"
                    sHTML &= "<div class='ui label' style='background-color:" & sClassSelect & "; color:white; position:fixed; top:496px; left:1576px'>" & sFG(I) & "</div>"
                ElseIf I = 13 Then
                    sHTML &= "<img src='exe://playercard/" & I & sClass(I) & ".png' style='position:fixed; top:426px; left:1314px'>"
                    sHTML &= "<div class='ui label' style='background-color:" & sClassSelect & "; color:white; position:fixed; top:496px; left:1329px'>" & sFG(I) & "</div>"
                ElseIf I = 14 Then
                    sHTML &= "<img src='exe://playercard/" & I & sClass(I) & ".png' style='position:fixed; top:662px; left:1362px'>"
                    sHTML &= "<div class='ui label' style='background-color:" & sClassSelect & "; color:white; position:fixed; top:686px; left:1453px'>" & sFG(I) & "</div>"
                ElseIf I = 15 Then
                    sHTML &= "<img src='exe://playercard/" & I & sClass(I) & ".png' style='position:fixed; top:531px; left:1406px'>"
                    sHTML &= "<div class='ui label' style='background-color:" & sClassSelect & "; color:white; position:fixed; top:566px; left:1453px'>" & sFG(I) & "</div>"
                ElseIf I = 16 Then
                    sHTML &= "<img src='exe://playercard/" & I & sClass(I) & ".png' style='position:fixed; top:426px; left:1406px'>"
                    sHTML &= "<div class='ui label' style='background-color:" & sClassSelect & "; color:white; position:fixed; top:456px; left:1453px'>" & sFG(I) & "</div>"
                End If
            End If
        Next
        ' The chart is written straight into the #shotchart element here, so calling this function
        ' updates the page even though it only returns the table markup.
        g_webUI.html("#shotchart", sHTML, False)

        Return sbOutput.ToString
    End Function

End Class
