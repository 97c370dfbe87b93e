' Builds a modal coach profile card in an HTML-based UI by concatenating markup from the coach,
' team and league objects held in ModGlobals. A coach link stores the coach's ID in the shared
' ModGlobals.g_SelectedCID, and every render method here reads that same global, so it must be set
' before any of them runs. OnShow fills the window title regions, injects the header card, then
' calls the page script vbDisplayCoachCard. ShowCoachCardItems writes skill labels, philosophies
' and career stats into page elements and returns chart data. ShowCCHistory and ShowCCPipeline
' return table-head and table-body markup for the page to place.
Imports System.Text
''' <summary>
''' Keeps no coach data of its own; the only instance state is the team color string, and every
''' lookup goes through the global coach and team lists.
''' </summary>
Public Class coachcard
    Implements ElectricUI.IPageModal


    ''' <summary>
    ''' HTML color of the coach's team, shared by ShowCoachCard and ShowCoachCardItems; each method
    ''' sets it before it reads it, so neither depends on the other having run first.
    ''' </summary>
    Dim sColor As String
    ''' <summary>
    ''' Takes the coach from a coach-link's coachID. Rendering happens only in OnShow.
    ''' </summary>
    Public Sub OnShowFromLink(webui As ElectricUI.WebUI, activePageHandler As ElectricUI.IPageHandler, queryStringParams As Dictionary(Of String, Object)) Implements ElectricUI.IPageModal.OnShowFromLink
        ' The query dictionary must contain "coachID" with a value CInt can convert, or the lookup
        ' or conversion throws; the stored integer is later used as the key into CoachList.
        ModGlobals.g_SelectedCID = CInt(queryStringParams("coachID"))
    End Sub

    ''' <summary>
    ''' No work is needed when the host page loads; all state comes from OnShowFromLink and the
    ''' rendering in OnShow.
    ''' </summary>
    Public Sub OnHostPageLoad(webui As ElectricUI.WebUI, activePageHandler As ElectricUI.IPageHandler) Implements ElectricUI.IPageModal.OnHostPageLoad


    End Sub

    Public Sub OnHostPageCloseDown(webui As ElectricUI.WebUI) Implements ElectricUI.IPageModal.OnHostPageCloseDown

    End Sub

    ''' <summary>
    ''' Runs after OnShowFromLink has stored the coach ID, so ShowCoachCard can read the selected
    ''' coach from the global list.
    ''' </summary>
    Public Sub OnShow(webui As ElectricUI.WebUI, activePageHandler As ElectricUI.IPageHandler, params As Object) Implements ElectricUI.IPageModal.OnShow

        Dim sLeagueName As String
        Dim centreText As String

        'set the top Info Bar
        sLeagueName = ModGlobals.League.GetLeagueName

        If ModGlobals.fileExists(ModGlobals.League.GetLogoPath & "assn/" & ModGlobals.League.GetLeagueLogoPath) = True Then
            webui.setCenterWindowRegion("<img style=vertical-align:middle height=27 src=" & "disk://graphics/logos/assn/" & ModGlobals.League.GetLeagueLogoPath & ">" & " " & sLeagueName)
        Else
            webui.setCenterWindowRegion(sLeagueName)
        End If


        'put current date in right part of the window, just under the close button
        centreText = ModGlobals.GetToday
        ' Today's game date goes into the right-hand region, under the close button, despite the
        ' variable's name.
        webui.setRightWindowRegion(centreText)

        ' The header markup must be in the page before the script call below, because that script
        ' runs against the page as it stands at that moment.
        ShowCoachCard()
        ' Goes through the global g_webUI rather than the webui parameter, matching the object
        ' ShowCoachCard writes through.
        ModGlobals.g_webUI.executeJavaScript("vbDisplayCoachCard()")
    End Sub

    Public Sub OnClose(webui As ElectricUI.WebUI, activePageHandler As ElectricUI.IPageHandler) Implements ElectricUI.IPageModal.OnClose

    End Sub

    ''' <summary>
    ''' Declared without a return type, so it returns Nothing; its real output is the header HTML
    ''' pushed into #coachcardheader.
    ''' </summary>
    Private Function ShowCoachCard()

        Dim sInfo As String
        Dim sPosition As String
        Dim sContract As String
        Dim sLength As String
        Dim sExperience As String
        Dim sRep As String
        Dim sFlag As String
        Dim sTeam As String
        Dim sClothes As String
        Dim sLogo As String
        Dim sSecondColor As String
        Dim sSecondColor2 As String
        Dim sTertiaryColor As String
        Dim sBoxColor1 As String
        Dim sBoxColor2 As String


        ' Looks up the coach by the ID stored in OnShowFromLink; every dotted member below reads
        ' this one coach object.
        With ModGlobals.CoachList.Item(ModGlobals.g_SelectedCID)

            ' A TeamID above zero marks an employed coach, whose team supplies the logo and
            ' colors; zero or less takes the unemployed styling.
            If .TeamID > 0 Then
                'set colors for USER and CPU teams
                sLogo = "disk://graphics/logos/" & ModGlobals.TeamList.Item(.TeamID).GetLogoPath
                ' Team colors are stored as OLE color integers; FromOle then ToHtml turns them
                ' into CSS strings, and ToHtml can return a color name such as "Black" instead of
                ' a hex code.
                sColor = ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(ModGlobals.TeamList.Item(.TeamID).PrimeColor))
                sSecondColor = ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(ModGlobals.TeamList.Item(.TeamID).SecondColor))

                ' A pure black primary color is swapped for hex, with white forced as the
                ' secondary and a lighter grey third stop, so the gradient does not turn solid
                ' black.
                If sColor = "Black" Then
                    sColor = "#000000"
                    sSecondColor = "#FFFFFF"
                    sSecondColor2 = sColor
                    sTertiaryColor = "#666666"
                Else
                    sSecondColor2 = sColor
                    sTertiaryColor = "#111111"
                End If

                ' A white secondary, whether it comes back as a name or as hex, would wash out the
                ' white text, so the boxes fall back to two greys; any other secondary becomes the
                ' first gradient stop.
                If sSecondColor = "white" Or sSecondColor = "White" Or sSecondColor = "#FFFFFF" Then
                    sBoxColor1 = "#666666"
                    sBoxColor2 = "#333333"
                Else
                    sBoxColor1 = sSecondColor
                    sBoxColor2 = "#333333"
                End If

            Else
                ' Unemployed coaches get the league association logo and a fixed black-and-grey
                ' palette instead of team colors.
                sLogo = "disk://graphics/logos/assn/DDSCB.png"
                sColor = "#000000"
                sSecondColor2 = sColor
                sTertiaryColor = "#666666"
                sBoxColor1 = "#333333"
                sBoxColor2 = "#111111"
            End If

            ' Photos under "fac/" are composed faces that need a clothing layer drawn over them;
            ' any other photo is a complete image and gets no clothing. The path must be at least
            ' four characters long or Substring throws.
            If .GetCoachPhoto.Substring(0, 4) = "fac/" Then
                ' CoachStyle picks the clothing file by number, e.g. style 3 gives clothes/3.png;
                ' zero or less falls back to clothes/1.png.
                If .CoachStyle > 0 Then
                    sClothes = "disk://graphics/coaches/clothes/" & .CoachStyle & ".png"
                Else
                    sClothes = "disk://graphics/coaches/clothes/1.png"
                End If
            Else
                sClothes = ""
            End If

            If .TeamID > 0 Then
                sExperience = .CoachExperience
                ' The team's four coach slots are checked in order: slot 1 is head coach, and
                ' slots 2 to 4 are the assistants. If the coach fills none of them, sPosition
                ' stays unset and shows as empty text.
                If ModGlobals.TeamList.Item(.TeamID).GetCoachID(1) = .CoachID Then
                    sPosition = "HEAD COACH"
                ElseIf ModGlobals.TeamList.Item(.TeamID).GetCoachID(2) = .CoachID Then
                    sPosition = "1ST ASST"
                ElseIf ModGlobals.TeamList.Item(.TeamID).GetCoachID(3) = .CoachID Then
                    sPosition = "2ND ASST"
                ElseIf ModGlobals.TeamList.Item(.TeamID).GetCoachID(4) = .CoachID Then
                    sPosition = "3RD ASST"
                End If
                sLength = .ContractYears & " YEARS"
                ' The "0,000" pattern adds thousands separators, e.g. 850000 becomes "$850,000 PER
                ' YEAR".
                sContract = "$" & Format(.ContractPerYear, "0,000") & " PER YEAR"
                sTeam = UCase(ModGlobals.TeamList.Item(.TeamID).GetSchoolName & " " & ModGlobals.TeamList.Item(.TeamID).GetMascotName)
            Else
                ' The single-space contract value is the marker checked later in the markup to
                ' hide the contract rows and shift the list down.
                sPosition = "NONE"
                sTeam = "UNEMPLOYED"
                sLength = " "
                sContract = " "
                sExperience = .CoachExperience
            End If

            sFlag = ModGlobals.GetFlagCode(.CoachID, 2)
            'convert Rep to written description
            If .CurrentRep + .HistoricalRep >= 90 Then
                sRep = "Excellent"
            ElseIf .CurrentRep + .HistoricalRep >= 80 Then
                sRep = "Very Good"
            ElseIf .CurrentRep + .HistoricalRep >= 65 Then
                sRep = "Good"
            ElseIf .CurrentRep + .HistoricalRep >= 50 Then
                sRep = "Average"
            ElseIf .CurrentRep + .HistoricalRep >= 30 Then
                sRep = "Below Avg."
            ElseIf .CurrentRep + .HistoricalRep >= 10 Then
                sRep = "Poor"
            Else
                sRep = "Unknown"
            End If
            ' The numeric sum is appended after the label, e.g. "GOOD (75)".
            sRep = UCase(sRep) & " (" & .CurrentRep + .HistoricalRep & ")"
            ' An outer wrapper whose four-stop diagonal gradient is stretched to 400% so it can
            ' slide; the motion only runs if the host page defines CSS keyframes named gradient.
            ' The negative margins pull it flush to the modal's edges.
            sInfo = "<div style='width:1720px; margin-top:-17px; margin-left:-17px; background: linear-gradient(-45deg, " & sBoxColor2 & ", " & sBoxColor1 _
                & ", " & sTertiaryColor & ", " & sSecondColor2 & "); background-size: 400% 400%; animation : gradient 10s ease infinite;'>"
            ' A fixed-height row of six columns with overflow hidden, so the large faded logo
            ' placed absolutely in the first column is clipped to the card.
            sInfo = sInfo & "<div class='ui six column grid' style='height:200px; overflow:hidden; position:relative;'>"
            sInfo = sInfo & "<div class='ui column' style='width:4%'>"
            sInfo = sInfo & "<img style='position:absolute; left:75px; top:-100px; width:400px; height:400px; opacity:0.2' src=" & sLogo & ">"
            sInfo = sInfo & "</div>"
            sInfo = sInfo & "<div class='ui column' style='width:12%'>"
            sInfo = sInfo & "<div class='image' style='margin-top:17px'>"
            sInfo = sInfo & "<div class='parent'>"
            sInfo = sInfo & "<div class='imgPhoto'>"
            ' Photo and clothing sit in separate imgPhoto and imgClothes containers under one
            ' parent, so page CSS can stack the clothing on the face; both share the same size
            ' limits so the layers line up.
            sInfo = sInfo & "<image src='disk://graphics/coaches/" & .GetCoachPhoto & "' style='max-width:231px; max-height:169px';>"
            sInfo = sInfo & "</div>"
            sInfo = sInfo & "<div class='imgClothes'>"
            sInfo = sInfo & "<image src='" & sClothes & "' style='max-width:231px; max-height:169px'>"
            sInfo = sInfo & "</div>"
            sInfo = sInfo & "</div>"
            sInfo = sInfo & "</div>"
            sInfo = sInfo & "</div>"
            sInfo = sInfo & "<div class='ui column' style='width:27%'>"
            ' The last name's negative top margin pulls it up under the first name, and the team
            ' line below uses the same trick, so the three lines stack tightly.
            sInfo = sInfo & "<p style='font-family:Oswald; font-size:50px; color:#FFFFFF; margin-top:20px'>" & UCase(.GetFirstName) & " </p>"
            sInfo = sInfo & "<p style='font-family:Oswald; font-size:50px; color:#FFFFFF; margin-top:-70px'><b>" & UCase(.GetLastName) & "</b></p>"
            ' Team name, position and the flag markup from GetFlagCode share one line, with a
            ' small copy of the team logo in front.
            sInfo = sInfo & "<div class='ui header' style='margin-top:-60px'><img class='ui image' style='width:25px; height:25px' src=" & sLogo & "><div class='content' style='font-size:15px; color:#FFFFFF; margin-left:-5px; margin-top:5px'>" & sTeam & " - " & sPosition & "&nbsp;&nbsp;" & sFlag & "</div></div>"
            sInfo = sInfo & "</div>"
            sInfo = sInfo & "<div class='ui column' style='width:14%'>"
            ' Without the two contract rows the list is shorter, so a 30px top margin keeps it
            ' vertically balanced against the name column.
            If sContract <> " " Then
                sInfo = sInfo & "<div class ='ui tiny list' style='color:white; margin-top:0px'>"
            Else
                sInfo = sInfo & "<div class ='ui tiny list' style='color:white; margin-top:30px'>"
            End If
            sInfo = sInfo & "<div class='item'>"
            sInfo = sInfo & "<div class='header' style='color:white'><i class='birthday cake white icon'></i>AGE</div>"
            sInfo = sInfo & .CoachAge & " YEARS OLD"
            sInfo = sInfo & "</div>"
            sInfo = sInfo & "<div class='item'>"
            sInfo = sInfo & "<div class='header' style='color:white'><i class='briefcase white icon'></i>EXPERIENCE</div>"
            sInfo = sInfo & sExperience & " YEARS"
            sInfo = sInfo & "</div>"
            sInfo = sInfo & "<div class='item'>"
            sInfo = sInfo & "<div class='header' style='color:white'><i class='bullhorn white icon'></i>REPUTATION</div>"
            sInfo = sInfo & sRep
            sInfo = sInfo & "</div>"
            If sContract <> " " Then
                sInfo = sInfo & "<div class='item'>"
                sInfo = sInfo & "<div class='header' style='color:white'><i class='money check alternate white icon'></i>CONTRACT AMOUNT</div>"
                sInfo = sInfo & sContract
                sInfo = sInfo & "</div>"
                sInfo = sInfo & "<div class='item'>"
                sInfo = sInfo & "<div class='header' style='color:white'><i class='clock white icon'></i>CONTRACT LENGTH</div>"
                sInfo = sInfo & sLength
                sInfo = sInfo & "</div>"
            End If
            sInfo = sInfo & "</div>"
            sInfo = sInfo & "</div>"
            ' An empty column that only spaces the stats block away from the info list.
            sInfo = sInfo & "<div class='ui column' style='width:7%'>"
            sInfo = sInfo & "</div>"
            ' Four statistic tiles: career wins, career losses, conference titles and national
            ' titles (Championships).
            sInfo = sInfo & "<div class='ui column' style='width:36%; margin-top:45px'>"
            sInfo = sInfo & "<div class='ui four column grid'>"
            sInfo = sInfo & "<div class='ui column'>"
            sInfo = sInfo & "<div class='ui small statistic'>"
            sInfo = sInfo & "<div class='value' style='color:#FFFFFF'>"
            sInfo = sInfo & .CoachWins
            sInfo = sInfo & "</div>"
            sInfo = sInfo & "<div class='label' style='color:#F8F8F8'>"
            sInfo = sInfo & "Career<br />"
            sInfo = sInfo & "Wins"
            sInfo = sInfo & "</div>"
            sInfo = sInfo & "</div>"
            sInfo = sInfo & "</div>"
            sInfo = sInfo & "<div class='ui column'>"
            sInfo = sInfo & "<div class='ui small statistic'>"
            sInfo = sInfo & "<div class='value' style='color:#FFFFFF'>"
            sInfo = sInfo & .CoachLosses
            sInfo = sInfo & "</div>"
            sInfo = sInfo & "<div class='label' style='color:#F8F8F8'>"
            sInfo = sInfo & "Career<br />"
            sInfo = sInfo & "Losses"
            sInfo = sInfo & "</div>"
            sInfo = sInfo & "</div>"
            sInfo = sInfo & "</div>"
            sInfo = sInfo & "<div class='ui column'>"
            sInfo = sInfo & "<div class='ui small statistic'>"
            sInfo = sInfo & "<div class='value' style='color:#FFFFFF'>"
            sInfo = sInfo & .ConfChamps
            sInfo = sInfo & "</div>"
            sInfo = sInfo & "<div class='label' style='color:#F8F8F8'>"
            sInfo = sInfo & "Conference<br />"
            sInfo = sInfo & "Titles"
            sInfo = sInfo & "</div>"
            sInfo = sInfo & "</div>"
            sInfo = sInfo & "</div>"
            sInfo = sInfo & "<div class='ui column'>"
            sInfo = sInfo & "<div class='ui small statistic'>"
            sInfo = sInfo & "<div class='value' style='color:#FFFFFF'>"
            sInfo = sInfo & .Championships
            sInfo = sInfo & "</div>"
            sInfo = sInfo & "<div class='label' style='color:#F8F8F8'>"
            sInfo = sInfo & "National<br />"
            sInfo = sInfo & "Titles"
            sInfo = sInfo & "</div>"
            sInfo = sInfo & "</div>"
            sInfo = sInfo & "</div>"
            sInfo = sInfo & "</div>"
            sInfo = sInfo & "</div>"
            sInfo = sInfo & "</div>"
        End With

        ' Closes the outer gradient wrapper; it is appended after the With block because the
        ' wrapper was opened inside it.
        sInfo = sInfo & "</div>"
        g_webUI.html("#coachcardheader", sInfo, False)

    End Function

    ''' <summary>
    ''' Fills the #skilllabels, #philosophies and #coachstats elements for the selected coach and
    ''' returns a dictionary of the five current skills, the team color and seven per-season arrays
    ''' for a ratings chart. It recomputes sColor itself, so it does not rely on ShowCoachCard
    ''' having run.
    ''' </summary>
    Public Function ShowCoachCardItems()

        Dim results As New Dictionary(Of String, Object)
        Dim i As Integer
        Dim sInfo As String
        ' Slots 1 to 5 of s hold the philosophy texts and slots 1 to 8 of a hold the
        ' game-preference texts; slot 0 of each is unused.
        Dim s(5) As String
        Dim a(8) As String
        Dim iSkill As Integer
        ' Working buffers for the rating history: xp holds season IDs and xsk holds six ratings
        ' per season, indexed from 1. They fit at most 50 seasons, including the appended current
        ' season.
        Dim xp(50) As Integer
        Dim xsk(6, 50) As Integer
        Dim xperf As Integer
        Dim ds As List(Of Dictionary(Of String, Object))
        ds = New List(Of Dictionary(Of String, Object))
        Dim cl_obj_coa As clsCoach

        cl_obj_coa = ModGlobals.CoachList.Item(ModGlobals.g_SelectedCID)

        ' The returned skill values use the same getters, with the same argument 1, as the labels
        ' and the current-season fallback below, so all three views agree.
        results.Add("skill1", cl_obj_coa.GetOffSkill(1))
        results.Add("skill2", cl_obj_coa.GetDefSkill(1))
        results.Add("skill3", cl_obj_coa.GetScouting(1))
        results.Add("skill4", cl_obj_coa.GetRecruiting(1))
        results.Add("skill5", cl_obj_coa.GetDevPlayer(1))

        'set colors for USER and CPU teams
        If Not cl_obj_coa.TeamID <= 0 Then
            ' Same OLE-to-HTML conversion as in the header; unemployed coaches (TeamID of zero or
            ' less) use black.
            sColor = ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(ModGlobals.TeamList.Item(cl_obj_coa.TeamID).PrimeColor))
        Else
            sColor = "#000000"
        End If

        ' ToHtml may name the color, so "Black" is normalized to hex for the inline styles and the
        ' returned value.
        If sColor = "Black" Then
            sColor = "#000000"
        End If

        results.Add("color", sColor)

        'coach skill labels
        sInfo = "<div class='ui column' style='width:19%'>"
        sInfo = sInfo & "<a class='ui label' style='background-color:" & sColor & "; color:white'>"
        sInfo = sInfo & "Off Skill"
        sInfo = sInfo & "<div class='detail'>" & cl_obj_coa.GetOffSkill(1) & "</div>"
        sInfo = sInfo & "</a></div>"
        sInfo = sInfo & "<div class='ui column' style='width:19%'>"
        sInfo = sInfo & "<a class='ui label' style='background-color:" & sColor & "; color:white'>"
        sInfo = sInfo & "Def Skill"
        sInfo = sInfo & "<div class='detail'>" & cl_obj_coa.GetDefSkill(1) & "</div>"
        sInfo = sInfo & "</a></div>"
        sInfo = sInfo & "<div class='ui column' style='width:20%'>"
        sInfo = sInfo & "<a class='ui label' style='background-color:" & sColor & "; color:white'>"
        sInfo = sInfo & "Scouting"
        sInfo = sInfo & "<div class='detail'>" & cl_obj_coa.GetScouting(1) & "</div>"
        sInfo = sInfo & "</a></div>"
        sInfo = sInfo & "<div class='ui column' style='width:20%'>"
        sInfo = sInfo & "<a class='ui label' style='background-color:" & sColor & "; color:white'>"
        sInfo = sInfo & "Recruiting"
        sInfo = sInfo & "<div class='detail'>" & cl_obj_coa.GetRecruiting(1) & "</div>"
        sInfo = sInfo & "</a></div>"
        sInfo = sInfo & "<div class='ui column' style='width:22%'>"
        sInfo = sInfo & "<a class='ui label' style='background-color:" & sColor & "; color:white'>"
        sInfo = sInfo & "Player Dev"
        sInfo = sInfo & "<div class='detail'>" & cl_obj_coa.GetDevPlayer(1) & "</div>"
        sInfo = sInfo & "</a></div>"

        ' Each label is its own column, with widths of 19, 19, 20, 20 and 22 percent that add up
        ' to 100.
        g_webUI.html("#skilllabels", sInfo, False)

        'convert Philosophies & Preferences to written descriptions
        'coaching philosophy tables

        If cl_obj_coa.Ambition = 5 Then
            s(1) = "Very High"
        ElseIf cl_obj_coa.Ambition = 4 Then
            s(1) = "High"
        ElseIf cl_obj_coa.Ambition = 3 Then
            s(1) = "Average"
        ElseIf cl_obj_coa.Ambition = 2 Then
            s(1) = "Low"
        Else
            s(1) = "Very Low"
        End If

        If cl_obj_coa.Academics = 5 Then
            s(2) = "Very High"
        ElseIf cl_obj_coa.Academics = 4 Then
            s(2) = "High"
        ElseIf cl_obj_coa.Academics = 3 Then
            s(2) = "Average"
        ElseIf cl_obj_coa.Academics = 2 Then
            s(2) = "Low"
        Else
            s(2) = "Very Low"
        End If

        If cl_obj_coa.Discipline = 5 Then
            s(3) = "Very High"
        ElseIf cl_obj_coa.Discipline = 4 Then
            s(3) = "High"
        ElseIf cl_obj_coa.Discipline = 3 Then
            s(3) = "Average"
        ElseIf cl_obj_coa.Discipline = 2 Then
            s(3) = "Low"
        Else
            s(3) = "Very Low"
        End If

        If cl_obj_coa.Integrity = 5 Then
            s(4) = "Very High"
        ElseIf cl_obj_coa.Integrity = 4 Then
            s(4) = "High"
        ElseIf cl_obj_coa.Integrity = 3 Then
            s(4) = "Average"
        ElseIf cl_obj_coa.Integrity = 2 Then
            s(4) = "Low"
        Else
            s(4) = "Very Low"
        End If

        ' Temper and the game preferences that follow use banded thresholds (9+, 7+, 5+, 3+, below
        ' 3) on a wider scale, e.g. Temper 6 passes 5 but not 7 and reads "Average".
        If cl_obj_coa.Temper >= 9 Then
            s(5) = "Very High"
        ElseIf cl_obj_coa.Temper >= 7 Then
            s(5) = "High"
        ElseIf cl_obj_coa.Temper >= 5 Then
            s(5) = "Average"
        ElseIf cl_obj_coa.Temper >= 3 Then
            s(5) = "Low"
        Else
            s(5) = "Very Low"
        End If

        ' Higher PlayerPref leans toward veterans and lower toward young players; 5 and 6 mean no
        ' preference.
        If cl_obj_coa.PlayerPref >= 9 Then
            a(1) = "Heavily Favors Veteran Players"
        ElseIf cl_obj_coa.PlayerPref >= 7 Then
            a(1) = "Prefers Veteran Players"
        ElseIf cl_obj_coa.PlayerPref >= 5 Then
            a(1) = "No Preference"
        ElseIf cl_obj_coa.PlayerPref >= 3 Then
            a(1) = "Prefers Young Players"
        Else
            a(1) = "Heavily Favors Young Players"
        End If

        If cl_obj_coa.Rotation >= 9 Then
            a(2) = "Heavily Favors Deep Bench"
        ElseIf cl_obj_coa.Rotation >= 7 Then
            a(2) = "Prefers Deep Bench"
        ElseIf cl_obj_coa.Rotation >= 5 Then
            a(2) = "Balanced Rotation"
        ElseIf cl_obj_coa.Rotation >= 3 Then
            a(2) = "Prefers Short Bench"
        Else
            a(2) = "Heavily Favors Short Bench"
        End If

        If cl_obj_coa.OffPace >= 9 Then
            a(3) = "Very Fast Pace"
        ElseIf cl_obj_coa.OffPace >= 7 Then
            a(3) = "Fast Pace"
        ElseIf cl_obj_coa.OffPace >= 5 Then
            a(3) = "Average Pace"
        ElseIf cl_obj_coa.OffPace >= 3 Then
            a(3) = "Slow Pace"
        Else
            a(3) = "Very Slow Pace"
        End If

        If cl_obj_coa.CrashOffReb >= 9 Then
            a(4) = "Always Crash"
        ElseIf cl_obj_coa.CrashOffReb >= 7 Then
            a(4) = "Usually Crash"
        ElseIf cl_obj_coa.CrashOffReb >= 5 Then
            a(4) = "Sometimes Crash"
        ElseIf cl_obj_coa.CrashOffReb >= 3 Then
            a(4) = "Rarely Crash"
        Else
            a(4) = "Never Crash"
        End If

        ' Defensive intensity runs from "Sag" at the bottom band to "Tenacious" at 9 and above.
        If cl_obj_coa.DefIntensity >= 9 Then
            a(5) = "Tenacious"
        ElseIf cl_obj_coa.DefIntensity >= 7 Then
            a(5) = "Slightly High"
        ElseIf cl_obj_coa.DefIntensity >= 5 Then
            a(5) = "Normal"
        ElseIf cl_obj_coa.DefIntensity >= 3 Then
            a(5) = "Slightly Low"
        Else
            a(5) = "Sag"
        End If

        If cl_obj_coa.CrashDefReb >= 9 Then
            a(6) = "Always Crash"
        ElseIf cl_obj_coa.CrashDefReb >= 7 Then
            a(6) = "Usually Crash"
        ElseIf cl_obj_coa.CrashDefReb >= 5 Then
            a(6) = "Sometimes Crash"
        ElseIf cl_obj_coa.CrashDefReb >= 3 Then
            a(6) = "Rarely Crash"
        Else
            a(6) = "Never Crash"
        End If

        If cl_obj_coa.FullCtD >= 9 Then
            a(7) = "Always Pressure"
        ElseIf cl_obj_coa.FullCtD >= 7 Then
            a(7) = "Usually Pressure"
        ElseIf cl_obj_coa.FullCtD >= 5 Then
            a(7) = "Sometimes Pressure"
        ElseIf cl_obj_coa.FullCtD >= 3 Then
            a(7) = "Rarely Pressure"
        Else
            a(7) = "Never Pressure"
        End If

        If cl_obj_coa.ZoneD >= 9 Then
            a(8) = "Always Zone"
        ElseIf cl_obj_coa.ZoneD >= 7 Then
            a(8) = "Usually Zone"
        ElseIf cl_obj_coa.ZoneD >= 5 Then
            a(8) = "Sometimes Zone"
        ElseIf cl_obj_coa.ZoneD >= 3 Then
            a(8) = "Rarely Zone"
        Else
            a(8) = "Never Zone"
        End If

        'convert Philosophies & Preferences from table to dynamic string
        sInfo = "<div class='ui list'>"
        sInfo = sInfo & "<div class='item'>"
        sInfo = sInfo & "<div class='ui horizontal large label' style='background-color:" & sColor & "; color:white; width:190px'>Ambition</div>"
        sInfo = sInfo & s(1)
        sInfo = sInfo & "</div><br>"
        sInfo = sInfo & "<div class='item'>"
        sInfo = sInfo & "<div class='ui horizontal large label' style='background-color:" & sColor & "; color:white; width:190px'>Academics</div>"
        sInfo = sInfo & s(2)
        sInfo = sInfo & "</div><br>"
        sInfo = sInfo & "<div class='item'>"
        sInfo = sInfo & "<div class='ui horizontal large label' style='background-color:" & sColor & "; color:white; width:190px'>Discipline</div>"
        sInfo = sInfo & s(3)
        sInfo = sInfo & "</div><br>"
        sInfo = sInfo & "<div class='item'>"
        sInfo = sInfo & "<div class='ui horizontal large label' style='background-color:" & sColor & "; color:white; width:190px'>Integrity</div>"
        sInfo = sInfo & s(4)
        sInfo = sInfo & "</div><br>"
        sInfo = sInfo & "<div class='item'>"
        sInfo = sInfo & "<div class='ui horizontal large label' style='background-color:" & sColor & "; color:white; width:190px'>Temper</div>"
        sInfo = sInfo & s(5)
        sInfo = sInfo & "</div><br>"
        sInfo = sInfo & "<div class='item'>"
        sInfo = sInfo & "<div class='ui horizontal large label' style='background-color:" & sColor & "; color:white; width:190px'>Player Preference</div>"
        sInfo = sInfo & a(1)
        sInfo = sInfo & "</div><br>"
        sInfo = sInfo & "<div class='item'>"
        sInfo = sInfo & "<div class='ui horizontal large label' style='background-color:" & sColor & "; color:white; width:190px'>Player Rotation</div>"
        sInfo = sInfo & a(2)
        sInfo = sInfo & "</div><br>"
        sInfo = sInfo & "<div class='item'>"
        sInfo = sInfo & "<div class='ui horizontal large label' style='background-color:" & sColor & "; color:white; width:190px'>Offensive Pace</div>"
        sInfo = sInfo & a(3)
        sInfo = sInfo & "</div><br>"
        sInfo = sInfo & "<div class='item'>"
        sInfo = sInfo & "<div class='ui horizontal large label' style='background-color:" & sColor & "; color:white; width:190px'>Crash Off. Boards</div>"
        sInfo = sInfo & a(4)
        sInfo = sInfo & "</div><br>"
        sInfo = sInfo & "<div class='item'>"
        sInfo = sInfo & "<div class='ui horizontal large label' style='background-color:" & sColor & "; color:white; width:190px'>Defensive Intensity</div>"
        sInfo = sInfo & a(5)
        sInfo = sInfo & "</div><br>"
        sInfo = sInfo & "<div class='item'>"
        sInfo = sInfo & "<div class='ui horizontal large label' style='background-color:" & sColor & "; color:white; width:190px'>Crash Def. Boards</div>"
        sInfo = sInfo & a(6)
        sInfo = sInfo & "</div><br>"
        sInfo = sInfo & "<div class='item'>"
        sInfo = sInfo & "<div class='ui horizontal large label' style='background-color:" & sColor & "; color:white; width:190px'>Full Court Defense</div>"
        sInfo = sInfo & a(7)
        sInfo = sInfo & "</div><br>"
        sInfo = sInfo & "<div class='item'>"
        sInfo = sInfo & "<div class='ui horizontal large label' style='background-color:" & sColor & "; color:white; width:190px'>Zone Defense</div>"
        sInfo = sInfo & a(8)
        sInfo = sInfo & "</div><br>"
        sInfo = sInfo & "</div>"

        ' Every label in the list shares the team color, so it matches the skill labels above.
        g_webUI.html("#philosophies", sInfo, False)

        'update coaching stats here
        sInfo = ""
        sInfo = "<div class='ui bulleted list'>"
        ' The guard avoids dividing by zero for a coach with no games. For example, 15-5 gives 15
        ' / 20 = 0.75, which the ".000" pattern shows as ".750".
        If cl_obj_coa.CoachWins + cl_obj_coa.CoachLosses > 0 Then
            sInfo = sInfo & "<div class='item'><b>Record (W-L, PCT) :</b> " & cl_obj_coa.CoachWins & "-" & cl_obj_coa.CoachLosses & " (" & Format(cl_obj_coa.CoachWins / (cl_obj_coa.CoachWins + cl_obj_coa.CoachLosses), ".000") & ")</div>"
        Else
            sInfo = sInfo & "<div class='item'><b>Record (W-L, PCT) :</b> 0-0 (.000)</div>"
        End If
        sInfo = sInfo & "<div class='item'><b>Conference Titles :</b> " & cl_obj_coa.ConfChamps & "</div>"
        sInfo = sInfo & "<div class='item'>"
        ' The four tournament names come from the league, so their labels follow whatever the
        ' league names them.
        sInfo = sInfo & "<div> <a class='ui label' style='background-color:" & sColor & "; color:white'>Tournament Apperances</a></div>"
        sInfo = sInfo & "<div class='list'>"
        sInfo = sInfo & "<div class='item'><b>" & ModGlobals.League.GetMainTourn & " Tournament :</b> " & cl_obj_coa.MainTournAppear & "</div>"
        sInfo = sInfo & "<div class='item'><b>" & ModGlobals.League.GetSecondTourn & " Tournament :</b> " & cl_obj_coa.SecondTournAppear & "</div>"
        sInfo = sInfo & "<div class='item'><b>" & ModGlobals.League.GetThirdTourn & " Tournament :</b> " & cl_obj_coa.ThirdTournAppear & "</div>"
        sInfo = sInfo & "<div class='item'><b>" & ModGlobals.League.GetFourthTourn & " Tournament :</b> " & cl_obj_coa.FourthTournAppear & "</div>"
        sInfo = sInfo & "</div>"
        sInfo = sInfo & "</div>"
        sInfo = sInfo & "<div class='item'>"
        sInfo = sInfo & "<div> <a class='ui label' style='background-color:" & sColor & "; color:white'>Tournament Championships</a></div>"
        sInfo = sInfo & "<div class='list'>"
        ' The main-tournament title count reads the same Championships value that the header shows
        ' as National Titles.
        sInfo = sInfo & "<div class='item'><b>" & ModGlobals.League.GetMainTourn & " Tournament :</b> " & cl_obj_coa.Championships & "</div>"
        sInfo = sInfo & "<div class='item'><b>" & ModGlobals.League.GetSecondTourn & " Tournament :</b> " & cl_obj_coa.SecondTournChamps & "</div>"
        sInfo = sInfo & "<div class='item'><b>" & ModGlobals.League.GetThirdTourn & " Tournament :</b> " & cl_obj_coa.ThirdTournChamps & "</div>"
        sInfo = sInfo & "<div class='item'><b>" & ModGlobals.League.GetFourthTourn & " Tournament :</b> " & cl_obj_coa.FourthTournChamps & "</div>"
        sInfo = sInfo & "</div>"
        sInfo = sInfo & "</div>"
        ' Labels for the Sweet 16 and Final Four counts also come from league-supplied names.
        sInfo = sInfo & "<div class='item'><b>" & ModGlobals.League.GetMainTourn16 & " :</b> " & cl_obj_coa.Sweet16s & "</div>"
        sInfo = sInfo & "<div class='item'><b>" & ModGlobals.League.GetMainTourn4 & " :</b> " & cl_obj_coa.Final4s & "</div>"
        sInfo = sInfo & "<div class='item'><b>20 Win Seasons :</b> " & cl_obj_coa.TwentyWinSeasons & "</div>"
        sInfo = sInfo & "<div class='item'><b>Conference Coach of the Year :</b> " & cl_obj_coa.ConfCOY & "</div>"
        sInfo = sInfo & "<div class='item'><b>National Coach of the Year :</b> " & cl_obj_coa.NationalCOY & "</div>"
        sInfo = sInfo & "<div class='item'><b>All Conference Players :</b> " & cl_obj_coa.AllConfPlayers & "</div>"
        sInfo = sInfo & "<div class='item'><b>All American Players :</b> " & cl_obj_coa.AllAmericanPlayers & "</div>"
        sInfo = sInfo & "<div class='item'><b>National Players of the Year :</b> " & cl_obj_coa.NationalPOYs & "</div>"
        sInfo = sInfo & "<div class='item'><b>Drafted Players :</b> " & cl_obj_coa.DraftedPlayers & "</div>"
        sInfo = sInfo & "</div>"

        g_webUI.html("#coachstats", sInfo, False)

        'update the ratings progression tables here

        For i = 1 To 50
            xp(i) = 0
            For iSkill = 1 To 6
                xsk(iSkill, i) = 0
            Next
        Next

        xperf = 0
        ' Single quotes in the coach's unique ID are doubled so the value stays inside the SQL
        ' string literal. Rows come back in SeasonID order, so the last one filled is the latest
        ' stored season.
        ds = g_gameDB.loadDataListSQL("SELECT * FROM RatingsCoach WHERE CoachID = '" & Replace(CStr(cl_obj_coa.UniqueCID), "'", "''") & "' ORDER BY SeasonID")
        If ds.Count > 0 Then
            For Each item As Dictionary(Of String, Object) In ds
                xperf = xperf + 1
                ' Each column value is converted implicitly from the row's object into the integer
                ' buffers, one slot per season, starting at 1.
                xp(xperf) = item("SeasonID")
                xsk(1, xperf) = item("OffSkill")
                xsk(2, xperf) = item("DefSkill")
                xsk(3, xperf) = item("Scouting")
                xsk(4, xperf) = item("Recruiting")
                xsk(5, xperf) = item("DevPlayer")
                xsk(6, xperf) = item("Reputation")
            Next
        End If

        'update values if current season rating does not exist
        If xp(xperf) <> ModGlobals.League.SeasonID Then
            xperf = xperf + 1
            xp(xperf) = ModGlobals.League.SeasonID
            xsk(1, xperf) = cl_obj_coa.GetOffSkill(1)
            xsk(2, xperf) = cl_obj_coa.GetDefSkill(1)
            xsk(3, xperf) = cl_obj_coa.GetScouting(1)
            xsk(4, xperf) = cl_obj_coa.GetRecruiting(1)
            xsk(5, xperf) = cl_obj_coa.GetDevPlayer(1)
            ' The reputation series uses the same current-plus-historical sum as the header's
            ' reputation text.
            xsk(6, xperf) = cl_obj_coa.CurrentRep + cl_obj_coa.HistoricalRep
        End If

        'these arrays are holders for ratings progresson chart
        Dim xlabels(xperf) As Integer
        ' Each chart array is declared with bound xperf, giving xperf + 1 elements; index 0 stays
        ' 0 and indexes 1 to xperf hold the seasons. For example, stored seasons 1 to 3 plus
        ' current season 4 give five-element arrays.
        Dim xoff(xperf) As Integer
        Dim xdef(xperf) As Integer
        Dim xrec(xperf) As Integer
        Dim xsct(xperf) As Integer
        Dim xdev(xperf) As Integer
        Dim xrep(xperf) As Integer

        ' Splits the 2-D buffer into one array per rating: row 3 is scouting and row 4 is
        ' recruiting, matching the xsct and xrec keys.
        For i = 1 To xperf
            xlabels(i) = xp(i)
            xoff(i) = xsk(1, i)
            xdef(i) = xsk(2, i)
            xsct(i) = xsk(3, i)
            xrec(i) = xsk(4, i)
            xdev(i) = xsk(5, i)
            xrep(i) = xsk(6, i)
        Next

        ' The seven arrays share one length and index, so a chart can pair each season label with
        ' the same slot of every series.
        results.Add("xlabels", xlabels)
        results.Add("xoff", xoff)
        results.Add("xdef", xdef)
        results.Add("xrec", xrec)
        results.Add("xsct", xsct)
        results.Add("xdev", xdev)
        results.Add("xrep", xrep)

        ' Only clears the local reference; the coach object stays in CoachList.
        cl_obj_coa = Nothing

        Return results

    End Function

    ''' <summary>
    ''' Returns a thead and tbody fragment, without the enclosing table tag, listing each stored
    ''' season of the selected coach, newest first; nothing is written to the page here.
    ''' </summary>
    Public Function ShowCCHistory()
        Dim sBuilder As New StringBuilder
        Dim sInfo As String
        Dim sInfo2 As String
        Dim totG As Integer
        Dim seasonRows As List(Of Dictionary(Of String, Object))
        Dim seasonRow As Dictionary(Of String, Object)

        seasonRows = New List(Of Dictionary(Of String, Object))
        sBuilder.Append("<thead><tr><th>Season</th><th>Team</th><th>Record</th><th>Postseason</th></tr></thead>")
        sBuilder.Append("<tbody>")

        ' The coach is found by its unique ID, with quotes doubled for the SQL literal, and sorted
        ' by Season descending so the latest season is the top row.
        seasonRows = g_gameDB.loadDataListSQL("SELECT  * FROM CoachHistory WHERE CoachID ='" & Replace(CStr(ModGlobals.CoachList.Item(ModGlobals.g_SelectedCID).UniqueCID), "'", "''") & "' ORDER BY Season DESC")
        For Each seasonRow In seasonRows
            ' The record starts as "W-L". For example, 20-10 over 30 games appends " (.667)" from
            ' 20 / 30 formatted with ".000".
            sInfo = seasonRow("Wins") & "-" & seasonRow("Losses")
            ' Row values are objects, so the sum is late-bound; the zero-game branch skips the
            ' division.
            If seasonRow("Wins") + seasonRow("Losses") > 0 Then
                totG = seasonRow("Wins") + seasonRow("Losses")
                sInfo = sInfo & " (" & Format(seasonRow("Wins") / totG, ".000") & ")"
            Else
                ' With no games the text becomes "0-0(.000)", with no space before the
                ' parenthesis.
                sInfo = sInfo & "(.000)"
            End If
            ' A rank is shown only when it is positive, e.g. "[Rank #5]"; zero means the team was
            ' unranked.
            If seasonRow("Rank") > 0 Then sInfo = sInfo & "[Rank #" & seasonRow("Rank") & "]"
            ' An empty postseason cell gets a single space, so every row has four filled cells.
            If seasonRow("Postseason") <> "" Then
                sInfo2 = seasonRow("Postseason")
            Else
                sInfo2 = " "
            End If
            sBuilder.Append("<tr><td>" & seasonRow("Season") & "</td><td>" & seasonRow("Team") & "</td><td>" & sInfo & "</td><td>" & sInfo2 & "</td></tr>")
        Next

        sBuilder.Append("</tbody>")

        Return sBuilder.ToString

    End Function

    ''' <summary>
    ''' Returns a ten-row table fragment showing recruit counts for 50 numbered states, five state
    ''' and count pairs per row, with each state label colored by its count.
    ''' </summary>
    Public Function ShowCCPipeline()
        Dim sBuilder As New StringBuilder
        Dim stateIndex As Integer
        ' Slots 1 to 5 hold the five pairs of cells for the current row and are overwritten on
        ' each pass.
        Dim states(5) As String

        ' The header repeats State and Recruits five times, because each entry below fills two
        ' cells.
        sBuilder.Append("<thead><tr><th>State</th><th>Recruits</th><th>State</th><th>Recruits</th><th>State</th><th>Recruits</th><th>State</th><th>Recruits</th><th>State</th><th>Recruits</th></tr></thead>")
        sBuilder.Append("<tbody>")
        ' The states run down the columns: row k shows states k, k + 10, k + 20, k + 30 and k +
        ' 40, so row 3 holds states 3, 13, 23, 33 and 43.
        For stateIndex = 1 To 10
            ' Label color follows the count: 0 is grey, 1 to 9 is ddscb-blue, and 10 or more is
            ' yellow.
            If ModGlobals.CoachList.Item(ModGlobals.g_SelectedCID).GetPipeline(stateIndex) = 0 Then
                ' The string closes the label cell and opens the count cell itself, so one entry
                ' fills two columns when wrapped in the td tags below.
                states(1) = "<a class='ui grey tiny label'>" & ModGlobals.GetStateByNumber(stateIndex) & "</a></td><td>" & ModGlobals.CoachList.Item(ModGlobals.g_SelectedCID).GetPipeline(stateIndex)
            ElseIf ModGlobals.CoachList.Item(ModGlobals.g_SelectedCID).GetPipeline(stateIndex) > 0 And ModGlobals.CoachList.Item(ModGlobals.g_SelectedCID).GetPipeline(stateIndex) < 10 Then
                states(1) = "<a class='ui ddscb-blue tiny label'>" & ModGlobals.GetStateByNumber(stateIndex) & "</a></td><td>" & ModGlobals.CoachList.Item(ModGlobals.g_SelectedCID).GetPipeline(stateIndex)
            ElseIf ModGlobals.CoachList.Item(ModGlobals.g_SelectedCID).GetPipeline(stateIndex) >= 10 Then
                states(1) = "<a class='ui yellow tiny label'>" & ModGlobals.GetStateByNumber(stateIndex) & "</a></td><td>" & ModGlobals.CoachList.Item(ModGlobals.g_SelectedCID).GetPipeline(stateIndex)
            End If
            If ModGlobals.CoachList.Item(ModGlobals.g_SelectedCID).GetPipeline(stateIndex + 10) = 0 Then
                states(2) = "<a class='ui grey tiny label'>" & ModGlobals.GetStateByNumber(stateIndex + 10) & "</a></td><td>" & ModGlobals.CoachList.Item(ModGlobals.g_SelectedCID).GetPipeline(stateIndex + 10)
            ElseIf ModGlobals.CoachList.Item(ModGlobals.g_SelectedCID).GetPipeline(stateIndex + 10) > 0 And ModGlobals.CoachList.Item(ModGlobals.g_SelectedCID).GetPipeline(stateIndex + 10) < 10 Then
                states(2) = "<a class='ui ddscb-blue tiny label'>" & ModGlobals.GetStateByNumber(stateIndex + 10) & "</a></td><td>" & ModGlobals.CoachList.Item(ModGlobals.g_SelectedCID).GetPipeline(stateIndex + 10)
            ElseIf ModGlobals.CoachList.Item(ModGlobals.g_SelectedCID).GetPipeline(stateIndex + 10) >= 10 Then
                states(2) = "<a class='ui yellow tiny label'>" & ModGlobals.GetStateByNumber(stateIndex + 10) & "</a></td><td>" & ModGlobals.CoachList.Item(ModGlobals.g_SelectedCID).GetPipeline(stateIndex + 10)
            End If
            If ModGlobals.CoachList.Item(ModGlobals.g_SelectedCID).GetPipeline(stateIndex + 20) = 0 Then
                states(3) = "<a class='ui grey tiny label'>" & ModGlobals.GetStateByNumber(stateIndex + 20) & "</a></td><td>" & ModGlobals.CoachList.Item(ModGlobals.g_SelectedCID).GetPipeline(stateIndex + 20)
            ElseIf ModGlobals.CoachList.Item(ModGlobals.g_SelectedCID).GetPipeline(stateIndex + 20) > 0 And ModGlobals.CoachList.Item(ModGlobals.g_SelectedCID).GetPipeline(stateIndex + 20) < 10 Then
                states(3) = "<a class='ui ddscb-blue tiny label'>" & ModGlobals.GetStateByNumber(stateIndex + 20) & "</a></td><td>" & ModGlobals.CoachList.Item(ModGlobals.g_SelectedCID).GetPipeline(stateIndex + 20)
            ElseIf ModGlobals.CoachList.Item(ModGlobals.g_SelectedCID).GetPipeline(stateIndex + 20) >= 10 Then
                states(3) = "<a class='ui yellow tiny label'>" & ModGlobals.GetStateByNumber(stateIndex + 20) & "</a></td><td>" & ModGlobals.CoachList.Item(ModGlobals.g_SelectedCID).GetPipeline(stateIndex + 20)
            End If
            If ModGlobals.CoachList.Item(ModGlobals.g_SelectedCID).GetPipeline(stateIndex + 30) = 0 Then
                states(4) = "<a class='ui grey tiny label'>" & ModGlobals.GetStateByNumber(stateIndex + 30) & "</a></td><td>" & ModGlobals.CoachList.Item(ModGlobals.g_SelectedCID).GetPipeline(stateIndex + 30)
            ElseIf ModGlobals.CoachList.Item(ModGlobals.g_SelectedCID).GetPipeline(stateIndex + 30) > 0 And ModGlobals.CoachList.Item(ModGlobals.g_SelectedCID).GetPipeline(stateIndex + 30) < 10 Then
                states(4) = "<a class='ui ddscb-blue tiny label'>" & ModGlobals.GetStateByNumber(stateIndex + 30) & "</a></td><td>" & ModGlobals.CoachList.Item(ModGlobals.g_SelectedCID).GetPipeline(stateIndex + 30)
            ElseIf ModGlobals.CoachList.Item(ModGlobals.g_SelectedCID).GetPipeline(stateIndex + 30) >= 10 Then
                states(4) = "<a class='ui yellow tiny label'>" & ModGlobals.GetStateByNumber(stateIndex + 30) & "</a></td><td>" & ModGlobals.CoachList.Item(ModGlobals.g_SelectedCID).GetPipeline(stateIndex + 30)
            End If
            If ModGlobals.CoachList.Item(ModGlobals.g_SelectedCID).GetPipeline(stateIndex + 40) = 0 Then
                states(5) = "<a class='ui grey tiny label'>" & ModGlobals.GetStateByNumber(stateIndex + 40) & "</a></td><td>" & ModGlobals.CoachList.Item(ModGlobals.g_SelectedCID).GetPipeline(stateIndex + 40)
            ElseIf ModGlobals.CoachList.Item(ModGlobals.g_SelectedCID).GetPipeline(stateIndex + 40) > 0 And ModGlobals.CoachList.Item(ModGlobals.g_SelectedCID).GetPipeline(stateIndex + 40) < 10 Then
                states(5) = "<a class='ui ddscb-blue tiny label'>" & ModGlobals.GetStateByNumber(stateIndex + 40) & "</a></td><td>" & ModGlobals.CoachList.Item(ModGlobals.g_SelectedCID).GetPipeline(stateIndex + 40)
            ElseIf ModGlobals.CoachList.Item(ModGlobals.g_SelectedCID).GetPipeline(stateIndex + 40) >= 10 Then
                states(5) = "<a class='ui yellow tiny label'>" & ModGlobals.GetStateByNumber(stateIndex + 40) & "</a></td><td>" & ModGlobals.CoachList.Item(ModGlobals.g_SelectedCID).GetPipeline(stateIndex + 40)
            End If
            ' Five entries each spanning two cells give the ten columns that the header declares.
            sBuilder.Append("<tr><td>" & states(1) & "</td><td>" & states(2) & "</td><td>" & states(3) & "</td><td>" & states(4) & "</td><td>" & states(5) & "</td></tr>")
        Next
        sBuilder.Append("</tbody>")

        ' As with the history table, only the head and body markup is returned; the caller
        ' supplies the table element.
        Return sBuilder.ToString
    End Function


End Class
