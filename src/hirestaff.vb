' Runs the assistant-coach hiring page. The browser calls the public load functions, which read
' values from the posted JSON object, change the stored team's offer slots and write HTML
' fragments back into page elements. The page keeps the working team, the selected coach and slot,
' the slot filters and the per-slot skill caps in fields, so loadPrepTeam has to run before
' loadShowCoaches and before the offer handlers, because they all act on that stored state. Each
' signing round calls ComputerOffers, which places offers for computer-run teams, and then
' CoachDecisions, which lets each eligible coach accept or refuse the best offer and then erases
' every offer. loadAdvanceAll repeats these rounds until the period can close and then moves the
' league on.
Imports System.Text
Imports ElectricUI
Public Class hirestaff
    Inherits BasePageHandler
    Implements ICustomPageBackground

    ''' <summary>
    ''' The team this page works on. It is 0 for the commissioner and otherwise an index into
    ''' TeamList. OnLoadEnd, loadPageItems and loadPrepTeam set it, and every offer, bid and budget
    ''' method reads it.
    ''' </summary>
    Dim iTeam As Integer
    ''' <summary>
    ''' Coach ID chosen in the browser. loadPrepTeam resets it to 0, and loadShowCoachToHire,
    ''' loadMakeOffer and loadCancelOffer overwrite it from the posted iCoach value.
    ''' </summary>
    Dim intSelectedCoach As Integer
    ''' <summary>
    ''' Assistant slot the user targets: 2, 3 or 4 for the first, second or third assistant, or 0
    ''' when the browser sends an empty level.
    ''' </summary>
    Dim intSelectedPosition As Integer
    ''' <summary>
    ''' Slot filters the user ticked, at indexes 2 to 4. Indexes 0 and 1 are never read. CheckCoach
    ''' uses them to decide which caps apply.
    ''' </summary>
    Dim bViewPos(4) As Boolean
    ''' <summary>
    ''' Per-slot cap (indexes 2 to 4) on a free coach's five-skill total for that coach to be
    ''' listed. loadPrepTeam fills it from team prestige. It stays zero until then, so with no caps
    ''' set no coach with a positive total passes.
    ''' </summary>
    Dim iMax(4) As Integer
    ''' <summary>
    ''' HTML text built during a run. CoachDecisions appends one line per signing, and
    ''' loadAdvanceOne shows the result.
    ''' </summary>
    Private sFAResult As String
    ''' <summary>
    ''' Whether loadAdvanceAll may close the hiring period. loadAdvanceAll sets it True before
    ''' running, and HireCoaches clears it when a human-owned team still has an empty assistant
    ''' slot.
    ''' </summary>
    Private bFinish As Boolean

    Public Overrides Sub OnLoadStart(ByVal webui As WebUI, ByVal queryStringParams As Specialized.NameValueCollection)
        ' Saves the current form marker as the last one before marking this page active.
        sLastForm = sActiveForm
        sActiveForm = "CoachHire"
    End Sub

    ''' <summary>
    ''' Fills the window header, shows today's date and resolves the working team. The team is 0
    ''' when UserLoaded is 0 (the commissioner), the user's own team when the user holds one, and
    ''' otherwise the league's loaded team.
    ''' </summary>
    Public Overrides Sub OnLoadEnd(ByVal webui As WebUI, ByVal queryStringParams As Specialized.NameValueCollection)
        Dim sTitle As String
        Dim today As String
        Dim sLogoPath As String
        Dim sLeagueName As String

        sLeagueName = League.GetLeagueName()
        sLogoPath = League.GetLogoPath() & "assn/" & League.GetLeagueLogoPath()

        ' The logo is added to the title only when the file exists. The img tag uses the disk:
        ' scheme path, not the file path that was just checked.
        If fileExists(sLogoPath) Then
            sTitle = "<img style=vertical-align:middle height=27 src=disk:" & "//graphics/logos/assn/" & League.GetLeagueLogoPath() & "> " & sLeagueName
            webui.setCenterWindowRegion(sTitle)
        Else
            sTitle = sLeagueName
            webui.setCenterWindowRegion(sTitle)
        End If

        today = GetToday()
        webui.setRightWindowRegion(today)

        ' The commissioner case must be tested first, because CoachList.Item(UserLoaded) is only
        ' safe to read for a nonzero UserLoaded.
        If UserLoaded = 0 Then
            iTeam = 0
        ElseIf CoachList.Item(UserLoaded).TeamID > 0 Then
            iTeam = CoachList.Item(UserLoaded).TeamID
        Else
            iTeam = League.TeamLoaded
        End If

    End Sub

    Public Overrides Sub CloseDown(ByVal webui As WebUI)
        ' remove here if not needed - clean up code for when the page is about to navigate away
    End Sub

    Public Overrides Sub JavaScriptContextCreated(ByVal webui As WebUI)
        ' remove here if not needed - the JavaScript context has been created
    End Sub

    Public Overrides Sub QueryUnload(ByVal webui As WebUI, ByRef cancel As Boolean)
        ' set cancel to true to cancel the page from unloading
    End Sub

    Public Function GetBackgroundURL() As String Implements ICustomPageBackground.GetBackgroundURL
        ' provide the background image URL to use for this page 
        Return "app://backgrounds/bg.png"
    End Function

    ''' <summary>
    ''' Returns a dictionary to the browser with three entries. active is Y unless a
    ''' non-commissioner is in a multiplayer league, isMP gives the league type, and team is the
    ''' resolved team index. It also shows a one-time warning when a human-owned team has an empty
    ''' assistant slot. The team is resolved again here in the same order as in OnLoadEnd.
    ''' </summary>
    Public Function loadPageItems(ByVal webui As WebUI, ByVal jsonObj As Object) As Object
        Dim my_object As New Dictionary(Of String, Object)

        If UserLoaded = 0 Then
            iTeam = 0
        ElseIf CoachList.Item(UserLoaded).TeamID > 0 Then
            iTeam = CoachList.Item(UserLoaded).TeamID
        Else
            iTeam = League.TeamLoaded
        End If

        ' In a multiplayer league only the commissioner session (UserLoaded 0) gets an active
        ' page. Single-player leagues are always active.
        If League.IsMPLeague Then
            If UserLoaded = 0 Then
                my_object.Add("active", "Y")
            Else
                my_object.Add("active", "N")
            End If
            my_object.Add("isMP", "Y")
        Else
            my_object.Add("isMP", "N")
            my_object.Add("active", "Y")
        End If

        my_object.Add("team", iTeam)

        If iTeam > 0 Then

            ' Slots 2 to 4 are the three assistants. Setting i to 4 ends the loop after the first
            ' vacancy, so the toast appears at most once per call.
            For i = 2 To 4
                If TeamList.Item(iTeam).GetCoachID(i) = 0 AndAlso TeamList.Item(iTeam).HumanOwned Then
                    g_webUI.executeJavaScript("_e.include.msgboxToast('Your team has coaching vacancies and you cannot advance until they fill!')")
                    i = 4
                End If
            Next

        End If

        Return my_object

    End Function

    Public Function loadPrepTeam(ByVal webui As WebUI, ByVal jsonObj As Object) As Object
        Dim my_object As New Dictionary(Of String, Object)
        Dim i As Integer
        ' The posted iTeam replaces whatever team OnLoadEnd or loadPageItems resolved, and all
        ' later handlers use this value.
        iTeam = CInt(getValueFromJSDataObject(jsonObj, "iTeam", Nothing))
        Dim bNeed As Boolean
        Dim iPrestige As Integer

        ' Team 0 gets the league banner. Any other team gets its own banner.
        If iTeam = 0 Then
            ShowLeagueBanner(0, "Coach Hiring")
        Else
            ShowTeamBanner(iTeam, "Coach Hiring")
        End If

        ' 100 is a sentinel above every slot number. It is returned unchanged when all three
        ' assistant slots are filled or when no team is chosen. For example, with slots 3 and 4
        ' empty, startpos becomes 3.
        Dim iStartpos As Integer = 100
        If iTeam > 0 Then
            bNeed = False
            For i = 2 To 4
                If TeamList.Item(iTeam).GetCoachID(i) = 0 Then
                    bNeed = True
                    If i < iStartpos Then
                        iStartpos = i
                    End If
                End If
            Next

            If bNeed Then
                ' The dropdown lists only the empty slots, built by getNeeds from the stored team.
                webui.html("#ddselectcoachpos", getNeeds, False)
                my_object.Add("needcoach", "Y")
                my_object.Add("startpos", iStartpos)
            Else
                my_object.Add("needcoach", "N")
                my_object.Add("startpos", iStartpos)
            End If
            ShowBids(webui)
            ShowBudget(webui)
            ' Clears the selected coach so a choice made for an earlier team does not carry over.
            intSelectedCoach = 0

            ' Caps depend on combined current and historical prestige. In every band slot 2 gets
            ' the largest cap and slot 4 the smallest. For example, a total of 70 falls in the 65
            ' band and gives 300, 250 and 200.
            iPrestige = TeamList.Item(iTeam).CurrentPrestige + TeamList.Item(iTeam).HistoricalPrestige
            If iPrestige >= 80 Then
                iMax(2) = 335
                iMax(3) = 285
                iMax(4) = 225
            ElseIf iPrestige >= 65 Then
                iMax(2) = 300
                iMax(3) = 250
                iMax(4) = 200
            ElseIf iPrestige >= 50 Then
                iMax(2) = 275
                iMax(3) = 225
                iMax(4) = 200
            ElseIf iPrestige >= 40 Then
                iMax(2) = 250
                iMax(3) = 200
                iMax(4) = 180
            ElseIf iPrestige >= 30 Then
                iMax(2) = 190
                iMax(3) = 155
                iMax(4) = 150
            Else
                iMax(2) = 150
                iMax(3) = 140
                iMax(4) = 125
            End If

        Else
            ' With no team the dropdown and budget labels are emptied. iMax is not touched, so it
            ' keeps any caps from an earlier team.
            webui.html("#ddselectcoachpos", "", False)
            my_object.Add("needcoach", "N")
            my_object.Add("startpos", iStartpos)
            webui.html("#labBudget", "", False)
            webui.html("#labCoachCost", "", False)
        End If

        Return my_object

    End Function

    ''' <summary>
    ''' Builds one dropdown item for each empty assistant slot of the stored team. Each item's
    ''' data-value carries the slot number (2 to 4), which matches the level values the offer
    ''' handlers read. It returns an empty string when every slot is filled.
    ''' </summary>
    Private Function getNeeds()

        Dim oHTML As New StringBuilder

        For i = 2 To 4
            If TeamList.Item(iTeam).GetCoachID(i) = 0 Then
                If i = 2 Then
                    oHTML.Append("<div Class='item' data-value='2'> 1st Assistant</div>")
                ElseIf i = 3 Then
                    oHTML.Append("<div Class='item' data-value='3'> 2nd Assistant</div>")
                ElseIf i = 4 Then
                    oHTML.Append("<div Class='item' data-value='4'> 3rd Assistant</div>")
                End If
            End If
        Next

        Return oHTML.ToString

    End Function

    ''' <summary>
    ''' Reads the slot filters and returns table rows for each coach that CheckCoach accepts. Each
    ''' row has the ratings, reputation (current plus historical) and an estimated salary range.
    ''' Rows are built only when the league has a loaded team; otherwise only the header and an
    ''' empty body are returned. It depends on iMax having been filled by loadPrepTeam.
    ''' </summary>
    Public Function loadShowCoaches(ByVal webui As WebUI, ByVal jsonObj As Object) As Object

        Dim strHTML As New StringBuilder
        ' Each flag turns on the cap test for that slot in CheckCoach. An unticked slot's cap is
        ' ignored.
        bViewPos(2) = CBool(getValueFromJSDataObject(jsonObj, "b2", Nothing))
        bViewPos(3) = CBool(getValueFromJSDataObject(jsonObj, "b3", Nothing))
        bViewPos(4) = CBool(getValueFromJSDataObject(jsonObj, "b4", Nothing))

        strHTML.Append("<thead><tr><th>CID</th><th>Name</th><th>Age</th><th>Offense</th><th>Defense</th><th>Recruiting</th><th>Scouting</th><th>Player Dev</th><th>Reputation</th><th>Demand</th></tr></thead>")
        strHTML.Append("<tbody>")

        ' This listing keys on League.TeamLoaded, while the offer handlers use the page's iTeam.
        If League.TeamLoaded > 0 Then
            With CoachList
                Dim strDemand As String
                Dim lngHighDemand As Long
                Dim lngLowDemand As Long
                Dim iOverall As Integer
                For i = 1 To CoachList.Count
                    If CheckCoach(i) Then
                        With .Item(i)
                            ' The overall is the sum of the five first-index skills. The same sum
                            ' drives CheckCoach, ComputerOffers and CoachDecisions.
                            iOverall = .GetOffSkill(1) + .GetDefSkill(1) + .GetDevPlayer(1) + .GetRecruiting(1) + .GetScouting(1)
                            ' Demand range is built from the overall. For an overall of 250, the
                            ' low end is Int(25)*1000 + 4000 = 29,000. The high end is
                            ' Int(125)*1000 + 8000 = 133,000 when the loaded team's prestige is 80
                            ' or more, and Int(87.5)*1000 + 8000 = 95,000 otherwise.
                            If (TeamList.Item(League.TeamLoaded).CurrentPrestige + TeamList.Item(League.TeamLoaded).HistoricalPrestige) >= 80 Then
                                lngHighDemand = Int(iOverall * 500 / 1000) * 1000 + 8000
                            Else
                                lngHighDemand = Int(iOverall * 350 / 1000) * 1000 + 8000
                            End If
                            lngLowDemand = Int(iOverall * 100 / 1000) * 1000 + 4000
                            strDemand = "$" & Format(lngLowDemand, "0,000") & " - $" & Format(lngHighDemand, "0,000")

                            ' An employed coach is tagged with the team abbreviation: HC when the
                            ' team's slot 1 holds that coach, AC otherwise. The data-sort
                            ' attributes give sort keys of last name and low-end demand instead of
                            ' the displayed text.
                            If .TeamID > 0 Then
                                If TeamList.Item(.TeamID).GetCoachID(1) = .CoachID Then
                                    strHTML.Append("<tr><td>" & .CoachID & "</td><td data-sort=" & .GetLastName() & "><a coachID=" & .CoachID & " class='coach-link'>" & .GetFirstName() & " " & .GetLastName() & "</a> (HC-" & TeamList.Item(.TeamID).GetTeamAbbrev & ")</td><td>" & .CoachAge & "</td><td>" & .GetOffSkill(1) & "</td><td>" & .GetDefSkill(1) & "</td><td>" & .GetRecruiting(1) & "</td><td>" & .GetScouting(1) & "</td><td>" & .GetDevPlayer(1) & "</td><td>" & (.CurrentRep + .HistoricalRep) & "</td><td data-sort=" & lngLowDemand & ">" & strDemand & "</td></tr>")
                                Else
                                    strHTML.Append("<tr><td>" & .CoachID & "</td><td data-sort=" & .GetLastName() & "><a coachID=" & .CoachID & " class='coach-link'>" & .GetFirstName() & " " & .GetLastName() & "</a> (AC-" & TeamList.Item(.TeamID).GetTeamAbbrev & ")</td><td>" & .CoachAge & "</td><td>" & .GetOffSkill(1) & "</td><td>" & .GetDefSkill(1) & "</td><td>" & .GetRecruiting(1) & "</td><td>" & .GetScouting(1) & "</td><td>" & .GetDevPlayer(1) & "</td><td>" & (.CurrentRep + .HistoricalRep) & "</td><td data-sort=" & lngLowDemand & ">" & strDemand & "</td></tr>")
                                End If
                            Else
                                strHTML.Append("<tr><td>" & .CoachID & "</td><td data-sort=" & .GetLastName() & "><a coachID=" & .CoachID & " class='coach-link'>" & .GetFirstName() & " " & .GetLastName() & "</a></td><td>" & .CoachAge & "</td><td>" & .GetOffSkill(1) & "</td><td>" & .GetDefSkill(1) & "</td><td>" & .GetRecruiting(1) & "</td><td>" & .GetScouting(1) & "</td><td>" & .GetDevPlayer(1) & "</td><td>" & (.CurrentRep + .HistoricalRep) & "</td><td data-sort=" & lngLowDemand & ">" & strDemand & "</td></tr>")
                            End If

                        End With
                    End If
                Next
            End With
        End If

        strHTML.Append("</tbody>")

        Return strHTML.ToString

    End Function

    ''' <summary>
    ''' Decides whether a coach appears in the listing. A free non-human coach passes when the
    ''' overall is within the cap of any ticked slot. A non-human assistant with two or fewer
    ''' contract years passes the same cap test only if the loaded team's prestige is at least that
    ''' of the coach's current team. Humans, head coaches and coaches with longer contracts are
    ''' rejected.
    ''' </summary>
    Private Function CheckCoach(ByRef iCoach As Integer) As Boolean

        Dim blnOK As Boolean = True
        Dim iOverall As Integer
        Dim bNeed As Boolean

        With CoachList.Item(iCoach)
            If .TeamID = 0 And (Not .IsHuman) Then

                iOverall = .GetOffSkill(1) + .GetDefSkill(1) + .GetDevPlayer(1) + .GetRecruiting(1) + .GetScouting(1)

                bNeed = False
                ' For example, with only slot 4 ticked at a cap of 200, an overall of 210 fails
                ' even when slot 2's cap is 300, because unticked slots are skipped.
                For i = 2 To 4
                    If bViewPos(i) Then
                        If iOverall <= iMax(i) Then
                            bNeed = True
                        End If
                    End If
                Next

                ' For a protege the cap result is thrown away. Only a match of the coach's
                ' UniqueCID against the loaded team's head coach's protege list, checked across
                ' all 100 places, lets the coach pass.
                If .IsProtege And League.TeamLoaded > 0 Then
                    bNeed = False
                    For n = 1 To 100
                        If CoachList.Item(TeamList.Item(League.TeamLoaded).GetCoachID(1)).GetProteges(n) = .UniqueCID Then
                            bNeed = True
                        End If
                    Next
                End If
                If Not bNeed Then
                    blnOK = False
                End If

            ' Coaches in the last two years of a contract can be listed for poaching. The
            ' head-coach check below keeps other teams' head coaches out.
            ElseIf .TeamID > 0 And .ContractYears <= 2 And (Not .IsHuman) Then

                If TeamList.Item(.TeamID).GetCoachID(1) <> .CoachID Then

                    iOverall = .GetOffSkill(1) + .GetDefSkill(1) + .GetDevPlayer(1) + .GetRecruiting(1) + .GetScouting(1)
                    bNeed = False

                    If League.TeamLoaded > 0 Then
                        ' A loaded team with lower combined prestige than the coach's current team
                        ' never sees that coach, whatever the caps are.
                        If (TeamList.Item(League.TeamLoaded).CurrentPrestige + TeamList.Item(League.TeamLoaded).HistoricalPrestige) >= (TeamList.Item(.TeamID).CurrentPrestige + TeamList.Item(.TeamID).HistoricalPrestige) Then
                            For i = 2 To 4
                                If bViewPos(i) Then
                                    If iOverall <= iMax(i) Then
                                        bNeed = True
                                    End If
                                End If
                            Next
                        End If
                    End If

                    ' Same protege override as for free coaches: the prestige and cap result is
                    ' replaced by the protege-list check.
                    If .IsProtege And League.TeamLoaded > 0 Then
                        bNeed = False
                        For n = 1 To 100
                            If CoachList.Item(TeamList.Item(League.TeamLoaded).GetCoachID(1)).GetProteges(n) = .UniqueCID Then
                                bNeed = True
                            End If
                        Next
                    End If

                    If Not bNeed Then
                        blnOK = False
                    End If
                Else
                    blnOK = False
                End If

            Else
                blnOK = False
            End If

        End With

        Return blnOK

    End Function

    ''' <summary>
    ''' Swaps the advance button. When b0 is true the button runs the entire signing period (id
    ''' btnAdvanceAll); otherwise it runs one period (id btnAdvanceOne). The two buttons differ only
    ''' in id, label and horizontal offset.
    ''' </summary>
    Public Function loadChangeButton(ByVal webui As WebUI, ByVal jsonObj As Object) As Object

        Dim btnHTML As String
        Dim bReady As Boolean

        ' CBool converts the posted value, so the browser must send something convertible to a
        ' Boolean.
        bReady = CBool(getValueFromJSDataObject(jsonObj, "b0", Nothing))

        If bReady Then
            btnHTML = "<button class='advancebutton' style='position: fixed; top: 57px; left: 1580px;' id='btnAdvanceAll'>Run Entire Signing Period &nbsp;&nbsp;<i class='arrow alternate circle right icon'></i></button>"
        Else
            btnHTML = "<button class='advancebutton' style='position: fixed; top: 57px; left: 1600px;' id='btnAdvanceOne'>Run One Signing Period &nbsp;&nbsp;<i class='arrow alternate circle right icon'></i></button>"
        End If

        webui.html("#advbutton", btnHTML & "", False)

        Return Nothing

    End Function

    ''' <summary>
    ''' Stores the clicked coach and slot, then fills the detail card with the photo, an optional
    ''' clothes layer, the linked name, the age and an ambition label. Nothing is drawn when the
    ''' coach ID is 0 or less, but the stored selection is still updated.
    ''' </summary>
    Public Function loadShowCoachToHire(ByVal webui As WebUI, ByVal jsonObj As Object) As Object

        Dim strImagePath As String
        Dim sRatingMsg As String

        intSelectedCoach = CInt(getValueFromJSDataObject(jsonObj, "iCoach", Nothing))
        ' An empty level maps to slot 0 instead of going to CInt, which throws on an empty string.
        If getValueFromJSDataObject(jsonObj, "level", Nothing) = "" Then
            intSelectedPosition = 0
        Else
            intSelectedPosition = CInt(getValueFromJSDataObject(jsonObj, "level", Nothing))
        End If

        If intSelectedCoach > 0 Then

            With CoachList.Item(intSelectedCoach)

                ' When the photo file is missing, a default picture is shown and the clothes layer
                ' is blanked.
                If fileExists(League.GetCoachPhotoPath() & .GetCoachPhoto) Then
                    strImagePath = "disk:" & "//graphics/coaches/" & .GetCoachPhoto
                    webui.html("#imguserpic", "<img src='" & strImagePath & "' style='max-width:185px; max-height:135px'>", False)

                    ' Photos whose path starts with fac/ get a separate clothes image chosen by
                    ' CoachStyle, falling back to 1.png when the style is 0 or less. Other photos
                    ' clear the clothes image.
                    If .GetCoachPhoto.Substring(0, 4) = "fac/" Then

                        If .CoachStyle > 0 Then
                            strImagePath = .CoachStyle & ".png"
                            webui.html("#imgclothespic", "<img src='disk:" & "//graphics/coaches/clothes/" & strImagePath & "' style='max-width:185px; max-height:135px'>", False)
                        Else
                            webui.html("#imgclothespic", "<img src='disk:" & "//graphics/coaches/clothes/1.png' style='max-width:185px; max-height:135px'>", False)
                        End If
                    Else
                        webui.html("#imgclothespic", "<img src=''>", False)
                    End If

                Else
                    webui.html("#imguserpic", "<img src='disk:" & "//graphics/coaches/default.png' style='max-width:185px; max-height:135px'>", False)
                    webui.html("#imgclothespic", "<img src=''>", False)
                End If

                webui.html("#coachname", "<a coachID=" & .CoachID & " class='coach-link'>" & .GetFirstName() & " " & .GetLastName & "</a>", False)

                webui.html("#coachage", "<i class='birthday cake icon'></i>" & .CoachAge & " years old", False)

                ' Ambition values 2 to 5 map to Low through Very High. Any other value, including
                ' 1 and 0, shows Very Low.
                If .Ambition = 5 Then
                    sRatingMsg = "Very High"
                ElseIf .Ambition = 4 Then
                    sRatingMsg = "High"
                ElseIf .Ambition = 3 Then
                    sRatingMsg = "Average"
                ElseIf .Ambition = 2 Then
                    sRatingMsg = "Low"
                Else
                    sRatingMsg = "Very Low"
                End If

                webui.html("#coachambition", "<i class='fire icon'></i>Ambition : " & sRatingMsg, False)

            End With

        End If

        Return Nothing

    End Function

    ''' <summary>
    ''' Validates the user's offer and records it for the selected coach in the chosen slot of the
    ''' stored team. The coach ID must be above 0, the salary (i1) above 0, and the years (i2) from
    ''' 1 to 7. The checks run in that order, and only the first failing one shows a toast; nothing
    ''' is stored on failure. Stored offers are weighed at the next CoachDecisions and then erased,
    ''' so an offer lasts one round.
    ''' </summary>
    Public Function loadMakeOffer(ByVal webui As WebUI, ByVal jsonObj As Object)
        Dim i1 As Long
        Dim i2 As Integer

        intSelectedCoach = CInt(getValueFromJSDataObject(jsonObj, "iCoach", Nothing))
        If getValueFromJSDataObject(jsonObj, "level", Nothing) = "" Then
            intSelectedPosition = 0
        Else
            intSelectedPosition = CInt(getValueFromJSDataObject(jsonObj, "level", Nothing))
        End If

        ' i1 is read as a Long because salaries are whole dollars and can be large. i2 is the
        ' contract length in years.
        i1 = CLng(getValueFromJSDataObject(jsonObj, "i1", Nothing))
        i2 = CInt(getValueFromJSDataObject(jsonObj, "i2", Nothing))

        If intSelectedCoach <= 0 Then
            g_webUI.executeJavaScript("_e.include.msgboxToast('You must choose a coach first!')")
        ElseIf i1 <= 0 Then
            g_webUI.executeJavaScript("_e.include.msgboxToast('You must enter an amount larger than $0!')")
        ElseIf i2 <= 0 Then
            g_webUI.executeJavaScript("_e.include.msgboxToast('You must enter an amount larger than 0 years')")
        ElseIf i2 > 7 Then
            g_webUI.executeJavaScript("_e.include.msgboxToast('You cannot offer more than 7 years')")
        Else

            ' Coach, salary and years are written to the same slot index, and CoachDecisions later
            ' reads them back together by that slot.
            TeamList.Item(iTeam).SetCoachOffering(intSelectedCoach, intSelectedPosition)
            TeamList.Item(iTeam).SetCoachOfferSalary(i1, intSelectedPosition)
            TeamList.Item(iTeam).SetCoachOfferYears(i2, intSelectedPosition)

            ' Refreshes the offer list and budget labels so the new bid shows at once.
            ShowBids(webui)
            ShowBudget(webui)

            Return Nothing

        End If
    End Function

    Public Function loadCancelOffer(ByVal webui As WebUI, ByVal jsonObj As Object)

        ' The contract and years inputs are reset before anything else, even when no offer is
        ' removed.
        webui.html("#txtcontract", "0", False)
        webui.html("#txtyears", "0", False)

        intSelectedCoach = CInt(getValueFromJSDataObject(jsonObj, "iCoach", Nothing))
        If getValueFromJSDataObject(jsonObj, "level", Nothing) = "" Then
            intSelectedPosition = 0
        Else
            intSelectedPosition = CInt(getValueFromJSDataObject(jsonObj, "level", Nothing))
        End If

        ' The offer is withdrawn only when the chosen slot still holds the given coach, so a stale
        ' click cannot erase an offer made to someone else. A coach or slot of 0 does nothing
        ' beyond resetting the inputs.
        If intSelectedCoach > 0 And intSelectedPosition > 0 Then
            If TeamList.Item(iTeam).GetCoachOffering(intSelectedPosition) = intSelectedCoach Then
                TeamList.Item(iTeam).SetCoachOffering(0, intSelectedPosition)
                TeamList.Item(iTeam).SetCoachOfferSalary(0, intSelectedPosition)
                TeamList.Item(iTeam).SetCoachOfferYears(0, intSelectedPosition)

                ShowBids(webui)
                ShowBudget(webui)
            End If
        End If

        Return Nothing

    End Function

    Public Function loadExportOffers(ByVal webui As WebUI, ByVal jsonObj As Object)

        ' Calls CreateAsstCoachBinary only in a multiplayer league and only when the user's own
        ' team is the loaded team. In every other case it returns without effect.
        If League.IsMPLeague And CoachList.Item(UserLoaded).TeamID = League.TeamLoaded Then
            modMultiplayer.CreateAsstCoachBinary()
        End If

        Return Nothing

    End Function

    Public Function loadViewStaff(ByVal webui As WebUI, ByVal jsonObj As Object)

        ' Points the league's loaded team at this page's team, or at team 1 for the commissioner,
        ' before opening the staff page.
        If iTeam > 0 Then
            League.TeamLoaded = iTeam
        Else
            League.TeamLoaded = 1
        End If

        webui.GoToPage("html/staff.html", True)

        Return Nothing
    End Function

    ''' <summary>
    ''' Lists the stored team's pending offers, one entry per slot that has an offer, with the coach
    ''' name, slot label, years and salary. For example, 3 years at 45000 renders as "3 yrs. /
    ''' $45,000". An empty result still overwrites #otheroffers, which clears old entries.
    ''' </summary>
    Private Sub ShowBids(ByVal webui As WebUI)
        Dim result As String
        Dim strPosition As String

        result = ""
        For i = 2 To 4

            If i = 2 Then
                strPosition = "1st Assistant"
            ElseIf i = 3 Then
                strPosition = "2nd Assistant"
            ElseIf i = 4 Then
                strPosition = "3rd Assistant"
            End If

            ' A coach ID above 0 marks a live offer. CoachDecisions and loadCancelOffer reset it
            ' to 0.
            If TeamList.Item(iTeam).GetCoachOffering(i) > 0 Then
                result = result & "<li>" & CoachList.Item(TeamList.Item(iTeam).GetCoachOffering(i)).GetFirstName & " " & CoachList.Item(TeamList.Item(iTeam).GetCoachOffering(i)).GetLastName & " (" & strPosition & ")</li>"
                result = result & "<ul><li>" & TeamList.Item(iTeam).GetCoachOfferYears(i) & " yrs. / $" & Format(TeamList.Item(iTeam).GetCoachOfferSalary(i), "0,000") & "</li></ul>"
            End If

        Next
        webui.html("#otheroffers", result & "", False)

    End Sub

    ''' <summary>
    ''' Shows the team's OrigBudget beside the summed ContractPerYear of assistants already hired in
    ''' slots 2 to 4. Pending offers are not counted. For example, assistants at 60,000 and 45,000
    ''' plus one empty slot show $105,000. With no team, both labels are blanked.
    ''' </summary>
    Private Sub ShowBudget(ByVal webui As WebUI)
        Dim lngCoachCost As Long

        If iTeam > 0 Then
            lngCoachCost = 0
            For i = 2 To 4
                If TeamList.Item(iTeam).GetCoachID(i) > 0 Then
                    lngCoachCost = lngCoachCost + CoachList.Item(TeamList.Item(iTeam).GetCoachID(i)).ContractPerYear
                End If
            Next
            webui.html("#labBudget", "$" & Format(TeamList.Item(iTeam).OrigBudget, "0,000"), False)
            webui.html("#labCoachCost", "$" & Format(lngCoachCost, "0,000"), False)
        Else
            webui.html("#labBudget", "", False)
            webui.html("#labCoachCost", "", False)
        End If

    End Sub

    ''' <summary>
    ''' Runs a single signing round: computer teams place offers, every eligible coach accepts or
    ''' refuses, and the signings text replaces #coachfaresultstext. bFinish stays False, so this
    ''' path never closes the hiring period.
    ''' </summary>
    Public Function loadAdvanceOne(ByVal webui As WebUI, ByVal jsonObj As Object) As Object

        sFAResult = ""
        bFinish = False

        Dim lCount As Integer
        ' 101 passes of a 10 ms sleep with DoEvents give roughly a one-second pause while the
        ' window keeps processing messages.
        For lCount = 0 To 100 ' change this to some value to define pause duration.
            Threading.Thread.Sleep(10) ' just do some pause
            System.Windows.Forms.Application.DoEvents()
        Next lCount

        ' The order matters. CoachDecisions weighs the offers ComputerOffers has just placed
        ' together with any user offers, and then clears them all.
        ComputerOffers()
        CoachDecisions()

        ' sFAResult stays empty when CoachDecisions records no signing.
        If sFAResult = "" Then
            sFAResult = "No signings today"
        End If

        webui.html("#coachfaresultstext", "<div class='description'>" & sFAResult & "</div>", False)

        Return Nothing

    End Function

    ''' <summary>
    ''' Runs rounds until the league is staffed. If the period may close, it resets board and task
    ''' state, starts the next recruiting phase, emails each human head coach and the commissioner,
    ''' and leaves for the user's dashboard, office or commissioner office. If a human-owned team
    ''' still has a vacancy, it returns finishok N and reloads this page. The returned dictionary
    ''' carries that flag to the browser.
    ''' </summary>
    Public Function loadAdvanceAll(ByVal webui As WebUI, ByVal jsonObj As Object) As Object

        Dim clsRec As New CRecruiting
        Dim bLeagueOK As Boolean
        Dim aPara As New List(Of Au.DataAccess.insertParameterSQLite)
        Dim insertSQL As String
        Dim sSubj As String
        Dim returnObj As New Dictionary(Of String, Object)

        sFAResult = ""
        ' Set before running so that only HireCoaches can turn it off.
        bFinish = True

        Dim lCount As Integer
        For lCount = 0 To 100 'This just pauses the processor for 1 second
            Threading.Thread.Sleep(10)
            System.Windows.Forms.Application.DoEvents()
        Next lCount

        ' HireCoaches may clear bFinish, which chooses the branch below.
        HireCoaches()
        If bFinish Then

            returnObj.Add("finishok", "Y")

            ' BoardChoice and the task slots 1 to 15 are reset so that no choice from the earlier
            ' period carries over.
            BoardChoice = 0

            For i = 1 To 15
                TaskPlayer(i) = 0
                TaskID(i) = 0
            Next

            'Advance to no sign period
            clsRec.InitializeRecruiting(True)

            ' Multiplayer leagues start with bLeagueOK set. Single-player leagues set it only if
            ' some team below has a human head coach.
            If League.IsMPLeague = False Then
                bLeagueOK = False
            Else
                bLeagueOK = True
            End If

            'Let all humans know they can commit tasks
            With TeamList
                ' Each team whose head coach is human gets a year-end task email written to that
                ' coach's own database, keyed by CoachID. The sound plays only for the coach of
                ' this session.
                For i = 1 To .Count
                    If CoachList.Item(.Item(i).GetCoachID(1)).IsHuman Then
                        bLeagueOK = True
                        sSubj = "Coach - it is now time to perform a couple of tasks before the new season begins. " _
                            & "The school's board of directors is looking forward to meeting with you and you will have " _
                            & "an opportunity to request either an upgrade your facilities, an increase in your budget " _
                            & "or ask the board for some patience in meeting your goals. There is no guarantee that the " _
                            & "board will accept your request however.<br><br>" _
                            & "You also will have the opportunity to offer some final words and instructions to your players " _
                            & "if you want to do so.<br><br>" _
                            & "It is also the final week of recruiting so get out there and make sure we get the best recruits " _
                            & "we can. Recruiting will be run when you advance the game.<br><br><br>" _
                            & "Athletic Director<br>" & .Item(i).GetSchoolName()

                        aPara = New List(Of Au.DataAccess.insertParameterSQLite)
                        aPara.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@From", .value = "Athletic Director"})
                        aPara.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@Subject", .value = "Year End Tasks"})
                        aPara.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@Message", .value = sSubj})
                        aPara.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@Day", .value = 358})
                        aPara.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@CoachID", .value = TeamList.Item(i).GetCoachID(1)})
                        aPara.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
                        aPara.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
                        aPara.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@Read", .value = 0})
                        aPara.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@Player", .value = 0})
                        aPara.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@TeamID", .value = CoachList.Item(TeamList.Item(i).GetCoachID(1)).TeamID})
                        aPara.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@Type", .value = "yearendtasks"})

                        insertSQL = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
                        ' The database is picked by the head coach's CoachID, so each human reads
                        ' only their own mail.
                        g_ownerDB(CoachList.Item(.Item(i).GetCoachID(1)).CoachID).preparedInsert(insertSQL, aPara, Nothing)
                        If CoachList.Item(.Item(i).GetCoachID(1)).CoachID = League.CoachLoaded Then
                            Call PlayNonLoopSound("app\sound\email.wav")
                        End If

                    End If
                Next
            End With

            ' One email goes to the commissioner's database with ActionNeeded 1, and CoachID and
            ' TeamID 0, telling the commissioner how to process the board requests.
            sSubj = "To process the individual team requests to the board make sure you have imported all board request files " _
                & "and click the advance link in the left side menu to begin processing."

            aPara = New List(Of Au.DataAccess.insertParameterSQLite)
            aPara.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@From", .value = "DDS:CB 2024 Developer"})
            aPara.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@Subject", .value = "Board Requests"})
            aPara.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@Message", .value = sSubj})
            aPara.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@Day", .value = 358})
            aPara.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@CoachID", .value = 0})
            aPara.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@ActionNeeded", .value = 1})
            aPara.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
            aPara.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@Read", .value = 0})
            aPara.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@Player", .value = 0})
            aPara.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@TeamID", .value = 0})
            aPara.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@Type", .value = "petitionboard"})

            insertSQL = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
            g_commishDB.preparedInsert(insertSQL, aPara, Nothing)

            ' In a single-player league with no human head coach, board actions run at once
            ' through BoardActions(0).
            If Not bLeagueOK Then
                If Not League.IsMPLeague Then
                    modProcesses.BoardActions(0)
                Else
                    clsRec.InitializeRecruiting(True)
                End If
            End If

            ' Clears the back stack and both form markers before leaving the page.
            EmptyBackStack = True
            sActiveForm = "NO"
            sLastForm = sActiveForm

            ' A coach who holds a team goes to the dashboard, a coach without a team goes to the
            ' office, and the commissioner goes to the commissioner office.
            If UserLoaded > 0 Then
                If CoachList.Item(UserLoaded).TeamID > 0 Then
                    g_webUI.GoToPage("html/dashboard.html", True)
                Else
                    g_webUI.GoToPage("html/office.html", True)
                End If
            ElseIf UserLoaded = 0 Then
                g_webUI.GoToPage("html/commishoffice.html", True)
            End If
        Else
            ' On failure the hiring page reloads, and the warning from HireCoaches has already
            ' been shown.
            returnObj.Add("finishok", "N")
            g_webUI.GoToPage("html/hirestaff.html", True)
        End If

        Return returnObj

    End Function

    ''' <summary>
    ''' Repeats offer and decision rounds while any team has an empty assistant slot. When a
    ''' human-owned team is found with a vacancy, it warns, clears bFinish and stops, leaving that
    ''' slot for the user to fill. Otherwise the loop ends only when every team has all three
    ''' assistants.
    ''' </summary>
    Private Sub HireCoaches()
        Dim bOK As Boolean

        bOK = False
        Do While (Not bOK)

            ' Each pass runs a full round, so the offers are cleared and rebuilt every time.
            ComputerOffers()
            CoachDecisions()
            bOK = True
            For i = 1 To TeamList.Count
                For ii = 2 To 4
                    ' Setting ii and i to their last values ends both loops after the first human
                    ' vacancy, and bOK True then ends the outer loop as well.
                    If TeamList.Item(i).GetCoachID(ii) = 0 Then
                        bOK = False
                        If TeamList.Item(i).HumanOwned Then
                            g_webUI.executeJavaScript("_e.include.msgboxToast('Your team still needs to hire one or more assistant coaches!')")
                            bFinish = False
                            bOK = True
                            ii = 4
                            i = TeamList.Count
                        End If
                    End If
                Next
            Next
        Loop

    End Sub

    ''' <summary>
    ''' Works on each team run by the computer: a team that is not human-owned, or any team when the
    ''' offseason is automatic, or a team whose head coach is not human. Each empty assistant slot
    ''' is filled in turn, either by promoting the coach from the next lower slot or by placing one
    ''' salary offer for the best candidate. The local iTeam holds a coach ID and hides the page's
    ''' iTeam field inside this method.
    ''' </summary>
    Private Sub ComputerOffers()
        Dim i, ii, iTeam, iPrestige, iDemand, iSkill, iAbove, iHigh, iRand As Integer
        Dim bShift As Boolean

        For i = 1 To TeamList.Count
            If (Not TeamList.Item(i).HumanOwned) Or League.AutoOffseason Or (Not CoachList.Item(TeamList.Item(i).GetCoachID(1)).IsHuman) Then
                iPrestige = TeamList.Item(i).CurrentPrestige + TeamList.Item(i).HistoricalPrestige
                For ii = 2 To 4
                    If TeamList.Item(i).GetCoachID(ii) = 0 Then
                        ' iDemand caps a candidate's skill total for the slot. It is higher for
                        ' more prestigious teams and for higher slots; for example, prestige 55
                        ' gives 290, 260 and 245 for slots 2, 3 and 4.
                        If iPrestige >= 80 Then
                            If ii = 2 Then
                                iDemand = 350
                            ElseIf ii = 3 Then
                                iDemand = 300
                            Else
                                iDemand = 275
                            End If
                        ElseIf iPrestige >= 65 Then
                            If ii = 2 Then
                                iDemand = 315
                            ElseIf ii = 3 Then
                                iDemand = 275
                            Else
                                iDemand = 240
                            End If
                        ElseIf iPrestige >= 50 Then
                            If ii = 2 Then
                                iDemand = 290
                            ElseIf ii = 3 Then
                                iDemand = 260
                            Else
                                iDemand = 245
                            End If
                        ElseIf iPrestige >= 40 Then
                            If ii = 2 Then
                                iDemand = 270
                            ElseIf ii = 3 Then
                                iDemand = 230
                            Else
                                iDemand = 210
                            End If
                        ElseIf iPrestige >= 30 Then
                            If ii = 2 Then
                                iDemand = 255
                            ElseIf ii = 3 Then
                                iDemand = 225
                            Else
                                iDemand = 210
                            End If
                        Else
                            If ii = 2 Then
                                iDemand = 230
                            ElseIf ii = 3 Then
                                iDemand = 210
                            Else
                                iDemand = 200
                            End If
                        End If

                        ' iAbove tracks the best total found so far and iTeam tracks that coach's
                        ' ID. Both start at 0, meaning no candidate yet.
                        bShift = False
                        iTeam = 0
                        iAbove = 0
                        With CoachList
                            For iii = 1 To CoachList.Count

                                If .Item(iii).TeamID = 0 And (Not .Item(iii).IsHuman) And (Not .Item(iii).IsProtege) Then
                                    ' Each candidate's total gets a random bonus of 1 to 15 before
                                    ' the cap test, so the pick can change between rounds. The
                                    ' highest total not above the cap wins.
                                    iSkill = .Item(iii).GetOffSkill(1) + .Item(iii).GetDefSkill(1) + .Item(iii).GetDevPlayer(1) + .Item(iii).GetRecruiting(1) + .Item(iii).GetScouting(1) + Int(Rnd() * 15) + 1
                                    If iSkill <= iDemand Then
                                        If iSkill > iAbove Then
                                            iAbove = iSkill
                                            iTeam = .Item(iii).CoachID
                                        End If
                                    End If
                                ' Employed assistants who are not head coaches, with two or fewer
                                ' contract years and an ambition above 1, can be poached, but only
                                ' after the extra gates below.
                                ElseIf .Item(iii).TeamID > 0 And .Item(iii).ContractYears <= 2 And (Not .Item(iii).IsHuman) And .Item(iii).Ambition > 1 Then
                                    If TeamList.Item(.Item(iii).TeamID).GetCoachID(1) <> .Item(iii).CoachID Then
                                        iSkill = .Item(iii).GetOffSkill(1) + .Item(iii).GetDefSkill(1) + .Item(iii).GetDevPlayer(1) + .Item(iii).GetRecruiting(1) + .Item(iii).GetScouting(1) + Int(Rnd() * 15) + 1
                                        If iSkill <= iDemand Then
                                            ' First gate: a roll of 1 to 100 must not exceed the
                                            ' offering team's prestige minus 30. A team at
                                            ' prestige 30 or below therefore never poaches, and
                                            ' one at 80 passes half the time.
                                            iRand = RandomRange(1, 100)
                                            If iSkill > iAbove And iRand <= TeamList.Item(i).CurrentPrestige + TeamList.Item(i).HistoricalPrestige - 30 Then
                                                ' Second gate: the offering team must outrank the
                                                ' coach's current team, and the slot number must not
                                                ' exceed the coach's Level. Third gate: a fresh roll
                                                ' must be within Ambition times 20, for example 60
                                                ' percent at ambition 3.
                                                If (TeamList.Item(i).CurrentPrestige + TeamList.Item(i).HistoricalPrestige) > (TeamList.Item(.Item(iii).TeamID).CurrentPrestige + TeamList.Item(.Item(iii).TeamID).HistoricalPrestige) And ii <= .Item(iii).Level Then
                                                    iRand = RandomRange(1, 100)
                                                    If iRand <= .Item(iii).Ambition * 20 Then
                                                        iAbove = iSkill
                                                        iTeam = .Item(iii).CoachID
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If

                            Next
                        End With

                        ' Promotion check: if the next lower slot is filled and that coach's plain
                        ' total is at least the best candidate's total minus 10, that coach moves
                        ' up instead. With no candidate found iAbove is 0, so any filled lower
                        ' slot is promoted. The slot emptied this way is handled later in this
                        ' same ii loop.
                        If ii < 4 Then
                            If TeamList.Item(i).GetCoachID(ii + 1) > 0 Then
                                iSkill = CoachList.Item(TeamList.Item(i).GetCoachID(ii + 1)).GetOffSkill(1) + CoachList.Item(TeamList.Item(i).GetCoachID(ii + 1)).GetDefSkill(1) + CoachList.Item(TeamList.Item(i).GetCoachID(ii + 1)).GetDevPlayer(1) + CoachList.Item(TeamList.Item(i).GetCoachID(ii + 1)).GetRecruiting(1) + CoachList.Item(TeamList.Item(i).GetCoachID(ii + 1)).GetScouting(1)
                                If iSkill >= iAbove - 10 Then
                                    iTeam = TeamList.Item(i).GetCoachID(ii + 1)
                                    iAbove = iSkill
                                    bShift = True
                                End If
                            End If
                        End If

                        If iTeam > 0 Then

                            If bShift Then
                                ' The promoted coach gets a 5 percent raise truncated to a whole
                                ' number (100,000 becomes 105,000), and the coach's Level becomes
                                ' the new slot.
                                CoachList.Item(TeamList.Item(i).GetCoachID(ii + 1)).ContractPerYear = CInt(Int(CoachList.Item(TeamList.Item(i).GetCoachID(ii + 1)).ContractPerYear * 1.05))
                                CoachList.Item(TeamList.Item(i).GetCoachID(ii + 1)).Level = ii
                                TeamList.Item(i).SetCoachID(TeamList.Item(i).GetCoachID(ii + 1), ii)
                                TeamList.Item(i).SetCoachID(0, ii + 1)
                            Else
                                ' Offer salary is the total times 500, 350 or 250 (slot 2, by
                                ' prestige band), 250 (slot 3) or 100 (slot 4), rounded down to
                                ' thousands, plus a random shift in whole thousands. At
                                ' Rnd()*10000 the shift runs from -2,000 to +7,000. For example, a
                                ' total of 300 at slot 2 and prestige 80 gives 150,000 plus that
                                ' shift. iAbove may already include the random bonus.
                                If ii = 2 Then
                                    If iPrestige >= 80 Then
                                        iHigh = Int(iAbove * 500 / 1000) * 1000 + Int((Int(Rnd() * 10000) - 2000) / 1000) * 1000
                                    ElseIf iPrestige >= 30 Then
                                        iHigh = Int(iAbove * 350 / 1000) * 1000 + Int((Int(Rnd() * 6000) - 2000) / 1000) * 1000
                                    Else
                                        iHigh = Int(iAbove * 250 / 1000) * 1000 + Int((Int(Rnd() * 5000) - 2000) / 1000) * 1000
                                    End If
                                ElseIf ii = 3 Then
                                    iHigh = Int(iAbove * 250 / 1000) * 1000 + Int((Int(Rnd() * 10000) - 2000) / 1000) * 1000
                                Else
                                    iHigh = Int(iAbove * 100 / 1000) * 1000 + Int((Int(Rnd() * 10000) - 2000) / 1000) * 1000
                                End If

                                TeamList.Item(i).SetCoachOffering(iTeam, ii)
                                TeamList.Item(i).SetCoachOfferSalary(iHigh, ii)

                                ' Offer length follows the head coach's contract: those remaining
                                ' years when they are 3 or more, otherwise 3.
                                If CoachList.Item(TeamList.Item(i).GetCoachID(1)).ContractYears < 3 Then
                                    TeamList.Item(i).SetCoachOfferYears(3, ii)
                                Else
                                    TeamList.Item(i).SetCoachOfferYears(CoachList.Item(TeamList.Item(i).GetCoachID(1)).ContractYears, ii)
                                End If

                            End If

                        End If


                    End If
                Next
            End If
        Next

    End Sub

    ''' <summary>
    ''' Lets each non-human coach who is free, or in the last two years of a contract, weigh the
    ''' offers addressed to them, then accept or refuse the best one. Human head coaches are told by
    ''' email when they lose or are refused. Offers are scanned slot by slot from slot 2, and only
    ''' the first slot with any offer counts. At the end every team's offers in slots 2 to 4 are
    ''' erased.
    ''' </summary>
    Private Sub CoachDecisions()
        Dim i, ii, iii, iCount, iOfferYears, iOfferSalary, iTeamOffer, iPrestige, iAmount, iFit, iLose As Integer
        Dim sSubj, insertSQL, strM As String
        Dim aPara As New List(Of Au.DataAccess.insertParameterSQLite)
        Dim bOK As Boolean

        With CoachList
            For i = 1 To CoachList.Count

                If (.Item(i).TeamID = 0 Or (.Item(i).TeamID > 0 And .Item(i).ContractYears <= 2)) And Not .Item(i).IsHuman Then

                    iTeamOffer = 0
                    iOfferYears = 0
                    iOfferSalary = 0

                    For ii = 2 To 4
                        For iii = 1 To TeamList.Count
                            If TeamList.Item(iii).GetCoachOffering(ii) = .Item(i).CoachID Then

                                ' Check Prestige
                                iPrestige = TeamList.Item(iii).CurrentPrestige + TeamList.Item(iii).HistoricalPrestige

                                ' Offers are ranked by years times salary times prestige over 100,
                                ' or times 0.01 at prestige 0 or below. For example, 3 years at
                                ' 50,000 from a prestige-70 team scores 105,000.
                                If iPrestige > 0 Then
                                    iAmount = CLng(TeamList.Item(iii).GetCoachOfferYears(ii) * TeamList.Item(iii).GetCoachOfferSalary(ii) * (iPrestige / 100))
                                Else
                                    iAmount = CLng(TeamList.Item(iii).GetCoachOfferYears(ii) * TeamList.Item(iii).GetCoachOfferSalary(ii) * 0.01)
                                End If

                                ' iLose is the team told it lost. It is the current team when its
                                ' offer does not beat the leader (ties included), and otherwise
                                ' the previous leader (0 before any leader). iOfferYears records
                                ' the winning slot number, not a year count.
                                iLose = iii
                                If iAmount > iOfferSalary Then
                                    iLose = iTeamOffer
                                    iOfferYears = ii
                                    iOfferSalary = iAmount
                                    iTeamOffer = TeamList.Item(iii).TeamID
                                End If
                                ' Only teams with a human head coach get the rejection email.
                                If iLose > 0 AndAlso CoachList.Item(TeamList.Item(iLose).GetCoachID(1)).IsHuman Then
                                    strM = "Coach - thank you for the offer to join your staff but right now " _
                                        & "I have better offers on the table from other schools. Thanks again, Coach and " _
                                        & "good luck next season.<br><br><br>" _
                                        & "Coach<br>" & CoachList.Item(i).GetFirstName & " " & CoachList.Item(i).GetLastName

                                    aPara = New List(Of Au.DataAccess.insertParameterSQLite)
                                    aPara.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@From", .value = CoachList.Item(i).GetFirstName & " " & CoachList.Item(i).GetLastName})
                                    aPara.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@Subject", .value = "Job Offer"})
                                    aPara.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@Message", .value = strM})
                                    aPara.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@Day", .value = League.GameDate})
                                    aPara.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@CoachID", .value = CoachList.Item(TeamList.Item(iLose).GetCoachID(1)).CoachID})
                                    aPara.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
                                    aPara.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
                                    aPara.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@Read", .value = 0})
                                    aPara.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@Player", .value = 0})
                                    aPara.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@TeamID", .value = CoachList.Item(TeamList.Item(iLose).GetCoachID(1)).TeamID})
                                    aPara.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@Type", .value = "asstreject"})

                                    insertSQL = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
                                    g_ownerDB(CoachList.Item(TeamList.Item(iLose).GetCoachID(1)).CoachID).preparedInsert(insertSQL, aPara, Nothing)
                                    If CoachList.Item(TeamList.Item(iLose).GetCoachID(1)).CoachID = League.CoachLoaded Then
                                        Call PlayNonLoopSound("app\sound\email.wav")
                                    End If
                                End If
                            End If
                        Next
                        ' Once any team has made an offer in a slot, the later slots are skipped.
                        ' A slot-2 offer therefore wins over larger offers for slots 3 and 4.
                        If iTeamOffer > 0 Then
                            ii = 4
                        End If
                    Next

                    If iTeamOffer > 0 Then
                        With .Item(i)
                            ' iFit starts as the plain skill total. For free coaches it is turned
                            ' into a salary expectation below.
                            iFit = .GetOffSkill(1) + .GetDefSkill(1) + .GetDevPlayer(1) + .GetRecruiting(1) + .GetScouting(1)
                        End With

                        bOK = False
                        ' An employed coach moves only to a team of equal or higher prestige, and
                        ' then only if the gap is at least 30 or the offered slot is at most one
                        ' above the coach's current Level.
                        If CoachList.Item(i).TeamID > 0 Then
                            If (TeamList.Item(iTeamOffer).CurrentPrestige + TeamList.Item(iTeamOffer).HistoricalPrestige) >= (TeamList.Item(CoachList.Item(i).TeamID).CurrentPrestige + TeamList.Item(CoachList.Item(i).TeamID).HistoricalPrestige) Then
                                bOK = False
                                If (TeamList.Item(iTeamOffer).CurrentPrestige + TeamList.Item(iTeamOffer).HistoricalPrestige - (TeamList.Item(CoachList.Item(i).TeamID).CurrentPrestige + TeamList.Item(CoachList.Item(i).TeamID).HistoricalPrestige)) >= 30 Then
                                    bOK = True
                                ElseIf iOfferYears <= (CoachList.Item(i).Level + 1) Then
                                    bOK = True
                                Else
                                    strM = "Coach - thank you for the offer to join your staff but I'm not really interested in " _
                                        & "the job at your school. Thanks again, Coach and good luck next season.<br><br><br>" _
                                        & "Coach<br>" & CoachList.Item(i).GetFirstName & " " & CoachList.Item(i).GetLastName
                                End If
                                ' A salary under 90 percent of current pay refuses the offer
                                ' whatever was decided above. For example, an offer under 36,000
                                ' fails against a current 40,000.
                                If TeamList.Item(iTeamOffer).GetCoachOfferSalary(iOfferYears) < (CoachList.Item(i).ContractPerYear * 0.9) Then
                                    bOK = False
                                    strM = "Coach - thank you for the offer to join your staff. I'm interested in the position but the money " _
                                        & "is not quite right. I really am looking for at least something like I am already making which is $" _
                                        & Format(CoachList.Item(i).ContractPerYear, "0,000") & " per year.<br><br><br>" _
                                        & "Coach<br>" & CoachList.Item(i).GetFirstName & " " & CoachList.Item(i).GetLastName
                                End If
                            Else
                                strM = "Coach - thank you for the offer to join your staff but I'm not really interested in " _
                                       & "the job at your school. Thanks again, Coach and good luck next season.<br><br><br>" _
                                       & "Coach<br>" & CoachList.Item(i).GetFirstName & " " & CoachList.Item(i).GetLastName
                            End If
                        Else
                            ' Free coaches expect a salary that depends on the slot. For example,
                            ' a total of 300 at slot 2 for a team at prestige 80 or more gives
                            ' 150,000 + 8,000 = 158,000.
                            If iOfferYears = 2 Then
                                If (TeamList.Item(iTeamOffer).CurrentPrestige + TeamList.Item(iTeamOffer).HistoricalPrestige) >= 80 Then
                                    iFit = Int(iFit * 500 / 1000) * 1000 + 8000
                                ElseIf (TeamList.Item(iTeamOffer).CurrentPrestige + TeamList.Item(iTeamOffer).HistoricalPrestige) >= 30 Then
                                    iFit = Int(iFit * 350 / 1000) * 1000 + 8000
                                Else
                                    iFit = Int(iFit * 250 / 1000) * 1000 + 6000
                                End If
                            ElseIf iOfferYears = 3 Then
                                iFit = Int(iFit * 250 / 1000) * 1000 + 6000
                            ElseIf iOfferYears = 4 Then
                                iFit = Int(iFit * 100 / 1000) * 1000 + 4000
                            End If

                            ' Continuing that example, the coach accepts at 75 percent (118,500)
                            ' or more. Between 50 and 75 percent the coach counters by asking for
                            ' 90 percent (142,200), and below 50 percent the coach refuses.
                            If TeamList.Item(iTeamOffer).GetCoachOfferSalary(iOfferYears) >= (iFit * 0.75) Then
                                bOK = True
                            ElseIf TeamList.Item(iTeamOffer).GetCoachOfferSalary(iOfferYears) >= (iFit * 0.5) Then
                                strM = "Coach - thank you for the offer to join your staff but it is not what I am looking for. " _
                                    & "If you could get closer to $" & Format(Int(iFit * 0.9), "0,000") & " that might be something " _
                                    & "I would consider. Thanks, hope to hear back from you.<br><br><br>" _
                                    & "Coach<br>" & CoachList.Item(i).GetFirstName & " " & CoachList.Item(i).GetLastName
                            Else
                                strM = "Coach - thank you for the offer to join your staff but I'm not really interested in " _
                                    & "the job at your school. Thanks again, Coach and good luck next season.<br><br><br>" _
                                    & "Coach<br>" & CoachList.Item(i).GetFirstName & " " & CoachList.Item(i).GetLastName
                            End If

                        End If

                        ' On acceptance the coach is first removed from any assistant slot of the
                        ' old team. A human head coach of that team then gets a leaving email.
                        If bOK Then

                            If CoachList.Item(i).TeamID > 0 Then
                                For ii = 2 To 4
                                    If TeamList.Item(CoachList.Item(i).TeamID).GetCoachID(ii) = CoachList.Item(i).CoachID Then
                                        TeamList.Item(CoachList.Item(i).TeamID).SetCoachID(0, ii)
                                    End If
                                Next

                                If TeamList.Item(CoachList.Item(i).TeamID).HumanOwned And TeamList.Item(CoachList.Item(i).TeamID).GetCoachID(1) > 0 Then
                                    If CoachList.Item(TeamList.Item(CoachList.Item(i).TeamID).GetCoachID(1)).IsHuman Then
                                        strM = "Coach - thank you for the time I have spent as a member of your staff. I've been offered " _
                                            & "another coaching position at " & TeamList.Item(iTeamOffer).GetSchoolName() & " and have decided " _
                                            & "to accept it. Thanks again, Coach and good luck next season.<br><br><br>" _
                                            & "Former Assistant Coach<br>" & CoachList.Item(i).GetFirstName & " " & CoachList.Item(i).GetLastName

                                        aPara = New List(Of Au.DataAccess.insertParameterSQLite)
                                        aPara.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@From", .value = CoachList.Item(i).GetFirstName & " " & CoachList.Item(i).GetLastName})
                                        aPara.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@Subject", .value = "Job Offer"})
                                        aPara.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@Message", .value = strM})
                                        aPara.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@Day", .value = League.GameDate})
                                        aPara.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@CoachID", .value = CoachList.Item(TeamList.Item(CoachList.Item(i).TeamID).GetCoachID(1)).CoachID})
                                        aPara.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
                                        aPara.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
                                        aPara.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@Read", .value = 0})
                                        aPara.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@Player", .value = 0})
                                        aPara.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@TeamID", .value = CoachList.Item(TeamList.Item(CoachList.Item(i).TeamID).GetCoachID(1)).TeamID})
                                        aPara.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@Type", .value = "asstleave"})

                                        insertSQL = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
                                        g_ownerDB(CoachList.Item(TeamList.Item(CoachList.Item(i).TeamID).GetCoachID(1)).CoachID).preparedInsert(insertSQL, aPara, Nothing)
                                        If CoachList.Item(TeamList.Item(CoachList.Item(i).TeamID).GetCoachID(1)).CoachID = League.CoachLoaded Then
                                            Call PlayNonLoopSound("app\sound\email.wav")
                                        End If
                                    End If
                                End If

                            End If

                            ' The new contract copies salary and years from the winning slot's
                            ' offer, and Level becomes that slot number.
                            .Item(i).TeamID = iTeamOffer
                            .Item(i).ContractPerYear = TeamList.Item(iTeamOffer).GetCoachOfferSalary(iOfferYears)
                            .Item(i).ContractYears = TeamList.Item(iTeamOffer).GetCoachOfferYears(iOfferYears)
                            .Item(i).Level = iOfferYears

                            ' With slot 1 the coach is added to the mentor's protege list in the
                            ' first empty of 100 places. Otherwise the hiring team's head coach,
                            ' if there is one, becomes the mentor.
                            If iOfferYears = 1 And .Item(i).Mentor > 0 Then
                                For ii = 1 To CoachList.Count
                                    If .Item(ii).UniqueCID = .Item(i).Mentor Then
                                        For iCount = 1 To 100
                                            If .Item(ii).GetProteges(iCount) = 0 Then
                                                .Item(ii).SetProteges(.Item(i).UniqueCID, iCount)
                                                iCount = 100
                                            End If
                                        Next
                                        ii = .Count
                                    End If
                                Next
                            Else
                                If TeamList.Item(iTeamOffer).GetCoachID(1) > 0 Then
                                    .Item(i).Mentor = CoachList.Item(TeamList.Item(iTeamOffer).GetCoachID(1)).UniqueCID
                                End If
                            End If

                            ' The coach fills the slot that was offered. A later round will not
                            ' offer for it again, because the slot is no longer 0.
                            TeamList.Item(iTeamOffer).SetCoachID(.Item(i).CoachID, iOfferYears)
                            ' Slot numbers 2 to 4 are shown as assistant 1 to 3.
                            sFAResult = sFAResult & "<br>" & CoachList.Item(i).GetFirstName & " " & CoachList.Item(i).GetLastName & " " _
                                & "takes the job of assistant number " & iOfferYears - 1 & " with " & TeamList.Item(iTeamOffer).GetSchoolName
                        Else
                            ' A refusal sends strM, built in the branch above, to the offering
                            ' team's head coach when that coach is human.
                            If CoachList.Item(TeamList.Item(iTeamOffer).GetCoachID(1)).IsHuman Then
                                aPara = New List(Of Au.DataAccess.insertParameterSQLite)
                                aPara.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@From", .value = CoachList.Item(i).GetFirstName & " " & CoachList.Item(i).GetLastName})
                                aPara.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@Subject", .value = "Job Offer"})
                                aPara.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@Message", .value = strM})
                                aPara.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@Day", .value = League.GameDate})
                                aPara.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@CoachID", .value = CoachList.Item(TeamList.Item(iTeamOffer).GetCoachID(1)).CoachID})
                                aPara.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
                                aPara.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
                                aPara.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@Read", .value = 0})
                                aPara.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@Player", .value = 0})
                                aPara.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@TeamID", .value = CoachList.Item(TeamList.Item(iTeamOffer).GetCoachID(1)).TeamID})
                                aPara.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@Type", .value = "asstreject"})

                                insertSQL = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
                                g_ownerDB(CoachList.Item(TeamList.Item(iTeamOffer).GetCoachID(1)).CoachID).preparedInsert(insertSQL, aPara, Nothing)
                                If CoachList.Item(TeamList.Item(iTeamOffer).GetCoachID(1)).CoachID = League.CoachLoaded Then
                                    Call PlayNonLoopSound("app\sound\email.wav")
                                End If
                            End If
                        End If

                    End If

                End If
            Next
        End With

        ' Clearing every offer here means the user's offers must be entered again after each
        ' round.
        For iii = 1 To TeamList.Count
            For ii = 2 To 4
                TeamList.Item(iii).SetCoachOffering(0, ii)
                TeamList.Item(iii).SetCoachOfferSalary(0, ii)
                TeamList.Item(iii).SetCoachOfferYears(0, ii)
            Next
        Next

    End Sub

    ''' <summary>
    ''' Lists every team with any empty slot, head coach or assistant, sorted by school name. Each
    ''' entry shows the logo, prestige stars and the missing positions.
    ''' </summary>
    Public Function loadShowOpenJobs(ByVal webui As WebUI, ByVal jsonObj As Object) As Object

        Dim sListBox As String
        Dim htm As String
        Dim sTemp2 As String
        Dim bFound As Boolean
        Dim sNeed As String

        Dim sTeams(363) As String
        Dim iTeams(363) As Integer

        ' Names and team IDs are copied into 1-based parallel arrays and bubble sorted by name,
        ' swapping both arrays together. TeamList.Count passes are enough to finish the order. The
        ' ID swap goes through the string temp and back through CInt.
        For i = 1 To TeamList.Count
            sTeams(i) = TeamList.Item(i).GetSchoolName
            iTeams(i) = TeamList.Item(i).TeamID
        Next
        For i = 1 To TeamList.Count
            For n = 1 To TeamList.Count - 1
                If sTeams(n) > sTeams(n + 1) Then
                    htm = sTeams(n)
                    sTeams(n) = sTeams(n + 1)
                    sTeams(n + 1) = htm
                    sTemp2 = iTeams(n)
                    iTeams(n) = iTeams(n + 1)
                    iTeams(n + 1) = CInt(sTemp2)
                End If
            Next
        Next

        sListBox = ""
        sListBox = "<div class='ui inverted list'>"
        For i = 1 To TeamList.Count
            ' After sorting, each team is fetched by iTeams(i), so TeamList is indexed by TeamID
            ' here.
            With TeamList.Item(iTeams(i))

                bFound = False
                sNeed = ""
                ' Needs are joined with commas in slot order. For example, empty slots 1 and 3
                ' give "Head Coach, 2nd Assistant Coach".
                For ii = 1 To 4
                    If .GetCoachID(ii) = 0 Then
                        If ii = 1 Then
                            sNeed = "Head Coach"
                        ElseIf ii = 2 Then
                            If Not bFound Then
                                sNeed = "1st Assistant Coach"
                            Else
                                sNeed = sNeed & ", 1st Assistant Coach"
                            End If
                        ElseIf ii = 3 Then
                            If Not bFound Then
                                sNeed = "2nd Assistant Coach"
                            Else
                                sNeed = sNeed & ", 2nd Assistant Coach"
                            End If
                        ElseIf ii = 4 Then
                            If Not bFound Then
                                sNeed = "3rd Assistant Coach"
                            Else
                                sNeed = sNeed & ", 3rd Assistant Coach"
                            End If
                        End If
                        bFound = True
                    End If
                Next

                If bFound Then
                    sListBox = sListBox & "<div class='item'>"
                    sListBox = sListBox & "<img class='ui image' style='width:25px; height:25px' src='disk:" & "//graphics/logos/" & .GetLogoPath & "'>"
                    sListBox = sListBox & "<div class='content'>"
                    ' Human-owned teams get an id badge icon before their name.
                    If .HumanOwned Then
                        sListBox = sListBox & "<div class='header' style='margin-top:5px;'><i class='id badge icon'></i>&nbsp;<a teamID = " & .TeamID & " class ='team-link'>" & .GetSchoolName() & " " & .GetMascotName() & "</a>&nbsp;&nbsp;&nbsp; [PRESTIGE : " & GetPrestigeSmallStarCode(.CurrentPrestige + .HistoricalPrestige) & "]&nbsp;&nbsp;&nbsp;" & sNeed & "</div>"
                    Else
                        sListBox = sListBox & "<div class='header' style='margin-top:5px;'><a teamID = " & .TeamID & " class ='team-link'>" & .GetSchoolName() & " " & .GetMascotName() & "</a>&nbsp;&nbsp;&nbsp; [PRESTIGE : " & GetPrestigeSmallStarCode(.CurrentPrestige + .HistoricalPrestige) & "]&nbsp;&nbsp;&nbsp;" & sNeed & "</div>"
                    End If

                    sListBox = sListBox & "</div>"
                    sListBox = sListBox & "</div>"
                End If

            End With
        Next

        sListBox = sListBox & "</div>"

        ' The whole list replaces #jobopenlist. When no team has an opening, only the empty list
        ' wrapper remains.
        webui.html("#jobopenlist", sListBox & "", False)

        Return Nothing

    End Function


End Class
