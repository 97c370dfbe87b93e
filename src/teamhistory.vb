' Builds the HTML for a history page about the currently loaded team: head-coach season recaps,
' player season stat lines, head-to-head wins and losses against every other team, recruiting
' classes, and ranked coach and player record lists. OnLoadEnd fills the class-level coach arrays
' from CoachHistory, and loadShowCoachRecord only reads them, so a page load has to happen before
' any coach record list is built. Each load function first rewrites #headingarea through
' webui.html, then returns the table head and body markup as a string. For records, loadPlayerRec
' and loadCoachRec draw the dropdowns and an empty table. loadPlayerRecCats fills the category
' menu once a period is known, and loadShowPlayerRecord and loadShowCoachRecord produce the ranked
' rows. Option Strict Off lets the code mix Object row values with numbers and strings through
' late-bound conversion.
Option Strict Off

Imports System.Text
Imports System.IO

''' <summary>
''' Page handler that also supplies its own background through ICustomPageBackground, which
''' GetBackgroundURL implements.
''' </summary>
Public Class teamhistory
    Inherits ElectricUI.BasePageHandler
    Implements ElectricUI.ICustomPageBackground

    ' Declarations for form
    Private sColor As String
    ''' <summary>
    ''' Count of distinct head coaches held in the parallel arrays below; slots run from 1 to
    ''' iCoachTotal and slot 0 is never used, so at most 100 coaches fit.
    ''' </summary>
    Private iCoachTotal As Integer
    ''' <summary>
    ''' Holds the stat text of the row being built in loadShowCoachRecord; as a field it keeps its
    ''' value from one row and one call to the next.
    ''' </summary>
    Private sStat As String
    ''' <summary>
    ''' CoachID for each slot; the same index in iW, iL, iPlayoff, iTitles and sName describes the
    ''' same coach.
    ''' </summary>
    Private iCoaches(100) As Integer
    ''' <summary>
    ''' Career head-coach wins for the loaded team, summed over every season of that coach.
    ''' </summary>
    Private iW(100) As Integer
    ''' <summary>
    ''' Career head-coach losses, summed the same way as iW.
    ''' </summary>
    Private iL(100) As Integer
    ''' <summary>
    ''' Number of seasons with any postseason entry for the coach in the same slot.
    ''' </summary>
    Private iPlayoff(100) As Integer
    ''' <summary>
    ''' Number of seasons whose postseason text matched the main tournament champion string.
    ''' </summary>
    Private iTitles(100) As Integer
    ''' <summary>
    ''' Coach name taken from the first (earliest) season row seen for that coach.
    ''' </summary>
    Private sName(100) As String

    Public Overrides Sub OnLoadStart(ByVal webui As ElectricUI.WebUI, queryStringParams As Specialized.NameValueCollection)
        ' The current value must be saved into sLastForm before sActiveForm is overwritten, or the
        ' previous form name would be lost.
        sLastForm = sActiveForm
        sActiveForm = "TeamHistory"
        UseCardOrder = False
    End Sub
    Public Overrides Sub JavaScriptContextCreated(webui As ElectricUI.WebUI)
    End Sub

    ''' <summary>
    ''' Sets the heading regions and then rebuilds the per-coach career totals that
    ''' loadShowCoachRecord displays later.
    ''' </summary>
    Public Overrides Sub OnLoadEnd(ByVal webui As ElectricUI.WebUI, queryStringParams As Specialized.NameValueCollection)
        ' Code here executes immediately after the form loads 
        ' You'll typically put gui initialization stuff here like setting menu 

        'MAIN HEADING AREA

        Dim strToday As String
        Dim strHead As String
        Dim sTemp2 As String
        Dim recaps As New List(Of Dictionary(Of String, Object))
        Dim i, y As Integer
        Dim bAdd As Boolean

        ' Set the center and right heading regions
        strHead = League.GetLeagueName
        ' The league logo is shown beside the name only when its file exists under the logo path
        ' plus "assn/"; otherwise the centre region gets the plain league name.
        If fileExists(League.GetLogoPath() & "assn/" & League.GetLeagueLogoPath) Then
            webui.setCenterWindowRegion(
                "<img style=vertical-align:middle height=27 src=disk://graphics/logos/assn/" & League.GetLeagueLogoPath & "> " & strHead)
        Else
            webui.setCenterWindowRegion(strHead)
        End If

        strToday = GetToday()
        webui.setRightWindowRegion(strToday)

        ' Fields keep their values between calls, so clearing slots 1 to 100 and the count keeps a
        ' repeat load from adding onto earlier totals.
        For i = 1 To 100
            iCoaches(i) = 0
            iW(i) = 0
            iL(i) = 0
            iPlayoff(i) = 0
            iTitles(i) = 0
            sName(i) = ""
        Next i
        iCoachTotal = 0

        ' The per-team query runs only when CoachHistory holds at least one row for any team; with
        ' an empty table all totals stay zero and iCoachTotal stays 0.
        recaps = g_gameDB.loadDataListSQL("SELECT count (*) as total FROM CoachHistory")
        If CInt(recaps(0)("total")) > 0 Then
            ' Ascending season order means the first row seen for a coach is his earliest season,
            ' which is where his slot and name come from.
            recaps = g_gameDB.loadDataListSQL("SELECT * FROM CoachHistory WHERE TeamID = " & League.TeamLoaded & " ORDER BY Season")
            For Each rw In recaps
                ' Only rows whose Team text ends in "HC)" count, so other staff rows are skipped;
                ' the text must be at least three characters long or Substring throws.
                If CStr(rw("Team")).Substring(CStr(rw("Team")).Length - 3) = "HC)" Then
                    bAdd = False
                    y = 0
                    ' Linear search through the coaches found so far; bAdd ends True and y holds
                    ' the slot when the CoachID is already present. The loop does not stop early,
                    ' so with duplicate IDs the last match would win.
                    For i = 1 To iCoachTotal
                        If rw("CoachID") = iCoaches(i) Then
                            bAdd = True
                            y = i
                        End If
                    Next i
                    If bAdd = False Then
                        ' A new coach takes the next slot; more than 100 distinct head coaches
                        ' would run past the end of the arrays.
                        iCoachTotal = iCoachTotal + 1
                        sName(iCoachTotal) = rw("CoachName")
                        iCoaches(iCoachTotal) = rw("CoachID")
                        iW(iCoachTotal) = rw("Wins")
                        iL(iCoachTotal) = rw("Losses")
                        ' Any non-empty Postseason text counts as one appearance, and a title
                        ' needs the exact text of GetMainTourn followed by " Tournament
                        ' (Champions)".
                        If rw("Postseason") <> "" Then
                            iPlayoff(iCoachTotal) = 1
                            If rw("Postseason") = League.GetMainTourn & " Tournament (Champions)" Then
                                iTitles(iCoachTotal) = 1
                            End If
                        End If
                    Else
                        ' Later seasons add onto the existing slot: a coach with 20-10 and then
                        ' 18-12 ends at 38 wins and 22 losses.
                        iW(y) = iW(y) + rw("Wins")
                        iL(y) = iL(y) + rw("Losses")
                        If rw("Postseason") <> "" Then
                            iPlayoff(y) = iPlayoff(y) + 1
                            If rw("Postseason") = League.GetMainTourn & " Tournament (Champions)" Then
                                iTitles(y) = iTitles(y) + 1
                            End If
                        End If
                    End If
                End If
            Next
        End If
    End Sub

    Public Overrides Sub CloseDown(ByVal webui As ElectricUI.WebUI)
        'this happens just after the user switches away from this form (note that it doesn't happen when the app exits 'cause 
        'Window.beforeunload doesn't get triggered when that happens (seems like an ElectricUI bug)
        'this would be a good place to write out your data file, etc. if necessary
    End Sub

    Public Overrides Sub QueryUnload(ByVal webui As ElectricUI.WebUI, ByRef cancel As Boolean)
        'This function is called if the user tries to exit the game, giving you a chance to stop them and tell them they should save 
        'You would do this by setting cancel=true here and the electricui engine will pop up a confirmation message on the user's 
        'screen giving the user a chance to confirm exit of the app or to cancel it
        'See DUSTForce for a good example of this model.
    End Sub

    ''' <summary>
    ''' Returns the same fixed background image whatever team is loaded.
    ''' </summary>
    Public Overrides Function GetBackgroundURL() As String Implements ElectricUI.ICustomPageBackground.GetBackgroundURL
        'Is the forms background is set to use an embedded browser instead of being an html page (see form properties->background)
        'then this gets call every time the form opens to let you specify what you want the background to look like via passing back 
        'a URL.
        'See DUSTForce for a good example of this, as they are computing a different background for each planet and handing it back here

        Return ("app://backgrounds/bg.png")
    End Function

    ''' <summary>
    ''' Gives the page the team colour under the key "color". The value is computed on the first
    ''' call and cached in sColor for later calls on this instance.
    ''' </summary>
    Function returnItems(ByVal webui As ElectricUI.WebUI, ByVal jsonObj As Object) As Object
        Dim returnData As New Dictionary(Of String, Object)

        'MAIN HEADING AREA

        If sColor = "" Or sColor = " " Or sColor = Nothing Then
            If League.TeamLoaded > 0 Then
                ' OLE colours store red in the low byte, so FromOle converts the stored PrimeColor
                ' before ToHtml turns it into HTML colour text.
                sColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(TeamList.Item(League.TeamLoaded).PrimeColor))
            Else
                ' With no team loaded (TeamLoaded of 0 or less), black is used and cached just
                ' like a team colour.
                sColor = "#000000"
            End If
        End If
        returnData.Add("color", sColor)
        Return returnData
    End Function

    ''' <summary>
    ''' Draws the two record dropdowns and returns an empty six-column table. The period values 1 to
    ''' 3 match the timeselect branches of loadShowPlayerRecord.
    ''' </summary>
    Function loadPlayerRec(ByVal webui As ElectricUI.WebUI, ByVal jsonObj As Object) As Object
        Dim sString As New StringBuilder
        Dim sTemp2 As String

        sTemp2 = "<div class='ui four column grid'>"
        sTemp2 = sTemp2 & "<div class='ui column'>"
        sTemp2 = sTemp2 & "<label style='color:white'>Select Record &nbsp;&nbsp;</label>"
        sTemp2 = sTemp2 & "<div class='ui selection inverted dropdown' id='preccatselect'>"
        sTemp2 = sTemp2 & "<input type='hidden' name='selectedpreccat'>"
        sTemp2 = sTemp2 & "<i class='dropdown icon'></i>"
        sTemp2 = sTemp2 & "<div class='default text'>Select Record</div>"
        ' The category menu starts empty; loadPlayerRecCats fills #ddselectpreccat once a period
        ' is chosen.
        sTemp2 = sTemp2 & "<div id='ddselectpreccat' class='menu'>"
        sTemp2 = sTemp2 & "</div>"
        sTemp2 = sTemp2 & "</div>"
        sTemp2 = sTemp2 & "</div>"
        sTemp2 = sTemp2 & "<div class='ui column'>"
        sTemp2 = sTemp2 & "<label style='color:white'>Select Record Period &nbsp;&nbsp;</label>"
        sTemp2 = sTemp2 & "<div class='ui selection inverted dropdown' id='prectimeselect'>"
        sTemp2 = sTemp2 & "<input type='hidden' name='selectedprectime'>"
        sTemp2 = sTemp2 & "<i class='dropdown icon'></i>"
        sTemp2 = sTemp2 & "<div class='default text'>Select Record Period</div>"
        sTemp2 = sTemp2 & "<div id='ddselectprectime' class='menu'>"
        sTemp2 = sTemp2 & "<div class='item' data-value='1'>Single Game</div>"
        sTemp2 = sTemp2 & "<div class='item' data-value='2'>Single Season</div>"
        sTemp2 = sTemp2 & "<div class='item' data-value='3'>Career</div>"
        sTemp2 = sTemp2 & "</div>"
        sTemp2 = sTemp2 & "</div>"
        sTemp2 = sTemp2 & "</div>"
        ' The last two grid columns are left empty, so the two dropdowns take half the row.
        sTemp2 = sTemp2 & "<div class='ui column'>"
        sTemp2 = sTemp2 & "</div>"
        sTemp2 = sTemp2 & "<div class='ui column'>"
        sTemp2 = sTemp2 & "</div>"
        sTemp2 = sTemp2 & "</div>"
        webui.html("#headingarea", "<br />" & sTemp2, False)

        ' Same headings as loadShowPlayerRecord, so the table keeps its shape when the ranked rows
        ' replace this empty body.
        sString.Append("<thead><tr><th>RANK</th><th>PLAYER</th><th>TEAM</th><th>STAT</th><th>YEAR</th><th>OPPONENT</th></thead>")
        sString.Append("<tbody>")
        sString.Append("</tbody>")
        Return sString.ToString
    End Function

    ''' <summary>
    ''' Fills the category menu built by loadPlayerRec. Values 1 to 14 are offered for single games;
    ''' any other timeselect also adds 15 to 17. All values are the codes ConvertRecord and
    ''' loadShowPlayerRecord understand.
    ''' </summary>
    Function loadPlayerRecCats(ByVal webui As ElectricUI.WebUI, ByVal jsonObj As Object) As Object
        Dim sString As New StringBuilder
        Dim iSelect As Integer

        ' With Option Strict Off, the returned Object converts to Integer implicitly; a Nothing
        ' result converts to 0 and lands in the Else branch.
        iSelect = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "timeselect", Nothing)

        If iSelect = 1 Then
            sString.Append("<div class='item' data-value='1'>Field Goals Made</div>")
            sString.Append("<div class='item' data-value='2'>Field Goal Attempts</div>")
            sString.Append("<div class='item' data-value='3'>Free Throws Made</div>")
            sString.Append("<div class='item' data-value='4'>Free Throw Attempts</div>")
            sString.Append("<div class='item' data-value='5'>3 Pointers Made</div>")
            sString.Append("<div class='item' data-value='6'>3 Point Attempts</div>")
            sString.Append("<div class='item' data-value='7'>Field Goal Pct.</div>")
            sString.Append("<div class='item' data-value='8'>Free Throw Pct.</div>")
            sString.Append("<div class='item' data-value='9'>3 Point Pct.</div>")
            sString.Append("<div class='item' data-value='10'>Points</div>")
            sString.Append("<div class='item' data-value='11'>Assists</div>")
            sString.Append("<div class='item' data-value='12'>Rebounds</div>")
            sString.Append("<div class='item' data-value='13'>Steals</div>")
            sString.Append("<div class='item' data-value='14'>Blocks</div>")
        Else
            sString.Append("<div class='item' data-value='1'>Field Goals Made</div>")
            sString.Append("<div class='item' data-value='2'>Field Goal Attempts</div>")
            sString.Append("<div class='item' data-value='3'>Free Throws Made</div>")
            sString.Append("<div class='item' data-value='4'>Free Throw Attempts</div>")
            sString.Append("<div class='item' data-value='5'>3 Pointers Made</div>")
            sString.Append("<div class='item' data-value='6'>3 Point Attempts</div>")
            sString.Append("<div class='item' data-value='7'>Field Goal Pct.</div>")
            sString.Append("<div class='item' data-value='8'>Free Throw Pct.</div>")
            sString.Append("<div class='item' data-value='9'>3 Point Pct.</div>")
            sString.Append("<div class='item' data-value='10'>Points</div>")
            sString.Append("<div class='item' data-value='11'>Assists</div>")
            sString.Append("<div class='item' data-value='12'>Rebounds</div>")
            sString.Append("<div class='item' data-value='13'>Steals</div>")
            sString.Append("<div class='item' data-value='14'>Blocks</div>")
            sString.Append("<div class='item' data-value='15'>Double Doubles</div>")
            sString.Append("<div class='item' data-value='16'>Triple Doubles</div>")
            sString.Append("<div class='item' data-value='17'>Games</div>")
        End If

        ' Output goes straight into the page element, so the function returns Nothing rather than
        ' markup.
        webui.html("#ddselectpreccat", sString.ToString, False)
        Return Nothing
    End Function

    ''' <summary>
    ''' Draws the single coach record dropdown and returns an empty four-column table. Values 1 to 5
    ''' match the branches of loadShowCoachRecord. There is no period choice because the coach
    ''' totals built in OnLoadEnd are career sums only.
    ''' </summary>
    Function loadCoachRec(ByVal webui As ElectricUI.WebUI, ByVal jsonObj As Object) As Object
        Dim sString As New StringBuilder

        Dim sTemp2 As String

        sTemp2 = "<label style='color:white'>Select Record &nbsp;&nbsp;</label>"
        sTemp2 = sTemp2 & "<div class='ui selection inverted dropdown' id='creccatselect'>"
        sTemp2 = sTemp2 & "<input type='hidden' name='selectedcreccat'>"
        sTemp2 = sTemp2 & "<i class='dropdown icon'></i>"
        sTemp2 = sTemp2 & "<div class='default text'>Select Record</div>"
        sTemp2 = sTemp2 & "<div id='ddselectcreccat' class='menu'>"
        sTemp2 = sTemp2 & "<div class='item' data-value='1'>Wins</div>"
        sTemp2 = sTemp2 & "<div class='item' data-value='2'>Losses</div>"
        sTemp2 = sTemp2 & "<div class='item' data-value='3'>Win Percentage</div>"
        sTemp2 = sTemp2 & "<div class='item' data-value='4'>Playoff Appearances</div>"
        sTemp2 = sTemp2 & "<div class='item' data-value='5'>Championships</div>"
        sTemp2 = sTemp2 & "</div>"
        sTemp2 = sTemp2 & "</div>"
        webui.html("#headingarea", "<br />" & sTemp2, False)

        sString.Append("<thead><tr><th>RANK</th><th>COACH</th><th>TEAM</th><th>STAT</th></thead>")
        sString.Append("<tbody>")
        sString.Append("</tbody>")
        Return sString.ToString
    End Function

    ''' <summary>
    ''' Lists one row per SeasonStats row of the loaded team, newest season first. A player found in
    ''' PlayerList gets a player-link carrying that list's PlayerID; any other player gets a
    ''' retiredplayer-link carrying the stored PlayerID.
    ''' </summary>
    Function loadPlayerHistory(ByVal webui As ElectricUI.WebUI, ByVal jsonObj As Object) As Object
        Dim sString As New StringBuilder
        Dim sTemp2 As String
        Dim i, j As Integer
        Dim bAdd As Boolean
        Dim stats As New List(Of Dictionary(Of String, Object))

        ' Writing only a line break clears whatever dropdowns an earlier record view left in
        ' #headingarea.
        sTemp2 = ""
        webui.html("#headingarea", "<br />" & sTemp2, False)

        sString.Append("<thead><tr><th>SEASON</th><th>PLAYER</th><th>G</th><th>GS</th><th>MPG</th><th>FGM-A</th>" &
                        "<th>FG%</th><th>FTM-A</th><th>FT%</th><th>3PM-A</th><th>3P%</th><th>PPG</th><th>APG</th>" &
                        "<th>RPG</th><th>SPG</th><th>BPG</th></thead>")
        sString.Append("<tbody>")

        stats = g_gameDB.loadDataListSQL("SELECT * FROM SeasonStats WHERE TeamID = " & League.TeamLoaded & " ORDER BY SeasonID DESC")

        Dim np As Integer
        For Each rw In stats
            np = rw("PlayerID")
            bAdd = False
            ' Each stat row scans PlayerList for a UniquePID equal to the row's PlayerID, so the
            ' work grows with rows times players.
            For i = 1 To PlayerList.Count
                If PlayerList.Item(i).UniquePID = np Then
                    sString.Append("<tr><td>" & rw("SeasonID") & "</td><td>" &
                                   "<a playerID=" & PlayerList.Item(i).PlayerID & " class='player-link'>" &
                                    rw("PlayerName") &
                                   "</a></td><td>" &
                                   rw("G") & "</td><td>" &
                                   rw("GS") & "</td><td>" &
                                   Format(rw("MPG"), "0.0") & "</td><td>" &
                                   rw("FGM") & "-" &
                                   rw("FGA") & "</td><td>" &
                                   Format(rw("FGPct"), "0.000") & "</td><td>" &
                                   rw("FTM") & "-" &
                                   rw("FTA") & "</td><td>" &
                                   Format(rw("FTPct"), "0.000") & "</td><td>" &
                                   rw("FG3PM") & "-" &
                                   rw("FG3PA") & "</td><td>" &
                                   Format(rw("FG3PPct"), "0.000") & "</td><td>" &
                                   Format(rw("PPG"), "0.0") & "</td><td>" &
                                   Format(rw("APG"), "0.0") & "</td><td>" &
                                   Format(rw("RPG"), "0.0") & "</td><td>" &
                                   Format(rw("SPG"), "0.0") & "</td><td>" &
                                   Format(rw("BPG"), "0.0") &
                                   "</td></tr>")
                    ' Setting i to the count makes Next step past it and end the loop, which stops
                    ' the search at the first match.
                    i = PlayerList.Count
                    bAdd = True
                End If
            Next i
            ' No match in PlayerList means the retired-player link form, keyed by the PlayerID
            ' stored in the stats row.
            If bAdd = False Then
                sString.Append("<tr><td>" & rw("SeasonID") & "</td><td>" &
                                   "<a retiredplayerID=" & np & " class='retiredplayer-link'>" &
                                    rw("PlayerName") &
                                   "</a></td><td>" &
                                   rw("G") & "</td><td>" &
                                   rw("GS") & "</td><td>" &
                                   Format(rw("MPG"), "0.0") & "</td><td>" &
                                   rw("FGM") & "-" &
                                   rw("FGA") & "</td><td>" &
                                   Format(rw("FGPct"), "0.000") & "</td><td>" &
                                   rw("FTM") & "-" &
                                   rw("FTA") & "</td><td>" &
                                   Format(rw("FTPct"), "0.000") & "</td><td>" &
                                   rw("FG3PM") & "-" &
                                   rw("FG3PA") & "</td><td>" &
                                   Format(rw("FG3PPct"), "0.000") & "</td><td>" &
                                   Format(rw("PPG"), "0.0") & "</td><td>" &
                                   Format(rw("APG"), "0.0") & "</td><td>" &
                                   Format(rw("RPG"), "0.0") & "</td><td>" &
                                   Format(rw("SPG"), "0.0") & "</td><td>" &
                                   Format(rw("BPG"), "0.0") &
                                   "</td></tr>")
            End If
        Next

        sString.Append("</tbody>")
        Return sString.ToString
    End Function

    ''' <summary>
    ''' Lists every team except the loaded one, with the loaded team's wins and losses against it
    ''' from GetvsTeamW and GetvsTeamL.
    ''' </summary>
    Function loadAllTimeWL(ByVal webui As ElectricUI.WebUI, ByVal jsonObj As Object) As Object
        Dim sString As New StringBuilder
        Dim sTemp2 As String
        Dim i As Integer

        sTemp2 = ""
        webui.html("#headingarea", "<br />" & sTemp2, False)

        sString.Append("<thead><tr><th>TEAM</th><th>CONFERENCE</th><th>WINS</th><th>LOSSES</th></thead>")
        sString.Append("<tbody>")
        For i = 1 To League.NumTeams
            ' Teams are skipped by TeamID, but the loaded team itself is fetched by using
            ' TeamLoaded as a TeamList index, so the index and TeamID must coincide.
            If TeamList.Item(i).TeamID <> League.TeamLoaded Then
                sString.Append("<tr><td>" &
                               "<image src='disk://graphics/logos/" &
                                TeamList.Item(i).GetLogoPath &
                               "' height='15px' width='15px'> " &
                               "<a teamID = " & TeamList.Item(i).TeamID & " class ='team-link'>" &
                               TeamList.Item(i).GetSchoolName & " " & TeamList.Item(i).GetMascotName &
                               "</a></td><td>" &
                               ConferenceList.Item(TeamList.Item(i).ConferenceID).GetConfName &
                               "</td><td>" &
                               TeamList.Item(League.TeamLoaded).GetvsTeamW(TeamList.Item(i).TeamID) &
                               "</td><td>" &
                               TeamList.Item(League.TeamLoaded).GetvsTeamL(TeamList.Item(i).TeamID) &
                               "</td></tr>")
            End If
        Next i
        sString.Append("</tbody>")

        Return sString.ToString
    End Function

    ''' <summary>
    ''' Lists each head-coach season of the loaded team, newest first, with the record, any ranking
    ''' and the postseason result.
    ''' </summary>
    Function loadRecaps(ByVal webui As ElectricUI.WebUI, ByVal jsonObj As Object) As Object
        Dim sString As New StringBuilder
        Dim sTemp2 As String
        Dim i As Integer
        Dim bAdd As Boolean
        Dim sWL, sPost As String
        Dim recaps As New List(Of Dictionary(Of String, Object))
        Dim sCoach As String

        sTemp2 = ""
        webui.html("#headingarea", "<br />" & sTemp2, False)

        sString.Append("<thead><tr><th>SEASON</th><th>COACH</th><th>RECORD</th><th>POSTSEASON</th></thead>")
        sString.Append("<tbody>")

        recaps = g_gameDB.loadDataListSQL("SELECT * FROM CoachHistory WHERE TeamID = " & League.TeamLoaded & " ORDER BY Season DESC")

        Dim lID As Long
        For Each rw In recaps
            ' Same "HC)" filter as OnLoadEnd, so recaps and the coach record totals cover the same
            ' rows.
            If CStr(rw("Team")).Substring(CStr(rw("Team")).Length - 3) = "HC)" Then

                ' A blank postseason becomes a single space, so the cell is never empty.
                If rw("Postseason") <> "" Then
                    sPost = rw("Postseason")
                Else
                    sPost = " "
                End If
                ' A positive Rank is appended to the record: 24 wins, 8 losses and Rank 12 give
                ' "24-8 Ranked #12", while Rank 0 gives "24-8".
                If rw("Rank") > 0 Then
                    sWL = rw("Wins") & "-" & rw("Losses") & " " & "Ranked #" & rw("Rank")
                Else
                    sWL = rw("Wins") & "-" & rw("Losses")
                End If

                sCoach = rw("CoachName")

                bAdd = False
                ' The coach's stored CoachID is matched against UniqueCID; a match links with that
                ' CoachList entry's CoachID.
                For i = 1 To CoachList.Count
                    If CoachList.Item(i).UniqueCID = rw("CoachID") Then
                        sString.Append("<tr><td>" & rw("Season") & "</td><td>" &
                                            "<a coachID=" & CoachList.Item(i).CoachID & " class='coach-link'>" &
                                            rw("CoachName") &
                                           "</a></td><td>" &
                                           sWL & "</td><td>" & sPost &
                                           "</td></tr>")
                        ' Ends the scan at the first match, the same way as in loadPlayerHistory.
                        i = CoachList.Count
                        bAdd = True
                    End If
                Next i
                ' A coach not found in CoachList gets the retired-coach link form with the stored
                ' CoachID.
                If bAdd = False Then
                    sString.Append("<tr><td>" & rw("Season") & "</td><td>" &
                                           "<a retiredcoachID=" & rw("CoachID") & " class='retiredcoach-link'>" &
                                            rw("CoachName") &
                                           "</a></td><td>" &
                                           sWL & "</td><td>" & sPost &
                                           "</td></tr>")
                End If
            End If
        Next

        sString.Append("</tbody>")

        Return sString.ToString
    End Function

    ''' <summary>
    ''' Lists the loaded team's recruits by season, newest first, with both ranks and hometown,
    ''' linking current players differently from others.
    ''' </summary>
    Function loadRecruits(ByVal webui As ElectricUI.WebUI, ByVal jsonObj As Object) As Object
        Dim sString As New StringBuilder
        Dim sTemp2 As String
        Dim i As Integer
        Dim bAdd As Boolean
        Dim recruits As New List(Of Dictionary(Of String, Object))
        Dim sRank, sCity As String
        Dim iPID As Integer

        sTemp2 = ""
        webui.html("#headingarea", "<br />" & sTemp2, False)

        sString.Append("<thead><tr><th>SEASON</th><th>PLAYER</th><th>WSSN RANK</th><th>NXT150 RANK</th><th>HOMETOWN</th></thead>")
        sString.Append("<tbody>")

        recruits = g_gameDB.loadDataListSQL("SELECT * FROM RecruitingHistory WHERE TeamID = " & League.TeamLoaded & " ORDER BY Season DESC")

        For Each rw In recruits
            ' An NXTRank of 0 is shown as "-", while the data-sort attribute below keeps the raw
            ' 0, so sorting stays numeric.
            If rw("NXTRank") = 0 Then
                sRank = "-"
            Else
                sRank = rw("NXTRank")
            End If
            bAdd = False
            ' The recruit's UniqueID is matched against UniquePID; iPID is used only when bAdd is
            ' True, so its value from an earlier row never reaches a non-matching row.
            For i = 1 To PlayerList.Count
                If PlayerList.Item(i).UniquePID = rw("UniqueID") Then
                    bAdd = True
                    iPID = PlayerList.Item(i).PlayerID
                    i = PlayerList.Count
                End If
            Next i
            ' A blank city leaves only the state; otherwise the cell reads "City, State".
            If rw("HomeCity") = "" Then
                sCity = rw("HomeState")
            Else
                sCity = rw("HomeCity") & ", " & rw("HomeState")
            End If
            If bAdd = True Then
                ' The name cell sorts by last name joined directly to first name, so "Smith" and
                ' "John" sort as "SmithJohn".
                sString.Append("<tr><td>" & rw("Season") & "</td><td data-sort=" & rw("LastName") & rw("FirstName") & ">" &
                                   "<a playerID=" & iPID & " class='player-link'>" &
                                   rw("FirstName") & " " & rw("LastName") &
                                   "</a></td><td>" &
                                   rw("WSSNRank") & "</td><td data-sort=" & rw("NXTRank") & ">" &
                                   sRank & "</td><td>" &
                                   sCity &
                                   "</td></tr>")
            Else
                sString.Append("<tr><td>" & rw("Season") & "</td><td data-sort=" & rw("LastName") & rw("FirstName") & ">" &
                                   "<a retiredplayerID=" & rw("UniqueID") & " class='retiredplayer-link'>" &
                                   rw("FirstName") & " " & rw("LastName") &
                                   "</a></td><td>" &
                                   rw("WSSNRank") & "</td><td data-sort=" & rw("NXTRank") & ">" &
                                   sRank & "</td><td>" &
                                   sCity &
                                   "</td></tr>")
            End If
        Next

        sString.Append("</tbody>")

        Return sString.ToString
    End Function

    ''' <summary>
    ''' Builds the coach record rows from the arrays filled in OnLoadEnd, one row per head coach, in
    ''' the order of each coach's first season. The rank column is the slot number, and rows are not
    ''' sorted by the stat.
    ''' </summary>
    Function loadShowCoachRecord(ByVal webui As ElectricUI.WebUI, ByVal jsonObj As Object) As Object
        Dim sString As New StringBuilder
        Dim i, iSelect As Integer

        ' recordselect carries the code 1 to 5 from the coach record dropdown. For any other
        ' value, no branch runs and sStat keeps whatever it last held.
        iSelect = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "recordselect", Nothing)

        sString.Append("<thead><tr><th>RANK</th><th>COACH</th><th>TEAM</th><th>STAT</th></thead>")
        sString.Append("<tbody>")
        For i = 1 To iCoachTotal
            If iSelect = 1 Then
                sStat = iW(i)
            ElseIf iSelect = 2 Then
                sStat = iL(i)
            ElseIf iSelect = 3 Then
                ' Win percentage is wins over games: 38 wins and 22 losses give 38/60, shown as
                ' "0.633". Zero games take the literal ".000" instead of dividing by zero.
                If iW(i) + iL(i) > 0 Then
                    sStat = Format(iW(i) / (iW(i) + iL(i)), "0.000")
                Else
                    sStat = ".000"
                End If
            ElseIf iSelect = 4 Then
                sStat = iPlayoff(i)
            ElseIf iSelect = 5 Then
                sStat = iTitles(i)
            End If
            ' The team column always shows the loaded team's school name.
            sString.Append("<tr><td>" & i & ".</td><td>" & sName(i) & "</td><td>" & TeamList.Item(League.TeamLoaded).GetSchoolName & "</td><td>" & sStat & "</td></tr>")
        Next i
        sString.Append("</tbody>")

        Return sString.ToString
    End Function

    ''' <summary>
    ''' Builds the top 30 rows for one player record category (recordselect 1-17) and period
    ''' (timeselect 1-3). Single-game and single-season lists are read as they are from the team
    ''' record lists. Career starts from the stored top 30, sums SeasonStats per player, adds
    ''' current-season numbers for players still on the team, and inserts anyone who passes an
    ''' entry.
    ''' </summary>
    Function loadShowPlayerRecord(ByVal webui As ElectricUI.WebUI, ByVal jsonObj As Object) As Object

        Dim sString As New StringBuilder
        Dim stats As New List(Of Dictionary(Of String, Object))
        Dim i, j, y, iSelect, iSelect2 As Integer
        Dim sTemp2 As String
        Dim bAdd As Boolean
        ' Per-player career totals and their PlayerIDs, grouped in slots 1 upward; this caps a
        ' career list at 30000 distinct players.
        Dim statsto(30000) As Double
        Dim statsList(30000) As Integer

        ' Local copies of the stored career top 30 (slots 1 to 30), so entries can be shifted down
        ' when a player is inserted.
        Dim recstore(30) As String
        Dim recvalue(30) As Double
        Dim recyear(30) As String

        Dim iTemp As Long
        Dim numPlayers As Integer
        Dim temp2 As String
        Dim tempint As Long
        Dim newOrder As String
        Dim tempint2 As Long
        Dim isTeamPlayer As Boolean
        Dim PlayerName As String

        iSelect = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "recordselect", Nothing)
        iSelect2 = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "timeselect", Nothing)

        sString.Append("<thead><tr><th>RANK</th><th>PLAYER</th><th>TEAM</th><th>STAT</th><th>YEAR</th><th>OPPONENT</th></thead>")
        sString.Append("<tbody>")

        If iSelect2 = 1 Then
            'single game
            For i = 1 To 30
                ' Entries with no value greater than 0 still print a numbered placeholder row with
                ' 0, so the list always has 30 rows.
                If TeamGameRecordList.Item(League.TeamLoaded).Item(i).GetRecordValue(ConvertRecord(iSelect)) > 0 Then
                    ' Codes 7 to 9 are percentages. ".000" drops the leading zero, so 0.512 shows
                    ' as ".512".
                    If iSelect > 6 And iSelect < 10 Then
                        sTemp2 = Format(TeamGameRecordList.Item(League.TeamLoaded).Item(i).GetRecordValue(ConvertRecord(iSelect)), ".000")
                    Else
                        sTemp2 = TeamGameRecordList.Item(League.TeamLoaded).Item(i).GetRecordValue(ConvertRecord(iSelect))
                    End If
                    ' The opponent column looks up the school name by using the value from
                    ' GetRecordOpp as a TeamList index.
                    sString.Append("<tr><td>" & i & ".</td><td>" & TeamGameRecordList.Item(League.TeamLoaded).Item(i).GetRecordFullName(ConvertRecord(iSelect)) & "</td><td> </td><td>" _
                                   & sTemp2 & "</td><td>" & TeamGameRecordList.Item(League.TeamLoaded).Item(i).GetRecordYear(ConvertRecord(iSelect)) & "</td><td>" _
                                   & TeamList.Item(TeamGameRecordList.Item(League.TeamLoaded).Item(i).GetRecordOpp(ConvertRecord(iSelect))).GetSchoolName & "</td></tr>")
                Else
                    sString.Append("<tr><td>" & i & ".</td><td> </td><td> </td><td>0</td><td> </td><td> </td></tr>")
                End If
            Next
        ElseIf iSelect2 = 2 Then
            'single season
            For i = 1 To 30
                If TeamSeasonRecordList.Item(League.TeamLoaded).Item(i).GetRecordValue(ConvertRecord(iSelect)) > 0 Then
                    If iSelect > 6 And iSelect < 10 Then
                        sTemp2 = Format(TeamSeasonRecordList.Item(League.TeamLoaded).Item(i).GetRecordValue(ConvertRecord(iSelect)), ".000")
                    Else
                        sTemp2 = TeamSeasonRecordList.Item(League.TeamLoaded).Item(i).GetRecordValue(ConvertRecord(iSelect))
                    End If
                    ' Season records have no single opponent, so that cell stays blank.
                    sString.Append("<tr><td>" & i & ".</td><td>" & TeamSeasonRecordList.Item(League.TeamLoaded).Item(i).GetRecordFullName(ConvertRecord(iSelect)) & "</td><td> </td><td>" _
                                   & sTemp2 & "</td><td>" & TeamSeasonRecordList.Item(League.TeamLoaded).Item(i).GetRecordYear(ConvertRecord(iSelect)) & "</td><td> </td></tr>")
                Else
                    sString.Append("<tr><td>" & i & ".</td><td> </td><td> </td><td>0</td><td> </td><td> </td></tr>")
                End If
            Next
        ElseIf iSelect2 = 3 Then
            'Career
            'First, we'll go through the all time record list so that any record of ours will get inserted in the proper place
            For i = 1 To 30
                ' Empty stored slots are set to value 0, which lets any positive career total
                ' outrank them during insertion.
                If TeamCareerRecordList.Item(League.TeamLoaded).Item(i).GetRecordValue(ConvertRecord(iSelect)) > 0 Then
                    recstore(i) = TeamCareerRecordList.Item(League.TeamLoaded).Item(i).GetRecordFullName(ConvertRecord(iSelect))
                    recvalue(i) = TeamCareerRecordList.Item(League.TeamLoaded).Item(i).GetRecordValue(ConvertRecord(iSelect))
                    recyear(i) = TeamCareerRecordList.Item(League.TeamLoaded).Item(i).GetRecordYear(ConvertRecord(iSelect))
                Else
                    recstore(i) = ""
                    recvalue(i) = 0
                    recyear(i) = ""
                End If
            Next i
            For i = 1 To 30000
                statsto(i) = 0
                statsList(i) = 0
            Next i
            ' iTemp counts player groups, and temp2 holds the PlayerID of the current group;
            ' starting at 0 makes the first row open a new group.
            iTemp = 0
            temp2 = 0
            ' Sorting by PlayerID keeps each player's seasons together, so a change of PlayerID
            ' marks a new group; the grouping depends on this order.
            stats = g_gameDB.loadDataListSQL("SELECT * FROM SeasonStats WHERE TeamID = " & League.TeamLoaded & " ORDER BY PlayerID Asc, SeasonID Desc")
            ' Counting categories add the column into the current group: seasons of 150 and 180
            ' field goals made give 330.
            If iSelect = 1 Then
                For Each rw In stats
                    If rw("PlayerID") = temp2 Then
                    Else
                        iTemp = iTemp + 1
                        temp2 = rw("PlayerID")
                        statsList(iTemp) = rw("PlayerID")
                    End If
                    statsto(iTemp) = statsto(iTemp) + rw("FGM")
                Next
            ElseIf iSelect = 2 Then
                For Each rw In stats
                    If rw("PlayerID") = temp2 Then
                    Else
                        iTemp = iTemp + 1
                        temp2 = rw("PlayerID")
                        statsList(iTemp) = rw("PlayerID")
                    End If
                    statsto(iTemp) = statsto(iTemp) + rw("FGA")
                Next
            ElseIf iSelect = 3 Then
                For Each rw In stats
                    If rw("PlayerID") = temp2 Then
                    Else
                        iTemp = iTemp + 1
                        temp2 = rw("PlayerID")
                        statsList(iTemp) = rw("PlayerID")
                    End If
                    statsto(iTemp) = statsto(iTemp) + rw("FTM")
                Next
            ElseIf iSelect = 4 Then
                For Each rw In stats
                    If rw("PlayerID") = temp2 Then
                    Else
                        iTemp = iTemp + 1
                        temp2 = rw("PlayerID")
                        statsList(iTemp) = rw("PlayerID")
                    End If
                    statsto(iTemp) = statsto(iTemp) + rw("FTA")
                Next
            ElseIf iSelect = 5 Then
                For Each rw In stats
                    If rw("PlayerID") = temp2 Then
                    Else
                        iTemp = iTemp + 1
                        temp2 = rw("PlayerID")
                        statsList(iTemp) = rw("PlayerID")
                    End If
                    statsto(iTemp) = statsto(iTemp) + rw("FG3PM")
                Next
            ElseIf iSelect = 6 Then
                For Each rw In stats
                    If rw("PlayerID") = temp2 Then
                    Else
                        iTemp = iTemp + 1
                        temp2 = rw("PlayerID")
                        statsList(iTemp) = rw("PlayerID")
                    End If
                    statsto(iTemp) = statsto(iTemp) + rw("FG3PA")
                Next
            ElseIf iSelect = 7 Then
                For Each rw In stats
                    If rw("PlayerID") = temp2 Then
                    Else
                        ' A player's group is closed when the next player begins. The ratio is
                        ' stored only if attempts exceed 325 per season row; with 3 seasons, 1000
                        ' attempts qualify (over 975) and 480 makes give 0.48. A group that falls
                        ' short stays 0 and cannot enter the list.
                        If iTemp > 0 And tempint2 > 325 * numPlayers Then
                            statsto(iTemp) = tempint / tempint2
                        End If
                        iTemp = iTemp + 1
                        numPlayers = 0
                        tempint = 0
                        tempint2 = 0
                        temp2 = rw("PlayerID")
                        statsList(iTemp) = rw("PlayerID")
                    End If
                    tempint = tempint + rw("FGM")
                    tempint2 = tempint2 + rw("FGA")
                    numPlayers = numPlayers + 1
                Next
                ' The last group has no following row to close it, so it is closed here after the
                ' loop.
                If iTemp > 0 And tempint2 > 325 * numPlayers Then
                    statsto(iTemp) = tempint / tempint2
                End If
            ElseIf iSelect = 8 Then
                For Each rw In stats
                    If rw("PlayerID") = temp2 Then
                    Else
                        ' Free-throw groups qualify with more than 175 attempts per season row, a
                        ' lower bar than field goals.
                        If iTemp > 0 And tempint2 > 175 * numPlayers Then
                            statsto(iTemp) = tempint / tempint2
                        End If
                        iTemp = iTemp + 1
                        numPlayers = 0
                        tempint = 0
                        tempint2 = 0
                        temp2 = rw("PlayerID")
                        statsList(iTemp) = rw("PlayerID")
                    End If
                    tempint = tempint + rw("FTM")
                    tempint2 = tempint2 + rw("FTA")
                    numPlayers = numPlayers + 1
                Next
                If iTemp > 0 And tempint2 > 175 * numPlayers Then
                    statsto(iTemp) = tempint / tempint2
                End If
            ElseIf iSelect = 9 Then
                For Each rw In stats
                    If rw("PlayerID") = temp2 Then
                    Else
                        ' Three-point groups use the same 175-per-season threshold as free throws.
                        If iTemp > 0 And tempint2 > 175 * numPlayers Then
                            statsto(iTemp) = tempint / tempint2
                        End If
                        iTemp = iTemp + 1
                        numPlayers = 0
                        tempint = 0
                        tempint2 = 0
                        temp2 = rw("PlayerID")
                        statsList(iTemp) = rw("PlayerID")
                    End If
                    tempint = tempint + rw("FG3PM")
                    tempint2 = tempint2 + rw("FG3PA")
                    numPlayers = numPlayers + 1
                Next
                If iTemp > 0 And tempint2 > 175 * numPlayers Then
                    statsto(iTemp) = tempint / tempint2
                End If
            ElseIf iSelect = 10 Then
                For Each rw In stats
                    If rw("PlayerID") = temp2 Then
                    Else
                        iTemp = iTemp + 1
                        temp2 = rw("PlayerID")
                        statsList(iTemp) = rw("PlayerID")
                    End If
                    statsto(iTemp) = statsto(iTemp) + rw("Points")
                Next
            ElseIf iSelect = 11 Then
                For Each rw In stats
                    If rw("PlayerID") = temp2 Then
                    Else
                        iTemp = iTemp + 1
                        temp2 = rw("PlayerID")
                        statsList(iTemp) = rw("PlayerID")
                    End If
                    statsto(iTemp) = statsto(iTemp) + rw("Assists")
                Next
            ElseIf iSelect = 12 Then
                For Each rw In stats
                    If rw("PlayerID") = temp2 Then
                    Else
                        iTemp = iTemp + 1
                        temp2 = rw("PlayerID")
                        statsList(iTemp) = rw("PlayerID")
                    End If
                    ' Rebounds are the sum of defensive and offensive rebounds for each season.
                    statsto(iTemp) = statsto(iTemp) + rw("DRebs") + rw("ORebs")
                Next
            ElseIf iSelect = 13 Then
                For Each rw In stats
                    If rw("PlayerID") = temp2 Then
                    Else
                        iTemp = iTemp + 1
                        temp2 = rw("PlayerID")
                        statsList(iTemp) = rw("PlayerID")
                    End If
                    statsto(iTemp) = statsto(iTemp) + rw("Steals")
                Next
            ElseIf iSelect = 14 Then
                For Each rw In stats
                    If rw("PlayerID") = temp2 Then
                    Else
                        iTemp = iTemp + 1
                        temp2 = rw("PlayerID")
                        statsList(iTemp) = rw("PlayerID")
                    End If
                    statsto(iTemp) = statsto(iTemp) + rw("Blocks")
                Next
            ElseIf iSelect = 15 Then
                For Each rw In stats
                    If rw("PlayerID") = temp2 Then
                    Else
                        iTemp = iTemp + 1
                        temp2 = rw("PlayerID")
                        statsList(iTemp) = rw("PlayerID")
                    End If
                    statsto(iTemp) = statsto(iTemp) + rw("DoubleDoubles")
                Next
            ElseIf iSelect = 16 Then
                For Each rw In stats
                    If rw("PlayerID") = temp2 Then
                    Else
                        iTemp = iTemp + 1
                        temp2 = rw("PlayerID")
                        statsList(iTemp) = rw("PlayerID")
                    End If
                    statsto(iTemp) = statsto(iTemp) + rw("TripleDoubles")
                Next
            ElseIf iSelect = 17 Then
                For Each rw In stats
                    If rw("PlayerID") = temp2 Then
                    Else
                        iTemp = iTemp + 1
                        temp2 = rw("PlayerID")
                        statsList(iTemp) = rw("PlayerID")
                    End If
                    statsto(iTemp) = statsto(iTemp) + rw("G")
                Next
            End If

            'Everything is already in an array by playerID
            'Start incrementing those with current season (i.e. active players)

            For i = 1 To 30000
                ' Only totals above the current 30th value go on. The test uses the total before
                ' current-season stats are added, and unused slots hold 0, so they never pass.
                If statsto(i) > recvalue(30) Then
                    'Determine Player Name
                    PlayerName = ""
                    ' Players absent from PlayerList keep isTeamPlayer False and are never
                    ' inserted, even when their total qualifies.
                    isTeamPlayer = False
                    For j = 1 To PlayerList.Count
                        ' statsList holds the PlayerID from SeasonStats, which is compared against
                        ' UniquePID, the same pairing used in loadPlayerHistory.
                        If PlayerList.Item(j).UniquePID = statsList(i) Then
                            PlayerName = "<b>" & PlayerList.Item(j).GetFirstName & " " & PlayerList.Item(j).GetLastName & "</b>"
                            isTeamPlayer = True
                            'is this player a current player
                            If PlayerList.Item(j).TeamID = League.TeamLoaded Then
                                'he is. Increment by relevant stat
                                If iSelect = 1 Then
                                    ' CurrentStatsList is read with the same index j as
                                    ' PlayerList, so the two lists must stay in the same order.
                                    statsto(i) = statsto(i) + CurrentStatsList.Item(j).FGM
                                ElseIf iSelect = 2 Then
                                    statsto(i) = statsto(i) + CurrentStatsList.Item(j).FGA
                                ElseIf iSelect = 3 Then
                                    statsto(i) = statsto(i) + CurrentStatsList.Item(j).FTM
                                ElseIf iSelect = 4 Then
                                    statsto(i) = statsto(i) + CurrentStatsList.Item(j).FTA
                                ElseIf iSelect = 5 Then
                                    statsto(i) = statsto(i) + CurrentStatsList.Item(j).FG3PM
                                ElseIf iSelect = 6 Then
                                    statsto(i) = statsto(i) + CurrentStatsList.Item(j).FG3PA
                                ElseIf iSelect = 7 Then
                                ElseIf iSelect = 8 Then
                                ElseIf iSelect = 9 Then
                                ElseIf iSelect = 10 Then
                                    statsto(i) = statsto(i) + CurrentStatsList.Item(j).Points
                                ElseIf iSelect = 11 Then
                                    statsto(i) = statsto(i) + CurrentStatsList.Item(j).Assists
                                ElseIf iSelect = 12 Then
                                    statsto(i) = statsto(i) + CurrentStatsList.Item(j).DRebs + CurrentStatsList.Item(j).ORebs
                                ElseIf iSelect = 13 Then
                                    statsto(i) = statsto(i) + CurrentStatsList.Item(j).Steals
                                ElseIf iSelect = 14 Then
                                    statsto(i) = statsto(i) + CurrentStatsList.Item(j).Blocks
                                ElseIf iSelect = 15 Then
                                    statsto(i) = statsto(i) + CurrentStatsList.Item(j).DoubleDoubles
                                ElseIf iSelect = 16 Then
                                    statsto(i) = statsto(i) + CurrentStatsList.Item(j).TripleDoubles
                                ElseIf iSelect = 17 Then
                                    statsto(i) = statsto(i) + CurrentStatsList.Item(j).G
                                End If
                            End If
                        End If
                    Next j
                    If isTeamPlayer = True Then
                        'Determine where they rate
                        For j = 1 To 30
                            ' Finds the first slot whose value this total strictly exceeds; a tie
                            ' places the player below the existing entry.
                            If statsto(i) > recvalue(j) Then
                                'We found it. Move it up
                                For y = 30 To j + 1 Step -1
                                    recstore(y) = recstore(y - 1)
                                    recvalue(y) = recvalue(y - 1)
                                    recyear(y) = recyear(y - 1)
                                Next y
                                recstore(j) = PlayerName
                                recvalue(j) = statsto(i)
                                ' "[ACT]" in the year column marks an entry inserted from this
                                ' calculation rather than from the stored records.
                                recyear(j) = "[ACT]"
                                'ok, we're out of here
                                j = 30
                            End If
                        Next
                    End If
                End If
            Next i

            For i = 1 To 30
                If recvalue(i) > 0 Then
                    If iSelect > 6 And iSelect < 10 Then
                        sTemp2 = Format(recvalue(i), ".000")
                    Else
                        ' Counting values are Doubles turned into text, so whole totals print
                        ' without decimals.
                        sTemp2 = recvalue(i)
                    End If
                    sString.Append("<tr><td>" & i & ".</td><td>" & recstore(i) & "</td><td> </td><td>" _
                                   & sTemp2 & "</td><td>" & recyear(i) & "</td><td> </td></tr>")
                Else
                    sString.Append("<tr><td>" & i & ".</td><td> </td><td> </td><td>0</td><td> </td><td> </td></tr>")
                End If
            Next i

        End If

        sString.Append("</tbody>")

        Return sString.ToString
    End Function

    ''' <summary>
    ''' Maps codes 1 to 17 to the record keys passed to GetRecordValue, GetRecordFullName,
    ''' GetRecordYear and GetRecordOpp. The codes match the dropdown values in loadPlayerRecCats,
    ''' and any other code returns an empty string.
    ''' </summary>
    Private Function ConvertRecord(ByVal intRecord As Integer) As String
        Dim sRecord As String = ""

        If intRecord = 1 Then
            sRecord = "FGM"
        ElseIf intRecord = 2 Then
            sRecord = "FGA"
        ElseIf intRecord = 3 Then
            sRecord = "FTM"
        ElseIf intRecord = 4 Then
            sRecord = "FTA"
        ElseIf intRecord = 5 Then
            sRecord = "3PM"
        ElseIf intRecord = 6 Then
            sRecord = "3PA"
        ElseIf intRecord = 7 Then
            sRecord = "FG%"
        ElseIf intRecord = 8 Then
            sRecord = "FT%"
        ElseIf intRecord = 9 Then
            sRecord = "3P%"
        ElseIf intRecord = 10 Then
            sRecord = "Points"
        ElseIf intRecord = 11 Then
            sRecord = "Assists"
        ElseIf intRecord = 12 Then
            sRecord = "Rebounds"
        ElseIf intRecord = 13 Then
            sRecord = "Steals"
        ElseIf intRecord = 14 Then
            sRecord = "Blocks"
        ElseIf intRecord = 15 Then
            sRecord = "DoubleDoubles"
        ElseIf intRecord = 16 Then
            sRecord = "TripleDoubles"
        ElseIf intRecord = 17 Then
            sRecord = "Games"
        End If

        Return sRecord
    End Function

End Class
