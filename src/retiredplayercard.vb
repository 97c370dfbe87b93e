' Shows a retired player's card inside a modal page. OnShowFromLink stores the player ID from the
' link in the shared global g_SelectedRPID, and both ShowRPCAwards and ShowRPCStats read it back,
' so the link handler has to run before either one. OnShow fills the window's center and right
' regions with the league name and today's date, then runs the page script
' vbDisplayRetiredPlayerCard. The two Show functions each return the head and body of an HTML
' table, without the table tag, built from the game database. ShowRPCStats also writes a header
' banner into the page with the player's name and career per-game averages.
Imports ElectricUI

Public Class retiredplayercard
    Implements IPageModal

    ''' <summary>
    ''' Color used for the banner border and its first column. ShowRPCStats sets it to black just
    ''' before building the banner HTML.
    ''' </summary>
    Private sColor As String

    ''' <summary>
    ''' Converts the retiredplayerID query parameter with CInt and stores it globally. A missing key
    ''' makes the dictionary indexer throw, and text that isn't numeric makes CInt throw.
    ''' </summary>
    Public Sub OnShowFromLink(webui As WebUI, activePageHandler As IPageHandler, queryStringParams As Dictionary(Of String, Object)) Implements IPageModal.OnShowFromLink
        g_SelectedRPID = CInt(queryStringParams("retiredplayerID"))
    End Sub

    Public Sub OnHostPageLoad(webui As WebUI, activePageHandler As IPageHandler) Implements IPageModal.OnHostPageLoad
        'does not need to do anything on host page load
    End Sub

    Public Sub OnHostPageCloseDown(webui As WebUI) Implements IPageModal.OnHostPageCloseDown
        'does not need to do anything on host page close down
    End Sub

    ''' <summary>
    ''' Works on the shared g_webUI for the script call, not on the webui parameter.
    ''' </summary>
    Public Sub OnShow(webui As WebUI, activePageHandler As IPageHandler, params As Object) Implements IPageModal.OnShow


        Dim sLastDate As String
        Dim sLeagueName As String
        Dim sToday As String

        sLeagueName = League.GetLeagueName()

        If fileExists(League.GetLogoPath & "assn/" & League.GetLeagueLogoPath) Then
            webui.setCenterWindowRegion("<img style=vertical-align:middle height=27 src=disk://graphics/logos/" & "assn/" & League.GetLeagueLogoPath & "> " & sLeagueName)
        Else
            webui.setCenterWindowRegion(sLeagueName)
        End If

        sToday = GetToday()
        webui.setRightWindowRegion(sToday)


        g_webUI.executeJavaScript("vbDisplayRetiredPlayerCard()")
    End Sub

    Public Sub OnClose(webui As WebUI, activePageHandler As IPageHandler) Implements IPageModal.OnClose

    End Sub

    ''' <summary>
    ''' Builds one body row per award, each reading "Season - AwardName", newest season first under
    ''' a blank one-cell header. A player with no awards gets an empty tbody.
    ''' </summary>
    Public Function ShowRPCAwards()

        Dim sAwardName As String
        Dim sPlayerName As String
        Dim sSeason As String
        Dim sbRPCtable As New Text.StringBuilder()
        Dim rs As DataTable
        Dim rowData As List(Of Dictionary(Of String, Object))
        Dim iPlayerID As Integer

        iPlayerID = g_SelectedRPID

        sbRPCtable.Append("<thead><tr><th></th></tr></thead>")
        sbRPCtable.Append("<tbody>")

        ' The player ID is concatenated into the SQL as a quoted literal. Only Season and
        ' AwardName from each row are used below.
        rowData = g_gameDB.loadDataListSQL("SELECT Season, PlayerName, AwardName FROM Awards Where PlayerID = '" & iPlayerID & "' ORDER BY Season Desc")



        For Each row As Dictionary(Of String, Object) In rowData

            sbRPCtable.Append("<tr><td>" & row.Item("Season") & " - " & row.Item("AwardName") & "</td></tr>")

        Next

        sbRPCtable.Append("</tbody>")

        Return sbRPCtable.ToString()

    End Function


    ''' <summary>
    ''' Builds one table row per season and then a CAREER row. Along the way it keeps running totals
    ''' and, as a side effect, writes the header banner into the page.
    ''' </summary>
    Public Function ShowRPCStats()

        Dim sRedemption As String
        Dim sOffensiveRating As String

        Dim sbRPCtable As New Text.StringBuilder()
        Dim nFTA As Double
        Dim nFTM As Double
        Dim lPoints As Double
        Dim lPTS As Double
        Dim lG As Double
        Dim lGS As Double
        Dim lMP As Double
        Dim lFGM As Double
        Dim lFGA As Double

        Dim lFG3PM As Double
        Dim lFG3PA As Double
        Dim lFG2PM As Double
        Dim lFG2PA As Double
        Dim lRebs As Double
        Dim lORebs As Double
        Dim lPFs As Double
        Dim lAssists As Double
        Dim lSteals As Double
        Dim lBlocks As Double
        Dim lTurnovers As Double
        Dim lEjections As Double
        Dim nFGPCT As Double
        Dim nFG3PCT As Double
        Dim nFTPCT As Double
        Dim nPPG As Double
        Dim nMPG As Double
        Dim i As Integer
        ' Totals and Avgs are indexed by column position in the header built below: 2 is G, 13 is
        ' Points, 23 is Assists, and so on up to 32. Totals(4), however, holds total minutes while
        ' Avgs(4) holds minutes per game. Index 0 is never used.
        Dim Totals(32) As Integer
        Dim Avgs(32) As String
        Dim sPER As String
        Dim sTS As String
        Dim sEFF As String
        Dim sBRPCR As String
        Dim rs As DataTable
        Dim rowData As List(Of Dictionary(Of String, Object))
        Dim sMe As String
        Dim iPlayerID As Integer
        Dim sName As String
        Dim sbRPCstring As String
        Dim sTop5 As String()
        ' Only indices 1 to 5 are used. They hold the five banner values in display order.
        Dim stat(5) As String

        iPlayerID = g_SelectedRPID

        sbRPCtable.Append("<thead><tr><th>Season</th><th>Team</th><th>G</th><th>GS</th><th>MPG</th><th>PPG</th><th>APG</th><th>RPG</th><th>DRPG</th><th>ORPG</th><th>SPG</th><th>BPG</th><th>TOPG</th><th>Points</th><th>FGM</th><th>FGA</th><th>FG%</th><th>FTM</th><th>FTA</th><th>FT%</th><th>3PM</th><th>3PA</th><th>3P%</th><th>Assists</th><th>DRebs</th><th>ORebs</th><th>Steals</th><th>Blocks</th><th>TOs</th><th>DQ</th><th>PER</th><th>TS%</th><th>EFF</th></tr></thead>")

        sbRPCtable.Append("<tbody>")

        ' Integer arrays already start at zero, so this loop only restates that. Index 0 is
        ' skipped.
        For i = 1 To 32
            Totals(i) = 0
        Next

        ' Rows come newest season first, with Key as the tie-break within a season. The CAREER row
        ' is therefore appended after the oldest season.
        rowData = g_gameDB.loadDataListSQL("SELECT * FROM SeasonStats Where PlayerID = '" & iPlayerID & "' ORDER BY SeasonID Desc, Key Desc")

        For Each row As Dictionary(Of String, Object) In rowData

            ' Rows with Team "FA" are neither shown nor counted in the totals. sName ends up as
            ' the name from the last non-FA row read, which is the oldest season.
            If row.Item("Team") <> "FA" Then

                sName = row.Item("PlayerName")

                ' A season with no field goal or free throw attempts, no assists and no turnovers
                ' gets PER "0.0" instead of a computed value.
                If (row.Item("FGA") > 0) Or (row.Item("FTA") > 0) Or (row.Item("Assists") > 0) Or (row.Item("Turnovers") > 0) Then

                    ' Needs more than 500 minutes or at least 6.1 minutes per game. For example,
                    ' 400 minutes in 60 games is 6.67 per game and is computed, while 300 minutes
                    ' in 60 games is 5.0 and gives "N/A".
                    If (row.Item("Minutes") > 500) Or ((row.Item("Minutes") / row.Item("G")) >= 6.1) Then
                        ' Weights the positive counts, subtracts misses, turnovers and a minutes
                        ' term, then divides the whole sum by minutes. After that division the
                        ' minutes term becomes a flat 0.1 × 17.174 = 1.7174 taken off every
                        ' result.
                        sPER = Format((((row.Item("FGM") * 85.91) + (row.Item("Steals") * 53.897) + (row.Item("FG3PM") * 51.757) + (row.Item("FTM") * 46.845) + (row.Item("Blocks") * 39.19) + (row.Item("ORebs") * 39.19) + (row.Item("DRebs") * 14.707) + (row.Item("Assists") * 34.677) - (row.Item("Minutes") * 0.1 * 17.174) - ((row.Item("FTA") - row.Item("FTM")) * 20.091) - ((row.Item("FGA") - row.Item("FGM")) * 39.19)) - (row.Item("Turnovers") * 53.897)) * (1 / row.Item("Minutes")), "0.0")
                    Else
                        sPER = "N/A"
                    End If
                Else
                    sPER = "0.0"
                End If

                If row.Item("G") > 0 Then
                    ' Efficiency per game. For example, 820 points + 150 assists + 300 rebounds +
                    ' 60 steals + 20 blocks = 1350. Subtract 400 missed field goals, 50 missed
                    ' free throws and 100 turnovers to get 800. Over 80 games that is "10.0".
                    sEFF = Format(CDbl(((row.Item("Points") + row.Item("Assists") + row.Item("DRebs") + row.Item("ORebs") + row.Item("Steals") + row.Item("Blocks")) - (row.Item("FGA") - row.Item("FGM")) - (row.Item("FTA") - row.Item("FTM"))) - row.Item("Turnovers")) / row.Item("G"), "0.0")
                Else
                    sEFF = "0.0"
                End If

                If (row.Item("FGA") > 0) Or (row.Item("FTA") > 0) Then
                    ' True shooting is Points / (2 × (FGA + 0.44 × FTA)). For example, 820 / (2 ×
                    ' (700 + 110)) = 0.506, which the ".000" format shows without a leading zero
                    ' as ".506".
                    sTS = Format((row.Item("Points") / (2 * (row.Item("FGA") + (row.Item("FTA") * 0.44)))), ".000")
                Else
                    sTS = ".000"
                End If

                ' Writes 33 cells in header order. The per-game and percentage columns are
                ' formatted from stored fields, while PER, TS% and EFF come from the values
                ' computed above.
                sbRPCtable.Append("<tr><td>" & row.Item("SeasonID") & "</td><td>" & row.Item("Team") & "</td><td>" & row.Item("G") & "</td><td>" & row.Item("GS") & "</td><td>" & Format(row.Item("MPG"), "0.0") & "</td><td>" & Format(row.Item("PPG"), "0.0") & "</td><td>" & Format(row.Item("APG"), "0.0") & "</td><td>" & Format(row.Item("RPG"), "0.0") & "</td><td>" & Format(row.Item("DRPG"), "0.0") & "</td><td>" & Format(row.Item("ORPG"), "0.0") & "</td><td>" & Format(row.Item("SPG"), "0.0") & "</td><td>" & Format(row.Item("BPG"), "0.0") & "</td><td>" & Format(row.Item("TOPG"), "0.0") & "</td><td>" & row.Item("Points") & "</td><td>" & row.Item("FGM") & "</td><td>" & row.Item("FGA") & "</td><td>" & Format(row.Item("FGPct"), ".000") & "</td><td>" & row.Item("FTM") & "</td><td>" & row.Item("FTA") & "</td><td>" & Format(row.Item("FTPct"), ".000") & "</td><td>" & row.Item("FG3PM") & "</td><td>" & row.Item("FG3PA") & "</td><td>" & Format(row.Item("FG3PPct"), ".000") & "</td><td>" & row.Item("Assists") & "</td><td>" & row.Item("DRebs") & "</td><td>" & row.Item("ORebs") & "</td><td>" & row.Item("Steals") & "</td><td>" & row.Item("Blocks") & "</td><td>" & row.Item("Turnovers") & "</td><td>" & row.Item("DQ") & "</td><td>" & sPER & "</td><td>" & sTS & "</td><td>" & sEFF & "</td></tr>")

                ' The current league season is still listed as a row but is left out of the career
                ' totals. The CAREER row therefore covers only the other seasons.
                If row.Item("SeasonID") <> League.SeasonID Then
                    Totals(2) = Totals(2) + row.Item("G")
                    Totals(3) = Totals(3) + row.Item("GS")
                    Totals(4) = Totals(4) + row.Item("Minutes")

                    Totals(13) = Totals(13) + row.Item("Points")
                    Totals(14) = Totals(14) + row.Item("FGM")
                    Totals(15) = Totals(15) + row.Item("FGA")
                    Totals(17) = Totals(17) + row.Item("FTM")
                    Totals(18) = Totals(18) + row.Item("FTA")
                    Totals(20) = Totals(20) + row.Item("FG3PM")
                    Totals(21) = Totals(21) + row.Item("FG3PA")
                    Totals(23) = Totals(23) + row.Item("Assists")
                    Totals(24) = Totals(24) + row.Item("DRebs")
                    Totals(25) = Totals(25) + row.Item("ORebs")
                    Totals(26) = Totals(26) + row.Item("Steals")
                    Totals(27) = Totals(27) + row.Item("Blocks")
                    Totals(28) = Totals(28) + row.Item("Turnovers")
                    Totals(29) = Totals(29) + row.Item("DQ")

                End If



            End If

        Next

        ' Applies the same PER, EFF and TS% formulas to the career totals. In the games-per-minute
        ' test, Integer "/" gives a Double, so zero games makes 0/0 NaN, the comparison false, and
        ' the result "N/A" rather than an error.
        If (Totals(15) > 0) Or (Totals(18) > 0) Or (Totals(23) > 0) Or (Totals(28) > 0) Then
            If (Totals(4) > 500) Or ((Totals(4) / Totals(2)) >= 6.1) Then
                sPER = Format((((Totals(14) * 85.91) + (Totals(26) * 53.897) + (Totals(20) * 51.757) + (Totals(17) * 46.845) + (Totals(27) * 39.19) + (Totals(25) * 39.19) + (Totals(24) * 14.707) + (Totals(23) * 34.677) - (Totals(4) * 0.1 * 17.174) - ((Totals(18) - Totals(17)) * 20.091) - ((Totals(15) - Totals(14)) * 39.19)) - (Totals(28) * 53.897)) * (1 / Totals(4)), "0.0")
            Else
                sPER = "N/A"
            End If
        Else
            sPER = "0.0"
        End If

        If Totals(2) > 0 Then
            sEFF = Format((((Totals(13) + Totals(23) + Totals(24) + Totals(25) + Totals(26) + Totals(27)) - (Totals(15) - Totals(14)) - (Totals(18) - Totals(17))) - Totals(28)) / Totals(2), "0.0")
        Else
            sEFF = "0.0"
        End If

        If (Totals(15) > 0) Or (Totals(18) > 0) Then
            sTS = Format((Totals(13) / (2 * (Totals(15) + (Totals(18) * 0.44)))), ".000")
        Else
            sTS = ".000"
        End If

        ' Per-game averages are computed only when games were played. Each shooting percentage is
        ' also guarded by its own attempt count, so a player with games but no three-point
        ' attempts still gets ".000" there.
        If Totals(2) > 0 Then

            Avgs(4) = Format(Totals(4) / Totals(2), "0.0")
            Avgs(5) = Format(Totals(13) / Totals(2), "0.0")
            Avgs(6) = Format(Totals(23) / Totals(2), "0.0")
            Avgs(7) = Format((Totals(24) + Totals(25)) / Totals(2), "0.0")
            Avgs(8) = Format(Totals(24) / Totals(2), "0.0")
            Avgs(9) = Format(Totals(25) / Totals(2), "0.0")
            Avgs(10) = Format(Totals(26) / Totals(2), "0.0")
            Avgs(11) = Format(Totals(27) / Totals(2), "0.0")
            Avgs(12) = Format(Totals(28) / Totals(2), "0.0")

            If Totals(15) > 0 Then
                Avgs(16) = Format(Totals(14) / Totals(15), ".000")
            Else
                Avgs(16) = ".000"
            End If

            If Totals(18) > 0 Then
                Avgs(19) = Format(Totals(17) / Totals(18), ".000")
            Else
                Avgs(19) = ".000"
            End If

            If Totals(21) > 0 Then
                Avgs(22) = Format(Totals(20) / Totals(21), ".000")
            Else
                Avgs(22) = ".000"
            End If


        Else
            ' With no counted games, these placeholders match the per-season defaults, so the
            ' CAREER row never divides by zero.
            Avgs(4) = "0.0"
            Avgs(5) = "0.0"
            Avgs(6) = "0.0"
            Avgs(7) = "0.0"
            Avgs(8) = "0.0"
            Avgs(9) = "0.0"
            Avgs(10) = "0.0"
            Avgs(11) = "0.0"
            Avgs(12) = "0.0"
            Avgs(16) = ".000"
            Avgs(19) = ".000"
            Avgs(22) = ".000"

        End If


        ' The CAREER row leaves Team blank. Counting columns come from Totals, and per-game and
        ' percentage columns come from Avgs, at the same indices as the header.
        sbRPCtable.Append("<tr><td>CAREER</td><td></td><td>" & Totals(2) & "</td><td>" & Totals(3) & "</td><td>" & Avgs(4) & "</td><td>" & Avgs(5) & "</td><td>" & Avgs(6) & "</td><td>" & Avgs(7) & "</td><td>" & Avgs(8) & "</td><td>" & Avgs(9) & "</td><td>" & Avgs(10) & "</td><td>" & Avgs(11) & "</td><td>" & Avgs(12) & "</td><td>" & Totals(13) & "</td><td>" & Totals(14) & "</td><td>" & Totals(15) & "</td><td>" & Avgs(16) & "</td><td>" & Totals(17) & "</td><td>" & Totals(18) & "</td><td>" & Avgs(19) & "</td><td>" & Totals(20) & "</td><td>" & Totals(21) & "</td><td>" & Avgs(22) & "</td><td>" & Totals(23) & "</td><td>" & Totals(24) & "</td><td>" & Totals(25) & "</td><td>" & Totals(26) & "</td><td>" & Totals(27) & "</td><td>" & Totals(28) & "</td><td>" & Totals(29) & "</td><td>" & sPER & "</td><td>" & sTS & "</td><td>" & sEFF & "</td></tr>")


        sbRPCtable.Append("</tbody>")
        ' The banner is built as one string of nested grid columns: a colored strip, a spacer, the
        ' name, and a five-column grid of statistics.
        sColor = "#000000"
        sMe = "<div style = 'height:174px; border:10px solid" & sColor & "; padding:20px'>"
        sMe = sMe & "<div class='ui four column grid' style='height:140px; overflow:hidden; position:relative; background-color:black'>"

        sMe = sMe & "<div class='ui column' style='width:14%; background-color:" & sColor & "'>"
        sMe = sMe & "</div>"

        sMe = sMe & "<div class='ui column' style='width:8%; margin-top:-15px'>"

        sMe = sMe & "</div>"

        sMe = sMe & "<div class='ui column' style='width:42%; margin-top:-15px'>"

        ' The name is shown upper-cased, taken from sName as set in the loop above.
        sMe = sMe & "<label style='font-family:Oswald; font-size:65px; color:#D5D6D7; padding-top:-10px'>" & UCase(sName) & "</label>"

        sMe = sMe & "</div>"

        ' These repeat the points, assists and rebounds values in Avgs. Blocks comes before steals
        ' here (Totals(27) then Totals(26)) to match the label order below.
        If Totals(2) > 0 Then
            stat(1) = Format(Totals(13) / Totals(2), "0.0")
            stat(2) = Format(Totals(23) / Totals(2), "0.0")
            stat(3) = Format((Totals(24) + Totals(25)) / Totals(2), "0.0")
            stat(4) = Format((Totals(27) / Totals(2)), "0.0")
            stat(5) = Format(Totals(26) / Totals(2), "0.0")
        Else
            stat(1) = "0.0"
            stat(2) = "0.0"
            stat(3) = "0.0"
            stat(4) = "0.0"
            stat(5) = "0.0"
        End If
        sMe = sMe & "<div class='ui column' style='width:36%; margin-top:20px'>"
        sMe = sMe & "<div class='ui five column grid'>"

        ' Each of the five blocks pairs a value with a two-line label. Adding or removing one
        ' means changing the "five column" grid class as well.
        sMe = sMe & "<div class='ui column'>"
        sMe = sMe & "<div class='ui small inverted statistic'>"
        sMe = sMe & "<div class='value'>"
        sMe = sMe & stat(1)
        sMe = sMe & "</div>"
        sMe = sMe & "<div class='label' style='color:#A1A9A3'>"
        sMe = sMe & "Points<br />"
        sMe = sMe & "Per Game"
        sMe = sMe & "</div>"
        sMe = sMe & "</div>"
        sMe = sMe & "</div>"

        sMe = sMe & "<div class='ui column'>"
        sMe = sMe & "<div class='ui small inverted statistic'>"
        sMe = sMe & "<div class='value'>"
        sMe = sMe & stat(2)
        sMe = sMe & "</div>"
        sMe = sMe & "<div class='label' style='color:#A1A9A3'>"
        sMe = sMe & "Assists<br />"
        sMe = sMe & "Per Game"
        sMe = sMe & "</div>"
        sMe = sMe & "</div>"
        sMe = sMe & "</div>"

        sMe = sMe & "<div class='ui column'>"
        sMe = sMe & "<div class='ui small inverted statistic'>"
        sMe = sMe & "<div class='value'>"
        sMe = sMe & stat(3)
        sMe = sMe & "</div>"
        sMe = sMe & "<div class='label' style='color:#A1A9A3'>"
        sMe = sMe & "Rebounds<br />"
        sMe = sMe & "Per Game"
        sMe = sMe & "</div>"
        sMe = sMe & "</div>"
        sMe = sMe & "</div>"

        sMe = sMe & "<div class='ui column'>"
        sMe = sMe & "<div class='ui small inverted statistic'>"
        sMe = sMe & "<div class='value'>"
        sMe = sMe & stat(4)
        sMe = sMe & "</div>"
        sMe = sMe & "<div class='label' style='color:#A1A9A3'>"
        sMe = sMe & "Blocks<br />"
        sMe = sMe & "Per Game"
        sMe = sMe & "</div>"
        sMe = sMe & "</div>"
        sMe = sMe & "</div>"

        sMe = sMe & "<div class='ui column'>"
        sMe = sMe & "<div class='ui small inverted statistic'>"
        sMe = sMe & "<div class='value'>"
        sMe = sMe & stat(5)
        sMe = sMe & "</div>"
        sMe = sMe & "<div class='label' style='color:#A1A9A3'>"
        sMe = sMe & "Steals<br />"
        sMe = sMe & "Per Game"
        sMe = sMe & "</div>"
        sMe = sMe & "</div>"
        sMe = sMe & "</div>"

        sMe = sMe & "</div>"
        sMe = sMe & "</div>"


        sMe = sMe & "</div>"
        sMe = sMe & "</div>"

        ' Replaces the contents of the #retiredplayercardheader element. Every call to this
        ' function rewrites the banner, using career figures that leave out the current season.
        g_webUI.html("#retiredplayercardheader", sMe, False)


        ' Only the table fragment is returned; the banner has already been written to the page.
        Return sbRPCtable.ToString()

    End Function

End Class
