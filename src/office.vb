' Drives the coach office screen. When the page finishes loading, it builds HTML fragments from
' the loaded coach and that coach's team and pushes them into named page elements. It also exposes
' functions the page script calls to fetch data and to write settings back. Every method reads and
' writes the shared CoachList, TeamList and League objects and finds the user's coach through
' League.CoachLoaded, so changes made here take effect on the shared objects directly.
' loadUpdateNewCoach archives the current coach's record to the database, frees the team, reuses
' the same coach entry for a new random coach, creates its .coa file and reloads this page.
Imports ElectricUI
Imports System.Drawing
Imports ElectricUI.Au.DataAccess

''' <summary>
''' Page handler for the office page: it overrides the BasePageHandler hooks and supplies its own
''' background image through ICustomPageBackground.
''' </summary>
Public Class office
    Inherits BasePageHandler
    Implements ElectricUI.ICustomPageBackground

    Public Overrides Sub OnLoadStart(webui As WebUI, queryStringParams As Specialized.NameValueCollection)

        ' The previous page name is saved before the active page is overwritten, so sLastForm
        ' names the page the user came from.
        sLastForm = sActiveForm
        sActiveForm = "Office"

    End Sub

    Public Overrides Sub JavaScriptContextCreated(webui As WebUI)
    End Sub

    Public Overrides Sub OnLoadEnd(webui As WebUI, queryStringParams As Specialized.NameValueCollection)

        ' EmptyBackStack is a one-shot request: the history is cleared once, sLastForm is set to
        ' "NO" in place of a page name, and the flag is reset so later loads keep their history.
        If EmptyBackStack Then
            sLastForm = "NO"
            webui.clearHistory()
            EmptyBackStack = False
        End If

        Dim text As String 'created for html injection
        Dim tempImage As String
        Dim sDate As String
        Dim JobName As String
        Dim AmbitionName As String
        Dim AcademicsName As String
        Dim DisciplineName As String
        Dim TemperName As String
        Dim IntegrityName As String
        Dim CoachReputation As String
        Dim sTitle As String = League.GetLeagueName()


        ' The header shows the league logo beside the league name only if the logo file exists on
        ' disk; otherwise it shows the plain name.
        If fileExists(League.GetLogoPath() & "assn/" & League.GetLeagueLogoPath()) Then
            webui.setCenterWindowRegion("<img style=vertical-align:middle height=27 src=disk://graphics/logos/assn/" & League.GetLeagueLogoPath & "> " & sTitle)    'instead of ufff woulda been nice to do this in html
        Else
            webui.setCenterWindowRegion(sTitle)
        End If

        sDate = GetToday()
        webui.setRightWindowRegion(sDate)

        ' CoachList is indexed by League.CoachLoaded; every other method in this page looks up the
        ' user's coach the same way.
        Dim MyCoach As clsCoach = CoachList.Item(League.CoachLoaded)

        ' Without a photo file the default picture is shown and the clothes layer is blanked, so
        ' no stale image from an earlier load remains.
        If fileExists(League.GetCoachPhotoPath() & MyCoach.GetCoachPhoto()) Then
            tempImage = "disk://graphics/coaches/" & MyCoach.GetCoachPhoto

            webui.html("#imguserpic", "<img src='" & tempImage & "' style='max-width:190px; max-height:135px';>", False)

            ' Photos under the "fac/" folder are drawn with a separate clothes image on top; any
            ' other photo gets an empty clothes image.
            If MyCoach.GetCoachPhoto.Substring(0, 4) = "fac/" Then
                ' A CoachStyle of zero or less falls back to clothes image 1.png; a positive style
                ' selects "<style>.png".
                If MyCoach.CoachStyle > 0 Then
                    tempImage = CoachList.Item(UserLoaded).CoachStyle & ".png"
                    webui.html("#imgclothespic", "<img src='disk://graphics/coaches/clothes/" & tempImage & "' style='max-width:190px; max-height:135px'>", False)
                Else
                    webui.html("#imgclothespic", "<img src='disk://graphics/coaches/clothes/1.png' style='max-width:190px; max-height:135px'>", False)
                End If
            Else
                webui.html("#imgclothespic", "<img src=''>", False)
            End If
        Else

            webui.html("#imguserpic", "<img src='disk://graphics/coaches/default.png' style='max-width:190px; max-height:135px'>", False)
            webui.html("#imgclothespic", "<img src=''>", False)
        End If

        ' The coach-link anchor carries the CoachID in a custom attribute, which the page's
        ' coach-link handling can read.
        webui.html("#user", "<a coachID=" + MyCoach.CoachID.ToString + " class='coach-link'>" + MyCoach.GetFirstName() + " " + MyCoach.GetLastName() + "</a>", False)
        JobName = "Unemployed"
        Dim HexColor As String
        ' HexColor is only assigned in this branch, and the later code that uses it is guarded by
        ' the same TeamID > 0 test.
        If MyCoach.TeamID > 0 Then
            ' PrimeColor is stored as an OLE color; it is converted to an HTML colour string and
            ' then passed to LightenColor with 0.15 before it is used as the panel and label
            ' background.
            HexColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(TeamList.Item(MyCoach.TeamID).PrimeColor))
            HexColor = ModGlobals.LightenColor(HexColor, 0.15)
            ' The title comes from which of the team's four coach slots holds this coach's ID. If
            ' no slot matches, JobName stays "Unemployed" even though TeamID is set.
            If TeamList.Item(MyCoach.TeamID).GetCoachID(1) = MyCoach.CoachID Then
                JobName = "Head Coach"
            ElseIf TeamList.Item(MyCoach.TeamID).GetCoachID(2) = MyCoach.CoachID Then
                JobName = "1st Asst Coach"
            ElseIf TeamList.Item(MyCoach.TeamID).GetCoachID(3) = MyCoach.CoachID Then
                JobName = "2nd Asst Coach"
            ElseIf TeamList.Item(MyCoach.TeamID).GetCoachID(4) = MyCoach.CoachID Then
                JobName = "3rd Asst Coach"
            End If

            ' The job panel is built as one HTML string and injected in a single call at the end,
            ' so the opening and closing divs must stay balanced across all the appends.
            sTitle = "<div class='ui column' style='width:575px; height:670px; border-radius: 10px; margin:-14px; background-color: " & HexColor & "'>"
            sTitle = sTitle & "<div class='ui one column grid'>"
            sTitle = sTitle & "<div class='ui column'>"
            sTitle = sTitle & "<h5 class='ui header' style='color:#F2F2F4; margin-top:-5px; margin-left:10px'>"
            sTitle = sTitle & "<i class='briefcase icon'></i>"
            sTitle = sTitle & "<div class='content'>"
            sTitle = sTitle & "YOUR JOB"
            sTitle = sTitle & "</div>"
            sTitle = sTitle & "</h5>"
            sTitle = sTitle & "</div>"

            sTitle = sTitle & "<div class='ui column'>"
            sTitle = sTitle & "<img style='margin-left:135px; margin-top:-20px' src = disk://graphics/logos/" & TeamList.Item(MyCoach.TeamID).GetLogoPath & "><br><br>"
            sTitle = sTitle & "<h3 class='ui header' style='color:#F2F2F4; margin-top:-5px; margin-left:10px'>"
            sTitle = sTitle & "<i class='tasks icon'></i>"
            sTitle = sTitle & "<div class='content'>"
            sTitle = sTitle & "JOB GOALS"
            sTitle = sTitle & "</div>"
            sTitle = sTitle & "</h3>"

            sTitle = sTitle & "<div class='ui inverted list' style='margin-left:20px'>"

            ' The team has five goal slots. Only slots with a value above zero are listed, so a
            ' team with goals only in slots 2 and 4 shows "Goal #2" and "Goal #4".
            For j = 1 To 5
                If TeamList.Item(MyCoach.TeamID).GetTeamGoals(j) > 0 Then
                    sTitle = sTitle & "<div class='item'><i class='crosshairs icon' style='color:white'></i><div class='content'><div class='header'>Goal #" & j & "</div><div class='description'>" & ShowGoal(TeamList.Item(MyCoach.TeamID).GetTeamGoals(j)) & "</div></div></div>"

                End If

            Next
            sTitle = sTitle & "</div>"
            ' The job security bar starts at 0 out of 100 in the markup. The jobsec value from
            ' returnItems uses the same 0–100 scale.
            sTitle = sTitle & "<div class='ui indicating inverted progress' style='width:500px; margin-left:35px' data-value='0' data-total='100' id='jobsecurity'>"
            sTitle = sTitle & "<div class='bar'>"
            sTitle = sTitle & "<div class='progress'></div>"
            sTitle = sTitle & "</div>"
            sTitle = sTitle & "<div class='label'>Job Security</div>"
            sTitle = sTitle & "</div>"
            sTitle = sTitle & "</div>"
            sTitle = sTitle & "</div>"
            sTitle = sTitle & "</div>"
            g_webUI.html("#jobsquare", sTitle & "", False)

        Else
            ' An unemployed coach gets the same panel layout on a fixed dark background, with a
            ' faded league logo in place of the team logo and goals.
            sTitle = "<div class='ui column' style='width:575px; height:670px; border-radius: 10px; margin:-14px; background-color:#1F2125'>"
            sTitle = sTitle & "<div class='ui one column grid'>"
            sTitle = sTitle & "<div class='ui column'>"
            sTitle = sTitle & "<h5 class='ui header' style='color:#F2F2F4; margin-top:-5px; margin-left:10px'>"
            sTitle = sTitle & "<i class='briefcase icon'></i>"
            sTitle = sTitle & "<div class='content'>"
            sTitle = sTitle & "YOUR JOB"
            sTitle = sTitle & "</div>"
            sTitle = sTitle & "</h5>"
            sTitle = sTitle & "</div>"

            sTitle = sTitle & "<div class='ui column'>"

            sTitle = sTitle & "<img style='margin-left:225px; opacity:0.25' src = disk://graphics/logos/assn/" & League.GetLeagueLogoPath() & "><br><br>"

            sTitle = sTitle & "<center><h2>Unemployed</h2></center>"
            sTitle = sTitle & "</div>"
            sTitle = sTitle & "<div class='ui indicating inverted progress' style='width:500px; margin-left:35px' data-value='0' data-total='100' id='jobsecurity'>"
            sTitle = sTitle & "<div class='bar'>"
            sTitle = sTitle & "<div class='progress'></div>"
            sTitle = sTitle & "</div>"
            sTitle = sTitle & "<div class='label'>Job Security</div>"
            sTitle = sTitle & "</div>"
            sTitle = sTitle & "</div>"
            sTitle = sTitle & "</div>"
            sTitle = sTitle & "</div>"
            g_webUI.html("#jobsquare", sTitle & "", False)

        End If

        ' Employed coaches get labels in the lightened team colour plus salary and contract years.
        ' Unemployed coaches get grey labels and the salary and years elements are emptied.
        If MyCoach.TeamID > 0 Then
            webui.html("#userjob", "<div class='ui horizontal label' style='color:white; background-color:" & HexColor & "'>JOB</div>" & JobName & "", False)
            webui.html("#age", "<div class='ui horizontal label' style='color:white; background-color:" & HexColor & "'>AGE</div>" & MyCoach.CoachAge & " years old", False)
            webui.html("#experience", "<div class='ui horizontal label' style='color:white; background-color:" & HexColor & "'>EXP</div>" & MyCoach.CoachExperience & " years exp", False)
            ' The "0,000" format adds a thousands separator, so a salary of 85000 is shown as
            ' "$85,000 per yr".
            webui.html("#salary", "<div class='ui horizontal label' style='color:white; background-color:" & HexColor & "'>SAL</div>" & "$" & Format(MyCoach.ContractPerYear, "0,000") & " per yr", False)
            webui.html("#years", "<div class='ui horizontal label' style='color:white; background-color:" & HexColor & "'>YRS</div>" & MyCoach.ContractYears & " years", False)
        Else
            webui.html("#userjob", "<div class='ui  horizontal label' style='color:white; background-color:#333333'>JOB</div>" & JobName & "", False)
            webui.html("#age", "<div class='ui horizontal label' style='color:white; background-color:#333333'>AGE</div>" & MyCoach.CoachAge & " years old", False)
            webui.html("#experience", "<div class='ui horizontal label' style='color:white; background-color:#333333'>EXP</div>" & MyCoach.CoachExperience & " years exp", False)
            webui.html("#salary", "", False)
            webui.html("#years", "", False)
        End If

        text = "<div class='ui one column grid'>"
        text = text & "<div class='ui column' style='margin-top:25px'>"

        ' The small statistic is used when either wins or losses is under 100. The tiny one is
        ' used only when both reach 100, e.g. 150-120 is tiny but 150-80 is small.
        If MyCoach.CoachWins < 100 Or MyCoach.CoachLosses < 100 Then
            text = text + "<br><center><div class='ui small statistic' style='margin-top:-5px'><div class='value' style='color:white'>" & MyCoach.CoachWins & "-" & MyCoach.CoachLosses & "</div><div class='label' style='color:white; margin-top:10px'>Coaching Record</div></div></center><br>"
        Else
            text = text + "<br><center><div class='ui tiny statistic'><div class='value' style='color:white'>" & MyCoach.CoachWins & "-" & MyCoach.CoachLosses & "</div><div class='label' style='color:white; margin-top:10px'>Coaching Record</div></div></center><br>"

        End If
        text = text & "</div>"
        text = text & "</div>"

        g_webUI.html("#square1", text & "", False)
        text = "<div class='ui one column grid'>"
        text = text & "<div class='ui column' style='margin-top:0px'>"
        text = text + "<br><center><div class='ui big statistic'><div class='value' style='color:white'>" & MyCoach.ConfChamps & "</div><div class='label' style='color:white; margin-top:10px'>Conference Championships</div></div></center><br>"

        text = text & "</div>"
        text = text & "</div>"

        g_webUI.html("#square2", text & "", False)

        text = "<div class='ui one column grid'>"
        text = text & "<div class='ui column' style='margin-top:0px'>"
        ' Postseason championships are the sum of the four tournament title counts, e.g. 1 + 2 + 0
        ' + 1 shows 4.
        text = text + "<br><center><div class='ui big statistic'><div class='value' style='color:white'>" & MyCoach.Championships + MyCoach.SecondTournChamps + MyCoach.ThirdTournChamps + MyCoach.FourthTournChamps & "</div><div class='label' style='color:white; margin-top:10px'>Postseason Championships</div></div></center><br>"

        text = text & "</div>"
        text = text & "</div>"

        g_webUI.html("#square3", text & "", False)
        ' Reputation is the sum of CurrentRep and HistoricalRep, checked from the highest band
        ' down. For example, 12 + 50 = 62 is at least 50 but below 65, so it reads "Average".
        ' Anything under 10 reads "Unknown".
        If MyCoach.CurrentRep + MyCoach.HistoricalRep >= 90 Then
            CoachReputation = "Excellent"
        ElseIf MyCoach.CurrentRep + MyCoach.HistoricalRep >= 80 Then
            CoachReputation = "Very Good"
        ElseIf MyCoach.CurrentRep + MyCoach.HistoricalRep >= 65 Then
            CoachReputation = "Good"
        ElseIf MyCoach.CurrentRep + MyCoach.HistoricalRep >= 50 Then
            CoachReputation = "Average"
        ElseIf MyCoach.CurrentRep + MyCoach.HistoricalRep >= 30 Then
            CoachReputation = "Below Avg."
        ElseIf MyCoach.CurrentRep + MyCoach.HistoricalRep >= 10 Then
            CoachReputation = "Poor"
        Else
            CoachReputation = "Unknown"
        End If
        ' Ambition, academics, discipline and integrity use a 1–5 scale. Any value other than 2 to
        ' 5, including 0, falls through to "Very Low".
        If MyCoach.Ambition = 5 Then
            AmbitionName = "Very High"
        ElseIf MyCoach.Ambition = 4 Then
            AmbitionName = "High"
        ElseIf MyCoach.Ambition = 3 Then
            AmbitionName = "Average"
        ElseIf MyCoach.Ambition = 2 Then
            AmbitionName = "Low"
        Else
            AmbitionName = "Very Low"
        End If
        If MyCoach.Academics = 5 Then
            AcademicsName = "Very High"
        ElseIf MyCoach.Academics = 4 Then
            AcademicsName = "High"
        ElseIf MyCoach.Academics = 3 Then
            AcademicsName = "Average"
        ElseIf MyCoach.Academics = 2 Then
            AcademicsName = "Low"
        Else
            AcademicsName = "Very Low"
        End If

        If MyCoach.Discipline = 5 Then
            DisciplineName = "Very High"
        ElseIf MyCoach.Discipline = 4 Then
            DisciplineName = "High"
        ElseIf MyCoach.Discipline = 3 Then
            DisciplineName = "Average"
        ElseIf MyCoach.Discipline = 2 Then
            DisciplineName = "Low"
        Else
            DisciplineName = "Very Low"
        End If

        ' Temper uses a 1–10 scale in pairs of points, so 9–10 is "Very High", 7–8 "High", 5–6
        ' "Average", 3–4 "Low" and below 3 "Very Low". This matches the 1–10 range that
        ' loadUpdateNewCoach assigns.
        If MyCoach.Temper >= 9 Then
            TemperName = "Very High"
        ElseIf MyCoach.Temper >= 7 Then
            TemperName = "High"
        ElseIf MyCoach.Temper >= 5 Then
            TemperName = "Average"
        ElseIf MyCoach.Temper >= 3 Then
            TemperName = "Low"
        Else
            TemperName = "Very Low"
        End If

        If MyCoach.Integrity = 5 Then
            IntegrityName = "Very High"
        ElseIf MyCoach.Integrity = 4 Then
            IntegrityName = "High"
        ElseIf MyCoach.Integrity = 3 Then
            IntegrityName = "Average"
        ElseIf MyCoach.Integrity = 2 Then
            IntegrityName = "Low"
        Else
            IntegrityName = "Very Low"
        End If

        webui.html("#ambition", AmbitionName & "", False)
        webui.html("#academics", AcademicsName & "", False)
        webui.html("#discipline", DisciplineName & "", False)
        webui.html("#temper", TemperName & "", False)
        webui.html("#integrity", IntegrityName & "", False)
        webui.html("#coachreputation", CoachReputation & "", False)

        ' Clearing the local reference does not change the coach object, which stays in CoachList.
        MyCoach = Nothing

        ShowUserBanner("Office")

    End Sub

    Public Overrides Sub CloseDown(webui As WebUI)
    End Sub

    Public Overrides Sub QueryUnload(webui As WebUI, ByRef cancel As Boolean)
    End Sub

    Public Overrides Function GetBackgroundURL() As String Implements ICustomPageBackground.GetBackgroundURL
        Return "app://backgrounds/bg.png"
    End Function


    ''' <summary>
    ''' Called from the page script. It returns a dictionary of values keyed by name: the five
    ''' current skills, job security, the eight philosophy settings, a multiplayer flag and the game
    ''' date.
    ''' </summary>
    Public Function returnItems(ByVal webui As WebUI, ByVal jsonObj As Object)
        Dim MyReturnVar As New Dictionary(Of String, Object)
        Dim c As clsCoach = CoachList.Item(League.CoachLoaded)

        ' Every skill getter is read with index 1, the same index loadUpdateNewCoach writes the
        ' current skill into.
        MyReturnVar.Add("skill1", c.GetOffSkill(1))
        MyReturnVar.Add("skill2", c.GetDefSkill(1))
        MyReturnVar.Add("skill3", c.GetRecruiting(1))
        MyReturnVar.Add("skill4", c.GetScouting(1))
        MyReturnVar.Add("skill5", c.GetDevPlayer(1))

        ' Job security is FireRating scaled to 0–100. A rating of 10 or more gives 100, a rating
        ' of 7 gives 70, and zero, a negative value or no team gives 0.
        If c.TeamID > 0 Then
            If c.FireRating >= 10 Then
                MyReturnVar.Add("jobsec", 100)
            ElseIf c.FireRating > 0 Then
                MyReturnVar.Add("jobsec", Int(c.FireRating * 10))
            Else
                MyReturnVar.Add("jobsec", 0)
            End If
        Else
            MyReturnVar.Add("jobsec", 0)
        End If
        MyReturnVar.Add("phil1", c.PlayerPref)
        MyReturnVar.Add("phil2", c.Rotation)
        MyReturnVar.Add("phil3", c.OffPace)
        MyReturnVar.Add("phil4", c.CrashOffReb)
        MyReturnVar.Add("phil5", c.DefIntensity)
        MyReturnVar.Add("phil6", c.CrashDefReb)

        MyReturnVar.Add("phil7", c.FullCtD)
        MyReturnVar.Add("phil8", c.ZoneD)

        ' The flag is "T" only for a multiplayer league whose game type is iAssoc. Every other
        ' combination sends "F".
        If League.IsMPLeague And League.GameType = SchoolType.iAssoc Then
            MyReturnVar.Add("mp", "T")
        Else
            MyReturnVar.Add("mp", "F")
        End If

        MyReturnVar.Add("gamedate", League.GameDate)

        c = Nothing

        Return MyReturnVar

    End Function

    ''' <summary>
    ''' Reads the new value from key "i1" of the script's data object and stores it on the coach
    ''' only. Nothing is returned to the page.
    ''' </summary>
    Function loadChangePlayerPref(ByVal webui As WebUI, ByVal jsonObj As Object)
        Dim iValue As Integer

        iValue = HelperLib.getValueFromJSDataObject(jsonObj, "i1", Nothing)
        CoachList.Item(League.CoachLoaded).PlayerPref = iValue

        Return Nothing

    End Function

    ''' <summary>
    ''' Stores the rotation setting from key "i1" on the coach only; the team is not updated.
    ''' </summary>
    Function loadChangeRotation(ByVal webui As WebUI, ByVal jsonObj As Object)
        Dim iValue As Integer

        iValue = HelperLib.getValueFromJSDataObject(jsonObj, "i1", Nothing)
        CoachList.Item(League.CoachLoaded).Rotation = iValue

        Return Nothing

    End Function

    ''' <summary>
    ''' Pace is stored on the coach and is also copied to the team's OffPace when this coach holds
    ''' slot 1 of the team's coach slots. An assistant's pace change stays on the coach alone.
    ''' </summary>
    Function loadChangePace(ByVal webui As WebUI, ByVal jsonObj As Object)
        Dim iValue As Integer
        Dim c As clsCoach

        iValue = HelperLib.getValueFromJSDataObject(jsonObj, "i1", Nothing)
        c = CoachList.Item(League.CoachLoaded)
        c.OffPace = iValue
        If c.TeamID > 0 Then
            If TeamList.Item(c.TeamID).GetCoachID(1) = League.CoachLoaded Then
                TeamList.Item(c.TeamID).OffPace = iValue
            End If
        End If
        c = Nothing

        Return Nothing

    End Function

    ''' <summary>
    ''' Stores the offensive rebound crash setting from key "i1" on the coach only.
    ''' </summary>
    Function loadChangeOffCrash(ByVal webui As WebUI, ByVal jsonObj As Object)
        Dim iValue As Integer

        iValue = HelperLib.getValueFromJSDataObject(jsonObj, "i1", Nothing)
        CoachList.Item(League.CoachLoaded).CrashOffReb = iValue

        Return Nothing

    End Function

    ''' <summary>
    ''' Stores the defensive intensity setting from key "i1" on the coach only.
    ''' </summary>
    Function loadChangeDefIntensity(ByVal webui As WebUI, ByVal jsonObj As Object)
        Dim iValue As Integer

        iValue = HelperLib.getValueFromJSDataObject(jsonObj, "i1", Nothing)
        CoachList.Item(League.CoachLoaded).DefIntensity = iValue

        Return Nothing

    End Function
    ''' <summary>
    ''' Stores the defensive rebound crash setting from key "i1" on the coach only.
    ''' </summary>
    Function loadChangeDefCrash(ByVal webui As WebUI, ByVal jsonObj As Object)
        Dim iValue As Integer

        iValue = HelperLib.getValueFromJSDataObject(jsonObj, "i1", Nothing)
        CoachList.Item(League.CoachLoaded).CrashDefReb = iValue

        Return Nothing

    End Function

    ''' <summary>
    ''' The full-court setting is stored on the coach as FullCtD and mirrored into the team's
    ''' PressOpt, but only when this coach holds slot 1 of the team's coach slots.
    ''' </summary>
    Function loadChangeFullCtD(ByVal webui As WebUI, ByVal jsonObj As Object)
        Dim iValue As Integer
        Dim c As clsCoach

        iValue = HelperLib.getValueFromJSDataObject(jsonObj, "i1", Nothing)
        c = CoachList.Item(League.CoachLoaded)
        c.FullCtD = iValue
        If c.TeamID > 0 Then
            If TeamList.Item(c.TeamID).GetCoachID(1) = League.CoachLoaded Then
                TeamList.Item(c.TeamID).PressOpt = iValue
            End If
        End If
        c = Nothing

        Return Nothing

    End Function

    ''' <summary>
    ''' Stores the zone defence setting from key "i1" on the coach only.
    ''' </summary>
    Function loadChangeZoneD(ByVal webui As WebUI, ByVal jsonObj As Object)
        Dim iValue As Integer

        iValue = HelperLib.getValueFromJSDataObject(jsonObj, "i1", Nothing)
        CoachList.Item(League.CoachLoaded).ZoneD = iValue

        Return Nothing

    End Function

    ''' <summary>
    ''' Runs only in a multiplayer league for a coach who has a team. It saves the game and builds
    ''' the roster binary first, so the files sent afterwards are current.
    ''' </summary>
    Function loadUploadMP(ByVal webui As WebUI, ByVal jsonObj As Object)

        If League.IsMPLeague And CoachList.Item(League.CoachLoaded).TeamID > 0 Then
            autoSave()
            CreateRosterBinary()
            ' When the league's FTP site is "none", nothing is uploaded and the user is told to
            ' send the coach's .coa file by hand. Otherwise that file, named "First Last.coa"
            ' under the save folder, is passed to UploadGameFiles.
            If League.GetFTPSite() = "none" Then
                g_webUI.executeJavaScript("_e.include.msgbox2Toast('Since you are providing your files offline be sure to send the commissioner the .coa file for your coach in addition to your export file(s)')")
            Else
                UploadGameFiles(League.GetSaveName() & "\" & CoachList.Item(League.CoachLoaded).GetFirstName() & " " & CoachList.Item(League.CoachLoaded).GetLastName() & ".coa", CoachList.Item(League.CoachLoaded).GetFirstName() & " " & CoachList.Item(League.CoachLoaded).GetLastName() & ".coa", 3)
            End If
        End If

        Return Nothing

    End Function

    ''' <summary>
    ''' Replaces the user's coach with a new one named from keys "s1" and "s2". The old career
    ''' record is archived first, then the same CoachList entry is overwritten with random values.
    ''' The order matters: the insert and the team-slot cleanup read the old stats, UniqueCID and
    ''' TeamID before they are reset.
    ''' </summary>
    Function loadUpdateNewCoach(ByVal webui As WebUI, ByVal jsonObj As Object)
        Dim NewCoach As New clsCoach
        Dim Tempage As Integer
        Dim skillfactor(5) As Integer
        Dim iValue As Integer
        Dim FirstName As String
        Dim LastName As String
        Dim q As List(Of insertParameterSQLite) = New List(Of insertParameterSQLite)
        Dim sSQL As String

        Dim i As Integer
        Dim totskill As Integer

        FirstName = HelperLib.getValueFromJSDataObject(jsonObj, "s1", Nothing)
        LastName = HelperLib.getValueFromJSDataObject(jsonObj, "s2", Nothing)

        Dim c As clsCoach = CoachList.Item(League.CoachLoaded)
        q = New List(Of insertParameterSQLite)
        ' The archived row uses the old coach's UniqueCID, read before a new one is assigned
        ' further down.
        Dim definition = New insertParameterSQLite() With {.name = "@CoachID", .value = CoachList.Item(League.CoachLoaded).UniqueCID}
        q.Add(definition)
        definition = New insertParameterSQLite() With {.name = "@FirstName", .value = CoachList.Item(League.CoachLoaded).GetFirstName}
        q.Add(definition)
        definition = New insertParameterSQLite() With {.name = "@LastName", .value = CoachList.Item(League.CoachLoaded).GetLastName}
        q.Add(definition)
        definition = New insertParameterSQLite() With {.name = "@Mentor", .value = CoachList.Item(League.CoachLoaded).Mentor}
        q.Add(definition)
        definition = New insertParameterSQLite() With {.name = "@Wins", .value = CoachList.Item(League.CoachLoaded).CoachWins}
        q.Add(definition)
        definition = New insertParameterSQLite() With {.name = "@Losses", .value = CoachList.Item(League.CoachLoaded).CoachLosses}
        q.Add(definition)
        definition = New insertParameterSQLite() With {.name = "@ConfChamps", .value = CoachList.Item(League.CoachLoaded).ConfChamps}
        q.Add(definition)
        definition = New insertParameterSQLite() With {.name = "@MainAppear", .value = CoachList.Item(League.CoachLoaded).MainTournAppear}
        q.Add(definition)
        definition = New insertParameterSQLite() With {.name = "@MainChamps", .value = CoachList.Item(League.CoachLoaded).Championships}
        q.Add(definition)
        definition = New insertParameterSQLite() With {.name = "@Sweet16s", .value = CoachList.Item(League.CoachLoaded).Sweet16s}
        q.Add(definition)
        definition = New insertParameterSQLite() With {.name = "@Final4s", .value = CoachList.Item(League.CoachLoaded).Final4s}
        q.Add(definition)
        definition = New insertParameterSQLite() With {.name = "@SecondAppear", .value = CoachList.Item(League.CoachLoaded).SecondTournAppear}
        q.Add(definition)
        definition = New insertParameterSQLite() With {.name = "@SecondChamps", .value = CoachList.Item(League.CoachLoaded).SecondTournChamps}
        q.Add(definition)
        definition = New insertParameterSQLite() With {.name = "@ThirdAppear", .value = CoachList.Item(League.CoachLoaded).ThirdTournAppear}
        q.Add(definition)
        definition = New insertParameterSQLite() With {.name = "@ThirdChamps", .value = CoachList.Item(League.CoachLoaded).ThirdTournChamps}
        q.Add(definition)
        definition = New insertParameterSQLite() With {.name = "@FourthAppear", .value = CoachList.Item(League.CoachLoaded).FourthTournAppear}
        q.Add(definition)
        definition = New insertParameterSQLite() With {.name = "@FourthChamps", .value = CoachList.Item(League.CoachLoaded).FourthTournChamps}
        q.Add(definition)

        definition = New insertParameterSQLite() With {.name = "@TwentyWins", .value = CoachList.Item(League.CoachLoaded).TwentyWinSeasons}
        q.Add(definition)
        sSQL = "INSERT INTO RetiredCoaches (CoachID, FirstName, LastName, Mentor, Wins, Losses, ConfChamps, MainAppear, MainChamps, Sweet16s, Final4s, SecondAppear, SecondChamps, ThirdAppear, ThirdChamps, FourthAppear, FourthChamps ,TwentyWins) VALUES (@CoachID, @FirstName, @LastName, @Mentor, @Wins, @Losses, @ConfChamps, @MainAppear, @MainChamps, @Sweet16s, @Final4s, @SecondAppear, @SecondChamps, @ThirdAppear, @ThirdChamps, @FourthAppear, @FourthChamps, @TwentyWins)"
        ' The record is written with named parameters, so each @name in the SQL text must have a
        ' matching entry in q.
        g_gameDB.preparedInsert(sSQL, q, Nothing)
        ' The coach's ID is removed from each of the team's four coach slots that hold it, and the
        ' team is marked as no longer human owned. This must run while TeamID still holds the old
        ' team, before it is set to 0 below.
        If CoachList.Item(League.CoachLoaded).TeamID > 0 Then
            For i = 1 To 4
                If TeamList.Item(CoachList.Item(League.CoachLoaded).TeamID).GetCoachID(i) = League.CoachLoaded Then
                    TeamList.Item(CoachList.Item(League.CoachLoaded).TeamID).SetCoachID(0, i)
                End If
            Next
            TeamList.Item(CoachList.Item(League.CoachLoaded).TeamID).HumanOwned = False
        End If
        c = Nothing

        ' The same CoachList entry is reused, so League.CoachLoaded and the coach's list position
        ' stay the same for the new coach.
        c = CoachList.Item(League.CoachLoaded)
        c.Academics = RandomRange(1, 5)
        c.AllAmericanPlayers = 0
        c.AllConfPlayers = 0
        c.AlmaMater = 0
        c.Ambition = RandomRange(1, 5)
        c.CareerEarnings = 0
        c.Championships = 0
        c.CoachAge = RandomRange(35, 65)
        c.CoachExperience = 0
        c.CoachLosses = 0
        c.CoachWins = 0
        c.ConfChamps = 0
        c.ConfCOY = 0
        c.ContractPerYear = 0
        c.ContractYears = 0
        c.CrashDefReb = RandomRange(2, 9)
        c.CrashOffReb = RandomRange(2, 9)
        c.DefIntensity = RandomRange(1, 10)
        c.Destiny = RandomRange(1, 200)
        c.DevPoints = 0
        c.Discipline = RandomRange(1, 5)
        c.DraftedPlayers = 0
        c.Final4s = 0
        ' The new coach starts with FireRating 10. returnItems still reports job security 0 until
        ' TeamID becomes non-zero.
        c.FireRating = 10

        ' Integrity is drawn from a 1–100 roll: 1–2 gives 1, 3–7 gives 2, 8–70 gives 3, 71–90
        ' gives 4 and 91–100 gives 5, so most new coaches land on 3.
        iValue = RandomRange(1, 100)
        If iValue <= 2 Then
            c.Integrity = 1
        ElseIf iValue <= 7 Then
            c.Integrity = 2
        ElseIf iValue <= 70 Then
            c.Integrity = 3
        ElseIf iValue <= 90 Then
            c.Integrity = 4
        Else
            c.Integrity = 5
        End If
        c.IsHuman = True
        c.Level = 1
        ' A roll of 80 or less gives MainDef 1 with a low ZoneD of 1–4. Higher rolls give MainDef
        ' 2 to 5, with rarer values further up, and a ZoneD of 4–10.
        iValue = RandomRange(1, 100)
        If iValue <= 80 Then
            c.MainDef = 1
            c.ZoneD = RandomRange(1, 4)
        ElseIf iValue <= 90 Then
            c.MainDef = 2
            c.ZoneD = RandomRange(4, 10)
        ElseIf iValue <= 94 Then
            c.MainDef = 3
            c.ZoneD = RandomRange(4, 10)
        ElseIf iValue <= 97 Then
            c.MainDef = 4
            c.ZoneD = RandomRange(4, 10)
        ElseIf iValue <= 100 Then
            c.MainDef = 5
            c.ZoneD = RandomRange(4, 10)
        End If

        ' MainPress uses the same roll bands as MainDef: 80 or less gives 1, 81–90 gives 2, 91–94
        ' gives 3, 95–97 gives 4 and 98–100 gives 5.
        iValue = RandomRange(1, 100)
        If iValue <= 80 Then
            c.MainPress = 1
        ElseIf iValue <= 90 Then
            c.MainPress = 2
        ElseIf iValue <= 94 Then
            c.MainPress = 3
        ElseIf iValue <= 97 Then
            c.MainPress = 4
        ElseIf iValue <= 100 Then
            c.MainPress = 5
        End If
        c.MainTournAppear = 0
        c.Mentor = 0
        c.NationalCOY = 0
        c.NationalPOYs = 0

        ' NormalOff is usually 60–75. Rolls above 80 pick the 30–60, 70–100 or 20–40 ranges
        ' instead.
        iValue = RandomRange(1, 100)
        If iValue <= 80 Then
            c.NormalOff = RandomRange(60, 75)
        ElseIf iValue <= 90 Then
            c.NormalOff = RandomRange(30, 60)
        ElseIf iValue <= 95 Then
            c.NormalOff = RandomRange(70, 100)
        ElseIf iValue <= 100 Then
            c.NormalOff = RandomRange(20, 40)
        End If

        ' Rounds NormalOff down to a multiple of 5. For example, 67 / 100 * 20 = 13.4, Int gives
        ' 13, and 13 * 5 = 65.
        c.NormalOff = Int(CDbl(c.NormalOff) / 100 * 20) * 5

        ' OffFocus is most often 3 (rolls 1–70). Rolls 71–80 give 4, 81–90 give 2, 91–95 give 1
        ' and 96–100 give 5.
        iValue = RandomRange(1, 100)
        If iValue <= 70 Then
            c.OffFocus = 3
        ElseIf iValue <= 80 Then
            c.OffFocus = 4
        ElseIf iValue <= 90 Then
            c.OffFocus = 2
        ElseIf iValue <= 95 Then
            c.OffFocus = 1
        Else
            c.OffFocus = 5
        End If
        c.OffPace = RandomRange(2, 9)
        c.PlayerPref = RandomRange(2, 9)

        ' FullCtD leans toward low values. Only a roll of 1 gives 10, while rolls 26–80 give 4 or
        ' 3 and rolls above 95 give 1.
        iValue = RandomRange(1, 100)
        If iValue <= 1 Then
            c.FullCtD = 10
        ElseIf iValue <= 3 Then
            c.FullCtD = 9
        ElseIf iValue <= 5 Then
            c.FullCtD = 8
        ElseIf iValue <= 10 Then
            c.FullCtD = 7
        ElseIf iValue <= 15 Then
            c.FullCtD = 6
        ElseIf iValue <= 25 Then
            c.FullCtD = 5
        ElseIf iValue <= 50 Then
            c.FullCtD = 4
        ElseIf iValue <= 80 Then
            c.FullCtD = 3
        ElseIf iValue <= 95 Then
            c.FullCtD = 2
        Else
            c.FullCtD = 1
        End If
        ' The protege list is cleared in positions 1 to 100 and the pipeline list in positions 1
        ' to 50, so nothing from the old coach carries over.
        For i = 1 To 100
            c.SetProteges(0, i)
        Next
        For i = 1 To 50
            c.SetPipeline(0, i)
        Next
        c.IsProtege = False
        c.RecPoints = 0
        c.SecondTournAppear = 0
        c.SecondTournChamps = 0
        c.ThirdTournAppear = 0
        c.ThirdTournChamps = 0
        c.FourthTournAppear = 0
        c.FourthTournChamps = 0
        c.SetFirstName(FirstName)
        c.SetLastName(LastName)
        c.SetCoachPassword("password")
        ' The photo is a random numbered .png up to CoachEnd and the clothes style a random number
        ' up to ClothesEnd. A photo named this way has no "fac/" prefix, so OnLoadEnd shows it
        ' without a clothes layer.
        iValue = RandomRange(1, CoachEnd)
        c.SetCoachPhoto(iValue & ".png")
        c.CoachStyle = RandomRange(1, ClothesEnd)
        c.Rotation = RandomRange(2, 9)
        c.ScoutPoints = 0
        c.Sweet16s = 0
        c.TeamID = 0
        ' Temper is drawn on a 1–10 scale weighted toward the middle. Only a roll of 1 gives 10,
        ' rolls 21–60 give 6 or 5, and rolls 96–100 give 1.
        iValue = RandomRange(1, 100)
        If iValue <= 1 Then
            c.Temper = 10
        ElseIf iValue <= 4 Then
            c.Temper = 9
        ElseIf iValue <= 10 Then
            c.Temper = 8
        ElseIf iValue <= 20 Then
            c.Temper = 7
        ElseIf iValue <= 40 Then
            c.Temper = 6
        ElseIf iValue <= 60 Then
            c.Temper = 5
        ElseIf iValue <= 75 Then
            c.Temper = 4
        ElseIf iValue <= 85 Then
            c.Temper = 3
        ElseIf iValue <= 95 Then
            c.Temper = 2
        Else
            c.Temper = 1
        End If
        ' TransOff is whatever NormalOff leaves out of 100, e.g. a NormalOff of 65 gives 35.
        c.TransOff = 100 - c.NormalOff
        c.TwentyWinSeasons = 0
        ' Each current skill at index 1 is set to Int of the index-2 value times a random 11–50
        ' percent. For example, 80 with a draw of 25 gives Int(80 * 0.25) = 20.
        Tempage = RandomRange(11, 50)
        c.SetDefSkill(Int((CDbl(c.GetDefSkill(2)) * (CDbl(Tempage) / 100))), 1)
        Tempage = RandomRange(11, 50)
        c.SetDevPlayer(Int((CDbl(c.GetDevPlayer(2)) * (CDbl(Tempage) / 100))), 1)
        Tempage = RandomRange(11, 50)
        c.SetOffSkill(Int((CDbl(c.GetOffSkill(2)) * (CDbl(Tempage) / 100))), 1)
        Tempage = RandomRange(11, 50)
        c.SetRecruiting(Int((CDbl(c.GetRecruiting(2)) * (CDbl(Tempage) / 100))), 1)
        Tempage = RandomRange(11, 50)
        c.SetScouting(Int((CDbl(c.GetScouting(2)) * (CDbl(Tempage) / 100))), 1)
        ' Each current skill is then raised to at least 20, so the five skills together total at
        ' least 100.
        If c.GetDefSkill(1) < 20 Then
            c.SetDefSkill(20, 1)
        End If
        If c.GetDevPlayer(1) < 20 Then
            c.SetDevPlayer(20, 1)
        End If
        If c.GetOffSkill(1) < 20 Then
            c.SetOffSkill(20, 1)
        End If
        If c.GetRecruiting(1) < 20 Then
            c.SetRecruiting(20, 1)
        End If
        If c.GetScouting(1) < 20 Then
            c.SetScouting(20, 1)
        End If

        ' totskill is the sum of the five current skills after the floor is applied.
        totskill = c.GetOffSkill(1) + c.GetDefSkill(1) + c.GetRecruiting(1) + c.GetScouting(1) + c.GetDevPlayer(1)

        ' CurrentRep scales totskill out of 500 to 0–20, and HistoricalRep comes from fixed bands.
        ' For example, all five skills at 20 give totskill 100, CurrentRep Int(100 / 500 * 20) = 4
        ' and HistoricalRep 4. Their sum of 8 is shown as "Unknown" on the office page.
        c.CurrentRep = Int(CDbl(totskill) / 500 * 20)
        If totskill <= 150 Then
            c.HistoricalRep = 4
        ElseIf totskill <= 200 Then
            c.HistoricalRep = 12
        ElseIf totskill <= 275 Then
            c.HistoricalRep = 29
        ElseIf totskill <= 325 Then
            c.HistoricalRep = 37
        ElseIf totskill <= 375 Then
            c.HistoricalRep = 50
        ElseIf totskill <= 425 Then
            c.HistoricalRep = 63
        Else
            c.HistoricalRep = 70
        End If

        ' The new UniqueCID is one past League.TotalCIDs, and the counter is advanced with it, so
        ' the next coach created gets the following number.
        c.UniqueCID = League.TotalCIDs + 1
        League.TotalCIDs = League.TotalCIDs + 1

        c = Nothing

        ' END NEW COACH CREATION

        Dim usrdbfileorig As String = My.Application.Info.DirectoryPath & "/app/data/user.db"
        ' The new coach's .coa file is a copy of the user.db template, named after the new first
        ' and last name in the save folder. FileCopy replaces an existing file of the same name.
        Dim usrdbfilecpy As String = My.Application.Info.DirectoryPath & "/app/disk/saves/" & League.GetSaveName() & "/" & FirstName & " " & LastName & ".coa"
        FileCopy(usrdbfileorig, usrdbfilecpy)
        Dim usrdbName As String

        ' The map of owner databases is rebuilt from scratch. It is keyed by CoachID and opens the
        ' .coa file of every coach with IsHuman set, which now includes the file just copied for
        ' the new coach.
        g_ownerDB = Nothing
        g_ownerDB = New Dictionary(Of Short, SQLite)
        For i = 1 To CoachList.Count()
            If CoachList.Item(i).IsHuman Then
                usrdbName = My.Application.Info.DirectoryPath & "/app/disk/saves/" & League.GetSaveName() & "/" & CoachList.Item(i).GetFirstName() & " " & CoachList.Item(i).GetLastName() & ".coa"
                g_ownerDB.Add(CoachList.Item(i).CoachID, New SQLite(usrdbName, True, False))
            End If
        Next

        ' Reloading the office page runs OnLoadEnd again, so the new coach's details replace the
        ' old ones on screen.
        webui.GoToPage("html/office.html", True)

        Return Nothing

    End Function
End Class
