' Drives the coach creation page: it fills the clothing-style and dream-job dropdowns, records the
' chosen outfit and photo, and builds a table of job offers from the coach's points. The page
' script calls the public load* functions. loadUpdateCoachItems stores the points and academics
' values in shared globals, and loadShowJobs reads them to fill three per-team arrays with
' position level, yearly salary and contract length. loadTeamDisplay then reads those arrays for
' the picked team, so it shows the offer from the most recent loadShowJobs call. Offers depend on
' CV_Mode, each team's prestige and academics, and random draws, so each rebuild can give
' different salaries.
Imports ElectricUI
Imports System.Text
Partial Public Class create3
    Inherits ElectricUI.BasePageHandler
    Implements ElectricUI.ICustomPageBackground

    'Member
    Private intLevel(363) As Integer 'Hier wird gespeichert, wie hoch die Position ist
    ''' <summary>
    ''' Salary in whole thousands for the team at the same index; loadShowJobs rewrites it for every
    ''' team on each call, and loadTeamDisplay reads it back by the selected team number.
    ''' </summary>
    Private lSchools(363) As Integer 'Jahresgehalt
    ''' <summary>
    ''' Assistant offers get 2 years, head coach offers 3 or more, and no offer 0.
    ''' </summary>
    Private intYears(363) As Integer 'Anzahl der Jahre in der das Jobangebot gültig ist
    Private intCoach As Integer 'Anzahl der Coaches
    ''' <summary>
    ''' Starts as default.png on each page load and becomes "fac/" plus the picked file name after
    ''' loadChangePhoto.
    ''' </summary>
    Private UserImage As String
    ''' <summary>
    ''' Starts at 1 on each page load and is replaced by the style number loadClothes receives.
    ''' </summary>
    Private CoachStyle As Integer
    Public Overrides Sub OnLoadStart(ByVal webui As ElectricUI.WebUI, ByVal queryStringParams As System.Collections.Specialized.NameValueCollection)

    End Sub
    Public Overrides Sub JavaScriptContextCreated(ByVal webui As ElectricUI.WebUI)

    End Sub
    Public Overrides Sub OnLoadEnd(ByVal webui As ElectricUI.WebUI, ByVal queryStringParams As System.Collections.Specialized.NameValueCollection)
        'Aussehen auf Null setzen
        UserImage = "default.png"
        CoachStyle = 1
        webui.setCenterWindowRegion(" ")
    End Sub
    Public Overrides Sub CloseDown(ByVal webui As ElectricUI.WebUI)

    End Sub
    Public Overrides Sub QueryUnload(ByVal webui As ElectricUI.WebUI, ByRef cancel As Boolean)

    End Sub
    Public Overrides Function GetBackgroundURL() As String
        Return "app://backgrounds/createbg.png"
    End Function

    ''' <summary>
    ''' Fills both dropdowns, then returns a dictionary to the page script whose MP entry is True
    ''' only when CV_Mode is 2 or 3.
    ''' </summary>
    Public Function loadPageItems(ByVal webui As ElectricUI.WebUI, ByVal jsonObj As Object)
        Dim achValues As New Dictionary(Of String, Object)


        webui.html("#ddselectstyle", getStyles())
        webui.html("#ddselectdreamjob", getTeams())

        If CV_Mode = 2 Or CV_Mode = 3 Then
            achValues.Add("MP", True)
        Else
            achValues.Add("MP", False)
        End If

        Return achValues

    End Function
    'Holt alle Style der Eigenen Liste
    Private Function getStyles()
        ' Emits one item per clothing style from 1 to ClothesEnd, with the number as both value
        ' and label, so nothing is produced when ClothesEnd is below 1; a number passed back as i1
        ' to loadClothes selects the image N.png.
        Dim sbDropDown As New StringBuilder

        For i = 1 To ClothesEnd
            sbDropDown.Append("<div Class='item' data-value='" & i & "'>" & i & "</div>")
        Next

        Return sbDropDown.ToString
    End Function
    Private Function getTeams()
        ' Builds the dream-job list: every team labelled by school and mascot, sorted by that
        ' label, with a -NONE- entry first.
        Dim sbDropDown As New StringBuilder
        Dim i, x As Integer
        ' Slots 1 to 363 hold labels, so a TeamList with more than 363 teams would run past the
        ' arrays and throw.
        Dim str(363) As String
        Dim lID(363) As Integer
        Dim intTeamCount As Integer = TeamList.Count
        Dim tempstr As String
        Dim tempint As Integer
        Dim strTeamLabel As String
        Dim Counter As Integer = 0

        For i = 1 To intTeamCount
            Counter = Counter + 1
            str(Counter) = TeamList(i).GetSchoolName() & " " & TeamList(i).GetMascotName()
            ' The ID travels with its label so the sort below can swap both together.
            lID(Counter) = TeamList(i).TeamID


        Next

        ' Bubble sort: each of Counter passes swaps adjacent out-of-order labels, and the matching
        ' IDs in lID are swapped in step so each label keeps its own team; for example "Bravo X"
        ' before "Alpha Y" is swapped on the first pass.
        For i = 1 To Counter
            For x = 1 To Counter - 1

                If str(x) > str(x + 1) Then
                    tempstr = str(x)
                    str(x) = str(x + 1)
                    str(x + 1) = tempstr

                    tempint = lID(x)
                    lID(x) = lID(x + 1)
                    lID(x + 1) = tempint
                End If

            Next x
        Next

        ' Value 0 is the "no team" choice and is placed ahead of the sorted names.
        sbDropDown.Append("<div Class='item' data-value='" & 0 & "'>" & "-NONE-" & "</div>")

        For i = 1 To Counter
            strTeamLabel = str(i) & " "
            ' The logo is looked up by indexing TeamList with the team's TeamID, so this relies on
            ' a team's ID matching its position in TeamList.
            sbDropDown.Append("<div Class='item' data-value='" & lID(i) & "'>" & "<image src='disk://graphics/logos/" & TeamList(lID(i)).GetLogoPath & "'> " & strTeamLabel & "</div>")
        Next

        Return sbDropDown.ToString
    End Function
    Public Function loadClothes(ByVal webui As ElectricUI.WebUI, ByVal jsonObj As Object)
        ' The number arrives as i1 from the page script and names the clothing image, e.g. 3 shows
        ' clothes/3.png.
        CoachStyle = getValueFromJSDataObject(jsonObj, "i1") 'Coach Style setzen
        Dim strCoach As String = CoachStyle & ".png"
        webui.html("#imgclothes", "<img src=disk://graphics/coaches/clothes/" & strCoach & ">")

        Return Nothing
    End Function

    ''' <summary>
    ''' Opens a file picker in the coach photo folder and, when a file is chosen, stores and shows
    ''' it as the user's photo.
    ''' </summary>
    Public Function loadChangePhoto(ByVal webui As ElectricUI.WebUI, ByVal jsonObj As Object)
        Dim filename As String = ""
        ' The Windows Forms dialog is run through runOnUIThread because it has to be shown on the
        ' UI thread; filename and UserImage are set inside the lambda.
        webui.runOnUIThread(
        Sub()
            Dim myDialog As New System.Windows.Forms.OpenFileDialog
            myDialog.InitialDirectory = My.Application.Info.DirectoryPath & "\app\disk\graphics\coaches\fac\"
            myDialog.Title = "Available Photos"
            myDialog.Filter = "DDS:CB 2024 Photo Files|*.png; *.jpg; *.gif"
            ' Any result other than Cancel is treated as a pick.
            If myDialog.ShowDialog <> Windows.Forms.DialogResult.Cancel Then
                ' SafeFileName holds only the name without its folder, so both the stored path and
                ' the shown image point into graphics/coaches/fac.
                filename = myDialog.SafeFileName
                UserImage = "fac/" & filename
                webui.html("#imguser", "<img src=disk://graphics/coaches/fac/" & filename & ">")
            End If
        End Sub)
        Return Nothing
    End Function

    ''' <summary>
    ''' Drops the shared team, conference, league, injury and coach data, leaving them Nothing,
    ''' before returning to the main menu.
    ''' </summary>
    Public Function loadCancel(ByVal webui As ElectricUI.WebUI, ByVal jsonObj As Object)
        TeamList = Nothing
        ConferenceList = Nothing
        League = Nothing
        InjuryList = Nothing
        CoachList = Nothing

        webui.GoToPage("html/mainmenu.html", True)
        Return Nothing
    End Function

    Public Function loadUpdateCoachItems(ByVal webui As ElectricUI.WebUI, ByVal jsonObj As Object)
        ' loadShowJobs reads these two globals, so this call must come first whenever points or
        ' academics change, or the offer list is built from the old values.
        CV_CoachPoints = getValueFromJSDataObject(jsonObj, "iTotal")
        CV_Academics = getValueFromJSDataObject(jsonObj, "iAcad")
        Return Nothing
    End Function

    ''' <summary>
    ''' Builds the job table body and fills intLevel, lSchools and intYears for every team; the
    ''' returned HTML holds a header, a NO SCHOOL row and one row per team with a positive salary.
    ''' </summary>
    Public Function loadShowJobs(ByVal webui As ElectricUI.WebUI, ByVal jsonObj As Object)
        Dim sbDropDown As New StringBuilder
        Dim i As Integer
        Dim l As Boolean
        Dim strJobTitle As String
        Dim Temp, Temp2 As Integer
        ' When True, mode 0 makes no assistant offers; other modes ignore it.
        Dim hconly As Boolean = getValueFromJSDataObject(jsonObj, "hconly")

        ' Blanks the details panel so a school picked from the previous list is not left showing.
        webui.html("#imgselectedlogo", "<img src='' width='300px' height='300px'>")

        'Get the cutoff point
        Temp = Int(CV_CoachPoints / 500) * 20

        ' Temp adds 20 for each full 500 points; Temp2 steps up with points, and a school whose
        ' combined prestige is above Temp + Temp2 + 10 only offers assistant posts in mode 0. For
        ' example, 300 points gives Temp 0 and Temp2 37, so the cutoff is 47.
        If CV_CoachPoints <= 150 Then
            Temp2 = 4
        ElseIf CV_CoachPoints <= 200 Then
            Temp2 = 12
        ElseIf CV_CoachPoints <= 275 Then
            Temp2 = 29
        ElseIf CV_CoachPoints <= 325 Then
            Temp2 = 37
        ElseIf CV_CoachPoints <= 375 Then
            Temp2 = 50
        ElseIf CV_CoachPoints <= 425 Then
            Temp2 = 63
        Else
            Temp2 = 70
        End If

        sbDropDown.Append("<thead><tr><th>tid</th><th>level</th><th>School</th><th>Conference</th><th>Prestige</th><th>Facilities</th><th>Academics</th></tr></thead>")
        sbDropDown.Append("<tbody>")

        ' Every path below sets all three arrays for team i, so no offer from an earlier call
        ' survives.
        For i = 1 To TeamList.Count
            l = True

            ' A coach ID of 0 means the head coach slot is empty, so no CoachList lookup is made.
            If TeamList(i).GetCoachID(1) > 0 Then  'If there is a head coach, make sure it doesn't a human
                If CoachList(TeamList(i).GetCoachID(1)).IsHuman = True Then l = False 'This should never happen... but just in case.
            End If

            ' Only mode 0 applies the academics gate and the prestige cutoff; the other modes
            ' offer every school a head coach post.
            If CV_Mode = 0 Then
                'Check Academics
                If TeamList(i).Academics >= 10 Then
                    ' A school with Academics of 10 or more needs CV_Academics of at least 4, one
                    ' from 7 to 9 needs at least 3, and below 7 there is no requirement.
                    If CV_Academics < 4 Then l = False
                ElseIf TeamList(i).Academics >= 7 Then
                    If CV_Academics < 3 Then l = False
                End If

                If l Then
                    ' Combined prestige above the cutoff means the school is out of reach for a
                    ' head coach post, so only an assistant post can be offered here.
                    If TeamList(i).CurrentPrestige + TeamList(i).HistoricalPrestige > Temp + Temp2 + 10 Then
                        If hconly = False Then
                            ' The level comes from the historical prestige bracket and the points;
                            ' e.g. historical prestige 65 with 210 points falls in the 60 bracket,
                            ' passes 200 but not 250, and gets level 3. Points below a bracket's
                            ' lowest step give level 0.
                            intLevel(i) = 0

                            If TeamList(i).HistoricalPrestige >= 70 Then
                                If CV_CoachPoints >= 275 Then
                                    intLevel(i) = 2
                                ElseIf CV_CoachPoints >= 225 Then
                                    intLevel(i) = 3
                                ElseIf CV_CoachPoints >= 175 Then
                                    intLevel(i) = 4
                                Else
                                    intLevel(i) = 0
                                End If
                            ElseIf TeamList(i).HistoricalPrestige >= 60 Then
                                If CV_CoachPoints >= 250 Then
                                    intLevel(i) = 2
                                ElseIf CV_CoachPoints >= 200 Then
                                    intLevel(i) = 3
                                ElseIf CV_CoachPoints >= 150 Then
                                    intLevel(i) = 4
                                Else
                                    intLevel(i) = 0
                                End If
                            ElseIf TeamList(i).HistoricalPrestige >= 45 Then
                                If CV_CoachPoints >= 225 Then
                                    intLevel(i) = 2
                                ElseIf CV_CoachPoints >= 175 Then
                                    intLevel(i) = 3
                                ElseIf CV_CoachPoints >= 150 Then
                                    intLevel(i) = 4
                                Else
                                    intLevel(i) = 0
                                End If

                            ElseIf TeamList(i).HistoricalPrestige >= 30 Then
                                If CV_CoachPoints >= 200 Then
                                    intLevel(i) = 2
                                ElseIf CV_CoachPoints >= 150 Then
                                    intLevel(i) = 3
                                ElseIf CV_CoachPoints >= 130 Then
                                    intLevel(i) = 4
                                Else
                                    intLevel(i) = 0
                                End If
                            ElseIf TeamList(i).HistoricalPrestige >= 15 Then
                                If CV_CoachPoints >= 165 Then
                                    intLevel(i) = 2
                                ElseIf CV_CoachPoints >= 130 Then
                                    intLevel(i) = 3
                                ElseIf CV_CoachPoints >= 125 Then
                                    intLevel(i) = 4
                                Else
                                    intLevel(i) = 0
                                End If

                            Else
                                If CV_CoachPoints >= 125 Then
                                    intLevel(i) = 2
                                ElseIf CV_CoachPoints >= 115 Then
                                    intLevel(i) = 3
                                ElseIf CV_CoachPoints >= 100 Then
                                    intLevel(i) = 4
                                Else
                                    intLevel(i) = 0
                                End If
                            End If

                            ' Salary is the points times a per-level rate, cut down to whole
                            ' thousands, plus a random offset in whole thousands.
                            If intLevel(i) > 0 Then
                                If intLevel(i) = 2 Then
                                    If TeamList(i).CurrentPrestige + TeamList(i).HistoricalPrestige >= 80 Then
                                        ' With 300 points: 300 * 500 / 1000 = 150, so 150000;
                                        ' Int(Rnd() * 10000) - 2000 runs from -2000 to 7999, and
                                        ' Int floors it to between -2 and 7 thousand, giving
                                        ' 148000 to 157000.
                                        lSchools(i) = Int(CV_CoachPoints * 500L / 1000) * 1000 + Int((Int(Rnd() * 10000) - 2000) / 1000) * 1000
                                    Else
                                        lSchools(i) = Int(CV_CoachPoints * 350L / 1000) * 1000 + Int((Int(Rnd() * 6000) - 2000) / 1000) * 1000
                                    End If
                                ElseIf intLevel(i) = 3 Then
                                    lSchools(i) = Int(CV_CoachPoints * 250L / 1000) * 1000 + Int((Int(Rnd() * 10000) - 2000) / 1000) * 1000
                                Else
                                    lSchools(i) = Int(CV_CoachPoints * 100L / 1000) * 1000 + Int((Int(Rnd() * 10000) - 2000) / 1000) * 1000
                                End If
                                ' Every assistant offer runs 2 years.
                                intYears(i) = 2
                            Else
                                lSchools(i) = 0
                                intYears(i) = 0
                            End If
                        Else
                            ' hconly suppresses assistant offers, so this school gets nothing.
                            lSchools(i) = 0
                            intYears(i) = 0
                            intLevel(i) = 0
                        End If

                    Else
                        ' At or below the cutoff the school offers its head coach post; the tier
                        ' is chosen by combined prestige, and higher tiers pay a higher rate per
                        ' point with a wider random range.
                        intLevel(i) = 1
                        If TeamList(i).CurrentPrestige + TeamList(i).HistoricalPrestige >= 80 Then
                            ' Int(Rnd() * 50000) - 10000 floors to between -10 and 39 thousand, so
                            ' with 300 points the offer is 1012000 plus -10000 to 39000.
                            lSchools(i) = Int(CV_CoachPoints * 3375L / 1000) * 1000 + Int((Int(Rnd() * 50000) - 10000) / 1000) * 1000
                            intYears(i) = RandomRange(3, 6)
                        ElseIf TeamList(i).CurrentPrestige + TeamList(i).HistoricalPrestige >= 70 Then
                            lSchools(i) = Int(CV_CoachPoints * 2500L / 1000) * 1000 + Int((Int(Rnd() * 30000) - 5000) / 1000) * 1000
                            intYears(i) = RandomRange(3, 5)
                        ElseIf TeamList(i).CurrentPrestige + TeamList(i).HistoricalPrestige >= 60 Then
                            lSchools(i) = Int(CV_CoachPoints * 1900L / 1000) * 1000 + Int((Int(Rnd() * 17500) - 4000) / 1000) * 1000
                            intYears(i) = RandomRange(3, 5)
                        ElseIf TeamList(i).CurrentPrestige + TeamList(i).HistoricalPrestige >= 50 Then
                            lSchools(i) = Int(CV_CoachPoints * 1250L / 1000) * 1000 + Int((Int(Rnd() * 14000) - 3000) / 1000) * 1000
                            intYears(i) = RandomRange(3, 4)
                            ' The 50 to 59 tier is clamped to 200000 through 600000 whatever the
                            ' points give; the lower tiers below have their own bounds.
                            If lSchools(i) > 600000 Then
                                lSchools(i) = 600000
                            ElseIf lSchools(i) < 200000 Then
                                lSchools(i) = 200000
                            End If

                        ElseIf TeamList(i).CurrentPrestige + TeamList(i).HistoricalPrestige >= 35 Then
                            ' With 300 points and combined prestige 40: 300 * 800 / 1000 = 240, so
                            ' 240000 plus -2000 to 7000, which already lies inside the 125000 to
                            ' 250000 bounds.
                            lSchools(i) = Int(CV_CoachPoints * 800L / 1000) * 1000 + Int((Int(Rnd() * 10000) - 2000) / 1000) * 1000
                            intYears(i) = RandomRange(3, 4)
                            If lSchools(i) > 250000 Then
                                lSchools(i) = 250000
                            ElseIf lSchools(i) < 125000 Then
                                lSchools(i) = 125000
                            End If

                        ElseIf TeamList(i).CurrentPrestige + TeamList(i).HistoricalPrestige >= 20 Then
                            lSchools(i) = Int(CV_CoachPoints * 600L / 1000) * 1000 + Int((Int(Rnd() * 10000) - 2000) / 1000) * 1000
                            intYears(i) = RandomRange(3, 4)
                            If lSchools(i) > 150000 Then
                                lSchools(i) = 150000
                            ElseIf lSchools(i) < 100000 Then
                                lSchools(i) = 100000
                            End If


                        Else
                            lSchools(i) = Int(CV_CoachPoints * 400L / 1000) * 1000 + Int((Int(Rnd() * 10000) - 2000) / 1000) * 1000
                            ' The lowest tier always gets 3 years and a salary held between 80000
                            ' and 100000.
                            intYears(i) = 3
                            If lSchools(i) > 100000 Then
                                lSchools(i) = 100000
                            ElseIf lSchools(i) < 80000 Then
                                lSchools(i) = 80000
                            End If

                        End If

                    End If
                Else
                    lSchools(i) = 0
                    intYears(i) = 0
                    intLevel(i) = 0
                End If
            Else
                ' Outside mode 0, every school without a human head coach gets a head coach offer
                ' on the same tiers as in mode 0, regardless of academics, the cutoff or hconly.
                If l Then
                    intLevel(i) = 1
                    If TeamList(i).CurrentPrestige + TeamList(i).HistoricalPrestige >= 80 Then
                        lSchools(i) = Int(CV_CoachPoints * 3375L / 1000) * 1000 + Int((Int(Rnd() * 50000) - 10000) / 1000) * 1000
                        intYears(i) = RandomRange(3, 6)
                    ElseIf TeamList(i).CurrentPrestige + TeamList(i).HistoricalPrestige >= 70 Then
                        lSchools(i) = Int(CV_CoachPoints * 2500L / 1000) * 1000 + Int((Int(Rnd() * 30000) - 5000) / 1000) * 1000
                        intYears(i) = RandomRange(3, 5)
                    ElseIf TeamList(i).CurrentPrestige + TeamList(i).HistoricalPrestige >= 60 Then
                        lSchools(i) = Int(CV_CoachPoints * 1900L / 1000) * 1000 + Int((Int(Rnd() * 17500) - 4000) / 1000) * 1000
                        intYears(i) = RandomRange(3, 5)
                    ElseIf TeamList(i).CurrentPrestige + TeamList(i).HistoricalPrestige >= 50 Then
                        lSchools(i) = Int(CV_CoachPoints * 1250L / 1000) * 1000 + Int((Int(Rnd() * 14000) - 3000) / 1000) * 1000
                        intYears(i) = RandomRange(3, 4)
                        If lSchools(i) > 600000 Then
                            lSchools(i) = 600000
                        ElseIf lSchools(i) < 200000 Then
                            lSchools(i) = 200000
                        End If

                    ElseIf TeamList(i).CurrentPrestige + TeamList(i).HistoricalPrestige >= 35 Then
                        lSchools(i) = Int(CV_CoachPoints * 800L / 1000) * 1000 + Int((Int(Rnd() * 10000) - 2000) / 1000) * 1000
                        intYears(i) = RandomRange(3, 4)
                        If lSchools(i) > 250000 Then
                            lSchools(i) = 250000
                        ElseIf lSchools(i) < 125000 Then
                            lSchools(i) = 125000
                        End If

                    ElseIf TeamList(i).CurrentPrestige + TeamList(i).HistoricalPrestige >= 20 Then
                        lSchools(i) = Int(CV_CoachPoints * 600L / 1000) * 1000 + Int((Int(Rnd() * 10000) - 2000) / 1000) * 1000
                        intYears(i) = RandomRange(3, 4)
                        If lSchools(i) > 150000 Then
                            lSchools(i) = 150000
                        ElseIf lSchools(i) < 100000 Then
                            lSchools(i) = 100000
                        End If


                    Else
                        lSchools(i) = Int(CV_CoachPoints * 400L / 1000) * 1000 + Int((Int(Rnd() * 10000) - 2000) / 1000) * 1000
                        intYears(i) = 3
                        If lSchools(i) > 100000 Then
                            lSchools(i) = 100000
                        ElseIf lSchools(i) < 80000 Then
                            lSchools(i) = 80000
                        End If

                    End If
                Else
                    lSchools(i) = 0
                    intYears(i) = 0
                    intLevel(i) = 0
                End If
            End If
        Next

        ' Fixed first row with team ID 0; its data-sort keys "aaa" and -1 set where it lands when
        ' the table is sorted by name or by a numeric column.
        sbDropDown.Append("<tr><td>0</td><td>0</td><td data-sort=aaa>NO SCHOOL</td><td data-sort=aaa>N/A</td><td data-sort=-1>N/A</td><td data-sort=-1>N/A</td><td data-sort=-1>N/A</td></tr>")
        strJobTitle = ""
        For i = 1 To TeamList.Count
            ' Only a positive salary puts a school in the table, so a level set with a zero salary
            ' is never shown. Every listed row has a level from 1 to 4, so strJobTitle never carries over
            ' from an earlier row.
            If lSchools(i) > 0 Then
                With TeamList(i)

                    If intLevel(i) = 1 Then
                        strJobTitle = " - Head Coach"
                    ElseIf intLevel(i) = 2 Then
                        strJobTitle = " - 1st Asst."
                    ElseIf intLevel(i) = 3 Then
                        strJobTitle = " - 2nd Asst."
                    ElseIf intLevel(i) = 4 Then
                        strJobTitle = " - 3rd Asst."
                    End If

                    ' The data-sort attributes hold the raw name, prestige and rating numbers, so
                    ' the Facilities and Academics columns sort by value even though they show
                    ' letters from ConvertToLetter.
                    sbDropDown.Append("<tr><td>" & .TeamID & "</td><td>" & intLevel(i) & "</td><td data-sort=""" & .GetSchoolName() & """>" & .GetSchoolName() & strJobTitle & "</td><td data-sort=""" & ConferenceList(.ConferenceID).GetConfName & """>" & ConferenceList(.ConferenceID).GetConfName() & "</td><td data-sort=" & .CurrentPrestige + .HistoricalPrestige & ">" & .CurrentPrestige + .HistoricalPrestige & "</td><td data-sort=" & .Facilities & ">" & ConvertToLetter(.Facilities) & "</td><td data-sort=" & .Academics & ">" & ConvertToLetter(.Academics) & "</td></tr>")

                End With
            End If
        Next
        sbDropDown.Append("</tbody>")

        Return sbDropDown.ToString

    End Function

    ''' <summary>
    ''' Fills the details panel for the picked team; 0 empties it to a blank logo.
    ''' </summary>
    Public Function loadTeamDisplay(ByVal webui As ElectricUI.WebUI, ByVal jsonObj As Object)
        Dim i As Integer
        Dim strOut As String
        ' Used directly as an index into TeamList and the offer arrays, so the offer shown is the
        ' one loadShowJobs stored at that position.
        Dim selectedteam As Integer = getValueFromJSDataObject(jsonObj, "selectedteam")

        If selectedteam = 0 Then
            webui.html("#imgselectedlogo", "<img src='' width='300px' height='300px'>")
        Else

            strOut = "<img src='disk://graphics/logos/" & TeamList(selectedteam).GetLogoPath & "' width='300px' height='300px'>"
            strOut = strOut & "<h3 style='color:#D5D6D7'>School Information</h3>"
            strOut = strOut & "<div class='ui bulleted inverted list'>"
            strOut = strOut & "<div class='item' style='color:white'><b>School : </b>" & TeamList(selectedteam).GetSchoolName & " " & TeamList(selectedteam).GetMascotName & "</div>"
            strOut = strOut & "<div class='item 'style='color:white'><b>Location : </b>" & TeamList(selectedteam).GetCityName & ", " & TeamList(selectedteam).GetState & "</div>"
            ' The "0,000" pattern adds group separators and forces at least four digits, e.g.
            ' 12500 shows as 12,500 and 500 as 0,500.
            strOut = strOut & "<div class='item' style='color:white'><b>Arena : </b>" & TeamList(selectedteam).GetArena & " (" & Format(TeamList(selectedteam).Capacity, "0,000") & ")</div>"
            strOut = strOut & "</div>"
            strOut = strOut & "</br>"

            strOut = strOut & "<h3 style='color:#D5D6D7'>Team Goals</h3>"
            strOut = strOut & "<div class='ui bulleted inverted list'>"

            ' Five goal slots are checked, and a slot holding 0 or less is skipped.
            For i = 1 To 5
                If TeamList(selectedteam).GetTeamGoals(i) > 0 Then
                    strOut = strOut & "<div class='item' style='color:white'>" & ShowGoal(TeamList(selectedteam).GetTeamGoals(i)) & "</div>"
                End If
            Next
            strOut = strOut & "</div>"
            strOut = strOut & "</br>"


            strOut = strOut & "<h3 style='color:#D5D6D7'>Job Offer</h3>"
            strOut = strOut & "<div class='ui inverted list'>"
            strOut = strOut & "<div class='item'>"
            strOut = strOut & "<i class='file invoice dollar icon' style='color:white'></i>"
            strOut = strOut & "<div class='content'>"
            ' The salary and years come from the last loadShowJobs run, e.g. 375000 and 4 shows
            ' "$375,000 per year / 4 years".
            strOut = strOut & "$" & Format(lSchools(selectedteam), "0,000") & " per year / " & intYears(selectedteam) & " years"
            strOut = strOut & "</div>"
            strOut = strOut & "</div>"
            strOut = strOut & "</div>"
            strOut = strOut & "</br>"

            webui.html("#imgselectedlogo", strOut)

        End If
        Return Nothing

    End Function

End Class
