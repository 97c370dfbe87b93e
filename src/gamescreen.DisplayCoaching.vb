' Builds the in-game coaching box-score table for one team side as HTML, and refreshes that team's
' logo areas on the page. loadDisplayCoaching reads the side from the incoming JS data object and
' calls UpdateCoachHeading to push logo markup into three page elements. It then walks the side's
' roster through the shared game-state arrays mTeam, mPlayers, mStats and mInGame, plus
' PlayerList, and emits a thead and tbody string. Before returning that markup it calls
' UpdateOnFloor for the same side. Every shared array is indexed by side first and roster slot
' second. The returned string holds only the head and body, so the caller supplies the enclosing
' table element.
Imports System.Drawing
Imports System.Text
Imports ElectricUI

Partial Public Class gamescreen
    Inherits BasePageHandler
    Implements ICustomPageBackground

    Function loadDisplayCoaching(ByVal webui As WebUI, ByVal jsonObj As Object) As Object

        ' Collects the whole table head and body; its text is the method's return value.
        Dim sb As New System.Text.StringBuilder()
        Dim iSide As Integer
        Dim i As Integer
        Dim a As Integer
        Dim FGP As String
        Dim FTP As String
        Dim FG3P As String
        Dim iDepth As Integer

        ' False renders the row in grey; it is recomputed for each player before that player's row
        ' is built.
        Dim bEnable As Boolean
        Dim sString As String
        Dim sColor As String
        Dim iValue As Integer
        Dim sDiv As String
        ' Sort key for the position cell. Values 1 to 5 are the five starters in PG, SG, SF, PF, C
        ' order, 6 to 15 are bench slots 1 to 10, and 0 means the player is not on the depth
        ' chart.
        Dim hDepth As Integer
        ' Display text for the plus/minus cell; the raw number goes separately into data-sort.
        Dim onfloor As String

        ' The side value is used as the first index into every side-keyed array below, so it must
        ' be a valid side index for mTeam, mPlayers, mStats and mInGame.
        iSide = HelperLib.getValueFromJSDataObject(jsonObj, "stratdisplayteam", Nothing)
        ' The heading depends only on the side, so it is refreshed before any row is built.
        UpdateCoachHeading(iSide)

        ' This header defines 36 columns. Each of the four row templates below must emit cells in
        ' exactly this order, or values land under the wrong heading.
        sb.Append("<thead><tr><th>pid</th><th>outofgame</th><th>NO</th><th>POS</th><th>PLAYER</th><th>ENERGY</th><th>MIN</th><th>PTS</th><th>FG</th><th>FG%</th><th>FT</th><th>FT%</th><th>3P</th><th>3P%</th><th>A</th><th>OR</th><th>DR</th><th>ST</th><th>BK</th><th>TO</th><th>PF</th><th>+/-</th><th>FGI</th><th>FGJ</th><th>FTS</th><th>SCR</th><th>PAS</th><th>HDL</th><th>ORB</th><th>DRB</th><th>DEF</th><th>BLK</th><th>STL</th><th>DRFL</th><th>DI</th><th>IQ</th></tr></thead>")
        sb.Append("<tbody>")

        ' Roster slots are 1-based. The same slot i indexes both mPlayers and mStats, so the two
        ' arrays must stay aligned per side.
        For i = 1 To mTeam(iSide).NumPlayers
            ' Slots with a PlayerID of zero or less are empty and produce no row at all.
            If mPlayers(iSide, i).PlayerID > 0 Then
                ' A row is disabled only when free throws remain, this side has possession and
                ' this player is the one holding the ball. The holder is matched by comparing
                ' PlayerIDs, because mInGame is indexed by on-court slot rather than roster slot.
                ' Every other player, on either side, stays enabled.
                If (mPossession.FoulShotsLeft > 0) Then
                    If mWorking.Possession = iSide Then
                        If (mInGame(iSide, mWorking.PlayerWithBall).PlayerID = mPlayers(iSide, i).PlayerID) Then
                            bEnable = False
                        Else
                            bEnable = True
                        End If
                    Else
                        bEnable = True
                    End If

                Else
                    bEnable = True
                End If

                ' Zero attempts show "-" instead of dividing by zero. Otherwise the ratio is
                ' formatted with three decimals and no leading digit, so 5 made of 12 attempted
                ' gives ".417".
                If (mStats(iSide, i).FGA = 0) Then
                    FGP = "-"
                Else
                    FGP = Format(mStats(iSide, i).FGM / mStats(iSide, i).FGA, ".000")
                End If
                If (mStats(iSide, i).FTA = 0) Then
                    FTP = "-"
                Else
                    FTP = Format(mStats(iSide, i).FTM / mStats(iSide, i).FTA, ".000")
                End If
                If (mStats(iSide, i).FGA3 = 0) Then
                    FG3P = "-"
                Else
                    FG3P = Format(mStats(iSide, i).FGM3 / mStats(iSide, i).FGA3, ".000")
                End If

                ' Energy is truncated with Int and then passed through AdjustEN. The adjusted
                ' value drives three things: the bar colour, the bar width and the cell's
                ' data-order sort key.
                iValue = Int(mPlayers(iSide, i).Rating_CurrentEnergy)
                iValue = AdjustEN(iValue)

                ' The colour bands are checked from the top down, so the first threshold met wins.
                ' For example, 75 fails the 99 and 90 tests and takes the third band, and anything
                ' under 30 takes the last colour.
                If (iValue >= 99) Then
                    sColor = "#21BA45"
                ElseIf (iValue >= 90) Then
                    sColor = "#66DA81"
                ElseIf (iValue >= 70) Then
                    sColor = "#B4D95D"
                ElseIf (iValue >= 50) Then
                    sColor = "#DDC928"
                ElseIf (iValue >= 30) Then
                    sColor = "#EFBC72"
                Else
                    sColor = "#D95E5E"
                End If
                ' The inner span's width is the adjusted energy read as a percentage, so a value
                ' of 75 fills three quarters of the meter.
                sDiv = "<div class='meter'>"
                sDiv = sDiv & "<span style='background-color: " & sColor & "; width: " & iValue & "%'></span>"
                sDiv = sDiv & "</div>"


                ' Ratings, name, jersey number and position come from PlayerList keyed by
                ' PlayerID, while game stats come from mStats by slot. The ID stored in mPlayers
                ' links the two sources.
                With PlayerList.Item(mPlayers(iSide, i).PlayerID)
                    ' Starter positions are tested first, so a player listed as a starter never
                    ' gets a bench key.
                    If (mTeam(iSide).Depth_PG1 = .PlayerID) Then
                        hDepth = 1
                    ElseIf (mTeam(iSide).Depth_SG1 = .PlayerID) Then
                        hDepth = 2
                    ElseIf (mTeam(iSide).Depth_SF1 = .PlayerID) Then
                        hDepth = 3
                    ElseIf (mTeam(iSide).Depth_PF1 = .PlayerID) Then
                        hDepth = 4
                    ElseIf (mTeam(iSide).Depth_C1 = .PlayerID) Then
                        hDepth = 5
                    Else
                        hDepth = 0
                        ' The bench scan has no early exit, so if an ID appears in more than one
                        ' bench slot the last match wins. A player found only in bench slot 3 gets
                        ' key 8.
                        For a = 1 To 10
                            If (mTeam(iSide).Depth_Bench(a) = .PlayerID) Then
                                hDepth = a + 5
                            End If
                        Next
                    End If
                    ' Positive values get an explicit plus sign, so 4 shows as "+4", while -3
                    ' shows as "-3" and zero shows as "0".
                    If (mStats(iSide, i).OnFloor > 0) Then
                        onfloor = "+" & mStats(iSide, i).OnFloor
                    Else
                        onfloor = mStats(iSide, i).OnFloor
                    End If

                    ' In exhibition, demo and Dreamlife games the name is plain text. In every
                    ' other game type it is wrapped in a player-link anchor that carries a
                    ' playerID attribute. Or evaluates all three comparisons here, which only
                    ' costs extra reads of GamePlayType.
                    If (GamePlayType = eGameType.Exhibition Or GamePlayType = eGameType.DemoA Or GamePlayType = eGameType.Dreamlife) Then
                        ' The disabled and enabled templates differ only in the grey style on the
                        ' tr element. Any column change must be made in all four templates of this
                        ' method.
                        If (bEnable = False) Then
                            ' Minutes round any partial minute up: 0 seconds gives 0, 60 gives 1,
                            ' and 61 gives 2.
                            sb.Append("<tr style='color:#999999'>" & _
                                  "<td>" & .PlayerID & "</td>" & _
                                  "<td>" & mPlayers(iSide, i).IsOutOfGame & "</td>" & _
                                  "<td>" & .JerseyNum & "</td>" & _
                                  "<td data-sort=" & hDepth & ">" & ConvertPosition(.Position) & "</td>" & _
                                  "<td>" & .GetFirstName & " " & .GetLastName & "</td>" & _
                                  "<td data-order=" & iValue & ">" & sDiv & "</td>" & _
                                  "<td>" & Int((mStats(iSide, i).SecondsPlayed + 59) / 60) & "</td>" & _
                                  "<td>" & mStats(iSide, i).Points & "</td>" & _
                                  "<td>" & mStats(iSide, i).FGM & "/" & mStats(iSide, i).FGA & "</td>" & _
                                  "<td>" & FGP & "</td>" & _
                                  "<td>" & mStats(iSide, i).FTM & "/" & mStats(iSide, i).FTA & "</td>" & _
                                  "<td>" & FTP & "</td>" & _
                                  "<td>" & mStats(iSide, i).FGM3 & "/" & mStats(iSide, i).FGA3 & "</td>" & _
                                  "<td>" & FG3P & "</td>" & _
                                  "<td>" & mStats(iSide, i).Assists & "</td>" & _
                                  "<td>" & mStats(iSide, i).ORebs & "</td>" & _
                                  "<td>" & mStats(iSide, i).DRebs & "</td>" & _
                                  "<td>" & mStats(iSide, i).Steals & "</td>" & _
                                  "<td>" & mStats(iSide, i).Blocks & "</td>" & _
                                  "<td>" & mStats(iSide, i).Turnovers & "</td>" & _
                                  "<td>" & mStats(iSide, i).Fouls & "</td>" & _
                                  "<td data-sort=" & mStats(iSide, i).OnFloor & ">" & onfloor & "</td>" & _
                                  "<td>" & .GetFGI(3) & "</td>" & _
                                  "<td>" & .GetFGJ(3) & "</td>" & _
                                  "<td>" & .GetFT(3) & "</td>" & _
                                  "<td>" & .GetScoring(3) & "</td>" & _
                                  "<td>" & .GetPassing(3) & "</td>" & _
                                  "<td>" & .GetHandling(3) & "</td>" & _
                                  "<td>" & .GetOReb(3) & "</td>" & _
                                  "<td>" & .GetDReb(3) & "</td>" & _
                                  "<td>" & .GetDefender(3) & "</td>" & _
                                  "<td>" & .GetBlock(3) & "</td>" & _
                                  "<td>" & .GetSteal(3) & "</td>" & _
                                  "<td>" & .GetDrawFoul(3) & "</td>" & _
                                  "<td>" & .GetDiscipline(3) & "</td>" & _
                                  "<td>" & .GetBballIQ(3) & "</td>" & _
                                         "</tr>")
                        Else
                            ' This is the enabled row for the no-link game types; its cells match
                            ' the grey template one for one.
                            sb.Append("<tr>" & _
                                "<td>" & .PlayerID & "</td>" & _
                                 "<td>" & mPlayers(iSide, i).IsOutOfGame & "</td>" & _
                                "<td>" & .JerseyNum & "</td>" & _
                                  "<td data-sort=" & hDepth & ">" & ConvertPosition(.Position) & "</td>" & _
                                "<td>" & .GetFirstName & " " & .GetLastName & "</td>" & _
                                "<td data-order=" & iValue & ">" & sDiv & "</td>" & _
                                "<td>" & Int((mStats(iSide, i).SecondsPlayed + 59) / 60) & "</td>" & _
                                "<td>" & mStats(iSide, i).Points & "</td>" & _
                                "<td>" & mStats(iSide, i).FGM & "/" & mStats(iSide, i).FGA & "</td>" & _
                                "<td>" & FGP & "</td>" & _
                                "<td>" & mStats(iSide, i).FTM & "/" & mStats(iSide, i).FTA & "</td>" & _
                                "<td>" & FTP & "</td>" & _
                                "<td>" & mStats(iSide, i).FGM3 & "/" & mStats(iSide, i).FGA3 & "</td>" & _
                                "<td>" & FG3P & "</td>" & _
                                "<td>" & mStats(iSide, i).Assists & "</td>" & _
                                "<td>" & mStats(iSide, i).ORebs & "</td>" & _
                                "<td>" & mStats(iSide, i).DRebs & "</td>" & _
                                "<td>" & mStats(iSide, i).Steals & "</td>" & _
                                "<td>" & mStats(iSide, i).Blocks & "</td>" & _
                                "<td>" & mStats(iSide, i).Turnovers & "</td>" & _
                                "<td>" & mStats(iSide, i).Fouls & "</td>" & _
                                  "<td data-sort=" & mStats(iSide, i).OnFloor & ">" & onfloor & "</td>" & _
                                "<td>" & .GetFGI(3) & "</td>" & _
                                "<td>" & .GetFGJ(3) & "</td>" & _
                                "<td>" & .GetFT(3) & "</td>" & _
                                "<td>" & .GetScoring(3) & "</td>" & _
                                "<td>" & .GetPassing(3) & "</td>" & _
                                "<td>" & .GetHandling(3) & "</td>" & _
                                "<td>" & .GetOReb(3) & "</td>" & _
                                "<td>" & .GetDReb(3) & "</td>" & _
                                "<td>" & .GetDefender(3) & "</td>" & _
                                "<td>" & .GetBlock(3) & "</td>" & _
                                "<td>" & .GetSteal(3) & "</td>" & _
                                "<td>" & .GetDrawFoul(3) & "</td>" & _
                                "<td>" & .GetDiscipline(3) & "</td>" & _
                                "<td>" & .GetBballIQ(3) & "</td>" & _
                                       "</tr>")
                        End If
                    Else
                        ' In other game types the same disabled and enabled split applies, and
                        ' only the name cell changes, to carry the player link.
                        If (bEnable = False) Then
                            sb.Append("<tr style='color:#999999'>" & _
                                       "<td>" & .PlayerID & "</td>" & _
                                        "<td>" & mPlayers(iSide, i).IsOutOfGame & "</td>" & _
                                    "<td>" & .JerseyNum & "</td>" & _
                                      "<td data-sort=" & hDepth & ">" & ConvertPosition(.Position) & "</td>" & _
                                      "<td><a playerID=" & .PlayerID & " class='player-link'>" & .GetFirstName & " " & .GetLastName & "</a></td>" & _
                                      "<td data-order=" & iValue & ">" & sDiv & "</td>" & _
                                       "<td>" & Int((mStats(iSide, i).SecondsPlayed + 59) / 60) & "</td>" & _
                                       "<td>" & mStats(iSide, i).Points & "</td>" & _
                                       "<td>" & mStats(iSide, i).FGM & "/" & mStats(iSide, i).FGA & "</td>" & _
                                       "<td>" & FGP & "</td>" & _
                                        "<td>" & mStats(iSide, i).FTM & "/" & mStats(iSide, i).FTA & "</td>" & _
                                       "<td>" & FTP & "</td>" & _
                                       "<td>" & mStats(iSide, i).FGM3 & "/" & mStats(iSide, i).FGA3 & "</td>" & _
                                       "<td>" & FG3P & "</td>" & _
                                       "<td>" & mStats(iSide, i).Assists & "</td>" & _
                                       "<td>" & mStats(iSide, i).ORebs & "</td>" & _
                                       "<td>" & mStats(iSide, i).DRebs & "</td>" & _
                                       "<td>" & mStats(iSide, i).Steals & "</td>" & _
                                       "<td>" & mStats(iSide, i).Blocks & "</td>" & _
                                       "<td>" & mStats(iSide, i).Turnovers & "</td>" & _
                                       "<td>" & mStats(iSide, i).Fouls & "</td>" & _
                                                "<td data-sort=" & mStats(iSide, i).OnFloor & ">" & onfloor & "</td>" & _
                                       "<td>" & .GetFGI(3) & "</td>" & _
                                       "<td>" & .GetFGJ(3) & "</td>" & _
                                       "<td>" & .GetFT(3) & "</td>" & _
                                       "<td>" & .GetScoring(3) & "</td>" & _
                                       "<td>" & .GetPassing(3) & "</td>" & _
                                       "<td>" & .GetHandling(3) & "</td>" & _
                                       "<td>" & .GetOReb(3) & "</td>" & _
                                       "<td>" & .GetDReb(3) & "</td>" & _
                                       "<td>" & .GetDefender(3) & "</td>" & _
                                       "<td>" & .GetBlock(3) & "</td>" & _
                                       "<td>" & .GetSteal(3) & "</td>" & _
                                       "<td>" & .GetDrawFoul(3) & "</td>" & _
                                       "<td>" & .GetDiscipline(3) & "</td>" & _
                                       "<td>" & .GetBballIQ(3) & "</td>" & _
                                       "</tr>")
                        Else
                            ' This is the enabled linked row; the tr tag and the first cell are
                            ' joined on one line, but the column order is unchanged.
                            sb.Append("<tr><td>" & .PlayerID & "</td>" & _
                                        "<td>" & mPlayers(iSide, i).IsOutOfGame & "</td>" & _
                                    "<td>" & .JerseyNum & "</td>" & _
                                      "<td data-sort=" & hDepth & ">" & ConvertPosition(.Position) & "</td>" & _
                                      "<td><a playerID=" & .PlayerID & " class='player-link'>" & .GetFirstName & " " & .GetLastName & "</a></td>" & _
                                      "<td data-order=" & iValue & ">" & sDiv & "</td>" & _
                                       "<td>" & Int((mStats(iSide, i).SecondsPlayed + 59) / 60) & "</td>" & _
                                       "<td>" & mStats(iSide, i).Points & "</td>" & _
                                       "<td>" & mStats(iSide, i).FGM & "/" & mStats(iSide, i).FGA & "</td>" & _
                                       "<td>" & FGP & "</td>" & _
                                       "<td>" & mStats(iSide, i).FTM & "/" & mStats(iSide, i).FTA & "</td>" & _
                                       "<td>" & FTP & "</td>" & _
                                       "<td>" & mStats(iSide, i).FGM3 & "/" & mStats(iSide, i).FGA3 & "</td>" & _
                                       "<td>" & FG3P & "</td>" & _
                                       "<td>" & mStats(iSide, i).Assists & "</td>" & _
                                       "<td>" & mStats(iSide, i).ORebs & "</td>" & _
                                       "<td>" & mStats(iSide, i).DRebs & "</td>" & _
                                       "<td>" & mStats(iSide, i).Steals & "</td>" & _
                                       "<td>" & mStats(iSide, i).Blocks & "</td>" & _
                                       "<td>" & mStats(iSide, i).Turnovers & "</td>" & _
                                       "<td>" & mStats(iSide, i).Fouls & "</td>" & _
                                                "<td data-sort=" & mStats(iSide, i).OnFloor & ">" & onfloor & "</td>" & _
                                       "<td>" & .GetFGI(3) & "</td>" & _
                                       "<td>" & .GetFGJ(3) & "</td>" & _
                                       "<td>" & .GetFT(3) & "</td>" & _
                                       "<td>" & .GetScoring(3) & "</td>" & _
                                       "<td>" & .GetPassing(3) & "</td>" & _
                                       "<td>" & .GetHandling(3) & "</td>" & _
                                       "<td>" & .GetOReb(3) & "</td>" & _
                                       "<td>" & .GetDReb(3) & "</td>" & _
                                       "<td>" & .GetDefender(3) & "</td>" & _
                                       "<td>" & .GetBlock(3) & "</td>" & _
                                       "<td>" & .GetSteal(3) & "</td>" & _
                                       "<td>" & .GetDrawFoul(3) & "</td>" & _
                                       "<td>" & .GetDiscipline(3) & "</td>" & _
                                       "<td>" & .GetBballIQ(3) & "</td>" & _
                                       "</tr>")
                        End If

                    End If

                End With
            End If
        Next

        ' Closes the body; the string never contains a table or tfoot element.
        sb.Append("</tbody>")

        ' Runs for the same side after every row has been appended, and before the markup is
        ' handed back to the caller.
        UpdateOnFloor(iSide)

        ' The result is typed Object but is always the String built above.
        Return sb.ToString

    End Function

    ''' <summary>
    ''' Writes logo markup for the chosen side into three page elements through g_webUI.html: the
    ''' two heading sections and a background filler.
    ''' </summary>
    Private Sub UpdateCoachHeading(ByVal iSide As Integer)

        Dim sColor As String
        Dim sLogoSection As String

        ' FromOle turns the team's stored OLE colour integer into a Color, and ToHtml turns that
        ' into an HTML colour string.
        sColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(iSide).PrimeColor))
        sLogoSection = "<image src='disk://graphics/logos/" & mTeam(iSide).LogoPath & "' height='45px' width='45px'>"
        sLogoSection = sLogoSection & "<font style='font-family: Oswald; color:" & sColor & "; font-size: 26pt'>" & UCase(mTeam(iSide).SchoolName) & "</font>"
        ' Both heading elements receive only the 75-pixel logo image assigned here.
        sLogoSection = "<image src='disk://graphics/logos/" & mTeam(iSide).LogoPath & "' height='75px' width='75px'>"
        g_webUI.html("#teamlogosection", sLogoSection, False)
        g_webUI.html("#teamlogosection2", sLogoSection, False)

        ' Places a large, faint copy of the logo at a fixed page position, independent of
        ' scrolling, in the #logofiller element.
        sLogoSection = "<img style='position:fixed; left:1460px; top:730px; width:350px; height:350px; opacity:0.2' src=disk://graphics/logos/" & mTeam(iSide).LogoPath & ">"
        g_webUI.html("#logofiller", sLogoSection, False)

    End Sub


End Class
