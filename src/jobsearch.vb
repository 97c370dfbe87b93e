' Runs the job search page of a coaching league. It lists the head coach and assistant jobs the
' loaded coach can get, shows a chosen school's details and takes applications. At advance time it
' fills every remaining head coach vacancy with computer coaches. The page script calls the public
' load and return functions, and the user's choice is kept in the class fields between calls, so
' iSelectedTeam must be set before HireCoaches or UniverseModeHire acts on it. Coach and team
' state lives in the global CoachList and TeamList, where slot 1 of a team's coach IDs is the head
' coach and slots 2 to 4 are assistants.
Imports ElectricUI.Au.DataAccess
Imports System.Text
Imports System.Drawing
Imports ElectricUI.HelperLib
Imports System.Collections.Specialized
Imports System.Dynamic
Imports System.IO.File
Imports edtFTPnet
Imports System.IO.Compression

''' <summary>
''' Page handler whose private fields carry the user's selection and hiring mode from one
''' page-script call to the next. OnLoadStart and OnLoadEnd do not reset them, so a value left by an
''' earlier call stays until a load function overwrites it.
''' </summary>
Public Class jobsearch
    Inherits ElectricUI.BasePageHandler
    Implements ElectricUI.ICustomPageBackground


    ''' <summary>
    ''' Open flag per TeamList position, filled only in the association branch of loadShowJobs: True
    ''' when that team's slot 1 is empty. Positions 1 to 363 are used, so the league's team count
    ''' has to stay within that bound.
    ''' </summary>
    Private bOpen(363) As Boolean
    ''' <summary>
    ''' TeamID of the school the user picked, used directly as the TeamList key; 0 means nothing is
    ''' selected. loadUpdateTeam and loadApply set it. loadRun and loadAdvance zero it so
    ''' HireCoaches skips the user's application, and loadApply zeroes it again after an application
    ''' is processed.
    ''' </summary>
    Private iSelectedTeam As Integer
    ''' <summary>
    ''' Position applied for, which is also the coach slot written on the team: 1 head coach, 2
    ''' first assistant, 3 second assistant, 4 third assistant, matching the labels loadShowJobs
    ''' puts in the Position column.
    ''' </summary>
    Private iSelectedLevel As Integer
    ''' <summary>
    ''' Selects how HireCoaches fills computer vacancies, and inside HireCoaches it also holds the
    ''' outcome of the last application check, True meaning accepted.
    ''' </summary>
    Private bHire As Boolean
    ''' <summary>
    ''' When True and the user takes a head coach job, the offense, defense and practice sets and
    ''' the offensive options are copied from the team the user leaves to the new team.
    ''' </summary>
    Private bKeepStrat As Boolean

    ''' <summary>
    ''' Layout of one head coach application as read by FileGet from a
    ''' HeadCoach&lt;coachid&gt;.hco file. Keep field order and types so existing files read back
    ''' correctly.
    ''' </summary>
    Private Structure HeadCoach_Type
        ''' <summary>
        ''' Each application names one coach and one team. During multiplayer hiring a losing
        ''' applicant's TeamID is set to 0 in the loaded copy, and from then on 0 means the entry is
        ''' skipped.
        ''' </summary>
        Dim CoachID As Integer
        Dim TeamID As Integer
    End Structure

    ''' <summary>
    ''' Puts the league name in the centre title region, preceded by the league logo only when the
    ''' logo file exists on disk. The right region gets the text returned by GetToday.
    ''' </summary>
    Public Overrides Sub OnLoadEnd(webui As ElectricUI.WebUI, queryStringParams As NameValueCollection)
        Dim sPageTitle As String
        Dim sToday As String

        sPageTitle = League.GetLeagueName()
        If fileExists(League.GetLogoPath() & "assn/" & League.GetLeagueLogoPath()) Then
            webui.setCenterWindowRegion("<img style=vertical-align:middle height=27 src=disk://graphics/logos/assn/" & League.GetLeagueLogoPath & ">" & " " & sPageTitle)
        Else
            webui.setCenterWindowRegion(sPageTitle)
        End If
        sToday = GetToday()
        webui.setRightWindowRegion(sToday)

    End Sub

    Public Overrides Sub JavaScriptContextCreated(webui As ElectricUI.WebUI)
    End Sub
    Public Overrides Sub CloseDown(webui As ElectricUI.WebUI)

    End Sub
    ''' <summary>
    ''' Records the page being left in sLastForm before marking this one active. loadAdvance later
    ''' sets both markers to "NO".
    ''' </summary>
    Public Overrides Sub OnLoadStart(webui As ElectricUI.WebUI, queryStringParams As NameValueCollection)
        sLastForm = sActiveForm
        sActiveForm = "JobSearch"
    End Sub
    Public Overrides Sub QueryUnload(webui As ElectricUI.WebUI, ByRef cancel As Boolean)

    End Sub
    ''' <summary>
    ''' Fixed background image for this page, supplied through ICustomPageBackground.
    ''' </summary>
    Public Overrides Function GetBackgroundURL() As String Implements ElectricUI.ICustomPageBackground.GetBackgroundURL
        Return "app://backgrounds/bg.png"
    End Function

    ''' <summary>
    ''' Returns two flags to the page script. isMP tells whether the league is multiplayer. advance
    ''' is "Y" in single-player leagues or when UserLoaded is 0, and "N" for a coach in a
    ''' multiplayer league. Example: a multiplayer league with UserLoaded = 3 gives isMP = Y and
    ''' advance = N. The user banner is set as a side effect.
    ''' </summary>
    Public Function returnItems(webui As ElectricUI.WebUI, jsonObj As Object)
        Dim dataObj = New Dictionary(Of String, Object)

        If League.IsMPLeague Then
            dataObj.Add("isMP", "Y")
            If UserLoaded = 0 Then
                dataObj.Add("advance", "Y")
            Else
                dataObj.Add("advance", "N")
            End If
        Else
            dataObj.Add("isMP", "N")
            dataObj.Add("advance", "Y")
        End If
        ShowUserBanner("Job Search")

        Return dataObj
    End Function
    ''' <summary>
    ''' Single-player only. With iSelectedTeam 0 and bHire False, HireCoaches skips the user side
    ''' and makes one random pass over the vacancies, so on average about a quarter of the empty
    ''' head coach slots get filled per run. The detail panel is then blanked and vbUpdateJobScreen
    ''' is run in the page to rebuild the lists. In a multiplayer league nothing happens and Nothing
    ''' is returned.
    ''' </summary>
    Public Function loadRun(webui As ElectricUI.WebUI, jsonObj As Object)
        ' run vbHireCoaches
        If Not League.IsMPLeague Then
            iSelectedTeam = 0
            bHire = False
            Call HireCoaches()
            ClearSelected()
            'rebuild the form
            g_webUI.executeJavaScript("vbUpdateJobScreen()")
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Reads the chosen team, level and keep-strategy flag from the page, then routes the
    ''' application by league type. In single-player, a selected team runs HireCoaches with bHire
    ''' False, which accepts or rejects the user and then makes one random vacancy pass. In
    ''' multiplayer with a coach loaded, a high school league hires at once through
    ''' UniverseModeHire, and any other league hands the coach and team to CreateHeadCoachBinary.
    ''' With no coach loaded, HireCoaches settles the stored applications.
    ''' </summary>
    Public Function loadApply(webui As ElectricUI.WebUI, jsonObj As Object)
        ' run vbHireCoaches
        iSelectedTeam = getValueFromJSDataObject(jsonObj, "iTeamChosen", Nothing)
        iSelectedLevel = getValueFromJSDataObject(jsonObj, "iLevelChosen", Nothing)
        bKeepStrat = getValueFromJSDataObject(jsonObj, "keepstrat", Nothing)

        If Not League.IsMPLeague Then
            ' was it just a cancel?
            If iSelectedTeam > 0 Then
                bHire = False
                Call HireCoaches()
                iSelectedTeam = 0
                ClearSelected()
            End If
        Else
            ' League.CoachLoaded above 0 means a coach is applying. At 0 the else branch runs
            ' HireCoaches, whose multiplayer part reads every pending HeadCoach<coachid>.hco
            ' application before the random fill pass.
            If League.CoachLoaded > 0 Then
                If iSelectedTeam > 0 Then
                    ' High school leagues skip the competitive step: UniverseModeHire applies the
                    ' hire with no reputation or academics test and no rival applicants
                    ' considered.
                    If League.GameType = SchoolType.iHighSchool Then
                        Call UniverseModeHire()
                    Else
                        ' Other multiplayer leagues do not hire here. HireCoaches resolves
                        ' applications from HeadCoach<coachid>.hco files later, where rival
                        ' applicants for one team are compared by reputation.
                        CreateHeadCoachBinary(League.CoachLoaded, iSelectedTeam)
                    End If
                End If
            Else
                bHire = False
                Call HireCoaches()
                iSelectedTeam = 0
                ClearSelected()
            End If
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Blanks the selected-school detail panel so no earlier school is shown after an application
    ''' or a run. It writes through g_webUI rather than a page passed in, so it can be called from
    ''' the load functions without one.
    ''' </summary>
    Private Sub ClearSelected()

        g_webUI.html("#teamlogo", "", False)
        g_webUI.html("#teamname", "", False)
        g_webUI.html("#teamprestige", "", False)
        g_webUI.html("#teamlocation", "", False)
        g_webUI.html("#teamconf", "", False)
        g_webUI.html("#teamrec", "", False)
        g_webUI.html("#confrec", "", False)
        g_webUI.html("#teamfacilities", "", False)
        g_webUI.html("#teamacademics", "", False)
    End Sub
    ''' <summary>
    ''' Fills the detail panel for the school clicked in the list and stores its TeamID in
    ''' iSelectedTeam. The prestige shown is current plus historical prestige out of 100, so 34 and
    ''' 41 display as "75 / 100". Facilities and academics are shown through ConvertToLetter.
    ''' </summary>
    Public Function loadUpdateTeam(webui As ElectricUI.WebUI, jsonObj As Object)
        ' show the details of the team that was selected

        iSelectedTeam = getValueFromJSDataObject(jsonObj, "iTeamChosen", Nothing)

        ' Team colours are stored as OLE colour values. FromOle followed by ToHtml turns them into
        ' CSS colour strings, used as the background and text colour of the name label.
        Dim sPrime As String = ColorTranslator.ToHtml(ColorTranslator.FromOle(TeamList.Item(iSelectedTeam).PrimeColor))
        Dim sSecond As String = ColorTranslator.ToHtml(ColorTranslator.FromOle(TeamList.Item(iSelectedTeam).SecondColor))

        With TeamList.Item(iSelectedTeam)
            webui.html("#teamlogo", "<img src=disk://graphics/logos/" & .GetLogoPath() & ">", False)
            webui.html("#teamname", "<div class='ui huge fluid label' style='background-color:" & sPrime & "; color:" & sSecond & "'>" & .GetSchoolName & " " & .GetMascotName & "</div>", False)
            webui.html("#teamprestigeval", "<i class='star icon' style='color:#F5F5F5'></i><div class='content'> Prestige : " & .CurrentPrestige + .HistoricalPrestige & " / 100</div>", False)
            webui.html("#teamlocation", "<i class='compass icon' style='color:#F5F5F5'></i><div class='content'>" & .GetCityName & ", " & .GetState & "</div>", False)

            ' Conference name comes from ConferenceList keyed by the team's ConferenceID.
            webui.html("#teamconf", "<i class='atom icon' style='color:#F5F5F5'></i><div class='content'>" & ConferenceList.Item(.ConferenceID).GetConfName & "</div>", False)
            webui.html("#teamrec", "<i class='hand point right icon' style='color:#F5F5F5'></i><div class='content'> Overall Record : " & .Wins & "-" & .Losses & "</div>", False)
            webui.html("#confrec", "<i class='hand point right outline icon' style='color:#F5F5F5'></i><div class='content'> Conference Record : " & .ConfWins & "-" & .ConfLosses & "</div>", False)
            webui.html("#teamfacilities", "<i class='school icon' style='color:#F5F5F5'></i><div class='content'> Facilities : " & ConvertToLetter(.Facilities) & "</div>", False)
            webui.html("#teamacademics", "<i class='user graduate icon' style='color:#F5F5F5'></i><div class='content'> Academics : " & ConvertToLetter(.Academics) & "</div>", False)
        End With

        Return Nothing
    End Function
    ''' <summary>
    ''' Lists every school whose slot 1 is empty, sorted by school name, with a count line above the
    ''' list. Matching teams are gathered into parallel 1-based arrays of names and TeamIDs and
    ''' sorted. Each row is then rebuilt from TeamList with a logo, a team-link anchor and a
    ''' small-star prestige code.
    ''' </summary>
    Public Function loadVacancies(webui As ElectricUI.WebUI, jsonObj As Object)
        Dim i As Integer, j As Integer
        Dim m As Integer, n As Integer
        Dim sTeamName(363) As String
        Dim iTeamList(363) As Integer
        Dim sTemp As String
        Dim iTemp As Integer
        Dim sMessage As String

        ' Both arrays are cleared across all 363 positions. After the gather loop only positions 1
        ' to j hold data, and only those are read.
        For i = 1 To 363
            sTeamName(i) = ""
            iTeamList(i) = 0
        Next

        j = 0
        For i = 1 To TeamList.Count
            If TeamList.Item(i).GetCoachID(1) = 0 Then
                j = j + 1
                iTeamList(j) = TeamList.Item(i).TeamID
                sTeamName(j) = TeamList.Item(i).GetSchoolName
            End If
        Next i

        ' alphabetize the list
        For m = 1 To j
            ' Bubble sort with j outer passes, each comparing neighbours 1 to j-1 and swapping
            ' name and TeamID together so the two arrays stay aligned. Example: names C, A, B
            ' become A, C, B and then A, B, C in the first pass, and the later passes make no
            ' swaps. It always does about j squared comparisons.
            For n = 1 To j - 1
                If sTeamName(n) > sTeamName(n + 1) Then
                    sTemp = sTeamName(n)
                    sTeamName(n) = sTeamName(n + 1)
                    sTeamName(n + 1) = sTemp
                    iTemp = iTeamList(n)
                    iTeamList(n) = iTeamList(n + 1)
                    iTeamList(n + 1) = iTemp
                End If
            Next n
        Next m

        ' j is the vacancy count. A league with no empty head coach slots shows 0 and an empty
        ' list container.
        sMessage = "There are currently " & j & " head coaching vacancies"

        webui.html("#vaccount", sMessage & "", False)

        sMessage = "<div class='ui inverted list'>"

        For i = 1 To j
            ' Each row looks up TeamList again with the stored TeamID rather than the gather
            ' position, so the sorted order carries through to the output.
            With TeamList.Item(iTeamList(i))
                sMessage = sMessage & "<div class='item'>"
                sMessage = sMessage & "<img class='ui image' style='width:25px; height:25px' src='disk://graphics/logos/" & .GetLogoPath & "'>"
                sMessage = sMessage & "<div class='content'>"
                ' The anchor carries the team's TeamID in a teamID attribute next to the team-link
                ' class. The bracketed prestige is the star markup for current plus historical
                ' prestige.
                sMessage = sMessage & "<div class='header' style='margin-top:5px;'><a teamID = " & .TeamID & " class ='team-link'>" & .GetSchoolName & " " & .GetMascotName & "</a>&nbsp;&nbsp;&nbsp; [PRESTIGE : " & GetPrestigeSmallStarCode(.CurrentPrestige + .HistoricalPrestige) & "]</div>"
                sMessage = sMessage & "</div>"
                sMessage = sMessage & "</div>"
            End With
        Next i
        sMessage = sMessage & "</div>"

        webui.html("#jobopenlist", sMessage & "", False)

        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the header and body HTML of the job table. With GameType 0, each school gets at most
    ''' one offer level, computed from the coach's reputation and skill sum. Other non-association
    ''' types offer the head job at every school except the coach's own. The association type lists
    ''' every school with an empty slot 1. The teamid and level columns hold plain values ahead of
    ''' the displayed ones, and data-sort attributes give numeric sort keys.
    ''' </summary>
    Public Function loadShowJobs(webui As ElectricUI.WebUI, jsonObj As Object)
        Dim ss As New StringBuilder()
        'lable team, conf, position (level), prestige, acad
        Dim i As Integer, j As Integer
        Dim iAmbition As Integer
        Dim iOpen As Integer
        Dim iLevel As Integer
        Dim iLimit As Integer
        Dim sPosition As String
        Dim sSchool As String
        Dim sPrestige As String
        Dim iPrestige As Integer
        Dim iTeam As Integer
        Dim coachHistoryRows As List(Of Dictionary(Of String, Object)) = New List(Of Dictionary(Of String, Object))()
        ' True limits the rows to head coach offers (level 1); False returns every position found.
        Dim bOnlyAvailable As Boolean = getValueFromJSDataObject(jsonObj, "bVal", Nothing)

        ss.Append("<thead>")
        ss.Append("<tr>")
        ss.Append("<th>teamid</th>")
        ss.Append("<th>level</th>")
        ss.Append("<th>Schools</th>")
        ss.Append("<th>Conference</th>")
        ss.Append("<th>Position</th>")
        ss.Append("<th>Prestige</th>")
        ss.Append("<th>Facilities</th>")
        ss.Append("<th>Academics</th>")
        ss.Append("</tr>")
        ss.Append("</thead>")

        ss.Append("<tbody>")

        ' iAmbition is the loaded coach's five skill ratings summed. It is compared with the
        ' assistant thresholds below and with each sitting assistant's own sum. With no coach
        ' loaded it is 0, which meets none of the thresholds.
        If League.CoachLoaded > 0 Then
            With CoachList.Item(League.CoachLoaded)
                iAmbition = .GetOffSkill(1) + .GetDefSkill(1) + .GetDevPlayer(1) + .GetScouting(1) + .GetRecruiting(1)
            End With
        Else
            iAmbition = 0 'if this is run for the commish
        End If

        iTeam = 0
        iOpen = 0
        ' Does the user last coach a team in this league?
        If League.GameType <> SchoolType.iAssoc Then
            If League.GameType = 0 Then
                ' Finds the team the loaded coach held this season by matching his UniqueCID
                ' against CoachHistory rows. If several rows match, the last one read wins; with
                ' none, iTeam stays 0. That team and the coach's current team are never offered.
                coachHistoryRows = g_gameDB.loadDataListSQL("SELECT CoachID, TeamID FROM CoachHistory WHERE Season = " & League.SeasonID & " ORDER BY Season DESC")

                For Each historyRow As Dictionary(Of String, Object) In coachHistoryRows
                    If historyRow.Item("CoachID") = CoachList.Item(League.CoachLoaded).UniqueCID Then
                        iTeam = historyRow.Item("TeamID")
                    End If
                Next historyRow

                For i = 1 To TeamList.Count
                    ' we need to consider if they have coach, if he's a pro, and prestige levels
                    iLevel = 0
                    ' Level 0 means no offer. The head coach tests run first, and the assistant
                    ' search only runs while iLevel is still 0, so a school that offers the head
                    ' job is never also offered as an assistant post.
                    If TeamList.Item(i).TeamID = iTeam Or TeamList.Item(i).TeamID = CoachList.Item(League.CoachLoaded).TeamID Then
                        iLevel = 0 ' user team
                    Else
                        If TeamList.Item(i).GetCoachID(1) = 0 Then
                            ' Head job at a vacant school requires CurrentRep * 1.5 +
                            ' HistoricalRep * 0.95 to reach team prestige minus 8. Example: reps
                            ' of 20 and 30 give 30 + 28.5 = 58.5. A school at 40 + 25 = 65 needs
                            ' 57, so the job is offered.
                            If (CoachList.Item(League.CoachLoaded).CurrentRep * 1.5 + CoachList.Item(League.CoachLoaded).HistoricalRep * 0.95) >= (TeamList.Item(i).CurrentPrestige + TeamList.Item(i).HistoricalPrestige - 8) Then
                                iLevel = 1
                            End If
                        ElseIf TeamList.Item(i).TeamID = CoachList.Item(League.CoachLoaded).AlmaMater And Not CoachList.Item(TeamList.Item(i).GetCoachID(1)).IsHuman Then
                            If CoachList.Item(League.CoachLoaded).CurrentRep * 1.5 + CoachList.Item(League.CoachLoaded).HistoricalRep * 0.95 >= TeamList.Item(i).CurrentPrestige + TeamList.Item(i).HistoricalPrestige - 12 Then
                                If CoachList.Item(TeamList.Item(i).GetCoachID(1)).FireRating <= 5 Then
                                    iLevel = 1
                                End If
                            End If
                        End If
                        If iLevel = 0 Then
                            ' Slots are checked from 4 down to 2, and every qualifying slot
                            ' overwrites iLevel, so the highest-ranking position that qualifies
                            ' wins. Example: prestige 65 and ambition 210 with all three slots
                            ' open. Slot 4 needs 150 (yes), slot 3 needs 200 (yes), slot 2 needs
                            ' 250 (no), so the offer is 2nd Asst.
                            For iPos As Integer = 4 To 2 Step -1
                                ' A filled slot can still be offered when the loaded coach's skill
                                ' sum beats the sitting assistant's sum by more than 10. A sum of
                                ' 180 against 169 qualifies; 179 against 169 does not.
                                If TeamList.Item(i).GetCoachID(iPos) = 0 Then
                                    ' this assistant position is open
                                    If (TeamList.Item(i).CurrentPrestige + TeamList.Item(i).HistoricalPrestige) >= 70 Then
                                        If iPos = 2 Then
                                            If iAmbition >= 275 Then
                                                iLevel = iPos
                                            End If
                                        ElseIf iPos = 3 Then
                                            If iAmbition >= 225 Then
                                                iLevel = iPos
                                            End If
                                        ElseIf iPos = 4 Then
                                            If iAmbition >= 175 Then
                                                iLevel = iPos
                                            End If
                                        End If

                                    ElseIf (TeamList.Item(i).CurrentPrestige + TeamList.Item(i).HistoricalPrestige) >= 60 Then
                                        If iPos = 2 Then
                                            If iAmbition >= 250 Then
                                                iLevel = iPos
                                            End If
                                        ElseIf iPos = 3 Then
                                            If iAmbition >= 200 Then
                                                iLevel = iPos
                                            End If
                                        ElseIf iPos = 4 Then
                                            If iAmbition >= 150 Then
                                                iLevel = iPos
                                            End If
                                        End If
                                    ElseIf (TeamList.Item(i).CurrentPrestige + TeamList.Item(i).HistoricalPrestige) >= 45 Then
                                        If iPos = 2 Then
                                            If iAmbition >= 225 Then
                                                iLevel = iPos
                                            End If
                                        ElseIf iPos = 3 Then
                                            If iAmbition >= 175 Then
                                                iLevel = iPos
                                            End If
                                        ElseIf iPos = 4 Then
                                            If iAmbition >= 150 Then
                                                iLevel = iPos
                                            End If
                                        End If
                                    ElseIf (TeamList.Item(i).CurrentPrestige + TeamList.Item(i).HistoricalPrestige) >= 30 Then
                                        If iPos = 2 Then
                                            If iAmbition >= 200 Then
                                                iLevel = iPos
                                            End If
                                        ElseIf iPos = 3 Then
                                            If iAmbition >= 150 Then
                                                iLevel = iPos
                                            End If
                                        ElseIf iPos = 4 Then
                                            If iAmbition >= 130 Then
                                                iLevel = iPos
                                            End If
                                        End If
                                    ElseIf (TeamList.Item(i).CurrentPrestige + TeamList.Item(i).HistoricalPrestige) >= 15 Then
                                        If iPos = 2 Then
                                            If iAmbition >= 165 Then
                                                iLevel = iPos
                                            End If
                                        ElseIf iPos = 3 Then
                                            If iAmbition >= 130 Then
                                                iLevel = iPos
                                            End If
                                        ElseIf iPos = 4 Then
                                            If iAmbition >= 125 Then
                                                iLevel = iPos
                                            End If
                                        End If
                                    Else
                                        If iPos = 2 Then
                                            If iAmbition >= 125 Then
                                                iLevel = iPos
                                            End If
                                        ElseIf iPos = 3 Then
                                            If iAmbition >= 115 Then
                                                iLevel = iPos
                                            End If
                                        ElseIf iPos = 4 Then
                                            If iAmbition >= 100 Then
                                                iLevel = iPos
                                            End If
                                        End If
                                    End If
                                ElseIf iAmbition > CoachList.Item(TeamList.Item(i).GetCoachID(iPos)).GetOffSkill(1) + CoachList.Item(TeamList.Item(i).GetCoachID(iPos)).GetDefSkill(1) + CoachList.Item(TeamList.Item(i).GetCoachID(iPos)).GetDevPlayer(1) + CoachList.Item(TeamList.Item(i).GetCoachID(iPos)).GetScouting(1) + CoachList.Item(TeamList.Item(i).GetCoachID(iPos)).GetRecruiting(1) + 10 Then
                                    ' this assistant is clearly less skilled, we can take his job.
                                    iLevel = iPos
                                End If
                            Next iPos
                        End If
                    End If
                    ' sPosition turns levels 1 to 4 into the Position text. That column's
                    ' data-sort is the level number, so ascending sort puts head coach offers
                    ' first.
                    sPosition = ""
                    If iLevel > 0 Then
                        iOpen += 1

                        If iLevel = 1 Then sPosition = "Head Coach"
                        If iLevel = 2 Then sPosition = "1st Asst."
                        If iLevel = 3 Then sPosition = "2nd Asst."
                        If iLevel = 4 Then sPosition = "3rd Asst."

                        sSchool = TeamList.Item(i).GetSchoolName
                        ' A red PROBATION tag is added after the name when NoScholYearsLeft or
                        ' NoTournYearsLeft is above 0.
                        If TeamList.Item(i).NoScholYearsLeft > 0 Or TeamList.Item(i).NoTournYearsLeft > 0 Then
                            sSchool = sSchool & " <font color=#FF0000>(PROBATION)</font>"
                        End If

                        ' sPrestige is the star markup shown to the user and iPrestige the raw
                        ' total used as the data-sort key, so the column sorts by number rather
                        ' than by markup.
                        sPrestige = GetPrestigeSmallStarCode(TeamList.Item(i).CurrentPrestige + TeamList.Item(i).HistoricalPrestige)
                        iPrestige = TeamList.Item(i).CurrentPrestige + TeamList.Item(i).HistoricalPrestige
                        ' With the filter on, only level 1 rows are appended; assistant offers are
                        ' left out rather than shown at another level.
                        If bOnlyAvailable Then
                            If iLevel = 1 Then
                                ss.Append("<tr><td>" & TeamList.Item(i).TeamID & "</td><td>" & iLevel & "</font></td><td>" & sSchool & "</td><td>" & ConferenceList.Item(TeamList.Item(i).ConferenceID).GetConfName & "</td><td data-sort=" & iLevel & ">" & sPosition & "</td><td data-sort=" & iPrestige & ">" & sPrestige & "</td><td data-sort=" & TeamList.Item(i).Facilities & ">" & ConvertToLetter(TeamList.Item(i).Facilities) & "</td><td data-sort=" & TeamList.Item(i).Academics & ">" & ConvertToLetter(TeamList.Item(i).Academics) & "</td></tr>")
                            End If
                        Else
                            ss.Append("<tr><td>" & TeamList.Item(i).TeamID & "</td><td>" & iLevel & "</font></td><td>" & sSchool & "</td><td>" & ConferenceList.Item(TeamList.Item(i).ConferenceID).GetConfName & "</td><td data-sort=" & iLevel & ">" & sPosition & "</td><td data-sort=" & iPrestige & ">" & sPrestige & "</td><td data-sort=" & TeamList.Item(i).Facilities & ">" & ConvertToLetter(TeamList.Item(i).Facilities) & "</td><td data-sort=" & TeamList.Item(i).Academics & ">" & ConvertToLetter(TeamList.Item(i).Academics) & "</td></tr>")
                        End If
                    End If

                Next i
            Else
                ' no, so this guy is head coach of any team he's coaching on
                For i = 1 To TeamList.Count
                    ' In this branch the commissioner (UserLoaded 0) gets no rows, and the coach's
                    ' current team is the only school excluded. Every other school is offered as
                    ' head coach, whether its slot 1 is filled or not.
                    iLevel = 0
                    If UserLoaded = 0 Then
                        iLevel = 0
                    ElseIf TeamList.Item(i).TeamID = CoachList.Item(League.CoachLoaded).TeamID Then
                        iLevel = 0
                    Else
                        iLevel = 1
                    End If
                    sPosition = ""
                    If iLevel > 0 Then
                        iOpen += 1

                        sPosition = "Head Coach"

                        sSchool = TeamList.Item(i).GetSchoolName
                        If TeamList.Item(i).NoScholYearsLeft > 0 Or TeamList.Item(i).NoTournYearsLeft > 0 Then
                            sSchool = sSchool & " <font color=#FF0000>(PROBATION)</font>"
                        End If

                        sPrestige = GetPrestigeSmallStarCode(TeamList.Item(i).CurrentPrestige + TeamList.Item(i).HistoricalPrestige)
                        iPrestige = TeamList.Item(i).CurrentPrestige + TeamList.Item(i).HistoricalPrestige
                        ' iLevel is only 0 or 1 in this branch, so both paths here append the same
                        ' rows.
                        If bOnlyAvailable Then
                            If iLevel = 1 Then
                                ss.Append("<tr><td>" & TeamList.Item(i).TeamID & "</td><td>" & iLevel & "</font></td><td>" & sSchool & "</td><td>" & ConferenceList.Item(TeamList.Item(i).ConferenceID).GetConfName & "</td><td data-sort=" & iLevel & ">" & sPosition & "</td><td data-sort=" & iPrestige & ">" & sPrestige & "</td><td data-sort=" & TeamList.Item(i).Facilities & ">" & ConvertToLetter(TeamList.Item(i).Facilities) & "</td><td data-sort=" & TeamList.Item(i).Academics & ">" & ConvertToLetter(TeamList.Item(i).Academics) & "</td></tr>")
                            End If
                        Else
                            ss.Append("<tr><td>" & TeamList.Item(i).TeamID & "</td><td>" & iLevel & "</font></td><td>" & sSchool & "</td><td>" & ConferenceList.Item(TeamList.Item(i).ConferenceID).GetConfName & "</td><td data-sort=" & iLevel & ">" & sPosition & "</td><td data-sort=" & iPrestige & ">" & sPrestige & "</td><td data-sort=" & TeamList.Item(i).Facilities & ">" & ConvertToLetter(TeamList.Item(i).Facilities) & "</td><td data-sort=" & TeamList.Item(i).Academics & ">" & ConvertToLetter(TeamList.Item(i).Academics) & "</td></tr>")
                        End If

                    End If

                Next i

            End If
        Else
            ' franchise mode...
            For i = 1 To TeamList.Count
                ' Association listing: bOpen marks teams whose slot 1 is empty and iOpen counts
                ' them. There is no reputation test, so every vacancy is listed as Head Coach with
                ' level 1.
                If TeamList.Item(i).GetCoachID(1) = 0 Then
                    bOpen(i) = True
                    iOpen = iOpen + 1
                Else
                    bOpen(i) = False
                End If
            Next i
            ' we have to generate the list
            If iOpen > 0 Then
                iLimit = 0
                For i = 1 To TeamList.Count
                    If bOpen(i) Then
                        iLimit = iLimit + 1

                        sPrestige = GetPrestigeSmallStarCode(TeamList.Item(i).CurrentPrestige + TeamList.Item(i).HistoricalPrestige)
                        iPrestige = TeamList.Item(i).CurrentPrestige + TeamList.Item(i).HistoricalPrestige

                        ' The school name goes in without the PROBATION tag used in the other
                        ' branches.
                        ss.Append("<tr><td>" & TeamList.Item(i).TeamID & "</td><td>1</font></td><td>" & TeamList.Item(i).GetSchoolName & "</td><td>" & ConferenceList.Item(TeamList.Item(i).ConferenceID).GetConfName & "</td><td data-sort=1>Head Coach</td><td data-sort=" & iPrestige & ">" & sPrestige & "</td><td data-sort=" & TeamList.Item(i).Facilities & ">" & ConvertToLetter(TeamList.Item(i).Facilities) & "</td><td data-sort=" & TeamList.Item(i).Academics & ">" & ConvertToLetter(TeamList.Item(i).Academics) & "</td></tr>")
                    End If
                Next i
            End If
        End If

        ss.Append("</tbody>")

        Return ss.ToString
    End Function

    ''' <summary>
    ''' Ends the head coach hiring phase. HireCoaches runs with no selection and bHire True, so
    ''' vacancies are filled by repeated passes until none remain or a pass hires no one; in
    ''' multiplayer, pending applications are settled first. Player ratings are then recalculated,
    ''' recruiting is initialised and staff-hiring emails are sent. Finally the user goes to the
    ''' next page with the back stack emptied.
    ''' </summary>
    Public Function loadAdvance(webui As ElectricUI.WebUI, jsonObj As Object)
        Dim Recruiting As New CRecruiting()
        Dim sMailSubject As String
        Dim sMailMessage As String
        Dim parameters As New List(Of insertParameterSQLite)
        Dim sSql As String
        Dim i As Integer

        ' hire the coaches, then rate the players of the teams
        iSelectedTeam = 0
        bHire = True
        Call HireCoaches() ' do all logic here instead

        ' Single-player recalculates ratings only for human-owned teams, while multiplayer
        ' recalculates every team. The TeamID is passed as both arguments of RatePlayers.
        If Not League.IsMPLeague Then
            For i = 1 To TeamList.Count
                If TeamList.Item(i).HumanOwned Then
                    Call RatePlayers(TeamList.Item(i).TeamID, TeamList.Item(i).TeamID)
                End If
            Next i
        Else
            For i = 1 To TeamList.Count
                Call RatePlayers(TeamList.Item(i).TeamID, TeamList.Item(i).TeamID)
            Next i
        End If

        ' Called after hiring and rating have finished, so recruiting starts from the staffs and
        ' ratings those steps left.
        Recruiting.InitializeRecruiting(True)

        ' Each human coach gets a staff hiring email dated day 351. Employed coaches' mail is
        ' signed with their school's name; unemployed coaches get the same text unsigned. The
        ' email sound plays only for the coach loaded in this session.
        For i = 1 To CoachList.Count
            If CoachList.Item(i).IsHuman Then
                If CoachList.Item(i).TeamID > 0 Then
                    sMailMessage = "Coach - now is the time to make sure coaching staffs are set for the upcoming season. By clicking the advance link in the left side menu you will be taken to a screen that will let head coaches bid for any assistant coaches. Remember you must have a vacancy on your staff to hire a new assistant so you may want to visit your staff page to see if you have spots to fill or to fire coaches in order to create positions. If you do not wish to change your assistants simply click the <b>Advance</b> button once you reach the hiring screen to progress in the offseason.<br><br><br>Athletic Director<br>" & TeamList.Item(CoachList.Item(i).TeamID).GetSchoolName
                Else
                    sMailMessage = "Coach - now is the time to make sure coaching staffs are set for the upcoming season. By clicking the advance link in the left side menu you will be taken to a screen that will let head coaches bid for any assistant coaches. Remember you must have a vacancy on your staff to hire a new assistant so you may want to visit your staff page to see if you have spots to fill or to fire coaches in order to create positions. If you do not wish to change your assistants simply click the <b>Advance</b> button once you reach the hiring screen to progress in the offseason."
                End If

                parameters = New List(Of insertParameterSQLite)
                parameters.Add(New insertParameterSQLite With {.name = "@From", .value = "Athletic Director"})
                parameters.Add(New insertParameterSQLite With {.name = "@Subject", .value = "Staff Hiring"})
                parameters.Add(New insertParameterSQLite With {.name = "@Message", .value = sMailMessage})
                parameters.Add(New insertParameterSQLite With {.name = "@Day", .value = 351})
                parameters.Add(New insertParameterSQLite With {.name = "@CoachID", .value = CoachList.Item(i).CoachID})
                parameters.Add(New insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
                parameters.Add(New insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
                parameters.Add(New insertParameterSQLite With {.name = "@Read", .value = 0})
                parameters.Add(New insertParameterSQLite With {.name = "@Player", .value = 0})
                parameters.Add(New insertParameterSQLite With {.name = "@TeamID", .value = CoachList.Item(i).TeamID})
                parameters.Add(New insertParameterSQLite With {.name = "@Type", .value = "asstcoachhire"})

                sSql = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
                ' The row goes into the recipient coach's own database from g_ownerDB, keyed by
                ' CoachID, not into the shared game database.
                g_ownerDB(CoachList.Item(i).CoachID).preparedInsert(sSql, parameters, Nothing)

                If CoachList.Item(i).CoachID = League.CoachLoaded Then
                    PlayNonLoopSound("app\sound\email.wav")
                End If
            End If
        Next i

        ' One more notice goes to the commissioner's database. CoachID and TeamID are 0 because it
        ' is not addressed to a coach.
        sMailMessage = "Now is the time when assistant coaches are allowed to be hired. To continue to this phase click the advance link in the left side menu."

        parameters = New List(Of insertParameterSQLite)
        parameters.Add(New insertParameterSQLite With {.name = "@From", .value = "DDS:CB 2024 Developer"})
        parameters.Add(New insertParameterSQLite With {.name = "@Subject", .value = "Asst. Coach Hiring"})
        parameters.Add(New insertParameterSQLite With {.name = "@Message", .value = sMailMessage})
        parameters.Add(New insertParameterSQLite With {.name = "@Day", .value = 351})
        parameters.Add(New insertParameterSQLite With {.name = "@CoachID", .value = 0})
        parameters.Add(New insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
        parameters.Add(New insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
        parameters.Add(New insertParameterSQLite With {.name = "@Read", .value = 0})
        parameters.Add(New insertParameterSQLite With {.name = "@Player", .value = 0})
        parameters.Add(New insertParameterSQLite With {.name = "@TeamID", .value = 0})
        parameters.Add(New insertParameterSQLite With {.name = "@Type", .value = "asstcoachhire"})

        sSql = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
        g_commishDB.preparedInsert(sSql, parameters, Nothing)

        ' After advancing, the back stack is emptied and both form markers are set. sLastForm is
        ' assigned after sActiveForm, so it also ends as "NO" rather than naming this page.
        EmptyBackStack = True

        sActiveForm = "NO"
        sLastForm = sActiveForm

        ' A coach with a team goes to the dashboard, a coach without one to the office page, and
        ' UserLoaded 0 to the commissioner office. A negative value matches no branch, so no
        ' navigation happens.
        If UserLoaded > 0 Then
            ' if we are coaching a team then load up here
            If CoachList.Item(UserLoaded).TeamID > 0 Then
                webui.GoToPage("html/dashboard.html", True)
            Else
                webui.GoToPage("html/office.html", True)
            End If
        ElseIf UserLoaded = 0 Then
            webui.GoToPage("html/commishoffice.html", True)
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Settles hires, then fills vacancies with computer coaches. First it handles the
    ''' single-player user's application when iSelectedTeam is above 0, or in multiplayer every
    ''' HeadCoach&lt;coachid&gt;.hco application. Then one or more passes assign a non-human coach
    ''' to each empty slot 1. Each hire updates both sides, the coach's TeamID and the team's coach
    ''' slot, and a user-side hire recomputes HumanOwned on the team left behind.
    ''' </summary>
    Private Sub HireCoaches()
        ' NOTE : this should not do any rated player assignments, it is just to hire the coaches.
        ' It inserts the medianews and emails for the parties that need to be notified.
        Dim i As Integer, j As Integer, k As Integer, m As Integer
        Dim iX As Integer, iTemp As Integer
        Dim iPriorCoach As Integer, iPriorTeam As Integer
        Dim bFound As Boolean, bFirstHire As Boolean
        Dim bDone As Boolean
        Dim iPrestige As Integer
        Dim iTarget As Integer
        Dim iLosses As Integer
        Dim sMailSubject As String
        Dim sMailMessage As String
        Dim HeadCoach(363) As HeadCoach_Type
        Dim iTotalHC As Integer, iID As Integer
        Dim iSkill As Integer

        Dim parameters As New List(Of insertParameterSQLite)
        Dim dtResults, dateList As New List(Of Dictionary(Of String, Object))
        Dim sSql As String
        Dim sMessage As String
        Dim value As Object
        Dim iCoachID As Integer
        Dim sFilter As String

        If Not League.IsMPLeague Then
            ' the user picks the team and level from the screen
            If iSelectedTeam > 0 Then

                ' bHire starts accepted and is cleared by the reputation or academics checks. The
                ' result also sets the computer fill mode below: an accepted application leads to
                ' full fill passes, a rejection to a single random pass.
                bHire = True
                ' Only GameType 0 applies the checks; every other game type accepts the
                ' application outright.
                If League.GameType = 0 Then

                    ' The weighted reputation must reach prestige minus 12, but assistant levels
                    ' (above 1) skip that test. The academics gates apply to both: schools at 10
                    ' or more need the coach's Academics at 4 or more, 7 to 9 need 3 or more, and
                    ' below 7 there is no requirement. Example: a weighted reputation of 50 fails
                    ' a head job at prestige 70 (which needs 58), yet an assistant post there
                    ' passes if academics allow.
                    If CoachList.Item(League.CoachLoaded).CurrentRep * 1.5 + CoachList.Item(League.CoachLoaded).HistoricalRep * 0.95 >= TeamList.Item(iSelectedTeam).CurrentPrestige + TeamList.Item(iSelectedTeam).HistoricalPrestige - 12 Or iSelectedLevel > 1 Then
                        If TeamList.Item(iSelectedTeam).Academics >= 10 Then
                            If CoachList.Item(League.CoachLoaded).Academics < 4 Then
                                bHire = False
                            End If
                        ElseIf TeamList.Item(iSelectedTeam).Academics >= 7 Then
                            If CoachList.Item(League.CoachLoaded).Academics < 3 Then
                                bHire = False
                            End If
                        End If
                    Else
                        bHire = False
                    End If
                Else
                    bHire = True
                End If

                If bHire Then
                    ' Only head coach hires get a MediaNews story (StoryType 6, StoryValue 50)
                    ' dated League.GameDate; assistant hires only send the welcome email.
                    If iSelectedLevel = 1 Then
                        ' set up a medianews for this
                        parameters = New List(Of insertParameterSQLite)
                        parameters.Add(New insertParameterSQLite With {.name = "@Day", .value = League.GameDate})
                        parameters.Add(New insertParameterSQLite With {.name = "@StoryType", .value = 6})
                        parameters.Add(New insertParameterSQLite With {.name = "@Title", .value = CoachList.Item(League.CoachLoaded).GetFirstName() & " " & CoachList.Item(League.CoachLoaded).GetLastName() & " - HC - " & TeamList.Item(iSelectedTeam).GetSchoolName()})
                        parameters.Add(New insertParameterSQLite With {.name = "@Story", .value = CoachList.Item(League.CoachLoaded).GetFirstName() & " " & CoachList.Item(League.CoachLoaded).GetLastName() & " has been hired as head coach of " & TeamList.Item(iSelectedTeam).GetSchoolName()})
                        parameters.Add(New insertParameterSQLite With {.name = "@RefID", .value = CoachList.Item(League.CoachLoaded).CoachID})
                        parameters.Add(New insertParameterSQLite With {.name = "@MainTeam", .value = TeamList.Item(iSelectedTeam).TeamID})
                        parameters.Add(New insertParameterSQLite With {.name = "@Conf", .value = TeamList.Item(iSelectedTeam).ConferenceID})
                        parameters.Add(New insertParameterSQLite With {.name = "@Conf2", .value = TeamList.Item(iSelectedTeam).ConferenceID})
                        parameters.Add(New insertParameterSQLite With {.name = "@StoryValue", .value = 50})
                        parameters.Add(New insertParameterSQLite With {.name = "@PersonType", .value = "C"})
                        sSql = "INSERT INTO MediaNews (Day, StoryType, Title, Story, RefID, MainTeam, Conf, Conf2, StoryValue, PersonType) VALUES (@Day, @StoryType, @Title, @Story, @RefID, @MainTeam, @Conf, @Conf2, @StoryValue, @PersonType)"
                        g_gameDB.preparedInsert(sSql, parameters, Nothing)
                    End If
                    ' The welcome email is built before the coach's TeamID changes, so its TeamID
                    ' column holds his previous team, or 0 if he had none.
                    sMailMessage = "Coach - welcome to our school! We're very excited to have you on our staff and look forward to a great season!<br><br><br>Athletic Director<br>" & TeamList.Item(iSelectedTeam).GetSchoolName
                    parameters = New List(Of insertParameterSQLite)
                    parameters.Add(New insertParameterSQLite With {.name = "@From", .value = TeamList.Item(iSelectedTeam).GetSchoolName & " A.D."})
                    parameters.Add(New insertParameterSQLite With {.name = "@Subject", .value = "Welcome Coach!"})
                    parameters.Add(New insertParameterSQLite With {.name = "@Message", .value = sMailMessage})
                    parameters.Add(New insertParameterSQLite With {.name = "@Day", .value = 344})
                    parameters.Add(New insertParameterSQLite With {.name = "@CoachID", .value = CoachList.Item(League.CoachLoaded).CoachID})
                    parameters.Add(New insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
                    parameters.Add(New insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
                    parameters.Add(New insertParameterSQLite With {.name = "@Read", .value = 0})
                    parameters.Add(New insertParameterSQLite With {.name = "@Player", .value = 0})
                    parameters.Add(New insertParameterSQLite With {.name = "@TeamID", .value = CoachList.Item(League.CoachLoaded).TeamID})
                    parameters.Add(New insertParameterSQLite With {.name = "@Type", .value = "jobaccept"})
                    sSql = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
                    g_ownerDB(CoachList.Item(League.CoachLoaded).CoachID).preparedInsert(sSql, parameters, Nothing)
                    ' Compares the coach's CoachID with League.CoachLoaded, the key used to fetch
                    ' him. When they match, the sound plays and League.TeamLoaded moves to the new
                    ' team.
                    If CoachList.Item(League.CoachLoaded).CoachID = League.CoachLoaded Then
                        PlayNonLoopSound("app\sound\email.wav")
                        League.TeamLoaded = iSelectedTeam
                    End If

                    ' A coach already in the chosen slot is put out of work with his TeamID and
                    ' contract cleared. His slot on the team is not cleared here because
                    ' SetCoachID below overwrites it.
                    iPriorCoach = 0
                    If TeamList.Item(iSelectedTeam).GetCoachID(iSelectedLevel) > 0 Then
                        iPriorCoach = TeamList.Item(iSelectedTeam).GetCoachID(iSelectedLevel)
                        CoachList.Item(iPriorCoach).TeamID = 0
                        CoachList.Item(iPriorCoach).ContractPerYear = 0
                        CoachList.Item(iPriorCoach).ContractYears = 0
                    End If

                    ' show that the coach has been hired at the selected team
                    Call ShowHired(iSelectedTeam, iSelectedLevel)

                    ' iPriorTeam has to be read before TeamID is overwritten; it is the source for
                    ' the strategy copy and the team whose slots get released.
                    iPriorTeam = CoachList.Item(League.CoachLoaded).TeamID
                    CoachList.Item(League.CoachLoaded).TeamID = iSelectedTeam
                    TeamList.Item(iSelectedTeam).SetCoachID(League.CoachLoaded, iSelectedLevel)
                    ' iSkill is the five skill ratings summed. Salaries are that sum times a rate
                    ' for the prestige band, floored to whole thousands, plus a random amount in
                    ' whole thousands.
                    iSkill = CoachList.Item(League.CoachLoaded).GetOffSkill(1) + CoachList.Item(League.CoachLoaded).GetDefSkill(1) + CoachList.Item(League.CoachLoaded).GetRecruiting(1) + CoachList.Item(League.CoachLoaded).GetScouting(1) + CoachList.Item(League.CoachLoaded).GetDevPlayer(1)
                    If iSelectedLevel = 1 Then
                        If TeamList.Item(iSelectedTeam).CurrentPrestige + TeamList.Item(iSelectedTeam).HistoricalPrestige >= 80 Then
                            ' Example at 80+ prestige with iSkill 300: Int(300 * 3375 / 1000) =
                            ' 1012, so the base is 1,012,000. Int(Rnd() * 50000) - 10000 lies in
                            ' -10000 to 39999, and Int, which floors, turns the division into -10
                            ' to 39, giving -10,000 to 39,000. The salary therefore lands between
                            ' 1,002,000 and 1,051,000.
                            CoachList.Item(League.CoachLoaded).ContractPerYear = Int(iSkill * 3375 / 1000) * 1000 + (Int((Int(Rnd() * 50000) - 10000) / 1000) * 1000)
                        ElseIf TeamList.Item(iSelectedTeam).CurrentPrestige + TeamList.Item(iSelectedTeam).HistoricalPrestige >= 70 Then
                            CoachList.Item(League.CoachLoaded).ContractPerYear = Int(iSkill * 2500 / 1000) * 1000 + (Int((Int(Rnd() * 30000) - 5000) / 1000) * 1000)
                        ElseIf TeamList.Item(iSelectedTeam).CurrentPrestige + TeamList.Item(iSelectedTeam).HistoricalPrestige >= 60 Then
                            CoachList.Item(League.CoachLoaded).ContractPerYear = Int(iSkill * 1900 / 1000) * 1000 + (Int((Int(Rnd() * 17500) - 4000) / 1000) * 1000)
                        ElseIf TeamList.Item(iSelectedTeam).CurrentPrestige + TeamList.Item(iSelectedTeam).HistoricalPrestige >= 50 Then
                            CoachList.Item(League.CoachLoaded).ContractPerYear = Int(iSkill * 1250 / 1000) * 1000 + (Int((Int(Rnd() * 14000) - 3000) / 1000) * 1000)
                        ElseIf TeamList.Item(iSelectedTeam).CurrentPrestige + TeamList.Item(iSelectedTeam).HistoricalPrestige >= 35 Then
                            CoachList.Item(League.CoachLoaded).ContractPerYear = Int(iSkill * 800 / 1000) * 1000 + (Int((Int(Rnd() * 10000) - 2000) / 1000) * 1000)
                        ElseIf TeamList.Item(iSelectedTeam).CurrentPrestige + TeamList.Item(iSelectedTeam).HistoricalPrestige >= 20 Then
                            CoachList.Item(League.CoachLoaded).ContractPerYear = Int(iSkill * 600 / 1000) * 1000 + (Int((Int(Rnd() * 10000) - 2000) / 1000) * 1000)
                        Else
                            CoachList.Item(League.CoachLoaded).ContractPerYear = Int(iSkill * 400 / 1000) * 1000 + (Int((Int(Rnd() * 10000) - 2000) / 1000) * 1000)
                        End If

                        ' Head coach contracts run RandomRange(4, 5) years, with FireRating reset
                        ' to 10 and Level set to 1 to record the position taken.
                        CoachList.Item(League.CoachLoaded).ContractYears = RandomRange(4, 5)
                        CoachList.Item(League.CoachLoaded).FireRating = 10
                        CoachList.Item(League.CoachLoaded).Level = 1

                        ' if they keep the staff then the strategy needs to be kept too
                        If bKeepStrat Then
                            ' Strategy is copied from iPriorTeam, the team the coach just left: 10
                            ' offense and 10 defense sets, 20 practice sets and five offensive
                            ' options.
                            For i = 1 To 10
                                TeamList.Item(iSelectedTeam).SetOffenseSets(TeamList.Item(iPriorTeam).GetOffenseSets(i), i)
                                TeamList.Item(iSelectedTeam).SetDefenseSets(TeamList.Item(iPriorTeam).GetDefenseSets(i), i)
                            Next i
                            For i = 1 To 20
                                TeamList.Item(iSelectedTeam).SetPracticeSet(TeamList.Item(iPriorTeam).GetPracticeSet(i), i)
                            Next i
                            TeamList.Item(iSelectedTeam).PressOpt = TeamList.Item(iPriorTeam).PressOpt
                            TeamList.Item(iSelectedTeam).TransOff = TeamList.Item(iPriorTeam).TransOff
                            TeamList.Item(iSelectedTeam).NormalOff = TeamList.Item(iPriorTeam).NormalOff
                            TeamList.Item(iSelectedTeam).OffFocus = TeamList.Item(iPriorTeam).OffFocus
                            TeamList.Item(iSelectedTeam).OffPace = TeamList.Item(iPriorTeam).OffPace
                        End If
                    ElseIf iSelectedLevel = 2 Then
                        ' 1st assistants
                        If TeamList.Item(iSelectedTeam).CurrentPrestige + TeamList.Item(iSelectedTeam).HistoricalPrestige >= 80 Then
                            ' First assistants get a rate of 500 at 80+ prestige with a random
                            ' part of -2,000 to 7,000, or 350 otherwise with -2,000 to 3,000.
                            ' Int(Rnd() * 4) + 2 gives 2 to 5 contract years.
                            CoachList.Item(League.CoachLoaded).ContractPerYear = Int(iSkill * 500 / 1000) * 1000 + (Int((Int(Rnd() * 10000) - 2000) / 1000) * 1000)
                        Else
                            CoachList.Item(League.CoachLoaded).ContractPerYear = Int(iSkill * 350 / 1000) * 1000 + (Int((Int(Rnd() * 6000) - 2000) / 1000) * 1000)
                        End If
                        CoachList.Item(League.CoachLoaded).ContractYears = Int(Rnd() * 4) + 2
                        CoachList.Item(League.CoachLoaded).FireRating = 10
                        CoachList.Item(League.CoachLoaded).Level = 2
                    ElseIf iSelectedLevel = 3 Then
                        'next ones down on chart
                        CoachList.Item(League.CoachLoaded).ContractPerYear = Int(iSkill * 250 / 1000) * 1000 + (Int((Int(Rnd() * 10000) - 2000) / 1000) * 1000)
                        ' Second assistants are paid a flat 250 per skill point at any prestige,
                        ' plus -2,000 to 7,000; iSkill 200 gives a 50,000 base.
                        CoachList.Item(League.CoachLoaded).ContractYears = Int(Rnd() * 4) + 2
                        CoachList.Item(League.CoachLoaded).FireRating = 10
                        CoachList.Item(League.CoachLoaded).Level = 3
                    ElseIf iSelectedLevel = 4 Then
                        'next ones down on chart
                        CoachList.Item(League.CoachLoaded).ContractPerYear = Int(iSkill * 100 / 1000) * 1000 + (Int((Int(Rnd() * 10000) - 2000) / 1000) * 1000)
                        ' Third assistants are paid 100 per skill point, so iSkill 200 gives a
                        ' 20,000 base before the random part, with 2 to 5 contract years.
                        CoachList.Item(League.CoachLoaded).ContractYears = Int(Rnd() * 4) + 2
                        CoachList.Item(League.CoachLoaded).FireRating = 10
                        CoachList.Item(League.CoachLoaded).Level = 4
                    End If
                    ' release user from anything he might have been coaching
                    If iPriorTeam > 0 Then
                        For j = 1 To 4
                            If TeamList.Item(iPriorTeam).GetCoachID(j) = League.CoachLoaded Then
                                TeamList.Item(iPriorTeam).SetCoachID(0, j)
                            End If
                        Next j
                        TeamList.Item(iPriorTeam).HumanOwned = False
                        For j = 1 To 4
                            If TeamList.Item(iPriorTeam).GetCoachID(j) > 0 Then
                                If CoachList.Item(TeamList.Item(iPriorTeam).GetCoachID(j)).IsHuman Then
                                    TeamList.Item(iPriorTeam).HumanOwned = True
                                End If
                            End If
                        Next j
                    End If
                    TeamList.Item(iSelectedTeam).HumanOwned = True

                Else
                    ' the school rejects the application
                    sMailMessage = "Coach - thank you for inquiring about our coaching vacancy. At the current time we have some other candidates in mind but I thank you for your interest and good luck elsewhere.<br><br><br>Athletic Director<br>" & TeamList.Item(iSelectedTeam).GetSchoolName
                    ' A rejected application only sends mail and changes no coach or team data.
                    ' bHire stays False, so the fill below makes a single random pass.
                    parameters = New List(Of insertParameterSQLite)
                    parameters.Add(New insertParameterSQLite With {.name = "@From", .value = TeamList.Item(iSelectedTeam).GetSchoolName & " A.D."})
                    parameters.Add(New insertParameterSQLite With {.name = "@Subject", .value = "Job Inquiry"})
                    parameters.Add(New insertParameterSQLite With {.name = "@Message", .value = sMailMessage})
                    parameters.Add(New insertParameterSQLite With {.name = "@Day", .value = 344})
                    parameters.Add(New insertParameterSQLite With {.name = "@CoachID", .value = CoachList.Item(League.CoachLoaded).CoachID})
                    parameters.Add(New insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
                    parameters.Add(New insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
                    parameters.Add(New insertParameterSQLite With {.name = "@Read", .value = 0})
                    parameters.Add(New insertParameterSQLite With {.name = "@Player", .value = 0})
                    parameters.Add(New insertParameterSQLite With {.name = "@TeamID", .value = CoachList.Item(League.CoachLoaded).TeamID})
                    parameters.Add(New insertParameterSQLite With {.name = "@Type", .value = "jobrejection"})
                    sSql = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
                    g_ownerDB(CoachList.Item(League.CoachLoaded).CoachID).preparedInsert(sSql, parameters, Nothing)
                    If CoachList.Item(League.CoachLoaded).CoachID = League.CoachLoaded Then
                        PlayNonLoopSound("app\sound\email.wav")
                    End If
                End If
            End If
        Else
            ' search all "HeadCoach<coachid>.hco" files. If they exist the coach
            ' has applied as a head coach and we will need to use them.
            iTotalHC = 0
            ' The path of each coach's application file is built from the application directory,
            ' the league save name and the CoachID. A file that is found is read into the next
            ' HeadCoach entry and deleted, so one run consumes it. iTotalHC counts the entries,
            ' and the array has room for 363.
            For i = 1 To CoachList.Count
                iCoachID = CoachList.Item(i).CoachID
                sFilter = My.Application.Info.DirectoryPath & "\app\disk\Multiplayer\" & League.GetSaveName & "\HeadCoach" & iCoachID & ".hco"
                If Dir(sFilter, FileAttribute.Normal) <> "" Then
                    iTotalHC = iTotalHC + 1
                    FileOpen(1, sFilter, OpenMode.Binary, OpenAccess.Read)
                    FileGet(1, HeadCoach(iTotalHC))
                    FileClose(1)
                    Kill(sFilter)
                End If
            Next i
            ' now cycle through the hires - any coach team assignment by another coach gets kicked out
            For i = 1 To iTotalHC - 1
                ' When two applications name the same team, the one with the lower CurrentRep +
                ' HistoricalRep has its TeamID zeroed; on a tie the later one (j) loses. A zeroed
                ' entry stops matching, so each team keeps at most one applicant. Example: A at
                ' 60, B at 70 and C at 65 all apply to one team. A loses to B, then B beats C.
                If HeadCoach(i).TeamID > 0 Then
                    For j = i + 1 To iTotalHC
                        If HeadCoach(j).TeamID = HeadCoach(i).TeamID Then
                            ' Team has another applicant, the better reputation wins
                            If CoachList.Item(HeadCoach(j).CoachID).CurrentRep + CoachList.Item(HeadCoach(j).CoachID).HistoricalRep > CoachList.Item(HeadCoach(i).CoachID).CurrentRep + CoachList.Item(HeadCoach(i).CoachID).HistoricalRep Then
                                HeadCoach(i).TeamID = 0
                            Else
                                HeadCoach(j).TeamID = 0
                            End If
                        End If
                    Next j
                End If
            Next i

            ' now we hire the head coaches
            For i = 1 To iTotalHC

                If HeadCoach(i).TeamID > 0 Then
                    bHire = True
                    ' Multiplayer uses plain CurrentRep + HistoricalRep against prestige minus 10,
                    ' with the same academics gates as single-player. Zeroed applications are
                    ' skipped by the TeamID test, and bHire ends holding the result of the last
                    ' surviving application.
                    If CoachList.Item(HeadCoach(i).CoachID).CurrentRep + CoachList.Item(HeadCoach(i).CoachID).HistoricalRep >= TeamList.Item(HeadCoach(i).TeamID).CurrentPrestige + TeamList.Item(HeadCoach(i).TeamID).HistoricalPrestige - 10 Then
                        If TeamList.Item(HeadCoach(i).TeamID).Academics >= 10 Then
                            If CoachList.Item(HeadCoach(i).CoachID).Academics < 4 Then
                                bHire = False
                            End If
                        ElseIf TeamList.Item(HeadCoach(i).TeamID).Academics >= 7 Then
                            If CoachList.Item(HeadCoach(i).CoachID).Academics < 3 Then
                                bHire = False
                            End If
                        End If
                    Else
                        bHire = False
                    End If

                    If bHire Then
                        parameters = New List(Of insertParameterSQLite)
                        parameters.Add(New insertParameterSQLite With {.name = "@Day", .value = League.GameDate})
                        parameters.Add(New insertParameterSQLite With {.name = "@StoryType", .value = 6})
                        parameters.Add(New insertParameterSQLite With {.name = "@Title", .value = CoachList.Item(HeadCoach(i).CoachID).GetFirstName() & " " & CoachList.Item(HeadCoach(i).CoachID).GetLastName() & " - HC - " & TeamList.Item(HeadCoach(i).TeamID).GetSchoolName()})
                        parameters.Add(New insertParameterSQLite With {.name = "@Story", .value = CoachList.Item(HeadCoach(i).CoachID).GetFirstName() & " " & CoachList.Item(HeadCoach(i).CoachID).GetLastName() & " has been hired as head coach of " & TeamList.Item(HeadCoach(i).TeamID).GetSchoolName()})
                        parameters.Add(New insertParameterSQLite With {.name = "@RefID", .value = CoachList.Item(HeadCoach(i).CoachID).CoachID})
                        parameters.Add(New insertParameterSQLite With {.name = "@MainTeam", .value = TeamList.Item(HeadCoach(i).TeamID).TeamID})
                        parameters.Add(New insertParameterSQLite With {.name = "@Conf", .value = TeamList.Item(HeadCoach(i).TeamID).ConferenceID})
                        parameters.Add(New insertParameterSQLite With {.name = "@Conf2", .value = TeamList.Item(HeadCoach(i).TeamID).ConferenceID})
                        parameters.Add(New insertParameterSQLite With {.name = "@StoryValue", .value = 50})
                        parameters.Add(New insertParameterSQLite With {.name = "@PersonType", .value = "C"})
                        sSql = "INSERT INTO MediaNews (Day, StoryType, Title, Story, RefID, MainTeam, Conf, Conf2, StoryValue, PersonType) VALUES (@Day, @StoryType, @Title, @Story, @RefID, @MainTeam, @Conf, @Conf2, @StoryValue, @PersonType)"
                        g_gameDB.preparedInsert(sSql, parameters, Nothing)

                        sMailMessage = "Coach - welcome to our school! We're very excited to have you on our staff and look forward to a great season!<br><br><br>Athletic Director<br>" & TeamList.Item(HeadCoach(i).TeamID).GetSchoolName
                        parameters = New List(Of insertParameterSQLite)
                        parameters.Add(New insertParameterSQLite With {.name = "@From", .value = TeamList.Item(HeadCoach(i).TeamID).GetSchoolName & " A.D."})
                        parameters.Add(New insertParameterSQLite With {.name = "@Subject", .value = "Welcome Coach!"})
                        parameters.Add(New insertParameterSQLite With {.name = "@Message", .value = sMailMessage})
                        parameters.Add(New insertParameterSQLite With {.name = "@Day", .value = 344})
                        parameters.Add(New insertParameterSQLite With {.name = "@CoachID", .value = CoachList.Item(HeadCoach(i).CoachID).CoachID})
                        parameters.Add(New insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
                        parameters.Add(New insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
                        parameters.Add(New insertParameterSQLite With {.name = "@Read", .value = 0})
                        parameters.Add(New insertParameterSQLite With {.name = "@Player", .value = 0})
                        parameters.Add(New insertParameterSQLite With {.name = "@TeamID", .value = CoachList.Item(HeadCoach(i).CoachID).TeamID})
                        parameters.Add(New insertParameterSQLite With {.name = "@Type", .value = "jobaccept"})
                        sSql = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
                        g_ownerDB(CoachList.Item(HeadCoach(i).CoachID).CoachID).preparedInsert(sSql, parameters, Nothing)

                        ' iPriorTeam is read before TeamID changes so the coach's slots on his old
                        ' team can be released below.
                        iPriorTeam = CoachList.Item(HeadCoach(i).CoachID).TeamID
                        CoachList.Item(HeadCoach(i).CoachID).TeamID = HeadCoach(i).TeamID
                        TeamList.Item(HeadCoach(i).TeamID).SetCoachID(HeadCoach(i).CoachID, 1)
                        iSkill = CoachList.Item(HeadCoach(i).CoachID).GetOffSkill(1) + CoachList.Item(HeadCoach(i).CoachID).GetDefSkill(1) + CoachList.Item(HeadCoach(i).CoachID).GetRecruiting(1) + CoachList.Item(HeadCoach(i).CoachID).GetScouting(1) + CoachList.Item(HeadCoach(i).CoachID).GetDevPlayer(1)

                        ' Salary bands and formula match the single-player head coach path, and
                        ' contracts again run RandomRange(4, 5) years.
                        If TeamList.Item(HeadCoach(i).TeamID).CurrentPrestige + TeamList.Item(HeadCoach(i).TeamID).HistoricalPrestige >= 80 Then
                            CoachList.Item(HeadCoach(i).CoachID).ContractPerYear = Int(iSkill * 3375 / 1000) * 1000 + (Int((Int(Rnd() * 50000) - 10000) / 1000) * 1000)
                        ElseIf TeamList.Item(HeadCoach(i).TeamID).CurrentPrestige + TeamList.Item(HeadCoach(i).TeamID).HistoricalPrestige >= 70 Then
                            CoachList.Item(HeadCoach(i).CoachID).ContractPerYear = Int(iSkill * 2500 / 1000) * 1000 + (Int((Int(Rnd() * 30000) - 5000) / 1000) * 1000)
                        ElseIf TeamList.Item(HeadCoach(i).TeamID).CurrentPrestige + TeamList.Item(HeadCoach(i).TeamID).HistoricalPrestige >= 60 Then
                            CoachList.Item(HeadCoach(i).CoachID).ContractPerYear = Int(iSkill * 1900 / 1000) * 1000 + (Int((Int(Rnd() * 17500) - 4000) / 1000) * 1000)
                        ElseIf TeamList.Item(HeadCoach(i).TeamID).CurrentPrestige + TeamList.Item(HeadCoach(i).TeamID).HistoricalPrestige >= 50 Then
                            CoachList.Item(HeadCoach(i).CoachID).ContractPerYear = Int(iSkill * 1250 / 1000) * 1000 + (Int((Int(Rnd() * 14000) - 3000) / 1000) * 1000)
                        ElseIf TeamList.Item(HeadCoach(i).TeamID).CurrentPrestige + TeamList.Item(HeadCoach(i).TeamID).HistoricalPrestige >= 35 Then
                            CoachList.Item(HeadCoach(i).CoachID).ContractPerYear = Int(iSkill * 800 / 1000) * 1000 + (Int((Int(Rnd() * 10000) - 2000) / 1000) * 1000)
                        ElseIf TeamList.Item(HeadCoach(i).TeamID).CurrentPrestige + TeamList.Item(HeadCoach(i).TeamID).HistoricalPrestige >= 20 Then
                            CoachList.Item(HeadCoach(i).CoachID).ContractPerYear = Int(iSkill * 600 / 1000) * 1000 + (Int((Int(Rnd() * 10000) - 2000) / 1000) * 1000)
                        Else
                            CoachList.Item(HeadCoach(i).CoachID).ContractPerYear = Int(iSkill * 400 / 1000) * 1000 + (Int((Int(Rnd() * 10000) - 2000) / 1000) * 1000)
                        End If
                        CoachList.Item(HeadCoach(i).CoachID).ContractYears = RandomRange(4, 5)
                        CoachList.Item(HeadCoach(i).CoachID).FireRating = 10
                        CoachList.Item(HeadCoach(i).CoachID).Level = 1

                        ' release the coach from the team he was on
                        If iPriorTeam > 0 Then
                            For j = 1 To 4
                                If TeamList.Item(iPriorTeam).GetCoachID(j) = HeadCoach(i).CoachID Then
                                    TeamList.Item(iPriorTeam).SetCoachID(0, j)
                                End If
                            Next j
                            TeamList.Item(iPriorTeam).HumanOwned = False
                            For j = 1 To 4
                                If TeamList.Item(iPriorTeam).GetCoachID(j) > 0 Then
                                    If CoachList.Item(TeamList.Item(iPriorTeam).GetCoachID(j)).IsHuman Then
                                        TeamList.Item(iPriorTeam).HumanOwned = True
                                    End If
                                End If
                            Next j
                        End If
                        TeamList.Item(HeadCoach(i).TeamID).HumanOwned = True
                    Else
                        ' the school rejects the application
                        sMailMessage = "Coach - thank you for inquiring about our coaching vacancy. At the current time we have some other candidates in mind but I thank you for your interest and good luck elsewhere.<br><br><br>Athletic Director<br>" & TeamList.Item(HeadCoach(i).TeamID).GetSchoolName
                        parameters = New List(Of insertParameterSQLite)
                        parameters.Add(New insertParameterSQLite With {.name = "@From", .value = TeamList.Item(HeadCoach(i).TeamID).GetSchoolName & " A.D."})
                        parameters.Add(New insertParameterSQLite With {.name = "@Subject", .value = "Job Inquiry"})
                        parameters.Add(New insertParameterSQLite With {.name = "@Message", .value = sMailMessage})
                        parameters.Add(New insertParameterSQLite With {.name = "@Day", .value = 344})
                        parameters.Add(New insertParameterSQLite With {.name = "@CoachID", .value = CoachList.Item(HeadCoach(i).CoachID).CoachID})
                        parameters.Add(New insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
                        parameters.Add(New insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
                        parameters.Add(New insertParameterSQLite With {.name = "@Read", .value = 0})
                        parameters.Add(New insertParameterSQLite With {.name = "@Player", .value = 0})
                        parameters.Add(New insertParameterSQLite With {.name = "@TeamID", .value = CoachList.Item(HeadCoach(i).CoachID).TeamID})
                        parameters.Add(New insertParameterSQLite With {.name = "@Type", .value = "jobrejection"})
                        sSql = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
                        g_ownerDB(CoachList.Item(HeadCoach(i).CoachID).CoachID).preparedInsert(sSql, parameters, Nothing)
                    End If
                End If
            Next i

        End If
        ' bHire decides how the computer fills vacancies below. When False, each empty head coach
        ' slot gets one RandomRange(1, 100) roll and is only filled on 25 or less, and the loop
        ' stops after one pass, so some vacancies stay open for a later run. When True, iTarget is
        ' forced to 1, every empty slot is tried, and passes repeat until no team has 0 in slot 1
        ' or a pass hires no one.
        ' Callers set bHire before calling, but both branches above can overwrite it.
        bFirstHire = False
        ' bFirstHire records whether the current pass hired anyone. It is reset at the start of
        ' each pass and read by the stop test after the pass.
        bDone = False
        While Not bDone
            bFirstHire = False
            For j = 1 To TeamList.Count
                If TeamList.Item(j).GetCoachID(1) = 0 Then
                    ' bug 557 - same coach getting jobs year after year.
                    iCoachID = 0
                    ' Looks up this season's CoachHistory row for this team. The first row's
                    ' CoachID is compared with each candidate's UniqueCID below, so that coach is
                    ' kept out of this team's pool.
                    dtResults = DirectCast(g_gameDB.loadDataListSQL("SELECT CoachID FROM CoachHistory WHERE TeamID = " & TeamList.Item(j).TeamID & " AND Season = " & League.SeasonID & " ORDER BY Season DESC"), List(Of Dictionary(Of String, Object)))
                    iCoachID = CInt(dtResults(0).Item("CoachID"))
                    If Not bHire Then
                        iTarget = RandomRange(1, 100)
                    Else
                        iTarget = 1
                    End If
                    If iTarget <= 25 Then
                        ' now let's cycle through everyone and see if they want the job - remember the most wanted one
                        If TeamList.Item(j).GetCoachID(2) > 0 Then
                            iPrestige = CoachList.Item(TeamList.Item(j).GetCoachID(2)).CurrentRep + CoachList.Item(TeamList.Item(j).GetCoachID(2)).HistoricalRep + 5
                            iX = TeamList.Item(j).GetCoachID(2)
                        ElseIf TeamList.Item(j).GetCoachID(3) > 0 Then
                            iPrestige = CoachList.Item(TeamList.Item(j).GetCoachID(3)).CurrentRep + CoachList.Item(TeamList.Item(j).GetCoachID(3)).HistoricalRep
                            iX = TeamList.Item(j).GetCoachID(3)
                        Else
                            iPrestige = 0
                            iX = 0
                        End If

                        ' Scans every coach. Each qualifying candidate raises the bar to his own
                        ' reputation, so the pick is the highest-reputation qualifier, and on a
                        ' tie the earlier one in CoachList keeps it.
                        For i = 1 To CoachList.Count
                            ' Here we first see if the coach is available (not human / protege or has a job)
                            bFound = False
                            ' A coach is available when he is computer-run, not IsProtege and not
                            ' the team's CoachHistory coach, and is either unemployed, on 3 or
                            ' fewer contract years, or working for a human-owned team.
                            If Not CoachList.Item(i).IsHuman And Not CoachList.Item(i).IsProtege And CoachList.Item(i).UniqueCID <> iCoachID Then
                                If CoachList.Item(i).TeamID > 0 Then
                                    If CoachList.Item(i).ContractYears <= 3 Or TeamList.Item(CoachList.Item(i).TeamID).HumanOwned Then
                                        bFound = True
                                    End If
                                Else
                                    ' coach is available
                                    bFound = True
                                End If
                                If bFound Then

                                    ' Reputation must beat the bar and be no more than team
                                    ' prestige plus 15, so a school at 30 + 20 = 50 accepts
                                    ' reputations up to 65. Ambition must also be 3 or more.
                                    If CoachList.Item(i).CurrentRep + CoachList.Item(i).HistoricalRep > iPrestige And CoachList.Item(i).CurrentRep + CoachList.Item(i).HistoricalRep <= TeamList.Item(j).CurrentPrestige + TeamList.Item(j).HistoricalPrestige + 15 Then
                                        ' ambition check
                                        If CoachList.Item(i).Ambition >= 3 Then
                                            ' An employed head coach moves only if the new
                                            ' school's total prestige is at least his current
                                            ' school's and its HistoricalPrestige is at least 10
                                            ' higher. Unemployed head coaches and all assistants
                                            ' need no such test.
                                            If CoachList.Item(i).Level = 1 Then
                                                ' a head coach needs a better situation that can sustain
                                                If CoachList.Item(i).TeamID > 0 Then
                                                    If TeamList.Item(j).CurrentPrestige + TeamList.Item(j).HistoricalPrestige >= TeamList.Item(CoachList.Item(i).TeamID).CurrentPrestige + TeamList.Item(CoachList.Item(i).TeamID).HistoricalPrestige And TeamList.Item(j).HistoricalPrestige >= TeamList.Item(CoachList.Item(i).TeamID).HistoricalPrestige + 10 Then
                                                        iPrestige = CoachList.Item(i).CurrentRep + CoachList.Item(i).HistoricalRep
                                                        iX = CoachList.Item(i).CoachID
                                                    End If
                                                Else
                                                    iPrestige = CoachList.Item(i).CurrentRep + CoachList.Item(i).HistoricalRep
                                                    iX = CoachList.Item(i).CoachID
                                                End If
                                            Else
                                                iPrestige = CoachList.Item(i).CurrentRep + CoachList.Item(i).HistoricalRep
                                                iX = CoachList.Item(i).CoachID
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        Next i
                        ' iX still 0 means nobody qualified, not even a baseline assistant, so the
                        ' slot stays empty for this pass.
                        If iX > 0 Then
                            bFirstHire = True
                            ' sMessage names his old role for slots 1 to 4 and is only used
                            ' in the story when iTemp is above 0.
                            iTemp = CoachList.Item(iX).TeamID
                            ' The old role is read before SetCoachID below, so a first assistant
                            ' promoted within his own team is still found in slot 2 and described
                            ' as top assistant coach.
                            If iTemp > 0 Then
                                If TeamList.Item(iTemp).GetCoachID(1) = iX Then sMessage = "head coach"
                                If TeamList.Item(iTemp).GetCoachID(2) = iX Then sMessage = "top assistant coach"
                                If TeamList.Item(iTemp).GetCoachID(3) = iX Then sMessage = "assistant coach"
                                If TeamList.Item(iTemp).GetCoachID(4) = iX Then sMessage = "assistant coach"
                            End If
                            ' Both sides are updated together: the coach's TeamID and the team's
                            ' slot 1. HumanOwned is then set False for the hiring team.
                            CoachList.Item(iX).TeamID = TeamList.Item(j).TeamID
                            TeamList.Item(j).SetCoachID(iX, 1)
                            TeamList.Item(j).HumanOwned = False
                            parameters = New List(Of insertParameterSQLite)
                            parameters.Add(New insertParameterSQLite With {.name = "@Day", .value = League.GameDate})
                            parameters.Add(New insertParameterSQLite With {.name = "@StoryType", .value = 6})
                            parameters.Add(New insertParameterSQLite With {.name = "@Title", .value = CoachList.Item(iX).GetFirstName() & " " & CoachList.Item(iX).GetLastName() & " - HC - " & TeamList.Item(j).GetSchoolName()})
                            If iTemp > 0 Then
                                ' The story names the old role and school only when the coach came
                                ' from a team.
                                parameters.Add(New insertParameterSQLite With {.name = "@Story", .value = CoachList.Item(iX).GetFirstName() & " " & CoachList.Item(iX).GetLastName() & " has left his job as " & sMessage & " at " & TeamList.Item(iTemp).GetSchoolName() & " and has been hired as head coach of " & TeamList.Item(j).GetSchoolName()})
                            Else
                                parameters.Add(New insertParameterSQLite With {.name = "@Story", .value = CoachList.Item(iX).GetFirstName() & " " & CoachList.Item(iX).GetLastName() & " has been hired as head coach of " & TeamList.Item(j).GetSchoolName()})
                            End If
                            parameters.Add(New insertParameterSQLite With {.name = "@RefID", .value = CoachList.Item(iX).CoachID})
                            parameters.Add(New insertParameterSQLite With {.name = "@MainTeam", .value = TeamList.Item(j).TeamID})
                            parameters.Add(New insertParameterSQLite With {.name = "@Conf", .value = TeamList.Item(j).ConferenceID})
                            parameters.Add(New insertParameterSQLite With {.name = "@Conf2", .value = TeamList.Item(j).ConferenceID})
                            parameters.Add(New insertParameterSQLite With {.name = "@StoryValue", .value = 50})
                            parameters.Add(New insertParameterSQLite With {.name = "@PersonType", .value = "C"})
                            sSql = "INSERT INTO MediaNews (Day, StoryType, Title, Story, RefID, MainTeam, Conf, Conf2, StoryValue, PersonType) VALUES (@Day, @StoryType, @Title, @Story, @RefID, @MainTeam, @Conf, @Conf2, @StoryValue, @PersonType)"
                            g_gameDB.preparedInsert(sSql, parameters, Nothing)
                            ' If the new head coach has a Mentor, the coach whose UniqueCID
                            ' matches gets this coach's UniqueCID in his first empty protege slot
                            ' out of 100. Setting k to 100 and i to CoachList.Count makes each
                            ' Next end its loop at once, so one slot and one mentor are written.
                            ' The candidate scan that also used i has already finished.
                            If CoachList.Item(iX).Mentor > 0 Then
                                For i = 1 To CoachList.Count
                                    If CoachList.Item(i).UniqueCID = CoachList.Item(iX).Mentor Then
                                        For k = 1 To 100
                                            If CoachList.Item(i).GetProteges(k) = 0 Then
                                                CoachList.Item(i).SetProteges(CoachList.Item(iX).UniqueCID, k)
                                                k = 100
                                            End If
                                        Next k
                                        i = CoachList.Count
                                    End If
                                Next i
                            End If

                            ' Uses the same salary bands as the user head coach path, but computer
                            ' hires get Int(Rnd() * 4) + 3, that is 3 to 6 contract years.
                            iSkill = CoachList.Item(iX).GetOffSkill(1) + CoachList.Item(iX).GetDefSkill(1) + CoachList.Item(iX).GetRecruiting(1) + CoachList.Item(iX).GetScouting(1) + CoachList.Item(iX).GetDevPlayer(1)
                            If TeamList.Item(j).CurrentPrestige + TeamList.Item(j).HistoricalPrestige >= 80 Then
                                CoachList.Item(iX).ContractPerYear = Int(iSkill * 3375 / 1000) * 1000 + (Int((Int(Rnd() * 50000) - 10000) / 1000) * 1000)
                            ElseIf TeamList.Item(j).CurrentPrestige + TeamList.Item(j).HistoricalPrestige >= 70 Then
                                CoachList.Item(iX).ContractPerYear = Int(iSkill * 2500 / 1000) * 1000 + (Int((Int(Rnd() * 30000) - 5000) / 1000) * 1000)
                            ElseIf TeamList.Item(j).CurrentPrestige + TeamList.Item(j).HistoricalPrestige >= 60 Then
                                CoachList.Item(iX).ContractPerYear = Int(iSkill * 1900 / 1000) * 1000 + (Int((Int(Rnd() * 17500) - 4000) / 1000) * 1000)
                            ElseIf TeamList.Item(j).CurrentPrestige + TeamList.Item(j).HistoricalPrestige >= 50 Then
                                CoachList.Item(iX).ContractPerYear = Int(iSkill * 1250 / 1000) * 1000 + (Int((Int(Rnd() * 14000) - 3000) / 1000) * 1000)
                            ElseIf TeamList.Item(j).CurrentPrestige + TeamList.Item(j).HistoricalPrestige >= 35 Then
                                CoachList.Item(iX).ContractPerYear = Int(iSkill * 800 / 1000) * 1000 + (Int((Int(Rnd() * 10000) - 2000) / 1000) * 1000)
                            ElseIf TeamList.Item(j).CurrentPrestige + TeamList.Item(j).HistoricalPrestige >= 20 Then
                                CoachList.Item(iX).ContractPerYear = Int(iSkill * 600 / 1000) * 1000 + (Int((Int(Rnd() * 10000) - 2000) / 1000) * 1000)
                            Else
                                CoachList.Item(iX).ContractPerYear = Int(iSkill * 400 / 1000) * 1000 + (Int((Int(Rnd() * 10000) - 2000) / 1000) * 1000)
                            End If
                            CoachList.Item(iX).ContractYears = Int(Rnd() * 4) + 3
                            CoachList.Item(iX).FireRating = 10
                            CoachList.Item(iX).Level = 1
                            ' For a promotion within the same team, slot 1 now holds the coach, so
                            ' only slots 2 to 4 are cleared. Otherwise all four slots of his old
                            ' team are searched.
                            If iTemp > 0 Then
                                ' release the coach from the team he was on
                                If iTemp = TeamList.Item(j).TeamID Then
                                    ' he moved up the ladder on his own team, so keep the head coach slot
                                    For i = 2 To 4
                                        If TeamList.Item(iTemp).GetCoachID(i) = iX Then
                                            TeamList.Item(iTemp).SetCoachID(0, i)
                                        End If
                                    Next i
                                Else
                                    For i = 1 To 4
                                        If TeamList.Item(iTemp).GetCoachID(i) = iX Then
                                            TeamList.Item(iTemp).SetCoachID(0, i)
                                        End If
                                    Next i
                                End If
                                ' The human head coach of the old team is emailed (type asstleave)
                                ' only when that team is human-owned and its slot 1 holds a human.
                                ' For a same-team promotion, HumanOwned was just set False, so no
                                ' mail is sent.
                                If TeamList.Item(iTemp).HumanOwned And TeamList.Item(iTemp).GetCoachID(1) > 0 Then
                                    If CoachList.Item(TeamList.Item(iTemp).GetCoachID(1)).IsHuman Then
                                        sMailMessage = "Coach - thank you for the time I have spent as a member of your staff. I've been offered the head coaching position at " & TeamList.Item(j).GetSchoolName & " and have decided to accept it. Thanks again, Coach and good luck next season.<br><br><br>Former Assistant Coach<br>" & CoachList.Item(iX).GetFirstName & " " & CoachList.Item(iX).GetLastName
                                        parameters = New List(Of insertParameterSQLite)
                                        parameters.Add(New insertParameterSQLite With {.name = "@From", .value = CoachList.Item(iX).GetFirstName & " " & CoachList.Item(iX).GetLastName})
                                        parameters.Add(New insertParameterSQLite With {.name = "@Subject", .value = "Job Offer"})
                                        parameters.Add(New insertParameterSQLite With {.name = "@Message", .value = sMailMessage})
                                        parameters.Add(New insertParameterSQLite With {.name = "@Day", .value = 344})
                                        parameters.Add(New insertParameterSQLite With {.name = "@CoachID", .value = CoachList.Item(TeamList.Item(iTemp).GetCoachID(1)).CoachID})
                                        parameters.Add(New insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
                                        parameters.Add(New insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
                                        parameters.Add(New insertParameterSQLite With {.name = "@Read", .value = 0})
                                        parameters.Add(New insertParameterSQLite With {.name = "@Player", .value = 0})
                                        parameters.Add(New insertParameterSQLite With {.name = "@TeamID", .value = CoachList.Item(TeamList.Item(iTemp).GetCoachID(1)).TeamID})
                                        parameters.Add(New insertParameterSQLite With {.name = "@Type", .value = "asstleave"})
                                        sSql = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
                                        g_ownerDB(CoachList.Item(TeamList.Item(iTemp).GetCoachID(1)).CoachID).preparedInsert(sSql, parameters, Nothing)
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            Next j
            ' A random run (bHire False) always ends after one pass. Otherwise another pass starts
            ' while any slot 1 is still empty and the pass just run made a hire.
            If Not bHire Then
                bDone = True
            Else
                bDone = True
                For j = 1 To TeamList.Count
                    If TeamList.Item(j).GetCoachID(1) = 0 Then
                        bDone = False
                        PSDoevents()
                    End If
                Next j
                If Not bFirstHire Then bDone = True
            End If
        End While
        PSDoevents()
    End Sub
    ''' <summary>
    ''' Applies the user's selected job at once, with no reputation or academics test and no
    ''' MediaNews story. It sends the welcome email, unassigns any coach in the chosen slot, sets
    ''' salary and contract, optionally copies strategy and releases the old team. It acts only when
    ''' iSelectedTeam is above 0, and reads iSelectedLevel and bKeepStrat as loadApply left them.
    ''' </summary>
    Private Sub UniverseModeHire()
        ' in universe mode the hire takes effect at once
        Dim i As Integer, j As Integer, k As Integer
        Dim parameters As New List(Of insertParameterSQLite)

        parameters = New List(Of insertParameterSQLite)

        If iSelectedTeam > 0 Then
            Dim value As Object
            Dim sSql As String
            Dim sMailMessage As String
            Dim iPriorTeam As Integer
            Dim iTotalHC As Integer
            Dim iSkill As Integer
            Dim iPriorCoach As Integer
            Dim sMailSubject As String

            sMailMessage = "Coach - welcome to our school! We're very excited to have you on our staff and look forward to a great season!<br><br><br>Athletic Director<br>" & TeamList.Item(iSelectedTeam).GetSchoolName
            parameters = New List(Of insertParameterSQLite)
            parameters.Add(New insertParameterSQLite With {.name = "@From", .value = TeamList.Item(iSelectedTeam).GetSchoolName & " A.D."})
            parameters.Add(New insertParameterSQLite With {.name = "@Subject", .value = "Welcome Coach!"})
            parameters.Add(New insertParameterSQLite With {.name = "@Message", .value = sMailMessage})
            parameters.Add(New insertParameterSQLite With {.name = "@Day", .value = 344})
            parameters.Add(New insertParameterSQLite With {.name = "@CoachID", .value = CoachList.Item(League.CoachLoaded).CoachID})
            parameters.Add(New insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
            parameters.Add(New insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
            parameters.Add(New insertParameterSQLite With {.name = "@Read", .value = 0})
            parameters.Add(New insertParameterSQLite With {.name = "@Player", .value = 0})
            parameters.Add(New insertParameterSQLite With {.name = "@TeamID", .value = CoachList.Item(League.CoachLoaded).TeamID})
            parameters.Add(New insertParameterSQLite With {.name = "@Type", .value = "jobaccept"})
            sSql = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
            g_ownerDB(CoachList.Item(League.CoachLoaded).CoachID).preparedInsert(sSql, parameters, Nothing)
            If CoachList.Item(League.CoachLoaded).CoachID = League.CoachLoaded Then
                PlayNonLoopSound("app\sound\email.wav")
                League.TeamLoaded = iSelectedTeam
            End If

            ' A coach already in the chosen slot loses his TeamID and contract, and SetCoachID
            ' below overwrites his slot.
            iPriorCoach = 0
            If TeamList.Item(iSelectedTeam).GetCoachID(iSelectedLevel) > 0 Then
                iPriorCoach = TeamList.Item(iSelectedTeam).GetCoachID(iSelectedLevel)
                CoachList.Item(iPriorCoach).TeamID = 0
                CoachList.Item(iPriorCoach).ContractPerYear = 0
                CoachList.Item(iPriorCoach).ContractYears = 0
            End If

            ' show that the coach has been hired at the selected team
            Call ShowHired(iSelectedTeam, iSelectedLevel)

            ' As in HireCoaches, the old team is captured before TeamID changes, for the strategy
            ' copy and for releasing the old slots.
            iPriorTeam = CoachList.Item(League.CoachLoaded).TeamID
            CoachList.Item(League.CoachLoaded).TeamID = iSelectedTeam
            TeamList.Item(iSelectedTeam).SetCoachID(League.CoachLoaded, iSelectedLevel)
            iSkill = CoachList.Item(League.CoachLoaded).GetOffSkill(1) + CoachList.Item(League.CoachLoaded).GetDefSkill(1) + CoachList.Item(League.CoachLoaded).GetRecruiting(1) + CoachList.Item(League.CoachLoaded).GetScouting(1) + CoachList.Item(League.CoachLoaded).GetDevPlayer(1)
            If iSelectedLevel = 1 Then

                If TeamList.Item(iSelectedTeam).CurrentPrestige + TeamList.Item(iSelectedTeam).HistoricalPrestige >= 80 Then
                    CoachList.Item(League.CoachLoaded).ContractPerYear = Int(iSkill * 3375 / 1000) * 1000 + (Int((Int(Rnd() * 50000) - 10000) / 1000) * 1000)
                ElseIf TeamList.Item(iSelectedTeam).CurrentPrestige + TeamList.Item(iSelectedTeam).HistoricalPrestige >= 70 Then
                    CoachList.Item(League.CoachLoaded).ContractPerYear = Int(iSkill * 2500 / 1000) * 1000 + (Int((Int(Rnd() * 30000) - 5000) / 1000) * 1000)
                ElseIf TeamList.Item(iSelectedTeam).CurrentPrestige + TeamList.Item(iSelectedTeam).HistoricalPrestige >= 60 Then
                    CoachList.Item(League.CoachLoaded).ContractPerYear = Int(iSkill * 1900 / 1000) * 1000 + (Int((Int(Rnd() * 17500) - 4000) / 1000) * 1000)
                ElseIf TeamList.Item(iSelectedTeam).CurrentPrestige + TeamList.Item(iSelectedTeam).HistoricalPrestige >= 50 Then
                    CoachList.Item(League.CoachLoaded).ContractPerYear = Int(iSkill * 1250 / 1000) * 1000 + (Int((Int(Rnd() * 14000) - 3000) / 1000) * 1000)
                ElseIf TeamList.Item(iSelectedTeam).CurrentPrestige + TeamList.Item(iSelectedTeam).HistoricalPrestige >= 35 Then
                    CoachList.Item(League.CoachLoaded).ContractPerYear = Int(iSkill * 800 / 1000) * 1000 + (Int((Int(Rnd() * 10000) - 2000) / 1000) * 1000)
                ElseIf TeamList.Item(iSelectedTeam).CurrentPrestige + TeamList.Item(iSelectedTeam).HistoricalPrestige >= 20 Then
                    CoachList.Item(League.CoachLoaded).ContractPerYear = Int(iSkill * 600 / 1000) * 1000 + (Int((Int(Rnd() * 10000) - 2000) / 1000) * 1000)
                Else
                    CoachList.Item(League.CoachLoaded).ContractPerYear = Int(iSkill * 400 / 1000) * 1000 + (Int((Int(Rnd() * 10000) - 2000) / 1000) * 1000)
                End If

                ' Head coach contracts here are Int(Rnd() * 3) + 3, 3 to 5 years, unlike
                ' RandomRange(4, 5) in HireCoaches; salary bands are the same.
                CoachList.Item(League.CoachLoaded).ContractYears = Int(Rnd() * 3) + 3
                CoachList.Item(League.CoachLoaded).FireRating = 10
                CoachList.Item(League.CoachLoaded).Level = 1

                ' if they keep the staff then the strategy needs to be kept too
                If bKeepStrat Then
                    For i = 1 To 10
                        TeamList.Item(iSelectedTeam).SetOffenseSets(TeamList.Item(iPriorTeam).GetOffenseSets(i), i)
                        TeamList.Item(iSelectedTeam).SetDefenseSets(TeamList.Item(iPriorTeam).GetDefenseSets(i), i)
                    Next i
                    For i = 1 To 20
                        TeamList.Item(iSelectedTeam).SetPracticeSet(TeamList.Item(iPriorTeam).GetPracticeSet(i), i)
                    Next i
                    TeamList.Item(iSelectedTeam).PressOpt = TeamList.Item(iPriorTeam).PressOpt
                    TeamList.Item(iSelectedTeam).TransOff = TeamList.Item(iPriorTeam).TransOff
                    TeamList.Item(iSelectedTeam).NormalOff = TeamList.Item(iPriorTeam).NormalOff
                    TeamList.Item(iSelectedTeam).OffFocus = TeamList.Item(iPriorTeam).OffFocus
                    TeamList.Item(iSelectedTeam).OffPace = TeamList.Item(iPriorTeam).OffPace
                End If
            ElseIf iSelectedLevel = 2 Then
                ' 1st assistants
                If TeamList.Item(iSelectedTeam).CurrentPrestige + TeamList.Item(iSelectedTeam).HistoricalPrestige >= 80 Then
                    CoachList.Item(League.CoachLoaded).ContractPerYear = Int(iSkill * 500 / 1000) * 1000 + (Int((Int(Rnd() * 10000) - 2000) / 1000) * 1000)
                Else
                    CoachList.Item(League.CoachLoaded).ContractPerYear = Int(iSkill * 350 / 1000) * 1000 + (Int((Int(Rnd() * 6000) - 2000) / 1000) * 1000)
                End If
                CoachList.Item(League.CoachLoaded).ContractYears = Int(Rnd() * 4) + 2
                CoachList.Item(League.CoachLoaded).FireRating = 10
                CoachList.Item(League.CoachLoaded).Level = 2
            ElseIf iSelectedLevel = 3 Then
                'next ones down on chart
                CoachList.Item(League.CoachLoaded).ContractPerYear = Int(iSkill * 250 / 1000) * 1000 + (Int((Int(Rnd() * 10000) - 2000) / 1000) * 1000)
                CoachList.Item(League.CoachLoaded).ContractYears = Int(Rnd() * 4) + 2
                CoachList.Item(League.CoachLoaded).FireRating = 10
                CoachList.Item(League.CoachLoaded).Level = 3
            ElseIf iSelectedLevel = 4 Then
                'next ones down on chart
                CoachList.Item(League.CoachLoaded).ContractPerYear = Int(iSkill * 100 / 1000) * 1000 + (Int((Int(Rnd() * 10000) - 2000) / 1000) * 1000)
                CoachList.Item(League.CoachLoaded).ContractYears = Int(Rnd() * 4) + 2
                CoachList.Item(League.CoachLoaded).FireRating = 10
                CoachList.Item(League.CoachLoaded).Level = 4
            End If
            ' release user from anything he might have been coaching
            If iPriorTeam > 0 Then
                For j = 1 To 4
                    If TeamList.Item(iPriorTeam).GetCoachID(j) = League.CoachLoaded Then
                        TeamList.Item(iPriorTeam).SetCoachID(0, j)
                    End If
                Next j
                TeamList.Item(iPriorTeam).HumanOwned = False
                For j = 1 To 4
                    If TeamList.Item(iPriorTeam).GetCoachID(j) > 0 Then
                        If CoachList.Item(TeamList.Item(iPriorTeam).GetCoachID(j)).IsHuman Then
                            TeamList.Item(iPriorTeam).HumanOwned = True
                        End If
                    End If
                Next j
            End If
            TeamList.Item(iSelectedTeam).HumanOwned = True

        End If
    End Sub

    ''' <summary>
    ''' Fills the hire confirmation for the loaded coach, with head coach wording for level 1 and
    ''' staff wording for any other level, and shows the team logo at 125 pixels. It then calls
    ''' vbShowHired in the page. It only writes to the page; the callers change the coach and team
    ''' data.
    ''' </summary>
    Private Sub ShowHired(iTeam As Integer, iLevel As Integer)
        With TeamList.Item(iTeam)
            g_webUI.html("#hireteamlogo", "<img src=disk://graphics/logos/" & .GetLogoPath & " style='width:125px;height:125px;'>", False)
            If iLevel = 1 Then
                g_webUI.html("#hirecoachtext", "<div class='description'><br><h3>" & CoachList.Item(League.CoachLoaded).GetFirstName & " we're very happy to welcome you as the next head basketball coach of the " & .GetSchoolName & " " & .GetMascotName & ". You beat out a number of other applicants for this job so we are counting on you to do great things for this school. Best of luck!</h3></div>", False)
            Else
                g_webUI.html("#hirecoachtext", "<div class='description'><br><h3>" & CoachList.Item(League.CoachLoaded).GetFirstName & " we're very happy to welcome you to our staff at " & .GetSchoolName & ". We know you're going to make a great addition to our staff here. Good luck!</h3></div>", False)
            End If
        End With
        g_webUI.executeJavaScript("vbShowHired()")
    End Sub
End Class
