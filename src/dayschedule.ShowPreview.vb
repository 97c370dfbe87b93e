' Builds the game-preview screen for one scheduled game when the player picks it, and renders it
' into two page regions plus a script call. loadShowPreview takes a box index from the JSON
' payload, maps it through iGames to a game number, and finds that game in the schedule for the
' day held in intDay4Sim. For the matched pair of teams it composes several HTML strings from
' shared lists: TeamList, PlayerList, InjuryList, TeamStatsList and CurrentStatsList. It also uses
' leader indexes read after each GetLeaders call. The header goes to #previewheader and the body
' to #previewarea through g_webUI, and vbPreviewGame is then invoked with the two team indexes.
Imports ElectricUI

Partial Public Class dayschedule
    Inherits BasePageHandler
    Implements ICustomPageBackground

#Region "Button Handlers"

    ''' <summary>
    ''' Button handler; it has no declared return type, so it returns Object, and every path ends by
    ''' returning Nothing. Its work is done entirely through side effects on the page.
    ''' </summary>
    Function loadShowPreview(ByVal webui As WebUI, ByVal jsonObj As Object)
        '---preview the select game
        '---first get player list for both teams
        Dim iGame As Integer = HelperLib.getValueFromJSDataObject(jsonObj, "iBox", Nothing)
        Dim iHTeam As Integer = 0
        Dim iVTeam As Integer = 0
        Dim n As Integer
        Dim i As Integer
        Dim h As Integer
        Dim sHeader As String

        ' The preview is built only while g_iPageLoad equals 1; for any other value the handler
        ' exits before touching the page, so the preview regions keep whatever they showed before.
        If g_iPageLoad <> 1 Then
            Return Nothing
        End If

        ' The day's schedule is walked with 1-based indexes up to Count. Each entry whose GameNo
        ' matches triggers a full render, so if two entries matched, the later one would overwrite
        ' both regions.
        For i = 1 To ScheduleList(intDay4Sim).Count
            If ScheduleList(intDay4Sim)(i).GameNo = iGames(iGame) Then
                iVTeam = ScheduleList(intDay4Sim)(i).Visitor
                iHTeam = ScheduleList(intDay4Sim)(i).Home
                ' Both team indexes must be positive before anything is drawn; a game with a
                ' missing side leaves the page unchanged and the loop simply continues.
                If iVTeam > 0 And iHTeam > 0 Then
                    ' Each team gets a rating against the other from CalculateTeamSpread, and the
                    ' home side is given a flat 3 extra. Two evenly rated teams therefore make the
                    ' home team the favourite, since 70 against 70 becomes 73 against 70.
                    Dim dblVisSpread As Double = CalculateTeamSpread(iVTeam, iHTeam)
                    Dim dblHomeSpread As Double = CalculateTeamSpread(iHTeam, iVTeam) + 3
                    Dim sTemp As String = ""
                    Dim dblGameTotal As Double
                    Dim dblLine As Double
                    Dim sTemp2 As String

                    sTemp = ""

                    ' The header is a three-column grid: visitor logo at 6% width, a centred
                    ' matchup text at 85%, and home logo at 9%. The middle column is opened here
                    ' and closed only after the home team's text is appended further down.
                    sTemp = "<div class='ui three column grid'>"

                    ' Visitor half of the matchup line. A positive Rank adds a "#n " prefix, and
                    ' the record is shown as Wins-Losses. The text ends with " @ " so the home
                    ' team's name, added later, reads as the host.
                    With TeamList(iVTeam)
                        sTemp = sTemp & "<div class='column' style='width:6%'>"
                        sTemp = sTemp & "<img src=disk://graphics/logos/" & .GetLogoPath() & " height='50px' width='50px'>"
                        sTemp = sTemp & "</div>"

                        sTemp = sTemp & "<div class='column' style='width:85%'>"
                        If .Rank > 0 Then
                            sTemp = sTemp & "<center> #" & .Rank & " " & .GetSchoolName() & " " & .GetMascotName() & " (" & .Wins & "-" & .Losses & ") @ "
                        Else
                            sTemp = sTemp & "<center>" & .GetSchoolName() & " " & .GetMascotName() & " (" & .Wins & "-" & .Losses & ") @ "
                        End If
                    End With

                    ' Picks the favourite from the two ratings. Both the line and the over/under
                    ' are built into sTemp2 here, before the home team's block, because that block
                    ' appends sTemp2 to the arena row.
                    If dblHomeSpread > dblVisSpread Then
                        ' Home favourite: GetSpread turns the two ratings into a line, and values
                        ' of 11 or more are reduced by 3. For example, 12 becomes 9 and 25 becomes
                        ' 22, which the clamp below then caps at 18.
                        dblLine = GetSpread(dblHomeSpread, dblVisSpread)
                        If dblLine >= 11 Then
                            dblLine = dblLine - 3
                        End If
                        ' The home-favourite line is clamped to the range 1 to 18, so a computed
                        ' 0.4 shows as -1 and a computed 22 shows as -18.
                        If dblLine > 18 Then
                            dblLine = 18
                        ElseIf dblLine < 1 Then
                            dblLine = 1
                        End If
                        ' The over/under is the sum of both ratings passed through Int, which
                        ' drops the fraction toward negative infinity. For example, 71.6 + 68.9 =
                        ' 140.5 displays as 140.
                        dblGameTotal = Int(dblVisSpread + dblHomeSpread)
                        sTemp2 = "FAVORITE : " & TeamList(iHTeam).GetTeamAbbrev() & " (-" & dblLine & ")" & " &nbsp;&nbsp;&nbsp;&nbsp;&nbsp;" & "OVER/UNDER : " & dblGameTotal & "</p></center>"
                    ElseIf dblVisSpread > dblHomeSpread Then
                        ' Visitor favourite: GetSpread is called with the arguments swapped so the
                        ' visitor's rating comes first. This branch has no minus-3 step and a
                        ' tighter clamp, from 1 to 8, so a road favourite never shows more than
                        ' -8.
                        dblLine = GetSpread(dblVisSpread, dblHomeSpread)
                        If dblLine > 8 Then
                            dblLine = 8
                        ElseIf dblLine < 1 Then
                            dblLine = 1
                        End If
                        dblGameTotal = Int(dblVisSpread + dblHomeSpread)
                        sTemp2 = "FAVORITE : " & TeamList(iVTeam).GetTeamAbbrev() & " (-" & dblLine & ")" & " &nbsp;&nbsp;&nbsp;&nbsp;&nbsp;" & "OVER/UNDER : " & dblGameTotal & "</p></center>"
                    Else
                        ' Exactly equal ratings fall through to here: the home team is listed as
                        ' favourite at -1. Unlike the other branches, the total is formatted with
                        ' one decimal instead of Int, so 70 + 70 shows as 140.0.
                        sTemp2 = "FAVORITE : " & TeamList(iHTeam).GetTeamAbbrev() & " (-1)" & " &nbsp;&nbsp;&nbsp;&nbsp;&nbsp;" & "OVER/UNDER : " & Format(dblVisSpread + dblHomeSpread, "0.0") & "</p></center>"
                    End If

                    ' Home half of the header. It appends the name, rank and record, then a grey
                    ' 12px row that combines the arena with sTemp2, the favourite and total. After
                    ' that it closes the middle column and adds the home logo column.
                    With TeamList(iHTeam)
                        If .Rank > 0 Then
                            sTemp = sTemp & "#" & .Rank & " " & .GetSchoolName() & " " & .GetMascotName() & " (" & .Wins & "-" & .Losses & ")<br><p style='font-size:12px; color:gray'>ARENA : " & .GetArena() & "&nbsp;&nbsp;&nbsp;&nbsp;&nbsp; " & sTemp2 & "</p></center>"
                        Else
                            sTemp = sTemp & .GetSchoolName() & " " & .GetMascotName() & " (" & .Wins & "-" & .Losses & ")<br><p style='font-size:12px; color:gray'>ARENA : " & .GetArena() & "&nbsp;&nbsp;&nbsp;&nbsp;&nbsp; " & sTemp2 & "</p></center>"
                        End If

                        sTemp = sTemp & "</div>"

                        sTemp = sTemp & "<div class='column' style='width:9%'>"
                        sTemp = sTemp & "<img src=disk://graphics/logos/" & .GetLogoPath() & " height='50px' width='50px'>"
                        sTemp = sTemp & "</div>"
                    End With

                    sTemp = sTemp & "</div>"
                    ' The finished header replaces the contents of #previewheader. The False
                    ' argument is passed straight through to g_webUI.html, and the same value is
                    ' used for the body below.
                    g_webUI.html("#previewheader", sTemp, False)

                    '==== avg stats
                    sTemp = ""
                    ' The body starts with the visitor's stat-leader block. It is a three-column
                    ' grid whose first row names the leaders and whose second row shows their
                    ' numbers.
                    sTemp = "<h5>Stat Leaders</h5><div class='ui divider'></div>"
                    sTemp = sTemp & "<div class='ui three column grid'>"

                    ' GetLeaders is called just before iPPGleader, iAPGleader and iRPGleader are
                    ' read. Those same fields are read again after the home-team call further
                    ' down, so this call must stay directly ahead of the visitor's block.
                    GetLeaders(iVTeam)
                    sTemp = sTemp & "<div class='ui column'>"
                    sTemp = sTemp & "<div style='font-size:12px'><b>POINTS</b></div>"
                    ' When a leader index is 0 or below, the column keeps only its POINTS, ASSISTS
                    ' or REBOUNDS heading, and the closing tag is still written so the grid stays
                    ' balanced. The same pattern repeats for the two columns that follow.
                    If iPPGleader > 0 Then
                        With PlayerList(iPPGleader)
                            sTemp = sTemp & "<img src=disk://graphics/logos/" & TeamList(iVTeam).GetLogoPath() & " height='15px' width='15px'>" & "#" & .JerseyNum & " " & .GetFirstName() & " " & .GetLastName()
                        End With
                        sTemp = sTemp & "</div>" '--- END COLUMN
                    Else
                        sTemp = sTemp & "</div>" '--- END COLUMN
                    End If

                    sTemp = sTemp & "<div class='ui column'>"
                    sTemp = sTemp & "<div style='font-size:12px'><b>ASSISTS</b></div>"
                    If iAPGleader > 0 Then
                        With PlayerList(iAPGleader)
                            sTemp = sTemp & "<img src=disk://graphics/logos/" & TeamList(iVTeam).GetLogoPath() & " height='15px' width='15px'>" & "#" & .JerseyNum & " " & .GetFirstName() & " " & .GetLastName()
                        End With
                        sTemp = sTemp & "</div>" '--- END COLUMN
                    Else
                        sTemp = sTemp & "</div>" '--- END COLUMN
                    End If

                    sTemp = sTemp & "<div class='ui column'>"
                    sTemp = sTemp & "<div style='font-size:12px'><b>REBOUNDS</b></div>"
                    If iRPGleader > 0 Then
                        With PlayerList(iRPGleader)
                            sTemp = sTemp & "<img src=disk://graphics/logos/" & TeamList(iVTeam).GetLogoPath() & " height='15px' width='15px'>" & "#" & .JerseyNum & " " & .GetFirstName() & " " & .GetLastName()
                        End With
                        sTemp = sTemp & "</div>" '--- END COLUMN
                    Else
                        sTemp = sTemp & "</div>" '--- END COLUMN
                    End If

                    ' DummyStatsList is pointed at CurrentStatsList and indexed by the same player
                    ' indexes used for PlayerList. The stat boxes therefore show current figures
                    ' for the players named above.
                    DummyStatsList = Nothing
                    DummyStatsList = CurrentStatsList

                    ' The entire row of value boxes is written only when a points leader exists;
                    ' otherwise the grid holds just the three name columns. The negative top
                    ' margin pulls the boxes up under those names.
                    If iPPGleader > 0 Then
                        Dim objStat As clsStat = DummyStatsList(iPPGleader)

                        sTemp = sTemp & "<div class='ui column' style='margin-top:-20px'>" '--- COLUMN STATS
                        sTemp = sTemp & "<div class='ui mini inverted statistics'>"
                        sTemp = sTemp & "<div class='statistic'>"
                        sTemp = sTemp & "<div class='value'>"
                        ' Each box formats its figure with "0.0", so 17.25 shows as 17.3. The
                        ' per-game fields are displayed as stored, without further arithmetic.
                        sTemp = sTemp & Format(objStat.PPG, "0.0")
                        sTemp = sTemp & "</div>"
                        sTemp = sTemp & "<div class='label'>"
                        sTemp = sTemp & "PPG"
                        sTemp = sTemp & "</div>"
                        sTemp = sTemp & "</div>"
                        sTemp = sTemp & "<div class='statistic'>"
                        sTemp = sTemp & "<div class='value'>"
                        ' Shooting percentages are stored as fractions and scaled here, so an
                        ' FGPct of 0.4567 displays as 45.7. FTPct is handled the same way.
                        sTemp = sTemp & Format(objStat.FGPct * 100, "0.0")
                        sTemp = sTemp & "</div>"
                        sTemp = sTemp & "<div class='label'>"
                        sTemp = sTemp & "FG%"
                        sTemp = sTemp & "</div>"
                        sTemp = sTemp & "</div>"
                        sTemp = sTemp & "<div class='statistic'>"
                        sTemp = sTemp & "<div class='value'>"
                        sTemp = sTemp & Format(objStat.FTPct * 100, "0.0")
                        sTemp = sTemp & "</div>"
                        sTemp = sTemp & "<div class='label'>"
                        sTemp = sTemp & "FT%"
                        sTemp = sTemp & "</div>"
                        sTemp = sTemp & "</div>"
                        sTemp = sTemp & "</div>" '--- END STATISTICS
                        sTemp = sTemp & "</div>" '--- END COLUMN STATS

                        objStat = Nothing

                        ' The second box group belongs to the assists leader and shows assists,
                        ' turnovers and minutes per game. It reuses objStat after it was cleared.
                        objStat = DummyStatsList(iAPGleader)

                        sTemp = sTemp & "<div class='ui column' style='margin-top:-20px'>" '--- COLUMN STATS
                        sTemp = sTemp & "<div class='ui mini inverted statistics'>"
                        sTemp = sTemp & "<div class='statistic'>"
                        sTemp = sTemp & "<div class='value'>"
                        sTemp = sTemp & Format(objStat.APG, "0.0")
                        sTemp = sTemp & "</div>"
                        sTemp = sTemp & "<div class='label'>"
                        sTemp = sTemp & "APG"
                        sTemp = sTemp & "</div>"
                        sTemp = sTemp & "</div>"
                        sTemp = sTemp & "<div class='statistic'>"
                        sTemp = sTemp & "<div class='value'>"
                        sTemp = sTemp & Format(objStat.TOPG, "0.0")
                        sTemp = sTemp & "</div>"
                        sTemp = sTemp & "<div class='label'>"
                        sTemp = sTemp & "TOPG"
                        sTemp = sTemp & "</div>"
                        sTemp = sTemp & "</div>"
                        sTemp = sTemp & "<div class='statistic'>"
                        sTemp = sTemp & "<div class='value'>"
                        sTemp = sTemp & Format(objStat.MPG, "0.0")
                        sTemp = sTemp & "</div>"
                        sTemp = sTemp & "<div class='label'>"
                        sTemp = sTemp & "MPG"
                        sTemp = sTemp & "</div>"
                        sTemp = sTemp & "</div>"
                        sTemp = sTemp & "</div>" '--- END STATISTICS
                        sTemp = sTemp & "</div>" '--- END COLUMN STATS

                        objStat = Nothing

                        ' The third box group belongs to the rebounds leader and shows total,
                        ' defensive and offensive rebounds per game, each formatted with one
                        ' decimal.
                        objStat = DummyStatsList(iRPGleader)

                        sTemp = sTemp & "<div class='ui column' style='margin-top:-20px'>" '--- COLUMN STATS
                        sTemp = sTemp & "<div class='ui mini inverted statistics'>"
                        sTemp = sTemp & "<div class='statistic'>"
                        sTemp = sTemp & "<div class='value'>"
                        sTemp = sTemp & Format(objStat.RPG, "0.0")
                        sTemp = sTemp & "</div>"
                        sTemp = sTemp & "<div class='label'>"
                        sTemp = sTemp & "RPG"
                        sTemp = sTemp & "</div>"
                        sTemp = sTemp & "</div>"
                        sTemp = sTemp & "<div class='statistic'>"
                        sTemp = sTemp & "<div class='value'>"
                        sTemp = sTemp & Format(objStat.dRPG, "0.0")
                        sTemp = sTemp & "</div>"
                        sTemp = sTemp & "<div class='label'>"
                        sTemp = sTemp & "DRPG"
                        sTemp = sTemp & "</div>"
                        sTemp = sTemp & "</div>"
                        sTemp = sTemp & "<div class='statistic'>"
                        sTemp = sTemp & "<div class='value'>"
                        sTemp = sTemp & Format(objStat.ORPG, "0.0")
                        sTemp = sTemp & "</div>"
                        sTemp = sTemp & "<div class='label'>"
                        sTemp = sTemp & "ORPG"
                        sTemp = sTemp & "</div>"
                        sTemp = sTemp & "</div>"
                        sTemp = sTemp & "</div>" '--- END STATISTICS
                        sTemp = sTemp & "</div>" '--- END COLUMN STATS


                        objStat = Nothing
                    End If

                    ' This closes the visitor's leader grid; the home team's grid follows with an
                    ' identical structure.
                    sTemp = sTemp & "</div>" '---END GRID
                    sTemp = sTemp & "<br>"
                    '=========
                    sTemp = sTemp & "<div class='ui three column grid'>"

                    ' GetLeaders runs again for the home team. This reassigns the shared leader
                    ' indexes, so every read after this point describes home players, and the
                    ' logos switch to TeamList(iHTeam).
                    GetLeaders(iHTeam)
                    sTemp = sTemp & "<div class='ui column'>"
                    sTemp = sTemp & "<div style='font-size:12px'><b>POINTS</b></div>"
                    If iPPGleader > 0 Then
                        With PlayerList(iPPGleader)
                            sTemp = sTemp & "<img src=disk://graphics/logos/" & TeamList(iHTeam).GetLogoPath() & " height='15px' width='15px'>" & "#" & .JerseyNum & " " & .GetFirstName() & " " & .GetLastName()
                        End With
                        sTemp = sTemp & "</div>" '--- END COLUMN
                    Else
                        sTemp = sTemp & "</div>" '--- END COLUMN
                    End If

                    sTemp = sTemp & "<div class='ui column'>"
                    sTemp = sTemp & "<div style='font-size:12px'><b>ASSISTS</b></div>"
                    If iAPGleader > 0 Then
                        With PlayerList(iAPGleader)
                            sTemp = sTemp & "<img src=disk://graphics/logos/" & TeamList(iHTeam).GetLogoPath() & " height='15px' width='15px'>" & "#" & .JerseyNum & " " & .GetFirstName() & " " & .GetLastName()
                        End With
                        sTemp = sTemp & "</div>" '--- END COLUMN
                    Else
                        sTemp = sTemp & "</div>" '--- END COLUMN
                    End If

                    sTemp = sTemp & "<div class='ui column'>"
                    sTemp = sTemp & "<div style='font-size:12px'><b>REBOUNDS</b></div>"
                    If iRPGleader > 0 Then
                        With PlayerList(iRPGleader)
                            sTemp = sTemp & "<img src=disk://graphics/logos/" & TeamList(iHTeam).GetLogoPath() & " height='15px' width='15px'>" & "#" & .JerseyNum & " " & .GetFirstName() & " " & .GetLastName()
                        End With
                        sTemp = sTemp & "</div>" '--- END COLUMN
                    Else
                        sTemp = sTemp & "</div>" '--- END COLUMN
                    End If

                    ' DummyStatsList is set again from CurrentStatsList before the home team's
                    ' boxes, with the same indexing and the same points-leader guard as the
                    ' visitor block.
                    DummyStatsList = Nothing
                    DummyStatsList = CurrentStatsList

                    If iPPGleader > 0 Then
                        Dim objStat As clsStat = DummyStatsList(iPPGleader)

                        sTemp = sTemp & "<div class='ui column' style='margin-top:-20px'>" '--- COLUMN STATS
                        sTemp = sTemp & "<div class='ui mini inverted statistics'>"
                        sTemp = sTemp & "<div class='statistic'>"
                        sTemp = sTemp & "<div class='value'>"
                        sTemp = sTemp & Format(objStat.PPG, "0.0")
                        sTemp = sTemp & "</div>"
                        sTemp = sTemp & "<div class='label'>"
                        sTemp = sTemp & "PPG"
                        sTemp = sTemp & "</div>"
                        sTemp = sTemp & "</div>"
                        sTemp = sTemp & "<div class='statistic'>"
                        sTemp = sTemp & "<div class='value'>"
                        sTemp = sTemp & Format(objStat.FGPct * 100, "0.0")
                        sTemp = sTemp & "</div>"
                        sTemp = sTemp & "<div class='label'>"
                        sTemp = sTemp & "FG%"
                        sTemp = sTemp & "</div>"
                        sTemp = sTemp & "</div>"
                        sTemp = sTemp & "<div class='statistic'>"
                        sTemp = sTemp & "<div class='value'>"
                        sTemp = sTemp & Format(objStat.FTPct * 100, "0.0")
                        sTemp = sTemp & "</div>"
                        sTemp = sTemp & "<div class='label'>"
                        sTemp = sTemp & "FT%"
                        sTemp = sTemp & "</div>"
                        sTemp = sTemp & "</div>"
                        sTemp = sTemp & "</div>" '--- END STATISTICS
                        sTemp = sTemp & "</div>" '--- END COLUMN STATS

                        objStat = Nothing

                        objStat = DummyStatsList(iAPGleader)

                        sTemp = sTemp & "<div class='ui column' style='margin-top:-20px'>" '--- COLUMN STATS
                        sTemp = sTemp & "<div class='ui mini inverted statistics'>"
                        sTemp = sTemp & "<div class='statistic'>"
                        sTemp = sTemp & "<div class='value'>"
                        sTemp = sTemp & Format(objStat.APG, "0.0")
                        sTemp = sTemp & "</div>"
                        sTemp = sTemp & "<div class='label'>"
                        sTemp = sTemp & "APG"
                        sTemp = sTemp & "</div>"
                        sTemp = sTemp & "</div>"
                        sTemp = sTemp & "<div class='statistic'>"
                        sTemp = sTemp & "<div class='value'>"
                        sTemp = sTemp & Format(objStat.TOPG, "0.0")
                        sTemp = sTemp & "</div>"
                        sTemp = sTemp & "<div class='label'>"
                        sTemp = sTemp & "TOPG"
                        sTemp = sTemp & "</div>"
                        sTemp = sTemp & "</div>"
                        sTemp = sTemp & "<div class='statistic'>"
                        sTemp = sTemp & "<div class='value'>"
                        sTemp = sTemp & Format(objStat.MPG, "0.0")
                        sTemp = sTemp & "</div>"
                        sTemp = sTemp & "<div class='label'>"
                        sTemp = sTemp & "MPG"
                        sTemp = sTemp & "</div>"
                        sTemp = sTemp & "</div>"
                        sTemp = sTemp & "</div>" '--- END STATISTICS
                        sTemp = sTemp & "</div>" '--- END COLUMN STATS

                        objStat = Nothing

                        objStat = DummyStatsList(iRPGleader)

                        sTemp = sTemp & "<div class='ui column' style='margin-top:-20px'>" '--- COLUMN STATS
                        sTemp = sTemp & "<div class='ui mini inverted statistics'>"
                        sTemp = sTemp & "<div class='statistic'>"
                        sTemp = sTemp & "<div class='value'>"
                        sTemp = sTemp & Format(objStat.RPG, "0.0")
                        sTemp = sTemp & "</div>"
                        sTemp = sTemp & "<div class='label'>"
                        sTemp = sTemp & "RPG"
                        sTemp = sTemp & "</div>"
                        sTemp = sTemp & "</div>"
                        sTemp = sTemp & "<div class='statistic'>"
                        sTemp = sTemp & "<div class='value'>"
                        sTemp = sTemp & Format(objStat.dRPG, "0.0")
                        sTemp = sTemp & "</div>"
                        sTemp = sTemp & "<div class='label'>"
                        sTemp = sTemp & "DRPG"
                        sTemp = sTemp & "</div>"
                        sTemp = sTemp & "</div>"
                        sTemp = sTemp & "<div class='statistic'>"
                        sTemp = sTemp & "<div class='value'>"
                        sTemp = sTemp & Format(objStat.ORPG, "0.0")
                        sTemp = sTemp & "</div>"
                        sTemp = sTemp & "<div class='label'>"
                        sTemp = sTemp & "ORPG"
                        sTemp = sTemp & "</div>"
                        sTemp = sTemp & "</div>"
                        sTemp = sTemp & "</div>" '--- END STATISTICS
                        sTemp = sTemp & "</div>" '--- END COLUMN STATS

                        objStat = Nothing
                    End If

                    sTemp = sTemp & "</div>" '---END GRID
                    sTemp = sTemp & "<br>"
                    '=====
                    '---Check for injured players
                    sTemp = sTemp & "<h5>Injury Report</h5><div class='ui divider'></div>"

                    ' The injury report is built per team under the team's logo and name. bTalking
                    ' tracks whether any line was written, so the "No injured players" fallback
                    ' appears only when the roster loop adds nothing.
                    With TeamList(iVTeam)
                        Dim bTalking As Boolean = False
                        sTemp = sTemp & "<img src=disk://graphics/logos/" & .GetLogoPath() & " height='20px' width='20px'>" & "<b>" & .GetSchoolName() & " " & .GetMascotName() & "</b>"

                        ' The team's current roster is walked with 1-based slots up to NumPlayers,
                        ' and each slot is mapped to a PlayerList index through GetCurrentPlayers.
                        For h = 1 To .NumPlayers
                            ' Only players whose InjuryID is from 1 to 55 are reported. An
                            ' InjuryID of 0 means no injury row, and values of 56 and above are
                            ' skipped entirely.
                            If PlayerList(.GetCurrentPlayers(h)).InjuryID > 0 And PlayerList(.GetCurrentPlayers(h)).InjuryID < 56 Then
                                bTalking = True
                                If InjuryList(PlayerList(.GetCurrentPlayers(h)).InjuryID).InjuryCode <= 4 Then '---PROB LENGTH
                                    sTemp = sTemp & "<br><b>" & ConvertPosition(PlayerList(.GetCurrentPlayers(h)).Position) & " - " & PlayerList(.GetCurrentPlayers(h)).GetFirstName() & " " & PlayerList(.GetCurrentPlayers(h)).GetLastName() & "</b>" & " " & "(PROB - " & InjuryList(PlayerList(.GetCurrentPlayers(h)).InjuryID).GetInjuryName() & ")"
                                Else '---OUT
                                    ' For longer injuries, the label depends on the TimeInjured to
                                    ' InjuryLength ratio. With an InjuryLength of 20, a
                                    ' TimeInjured of 1 gives 0.05 and shows PROB, while 3 gives
                                    ' 0.15 and shows OUT.
                                    If CDbl(PlayerList(.GetCurrentPlayers(h)).TimeInjured / PlayerList(.GetCurrentPlayers(h)).InjuryLength) >= 0.1 Then
                                        sTemp = sTemp & "<br><b>" & ConvertPosition(PlayerList(.GetCurrentPlayers(h)).Position) & " - " & PlayerList(.GetCurrentPlayers(h)).GetFirstName() & " " & PlayerList(.GetCurrentPlayers(h)).GetLastName() & "</b>" & " " & "(OUT - " & InjuryList(PlayerList(.GetCurrentPlayers(h)).InjuryID).GetInjuryName() & ")"
                                    Else
                                        sTemp = sTemp & "<br><b>" & ConvertPosition(PlayerList(.GetCurrentPlayers(h)).Position) & " - " & PlayerList(.GetCurrentPlayers(h)).GetFirstName() & " " & PlayerList(.GetCurrentPlayers(h)).GetLastName() & "</b>" & " " & "(PROB - " & InjuryList(PlayerList(.GetCurrentPlayers(h)).InjuryID).GetInjuryName() & ")"
                                    End If
                                End If
                            End If
                        Next

                        ' When no roster player passed the injury filter, the team heading gets a
                        ' single "No injured players" line.
                        If bTalking = False Then
                            sTemp = sTemp & "<br>No injured players"
                        End If
                    End With

                    ' The home team's report repeats the visitor's logic exactly: the same ID
                    ' range, the same code threshold and the same ratio test, with its own
                    ' bTalking flag scoped inside the With block.
                    sTemp = sTemp & "<br><br>"
                    With TeamList(iHTeam)
                        Dim bTalking As Boolean = False
                        sTemp = sTemp & "<img src=disk://graphics/logos/" & .GetLogoPath() & " height='20px' width='20px'>" & "<b>" & .GetSchoolName() & " " & .GetMascotName() & "</b>"

                        For h = 1 To .NumPlayers
                            If PlayerList(.GetCurrentPlayers(h)).InjuryID > 0 And PlayerList(.GetCurrentPlayers(h)).InjuryID < 56 Then
                                bTalking = True
                                If InjuryList(PlayerList(.GetCurrentPlayers(h)).InjuryID).InjuryCode <= 4 Then '---PROB LENGTH
                                    sTemp = sTemp & "<br><b>" & ConvertPosition(PlayerList(.GetCurrentPlayers(h)).Position) & " - " & PlayerList(.GetCurrentPlayers(h)).GetFirstName() & " " & PlayerList(.GetCurrentPlayers(h)).GetLastName() & "</b>" & " " & "(PROB - " & InjuryList(PlayerList(.GetCurrentPlayers(h)).InjuryID).GetInjuryName() & ")"
                                Else '---OUT
                                    If CDbl(PlayerList(.GetCurrentPlayers(h)).TimeInjured / PlayerList(.GetCurrentPlayers(h)).InjuryLength) >= 0.1 Then
                                        sTemp = sTemp & "<br><b>" & ConvertPosition(PlayerList(.GetCurrentPlayers(h)).Position) & " - " & PlayerList(.GetCurrentPlayers(h)).GetFirstName() & " " & PlayerList(.GetCurrentPlayers(h)).GetLastName() & "</b>" & " " & "(OUT - " & InjuryList(PlayerList(.GetCurrentPlayers(h)).InjuryID).GetInjuryName() & ")"
                                    Else
                                        sTemp = sTemp & "<br><b>" & ConvertPosition(PlayerList(.GetCurrentPlayers(h)).Position) & " - " & PlayerList(.GetCurrentPlayers(h)).GetFirstName() & " " & PlayerList(.GetCurrentPlayers(h)).GetLastName() & "</b>" & " " & "(PROB - " & InjuryList(PlayerList(.GetCurrentPlayers(h)).InjuryID).GetInjuryName() & ")"
                                    End If
                                End If
                            End If
                        Next

                        If bTalking = False Then
                            sTemp = sTemp & "<br>No injured players"
                        End If
                    End With

                    sTemp = sTemp & "<br>"

                    ' Team Stats uses a ten-column grid. This header row fixes the column order:
                    ' logo, points for, points against, FG%, assists, rebounds, blocks, steals,
                    ' streak and last ten. Each team row below must emit its cells in that same
                    ' order.
                    sTemp = sTemp & "<h5>Team Stats</h5><div class='ui divider'></div>"
                    sTemp = sTemp & "<div class='ui ten column grid'>"
                    sTemp = sTemp & "<div class='ui column'>"
                    sTemp = sTemp & "<b>TEAM</b>" 'team logo
                    sTemp = sTemp & "</div>"
                    sTemp = sTemp & "<div class='ui column'>"
                    sTemp = sTemp & "<b>PTS</b>" 'tpts
                    sTemp = sTemp & "</div>"
                    sTemp = sTemp & "<div class='ui column'>"
                    sTemp = sTemp & "<b>PA</b>" 'Opts
                    sTemp = sTemp & "</div>"
                    sTemp = sTemp & "<div class='ui column'>"
                    sTemp = sTemp & "<b>FG%</b>" 'fg%
                    sTemp = sTemp & "</div>"
                    sTemp = sTemp & "<div class='ui column'>"
                    sTemp = sTemp & "<b>AST</b>" 'ast
                    sTemp = sTemp & "</div>"
                    sTemp = sTemp & "<div class='ui column'>"
                    sTemp = sTemp & "<b>REB</b>" 'reb
                    sTemp = sTemp & "</div>"
                    sTemp = sTemp & "<div class='ui column'>"
                    sTemp = sTemp & "<b>BLK</b>" 'blk
                    sTemp = sTemp & "</div>"
                    sTemp = sTemp & "<div class='ui column'>"
                    sTemp = sTemp & "<b>STL</b>" 'stl
                    sTemp = sTemp & "</div>"
                    sTemp = sTemp & "<div class='ui column'>"
                    sTemp = sTemp & "<b>STRK</b>" 'streak
                    sTemp = sTemp & "</div>"
                    sTemp = sTemp & "<div class='ui column'>"
                    sTemp = sTemp & "<b>L10</b>" 'last 10
                    sTemp = sTemp & "</div>"
                    sTemp = sTemp & "</div>" '---END GRID

                    ' These locals are shared by both team rows; each team's block overwrites
                    ' every one of them before its row is written.
                    Dim dblTPTS As Double
                    Dim dblOPTS As Double
                    Dim dblFGper As Double
                    Dim dblAST As Double
                    Dim dblREB As Double
                    Dim dblBLK As Double
                    Dim dblSTL As Double
                    Dim sStr As String
                    Dim sL10 As String

                    With TeamList(iVTeam)
                        ' Averages are computed only when the team has played at least one game
                        ' (TeamG > 0); otherwise every value is zeroed and the streak and last-ten
                        ' cells fall back to "-" and "0-0".
                        If TeamStatsList(.TeamID).TeamG > 0 Then
                            ' Per-game values are season totals divided by TeamG. For example,
                            ' 1500 points over 20 games gives 75.0.
                            dblTPTS = CDbl(TeamStatsList(.TeamID).TeamPoints / TeamStatsList(.TeamID).TeamG)
                            dblOPTS = CDbl(TeamStatsList(.TeamID).OpponentPoints / TeamStatsList(.TeamID).TeamG)
                            ' Field-goal percentage is made by over attempted, times 100. For
                            ' example, 600 of 1400 gives 42.857, which the "0.0" format shows as
                            ' 42.9%.
                            dblFGper = CDbl(TeamStatsList(.TeamID).TeamFGM / TeamStatsList(.TeamID).TeamFGA) * 100
                            dblAST = CDbl(TeamStatsList(.TeamID).TeamAssists / TeamStatsList(.TeamID).TeamG)
                            dblREB = CDbl((TeamStatsList(.TeamID).TeamOffRebounds + TeamStatsList(.TeamID).TeamDefRebounds) / TeamStatsList(.TeamID).TeamG)
                            dblBLK = CDbl(TeamStatsList(.TeamID).TeamBlocks / TeamStatsList(.TeamID).TeamG)
                            dblSTL = CDbl(TeamStatsList(.TeamID).TeamSteals / TeamStatsList(.TeamID).TeamG)
                            ' The streak and last-ten texts come ready-formatted from GetStreak
                            ' and GetLast10 for the team's TeamID and are inserted into the row
                            ' unchanged.
                            sStr = GetStreak(.TeamID)
                            sL10 = GetLast10(.TeamID)
                        Else
                            dblTPTS = 0
                            dblOPTS = 0
                            dblFGper = 0
                            dblAST = 0
                            dblREB = 0
                            dblBLK = 0
                            dblSTL = 0
                            sStr = "-"
                            sL10 = "0-0"
                        End If
                    End With

                    ' The visitor's data row mirrors the header's ten columns, with a 25px logo in
                    ' the first cell. Each number is formatted with one decimal, and the FG cell
                    ' gets a literal % sign.
                    sTemp = sTemp & "<div class='ui ten column grid'>"
                    sTemp = sTemp & "<div class='ui column'>"
                    sTemp = sTemp & "<img src=disk://graphics/logos/" & TeamList(iVTeam).GetLogoPath() & " height='25px' width='25px'>" 'team logo
                    sTemp = sTemp & "</div>"
                    sTemp = sTemp & "<div class='ui column'>"
                    sTemp = sTemp & Format(dblTPTS, "0.0")
                    sTemp = sTemp & "</div>"
                    sTemp = sTemp & "<div class='ui column'>"
                    sTemp = sTemp & Format(dblOPTS, "0.0")
                    sTemp = sTemp & "</div>"
                    sTemp = sTemp & "<div class='ui column'>"
                    sTemp = sTemp & Format(dblFGper, "0.0") & "%"
                    sTemp = sTemp & "</div>"
                    sTemp = sTemp & "<div class='ui column'>"
                    sTemp = sTemp & Format(dblAST, "0.0")
                    sTemp = sTemp & "</div>"
                    sTemp = sTemp & "<div class='ui column'>"
                    sTemp = sTemp & Format(dblREB, "0.0")
                    sTemp = sTemp & "</div>"
                    sTemp = sTemp & "<div class='ui column'>"
                    sTemp = sTemp & Format(dblBLK, "0.0")
                    sTemp = sTemp & "</div>"
                    sTemp = sTemp & "<div class='ui column'>"
                    sTemp = sTemp & Format(dblSTL, "0.0")
                    sTemp = sTemp & "</div>"
                    sTemp = sTemp & "<div class='ui column'>"
                    sTemp = sTemp & sStr
                    sTemp = sTemp & "</div>"
                    sTemp = sTemp & "<div class='ui column'>"
                    sTemp = sTemp & sL10
                    sTemp = sTemp & "</div>"
                    sTemp = sTemp & "</div>" '---END GRID


                    ' The home team's averages are recomputed into the same locals with the same
                    ' zero-game fallback, so this block must run after the visitor row has been
                    ' appended.
                    With TeamList(iHTeam)
                        If TeamStatsList(.TeamID).TeamG > 0 Then
                            dblTPTS = CDbl(TeamStatsList(.TeamID).TeamPoints / TeamStatsList(.TeamID).TeamG)
                            dblOPTS = CDbl(TeamStatsList(.TeamID).OpponentPoints / TeamStatsList(.TeamID).TeamG)
                            dblFGper = CDbl(TeamStatsList(.TeamID).TeamFGM / TeamStatsList(.TeamID).TeamFGA) * 100
                            dblAST = CDbl(TeamStatsList(.TeamID).TeamAssists / TeamStatsList(.TeamID).TeamG)
                            dblREB = CDbl((TeamStatsList(.TeamID).TeamOffRebounds + TeamStatsList(.TeamID).TeamDefRebounds) / TeamStatsList(.TeamID).TeamG)
                            dblBLK = CDbl(TeamStatsList(.TeamID).TeamBlocks / TeamStatsList(.TeamID).TeamG)
                            dblSTL = CDbl(TeamStatsList(.TeamID).TeamSteals / TeamStatsList(.TeamID).TeamG)
                            sStr = GetStreak(.TeamID)
                            sL10 = GetLast10(.TeamID)
                        Else
                            dblTPTS = 0
                            dblOPTS = 0
                            dblFGper = 0
                            dblAST = 0
                            dblREB = 0
                            dblBLK = 0
                            dblSTL = 0
                            sStr = "-"
                            sL10 = "0-0"
                        End If
                    End With

                    ' The home team's data row has the same ten-cell layout as the visitor row
                    ' above it.
                    sTemp = sTemp & "<div class='ui ten column grid'>"
                    sTemp = sTemp & "<div class='ui column'>"
                    sTemp = sTemp & "<img src=disk://graphics/logos/" & TeamList(iHTeam).GetLogoPath() & " height='25px' width='25px'>" 'team logo
                    sTemp = sTemp & "</div>"
                    sTemp = sTemp & "<div class='ui column'>"
                    sTemp = sTemp & Format(dblTPTS, "0.0")
                    sTemp = sTemp & "</div>"
                    sTemp = sTemp & "<div class='ui column'>"
                    sTemp = sTemp & Format(dblOPTS, "0.0")
                    sTemp = sTemp & "</div>"
                    sTemp = sTemp & "<div class='ui column'>"
                    sTemp = sTemp & Format(dblFGper, "0.0") & "%"
                    sTemp = sTemp & "</div>"
                    sTemp = sTemp & "<div class='ui column'>"
                    sTemp = sTemp & Format(dblAST, "0.0")
                    sTemp = sTemp & "</div>"
                    sTemp = sTemp & "<div class='ui column'>"
                    sTemp = sTemp & Format(dblREB, "0.0")
                    sTemp = sTemp & "</div>"
                    sTemp = sTemp & "<div class='ui column'>"
                    sTemp = sTemp & Format(dblBLK, "0.0")
                    sTemp = sTemp & "</div>"
                    sTemp = sTemp & "<div class='ui column'>"
                    sTemp = sTemp & Format(dblSTL, "0.0")
                    sTemp = sTemp & "</div>"
                    sTemp = sTemp & "<div class='ui column'>"
                    sTemp = sTemp & sStr
                    sTemp = sTemp & "</div>"
                    sTemp = sTemp & "<div class='ui column'>"
                    sTemp = sTemp & sL10
                    sTemp = sTemp & "</div>"
                    sTemp = sTemp & "</div>"


                    ' The full body, containing both leader grids, the injury report and the
                    ' team-stats table, replaces #previewarea in a single call after all the
                    ' pieces have been concatenated.
                    g_webUI.html("#previewarea", sTemp, False)

                    ' Finally the page script vbPreviewGame receives the visitor and home team
                    ' indexes, in that order, as quoted strings. It runs only after both regions
                    ' have been filled.
                    webui.executeJavaScript("vbPreviewGame('" & iVTeam & "', '" & iHTeam & "')")
                End If
            End If
        Next

        ' Reached after the schedule scan ends, whether or not a game matched. The handler returns
        ' no value, and callers get their result only through the page updates above.
        Return Nothing

    End Function


#End Region

End Class
