' Drives the league media page: on load it sets the window header, fills the watch-list slots and
' the conference dropdown, and it offers server functions the page script calls to render news,
' polls, awards and injuries into fixed page elements. Each loader that takes a "conf" value
' stores it in iConfMedia, where 0 selects the whole league and any other value is a conference ID
' looked up in ConferenceList. The loaders build HTML strings by concatenation and replace a
' region's contents through g_webUI, so each call redraws its whole region. OnLoadEnd resets
' iConfMedia to 0, so the page starts in whole-league mode until a loader receives a conference.
Imports ElectricUI

Public Class leaguemedia_daily
    ' ============================================================================= 
    ' LEAGUE DAILY MEDIA PAGE HANDLER
    ' ============================================================================= 

    Inherits BasePageHandler
    Implements ICustomPageBackground

    ''' <summary>
    ''' Scratch record for one injured player row in loadShowInjuries; a single instance is reused,
    ''' and its fields are overwritten for each matching player before that player's HTML is
    ''' appended.
    ''' </summary>
    Private Structure typInjured
        Dim PlayerName As String
        Dim TimeInjured As Integer
        Dim InjuryName As String
        Dim PositionName As String
        Dim InjuryDate As String
    End Structure

    ''' <summary>
    ''' Conference chosen for the current view, where 0 means the whole league. loadShowNews,
    ''' loadShowAwards and loadShowInjuries overwrite it from the script's "conf" value, OnLoadEnd
    ''' resets it to 0, and loadShowPolls ignores it.
    ''' </summary>
    Dim iConfMedia As Integer

    Public Overrides Sub OnLoadStart(ByVal webui As WebUI, ByVal queryStringParams As Specialized.NameValueCollection)
        ' Called at the start of loading a page (before the DOM is created)

        sLastForm = sActiveForm
        ' sLastForm has to be copied on the line before this one; if the order were reversed, both
        ' globals would hold "LeagueMedia" and the previous form would be lost.
        sActiveForm = "LeagueMedia"
        UseCardOrder = False

    End Sub

    Public Overrides Sub JavaScriptContextCreated(ByVal webui As WebUI)

    End Sub

    Public Overrides Sub OnLoadEnd(ByVal webui As WebUI, ByVal queryStringParams As Specialized.NameValueCollection)
        ' Called after the DOM is loaded and your web page elements 
        ' are accessible from Javascript. 

        Dim sLeagueName As String = League.GetLeagueName
        Dim sLeagueTopLogo As String

        ' Display league name at the top of the page
        If fileExists(League.GetLogoPath & "assn/" & League.GetLeagueLogoPath) = True Then
            sLeagueTopLogo = "<img style=vertical-align:middle height=27 src=disk://graphics/logos/assn/" & League.GetLeagueLogoPath & "> " & sLeagueName
            webui.setCenterWindowRegion(sLeagueTopLogo)
        Else
            webui.setCenterWindowRegion(sLeagueName)
        End If

        ' Display current date in the top right corner
        Dim sToday As String = GetToday()
        ' GetToday supplies the text for the top-right region; this page does no date formatting
        ' of its own.
        webui.setRightWindowRegion(sToday)

        ' ShowNorton writes straight into page elements through g_webUI, so it has to run here,
        ' after the DOM exists, rather than in OnLoadStart.
        ShowNorton()

        ' Fills the dropdown with items whose data-value is a conference ID, or 0 for "Entire
        ' League", which matches the whole-league branches in the loaders below.
        webui.html("#ddselectconf", getConfs)

        ' Starts every page load in whole-league mode, whatever conference an earlier visit left
        ' selected.
        iConfMedia = 0

    End Sub

    Public Overrides Sub CloseDown(ByVal webui As WebUI)

        ' Called when page is navigated away from to close form 

    End Sub

    Public Overrides Sub QueryUnload(ByVal webui As WebUI, ByRef cancel As Boolean)
        ' Called when the user clicks the close [X] button of the browser
        ' unless you redirect the user to a new URL.

    End Sub

    ' -------------------------------------------------------------------------
    ' This is for pages that by default don't use a custom background.
    ' If you implement this interface, you must return a URL in GetBackgroundURL function
    ' -------------------------------------------------------------------------
    Public Overrides Function GetBackgroundURL() As String Implements ICustomPageBackground.GetBackgroundURL
        ' The interface requires a URL; this page always returns the same packaged background
        ' image.
        Return "app://backgrounds/bg.png"
    End Function

    ' =========================================================================
    ' SERVER FUNCTIONS THAT CAN BE CALLED FROM JAVASCRIPT

    Private Function getConfs()

        Dim arr As New Text.StringBuilder
        Dim sconf(35) As String
        Dim iconf(35) As Integer
        Dim iconfTemp As Integer
        Dim sconfTemp As String
        Dim teamConf As Integer
        Dim n, m As Integer

        ' ConferenceList is read from index 1 through Count, which fills the same slots the sort
        ' below walks.
        For n = 1 To ConferenceList.Count
            sconf(n) = ConferenceList(n).GetConfName()
            iconf(n) = ConferenceList(n).ConferenceID
        Next n

        ' Bubble sort: each of Count passes compares neighbours and swaps when the left name is
        ' greater under VB string comparison. For example, names ("West", "East") with IDs (4, 2)
        ' become ("East", "West") with IDs (2, 4).
        For n = 1 To ConferenceList.Count
            For m = 1 To ConferenceList.Count - 1
                If sconf(m) > sconf(m + 1) Then
                    sconfTemp = sconf(m)
                    sconf(m) = sconf(m + 1)
                    sconf(m + 1) = sconfTemp
                    iconfTemp = iconf(m)
                    iconf(m) = iconf(m + 1)
                    iconf(m + 1) = iconfTemp
                End If
            Next m
        Next n

        ' The fixed first item uses value 0 and the league logo, so "Entire League" always sits
        ' above the sorted conferences.
        arr.Append("<div Class='item' data-value='0'><image src='disk://graphics/logos/assn/" & League.GetLeagueLogoPath & "'> Entire League</div>")

        ' get list of all conferences in the league
        ' fill up the dropdown data for conferences
        For n = 1 To ConferenceList.Count
            ' Each item is looked up by the sorted ConferenceID instead of by n, so logos and
            ' names follow alphabetical order, and data-value carries the ID the loaders later use
            ' with ConferenceList.Item.
            arr.Append("<div Class='item' data-value='" & iconf(n) & "'><image src='disk://graphics/logos/assn/" & ConferenceList.Item(iconf(n)).GetLogoPath & "'>" & ConferenceList.Item(iconf(n)).GetConfName() & "</div>")
        Next n


        Return arr.ToString
    End Function

    ''' <summary>
    ''' Returns the page's starting values; jsonObj is not read, and "conf" is always 0, which
    ''' matches the reset done in OnLoadEnd.
    ''' </summary>
    Function loadPageItems(ByVal webui As WebUI, ByVal jsonObj As Object)

        Dim ddata As New Dictionary(Of String, Object)

        ' could be use to load the page values.

        ddata.Add("conf", 0)

        Return ddata

    End Function

    ' ============================ NEWS =============================== 

    Function loadShowNews(ByVal webui As WebUI, ByVal jsonObj As Object)

        Dim arr As New List(Of Dictionary(Of String, Object))
        Dim sbrow As New Text.StringBuilder
        Dim newsrow As Dictionary(Of String, Object)
        Dim htmlColor As String
        Dim outHTML As String

        ' CInt converts the script value; a value that cannot be read as a number raises a cast
        ' exception before anything is drawn.
        Dim o = HelperLib.getValueFromJSDataObject((jsonObj), "conf")

        iConfMedia = CInt(o)

        If iConfMedia = 0 Then
            ' In whole-league mode the banner receives 1000 instead of 0; each conference passes
            ' its own ID.
            ShowLeagueBanner(1000, "News")
        Else
            ShowLeagueBanner(iConfMedia, "News")
        End If

        outHTML = "<div class='ui three column grid'>"

        If iConfMedia > 0 Then
            ' A conference view lists every story tagged with that conference. The league-wide
            ' view below keeps only stories whose StoryValue is at least 10, so it shows a
            ' filtered subset rather than the sum of all conferences.
            arr = g_gameDB.loadDataListSQL("SELECT * FROM MediaNews WHERE Conf = " & iConfMedia & " ORDER BY Day DESC")
        Else
            arr = g_gameDB.loadDataListSQL("SELECT * FROM MediaNews WHERE StoryValue >= 10 ORDER BY Day DESC")
        End If

        ' Every row appends exactly three cells (60px label, 650px or 660px text, 60px date),
        ' which keeps the stories aligned in the three-column grid.
        For Each newsrow In arr

            ' A positive MainTeam lets the label take that team's colour and abbreviation; the
            ' stored OLE colour is converted to an HTML colour string for the inline style.
            If newsrow("MainTeam") > 0 Then
                htmlColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(TeamList.Item(newsrow("MainTeam")).PrimeColor))

                ' Check the news type
                If newsrow("PersonType") = "P" Then
                    ' player news
                    outHTML = outHTML & "<div class='ui column' style='width:60px'>"
                    ' PersonType P, R, C and T differ only in the link attribute and class put on
                    ' the title (playerID/player-link, recruitID/recruit-link, coachID/coach-link,
                    ' teamID/team-link), each carrying RefID. Any other type shows the title as
                    ' plain text.
                    outHTML = outHTML & "<div class='ui tiny label' style='width:50px; color:white; background-color:" & htmlColor & "'><center>" & TeamList.Item(newsrow("MainTeam")).GetTeamAbbrev & "</center></div>"
                    outHTML = outHTML & "</div>"
                    outHTML = outHTML & "<div class='ui column' style='width:650px'>"
                    outHTML = outHTML & "<h4 style='color:white'><a playerID=" & newsrow("RefID") & " class='player-link' style='color:white ;text-decoration: none'>" & newsrow("Title") & "</a></h4>"
                    ' The negative top margin pulls the story text up under the h4 title, so the
                    ' two read as one block.
                    outHTML = outHTML & "<h5 style='color:#7E8084; margin-top:-15px''>" & newsrow("Story") & "</h5>"
                    outHTML = outHTML & "</div>"
                ElseIf newsrow("PersonType") = "R" Then
                    ' recruit news
                    outHTML = outHTML & "<div class='ui column' style='width:60px'>"
                    outHTML = outHTML & "<div class='ui tiny label' style='width:50px; color:white; background-color:" & htmlColor & "'><center>" & TeamList.Item(newsrow("MainTeam")).GetTeamAbbrev & "</center></div>"
                    outHTML = outHTML & "</div>"
                    outHTML = outHTML & "<div class='ui column' style='width:650px'>"
                    outHTML = outHTML & "<h4 style='color:white'><a recruitID=" & newsrow("RefID") & " class='recruit-link' style='color:white ;text-decoration: none'>" & newsrow("Title") & "</a></h4>"
                    outHTML = outHTML & "<h5 style='color:#7E8084; margin-top:-15px''>" & newsrow("Story") & "</h5>"
                    outHTML = outHTML & "</div>"
                ElseIf newsrow("PersonType") = "C" Then
                    ' coach news
                    outHTML = outHTML & "<div class='ui column' style='width:60px'>"
                    outHTML = outHTML & "<div class='ui tiny label' style='width:50px; color:white; background-color:" & htmlColor & "'><center>" & TeamList.Item(newsrow("MainTeam")).GetTeamAbbrev & "</center></div>"
                    outHTML = outHTML & "</div>"
                    outHTML = outHTML & "<div class='ui column' style='width:650px'>"
                    outHTML = outHTML & "<h4 style='color:white'><a coachID=" & newsrow("RefID") & " class='coach-link' style='color:white ;text-decoration: none'>" & newsrow("Title") & "</a></h4>"
                    outHTML = outHTML & "<h5 style='color:#7E8084; margin-top:-15px''>" & newsrow("Story") & "</h5>"
                    outHTML = outHTML & "</div>"
                ElseIf newsrow("PersonType") = "T" Then
                    ' team news
                    outHTML = outHTML & "<div class='ui column' style='width:60px'>"
                    outHTML = outHTML & "<div class='ui tiny label' style='width:50px; color:white; background-color:" & htmlColor & "'><center>" & TeamList.Item(newsrow("MainTeam")).GetTeamAbbrev & "</center></div>"
                    outHTML = outHTML & "</div>"
                    outHTML = outHTML & "<div class='ui column' style='width:650px'>"
                    outHTML = outHTML & "<h4 style='color:white'><a teamID=" & newsrow("RefID") & " class='team-link' style='color:white ;text-decoration: none'>" & newsrow("Title") & "</a></h4>"
                    outHTML = outHTML & "<h5 style='color:#7E8084; margin-top:-15px''>" & newsrow("Story") & "</h5>"
                    outHTML = outHTML & "</div>"
                Else
                    ' no particular person is involved in the story
                    outHTML = outHTML & "<div class='ui column' style='width:60px'>"
                    outHTML = outHTML & "<div class='ui tiny label' style='width:50px; color:white; background-color:" & htmlColor & "'><center>" & TeamList.Item(newsrow("MainTeam")).GetTeamAbbrev & "</center></div>"
                    outHTML = outHTML & "</div>"
                    outHTML = outHTML & "<div class='ui column' style='width:650px'>"
                    outHTML = outHTML & "<h4 style='color:white'>" & newsrow("Title") & "</h4>"
                    outHTML = outHTML & "<h5 style='color:#7E8084; margin-top:-15px''>" & newsrow("Story") & "</h5>"
                    outHTML = outHTML & "</div>"
                End If
            Else
                ' Stories with no team get a black "N/A" label and a 660px text column in place of
                ' the team cells.
                outHTML = outHTML & "<div class='ui column' style='width:60px'>"
                outHTML = outHTML & "<div class='ui tiny label' style='width:50px; color:white; background-color:black'><center>N/A</center></div>"
                outHTML = outHTML & "</div>"
                outHTML = outHTML & "<div class='ui column' style='width:660px'>"
                outHTML = outHTML & "<h4 style='color:white'>" & newsrow("Title") & "</h4>"
                outHTML = outHTML & "<h5 style='color:#7E8084; margin-top:-15px''>" & newsrow("Story") & "</h5>"
                outHTML = outHTML & "</div>"
            End If
            outHTML = outHTML & "<div class='ui column' style='width:60px'>"
            ' Day is turned into display text by ConvertShortDate; the date cell is added whatever
            ' the branch above.
            outHTML = outHTML & "<div class='ui tiny label' style='color:#7E8084; background-color:transparent'>" & ConvertShortDate(newsrow("Day")) & "</div>"
            outHTML = outHTML & "</div>"
        Next

        outHTML = outHTML & "</div>"

        ' Output goes through the global g_webUI rather than the webui argument, replacing
        ' whatever #newsarea held before.
        g_webUI.html("#newsarea", outHTML)

    End Function


    ' ============================ Polls =============================== 

    Function loadShowPolls(ByVal webui As WebUI, ByVal jsonObj As Object)

        ' Used only by the RPI branch; the arrays have indexes up to 363, so that branch needs
        ' TeamList.Count to be no more than 363.
        Dim polls(363) As Object
        Dim pollID(363) As Integer
        Dim team As clsTeam
        Dim i, j As Integer
        Dim iRank As Integer
        Dim htmlColor As String
        Dim sImpact As String
        Dim sPoll As String
        Dim iPollType As Integer

        Dim o = HelperLib.getValueFromJSDataObject((jsonObj), "polltype")

        iPollType = CInt(o)

        sPoll = ""

        If iPollType = 1 Then
            ' AP Poll
            ' Get current rank and sort list of teams
            For i = 1 To 25
                ' Column 1 at position i gives the team shown at rank i. The inner loop then
                ' searches column 2 for the same TeamID, and iRank becomes its position there, or
                ' stays 26 when the team is not found.
                team = TeamList.Item(League.GetAPPoll(i, 1))
                iRank = 26
                For j = 1 To 25
                    If League.GetAPPoll(j, 2) = team.TeamID Then
                        Dim sSchoolName As String = j
                        iRank = j
                        ' Setting the loop variable to 25 ends the For after this pass, so the
                        ' first match in column 2 wins.
                        j = 25
                    End If
                Next

                ' check impact value and if a team is ranked
                ' set it here
                If League.GameDate >= 204 Then
                    If i < iRank Then
                        sImpact = "<i class='green arrow up icon'></i>&nbsp;" & iRank - i & "</i>"
                    ElseIf i > iRank Then
                        sImpact = "<i class='red arrow down icon'></i>&nbsp;" & i - iRank & "</i>"
                    Else
                        sImpact = "<i class='arrows alternate horizontal icon'></i>"
                    End If
                Else
                    sImpact = ""
                End If

                htmlColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(team.PrimeColor))

                ' Black team colours, whether given as a name or as #000000, are swapped for dark
                ' grey before LightenColor is applied.
                If htmlColor = "Black" Or htmlColor = "black" Or htmlColor = "#000000" Then htmlColor = "#333333"

                ' open grid
                If i = 1 Then
                    sPoll = sPoll & "<div class='ui four column grid'>"
                Else
                    sPoll = sPoll & "<div class='ui four column grid' style='margin-top:-15px'>"
                End If

                ' build rank column
                sPoll = sPoll & "<div class='ui column' style='width:5%'>"
                sPoll = sPoll & "<div class='ui small label' style='color:white; background-color:transparent'><b>" & i & ".</b></div>"
                sPoll = sPoll & "</div>"

                ' build school column
                sPoll = sPoll & "<div class='ui column' style='width:46%'>"
                ' The school cell's background is the team colour passed through LightenColor with
                ' 0.15, and the name is a team-link anchor carrying the TeamID.
                sPoll = sPoll & "<div class='ui small label' style='width:175px; color:white; background-color:" & LightenColor(htmlColor, 0.15) & "'><b><a teamID = " & team.TeamID & " class ='team-link' style='color:white ;text-decoration: none'> " & team.GetSchoolName & " " & team.GetMascotName & "</b></a></div>"
                sPoll = sPoll & "</div>"

                ' build impact column
                sPoll = sPoll & "<div class='ui column' style='width:23%; margin-left:20px'>"
                sPoll = sPoll & "<div class='ui small label' style='color:white; background-color:transparent'>" & sImpact & "</div>"
                sPoll = sPoll & "</div>"

                ' build record column
                sPoll = sPoll & "<div class='ui column' style='width:22%; margin-left:-20px'>"
                ' The record is drawn from the team's current Wins and Losses, not from any poll
                ' data.
                sPoll = sPoll & "<div class='ui small label' style='color:white; background-color:transparent'>" & team.Wins & "-" & team.Losses & "</div>"
                sPoll = sPoll & "</div>"

                ' close grid
                sPoll = sPoll & "</div>"

                team = Nothing

            Next
        ElseIf iPollType = 2 Then
            'WSN Poll
            ' Get current rank and sort list of teams
            For i = 1 To 25
                ' Same steps as the first poll branch, reading League.GetWSPoll instead. Here the
                ' team colour goes to LightenColor as converted, with no black substitution.
                team = TeamList.Item(League.GetWSPoll(i, 1))
                iRank = 26
                For j = 1 To 25
                    If League.GetWSPoll(j, 2) = team.TeamID Then
                        Dim sSchoolName As String = j
                        iRank = j
                        j = 25
                    End If
                Next

                ' check impact value and if a team is ranked
                ' set it here
                If League.GameDate >= 204 Then
                    If i < iRank Then
                        sImpact = "<i class='green arrow up icon'></i>&nbsp;" & iRank - i & "</i>"
                    ElseIf i > iRank Then
                        sImpact = "<i class='red arrow down icon'></i>&nbsp;" & i - iRank & "</i>"
                    Else
                        sImpact = "<i class='arrows alternate horizontal icon'></i>"
                    End If
                Else
                    sImpact = ""
                End If

                htmlColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(team.PrimeColor))

                ' open grid
                If i = 1 Then
                    sPoll = sPoll & "<div class='ui four column grid'>"
                Else
                    sPoll = sPoll & "<div class='ui four column grid' style='margin-top:-15px'>"
                End If

                ' build rank column
                sPoll = sPoll & "<div class='ui column' style='width:5%'>"
                sPoll = sPoll & "<div class='ui small label' style='color:white; background-color:transparent'><b>" & i & ".</b></div>"
                sPoll = sPoll & "</div>"

                ' build school column
                sPoll = sPoll & "<div class='ui column' style='width:46%'>"
                sPoll = sPoll & "<div class='ui small label' style='width:175px; color:white; background-color:" & LightenColor(htmlColor, 0.15) & "'><b><a teamID = " & team.TeamID & " class ='team-link' style='color:white ;text-decoration: none'> " & team.GetSchoolName & " " & team.GetMascotName & "</b></a></div>"
                sPoll = sPoll & "</div>"

                ' build impact column
                sPoll = sPoll & "<div class='ui column' style='width:23%; margin-left:20px'>"
                sPoll = sPoll & "<div class='ui small label' style='color:white; background-color:transparent'>" & sImpact & "</div>"
                sPoll = sPoll & "</div>"

                ' build record column
                sPoll = sPoll & "<div class='ui column' style='width:22%; margin-left:-20px'>"
                sPoll = sPoll & "<div class='ui small label' style='color:white; background-color:transparent'>" & team.Wins & "-" & team.Losses & "</div>"
                sPoll = sPoll & "</div>"

                ' close grid
                sPoll = sPoll & "</div>"

                team = Nothing

            Next
        Else
            ' Sorted by RPI rankings
            ' sort by RPI for the display of rankings
            ' Fill out the values in the arrays
            For j = 1 To TeamList.Count
                ' polls holds RPI values and pollID the matching team IDs, filled from index 1 in
                ' TeamList order.
                polls(j) = TeamList.Item(j).RPI
                pollID(j) = TeamList.Item(j).TeamID
            Next j

            ' Run the sort in the array to sort in order by RPI
            For i = 1 To TeamList.Count
                ' A descending bubble sort that swaps when the left RPI is smaller and moves the
                ' ID along with it. For example, (0.55 for team 8, 0.61 for team 3) becomes (0.61
                ' for 3, 0.55 for 8).
                For j = 1 To TeamList.Count - 1
                    If polls(j) < polls(j + 1) Then
                        Dim RPItemp As Object
                        Dim idtemp As Integer

                        RPItemp = polls(j)
                        polls(j) = polls(j + 1)
                        polls(j + 1) = RPItemp

                        idtemp = pollID(j)
                        pollID(j) = pollID(j + 1)
                        pollID(j + 1) = idtemp

                    End If
                Next j
            Next i

            ' create the HTML table from the array data
            For j = 1 To TeamList.Count

                ' The team is fetched by its sorted ID, so j is its RPI position and is printed as
                ' the rank column.
                team = TeamList.Item(pollID(j))

                htmlColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(team.PrimeColor))

                ' open grid
                If j = 1 Then
                    sPoll = sPoll & "<div class='ui four column grid'>"
                Else
                    sPoll = sPoll & "<div class='ui four column grid' style='margin-top:-15px'>"
                End If

                ' build rank column
                sPoll = sPoll & "<div class='ui column' style='width:5%'>"
                sPoll = sPoll & "<div class='ui small label' style='color:white; background-color:transparent'><b>" & j & ".</b></div>"
                sPoll = sPoll & "</div>"

                ' build school column
                sPoll = sPoll & "<div class='ui column' style='width:46%'>"
                ' A team with a positive Rank shows "#Rank" in front of its name, so a team in RPI
                ' position 4 with Rank 2 reads "4." next to "#2 School Mascot".
                If team.Rank > 0 Then
                    sPoll = sPoll & "<div class='ui small label' style='width:175px; color:white; background-color:" & LightenColor(htmlColor, 0.15) & "'><b><a teamID = " & team.TeamID & " class ='team-link' style='color:white ;text-decoration: none'> #" & team.Rank & " " & team.GetSchoolName & " " & team.GetMascotName & "</b></a></div>"
                Else
                    sPoll = sPoll & "<div class='ui small label' style='width:175px; color:white; background-color:" & LightenColor(htmlColor, 0.15) & "'><b><a teamID = " & team.TeamID & " class ='team-link' style='color:white ;text-decoration: none'> " & team.GetSchoolName & " " & team.GetMascotName & "</b></a></div>"
                End If
                sPoll = sPoll & "</div>"

                ' build impact column
                sPoll = sPoll & "<div class='ui column' style='width:23%; margin-left:20px'>"
                ' The RPI view has no movement data, so the impact cell is left empty to keep the
                ' four-column layout.
                sPoll = sPoll & "<div class='ui small label' style='color:white; background-color:transparent'>" & "" & "</div>"
                sPoll = sPoll & "</div>"

                ' build record column
                sPoll = sPoll & "<div class='ui column' style='width:22%; margin-left:-20px'>"
                sPoll = sPoll & "<div class='ui small label' style='color:white; background-color:transparent'>" & team.Wins & "-" & team.Losses & "</div>"
                sPoll = sPoll & "</div>"

                ' close grid
                sPoll = sPoll & "</div>"

                team = Nothing

            Next j
        End If

        ' Replaces the whole ranking region with the rows built by whichever branch ran.
        g_webUI.html("#rankarea", sPoll)

    End Function

    ' ============================ Awards =============================== 

    Function loadShowAwards(ByVal webui As WebUI, ByVal jsonObj As Object)

        Dim sbText As New Text.StringBuilder

        Dim sBackColor As String = "#22a7f0"

        ' Player IDs and team names of the first winner found in each list feed the cards in the
        ' second pass; an ID of 0 means no winner, and then no card is drawn.
        Dim iAwardPYID As Integer = 0
        Dim iAwardRYID As Integer = 0
        Dim sAwardTeamP As String = ""
        Dim sAwardTeamR As String = ""
        Dim sAwardText As String

        Dim i As Integer
        Dim bWinnerP As Boolean = False
        Dim bWinnerR As Boolean = False

        Dim sText As String

        Dim o = HelperLib.getValueFromJSDataObject((jsonObj), "conf")

        iConfMedia = CInt(o)

        sText = "<div class='ui one column grid'>"

        ' show awards for the Player/Freshman of the week
        If iConfMedia = 0 Then
            ' national award winners

            sText = sText & "<div class='ui column' style='width:350px'>"
            sText = sText & "<div class='ui small label' style='color:white; background-color:" & sBackColor & "'>National Player of the Week Award Winners</div>"
            sText = sText & "</div>"

            sAwardText = "National Player of the Week"
            ' AwardList is walked from its last entry to its first, so the entries at the end of
            ' the list are printed first and are the ones saved for the card.
            For i = AwardList.Count To 1 Step -1
                If AwardList.Item(i).GetAward = sAwardText Then
                    bWinnerP = True
                    sText = sText & "<div class='ui column' style='width:350px'>"
                    sText = sText & "<h4 style='color:white'><a playerID=" & AwardList.Item(i).PlayerID & " class='player-link' style='color:white ;text-decoration: none'>" & AwardList.Item(i).GetPlayerName & "</a> - " & AwardList.Item(i).GetTeamName & "</a></h4>"
                    ' The week number is multiplied by 7 before ConvertDate; for example, week 3
                    ' is passed as 21.
                    sText = sText & "<h5 style='color:#7E8084; margin-top:-15px''>Week Ended " & ConvertDate(AwardList.Item(i).Week * 7) & "</h5>"
                    sText = sText & "</div>"
                    ' Only the first match is kept, which during this backward walk is the
                    ' matching entry with the highest list index.
                    If iAwardPYID = 0 Then
                        iAwardPYID = AwardList.Item(i).PlayerID
                        sAwardTeamP = AwardList.Item(i).GetTeamName
                    End If
                End If
            Next i

            ' If nothing matched, one placeholder line is shown so the heading is never left
            ' empty.
            If bWinnerP = False Then
                sText = sText & "<div class='ui column' style='width:350px'>"
                sText = sText & "<h5 style='color:#7E8084; margin-top:-15px''>No award winners yet</h5>"
                sText = sText & "</div>"
            End If

            ' The same flag is reused for the freshman list; without this reset, a Player of the
            ' Week winner would hide the freshman placeholder.
            bWinnerP = False

            sText = sText & "<div class='ui column' style='width:350px'>"
            sText = sText & "<div class='ui small label' style='color:white; background-color:" & sBackColor & "'>National Freshman of the Week Award Winners</div>"
            sText = sText & "</div>"

            sAwardText = "National Freshman of the Week"
            For i = AwardList.Count To 1 Step -1
                If AwardList.Item(i).GetAward = sAwardText Then
                    bWinnerP = True
                    sText = sText & "<div class='ui column' style='width:350px'>"
                    sText = sText & "<h4 style='color:white'><a playerID=" & AwardList.Item(i).PlayerID & " class='player-link' style='color:white ;text-decoration: none'>" & AwardList.Item(i).GetPlayerName & "</a> - " & AwardList.Item(i).GetTeamName & "</a></h4>"
                    sText = sText & "<h5 style='color:#7E8084; margin-top:-15px''>Week Ended " & ConvertDate(AwardList.Item(i).Week * 7) & "</h5>"
                    sText = sText & "</div>"
                    If iAwardRYID = 0 Then
                        iAwardRYID = AwardList.Item(i).PlayerID
                        sAwardTeamR = AwardList.Item(i).GetTeamName
                    End If
                End If
            Next i

            If bWinnerP = False Then
                sText = sText & "<div class='ui column' style='width:350px'>"
                sText = sText & "<h5 style='color:#7E8084; margin-top:-15px''>No award winners yet</h5>"
                sText = sText & "</div>"
            End If

        Else
            ' get conference award winners

            sText = sText & "<div class='ui column' style='width:350px'>"
            ' The conference branch repeats the national steps, with the heading and the text to
            ' match both built from the selected conference's name.
            sText = sText & "<div class='ui small label' style='color:white; background-color:" & sBackColor & "'>" & ConferenceList.Item(iConfMedia).GetConfName & " Player of the Week Award Winners</div>"
            sText = sText & "</div>"

            sAwardText = ConferenceList.Item(iConfMedia).GetConfName & " Player of the Week"
            For i = AwardList.Count To 1 Step -1
                If AwardList.Item(i).GetAward = sAwardText Then
                    bWinnerP = True
                    sText = sText & "<div class='ui column' style='width:350px'>"
                    sText = sText & "<h4 style='color:white'><a playerID=" & AwardList.Item(i).PlayerID & " class='player-link' style='color:white ;text-decoration: none'>" & AwardList.Item(i).GetPlayerName & "</a> - " & AwardList.Item(i).GetTeamName & "</a></h4>"
                    sText = sText & "<h5 style='color:#7E8084; margin-top:-15px''>Week Ended " & ConvertDate(AwardList.Item(i).Week * 7) & "</h5>"
                    sText = sText & "</div>"
                    If iAwardPYID = 0 Then
                        iAwardPYID = AwardList.Item(i).PlayerID
                        sAwardTeamP = AwardList.Item(i).GetTeamName
                    End If
                End If
            Next i

            If bWinnerP = False Then
                sText = sText & "<div class='ui column' style='width:350px'>"
                sText = sText & "<h5 style='color:#7E8084; margin-top:-15px''>No award winners yet</h5>"
                sText = sText & "</div>"
            End If

            bWinnerP = False

            sText = sText & "<div class='ui column' style='width:350px'>"
            sText = sText & "<div class='ui small label' style='color:white; background-color:" & sBackColor & "'>" & ConferenceList.Item(iConfMedia).GetConfName & " Freshman of the Week Award Winners</div>"
            sText = sText & "</div>"

            sAwardText = ConferenceList.Item(iConfMedia).GetConfName & " Freshman of the Week"
            For i = AwardList.Count To 1 Step -1
                If AwardList.Item(i).GetAward = sAwardText Then
                    bWinnerP = True
                    sText = sText & "<div class='ui column' style='width:350px'>"
                    sText = sText & "<h4 style='color:white'><a playerID=" & AwardList.Item(i).PlayerID & " class='player-link' style='color:white ;text-decoration: none'>" & AwardList.Item(i).GetPlayerName & "</a> - " & AwardList.Item(i).GetTeamName & "</a></h4>"
                    sText = sText & "<h5 style='color:#7E8084; margin-top:-15px''>Week Ended " & ConvertDate(AwardList.Item(i).Week * 7) & "</h5>"
                    sText = sText & "</div>"
                    If iAwardRYID = 0 Then
                        iAwardRYID = AwardList.Item(i).PlayerID
                        sAwardTeamR = AwardList.Item(i).GetTeamName
                    End If
                End If
            Next i

            If bWinnerP = False Then
                sText = sText & "<div class='ui column' style='width:350px'>"
                sText = sText & "<h5 style='color:#7E8084; margin-top:-15px''>No award winners yet</h5>"
                sText = sText & "</div>"
            End If
        End If

        sText = sText & "</div>"

        ' The full list is written first; sText is then reused to build the photo cards.
        g_webUI.html("#awardareafull", sText)

        ' show photos of the most recent Player and Freshman of the Week

        sText = ""
        sText = "<div class='ui one column grid'>"
        Dim sJerseyUrl As String

        sText = sText & "<div class='ui column' style='width:350px'>"
        ' show member of player of week award
        If iAwardPYID > 0 Then
            ' The card's player comes from PlayerList by the saved ID; the team shown is still the
            ' team name stored on the award.
            Dim player As clsPlayer = PlayerList.Item(iAwardPYID)

            ' Now find which team's logo to use for the jersey
            Dim jerseyteamID As Integer = 0
            ' The team is found by comparing school names with the award's team name string; the
            ' loop does not stop early, so the last team with that name supplies the jersey, and
            ' its list index i is used as the team key.
            For i = 1 To TeamList.Count
                If TeamList.Item(i).GetSchoolName = sAwardTeamP Then
                    jerseyteamID = i
                End If
            Next

            ' Only photos in the "fac/" folder or the default.png picture get a jersey image: the
            ' team's jersey when its file exists on disk, otherwise FA.png, which is also used
            ' when no team matched. Any other photo gets an empty jersey source.
            If player.GetPhoto.Substring(0, 4) = "fac/" Or player.GetPhoto = "default.png" Then
                If jerseyteamID > 0 Then
                    If fileExists(My.Application.Info.DirectoryPath & "/app/disk/graphics/players/jerseys/" & TeamList.Item(jerseyteamID).GetLogoPath) Then
                        sJerseyUrl = "disk://graphics/players/jerseys/" & TeamList.Item(jerseyteamID).GetLogoPath
                    Else
                        sJerseyUrl = "disk://graphics/players/jerseys/FA.png"

                    End If
                Else
                    sJerseyUrl = "disk://graphics/players/jerseys/FA.png"
                End If
            Else
                sJerseyUrl = ""
            End If

            sText = sText & "<div class='ui two column grid'>"
            sText = sText & "<div class='ui column' style='width:30%'>"
            sText = sText & "<div class='image' style='margin-top:10px'>"

            sText = sText & "<div class='parent'>"
            sText = sText & "<div class='imgPhoto'>"
            ' The photo and the jersey are placed in the imgPhoto and imgJersey divs inside one
            ' parent div, each capped at 94 by 69 pixels.
            sText = sText & "<image src='disk://graphics/players/" & player.GetPhoto & "' style='max-width:94px; max-height:69px';>"
            sText = sText & "</div>"

            sText = sText & "<div class='imgJersey'>"
            sText = sText & "<image src='" & sJerseyUrl & "' style='max-width:94px; max-height:69px'>"
            sText = sText & "</div>"

            sText = sText & "</div>"

            sText = sText & "</div>"
            sText = sText & "</div>"
            sText = sText & "<div class='ui column' style='width:70%'>"
            ' The label reads "National" in league mode; otherwise it uses the conference
            ' abbreviation, not the full name used in the list above.
            If iConfMedia = 0 Then
                sText = sText & "<div class='ui small label' style='color:white; background-color:" & sBackColor & "; margin-top:10px'> National Player of the Week</div>"
            Else
                sText = sText & "<div class='ui small label' style='color:white; background-color:" & sBackColor & "; margin-top:10px'>" & ConferenceList.Item(iConfMedia).GetConfAbbrev & " Player of the Week</div>"
            End If
            sText = sText & "<h4 style='color:white; margin-top:10px'><a playerID=" & player.PlayerID & " class='player-link' style='color:white ;text-decoration: none'>" & player.GetFirstName & " " & player.GetLastName & "</a></h4>"
            sText = sText & "<h5 style='color:#7E8084; margin-top:-15px''>" & sAwardTeamP & "</h5>"
            sText = sText & "</div>"
            sText = sText & "</div>"

            player = Nothing
        End If

        ' Each card sits in its own 350px column, which is added even when no winner was found, so
        ' the layout keeps two slots.
        sText = sText & "</div>"

        sText = sText & "<div class='ui column' style='width:350px'>"
        ' show member of freshman of week award
        If iAwardRYID > 0 Then
            Dim player2 As clsPlayer = PlayerList.Item(iAwardRYID)

            ' Now find which team's logo to use for the jersey
            Dim jerseyteamID As Integer = 0
            For i = 1 To TeamList.Count
                If TeamList.Item(i).GetSchoolName = sAwardTeamR Then
                    jerseyteamID = i
                End If
            Next

            If player2.GetPhoto.Substring(0, 4) = "fac/" Or player2.GetPhoto = "default.png" Then
                If jerseyteamID > 0 Then
                    If fileExists(My.Application.Info.DirectoryPath & "/app/disk/graphics/players/jerseys/" & TeamList.Item(jerseyteamID).GetLogoPath) Then
                        sJerseyUrl = "disk://graphics/players/jerseys/" & TeamList.Item(jerseyteamID).GetLogoPath
                    Else
                        sJerseyUrl = "disk://graphics/players/jerseys/FA.png"
                    End If
                Else
                    sJerseyUrl = "disk://graphics/players/jerseys/FA.png"
                End If
            Else
                sJerseyUrl = ""
            End If


            sText = sText & "<div class='ui two column grid'>"
            sText = sText & "<div class='ui column' style='width:30%'>"
            sText = sText & "<div class='image' style='margin-top:10px'>"

            sText = sText & "<div class='parent'>"
            sText = sText & "<div class='imgPhoto'>"
            sText = sText & "<image src='disk://graphics/players/" & player2.GetPhoto & "' style='max-width:94px; max-height:69px';>"
            sText = sText & "</div>"

            sText = sText & "<div class='imgJersey'>"
            sText = sText & "<image src='" & sJerseyUrl & "' style='max-width:94px; max-height:69px'>"
            sText = sText & "</div>"

            sText = sText & "</div>"

            sText = sText & "</div>"
            sText = sText & "</div>"
            sText = sText & "<div class='ui column' style='width:70%'>"
            If iConfMedia = 0 Then
                sText = sText & "<div class='ui small label' style='color:white; background-color:" & sBackColor & "; margin-top:10px'> National Freshman of the Week</div>"
            Else
                sText = sText & "<div class='ui small label' style='color:white; background-color:" & sBackColor & "; margin-top:10px'>" & ConferenceList.Item(iConfMedia).GetConfAbbrev & " Freshman of the Week</div>"
            End If
            sText = sText & "<h4 style='color:white; margin-top:10px'><a playerID=" & player2.PlayerID & " class='player-link' style='color:white ;text-decoration: none'>" & player2.GetFirstName & " " & player2.GetLastName & "</a></h4>"
            sText = sText & "<h5 style='color:#7E8084; margin-top:-15px''>" & sAwardTeamR & "</h5>"
            sText = sText & "</div>"
            sText = sText & "</div>"

            player2 = Nothing
        End If

        sText = sText & "</div>"

        sText = sText & "</div>"

        g_webUI.html("#awardarea", sText)

    End Function

    ' ============================ Injury Area =============================== 

    Function loadShowInjuries(ByVal webui As WebUI, ByVal jsonObj As Object)

        Dim sText As New Text.StringBuilder
        Dim tmpStr As String
        Dim sTeamAbbrev As String

        Dim Injuries As typInjured
        Dim k, l, c As Integer
        Dim htmlColor1 As String
        Dim team As clsTeam
        Dim player As clsPlayer
        Dim injury As clsInjury

        ' Team names and IDs are parallel arrays with indexes up to 363, used from index 1.
        Dim sTeamName(363) As String
        Dim iTeamID(363) As Integer
        Dim i, j As Integer
        Dim tempName As String
        Dim tempID As Integer

        Dim numrows As Integer
        Dim rowheight As Integer
        Dim totinjuries1, totinjuries As Integer

        Dim o = HelperLib.getValueFromJSDataObject((jsonObj), "conf")

        iConfMedia = CInt(o)

        ' Goes through the Injured Players Data and displays some of the information
        If iConfMedia = 0 Then
            ' In league mode the counter ends equal to TeamList.Count, and the display loop below
            ' uses it as the number of teams to show.
            totinjuries1 = 0

            For k = 1 To TeamList.Count
                totinjuries1 = totinjuries1 + 1
                ' Assign names to array to be sorted
                sTeamName(k) = TeamList.Item(k).GetSchoolName
                iTeamID(k) = TeamList.Item(k).TeamID
            Next

            For i = 1 To TeamList.Count
                For j = 1 To TeamList.Count - 1
                    If sTeamName(j) > sTeamName(j + 1) Then
                        tempName = sTeamName(j)
                        sTeamName(j) = sTeamName(j + 1)
                        sTeamName(j + 1) = tempName

                        tempID = iTeamID(j)
                        iTeamID(j) = iTeamID(j + 1)
                        iTeamID(j + 1) = tempID
                    End If
                Next j
            Next i
        Else
            totinjuries1 = 0
            For k = 1 To TeamList.Count
                ' Only teams in the selected conference are copied, packed from index 1, so the
                ' counter becomes that conference's team count and bounds both the sort and the
                ' display.
                If TeamList.Item(k).ConferenceID = iConfMedia Then
                    totinjuries1 = totinjuries1 + 1
                    ' Assign names to array to be sorted
                    sTeamName(totinjuries1) = TeamList.Item(k).GetSchoolName
                    iTeamID(totinjuries1) = TeamList.Item(k).TeamID
                End If
            Next

            For i = 1 To totinjuries1
                For j = 1 To totinjuries1 - 1
                    ' Bubble sort by school name over the filled slots only, moving each team ID
                    ' with its name.
                    If sTeamName(j) > sTeamName(j + 1) Then
                        tempName = sTeamName(j)
                        sTeamName(j) = sTeamName(j + 1)
                        sTeamName(j + 1) = tempName

                        tempID = iTeamID(j)
                        iTeamID(j) = iTeamID(j + 1)
                        iTeamID(j + 1) = tempID
                    End If
                Next j
            Next i
        End If

        ' ARRAY SELECTION IN ORDER OF NAMES

        tmpStr = "<div class='ui three column grid'>"
        ' RUNNING THROUGH EACH TEAM TO FILL IN VARIABLES FOR DISPLAY

        For k = 1 To totinjuries1
            ' The team object is fetched once per team for its colour, abbreviation and roster
            ' access.
            team = TeamList.Item(iTeamID(k))
            htmlColor1 = ColorTranslator.ToHtml(ColorTranslator.FromOle(team.PrimeColor))

            ' Running through the players on each team to get the injured players

            For c = 1 To TeamList.Item(iTeamID(k)).NumPlayers

                ' If there is an injury and the number is less than 56 (Qualified = 0)

                If PlayerList.Item(TeamList.Item(iTeamID(k)).GetCurrentPlayers(c)).InjuryID > 0 And PlayerList.Item(TeamList.Item(iTeamID(k)).GetCurrentPlayers(c)).InjuryID < 56 Then
                    ' VALUES FOR VARIABLES DISPLAYED HERE FROM THE PROPERTIES
                    Injuries.PlayerName = PlayerList.Item(TeamList.Item(iTeamID(k)).GetCurrentPlayers(c)).GetFirstName & " " & PlayerList.Item(TeamList.Item(iTeamID(k)).GetCurrentPlayers(c)).GetLastName
                    Injuries.TimeInjured = PlayerList.Item(TeamList.Item(iTeamID(k)).GetCurrentPlayers(c)).TimeInjured
                    Injuries.InjuryName = InjuryList.Item(PlayerList.Item(TeamList.Item(iTeamID(k)).GetCurrentPlayers(c)).InjuryID).GetInjuryName
                    Injuries.InjuryDate = ConvertShortDate(PlayerList.Item(TeamList.Item(iTeamID(k)).GetCurrentPlayers(c)).DayInjured)

                    tmpStr = tmpStr & "<div class='ui column' style='width:60px'>"
                    tmpStr = tmpStr & "<div class='ui tiny label' style='width:50px; color:white; background-color:" & htmlColor1 & "'><center>" & team.GetTeamAbbrev & "</center></div>"
                    tmpStr = tmpStr & "</div>"
                    tmpStr = tmpStr & "<div class='ui column' style='width:230px'>"
                    tmpStr = tmpStr & "<h4 style='color:white'><a playerID=" & team.GetCurrentPlayers(c) & " class='player-link' style='color:white ;text-decoration: none'>" & Injuries.PlayerName & "</a></h4>"
                    ' IDs below 55 show the name looked up in InjuryList; ID 55 is written as
                    ' "suspension" without a lookup.
                    If PlayerList.Item(TeamList.Item(iTeamID(k)).GetCurrentPlayers(c)).InjuryID < 55 Then
                        ' When TimeInjured plus the current GameDate exceeds 365, the row says
                        ' "return next season"; otherwise ConvertDate of the sum is shown. For
                        ' example, day 340 plus 30 gives 370, so "next season"; day 100 plus 14
                        ' shows ConvertDate(114).
                        If (PlayerList.Item(TeamList.Item(iTeamID(k)).GetCurrentPlayers(c)).TimeInjured + League.GameDate) > 365 Then
                            tmpStr = tmpStr & "<h5 style='color:#7E8084; margin-top:-15px''>" & Injuries.InjuryName & " : " & Injuries.TimeInjured & " days<br> (return next season)</h5>"
                        Else
                            tmpStr = tmpStr & "<h5 style='color:#7E8084; margin-top:-15px''>" & Injuries.InjuryName & " : " & Injuries.TimeInjured & " days<br> (return " & ConvertDate(League.GameDate + Injuries.TimeInjured) & ")</h5>"
                        End If
                    ElseIf PlayerList.Item(TeamList.Item(iTeamID(k)).GetCurrentPlayers(c)).InjuryID = 55 Then
                        If (PlayerList.Item(TeamList.Item(iTeamID(k)).GetCurrentPlayers(c)).TimeInjured + League.GameDate) > 365 Then
                            tmpStr = tmpStr & "<h5 style='color:#7E8084; margin-top:-15px''>suspension : " & Injuries.TimeInjured & " days<br> (return next season)</h5>"
                        Else
                            tmpStr = tmpStr & "<h5 style='color:#7E8084; margin-top:-15px''>suspension : " & Injuries.TimeInjured & " days<br> (return " & ConvertDate(League.GameDate + Injuries.TimeInjured) & ")</h5>"
                        End If
                    End If
                    tmpStr = tmpStr & "</div>"
                    tmpStr = tmpStr & "<div class='ui column' style='width:20px'>"
                    ' The third cell shows DayInjured through ConvertShortDate, so each player row
                    ' fills all three columns of the grid.
                    tmpStr = tmpStr & "<div class='ui tiny label' style='color:#7E8084; background-color:transparent'>" & Injuries.InjuryDate & "</div>"
                    tmpStr = tmpStr & "</div>"

                End If

            Next

            team = Nothing

        Next

        tmpStr = tmpStr & "</div>"

        ' Replaces the whole injury region; a scope with no injured players leaves only the empty
        ' grid.
        g_webUI.html("#injuryarea", tmpStr)

    End Function

    ''' <summary>
    ''' Fills the five watch-list slots on the page. Before GameDate 99 it puts a notice into
    ''' #nortonarea and returns. Otherwise slot s (1 to 5) takes the player ID from
    ''' League.GetNortonList(s) and writes into the element IDs built from s: #imgnortonpic,
    ''' #imgjerseypic, #norton{s}name, #norton{s}info and #norton{s}team. A slot whose ID is 0 has
    ''' all of those elements cleared.
    ''' </summary>
    Private Sub ShowNorton()

        Dim pHTML As String
        Dim s As Integer
        Dim sBackColor As String

        Dim imgsrcp As String
        Dim imgsrcj As String
        Dim player As clsPlayer

        If League.GameDate < 99 Then
            pHTML = "<div class='ui large icon inverted message' style='background-color:transparent; margin-left:70px; margin-top:80px'>"
            pHTML = pHTML & "<i class='exclamation triangle icon'></i>"
            pHTML = pHTML & "<div class='content'>"
            pHTML = pHTML & "<div class='header'>"
            pHTML = pHTML & "Norton Watch List"
            pHTML = pHTML & "</div>"
            pHTML = pHTML & "<p>The Norton Award Watch List is available after August 8th."
            pHTML = pHTML & "</div>"
            pHTML = pHTML & "</div>"
            g_webUI.html("#nortonarea", pHTML)
            Exit Sub
        Else
            pHTML = ""
            For s = 1 To 5
                If League.GetNortonList(s) > 0 Then
                    player = PlayerList.Item(League.GetNortonList(s))
                    imgsrcp = "disk://graphics/players/" & player.GetPhoto

                    g_webUI.html("#imgnortonpic" & s, "<img src='" & imgsrcp & "' style='max-width:69px; max-height:51px'>")

                    ' Only photos from the "fac/" folder get a jersey image: the team's jersey
                    ' file when it exists, otherwise FA.png, which also covers players with no
                    ' team. Other photos get an empty source.
                    If player.GetPhoto.Substring(0, 4) = "fac/" Then
                        If player.TeamID > 0 Then
                            If fileExists(My.Application.Info.DirectoryPath & "/app/disk/graphics/players/jerseys/" & TeamList.Item(player.TeamID).GetLogoPath) Then
                                imgsrcj = "disk://graphics/players/jerseys/" & TeamList.Item(player.TeamID).GetLogoPath
                            Else
                                imgsrcj = "disk://graphics/players/jerseys/FA.png"
                            End If
                        Else
                            imgsrcj = "disk://graphics/players/jerseys/FA.png"
                        End If
                    Else
                        imgsrcj = ""
                    End If

                    g_webUI.html("#imgjerseypic" & s, "<img src='" & imgsrcj & "' style='max-width:69px; max-height:51px'>")

                    ' Show player name
                    g_webUI.html("#norton" & s & "name", "<a playerID=" & player.PlayerID & " class='player-link'>" & player.GetFirstName & " " & player.GetLastName & "</a>")

                    ' The info block starts with the full position and year text; six stat labels
                    ' are then added below it.
                    pHTML = "<h5 style='font-size:8pt'>" & ConvertFullPosition(player.Position) & "<br>" & ConvertFullYear(player.Experience) & "</h5>"

                    If player.TeamID > 0 Then
                        sBackColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(TeamList.Item(player.TeamID).PrimeColor))

                        ' Stats come from CurrentStatsList by PlayerID and are formatted to one
                        ' decimal place, so 12.34 appears as "12.3"; GPA uses the same format.
                        pHTML = pHTML & "<div class='ui tiny label' style='color:white; background-color:" & sBackColor & "'>PPG</div>" & Format(CurrentStatsList.Item(player.PlayerID).PPG, "0.0") & "<br><br>"

                        pHTML = pHTML & "<div class='ui tiny label' style='color:white; background-color:" & sBackColor & "'>APG</div>" & Format(CurrentStatsList.Item(player.PlayerID).APG, "0.0") & "<br><br>"

                        pHTML = pHTML & "<div class='ui tiny label' style='color:white; background-color:" & sBackColor & "'>RPG</div>" & Format(CurrentStatsList.Item(player.PlayerID).RPG, "0.0") & "<br><br>"

                        pHTML = pHTML & "<div class='ui tiny label' style='color:white; background-color:" & sBackColor & "'>BPG</div>" & Format(CurrentStatsList.Item(player.PlayerID).BPG, "0.0") & "<br><br>"

                        pHTML = pHTML & "<div class='ui tiny label' style='color:white; background-color:" & sBackColor & "'>SPG</div>" & Format(CurrentStatsList.Item(player.PlayerID).SPG, "0.0") & "<br><br>"

                        pHTML = pHTML & "<div class='ui tiny label' style='color:white; background-color:" & sBackColor & "'>GPA</div>" & Format(player.GPA, "0.0") & "<br><br>"

                        g_webUI.html("#norton" & s & "info", pHTML)
                        ' A player with a team gets labels in the team colour plus the team logo
                        ' and school name; without a team the labels are black and the team
                        ' element is emptied.
                        g_webUI.html("#norton" & s & "team", "<image src='disk://graphics/logos/" & TeamList.Item(player.TeamID).GetLogoPath & "' height='20px' width='20px'>&nbsp;&nbsp;" & TeamList.Item(player.TeamID).GetSchoolName)
                    Else
                        pHTML = pHTML & "<div class='ui tiny label' style='color:white; background-color:black'>PPG</div>" & Format(CurrentStatsList.Item(player.PlayerID).PPG, "0.0") & "<br><br>"

                        pHTML = pHTML & "<div class='ui tiny label' style='color:white; background-color:black'>APG</div>" & Format(CurrentStatsList.Item(player.PlayerID).APG, "0.0") & "<br><br>"

                        pHTML = pHTML & "<div class='ui tiny label' style='color:white; background-color:black'>RPG</div>" & Format(CurrentStatsList.Item(player.PlayerID).RPG, "0.0") & "<br><br>"

                        pHTML = pHTML & "<div class='ui tiny label' style='color:white; background-color:black'>BPG</div>" & Format(CurrentStatsList.Item(player.PlayerID).BPG, "0.0") & "<br><br>"

                        pHTML = pHTML & "<div class='ui tiny label' style='color:white; background-color:black'>SPG</div>" & Format(CurrentStatsList.Item(player.PlayerID).SPG, "0.0") & "<br><br>"

                        pHTML = pHTML & "<div class='ui tiny label' style='color:white; background-color:black'>GPA</div>" & Format(player.GPA, "0.0") & "<br><br>"

                        g_webUI.html("#norton" & s & "info", pHTML)
                        g_webUI.html("#norton" & s & "team", "")
                    End If

                    player = Nothing
                Else
                    ' no players selected for this item
                    g_webUI.html("#imgnortonpic" & s, "<img src=''>")

                    ' Show player jersey
                    g_webUI.html("#imgjerseypic" & s, "<img src=''>")

                    ' No player in this index
                    g_webUI.html("#norton" & s & "name", "")
                    g_webUI.html("#norton" & s & "info", "")
                    g_webUI.html("#norton" & s & "team", "")
                End If
            Next s
        End If

    End Sub

End Class
