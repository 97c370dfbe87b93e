' Builds the HTML and flags for the in-game coaching panel for the home side (team 0) and the
' visitor side (team 1). It reads shared game state such as mWorking, mPossession, mTeam,
' mPlayers, mInGame and their stats arrays. The coaching and home-stats builders first write each
' on-court record from mInGame and mInGameStats back into the matching roster slot of mPlayers and
' mStats, so the roster tables show live energy and box-score numbers. loadUpdateTimeout decides
' whether a timeout or a motivate action is offered and fills the player dropdowns, and
' loadCallPlay stores the chosen play and may pick an offensive or defensive set. The table
' builders return a thead/tbody string, and the header labels are pushed straight into the page
' through g_webUI.
Imports System.Text
Imports System.Threading
Imports ElectricUI

Partial Public Class gamescreen2d
    Inherits BasePageHandler
    Implements ICustomPageBackground





    ''' <summary>
    ''' Returns a dictionary with "timeout" and "motivate" flags for the team given in
    ''' stratdisplayteam. Both flags are False unless a regular or media timeout is running. Because
    ''' And binds tighter than Or, the control test reads as (team 0 and home user-controlled) or
    ''' (team 1 and visitor user-controlled). Motivate needs only that test, while timeout also
    ''' needs the team to hold possession. Example: team 1 on defence during a media timeout with
    ''' VisitorControl = 1 gives timeout False and motivate True.
    ''' </summary>
    Public Function loadUpdateTimeout(webui As WebUI, jsonObj As Object) As Object

        Dim response As New Dictionary(Of String, Object)
        Dim team As Integer
        Dim i As Integer
        Dim mActualTimeout As Boolean
        Dim mActualMotivate As Boolean
        Dim sb As New StringBuilder

        team = getValueFromJSDataObject(jsonObj, "stratdisplayteam")

        If mWorking.IsTimeout = True Or mWorking.MediaTimeOut = True Then
            If mWorking.Possession = team Then
                If team = 0 And HomeControl = 1 Or team = 1 And VisitorControl = 1 Then
                    mActualTimeout = True
                Else
                    mActualTimeout = False
                End If
            Else
                mActualTimeout = False
            End If

            If team = 0 And HomeControl = 1 Or team = 1 And VisitorControl = 1 Then
                mActualMotivate = True
            Else
                mActualMotivate = False
            End If

        Else
            mActualTimeout = False
            mActualMotivate = False
        End If


        'LOAD TIMEOUT
        response.Add("timeout", mActualTimeout)
        response.Add("motivate", mActualMotivate)
        ' The option lists are rebuilt only when a timeout is offered. The first entry has value 0
        ' and is labelled No Player, and the next five come from on-court slots 1 to 5 of that
        ' team, keyed by PlayerID.
        If mActualTimeout = True Then
            sb.Append("<div Class='item' data-value='0'>No Player</div>")
            For i = 1 To 5

                sb.Append("<div Class='item' data-value='" & mInGame(team, i).PlayerID.ToString & "'>" & mInGame(team, i).FirstName & " " & mInGame(team, i).LastName & "</div>")
            Next

            ' The same option markup feeds both player selects of the side, and a team value other
            ' than 0 or 1 writes nothing to the page.
            If team = 0 Then
                webui.html("#ddhplayer1select", sb.ToString, False)
                webui.html("#ddhplayer2select", sb.ToString, False)
            ElseIf team = 1 Then
                webui.html("#ddvplayer1select", sb.ToString, False)
                webui.html("#ddvplayer2select", sb.ToString, False)
            End If

        End If

        Return response

    End Function

    ''' <summary>
    ''' Saves the play call and the two chosen players in PlayerCalled slots 1 and 2, then may
    ''' choose a set for each user-controlled side. On offence, a new offense set is picked only
    ''' while that side's PlayCalled is 0. On defence, a new defense set is picked only when
    ''' mWorking.Defenders names that side and the current DefenseSet is 5 or less. The checks read
    ''' mTeam(0) and mTeam(1) directly, not the team just written, so a call for one side can also
    ''' cause the other side's set to be chosen. Returns Nothing.
    ''' </summary>
    Public Function loadCallPlay(webui As WebUI, jsonObj As Object) As Object

        Dim response As String
        Dim team As Integer
        Dim playcall As Integer
        Dim p1 As Integer
        Dim p2 As Integer
        Dim i As Integer

        team = getValueFromJSDataObject(jsonObj, "stratdisplayteam")
        playcall = getValueFromJSDataObject(jsonObj, "playcall")
        p1 = getValueFromJSDataObject(jsonObj, "p1")
        p2 = getValueFromJSDataObject(jsonObj, "p2")

        mTeam(team).PlayCalled = playcall
        mTeam(team).PlayerCalled(1) = p1
        mTeam(team).PlayerCalled(2) = p2

        If HomeControl = 1 Then
            If mWorking.Possession = 0 Then
                If mTeam(0).PlayCalled = 0 Then
                    mPossession.OffenseSet = GetOffenseSet()
                End If
            Else
                If mWorking.Defenders = 0 And mPossession.DefenseSet <= 5 Then
                    mPossession.DefenseSet = GetDefenseSet()
                End If

            End If
        End If

        If VisitorControl = 1 Then
            If mWorking.Possession = 1 Then
                If mTeam(1).PlayCalled = 0 Then
                    mPossession.OffenseSet = GetOffenseSet()
                End If
            Else
                If mWorking.Defenders = 1 And mPossession.DefenseSet <= 5 Then
                    mPossession.DefenseSet = GetDefenseSet()
                End If
            End If
        End If

        Return Nothing

    End Function

    ''' <summary>
    ''' Builds the coaching table for the team in stratdisplayteam and returns it as a thead/tbody
    ''' string. UpdateOnFloor(team) runs only after all rows are built.
    ''' </summary>
    Public Function loadDisplayCoaching(webui As WebUI, jsonObj As Object) As Object

        Dim team As Integer
        Dim html As New StringBuilder
        Dim i As Integer
        Dim tm As Integer
        Dim energy As Integer
        Dim strokeColor As String
        Dim bar As String
        Dim showPoss As Boolean

        Dim d As Integer



        ' Both teams are synced, not just the displayed one. A roster slot whose nonzero PlayerID
        ' matches one of the five on-court slots is assigned that on-court record and its stats,
        ' so later reads from mPlayers and mStats see live energy, minutes and points. Slots with
        ' PlayerID 0 are skipped, so empty entries never match each other.
        For tm = 0 To 1
            For i = 1 To mTeam(tm).NumPlayers
                For d = 1 To 5
                    If mPlayers(tm, i).PlayerID = mInGame(tm, d).PlayerID And mPlayers(tm, i).PlayerID > 0 Then
                        mPlayers(tm, i) = mInGame(tm, d)
                        mStats(tm, i) = mInGameStats(tm, d)
                    End If
                Next
            Next
        Next


        team = getValueFromJSDataObject(jsonObj, "stratdisplayteam")

        'LOAD COACHING
        html.Append("<thead><tr><th>pid</th><th>outofgame</th><th>NO</th><th>POS</th><th>PLAYER</th><th>ENERGY</th><th>MIN</th><th>PTS</th><th>PF</th></tr></thead>")
        html.Append("<tbody>")

        Dim teamcolor As String = ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(team).PrimeColor))

        For i = 1 To mTeam(team).NumPlayers
            If mPlayers(team, i).PlayerID > 0 Then


                ' A row is greyed out only for the player holding the ball while that player's
                ' team still has foul shots to take; every other case leaves the row normal.
                ' PlayerWithBall indexes mInGame, so the on-court slot, not the roster slot, is
                ' compared by PlayerID.
                If mPossession.FoulShotsLeft > 0 Then
                    If mWorking.Possession = team Then
                        If mInGame(team, mWorking.PlayerWithBall).PlayerID = mPlayers(team, i).PlayerID Then
                            showPoss = False
                        Else
                            showPoss = True
                        End If
                    Else
                        showPoss = True
                    End If
                Else
                    showPoss = True
                End If

                If mStats(team, i).FGA = 0 Then
                Else
                    Format(mStats(team, i).FGM / mStats(team, i).FGA, ".000")
                End If

                If mStats(team, i).FTA = 0 Then
                Else
                    Format(mStats(team, i).FTM / mStats(team, i).FTA, ".000")
                End If

                If mStats(team, i).FGA3 = 0 Then
                Else
                    Format(mStats(team, i).FGM3 / mStats(team, i).FGA3, ".000")
                End If

                ' Current energy is truncated with Int and then passed through AdjustEN. The
                ' result sets both the colour band and the bar width as a percentage.
                energy = Int(mPlayers(team, i).Rating_CurrentEnergy)

                energy = AdjustEN(energy)


                ' The bands are checked from the top, so the first match wins: 95 falls to the
                ' second green, 69 to yellow, and anything under 30 to red.
                If energy >= 99 Then
                    strokeColor = "#21BA45" 'Green
                ElseIf energy >= 90 Then
                    strokeColor = "#66DA81" 'Green
                ElseIf energy >= 70 Then
                    strokeColor = "#B4D95D" 'Vibrant Yellow
                ElseIf energy >= 50 Then
                    strokeColor = "#DDC928" 'Yellow
                ElseIf energy >= 30 Then
                    strokeColor = "#EFBC72" 'Orange
                Else
                    strokeColor = "#D95E5E"
                End If

                bar = "<div class='meter' style='height:8px; background-color: #333333'>"
                bar = bar & "<span style='background-color: " & strokeColor & "; width: " & energy & "%'></span>"
                bar = bar & "</div>"

                ' Identity fields (ID, jersey, position and name) come from the PlayerList entry
                ' for this PlayerID. The out-of-game flag, energy and stats come from the per-game
                ' arrays.
                With PlayerList.Item(mPlayers(team, i).PlayerID)

                    ' The two row variants differ only in the grey text colour. Minutes round
                    ' partial minutes up: 61 seconds gives Int((61 + 59) / 60) = 2, while 0
                    ' seconds gives Int(59 / 60) = 0. The data-sort and data-order attributes
                    ' carry the raw position code and energy, so sorting uses those values instead
                    ' of the shown label or bar.
                    If showPoss = False Then
                        html.Append("<tr style='color:#999999'><td>" & .PlayerID & "</td><td>" & mPlayers(team, i).IsOutOfGame & "</td><td>" & .JerseyNum & "</td><td data-sort=" & .Position & ">" & ConvertPosition(.Position) & "</td><td><a playerID=" & .PlayerID & " class='player-link'>" & .GetFirstName & " " & .GetLastName & "</a></td><td data-order=" & energy & ">" & bar & "</td><td>" & Int((mStats(team, i).SecondsPlayed + 59) / 60) & "</td><td>" & mStats(team, i).Points & "</td><td>" & mStats(team, i).Fouls & "</td></tr>")
                    Else
                        html.Append("<tr><td>" & .PlayerID & "</td><td>" & mPlayers(team, i).IsOutOfGame & "</td><td>" & .JerseyNum & "</td><td data-sort=" & .Position & ">" & ConvertPosition(.Position) & "</td><td><a playerID=" & .PlayerID & " class='player-link'>" & .GetFirstName & " " & .GetLastName & "</a></td><td data-order=" & energy & ">" & bar & "</td><td>" & Int((mStats(team, i).SecondsPlayed + 59) / 60) & "</td><td>" & mStats(team, i).Points & "</td><td>" & mStats(team, i).Fouls & "</td></tr>")
                    End If

                End With

            End If
        Next

        html.Append("</tbody>")


        UpdateOnFloor(team)

        Return html.ToString

    End Function


    ''' <summary>
    ''' Builds the home ratings table. The team label uses the team's primary colour, converted from
    ''' an OLE value to an HTML colour. It is written into #hrosterheader through the global
    ''' g_webUI, not through the webui argument.
    ''' </summary>
    Public Function loadDisplayHRoster(webui As WebUI, jsonObj As Object) As Object

        Dim html As New StringBuilder
        Dim i As Integer

        'LOAD HOME ROSTER
        Dim teamcolor As String = ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(0).PrimeColor))
        Dim header As String = "<div class='ui label' style='background-color:" & teamcolor & "; color:white;font-family: Oswald'>" & UCase(mTeam(0).SchoolName) & " " & UCase(mTeam(0).MascotName) & "</div>"

        g_webUI.html("#hrosterheader", header, False)

        html.Append("<thead><tr><th>pid</th><th>NO</th><th>POS</th><th style='width:20%'>PLAYER</th><th>FGI</th><th>FGJ</th><th>FG3</th><th>FT</th><th>SCR</th><th>PAS</th><th>HDL</th><th>ORB</th><th>DRB</th><th>DEF</th><th>BLK</th><th>STL</th><th>DFL</th><th>DI</th><th>IQ</th></tr></thead>")
        html.Append("<tbody>")
        For i = 1 To mTeam(0).NumPlayers
            If mPlayers(0, i).PlayerID > 0 Then
                With PlayerList.Item(mPlayers(0, i).PlayerID)
                    ' In Exhibition, DemoA and Dreamlife games the name is plain text; in other
                    ' game types it is a player-link anchor carrying the PlayerID. Every rating
                    ' getter is called with 3.
                    If GamePlayType = eGameType.Exhibition Or GamePlayType = eGameType.DemoA Or GamePlayType = eGameType.Dreamlife Then
                        html.Append("<tr><td>" & .PlayerID & "</td><td>" & .JerseyNum & "</td><td data-sort=" & .Position & ">" & ConvertPosition(.Position) & "</td><td>" & .GetFirstName & " " & .GetLastName & "</td><td>" & .GetFGI(3) & "</td><td>" & .GetFGJ(3) & "</td><td>" & .GetFG3(3) & "</td><td>" & .GetFT(3) & "</td><td>" & .GetScoring(3) & "</td><td>" & .GetPassing(3) & "</td><td>" & .GetHandling(3) & "</td><td>" & .GetOReb(3) & "</td><td>" & .GetDReb(3) & "</td><td>" & .GetDefender(3) & "</td><td>" & .GetBlock(3) & "</td><td>" & .GetSteal(3) & "</td><td>" & .GetDrawFoul(3) & "</td><td>" & .GetDiscipline(3) & "</td><td>" & .GetBballIQ(3) & "</td></tr>")
                    Else
                        html.Append("<tr><td>" & .PlayerID & "</td><td>" & .JerseyNum & "</td><td data-sort=" & .Position & ">" & ConvertPosition(.Position) & "</td><td><a playerID=" & .PlayerID & " class='player-link'>" & .GetFirstName & " " & .GetLastName & "</a></td><td>" & .GetFGI(3) & "</td><td>" & .GetFGJ(3) & "</td><td>" & .GetFG3(3) & "</td><td>" & .GetFT(3) & "</td><td>" & .GetScoring(3) & "</td><td>" & .GetPassing(3) & "</td><td>" & .GetHandling(3) & "</td><td>" & .GetOReb(3) & "</td><td>" & .GetDReb(3) & "</td><td>" & .GetDefender(3) & "</td><td>" & .GetBlock(3) & "</td><td>" & .GetSteal(3) & "</td><td>" & .GetDrawFoul(3) & "</td><td>" & .GetDiscipline(3) & "</td><td>" & .GetBballIQ(3) & "</td></tr>")
                    End If

                End With
            End If
        Next
        html.Append("</tbody>")


        Return html.ToString

    End Function

    ''' <summary>
    ''' Mirrors loadDisplayHRoster for team 1 and writes its label into #vrosterheader, so column
    ''' changes must be made in both builders to keep the tables matching.
    ''' </summary>
    Public Function loadDisplayVRoster(webui As WebUI, jsonObj As Object) As Object

        Dim html As New StringBuilder
        Dim i As Integer

        Dim teamcolor As String = ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(1).PrimeColor))
        Dim header As String = "<div class='ui label' style='background-color:" & teamcolor & "; color:white;font-family: Oswald'>" & UCase(mTeam(1).SchoolName) & " " & UCase(mTeam(1).MascotName) & "</div>"

        g_webUI.html("#vrosterheader", header, False)


        'LOAD VISITOR ROSTER
        html.Append("<thead><tr><th>pid</th><th>NO</th><th>POS</th><th style='width:20%'>PLAYER</th><th>FGI</th><th>FGJ</th><th>FG3</th><th>FT</th><th>SCR</th><th>PAS</th><th>HDL</th><th>ORB</th><th>DRB</th><th>DEF</th><th>BLK</th><th>STL</th><th>DFL</th><th>DI</th><th>IQ</th></tr></thead>")
        html.Append("<tbody>")
        For i = 1 To mTeam(1).NumPlayers
            If mPlayers(1, i).PlayerID > 0 Then
                With PlayerList.Item(mPlayers(1, i).PlayerID)
                    If GamePlayType = eGameType.Exhibition Or GamePlayType = eGameType.DemoA Or GamePlayType = eGameType.Dreamlife Then
                        html.Append("<tr><td>" & .PlayerID & "</td><td>" & .JerseyNum & "</td><td data-sort=" & .Position & ">" & ConvertPosition(.Position) & "</td><td>" & .GetFirstName & " " & .GetLastName & "</td><td>" & .GetFGI(3) & "</td><td>" & .GetFGJ(3) & "</td><td>" & .GetFG3(3) & "</td><td>" & .GetFT(3) & "</td><td>" & .GetScoring(3) & "</td><td>" & .GetPassing(3) & "</td><td>" & .GetHandling(3) & "</td><td>" & .GetOReb(3) & "</td><td>" & .GetDReb(3) & "</td><td>" & .GetDefender(3) & "</td><td>" & .GetBlock(3) & "</td><td>" & .GetSteal(3) & "</td><td>" & .GetDrawFoul(3) & "</td><td>" & .GetDiscipline(3) & "</td><td>" & .GetBballIQ(3) & "</td></tr>")
                    Else
                        html.Append("<tr><td>" & .PlayerID & "</td><td>" & .JerseyNum & "</td><td data-sort=" & .Position & ">" & ConvertPosition(.Position) & "</td><td><a playerID=" & .PlayerID & " class='player-link'>" & .GetFirstName & " " & .GetLastName & "</a></td><td>" & .GetFGI(3) & "</td><td>" & .GetFGJ(3) & "</td><td>" & .GetFG3(3) & "</td><td>" & .GetFT(3) & "</td><td>" & .GetScoring(3) & "</td><td>" & .GetPassing(3) & "</td><td>" & .GetHandling(3) & "</td><td>" & .GetOReb(3) & "</td><td>" & .GetDReb(3) & "</td><td>" & .GetDefender(3) & "</td><td>" & .GetBlock(3) & "</td><td>" & .GetSteal(3) & "</td><td>" & .GetDrawFoul(3) & "</td><td>" & .GetDiscipline(3) & "</td><td>" & .GetBballIQ(3) & "</td></tr>")
                    End If

                End With
            End If
        Next
        html.Append("</tbody>")


        Return html.ToString


    End Function

    ''' <summary>
    ''' Builds the home box-score table and writes the team label to #hstatsheader. Unlike
    ''' loadDisplayCoaching, it syncs on-court records back into the roster for team 0 only, so
    ''' visitor roster stats are not touched here.
    ''' </summary>
    Public Function loadDisplayHStats(webui As WebUI, jsonObj As Object) As Object

        Dim html As New StringBuilder
        Dim fg As String
        Dim fgpct As String
        Dim ft As String
        Dim ftpct As String
        Dim three As String
        Dim threepct As String
        Dim strokeColor As String
        Dim energy As Integer
        Dim oncourt As String
        Dim j As Integer
        Dim i As Integer
        Dim tm As Integer
        Dim header As String

        Dim teamcolor As String = ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(0).PrimeColor))

        header = "<div class='ui label' style='background-color:" & teamcolor & "; color:white;font-family: Oswald'>" & UCase(mTeam(0).SchoolName) & " " & UCase(mTeam(0).MascotName) & "</div>"

        g_webUI.html("#hstatsheader", header, False)

        html.Append("<thead><tr><th>pid</th><th>NO</th><th>POS</th><th style='width:20%'>PLAYER</th><th>MIN</th><th>PTS</th><th>FG</th><th>FG%</th><th>FT</th><th>FT%</th><th>3P</th><th>3P%</th><th>A</th><th>OR</th><th>DR</th><th>ST</th><th>BK</th><th>TO</th><th>PF</th><th>+/-</th></tr></thead>")
        html.Append("<tbody>")

        tm = 0
        For i = 1 To mTeam(tm).NumPlayers
            For j = 1 To 5
                If mPlayers(tm, i).PlayerID = mInGame(tm, j).PlayerID And mPlayers(tm, i).PlayerID > 0 Then
                    mPlayers(tm, i) = mInGame(tm, j)
                    mStats(tm, i) = mInGameStats(tm, j)
                End If
            Next
        Next

        For i = 1 To mTeam(0).NumPlayers
            If mPlayers(0, i).PlayerID > 0 Then
                ' Each percentage shows "-" when there were no attempts, which also avoids
                ' dividing by zero. Otherwise the ratio is formatted with three decimals and no
                ' leading zero; for example, 5 made of 8 gives ".625".
                If mStats(0, i).FGA = 0 Then
                    fgpct = "-"
                Else
                    fgpct = Format(mStats(0, i).FGM / mStats(0, i).FGA, ".000")
                End If

                If mStats(0, i).FTA = 0 Then
                    ftpct = "-"
                Else
                    ftpct = Format(mStats(0, i).FTM / mStats(0, i).FTA, ".000")
                End If

                If mStats(0, i).FGA3 = 0 Then
                    threepct = "-"
                Else
                    threepct = Format(mStats(0, i).FGM3 / mStats(0, i).FGA3, ".000")
                End If

                energy = Int(mPlayers(0, i).Rating_CurrentEnergy)

                energy = AdjustEN(energy)

                ' Plus/minus gets an explicit "+" only when positive. Zero prints as 0, and
                ' negatives already carry their own minus sign.
                If mStats(0, i).OnFloor > 0 Then
                    oncourt = "+" & mStats(0, i).OnFloor
                Else
                    oncourt = mStats(0, i).OnFloor
                End If

                ' Minutes use the same round-up as the coaching table. The +/- cell's data-sort
                ' keeps the plain number, so that column sorts numerically rather than by the
                ' signed text.
                With PlayerList.Item(mPlayers(0, i).PlayerID)
                    html.Append("<tr><td>" & .PlayerID & "</td><td>" & .JerseyNum & "</td><td data-sort=" & .Position & ">" & ConvertPosition(.Position) & "</td><td><a playerID=" & .PlayerID & " class='player-link'>" & .GetFirstName & " " & .GetLastName & "</a></td><td>" & Int((mStats(0, i).SecondsPlayed + 59) / 60) & "</td><td>" & mStats(0, i).Points & "</td><td>" & mStats(0, i).FGM & "/" & mStats(0, i).FGA & "</td><td>" & fgpct & "</td><td>" & mStats(0, i).FTM & "/" & mStats(0, i).FTA & "</td><td>" & ftpct & "</td><td>" & mStats(0, i).FGM3 & "/" & mStats(0, i).FGA3 & "</td><td>" & threepct & "</td><td>" & mStats(0, i).Assists & "</td><td>" & mStats(0, i).ORebs & "</td><td>" & mStats(0, i).DRebs & "</td><td>" & mStats(0, i).Steals & "</td><td>" & mStats(0, i).Blocks & "</td><td>" & mStats(0, i).Turnovers & "</td><td>" & mStats(0, i).Fouls & "</td><td data-sort=" & mStats(0, i).OnFloor & ">" & oncourt & "</td></tr>")
                End With
            End If
        Next

        html.Append("</tbody>")


        Return html.ToString

    End Function


End Class
