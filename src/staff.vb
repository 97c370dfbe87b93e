' Runs the coaching staff page. It fills the page regions with budget, available-coach, help and
' per-slot coach panels, and returns a payload of flags, star ratings and the team color to the
' page script. It also handles the fire, promote, demote and contract-extension dialogs for the
' four coaching slots. Each dialog takes two calls: a load method reads the slot from the script
' object's i1 value, stores the slot and coach in class fields and writes the dialog text; the
' matching accept method then acts on those fields and reloads staff.html. The accept methods
' therefore depend on their load method having run first on the same handler instance.
Imports System.Collections.Specialized
Imports ElectricUI

''' <summary>
''' Page handler whose private fields carry dialog state from a load call to its accept call; the
''' background comes from GetBackgroundURL.
''' </summary>
Public Class staff

    Inherits BasePageHandler
    Implements ICustomPageBackground

    ''' <summary>
    ''' Team color as an HTML hex string, kept between calls on this instance. returnItems fills it
    ''' from the team's primary color when it is empty and returns it under the color key.
    ''' loadNegotiateCoach declares a local of the same name, so its reply text never touches this
    ''' field.
    ''' </summary>
    Private sColor As String
    Private lBudgetStatus As Long
    ''' <summary>
    ''' CoachList index of the coach in the slot chosen by the last fire, promote, demote or
    ''' negotiate dialog; every accept method acts on this coach.
    ''' </summary>
    Private intCoach As Integer
    Private iFound As Integer
    Private lContract As Integer
    Private lLastOffer As Integer
    ''' <summary>
    ''' Contract length offered by loadNegotiateCoach; 0 marks a refused negotiation, and
    ''' loadAcceptNegotiateCoach rejects it.
    ''' </summary>
    Private intYears As Integer
    ''' <summary>
    ''' Slot number chosen in the last dialog, taken from the script object's i1 value. Promotion
    ''' moves the coach to intPosition - 1 and demotion to intPosition + 1.
    ''' </summary>
    Private intPosition As Integer
    ''' <summary>
    ''' Outcome of the last demotion check. 0 means the coach accepts; 1 means he may quit, which
    ''' loadAcceptDemoteCoach settles with a second 50% roll.
    ''' </summary>
    Private intSituation As Integer
    ''' <summary>
    ''' Salary worked out by the last promote or negotiate dialog; 0 makes loadAcceptNegotiateCoach
    ''' refuse the extension. The fire and demote accept methods declare their own local of this
    ''' name instead.
    ''' </summary>
    Private lAmount As Long
    ''' <summary>
    ''' Raise set by loadPromoteCoach and added to the coach's salary by loadAcceptPromoteCoach.
    ''' </summary>
    Private iRaise As Integer
    ''' <summary>
    ''' Cleared on each page load; loadCloseNegotiateCoach reloads the page only while this is True.
    ''' </summary>
    Private bExtended As Boolean
    ''' <summary>
    ''' Full name of the coach in the current negotiation, shown in the demand text.
    ''' </summary>
    Private sCoach As String
    Private sPhotoChosen As String
    Private sTransaction As String

    Public Overrides Sub OnLoadStart(webui As ElectricUI.WebUI, queryStringParams As System.Collections.Specialized.NameValueCollection)

        ' The previous page name must be copied before sActiveForm is overwritten, or the record
        ' of where the user came from is lost.
        sLastForm = sActiveForm
        sActiveForm = "Staff"

    End Sub

    Public Overrides Sub JavaScriptContextCreated(webui As ElectricUI.WebUI)

    End Sub

    Public Overrides Sub OnLoadEnd(webui As ElectricUI.WebUI, queryStringParams As System.Collections.Specialized.NameValueCollection)
        Dim sLogoPath As String, sTitle As String
        Dim sToday As String

        sTitle = League.GetLeagueName
        ' The logo file is checked on disk first, so a league without one gets its plain name in
        ' the center region instead of a broken image.
        If fileExists(League.GetLogoPath & "assn/" & League.GetLeagueLogoPath()) Then
            sLogoPath = "<img style=vertical-align:middle height=27 src=disk://graphics/logos/assn/" & League.GetLeagueLogoPath() & "> " & sTitle
            webui.setCenterWindowRegion(sLogoPath)
        Else
            webui.setCenterWindowRegion(sTitle)
        End If

        ' The right region shows whatever text GetToday returns.
        sToday = GetToday()

        webui.setRightWindowRegion(sToday)

        ' Each load starts with no pending extension, so closing the negotiation dialog does not
        ' reload the page unless bExtended is set to True in between.
        bExtended = False

    End Sub

    Public Overrides Sub CloseDown(webui As ElectricUI.WebUI)
        ' On unload of this page

    End Sub

    Public Overrides Sub QueryUnload(webui As ElectricUI.WebUI, ByRef cancel As Boolean)

    End Sub

    Public Function GetBackgroundURL() As String Implements ICustomPageBackground.GetBackgroundURL
        ' Same background image for this page whatever team is loaded.
        Return "app://backgrounds/bg.png"
    End Function

    ''' <summary>
    ''' Builds the staff page in one pass: it writes HTML into the heading and slot elements and
    ''' returns a dictionary for the page script. The keys are ishuman, hasC1 to hasC4 (Y or N),
    ''' rating1 to rating20 (five per slot, in slot order) and color. Each branch adds every one of
    ''' its keys exactly once. A second Add of an existing key throws, so the filled-slot and
    ''' empty-slot branches must stay in step when edited.
    ''' </summary>
    Public Function returnItems(webui As WebUI, jsonObj As Object) As Object
        Dim dataPayload As New Dictionary(Of String, Object)
        Dim strHTML As String, iCoach As Integer
        Dim lBudgetSpent As Integer, iAssistant As Integer, sImg As String
        Dim iAB As Integer
        Dim iRate As Integer
        Dim sReport As String, sRole As String
        Dim oCoach As clsCoach

        ' ishuman is Y when the loaded user holds slot 1 or when no user is loaded, that is,
        ' UserLoaded is zero or below.
        If UserLoaded = TeamList(League.TeamLoaded).GetCoachID(1) Or UserLoaded <= 0 Then
            dataPayload.Add("ishuman", "Y")
        Else
            dataPayload.Add("ishuman", "N")
        End If

        ' reset this value if it didn't save correctly
        If sColor = "" Or sColor = " " Or sColor = Nothing Then
            ' In Visual Basic, comparing a String with Nothing using = gives the same result as
            ' comparing it with an empty string. The test above therefore also catches null, and
            ' the fallback converts the team's OLE primary color to #rrggbb, or uses black when no
            ' team is loaded.
            If League.TeamLoaded > 0 Then
                sColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(TeamList(League.TeamLoaded).PrimeColor))
            Else
                sColor = "#000000"
            End If
        End If

        ' Get budget status and # of availabvle coaches
        iAB = 0
        ' Counts coaches whose TeamID is 0, which the fire and quit paths below set when a coach
        ' leaves; the total feeds the Available Coaches statistic.
        For iCoach = 1 To CoachList.Count
            If CoachList(iCoach).TeamID = 0 Then
                iAB = iAB + 1
            End If
        Next iCoach
        ' Sums the salaries of slots 2 to 4 only and skips empty slots (id 0). Slot 1 is left out,
        ' matching the Asst. Coach Salaries label.
        lBudgetSpent = 0
        For iAssistant = 2 To 4
            If TeamList(League.TeamLoaded).GetCoachID(iAssistant) > 0 Then
                lBudgetSpent = lBudgetSpent + CoachList(TeamList(League.TeamLoaded).GetCoachID(iAssistant)).ContractPerYear
            End If
        Next iAssistant

        ' Budget stuff
        strHTML = "<div class='ui column' style='width:350px; height:250px; border-radius: 10px; margin:-14px; background-color: " & LightenColor(sColor, 0.15) & "'>"
        strHTML = strHTML & "<div class='ui one column grid'>"
        strHTML = strHTML & "<div class='ui column'>"
        ' Below one million the total is truncated to thousands, so 245,500 shows as $245k. From
        ' one million up it shows millions with one decimal, so 1,240,000 shows as $1.2m.
        If lBudgetSpent < 1000000 Then
            strHTML = strHTML & "<br><center><div class='ui big statistic'><div class='value' style='color:white'>$" & Int(lBudgetSpent / 1000) & "k</div><div class='label' style='color:white'>Asst. Coach Salaries</div></div></center><br><br>"
        Else
            strHTML = strHTML & "<br><center><div class='ui big statistic'><div class='value' style='color:white'>$" & Format(lBudgetSpent / 1000000, "0.0") & "m</div><div class='label' style='color:white'>Asst. Coach Salaries</div></div></center><br><br>"
        End If
        ' Percentage of OrigBudget with format 00.0. For example, 245,500 of 2,000,000 is 12.275,
        ' shown as 12.3%; values under ten keep a leading zero, such as 05.0%.
        strHTML = strHTML & "<center><div class='ui horizontal statistic'><div class='value' style='color:white'>" & Format((lBudgetSpent / TeamList(League.TeamLoaded).OrigBudget) * 100, "00.0") & "%</div><div class='label' style='color:white'>Of Total Budget</div></div></center><br><br>"
        strHTML = strHTML & "</div>"
        strHTML = strHTML & "</div>"
        strHTML = strHTML & "</div>"

        ' This panel is written through the global g_webUI, while the other panels use the webui
        ' argument.
        g_webUI.html("#budgetheading", strHTML & "", False)

        ' Coaches stuff
        strHTML = "<div class='ui column' style='width:350px; height:250px; border-radius: 10px; margin:-14px; background-color: " & LightenColor(sColor, 0.15) & "'>"
        strHTML = strHTML & "<div class='ui one column grid'>"
        strHTML = strHTML & "<div class='ui column'>"
        strHTML = strHTML & "<br><center><div class='ui big statistic'><div class='value' style='color:white'>" & iAB & "</div><div class='label' style='color:white'>Available Coaches</div></div></center><br><br>"
        strHTML = strHTML & "<center><button class='ui inverted button' style='width:275px' id='btnviewcoaches'>View Available Coaches</button></center>"
        strHTML = strHTML & "</div>"
        strHTML = strHTML & "</div>"
        strHTML = strHTML & "</div>"

        webui.html("#hireheading", strHTML & "", False)

        strHTML = "<div class='ui column' style='width:350px; height:250px; border-radius: 10px; margin:-14px'>"
        strHTML = strHTML & "<div class='ui one column grid'>"
        strHTML = strHTML & "<div class='ui column' style='width:95%'>"
        strHTML = strHTML & "<h2 class='ui center aligned icon header' style='color:white'><i class='lightbulb outline icon'></i>Staff Help</h2>"
        strHTML = strHTML & "<h5 class='ui header' style='color:white; margin-top:-3px; margin-left:3px'><i class='clipboard list icon'></i><div class='content'>Coaching Assignment Reports<div class='sub header' style='color:#f5f5f5'>Coaches assigned to each position report on items on this screen.</div></div></h5>"
        strHTML = strHTML & "<h5 class='ui header' style='color:white; margin-top:-3px; margin-left:3px'><i class='clipboard icon' style= 'cursor:pointer' id='btncoachhelp'></i><div class='content'>Coach Ratings<div class='sub header' style='color:#f5f5f5'>For details on how the coach ratings work please click the clipboard icon</div></div></h5>"
        strHTML = strHTML & "</div>"
        strHTML = strHTML & "</div>"
        strHTML = strHTML & "</div>"

        webui.html("#staffheading", strHTML & "", False)

        ' reset the reports
        webui.html("#recruitingheading", "", False)
        ' The three report panels are emptied before the slots are drawn, so a report stays
        ' visible only when an assistant below holds that assignment.
        webui.html("#scoutingheading", "", False)
        webui.html("#practiceheading", "", False)

        ' The slot 1 card shows the photo, full career details and five star ratings. The
        ' assistant cards for slots 2 to 4 show fewer details plus the assigned role.
        If TeamList(League.TeamLoaded).GetCoachID(1) > 0 Then
            dataPayload.Add("hasC1", "Y")
            oCoach = CoachList(TeamList(League.TeamLoaded).GetCoachID(1))
            ' Load pic
            sImg = "disk://graphics/coaches/" & oCoach.GetCoachPhoto()
            webui.html("#imgstaffpic1", "<img src='" & sImg & "' style='max-width:185px; max-height:135px'>", False)

            ' A photo path that starts with fac/ gets a second clothing image chosen by
            ' CoachStyle, with 1.png when CoachStyle is zero or below; any other photo clears the
            ' clothing image.
            If oCoach.GetCoachPhoto().Substring(0, 4) = "fac/" Then
                If oCoach.CoachStyle > 0 Then
                    sImg = CoachList(TeamList(League.TeamLoaded).GetCoachID(1)).CoachStyle & ".png"
                    webui.html("#imgclothespic1", "<img src='disk://graphics/coaches/clothes/" & sImg & "' style='max-width:185px; max-height:135px'>", False)
                Else
                    webui.html("#imgclothespic1", "<img src='disk://graphics/coaches/clothes/1.png' style='max-width:185px; max-height:135px'>", False)
                End If
            Else
                webui.html("#imgclothespic1", "<img src=''>", False)
            End If
            webui.html("#coach1name", "<a coachID=" & oCoach.CoachID & " class='coach-link'>" & oCoach.GetFirstName() & " " & oCoach.GetLastName() & "</a>", False)
            ' Format 0,000 pads to at least four digits, so a salary of 850 would read $0,850
            ' while 85,000 reads $85,000.
            webui.html("#coach1info", "<h5 style='color:#F3F4F4'><i class='birthday cake icon'></i> " & oCoach.CoachAge & " years old<br /><i class='briefcase icon'></i> " & oCoach.CoachExperience & " years experience<br /><i class='money check alternate icon'></i> $" & Format(oCoach.ContractPerYear, "0,000") & " per year<br /><i class='clock icon'></i> " & oCoach.ContractYears & " years remaining<br /><i class='piggy bank icon'></i> $" & Format(oCoach.CareerEarnings, "0,000") & " career earnings<br /><i class='thumbs up icon'></i> " & oCoach.CoachWins & "-" & oCoach.CoachLosses & " W/L record<br /><i class='trophy icon'></i> " & oCoach.Championships & " championships<br /></h5>", False)

            ' Each skill is reduced to 1 to 5 stars through GetStarRating. Ratings 1 to 5 belong
            ' to slot 1, 6 to 10 to slot 2, 11 to 15 to slot 3 and 16 to 20 to slot 4.
            iRate = GetStarRating(oCoach.GetOffSkill(1))
            dataPayload.Add("rating1", iRate)
            iRate = GetStarRating(oCoach.GetDefSkill(1))
            dataPayload.Add("rating2", iRate)
            iRate = GetStarRating(oCoach.GetScouting(1))
            dataPayload.Add("rating3", iRate)
            iRate = GetStarRating(oCoach.GetRecruiting(1))
            dataPayload.Add("rating4", iRate)
            iRate = GetStarRating(oCoach.GetDevPlayer(1))
            dataPayload.Add("rating5", iRate)

            oCoach = Nothing
        Else
            ' An empty slot still sends all five of its rating keys as 0, so the script always
            ' receives rating1 to rating20.
            dataPayload.Add("hasC1", "N")
            webui.html("#imgstaffpic1", "<img src='disk://graphics/coaches/default.png' style='max-width:185px; max-height:135px'>", False)
            webui.html("#imgclothespic1", "<img src=''>", False)
            webui.html("#coach1info", "", False)
            dataPayload.Add("rating1", 0)
            dataPayload.Add("rating2", 0)
            dataPayload.Add("rating3", 0)
            dataPayload.Add("rating4", 0)
            dataPayload.Add("rating5", 0)
        End If

        ' Slots 2, 3 and 4 repeat the same steps, each with its own element ids and rating keys; a
        ' markup change in one slot has to be copied into the other two.
        If TeamList(League.TeamLoaded).GetCoachID(2) > 0 Then
            dataPayload.Add("hasC2", "Y")
            oCoach = CoachList(TeamList(League.TeamLoaded).GetCoachID(2))
            ' Load pic
            sImg = "disk://graphics/coaches/" & oCoach.GetCoachPhoto()
            webui.html("#imgstaffpic2", "<img src='" & sImg & "' style='max-width:120px; max-height:88px'>", False)

            If oCoach.GetCoachPhoto().Substring(0, 4) = "fac/" Then
                If oCoach.CoachStyle > 0 Then
                    sImg = CoachList(TeamList(League.TeamLoaded).GetCoachID(2)).CoachStyle & ".png"
                    webui.html("#imgclothespic2", "<img src='disk://graphics/coaches/clothes/" & sImg & "' style='max-width:120px; max-height:88px'>", False)
                Else
                    webui.html("#imgclothespic2", "<img src='disk://graphics/coaches/clothes/1.png' style='max-width:120px; max-height:88px'>", False)
                End If
            Else
                webui.html("#imgclothespic2", "<img src=''>", False)
            End If

            ' GetAssignedCoach(k) is compared with this slot's number for k = 1 recruiting, 2
            ' scouting and 3 practice, as the labels show. The checks run in that order, so a slot
            ' stored under several assignments reports only the first one that matches.
            If TeamList(League.TeamLoaded).GetAssignedCoach(1) = 2 Then
                sRole = "Assigned : RECRUITING"
                webui.html("#rrheader", "RECRUITING REPORT : " & oCoach.GetFirstName() & " " & oCoach.GetLastName(), False)
                ' GetCoachReport builds nothing unless the loaded user is a positive id in slot 1.
                ' In that case it returns Nothing, and appending "" turns that into an empty
                ' string for the panel.
                sReport = GetCoachReport(1, oCoach.CoachID)
                webui.html("#recruitingheading", sReport & "", False)
            ElseIf TeamList(League.TeamLoaded).GetAssignedCoach(2) = 2 Then
                sRole = "Assigned : SCOUTING"
                webui.html("#srheader", "SCOUTING REPORT : " & oCoach.GetFirstName() & " " & oCoach.GetLastName(), False)
                sReport = GetCoachReport(2, oCoach.CoachID)
                webui.html("#scoutingheading", sReport & "", False)
            ElseIf TeamList(League.TeamLoaded).GetAssignedCoach(3) = 2 Then
                sRole = "Assigned : PRACTICE"
                webui.html("#prheader", "PRACTICE REPORT : " & oCoach.GetFirstName() & " " & oCoach.GetLastName(), False)
                sReport = GetCoachReport(3, oCoach.CoachID)
                webui.html("#practiceheading", sReport & "", False)
            Else
                sRole = "Assigned : NONE "
            End If

            webui.html("#coach2name", "<a coachID=" & oCoach.CoachID & " class='coach-link'>" & oCoach.GetFirstName() & " " & oCoach.GetLastName() & "</a>", False)
            webui.html("#coach2info", "<h5 style='color:#F3F4F4'><i class='birthday cake icon'></i> " & oCoach.CoachAge & " years old<br /><i class='money check alternate icon'></i> $" & Format(oCoach.ContractPerYear, "0,000") & " per year<br /><i class='clock icon'></i> " & oCoach.ContractYears & " years remaining</h5>", False)
            webui.html("#coach2role", "<i class='briefcase icon'></i> " & sRole, False)

            iRate = GetStarRating(oCoach.GetOffSkill(1))
            dataPayload.Add("rating6", iRate)
            iRate = GetStarRating(oCoach.GetDefSkill(1))
            dataPayload.Add("rating7", iRate)
            iRate = GetStarRating(oCoach.GetScouting(1))
            dataPayload.Add("rating8", iRate)
            iRate = GetStarRating(oCoach.GetRecruiting(1))
            dataPayload.Add("rating9", iRate)
            iRate = GetStarRating(oCoach.GetDevPlayer(1))
            dataPayload.Add("rating10", iRate)

            oCoach = Nothing
        Else
            dataPayload.Add("hasC2", "N")
            webui.html("#imgstaffpic2", "<img src='disk://graphics/coaches/default.png' style='max-width:185px; max-height:135px'>", False)
            webui.html("#imgclothespic2", "<img src=''>", False)
            webui.html("#coach2info", "", False)
            webui.html("#coach2role", "", False)
            dataPayload.Add("rating6", 0)
            dataPayload.Add("rating7", 0)
            dataPayload.Add("rating8", 0)
            dataPayload.Add("rating9", 0)
            dataPayload.Add("rating10", 0)
            sReport = ""
        End If

        If TeamList(League.TeamLoaded).GetCoachID(3) > 0 Then
            dataPayload.Add("hasC3", "Y")
            oCoach = CoachList(TeamList(League.TeamLoaded).GetCoachID(3))
            ' Load pic
            sImg = "disk://graphics/coaches/" & oCoach.GetCoachPhoto()
            webui.html("#imgstaffpic3", "<img src='" & sImg & "' style='max-width:120px; max-height:88px'>", False)

            If oCoach.GetCoachPhoto().Substring(0, 4) = "fac/" Then
                If oCoach.CoachStyle > 0 Then
                    sImg = CoachList(TeamList(League.TeamLoaded).GetCoachID(3)).CoachStyle & ".png"
                    webui.html("#imgclothespic3", "<img src='disk://graphics/coaches/clothes/" & sImg & "' style='max-width:120px; max-height:88px'>", False)
                Else
                    webui.html("#imgclothespic3", "<img src='disk://graphics/coaches/clothes/1.png' style='max-width:120px; max-height:88px'>", False)
                End If
            Else
                webui.html("#imgclothespic3", "<img src=''>", False)
            End If

            If TeamList(League.TeamLoaded).GetAssignedCoach(1) = 3 Then
                sRole = "Assigned : RECRUITING"
                webui.html("#rrheader", "RECRUITING REPORT : " & oCoach.GetFirstName() & " " & oCoach.GetLastName(), False)
                sReport = GetCoachReport(1, oCoach.CoachID)
                webui.html("#recruitingheading", sReport & "", False)
            ElseIf TeamList(League.TeamLoaded).GetAssignedCoach(2) = 3 Then
                sRole = "Assigned : SCOUTING"
                webui.html("#srheader", "SCOUTING REPORT : " & oCoach.GetFirstName() & " " & oCoach.GetLastName(), False)
                sReport = GetCoachReport(2, oCoach.CoachID)
                webui.html("#scoutingheading", sReport & "", False)
            ElseIf TeamList(League.TeamLoaded).GetAssignedCoach(3) = 3 Then
                sRole = "Assigned : PRACTICE"
                webui.html("#prheader", "PRACTICE REPORT : " & oCoach.GetFirstName() & " " & oCoach.GetLastName(), False)
                sReport = GetCoachReport(3, oCoach.CoachID)
                webui.html("#practiceheading", sReport & "", False)
            Else
                sRole = "Assigned : NONE "
            End If

            webui.html("#coach3name", "<a coachID=" & oCoach.CoachID & " class='coach-link'>" & oCoach.GetFirstName() & " " & oCoach.GetLastName() & "</a>", False)
            webui.html("#coach3info", "<h5 style='color:#F3F4F4'><i class='birthday cake icon'></i> " & oCoach.CoachAge & " years old<br /><i class='money check alternate icon'></i> $" & Format(oCoach.ContractPerYear, "0,000") & " per year<br /><i class='clock icon'></i> " & oCoach.ContractYears & " years remaining</h5>", False)
            webui.html("#coach3role", "<i class='briefcase icon'></i> " & sRole, False)

            iRate = GetStarRating(oCoach.GetOffSkill(1))
            dataPayload.Add("rating11", iRate)
            iRate = GetStarRating(oCoach.GetDefSkill(1))
            dataPayload.Add("rating12", iRate)
            iRate = GetStarRating(oCoach.GetScouting(1))
            dataPayload.Add("rating13", iRate)
            iRate = GetStarRating(oCoach.GetRecruiting(1))
            dataPayload.Add("rating14", iRate)
            iRate = GetStarRating(oCoach.GetDevPlayer(1))
            dataPayload.Add("rating15", iRate)

            oCoach = Nothing
        Else
            dataPayload.Add("hasC3", "N")
            webui.html("#imgstaffpic3", "<img src='disk://graphics/coaches/default.png' style='max-width:185px; max-height:135px'>", False)
            webui.html("#imgclothespic3", "<img src=''>", False)
            webui.html("#coach3info", "", False)
            webui.html("#coach3role", "", False)
            dataPayload.Add("rating11", 0)
            dataPayload.Add("rating12", 0)
            dataPayload.Add("rating13", 0)
            dataPayload.Add("rating14", 0)
            dataPayload.Add("rating15", 0)
        End If

        If TeamList(League.TeamLoaded).GetCoachID(4) > 0 Then
            dataPayload.Add("hasC4", "Y")
            oCoach = CoachList(TeamList(League.TeamLoaded).GetCoachID(4))
            ' Load pic
            sImg = "disk://graphics/coaches/" & oCoach.GetCoachPhoto()
            webui.html("#imgstaffpic4", "<img src='" & sImg & "' style='max-width:120px; max-height:88px'>", False)

            If oCoach.GetCoachPhoto().Substring(0, 4) = "fac/" Then
                If oCoach.CoachStyle > 0 Then
                    sImg = CoachList(TeamList(League.TeamLoaded).GetCoachID(4)).CoachStyle & ".png"
                    webui.html("#imgclothespic4", "<img src='disk://graphics/coaches/clothes/" & sImg & "' style='max-width:120px; max-height:88px'>", False)
                Else
                    webui.html("#imgclothespic4", "<img src='disk://graphics/coaches/clothes/1.png' style='max-width:120px; max-height:88px'>", False)
                End If
            Else
                webui.html("#imgclothespic4", "<img src=''>", False)
            End If


            If TeamList(League.TeamLoaded).GetAssignedCoach(1) = 4 Then
                sRole = "Assigned : RECRUITING"
                webui.html("#rrheader", "RECRUITING REPORT : " & oCoach.GetFirstName() & " " & oCoach.GetLastName(), False)
                sReport = GetCoachReport(1, oCoach.CoachID)
                webui.html("#recruitingheading", sReport & "", False)
            ElseIf TeamList(League.TeamLoaded).GetAssignedCoach(2) = 4 Then
                sRole = "Assigned : SCOUTING"
                webui.html("#srheader", "SCOUTING REPORT : " & oCoach.GetFirstName() & " " & oCoach.GetLastName(), False)
                sReport = GetCoachReport(2, oCoach.CoachID)
                webui.html("#scoutingheading", sReport & "", False)
            ElseIf TeamList(League.TeamLoaded).GetAssignedCoach(3) = 4 Then
                sRole = "Assigned : PRACTICE"
                webui.html("#prheader", "PRACTICE REPORT : " & oCoach.GetFirstName() & " " & oCoach.GetLastName(), False)
                sReport = GetCoachReport(3, oCoach.CoachID)
                webui.html("#practiceheading", sReport & "", False)
            Else
                sRole = "Assigned : NONE "
            End If

            webui.html("#coach4name", "<a coachID=" & oCoach.CoachID & " class='coach-link'>" & oCoach.GetFirstName() & " " & oCoach.GetLastName() & "</a>", False)
            webui.html("#coach4info", "<h5 style='color:#F3F4F4'><i class='birthday cake icon'></i> " & oCoach.CoachAge & " years old<br /><i class='money check alternate icon'></i> $" & Format(oCoach.ContractPerYear, "0,000") & " per year<br /><i class='clock icon'></i> " & oCoach.ContractYears & " years remaining</h5>", False)
            webui.html("#coach4role", "<i class='briefcase icon'></i> " & sRole, False)

            iRate = GetStarRating(oCoach.GetOffSkill(1))
            dataPayload.Add("rating16", iRate)
            iRate = GetStarRating(oCoach.GetDefSkill(1))
            dataPayload.Add("rating17", iRate)
            iRate = GetStarRating(oCoach.GetScouting(1))
            dataPayload.Add("rating18", iRate)
            iRate = GetStarRating(oCoach.GetRecruiting(1))
            dataPayload.Add("rating19", iRate)
            iRate = GetStarRating(oCoach.GetDevPlayer(1))
            dataPayload.Add("rating20", iRate)

            oCoach = Nothing
        Else
            dataPayload.Add("hasC4", "N")
            webui.html("#imgstaffpic4", "<img src='disk://graphics/coaches/default.png' style='max-width:185px; max-height:135px'>", False)
            webui.html("#imgclothespic4", "<img src=''>", False)
            webui.html("#coach4info", "", False)
            webui.html("#coach4role", "", False)
            dataPayload.Add("rating16", 0)
            dataPayload.Add("rating17", 0)
            dataPayload.Add("rating18", 0)
            dataPayload.Add("rating19", 0)
            dataPayload.Add("rating20", 0)
        End If

        dataPayload.Add("color", sColor)

        Return dataPayload

    End Function

    ''' <summary>
    ''' Maps a skill value to stars: 30 and below gives 1, 31 to 54 gives 2, 55 to 74 gives 3, 75 to
    ''' 89 gives 4, and 90 or more gives 5. The first band includes its upper bound and the later
    ''' bands do not, so 30 gives 1, 74 gives 3 and 75 gives 4. Negative values also give 1.
    ''' </summary>
    Private Function GetStarRating(iRating As Integer) As Integer

        If iRating <= 30 Then
            GetStarRating = 1
        ElseIf iRating < 55 Then
            GetStarRating = 2
        ElseIf iRating < 75 Then
            GetStarRating = 3
        ElseIf iRating < 90 Then
            GetStarRating = 4
        Else
            GetStarRating = 5
        End If

    End Function

    ''' <summary>
    ''' First step of firing: stores the slot and its coach in intPosition and intCoach for
    ''' loadAcceptFireCoach, then writes the warning text. The active key is Y when the user may
    ''' confirm directly, and N when the text tells them to email the commissioner.
    ''' </summary>
    Public Function loadFireCoach(webui As WebUI, jsonObj As Object) As Object
        Dim dataPayload As New Dictionary(Of String, Object)


        ' Reads the slot from the script object; the coach id is looked up from the loaded team at
        ' that slot, so an empty slot gives coach id 0.
        intPosition = CInt(getValueFromJSDataObject(jsonObj, "i1"))
        intCoach = TeamList(League.TeamLoaded).GetCoachID(intPosition)

        ' Changed to allow for offline now
        If (League.IsMPLeague <> True) Or UserLoaded = 0 Or League.GameType = SchoolType.iHighSchool Then
            ' Direct confirmation is offered outside multiplayer leagues, when UserLoaded is 0, or
            ' in high school games. In each case, day 56 and earlier gets the no-charge wording,
            ' which matches the refund that loadAcceptFireCoach makes on those days.
            If League.GameDate <= 56 Then
                webui.html("#firecoachtext", "<div class='description'>You are about to fire " & CoachList(intCoach).GetFirstName & " " & CoachList(intCoach).GetLastName & ". Since recruiting has not yet begun you will not be charged for this coach's contract if you fire him now. If you wish to fire the coach, click <b><i>Accept</i></b>. If you have changed your mind, click <b><i>Cancel</i></b>.</div>", False)
            Else
                webui.html("#firecoachtext", "<div class='description'>You are about to fire " & CoachList(intCoach).GetFirstName & " " & CoachList(intCoach).GetLastName & ". Before you do this be sure you have enough money left in your budget to hire a new coach at this position as you will be charged the entire salary for the new coach up front and will not get back the salary already charged from this coach. If you wish to fire the coach, click <b><i>Accept</i></b>. If you have changed your mind, click <b><i>Cancel</i></b> and you will not be charged.</div>", False)
            End If
            dataPayload.Add("active", "Y")
        Else
            If League.GameDate <= 56 Then
                webui.html("#firecoachtext", "<div class='description'>You are about to fire " & CoachList(intCoach).GetFirstName & " " & CoachList(intCoach).GetLastName & ". Since recruiting has not yet begun you will not be charged for this coach's contract if you fire him now. If you wish to fire the coach email your commissioner. If you have changed your mind, click <b><i>Cancel</i></b>.</div>", False)
            Else
                webui.html("#firecoachtext", "<div class='description'>You are about to fire " & CoachList(intCoach).GetFirstName & " " & CoachList(intCoach).GetLastName & ". Before you do this be sure you have enough money left in your budget to hire a new coach at this position as you will be charged the entire salary for the new coach up front and will not get back the salary already charged from this coach. If you wish to fire the coach email your commissioner. If you have changed your mind, click <b><i>Cancel</i></b> and you will not be charged.</div>", False)
            End If
            dataPayload.Add("active", "N")
        End If

        Return dataPayload

    End Function

    ''' <summary>
    ''' Completes a firing with the intPosition and intCoach left by loadFireCoach. The coach's
    ''' TeamID is set to 0, which is what returnItems counts as available, and his fire rating and
    ''' mentor values are cleared. The local lAmount hides the class field of the same name.
    ''' </summary>
    Public Function loadAcceptFireCoach(webui As WebUI, jsonObj As Object) As Object
        Dim lAmount As Integer, iCount As Integer

        ' Re-activate coach
        CoachList.Item(intCoach).TeamID = 0
        CoachList.Item(intCoach).FireRating = 0
        CoachList.Item(intCoach).Mentor = 0

        ' On day 56 or earlier, one year of salary goes back into the team's current budget. Later
        ' the coach is paid out instead: the full current year plus 60% of each further year. For
        ' example, 50,000 a year with 3 years left gives 50,000 + 30,000 + 30,000 = 110,000.
        If League.GameDate <= 56 Then
            ' return the money to the team's current budget
            TeamList(League.TeamLoaded).CurrentBudget = TeamList(League.TeamLoaded).CurrentBudget + CoachList.Item(intCoach).ContractPerYear
        Else
            ' Add the remaining contract to the coach's career earnings
            lAmount = CoachList.Item(intCoach).ContractPerYear
            ' The loop runs ContractYears - 1 times and does not run at all for one year or fewer.
            ' Int truncates each share, so a 33,333 salary adds 19,999 per extra year.
            For iCount = 2 To CoachList.Item(intCoach).ContractYears
                lAmount = lAmount + Int(CoachList.Item(intCoach).ContractPerYear * 0.6)
            Next
            CoachList.Item(intCoach).CareerEarnings = CoachList.Item(intCoach).CareerEarnings + lAmount
        End If

        ' Clear coach contract information
        CoachList.Item(intCoach).ContractYears = 0
        ' The contract fields are cleared only after the payout, because the steps above read
        ' ContractYears and ContractPerYear.
        CoachList.Item(intCoach).ContractPerYear = 0

        ' Update team coaches
        TeamList(League.TeamLoaded).SetCoachID(0, intPosition)

        ' Reloading staff.html draws the page again from the updated team and coach lists.
        webui.GoToPage("staff.html", True)

        Return Nothing

    End Function

    ''' <summary>
    ''' Prices a promotion from the chosen slot to the one above it and stores the raise in iRaise.
    ''' The new salary uses the rate of the target slot: a move from slot 3 uses the formula
    ''' loadNegotiateCoach applies to slot 2, but with a prestige total of 80 instead of 50 for the
    ''' higher rate, and a move from slot 4 uses the slot 3 formula.
    ''' </summary>
    Public Function loadPromoteCoach(webui As WebUI, jsonObj As Object) As Object
        Dim dataPayload As New Dictionary(Of String, Object), iSkills As Integer

        intPosition = CInt(getValueFromJSDataObject(jsonObj, "i1"))
        intCoach = TeamList(League.TeamLoaded).GetCoachID(intPosition)

        iRaise = 0

        With CoachList(intCoach)
            ' The sum of the five skills drives the salary formula below.
            iSkills = .GetOffSkill(1) + .GetDefSkill(1) + .GetDevPlayer(1) + .GetRecruiting(1) + .GetScouting(1)
        End With

        If intPosition = 3 Then
            If (TeamList(League.TeamLoaded).CurrentPrestige + TeamList(League.TeamLoaded).HistoricalPrestige) >= 80 Then
                ' Rate per skill point, truncated to whole thousands, plus a base. A skill sum of
                ' 301 at a prestige total of 80 or more gives Int(150.5) = 150, so 150,000 + 8,000
                ' = 158,000.
                lAmount = (Int(iSkills * 500 / 1000) * 1000) + 8000
            Else
                lAmount = (Int(iSkills * 350 / 1000) * 1000) + 8000
            End If
        ElseIf intPosition = 4 Then
            ' For a move from slot 4, a skill sum of 301 gives Int(75.25) = 75, so 75,000 + 6,000
            ' = 81,000.
            lAmount = (Int(iSkills * 250 / 1000) * 1000) + 6000
        End If

        ' The raise is the gap between the formula salary and current pay; a new salary of 81,000
        ' against a current 70,000 gives 11,000.
        iRaise = lAmount - CoachList(intCoach).ContractPerYear

        ' add a min 5% raise
        If iRaise <= 0 Then
            ' This fallback applies when the formula salary is not above current pay. Int
            ' truncates, so a current salary of 70,010 gives 3,500.
            iRaise = Int(CoachList(intCoach).ContractPerYear * 0.05)
        End If

        ' If in offline season then no raise is needed
        If TeamList(League.TeamLoaded).CurrentBudget > iRaise Or League.GameDate >= 351 Then
            ' Coach is willing to accept the change
            If (League.IsMPLeague <> True) Or UserLoaded = 0 Or League.GameType = SchoolType.iHighSchool Then
                ' Offline Dynasty / MP Commish Leages / Viewer
                webui.html("#promotecoachtext", "<div class='description'>" & CoachList.Item(intCoach).GetFirstName & " " & CoachList.Item(intCoach).GetLastName & " is very interested in the promotion and gladly will accept it with a raise of $" & Format(iRaise, "0,000") & ". If you wish to promote the coach, click <b><i>Accept</i></b>. If you have changed your mind, click <b><i>Cancel</i></b>.</div>", False)
                ' Same direct-confirmation rule as firing: Y allows Accept, while the multiplayer
                ' text points to the commissioner and returns N.
                dataPayload.Add("active", "Y")
            Else
                webui.html("#promotecoachtext", "<div class='description'>" & CoachList.Item(intCoach).GetFirstName & " " & CoachList.Item(intCoach).GetLastName & " is very interested in the promotion and gladly will accept it with a raise of $" & Format(iRaise, "0,000") & ". If you wish to promote the coach email your commissioner. If you have changed your mind, click <b><i>Cancel</i></b>.</div>", False)
                dataPayload.Add("active", "N")
            End If
        Else
            ' Reached when the current budget does not exceed the raise and the day is before 351.
            ' The budget must be strictly greater, so a budget exactly equal to the raise is
            ' refused.
            webui.html("#promotecoachtext", "<div class='description'>" & CoachList.Item(intCoach).GetFirstName & " " & CoachList.Item(intCoach).GetLastName & " is very interested in the promotion but unfortunately you do not have the budget to pay him more money.</div>", False)
            dataPayload.Add("active", "N")
        End If


        Return dataPayload

    End Function

    ''' <summary>
    ''' Applies the promotion using intPosition, intCoach and iRaise from loadPromoteCoach: it
    ''' empties the old slot, writes the coach into the slot above, and always adds the raise to his
    ''' salary.
    ''' </summary>
    Public Function loadAcceptPromoteCoach(webui As WebUI, jsonObj As Object) As Object

        ' Remove current coach
        TeamList(League.TeamLoaded).SetCoachID(0, intPosition)

        ' Move coach into next position
        TeamList(League.TeamLoaded).SetCoachID(intCoach, intPosition - 1)

        ' Give coach raise
        CoachList.Item(intCoach).ContractPerYear = CoachList.Item(intCoach).ContractPerYear + iRaise
        ' But if after January 1st just accept the raise and don't take it away
        If League.GameDate < 351 Then
            ' From day 351 on the raise is not charged to the current budget, matching the promote
            ' check, which ignores the budget on those days.
            TeamList(League.TeamLoaded).CurrentBudget = TeamList(League.TeamLoaded).CurrentBudget - iRaise
        End If

        webui.GoToPage("staff.html", True)

        Return Nothing

    End Function

    ''' <summary>
    ''' Decides, before the user confirms, whether the coach will accept a move from intPosition
    ''' down to intPosition + 1. It stores 0 or 1 in intSituation for loadAcceptDemoteCoach.
    ''' </summary>
    Public Function loadDemoteCoach(webui As WebUI, jsonObj As Object) As Object
        Dim dataPayload As New Dictionary(Of String, Object), iOdds As Integer, lWhim As Integer

        intPosition = CInt(getValueFromJSDataObject(jsonObj, "i1"))
        intCoach = TeamList(League.TeamLoaded).GetCoachID(intPosition)

        ' Check to see if he takes the news good or not
        If (CoachList.Item(intCoach).Level - (intPosition + 1)) >= -1 And CoachList.Item(intCoach).CoachWins < 75 Then
            ' iOdds is the percent chance of the unhappy outcome. It is 20 when Level is at least
            ' intPosition and the coach has fewer than 75 wins; for example, slot 2 with Level 2
            ' gives 2 - 3 = -1, which passes. Otherwise it is 90.
            iOdds = 20
        Else
            iOdds = 90
        End If
        ' A roll above iOdds means the coach accepts, so acceptance comes 80% of the time at odds
        ' 20 and 10% of the time at odds 90.
        lWhim = RandomRange(1, 100)
        ' Same direct-confirmation rule as firing and promotion; the roll is made in both
        ' branches, so intSituation is set even when the user can only email the commissioner.
        If (League.IsMPLeague <> True) Or UserLoaded = 0 Or League.GameType = SchoolType.iHighSchool Then
            ' Offline Dynasty / MP Commish Leages / Viewer

            If lWhim > iOdds Then
                'coach will demote
                webui.html("#demotecoachtext", "<div class='description'>" & CoachList.Item(intCoach).GetFirstName & " " & CoachList.Item(intCoach).GetLastName & " is regretfully willing to accept this demotion in the coaching hierarchy however he wants you to know that the idea of demoting him has caused him some grief and following through will certainly hurt his attitude in the short run. If you wish to demote the coach, click <b><i>Accept</i></b>. If you have changed your mind, click <b><i>Cancel</i></b>.</div>", False)
                intSituation = 0
            Else
                'coach will quit
                webui.html("#demotecoachtext", "<div class='description'>" & CoachList.Item(intCoach).GetFirstName & " " & CoachList.Item(intCoach).GetLastName & " is unwilling To accept this demotion in the coaching hierarchy. He wants you to know that the idea of demoting him has upset him and if you follow through with it then he will likely quit and you will be forced To buyout 75% of his entire contract. If you wish to demote the coach, click <b><i>Accept</i></b>. If you have changed your mind, click <b><i>Cancel</i></b>.</div>", False)
                ' intSituation 1 marks only a risk; whether he actually quits is rolled again when
                ' the demotion is accepted.
                intSituation = 1
            End If
            dataPayload.Add("active", "Y")
        Else
            If lWhim > iOdds Then
                'coach will demote
                webui.html("#demotecoachtext", "<div class='description'>" & CoachList.Item(intCoach).GetFirstName & " " & CoachList.Item(intCoach).GetLastName & " is regretfully willing to accept this demotion in the coaching hierarchy however he wants you to know that the idea of demoting him has caused him some grief and following through will certainly hurt his attitude in the short run. If you wish to demote the coach email your commissioner. If you have changed your mind, click <b><i>Cancel</i></b>.</div>", False)
                intSituation = 0
            Else
                'coach will quit
                webui.html("#demotecoachtext", "<div class='description'>" & CoachList.Item(intCoach).GetFirstName & " " & CoachList.Item(intCoach).GetLastName & " is unwilling To accept this demotion in the coaching hierarchy. He wants you to know that the idea of demoting him has upset him and if you follow through with it then he will likely quit and you will be forced To buyout 75% of his entire contract. If you wish to demote the coach email your commissioner. If you have changed your mind, click <b><i>Cancel</i></b>.</div>", False)
                intSituation = 1
            End If
            dataPayload.Add("active", "N")
        End If

        Return dataPayload


    End Function

    ''' <summary>
    ''' Acts on intPosition, intCoach and intSituation from loadDemoteCoach. Both outcomes first
    ''' move the coach down one slot. In the unhappy case a 50% roll decides a quit, which empties
    ''' the new slot, frees and pays out the coach, and may store a quit email for the user.
    ''' </summary>
    Public Function loadAcceptDemoteCoach(webui As WebUI, jsonObj As Object) As Object
        Dim insertParams As New List(Of Au.DataAccess.insertParameterSQLite)
        Dim iCount As Integer, lAmount As Integer

        If intSituation = 0 Then
            ' Coach willl demote
            'remove coach from current pos
            TeamList(League.TeamLoaded).SetCoachID(0, intPosition)
            'move coach into next pos
            TeamList(League.TeamLoaded).SetCoachID(intCoach, intPosition + 1)
        Else
            'remove coach from current pos
            TeamList(League.TeamLoaded).SetCoachID(0, intPosition)
            'move coach into next pos
            TeamList(League.TeamLoaded).SetCoachID(intCoach, intPosition + 1)
            ' Now coach has 50% chance to quit
            If RandomRange(1, 100) <= 50 Then
                ' Coach quits
                TeamList(League.TeamLoaded).SetCoachID(0, intPosition + 1)
                ' Clear out all his information
                CoachList.Item(intCoach).TeamID = 0
                ' Frees the coach the same way loadAcceptFireCoach does, but his mentor value is
                ' left unchanged.
                CoachList.Item(intCoach).FireRating = 0
                lAmount = CoachList.Item(intCoach).ContractPerYear
                ' The payout matches firing after day 56: the first year in full plus Int of 60%
                ' of each later year, so 40,000 over 2 years gives 64,000.
                For iCount = 2 To CoachList.Item(intCoach).ContractYears
                    lAmount = lAmount + Int(CoachList.Item(intCoach).ContractPerYear * 0.6)
                Next
                ' Clear coach contract information
                CoachList.Item(intCoach).ContractYears = 0
                ' The contract fields are zeroed only after the loop has read them, and the payout
                ' is then added to career earnings.
                CoachList.Item(intCoach).ContractPerYear = 0
                CoachList.Item(intCoach).CareerEarnings = CoachList.Item(intCoach).CareerEarnings + lAmount
                ' The quit email is stored only when the loaded user holds slot 1. It goes into
                ' that user's owner database through named parameters that match the INSERT below.
                If TeamList(League.TeamLoaded).GetCoachID(1) = UserLoaded Then
                    ' add the email message to the owners profile
                    insertParams = New List(Of Au.DataAccess.insertParameterSQLite)
                    insertParams.Add(New Au.DataAccess.insertParameterSQLite With {
                        .name = "@From",
                        .value = CoachList.Item(intCoach).GetFirstName & " " & CoachList.Item(intCoach).GetLastName
                    })
                    insertParams.Add(New Au.DataAccess.insertParameterSQLite With {
                        .name = "@Subject",
                        .value = "I Quit!"
                    })
                    insertParams.Add(New Au.DataAccess.insertParameterSQLite With {
                        .name = "@Message",
                        .value = "I told you that I was unwilling to accept a demotion in the coaching staff of this team. I hereby tender my resignation from your team."
                    })
                    insertParams.Add(New Au.DataAccess.insertParameterSQLite With {
                        .name = "@Day",
                        .value = League.GameDate
                    })
                    ' CoachID and TeamID name the slot 1 coach who receives the message, not the
                    ' coach who quit.
                    insertParams.Add(New Au.DataAccess.insertParameterSQLite With {
                        .name = "@CoachID",
                        .value = CoachList(TeamList(League.TeamLoaded).GetCoachID(1)).CoachID
                    })
                    insertParams.Add(New Au.DataAccess.insertParameterSQLite With {
                        .name = "@ActionNeeded",
                        .value = 0
                    })
                    insertParams.Add(New Au.DataAccess.insertParameterSQLite With {
                        .name = "@ActionTaken",
                        .value = 0
                    })
                    insertParams.Add(New Au.DataAccess.insertParameterSQLite With {
                        .name = "@Read",
                        .value = 0
                    })
                    insertParams.Add(New Au.DataAccess.insertParameterSQLite With {
                        .name = "@Player",
                        .value = 0
                    })
                    insertParams.Add(New Au.DataAccess.insertParameterSQLite With {
                        .name = "@TeamID",
                        .value = CoachList(TeamList(League.TeamLoaded).GetCoachID(1)).TeamID
                    })
                    insertParams.Add(New Au.DataAccess.insertParameterSQLite With {
                        .name = "@Type",
                        .value = "coach quit"
                    })

                    ' Each column has a parameter of the same name; From is bracketed because it
                    ' is an SQL keyword.
                    Dim sSQLCommand As String = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
                    g_ownerDB(CoachList(UserLoaded).CoachID).preparedInsert(sSQLCommand, insertParams)
                    'play sound to indicate received email
                    If CoachList.Item(UserLoaded).CoachID = League.CoachLoaded Then
                        PlayNonLoopSound("app\sound\email.wav")
                    End If
                End If
            End If
        End If

        webui.GoToPage("staff.html", True)

        Return Nothing

    End Function

    ''' <summary>
    ''' Works out the terms a coach asks for an extension and stores them in lAmount and intYears
    ''' for loadAcceptNegotiateCoach. Both refusal branches set the two values to 0, which the
    ''' accept step rejects. The local sColor holds reply text and hides the field of the same name.
    ''' </summary>
    Public Function loadNegotiateCoach(webui As WebUI, jsonObj As Object) As Object
        Dim dataPayload As New Dictionary(Of String, Object), iSkills As Integer, sColor As String

        intPosition = CInt(getValueFromJSDataObject(jsonObj, "i1"))
        intCoach = TeamList(League.TeamLoaded).GetCoachID(intPosition)

        sCoach = CoachList.Item(intCoach).GetFirstName & " " & CoachList.Item(intCoach).GetLastName

        ' Check to see if he will talk about contracts
        If CoachList.Item(intCoach).ContractYears > 2 Then
            ' Coaches with more than two years left refuse, so terms are only offered at 0, 1 or 2
            ' remaining years.
            sColor = CoachList.Item(intCoach).GetFirstName & " " & CoachList.Item(intCoach).GetLastName & " is not interested in talking about a contract extension right now."
            lAmount = 0
            intYears = 0
            dataPayload.Add("active", "N")

            webui.html("#negotiatecoachtext", "<div class='description'><b>Reply :</b> " & sColor & "</div>", False)
            webui.html("#negactions", "", False)
        Else
            ' An Ambition of 4 or more also refuses. Slot 2 gets the reply about a head coaching
            ' offer, and any other slot asks for a promotion.
            If CoachList.Item(intCoach).Ambition >= 4 Then
                ' Coach is ambitious and using you to get a better job
                If intPosition = 2 Then
                    'head
                    sColor = CoachList.Item(intCoach).GetFirstName & " " & CoachList.Item(intCoach).GetLastName & " has decided he would like to see if he gets a head coaching offer first."
                Else
                    sColor = CoachList.Item(intCoach).GetFirstName & " " & CoachList.Item(intCoach).GetLastName & " would like to be promoted to a higher assistant."
                End If

                lAmount = 0
                intYears = 0
                dataPayload.Add("active", "N")

                webui.html("#negotiatecoachtext", "<div class='description'><b>Reply :</b> " & sColor & "</div>", False)
                webui.html("#negactions", "", False)
            Else
                Dim sSalary As String

                With CoachList.Item(intCoach)
                    iSkills = .GetOffSkill(1) + .GetDefSkill(1) + .GetDevPlayer(1) + .GetRecruiting(1) + .GetScouting(1)

                    ' The new length adds 1 to 3 years to the years remaining. With at most 2
                    ' remaining, intYears falls between 1 and 5.
                    intYears = (RandomRange(1, 3)) + .ContractYears
                End With

                ' Base salary by slot is the skill sum times a rate, truncated to whole thousands,
                ' plus a base. Slot 2 uses 500 at a prestige total of 50 or more, otherwise 350,
                ' plus 8,000; slot 3 uses 250 plus 6,000; slot 4 uses 100 plus 4,000.
                If intPosition = 2 Then
                    If (TeamList(League.TeamLoaded).CurrentPrestige + TeamList(League.TeamLoaded).HistoricalPrestige) >= 50 Then
                        lAmount = (Int(iSkills * 500 / 1000) * 1000) + 8000
                    Else
                        lAmount = (Int(iSkills * 350 / 1000) * 1000) + 8000
                    End If
                ElseIf intPosition = 3 Then
                    lAmount = (Int(iSkills * 250 / 1000) * 1000) + 6000
                ElseIf intPosition = 4 Then
                    lAmount = (Int(iSkills * 100 / 1000) * 1000) + 4000
                End If
                ' If the formula is below current pay, the demand is 103% of current pay;
                ' otherwise it is 105% of the formula. For slot 4 with a skill sum of 200, the
                ' formula gives 24,000: at a current 20,000 the demand is 25,200, and at a current
                ' 30,000 it is 30,900.
                If lAmount < CoachList.Item(intCoach).ContractPerYear Then
                    lAmount = Int(CoachList.Item(intCoach).ContractPerYear * 1.03)
                Else
                    lAmount = Int(lAmount * 1.05)
                End If
                sColor = CoachList.Item(intCoach).GetFirstName & " " & CoachList.Item(intCoach).GetLastName & " is willing to take a new contract."
                ' The demand text says the change is immediate, which the accept step carries out
                ' by overwriting ContractYears and ContractPerYear.
                sSalary = "$" & Format(lAmount, "0,000") & " per season for " & intYears & " years (contract will change immediately)"
                dataPayload.Add("active", "Y")

                webui.html("#negotiatecoachtext", "<div class='description'><b>Coach :</b> " & sCoach & "<br /><b>Reply :</b> " & sColor & "<br /><b>Demand :</b> " & sSalary & "</div>", False)
                ' #negactions is emptied in every branch.
                webui.html("#negactions", "", False)
            End If
        End If

        Return dataPayload

    End Function

    ''' <summary>
    ''' Applies the stored demand after two checks. Either failure shows a toast through g_webUI and
    ''' leaves the contract and the page untouched.
    ''' </summary>
    Public Function loadAcceptNegotiateCoach(webui As WebUI, jsonObj As Object) As Object
        Dim bOk As Boolean

        ' Make sure everything ok?
        bOk = True
        ' Under loadNegotiateCoach's limits intYears stays between 1 and 5, so this check covers
        ' any other value the field may hold.
        If intYears > 5 Then
            g_webUI.executeJavaScript("_e.include.msgboxToast('You cannot extend a contract out for more than a 5 years')")
            bOk = False
        End If
        ' A refused negotiation leaves both values at 0, so pressing Accept after a refusal only
        ' shows the warning.
        If lAmount = 0 Or intYears = 0 Then
            g_webUI.executeJavaScript("_e.include.msgboxToast('You cannot offer this extension')")
            bOk = False
        End If

        If bOk Then
            ' Coach accepts
            CoachList.Item(intCoach).ContractYears = intYears
            ' The new length replaces the years remaining instead of adding to them, since
            ' intYears already includes them.
            CoachList.Item(intCoach).ContractPerYear = lAmount

            ' kick back to the staff page for updates
            webui.GoToPage("staff.html", True)

        End If


        Return Nothing

    End Function

    ''' <summary>
    ''' Reloads staff.html only while bExtended is True; OnLoadEnd sets it to False on every load.
    ''' </summary>
    Public Function loadCloseNegotiateCoach(webui As WebUI, jsonObj As Object) As Object

        ' Update the page with the new coach info
        If bExtended Then
            webui.GoToPage("staff.html", True)
        End If

        Return Nothing

    End Function

    Public Function loadViewCoaches(webui As WebUI, jsonObj As Object) As Object

        webui.GoToPage("coachFA.html", True)

        Return Nothing

    End Function

    ''' <summary>
    ''' Builds one assistant's report as HTML; any iType other than 1 or 2 gives the practice
    ''' report. Nothing is built unless the loaded user is a positive id in slot 1. The recruiting
    ''' branch also rebuilds ShortList and refills CardOrder, and the scouting branch sets
    ''' g_SelectedScoutReport.
    ''' </summary>
    Private Function GetCoachReport(iType As Integer, iCID As Integer) As String
        Dim sReport As String, iScoutID As Integer, iGameDate As Integer, iTest As Integer
        Dim iCount As Integer, iCount2 As Integer
        Dim dataListEmail As New List(Of Dictionary(Of String, Object))

        ' Type 1 = Recruiting Report
        ' -- Coach will list all the players of interest in the shortlist of recruits in the recruit listing room
        ' Type 2 = Scouting Report
        ' -- Coach will check on upcoming opponent and list upcoming scouting form
        ' Type 3 = Practice Report
        ' -- Coach will give opinions on different aspects of the game and areas that need to be sharpened

        If UserLoaded = TeamList(League.TeamLoaded).GetCoachID(1) And UserLoaded > 0 Then
            If iType = 1 Then
                ' Recruiting Report
                sReport = "<div class='ui label' style='background-color:transparent; color:white'>"
                ' With no scholarships left, all candidate work is skipped and the report says so.
                If TeamList(League.TeamLoaded).ScholarshipsAvail > 0 Then
                    sReport = sReport & "<div class='detail' style='width:260px'>We have " & TeamList(League.TeamLoaded).ScholarshipsAvail & " scholarships left to offer.<br /><br />"
                    sReport = sReport & "I think we should take a look at these players.<br /><br />"

                    ' iCandidates holds RecruitList indexes of candidates and iCredits their credit
                    ' values at the same position. The two arrays are kept in step through the
                    ' sort.
                    Dim iNeed(5) As Boolean, iPos As Integer, iSATMin As Integer, iRID As Integer
                    ' The arrays are used from index 1 and index 0 stays unused; iConsidered is
                    ' both the candidate count and the last filled index.
                    Dim iConsidered As Integer, iCandidates(1800) As Integer, iCredits(1800) As Integer, iSpot As Integer, bAllow As Boolean
                    Dim sState As String, iPrestigeTotal As Integer, clRecruit As clsRecruit, iSignedPos(5) As Integer

                    ' iSignedPos counts, for positions 1 to 5, the recruits already committed to
                    ' this team, verbal or signed alike; the need check below adds it in.
                    For iCount = 1 To 5
                        iSignedPos(iCount) = 0
                    Next iCount
                    iConsidered = 0
                    ' Recruits with Year 0 must reach this test minimum; recruits with a Year
                    ' above 0 skip the test.
                    iSATMin = GetMinTestScore(TeamList(League.TeamLoaded).TeamID)
                    ' First pass: any recruit who is neither verbal nor signed, has positive
                    ' interest in this team and passes the test rule becomes a candidate, scored
                    ' by his scouted credits for this team. This pass has no cap on the count.
                    For iCount = 1 To RecruitList.Count
                        With RecruitList.Item(iCount)
                            If .CommittedTeam = League.TeamLoaded Then
                                iSignedPos(.Position) = iSignedPos(.Position) + 1
                            End If
                            If .Verbal = False And .Signed = False Then
                                ' basic criteria to consider a recruit for recruiting
                                iTest = .SAT
                                If .Interest(TeamList(League.TeamLoaded).TeamID) > 0 And ((iTest >= iSATMin And .Year = 0) Or .Year > 0) Then
                                    iConsidered = iConsidered + 1
                                    iCandidates(iConsidered) = iCount
                                    iCredits(iConsidered) = .ScoutedCredits(TeamList(League.TeamLoaded).TeamID)
                                End If
                            End If
                        End With
                    Next iCount
                    ' Make a list of the players that we really need
                    With TeamList(League.TeamLoaded)
                        ' A position counts as needed while committed recruits plus current
                        ' players there with Experience under 4 and Credits under 930 number 3 or
                        ' fewer. One signed recruit and two such players make 3, still a need;
                        ' four would not be.
                        For iCount = 1 To 5
                            iCount2 = iSignedPos(iCount)
                            For iPos = 1 To .NumPlayers
                                With PlayerList.Item(.GetCurrentPlayers(iPos))
                                    If .Position = iCount And .Experience < 4 And .Credits < 930 Then
                                        iCount2 = iCount2 + 1
                                    End If
                                End With
                            Next iPos
                            If iCount2 > 3 Then
                                iNeed(iCount) = False
                            Else
                                iNeed(iCount) = True
                            End If
                        Next iCount
                        ' iSpot is this team's id and is the key passed to ScoutedCredits in the
                        ' second pass.
                        iSpot = .TeamID
                        sState = .GetState
                        iPrestigeTotal = .CurrentPrestige + .HistoricalPrestige
                    End With
                    ' consider more recruits, but only those that my school would want me to consider
                    For iCount = 1 To RecruitList.Count
                        With RecruitList.Item(iCount)
                            ' Second pass: it runs only while there are fewer than 50 candidates
                            ' and adds at most one per recruit, so it stops at 50. Unlike the
                            ' first pass, it does not check interest.
                            If iConsidered < 50 Then
                                bAllow = True
                                ' The duplicate check covers slots 1 to 50. The second pass only
                                ' runs with fewer than 50 candidates, so every earlier entry lies
                                ' in that range, and unfilled slots hold 0, which never equals a
                                ' recruit index.
                                For iCount2 = 1 To 50
                                    If iCandidates(iCount2) = iCount Then
                                        bAllow = False
                                    End If
                                Next iCount2
                                If .SAT < iSATMin And .Year = 0 Then
                                    bAllow = False
                                End If
                                If bAllow = True Then
                                    If .Verbal = False And .Signed = False Then
                                        ' For recruits from close states, those with a potential
                                        ' of 1500 or less need a 20% roll and must fit under the
                                        ' prestige cap, and they are scored at 90% of their
                                        ' scouted credits.
                                        If GetCloseStates(sState, .GetHomeState) Then
                                            If .CreditsPot <= 1500 Then
                                                ' Only lower credit players from local areas
                                                If RandomRange(1, 100) <= 20 Then
                                                    ' The cap allows 200 per ten points of prestige,
                                                    ' plus one step. A prestige total of 65 gives (6 +
                                                    ' 1) * 200 = 1,400, and a total of 9 gives 200.
                                                    If .CreditsPot <= ((Int(iPrestigeTotal / 10) + 1) * 200) Then
                                                        iConsidered = iConsidered + 1
                                                        iCandidates(iConsidered) = iCount
                                                        iCredits(iConsidered) = .ScoutedCredits(iSpot) * 0.9
                                                    End If
                                                End If
                                            Else
                                                ' Higher-potential recruits from close states join
                                                ' outright at a prestige total of 50 or more; below
                                                ' that, only from day 159 and with a 40% roll.
                                                If iPrestigeTotal >= 50 Then
                                                    iConsidered = iConsidered + 1
                                                    iCandidates(iConsidered) = iCount
                                                    iCredits(iConsidered) = .ScoutedCredits(iSpot)
                                                Else
                                                    If League.GameDate >= 159 Then
                                                        If RandomRange(1, 100) <= 40 Then
                                                            iConsidered = iConsidered + 1
                                                            iCandidates(iConsidered) = iCount
                                                            iCredits(iConsidered) = .ScoutedCredits(iSpot)
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        Else
                                            ' Recruits from other areas need a potential of 1500
                                            ' or more, and below a prestige total of 50 only a 15%
                                            ' roll from day 159 adds them. Recruits from other
                                            ' areas under 1500 are never added.
                                            If .CreditsPot >= 1500 Then
                                                If iPrestigeTotal >= 50 Then
                                                    iConsidered = iConsidered + 1
                                                    iCandidates(iConsidered) = iCount
                                                    iCredits(iConsidered) = .ScoutedCredits(iSpot)
                                                Else
                                                    If League.GameDate >= 159 Then
                                                        If RandomRange(1, 100) <= 15 Then
                                                            iConsidered = iConsidered + 1
                                                            iCandidates(iConsidered) = iCount
                                                            iCredits(iConsidered) = .ScoutedCredits(iSpot)
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            Else
                                ' Setting the loop variable to the last index ends the For loop
                                ' after this pass once 50 candidates are reached.
                                iCount = RecruitList.Count
                            End If
                        End With
                    Next iCount
                    ' Now sort based on credits
                    For iCount = 1 To iConsidered
                        ' Bubble sort, highest credits first, swapping iCandidates and iCredits
                        ' together. iRID and iGameDate serve only as swap temporaries here, and
                        ' equal credits keep their order because the test is strict.
                        For iCount2 = 1 To iConsidered - 1
                            If iCredits(iCount2) < iCredits(iCount2 + 1) Then
                                iRID = iCandidates(iCount2)
                                iCandidates(iCount2) = iCandidates(iCount2 + 1)
                                iCandidates(iCount2 + 1) = iRID
                                iGameDate = iCredits(iCount2)
                                iCredits(iCount2) = iCredits(iCount2 + 1)
                                iCredits(iCount2 + 1) = iGameDate
                            End If
                        Next iCount2
                    Next iCount
                    ' Build the short list
                    ShortList = New clsRecruitList
                    ' ShortList is rebuilt from scratch on every recruiting report.
                    iCount2 = 0
                    For iCount = 1 To iConsidered
                        ' A sorted candidate is kept if his position is still needed or his
                        ' credits reach 930, so high scorers are listed even for positions that
                        ' are already full.
                        If iNeed(RecruitList.Item(iCandidates(iCount)).Position) = True Or iCredits(iCount) >= 930 Then
                            iCount2 = iCount2 + 1
                            clRecruit = New clsRecruit
                            clRecruit = RecruitList.Item(iCandidates(iCount))
                            ShortList.Add(clRecruit)
                        End If
                    Next iCount
                    ' CardOrder is cleared and then refilled with the first ten short-listed
                    ' recruit ids in credit order, in step with the links written into the report.
                    ClearCardOrder()
                    If ShortList.Count >= 10 Then
                        For iCount = 1 To 10
                            CardOrder(iCount) = ShortList.Item(iCount).RecruitID
                            sReport = sReport & "<a recruitID=" & ShortList.Item(iCount).RecruitID & " class='recruit-link'>" & ConvertPosition(ShortList.Item(iCount).Position) & " " & ShortList.Item(iCount).GetFirstName & " " & ShortList.Item(iCount).GetLastName & "</a><br />"
                        Next iCount
                    Else
                        For iCount = 1 To ShortList.Count
                            CardOrder(iCount) = ShortList.Item(iCount).RecruitID
                            sReport = sReport & "<a recruitID=" & ShortList.Item(iCount).RecruitID & " class='recruit-link'>" & ConvertPosition(ShortList.Item(iCount).Position) & " " & ShortList.Item(iCount).GetFirstName & " " & ShortList.Item(iCount).GetLastName & "</a><br />"
                        Next iCount
                    End If
                    ' ShortList is released once the report text is built.
                    ShortList = Nothing
                    sReport = sReport & "</div>"
                Else
                    sReport = sReport & "<div class='detail' style='width:260px'>We don't have any scholarships left to offer.</div>"
                End If
                sReport = sReport & "</div>"
            ElseIf iType = 2 Then
                ' Scouting Report
                If League.GameDate = 0 Then
                Else
                    ' When GameDate is 0 the scouting branch builds nothing, and the result stays
                    ' Nothing.
                    iScoutID = 0
                    iGameDate = 0
                    ' Searches schedule days 1 to 142 for this team's first unplayed game, taking
                    ' a score of 0 for this team as unplayed. The day index plus 196 gives the
                    ' game date, so day 5 becomes 201.
                    For iCount = 1 To 142
                        For iCount2 = 1 To ScheduleList(iCount).Count
                            If ScheduleList(iCount).Item(iCount2).Home = League.TeamLoaded And ScheduleList(iCount).Item(iCount2).HomeScore = 0 Then
                                iScoutID = ScheduleList(iCount).Item(iCount2).Visitor
                                iGameDate = iCount + 196
                            ElseIf ScheduleList(iCount).Item(iCount2).Visitor = League.TeamLoaded And ScheduleList(iCount).Item(iCount2).VisitorScore = 0 Then
                                iScoutID = ScheduleList(iCount).Item(iCount2).Home
                                iGameDate = iCount + 196
                            End If
                        Next iCount2
                        ' Within one day a later match overwrites an earlier one; once a day
                        ' yields an opponent, the loop variable is pushed to 142 so the search
                        ' ends there.
                        If iScoutID > 0 Then iCount = 142
                    Next iCount
                    If iScoutID > 0 Then
                        ' Looks up a stored scouting report for that date and opponent in the
                        ' loaded coach's owner database; both values are integers placed directly
                        ' into the SQL text.
                        dataListEmail = g_ownerDB(CoachList.Item(League.CoachLoaded).CoachID).loadDataListSQL("SELECT * FROM ScoutReport WHERE GameDate = " & iGameDate & " AND OppID = " & iScoutID)

                        ' When a report exists, the panel is an anchor to scoutreport.html and
                        ' g_SelectedScoutReport takes the first row's Id; otherwise the panel is a
                        ' plain label and the global is set to 0.
                        If dataListEmail.Count > 0 Then
                            sReport = "<a class='ui label' style='background-color:transparent; color:white' href='scoutreport.html'>"
                        Else
                            sReport = "<div class='ui label' style='background-color:transparent; color:white'>"
                        End If
                        sReport = sReport & "<div class='detail' style='width:260px'>Next Opponent : " & TeamList(iScoutID).GetSchoolName & " " & TeamList(iScoutID).GetMascotName & "<br />"
                        ' The rank appears only when it is above 0; the NET figure is always
                        ' shown.
                        If TeamList.Item(iScoutID).Rank > 0 Then
                            sReport = sReport & "Record : (" & TeamList(iScoutID).Wins & "-" & TeamList(iScoutID).Losses & ", " & TeamList(iScoutID).ConfWins & "-" & TeamList(iScoutID).ConfLosses & ") - Rank : #" & TeamList(iScoutID).Rank & " - NET : " & TeamList(iScoutID).RPIRank & "<br />"
                        Else
                            sReport = sReport & "Record : (" & TeamList(iScoutID).Wins & "-" & TeamList(iScoutID).Losses & ", " & TeamList(iScoutID).ConfWins & "-" & TeamList(iScoutID).ConfLosses & ") - NET : " & TeamList(iScoutID).RPIRank & "<br />"

                        End If
                        If dataListEmail.Count > 0 Then
                            g_SelectedScoutReport = dataListEmail(0).Item("Id")
                            sReport = sReport & "<br>View Full Scouting Report</div>"
                            sReport = sReport & "</a>"
                        Else
                            g_SelectedScoutReport = 0
                            sReport = sReport & "</div>"
                            sReport = sReport & "</div>"
                        End If

                    Else
                        sReport = "<div class='ui label' style='background-color:transparent; color:white'>"
                        sReport = sReport & CoachList.Item(iCID).GetFirstName & " " & CoachList.Item(iCID).GetLastName
                        sReport = sReport & "<div class='detail' style='width:260px'>No upcoming opponent to report on.</div>"
                        sReport = sReport & "</div>"
                    End If
                End If
            Else
                ' Practice Report
                ' Tell which offensive set we should run and how hard we should practice it
                Dim sType As String, sDefType As String, sPressType As String, iCount3 As Integer, iCount4 As Integer, iNum As Integer, iType1 As Integer, iType2 As Integer
                ' Practice report: for offense, half-court defense and press, it picks the set
                ' with the highest value, then grades the starters (depth slots 1 to 5) and the
                ' bench (depth slots 6 to 9) on their awareness of it.
                With TeamList(League.TeamLoaded)
                    sReport = "<div class='ui label' style='background-color:transparent; color:white'>"
                    '   ' Get the main offensive set and display results
                    iCount2 = 0
                    iType1 = 0
                    ' The largest GetOffenseSets value wins and ties keep the lower number. If no
                    ' set is above 0, iType1 stays 0, which is reported as transition with no
                    ' grading.
                    For iCount = 1 To 10
                        If .GetOffenseSets(iCount) > iCount2 Then
                            iCount2 = .GetOffenseSets(iCount)
                            iType1 = iCount
                        End If
                    Next iCount
                    If iType1 = 1 Then
                        sType = "motion"
                    ElseIf iType1 = 2 Then
                        sType = "flex"
                    ElseIf iType1 = 3 Then
                        sType = "high post"
                    ElseIf iType1 = 4 Then
                        sType = "shuffle"
                    ElseIf iType1 = 5 Then
                        sType = "princeton"
                    ElseIf iType1 = 6 Then
                        sType = "triangle"
                    ElseIf iType1 = 7 Then
                        sType = "5 out"
                    ElseIf iType1 = 8 Then
                        sType = "1-3-1 zone attack"
                    ElseIf iType1 = 9 Then
                        sType = "2-3 zone attack"
                    ElseIf iType1 = 10 Then
                        sType = "1-2-2 zone attack"
                    ElseIf iType1 = 0 Then
                        sType = "transition"
                    End If
                    sReport = sReport & "<div class='detail' style='width:260px'>Our primary offense run is " & sType & ".<br /><br />"
                    ' Now check to see how many are skilled at it
                    If iType1 > 0 Then
                        ' The averages count only filled depth slots: iNum is the number of filled
                        ' starter slots and iCount3 the number of filled bench slots.
                        iNum = 0
                        iCount2 = 0
                        iCount3 = 0
                        iCount4 = 0
                        For iCount = 1 To 5
                            If .GetDepthChart(iCount) > 0 Then
                                iNum = iNum + 1
                                iCount2 = iCount2 + PlayerList.Item(.GetDepthChart(iCount)).GetOffenseAware(iType1)
                            End If
                        Next iCount
                        For iCount = 6 To 9
                            If .GetDepthChart(iCount) > 0 Then
                                iCount3 = iCount3 + 1
                                iCount4 = iCount4 + PlayerList.Item(.GetDepthChart(iCount)).GetOffenseAware(iType1)
                            End If
                        Next iCount
                        ' A starter average below 30, or from 30 to under 60, gives a practice
                        ' warning whatever the bench does. From 60 the bench average picks the
                        ' message, with cut points at 30 and 50. For example, starters summing 350
                        ' over 5 give 70 and a bench summing 120 over 3 gives 40, so the report
                        ' says the bench needs help.
                        If (iCount2 / iNum) < 30 Then
                            sReport = sReport & "I would suggest you spend much more time on practice on this because we have a lot of work to do.<br /><br />"
                        ElseIf (iCount2 / iNum) < 60 Then
                            sReport = sReport & "Our starters even still need some work here. I would increase practice time on it to help the entire team get better here.<br /><br />"
                        ElseIf (iCount2 / iNum) < 80 Then
                            If (iCount4 / iCount3) < 30 Then
                                sReport = sReport & "Our primary guys still have some room to improve here but the bench is way behind. I would up the practice time for a while on this.<br /><br />"
                            ElseIf (iCount4 / iCount3) < 50 Then
                                sReport = sReport & "The starters are ok with this but the bench could use some help. Better keep up the practice time here.<br /><br />"
                            Else
                                sReport = sReport & "Our team is pretty well versed in it but there is still room to learn here for everyone.<br /><br />"
                            End If
                        Else
                            If (iCount4 / iCount3) < 30 Then
                                sReport = sReport & "Our main guys are solid here but the rest need help. I would keep it in practice to help bring those guys along.<br /><br />"
                            ElseIf (iCount4 / iCount3) < 50 Then
                                sReport = sReport & "The starters are really strong here but the bench is average. Might want to spend a little time in practice to help those guys get better.<br /><br />"
                            Else
                                sReport = sReport & "The starting five really knows this well and the bench is good as well so lets focus on other things in practice.<br /><br />"
                            End If
                        End If
                    Else
                        sReport = sReport & "I think it would be wise if we chose a primary offensive set and spent time practicing it.<br /><br />"
                    End If
                    ' Get the main defensive set and display results
                    iCount2 = 0
                    iType2 = 0
                    ' Half-court defense sets are numbers 1 to 5. If none is above 0, the report
                    ' asks for a primary defense and the press is not checked at all.
                    For iCount = 1 To 5
                        If .GetDefenseSets(iCount) > iCount2 Then
                            iCount2 = .GetDefenseSets(iCount)
                            iType2 = iCount
                        End If
                    Next iCount
                    If iType2 = 1 Then
                        sDefType = "man-to-man"
                    ElseIf iType2 = 2 Then
                        sDefType = "2-3 zone"
                    ElseIf iType2 = 3 Then
                        sDefType = "1-3-1 zone"
                    ElseIf iType2 = 4 Then
                        sDefType = "1-2-2 zone"
                    ElseIf iType2 = 5 Then
                        sDefType = "3-2 zone"
                    End If
                    If iType2 > 0 Then
                        sReport = sReport & "<br />Our primary defense run is " & sDefType & ".<br /><br />"
                        iNum = 0
                        iCount2 = 0
                        iCount3 = 0
                        iCount4 = 0
                        For iCount = 1 To 5
                            If .GetDepthChart(iCount) > 0 Then
                                iNum = iNum + 1
                                iCount2 = iCount2 + PlayerList.Item(.GetDepthChart(iCount)).GetDefenseAware(iType2)
                            End If
                        Next iCount
                        For iCount = 6 To 9
                            If .GetDepthChart(iCount) > 0 Then
                                iCount3 = iCount3 + 1
                                iCount4 = iCount4 + PlayerList.Item(.GetDepthChart(iCount)).GetDefenseAware(iType2)
                            End If
                        Next iCount
                        If (iCount2 / iNum) < 30 Then
                            sReport = sReport & "I would suggest you spend much more time on practice on this because we have a lot of work to do.<br /><br />"
                        ElseIf (iCount2 / iNum) < 60 Then
                            sReport = sReport & "Our starters even still need some work here. I would increase practice time on it to help the entire team get better here.<br /><br />"
                        ElseIf (iCount2 / iNum) < 80 Then
                            If (iCount4 / iCount3) < 30 Then
                                sReport = sReport & "Our primary guys still have some room to improve here but the bench is way behind. I would up the practice time for a while on this.<br /><br />"
                            ElseIf (iCount4 / iCount3) < 50 Then
                                sReport = sReport & "The starters are ok with this but the bench could use some help. Better keep up the practice time here.<br /><br />"
                            Else
                                sReport = sReport & "Our team is pretty well versed in it but there is still room to learn here for everyone.<br /><br />"
                            End If
                        Else
                            If (iCount4 / iCount3) < 30 Then
                                sReport = sReport & "Our main guys are solid here but the rest need help. I would keep it in practice to help bring those guys along.<br /><br />"
                            ElseIf (iCount4 / iCount3) < 50 Then
                                sReport = sReport & "The starters are really strong here but the bench is average. Might want to spend a little time in practice to help those guys get better.<br /><br />"
                            Else
                                sReport = sReport & "The starting five really knows this well and the bench is good as well so lets focus on other things in practice.<br /><br />"
                            End If
                        End If
                        ' Find out if they play a press
                        '   ' Get the main full court defense set and display results
                        iCount2 = 0
                        iType2 = 0
                        ' Press sets are numbers 6 to 10, and GetDefenseAware is called with the
                        ' same numbering; they are graded with the same thresholds as the other
                        ' two blocks.
                        For iCount = 6 To 10
                            If .GetDefenseSets(iCount) > iCount2 Then
                                iCount2 = .GetDefenseSets(iCount)
                                iType2 = iCount
                            End If
                        Next iCount
                        If iType2 = 6 Then
                            sPressType = "full court man-to-man"
                        ElseIf iType2 = 7 Then
                            sPressType = "1-2-1-1 full court press"
                        ElseIf iType2 = 8 Then
                            sPressType = "1-2-2 full court press"
                        ElseIf iType2 = 9 Then
                            sPressType = "2-2-1 full court press"
                        ElseIf iType2 = 10 Then
                            sPressType = "2-2-1 half court press"
                        End If
                        If iType2 > 0 Then
                            sReport = sReport & "<br />Our primary pressure defense run is " & sPressType & ".<br /><br />"
                            iNum = 0
                            iCount2 = 0
                            iCount3 = 0
                            iCount4 = 0
                            For iCount = 1 To 5
                                If .GetDepthChart(iCount) > 0 Then
                                    iNum = iNum + 1
                                    iCount2 = iCount2 + PlayerList.Item(.GetDepthChart(iCount)).GetDefenseAware(iType2)
                                End If
                            Next iCount
                            For iCount = 6 To 9
                                If .GetDepthChart(iCount) > 0 Then
                                    iCount3 = iCount3 + 1
                                    iCount4 = iCount4 + PlayerList.Item(.GetDepthChart(iCount)).GetDefenseAware(iType2)
                                End If
                            Next iCount
                            If (iCount2 / iNum) < 30 Then
                                sReport = sReport & "I would suggest you spend much more time on practice on this because we have a lot of work to do.<br /><br />"
                            ElseIf (iCount2 / iNum) < 60 Then
                                sReport = sReport & "Our starters even still need some work here. I would increase practice time on it to help the entire team get better here.<br /><br />"
                            ElseIf (iCount2 / iNum) < 80 Then
                                If (iCount4 / iCount3) < 30 Then
                                    sReport = sReport & "Our primary guys still have some room to improve here but the bench is way behind. I would up the practice time for a while on this.<br /><br />"
                                ElseIf (iCount4 / iCount3) < 50 Then
                                    sReport = sReport & "The starters are ok with this but the bench could use some help. Better keep up the practice time here.<br /><br />"
                                Else
                                    sReport = sReport & "Our team is pretty well versed in it but there is still room to learn here for everyone.<br /><br />"
                                End If
                            Else
                                If (iCount4 / iCount3) < 30 Then
                                    sReport = sReport & "Our main guys are solid here but the rest need help. I would keep it in practice to help bring those guys along.<br /><br />"
                                ElseIf (iCount4 / iCount3) < 50 Then
                                    sReport = sReport & "The starters are really strong here but the bench is average. Might want to spend a little time in practice to help those guys get better.<br /><br />"
                                Else
                                    sReport = sReport & "The starting five really knows this well and the bench is good as well so lets focus on other things in practice.<br /><br />"
                                End If
                            End If
                        End If
                    Else
                        sReport = sReport & "<br />I think it would be wise if we chose a primary defensive set and spent time practicing it.<br /><br />"
                    End If
                    sReport = sReport & "</div></div>"
                End With
            End If
        End If

        ' sReport was never assigned when the loaded user is not in slot 1 or when the scouting
        ' day is 0, and in those cases this returns Nothing.
        GetCoachReport = sReport

    End Function

End Class
