' Serves the almanac page of a league simulation UI, with views for player, coach and team
' records, historical standings, award winners, tournament champions, schools and conferences.
' Each public load function takes the page object and a JSON data object and reads selections from
' it, such as conf, recordselect, timeselect, yearselect or tournselect. It returns table markup
' (a thead plus a tbody), and many of these functions also write selector markup into #headingarea
' through webui.html. Most views come in pairs: a plain load function builds the selector and an
' empty table, and the matching loadShow function fills the rows for the chosen values. A
' conference value of 0 means the whole league everywhere, matching the Entire League entry that
' getConfs puts first in the conference menu when the page loads. The five class-level arrays are
' shared only by loadShowHistStandings and OrderTeams, which sorts slices of them in place.
Imports ElectricUI.HelperLib

''' <summary>
''' Page handler for the almanac screen. BasePageHandler supplies the lifecycle overrides below, and
''' GetBackgroundURL fulfils the ICustomPageBackground interface.
''' </summary>
Public Class almanac
    Inherits ElectricUI.BasePageHandler
    Implements ElectricUI.ICustomPageBackground

    ''' <summary>
    ''' Parallel arrays for one historical standings table: entry N of each array describes the same
    ''' team. loadShowHistStandings fills them from slot 1 upward, and OrderTeams reorders them
    ''' together. OrderTeams uses slot 17 as swap scratch, so a sorted range has to end at slot 16
    ''' or lower to keep its data intact.
    ''' </summary>
    Dim intTeamID(17) As Integer
    Dim intWins(17) As Integer
    Dim intLosses(17) As Integer
    ''' <summary>
    ''' Conference win fraction per slot, held as a Double between 0 and 1; for example, 9 wins and
    ''' 3 losses give 0.75. It is the first tie-breaker when two teams are the same number of games
    ''' behind.
    ''' </summary>
    Dim intWinPct(17) As Double
    ''' <summary>
    ''' Games behind the team in the first slot of a sorted range. It is a Double because each game
    ''' of difference in wins or in losses counts as a half.
    ''' </summary>
    Dim varGB(17) As Double

    ''' <summary>
    ''' Runs as the page starts loading. The previous page name is copied into sLastForm before
    ''' sActiveForm is overwritten; if these two lines were swapped, sLastForm would hold Almanac
    ''' instead of the page the user came from.
    ''' </summary>
    Public Overrides Sub OnLoadStart(webui As ElectricUI.WebUI, queryStringParams As Specialized.NameValueCollection)
        sLastForm = sActiveForm
        sActiveForm = "Almanac"
        UseCardOrder = False
    End Sub

    Public Overrides Sub JavaScriptContextCreated(webui As ElectricUI.WebUI)
    End Sub

    ''' <summary>
    ''' Runs once the page has loaded: fills the centre and right window regions, shows the
    ''' league-wide banner and fills the conference picker. Nothing is read from queryStringParams.
    ''' </summary>
    Public Overrides Sub OnLoadEnd(webui As ElectricUI.WebUI, queryStringParams As Specialized.NameValueCollection)
        Dim strCurrentDate As String
        Dim strDataLine As String

        ' The league name is the title text in both branches below; when the logo is present, it
        ' is only prefixed to the name.
        strDataLine = League.GetLeagueName

        ' The image is added only if the logo file exists under the logo root plus assn/. A league
        ' without that file still gets the plain-text title.
        If fileExists(League.GetLogoPath & "assn/" & League.GetLeagueLogoPath) = True Then
            webui.setCenterWindowRegion("<img style=vertical-align:middle height=27 src=disk://graphics/logos/assn/" & League.GetLeagueLogoPath & "> " & strDataLine)
        Else
            webui.setCenterWindowRegion(strDataLine)
        End If

        strCurrentDate = GetToday()
        webui.setRightWindowRegion(strCurrentDate)

        ' 1000 is the banner argument used for the whole league. loadHeader passes the same value
        ' when the conference selection is 0, and the conference ID otherwise.
        ShowLeagueBanner(1000, "Almanac")

        ' Fills the conference dropdown with the markup from getConfs: Entire League with value 0
        ' first, then every conference in name order.
        webui.html("#ddselectconf", getConfs(), False)
    End Sub


    Public Overrides Sub CloseDown(webui As ElectricUI.WebUI)
    End Sub

    Public Overrides Sub QueryUnload(webui As ElectricUI.WebUI, ByRef cancel As Boolean)
    End Sub

    'this function is used when implementing ICustomPageBackground
    Public Overrides Function GetBackgroundURL() As String Implements ElectricUI.ICustomPageBackground.GetBackgroundURL
        Return "app://backgrounds/bg.png"
    End Function

    ''' <summary>
    ''' Builds the items of the conference dropdown. Names and IDs are copied into two 1-based
    ''' arrays so they can be sorted by name while each ID stays beside its name. The arrays end at
    ''' slot 35, which bounds how many conferences this can hold.
    ''' </summary>
    Private Function getConfs()
        Dim html As New Text.StringBuilder

        Dim X As Integer
        Dim Y As Integer
        ' Index 0 of both arrays is never used; conferences fill slots 1 through Count.
        Dim strConf(35) As String
        Dim intConfID(35) As Integer
        Dim strTemp As String
        Dim intTemp As Integer

        ' In this loop ConferenceList is read by position, 1 through Count.
        For X = 1 To ConferenceList.Count
            strConf(X) = ConferenceList.Item(X).GetConfName
            intConfID(X) = ConferenceList.Item(X).ConferenceID
        Next X

        ' Bubble sort by name, ascending by VB string comparison: Count passes, each over the
        ' adjacent pairs 1..Count-1. For names West, East, North, the first pass gives East,
        ' North, West, and the later passes find nothing to swap.
        For X = 1 To ConferenceList.Count
            For Y = 1 To ConferenceList.Count - 1
                If strConf(Y) > strConf(Y + 1) Then
                    strTemp = strConf(Y)
                    strConf(Y) = strConf(Y + 1)
                    strConf(Y + 1) = strTemp

                    ' The ID moves in the same swap as its name. Without this, the sorted names
                    ' would carry the wrong data-value.
                    intTemp = intConfID(Y)
                    intConfID(Y) = intConfID(Y + 1)
                    intConfID(Y + 1) = intTemp
                End If
            Next Y
        Next X

        ' The first item carries data-value 0, the value loadHeader and every loadShow handler
        ' treat as the entire league. It uses the league's own logo rather than a conference logo.
        html.Append("<div class='item' data-value='0'><image src='disk://graphics/logos/assn/" & League.GetLeagueLogoPath & "'> Entire League</div>")
        For X = 1 To ConferenceList.Count
            ' Here ConferenceList is indexed by the sorted ConferenceID rather than by position.
            ' The logo and name shown therefore belong to the entry only when Item(ID) returns the
            ' conference with that ID. That ID is also what goes into data-value.
            html.Append("<div class='item' data-value='" & intConfID(X) & "'><image src='disk://graphics/logos/assn/" & ConferenceList.Item(intConfID(X)).GetLogoPath & "'>" & ConferenceList.Item(intConfID(X)).GetConfName & "</div>")
        Next X

        Return html.ToString
    End Function

    ''' <summary>
    ''' Returns the page's starting state as a dictionary with conf set to 0, so the entire league
    ''' is the initial scope.
    ''' </summary>
    Public Function loadPageItems(webui As ElectricUI.WebUI, jsonObj As Object)
        Dim data As New Dictionary(Of String, Object)

        data.Add("conf", 0)

        Return data
    End Function

    ''' <summary>
    ''' Refreshes the banner for the conference held in conf. The function returns Nothing; its only
    ''' effect is the ShowLeagueBanner call.
    ''' </summary>
    Public Function loadHeader(webui As ElectricUI.WebUI, jsonObj As Object)
        Dim html As New Text.StringBuilder

        Dim intConf As Integer

        intConf = getValueFromJSDataObject(jsonObj, "conf")

        ' 0 (Entire League) is mapped to 1000, the same banner argument OnLoadEnd uses. Any other
        ' value is passed through as a conference ID.
        If intConf = 0 Then
            ShowLeagueBanner(1000, "Almanac")
        Else
            ShowLeagueBanner(intConf, "Almanac")
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Sets up the player records view. It writes a four-column grid with two dropdowns into
    ''' #headingarea and returns an empty six-column table for loadShowPlayerRecord to fill.
    ''' </summary>
    Public Function loadPlayerRec(webui As ElectricUI.WebUI, jsonObj As Object)
        Dim html As New Text.StringBuilder

        Dim strHTML As String

        strHTML = "<div class='ui four column grid'>"

        strHTML = strHTML & "<div class='ui column'>"
        strHTML = strHTML & "<label style='color:white'>Select Record &nbsp;&nbsp;</label>"
        strHTML = strHTML & "<div class='ui selection inverted dropdown' id='preccatselect'>"
        strHTML = strHTML & "<input type='hidden' name='selectedpreccat'>"
        strHTML = strHTML & "<i class='dropdown icon'></i>"
        strHTML = strHTML & "<div class='default text'>Select Record</div>"
        ' This menu starts empty. loadPlayerRecCats writes its items into #ddselectpreccat later,
        ' because the list of categories depends on the chosen period.
        strHTML = strHTML & "<div id='ddselectpreccat' class='menu'>"
        strHTML = strHTML & "</div>"
        strHTML = strHTML & "</div>"
        strHTML = strHTML & "</div>"

        strHTML = strHTML & "<div class='ui column'>"
        strHTML = strHTML & "<label style='color:white'>Select Record Period &nbsp;&nbsp;</label>"
        strHTML = strHTML & "<div class='ui selection inverted dropdown' id='prectimeselect'>"
        strHTML = strHTML & "<input type='hidden' name='selectedprectime'>"
        strHTML = strHTML & "<i class='dropdown icon'></i>"
        strHTML = strHTML & "<div class='default text'>Select Record Period</div>"
        strHTML = strHTML & "<div id='ddselectprectime' class='menu'>"
        ' Period values 1, 2 and 3 are the timeselect values that loadPlayerRecCats and
        ' loadShowPlayerRecord branch on: single game, single season and career.
        strHTML = strHTML & "<div class='item' data-value='1'>Single Game</div>"
        strHTML = strHTML & "<div class='item' data-value='2'>Single Season</div>"
        strHTML = strHTML & "<div class='item' data-value='3'>Career</div>"
        strHTML = strHTML & "</div>"
        strHTML = strHTML & "</div>"
        strHTML = strHTML & "</div>"

        ' The two remaining columns are left empty so the grid still has its four columns.
        strHTML = strHTML & "<div class='ui column'>"
        strHTML = strHTML & "</div>"

        strHTML = strHTML & "<div class='ui column'>"
        strHTML = strHTML & "</div>"

        strHTML = strHTML & "</div>"

        ' Replaces the contents of #headingarea, so the selectors of any previous almanac view are
        ' removed.
        webui.html("#headingarea", "<br />" & strHTML, False)

        ' These header columns match the six cells loadShowPlayerRecord writes per row. The empty
        ' tbody stays until a record is chosen.
        html.Append("<thead><tr><th>RANK</th><th>PLAYER</th><th>TEAM</th><th>STAT</th><th>YEAR</th><th>OPPONENT</th></thead>")

        html.Append("<tbody>")
        html.Append("</tbody>")

        Return html.ToString
    End Function

    ''' <summary>
    ''' Fills the record-category menu for the chosen period. The data-value of each item is the
    ''' record code that ConvertRecord turns into a stat key, so these items and ConvertRecord must
    ''' keep the same numbering.
    ''' </summary>
    Public Function loadPlayerRecCats(webui As ElectricUI.WebUI, jsonObj As Object)
        Dim strHTML As New Text.StringBuilder

        Dim intTimeSelect As Integer

        ' timeselect is expected to be 1, 2 or 3, the period values listed in loadPlayerRec.
        intTimeSelect = getValueFromJSDataObject(jsonObj, "timeselect")

        ' Period 1 (single game) gets codes 1 to 14. Any other period, including 0 when none is
        ' set, gets the same 14 plus codes 15 to 17 (double doubles, triple doubles, games), which
        ' the single-game list does not offer.
        If intTimeSelect = 1 Then
            strHTML.Append("<div class='item' data-value='1'>Field Goals Made</div>")
            strHTML.Append("<div class='item' data-value='2'>Field Goal Attempts</div>")
            strHTML.Append("<div class='item' data-value='3'>Free Throws Made</div>")
            strHTML.Append("<div class='item' data-value='4'>Free Throw Attempts</div>")
            strHTML.Append("<div class='item' data-value='5'>3 Pointers Made</div>")
            strHTML.Append("<div class='item' data-value='6'>3 Point Attempts</div>")
            strHTML.Append("<div class='item' data-value='7'>Field Goal Pct.</div>")
            strHTML.Append("<div class='item' data-value='8'>Free Throw Pct.</div>")
            strHTML.Append("<div class='item' data-value='9'>3 Point Pct.</div>")
            strHTML.Append("<div class='item' data-value='10'>Points</div>")
            strHTML.Append("<div class='item' data-value='11'>Assists</div>")
            strHTML.Append("<div class='item' data-value='12'>Rebounds</div>")
            strHTML.Append("<div class='item' data-value='13'>Steals</div>")
            strHTML.Append("<div class='item' data-value='14'>Blocks</div>")
        Else
            strHTML.Append("<div class='item' data-value='1'>Field Goals Made</div>")
            strHTML.Append("<div class='item' data-value='2'>Field Goal Attempts</div>")
            strHTML.Append("<div class='item' data-value='3'>Free Throws Made</div>")
            strHTML.Append("<div class='item' data-value='4'>Free Throw Attempts</div>")
            strHTML.Append("<div class='item' data-value='5'>3 Pointers Made</div>")
            strHTML.Append("<div class='item' data-value='6'>3 Point Attempts</div>")
            strHTML.Append("<div class='item' data-value='7'>Field Goal Pct.</div>")
            strHTML.Append("<div class='item' data-value='8'>Free Throw Pct.</div>")
            strHTML.Append("<div class='item' data-value='9'>3 Point Pct.</div>")
            strHTML.Append("<div class='item' data-value='10'>Points</div>")
            strHTML.Append("<div class='item' data-value='11'>Assists</div>")
            strHTML.Append("<div class='item' data-value='12'>Rebounds</div>")
            strHTML.Append("<div class='item' data-value='13'>Steals</div>")
            strHTML.Append("<div class='item' data-value='14'>Blocks</div>")
            strHTML.Append("<div class='item' data-value='15'>Double Doubles</div>")
            strHTML.Append("<div class='item' data-value='16'>Triple Doubles</div>")
            strHTML.Append("<div class='item' data-value='17'>Games</div>")
        End If

        ' Writes the items into the menu container created by loadPlayerRec. The function returns
        ' Nothing because the result is delivered through webui.html.
        webui.html("#ddselectpreccat", strHTML.ToString, False)

        Return Nothing
    End Function


    ''' <summary>
    ''' Builds the coach records selector in #headingarea and returns an empty four-column table.
    ''' Item values 1 to 15 are the recordselect codes that loadShowCoachRecord branches on.
    ''' </summary>
    Public Function loadCoachRec(webui As ElectricUI.WebUI, jsonObj As Object)
        Dim html As New Text.StringBuilder
        Dim strHTML As String

        strHTML = "<label style='color:white'>Select Record &nbsp;&nbsp;</label>"
        strHTML = strHTML & "<div class='ui selection inverted dropdown' style='width:250px' id='creccatselect'>"
        strHTML = strHTML & "<input type='hidden' name='selectedcreccat'>"
        strHTML = strHTML & "<i class='dropdown icon'></i>"
        strHTML = strHTML & "<div class='default text'>Select Record</div>"
        strHTML = strHTML & "<div id='ddselectcreccat' class='menu'>"
        strHTML = strHTML & "<div class='item' data-value='1'>Wins</div>"
        strHTML = strHTML & "<div class='item' data-value='2'>Losses</div>"
        strHTML = strHTML & "<div class='item' data-value='3'>Win Percentage</div>"
        strHTML = strHTML & "<div class='item' data-value='4'>Conference Championships</div>"
        ' The tournament labels come from League when the menu is built, so the text follows the
        ' league's own tournament names while the codes stay fixed.
        strHTML = strHTML & "<div class='item' data-value='5'>" & League.GetMainTourn & " Appearances</div>"
        strHTML = strHTML & "<div class='item' data-value='6'>" & League.GetMainTourn & " Championships</div>"
        strHTML = strHTML & "<div class='item' data-value='7'>" & League.GetMainTourn & " " & League.GetMainTourn4 & "</div>"
        strHTML = strHTML & "<div class='item' data-value='8'>" & League.GetMainTourn & " " & League.GetMainTourn16 & "</div>"
        strHTML = strHTML & "<div class='item' data-value='9'>" & League.GetSecondTourn & " Appearances</div>"
        strHTML = strHTML & "<div class='item' data-value='10'>" & League.GetSecondTourn & " Championships</div>"
        strHTML = strHTML & "<div class='item' data-value='11'>" & League.GetThirdTourn & " Appearances</div>"
        strHTML = strHTML & "<div class='item' data-value='12'>" & League.GetThirdTourn & " Championships</div>"
        strHTML = strHTML & "<div class='item' data-value='13'>" & League.GetFourthTourn & " Appearances</div>"
        strHTML = strHTML & "<div class='item' data-value='14'>" & League.GetFourthTourn & " Championships</div>"
        ' Code 15 is offered only for coaches; the team records menu in loadTeamRec stops at 14.
        strHTML = strHTML & "<div class='item' data-value='15'>Twenty Win Seasons</div>"
        strHTML = strHTML & "</div>"
        strHTML = strHTML & "</div>"

        webui.html("#headingarea", "<br />" & strHTML, False)

        html.Append("<thead><tr><th>RANK</th><th>COACH</th><th>TEAM</th><th>STAT</th></thead>")

        html.Append("<tbody>")
        html.Append("</tbody>")

        Return html.ToString
    End Function

    ''' <summary>
    ''' Lists coaches with the chosen statistic. With conf 0 it writes every active coach who has
    ''' coached at least one game, then every retired coach from the database. With a conference ID
    ''' it writes the slot-1 coach of each member team. Rows come out in list order, not sorted by
    ''' the statistic; varData holds the text shown in the stat cell.
    ''' </summary>
    Public Function loadShowCoachRecord(webui As ElectricUI.WebUI, jsonObj As Object)
        Dim html As New Text.StringBuilder

        Dim X As Integer
        Dim intRec As Integer
        Dim strSchool As String
        Dim intValue As Double
        Dim varData As String
        Dim intConf As Integer

        Dim colPastCoach As New List(Of Dictionary(Of String, Object))

        ' recordselect is expected to be 1 to 15. For any other value no branch below assigns
        ' varData, so each row repeats whatever varData last held, which is empty on the first
        ' row.
        intRec = getValueFromJSDataObject(jsonObj, "recordselect")
        intConf = getValueFromJSDataObject(jsonObj, "conf")

        html.Append("<thead><tr><th>RANK</th><th>COACH</th><th>TEAM</th><th>STAT</th></thead>")

        html.Append("<tbody>")

        ' Whole-league branch: CoachList is walked by position 1..Count, and the first cell shows
        ' that position X followed by a dot.
        If intConf = 0 Then
            For X = 1 To CoachList.Count
                With CoachList.Item(X)
                    ' Coaches with no games at all are left out, so the position numbers can skip
                    ' values. For example, if coach 3 is 0-0, the rows read 1., 2., 4.
                    If .CoachWins + .CoachLosses > 0 Then
                        ' A TeamID of 0 is shown as a single space for the school. Otherwise the
                        ' school name comes from TeamList by that ID.
                        If .TeamID > 0 Then
                            strSchool = TeamList.Item(.TeamID).GetSchoolName
                        Else
                            strSchool = " "
                        End If
                        If intRec = 1 Then
                            varData = .CoachWins
                            intValue = .CoachWins
                        ElseIf intRec = 2 Then
                            varData = .CoachLosses
                            intValue = .CoachLosses
                        ElseIf intRec = 3 Then
                            ' In this branch the outer check already guarantees at least one game,
                            ' so the division always runs. For example, 15 wins and 5 losses give
                            ' 15 / 20 = 0.75, formatted as 0.750.
                            If .CoachWins + .CoachLosses > 0 Then
                                varData = Format(.CoachWins / (.CoachWins + .CoachLosses), "0.000")
                                intValue = .CoachWins / (.CoachWins + .CoachLosses)
                            Else
                                varData = ".000"
                            End If
                        ElseIf intRec = 4 Then
                            varData = .ConfChamps
                            intValue = .ConfChamps
                        ElseIf intRec = 5 Then
                            varData = .MainTournAppear
                            intValue = .MainTournAppear
                        ElseIf intRec = 6 Then
                            varData = .Championships
                            intValue = .Championships
                        ElseIf intRec = 7 Then
                            varData = .Final4s
                            intValue = .Final4s
                        ElseIf intRec = 8 Then
                            varData = .Sweet16s
                            intValue = .Sweet16s
                        ElseIf intRec = 9 Then
                            varData = .SecondTournAppear
                            intValue = .SecondTournAppear
                        ElseIf intRec = 10 Then
                            varData = .SecondTournChamps
                            intValue = .SecondTournChamps
                        ElseIf intRec = 11 Then
                            varData = .ThirdTournAppear
                            intValue = .ThirdTournAppear
                        ElseIf intRec = 12 Then
                            varData = .ThirdTournChamps
                            intValue = .ThirdTournChamps
                        ElseIf intRec = 13 Then
                            varData = .FourthTournAppear
                            intValue = .FourthTournAppear
                        ElseIf intRec = 14 Then
                            varData = .FourthTournChamps
                            intValue = .FourthTournChamps
                        ElseIf intRec = 15 Then
                            varData = .TwentyWinSeasons
                            intValue = .TwentyWinSeasons
                        End If
                        html.Append("<tr><td>" & X & ".</td><td>" & .GetFirstName & " " & .GetLastName & "</td><td>" & strSchool & "</td><td>" & varData & "</td></tr>")
                    End If
                End With
            Next X

            ' Retired coaches come from the RetiredCoaches table and appear only in the
            ' whole-league view. A count query runs first, and the full table is read only when
            ' the total is above 0.
            colPastCoach = g_gameDB.loadDataListSQL("SELECT count (*) as total FROM RetiredCoaches")

            ' The count arrives as the total column of the single result row, and CInt converts it
            ' from the database object before the comparison.
            If CInt(colPastCoach.Item(0).Item("total")) > 0 Then
                colPastCoach = g_gameDB.loadDataListSQL("SELECT * FROM RetiredCoaches")

                For Each rec In colPastCoach
                        ' The same 15 codes as above, read from columns of the retired record
                        ' instead of coach properties. Some column names differ from the property
                        ' names: MainAppear for MainTournAppear, MainChamps for Championships and
                        ' TwentyWins for TwentyWinSeasons.
                        If intRec = 1 Then
                            varData = rec.Item("Wins")
                            intValue = rec.Item("Wins")
                        ElseIf intRec = 2 Then
                            varData = rec.Item("Losses")
                            intValue = rec.Item("Losses")
                        ElseIf intRec = 3 Then
                            ' Column values are Objects, so this sum and division are late-bound.
                            ' A retired coach with 300 wins and 100 losses shows 0.750. One with
                            ' no games shows .000, without the leading 0 that the formatted branch
                            ' gives.
                            If rec.Item("Wins") + rec.Item("Losses") > 0 Then
                                varData = Format(rec.Item("Wins") / (rec.Item("Wins") + rec.Item("Losses")), "0.000")
                                intValue = rec.Item("Wins") / (rec.Item("Wins") + rec.Item("Losses"))
                            Else
                                varData = ".000"
                            End If
                        ElseIf intRec = 4 Then
                            varData = rec.Item("ConfChamps")
                            intValue = rec.Item("ConfChamps")
                        ElseIf intRec = 5 Then
                            varData = rec.Item("MainAppear")
                            intValue = rec.Item("MainAppear")
                        ElseIf intRec = 6 Then
                            varData = rec.Item("MainChamps")
                            intValue = rec.Item("MainChamps")
                        ElseIf intRec = 7 Then
                            varData = rec.Item("Final4s")
                            intValue = rec.Item("Final4s")
                        ElseIf intRec = 8 Then
                            varData = rec.Item("Sweet16s")
                            intValue = rec.Item("Sweet16s")
                        ElseIf intRec = 9 Then
                            varData = rec.Item("SecondAppear")
                            intValue = rec.Item("SecondAppear")
                        ElseIf intRec = 10 Then
                            varData = rec.Item("SecondChamps")
                            intValue = rec.Item("SecondChamps")
                        ElseIf intRec = 11 Then
                            varData = rec.Item("ThirdAppear")
                            intValue = rec.Item("ThirdAppear")
                        ElseIf intRec = 12 Then
                            varData = rec.Item("ThirdChamps")
                            intValue = rec.Item("ThirdChamps")
                        ElseIf intRec = 13 Then
                            varData = rec.Item("FourthAppear")
                            intValue = rec.Item("FourthAppear")
                        ElseIf intRec = 14 Then
                            varData = rec.Item("FourthChamps")
                            intValue = rec.Item("FourthChamps")
                        ElseIf intRec = 15 Then
                            varData = rec.Item("TwentyWins")
                            intValue = rec.Item("TwentyWins")
                        End If
                        ' Retired rows have no position: the first cell holds the literal rc. and
                        ' the school cell holds [RET].
                        html.Append("<tr><td>" & "rc." & "</td><td>" & rec.Item("FirstName") & " " & rec.Item("LastName") & "</td><td>" & "[RET]" & "</td><td>" & varData & "</td></tr>")
                Next
            End If
        Else
            ' Conference branch: walks the member team IDs from GetTeams(1..NumTeams), and the
            ' first cell shows the team's position X in that list.
            For X = 1 To ConferenceList.Item(intConf).NumTeams
                ' Only the coach in slot 1 of each team is shown. A team whose slot-1 coach ID is
                ' 0 gets no row, so the positions can skip values here too.
                If TeamList.Item(ConferenceList.Item(intConf).GetTeams(X)).GetCoachID(1) > 0 Then
                    ' Unlike the whole-league branch, there is no games-played filter here. A
                    ' coach with no games appears with zeros and with .000 for win percentage.
                    With CoachList.Item(TeamList.Item(ConferenceList.Item(intConf).GetTeams(X)).GetCoachID(1))
                        ' The school shown comes from the coach's own TeamID, not from the
                        ' conference team being walked.
                        If .TeamID > 0 Then
                            strSchool = TeamList.Item(.TeamID).GetSchoolName
                        Else
                            strSchool = " "
                        End If
                        If intRec = 1 Then
                            varData = .CoachWins
                            intValue = .CoachWins
                        ElseIf intRec = 2 Then
                            varData = .CoachLosses
                            intValue = .CoachLosses
                        ElseIf intRec = 3 Then
                            If .CoachWins + .CoachLosses > 0 Then
                                varData = Format(.CoachWins / (.CoachWins + .CoachLosses), "0.000")
                                intValue = .CoachWins / (.CoachWins + .CoachLosses)
                            Else
                                varData = ".000"
                            End If
                        ElseIf intRec = 4 Then
                            varData = .ConfChamps
                            intValue = .ConfChamps
                        ElseIf intRec = 5 Then
                            varData = .MainTournAppear
                            intValue = .MainTournAppear
                        ElseIf intRec = 6 Then
                            varData = .Championships
                            intValue = .Championships
                        ElseIf intRec = 7 Then
                            varData = .Final4s
                            intValue = .Final4s
                        ElseIf intRec = 8 Then
                            varData = .Sweet16s
                            intValue = .Sweet16s
                        ElseIf intRec = 9 Then
                            varData = .SecondTournAppear
                            intValue = .SecondTournAppear
                        ElseIf intRec = 10 Then
                            varData = .SecondTournChamps
                            intValue = .SecondTournChamps
                        ElseIf intRec = 11 Then
                            varData = .ThirdTournAppear
                            intValue = .ThirdTournAppear
                        ElseIf intRec = 12 Then
                            varData = .ThirdTournChamps
                            intValue = .ThirdTournChamps
                        ElseIf intRec = 13 Then
                            varData = .FourthTournAppear
                            intValue = .FourthTournAppear
                        ElseIf intRec = 14 Then
                            varData = .FourthTournChamps
                            intValue = .FourthTournChamps
                        ElseIf intRec = 15 Then
                            varData = .TwentyWinSeasons
                            intValue = .TwentyWinSeasons
                        End If
                        html.Append("<tr><td>" & X & ".</td><td>" & .GetFirstName & " " & .GetLastName & "</td><td>" & strSchool & "</td><td>" & varData & "</td></tr>")
                    End With
                End If
            Next X
        End If


        html.Append("</tbody>")

        Return html.ToString
    End Function

    ''' <summary>
    ''' Shows a top-30 player record list. The record code (1..17) goes through ConvertRecord to the
    ''' key passed to every GetRecord call. The period (1, 2 or 3) picks the single-game, season or
    ''' career lists. Scope 0 uses the league lists, and any other value uses that conference's
    ''' lists. A period outside 1..3 yields only the header and an empty body.
    ''' </summary>
    Public Function loadShowPlayerRecord(webui As ElectricUI.WebUI, jsonObj As Object)
        Dim html As New Text.StringBuilder

        Dim intRec As Integer
        Dim intTime As Integer
        Dim intConf As Integer
        Dim X As Integer
        Dim strStat As String

        intRec = getValueFromJSDataObject(jsonObj, "recordselect")
        intTime = getValueFromJSDataObject(jsonObj, "timeselect")
        intConf = getValueFromJSDataObject(jsonObj, "conf")


        html.Append("<thead><tr><th>RANK</th><th>PLAYER</th><th>TEAM</th><th>STAT</th><th>YEAR</th><th>OPPONENT</th></thead>")

        html.Append("<tbody>")

        ' League scope: each list has 30 ranked slots. A slot whose value is 0 or less is skipped
        ' entirely, so fewer than 30 rows can appear.
        If intConf = 0 Then
            If intTime = 1 Then
                For X = 1 To 30
                    ' ConvertRecord is called again for each GetRecord call in the row. A code it
                    ' does not know yields an empty string as the key.
                    If LeagueGameRecord(X).GetRecordValue(ConvertRecord(intRec)) > 0 Then
                        ' Codes 7, 8 and 9 are the percentage records (FG%, FT% and 3P%). They are
                        ' formatted with .000, so 0.625 shows as .625; other values are written as
                        ' returned.
                        If intRec > 6 And intRec < 10 Then
                            strStat = Format(LeagueGameRecord(X).GetRecordValue(ConvertRecord(intRec)), ".000")
                        Else
                            strStat = LeagueGameRecord(X).GetRecordValue(ConvertRecord(intRec))
                        End If
                        ' Single-game rows are the only ones with an opponent: GetRecordOpp gives
                        ' a team ID, which is looked up in TeamList for the school name.
                        html.Append("<tr><td>" & X & ".</td><td>" & LeagueGameRecord(X).GetRecordFullName(ConvertRecord(intRec)) & "</td><td>" & TeamList.Item(LeagueGameRecord(X).GetRecordTeam(ConvertRecord(intRec))).GetSchoolName & "</td><td>" & strStat & "</td><td>" & LeagueGameRecord(X).GetRecordYear(ConvertRecord(intRec)) & "</td><td>" & TeamList.Item(LeagueGameRecord(X).GetRecordOpp(ConvertRecord(intRec))).GetSchoolName & "</td></tr>")
                    End If
                Next X
            ElseIf intTime = 2 Then
                For X = 1 To 30
                    If LeagueSeasonRecord(X).GetRecordValue(ConvertRecord(intRec)) > 0 Then
                        If intRec > 6 And intRec < 10 Then
                            strStat = Format(LeagueSeasonRecord(X).GetRecordValue(ConvertRecord(intRec)), ".000")
                        Else
                            strStat = LeagueSeasonRecord(X).GetRecordValue(ConvertRecord(intRec))
                        End If
                        ' Season and career rows have a blank opponent cell.
                        html.Append("<tr><td>" & X & ".</td><td>" & LeagueSeasonRecord(X).GetRecordFullName(ConvertRecord(intRec)) & "</td><td>" & TeamList.Item(LeagueSeasonRecord(X).GetRecordTeam(ConvertRecord(intRec))).GetSchoolName & "</td><td>" & strStat & "</td><td>" & LeagueSeasonRecord(X).GetRecordYear(ConvertRecord(intRec)) & "</td><td> </td></tr>")
                    End If
                Next X
            ElseIf intTime = 3 Then
                For X = 1 To 30
                    If LeagueCareerRecord(X).GetRecordValue(ConvertRecord(intRec)) > 0 Then
                        If intRec > 6 And intRec < 10 Then
                            strStat = Format(LeagueCareerRecord(X).GetRecordValue(ConvertRecord(intRec)), ".000")
                        Else
                            strStat = LeagueCareerRecord(X).GetRecordValue(ConvertRecord(intRec))
                        End If
                        html.Append("<tr><td>" & X & ".</td><td>" & LeagueCareerRecord(X).GetRecordFullName(ConvertRecord(intRec)) & "</td><td>" & TeamList.Item(LeagueCareerRecord(X).GetRecordTeam(ConvertRecord(intRec))).GetSchoolName & "</td><td>" & strStat & "</td><td>" & LeagueCareerRecord(X).GetRecordYear(ConvertRecord(intRec)) & "</td><td> </td></tr>")
                    End If
                Next X
            End If
        Else
            ' Conference scope: Item(intConf) gives that conference's 30-slot list, indexed by X
            ' like the league lists.
            If intTime = 1 Then
                For X = 1 To 30
                    If ConfGameRecordList.Item(intConf)(X).GetRecordValue(ConvertRecord(intRec)) > 0 Then
                        If intRec > 6 And intRec < 10 Then
                            strStat = Format(ConfGameRecordList.Item(intConf)(X).GetRecordValue(ConvertRecord(intRec)), ".000")
                        Else
                            strStat = ConfGameRecordList.Item(intConf)(X).GetRecordValue(ConvertRecord(intRec))
                        End If
                        html.Append("<tr><td>" & X & ".</td><td>" & ConfGameRecordList.Item(intConf)(X).GetRecordFullName(ConvertRecord(intRec)) & "</td><td>" & TeamList.Item(ConfGameRecordList.Item(intConf)(X).GetRecordTeam(ConvertRecord(intRec))).GetSchoolName & "</td><td>" & strStat & "</td><td>" & ConfGameRecordList.Item(intConf)(X).GetRecordYear(ConvertRecord(intRec)) & "</td><td>" & TeamList.Item(ConfGameRecordList.Item(intConf)(X).GetRecordOpp(ConvertRecord(intRec))).GetSchoolName & "</td></tr>")
                    Else
                        ' Unlike the league scope, an empty slot still gets a row with its rank,
                        ' blank cells and a 0 stat, so a conference list always shows 30 rows.
                        html.Append("<tr><td>" & X & ".</td><td>" & " " & "</td><td>" & " " & "</td><td>" & "0" & "</td><td>" & " " & "</td><td>" & " " & "</td></tr>")
                    End If
                Next X
            ElseIf intTime = 2 Then
                For X = 1 To 30
                    If ConfSeasonRecordList.Item(intConf)(X).GetRecordValue(ConvertRecord(intRec)) > 0 Then
                        If intRec > 6 And intRec < 10 Then
                            strStat = Format(ConfSeasonRecordList.Item(intConf)(X).GetRecordValue(ConvertRecord(intRec)), ".000")
                        Else
                            strStat = ConfSeasonRecordList.Item(intConf)(X).GetRecordValue(ConvertRecord(intRec))
                        End If
                        html.Append("<tr><td>" & X & ".</td><td>" & ConfSeasonRecordList.Item(intConf)(X).GetRecordFullName(ConvertRecord(intRec)) & "</td><td>" & TeamList.Item(ConfSeasonRecordList.Item(intConf)(X).GetRecordTeam(ConvertRecord(intRec))).GetSchoolName & "</td><td>" & strStat & "</td><td>" & ConfSeasonRecordList.Item(intConf)(X).GetRecordYear(ConvertRecord(intRec)) & "</td><td> </td></tr>")
                    Else
                        html.Append("<tr><td>" & X & ".</td><td>" & " " & "</td><td>" & " " & "</td><td>" & "0" & "</td><td>" & " " & "</td><td>" & " " & "</td></tr>")
                    End If
                Next X
            ElseIf intTime = 3 Then
                For X = 1 To 30
                    If ConfCareerRecordList.Item(intConf)(X).GetRecordValue(ConvertRecord(intRec)) > 0 Then
                        If intRec > 6 And intRec < 10 Then
                            strStat = Format(ConfCareerRecordList.Item(intConf)(X).GetRecordValue(ConvertRecord(intRec)), ".000")
                        Else
                            strStat = ConfCareerRecordList.Item(intConf)(X).GetRecordValue(ConvertRecord(intRec))
                        End If
                        html.Append("<tr><td>" & X & ".</td><td>" & ConfCareerRecordList.Item(intConf)(X).GetRecordFullName(ConvertRecord(intRec)) & "</td><td>" & TeamList.Item(ConfCareerRecordList.Item(intConf)(X).GetRecordTeam(ConvertRecord(intRec))).GetSchoolName & "</td><td>" & strStat & "</td><td>" & ConfCareerRecordList.Item(intConf)(X).GetRecordYear(ConvertRecord(intRec)) & "</td><td> </td></tr>")
                    Else
                        html.Append("<tr><td>" & X & ".</td><td>" & " " & "</td><td>" & " " & "</td><td>" & "0" & "</td><td>" & " " & "</td><td>" & " " & "</td></tr>")
                    End If
                Next X
            End If
        End If

        html.Append("</tbody>")

        Return html.ToString
    End Function


    ''' <summary>
    ''' Builds the year selector for historical standings in #headingarea and returns an empty
    ''' seven-column table for loadShowHistStandings to fill.
    ''' </summary>
    Public Function loadHistStandings(webui As ElectricUI.WebUI, jsonObj As Object)
        Dim html As New Text.StringBuilder

        Dim strSelect As String
        Dim intYear As Integer
        Dim colStandings As New List(Of Dictionary(Of String, Object))

        intYear = League.SeasonID

        '*** GET FIRST SEASON ID THAT realstandings WAS RECORDED
        colStandings = g_gameDB.loadDataListSQL("SELECT Season FROM PastStandings")
        ' Starts from the current season and lowers intYear to the smallest Season stored in
        ' PastStandings. With no rows, intYear stays at the current season.
        For Each rec In colStandings
            If rec.Item("Season") < intYear Then intYear = rec.Item("Season")
        Next

        strSelect = "<label style='color:white'>Select Year &nbsp;&nbsp;</label>"
        strSelect = strSelect & "<div class='ui selection inverted dropdown' id='standingsyearselect'>"
        strSelect = strSelect & "<input type='hidden' name='selectedstandingsyear'>"
        strSelect = strSelect & "<i class='dropdown icon'></i>"
        strSelect = strSelect & "<div class='default text'>Select Year</div>"
        strSelect = strSelect + "<div id='ddselectstandingsyear' class='menu'>"

        ' Years are listed newest first, from the season before the current one down to the
        ' earliest stored season; the current season is never offered. For example, a current
        ' SeasonID of 5 and an earliest stored season of 2 give intCount 3, 2, 1 and values 4, 3,
        ' 2. With nothing stored, the menu is empty.
        If League.SeasonID > intYear Then
            For intCount = League.SeasonID - intYear To 1 Step -1
                strSelect = strSelect & "<div class='item' data-value='" & intYear + intCount - 1 & "'>" & intYear + intCount - 1 & "</div>"
            Next
        End If
        strSelect = strSelect & "</div>"
        strSelect = strSelect & "</div>"

        ' The season numbers in data-value are the values loadShowHistStandings reads as
        ' yearselect.
        webui.html("#headingarea", "<br />" & strSelect, False)

        html.Append("<thead><tr><th>TEAM</th><th>CONF W</th><th>CONF L</th><th>CONF PCT</th><th>W</th><th>L</th><th>PCT</th></thead>")

        html.Append("<tbody>")
        html.Append("</tbody>")

        Return html.ToString
    End Function

    ''' <summary>
    ''' Renders one conference's standings for a past season. Rows from PastStandings are copied
    ''' into the shared arrays and ordered by OrderTeams, using conference games only. Each team's
    ''' stored row is then fetched again by TeamID to print it. With conf 0 the result is an empty
    ''' string, without even a header.
    ''' </summary>
    Public Function loadShowHistStandings(webui As ElectricUI.WebUI, jsonObj As Object)
        Dim html As New Text.StringBuilder

        Dim intYear As Integer
        Dim strConf() As String
        Dim X As Integer
        Dim intCount As Integer
        Dim intRowCount As Integer
        Dim strSelect As String
        Dim intValue As Integer
        Dim intTemp As Integer
        Dim intConf As Integer
        Dim colStandings As New List(Of Dictionary(Of String, Object))

        intYear = getValueFromJSDataObject(jsonObj, "yearselect")
        intConf = getValueFromJSDataObject(jsonObj, "conf")

        If intConf > 0 Then
            html.Append("<thead><tr><th>TEAM</th><th>CONF W</th><th>CONF L</th><th>CONF PCT</th><th>W</th><th>L</th><th>PCT</th></thead>")

            html.Append("<tbody>")

            ' Clears slots 1 to 17 of all five arrays. These class fields keep their values
            ' between calls, so without this an earlier season's figures would remain in any
            ' unused slots.
            For X = 1 To 17
                intTeamID(X) = 0
                intWins(X) = 0
                intLosses(X) = 0
                intWinPct(X) = 0
                varGB(X) = 0
            Next X

            ' intTemp starts as a layout flag: 1 means no divisions, and it becomes 2 once any row
            ' has a DivisionID above 0. intCount counts every row for this conference and season.
            intTemp = 1
            intCount = 0

            colStandings = g_gameDB.loadDataListSQL("SELECT * FROM PastStandings Where Season = " & intYear & " AND ConferenceID = " & intConf)

            For Each rec In colStandings
                ' A single row with a DivisionID above 0 is enough to switch the whole conference
                ' to the divided layout.
                If rec.Item("DivisionID") > 0 Then intTemp = 2
                intCount += 1
            Next

            ' Layout without divisions: the same query runs again, and its rows go into slots
            ' 1..intCount in the order returned.
            If intTemp = 1 Then
                intRowCount = 0
                colStandings = g_gameDB.loadDataListSQL("SELECT * FROM PastStandings Where Season = " & intYear & " AND ConferenceID = " & intConf)

                For Each rec In colStandings
                    intRowCount += 1
                    ' Slots get conference wins and losses, not overall ones, so the ordering uses
                    ' conference games only.
                    intTeamID(intRowCount) = rec.Item("TeamID")
                    intWins(intRowCount) = rec.Item("ConfWins")
                    intLosses(intRowCount) = rec.Item("ConfLosses")

                    ' A team with no conference games gets 0; otherwise wins over games, so 9-3
                    ' gives 0.75.
                    If intWins(intRowCount) + intLosses(intRowCount) > 0 Then
                        intWinPct(intRowCount) = intWins(intRowCount) / (intWins(intRowCount) + intLosses(intRowCount))
                    Else
                        intWinPct(intRowCount) = 0
                    End If
                Next

                ' Sorts slots 1..intCount in place. After this, slot X holds the team shown in row
                ' X.
                OrderTeams(intCount, 1)

                ' Each team's row is read again by TeamID instead of from the arrays, so the
                ' printed figures are the stored ones and only the order comes from the sort.
                For X = 1 To intCount
                    colStandings = g_gameDB.loadDataListSQL("SELECT * FROM PastStandings WHERE Season = " & intYear & " AND ConferenceID = " & intConf & " AND TeamID = " & intTeamID(X))

                    ' Conference percentage is computed here from ConfWins and ConfLosses. Overall
                    ' percentage is the stored WinPct divided by 1000, so a stored 750 shows as
                    ' 0.750.
                    html.Append("<tr><td><image src='disk://graphics/logos/" & TeamList.Item(colStandings.Item(0).Item("TeamID")).GetLogoPath & "' height='15px' width='15px'>" & TeamList.Item(colStandings.Item(0).Item("TeamID")).GetSchoolName & " " & TeamList.Item(colStandings.Item(0).Item("TeamID")).GetMascotName & "</td><td>" & colStandings.Item(0).Item("ConfWins") & "</td><td>" & colStandings.Item(0).Item("ConfLosses") & "</td><td>" & Format(colStandings.Item(0).Item("ConfWins") / (colStandings.Item(0).Item("ConfWins") + colStandings.Item(0).Item("ConfLosses")), "0.000") & "</td><td>" & colStandings.Item(0).Item("Wins") & "</td><td>" & colStandings.Item(0).Item("Losses") & "</td><td>" & Format(colStandings.Item(0).Item("WinPct") / 1000, "0.000") & "</td></tr>")
                Next X
            Else
                ' Layout with divisions: only DivisionID 1 and then 2 are queried. Division 1
                ' teams take slots 1..k, and division 2 teams follow from slot k+1.
                intRowCount = 0
                intValue = 0
                For X = 1 To 2
                    ' intTemp is set at the start of each pass to the number of rows loaded so
                    ' far. When the loop ends it equals k, the number of division 1 teams; with 6
                    ' teams in each division it ends at 6.
                    intTemp = intValue
                    colStandings = g_gameDB.loadDataListSQL("SELECT * FROM PastStandings Where Season = " & intYear & " AND ConferenceID = " & intConf & " AND DivisionID = " & X)

                    For Each rec In colStandings
                        intRowCount += 1
                        intValue += 1
                        intTeamID(intRowCount) = rec.Item("TeamID")
                        intWins(intRowCount) = rec.Item("ConfWins")
                        intLosses(intRowCount) = rec.Item("ConfLosses")

                        If intWins(intRowCount) + intLosses(intRowCount) > 0 Then
                            intWinPct(intRowCount) = intWins(intRowCount) / (intWins(intRowCount) + intLosses(intRowCount))
                        Else
                            intWinPct(intRowCount) = 0
                        End If
                    Next
                Next X

                ' Each division is sorted on its own: division 1 in slots 1..intTemp, and division
                ' 2 as intCount - intTemp teams starting at slot intTemp + 1. With 6 and 6 teams
                ' that is OrderTeams(6, 1) followed by OrderTeams(6, 7). intCount counts every row
                ' of the conference and season, so this assumes all of them are in division 1 or
                ' 2.
                OrderTeams(intTemp, 1)
                OrderTeams(intCount - intTemp, intTemp + 1)

                ' A heading row with the division name in upper case, padded with six empty cells
                ' to keep the seven columns.
                html.Append("<tr><td>" & UCase(ConferenceList.Item(intConf).GetDivName(1)) & " DIVISION</td><td></td><td></td><td></td><td></td><td></td><td></td></tr>")
                ' Division 1 rows are slots 1..intTemp, already in order from the first OrderTeams
                ' call.
                For X = 1 To intTemp
                    colStandings = g_gameDB.loadDataListSQL("SELECT * FROM PastStandings WHERE Season = " & intYear & " AND ConferenceID = " & intConf & " AND TeamID = " & intTeamID(X))

                    html.Append("<tr><td><image src='disk://graphics/logos/" & TeamList.Item(colStandings.Item(0).Item("TeamID")).GetLogoPath & "' height='15px' width='15px'>" & TeamList.Item(colStandings.Item(0).Item("TeamID")).GetSchoolName & " " & TeamList.Item(colStandings.Item(0).Item("TeamID")).GetMascotName & "</td><td>" & colStandings.Item(0).Item("ConfWins") & "</td><td>" & colStandings.Item(0).Item("ConfLosses") & "</td><td>" & Format(colStandings.Item(0).Item("ConfWins") / (colStandings.Item(0).Item("ConfWins") + colStandings.Item(0).Item("ConfLosses")), "0.000") & "</td><td>" & colStandings.Item(0).Item("Wins") & "</td><td>" & colStandings.Item(0).Item("Losses") & "</td><td>" & Format(colStandings.Item(0).Item("WinPct") / 1000, "0.000") & "</td></tr>")
                Next X

                ' An empty seven-cell row separates the two divisions.
                html.Append("<tr><td></td><td></td><td></td><td></td><td></td><td></td><td></td></tr>")
                html.Append("<tr><td>" & UCase(ConferenceList.Item(intConf).GetDivName(2)) & " DIVISION</td><td></td><td></td><td></td><td></td><td></td><td></td></tr>")
                ' Division 2 continues from slot intTemp + 1 up to intCount, in the order from the
                ' second OrderTeams call.
                For X = intTemp + 1 To intCount
                    colStandings = g_gameDB.loadDataListSQL("SELECT * FROM PastStandings WHERE Season = " & intYear & " AND ConferenceID = " & intConf & " AND TeamID = " & intTeamID(X))

                    html.Append("<tr><td><image src='disk://graphics/logos/" & TeamList.Item(colStandings.Item(0).Item("TeamID")).GetLogoPath & "' height='15px' width='15px'>" & TeamList.Item(colStandings.Item(0).Item("TeamID")).GetSchoolName & " " & TeamList.Item(colStandings.Item(0).Item("TeamID")).GetMascotName & "</td><td>" & colStandings.Item(0).Item("ConfWins") & "</td><td>" & colStandings.Item(0).Item("ConfLosses") & "</td><td>" & Format(colStandings.Item(0).Item("ConfWins") / (colStandings.Item(0).Item("ConfWins") + colStandings.Item(0).Item("ConfLosses")), "0.000") & "</td><td>" & colStandings.Item(0).Item("Wins") & "</td><td>" & colStandings.Item(0).Item("Losses") & "</td><td>" & Format(colStandings.Item(0).Item("WinPct") / 1000, "0.000") & "</td></tr>")
                Next X
            End If
            html.Append("</tbody>")
        End If

        ' With conf 0 no markup was appended, so this returns an empty string.
        Return html.ToString
    End Function

    ''' <summary>
    ''' Builds the year selector for the awards view. The years come from PastStandings rather than
    ''' from Awards, over the same newest-first range as loadHistStandings. The returned table has
    ''' an award column, a winner column and four unlabelled columns for team selections.
    ''' </summary>
    Public Function loadAwardWinners(webui As ElectricUI.WebUI, jsonObj As Object)
        Dim html As New Text.StringBuilder

        Dim strHTML As String
        Dim strSelect As String
        Dim intYear As Integer
        Dim colStandings As New List(Of Dictionary(Of String, Object))

        intYear = League.SeasonID

        '*** GET FIRST SEASON ID THAT realstandings WAS RECORDED
        colStandings = g_gameDB.loadDataListSQL("SELECT Season FROM PastStandings")
        For Each rec In colStandings
            If rec.Item("Season") < intYear Then intYear = rec.Item("Season")
        Next

        strHTML = "<label style='color:white'>Select Year &nbsp;&nbsp;</label>"
        strHTML = strHTML & "<div class='ui selection inverted dropdown' id='awardsyearselect'>"
        strHTML = strHTML & "<input type='hidden' name='selectedawardsyear'>"
        strHTML = strHTML & "<i class='dropdown icon'></i>"
        strHTML = strHTML & "<div class='default text'>Select Year</div>"
        strHTML = strHTML + "<div id='ddselectawardsyear' class='menu'>"
        If League.SeasonID > intYear Then
            For intCount = League.SeasonID - intYear To 1 Step -1
                strHTML = strHTML & "<div class='item' data-value='" & intYear + intCount - 1 & "'>" & intYear + intCount - 1 & "</div>"
            Next
        End If
        strHTML = strHTML & "</div>"
        strHTML = strHTML & "</div>"

        webui.html("#headingarea", "<br />" & strHTML, False)

        html.Append("<thead><tr><th>AWARD</th><th>WINNER</th><th></th><th></th><th></th><th></th></thead>")

        html.Append("<tbody>")
        html.Append("</tbody>")

        Return html.ToString
    End Function

    ''' <summary>
    ''' Lists the award winners of one season. Each award is read by exact AwardName and Season.
    ''' Single awards print only the first matching row and are skipped when nothing matches. Team
    ''' awards always print a row, with one cell per member found, possibly none. With conf 0 it
    ''' shows national awards, and with any other value that conference's awards.
    ''' </summary>
    Public Function loadShowAwardWinners(webui As ElectricUI.WebUI, jsonObj As Object)
        Dim html As New Text.StringBuilder

        Dim strTitle As String
        Dim intSeason As Integer
        Dim intConf As Integer
        Dim colAwards As New List(Of Dictionary(Of String, Object))
        Dim rec As Dictionary(Of String, Object)
        Dim strHTML As String

        intSeason = getValueFromJSDataObject(jsonObj, "yearselect")
        intConf = getValueFromJSDataObject(jsonObj, "conf")

        ' The header is written for either scope, so a season with no awards still shows the
        ' column titles.
        html.Append("<thead><tr><th>AWARD</th><th>WINNER</th><th></th><th></th><th></th><th></th></thead>")

        html.Append("<tbody>")

        If intConf = 0 Then
            strTitle = "Norton Award"
            ' Apostrophes in the award name are doubled by Replace so the name stays a well-formed
            ' SQL string literal. Every award below uses the same query shape.
            colAwards = g_gameDB.loadDataListSQL("SELECT * FROM Awards Where Season = " & intSeason & " AND AwardName = '" & Replace(strTitle, "'", "''") & "'")
            ' Only Item(0) is shown, even when several rows share this award and season.
            If colAwards.Count > 0 Then
                html.Append("<tr><td><img src='disk://graphics/trophies/award_norton.png' style='width:23px; height:29px'> <b>Norton Award</b></td><td><img src='disk://graphics/logos/" & TeamList.Item(colAwards.Item(0).Item("TeamID")).GetLogoPath & "' style='width:29px; height:29px'>" & colAwards.Item(0).Item("PlayerName") & " (" & TeamList.Item(colAwards.Item(0).Item("TeamID")).GetSchoolName & ")</td><td></td><td></td><td></td><td></td></tr>")
            End If

            strTitle = "WS Player of the Year"
            colAwards = g_gameDB.loadDataListSQL("SELECT * FROM Awards Where Season = " & intSeason & " AND AwardName = '" & Replace(strTitle, "'", "''") & "'")
            If colAwards.Count > 0 Then
                html.Append("<tr><td><img src='disk://graphics/trophies/award_poy.png' style='width:23px; height:29px'> <b>WS Player of the Year</b></td><td><img src='disk://graphics/logos/" & TeamList.Item(colAwards.Item(0).Item("TeamID")).GetLogoPath & "' style='width:29px; height:29px'>" & colAwards.Item(0).Item("PlayerName") & " (" & TeamList.Item(colAwards.Item(0).Item("TeamID")).GetSchoolName & ")</td><td></td><td></td><td></td><td></td></tr>")
            End If

            ' This award name is built from League.GetMainTourn, so it matches only when stored
            ' with the same tournament name followed by this exact text.
            strTitle = League.GetMainTourn & " Tournament Most Outstanding Player"
            colAwards = g_gameDB.loadDataListSQL("SELECT * FROM Awards Where Season = " & intSeason & " AND AwardName = '" & Replace(strTitle, "'", "''") & "'")
            If colAwards.Count > 0 Then
                html.Append("<tr><td><img src='disk://graphics/trophies/award_mop.png' style='width:23px; height:29px'> <b>" & League.GetMainTourn & " Tournament Most Outstanding Player</b></td><td><img src='disk://graphics/logos/" & TeamList.Item(colAwards.Item(0).Item("TeamID")).GetLogoPath & "' style='width:29px; height:29px'>" & colAwards.Item(0).Item("PlayerName") & " (" & TeamList.Item(colAwards.Item(0).Item("TeamID")).GetSchoolName & ")</td><td></td><td></td><td></td><td></td></tr>")
            End If

            strTitle = "WS Defensive Player of the Year"
            colAwards = g_gameDB.loadDataListSQL("SELECT * FROM Awards Where Season = " & intSeason & " AND AwardName = '" & Replace(strTitle, "'", "''") & "'")
            If colAwards.Count > 0 Then
                html.Append("<tr><td><img src='disk://graphics/trophies/award_dpoy.png' style='width:23px; height:29px'> <b>WS Defensive Player of the Year</b></td><td><img src='disk://graphics/logos/" & TeamList.Item(colAwards.Item(0).Item("TeamID")).GetLogoPath & "' style='width:29px; height:29px'>" & colAwards.Item(0).Item("PlayerName") & " (" & TeamList.Item(colAwards.Item(0).Item("TeamID")).GetSchoolName & ")</td><td></td><td></td><td></td><td></td></tr>")
            End If

            strTitle = "WS Freshman of the Year"
            colAwards = g_gameDB.loadDataListSQL("SELECT * FROM Awards Where Season = " & intSeason & " AND AwardName = '" & Replace(strTitle, "'", "''") & "'")
            If colAwards.Count > 0 Then
                html.Append("<tr><td><img src='disk://graphics/trophies/award_foy.png' style='width:23px; height:29px'> <b>WS Freshman of the Year</b></td><td><img src='disk://graphics/logos/" & TeamList.Item(colAwards.Item(0).Item("TeamID")).GetLogoPath & "' style='width:29px; height:29px'>" & colAwards.Item(0).Item("PlayerName") & " (" & TeamList.Item(colAwards.Item(0).Item("TeamID")).GetSchoolName & ")</td><td></td><td></td><td></td><td></td></tr>")
            End If

            ' The stored AwardName ends in Award, while the label written below does not; the
            ' query has to use the full stored name. The winner shown comes from the PlayerName
            ' column, as for the player awards.
            strTitle = "WS Coach of the Year Award"
            colAwards = g_gameDB.loadDataListSQL("SELECT * FROM Awards Where Season = " & intSeason & " AND AwardName = '" & Replace(strTitle, "'", "''") & "'")
            If colAwards.Count > 0 Then
                html.Append("<tr><td><img src='disk://graphics/trophies/award_coy.png' style='width:23px; height:29px'> <b>WS Coach of the Year</b></td><td><img src='disk://graphics/logos/" & TeamList.Item(colAwards.Item(0).Item("TeamID")).GetLogoPath & "' style='width:29px; height:29px'>" & colAwards.Item(0).Item("PlayerName") & " (" & TeamList.Item(colAwards.Item(0).Item("TeamID")).GetSchoolName & ")</td><td></td><td></td><td></td><td></td></tr>")
            End If

            ' Team awards: each matching row adds one cell, so five selections fill the winner
            ' column and the four unlabelled columns. With no match, the row still appears,
            ' showing only the award name.
            strTitle = "All-American 1st Team"
            colAwards = g_gameDB.loadDataListSQL("SELECT * FROM Awards Where Season = " & intSeason & " AND AwardName = '" & Replace(strTitle, "'", "''") & "'")
            strHTML = ""
            For Each rec In colAwards
                strHTML = strHTML & "<td><img src='disk://graphics/logos/" & TeamList.Item(rec.Item("TeamID")).GetLogoPath & "' style='width:29px; height:29px'>" & rec.Item("PlayerName") & " (" & TeamList.Item(rec.Item("TeamID")).GetSchoolName & ")</td>"
            Next
            html.Append("<tr><td><img src='disk://graphics/trophies/award_allamer1.png' style='width:23px; height:29px'> <b>1st Team All-American</b></td>" & strHTML & "</tr>")

            strTitle = "All-American 2nd Team"
            colAwards = g_gameDB.loadDataListSQL("SELECT * FROM Awards Where Season = " & intSeason & " AND AwardName = '" & Replace(strTitle, "'", "''") & "'")
            strHTML = ""
            For Each rec In colAwards
                strHTML = strHTML & "<td><img src='disk://graphics/logos/" & TeamList.Item(rec.Item("TeamID")).GetLogoPath & "' style='width:29px; height:29px'>" & rec.Item("PlayerName") & " (" & TeamList.Item(rec.Item("TeamID")).GetSchoolName & ")</td>"
            Next
            html.Append("<tr><td><img src='disk://graphics/trophies/award_allamer2.png' style='width:23px; height:29px'> <b>2nd Team All-American</b></td>" & strHTML & "</tr>")
        Else
            ' Conference awards are looked up by the conference abbreviation plus the title but
            ' labelled with the full conference name.
            strTitle = ConferenceList.Item(intConf).GetConfAbbrev & " Player of the Year"
            colAwards = g_gameDB.loadDataListSQL("SELECT * FROM Awards Where Season = " & intSeason & " AND AwardName = '" & Replace(strTitle, "'", "''") & "'")
            If colAwards.Count > 0 Then
                html.Append("<tr><td><img src='disk://graphics/trophies/award_cpoy.png' style='width:23px; height:29px'> <b>" & ConferenceList.Item(intConf).GetConfName & " Player of the Year</b></td><td><img src='disk://graphics/logos/" & TeamList.Item(colAwards.Item(0).Item("TeamID")).GetLogoPath & "' style='width:29px; height:29px'>" & colAwards.Item(0).Item("PlayerName") & " (" & TeamList.Item(colAwards.Item(0).Item("TeamID")).GetSchoolName & ")</td><td></td><td></td><td></td><td></td></tr>")
            End If

            strTitle = ConferenceList.Item(intConf).GetConfAbbrev & " Defensive Player of the Year"
            colAwards = g_gameDB.loadDataListSQL("SELECT * FROM Awards Where Season = " & intSeason & " AND AwardName = '" & Replace(strTitle, "'", "''") & "'")
            If colAwards.Count > 0 Then
                html.Append("<tr><td><img src='disk://graphics/trophies/award_cdpoy.png' style='width:23px; height:29px'> <b>" & ConferenceList.Item(intConf).GetConfName & " Defensive Player of the Year</b></td><td><img src='disk://graphics/logos/" & TeamList.Item(colAwards.Item(0).Item("TeamID")).GetLogoPath & "' style='width:29px; height:29px'>" & colAwards.Item(0).Item("PlayerName") & " (" & TeamList.Item(colAwards.Item(0).Item("TeamID")).GetSchoolName & ")</td><td></td><td></td><td></td><td></td></tr>")
            End If

            strTitle = ConferenceList.Item(intConf).GetConfAbbrev & " Freshman of the Year"
            colAwards = g_gameDB.loadDataListSQL("SELECT * FROM Awards Where Season = " & intSeason & " AND AwardName = '" & Replace(strTitle, "'", "''") & "'")
            If colAwards.Count > 0 Then
                html.Append("<tr><td><img src='disk://graphics/trophies/award_cfoy.png' style='width:23px; height:29px'> <b>" & ConferenceList.Item(intConf).GetConfName & " Freshman of the Year</b></td><td><img src='disk://graphics/logos/" & TeamList.Item(colAwards.Item(0).Item("TeamID")).GetLogoPath & "' style='width:29px; height:29px'>" & colAwards.Item(0).Item("PlayerName") & " (" & TeamList.Item(colAwards.Item(0).Item("TeamID")).GetSchoolName & ")</td><td></td><td></td><td></td><td></td></tr>")
            End If

            strTitle = ConferenceList.Item(intConf).GetConfAbbrev & " Coach of the Year"
            colAwards = g_gameDB.loadDataListSQL("SELECT * FROM Awards Where Season = " & intSeason & " AND AwardName = '" & Replace(strTitle, "'", "''") & "'")
            If colAwards.Count > 0 Then
                html.Append("<tr><td><img src='disk://graphics/trophies/award_ccoy.png' style='width:23px; height:29px'> <b>" & ConferenceList.Item(intConf).GetConfName & " Coach of the Year</b></td><td><img src='disk://graphics/logos/" & TeamList.Item(colAwards.Item(0).Item("TeamID")).GetLogoPath & "' style='width:29px; height:29px'>" & colAwards.Item(0).Item("PlayerName") & " (" & TeamList.Item(colAwards.Item(0).Item("TeamID")).GetSchoolName & ")</td><td></td><td></td><td></td><td></td></tr>")
            End If

            strTitle = ConferenceList.Item(intConf).GetConfAbbrev & " All-Conference 1st Team"
            colAwards = g_gameDB.loadDataListSQL("SELECT * FROM Awards Where Season = " & intSeason & " AND AwardName = '" & Replace(strTitle, "'", "''") & "'")
            strHTML = ""
            For Each rec In colAwards
                strHTML = strHTML & "<td><img src='disk://graphics/logos/" & TeamList.Item(rec.Item("TeamID")).GetLogoPath & "' style='width:29px; height:29px'>" & rec.Item("PlayerName") & " (" & TeamList.Item(rec.Item("TeamID")).GetSchoolName & ")</td>"
            Next
            ' Same pattern as the All-American rows: one cell per selection, and the row is
            ' written even when there are none.
            html.Append("<tr><td><img src='disk://graphics/trophies/award_allconf1.png' style='width:23px; height:29px'> <b>" & ConferenceList.Item(intConf).GetConfName & " 1st Team All-Conference</b></td>" & strHTML & "</tr>")

            strTitle = ConferenceList.Item(intConf).GetConfAbbrev & " All-Conference 2nd Team"
            colAwards = g_gameDB.loadDataListSQL("SELECT * FROM Awards Where Season = " & intSeason & " AND AwardName = '" & Replace(strTitle, "'", "''") & "'")
            strHTML = ""
            For Each rec In colAwards
                strHTML = strHTML & "<td><img src='disk://graphics/logos/" & TeamList.Item(rec.Item("TeamID")).GetLogoPath & "' style='width:29px; height:29px'>" & rec.Item("PlayerName") & " (" & TeamList.Item(rec.Item("TeamID")).GetSchoolName & ")</td>"
            Next
            html.Append("<tr><td><img src='disk://graphics/trophies/award_allconf2.png' style='width:23px; height:29px'> <b>" & ConferenceList.Item(intConf).GetConfName & " 2nd Team All-Conference</b></td>" & strHTML & "</tr>")
        End If

        html.Append("</tbody>")

        Return html.ToString
    End Function

    ''' <summary>
    ''' Builds the tournament selector and an empty four-column table for loadShowChamps. The
    ''' data-value of each item is the TournID that loadShowChamps matches in the Champions table.
    ''' </summary>
    Public Function loadChamps(webui As ElectricUI.WebUI, jsonObj As Object)
        Dim html As New Text.StringBuilder

        Dim strSelect As String

        strSelect = ""
        strSelect = "<label style='color:white'>Select Tournament &nbsp;&nbsp;</label>"
        strSelect = strSelect & "<div class='ui selection inverted dropdown' style='width:300px' id='tournamentselect'>"
        strSelect = strSelect & "<input type='hidden' name='selectedtournament'>"
        strSelect = strSelect & "<i class='dropdown icon'></i>"
        strSelect = strSelect & "<div class='default text'>Select Tournament</div>"
        strSelect = strSelect & "<div id='ddselecttournament' class='menu'>"
        ' Values 1 to 19 are the league's numbered tournaments, each with its logo and name from
        ' League.
        For X = 1 To 19
            strSelect = strSelect & "<div class='item' data-value='" & X & "'><image src='disk://graphics/logos/assn/" & League.GetTournLogo(X) & "'>" & League.GetTournName(X) & "</div>"
        Next X
        Dim intCount As Integer = 19
        For X = 1 To ConferenceList.Count
            ' Only conferences with ConfTourn set get an entry, in ConferenceList order rather
            ' than by name.
            If ConferenceList.Item(X).ConfTourn Then
                intCount = intCount + 1
                ' Conference tournaments are numbered ConferenceID + 19, so conference 1 becomes
                ' 20. These values stay clear of 90 to 93 only while ConferenceIDs are below 71.
                strSelect = strSelect & "<div class='item' data-value='" & ConferenceList.Item(X).ConferenceID + 19 & "'><image src='disk://graphics/logos/assn/" & ConferenceList.Item(X).GetLogoPath & "'>" & ConferenceList.Item(X).GetConfAbbrev & " Tournament</div>"
            End If
        Next X
        ' Fixed codes for the four postseason tournaments, listed fourth (93), third (92), second
        ' (91), then main (90), so the main tournament ends up last. Their logos are fixed file
        ' names, unlike the entries above.
        strSelect = strSelect & "<div class='item' data-value='" & 93 & "'><image src='disk://graphics/logos/assn/fourth.png'>" & League.GetFourthTourn & " Tournament</div>"
        strSelect = strSelect & "<div class='item' data-value='" & 92 & "'><image src='disk://graphics/logos/assn/third.png'>" & League.GetThirdTourn & " Tournament</div>"
        strSelect = strSelect & "<div class='item' data-value='" & 91 & "'><image src='disk://graphics/logos/assn/second.png'>" & League.GetSecondTourn & " Tournament</div>"
        strSelect = strSelect & "<div class='item' data-value='" & 90 & "'><image src='disk://graphics/logos/assn/main.png'>" & League.GetMainTourn & " Tournament</div>"
        strSelect = strSelect & "</div>"
        strSelect = strSelect & "</div>"

        ' Replaces #headingarea with this menu, removing the selector of the previous view.
        webui.html("#headingarea", "<br />" & strSelect, False)

        html.Append("<thead><tr><th>SEASON</th><th>CHAMPION</th><th>RUNNER-UP</th><th>RESULT</th></thead>")

        html.Append("<tbody>")
        html.Append("</tbody>")

        Return html.ToString
    End Function


    ''' <summary>
    ''' Lists every champion of the chosen tournament, newest season first. Only tournselect filters
    ''' the rows.
    ''' </summary>
    Public Function loadShowChamps(webui As ElectricUI.WebUI, jsonObj As Object)
        Dim html As New Text.StringBuilder

        Dim intTourn As Integer
        Dim intConf As Integer
        Dim rec As Dictionary(Of String, Object)
        Dim colChamps As New List(Of Dictionary(Of String, Object))

        ' tournselect is expected to be one of the values built in loadChamps: 1..19, ConferenceID
        ' + 19, or 90..93.
        intTourn = getValueFromJSDataObject(jsonObj, "tournselect")
        intConf = getValueFromJSDataObject(jsonObj, "conf")

        html.Append("<thead><tr><th>SEASON</th><th>CHAMPION</th><th>RUNNER-UP</th><th>RESULT</th></thead>")

        html.Append("<tbody>")

        ' The query itself orders rows by SeasonID descending, so no sorting is done here.
        colChamps = g_gameDB.loadDataListSQL("SELECT * FROM Champions Where TournID = " & intTourn & " ORDER BY SeasonID Desc")

        For Each rec In colChamps
                ' The result cell names the champion again; for ChampScore 70 and LoserScore 65 it
                ' reads the school followed by won 70 - 65. With no rows, the body stays empty.
                html.Append("<tr><td>" & rec.Item("SeasonID") & "</td><td>" & rec.Item("ChampSchool") & "</td><td>" & rec.Item("Loser") & "</td><td>" & rec.Item("ChampSchool") & " won " & rec.Item("ChampScore") & " - " & rec.Item("LoserScore") & "</td></tr>")
        Next

        html.Append("</tbody>")

        Return html.ToString
    End Function

    ''' <summary>
    ''' Builds the team records selector (codes 1 to 14) and an empty three-column table for
    ''' loadShowTeamRecord.
    ''' </summary>
    Public Function loadTeamRec(webui As ElectricUI.WebUI, jsonObj As Object)
        Dim html As New Text.StringBuilder

        Dim strHTML As String

        strHTML = "<label style='color:white'>Select Record &nbsp;&nbsp;</label>"
        strHTML = strHTML & "<div class='ui selection inverted dropdown' style='width:250px' id='treccatselect'>"
        strHTML = strHTML & "<input type='hidden' name='selectedtreccat'>"
        strHTML = strHTML & "<i class='dropdown icon'></i>"
        strHTML = strHTML & "<div class='default text'>Select Record</div>"
        strHTML = strHTML & "<div id='ddselecttreccat' class='menu'>"
        strHTML = strHTML & "<div class='item' data-value='1'>Wins</div>"
        strHTML = strHTML & "<div class='item' data-value='2'>Losses</div>"
        strHTML = strHTML & "<div class='item' data-value='3'>Win Percentage</div>"
        strHTML = strHTML & "<div class='item' data-value='4'>Conference Championships</div>"
        strHTML = strHTML & "<div class='item' data-value='5'>" & League.GetMainTourn & " Appearances</div>"
        strHTML = strHTML & "<div class='item' data-value='6'>" & League.GetMainTourn & " Championships</div>"
        strHTML = strHTML & "<div class='item' data-value='7'>" & League.GetMainTourn & " " & League.GetMainTourn4 & "</div>"
        strHTML = strHTML & "<div class='item' data-value='8'>" & League.GetMainTourn & " " & League.GetMainTourn16 & "</div>"
        strHTML = strHTML & "<div class='item' data-value='9'>" & League.GetSecondTourn & " Appearances</div>"
        strHTML = strHTML & "<div class='item' data-value='10'>" & League.GetSecondTourn & " Championships</div>"
        strHTML = strHTML & "<div class='item' data-value='11'>" & League.GetThirdTourn & " Appearances</div>"
        strHTML = strHTML & "<div class='item' data-value='12'>" & League.GetThirdTourn & " Championships</div>"
        strHTML = strHTML & "<div class='item' data-value='13'>" & League.GetFourthTourn & " Appearances</div>"
        strHTML = strHTML & "<div class='item' data-value='14'>" & League.GetFourthTourn & " Championships</div>"
        strHTML = strHTML & "</div>"
        strHTML = strHTML & "</div>"

        webui.html("#headingarea", "<br />" & strHTML, False)

        html.Append("<thead><tr><th>RANK</th><th>TEAM</th><th>STAT</th></thead>")

        html.Append("<tbody>")
        html.Append("</tbody>")

        Return html.ToString
    End Function

    ''' <summary>
    ''' Lists teams with the chosen statistic, in list order rather than sorted by it. With conf 0
    ''' it covers every team in TeamList, and with any other value that conference's members. Codes
    ''' 1 to 14 match the loadTeamRec menu; a code outside that range leaves varData as it was on
    ''' the previous row.
    ''' </summary>
    Public Function loadShowTeamRecord(webui As ElectricUI.WebUI, jsonObj As Object)
        Dim html As New Text.StringBuilder

        Dim intRec As Integer
        Dim strSchool As String
        Dim intValue As Double
        Dim varData As String
        Dim X As Integer
        Dim intConf As Integer
        Dim colPastCoach As New List(Of Dictionary(Of String, Object))

        intRec = getValueFromJSDataObject(jsonObj, "recordselect")
        intConf = getValueFromJSDataObject(jsonObj, "conf")

        html.Append("<thead><tr><th>RANK</th><th>TEAM</th><th>STAT</th></thead>")

        html.Append("<tbody>")

        ' The first cell is the team's position X in TeamList. Unlike the coach list, no team is
        ' left out.
        If intConf = 0 Then
            For X = 1 To TeamList.Count
                With TeamList.Item(X)
                    ' The name is fetched through TeamList.Item(.TeamID), that is by the team's
                    ' own ID rather than by position X.
                    strSchool = TeamList.Item(.TeamID).GetSchoolName
                    If intRec = 1 Then
                        varData = .TeamWins
                        intValue = .TeamWins
                    ElseIf intRec = 2 Then
                        varData = .TeamLosses
                        intValue = .TeamLosses
                    ElseIf intRec = 3 Then
                        ' A team with no games shows .000; otherwise 20 wins and 10 losses give 20
                        ' / 30 = 0.667.
                        If .TeamWins + .TeamLosses > 0 Then
                            varData = Format(.TeamWins / (.TeamWins + .TeamLosses), "0.000")
                            intValue = .TeamWins / (.TeamWins + .TeamLosses)
                        Else
                            varData = ".000"
                        End If
                    ElseIf intRec = 4 Then
                        varData = .TeamConfChamp
                        intValue = .TeamConfChamp
                    ElseIf intRec = 5 Then
                        varData = .TeamMainTournAppear
                        intValue = .TeamMainTournAppear
                    ElseIf intRec = 6 Then
                        varData = .TeamChampionships
                        intValue = .TeamChampionships
                    ElseIf intRec = 7 Then
                        varData = .TeamFinal4s
                        intValue = .TeamFinal4s
                    ElseIf intRec = 8 Then
                        varData = .TeamSweet16s
                        intValue = .TeamSweet16s
                    ElseIf intRec = 9 Then
                        varData = .TeamSecondTournAppear
                        intValue = .TeamSecondTournAppear
                    ElseIf intRec = 10 Then
                        varData = .TeamSecondTournChamps
                        intValue = .TeamSecondTournChamps
                    ElseIf intRec = 11 Then
                        varData = .TeamThirdTournAppear
                        intValue = .TeamThirdTournAppear
                    ElseIf intRec = 12 Then
                        varData = .TeamThirdTournChamps
                        intValue = .TeamThirdTournChamps
                    ElseIf intRec = 13 Then
                        varData = .TeamFourthTournAppear
                        intValue = .TeamFourthTournAppear
                    ElseIf intRec = 14 Then
                        varData = .TeamFourthTournChamps
                        intValue = .TeamFourthTournChamps
                    End If
                    html.Append("<tr><td>" & X & ".</td><td>" & strSchool & "</td><td>" & varData & "</td></tr>")
                End With
            Next X
        Else
            ' Conference scope: members come from GetTeams(1..NumTeams), and X is the position in
            ' that member list.
            For X = 1 To ConferenceList.Item(intConf).NumTeams
                With TeamList.Item(ConferenceList.Item(intConf).GetTeams(X))
                    strSchool = .GetSchoolName
                    If intRec = 1 Then
                        varData = .TeamWins
                        intValue = .TeamWins
                    ElseIf intRec = 2 Then
                        varData = .TeamLosses
                        intValue = .TeamLosses
                    ElseIf intRec = 3 Then
                        If .TeamWins + .TeamLosses > 0 Then
                            varData = Format(.TeamWins / (.TeamWins + .TeamLosses), "0.000")
                            intValue = .TeamWins / (.TeamWins + .TeamLosses)
                        Else
                            varData = ".000"
                        End If
                    ElseIf intRec = 4 Then
                        varData = .TeamConfChamp
                        intValue = .TeamConfChamp
                    ElseIf intRec = 5 Then
                        varData = .TeamMainTournAppear
                        intValue = .TeamMainTournAppear
                    ElseIf intRec = 6 Then
                        varData = .TeamChampionships
                        intValue = .TeamChampionships
                    ElseIf intRec = 7 Then
                        varData = .TeamFinal4s
                        intValue = .TeamFinal4s
                    ElseIf intRec = 8 Then
                        varData = .TeamSweet16s
                        intValue = .TeamSweet16s
                    ElseIf intRec = 9 Then
                        varData = .TeamSecondTournAppear
                        intValue = .TeamSecondTournAppear
                    ElseIf intRec = 10 Then
                        varData = .TeamSecondTournChamps
                        intValue = .TeamSecondTournChamps
                    ElseIf intRec = 11 Then
                        varData = .TeamThirdTournAppear
                        intValue = .TeamThirdTournAppear
                    ElseIf intRec = 12 Then
                        varData = .TeamThirdTournChamps
                        intValue = .TeamThirdTournChamps
                    ElseIf intRec = 13 Then
                        varData = .TeamFourthTournAppear
                        intValue = .TeamFourthTournAppear
                    ElseIf intRec = 14 Then
                        varData = .TeamFourthTournChamps
                        intValue = .TeamFourthTournChamps
                    End If
                    html.Append("<tr><td>" & X & ".</td><td>" & strSchool & "</td><td>" & varData & "</td></tr>")
                End With
            Next X
        End If


        html.Append("</tbody>")

        Return html.ToString
    End Function

    ''' <summary>
    ''' Lists every school with its conference, prestige, facilities and academics. #headingarea is
    ''' replaced with an empty four-column grid, so the selectors of another view no longer show.
    ''' The list covers all of TeamList whatever conference is selected.
    ''' </summary>
    Public Function loadShowSchools(webui As ElectricUI.WebUI, jsonObj As Object)
        Dim html As New Text.StringBuilder

        Dim X As Integer
        Dim strHTML As String
        Dim intConf As Integer
        Dim strSchool As String

        strHTML = "<div class='ui four column grid'>"

        strHTML = strHTML & "<div class='ui column'>"
        strHTML = strHTML & "</div>"

        strHTML = strHTML & "<div class='ui column'>"
        strHTML = strHTML & "</div>"

        strHTML = strHTML & "<div class='ui column'>"
        strHTML = strHTML & "</div>"

        strHTML = strHTML & "<div class='ui column'>"
        strHTML = strHTML & "</div>"

        strHTML = strHTML & "</div>"

        webui.html("#headingarea", "<br />" & strHTML, False)

        intConf = getValueFromJSDataObject(jsonObj, "conf")

        html.Append("<thead><tr><th>SCHOOL</th><th>CONFERENCE</th><th>PRESTIGE</th><th>FACILITIES</th><th>ACADEMICS</th></thead>")

        html.Append("<tbody>")

        For X = 1 To TeamList.Count
            With TeamList.Item(X)
                ' A school is shown as on probation when either penalty counter is above 0. The
                ' three branches below choose the tooltip text for scholarships only, postseason
                ' only, or both.
                If .NoScholYearsLeft > 0 Or .NoTournYearsLeft > 0 Then
                    If .NoScholYearsLeft > 0 And .NoTournYearsLeft <= 0 Then
                        strSchool = "<div data-tooltip='On Probation - Loss of Scholarships for " & .NoScholYearsLeft & " more seasons' data-position='top left'><image src='disk://graphics/logos/" & .GetLogoPath & "' height='15px' width='15px'> <a teamID = " & .TeamID & " class ='team-link'>" & .GetSchoolName & " " & .GetMascotName & "</a><i class='book dead red icon'></i></div>"
                    ElseIf .NoScholYearsLeft <= 0 And .NoTournYearsLeft > 0 Then
                        strSchool = "<div data-tooltip='On Probation - No Postseason Play for " & .NoTournYearsLeft & " more seasons' data-position='top left'><image src='disk://graphics/logos/" & .GetLogoPath & "' height='15px' width='15px'> <a teamID = " & .TeamID & " class ='team-link'>" & .GetSchoolName & " " & .GetMascotName & "</a><i class='book dead red icon'></i></div>"
                    Else
                        strSchool = "<div data-tooltip='On Probation - Loss of Scholarships for " & .NoScholYearsLeft & " more seasons and No Postseason Play for " & .NoTournYearsLeft & " more seasons' data-position='top left'><image src='disk://graphics/logos/" & .GetLogoPath & "' height='15px' width='15px'> <a teamID = " & .TeamID & " class ='team-link'>" & .GetSchoolName & " " & .GetMascotName & "</a><i class='book dead red icon'></i></div>"
                    End If
                Else
                    ' Schools without penalties get the same logo and team-link anchor, with the
                    ' team ID in a teamID attribute, but without the tooltip wrapper or the red
                    ' icon.
                    strSchool = "<image src='disk://graphics/logos/" & .GetLogoPath & "' height='15px' width='15px'>&nbsp;&nbsp; <a teamID = " & .TeamID & " class ='team-link'>" & .GetSchoolName & " " & .GetMascotName & "</a>"
                End If
                ' Prestige is the sum of current and historical prestige, for example 40 + 35 =
                ' 75. Facilities and academics show ConvertToLetter's text, while data-sort keeps
                ' the raw number beside it.
                html.Append("<tr><td>" & strSchool & "</td><td>" & ConferenceList.Item(.ConferenceID).GetConfName & "</td><td>" & .CurrentPrestige + .HistoricalPrestige & "</td><td data-sort=" & .Facilities & ">" & ConvertToLetter(.Facilities) & "</td><td data-sort=" & .Academics & ">" & ConvertToLetter(.Academics) & "</td></tr>")
            End With
        Next X

        html.Append("</tbody>")

        Return html.ToString
    End Function

    ''' <summary>
    ''' Writes one row per conference: divisions, member count, prestige, average RPI rank of its
    ''' members, whether it holds a tournament, and NumInTourn. #headingarea is cleared with an
    ''' empty grid, as in loadShowSchools.
    ''' </summary>
    Public Function loadShowConferences(webui As ElectricUI.WebUI, jsonObj As Object)
        Dim html As New Text.StringBuilder

        Dim X As Integer
        Dim Y As Integer
        Dim strHTML As String
        Dim intConf As Integer
        Dim strTourn As String
        Dim strName As String
        Dim intNetRank As Integer

        strHTML = "<div class='ui four column grid'>"

        strHTML = strHTML & "<div class='ui column'>"
        strHTML = strHTML & "</div>"

        strHTML = strHTML & "<div class='ui column'>"
        strHTML = strHTML & "</div>"

        strHTML = strHTML & "<div class='ui column'>"
        strHTML = strHTML & "</div>"

        strHTML = strHTML & "<div class='ui column'>"
        strHTML = strHTML & "</div>"

        strHTML = strHTML & "</div>"

        webui.html("#headingarea", "<br />" & strHTML, False)

        intConf = getValueFromJSDataObject(jsonObj, "conf")

        html.Append("<thead><tr><th>CONFERENCE</th><th>DIVISIONS</th><th>MEMBERS</th><th>PRESTIGE</th><th>AVG. NET</th><th>TOURNAMENT</th><th>TOURNAMENT TEAMS</th></thead>")

        html.Append("<tbody>")

        For X = 1 To ConferenceList.Count
            With ConferenceList.Item(X)
                ' The rank total is reset for each conference before its members' RPIRank values
                ' are added.
                intNetRank = 0
                For Y = 1 To .NumTeams
                    ' GetTeams(Y) gives a team ID, which TeamList.Item resolves to read that
                    ' member's RPIRank.
                    intNetRank = intNetRank + TeamList.Item(.GetTeams(Y)).RPIRank
                Next Y
                ' A check icon marks conferences whose ConfTourn flag is set; otherwise the cell
                ' is empty.
                If .ConfTourn Then
                    strTourn = "<i class='check icon'></i>"
                Else
                    strTourn = ""
                End If
                strName = "<image src='disk://graphics/logos/assn/" & ConferenceList.Item(X).GetLogoPath & "' height='15px' width='15px'>&nbsp;&nbsp;" & ConferenceList.Item(X).GetConfName
                ' Int truncates the average: ranks 10 and 25 give 35 / 2 = 17.5, shown as 17.
                html.Append("<tr><td>" & strName & "</td><td>" & .NumDiv & "</td><td>" & .NumTeams & "</td><td>" & .Prestige & "</td><td>" & Int(intNetRank / .NumTeams) & "</td><td>" & strTourn & "</td><td>" & .NumInTourn & "</td></tr>")
            End With
        Next X

        html.Append("</tbody>")

        Return html.ToString
    End Function
    ''' <summary>
    ''' Maps a record code 1..17 from the category menus to the key string used by the GetRecord
    ''' methods of the record lists. Any other code, including 0, returns an empty string.
    ''' </summary>
    Private Function ConvertRecord(intRecord As Integer) As String
        Dim strTemp As String = ""

        If intRecord = 1 Then
            strTemp = "FGM"
        ElseIf intRecord = 2 Then
            strTemp = "FGA"
        ElseIf intRecord = 3 Then
            strTemp = "FTM"
        ElseIf intRecord = 4 Then
            strTemp = "FTA"
        ElseIf intRecord = 5 Then
            strTemp = "3PM"
        ElseIf intRecord = 6 Then
            strTemp = "3PA"
        ElseIf intRecord = 7 Then
            strTemp = "FG%"
        ElseIf intRecord = 8 Then
            strTemp = "FT%"
        ElseIf intRecord = 9 Then
            strTemp = "3P%"
        ElseIf intRecord = 10 Then
            strTemp = "Points"
        ElseIf intRecord = 11 Then
            strTemp = "Assists"
        ElseIf intRecord = 12 Then
            strTemp = "Rebounds"
        ElseIf intRecord = 13 Then
            strTemp = "Steals"
        ElseIf intRecord = 14 Then
            strTemp = "Blocks"
        ElseIf intRecord = 15 Then
            strTemp = "DoubleDoubles"
        ElseIf intRecord = 16 Then
            strTemp = "TripleDoubles"
        ElseIf intRecord = 17 Then
            strTemp = "Games"
        End If

        Return strTemp
    End Function

    ''' <summary>
    ''' Sorts the slice of the shared arrays that starts at slot intFirstNum and holds intTotalNum
    ''' teams, moving all five arrays together. Fewer games behind comes first; ties go to the
    ''' higher win percentage, then more wins, then fewer losses. Afterwards varGB holds games
    ''' behind the new first team. A slice of 0 or 1 team keeps its order, and only its first slot's
    ''' games-behind value is set to 0.
    ''' </summary>
    Private Sub OrderTeams(intTotalNum As Integer, intFirstNum As Integer)
        Dim X As Integer
        Dim Y As Integer

        '*** GET GB
        '//// NOTE: FirstNum is NUMBER NOT [1 or 2]
        varGB(intFirstNum) = 0
        ' Games behind is measured against whichever team is in the first slot before sorting:
        ' half the win gap plus half the loss gap. Against a first team at 10-4, a team at 8-6
        ' gets 1 + 1 = 2, and one at 11-3 gets -0.5 - 0.5 = -1. Negative values do not affect the
        ' order, because the difference between any two teams is the same whichever team is the
        ' reference.
        For X = intFirstNum + 1 To intFirstNum + intTotalNum - 1
            varGB(X) = ((intWins(intFirstNum) - intWins(X)) / 2) + ((intLosses(X) - intLosses(intFirstNum)) / 2)
        Next X

        For Y = 1 To intTotalNum '*** run through this sort the number of times equal to the number of teams
            ' Each pass compares adjacent pairs from the first slot to the next-to-last. For games
            ' behind 2, 0, 1, the first pass gives 0, 2, 1 and then 0, 1, 2. All intTotalNum
            ' passes run, even after the order stops changing.
            For X = intFirstNum To intFirstNum + intTotalNum - 2
                ' Ascending games behind: the team further back moves down one slot. Every swap
                ' moves all five arrays through slot 17, so each slot keeps describing a single
                ' team.
                If varGB(X) > varGB(X + 1) Then
                    varGB(17) = varGB(X)
                    varGB(X) = varGB(X + 1)
                    varGB(X + 1) = varGB(17)

                    intWinPct(17) = intWinPct(X)
                    intWinPct(X) = intWinPct(X + 1)
                    intWinPct(X + 1) = intWinPct(17)

                    intTeamID(17) = intTeamID(X) ' simply using an empty array slot to store ID to switch
                    intTeamID(X) = intTeamID(X + 1)
                    intTeamID(X + 1) = intTeamID(17)

                    intLosses(17) = intLosses(X) ' simply using an empty array slot to store ID to switch
                    intLosses(X) = intLosses(X + 1)
                    intLosses(X + 1) = intLosses(17)

                    intWins(17) = intWins(X) ' simply using an empty array slot to store ID to switch
                    intWins(X) = intWins(X + 1)
                    intWins(X + 1) = intWins(17)
                    '*** USING EMPTY 18th SLOT ... NOT JUST SWITCHING ... SWITCHING TWICE IF EQUAL
                ElseIf varGB(X) = varGB(X + 1) Then
                    ' On equal games behind, the higher win percentage moves up. For example, 6-2
                    ' (0.75) and 8-4 (0.667) are level on games behind, and 6-2 goes above.
                    If intWinPct(X) < intWinPct(X + 1) Then
                        varGB(17) = varGB(X)
                        varGB(X) = varGB(X + 1)
                        varGB(X + 1) = varGB(17)

                        intWinPct(17) = intWinPct(X)
                        intWinPct(X) = intWinPct(X + 1)
                        intWinPct(X + 1) = intWinPct(17)

                        intTeamID(17) = intTeamID(X) ' simply using an empty array slot to store ID to switch
                        intTeamID(X) = intTeamID(X + 1)
                        intTeamID(X + 1) = intTeamID(17)

                        intLosses(17) = intLosses(X) ' simply using an empty array slot to store ID to switch
                        intLosses(X) = intLosses(X + 1)
                        intLosses(X + 1) = intLosses(17)

                        intWins(17) = intWins(X) ' simply using an empty array slot to store ID to switch
                        intWins(X) = intWins(X + 1)
                        intWins(X + 1) = intWins(17)
                    End If
                End If
                ' This check runs after the games-behind step for the same pair, so it compares
                ' the pair as it stands after any swap above. On equal win pct and equal games
                ' behind, the team with more wins moves up.
                If intWinPct(X) = intWinPct(X + 1) And varGB(X) = varGB(X + 1) Then
                    If intWins(X) < intWins(X + 1) Then
                        varGB(17) = varGB(X)
                        varGB(X) = varGB(X + 1)
                        varGB(X + 1) = varGB(17)

                        intWinPct(17) = intWinPct(X)
                        intWinPct(X) = intWinPct(X + 1)
                        intWinPct(X + 1) = intWinPct(17)

                        intTeamID(17) = intTeamID(X) ' simply using an empty array slot to store ID to switch
                        intTeamID(X) = intTeamID(X + 1)
                        intTeamID(X + 1) = intTeamID(17)

                        intLosses(17) = intLosses(X) ' simply using an empty array slot to store ID to switch
                        intLosses(X) = intLosses(X + 1)
                        intLosses(X + 1) = intLosses(17)

                        intWins(17) = intWins(X) ' simply using an empty array slot to store ID to switch
                        intWins(X) = intWins(X + 1)
                        intWins(X + 1) = intWins(17)
                    End If
                End If

                ' On equal win pct and equal games behind, the team with fewer losses moves up. If
                ' the wins check above swapped this pair, this check compares the pair again as
                ' swapped.
                If intWinPct(X) = intWinPct(X + 1) And varGB(X) = varGB(X + 1) Then
                    If intLosses(X) > intLosses(X + 1) Then
                        varGB(17) = varGB(X)
                        varGB(X) = varGB(X + 1)
                        varGB(X + 1) = varGB(17)

                        intWinPct(17) = intWinPct(X)
                        intWinPct(X) = intWinPct(X + 1)
                        intWinPct(X + 1) = intWinPct(17)

                        intTeamID(17) = intTeamID(X) ' simply using an empty array slot to store ID to switch
                        intTeamID(X) = intTeamID(X + 1)
                        intTeamID(X + 1) = intTeamID(17)

                        intLosses(17) = intLosses(X) ' simply using an empty array slot to store ID to switch
                        intLosses(X) = intLosses(X + 1)
                        intLosses(X + 1) = intLosses(17)

                        intWins(17) = intWins(X) ' simply using an empty array slot to store ID to switch
                        intWins(X) = intWins(X + 1)
                        intWins(X + 1) = intWins(17)
                    End If
                End If
            Next X
        Next Y

        '*** RE-GET GB _ NOT IMPORTANT IF reordered ... OR IF TIES IN FINAL 
        '//// NOTE: FirstNum is NUMBER NOT 1
        varGB(intFirstNum) = 0
        ' Recomputed against the team now in the first slot, so the slice's leader shows 0 and the
        ' others show how far they trail it. With the leader at 11-3, a team at 8-6 is 1.5 + 1.5 =
        ' 3 games behind.
        For X = intFirstNum + 1 To intFirstNum + intTotalNum - 1
            varGB(X) = ((intWins(intFirstNum) - intWins(X)) / 2) + ((intLosses(X) - intLosses(intFirstNum)) / 2)
        Next X
    End Sub
End Class
