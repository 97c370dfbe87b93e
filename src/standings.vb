' Builds the standings page for one conference. When the page loads, the handler fills the header
' and a conference picker. loadPageItems reports which conference to preselect, and loadStandings
' returns the table body for a conference ID it receives. loadStandings copies each group's team
' IDs and records into the class-level parallel arrays. OrderTeams then sorts them in place by
' games behind, win percentage, win-loss margin and head-to-head scoring, leaving games behind
' measured from the first slot. The selected conference persists in iConfStandings between calls,
' and every group rendered overwrites the same arrays.
Imports ElectricUI
Imports QlmLicenseLib

Public Class standings
    Inherits BasePageHandler
    Implements ICustomPageBackground

    ''' <summary>
    ''' Selected conference ID; zero means none chosen yet, which loadPageItems replaces with the
    ''' loaded team's conference or 1.
    ''' </summary>
    Dim iConfStandings As Integer
    Dim iStandingType As Integer
    ''' <summary>
    ''' intTeamID, intWins, intLosses, intWinPct and varGB are parallel arrays indexed by standing
    ''' slot from 1. OrderTeams swaps them together and uses slot 50 as swap scratch, so a group
    ''' must fit in slots 1 to 49.
    ''' </summary>
    Dim intTeamID(50) As Integer
    Dim intWins(50) As Integer
    Dim intLosses(50) As Integer

    ''' <summary>
    ''' Whole-number win percentage from 0 to 100, used only for ordering; CInt rounds, so 2 wins in
    ''' 3 games gives 67.
    ''' </summary>
    Dim intWinPct(50) As Integer
    ''' <summary>
    ''' Games behind the first slot, a Double because it moves in half games, e.g. 1.5.
    ''' </summary>
    Dim varGB(50) As Double
    ''' <summary>
    ''' Head-to-head points for tied teams, indexed by the same standing slot as the parallel
    ''' arrays.
    ''' </summary>
    Dim iTiePoints(50) As Integer
    ''' <summary>
    ''' When True, sorting uses conference wins and losses and the GB column shows computed values;
    ''' when False, sorting uses overall records and GB is shown as 0.
    ''' </summary>
    Dim bConfPlayStarted As Boolean

    Public Overrides Sub OnLoadStart(ByVal webui As WebUI, ByVal queryStringParams As System.Collections.Specialized.NameValueCollection)
        ' sLastForm must be copied before sActiveForm is overwritten, or both would end up holding
        ' Standings.
        sLastForm = sActiveForm
        sActiveForm = "Standings"
    End Sub

    Public Overrides Sub JavaScriptContextCreated(ByVal webui As WebUI)

    End Sub

    ''' <summary>
    ''' Runs after the page loads: shows the league logo and name centered, today's date on the
    ''' right, fills the conference picker and picks a default conference.
    ''' </summary>
    Public Overrides Sub OnLoadEnd(ByVal webui As WebUI, ByVal queryStringParams As System.Collections.Specialized.NameValueCollection)
        Dim strTitle As String
        Dim strToday As String

        Dim strLogo As String

        strTitle = League.GetLeagueName

        strLogo = League.GetLogoPath & "assn/" & League.GetLeagueLogoPath

        If fileExists(strLogo) Then
            webui.setCenterWindowRegion("<img style=vertical-align:middle height=27 src=disk://graphics/logos/assn/" & League.GetLeagueLogoPath & "> " & strTitle)
        Else
            webui.setCenterWindowRegion(strTitle)
        End If

        strToday = GetToday()
        webui.setRightWindowRegion(strToday)

        webui.html("#ddselectconf", getConfs, False)

        ' Defaults to the loaded team's conference, or conference 1 when TeamLoaded is 0.
        If League.TeamLoaded > 0 Then
            iConfStandings = TeamList.Item(League.TeamLoaded).ConferenceID
        Else
            iConfStandings = 1
        End If

    End Sub

    Public Overrides Sub CloseDown(ByVal webui As WebUI)

    End Sub

    Public Overrides Sub QueryUnload(ByVal webui As WebUI, ByRef cancel As Boolean)

    End Sub

    Public Overrides Function GetBackgroundURL() As String Implements ICustomPageBackground.GetBackgroundURL
        Return "app://backgrounds/bg.png"
    End Function

    ''' <summary>
    ''' Returns dropdown HTML with one item per conference, ordered by name, each carrying its
    ''' conference ID in data-value.
    ''' </summary>
    Private Function getConfs()
        Dim ddConfs As New Text.StringBuilder
        Dim i, j As Integer
        ' Both arrays are used from index 1 to 35, so at most 35 conferences fit.
        Dim strNames(35) As String
        Dim nums(35) As Integer
        Dim str As String
        Dim s As Integer
        Dim j1 As Integer

        For j1 = 1 To ConferenceList.Count
            strNames(j1) = ConferenceList.Item(j1).GetConfName
            nums(j1) = ConferenceList.Item(j1).ConferenceID
        Next j1

        ' Bubble sort on names with Count passes, swapping IDs alongside so each ID stays paired
        ' with its name.
        For i = 1 To ConferenceList.Count
            For j = 1 To ConferenceList.Count - 1
                If (strNames(j) > strNames(j + 1)) Then
                    str = strNames(j)
                    strNames(j) = strNames(j + 1)
                    strNames(j + 1) = str
                    s = nums(j)
                    nums(j) = nums(j + 1)
                    nums(j + 1) = s
                End If
            Next j
        Next i

        For j1 = 1 To ConferenceList.Count
            ' Each item looks its conference up again through ConferenceList.Item by ID, so logo
            ' and name come from the entry found by that ID.
            ddConfs.Append("<div Class='item' data-value='" & nums(j1) & "'>" & "<image src='disk://graphics/logos/assn/" & ConferenceList.Item(nums(j1)).GetLogoPath & "'>" & ConferenceList.Item(nums(j1)).GetConfName & "</div>")
        Next j1

        Return ddConfs.ToString


    End Function

    ''' <summary>
    ''' Returns the conference to preselect under the key conf, applying the same default as
    ''' OnLoadEnd when none has been set yet.
    ''' </summary>
    Public Function loadPageItems(ByVal webui As WebUI, ByVal jsonObj As Object)
        Dim values As New Dictionary(Of String, Object)

        If iConfStandings = 0 Then
            If League.TeamLoaded > 0 Then
                iConfStandings = TeamList.Item(League.TeamLoaded).ConferenceID
            Else
                iConfStandings = 1
            End If
        End If

        values.Add("conf", iConfStandings)

        Return values

    End Function

    ''' <summary>
    ''' Returns thead and tbody HTML for the conference ID sent as iConf. Each group of teams is
    ''' loaded into the parallel arrays, ordered by OrderTeams, then rendered as one row per team in
    ''' slot order.
    ''' </summary>
    Public Function loadStandings(ByVal webui As WebUI, ByVal jsonObj As Object)
        Dim output As New Text.StringBuilder()
        Dim strWinPct As String, strLossPct As String
        Dim str10 As String, strStreak As String
        Dim strTeam As String
        Dim i, j, k As Integer
        Dim m As Integer
        Dim j1 As Integer
        Dim j2 As Integer

        ' Stores the requested conference so loadPageItems later reports it; CInt throws if the
        ' value cannot be converted to an integer.
        iConfStandings = CInt(HelperLib.getValueFromJSDataObject(jsonObj, "iConf"))

        ShowLeagueBanner(iConfStandings, "Standings")

        bConfPlayStarted = False
        ' From GameDate 239 through 259, conference records are used only once any team in this
        ' conference has a conference game. From 260 on they are always used, and before 239
        ' never.
        If League.GameDate >= 239 And League.GameDate < 260 Then 'Post-Season
            For j1 = 1 To ConferenceList.Item(iConfStandings).NumTeams
                If TeamList.Item(ConferenceList.Item(iConfStandings).GetTeams(j1)).ConfWins + TeamList.Item(ConferenceList.Item(iConfStandings).GetTeams(j1)).ConfLosses > 0 Then
                    bConfPlayStarted = True
                End If
            Next j1
        ElseIf League.GameDate >= 260 Then 'Hot Stove
            bConfPlayStarted = True
        End If

        ' Twelve columns, and every row below must emit its cells in this order: conference W and
        ' L, conference PCT, GB, overall record and PCT, home, away, RPIRank under NET, last ten
        ' and streak.
        output.Append("<thead><tr><th></th><th>W</th><th>L</th><th>PCT</th><th>GB</th><th>OVER</th><th>PCT</th><th>HOME</th><th>AWAY</th><th>NET</th><th>L10</th><th>STREAK</th></tr></thead>")
        output.Append("<tbody>")

        ' A conference ID of zero or below yields an empty tbody.
        If iConfStandings > 0 Then

            ' With one division, all conference teams form one group. Otherwise only teams with
            ' DivisionID 1 or 2 are shown, as two groups.
            If ConferenceList.Item(iConfStandings).NumDiv = 1 Then
                output.Append("<tr><td><b>" & ConferenceList.Item(iConfStandings).GetConfName & "</b></td><td></td><td></td><td></td><td></td><td></td><td></td><td></td><td></td><td></td><td></td><td></td></tr>")

                'one division, all teams in one list
                For j1 = 1 To ConferenceList.Item(iConfStandings).NumTeams
                    intTeamID(j1) = TeamList.Item(ConferenceList.Item(iConfStandings).GetTeams(j1)).TeamID
                    ' Sort inputs come from overall records before conference play and from
                    ' conference records after it; e.g. 7-3 gives intWinPct 70.
                    If Not bConfPlayStarted Then
                        intWins(j1) = TeamList.Item(ConferenceList.Item(iConfStandings).GetTeams(j1)).Wins
                        intLosses(j1) = TeamList.Item(ConferenceList.Item(iConfStandings).GetTeams(j1)).Losses
                    Else
                        intWins(j1) = TeamList.Item(ConferenceList.Item(iConfStandings).GetTeams(j1)).ConfWins
                        intLosses(j1) = TeamList.Item(ConferenceList.Item(iConfStandings).GetTeams(j1)).ConfLosses
                    End If

                    If intWins(j1) + intLosses(j1) > 0 Then
                        intWinPct(j1) = CInt((intWins(j1) / (intWins(j1) + intLosses(j1))) * 100)
                    Else
                        intWinPct(j1) = 0
                    End If
                Next j1

                ' Sorts slots 1 to NumTeams in place; afterwards intTeamID(1) is the top team and
                ' varGB holds games behind it.
                OrderTeams(ConferenceList.Item(iConfStandings).NumTeams, 1)

                For j1 = 1 To ConferenceList.Item(iConfStandings).NumTeams
                    With TeamList.Item(intTeamID(j1))
                        ' Displayed percentages are recomputed from the team's own record, not
                        ' taken from intWinPct. A team with no games at all shows 0.000 in both
                        ' PCT columns here.
                        If .Wins + .Losses > 0 Then
                            If .ConfWins + .ConfLosses > 0 Then
                                strWinPct = Format(.ConfWins / (.ConfWins + .ConfLosses), "0.000")
                            Else
                                strWinPct = "0.000"
                            End If
                            strLossPct = Format(.Wins / (.Wins + .Losses), "0.000")
                        Else
                            strWinPct = "0.000"
                            strLossPct = "0.000"
                        End If
                        str10 = GetLast10(intTeamID(j1))
                        strStreak = GetStreak(intTeamID(j1))

                        ' A positive Rank prefixes the name, e.g. Rank 5 gives "#5 " before school
                        ' and mascot.
                        If .Rank > 0 Then
                            strTeam = "#" & .Rank & " " & .GetSchoolName & " " & .GetMascotName
                        Else
                            strTeam = .GetSchoolName & " " & .GetMascotName
                        End If

                        ' Before conference play, GB is zeroed even though OrderTeams computed it
                        ' from overall records.
                        If Not bConfPlayStarted Then
                            varGB(j1) = 0
                        End If

                        ' varGB is concatenated as a Double, so half games print as values like
                        ' 1.5.
                        output.Append("<tr><td><image src='disk://graphics/logos/" & .GetLogoPath & "' height='15px' width='15px'> <a teamID = " & .TeamID & " class ='team-link'>" & strTeam & "</a></td><td>" & .ConfWins & "</td><td>" & .ConfLosses & "</td><td>" & strWinPct & "</td><td>" & varGB(j1) & "</td><td>" & .Wins & "-" & .Losses & "</td><td>" & strLossPct & "</td><td>" & .HomeWins & "-" & .HomeLosses & "</td><td>" & .AwayWins & "-" & .AwayLosses & "</td><td>" & .RPIRank & "</td><td>" & str10 & "</td><td>" & strStreak & "</td></tr>")

                    End With
                Next j1

            Else
                output.Append("<tr><td><b>" & ConferenceList.Item(iConfStandings).GetConfName & " - " & ConferenceList.Item(iConfStandings).GetDivName(1) & " Division</b></td><td></td><td></td><td></td><td></td><td></td><td></td><td></td><td></td><td></td><td></td><td></td></tr>")
                'put teams in correct order.
                k = 0
                ' k packs this division's teams into slots 1 to k, whatever their position in the
                ' conference team list.
                For j1 = 1 To ConferenceList.Item(iConfStandings).NumTeams
                    If TeamList.Item(ConferenceList.Item(iConfStandings).GetTeams(j1)).DivisionID = 1 Then
                        k = k + 1
                        intTeamID(k) = TeamList.Item(ConferenceList.Item(iConfStandings).GetTeams(j1)).TeamID
                        If Not bConfPlayStarted Then
                            intWins(k) = TeamList.Item(ConferenceList.Item(iConfStandings).GetTeams(j1)).Wins
                            intLosses(k) = TeamList.Item(ConferenceList.Item(iConfStandings).GetTeams(j1)).Losses
                        Else
                            intWins(k) = TeamList.Item(ConferenceList.Item(iConfStandings).GetTeams(j1)).ConfWins
                            intLosses(k) = TeamList.Item(ConferenceList.Item(iConfStandings).GetTeams(j1)).ConfLosses
                        End If
                        If intWins(k) + intLosses(k) > 0 Then
                            intWinPct(k) = CInt((intWins(k) / (intWins(k) + intLosses(k))) * 100)
                        Else
                            intWinPct(k) = 0
                        End If

                    End If

                Next j1

                ' Sorts only the k division teams; higher slots keep stale data but are not read.
                OrderTeams(k, 1)

                'Display team list in correct order.
                m = k
                For j1 = 1 To m
                    With TeamList.Item(intTeamID(j1))
                        ' The division branches show .000 instead of 0.000 when a team has no
                        ' games.
                        If .Wins + .Losses > 0 Then
                            If .ConfWins + .ConfLosses > 0 Then
                                strWinPct = Format(.ConfWins / (.ConfWins + .ConfLosses), "0.000")
                            Else
                                strWinPct = ".000"
                            End If
                            strLossPct = Format(.Wins / (.Wins + .Losses), "0.000")
                        Else
                            strWinPct = ".000"
                            strLossPct = ".000"
                        End If
                        str10 = GetLast10(intTeamID(j1))
                        strStreak = GetStreak(intTeamID(j1))

                        If .Rank > 0 Then
                            strTeam = "#" & .Rank & " " & .GetSchoolName & " " & .GetMascotName
                        Else
                            strTeam = .GetSchoolName & " " & .GetMascotName
                        End If

                        If Not bConfPlayStarted Then
                            varGB(j1) = 0
                        End If

                        output.Append("<tr><td><image src='disk://graphics/logos/" & .GetLogoPath & "' height='15px' width='15px'> <a teamID = " & .TeamID & " class ='team-link'>" & strTeam & "</a></td><td>" & .ConfWins & "</td><td>" & .ConfLosses & "</td><td>" & strWinPct & "</td><td>" & varGB(j1) & "</td><td>" & .Wins & "-" & .Losses & "</td><td>" & strLossPct & "</td><td>" & .HomeWins & "-" & .HomeLosses & "</td><td>" & .AwayWins & "-" & .AwayLosses & "</td><td>" & .RPIRank & "</td><td>" & str10 & "</td><td>" & strStreak & "</td></tr>")
                    End With
                Next j1

                ' An empty twelve-cell row separates the two divisions.
                output.Append("<tr><td></td><td></td><td></td><td></td><td></td><td></td><td></td><td></td><td></td><td></td><td></td><td></td></tr>")
                output.Append("<tr><td><b>" & ConferenceList.Item(iConfStandings).GetConfName & " - " & ConferenceList.Item(iConfStandings).GetDivName(2) & " Division</b></td><td></td><td></td><td></td><td></td><td></td><td></td><td></td><td></td><td></td><td></td><td></td></tr>")

                'Put team in correct order.
                k = 0
                ' Overwrites the first division's slots; this works because that division's rows
                ' are already in output.
                For j1 = 1 To ConferenceList.Item(iConfStandings).NumTeams
                    If TeamList.Item(ConferenceList.Item(iConfStandings).GetTeams(j1)).DivisionID = 2 Then
                        k = k + 1
                        intTeamID(k) = TeamList.Item(ConferenceList.Item(iConfStandings).GetTeams(j1)).TeamID
                        If Not bConfPlayStarted Then
                            intWins(k) = TeamList.Item(ConferenceList.Item(iConfStandings).GetTeams(j1)).Wins
                            intLosses(k) = TeamList.Item(ConferenceList.Item(iConfStandings).GetTeams(j1)).Losses
                        Else
                            intWins(k) = TeamList.Item(ConferenceList.Item(iConfStandings).GetTeams(j1)).ConfWins
                            intLosses(k) = TeamList.Item(ConferenceList.Item(iConfStandings).GetTeams(j1)).ConfLosses
                        End If
                        If intWins(k) + intLosses(k) > 0 Then
                            intWinPct(k) = CInt((intWins(k) / (intWins(k) + intLosses(k))) * 100)
                        Else
                            intWinPct(k) = 0
                        End If
                    End If
                Next j1
                ' The second division is sorted on its own, so its GB is measured from its own top
                ' team.
                OrderTeams(k, 1)

                'Display Teams
                m = k
                For j1 = 1 To m
                    With TeamList.Item(intTeamID(j1))
                        If .Wins + .Losses > 0 Then
                            If .ConfWins + .ConfLosses > 0 Then
                                strWinPct = Format(.ConfWins / (.ConfWins + .ConfLosses), "0.000")
                            Else
                                strWinPct = ".000"
                            End If
                            strLossPct = Format(.Wins / (.Wins + .Losses), "0.000")
                        Else
                            strWinPct = ".000"
                            strLossPct = ".000"
                        End If
                        str10 = GetLast10(intTeamID(j1))
                        strStreak = GetStreak(intTeamID(j1))

                        If .Rank > 0 Then
                            strTeam = "#" & .Rank & " " & .GetSchoolName & " " & .GetMascotName
                        Else
                            strTeam = .GetSchoolName & " " & .GetMascotName
                        End If
                        If Not bConfPlayStarted Then
                            varGB(j1) = 0
                        End If

                        output.Append("<tr><td><image src='disk://graphics/logos/" & .GetLogoPath & "' height='15px' width='15px'> <a teamID = " & .TeamID & " class ='team-link'>" & strTeam & "</a></td><td>" & .ConfWins & "</td><td>" & .ConfLosses & "</td><td>" & strWinPct & "</td><td>" & varGB(j1) & "</td><td>" & .Wins & "-" & .Losses & "</td><td>" & strLossPct & "</td><td>" & .HomeWins & "-" & .HomeLosses & "</td><td>" & .AwayWins & "-" & .AwayLosses & "</td><td>" & .RPIRank & "</td><td>" & str10 & "</td><td>" & strStreak & "</td></tr>")
                    End With
                Next j1

            End If

        End If

        output.Append("</tbody>")

        Return output.ToString()

    End Function

    ''' <summary>
    ''' Sorts slots intFirstNum to intFirstNum+intTotalNum-1 into standings order and leaves varGB
    ''' measured from the new first slot. The tie-break loop runs from slot 1 to intTotalNum,
    ''' matching that range only when intFirstNum is 1, as every call here passes.
    ''' </summary>
    Private Sub OrderTeams(ByVal intTotalNum As Integer, ByVal intFirstNum As Integer)
        Dim j As Integer
        Dim j1 As Integer
        Dim j2 As Integer
        Dim j3 As Integer
        Dim j4 As Integer
        Dim j5 As Integer

        'Calculate games behind

        varGB(intFirstNum) = 0
        For j = intFirstNum + 1 To intFirstNum + intTotalNum - 1
            ' Half the win gap plus half the loss gap versus the current first slot; e.g. first
            ' 8-2 and team 6-4 gives (2+2)/2 = 2. The first slot may not lead yet, so values can
            ' be negative (first 5-5, team 8-2 gives -3), but gaps between teams stay the same, so
            ' sorting still works.
            varGB(j) = ((intWins(intFirstNum) - intWins(j)) / 2) + ((intLosses(j) - intLosses(intFirstNum)) / 2)
        Next j

        'sort teams based on record
        For j1 = 1 To intTotalNum
            ' Bubble sort with intTotalNum passes: lower GB moves up, and equal GB falls back to
            ' higher intWinPct. Every swap moves all five arrays through scratch slot 50.
            For j = intFirstNum To intFirstNum + intTotalNum - 2
                If varGB(j) > varGB(j + 1) Then
                    varGB(50) = varGB(j)
                    varGB(j) = varGB(j + 1)
                    varGB(j + 1) = varGB(50)
                    intWinPct(50) = intWinPct(j)
                    intWinPct(j) = intWinPct(j + 1)
                    intWinPct(j + 1) = intWinPct(50)
                    intTeamID(50) = intTeamID(j)
                    intTeamID(j) = intTeamID(j + 1)
                    intTeamID(j + 1) = intTeamID(50)
                    intLosses(50) = intLosses(j)
                    intLosses(j) = intLosses(j + 1)
                    intLosses(j + 1) = intLosses(50)
                    intWins(50) = intWins(j)
                    intWins(j) = intWins(j + 1)
                    intWins(j + 1) = intWins(50)
                ElseIf varGB(j) = varGB(j + 1) Then
                    If intWinPct(j) < intWinPct(j + 1) Then
                        varGB(50) = varGB(j)
                        varGB(j) = varGB(j + 1)
                        varGB(j + 1) = varGB(50)
                        intWinPct(50) = intWinPct(j)
                        intWinPct(j) = intWinPct(j + 1)
                        intWinPct(j + 1) = intWinPct(50)
                        intTeamID(50) = intTeamID(j)
                        intTeamID(j) = intTeamID(j + 1)
                        intTeamID(j + 1) = intTeamID(50)
                        intLosses(50) = intLosses(j)
                        intLosses(j) = intLosses(j + 1)
                        intLosses(j + 1) = intLosses(50)
                        intWins(50) = intWins(j)
                        intWins(j) = intWins(j + 1)
                        intWins(j + 1) = intWins(50)
                    End If
                End If

                ' Runs on the same pair after the GB check, possibly on just-swapped values, and
                ' does not look at GB. With equal rounded percentages, the larger
                ' wins-minus-losses margin moves up; e.g. 6-4 and 3-2 both give 60, and margin 2
                ' beats 1.
                If intWinPct(j) = intWinPct(j + 1) Then
                    If intWins(j) - intLosses(j) < intWins(j + 1) - intLosses(j + 1) Then
                        varGB(50) = varGB(j)
                        varGB(j) = varGB(j + 1)
                        varGB(j + 1) = varGB(50)
                        intWinPct(50) = intWinPct(j)
                        intWinPct(j) = intWinPct(j + 1)
                        intWinPct(j + 1) = intWinPct(50)
                        intTeamID(50) = intTeamID(j)
                        intTeamID(j) = intTeamID(j + 1)
                        intTeamID(j + 1) = intTeamID(50)
                        intLosses(50) = intLosses(j)
                        intLosses(j) = intLosses(j + 1)
                        intLosses(j + 1) = intLosses(50)
                        intWins(50) = intWins(j)
                        intWins(j) = intWins(j + 1)
                        intWins(j + 1) = intWins(50)
                    End If
                End If

            Next j
        Next j1

        ' Recomputes GB against the team now in the first slot, so that team shows 0.
        varGB(intFirstNum) = 0
        For j = intFirstNum + 1 To intFirstNum + intTotalNum - 1
            varGB(j) = ((intWins(intFirstNum) - intWins(j)) / 2) + ((intLosses(j) - intLosses(intFirstNum)) / 2)
        Next j

        'break tie
        For j = 1 To intTotalNum - 1
            ' For a run of equal GB starting at slot j, j1 counts slot j plus every later slot
            ' with the same GB.
            If varGB(j) = varGB(j + 1) Then
                j1 = 1
                For j2 = j + 1 To intTotalNum
                    If varGB(j) = varGB(j2) Then
                        j1 = j1 + 1
                    End If
                Next j2
                ' Clears all tie points for each run so totals from an earlier run do not carry
                ' over.
                For j2 = 1 To 50
                    iTiePoints(j2) = 0
                Next j2
                ' For each tied team, sums the score it recorded in ScheduleList entries 43
                ' through 112 against other teams in the same run. Home games add HomeScore, road
                ' games add VisitorScore, and games against teams outside the run add nothing.
                For j2 = 1 To j1
                    For j3 = 43 To 112
                        For j4 = 1 To ScheduleList(j3).Count
                            If ScheduleList(j3).Item(j4).Home = intTeamID(j + j2 - 1) Then
                                For j5 = 1 To j1
                                    If j5 <> j2 Then
                                        If ScheduleList(j3).Item(j4).Visitor = intTeamID(j + j5 - 1) Then
                                            iTiePoints(j + j2 - 1) = iTiePoints(j + j2 - 1) + ScheduleList(j3).Item(j4).HomeScore
                                        End If
                                    End If
                                Next j5
                            ElseIf ScheduleList(j3).Item(j4).Visitor = intTeamID(j + j2 - 1) Then
                                For j5 = 1 To j1
                                    If j5 <> j2 Then
                                        If ScheduleList(j3).Item(j4).Home = intTeamID(j + j5 - 1) Then
                                            iTiePoints(j + j2 - 1) = iTiePoints(j + j2 - 1) + ScheduleList(j3).Item(j4).VisitorScore
                                        End If
                                    End If
                                Next j5
                            End If
                        Next j4
                    Next j3
                Next j2

                ' Orders the run by tie points, highest first, carrying all arrays along; e.g.
                ' points 12, 20, 15 end as 20, 15, 12.
                For j2 = j To j + j1 - 1

                    For j3 = j To j2
                        If iTiePoints(j2) > iTiePoints(j3) Then
                            iTiePoints(50) = iTiePoints(j2)
                            iTiePoints(j2) = iTiePoints(j3)
                            iTiePoints(j3) = iTiePoints(50)
                            varGB(50) = varGB(j2)
                            varGB(j2) = varGB(j3)
                            varGB(j3) = varGB(50)
                            intWinPct(50) = intWinPct(j2)
                            intWinPct(j2) = intWinPct(j3)
                            intWinPct(j3) = intWinPct(50)
                            intTeamID(50) = intTeamID(j2)
                            intTeamID(j2) = intTeamID(j3)
                            intTeamID(j3) = intTeamID(50)
                            intLosses(50) = intLosses(j2)
                            intLosses(j2) = intLosses(j3)
                            intLosses(j3) = intLosses(50)
                            intWins(50) = intWins(j2)
                            intWins(j2) = intWins(j3)
                            intWins(j3) = intWins(50)
                        End If
                    Next j3
                Next j2
                ' Moves j to the run's last slot, so Next continues after the run instead of
                ' re-examining it.
                j = j + j1 - 1
            End If
        Next j

        ' The tie-break can place a different team in the first slot, so GB is recomputed once
        ' more; these are the values the GB column shows.
        varGB(intFirstNum) = 0
        For j = intFirstNum + 1 To intFirstNum + intTotalNum - 1
            varGB(j) = ((intWins(intFirstNum) - intWins(j)) / 2) + ((intLosses(j) - intLosses(intFirstNum)) / 2)
        Next j

    End Sub

End Class
